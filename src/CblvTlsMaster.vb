' Coordinates the tools window: it picks a work folder and loads settings at start, switches
' between tools and their tasks, and feeds form input, server logins and XML requests dropped into
' a watch folder to the active tool object. Settings held in mobjData are the shared state, and
' the current tool and task are stored there by name and subfolder. mobjToolMaster is replaced
' whenever a tool is chosen. Tool switches follow one order: close the old driver, resolve unsaved
' task changes, open the tool driver and then the task driver, show the form, and only then call
' the Ready methods. Option Compare Text makes every string comparison here case-insensitive,
' including tool names and the XML root name.
Option Compare Text

Friend Class CblvTlsMaster
  ''' <summary>
  ''' Re-entrancy guard for CheckWatchFolder, so a second call during a scan returns at once.
  ''' </summary>
  Private mblnCheckingFld As Boolean = False
  ''' <summary>
  ''' Re-entrancy guard for Init; a nested call returns True without doing anything.
  ''' </summary>
  Private mblnInitInProgress As Boolean = False
  ''' <summary>
  ''' An empty value disables CheckWatchFolder.
  ''' </summary>
  Private mstrWatchFolder As String = ""
  ''' <summary>
  ''' Stays Nothing until SetToolMasterByToolName recognises a name; only ActivateToolRequest and
  ''' ActivateTaskRequest check for Nothing before using it.
  ''' </summary>
  Private mobjToolMaster As _CblvToolCLASS
  Private mobjData As New CBlvTlsData
  Private mobjClient As New CDatClient
  Private mobjUtils As New CToolUtilities

  Private Sub Class_Initialize_Renamed()
  End Sub

  Public Sub New()
    Class_Initialize_Renamed()
  End Sub
  ''' <summary>
  ''' Returns True when no folder dialog or install step fails. If loading the settings fails in
  ''' multi mode, the folder is installed directly. In single mode the user picks a folder, and a
  ''' second failed load offers to install into it. Answering anything but Yes clears the guard and
  ''' calls Init again, so the folder dialog reappears until a usable folder is chosen or the dialog
  ''' is cancelled, which terminates the tools. Once a stored tool and task are reopened, the start
  ''' view is shown before the Ready calls.
  ''' </summary>
  Public Function Init() As Boolean
    Init = True
    If mblnInitInProgress Then Exit Function
    mblnInitInProgress = True
    ' A work folder given by the main form overrides the stored one before the first load.
    If frmMain.ToolsWorkfolder <> "" Then mobjData.Settings.GenPrgWorkFld = frmMain.ToolsWorkfolder
    If Not mobjData.Settings.Load(False) Then
      If Not frmMain.ToolsSingleMode Then
        Init = InstallFld()
        If Not Init Then Exit Function
      Else
        frmMain.ToolsFolderSelect.SelectedFolder = mobjData.Settings.GenPrgWorkFld
        If Not frmMain.ToolsFolderSelect.ShowSpec(True) Then
          frmMain.ToolsTerminate()
          Exit Function
        End If
        mobjData.Settings.GenPrgWorkFld = frmMain.ToolsFolderSelect.SelectedFolder
        If Not mobjData.Settings.Load(False) Then
          frmTools.Visible = True
          If MsgBox("The folder »" & mobjData.Settings.GenPrgWorkFld &
                    "« is not valid or available work folder. Do you want to install it to run the tools? " &
                    "If no, please select another.", MsgBoxStyle.YesNo, fTools.data.Caption) <> MsgBoxResult.Yes Then
            mblnInitInProgress = False
            Init = Init()
            Exit Function
          End If
          Init = InstallFld()
          If Not Init Then Exit Function
          If Not mobjData.Settings.Load(False) Then
            ShowPossibleError(mobjData.Settings.Error_Renamed)
            frmMain.ToolsTerminate()
            Exit Function
          End If
        End If
      End If
    End If
    fTools.data.CheckInstallAndUpdates()
    ' A stored tool name that cannot be mapped to a tool class ends Init without showing the start
    ' view.
    If mobjData.Settings.ActualToolName <> "" Then
      If Not SetToolMasterByToolName(mobjData.Settings.ActualToolName) Then
        mblnInitInProgress = False
        Exit Function
      End If
      ' If the tool driver fails to open, the stored name is cleared so the next start does not
      ' retry that tool.
      If Not mobjToolMaster.OpenToolDriver Then
        mobjData.Settings.ActualToolName = ""
        frmTools.SetStartView()
        mblnInitInProgress = False
        Exit Function
      End If
      ' A task that fails to open only clears the task subfolder, and the tool stays active.
      If mobjData.Settings.ActualToolTaskSubfolder <> "" Then
        If Not mobjToolMaster.OpenTaskDriver() Then
          mobjData.Settings.ActualToolTaskSubfolder = ""
        End If
      End If
    End If
    frmTools.SetStartView()
    Init = True
    If mobjData.Settings.ActualToolName <> "" Then
      mobjToolMaster.ReadyToolDriver()
    End If
    If mobjData.Settings.ActualToolTaskSubfolder <> "" Then
      mobjToolMaster.ReadyTaskDriver()
    End If
    mblnInitInProgress = False
  End Function
  ''' <summary>
  ''' Returns the installer's result; on failure it also reports the failure and terminates the
  ''' tools.
  ''' </summary>
  Private Function InstallFld() As Boolean
    InstallFld = fTools.data.DoToolsInstallOrUpdate(False)
    If Not InstallFld Then
      MsgBox("The installation failed, please run the tools again or contact support.", MsgBoxStyle.OkOnly, fTools.data.Caption)
      frmMain.ToolsTerminate()
      Exit Function
    End If
  End Function
  ''' <summary>
  ''' Does nothing when the name is empty or already active. Returns without switching if the old
  ''' driver refuses to close or the user cancels saving changed task values.
  ''' </summary>
  Public Sub ActivateToolRequest(ByRef strToolName As String)
    If strToolName = "" Then Exit Sub
    If strToolName <> "" And mobjData.Settings.ActualToolName <> strToolName Then
      If Not mobjToolMaster Is Nothing Then If Not mobjToolMaster.CloseToolDriver() Then Exit Sub
      If Not CloseChangedTaskCheck() Then Exit Sub
      frmTools.ClearAllLists()
      ' An unknown name stops here after the lists are cleared, and the previous tool name remains
      ' in the settings.
      If Not SetToolMasterByToolName(strToolName) Then Exit Sub
      ' The empty name clears the old tool's task first, so the new tool's own task is set.
      mobjData.Settings.ActualToolName = ""
      mobjData.Settings.ActualToolName = strToolName
      If mobjData.Settings.ActualToolName = "" Then Exit Sub
      If Not mobjToolMaster.OpenToolDriver Then
        mobjData.Settings.ActualToolName = ""
        Exit Sub
      End If
      ' If the new tool's task fails to open, the tool name is cleared.
      If mobjData.Settings.ActualToolTaskSubfolder <> "" Then
        If Not mobjToolMaster.OpenTaskDriver Then
          mobjData.Settings.ActualToolName = ""
          Exit Sub
        End If
      End If
      frmTools.ShowTool()
      If mobjData.Settings.ActualToolName <> "" Then mobjToolMaster.ReadyToolDriver()
      If mobjData.Settings.ActualToolTaskSubfolder <> "" Then mobjToolMaster.ReadyTaskDriver()
    End If
  End Sub
  ''' <summary>
  ''' Switches the task within the current tool. An empty or unchanged subfolder is ignored. A task
  ''' that fails to open clears the subfolder, and the form values are read only after a successful
  ''' open.
  ''' </summary>
  Public Sub ActivateTaskRequest(ByRef strTaskSubfolder As String)
    If strTaskSubfolder = "" Then Exit Sub
    If strTaskSubfolder <> "" And mobjData.Settings.ActualToolTaskSubfolder <> strTaskSubfolder Then
      If Not mobjToolMaster Is Nothing Then If Not mobjToolMaster.CloseTaskDriver Then Exit Sub
      If Not CloseChangedTaskCheck() Then Exit Sub
      mobjData.Settings.ActualToolTaskSubfolder = strTaskSubfolder
      If mobjData.Settings.ActualToolTaskSubfolder = "" Then Exit Sub
      If Not mobjToolMaster.OpenTaskDriver() Then
        mobjData.Settings.ActualToolTaskSubfolder = ""
        Exit Sub
      Else
        frmTools.ReadTaskFormValues()
      End If
      If mobjData.Settings.ActualToolName <> "" Then mobjToolMaster.ReadyToolDriver()
      If mobjData.Settings.ActualToolTaskSubfolder <> "" Then mobjToolMaster.ReadyTaskDriver()
    End If
  End Sub
  ''' <summary>
  ''' The add and duplicate requests pass True as blnExistCheck and rename passes False.
  ''' TaskTicketInserting hands the negated flag to ActualToolExistTask.
  ''' </summary>
  Public Function AddTaskRequest(ByRef strSubFolder As String, ByRef strLabel As String) As Boolean
    Dim blnByDuplication As Boolean = False
    If Not TaskTicketInserting(strSubFolder, strLabel, True, blnByDuplication) Then Exit Function
    AddTaskRequest = True
  End Function
  Public Function RenameTaskRequest(ByRef strSubFolder As String, ByRef strLabel As String) As Boolean
    Dim blnByDuplication As Boolean = False
    If Not TaskTicketInserting(strSubFolder, strLabel, False, blnByDuplication) Then
    Else
      RenameTaskRequest = True
    End If
  End Function
  ''' <summary>
  ''' Duplication also makes TaskTicketInserting save the current task values under the new
  ''' subfolder before switching to it.
  ''' </summary>
  Public Function DuplicateTaskRequest(ByRef strSubFolder As String, ByRef strLabel As String) As Boolean
    Dim blnByDuplication As Boolean = True
    If Not TaskTicketInserting(strSubFolder, strLabel, True, blnByDuplication) Then
      Exit Function
    Else
      DuplicateTaskRequest = True
    End If
  End Function

  ''' <summary>
  ''' Routes one form event to the active tool. A source type such as "selector:A" first opens a
  ''' picker chosen by the text after the colon in the box's selector setting. The picked value
  ''' replaces the box text, or for type "A" with existing text is appended with the picker's
  ''' delimiter (doc-type "x" plus "y" gives "x|y", branch-id gives "x,y"). The event is then resent
  ''' as a text "change". Parameters are ByRef, so the caller sees the rewritten type, number, event
  ''' and value.
  ''' </summary>
  Public Sub DriverOn(ByRef strSourceType As String, ByRef intSourceNo As Short, ByRef strEventType As String, Optional ByRef strValue As String = "")
    Dim strLabel As String = ""
    Dim strNewValue As String = ""
    Dim strDelim As String = ";"
    If rpU.StartsWith(strSourceType, "selector:") Then
      strSourceType = rpU.SubstrAfter(strSourceType, ":")
      ' Maps the selector's number to the text box it fills; zero or less means no such box.
      intSourceNo = frmTools.GetSelectorTxtBoxNo(strSourceType, intSourceNo)
      If intSourceNo <= 0 Then Exit Sub
      strValue = Trim(mobjData.Settings.ActualToolTaskValueGet("text", intSourceNo))
      strLabel = mobjData.Settings.ActualToolFrmGetBoxLabel("text", intSourceNo)
      Select Case rpU.SubstrAfter(mobjData.Settings.ActualToolFrmGetBoxSelector("text", intSourceNo), ":")
        Case "doc-type"
          dlgDocTypes.Caption = strLabel
          dlgDocTypes.ShowDialog()
          If dlgDocTypes.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
          strNewValue = dlgDocTypes.SelectedType
          strDelim = "|"
        Case "branch-id"
          dlgBranchIds.Caption = strLabel
          dlgBranchIds.ShowDialog()
          If dlgBranchIds.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
          strNewValue = dlgBranchIds.SelectedIds
          strDelim = ","
        Case "folder-ref"
          frmMain.ToolsFolderSelect.Text = strLabel
          frmMain.ToolsFolderSelect.SelectedFolder = strValue
          If Not frmMain.ToolsFolderSelect.ShowSpec(True) Then Exit Sub
          strNewValue = frmMain.ToolsFolderSelect.SelectedFolder
        Case "file-ref"
          strNewValue = frmMain.ChooseFile(strLabel, rpU.GetFileNmAndWay(strValue)(0), rpU.GetFileNmAndWay(strValue)(1),
                                           "All files (*.*)|*.*", False)
          If strNewValue = "" Then Exit Sub
      End Select
      ' Because of Option Compare Text, a lowercase "a" also selects appending.
      If strSourceType = "A" And Trim(strValue) <> "" Then
        strValue = strValue & strDelim & strNewValue
      Else
        strValue = strNewValue
      End If
      frmTools.SetTxtValueBack(intSourceNo, strValue)
      strSourceType = "text"
      strEventType = "change"
    End If
    ' If the tool rejects the input, the box is reset to the stored task value. Accepted values
    ' are stored, except for commands, which have no stored value.
    If Not mobjToolMaster.InputDriver(strSourceType, mobjData.Settings.ActualToolFrmGetBoxName(strSourceType, intSourceNo), strEventType, strValue) Then
      frmTools.SetBoxValue(strSourceType, intSourceNo, mobjData.Settings.ActualToolTaskValueGet(strSourceType, intSourceNo))
    Else
      If strSourceType <> "command" Then
        mobjData.Settings.ActualToolTaskValueSet(strSourceType, intSourceNo, strValue)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Only acts in single mode. The previous task is checked for unsaved changes, then the address
  ''' is stored both as the current and as the last server, so it is saved for the next start.
  ''' </summary>
  Public Sub SelectServerDriver(ByRef strAddress As String)
    If Not frmMain.ToolsSingleMode Then Exit Sub
    If strAddress <> mobjData.Settings.ActualServerAddress Then
      CloseChangedTaskCheck(True)
      mobjData.Settings.ActualServerAddress = strAddress
      mobjData.Settings.GenLastServer = strAddress
      mobjData.Settings.Save()
      frmTools.ShowTool()
    End If
  End Sub
  ''' <summary>
  ''' Each Task...Driver first requires a tool that uses a task list. Add and duplicate resolve
  ''' unsaved changes before the name dialog opens, and rename leaves that to TaskTicketInserting
  ''' when the subfolder changes.
  ''' </summary>
  Public Sub TaskAddDriver()
    If Not mobjData.Settings.ActualToolUseTaskList Then
      alert(ftLang("CblvFTsMaster", 1, 1, 1, False))
    Else
      If Not CloseChangedTaskCheck() Then Exit Sub
      frmToolTaskNm.EditMode = "add"
      frmToolTaskNm.ShowDialog()
    End If
  End Sub
  Public Sub TaskRenameDriver()
    If Not mobjData.Settings.ActualToolUseTaskList Then
      alert(ftLang("CblvFTsMaster", 1, 2, 1, False))
    Else
      frmToolTaskNm.EditMode = "rename"
      frmToolTaskNm.ShowDialog()
    End If
  End Sub
  Public Sub TaskDuplicateDriver()
    If Not mobjData.Settings.ActualToolUseTaskList Then
      alert(ftLang("CblvFTsMaster", 1, 3, 1, False))
    Else
      If Not CloseChangedTaskCheck() Then
      Else
        frmToolTaskNm.EditMode = "duplicate"
        frmToolTaskNm.ShowDialog()
      End If
    End If
  End Sub
  ''' <summary>
  ''' After the user confirms, the current task is removed, the settings are saved and the tool view
  ''' is redrawn. A failed removal only shows an alert.
  ''' </summary>
  Public Sub TaskRemoveDriver()
    If Not mobjData.Settings.ActualToolUseTaskList Then
      alert(ftLang("CblvFTsMaster", 1, 4, 1, False))
    Else
      If ConfirmAsk(ftLang("CblvFTsMaster", 1, 5, 1, False), True) = MsgBoxResult.Yes Then
        If Not mobjData.Settings.ActualToolTaskRemove() Then
          alert(ftLang("CblvFTsMaster", 1, 6, 1, False))
        Else
          mobjData.Settings.Save()
          frmTools.ShowTool()
        End If
      End If
    End If
  End Sub
  Public Sub ToWriteProtocolRequest(ByRef blnToWrite As Boolean)
    mobjData.Settings.GenWriteProtocol = blnToWrite
  End Sub

  ''' <summary>
  ''' Processes each *.xml file in the watch folder in listing order. A file is loaded with up to 60
  ''' attempts 50 ms apart (about 3 s), which gives files that are still being written time to
  ''' finish. A loaded file is copied into the request-backup subfolder and then deleted, and only
  ''' then are its requests run. A failed load or copy leaves the file in place for a later call. A
  ''' failed delete stops the scan of the remaining files.
  ''' </summary>
  Public Sub CheckWatchFolder()
    Dim objDoc As New MSXML2.DOMDocument60
    Dim objReqNodeElm As MSXML2.IXMLDOMElement
    Dim objReqNodeList As MSXML2.IXMLDOMNodeList
    Dim strFiles() As String
    Dim lngTim As Long, lngI As Long
    Dim blnProc As Boolean
    If mblnCheckingFld Then Exit Sub
    If mstrWatchFolder = "" Then Exit Sub
    mblnCheckingFld = True
    objDoc.async = False
    strFiles = fTools.Utils.MakeFolderContList(mstrWatchFolder, False, "*.xml")
    ' The short pauses before and after the scan let file writes settle.
    Threading.Thread.Sleep(100)
    For lngI = 0 To UBound(strFiles)
      If strFiles(lngI) <> "" And strFiles(lngI) <> "." And strFiles(lngI) <> ".." Then
        lngTim = 60
        Do Until objDoc.load(mstrWatchFolder & "\" & strFiles(lngI)) Or lngTim <= 0
          lngTim -= 1
          Threading.Thread.Sleep(50)
        Loop
        If lngTim <= 0 Then
          fTools.AddFormInfo(ftLang("CblvFTsMaster", 1, 7, 1, False) & strFiles(lngI) & ftLang("CblvFTsMaster", 1, 7, 2, False) &
                      objDoc.parseError.reason, False)
          blnProc = False
        Else
          blnProc = True
        End If
        If blnProc Then
          blnProc = rpU.CopyFile(mstrWatchFolder & "\" & strFiles(lngI), mstrWatchFolder & "\request-backup\" & strFiles(lngI),
                                          False)
          If Not blnProc Then
            fTools.AddFormInfo(ftLang("CblvFTsMaster", 1, 8, 1, False) & strFiles(lngI) & ftLang("CblvFTsMaster", 1, 8, 2, False),
                               False)
          End If
        End If
        If blnProc Then
          blnProc = rpU.RemoveFile(mstrWatchFolder & "\" & strFiles(lngI))
          If Not blnProc Then
            fTools.AddFormInfo(ftLang("CblvFTsMaster", 1, 9, 1, False) & strFiles(lngI) & ftLang("CblvFTsMaster", 1, 9, 2, False),
                               False)
            Exit For
          End If
        End If
        ' Only a root element named alvaro-tools-request is acted on, but files with any other
        ' root have already been backed up and removed. Each child element's name selects the tool
        ' that runs it.
        If blnProc And Not objDoc.documentElement Is Nothing Then
          If objDoc.documentElement.nodeName = "alvaro-tools-request" Then
            fTools.AddFormInfo(ftLang("CblvFTsMaster", 2, 1, 1, False) & strFiles(lngI), False)
            objReqNodeList = objDoc.documentElement.selectNodes("*")
            For Each objReqNodeElm In objReqNodeList
              RealizeRequestNode(objReqNodeElm)
            Next
            fTools.AddFormInfo(ftLang("CblvFTsMaster", 2, 2, 1, False) & strFiles(lngI) & ftLang("CblvFTsMaster", 2, 2, 2, False),
                               False)
          End If
        End If
      End If
    Next
    Threading.Thread.Sleep(100)
    mblnCheckingFld = False
  End Sub

  ''' <summary>
  ''' Uses the element's name as the tool name and exposes the element through RequestElem while the
  ''' tool's main driver runs, then clears it. Failures are logged, not shown.
  ''' </summary>
  Public Sub RealizeRequestNode(ByRef objReqNodeElm As MSXML2.IXMLDOMElement)
    mobjData.Settings.ActualToolName = objReqNodeElm.nodeName
    mobjData.RequestElem = objReqNodeElm
    If Not SetToolMasterByToolName(mobjData.Settings.ActualToolName) Then
      mblnInitInProgress = False
    Else
      If Not mobjToolMaster.RunToolMainDriver() Then
        LogPossibleError(mobjToolMaster.Error_Renamed)
      End If
      mobjData.RequestElem = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Returns True and creates a fresh tool object for each known name. For an unknown name it
  ''' returns False and leaves mobjToolMaster unchanged. Name matching ignores case.
  ''' </summary>
  Private Function SetToolMasterByToolName(ByRef strToolName As String) As Boolean
    Select Case strToolName
      Case "duplicity-reducer"
        mobjToolMaster = New CblvToolDuplicity
        Return True
      Case "document-recounter"
        mobjToolMaster = New CblvToolRecounter
        Return True
      Case "branch-transfer"
        mobjToolMaster = New CblvToolBranchTransfer
        Return True
      Case "brimeria-creator"
        mobjToolMaster = New CblvToolBrimeriaCreator
        Return True
      Case "csv-import"
        mobjToolMaster = New CblvToolCsvImport
        Return True
      Case "csv-filling"
        mobjToolMaster = New CblvToolCsvFilling()
        Return True
      Case "csv-export"
        mobjToolMaster = New CblvToolCsvExport()
        Return True
      Case "add-attachs"
        mobjToolMaster = New CblvToolAddAttachs
        Return True
      Case "export-files"
        mobjToolMaster = New CblvToolExportFiles
        Return True
      Case "requests-sending"
        mobjToolMaster = New CblvToolReqResp
        Return True
      Case "look-for-xds-ids"
        mobjToolMaster = New CblvToolLookForXdsIds
        Return True
      Case "update-tab-settings"
        mobjToolMaster = New CblvToolSettsUpdate
        Return True
    End Select

  End Function
  ''' <summary>
  ''' Checks, in order, that a tool is active, that both texts are non-blank, that the subfolder is
  ''' a valid name not reserved for app data or temps, and that no such task exists. When the
  ''' subfolder is the current one, only the label changes (a rename). Otherwise unsaved changes are
  ''' resolved, a duplicate first saves the current values under the new subfolder, and the new task
  ''' is opened. Returns True even if saving the settings fails, after an alert.
  ''' </summary>
  Private Function TaskTicketInserting(ByRef strSubFolder As String, ByRef strLabel As String, Optional ByRef blnExistCheck As Boolean = False, Optional ByRef blnByDuplication As Boolean = False) As Boolean
    If mobjData.Settings.ActualToolElem Is Nothing Then
      alert(ftLang("CblvFTsMaster", 2, 3, 1, False))
      Exit Function
    End If
    If Trim(strSubFolder) = "" Or Trim(strLabel) = "" Then
      alert(ftLang("CblvFTsMaster", 2, 4, 1, False))
      Exit Function
    End If
    If Not rpU.IsItValidQName(strSubFolder, False, False, True) Then
      alert(ftLang("CblvFTsMaster", 2, 5, 1, False))
      Exit Function
    End If
    If strSubFolder = mobjData.Settings.RpSysNameSetts.SfAppData Then
      alert(ftLang("CblvFTsMaster", 2, 6, 1, False) & strSubFolder & ftLang("CblvFTsMaster", 2, 6, 2, False))
      Exit Function
    End If
    If strSubFolder = mobjData.Settings.RpSysNameSetts.SfTemps Then
      alert(ftLang("CblvFTsMaster", 2, 7, 1, False) & strSubFolder & ftLang("CblvFTsMaster", 2, 7, 2, False))
      Exit Function
    End If
    If mobjData.Settings.ActualToolExistTask(strSubFolder, strLabel, Not blnExistCheck) Then
      alert(ftLang("CblvFTsMaster", 2, 8, 1, False))
      Exit Function
    End If
    ' Computed before the subfolder changes, so the Ready calls at the end run only when another
    ' task was opened.
    Dim blnNewSubfolder As Boolean = (mobjData.Settings.ActualToolTaskSubfolder <> strSubFolder)
    If blnNewSubfolder Then
      If Not CloseChangedTaskCheck(False) Then Exit Function
      If blnByDuplication Then
        If Not mobjData.Settings.ActualToolTaskSaveAs(strSubFolder) Then
          mobjData.Settings.ActualToolTaskSubfolder = ""
          Exit Function
        End If
      End If
      frmTools.ClearAllLists()
      mobjData.Settings.ActualToolTaskSubfolder = strSubFolder
      If mobjData.Settings.ActualToolTaskSubfolder = "" Then Exit Function
      If Not mobjToolMaster.OpenTaskDriver() Then
        mobjData.Settings.ActualToolTaskSubfolder = ""
        Exit Function
      End If
    End If
    mobjData.Settings.ActualToolTaskLabel = strLabel
    mobjData.Settings.LastInsertedLabel = strLabel
    frmTools.ShowTool()
    If Not mobjData.Settings.Save() Then
      alert(ftLang("CblvFTsMaster", 2, 9, 1, False))
    End If
    TaskTicketInserting = True
    If blnNewSubfolder Then
      If mobjData.Settings.ActualToolName <> "" Then mobjToolMaster.ReadyToolDriver()
      If mobjData.Settings.ActualToolTaskSubfolder <> "" Then mobjToolMaster.ReadyTaskDriver()
    End If
  End Function
  ''' <summary>
  ''' Returns True when nothing changed, when the user saves successfully, or when the user discards
  ''' the changes with No. Returns False on Cancel or when either save fails. blnOnlyYesNo is
  ''' negated before it is passed to ConfirmAsk.
  ''' </summary>
  Public Function CloseChangedTaskCheck(Optional ByRef blnOnlyYesNo As Boolean = False) As Boolean
    If mobjData.Settings.ActualToolTaskValsChanged Then
      Select Case ConfirmAsk(ftLang("CblvFTsMaster", 3, 1, 1, False), Not blnOnlyYesNo)
        Case MsgBoxResult.Yes
          If Not mobjData.Settings.ActualToolTaskSave Then Exit Function
          If Not mobjData.Settings.Save Then Exit Function
        Case MsgBoxResult.No
          mobjData.Settings.SetAsNoChanges()
        Case MsgBoxResult.Cancel
          Exit Function
      End Select
    End If
    Return True

  End Function
  ''' <summary>
  ''' When the client is bound to a different non-empty address than the settings, it logs off there
  ''' and logs in again. A client already online at the same address returns True at once. Otherwise
  ''' it copies the server settings to the client and logs in. Returns False if the login fails,
  ''' after an alert.
  ''' </summary>
  Public Function ServerLogin() As Boolean
    If fTools.Client.FxnServerAddress <> "" And mobjData.Settings.ActualServerAddress <> "" And fTools.Client.FxnServerAddress <> mobjData.Settings.ActualServerAddress Then
      AddFormInfo(ftLang("CblvFTsMaster", 3, 2, 1, False) & fTools.Client.FxnServerAddress)
      fTools.Client.LogoffServer(True)
    ElseIf fTools.Client.OnLine Then
      Return True
    End If

    AddFormInfo(ftLang("CblvFTsMaster", 3, 3, 1, False) & mobjData.Settings.ActualServerAddress &
                ftLang("CblvFTsMaster", 3, 3, 2, False) & fTools.data.PrgVersion & "/" & fTools.data.PrgYear & ")", False)
    fTools.Client.FxnServerAddress = mobjData.Settings.ActualServerAddress
    fTools.Client.FxnCombinatedAuth = mobjData.Settings.ActualServerCombinatedAuth
    fTools.Client.EnforcePassword = mobjData.Settings.ActualServerEnforcePsw
    fTools.Client.FxnServerType = mobjData.Settings.ActualServerType
    If Not fTools.Client.LoginToServer(True) Then
      AddFormInfo(ftLang("CblvFTsMaster", 3, 4, 1, False) & fTools.Client.sError, True)
    Else
      AddFormInfo(ftLang("CblvFTsMaster", 3, 5, 1, False) & fTools.Client.UserWholeName & ftLang("CblvFTsMaster", 3, 5, 2, False) & mobjData.Settings.ActualServerAddress, False)
      Return True
    End If

  End Function
  ''' <summary>
  ''' Writes the text to the form's info list, and also shows it as an alert when blnMakeAlert is
  ''' set.
  ''' </summary>
  Public Sub AddFormInfo(ByRef strText As String, Optional ByRef blnMakeAlert As Boolean = False)
    frmTools.AddInfo(strText)
    If blnMakeAlert Then alert(strText)
  End Sub
  Public Sub ShowPossibleError(ByRef objError As CError)
    frmTools.ShowPossibleError(objError)
  End Sub

  Public ReadOnly Property Tool() As _CblvToolCLASS
    Get
      Tool = mobjToolMaster
    End Get
  End Property
  Public ReadOnly Property data() As CBlvTlsData
    Get
      data = mobjData
    End Get
  End Property
  ''' <summary>
  ''' Each read re-syncs the client with the server in the settings. When the addresses differ, an
  ''' online client is logged off, the settings are copied in, and a login is attempted. The result
  ''' of the login is not checked here, so callers receive the client whether or not it is online.
  ''' </summary>
  Public ReadOnly Property Client() As CDatClient
    Get
      With mobjClient
        If .FxnServerAddress <> mobjData.Settings.ActualServerAddress Then
          If .FxnServerAddress <> "" And .OnLine Then
            .LogoffServer(True)
          End If
          .EnforcePassword = mobjData.Settings.ActualServerEnforcePsw
          .FxnCombinatedAuth = mobjData.Settings.ActualServerCombinatedAuth
          .FxnServerAddress = mobjData.Settings.ActualServerAddress
          .FxnServerType = mobjData.Settings.ActualServerType
          .LoginToServer(True)
        End If
      End With
      Client = mobjClient
    End Get
  End Property
  Public ReadOnly Property Utils() As CToolUtilities
    Get
      Utils = mobjUtils
    End Get
  End Property
  Public Property WatchFolder() As String
    Get
      WatchFolder = mstrWatchFolder
    End Get
    Set(ByVal strData As String)
      mstrWatchFolder = strData
    End Set
  End Property

  ''' <summary>
  ''' Formats the error as, for example, "ERROR (5): text [Class.Proc]". The line goes to the form
  ''' when UnderRequest is set and to the protocol otherwise.
  ''' </summary>
  Public Sub LogPossibleError(ByRef objError As CError)
    Dim strMessage As String
    strMessage = "ERROR (" & CStr(objError.Number) & "): " & objError.Description & " [" &
                 objError.ClassName & "." & objError.ProcedureName & "]"
    If UnderRequest Then
      AddFormInfo(strMessage)
    Else
      data.AddProtLine(strMessage, False)
    End If
  End Sub
End Class
