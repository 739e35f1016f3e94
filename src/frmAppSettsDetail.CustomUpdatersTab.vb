' Edits the custom updater entries held in the application settings, and also handles a few
' buttons from other tabs. Selecting an updater in lstCustUpdList loads its properties into the
' editor controls. Each later edit writes straight back to the settings, using the list's current
' selection as the updater index. The selected updater's parameters are picked in cmbCustUpdParams
' and their value is edited in one text box. The shared flag mblnStopWriteChange must be raised
' while code fills controls from the settings, so the resulting change events do not write the
' loaded values back.
Option Compare Text

Partial Friend Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form

#Region " TAB Custom updaters - form events"
    Private Sub lstCustUpdList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCustUpdList.SelectedIndexChanged
        ' Skipped while another handler is filling controls, so a selection change made by code
        ' does not reload the fields in the middle of that fill.
        If mblnStopWriteChange Then Exit Sub

        ' Editors are enabled only when an updater is selected; with index -1 they are disabled,
        ' but the loading below still runs with -1.
        If lstCustUpdList.SelectedIndex >= 0 Then
            'Povolit editaci
            txtCustUpdArea.Enabled = True
            txtCustUpdName.Enabled = True
            txtCustUpdDownUrl.Enabled = True
            txtCustUpdTarget.Enabled = True
            txtCustUpdVersion.Enabled = True
            cmbCustUpdParams.Enabled = True
            cmdCustUpdAddParam.Enabled = True
            chkCustUpdAsTrBrArea.Enabled = True
            cmdCustUpdRemoveParam.Enabled = True
            txtCustUpdParamValue.Enabled = True
        Else
            'Zakázat editaci
            txtCustUpdArea.Enabled = False
            txtCustUpdName.Enabled = False
            txtCustUpdDownUrl.Enabled = False
            txtCustUpdTarget.Enabled = False
            txtCustUpdVersion.Enabled = False
            cmbCustUpdParams.Enabled = False
            cmdCustUpdAddParam.Enabled = False
            chkCustUpdAsTrBrArea.Enabled = False
            cmdCustUpdRemoveParam.Enabled = False
            txtCustUpdParamValue.Enabled = False
        End If

        ' Raised before filling so the TextChanged handlers of these boxes do not write the
        ' just-loaded values back into the settings.
        mblnStopWriteChange = True

        ' The parameter combo is rebuilt for the newly selected updater before its fields are
        ' loaded.
        RefreshCustUpdParamList(False)

        txtCustUpdName.Text = RpTransfer.rpSettings.AppSettings.CustUpdaterGetProperty(lstCustUpdList.SelectedIndex, "name")
        txtCustUpdArea.Text = RpTransfer.rpSettings.AppSettings.CustUpdaterGetProperty(lstCustUpdList.SelectedIndex, "area")
        txtCustUpdDownUrl.Text = RpTransfer.rpSettings.AppSettings.CustUpdaterGetProperty(lstCustUpdList.SelectedIndex, "server")
        txtCustUpdTarget.Text = RpTransfer.rpSettings.AppSettings.CustUpdaterGetProperty(lstCustUpdList.SelectedIndex, "target")
        txtCustUpdVersion.Text = RpTransfer.rpSettings.AppSettings.CustUpdaterGetProperty(lstCustUpdList.SelectedIndex, "version")
        ' The box is ticked only when the stored text equals "true"; Option Compare Text makes
        ' that comparison case-insensitive, so "TRUE" also ticks it.
        chkCustUpdAsTrBrArea.Checked = IIf(RpTransfer.rpSettings.AppSettings.CustUpdaterGetProperty(lstCustUpdList.SelectedIndex, "as-br-transf") = "true", True, False)
        ' A stored version of 0 is shown as an empty box, the same rule
        ' txtCustUpdVersion_TextChanged applies to typed input.
        If txtCustUpdVersion.Text = "0" Then txtCustUpdVersion.Text = ""

        ' Cleared so that edits the user makes from now on are written to the settings.
        mblnStopWriteChange = False
    End Sub
    Private Sub cmdCustUpdAddArea_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCustUpdAddArea.Click
        'zapiš do souboru
        RpTransfer.rpSettings.AppSettings.CustUpdaterAddUpdater()

        'zobraz data (načti je)
        RefreshCustUpdList(False)

        ' Selecting the last item raises SelectedIndexChanged, which enables the editors and loads
        ' that entry's fields before the caret goes to the name box.
        lstCustUpdList.SelectedIndex = lstCustUpdList.Items.Count - 1
        txtCustUpdName.Focus()
    End Sub
    Private Sub cmdCustUpdRemoveArea_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCustUpdRemoveArea.Click
        'zapiš do souboru
        RpTransfer.rpSettings.AppSettings.CustUpdaterRemoveUpdater(lstCustUpdList.SelectedIndex)

        ' The selection is cleared before the refresh, so SelectedIndexChanged disables the
        ' editors and no index points at the removed entry.
        lstCustUpdList.SelectedIndex = -1

        'zobraz data (načti je)
        RefreshCustUpdList(False)
    End Sub
    Private Sub txtCustUpdName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustUpdName.TextChanged
        If mblnStopWriteChange Then Exit Sub
        ' Every keystroke is written at once to the updater selected in the list; there is no
        ' separate save step here.
        RpTransfer.rpSettings.AppSettings.CustUpdaterSetProperty(lstCustUpdList.SelectedIndex, "name", txtCustUpdName.Text)
    End Sub
    Private Sub txtCustUpdName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustUpdName.LostFocus
        If mblnStopWriteChange Then Exit Sub
        ' The list is rebuilt only when the name box loses focus, not on every keystroke, and only
        ' this handler passes True to RefreshCustUpdList.
        If lstCustUpdList.SelectedIndex < 0 Then Exit Sub

        'zobraz data (načti je)
        RefreshCustUpdList(True)
    End Sub
    Private Sub txtCustUpdArea_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustUpdArea.TextChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.CustUpdaterSetProperty(lstCustUpdList.SelectedIndex, "area", txtCustUpdArea.Text)
    End Sub
    Private Sub txtCustUpdDownUrl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustUpdDownUrl.TextChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.CustUpdaterSetProperty(lstCustUpdList.SelectedIndex, "server", txtCustUpdDownUrl.Text)
    End Sub
    Private Sub txtCustUpdTarget_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustUpdTarget.TextChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.CustUpdaterSetProperty(lstCustUpdList.SelectedIndex, "target", txtCustUpdTarget.Text)
    End Sub
    Private Sub txtCustUpdVersion_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustUpdVersion.TextChanged
        If mblnStopWriteChange Then Exit Sub

        ' Raised because this handler rewrites its own Text below, which would otherwise re-enter
        ' it.
        mblnStopWriteChange = True
        ' The stored version is the number ConvStrToLngLng derives from the raw typed text,
        ' written before the box is normalised.
        RpTransfer.rpSettings.AppSettings.CustUpdaterSetProperty(lstCustUpdList.SelectedIndex, "version", CStr(RpTransfer.rpU.ConvStrToLngLng(txtCustUpdVersion.Text)))
        'konverze jen na číslo
        Try
            ' Prefixing "0" keeps CLng from failing when no digits remain. For example, digits
            ' "12" give "012" -> 12 -> "12", and no digits give "0", which the next check empties.
            ' Too many digits overflow Long and land in the Catch.
            txtCustUpdVersion.Text = CStr(CLng("0" & RpTransfer.rpU.SelectOnlyDigits(txtCustUpdVersion.Text, False, False, False)))
        Catch ex As Exception
            txtCustUpdVersion.Text = ""
        End Try

        If txtCustUpdVersion.Text = "0" Then txtCustUpdVersion.Text = ""
        mblnStopWriteChange = False
    End Sub
    Private Sub cmdCustUpdAddParam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCustUpdAddParam.Click
        Dim strTemp As String
        Dim strName As String
        Dim objXmlParamElement As MSXML2.IXMLDOMElement

        'get temp
        strTemp = InputBox(RpTransfer.rpLang("frmAppSettsDetail", 5, 9, 1, False, "", False), RpTransfer.rpData.Caption)
        If strTemp = "" Then Exit Sub
        'get name
        strName = InputBox(RpTransfer.rpLang("frmAppSettsDetail", 5, 9, 2, False, "", False), RpTransfer.rpData.Caption)
        If strName = "" Then Exit Sub
        'nežádáme value - vyplní se v controlu, až uživatel zvolí parametr

        'zapsat parametr do souboru a do seznamu updaterů
        objXmlParamElement = RpTransfer.rpSettings.AppSettings.CustUpdaterAddUpdaterParam(lstCustUpdList.SelectedIndex)

        ' Nothing comes back when the index does not match an updater; the form is then left
        ' unchanged.
        If objXmlParamElement Is Nothing Then Exit Sub 'nečekaná událost - neznámý updatér

        ' Attributes are set directly on the returned element; value starts empty and is filled
        ' later through txtCustUpdParamValue.
        objXmlParamElement.setAttribute("temp", strTemp)
        objXmlParamElement.setAttribute("name", strName)
        objXmlParamElement.setAttribute("value", "")

        'aktualizace formu
        RefreshCustUpdParamList(False)

        ' Selecting the new last parameter raises SelectedIndexChanged, which loads its empty
        ' value; focus then moves to the value box for typing.
        cmbCustUpdParams.SelectedIndex = cmbCustUpdParams.Items.Count - 1
        txtCustUpdParamValue.Focus()
    End Sub
    Private Sub cmdCustUpdRemoveParam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCustUpdRemoveParam.Click
        'zapsat parametr do souboru a do seznamu updaterů
        RpTransfer.rpSettings.AppSettings.CustUpdaterRemoveUpdaterParam(lstCustUpdList.SelectedIndex, cmbCustUpdParams.SelectedIndex)

        'aktualizace formu
        RefreshCustUpdParamList(False)
    End Sub
    Private Sub cmbCustUpdParams_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCustUpdParams.SelectedIndexChanged
        If mblnStopWriteChange Then Exit Sub
        ' Prevents the assignment below from firing txtCustUpdParamValue_TextChanged and writing
        ' the value straight back.
        mblnStopWriteChange = True

        'aktualizace hodnoty
        txtCustUpdParamValue.Text = RpTransfer.rpSettings.AppSettings.CustUpdaterGetParamProp(lstCustUpdList.SelectedIndex, cmbCustUpdParams.SelectedIndex, "value")

        mblnStopWriteChange = False
    End Sub
    ''' <summary>
    ''' Each keystroke is stored as the value of the parameter currently selected in the combo for
    ''' the updater selected in the list.
    ''' </summary>
    Private Sub txtCustUpdParamValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustUpdParamValue.TextChanged
        If mblnStopWriteChange Then Exit Sub

        'aktualizace hodnoty
        RpTransfer.rpSettings.AppSettings.CustUpdaterSetParamProp(lstCustUpdList.SelectedIndex, cmbCustUpdParams.SelectedIndex, "value", txtCustUpdParamValue.Text)
    End Sub
