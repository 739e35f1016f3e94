''' <summary>
''' The list of virtual x-items: the file system.xcf names system/virtual-x-items (CdatXML type
''' "syst-virtual-x-items"), each x-item with its name and value. Its caller saves nothing after the
''' dialog, so the dialog saves its own changes when it closes; Server update uploads the list.
''' </summary>
Public Class dlgVirtualXitems
    ''' <summary>
    ''' False while the list is filled, so the selection handlers do not read values mid-update.
    ''' </summary>
    Dim mblnDrivs As Boolean = False
    ''' <summary>
    ''' Set by every edit and cleared at each showing and after each successful save. Closing and
    ''' uploading save only when it is set.
    ''' </summary>
    Dim mblnChanged As Boolean = False
    ''' <summary>
    ''' The document read at each showing. All edits change its DOM directly until it is saved.
    ''' </summary>
    Dim mobjXItems As CdatXML

    Private Const XITEM_VALUE_ATT As String = "value"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub dlgVirtualXitems_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        ' The same instance is shown again and again, so the list is read at every showing.
        If Not Me.Visible Then Exit Sub
        mblnDrivs = False
        mblnChanged = False
        txtValue.Text = ""
        ' A missing file starts an empty list.
        mobjXItems = New CdatXML
        With mobjXItems
            ' A new empty document leaves mblnChanged false. It is written on close only after an
            ' edit.
            If Not .Load("syst-virtual-x-items", "", "", 0, "", True) Then
                .SetAsNew("syst-virtual-x-items")
                .AppendNewDocElement("virtual-x-items")
            End If
        End With
        ReadNameList()
        mblnDrivs = True
    End Sub

    ''' <summary>
    ''' If the save fails, only the error is shown. The next showing loads the file again and
    ''' replaces mobjXItems.
    ''' </summary>
    Private Sub dlgVirtualXitems_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If Not mblnChanged Then Exit Sub
        If mobjXItems.Save("syst-virtual-x-items") Then
            mblnChanged = False
        Else
            MsgBox(mobjXItems.RpError.Description, vbOKOnly, rpData.Caption)
        End If
    End Sub

    ''' <summary>
    ''' Returns the first x-item child with exactly this name. An empty name (no selection) returns
    ''' Nothing without a query, and the callers exit on that.
    ''' </summary>
    Private Function GetNodeByName(ByVal strName As String) As MSXML2.IXMLDOMElement
        If strName = "" Then Return Nothing
        Return mobjXItems.DocumentElement.selectSingleNode("x-item[@name='" & strName & "']")
    End Function

    Private Sub SelectItemByName(ByVal strName As String)
        Dim lng As Long
        If strName = "" Then lstNames.SelectedIndex = -1 : Exit Sub
        For lng = 0& To lstNames.Items.Count - 1&
            If lstNames.Items(CInt(lng)) = strName Then
                lstNames.SelectedIndex = CInt(lng)
                Exit Sub
            End If
        Next
        lstNames.SelectedIndex = -1
    End Sub

    Private Sub ReadNameList()
        Dim node As MSXML2.IXMLDOMElement
        Dim blnX As Boolean = mblnDrivs

        mblnDrivs = False
        lstNames.Items.Clear()
        ' An x-item without a name attribute fails @name!='', so it stays in the document but is
        ' not listed.
        For Each node In mobjXItems.DocumentElement.selectNodes("x-item[@name!='']")
            lstNames.Items.Add(rpU.GetAttribute(node, "name"))
        Next
        mblnDrivs = blnX
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        Dim strNewName As String = GetItemName()

        If strNewName = "" Then Exit Sub
        If Not GetNodeByName(strNewName) Is Nothing Then
            MsgBox(rpLang("dlgVirtualXitems", 1, 3, 1, False, "", False), vbOKOnly, rpData.Caption)
        Else
            ' The new x-item gets only its name. Its value attribute is set by the first edit in
            ' txtValue.
            rpU.InsertElm(mobjXItems.DocumentElement, "x-item").setAttribute("name", strNewName)
            mblnChanged = True
            ReadNameList()
        End If
        SelectItemByName(strNewName)
    End Sub

    Private Sub cmdEdit_Click(sender As Object, e As EventArgs) Handles cmdEdit.Click
        EditName()
    End Sub

    Private Sub EditName(Optional strInit As String = "")
        Dim strOld As String = SelectedName
        Dim strNew As String

        If strOld = "" Then Exit Sub
        strNew = GetItemName(IIf(strInit = "", strOld, strInit))
        If strNew = "" Or strNew = strOld Then Exit Sub

        If Not GetNodeByName(strNew) Is Nothing Then
            MsgBox(rpLang("dlgVirtualXitems", 1, 3, 1, False, "", False), vbOKOnly, rpData.Caption)
            EditName(strNew)
        Else
            ' The attribute is changed in place, so the x-item keeps its value.
            GetNodeByName(strOld).setAttribute("name", strNew)
            mblnChanged = True
            ReadNameList()
            SelectItemByName(strNew)
        End If
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        ' With no selection, SelectedName is "" and the lookup gives Nothing, so nothing is
        ' removed.
        Dim objNode As MSXML2.IXMLDOMElement = GetNodeByName(SelectedName)
        Dim strX As String

        If objNode Is Nothing Then Exit Sub
        ' The neighbour is chosen before the node goes: next, else previous, else "". For example,
        ' removing the only item gives "".
        strX = SelectedButOneName
        objNode.parentNode.removeChild(objNode)
        mblnChanged = True
        ReadNameList()
        SelectItemByName(strX)
        If strX = "" Then txtValue.Text = ""
    End Sub

    Private Sub cmdUpload_Click(sender As Object, e As EventArgs) Handles cmdUpload.Click
        ' The destination is the server folder name, a fixed custom subfolder and the file name of
        ' the virtual x-items.
        Dim strDestin As String = rpSettings.AppSettings.BasicServerFoldersSrvName & "/brimeria-custom/" & rpSettings.System_Renamed.FlSystemVirtualXitems
        ' Pending changes are saved locally first, as LsvRegsUpload does for its register.
        If mblnChanged Then
            ' If this save fails, nothing is uploaded and mblnChanged stays set, so closing tries
            ' the save again.
            If Not mobjXItems.Save("syst-virtual-x-items") Then
                MsgBox(rpLang("dlgVirtualXitems", 1, 5, 1, False, "", False) & " " & mobjXItems.RpError.Description, vbOKOnly, rpData.Caption)
                Exit Sub
            End If
            mblnChanged = False
        End If
        ' The same in-memory document is written to the server destination. The local file is
        ' already current here.
        If mobjXItems.SaveAs(strDestin) Then
            MsgBox(rpLang("dlgVirtualXitems", 1, 4, 1, False, "", False), vbOKOnly, rpData.Caption)
        Else
            MsgBox(rpLang("dlgVirtualXitems", 1, 5, 1, False, "", False) & " " & mobjXItems.RpError.Description, vbOKOnly, rpData.Caption)
        End If
    End Sub

    Private Function GetItemName(Optional ByVal strInit As String = "") As String
        ' Returns "" on cancel. An invalid name is offered again after a warning until it is valid
        ' or cancelled.
        GetItemName = InputBox(rpLang("dlgVirtualXitems", 1, 1, 1, False, "", False), rpData.Caption, strInit)

        If GetItemName = "" Then Exit Function

        If Not rpU.IsItValidQName(GetItemName, False, False, True) Then
            MsgBox(rpLang("dlgVirtualXitems", 1, 2, 1, False, "", False), vbOKOnly, rpData.Caption)
            GetItemName = GetItemName(GetItemName)
        End If
    End Function

    Private Sub lstNames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstNames.SelectedIndexChanged
        If mblnDrivs = False Then Exit Sub
        If lstNames.SelectedIndex < 0 Then Exit Sub

        mblnDrivs = False
        ' The value comes straight from the selected x-item node through rpU.GetAttribute.
        txtValue.Text = rpU.GetAttribute(GetNodeByName(SelectedName), XITEM_VALUE_ATT)
        mblnDrivs = True
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        Dim objNode As MSXML2.IXMLDOMElement

        If mblnDrivs = False Then Exit Sub
        ' With no selection there is no node, so typing changes nothing and does not mark the list
        ' as changed.
        objNode = GetNodeByName(SelectedName)
        If objNode Is Nothing Then Exit Sub
        ' Each edit is written straight to the list under the selected name.
        objNode.setAttribute(XITEM_VALUE_ATT, txtValue.Text)
        mblnChanged = True
    End Sub

    Private ReadOnly Property SelectedName() As String
        Get
            Try
                ' Index -1 makes Items() throw, which is caught, so having no selection gives "".
                SelectedName = lstNames.Items(lstNames.SelectedIndex)
            Catch ex As Exception
                SelectedName = ""
            End Try
        End Get
    End Property

    Private ReadOnly Property SelectedButOneName() As String
        Get
            Try
                ' Prefers the following name, then the preceding one. A lone item or no selection
                ' gives "".
                If lstNames.SelectedIndex + 1 < lstNames.Items.Count Then
                    SelectedButOneName = lstNames.Items(lstNames.SelectedIndex + 1)
                ElseIf lstNames.SelectedIndex > 0 Then
                    SelectedButOneName = lstNames.Items(lstNames.SelectedIndex - 1)
                Else
                    SelectedButOneName = ""
                End If
            Catch ex As Exception
                SelectedButOneName = ""
            End Try
        End Get
    End Property
End Class
