Option Compare Text
Imports MSXML2
''' <summary>
''' Class to represent data stored in XML files. 
''' </summary>
Friend Class CdatTlsXML '(filenm, path). Can be initiated by class data instance (.dat, derived from Cdat class), filling some caption
    '    objects like textboxes. Alternatively, can be filled by direct code (string). If initiated by DOM and files, by default saves
    '    the original version in "out-put" files 

    Private mobjCopyErrProt As New CDatTxtProtocol

    Private mobjDOM As New DOMDocument60

    Private mobjError As New CError

    Private mstrTempFileNm As String 'set only by Setasnew, fullfile name - if different than the actual root form file, if any was used
    Private mstrTempFolder As String 'set only by Setasnew, fullfile name - if different than the actual root form file, if any was used

    Private mstrInFileName, mstrOtFileName As String
    Private mstrSpecName As String
    Private mstrInFolder, mstrOtFolder As String

    Private mblnLoaded As Boolean

    Private mstrDcName, mstrRoleF As String
    Private mlngNumber As Integer
    Private mstrType As String

    ''' <summary>
    ''' Works out input and output names and folders from the type. strRoleF and strDcName name the
    ''' role and document subfolders for doc and role types. lngNumber is used only for print-temp
    ''' files. strSpecName is a file name for task-spec, tool-data and tool-temp types and a folder
    ''' for task and shared transforms types.
    ''' </summary>
    Private Sub SetDestinByType(ByRef strType As String, ByRef strRoleF As String, ByRef strDcName As String, ByRef lngNumber As Integer, _
                        ByVal strSpecName As String, ByRef blnByUrl As Boolean)
        'identifies files in/from where to load the data - as a function of a type of the data (DOM, or better seen in the source)
        '    Virtually, we have function of type yype, but we set global variables... 
        mstrInFileName = ""
        ' Together with the line above, these resets make sure an unrecognised type can never
        ' leave the paths pointing at the previous file.
        mstrOtFileName = ""
        mstrInFolder = ""
        mstrOtFolder = ""

        mstrTempFileNm = ""
        mstrTempFolder = ""

        With ftTransfer.fTools.data.Settings
            Select Case strType
                Case "init-info" '(both subroutines and mathml files) ------ main (against default)
                    mstrInFileName = TOOS_INIT_FILE '"inits.mxl" '(in Rp localapp data); settings input

                Case "main-settings" '(common for all tools) (multiple variants - in ToolSett, check for its existence...)
                    '    quavarel-tools-settings.mxl and super-tools-settings.mxl
                    mstrInFileName = PRGT_SETTS_FILE '"quavarel-tools-settings.mxl" '(with/against tool language settings); settings input
                Case "main-tools-list"
                    mstrInFileName = PRGT_TOOLS_FILE '"quavarel-tools-list.mxl"
                Case "main-bd-sys-nm-stts" 'either system variant... (does not say what type it is...)
                    mstrInFileName = .RpSysNameSetts.SystemFileName
                Case "main-lang"
                    mstrInFileName = .RpSysNameSetts.SfLangs & "\" & ftTransfer.fTools.data.Settings.GenLangCode & "-tools.xml" '"quavarel-tools.xml" '(language constants, in
                    '    subfolder)
                Case "main-fus"
                    mstrInFileName = TOOS_FUS_FILE

                Case "task-input" '(loading task display, tool display...) ------- task
                    mstrInFileName = TASK_INPUT_FILE '"task-input.mxl" '(common for all tools, generated); DOM - content input
                ' The file name is taken from strSpecName before strSpecName is overwritten. The
                ' task branch below uses the new value as its task folder, so the file is looked
                ' for under the tool's task subfolder and then a "task-spec-file" folder. The
                ' parameter is ByVal, so the caller's value is unchanged, but mstrSpecName stores
                ' the overwritten one.
                Case "task-spec-file"
                    mstrInFileName = strSpecName
                    strSpecName = .ActualToolTaskSubfolder & "\" & "task-spec-file"
                Case "tool-settings"
                    mstrInFileName = .ActualToolSettFileNm
                Case "tool-task-list"
                    mstrInFileName = TASK_LIST_FILE '"task-list.mxl" '(tool-specific, in work folder)
                Case "tool-data", "tool-temp"
                    mstrInFileName = strSpecName
                    ' A name written as "special:key" is replaced by the tool's "files" setting
                    ' under that key.
                    If RpTransfer.rpU.StartsWith(mstrInFileName, "special:") Then mstrInFileName = ftTransfer.fTools.Tool.GetToolSetting("files", RpTransfer.rpU.SubstrAfter(mstrInFileName, ":"))
                    'based also on a "special-files" element in tool settings

                Case "doc-actions" '(of ManuXML doc-type); structure + actions input; transforms output; settings input
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocActions '"rdoc-actions-default.mxl"
                Case "doc-menus"
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocMenus '"rdoc-menus.mxl"
                Case "doc-dupl-reds"
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocDuplReds '"rdoc-dupl-reds.mxl"
                Case "doc-recount-plan"
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocRecntPlan '"rdoc-recount-plan.mxl"
                Case "doc-structure"
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocStructure '"rdoc-structure.mxl"
                Case "doc-menus"
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocMenus '"rdoc-menus.mxl"
                Case "doc-new"
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocNew '"rdoc-new.xhtml"
                Case "doc-print-temp"
                    ' "[numb]" in the template becomes empty for number 0 and "-n" plus the number
                    ' otherwise, e.g. 3 gives "-n3". Numbered and unnumbered print files therefore
                    ' share one folder.
                    mstrInFileName = Replace(.RpSysNameSetts.FlOutputRolesDocPrintTemp, "[numb]", IIf(lngNumber = 0, "", "-n" & lngNumber))
                Case "doc-load-view"
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocLoadView
                Case "doc-load-view"
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocLoadView '"rdoc-load-view.mxl"
                Case "doc-save-view"
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocSaveView '"rdoc-save-view.mxl"
                Case "doc-html-read"
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocHtmlRead

                Case "role-doc-list" '(for Rp and doc-structure and doc-actions)
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDocList  '"rdoc-list.mxl" '(lists docum.h, ihcmt3 role)
                Case "role-docs-match" '(for Rp and doc-structure only)
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesMatchDocs    '"role-docs-match.mxl" '(lists docum.h, ihcmt3 role)
                Case "role-drd-list" '(for Rp and doc-structure and doc-actions)
                    mstrInFileName = .RpSysNameSetts.FlOutputRolesDrdLists  '"rdrd-list.mxl" '(lists drd files in role, in case there are some)

                Case "shared-styles-wtb" '(needed for Rp and doc-structure transform)
                    mstrInFileName = .RpSysNameSetts.FlOutputOtherWrkTbBd '"shared-styles-wtb.mxl" '(toolbar actions specific to shared elements)
                Case "shared-output-swt"
                    mstrInFileName = .RpSysNameSetts.FlOutputSharedWrkTb '"shared-output-swt.mxl" '(toolbar dimension aspect/values input/output)
                Case "shared-other-settings"
                    mstrInFileName = .RpSysNameSetts.FlOutputOtherShWebSetts '"shared-other-settings.mxl" '(making toolbar and other settings in the head menu bar)
                Case Else
                    ' An unknown type leaves here with all path fields empty. The stored type,
                    ' role, document name, number and spec name keep their values from the
                    ' previous call, so a following Load or Save works on an empty path.
                    Exit Sub
            End Select
            ' The folder is picked by the text before the first "-" of the type, e.g. "doc" for
            ' "doc-actions". Work-folder locations are joined with "\", while doc, role and shared
            ' ones use "/" because their root may be a web address.
            Select Case RpTransfer.rpU.SubstrBefore(strType, "-")
                Case "doc"
                    mstrInFolder = RootRef(blnByUrl) & "/" & .RpSysNameSetts.SfRoles & "/" & strRoleF & "/" & strDcName & "/"
                Case "role"
                    mstrInFolder = RootRef(blnByUrl) & "/" & .RpSysNameSetts.SfRoles & "/" & strRoleF & "/"
                Case "shared"
                    mstrInFolder = RootRef(blnByUrl) & "/" & .RpSysNameSetts.SfShared & "/"
                    Dim astrFold() As String, intI As Short
                    ' Each word after "shared-" adds a subfolder, in order, and a word not listed
                    ' below adds nothing. Example: "shared-output-swt" gives root & "/" & SfShared
                    ' & "/" & SfOutput & "/", and "swt" adds no folder.
                    astrFold = Split(RpTransfer.rpU.SubstrAfter(strType, "-"), "-")
                    For intI = 0 To UBound(astrFold)
                        Select Case astrFold(intI)
                            Case "other"
                                mstrInFolder = mstrInFolder & .RpSysNameSetts.SfOther & "/"
                            Case "styles"
                                mstrInFolder = mstrInFolder & .RpSysNameSetts.SfStyles & "/"
                            Case "output"
                                mstrInFolder = mstrInFolder & .RpSysNameSetts.SfOutput & "/"
                            Case "actions"
                                mstrInFolder = mstrInFolder & .RpSysNameSetts.SfActions & "/"
                                If strDcName = "" Then
                                    mstrInFolder = mstrInFolder & .RpSysNameSetts.SfIndependent & "/"
                                Else
                                    mstrInFolder = mstrInFolder & strDcName & "/"
                                End If
                            Case "transforms"
                                mstrInFolder = mstrInFolder & .RpSysNameSetts.SfTransforms & "/" & strSpecName & "/"
                        End Select
                    Next intI
                Case "style"
                    mstrInFolder = RootRef(blnByUrl) & "/" & .RpSysNameSetts.SfStylesheetsG & "/"
                Case "main"
                    mstrInFolder = .GenPrgWorkFld & "\"
                Case "tool"
                    ' The tool subfolder is appended without a trailing separator, and each branch
                    ' below supplies the next part. The task list goes under the server work
                    ' subfolder join plus app-data, temp files under temps, and all other tool
                    ' types under app-data.
                    mstrInFolder = .GenPrgWorkFld & "\" & .ActualToolSubfolder 'will be entitled to change depending on purpose
                    Select Case strType
                        Case "tool-task-list"
                            mstrInFolder = mstrInFolder & .ActualServerWorkSubFolderJoin & "\" & .RpSysNameSetts.SfAppData & "\"
                        Case "tool-temp"
                            mstrInFolder = mstrInFolder & "\" & .RpSysNameSetts.SfTemps & "\"
                        Case Else
                            mstrInFolder = mstrInFolder & "\" & .RpSysNameSetts.SfAppData & "\"
                    End Select
                Case "task"
                    ' With no spec name the tool's current task subfolder is used; a spec name
                    ' replaces it as the task folder name.
                    mstrInFolder = .GenPrgWorkFld & "\" & .ActualToolSubfolder & .ActualServerWorkSubFolderJoin & "\" & IIf(strSpecName = "", .ActualToolTaskSubfolder, strSpecName) & "\"
                Case "init" 'might be better ApplicationData folder - for all users of the application
                    ' Init data comes from a fixed subfolder of the current user's roaming
                    ' application data, independent of the work folder settings.
                    mstrInFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\alvaro-tools\"
                Case Else
                    mstrInFolder = .GenPrgWorkFld & "\" & .ActualToolSubfolder & "\" & .RpSysNameSetts.SfAppData & "\" 'standard
            End Select
        End With

        ' No case above fills the output name or folder, so these two lines make the output path
        ' equal to the input path for every recognised type.
        If mstrOtFileName = "" Then mstrOtFileName = mstrInFileName
        If mstrOtFolder = "" Then mstrOtFolder = mstrInFolder

        ' These are stored only for a recognised type. Save and SaveToInput called without a type
        ' rely on them and on the paths above.
        mstrType = strType
        mstrRoleF = strRoleF
        mstrDcName = strDcName
        mlngNumber = lngNumber
        mstrSpecName = strSpecName
    End Sub

    Private Function RootRef(ByRef blnByUrl As Boolean) As String
        If blnByUrl Or Left(LCase(ftTransfer.fTools.data.Settings.ActualServerWebRootFld), 8) = "https://" _
                    Then RootRef = ftTransfer.fTools.data.Settings.ActualServerAddress _
        Else RootRef = ftTransfer.fTools.data.Settings.ActualServerWebRootFld
    End Function

#Region "Saving/Initiate"

    Public Function SetAsNew(Optional ByRef strType As String = "", Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", _
            Optional ByVal lngNumber As Integer = 0, Optional ByRef strSpecName As String = "", _
            Optional ByRef blnByUrl As Boolean = False) As Boolean '(file names) ' no DOM
        'first tries to load the document, existing in a folder below, and set the DOM to the content of that file;
        '    If such not exists, new documents is created

        'removing settings of a toolbar button defined in buttons folder of this tool. ("=>"=place is filled out (but..))
        'deleting multiple InputValue/FirstImportList/WorkFiles/SFile, to the first one, although they will usually have the same
        '    value - (output?) file names input from form fields..
        'later in toolitself - deleting all other elements with "what-change" attribute with the same value than the first one.

        Call SetDestinByType(strType, strRoleF, strDcName, lngNumber, strSpecName, blnByUrl)
        If mstrTempFileNm <> "" Then
            If mstrTempFolder = "" Then mstrTempFolder = ftTransfer.fTools.data.Settings.GenPrgWorkFld & "\" & ftTransfer.fTools.data.Settings.ActualToolSubfolder
            If Not mobjDOM.load(mstrTempFolder & mstrTempFileNm) Then
                With mobjError
                    .ClassName = "CdatXML"
                    .Description = ftLang("CDat", 2, 4, 1, False) & strType & " z '" & mstrTempFolder & mstrTempFileNm & "'. " & mobjDOM.parseError.reason
                    .Number = 1
                    .ProcedureName = "SetAsNew"
                End With
                mblnLoaded = False
                Exit Function
            End If
        Else 'never existed, or the DOM is newly initiated
            ' The previous DOM is dropped, so an instance reused for a new file starts empty. It
            ' holds only the XML declaration until InsertDocumentElement adds a root.
            mobjDOM = New DOMDocument60
            'add #PI node
            mobjDOM.setProperty("SelectionLanguage", "XPath")
            ' The declaration names utf-8, which MSXML uses as the encoding when the document is
            ' saved.
            mobjDOM.appendChild(mobjDOM.createProcessingInstruction("xml", "version='1.0' encoding='utf-8'"))
            ' Loading stays synchronous, so a later load returns only after parsing has finished
            ' and its result can be checked at once.
            mobjDOM.async = False
        End If
        mblnLoaded = True
        Return True
    End Function

    Public Function SetContent(ByRef objDom As DOMDocument60, Optional ByRef strType As String = "", Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", _
            Optional ByVal lngNumber As Integer = 0, Optional ByRef strSpecName As String = "", _
            Optional ByRef blnByUrl As Boolean = False) As Boolean '(file names)
        ' An explicit Nothing becomes an empty type. An empty type matches no case, so the paths
        ' stay empty and a later Save needs a type.
        If IsNothing(strType) Then strType = ""
        Call SetDestinByType(strType, strRoleF, strDcName, lngNumber, strSpecName, blnByUrl)
        ' The caller's DOM object is shared, not copied, so later changes through this instance
        ' are seen by the caller. The XPath and synchronous settings below also apply to the
        ' caller's object.
        mobjDOM = objDom
        mobjDOM.setProperty("SelectionLanguage", "XPath")
        mobjDOM.async = False
        mblnLoaded = True
        Return True
    End Function

    Public Function Load(ByRef strType As String, Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", _
            Optional ByVal lngNumber As Integer = 0, Optional ByRef strSpecName As String = "", _
            Optional ByRef blnByUrl As Boolean = False) As Boolean
        'initialisation of the class instance is not easy; to initiate the class and load it at the same time, it has to happen "inside"
        'using False, System.Reflection.BindingFlags.CreateInstance, because constructor has no arguments. Using the class from outside,
        'we initiate it by New only (the namespace on the back), by standard way, but we can't possible ask for the DOM ALREADY loaded
        'internally. This can happen for a instance that has been fully initiated from other code (Cdat class?)

        'main settings file, common for all tools is not project-dependent... It is loaded to Rp system names only to allow 
        '    unified file declaration. How could it be other? the answer: we declare the variance from, what we expect to be in..
        '    Varietas delectat.
        '    The multiple variants of tools settings and data files may be set for different tasks by other code, 
        '    this function should serve, three times...
        '    Nevertheless, some multi-variant sets of files probably cannot return here. Maybe "special" should be always used...
        Call SetDestinByType(strType, strRoleF, strDcName, lngNumber, strSpecName, blnByUrl)

        ' The path may be a local file or a web address. On failure the parse error's reason is
        ' added to the message and Loaded becomes False.
        If Not mobjDOM.load(mstrInFolder & mstrInFileName) Then
            With mobjError
                .ClassName = "CdatXML"
                .Description = ftLang("CDat", 2, 5, 1, False) & strType & ftLang("CDat", 2, 5, 2, False) & vbNewLine & mstrInFolder & mstrInFileName & vbNewLine & ftLang("CDat", 2, 5, 3, False) & mobjDOM.parseError.reason
                .ProcedureName = "Load"
                .Number = 1
            End With
            mblnLoaded = False
            Return False
        End If
        mblnLoaded = True
        Return True
    End Function

    Public Function LoadFromOut(ByRef strType As String, Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", _
            Optional ByVal lngNumber As Integer = 0, Optional ByRef strSpecName As String = "", _
            Optional ByRef blnByUrl As Boolean = False) As Boolean '(file names)
        Call SetDestinByType(strType, strRoleF, strDcName, lngNumber, strSpecName, blnByUrl)

        If Not mobjDOM.load(mstrOtFolder & mstrOtFileName) Then
            With mobjError
                .ClassName = "CdatXML"
                .Description = ftLang("CDat", 2, 6, 1, False) & strType & ftLang("CDat", 2, 6, 2, False) & vbNewLine & mstrOtFolder & mstrOtFileName & vbNewLine & ftLang("CDat", 2, 6, 3, False) & mobjDOM.parseError.reason
                .ProcedureName = "LoadFromOut"
                .Number = 1
            End With
            mblnLoaded = False
            Return False
        End If

        mblnLoaded = True
        Return True
    End Function

    Public Function LoadByXML(ByRef strType As String, ByRef strXmlCode As String, Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", _
            Optional ByVal lngNumber As Integer = 0, Optional ByRef strSpecName As String = "", _
            Optional ByRef blnByUrl As Boolean = False) As Boolean '(string xml code content)
        Call SetDestinByType(strType, strRoleF, strDcName, lngNumber, strSpecName, blnByUrl)

        If Not mobjDOM.loadXML(strXmlCode) Then
            With mobjError
                .ClassName = "CdatXML"
                ' The message quotes up to the first 1000 characters of the rejected XML. Error
                ' number 2 marks string input, while 1 marks a file that could not be loaded.
                .Description = ftLang("CDat", 2, 7, 1, False) & strType & "." & vbCrLf & ftLang("CDat", 2, 7, 2, False) & mobjDOM.parseError.reason & vbCrLf & vbCrLf & Left(strXmlCode, 1000) & vbCrLf
                .ProcedureName = "LoadByXML"
                .Number = 2
            End With
            mblnLoaded = False
            Return False
        End If
        mblnLoaded = True
        Return True
    End Function

    Public Function SaveAs(ByRef strDestination As String, Optional ByRef blnDontTreatException As Boolean = False) As Boolean
        'used also for copying the XML files, that is often easier than loading the DOM first and then saving it. 
        '    Therefore calling the constructor with other arguments than "" is not necessary, but we pay attention that all
        '    property settings remain the same - the same content may be used to save another file... or to save to a different folder
        Dim strAdd As String
        ' An empty destination returns False without recording an error.
        If strDestination = "" Then Exit Function
        If RpTransfer.rpU.MyDir(RpTransfer.rpU.RemoveFileName(strDestination, False)(0), FileAttribute.Directory) = "" Then
            strAdd = ftLang("CDat", 2, 8, 1, False)
            If Not RpTransfer.rpU.MakeFolderWay(strDestination, False, True) Then
                With mobjError
                    .ClassName = "CdatXML"
                    .Description = ftLang("CDat", 2, 9, 1, False) & strDestination & "'. " & mobjDOM.parseError.reason
                    .ProcedureName = "Save"
                    .Number = 6
                End With
            End If
        End If
        ' A document without a root is saved unchanged. The version stamp is skipped on an
        ' xsl:stylesheet root, since XSLT does not allow an attribute without a namespace on that
        ' element.
        If Not (mobjDOM.documentElement Is Nothing) Then
            If mobjDOM.documentElement.nodeName <> "xsl:stylesheet" Then _
                mobjDOM.documentElement.setAttribute("replicator-version", ftTransfer.fTools.data.PrgVersion)
        End If
        If Not SaveThisDOM(strDestination, blnDontTreatException) Then Exit Function
        Return True
    End Function

    Public Function Save(Optional ByRef strAsType As String = "", Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", _
            Optional ByVal lngNumber As Integer = 0, Optional ByRef strSpecName As String = "", _
            Optional ByRef blnDontTreatException As Boolean = False, _
            Optional ByRef blnByUrl As Boolean = False) As Boolean
        'saves to the destination file name 
        Dim strAdd As String
        If IsNothing(strAsType) Then strAsType = ""
        ' Without a type, the paths from the last set, load or save call are reused. With a type,
        ' all paths are recomputed first.
        If strAsType <> "" Then Call SetDestinByType(strAsType, strRoleF, strDcName, lngNumber, strSpecName, blnByUrl)

        ' An empty result from MyDir is taken to mean the folder does not exist. A failed creation
        ' is recorded as error 6, and the save is still attempted.
        If RpTransfer.rpU.MyDir(mstrOtFolder, FileAttribute.Directory) = "" Then
            strAdd = ftLang("CDat", 3, 1, 1, False)
            If Not RpTransfer.rpU.MakeFolderWay(mstrOtFolder, False, False) Then
                With mobjError
                    .ClassName = "CdatXML"
                    .Description = ftLang("CDat", 3, 2, 1, False) & mstrType & ftLang("CDat", 3, 2, 2, False) & mstrOtFolder & mstrOtFileName & "'. " & mobjDOM.parseError.reason
                    .ProcedureName = "Save"
                    .Number = 6
                End With
            End If
        End If
        If Not (mobjDOM.documentElement Is Nothing) Then
            If mobjDOM.documentElement.nodeName <> "xsl:stylesheet" Then _
                mobjDOM.documentElement.setAttribute("replicator-version", ftTransfer.fTools.data.PrgVersion)
        End If
        If Not SaveThisDOM(mstrOtFolder & mstrOtFileName, blnDontTreatException) Then Exit Function
        Return True
    End Function
    Public Function SaveToInput(Optional ByRef strAsType As String = "", Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", _
            Optional ByVal lngNumber As Integer = 0, Optional ByRef strSpecName As String = "", _
            Optional ByRef blnDontTreatException As Boolean = False, _
            Optional ByRef blnByUrl As Boolean = False) As Boolean '(no creation of XML from scratch, it is when 18 is needed)
        Dim strAdd As String
        If IsNothing(strAsType) Then strAsType = ""
        If strAsType <> "" Then Call SetDestinByType(strAsType, strRoleF, strDcName, lngNumber, strSpecName, blnByUrl)

        If RpTransfer.rpU.MyDir(mstrInFolder, FileAttribute.Directory) = "" Then
            strAdd = ftLang("CDat", 3, 3, 1, False)
            If Not RpTransfer.rpU.MakeFolderWay(mstrInFolder, False, False) Then
                With mobjError
                    .ClassName = "CdatXML"
                    .Description = ftLang("CDat", 3, 4, 1, False) & mstrType & ftLang("CDat", 3, 4, 2, False) & mstrInFolder & mstrInFileName & "'. " & mobjDOM.parseError.reason
                    .ProcedureName = "SaveToInput"
                    .Number = 6
                End With
            End If
        End If
        If Not (mobjDOM.documentElement Is Nothing) Then
            If mobjDOM.documentElement.nodeName <> "xsl:stylesheet" Then _
                mobjDOM.documentElement.setAttribute("replicator-version", ftTransfer.fTools.data.PrgVersion)
        End If
        ' For every type set above the input path equals the output path, so this writes the same
        ' file as Save.
        If Not SaveThisDOM(mstrInFolder & mstrInFileName, blnDontTreatException) Then Exit Function
        Return True
    End Function

    Public Function CopyFile(ByRef strType As String, Optional ByRef strRoleSF As String = "", Optional ByRef strDcName As String = "", _
            Optional ByVal lngNumber As Integer = 0, Optional ByRef strSpecName As String = "", _
            Optional ByRef blnNoneExistPossible As Boolean = False, _
            Optional ByRef blnByUrl As Boolean = False) As Boolean
        Dim strAdd As String
        Call SetDestinByType(strType, strRoleSF, strDcName, lngNumber, strSpecName, blnByUrl)
        If RpTransfer.rpU.MyDir(mstrInFolder & mstrInFileName, FileAttribute.Normal) = "" Then
            ' A missing source counts as success when blnNoneExistPossible is set. Nothing is
            ' copied and no error is recorded.
            If blnNoneExistPossible Then
                Return True
            Else
                strAdd = ftLang("CDat", 3, 5, 1, False) & strType & ftLang("CDat", 3, 5, 2, False) & mstrInFolder & mstrInFileName & vbNewLine & ftLang("CDat", 3, 5, 3, False)
                GoTo Ready
            End If
        Else
            If RpTransfer.rpU.MyDir(mstrOtFolder, FileAttribute.Directory) = "" Then
                If Not RpTransfer.rpU.MakeFolderWay(mstrOtFolder, False, False) Then
                    strAdd = ftLang("CDat", 3, 6, 1, False) & mstrOtFolder & ftLang("CDat", 3, 6, 2, False) & mstrOtFileName & "."
                    GoTo Ready
                End If
            End If
            ' MyFileCopy returns an empty string on success and the error text otherwise.
            strAdd = MyFileCopy(mstrInFolder & mstrInFileName, mstrOtFolder & mstrOtFileName)
            If strAdd <> "" Then
                strAdd = ftLang("CDat", 3, 7, 1, False) & strType & ftLang("CDat", 3, 7, 2, False) & mstrInFolder & mstrInFileName & vbNewLine & ftLang("CDat", 3, 7, 3, False) & strAdd
            Else
                Return True
            End If
        End If
' Every failure above ends here. The error is recorded, Loaded becomes False although the DOM was
' not touched, and the function returns its default False.
Ready:
        With mobjError
            .ClassName = "CdatXML"
            .Description = strAdd
            .ProcedureName = "LoadByXML"
            .Number = 2
        End With
        mblnLoaded = False
    End Function

    Public Function MyFileCopy(ByRef fromPath As String, ByRef toPath As String) As String
        On Error GoTo Trap
        FileCopy(fromPath, toPath)
        On Error GoTo 0
        Return ""
Trap:
        MyFileCopy = Err.Description
        On Error GoTo 0
    End Function

    Private Function SaveThisDOM(ByRef strDestin As String, Optional ByRef blnDontTreatException As Boolean = False) As Boolean

        ' With blnDontTreatException set, no handler is installed and an exception from save
        ' reaches the caller. Otherwise it is caught, recorded as error 6, and the result is
        ' False.
        If Not blnDontTreatException Then On Error GoTo Trap

        mobjDOM.save(strDestin)

        If Not blnDontTreatException Then On Error GoTo 0
        ' Returning here keeps the success path from running into the handler below.
        Return True
Trap:
        With mobjError
            .ClassName = "CdatXML"
            .Description = ftLang("CDat", 3, 8, 1, False) & mstrType & ftLang("CDat", 3, 8, 2, False) & mstrInFolder & mstrInFileName & "'. " & mobjDOM.parseError.reason
            .ProcedureName = "SaveThisDOM"
            .Number = 6
        End With
    End Function

    Public Function InsertDocumentElement(ByRef strElementName As String) As IXMLDOMElement
        'invalidates the current content completely(all root-siblings)
        If Not (DocumentElement Is Nothing) Then DOM.removeChild(DocumentElement)
        Return DOM.appendChild(DOM.createElement(strElementName))
    End Function
    Public Function InsertFirstDocElmChild(ByRef strTagName As String) As IXMLDOMElement
        Dim xmlNewNode As IXMLDOMElement = Nothing
        If Not (DocumentElement Is Nothing) Then
            ' The new element is appended first and moved to the front only when other children
            ' exist, since insertBefore moves an existing node. Returns Nothing when there is no
            ' root.
            xmlNewNode = DocumentElement.appendChild(DOM.createElement(strTagName))
            If DocumentElement.childNodes.length > 1 Then DocumentElement.insertBefore(xmlNewNode, DocumentElement.firstChild)
        End If
        Return xmlNewNode
    End Function

    Public Function AppendNewElement(ByRef strTagName As String) As IXMLDOMElement
        AppendNewElement = Nothing
        ' Returns Nothing when the document has no root.
        If Not (DocumentElement Is Nothing) Then AppendNewElement = DocumentElement.appendChild(CreateElement(strTagName))
    End Function
#End Region
#Region "PROPERTIES"
    Public ReadOnly Property DocumentElement() As IXMLDOMElement 'sets or gets always an XML element with relative position =0, defined by existence
        '    of child nodes inside - or standard root elements of the XML. Return Nothing if none

        '    If not initiated, DOM is first loaded by any source. If no XML source is found, return Nothing for the first root element.
        'Don´t write any missing custom root element to mstrInputfile, just at the saving to a new or the original source...
        'Here we don´t distinguish two different documents to save into the same folder, under custom and standard root element, as we 
        '    rather lose such files
        Get
            Return mobjDOM.documentElement
        End Get
    End Property
    Public ReadOnly Property FolderIn() As String
        Get
            Dim strIn As String = mstrInFolder, strRight As String = Right(strIn, 1)
            ' One trailing "/" or "\" is stripped, e.g. "C:\work\tool\" becomes "C:\work\tool". An
            ' empty folder stays empty.
            If strRight = "/" OrElse strRight = "\" Then strIn = Left(mstrInFolder, Len(mstrInFolder) - 1)
            Return strIn
        End Get
    End Property

    Public ReadOnly Property FileNameIn() As String
        Get
            Return mstrInFileName
        End Get
    End Property

    Public ReadOnly Property FolderOut() As String
        Get
            Dim strOut As String = mstrOtFolder, strRight As String = Right(strOut, 1)
            If strRight = "/" OrElse strRight = "\" Then strOut = Left(mstrOtFolder, Len(mstrOtFolder) - 1)
            Return strOut
        End Get
    End Property

    Public ReadOnly Property FileNameOut() As String
        Get
            Return mstrOtFileName
        End Get
    End Property

    Public ReadOnly Property TypeStr() As String
        Get
            Return mstrType
        End Get
    End Property

    Public ReadOnly Property Loaded() As Boolean
        Get
            Return mblnLoaded
        End Get
    End Property

    Public Property DOM() As DOMDocument60
        'obtains DOM from a different object existing somewhere
        Get
            Return mobjDOM
        End Get
        Set(ByVal Value As DOMDocument60)
            ' Loaded becomes True whatever the assigned DOM contains. The new object's selection
            ' language and async setting stay as the caller set them.
            mblnLoaded = True
            mobjDOM = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds only the most recent failure. Successful calls never clear it, so read it only after a
    ''' False result.
    ''' </summary>
    Public ReadOnly Property Error_Renamed() As CError
        Get
            Return mobjError
        End Get
    End Property

    Public ReadOnly Property ConstMainSettsFileName() As String
        Get
            Return PRGT_SETTS_FILE
        End Get
    End Property

    Public ReadOnly Property ConstTaskInputFileName() As String
        Get
            Return TASK_INPUT_FILE
        End Get
    End Property

#End Region

#Region "Methods calling features of the contained DOM"
    Public Function SelectSingleNode(ByRef strQuery As Object) As IXMLDOMNode
        SelectSingleNode = mobjDOM.selectSingleNode(CStr(strQuery))
    End Function
    Public Function SelectNodes(ByRef strQuery As Object) As IXMLDOMNodeList
        SelectNodes = mobjDOM.selectNodes(CStr(strQuery))
    End Function
    Public Function CreateElement(ByRef strName As Object) As IXMLDOMElement
        CreateElement = mobjDOM.createElement(CStr(strName))
    End Function
    Public Function AppendChild(ByRef objNewRootElem As IXMLDOMElement) As IXMLDOMElement
        ' A document can hold only one element child, so appending a root while one exists fails.
        ' InsertDocumentElement replaces an existing root instead.
        AppendChild = mobjDOM.appendChild(objNewRootElem)
    End Function

#End Region

#Region "Checks"
    Private Sub Class_Initialize_Renamed()
        ' Queries through SelectNodes and SelectSingleNode are written in XPath, and loads must
        ' finish before their Boolean result is read.
        mobjDOM.setProperty("SelectionLanguage", "XPath")
        mobjDOM.async = False
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

#End Region

    Private Const PRGT_SETTS_FILE As String = "quavarel-tools-settings.mxl"
    Private Const PRGT_TOOLS_FILE As String = "quavarel-tools-list.mxl"
    Private Const TASK_SETTS_FILE As String = "task-settings.mxl"
    Private Const TASK_INPUT_FILE As String = "task-input.mxl"
    Private Const TASK_LIST_FILE As String = "task-list.mxl"
    Private Const TOOS_INIT_FILE As String = "inits.mxl"
    Private Const TOOS_FUS_FILE As String = "fus.xcf"
End Class
