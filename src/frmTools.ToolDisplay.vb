' Connects the tool form's controls to fTools and rebuilds the form from the current settings.
' User events on the tool label, option lists and text boxes are forwarded to fTools.DriverOn as
' control kind, control number, event name and value, but only while mblnDrivers is True. Each
' routine that changes controls from code saves that flag, clears it, and restores it, so its own
' changes are not reported back as user input. SetStartView resets the form and calls ShowTool and
' RefreshServerList. ShowTool marks the current tool, fills the task list and calls ShowTaskForm,
' which lays out the option controls from XML elements and then fills them through
' ReadTaskFormValues. With Option Compare Text, every string "=" here ignores case, including the
' tool-name, server-address and task-subfolder matches.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class frmTools
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------------------------------------------------------------
    'assurance of Tool's open action and close action
    '-----------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------

    Private Sub lblTool12_Click(ByVal EventSender As System.Object, ByVal EventArgs As System.EventArgs) Handles lblTool12.Click
        ' Clicks are ignored while the form is being filled from code, because the flag is False
        ' then.
        If mblnDrivers = False Then Exit Sub
        Dim inti As Short

        ' 12 is the label's position in the 1 to 12 range that ShowTool walks through with
        ' SelectToolLbl.
        inti = 12
        ToolSelectDriver(inti)

    End Sub

    Private Sub lstOption01_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOption01.SelectedIndexChanged
        If mblnDrivers = False Then Exit Sub
        ' Passes the raw SelectedIndex, which can be -1 when the selection is cleared while the
        ' flag is True.
        fTools.DriverOn("list", 1, "click", lstOption01.SelectedIndex)
    End Sub

    Private Sub lstOption02_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOption02.SelectedIndexChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("list", 2, "click", lstOption02.SelectedIndex)
    End Sub

    Private Sub lstTaskList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstTaskList.SelectedIndexChanged

        If mblnDrivers = False Then Exit Sub
        ' A cleared selection (-1) would make Items.Item fail, so it is skipped before the lookup.
        If lstTaskList.SelectedIndex < 0 Then Exit Sub

        ' Switching tasks refills controls from code, so handlers are muted while
        ' ActivateTaskRequest runs. The flag is set back to True rather than to a saved value; the
        ' guard above proves it was True on entry.
        mblnDrivers = False
        ' The list shows task labels, so the label is mapped back to its subfolder, and that
        ' subfolder names the task to activate.
        fTools.ActivateTaskRequest(fTools.data.Settings.GetTaskSubfolderByLabel(lstTaskList.Items.Item(lstTaskList.SelectedIndex)))
        mblnDrivers = True

    End Sub

    Private Sub txaOption01_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txaOption01.TextChanged
        If mblnDrivers = False Then Exit Sub
        ' Text areas use the kind "textarea" with their own numbering from 1, separate from the
        ' "text" boxes, so DriverOn gets both the kind and the number.
        fTools.DriverOn("textarea", 1, "change", Me.txaOption01.Text)
    End Sub

    Private Sub txaOption02_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txaOption02.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("textarea", 2, "change", Me.txaOption02.Text)
    End Sub

    Private Sub txaOption03_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txaOption03.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("textarea", 3, "change", Me.txaOption03.Text)
    End Sub

    Private Sub txtOption01_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption01.TextChanged
        If mblnDrivers = False Then Exit Sub
        ' Every keystroke raises TextChanged, so DriverOn receives the whole current text each
        ' time, not just the change.
        fTools.DriverOn("text", 1, "change", Me.txtOption01.Text)
    End Sub

    Private Sub txtOption02_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption02.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 2, "change", Me.txtOption02.Text)
    End Sub

    Private Sub txtOption03_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption03.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 3, "change", Me.txtOption03.Text)
    End Sub

    Private Sub txtOption04_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption04.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 4, "change", Me.txtOption04.Text)
    End Sub

    Private Sub txtOption05_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption05.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 5, "change", Me.txtOption05.Text)
    End Sub

    Private Sub txtOption06_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption06.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 6, "change", Me.txtOption06.Text)
    End Sub

    Private Sub txtOption07_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption07.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 7, "change", Me.txtOption07.Text)
    End Sub

    Private Sub txtOption08_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption08.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 8, "change", Me.txtOption08.Text)
    End Sub

    Private Sub txtOption09_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption09.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 9, "change", Me.txtOption09.Text)
    End Sub

    Private Sub txtOption10_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption10.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 10, "change", Me.txtOption10.Text)
    End Sub

    Private Sub txtOption11_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption11.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 11, "change", Me.txtOption11.Text)
    End Sub

    Private Sub txtOption12_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption12.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 12, "change", Me.txtOption12.Text)
    End Sub

    Private Sub txtOption13_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption13.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 13, "change", Me.txtOption13.Text)
    End Sub

    Private Sub txtOption14_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOption14.TextChanged
        If mblnDrivers = False Then Exit Sub
        fTools.DriverOn("text", 14, "change", Me.txtOption14.Text)
    End Sub

    '-----------------------------------------------------------------------------------------------------
    'text boxes back set
    '-----------------------------------------------------------------------------------------------------
    Friend Sub SetTxtValueBack(ByVal intTxtNo As Short, ByRef strValue As String)
        ' Writes a value into text box number intTxtNo without it being reported to DriverOn as a
        ' user change.
        Dim objValueTxt As System.Windows.Forms.TextBox
        Dim blnOldDriverValue As Boolean

        blnOldDriverValue = mblnDrivers
        objValueTxt = SelectTxt(intTxtNo)
        ' An unknown box number makes SelectTxt return Nothing, and the method returns before it
        ' has touched the flag.
        If objValueTxt Is Nothing Then Exit Sub

        mblnDrivers = False
        objValueTxt.Text = strValue
        ' Restores the caller's flag value instead of forcing True, so a caller that is itself
        ' muted stays muted.
        mblnDrivers = blnOldDriverValue
    End Sub
    '-----------------------------------------------------------------------------------------------------

    Private Sub cmdGenSettings_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGenSettings.Click
        ' Settings are edited from here only in single mode; in the other mode the server data
        ' comes from frmMain's own properties (see RefreshServerList).
        If frmMain.ToolsSingleMode = False Then Exit Sub
        If mblnDrivers = False Then Exit Sub

        ' The button stays disabled while the settings editor runs, so a second click cannot start
        ' a second edit.
        cmdGenSettings.Enabled = False

        frmMain.ToolsSettingsEdit()
        ' Editing may have changed the server entries, so the combo is rebuilt afterwards.
        RefreshServerList()

        cmdGenSettings.Enabled = True
    End Sub

    Public Sub ShowPossibleError(ByRef objError As CError)
        ReadPossibleError(objError)
    End Sub

    ''' <summary>
    ''' Number &lt; 0 is reset to 0 and nothing is shown, 0 does nothing, and any positive number is
    ''' reported. A positive number is written as a log line while a transfer request runs, and
    ''' shown in frmErrorView otherwise.
    ''' </summary>
    Private Sub ReadPossibleError(ByRef objError As CError)
        Dim objErrTmp As CError
        Dim objFrm As frmErrorView

        If objError.Number < 0 Then
            objError.Number = 0
        ElseIf objError.Number Then
            If ftTransfer.UnderRequest Then
                ' Example: Number 5, Description "timeout", ClassName "CFtp", ProcedureName "Open"
                ' gives "ERROR (5): timeout [CFtp.Open]".
                Call fTools.AddFormInfo("ERROR (" & objError.Number & "): " & objError.Description & " [" & objError.ClassName & "." & objError.ProcedureName & "]", False)
            Else
                ' frmErrorView is used through its default form instance, so its fields are set
                ' before it is shown modally.
                objFrm = frmErrorView
                objFrm.Text = fTools.data.Caption & ftLang("frmALL", 1, 9, 1, False)
                objFrm.Descr = objError.Description
                objFrm.Class_Renamed = objError.ClassName
                objFrm.Procd = objError.ProcedureName
                objFrm.Numb = CStr(objError.Number)
                ' Any error raised while showing the dialog is suppressed so that error reporting
                ' cannot raise a second error. Normal error handling resumes right after.
                On Error Resume Next
                objFrm.ShowDialog()
                On Error GoTo 0
                objFrm = Nothing
            End If

            objErrTmp = New CError
            objErrTmp.AdoptContent(objError)
        End If

    End Sub

    ''' <summary>
    ''' Puts the form back to its no-tool-selected state, then shows the available tool labels and,
    ''' if a tool is current, that tool.
    ''' </summary>
    Public Sub SetStartView()
        Dim objTool As MSXML2.IXMLDOMElement
        Dim blnOldDriverValue As Boolean

        blnOldDriverValue = mblnDrivers

        mblnDrivers = False

        lblStartInstruction.Visible = True
        lblToolDescr.Text = ""
        ' The watch-folder button is offered on the start view only in single mode; ShowTool hides
        ' it again.
        cmdWatchFolder.Visible = frmMain.ToolsSingleMode
        txtTaskListCapt.Visible = False
        lstTaskList.Visible = False
        cmdAddTask.Visible = False
        cmdRenameTask.Visible = False
        cmdRemoveTask.Visible = False
        cmdSaveTask.Visible = False
        cmdDuplicateTask.Visible = False

        ' Without a tool list there is nothing to show, so the form counts as not opened and
        ' frmMain hides the tools view.
        If fTools.data.Settings.ToolList Is Nothing Then
            mblnOpened = False
            frmMain.ToolsHide()
            mblnDrivers = blnOldDriverValue
        Else
            ' In "common" run mode every configured tool gets a label. In any other mode only the
            ' current tool's element is shown.
            If fTools.data.RunMode = "common" Then
                For Each objTool In fTools.data.Settings.ToolList
                    ShowToolLblAsNextBy(objTool)
                Next
            Else
                ShowToolLblAsNextBy(fTools.data.Settings.ActualToolElem)
            End If

            If fTools.data.Settings.ActualToolName <> "" Then ShowTool()
            RefreshServerList()

            ' The check box is only ever set here, never cleared, so a False setting leaves its
            ' previous state.
            If fTools.data.Settings.GenWriteProtocol Then chkWriteProtocolFile.CheckState = System.Windows.Forms.CheckState.Checked

            mblnDrivers = blnOldDriverValue
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds cmbServerList and selects the current server, always with handlers muted.
    ''' </summary>
    Public Sub RefreshServerList()
        Dim objServer As MSXML2.IXMLDOMElement
        Dim blnOldDriverValue As Boolean

        blnOldDriverValue = mblnDrivers
        mblnDrivers = False

        cmbServerList.Items.Clear()

        ' Outside single mode the combo holds exactly one entry, the server address taken from
        ' frmMain's properties.
        If frmMain.ToolsSingleMode = False Then
            With frmMain
                objServer = fTools.data.Settings.GetServerElm(.ToolsServerAddress, .ToolsServerLabel, .ToolsServerWorkSubfolder, .ToolsWebRootFolder, .ToolsServerType, .ToolsServerEnforcePwd)
                cmbServerList.Items.Add(.ToolsServerAddress)
            End With
        Else
            ' In single mode there is one entry per server element in the settings, in the
            ' settings' order.
            For Each objServer In fTools.data.Settings.ServerList
                cmbServerList.Items.Add(fTools.data.Settings.GetServerAddressFromElem(objServer))
            Next
        End If

        ActualServerSelectedIndex()
        ' Falls back to the first entry when no entry matched the current server address; an empty
        ' list stays with no selection.
        If cmbServerList.Items.Count > 0 And cmbServerList.SelectedIndex < 0 Then cmbServerList.SelectedIndex = 0

        mblnDrivers = blnOldDriverValue
    End Sub

    ''' <summary>
    ''' Selects the combo entry that matches the current server. The caller has already muted
    ''' handlers, so the saved flag is normally False and is restored as False.
    ''' </summary>
    Private Sub ActualServerSelectedIndex()
        Dim intIdx As Long
        Dim blnOldDriverValue As Boolean

        blnOldDriverValue = mblnDrivers
        mblnDrivers = False

        If frmMain.ToolsSingleMode = False Then
            ' Index 0 is valid here because RefreshServerList always adds one entry in this mode
            ' before calling this method.
            cmbServerList.SelectedIndex = 0
        Else
            For intIdx = 0 To (cmbServerList.Items.Count - 1)
                ' Takes the first entry equal to ActualServerAddress, ignoring case. With no match
                ' the selection is left as it was, which is -1 after the list is cleared.
                If cmbServerList.Items.Item(CInt(intIdx)) = fTools.data.Settings.ActualServerAddress Then
                    cmbServerList.SelectedIndex = intIdx
                    Exit For
                End If
            Next
        End If

        mblnDrivers = blnOldDriverValue
    End Sub

    ''' <summary>
    ''' Highlights the current tool, fills the task list when the tool uses one, lays out the
    ''' description, and builds the option controls with their stored values.
    ''' </summary>
    Public Sub ShowTool()
        Dim lblActualTool As System.Windows.Forms.Label
        Dim objCurrentTaskElem As MSXML2.IXMLDOMElement
        Dim inti As Short
        Dim blnOldDriverValue As Boolean
        Dim intIdx As Short
        Dim lngWLst As Short

        blnOldDriverValue = mblnDrivers
        mblnDrivers = False

        ' Tool labels are numbered 1 to 12, and mstrToolNameList holds the tool name for each
        ' position.
        For inti = 1 To 12
            lblActualTool = SelectToolLbl(inti)
            If mstrToolNameList(inti) = fTools.data.Settings.ActualToolName Then
                ' OLE colour &HFFFFFF is white for the current tool, and &H909090 is grey for all
                ' other tools.
                SelectToolLbl(inti).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                lblActualTool.Text = Trim(lblActualTool.Text)
            Else
                SelectToolLbl(inti).ForeColor = System.Drawing.ColorTranslator.FromOle(&H909090)
                lblActualTool.Text = Trim(lblActualTool.Text)
            End If
        Next

        If fTools.data.Settings.ActualToolUseTaskList Then
            txtTaskListCapt.Visible = True
            lstTaskList.Visible = True
            cmdAddTask.Visible = True
            cmdRenameTask.Visible = True
            cmdRemoveTask.Visible = True
            cmdSaveTask.Visible = True
            cmdDuplicateTask.Visible = True

            ' lngWLst stays 0 when the tool has no task list, so the description then starts at
            ' the left margin.
            lngWLst = lstTaskList.Width * PanIdxW10
            ' The selection is cleared before the items so that no selected item refers to a
            ' removed entry.
            lstTaskList.SelectedIndex = -1
            lstTaskList.Items.Clear()

            For Each objCurrentTaskElem In fTools.data.Settings.ActualToolTaskList
                lstTaskList.Items.Add(objCurrentTaskElem.getAttribute("label"))
                ' Each task's subfolder is added to mstrToolSubfList at the same position as its
                ' label. The last argument is True only for the first task added.
                RpTransfer.rpU.AddStringToArray(mstrToolSubfList, CStr(objCurrentTaskElem.getAttribute("subfolder")), False, False, lstTaskList.Items.Count = 1)
            Next

            For intIdx = 0 To (lstTaskList.Items.Count - 1)
                ' Selects the first task whose subfolder equals the current task subfolder. If
                ' none matches, the list stays with no selection.
                If fTools.data.Settings.GetTaskSubfolderByLabel(lstTaskList.Items.Item(CInt(intIdx))) = fTools.data.Settings.ActualToolTaskSubfolder Then
                    lstTaskList.SelectedIndex = intIdx
                    Exit For
                End If
            Next
        End If

        lblToolDescr.Text = fTools.data.Settings.ActualToolDescr
        ' Example: pctForm width 800 and lngWLst 200 give a width of 800 - 32 - 200 - 100 = 468
        ' and a left of 216, so the description sits to the right of the task list.
        lblToolDescr.Width = pctForm.Width - 32 - lngWLst - 100
        lblToolDescr.Left = 16 + lngWLst

        lblStartInstruction.Visible = False
        cmdWatchFolder.Visible = False
        lblWatchFld.Visible = False

        ' True makes ShowTaskForm also fill the new controls with the task's stored values.
        Call ShowTaskForm(True)

        mblnDrivers = blnOldDriverValue
    End Sub

    ''' <summary>
    ''' Rebuilds the option controls from the current tool's option elements. It fills them from the
    ''' task's values only when blnReadValues is True.
    ''' </summary>
    Public Sub ShowTaskForm(Optional ByRef blnReadValues As Boolean = False)
        Dim objOption As MSXML2.IXMLDOMElement
        Dim blnOldDriverValue As Boolean

        ' Runs before the Nothing check, so the option controls are hidden even when no task is
        ' active.
        Call HideAllOptions()

        If fTools.data.Settings.ActualToolTaskElem Is Nothing Then Exit Sub

        blnOldDriverValue = mblnDrivers

        mblnDrivers = False

        If fTools.data.Settings.ActualToolName <> "" Then
            '---------------------------------------------------------------------------------------------------------------
            'eistenziell Controls in the form of fTools
            '---------------------------------------------------------------------------------------------------------------
            For Each objOption In fTools.data.Settings.ActualToolFrmAllBoxList
                ' The element name selects the kind of control, and its "no" attribute selects
                ' which control of that kind is set. Element names not listed here are skipped.
                Select Case objOption.nodeName
                    Case "text"
                        Call SetControlTxt(RpTransfer.rpU.ConvAttrToInt(objOption, "no"), RpTransfer.rpU.GetAttribute(objOption, "caption"), RpTransfer.rpU.ConvAttrToInt(objOption, "top"), RpTransfer.rpU.ConvAttrToInt(objOption, "left"), RpTransfer.rpU.ConvAttrToInt(objOption, "width"), RpTransfer.rpU.ConvAttrToBln(objOption, "left-lbl"), RpTransfer.rpU.GetAttribute(objOption, "title"), RpTransfer.rpU.GetAttribute(objOption, "selector"))
                    Case "textarea"
                        Call SetControlTxa(RpTransfer.rpU.ConvAttrToInt(objOption, "no"), RpTransfer.rpU.GetAttribute(objOption, "caption"), RpTransfer.rpU.ConvAttrToInt(objOption, "top"), RpTransfer.rpU.ConvAttrToInt(objOption, "left"), RpTransfer.rpU.ConvAttrToInt(objOption, "width"), RpTransfer.rpU.ConvAttrToBln(objOption, "left-lbl"), RpTransfer.rpU.GetAttribute(objOption, "lines"), RpTransfer.rpU.GetAttribute(objOption, "title"))
                    Case "combo"
                        ' Combo and list controls receive their "option" child nodes as their
                        ' entries.
                        Call SetControlCmb(RpTransfer.rpU.ConvAttrToInt(objOption, "no"), RpTransfer.rpU.GetAttribute(objOption, "caption"), RpTransfer.rpU.ConvAttrToInt(objOption, "top"), RpTransfer.rpU.ConvAttrToInt(objOption, "left"), RpTransfer.rpU.ConvAttrToInt(objOption, "width"), RpTransfer.rpU.ConvAttrToBln(objOption, "left-lbl"), RpTransfer.rpU.GetAttribute(objOption, "title"), objOption.selectNodes("option"))
                    Case "list"
                        Call SetControlLst(RpTransfer.rpU.ConvAttrToInt(objOption, "no"), RpTransfer.rpU.GetAttribute(objOption, "caption"), RpTransfer.rpU.ConvAttrToInt(objOption, "top"), RpTransfer.rpU.ConvAttrToInt(objOption, "left"), RpTransfer.rpU.ConvAttrToInt(objOption, "width"), RpTransfer.rpU.ConvAttrToBln(objOption, "height"), RpTransfer.rpU.GetAttribute(objOption, "title"), objOption.selectNodes("option"))
                    Case "check"
                        Call SetControlChk(RpTransfer.rpU.ConvAttrToInt(objOption, "no"), RpTransfer.rpU.GetAttribute(objOption, "caption"), RpTransfer.rpU.ConvAttrToInt(objOption, "top"), RpTransfer.rpU.ConvAttrToInt(objOption, "left"), RpTransfer.rpU.ConvAttrToInt(objOption, "width"), RpTransfer.rpU.ConvAttrToInt(objOption, "height"), RpTransfer.rpU.GetAttribute(objOption, "title"))
                    Case "command"
                        Call SetControlCmd(RpTransfer.rpU.ConvAttrToInt(objOption, "no"), RpTransfer.rpU.GetAttribute(objOption, "caption"), RpTransfer.rpU.ConvAttrToInt(objOption, "top"), RpTransfer.rpU.ConvAttrToInt(objOption, "left"), RpTransfer.rpU.ConvAttrToInt(objOption, "width"), RpTransfer.rpU.ConvAttrToInt(objOption, "height"), RpTransfer.rpU.GetAttribute(objOption, "title"))
                End Select
            Next
            '---------------------------------------------------------------------------------------------------------------
        End If

        ' The flag is restored before the values are read, so ReadTaskFormValues runs with the
        ' caller's flag.
        mblnDrivers = blnOldDriverValue

        '-----------------------------------------------------------------------------------------------------
        'change IS value
        '-----------------------------------------------------------------------------------------------------
        If blnReadValues Then Call ReadTaskFormValues()
        '-----------------------------------------------------------------------------------------------------

    End Sub
    '-----------------------------------------------------------------------------------------------------

    Public Sub ReadTaskFormValues()
        ' Empties every option control and then applies each value node of the current task in
        ' turn.
        Dim objUserValue As MSXML2.IXMLDOMElement

        If fTools.data.Settings.ActualToolTaskElem Is Nothing Then Exit Sub

        ' Clearing first means a control that has no value node for this task does not keep the
        ' previous task's value.
        Call ClearAllOptions()

        For Each objUserValue In fTools.data.Settings.ActualToolTaskValueNdLst
            Call ReadTaskFormSingleValue(objUserValue)
        Next

    End Sub

End Class
