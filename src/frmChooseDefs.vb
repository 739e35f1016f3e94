' A dialog that shows each named definition under the merge element as a checkbox and derives two
' name lists from the user's choices. The caller sets MergeXDSElem. Load or Activated then builds
' the list from the element returned by rXdU.GetClonedHistoryMarkedDef, and every toggle writes a
' "checked" attribute on that element. XPath queries compare "checked" with "used" to fill the
' to-add and to-remove lists. OK copies both lists into rXdU and sets OkStatus, while Cancel sets
' both rXdU list sizes to zero.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports MSXML2

Friend Class frmChooseDefs
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' While False, the ItemCheck, OK and Cancel handlers return at once, so check changes made by
  ''' code are not treated as user edits.
  ''' </summary>
  Dim mblnDrivs As Boolean = False
	''' <summary>
	''' Set by the MergeXDSElem setter so the next Activated rebuilds the list; InitDefList clears
	''' it.
	''' </summary>
	Dim mblnNewXds As Boolean = False
	Dim mobjHistClXdsElm As MSXML2.IXMLDOMElement = Nothing
  Dim mobjMergeXdsElm As MSXML2.IXMLDOMElement = Nothing
  Dim mblnOkStatus As Boolean = False
  ''' <summary>
  ''' Holds one CheckBox per listed node, in node order, so ItemCheck's e.Index addresses the
  ''' matching box.
  ''' </summary>
  Dim mobjChks() As CheckBox


  ''' <summary>
  ''' Returns False after showing a message if there is no merge element, the clone call returns
  ''' Nothing, or no node has a non-empty name; otherwise it rebuilds every checkbox.
  ''' </summary>
  Private Function InitDefList() As Boolean
    Dim blnDrivsTmp As Boolean = mblnDrivs
    Dim mobjNodes As IXMLDOMNodeList
    Dim mobjXEl As MSXML2.IXMLDOMElement
    Dim lngTmp As Long = -1
    InitDefList = False
    Me.lstChkOptions.Items.Clear()
    mblnNewXds = False
    If mobjMergeXdsElm Is Nothing Then
      MsgBox(rpLang("frmChoseDefs", 1, 1), MsgBoxStyle.OkOnly, rpData.Caption)
      Exit Function
    End If
    mobjHistClXdsElm = rXdU.GetClonedHistoryMarkedDef(mobjMergeXdsElm)
    If mobjHistClXdsElm Is Nothing Then
      MsgBox(rpLang("frmChoseDefs", 1, 2), MsgBoxStyle.OkOnly, rpData.Caption)
      Exit Function
    End If
    mobjNodes = mobjHistClXdsElm.selectNodes(rXdU.XdsFinalDocRef & "[name[.!='']]")
    If mobjNodes.length = 0 Then
      MsgBox(rpLang("frmChoseDefs", 1, 3), MsgBoxStyle.OkOnly, rpData.Caption)
      Exit Function
    End If
    ' Keeps the handlers inert while old boxes are disposed and new items are added.
    mblnDrivs = False
    If mobjChks IsNot Nothing Then
      For Each objOldChk As CheckBox In mobjChks
        If objOldChk IsNot Nothing Then
          lstChkOptions.Controls.Remove(objOldChk)
          objOldChk.Dispose()
        End If
      Next
    End If
    ' lngTmp starts at -1, so the first node fills index 0.
    ReDim mobjChks(mobjNodes.length - 1)
    For Each mobjXEl In mobjNodes
      lngTmp = lngTmp + 1
      mobjChks(lngTmp) = New System.Windows.Forms.CheckBox()
      If mobjXEl.selectSingleNode("view-of[.!='']") IsNot Nothing Then
        mobjChks(lngTmp).Text = mobjXEl.selectSingleNode("name").text & " (view-of: " & mobjXEl.selectSingleNode("view-of").text & ")"
      ElseIf mobjXEl.selectSingleNode("pseudo[.!='']") IsNot Nothing Then
        mobjChks(lngTmp).Text = mobjXEl.selectSingleNode("name").text & " (pseudo type)"
      Else
        mobjChks(lngTmp).Text = mobjXEl.selectSingleNode("name").text
      End If
      ' The initial tick mirrors the "used" attribute, not "checked".
      mobjChks(lngTmp).Checked = (rpU.GetAttribute(mobjXEl, "used") = "true")
      lstChkOptions.Controls.Add(mobjChks(lngTmp))
      lstChkOptions.Items.Add(mobjChks(lngTmp).Text, mobjChks(lngTmp).Checked)
    Next
    ' Restores the caller's flag rather than forcing True; Load sets True itself after a
    ' successful build.
    mblnDrivs = blnDrivsTmp
    InitDefList = True
  End Function

  Private Sub RefreshViewSubLists()
    Dim mblnDrivsTmp As Boolean = mblnDrivs
    Dim lItm As Long
    Dim arrStr() As String
    lstToAdd.Items.Clear()
    lstToRemove.Items.Clear()
    arrStr = ToAddList
    For lItm = 0 To UBound(arrStr)
      lstToAdd.Items.Add(arrStr(lItm))
    Next
    arrStr = ToRemoveList
    For lItm = 0 To UBound(arrStr)
      lstToRemove.Items.Add(arrStr(lItm))
    Next
    mblnDrivs = mblnDrivsTmp
  End Sub

  Private ReadOnly Property ToRemoveList As String()
    Get
      Dim mobjNodes As IXMLDOMNodeList
      Dim mobjXEl As MSXML2.IXMLDOMElement
      Dim arrRet() As String
      Dim lngTmp As Long = -1
      ' Remove means used="true" but unticked. A node the user never toggled has no "checked"
      ' attribute, so it appears in neither list.
      mobjNodes = mobjHistClXdsElm.selectNodes(rXdU.XdsFinalDocRef & "[name[.!=''] and @used='true' and @checked='false']")
      ' With zero matches this is ReDim(-1), an empty array whose UBound is -1, so callers' loops
      ' run zero times.
      ReDim arrRet(mobjNodes.length - 1)
      For Each mobjXEl In mobjNodes
        lngTmp = lngTmp + 1
        arrRet(lngTmp) = mobjXEl.selectSingleNode("name").text
      Next
      Return arrRet
    End Get
  End Property

  Private ReadOnly Property ToAddList As String()
    Get
      Dim mobjNodes As IXMLDOMNodeList
      Dim mobjXEl As MSXML2.IXMLDOMElement
      Dim arrRet() As String
      Dim lngTmp As Long = -1
      ' Add means ticked while "used" is absent or not "true".
      mobjNodes = mobjHistClXdsElm.selectNodes(rXdU.XdsFinalDocRef & "[name[.!=''] and not(@used[.='true']) and @checked='true']")
      ReDim arrRet(mobjNodes.length - 1)
      For Each mobjXEl In mobjNodes
        lngTmp = lngTmp + 1
        arrRet(lngTmp) = mobjXEl.selectSingleNode("name").text
      Next
      Return arrRet
    End Get
  End Property

  Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
    If Not mblnDrivs Then Exit Sub
    rXdU.SetToRemoveListSize(0)
    rXdU.SetToAddListSize(0)
    mblnOkStatus = False
    Me.Close()
  End Sub

  Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    If Not mblnDrivs Then Exit Sub
    ' Cleared first so clicks or item checks during closing are ignored.
    mblnDrivs = False
    Dim arrStr() As String = ToRemoveList
    ' UBound+1 is the item count, so an empty list sets size 0.
    rXdU.SetToRemoveListSize(UBound(arrStr) + 1)
    Dim lItm As Long
    For lItm = 0 To UBound(arrStr)
      rXdU.SetToRemoveItem(lItm, arrStr(lItm))
    Next
    arrStr = ToAddList
    rXdU.SetToAddListSize(UBound(arrStr) + 1)
    For lItm = 0 To UBound(arrStr)
      rXdU.SetToAddItem(lItm, arrStr(lItm))
    Next
    Me.lstToRemove.Items.Clear()
    Me.lstToAdd.Items.Clear()
    mblnOkStatus = True
    Me.Close()
  End Sub

  Private Sub frmChooseValue_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    ' Only closes reported with CloseReason.None are cancelled; all other reasons go through.
    If e.CloseReason = CloseReason.None Then
      e.Cancel = True
    Else
    End If

  End Sub

  Private Sub frmChooseValue_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.cmdCancel.Text = rpLang("frmChooseDefs", 51, 1)
    Me.cmdOK.Text = rpLang("frmChooseDefs", 51, 2)
    Me.Text = rpLang("frmChooseDefs", 51, 3)
    Me.lblToAdd.Text = rpLang("frmChooseDefs", 51, 4)
    Me.lblToRemove.Text = rpLang("frmChooseDefs", 51, 5)

    mblnDrivs = False
    If Not InitDefList() Then
      Me.Close()
      Exit Sub
    End If
    mblnDrivs = True

  End Sub

  Public Property MergeXDSElem As MSXML2.IXMLDOMElement
    Get
      Return mobjMergeXdsElm
    End Get
    Set(value As MSXML2.IXMLDOMElement)
      mblnNewXds = True
      mobjMergeXdsElm = value
    End Set
  End Property

  Private Sub lstChkOptions_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstChkOptions.ItemCheck
    Dim blnDenied As Boolean = False
    ' Appending " (" ensures the separator exists, so "Alpha (pseudo type)" and "Alpha" both yield
    ' "Alpha".
    Dim mblnTmp As String = rpU.SubstrBefore(sender.text & " (", " (")
    If Not mblnDrivs Then Exit Sub
    ' The name is placed inside a quoted XPath literal to find its node.
    Dim mobjXEl As MSXML2.IXMLDOMElement = mobjHistClXdsElm.selectSingleNode(rXdU.XdsFinalDocRef & "[name[.!='' and .='" & mblnTmp & "']]")
    If mobjXEl Is Nothing Or rpU.GetAttribute(mobjXEl, "unusable") = "true" Then blnDenied = True
    ' For a missing or "unusable" node, both the CheckBox and the new state are forced back to the
    ' "used" value, with the flag off so this change isn't handled again.
    If blnDenied Then
      mblnDrivs = False
      Me.mobjChks(e.Index).Checked = IIf(rpU.GetAttribute(mobjXEl, "used") = "true", 1, 0)
      e.NewValue = IIf(rpU.GetAttribute(mobjXEl, "used") = "true", CheckState.Checked, CheckState.Unchecked)
      mblnDrivs = True
      Exit Sub
    End If
    ' NewValue 1 is CheckState.Checked.
    mobjXEl.setAttribute("checked", IIf(e.NewValue = 1, "true", "false"))
    RefreshViewSubLists()
  End Sub

  Private Sub frmChooseDefs_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    ' A rebuild after a new merge element also resets OkStatus and refills both side lists.
    If Me.mblnNewXds = True Then
      If Not InitDefList() Then
        Me.Close()
        Exit Sub
      End If
      mblnOkStatus = False
      RefreshViewSubLists()
    End If
  End Sub

  ''' <summary>
  ''' True only after OK has copied the lists into rXdU.
  ''' </summary>
  Public ReadOnly Property OkStatus As Boolean
    Get
      Return Me.mblnOkStatus
    End Get
  End Property

End Class
