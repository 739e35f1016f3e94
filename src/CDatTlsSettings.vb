Option Compare Text
Option Explicit On

Friend Class CDatTlsSettings

    Private mobjLang As New CdatTlsXML
    Private mobjBdSystNms As New CdatRpSystemNames
    Private mstrLastInserted As String = ""
    Private mblnFileUsed As Boolean
    Private mobjTaskInputs As New CdatTlsXML
    Private mstrFoundWorkFld As String
    Private mobjError As New CError

    Private mobjSetts As New CdatTlsXML
    Private mblnTInpChng As Boolean
    Private mobjFUS As New CdatTlsXML
    Private mblnChng As Boolean

    Private mobjActToolElm As MSXML2.IXMLDOMElement
    Private mstrActToolNm As String
    Private mobjActTaskElm As MSXML2.IXMLDOMElement
    Private mstrActTaskSf As String
    Private mobjActSrvElm As MSXML2.IXMLDOMElement
    Private mstrActSrvAdr As String

    Public Sub SetAsNew()
        mobjSetts.LoadByXML("main-settings", _
                "<?xml version='1.0' encoding='utf-8'?>" _
            & "<quavarel-tools-settings>" _
                & "<general prg-work-folder=''>" _
                    & "<server-list/>" _
                & "</general>" _
                & "<tools/>" _
                & "<tool-tasks/>" _
            & "</quavarel-tools-settings>")
        mobjActToolElm = Nothing : mstrActToolNm = ""
        mobjActTaskElm = Nothing : mstrActTaskSf = ""
        mobjActSrvElm = Nothing : mstrActSrvAdr = ""
        ' In multi-tool mode the server address comes from frmMain, even though no server element
        ' exists yet.
        If Not frmMain.ToolsSingleMode Then mstrActSrvAdr = frmMain.ToolsServerAddress
        mblnFileUsed = False : mblnChng = False
    End Sub

    Public Sub SetAsNoChanges()
        mblnTInpChng = False
    End Sub

    Public Function Load(Optional ByRef blnOnlyRefresh As Boolean = False) As Boolean
        'Load from file the configured tools lists.
        'Set the current tool elements.

        Dim blnShift As Boolean
        Dim lstrMap() As String
        Dim intCase As Short
        Dim strStart As String
        Dim strPath As String
        Dim objTlsList As New CdatTlsXML

        ' Load needs a working folder before anything is read. When GenPrgWorkFld is empty, Load
        ' returns False with an error.
        If GenPrgWorkFld = "" Then
            mobjError.AdoptContent(ftTransfer.fTools.data.GenerateError001( _
                    ftLang("CDat", 1, 5, 1) & ftLang("CDat", 1, 5, 2)))
            Exit Function
        End If
        'mobjSetts
        If Not mobjSetts.Load("main-settings") Then
            mobjError.AdoptContent(mobjSetts.Error_Renamed)
            Load = False : Exit Function
        End If
        'objTlsList - Load the main tools list.
        If Not objTlsList.Load("main-tools-list") Then
            mobjError.AdoptContent(objTlsList.Error_Renamed)
            Load = False : Exit Function
        End If
        'If exists in "mobjSetts" an element "tools", remove it.
        If Not mobjSetts.SelectSingleNode("/*/tools") Is Nothing Then _
                mobjSetts.DocumentElement.removeChild(mobjSetts.SelectSingleNode("/*/tools"))
        'Add it from the main tools list.
        mobjSetts.DocumentElement.appendChild(objTlsList.DocumentElement)
        objTlsList = Nothing
        ' mblnFileUsed makes Reset_Renamed reload from file instead of starting empty.
        mblnChng = False : mblnFileUsed = True
        'Set the working folder.
        If Not frmMain.ToolsSingleMode Then
            GenPrgWorkFld = frmMain.ToolsWorkfolder
        Else
            If mstrFoundWorkFld <> "" Then GenPrgWorkFld = mstrFoundWorkFld
        End If
        'Load the system names.
        If Not mobjBdSystNms.Load(GenPrgWorkFld) Then
            mobjError.AdoptContent(ftTransfer.fTools.data.GenerateError001(mobjBdSystNms.LoadErrStr))
            Load = False : Exit Function
        End If
        'mobjLang
        If Not mobjLang.Load("main-lang") Then
            mobjError.AdoptContent(mobjLang.Error_Renamed)
            Load = False : Exit Function
        End If
        If Not blnOnlyRefresh Then
            'Initialize the items related to the actual task (and tool).
            If Not frmMain.ToolsSingleMode Then
                mstrActSrvAdr = frmMain.ToolsServerAddress
            Else
                ' In single mode the tool, server and task are read from the current folder below
                ' the working folder. For a working folder W and a current folder
                ' W\toolA\srvsub\task1, the map is {toolA, srvsub, task1}: item 0 names the tool,
                ' item 1 is first tried as a server work-subfolder, and intCase becomes the index
                ' of the task folder.
                blnShift = rpU.StartsWith(CurDir, GenPrgWorkFld)
                If blnShift Then
                    strPath = rpU.StrongSubstraction(CurDir, GenPrgWorkFld & "\")
                    If strPath <> "" Then
                        lstrMap = Split(strPath, "\")
                        If UBound(lstrMap) > 0 Then
                            'The above array has at least 2 elements.
                            'The second corresponds to the server routine.
                            If SetServerByFolder(lstrMap(1)) Then
                                intCase = 2
                            Else
                                ' With no argument, this looks for a server whose work-subfolder
                                ' is empty.
                                If SetServerByFolder() Then intCase = 1
                            End If
                            ' Without a server from the folders, the last used server is tried
                            ' first, then the first listed server.
                            If intCase = 0 Then
                                'Choosing a server can not be determined by
                                'the second folder.
                                'If the server exists and if the last found server,
                                'as being hold in global currents, is still existing
                                'in the tool file, then place it.
                                If GenLastServer <> "" Then ActualServerAddress = GenLastServer
                                'In any case, if still does not have set a server.
                                If ActualServerAddress = "" Then SetFirstServer()
                            End If
                        End If
                        'Choose the tool folder by the first folder on the relative map.
                        ActualToolName = lstrMap(0)
                        'ActualToolName - When returns a valid tool-name,
                        'change the "RunMode".
                        If ActualToolName <> "" Then
                            'Supose the "single-tool" run mode.
                            ftTransfer.fTools.data.RunMode = "single-tool"
                            ' A tool without a task list runs as a single task as soon as a server
                            ' was found from the folders. Otherwise the task is taken from the map
                            ' only when the map has an item at index intCase.
                            If intCase > 0 And Not ActualToolUseTaskList() Then
                                'Change the run mode if the last folder
                                'contains the identification file.
                                ftTransfer.fTools.data.RunMode = "single-task"
                            ElseIf intCase > 0 And _
                                    (Not ActualToolUseTaskList Or _
                                    UBound(lstrMap) >= intCase) Then
                                'Choose the task folder by the last folder.
                                'Does not discrimes if from the server or
                                'the main tools list.
                                ActualToolTaskSubfolder = lstrMap(intCase)
                                'ActualToolTaskSubfolder - When returns a valid task-name,
                                'change the "RunMode".
                                If ActualToolTaskSubfolder <> "" Then _
                                        ftTransfer.fTools.data.RunMode = "single-task"
                            End If
                        End If
                    End If
                End If
            End If
            'Tasks.
            If ActualServerAddress = "" And GenLastServer <> "" Then
                'It is the case of Runmode = "single-task"
                ActualServerAddress = GenLastServer
            End If
            'Use the first server.
            If ActualServerAddress = "" Then SetFirstServer()
        Else
            'Refresh the current Tool (but not change the selected task).
            If mstrActToolNm <> "" Then
                ' The Actual* setters return early when the value equals the cached one, so the
                ' cached name and element are cleared first; reassigning the same name then looks
                ' it up again in the freshly reloaded document instead of keeping an element from
                ' the old one.
                strStart = mstrActToolNm
                mobjActToolElm = Nothing : mstrActToolNm = ""
                ActualToolName = strStart
            End If
            'Refresh the current Task (but not change the selected task).
            If mstrActTaskSf <> "" Then
                strStart = mstrActTaskSf
                mobjActTaskElm = Nothing : mstrActTaskSf = ""
                ActualToolTaskSubfolder = strStart
            End If
            'Refresh the current Server (but do not change the selected server).
            If mstrActSrvAdr <> "" Then
                strStart = mstrActSrvAdr
                mobjActSrvElm = Nothing : mstrActSrvAdr = ""
                ActualServerAddress = strStart
            End If
        End If
        Return True
    End Function

    Public Function Save() As Boolean
        Dim objElm As MSXML2.IXMLDOMElement
        Dim objTList As New CdatTlsXML

        'Remove temporary the tools list and return.
        objElm = DirectCast(mobjSetts.DocumentElement.selectSingleNode("tools"), MSXML2.IXMLDOMElement)
        If Not objElm Is Nothing Then
            objTList.SetAsNew("main-tools-list")
            objElm = CType(objTList.DOM.appendChild(objElm), MSXML2.IXMLDOMElement)
        End If

        'Save settings
        If frmMain.ToolsSingleMode Then
            Save = mobjSetts.Save("main-settings")
            If Not Save Then
                mobjError.AdoptContent(mobjSetts.Error_Renamed)
            Else
                mblnChng = True : mblnFileUsed = True
            End If
        Else
            Save = True
        End If

        'Set back the tools list (first temporary removed).
        If Not objElm Is Nothing Then mobjSetts.DocumentElement.appendChild(objElm)

        'Save changes in actual tool task list and events.
        If Not SaveActualTaskListToFile() Then Save = False
    End Function

    Public Sub Reset_Renamed()
        ' After a load, a reset refreshes from file and keeps the current tool, task and server;
        ' otherwise the settings start empty.
        If mblnFileUsed Then
            Call Load(True)
        Else
            Call SetAsNew()
        End If
    End Sub
#Region "GENERAL SECTION"
    Public ReadOnly Property FusReplicatorDevelop() As Boolean
        Get
            ' The result is True only if the fragment is found after position 1; a path that
            ' starts with it does not count.
            Return (InStr(mobjFUS.FolderIn, "Sources\1-Replikator\work-folder-zero\tools", CompareMethod.Text) > 1)
        End Get
    End Property

    Public Property GenPrgWorkFld() As String
        Get
            ' In multi-tool mode the folder set on frmMain always wins, and the cached search
            ' result is dropped.
            If Not frmMain.ToolsSingleMode And frmMain.ToolsWorkfolder <> "" Then
                mstrFoundWorkFld = ""
                Return frmMain.ToolsWorkfolder
            End If
            If Not Loaded Then
                If mstrFoundWorkFld <> "" Then Return mstrFoundWorkFld
                mstrFoundWorkFld = ftTransfer.fTools.data.InitWorkFolder
                If mstrFoundWorkFld <> "" Then Return mstrFoundWorkFld
                'Search for.
                mstrFoundWorkFld = CurDir()
                ' The search walks up from the current folder. It stops at the first folder that
                ' holds both the main settings file and the system names file, or when no
                ' backslash is left.
                Do Until mstrFoundWorkFld = ""
                    'Not found before, try old folders.
                    If InStr(1, mstrFoundWorkFld, "\", CompareMethod.Text) = 0 Then
                        mstrFoundWorkFld = ""
                    Else
                        ' A trailing backslash is removed first so that SubstrBeforeLast goes up
                        ' one level instead of only removing the slash.
                        If rpU.SubstrAfterLast(mstrFoundWorkFld, "\") = "" Then _
                                mstrFoundWorkFld = Mid(mstrFoundWorkFld, 1, Len(mstrFoundWorkFld) - 1)
                        If rpU.MyDir(mstrFoundWorkFld & "\" & mobjSetts.ConstMainSettsFileName) = _
                                mobjSetts.ConstMainSettsFileName _
                                And rpU.MyDir(mstrFoundWorkFld & "\" & mobjBdSystNms.SystemFileName) = _
                                mobjBdSystNms.SystemFileName Then
                            'Found an the "/work-folder-zero/" in actual or
                            'older directories, if exist the master file and
                            'system names file.
                            Exit Do
                        End If
                        'No found, search in the parent folder.
                        mstrFoundWorkFld = rpU.SubstrBeforeLast(mstrFoundWorkFld, "\")
                    End If
                Loop
                ' The saved user setting is the last fallback, and it is accepted only if both
                ' files exist there.
                If mstrFoundWorkFld = "" Then
                    'Not found before, try the saved setting.
                    mstrFoundWorkFld = My.Settings.WorkFolder
                    If mstrFoundWorkFld = "" Then Return ""
                    If Not (rpU.MyDir(mstrFoundWorkFld & "\" & mobjSetts.ConstMainSettsFileName) = _
                            mobjSetts.ConstMainSettsFileName _
                            And rpU.MyDir(mstrFoundWorkFld & "\" & mobjBdSystNms.SystemFileName) = _
                            mobjBdSystNms.SystemFileName) Then
                        mstrFoundWorkFld = ""
                    End If
                End If
                ' The result is cached in InitWorkFolder and mstrFoundWorkFld, so later reads
                ' before Load skip the search.
                ftTransfer.fTools.data.InitWorkFolder = mstrFoundWorkFld
                Return mstrFoundWorkFld
            End If
            ' Once the settings are loaded, the folder stored in the settings document is used,
            ' not the found one.
            Return rpU.GetChildAttrText(mobjSetts.DocumentElement, "general", "prg-work-folder")
        End Get

        Set(ByVal Value As String)
            If Not frmMain.ToolsSingleMode Then Exit Property
            mstrFoundWorkFld = Value
            ftTransfer.fTools.data.InitWorkFolder = Value
            'Update the saved setting.
            My.Settings.WorkFolder = Value
            My.Settings.Save()
            If Not Loaded Then Exit Property
            rpU.SetChildNdAttr(mobjSetts.DocumentElement, "/*/general", "prg-work-folder", Value)
            ' Save sets mblnChng on success, so it is cleared afterwards because the change is
            ' already written.
            Call Save() : mblnChng = False
        End Set
    End Property

    Public Property GenLangCode() As String
        Get
            If Not frmMain.ToolsSingleMode Then Return frmMain.ToolsLangCodeDefault
            If Not Loaded Then Return frmMain.ToolsLangCodeDefault
            GenLangCode = rpU.GetChildAttrText(mobjSetts.DocumentElement, "general", "lang-code")
            If GenLangCode = "" Then GenLangCode = frmMain.ToolsLangCodeDefault
        End Get

        Set(ByVal Value As String)
            If Not frmMain.ToolsSingleMode Then Exit Property
            rpU.SetChildNdAttr(mobjSetts.DocumentElement, "/*/general", "lang-code", Value)
            mblnChng = True
        End Set
    End Property

    Public ReadOnly Property LangElem() As MSXML2.IXMLDOMElement
        Get
            Return mobjLang.DocumentElement
        End Get
    End Property

    Public ReadOnly Property GenWatchFolder() As String
        Get
            ' Both attributes are joined with a backslash, so when both are missing the result is
            ' just "\".
            Return rpU.GetChildAttrText(mobjSetts.DocumentElement, "general", "prg-work-folder") & _
                    "\" & rpU.GetChildAttrText(mobjSetts.DocumentElement, "general", "prg-watch-folder")
        End Get
    End Property

    Public Property GenWriteProtocol() As Boolean
        Get
            ' A protocol is always written while serving a request or in multi-tool mode. Before
            ' loading, the getter returns False.
            If ftTransfer.UnderRequest Or Not frmMain.ToolsSingleMode Then Return True
            If Not Loaded Then Exit Property
            Return rpU.ConvertToBoolean(rpU.GetChildNdAttr(mobjSetts.DocumentElement, _
                    "/*/general", "write-protocol"))
        End Get

        Set(ByVal Value As Boolean)
            If Not frmMain.ToolsSingleMode Then Exit Property
            If Not Loaded Then Exit Property
            rpU.SetChildNdAttr(mobjSetts.DocumentElement, _
                    "/*/general", "write-protocol", CType(IIf(Value, "true", "false"), String))
            mblnChng = True
        End Set
    End Property

    Public Property GenLastServer() As String
        Get
            GenLastServer = ""
            If Not frmMain.ToolsSingleMode Then Return frmMain.ToolsServerAddress
            If Not Loaded Then Exit Property
            GenLastServer = rpU.GetChildNdAttr(mobjSetts.DocumentElement, _
                    "/*/general/server-list", "last-server")
        End Get

        Set(ByVal Value As String)
            If Not frmMain.ToolsSingleMode Then Exit Property
            If Not Loaded Then Exit Property
            rpU.SetChildNdAttr(mobjSetts.DocumentElement, _
                "/*/general/server-list", "last-server", Value)
            mblnChng = True
        End Set
    End Property

    Public ReadOnly Property GenNamesWebSettings() As String
        Get
            GenNamesWebSettings = ""
            If Not Loaded Then Exit Property
            Return rpU.GetChildNdText(mobjSetts.DocumentElement, "/*/general/names/web-settings")
        End Get
    End Property

    Public ReadOnly Property ToolList() As MSXML2.IXMLDOMNodeList
        Get
            ToolList = Nothing
            If Not Loaded Then Exit Property
            Return mobjSetts.SelectNodes("/*/tools/tool")
        End Get
    End Property

    Public Property ActualToolName() As String
        Get
            Return mstrActToolNm
        End Get

        Set(ByVal Value As String)
            If Not Loaded Then Exit Property
            ' An unchanged name is ignored, and an empty name also clears the task. A name not
            ' found in the tools list leaves the previous tool selected.
            If Value = mstrActToolNm Then Exit Property
            If Value = "" Then
                mobjActToolElm = Nothing : mstrActToolNm = ""
                mobjActTaskElm = Nothing : mstrActTaskSf = ""
            Else
                mobjActToolElm = DirectCast(mobjSetts.SelectSingleNode(
                        "/*/tools/tool[@name='" & Value & "']"), MSXML2.IXMLDOMElement)
                If mobjActToolElm Is Nothing Then Exit Property
                mstrActToolNm = Value
                'Exists the element being set on "mobjActToolElm".
                'Load the task list.
                Call LoadActualTaskListFromFile()
            End If
        End Set
    End Property

    Public ReadOnly Property ActualToolElem() As MSXML2.IXMLDOMElement
        Get
            Return mobjActToolElm
        End Get
    End Property

    Public ReadOnly Property ActualToolLabel() As String
        Get
            Return rpU.GetAttribute(mobjActToolElm, "label")
        End Get
    End Property

    Public ReadOnly Property ActualToolDescr() As String
        Get
            Return rpU.GetAttribute(mobjActToolElm, "descr")
        End Get
    End Property

    Public ReadOnly Property ActualToolSubfolder() As String
        Get
            Return rpU.GetAttribute(mobjActToolElm, "subfolder")
        End Get
    End Property

    Public ReadOnly Property ActualToolFolder() As String
        Get
            Return GenPrgWorkFld & "\" & rpU.GetAttribute(mobjActToolElm, "subfolder")
        End Get
    End Property

    Public ReadOnly Property ActualToolSettFileNm() As String
        Get
            Return rpU.GetAttribute(mobjActToolElm, "setting-file")
        End Get
    End Property

    Public ReadOnly Property ActualToolAvailability() As Boolean
        Get
            Return rpU.ConvertToBoolean(rpU.GetAttribute(mobjActToolElm, "available"))
        End Get
    End Property

    Public ReadOnly Property ActualToolVisility() As Boolean
        Get
            Return rpU.ConvertToBoolean(rpU.GetAttribute(mobjActToolElm, "visible"))
        End Get
    End Property

    Public ReadOnly Property ActualToolUseTaskList() As Boolean
        Get
            Return rpU.ConvertToBoolean(rpU.GetAttribute(mobjActToolElm, "use-task-list"))
        End Get
    End Property

    Public ReadOnly Property ActualToolFrmAllBoxList() As MSXML2.IXMLDOMNodeList
        Get
            ActualToolFrmAllBoxList = Nothing
            If mobjActToolElm Is Nothing Then Exit Property
            Return mobjActToolElm.selectNodes( _
                    "form/*[name()='text' or name()='textarea' or name()='combo' or name()='list' or name()='check' or name()='command']")
        End Get
    End Property

    Public ReadOnly Property ActualToolFrmTxtBoxList() As MSXML2.IXMLDOMNodeList
        Get
            ActualToolFrmTxtBoxList = Nothing
            If mobjActToolElm Is Nothing Then Exit Property
            Return mobjActToolElm.selectNodes("form/text")
        End Get
    End Property

    Public ReadOnly Property ActualToolFrmTxaBoxList() As MSXML2.IXMLDOMNodeList
        Get
            ActualToolFrmTxaBoxList = Nothing
            If mobjActToolElm Is Nothing Then Exit Property
            Return mobjActToolElm.selectNodes("form/textarea")
        End Get
    End Property

    Public ReadOnly Property ActualToolFrmCmbBoxList() As MSXML2.IXMLDOMNodeList
        Get
            ActualToolFrmCmbBoxList = Nothing
            If mobjActToolElm Is Nothing Then Exit Property
            Return mobjActToolElm.selectNodes("form/combo")
        End Get
    End Property

    Public ReadOnly Property ActualToolFrmLstBoxList() As MSXML2.IXMLDOMNodeList
        Get
            ActualToolFrmLstBoxList = Nothing
            If mobjActToolElm Is Nothing Then Exit Property
            Return mobjActToolElm.selectNodes("form/list")
        End Get
    End Property

    Public ReadOnly Property ActualToolFrmChkBoxList() As MSXML2.IXMLDOMNodeList
        Get
            ActualToolFrmChkBoxList = Nothing
            If mobjActToolElm Is Nothing Then Exit Property
            Return mobjActToolElm.selectNodes("form/check")
        End Get
    End Property

    Public ReadOnly Property ActualToolFrmCommandList() As MSXML2.IXMLDOMNodeList
        Get
            ActualToolFrmCommandList = Nothing
            If mobjActToolElm Is Nothing Then Exit Property
            Return mobjActToolElm.selectNodes("form/command")
        End Get
    End Property

    Public ReadOnly Property ShdElement() As MSXML2.IXMLDOMElement
        Get
            ShdElement = Nothing
            If mobjSetts.Loaded = False Then Exit Property
            'Shares element for batches records and errors.
            ShdElement = DirectCast(mobjSetts.DocumentElement.selectSingleNode("shared"), MSXML2.IXMLDOMElement)
            ' The "shared", "batch" and "errors" elements are created when first read, with batch
            ' interval 1, size 100 and error tolerance 0. Creating them does not set the change
            ' flag.
            If ShdElement Is Nothing Then ShdElement = rpU.InsertElm(mobjSetts.DocumentElement, "shared")
        End Get
    End Property

    Public ReadOnly Property ShdBatchElement() As MSXML2.IXMLDOMElement
        Get
            ShdBatchElement = Nothing
            If ShdElement Is Nothing Then Exit Property
            'Batch element.
            ShdBatchElement = DirectCast(ShdElement.selectSingleNode("batch"), MSXML2.IXMLDOMElement)
            If ShdBatchElement Is Nothing Then
                ShdBatchElement = rpU.InsertElm(ShdElement, "batch")
                'Set initial values.
                ShdBatchElement.setAttribute("interval", CStr(1))
                ShdBatchElement.setAttribute("size", CStr(100))
            End If
        End Get
    End Property

    Public ReadOnly Property ShdErrorsElement() As MSXML2.IXMLDOMElement
        Get
            ShdErrorsElement = Nothing
            If ShdElement Is Nothing Then Exit Property
            'Elemet to control errors
            ShdErrorsElement = DirectCast(ShdElement.selectSingleNode("errors"), MSXML2.IXMLDOMElement)
            If ShdErrorsElement Is Nothing Then
                ShdErrorsElement = rpU.InsertElm(ShdElement, "errors")
                'Set initial values.
                ShdErrorsElement.setAttribute("tolerance", CStr(0))
            End If
        End Get
    End Property

    Public ReadOnly Property ShdBatchSize() As Long
        Get
            ShdBatchSize = rpU.ConvAttrToLngLng(ShdBatchElement, "size")
            ' Values above 10000 fall back to 1000, not to 10000; values below 1 become 1. For
            ' example, 50000 reads as 1000 and 0 reads as 1.
            If ShdBatchSize > 10000 Then ShdBatchSize = 1000
            If ShdBatchSize < 1 Then ShdBatchSize = 1
        End Get
    End Property

    Public ReadOnly Property ShdBatchInterval() As Long
        Get
            ShdBatchInterval = rpU.ConvAttrToLngLng(ShdBatchElement, "interval")
            ' Values above 100 fall back to 10; values below 1 become 1.
            If ShdBatchInterval > 100 Then ShdBatchInterval = 10
            If ShdBatchInterval < 1 Then ShdBatchInterval = 1
        End Get
    End Property

    Public ReadOnly Property ShdErrorsTolerance() As Long
        Get
            ShdErrorsTolerance = rpU.ConvAttrToLngLng(ShdErrorsElement, "tolerance")
            ' Values above 1000 fall back to 10; negative values become 0.
            If ShdErrorsTolerance > 1000 Then ShdErrorsTolerance = 10
            If ShdErrorsTolerance < 0 Then ShdErrorsTolerance = 0
        End Get
    End Property


    Public ReadOnly Property ServerList() As MSXML2.IXMLDOMNodeList
        Get
            ServerList = Nothing
            If Not Loaded Then Exit Property
            Return mobjSetts.SelectNodes("/*/general/server-list/server")
        End Get
    End Property

    Public Property ActualServerAddress() As String
        Get
            ActualServerAddress = ""
            If Not Loaded Then Exit Property
            If Not frmMain.ToolsSingleMode Then Return frmMain.ToolsServerAddress
            Return mstrActSrvAdr
        End Get
        Set(ByVal Value As String)
            If Not Loaded Then Exit Property
            If Not frmMain.ToolsSingleMode Then Exit Property
            ' Empty and unchanged addresses are ignored, so an address cannot be cleared through
            ' this setter.
            If Value = mstrActSrvAdr Or Value = "" Then Exit Property
            If InStr(9, Value, "/", CompareMethod.Text) > 0 Then
                Value = Left(Value, 9) & rpU.SubstrBefore(Mid(Value, 10), "/")
            End If
            ' GetServerElm creates the server element when the address is not listed, so setting
            ' an unknown address adds it to the server list.
            mobjActSrvElm = Me.GetServerElm(Value)
            mstrActSrvAdr = Value
            ' Task lists are reloaded for each server, so changing the server replaces the task
            ' list of the current tool.
            Call LoadActualTaskListFromFile()
        End Set
    End Property

    Public ReadOnly Property ActualServerElem() As MSXML2.IXMLDOMElement
        Get
            ActualServerElem = Nothing
            If Not Loaded Then Exit Property
            Return mobjActSrvElm
        End Get
    End Property

    Public Property ActualServerLabel() As String
        Get
            If Not frmMain.ToolsSingleMode Then Return frmMain.ToolsServerLabel
            Return rpU.GetAttribute(mobjActSrvElm, "label")
        End Get

        Set(ByVal Value As String)
            If Not frmMain.ToolsSingleMode Then Exit Property
            rpU.SetAttribute(mobjActSrvElm, "label", Value)
            mblnChng = True
        End Set
    End Property

    Public Property ActualServerWorkSubFolder() As String
        Get
            If Not frmMain.ToolsSingleMode Then Return frmMain.ToolsServerWorkSubfolder
            Return rpU.GetAttribute(mobjActSrvElm, "work-subfolder")
        End Get
        Set(ByVal Value As String)
            If Not frmMain.ToolsSingleMode Then Exit Property
            rpU.SetAttribute(mobjActSrvElm, "work-subfolder", Value)
            mblnChng = True
        End Set
    End Property

    Public ReadOnly Property ActualServerWorkSubFolderJoin() As String
        Get
            ActualServerWorkSubFolderJoin = ""
            Dim strWkSbFld As String = Me.ActualServerWorkSubFolder
            If strWkSbFld = "" Then Exit Property
            Return "\" & strWkSbFld
        End Get
    End Property

    Public Property ActualServerWebRootFld() As String
        Get
            If Not frmMain.ToolsSingleMode Then Return frmMain.ToolsWebRootFolder
            Return rpU.GetAttribute(mobjActSrvElm, "web-root-folder")
        End Get
        Set(ByVal Value As String)
            If Not frmMain.ToolsSingleMode Then Exit Property
            rpU.SetAttribute(mobjActSrvElm, "web-root-folder", Value)
            mblnChng = True
        End Set
    End Property

    Public Property ActualServerType() As Short
        Get
            If Not frmMain.ToolsSingleMode Then
                ActualServerType = frmMain.ToolsServerType
            Else
                ActualServerType = rpU.ConvertToInt(rpU.GetAttribute(mobjActSrvElm, "type"))
            End If
            ' A server type outside 1..3 reads as 2, in both modes.
            If ActualServerType < 1 Or ActualServerType > 3 Then ActualServerType = 2
        End Get
        Set(ByVal Value As Short)
            If Not frmMain.ToolsSingleMode Then Exit Property
            rpU.SetAttribute(mobjActSrvElm, "type", CStr(Value))
            mblnChng = True
        End Set
    End Property

    Public Property ActualServerEnforcePsw() As Boolean
        Get
            If Not frmMain.ToolsSingleMode Then Return frmMain.ToolsServerEnforcePwd
            Return rpU.ConvertToBoolean(rpU.GetAttribute(mobjActSrvElm, "enforce-psw"))
        End Get
        Set(ByVal Value As Boolean)
            If Not frmMain.ToolsSingleMode Then Exit Property
            rpU.SetAttribute(mobjActSrvElm, "enforce-psw", CType(IIf(Value, "true", "false"), String))
            mblnChng = True
        End Set
    End Property

    Public Property ActualServerCombinatedAuth() As Boolean
        Get
            If Not frmMain.ToolsSingleMode Then Return frmMain.ToolsServerCombinatedAuth
            Return rpU.ConvertToBoolean(rpU.GetAttribute(mobjActSrvElm, "combin-auth"))
        End Get
        Set(ByVal Value As Boolean)
            If Not frmMain.ToolsSingleMode Then Exit Property
            rpU.SetAttribute(mobjActSrvElm, "combin-auth", CType(IIf(Value, "true", "false"), String))
            mblnChng = True
        End Set
    End Property

    Public Property ActualToolTaskSubfolder() As String
        Get
            If ftTransfer.UnderRequest Then
                ActualToolTaskSubfolder = rpU.GetAttribute(ftTransfer.fTools.data.RequestElem, "task-name")
                ' When a request has no "task-name" attribute, the task is called "xRequest".
                If ActualToolTaskSubfolder = "" Then ActualToolTaskSubfolder = "xRequest"
            Else
                ActualToolTaskSubfolder = mstrActTaskSf
            End If
        End Get
        Set(ByVal Value As String)
            If Not Loaded Then Exit Property
            ' While a request is being served, the task name comes from the request element, and
            ' assignments are ignored.
            If ftTransfer.UnderRequest Then Exit Property
            'Can not change the task (subfolder value) while there is
            'a renaming task as maybe renamed external to the tool, like
            'opening and renaming from file explorer.
            If Value = mstrActTaskSf Or mstrActToolNm = "" Or Value = "" Then Exit Property
            If mobjActToolElm Is Nothing Then Exit Property
            ' The subfolder is placed inside a single-quoted XPath literal, so a value containing
            ' an apostrophe produces an invalid query.
            mobjActTaskElm = DirectCast(mobjActToolElm.selectSingleNode("task-list/task[@subfolder='" & Value & "']"), MSXML2.IXMLDOMElement)
            mstrActTaskSf = Value
            ' An unknown subfolder is added to the tool's task list with an empty label, and the
            ' list file is written at once.
            If mobjActTaskElm Is Nothing Then
                'If the task do not exist in the task list, add it (only internal, not saving it).
                'Verify if the task not exists the element to insert-in.
                'Needs the task list. (Not id but label and subfolder are equals for tasks and tools).
                mobjActTaskElm = DirectCast(mobjActToolElm.selectSingleNode("task-list"), MSXML2.IXMLDOMElement)
                If mobjActTaskElm Is Nothing Then mobjActTaskElm = rpU.InsertElm(mobjActToolElm, "task-list")
                'Task.
                mobjActTaskElm = rpU.InsertElm(mobjActTaskElm, "task")
                mobjActTaskElm.setAttribute("label", "")
                mobjActTaskElm.setAttribute("subfolder", Value)
                Call SaveActualTaskListToFile()
                'Only in single mode this actual tool is saved to
                'the main tools list that has been opened.
                If frmMain.ToolsSingleMode Then mblnChng = True
            End If
            'Load it (tool code and tool inputs).
            Call LoadTasksInputs()
            ' The inputs were just reloaded for the new task, so there are no pending changes.
            mblnTInpChng = False
        End Set
    End Property

    Public ReadOnly Property ActualToolTaskList() As MSXML2.IXMLDOMNodeList
        Get
            ActualToolTaskList = Nothing
            If Not Loaded Then Exit Property
            If mobjActToolElm Is Nothing Then Exit Property
            Return mobjActToolElm.selectNodes("task-list/task")
        End Get
    End Property

    Public ReadOnly Property ActualToolTaskElem() As MSXML2.IXMLDOMElement
        Get
            ActualToolTaskElem = Nothing
            If Not Loaded Then Exit Property
            Return mobjActTaskElm
        End Get
    End Property

    Public Property ActualToolTaskLabel() As String
        Get
            Return rpU.GetAttribute(mobjActTaskElm, "label")
        End Get
        Set(ByVal Value As String)
            rpU.SetAttribute(mobjActTaskElm, "label", Value)
            Call SaveActualTaskListToFile()
            If frmMain.ToolsSingleMode Then mblnChng = True
        End Set
    End Property

    Public ReadOnly Property ActualToolTaskValueNdLst() As MSXML2.IXMLDOMNodeList
        Get
            ActualToolTaskValueNdLst = Nothing
            If mobjActTaskElm Is Nothing Then Exit Property
            Return mobjTaskInputs.SelectNodes("/*/value")
        End Get
    End Property

    Public ReadOnly Property ActualToolTaskFolder() As String
        Get
            Return mobjTaskInputs.FolderIn
        End Get
    End Property

    Public ReadOnly Property ActualToolTaskValsChanged() As Boolean
        Get
            Return mblnTInpChng
        End Get
    End Property

    Public ReadOnly Property Loaded() As Boolean
        Get
            Return mobjSetts.Loaded
        End Get
    End Property

    Public ReadOnly Property RpSysNameSetts() As CdatRpSystemNames
        Get
            Return mobjBdSystNms
        End Get
    End Property

    Public ReadOnly Property Error_Renamed() As CError
        Get
            Return mobjError
        End Get
    End Property

    Public Function ActualServerRemove() As Boolean
        Dim objElm As MSXML2.IXMLDOMElement
        If mobjActSrvElm Is Nothing Then Exit Function
        If Not frmMain.ToolsSingleMode Then Exit Function
        'Finds the following or the preceding element of the actual (first one).
        'Not sure defined what kind of "sibling". If differs from "task" or "server", will be ignored.
        objElm = DirectCast(mobjActSrvElm.selectSingleNode("following-sibling::server[position()=1]"), MSXML2.IXMLDOMElement)
        'Sintax. It only works with preceding or following-sibling
        If objElm Is Nothing Then objElm = DirectCast(mobjActSrvElm.selectSingleNode("preceding-sibling::server[position()=1]"), MSXML2.IXMLDOMElement)
        ' If there is neither a next nor a previous server, the address below is empty, the setter
        ' ignores it, and no server stays selected.
        mobjActSrvElm.parentNode.removeChild(mobjActSrvElm)
        mobjActSrvElm = Nothing : mstrActSrvAdr = ""
        'If it changed, the new server element is started.
        Me.ActualServerAddress = Me.GetServerAddressFromElem(objElm)
        mblnChng = True
        Return True
    End Function

    Public Function GetServerAddressFromElem( _
            ByRef objElm As MSXML2.IXMLDOMElement) As String
        GetServerAddressFromElem = ""
        If Not Loaded Then Exit Function
        Return rpU.GetAttribute(objElm, "address")
    End Function

    Private Function SetServerByFolder( _
            Optional ByRef strSubFolder As String = "") As Boolean
        Dim objElm As MSXML2.IXMLDOMElement : Dim strAddress As String
        If Not Loaded Then Exit Function
        objElm = DirectCast(mobjSetts.SelectSingleNode( _
                "/*/general/server-list/server[@work-subfolder='" _
                & strSubFolder & "']"), MSXML2.IXMLDOMElement)
        If objElm Is Nothing Then Exit Function
        strAddress = CStr(objElm.getAttribute("address"))
        If strAddress = "" Then Exit Function
        Me.ActualServerAddress = strAddress
        ' True only when the setter really took the address; it can refuse it, for example in
        ' multi-tool mode.
        If strAddress = Me.ActualServerAddress Then Return True
    End Function

    Private Function SetFirstServer() As Boolean
        Dim objElm As MSXML2.IXMLDOMElement : Dim strAddress As String
        If Not Loaded Then Exit Function
        objElm = DirectCast(mobjSetts.SelectSingleNode("/*/general/server-list/server"), MSXML2.IXMLDOMElement)
        If objElm Is Nothing Then Exit Function
        strAddress = CStr(objElm.getAttribute("address"))
        If strAddress = "" Then Exit Function
        Me.ActualServerAddress = strAddress
        If strAddress <> Me.ActualServerAddress Then Exit Function
        SetFirstServer = True
    End Function

    Private Sub LoadTasksInputs()
        'Initialize "mobjTaskInputs".
        If Not mobjTaskInputs.Load("task-input") Then
            ' When the inputs file cannot be loaded, an empty root is built from the current task,
            ' tool and server. These values are placed inside single-quoted attributes.
            mobjTaskInputs.LoadByXML("task-input", "<?xml version='1.0' encoding='utf-8'?>" _
                    & "<task-input label='" & Me.ActualToolTaskLabel & "'" _
                    & " subfolder='" & Me.ActualToolTaskSubfolder & "'" _
                    & " tool-name='" & Me.ActualToolName & "'" _
                    & " server='" & Me.ActualServerAddress & "'/>")
        End If
    End Sub

    Public Function ActualToolExistTask( _
            ByRef strSubFolder As String, _
            ByRef strLabel As String, _
            Optional ByVal blnUpdateVerification As Boolean = False) As Boolean
        If Not Loaded Then Exit Function
        Try
            'The "subfolder" and "label" can differs only internally
            '(although can satisty their restrictions on any level)
            'while are not yet saved to file.
            If blnUpdateVerification Then
                ' In update mode, only a different task with the same label counts as existing.
                ' Otherwise, either the same subfolder or the same label counts.
                If mobjActToolElm.selectNodes( _
                        "task-list/task" _
                        & "[not(@subfolder='" & strSubFolder & "')" _
                        & " and @label='" & strLabel & "']").length > 0 Then Return True
            Else
                If mobjActToolElm.selectNodes( _
                        "task-list/task[@subfolder='" _
                        & strSubFolder & "']").length > 0 Then Return True
                If mobjActToolElm.selectNodes( _
                        "task-list/task[@label='" _
                        & strLabel & "']").length > 0 Then Return True
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' The replacement task is chosen before removing: the next sibling task, otherwise the
    ''' previous one, otherwise "_universal". If switching does not change the current subfolder, or
    ''' leaves it empty, the old task is restored and nothing is removed.
    ''' </summary>
    Public Function ActualToolTaskRemove() As Boolean
        Dim strSubf As String
        Dim objElm As MSXML2.IXMLDOMElement
        Dim objMyElm As MSXML2.IXMLDOMElement
        If mobjActTaskElm Is Nothing Then Exit Function
        'Finds the following or the preceding element of the actual (first one).
        'Not sure defined what kind of "sibling". If differs from "task" or "server", will be ignored.
        'This is for the task which is yet only internal and it was going to be saved.
        'The tool still do have tasks and will be the actual while reopen the tools to set.
        'In this context the simple removing will not change the tool until it was save it
        '(setting the tool elsewhere will lose the changes).
        'In this moment the tool know the questions asked before allow this action,
        'then at this point the tool will be saved if this class know only the removing
        'and no more changes.
        'The task subfolder then, of this tool, will be the default then immediately ajust
        'the element. This is done while the settings (or data) of the task choosen in
        'substitution will be gotten. It can found empty case when trying to saving the actual
        'task. Not so graceful!
        'Looking for the task that will substitute the removed one.
        objElm = DirectCast(mobjActTaskElm.selectSingleNode("following-sibling::task"), MSXML2.IXMLDOMElement)
        'Sintax. It only works with preceding or following-sibling
        If objElm Is Nothing Then objElm = DirectCast(mobjActTaskElm.selectSingleNode("preceding-sibling::task"), MSXML2.IXMLDOMElement)
        'Set it.
        objMyElm = mobjActTaskElm
        'Changing the actual task element will change the "mstrActTaskSf",
        'so frist save the original.
        strSubf = Me.ActualToolTaskSubfolder
        If objElm Is Nothing Then
            'If "objElm" is still empty than it is the last one, set then
            'the universal (and it will be not saved until a next task save invocation)
            'or abort the sentence and the current task remains as the same.
            '(it would have choosen to save the current task before removing it).
            Me.ActualToolTaskSubfolder = "_universal"
            Me.ActualToolTaskLabel = ftLang("CDat", 1, 6, 1)
        Else
            Me.ActualToolTaskSubfolder = CStr(objElm.getAttribute("subfolder"))
        End If
        If Me.ActualToolTaskSubfolder = strSubf Or Me.ActualToolTaskSubfolder = "" Then
            Me.ActualToolTaskSubfolder = strSubf : Exit Function
        End If
        'If not returned becouse can not change to another task, then delete it.
        objMyElm.parentNode.removeChild(objMyElm)
        'Save was already make internally by setting actual/current task.
        Return True
    End Function

    Public Function ActualToolTaskValueGet(ByRef strSrcType As String, ByRef intSrcNo As Short) As String
        ActualToolTaskValueGet = ""
        If mobjActTaskElm Is Nothing Then Exit Function
        Return rpU.GetChildNdText(mobjTaskInputs.DocumentElement, "value[@source-type='" _
                & strSrcType & "' and @source-no='" & CStr(intSrcNo) & "']")
    End Function

    Public Function ActualToolTaskValueSet( _
            ByRef strSrcType As String, _
            ByRef intSrcNo As Short, _
            ByRef strValue As String) As String
        Dim objElm As MSXML2.IXMLDOMElement
        ActualToolTaskValueSet = ""
        If mobjActTaskElm Is Nothing Then Exit Function
        ' A value is keyed by source-type and source-no. It is created on first set and marks the
        ' inputs as changed even when the text is the same.
        objElm = DirectCast(mobjTaskInputs.SelectSingleNode( _
                "/*/value[@source-type='" _
                & strSrcType & "' and @source-no='" & CStr(intSrcNo) & "']"), MSXML2.IXMLDOMElement)
        If objElm Is Nothing Then
            'Only value known saved values, so un-used inputs that only get
            'the default value in the form (therefore not saving its definition)
            'will never be confused.
            'But values equals to the default, by the same reason, will be
            'saved; any save evething will be done so, out-of-box,
            'by different tasks.
            objElm = rpU.InsertElm(mobjTaskInputs.DocumentElement, "value")
            objElm.setAttribute("source-type", strSrcType)
            objElm.setAttribute("source-no", CStr(intSrcNo))
        End If
        objElm.text = strValue
        mblnTInpChng = True
    End Function

    Public Function ActualToolFrmGetBoxName(ByRef strSrcType As String, ByRef intSrcNo As Short) As String
        ActualToolFrmGetBoxName = ""
        If mobjActToolElm Is Nothing Then Exit Function
        ' An empty type or a number below 1 returns "" without a query.
        If strSrcType = "" Or intSrcNo < 1 Then Exit Function
        Return rpU.GetChildNdAttr(mobjActToolElm, _
                "form/" & strSrcType & "[@no=" & CStr(intSrcNo) & "]", "name")
    End Function

    Public Function ActualToolFrmGetBoxLabel(ByRef strSrcType As String, ByRef intSrcNo As Short) As String
        ActualToolFrmGetBoxLabel = ""
        If mobjActToolElm Is Nothing Then Exit Function
        If strSrcType = "" Or intSrcNo < 1 Then Exit Function
        Return rpU.GetChildNdAttr(mobjActToolElm, _
                "form/" & strSrcType & "[@no=" & CStr(intSrcNo) & "]", "caption")
    End Function

    Public Function ActualToolFrmGetBoxSelector(ByRef strSrcType As String, ByRef intSrcNo As Short) As String
        ActualToolFrmGetBoxSelector = ""
        If mobjActToolElm Is Nothing Then Exit Function
        If strSrcType = "" Or intSrcNo < 1 Then Exit Function
        Return rpU.GetChildNdAttr(mobjActToolElm, _
                "form/" & strSrcType & "[@no=" & CStr(intSrcNo) & "]", "selector")
    End Function

    Public Function ActualToolFrmGetInpElmByName( _
            ByRef strInputName As String, _
            Optional ByRef blnAddIfMissing As Boolean = False) _
            As MSXML2.IXMLDOMElement
        Dim objElm As MSXML2.IXMLDOMElement
        Dim objVElm As MSXML2.IXMLDOMElement
        ActualToolFrmGetInpElmByName = Nothing
        If mobjActToolElm Is Nothing Then Exit Function
        If Not mobjTaskInputs.Loaded Then Exit Function
        If strInputName = "" Then Exit Function
        ' The control is found by its name in the tool form. Its value is then matched by the
        ' control's "no" and by its element name used as source-type.
        objElm = DirectCast(mobjActToolElm.selectSingleNode( _
                "form/*[@name='" & strInputName & "']"), _
                MSXML2.IXMLDOMElement)
        If objElm Is Nothing Then Exit Function
        'Existing input.
        objVElm = DirectCast(mobjTaskInputs.SelectSingleNode( _
                "/*/value[" _
                & "@source-no='" & objElm.getAttribute("no") & "'" _
                & " and @source-type='" & objElm.nodeName & "'" _
                & "]"), MSXML2.IXMLDOMElement)
        'Input value for the task. Add if it's missing any value.
        'If it's rebulded "mobjTaskInputs" size is zero.
        'objVElm independents of mobjTaskInputs, then no "ByRef" here.
        If blnAddIfMissing And objVElm Is Nothing Then
            objVElm = rpU.InsertElm(mobjTaskInputs.DocumentElement, "value")
            objVElm.setAttribute("source-no", objElm.getAttribute("no"))
            objVElm.setAttribute("source-type", objElm.nodeName)
            mblnTInpChng = True
        End If
        'Set it as the value element.
        Return objVElm
    End Function

    Public Function GetTaskSubfolderByLabel(ByRef strLabel As String) As String
        'Verify and return an empty string if not exists or if the label is emtpy.
        'It's maybe extended to all possible Xml content instead only for elements labels.
        'Maybe using a "tool" element instread the "actual" one.
        Try
            ' With no current tool, the exception is caught and "" is returned, the same as for an
            ' unknown label.
            Return rpU.GetAttribute( _
                    DirectCast(mobjActToolElm.selectSingleNode( _
                    "task-list/task[@label='" & strLabel & "']"), _
                    MSXML2.IXMLDOMElement), "subfolder")
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region
#Region "TASK INHERIT AND DRIVE SECTION"
    Public Function GetTaskInpValue(ByRef strInputName As String) As String
        'The interface that inputs class has with App pages.
        'Request task attributes and inputs.
        Dim objElm As MSXML2.IXMLDOMElement
        GetTaskInpValue = ""
        ' While a request element exists, inputs are read from and written to its attributes
        ' instead of the task inputs.
        If ftTransfer.fTools.data.RequestElem Is Nothing Then
            objElm = Me.ActualToolFrmGetInpElmByName(strInputName)
            If objElm Is Nothing Then Exit Function
            Return objElm.text
        Else
            Return rpU.GetAttribute( _
                    ftTransfer.fTools.data.RequestElem, strInputName)
        End If
    End Function

    Public Function SetTaskInpValue(ByRef strInputName As String, ByRef strValue As String) As Boolean
        'The interface that inputs class has with App pages.
        'Request task attributes and inputs.
        Dim objElm As MSXML2.IXMLDOMElement
        SetTaskInpValue = False
        If Not ftTransfer.fTools.data.RequestElem Is Nothing Then
            Try
                ftTransfer.fTools.data.RequestElem.setAttribute(strInputName, strValue)
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            objElm = Me.ActualToolFrmGetInpElmByName(strInputName, True)
            If objElm Is Nothing Then Exit Function
            ' Only a real change marks the inputs as changed and updates the form.
            If objElm.text <> strValue Then
                objElm.text = strValue
                mblnTInpChng = True
                frmTools.ReadTaskFormSingleValue(objElm)
            End If
            Return True
        End If
    End Function
#End Region
#Region "TOOL TASKS MANAGEMENT SECTION"
    Public Function ActualToolTaskSave() As Boolean
        If Not mobjTaskInputs.Loaded Then Exit Function
        'Change of "mobjActTaskElm" not changes the tasks inputs.
        'Then "mobjTaskInputs" will already be fine.
        'Save the "mobjTaskInputs".
        'Nested inputs values are never saved.
        'There is different elements for "name"s (classes) and "no"s
        'and these are what would be nestable.
        If mobjTaskInputs.Save() Then
            mblnTInpChng = False
            ftTransfer.fTools.AddFormInfo(ftLang("CDat", 1, 7, 1) _
                    & ActualToolTaskLabel _
                    & ftLang("CDat", 1, 7, 2) & vbCrLf _
                    & ftLang("CDat", 1, 7, 3) & vbCrLf & mobjTaskInputs.DOM.xml)
            Return True
        End If
        mobjError.AdoptContent(mobjTaskInputs.Error_Renamed)
    End Function

    Public Function ActualToolTaskUserSave(Optional ByRef strPromptText As String = "") As Boolean
        If ftTransfer.UnderRequest Then Return True
        If Not mobjTaskInputs.Loaded Then Exit Function
        If strPromptText = "" Then strPromptText = ""
        ' Cancel returns False, No returns True without saving, and Yes saves. Without pending
        ' changes, the inputs are saved without asking.
        If mblnTInpChng Then
            Select Case ftTransfer.ConfirmAsk(ftLang("CDat", 1, 8, 1), True)
                Case MsgBoxResult.Cancel : Exit Function
                Case MsgBoxResult.No : Return True
            End Select
        End If
        'Save the setting tasks inputs itself and verify error.
        ActualToolTaskUserSave = ActualToolTaskSave()
        ' An alert appears only when the failed save left an error number.
        If Not ActualToolTaskUserSave And mobjError.Number <> 0 Then
            ftTransfer.alert(ftLang("CDat", 1, 9, 1) & mobjError.Description)
        End If
    End Function

    Public Function ActualToolTaskSaveAs(ByRef strToolSubFolder As String) As Boolean
        If Not mobjTaskInputs.Loaded Then Exit Function
        'Save the setting tasks (inputs) itself in "strToolSubFolder" and verify error.
        If mobjTaskInputs.Save("task-input", "", "", 0, strToolSubFolder) Then
            mblnTInpChng = False
            ftTransfer.fTools.AddFormInfo(ftLang("CDat", 2, 1, 1) _
                    & ActualToolTaskLabel _
                    & ftLang("CDat", 2, 1, 2) & vbCrLf _
                    & ftLang("CDat", 2, 1, 3) & vbCrLf & mobjTaskInputs.DOM.xml)
            Return True
        Else
            mobjError.AdoptContent(mobjTaskInputs.Error_Renamed)
        End If
    End Function

    Public Function SaveActualTaskListToFile() As Boolean
        Dim objCnt As New CdatTlsXML
        Dim objElm As MSXML2.IXMLDOMElement
        'mobjActTaskElm not changes the element in the file; needs to be set
        'the complete list and save it.
        If Not Loaded Or mobjActToolElm Is Nothing Then Return True
        objCnt.SetAsNew("tool-task-list")
        objElm = DirectCast(mobjActToolElm.selectSingleNode("task-list"), MSXML2.IXMLDOMElement)
        If objElm Is Nothing Then
            objCnt.InsertDocumentElement("task-list")
        Else
            ' A deep clone is saved, so the task list stays attached to the tool element in
            ' memory.
            objCnt.AppendChild(DirectCast(objElm.cloneNode(True), MSXML2.IXMLDOMElement))
        End If
        ' On failure the file error is kept in Error_Renamed and the function returns False.
        If Not objCnt.Save() Then mobjError.AdoptContent(objCnt.Error_Renamed) : Exit Function
        Return True
    End Function

    'Get the server buy the "address".
    Public Function GetServerElm( _
            ByRef strServerAddress As String, _
            Optional ByVal strLabel As String = "", _
            Optional ByVal strWorkFld As String = "", _
            Optional ByVal strWebRootFld As String = "", _
            Optional ByVal intSrvType As Short = 0, _
            Optional ByVal blnEnforcePwd As Boolean = False) As MSXML2.IXMLDOMElement

        Dim objElm As MSXML2.IXMLDOMElement
        objElm = DirectCast(mobjSetts.SelectSingleNode( _
                "/*/general/server-list/server[@address='" _
                & strServerAddress & "']"), MSXML2.IXMLDOMElement)
        ' An unknown address is added with the given values. The change flag is set only in single
        ' mode.
        If objElm Is Nothing Then
            'Create a new element.
            objElm = DirectCast(rpU.InsertElm( _
                    mobjSetts.SelectSingleNode("/*/general/server-list"), "server"), MSXML2.IXMLDOMElement)
            With objElm
                .setAttribute("label", strLabel)
                .setAttribute("work-folder", strWorkFld)
                .setAttribute("address", strServerAddress)
                .setAttribute("web-root-folder", strWebRootFld)
                .setAttribute("type", IIf(intSrvType > 0 And intSrvType > 3, "2", CStr(intSrvType)))
                .setAttribute("enforce-psw", IIf(blnEnforcePwd, "true", "false"))
            End With
            If frmMain.ToolsSingleMode Then mblnChng = True
        End If
        Return objElm
    End Function

    Public Sub LoadActualTaskListFromFile(Optional ByRef strTargetTaskSfld As String = "")
        'Try if could not load.
        'Because the tool can not exist or yet do not have any task
        'in the list, this procedure will try to load the universal
        'task only.
        Dim objElm As MSXML2.IXMLDOMElement
        Dim objCnt As New CdatTlsXML
        If Not Loaded Then Exit Sub
        If mobjActToolElm Is Nothing Then Exit Sub
        objElm = DirectCast(mobjActToolElm.selectSingleNode("task-list"), MSXML2.IXMLDOMElement)
        ' The old task-list element is removed first so the tool never holds two of them. When the
        ' file cannot be loaded, an empty list is inserted.
        If Not objElm Is Nothing Then objElm.parentNode.removeChild(objElm)
        If Not objCnt.Load("tool-task-list") Then
            'No task list in file or file not exists,
            'set the new empty element.
            rpU.InsertElm(mobjActToolElm, "task-list")
        Else
            mobjActToolElm.appendChild(objCnt.DocumentElement)
        End If
        'Never "mstrActTaskSf" will be updated after without reload.
        '"mstrActToolNm" and "mobjSetts" can be changed only in specific
        'places when is known that no task will be any more referenced.
        If strTargetTaskSfld <> "" Then Me.ActualToolTaskSubfolder = strTargetTaskSfld
        ' A tool that does not use task lists, or has no tasks, always falls back to the
        ' "_universal" task. Otherwise the first task in the list is selected.
        If Not Me.ActualToolUseTaskList Or Me.ActualToolTaskList.length = 0 Then
            'Only the universal task. Setting to never be saved yet (this
            '"SaveActualTaskListToFile" happen in "LoadTasksInputs" and because
            'the empty files the first task at the first save invocation.
            'But also the "SaveActualTaskListToFile" can be asked externally).
            Me.ActualToolTaskSubfolder = "_universal"
            Me.ActualToolTaskLabel = ftLang("CDat", 2, 2, 1)
            Call SaveActualTaskListToFile()
        Else
            Me.ActualToolTaskSubfolder = CStr( _
                    rpU.GetAttribute(DirectCast(Me.ActualToolTaskList(0), MSXML2.IXMLDOMElement), "subfolder"))
        End If
        Call LoadTasksInputs()
    End Sub
#End Region
#Region "DOWNLOADS AND UPDATES SECTION"
    Public Property LastInsertedLabel() As String
        Get
            Return mstrLastInserted
        End Get
        Set(ByVal Value As String)
            mstrLastInserted = Value
        End Set
    End Property

    Private ReadOnly Property FusElement() As MSXML2.IXMLDOMElement
        Get
            ' The status file is loaded lazily. If it is missing, an empty root in the update
            ' namespace is created in memory; it is written only by the next setter that saves.
            If Not mobjFUS.Loaded Then
                If Not mobjFUS.Load("main-fus") Then
                    mobjFUS.SetAsNew("main-fus")
                    mobjFUS.DOM.loadXML( _
                            "<?xml version='1.0' encoding='utf-8'?>" _
                        & "<fu:folders-updates-status" _
                            & " xmlns:fu='" & ftTransfer.fTools.data.NsUpdMap & "'/>")
                End If
            End If
            Return mobjFUS.DocumentElement
        End Get
    End Property

    Public Sub FusInfoReload()
        ' Replacing the object makes the next access to FusElement read the file again.
        mobjFUS = New CdatTlsXML
    End Sub

    Public Property FusUpdCheckedOn() As String
        Get
            Return rpU.GetAttribute(Me.FusElement, "checked-on")
        End Get
        Set(ByVal Value As String)
            Call rpU.SetAttribute(Me.FusElement, "checked-on", Value)
            Call mobjFUS.Save()
        End Set
    End Property

    Public Property FusUpdLastAppVersion() As Long
        Get
            Return rpU.ConvAttrToLngLng(Me.FusElement, "last-app-version")
        End Get
        Set(ByVal Value As Long)
            Call rpU.SetAttribute(Me.FusElement, "last-app-version", CStr(Value))
            Call mobjFUS.Save()
        End Set
    End Property

    Public Function GetFusAreaVersion(ByRef strAreaName As String, _
            Optional blnUseFromVerNo As Boolean = False) As Long
        ' Area elements are matched by local-name, so the query does not need the namespace
        ' prefix. A missing area or attribute gives whatever ConvStrToLngLng returns for empty
        ' text.
        Return rpU.ConvStrToLngLng(rpU.GetChildNdAttr(Me.FusElement, _
                "*[local-name()='area' and @name='" & strAreaName & "']", _
                CType(IIf(blnUseFromVerNo, "from-ver", "version"), String)))
    End Function

    Public Sub SetFusAreaVersion(ByRef strAreaName As String, _
            ByVal lngNo As Long, _
            Optional blnUseFromVerNo As Boolean = False)
        Dim objElm As MSXML2.IXMLDOMElement
        objElm = DirectCast(Me.FusElement.selectSingleNode( _
                "*[local-name()='area' and @name='" & strAreaName & "']"), MSXML2.IXMLDOMElement)
        If Trim(strAreaName) = "" Then Exit Sub
        If objElm Is Nothing Then
            ' New area elements are created in the same namespace as the root, so later lookups by
            ' local-name find them.
            objElm = rpU.InsertElm(Me.FusElement, "fu:area", _
                    , , ftTransfer.fTools.data.NsUpdMap)
            objElm.setAttribute("name", strAreaName)
        End If
        ' blnUseFromVerNo selects whether the "from-ver" attribute or the "version" attribute is
        ' written.
        objElm.setAttribute(CStr(IIf(blnUseFromVerNo, "from-ver", "version")), CStr(lngNo))
        objElm.setAttribute("time", Format(Now, ""))
        If Not mobjFUS.Save() Then
            MsgBox(mobjFUS.Error_Renamed.Description, , _
                    ftTransfer.fTools.data.Caption)
        End If
    End Sub

    Public Property FusAnyUpdateError() As Boolean
        Get
            Return rpU.ConvAttrToBln(Me.FusElement, "any-update-error")
        End Get
        Set(ByVal Value As Boolean)
            If Me.FusElement Is Nothing Then Exit Property
            Me.FusElement.setAttribute("any-update-error", _
                CType(IIf(Value, "true", "false"), String))
            If Not mobjFUS.Save() Then
                MsgBox(ftLang("CDatMainSettings", 1, 1, 1) _
                        & vbCrLf & mobjFUS.Error_Renamed.Description, , _
                        ftTransfer.fTools.data.Caption)
                End
            End If
        End Set
    End Property

    Public Property FusAnyInstallError() As Boolean
        Get
            Return rpU.ConvAttrToBln(Me.FusElement, "any-install-error")
        End Get
        Set(ByVal Value As Boolean)
            If Me.FusElement Is Nothing Then Exit Property
            Me.FusElement.setAttribute("any-install-error", _
                CType(IIf(Value, "true", "false"), String))
            If Not mobjFUS.Save() Then
                MsgBox(ftLang("CDatMainSettings", 1, 1, 1) _
                        & vbCrLf & mobjFUS.Error_Renamed.Description, , _
                        ftTransfer.fTools.data.Caption)
                End
            End If
        End Set
    End Property

    Public Property FusToolsVersion() As Long
        Get
            Return GetFusAreaVersion("tools")
        End Get
        Set(ByVal Value As Long)
            Call SetFusAreaVersion("tools", Value)
        End Set
    End Property
#End Region
End Class
