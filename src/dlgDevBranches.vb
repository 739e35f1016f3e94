' Lets the user browse, add, remove and describe development branches kept in the application's
' branch settings, and switch whether each one is used in the current instance. ReadDevBrList
' fills the list box with rows of the form "(number)  flag code", and the SelectedNo and
' SelectedCode properties parse the number and code back out of the selected row, so every action
' depends on that text layout. The mblnDrivs flag is turned off around changes the code makes to
' the list and combo box, so their change handlers act only on user input. The mblnSkipClosing
' flag makes FormClosing cancel one close after the add, remove and edit buttons run.
Option Compare Text
Public Class dlgDevBranches
  Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    ' Cleared so that FormClosing lets this close go through.
    mblnSkipClosing = False
    Me.Close()
  End Sub
  Private Sub dlgDevBranches_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    ' A pending skip cancels exactly one close and is then used up, so the next close goes
    ' through.
    If mblnSkipClosing Then
      e.Cancel = True
      mblnSkipClosing = False
    End If
  End Sub
  Private Sub dlgDevBranches_Load(sender As Object, e As EventArgs) Handles Me.Load
    lblInfo.Text = rpLang("dlgDevBranches", 51, 1, 1, False, "", False)
    cmbUsedInInstance.Items.Clear()
    ' Index 0 means used and index 1 means not used, and ShowDescrTextByItem and the combo box's
    ' change handler rely on this order.
    cmbUsedInInstance.Items.AddRange(New Object() {"✅ " & rpLang("dlgDevBranches", 51, 2, 1, False, "", False), "🚫 " & rpLang("dlgDevBranches", 51, 2, 2, False, "", False)})
    ReadDevBrList()
    ' Turned on only after the list is filled, so the initial fill triggers no handler work.
    mblnDrivs = True
  End Sub

  ''' <summary>
  ''' Selects the row whose text starts with "(n) ". The closing parenthesis keeps 5 from matching
  ''' row 50, and a number of 0 or less selects the default row. A number that is not found leaves
  ''' nothing selected and disables editing.
  ''' </summary>
  Private Sub SelectItemByNo(Optional intNo As Long = 0)
    Dim strNo As String = "(" & intNo & ") "
    Dim blnDrivs As Boolean = mblnDrivs

    If intNo <= 0 Then
      lstNames.SelectedIndex = 0
    Else
      mblnDrivs = False
      Dim x As Long
      ' Starts at 1 to skip the default row.
      For x = 1 To lstNames.Items.Count - 1
        If rpU.StartsWith(lstNames.Items(x), strNo) Then
          cmbUsedInInstance.Enabled = True
          lstNames.SelectedIndex = x
          mblnDrivs = blnDrivs
          Exit Sub
        End If
      Next
      txtValue.Enabled = False
      cmbUsedInInstance.Enabled = False
      lstNames.SelectedIndex = -1
      mblnDrivs = blnDrivs
    End If
  End Sub
  ''' <summary>
  ''' Rebuilds the list with the default row first, then one row per branch node, such as "(3)  ✅
  ''' abc". Handlers are muted while the list is cleared and refilled, and the selection is restored
  ''' only on request because clearing drops it.
  ''' </summary>
  Private Sub ReadDevBrList(Optional blnRemeberSelection As Boolean = False)
    ' Read before clearing, because afterwards the selection is gone; the read also clears
    ' mblnSkipClosing.
    Dim lngOldSelNo As Long = SelectedNo
    Dim blnDrivs As Boolean = mblnDrivs
    mblnDrivs = False
    lstNames.Items.Clear()
    lstNames.Items.Add(DEFAULT_STRING)
    Dim xmlNL As MSXML2.IXMLDOMNodeList = rpSettings.AppSettings.BranchAllNodeList(False, True)
    Dim xmlND As MSXML2.IXMLDOMElement
    Dim strFlag As String
    For Each xmlND In xmlNL
      ' The flag shows whether BranchGet finds this number, the same test ShowDescrTextByItem uses
      ' to set the combo box.
      If rpSettings.AppSettings.BranchGet(CLng(xmlND.getAttribute("no"))) Is Nothing Then
        strFlag = NOTUSED_CHAR & " "
      Else
        strFlag = USED_CHAR & " "
      End If
      lstNames.Items.Add("(" & rpU.GetAttribute(xmlND, "no") & ")  " & strFlag & rpU.GetAttribute(xmlND, "code"))
    Next
    If blnRemeberSelection Then
      SelectItemByNo(lngOldSelNo)
    End If
    mblnDrivs = blnDrivs
  End Sub
  Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
    Dim strFullCode As String
    ' Number 0 means the default row or no selection, and after the user confirms, the new branch
    ' gets no parent code. Otherwise the selected code becomes the prefix.
    If SelectedNo = 0 Then
      If MsgBox(rpLang("dlgDevBranches", 1, 5, 1, False, "", False),
       MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then mblnSkipClosing = True : Exit Sub
      strFullCode = ""
    Else
      strFullCode = SelectedCode
    End If
    ' Set after reading SelectedCode, which clears the flag, so the dialog stays open.
    mblnSkipClosing = True

    Dim strNew As String = GetBrCode()
    If strNew = "" Then Exit Sub
    ' Checks the combined code against existing branches; for example, parent abc and new x give
    ' abc-x.
    If rpSettings.AppSettings.BranchAllGetItemElement(strFullCode & IIf(strFullCode <> "", "-", "") & strNew, True, True) IsNot Nothing Then
      MsgBox(rpLang("dlgDevBranches", 1, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
      ' A duplicate shows a message and restarts the whole add, prompting again.
      cmdAdd_Click(sender, e)
    Else
      If rpSettings.AppSettings.BranchAllAddItemElement(strNew, strFullCode) Is Nothing Then
        MsgBox(rpLang("dlgDevBranches", 1, 7, 1, False, "", False) & vbNewLine & vbNewLine & rpSettings.AppSettings.BranchAllFolder,
        MsgBoxStyle.OkOnly, rpData.Caption)
      Else

        ReadDevBrList()
        ' ReadDevBrList reads SelectedNo, which clears the flag, so it is set again here.
        mblnSkipClosing = True

      End If
    End If
  End Sub

  Private Sub cmdRemove_Click(sender As Object, e As EventArgs) Handles cmdRemove.Click
    If Not mblnDrivs Then Exit Sub
    ' The default row cannot be removed.
    If SelectedNo <= 0 Then
      MsgBox(rpLang("dlgDevBranches", 1, 8, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
      Exit Sub
    End If
    If Not rpSettings.AppSettings.BranchAllSetItemDeleted(SelectedNo, True) Then
      MsgBox(rpLang("dlgDevBranches", 2, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
    End If
    ReadDevBrList()
    ' Set again because ReadDevBrList cleared it through SelectedNo.
    mblnSkipClosing = True
  End Sub

  ''' <summary>
  ''' Prompts for a branch code, and an empty answer returns empty so the caller stops. A name that
  ''' fails IsItValidQName or is longer than 10 characters shows the same message and prompts again
  ''' with the rejected text filled in.
  ''' </summary>
  Private Function GetBrCode(Optional strInit As String = "") As String
    'Get Code
    Dim strCode As String = InputBox(rpLang("dlgDevBranches", 1, 1, 1, False, "", False),
        rpData.Caption, strInit, -1, -1)
    If strCode = "" Then Return strCode
    If Not rpU.IsItValidQName(strCode, True, True, False) Then
      MsgBox(rpLang("dlgDevBranches", 1, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
      Return GetBrCode(strCode)
    End If
    If Len(strCode) > 10 Then
      MsgBox(rpLang("dlgDevBranches", 1, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
      Return GetBrCode(strCode)
    End If
    Return strCode
  End Function

  Private Sub lstNames_MouseClick(sender As Object, e As MouseEventArgs) Handles lstNames.MouseClick
    If Not mblnDrivs Then Exit Sub
    ShowDescrTextByItem()
  End Sub

  Private Sub lstNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstNames.SelectedIndexChanged
    If Not mblnDrivs Then Exit Sub
    ShowDescrTextByItem()
    txtValue.Enabled = False
  End Sub

  Private Sub ShowDescrTextByItem()
    Dim xmlEL As MSXML2.IXMLDOMElement = rpSettings.AppSettings.BranchAllGetItemElement(SelectedNo, False, False)
    Dim blnDrivs As Boolean = mblnDrivs
    mblnDrivs = False
    txtValue.Enabled = False
    If Not xmlEL Is Nothing Then
      txtValue.Text = CStr(xmlEL.getAttribute("descr"))
      cmbUsedInInstance.Enabled = False
      ' Index 1 (not used) when BranchGet finds nothing, otherwise 0, matching the flag shown in
      ' the list row.
      If rpSettings.AppSettings.BranchGet(SelectedNo) Is Nothing Then
        cmbUsedInInstance.SelectedIndex = 1
      Else
        cmbUsedInInstance.SelectedIndex = 0
      End If
      cmbUsedInInstance.Enabled = True
    Else
      cmbUsedInInstance.SelectedIndex = -1
      cmbUsedInInstance.Enabled = False
      txtValue.Text = ""
    End If
    mblnDrivs = blnDrivs
  End Sub
  Private ReadOnly Property SelectedNo() As Long
    Get
      Try
        ' Mid drops the leading parenthesis and the text up to the next one is the number: "(12)
        ' ✅ abc" gives 12, the default row gives 0, and any parse failure gives 0.
        SelectedNo = CLng(rpU.SubstrBefore(Mid(SelectedString, 2), ")"))
        ' A successful read also clears mblnSkipClosing, which is why callers set that flag only
        ' after reading.
        mblnSkipClosing = False
      Catch ex As Exception
        SelectedNo = 0
      End Try
    End Get
  End Property

  Private ReadOnly Property SelectedString() As String
    Get
      Try
        ' With no selection the index is -1, the lookup throws, and the default row text is used
        ' instead.
        SelectedString = CStr(lstNames.Items(lstNames.SelectedIndex))
      Catch ex As Exception
        SelectedString = DEFAULT_STRING
      End Try
    End Get
  End Property

  Private ReadOnly Property SelectedCode() As String
    Get
      Try
        ' The code is the text after the last space, for example abc from "(12)  ✅ abc".
        SelectedCode = rpU.SubstrAfterLast(SelectedString, " ")
        mblnSkipClosing = False
      Catch ex As Exception
        SelectedCode = ""
      End Try
    End Get
  End Property
  ''' <summary>
  ''' Row 0 uses the same layout as branch rows, so SelectedNo parses it to 0.
  ''' </summary>
  Const DEFAULT_STRING As String = "(0)  ✅ default"
  Const NOTUSED_CHAR As String = "🚫"
  Const USED_CHAR As String = "✅"

  Private Sub cmdEdit_Click(sender As Object, e As EventArgs) Handles cmdEdit.Click
    If Not mblnDrivs Then Exit Sub
    ' The button toggles editing of the description, and only real branches, with numbers above 0,
    ' can be switched into editing.
    If txtValue.Enabled Then
      txtValue.Enabled = False
    Else
      If SelectedNo <= 0 Then Exit Sub
      txtValue.Enabled = True
      txtValue.Focus()
    End If
    ' Set after SelectedNo was read, which keeps the dialog open.
    mblnSkipClosing = True
  End Sub

  Private Sub txtValue_LostFocus(sender As Object, e As EventArgs) Handles txtValue.LostFocus
    ' Writes the edited text back as the branch element's description and saves the branch
    ' document; when no element is found, as for number 0, nothing is saved.
    Dim xmlEL As MSXML2.IXMLDOMElement = rpSettings.AppSettings.BranchAllGetItemElement(SelectedNo, False, False)
    txtValue.Enabled = False
    If xmlEL IsNot Nothing Then
      xmlEL.setAttribute("descr", txtValue.Text)
      rpSettings.AppSettings.BranchAllDomSave()
    End If
  End Sub

  Private Sub dlgDevBranches_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    ' Reactivating the dialog, or clicking the form or the info label, turns editing off.
    If txtValue.Enabled Then txtValue.Enabled = False
  End Sub

  Private Sub cmbUsedInInstance_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbUsedInInstance.SelectedIndexChanged
    If Not mblnDrivs Then Exit Sub
    Dim blnDrivs As Boolean = mblnDrivs
    ' Index -1 comes from the code clearing the combo box and is ignored.
    If cmbUsedInInstance.SelectedIndex < 0 Then Exit Sub
    If SelectedNo > 0 Then
      ' If the branch is used, choosing used again does nothing, while choosing not used asks and
      ' then removes it. The else part is the mirror case with BranchAdd.
      If rpSettings.AppSettings.BranchGet(SelectedNo) IsNot Nothing Then
        If cmbUsedInInstance.SelectedIndex = 0 Then Exit Sub
        If MsgBox(rpLang("dlgDevBranches", 2, 4, 1, False, "", False),
        MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then Exit Sub
        mblnDrivs = False
        rpSettings.AppSettings.BranchRemove(SelectedNo)
        cmbUsedInInstance.SelectedIndex = 1
      Else
        If cmbUsedInInstance.SelectedIndex = 1 Then Exit Sub
        If MsgBox(rpLang("dlgDevBranches", 2, 5, 1, False, "", False),
        MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then Exit Sub
        mblnDrivs = False
        rpSettings.AppSettings.BranchAdd(SelectedCode, SelectedNo)
        cmbUsedInInstance.SelectedIndex = 0
      End If
      ' Rebuilds the list so the row's flag matches, keeping the same branch selected.
      ReadDevBrList(True)
    End If
    mblnDrivs = blnDrivs
  End Sub

  Private Sub dlgDevBranches_Click(sender As Object, e As EventArgs) Handles Me.Click
    If txtValue.Enabled Then txtValue.Enabled = False
  End Sub

  Private Sub lblInfo_Click(sender As Object, e As EventArgs) Handles lblInfo.Click
    If txtValue.Enabled Then txtValue.Enabled = False
  End Sub
  ''' <summary>
  ''' Off while the code changes controls itself, so the change and click handlers ignore those
  ''' events.
  ''' </summary>
  Dim mblnDrivs As Boolean = False
  ''' <summary>
  ''' When on, the next FormClosing is cancelled once.
  ''' </summary>
  Dim mblnSkipClosing As Boolean = False
End Class
