''' <summary>
''' The application's register of local-stored values (LSV): the names with their values, kept by
''' CdatAppSets (LsvRegs* members). The register is saved with the application settings, or by the
''' caller after the dialog; Server update uploads it.
''' </summary>
Public Class dlgLsvRegister
    ''' <summary>
    ''' False while the list is filled, so the selection handlers do not read values mid-update.
    ''' </summary>
    Dim mblnDrivs As Boolean = False

    ''' <summary>
    ''' Attribute of a register entry that holds its value. LsvRegsGetValueByName and
    ''' LsvRegsSetByName read and write it by this name.
    ''' </summary>
    Private Const LSV_VALUE_ATT As String = "value"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub dlgLsvRegister_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        ' The same instance is shown again and again, so the register is read at every showing.
        If Not Me.Visible Then Exit Sub
        ' The flag is cleared before txtValue is emptied, so TextChanged does not write "" under
        ' the old selection. It is set again only after the list is rebuilt.
        mblnDrivs = False
        txtValue.Text = ""
        ReadNameList()
        mblnDrivs = True
    End Sub

    ''' <summary>
    ''' Exact-text linear search. An empty name or no match leaves no selection (-1), and the
    ''' selection handler then exits without loading a value. A match loads that entry's value when
    ''' mblnDrivs is true.
    ''' </summary>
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

    ''' <summary>
    ''' Keeps the caller's flag and restores it at the end. This lets it run both from
    ''' VisibleChanged (flag already false) and after add, rename or remove (flag true), while the
    ''' handlers stay quiet during Clear and Add.
    ''' </summary>
    Private Sub ReadNameList()
        Dim node As MSXML2.IXMLDOMElement
        Dim blnX As Boolean = mblnDrivs

        mblnDrivs = False
        lstNames.Items.Clear()
        For Each node In rpSettings.AppSettings.LsvRegsNodeList()
            lstNames.Items.Add(rpU.GetAttribute(node, "name"))
        Next
        mblnDrivs = blnX
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        Dim strNewName As String = GetItemName()

        If strNewName = "" Then Exit Sub
        ' A duplicate name changes nothing but shows a warning. The line after the If still
        ' selects the existing entry of that name.
        If Not rpSettings.AppSettings.LsvRegsGetNodeByName(strNewName) Is Nothing Then
            MsgBox(rpLang("dlgLsvRegister", 1, 3, 1, False, "", False), vbOKOnly, rpData.Caption)
        Else
            rpSettings.AppSettings.LsvRegsAdd(strNewName)
            ReadNameList()
        End If
        SelectItemByName(strNewName)
    End Sub

    Private Sub cmdEdit_Click(sender As Object, e As EventArgs) Handles cmdEdit.Click
        EditName()
    End Sub

    ''' <summary>
    ''' strInit carries a rejected name back into the prompt. After a duplicate, the user edits the
    ''' same text again through the recursive call. Cancelling, or giving the old name back, ends
    ''' with no change.
    ''' </summary>
    Private Sub EditName(Optional strInit As String = "")
        Dim strOld As String = SelectedName
        Dim strNew As String

        If strOld = "" Then Exit Sub
        strNew = GetItemName(IIf(strInit = "", strOld, strInit))
        If strNew = "" Or strNew = strOld Then Exit Sub

        If Not rpSettings.AppSettings.LsvRegsGetNodeByName(strNew) Is Nothing Then
            MsgBox(rpLang("dlgLsvRegister", 1, 3, 1, False, "", False), vbOKOnly, rpData.Caption)
            EditName(strNew)
        Else
            ' The rename goes through the register, so the entry keeps its value. The list is then
            ' reread and the new name selected.
            rpSettings.AppSettings.LsvRegsChangeName(strOld, strNew)
            ReadNameList()
            SelectItemByName(strNew)
        End If
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim strX As String

        If SelectedName = "" Then Exit Sub
        ' The neighbour is taken before removal: the next name, else the previous one, else "".
        ' For example, with A, B, C and C selected, index 2 + 1 < 3 fails and 2 > 0 gives B.
        strX = SelectedButOneName
        rpSettings.AppSettings.LsvRegsRemoveByName(SelectedName)
        ReadNameList()
        SelectItemByName(strX)
        ' With nothing left to select, the selection handler never loads a value, so the box is
        ' emptied here.
        If strX = "" Then txtValue.Text = ""
    End Sub

    Private Sub cmdUpload_Click(sender As Object, e As EventArgs) Handles cmdUpload.Click
        If rpSettings.AppSettings.LsvRegsUpload() Then
            MsgBox(rpLang("dlgLsvRegister", 1, 4, 1, False, "", False), vbOKOnly, rpData.Caption)
        Else
            ' On failure, the language text is followed by the description of the error
            ' AppSettings recorded.
            MsgBox(rpLang("dlgLsvRegister", 1, 5, 1, False, "", False) & " " _
                    & rpSettings.AppSettings.RpError.Description, vbOKOnly, rpData.Caption)
        End If
    End Sub

    ''' <summary>
    ''' Returns "" on cancel or empty input. An invalid name shows a warning and asks again with
    ''' that name as the default, until the name is valid or the prompt is cancelled.
    ''' </summary>
    Private Function GetItemName(Optional ByVal strInit As String = "") As String
        GetItemName = InputBox(rpLang("dlgLsvRegister", 1, 1, 1, False, "", False), rpData.Caption, strInit)

        If GetItemName = "" Then Exit Function

        If Not rpU.IsItValidQName(GetItemName, False, False, True) Then
            MsgBox(rpLang("dlgLsvRegister", 1, 2, 1, False, "", False), vbOKOnly, rpData.Caption)
            GetItemName = GetItemName(GetItemName)
        End If
    End Function

    Private Sub lstNames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstNames.SelectedIndexChanged
        If mblnDrivs = False Then Exit Sub
        If lstNames.SelectedIndex < 0 Then Exit Sub

        mblnDrivs = False
        ' The flag is dropped while the value is shown, so TextChanged does not write the value it
        ' just read back into the register.
        txtValue.Text = rpSettings.AppSettings.LsvRegsGetValueByName(lstNames.Items(lstNames.SelectedIndex), LSV_VALUE_ATT)
        mblnDrivs = True
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        If mblnDrivs = False Then Exit Sub
        If SelectedName = "" Then Exit Sub
        ' Each edit is written straight to the register under the selected name.
        rpSettings.AppSettings.LsvRegsSetByName(SelectedName, LSV_VALUE_ATT, txtValue.Text)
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