#End Region

    ''' <summary>
    ''' Requires BasicServerFoldersProgram to be set and to exist as a folder. Unsaved settings must
    ''' be saved after confirmation, and it asks before installing another instance when one is
    ''' already named. Every refusal or failure shows a message or simply exits, before the server
    ''' configuration panel is shown.
    ''' </summary>
    Private Sub cmdFldSrvDoInstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFldSrvDoInstall.Click
        Dim blnInstallNewInstance As Boolean = True
        Dim strChtbase As String = RpTransfer.rpSettings.AppSettings.BasicServerFoldersProgram
        Dim strDirSeparator As String = "\"

        If strChtbase = "" Then
            MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 53, 7, 1, False, "", False), , RpTransfer.rpData.Caption)
            Exit Sub
        Else
            ' Paths starting with ftp, in any case since the text is lowercased, are split on "/"
            ' instead of "\".
            If RpTransfer.rpU.StartsWith(LCase(strChtbase), "ftp") Then
                strDirSeparator = "/"
            End If
            ' The folder counts as existing only when MyDir returns its last path segment. For
            ' example, for C:\srv\prog the result must equal "prog".
            If RpTransfer.rpU.MyDir(strChtbase, FileAttribute.Directory) <> RpTransfer.rpU.GetLastPart(strChtbase, strDirSeparator, False) Then
                MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 53, 5, 1, False, "", False), , RpTransfer.rpData.Caption)
                Exit Sub
            End If
            If RpTransfer.rpSettings.AppSettings.Changed Then
                If MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 53, 8, 1, False, "", False) & vbNewLine & vbNewLine & RpTransfer.rpLang("frmAppSettsDetail", 5, 2, 1, False, "", False) & RpTransfer.rpLang("frmAppSettsDetail", 5, 2, 2, False, "", False) & vbNewLine & vbNewLine & RpTransfer.rpLang("frmAppSettsDetail", 5, 2, 3, False, "", False), MsgBoxStyle.YesNo, RpTransfer.rpData.Caption) = MsgBoxResult.Yes Then
                    ' Saving goes ahead only if IsTheClosePossible agrees; otherwise the install
                    ' is abandoned.
                    If IsTheClosePossible(False, True) Then
                        RpTransfer.rpSettings.AppSettings.Save("")
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            End If

            ' Answering No skips InstallServerProgram, but the completion message and panel switch
            ' below still run.
            If RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvInstcName <> "" Then
                blnInstallNewInstance = (MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 52, 12, 1, False, "", False), MsgBoxStyle.YesNo, RpTransfer.rpData.Caption) = MsgBoxResult.Yes)
            End If
            If blnInstallNewInstance Then
                If Not RpTransfer.rpSettings.AppSettings.InstallServerProgram() Then
                    MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 53, 9, 1, False, "", False), , RpTransfer.rpData.Caption)
                    Exit Sub
                End If
            End If
            MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 53, 10, 1, False, "", False) & vbNewLine & RpTransfer.rpLang("frmAppSettsDetail", 53, 10, 2, False, "", False) & vbNewLine & vbNewLine & RpTransfer.rpLang("frmAppSettsDetail", 53, 10, 3, False, "", False), , RpTransfer.rpData.Caption)
            ' Reached after a successful or skipped install: the server configuration panel is
            ' shown and its list is refreshed.
            ShowPictBox(pctServerConfig)
            lblPartCaption.Text = RpTransfer.rpLang("frmAppSettsDetail", 3, 15, 2, False, "", False)

            RefreshSrvCfgList()
        End If
    End Sub

    ''' <summary>
    ''' The area-style and element-style buttons both open the same dialog.
    ''' </summary>
    Private Sub cmdInvArStyles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInvArStyles.Click
        dlgSegmStyles.ShowDialog()
    End Sub

    Private Sub cmdInvElStyles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInvElStyles.Click
        dlgSegmStyles.ShowDialog()
    End Sub

    Private Sub cmdFldSrvSystem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFldSrvSystem.Click
        ' The chosen folder is placed into txtFldSrvWebRoot.
        Call BrowseFolder(txtFldSrvWebRoot, RpTransfer.rpLang("frmAppSettsDetail", 2, 3, 1, False, "", False))
    End Sub

    Private Sub cmdActionAreas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdActionAreas.Click
        dlgActionsSorting.ShowDialog()
    End Sub

    Private Sub cmdLsvRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLsvRegister.Click
        dlgLsvRegister.ShowDialog()
    End Sub

End Class
