''' <summary>
''' Wraps one MSXML document loaded from the config-version file of a version:
''' {versions folder}\{version subfolder}\{development}\{config-version}, the names of the last two
''' from system.xcf. It holds the build settings of the version (folders, inputs, creation status
''' and steps). Failures are reported through RpError.
''' </summary>
Friend Class CdatConfigVer

    ''' <summary>
    ''' The one MSXML document behind every property of the class. Load, SetAsNew and GetNd each
    ''' replace its content, and Save writes it out.
    ''' </summary>
    Private mobjXMLConfigVer As New MSXML2.DOMDocument60
    ''' <summary>
    ''' Error holder that callers read through RpError. Load, Save and SetAsNew reset its Number to
    ''' 0 before doing anything else, so a caller should check it right after the call it cares
    ''' about.
    ''' </summary>
    Private mobjError As New CError
    ''' <summary>
    ''' Gates all reads. While False, GetTxt returns an empty string and GetList returns an empty
    ''' array, but setters and the *Node properties still reach the document through GetNd.
    ''' </summary>
    Private mblnLoaded As Boolean
    ''' <summary>
    ''' Remembered from the last successful Load and reset by SetAsNew. FoldersDevelopmentRemake
    ''' reads it to choose between the last-but-one and the current development folder settings.
    ''' </summary>
    Private mblnLastButOne As Boolean
    ''' <summary>
    ''' Together with mstrFileName, this is where the document was last loaded from or saved to.
    ''' Save falls back to these two when it is called without arguments.
    ''' </summary>
    Private mstrFolder As String = ""
    Private mstrFileName As String = ""

    ''' <summary>
    ''' Absolute XPath prefix used only by the read helpers. GetNd works from documentElement
    ''' instead, so write paths are given without it.
    ''' </summary>
    Private Const MSTR_ROOT As String = "/config-version/"

    'Lee el archivo de la version; sin carpeta, el de la ultima version (o penultima con blnLastButOne)
    Public Function Load(Optional ByVal strFolder As String = "", Optional ByVal strFileName As String = "", _
                         Optional ByVal blnLastButOne As Boolean = False) As Boolean
        ' Each empty argument falls back to the application settings. For example, Load() with
        ' blnLastButOne False reads VersionsDevelopmentRef & "\" & FlDevlConfigVer. The function
        ' returns its default False unless it reaches the final assignment.
        mobjError.Number = 0
        ' The folder fallback only applies when no folder was passed. An explicit folder is used
        ' as given, whatever blnLastButOne says, although the flag is still stored below.
        If strFolder = "" Then
            If blnLastButOne Then
                strFolder = rpSettings.AppSettings.VersionsDevelopmentRefLbo
            Else
                strFolder = rpSettings.AppSettings.VersionsDevelopmentRef
            End If
        End If
        If strFileName = "" Then strFileName = rpSettings.System.FlDevlConfigVer
        ' Forces a synchronous load, so the return value and parseError checked on the next line
        ' describe the finished parse.
        mobjXMLConfigVer.async = False
        ' A missing file and malformed XML both take this branch. The message combines the
        ' language text, the parser's reason, the full path and the offending source text.
        If Not mobjXMLConfigVer.load(strFolder & "\" & strFileName) Then
            mobjError.AdoptContent(bdGenerateError001(rpLang("CdatConfigVer", 1, 1, 1) & mobjXMLConfigVer.parseError.reason & _
                strFolder & "\" & strFileName & vbNewLine & mobjXMLConfigVer.parseError.srcText))
            ' On failure the stored folder, file name and last-but-one flag are left as they were
            ' before this call.
            mblnLoaded = False
            Exit Function
        End If
        ' The state fields are set only after a successful load, so Folder and the Save fallbacks
        ' always name a file that was actually read.
        mblnLastButOne = blnLastButOne
        mstrFolder = strFolder
        mstrFileName = strFileName
        mblnLoaded = True
        Load = True
    End Function

    'Guarda el archivo; sin carpeta, a donde se cargo o a la ultima version
    Public Function Save(Optional ByVal strFolder As String = "", Optional ByVal strFileName As String = "") As Boolean
        ' Returns False (the default) when there is no root element or when writing fails; in both
        ' cases the reason is in RpError.
        mobjError.Number = 0
        ' A document that was never loaded or built has no root. Nothing is written then, so an
        ' empty file is never created.
        If mobjXMLConfigVer.documentElement Is Nothing Then
            mobjError.AdoptContent(bdGenerateError006(rpLang("RpTransfer", 1, 4) & " config-version."))
            Exit Function
        End If
        ' Folder resolution order: the argument, then the folder of the last load or save, then
        ' VersionsDevelopmentRef. The last-but-one folder is never a fallback here.
        If strFolder = "" Then strFolder = mstrFolder
        If strFolder = "" Then strFolder = rpSettings.AppSettings.VersionsDevelopmentRef
        If strFileName = "" Then strFileName = mstrFileName
        If strFileName = "" Then strFileName = rpSettings.System.FlDevlConfigVer
        Try
            ' When rpU.MyDir returns an empty string for the folder, rpU.MakeFolderWay is called
            ' first so the save has a target directory. An exception from either call lands in the
            ' Catch below.
            If rpU.MyDir(strFolder, FileAttribute.Directory) = "" Then rpU.MakeFolderWay(strFolder, True, False)
            mobjXMLConfigVer.save(strFolder & "\" & strFileName)
        Catch ex As Exception
            mobjError.AdoptContent(bdGenerateError006(rpLang("CdatConfigVer", 1, 2, 1) & strFolder & "\" & strFileName))
            Exit Function
        End Try
        ' Recording the target means a later Save() with no arguments writes back to this same
        ' place.
        mstrFolder = strFolder
        mstrFileName = strFileName
        Save = True
    End Function

    'Nueva configuracion vacia de la version
    Public Sub SetAsNew()
        ' Builds the full skeleton of empty elements that the properties address, with
        ' creation/status preset to 0. The inputs/xds element holds only main, so the additional
        ' XDS count starts at 0.
        mobjXMLConfigVer.loadXML("<?xml version='1.0' encoding='utf-8'?>" & "<config-version>" & _
            "<version><major/><minor/><revision/><status/></version>" & _
            "<folders><system/><app-syst/><version/><version-sub-folder/><install-prepare/>" & _
            "<server><on-line/><make-ver-folder/><make-ver-fus-xcf/><web-root/><database/></server></folders>" & _
            "<creation><status>0</status><creator-id/><ask-before-close-ver/><auto-finish/><do-protocol/>" & _
            "<for-r01-only/><for-role-num/><set-checks/><skip-dad-update/><update-only/><max-xds-id/><max-dad-id/>" & _
            "<inputs><xds><main/></xds><xds-only-main/><l-up-filter/><l-up-filter-on/><users-are-new/></inputs>" & _
            "<steps><xds-cmpl/><dad-crt/><cloud-distrib/><pages-crt/><install/></steps>" & _
            "<ranges/><changed-doc-types/><changed-intf-types/><none-updating-db-types/></creation>" & _
            "</config-version>")
        ' The state fields are reset after the template is loaded. Folder becomes empty, so a
        ' following Save() goes to VersionsDevelopmentRef & "\" & FlDevlConfigVer, and
        ' FoldersDevelopmentRemake uses the current version settings.
        mobjError.Number = 0
        mblnLastButOne = False
        mstrFolder = ""
        mstrFileName = ""
        ' The new document is treated as loaded so getters read it straight away without a file on
        ' disk.
        mblnLoaded = True
    End Sub

#Region "Private helpers"

    'Devuelve el elemento de la ruta (relativa a la raiz); lo crea si falta
    Private Function GetNd(ByVal strPath As String) As MSXML2.IXMLDOMElement
        ' A document with no root (never loaded, or after a failed load) gets an empty
        ' config-version root first, so writes can proceed whatever the Loaded flag says.
        If mobjXMLConfigVer.documentElement Is Nothing Then
            mobjXMLConfigVer.loadXML("<?xml version='1.0' encoding='utf-8'?><config-version/>")
        End If
        ' The path is relative to the root element, such as "folders/server/web-root", and the
        ' element returned by rpU.SetChildren for it is what setters and the *Node properties work
        ' on.
        GetNd = rpU.SetChildren(mobjXMLConfigVer.documentElement, strPath)
    End Function

    ''' <summary>
    ''' Read-only lookup: it never adds nodes. It returns an empty string when Loaded is False or
    ''' the path has no node, so a missing element and an empty one look the same to callers.
    ''' </summary>
    Private Function GetTxt(ByVal strPath As String) As String
        Dim objNode As MSXML2.IXMLDOMNode
        GetTxt = ""
        If Not mblnLoaded Then Exit Function
        objNode = mobjXMLConfigVer.selectSingleNode(MSTR_ROOT & strPath)
        If Not objNode Is Nothing Then GetTxt = objNode.text
    End Function

    ''' <summary>
    ''' Replaces the element's whole text. Any child elements under it are lost, so it is only used
    ''' on leaf paths.
    ''' </summary>
    Private Sub SetTxt(ByVal strPath As String, ByVal strValue As String)
        GetNd(strPath).text = strValue
    End Sub

    ''' <summary>
    ''' Interprets the stored text through rpU.ConvertToBoolean, so it reads the "true"/"false" that
    ''' SetBln writes as well as whatever that converter accepts.
    ''' </summary>
    Private Function GetBln(ByVal strPath As String) As Boolean
        GetBln = rpU.ConvertToBoolean(GetTxt(strPath))
    End Function

    Private Sub SetBln(ByVal strPath As String, ByVal blnValue As Boolean)
        ' Booleans are stored as lowercase "true"/"false" text rather than numbers.
        SetTxt(strPath, IIf(blnValue, "true", "false"))
    End Sub

    ''' <summary>
    ''' Collects the text of every "type" child under the path, in document order. Here arrList(-1)
    ''' starts as an empty array, so when the document is not loaded or has no entries the caller
    ''' gets zero elements, not Nothing.
    ''' </summary>
    Private Function GetList(ByVal strPath As String) As String()
        Dim arrList(-1) As String
        Dim objNode As MSXML2.IXMLDOMNode
        If mblnLoaded Then
            For Each objNode In mobjXMLConfigVer.selectNodes(MSTR_ROOT & strPath & "/type")
                rpU.AddStringToArray(arrList, objNode.text)
            Next
        End If
        GetList = arrList
    End Function

    ''' <summary>
    ''' Keeps the list free of duplicates. A value whose exact text already exists as a "type" child
    ''' is not added again.
    ''' </summary>
    Private Sub AddToList(ByVal strPath As String, ByVal strValue As String)
        ' The value goes into the XPath predicate between single quotes. Both GetNd calls resolve
        ' the same parent element.
        If Not GetNd(strPath).selectSingleNode("type[.='" & strValue & "']") Is Nothing Then Exit Sub
        rpU.InsertElm(GetNd(strPath), "type").text = strValue
    End Sub

    ''' <summary>
    ''' Removes every child node, text included, but keeps the element itself, so the list or range
    ''' path still exists afterwards.
    ''' </summary>
    Private Sub ClearNd(ByVal strPath As String)
        Dim objElm As MSXML2.IXMLDOMElement = GetNd(strPath)
        Do While objElm.hasChildNodes
            objElm.removeChild(objElm.firstChild)
        Loop
    End Sub

    ''' <summary>
    ''' Blanks the creator, start-time and end-time of one build step. The step element names match
    ''' the "creation/steps" children that SetAsNew creates.
    ''' </summary>
    Private Sub ClearCrtStep(ByVal strStep As String)
        SetTxt("creation/steps/" & strStep & "/creator", "")
        SetTxt("creation/steps/" & strStep & "/start-time", "")
        SetTxt("creation/steps/" & strStep & "/end-time", "")
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns an empty string for any index outside 0 to count-1. For example, with two additional
    ''' inputs, indexes -1 and 2 both give "".
    ''' </summary>
    Public Function GetAdditionalXDSWay(ByVal intIndex As Integer) As String
        GetAdditionalXDSWay = ""
        ' The count is evaluated before the list is indexed, so the item lookup below only runs
        ' for an existing node.
        If intIndex < 0 Or intIndex >= CreationInputsXDSAdditionalCount Then Exit Function
        GetAdditionalXDSWay = CreationInputsXDSAdditionalList(intIndex).text
    End Function

    ''' <summary>
    ''' Empties the ranges list. CreationRangesSetItemNode then adds the ranges back one by one.
    ''' </summary>
    Public Sub CreationRangesClear()
        ClearNd("creation/ranges")
    End Sub

    'Anade (o actualiza) el rango del codigo; el texto del nodo es lo que se muestra en la lista
    Public Function CreationRangesSetItemNode(ByVal strCode As String, ByVal lngNo As Long, ByVal strStatus As String, _
                                              ByVal strSource As String) As MSXML2.IXMLDOMElement
        ' Ranges are keyed by their code attribute. Calling again with the same code updates that
        ' range in place instead of adding a second one.
        Dim objRange As MSXML2.IXMLDOMElement
        objRange = GetNd("creation/ranges").selectSingleNode("range[@code='" & strCode & "']")
        ' A new range element is added under creation/ranges only when no range with this code
        ' exists yet.
        If objRange Is Nothing Then objRange = rpU.InsertElm(GetNd("creation/ranges"), "range")
        objRange.setAttribute("code", strCode)
        objRange.setAttribute("no", CStr(lngNo))
        objRange.setAttribute("status", strStatus)
        objRange.setAttribute("source", strSource)
        ' Display text: the number is zero-padded and then cut to its last three digits, followed
        ' by two spaces, the code and the status. For example, 7, "AB" and "ok" give "007  AB
        ' [ok]"; 1234 would show as "234".
        objRange.text = Right("000" & CStr(lngNo), 3) & "  " & strCode & " [" & strStatus & "]"
        CreationRangesSetItemNode = objRange
    End Function

    ''' <summary>
    ''' The list keeps each document type once, through the duplicate check in AddToList.
    ''' </summary>
    Public Sub AddChangedDocType(ByVal strDocType As String)
        AddToList("creation/changed-doc-types", strDocType)
    End Sub

    Public Sub AddChangedIntfType(ByVal strIntfType As String)
        AddToList("creation/changed-intf-types", strIntfType)
    End Sub

    ''' <summary>
    ''' Removes all recorded changed document types. The element itself stays, so ChangedDocTypes
    ''' then returns an empty array.
    ''' </summary>
    Public Sub ClearChangedDocTypeList()
        ClearNd("creation/changed-doc-types")
    End Sub

    Public Sub ClearChangedIntfTypeList()
        ClearNd("creation/changed-intf-types")
    End Sub

    'Tipos (db) de los que son vistas los documentos actualizados, que no se actualizan ellos mismos
    Public Sub SetNoneUpdatingDbTypesOfUpdViews(ByRef objDom As MSXML2.DOMDocument60)
        Dim objViewOf As MSXML2.IXMLDOMNode
        ' The list is rebuilt from scratch on every call, so stale entries from an earlier build
        ' do not survive.
        ClearNd("creation/none-updating-db-types")
        ' Visits each non-empty view-of value under the final documents marked updating in the
        ' given DOM. rXdU.XdsFinalDocRef supplies the path to those document nodes.
        For Each objViewOf In objDom.selectNodes(rXdU.XdsFinalDocRef & "[@updating]/view-of[.!='']")
            ' A viewed type is kept only when no updating document has that name. For example, if
            ' A is updating and is a view of B, B is recorded only when B itself is not marked
            ' updating.
            If objDom.selectSingleNode(rXdU.XdsFinalDocRef & "[@updating and name='" & objViewOf.text & "']") Is Nothing Then
                ' When several updating views share the same base type, that type is still stored
                ' once, through AddToList.
                AddToList("creation/none-updating-db-types", objViewOf.text)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each of these five step-clearing methods blanks the timing data of one build step, so that
    ''' step shows as not yet done.
    ''' </summary>
    Public Sub ClearCrtStepXDSCpl()
        ClearCrtStep("xds-cmpl")
    End Sub

    Public Sub ClearCrtStepDADCrt()
        ClearCrtStep("dad-crt")
    End Sub

    Public Sub ClearCrtStepCldDistr()
        ClearCrtStep("cloud-distrib")
    End Sub

    Public Sub ClearCrtStepPagesCrt()
        ClearCrtStep("pages-crt")
    End Sub

    Public Sub ClearCrtStepInstall()
        ClearCrtStep("install")
    End Sub

#End Region

#Region "Property Declarations"

    ''' <summary>
    ''' Holds the outcome of the most recent Load, Save or SetAsNew. Number is 0 right after a
    ''' reset.
    ''' </summary>
    ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property

    ''' <summary>
    ''' Setting this to False makes every getter return empty values while the document stays in
    ''' memory. Setting it to True lets getters read whatever the document holds.
    ''' </summary>
    Public Property Loaded() As Boolean
        Get
            Loaded = mblnLoaded
        End Get
        Set(ByVal Value As Boolean)
            mblnLoaded = Value
        End Set
    End Property

    'Carpeta de donde se cargo (o a donde se guardo) el archivo: la carpeta development de la version
    Public ReadOnly Property Folder() As String
        Get
            ' Empty until a Load or Save succeeds, and cleared again by SetAsNew.
            Folder = mstrFolder
        End Get
    End Property

    '--- version ---

    Public Property VersionMajor() As String
        Get
            ' Version parts are kept as free text, with no numeric check on read or write.
            VersionMajor = GetTxt("version/major")
        End Get
        Set(ByVal Value As String)
            SetTxt("version/major", Value)
        End Set
    End Property

    Public Property VersionMinor() As String
        Get
            VersionMinor = GetTxt("version/minor")
        End Get
        Set(ByVal Value As String)
            SetTxt("version/minor", Value)
        End Set
    End Property

    Public Property VersionRevision() As String
        Get
            VersionRevision = GetTxt("version/revision")
        End Get
        Set(ByVal Value As String)
            SetTxt("version/revision", Value)
        End Set
    End Property

    Public Property VersionStatus() As String
        Get
            VersionStatus = GetTxt("version/status")
        End Get
        Set(ByVal Value As String)
            SetTxt("version/status", Value)
        End Set
    End Property

    'Codigo de la version como el de frmNewVersion.VersionCode: 01-02-03
    Public ReadOnly Property WholeVersCode() As String
        Get
            ' Each part is left-padded to two digits and cut to its last two. For example, major
            ' "1", minor "2" and revision "3" give "01-02-03"; a major of "123" would appear as
            ' "23".
            WholeVersCode = Right("00" & VersionMajor, 2) & "-" & Right("00" & VersionMinor, 2) & "-" & Right("00" & VersionRevision, 2)
        End Get
    End Property

    '--- folders ---

    Public Property FoldersSystem() As String
        Get
            FoldersSystem = GetTxt("folders/system")
        End Get
        Set(ByVal Value As String)
            SetTxt("folders/system", Value)
        End Set
    End Property

    Public Property FoldersAppSyst() As String
        Get
            FoldersAppSyst = GetTxt("folders/app-syst")
        End Get
        Set(ByVal Value As String)
            SetTxt("folders/app-syst", Value)
        End Set
    End Property

    Public Property FoldersVersion() As String
        Get
            FoldersVersion = GetTxt("folders/version")
        End Get
        Set(ByVal Value As String)
            SetTxt("folders/version", Value)
        End Set
    End Property

    Public Property FoldersVersionSubFolder() As String
        Get
            FoldersVersionSubFolder = GetTxt("folders/version-sub-folder")
        End Get
        Set(ByVal Value As String)
            SetTxt("folders/version-sub-folder", Value)
        End Set
    End Property

    Public ReadOnly Property FoldersDevelopment() As String
        Get
            ' Built from the stored version folder plus the development subfolder name from the
            ' system settings. With an empty version folder, the result starts with a bare
            ' backslash.
            FoldersDevelopment = FoldersVersion & "\" & rpSettings.System.SfDevelop
        End Get
    End Property

    'La carpeta development segun los ajustes de la aplicacion (si la de la configuracion ya no vale)
    Public ReadOnly Property FoldersDevelopmentRemake() As String
        Get
            ' Ignores the stored folders and rebuilds the path from the application settings,
            ' choosing the last-but-one reference when the document was loaded with that flag.
            If mblnLastButOne Then
                FoldersDevelopmentRemake = rpSettings.AppSettings.VersionsDevelopmentRefLbo
            Else
                FoldersDevelopmentRemake = rpSettings.AppSettings.VersionsDevelopmentRef
            End If
        End Get
    End Property

    Public Property FoldersInstallPrepare() As String
        Get
            FoldersInstallPrepare = GetTxt("folders/install-prepare")
        End Get
        Set(ByVal Value As String)
            SetTxt("folders/install-prepare", Value)
        End Set
    End Property

    Public ReadOnly Property FoldersInstallPrepareNode() As MSXML2.IXMLDOMElement
        Get
            ' The *Node properties hand out the element itself through GetNd, not its text, so
            ' callers can bind to or edit it directly. They work even when Loaded is False.
            FoldersInstallPrepareNode = GetNd("folders/install-prepare")
        End Get
    End Property

    Public Property FoldersServerOnLine() As Boolean
        Get
            ' Server options are read as booleans through GetBln, so an empty element reads as
            ' whatever ConvertToBoolean returns for "".
            FoldersServerOnLine = GetBln("folders/server/on-line")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("folders/server/on-line", Value)
        End Set
    End Property

    Public ReadOnly Property FoldersServerOnLineNode() As MSXML2.IXMLDOMElement
        Get
            FoldersServerOnLineNode = GetNd("folders/server/on-line")
        End Get
    End Property

    Public Property FoldersServerMakeVerFolder() As Boolean
        Get
            FoldersServerMakeVerFolder = GetBln("folders/server/make-ver-folder")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("folders/server/make-ver-folder", Value)
        End Set
    End Property

    Public Property FoldersServerMakeVerFusXcf() As Boolean
        Get
            FoldersServerMakeVerFusXcf = GetBln("folders/server/make-ver-fus-xcf")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("folders/server/make-ver-fus-xcf", Value)
        End Set
    End Property

    Public ReadOnly Property FoldersServerMakeVerFusXcfNode() As MSXML2.IXMLDOMElement
        Get
            FoldersServerMakeVerFusXcfNode = GetNd("folders/server/make-ver-fus-xcf")
        End Get
    End Property

    Public Property FoldersServerWebRoot() As String
        Get
            FoldersServerWebRoot = GetTxt("folders/server/web-root")
        End Get
        Set(ByVal Value As String)
            SetTxt("folders/server/web-root", Value)
        End Set
    End Property

    Public ReadOnly Property FoldersServerWebRootNode() As MSXML2.IXMLDOMElement
        Get
            FoldersServerWebRootNode = GetNd("folders/server/web-root")
        End Get
    End Property

    Public Property FoldersServerDatabase() As String
        Get
            FoldersServerDatabase = GetTxt("folders/server/database")
        End Get
        Set(ByVal Value As String)
            SetTxt("folders/server/database", Value)
        End Set
    End Property

    Public ReadOnly Property FoldersServerDatabaseNode() As MSXML2.IXMLDOMElement
        Get
            FoldersServerDatabaseNode = GetNd("folders/server/database")
        End Get
    End Property

    '--- creation ---

    Public Property CreationStatus() As String
        Get
            CreationStatus = GetTxt("creation/status")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/status", Value)
        End Set
    End Property

    'Indice del paso principal de CStepsCreateVersion donde seguir: 0 XDS, 1 DAD, 2 paginas (tras DAD o
    'la distribucion), 3 instalacion
    Public ReadOnly Property CreationStatusForSteps() As Short
        Get
            ' Maps the stored creation status onto a main step index. Statuses 0, 1 and 2 map to
            ' themselves, status 3 maps to 2, and any other converted value maps to 3.
            Select Case rpU.ConvertToInt(CreationStatus)
                Case 0, 1, 2
                    CreationStatusForSteps = rpU.ConvertToInt(CreationStatus)
                ' Status 3 resumes at the pages step (index 2), the same step as status 2.
                Case 3
                    CreationStatusForSteps = 2
                ' Any value the converter gives outside 0 to 3 lands on the install step.
                Case Else
                    CreationStatusForSteps = 3
            End Select
        End Get
    End Property

    Public Property CreationCreatorID() As String
        Get
            CreationCreatorID = GetTxt("creation/creator-id")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/creator-id", Value)
        End Set
    End Property

    Public Property CreationAskBeforeCloseVer() As Boolean
        Get
            CreationAskBeforeCloseVer = GetBln("creation/ask-before-close-ver")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("creation/ask-before-close-ver", Value)
        End Set
    End Property

    Public ReadOnly Property CreationAskBeforeCloseVerNode() As MSXML2.IXMLDOMElement
        Get
            CreationAskBeforeCloseVerNode = GetNd("creation/ask-before-close-ver")
        End Get
    End Property

    Public Property CreationAutoFinish() As Boolean
        Get
            CreationAutoFinish = GetBln("creation/auto-finish")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("creation/auto-finish", Value)
        End Set
    End Property

    Public ReadOnly Property CreationAutoFinishNode() As MSXML2.IXMLDOMElement
        Get
            CreationAutoFinishNode = GetNd("creation/auto-finish")
        End Get
    End Property

    Public Property CreationDoProtocol() As Boolean
        Get
            CreationDoProtocol = GetBln("creation/do-protocol")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("creation/do-protocol", Value)
        End Set
    End Property

    Public ReadOnly Property CreationDoProtocolNode() As MSXML2.IXMLDOMElement
        Get
            CreationDoProtocolNode = GetNd("creation/do-protocol")
        End Get
    End Property

    Public Property CreationForR01Only() As Boolean
        Get
            CreationForR01Only = GetBln("creation/for-r01-only")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("creation/for-r01-only", Value)
        End Set
    End Property

    Public ReadOnly Property CreationForR01OnlyNode() As MSXML2.IXMLDOMElement
        Get
            CreationForR01OnlyNode = GetNd("creation/for-r01-only")
        End Get
    End Property

    Public Property CreationForRoleNum() As Short
        Get
            ' Stored as text and converted back through rpU.ConvertToInt into a Short on each
            ' read.
            CreationForRoleNum = rpU.ConvertToInt(GetTxt("creation/for-role-num"))
        End Get
        Set(ByVal Value As Short)
            SetTxt("creation/for-role-num", CStr(Value))
        End Set
    End Property

    Public ReadOnly Property CreationForRoleNumNode() As MSXML2.IXMLDOMElement
        Get
            CreationForRoleNumNode = GetNd("creation/for-role-num")
        End Get
    End Property

    Public Property CreationSetChecks() As Boolean
        Get
            CreationSetChecks = GetBln("creation/set-checks")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("creation/set-checks", Value)
        End Set
    End Property

    Public ReadOnly Property CreationSetChecksNode() As MSXML2.IXMLDOMElement
        Get
            CreationSetChecksNode = GetNd("creation/set-checks")
        End Get
    End Property

    Public Property CreationSkipDadUpdate() As Boolean
        Get
            CreationSkipDadUpdate = GetBln("creation/skip-dad-update")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("creation/skip-dad-update", Value)
        End Set
    End Property

    Public Property CreationUpdateOnly() As Boolean
        Get
            CreationUpdateOnly = GetBln("creation/update-only")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("creation/update-only", Value)
        End Set
    End Property

    Public ReadOnly Property CreationUpdateOnlyNode() As MSXML2.IXMLDOMElement
        Get
            CreationUpdateOnlyNode = GetNd("creation/update-only")
        End Get
    End Property

    'Predicado XPath para los DocumentDef: solo los marcados "updating" cuando se actualiza solamente
    Public ReadOnly Property UpdateCondition() As String
        Get
            ' Yields the "[@updating]" predicate only when update-only is on, so appending it to a
            ' DocumentDef path narrows the selection to updating documents; otherwise the path is
            ' unchanged.
            UpdateCondition = IIf(CreationUpdateOnly, "[@updating]", "")
        End Get
    End Property

    Public Property CreationMaxXDSID() As Long
        Get
            ' Stored as text and read back through rpU.ConvStrToLngLng; the setter writes CStr of
            ' the value.
            CreationMaxXDSID = rpU.ConvStrToLngLng(GetTxt("creation/max-xds-id"))
        End Get
        Set(ByVal Value As Long)
            SetTxt("creation/max-xds-id", CStr(Value))
        End Set
    End Property

    Public Property CreationMaxDADID() As Long
        Get
            CreationMaxDADID = rpU.ConvStrToLngLng(GetTxt("creation/max-dad-id"))
        End Get
        Set(ByVal Value As Long)
            SetTxt("creation/max-dad-id", CStr(Value))
        End Set
    End Property

    '--- creation inputs ---

    'Elemento con los hijos main (XDS principal) y additional (los adicionales)
    Public ReadOnly Property CreationInputsXDS() As MSXML2.IXMLDOMElement
        Get
            ' Every XDS-input property below goes through this element. Main is a single child,
            ' while "additional" may repeat.
            CreationInputsXDS = GetNd("creation/inputs/xds")
        End Get
    End Property

    Public Property CreationInputsXDSMain() As String
        Get
            CreationInputsXDSMain = GetTxt("creation/inputs/xds/main")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/inputs/xds/main", Value)
        End Set
    End Property

    Public ReadOnly Property CreationInputsXDSMainNode() As MSXML2.IXMLDOMElement
        Get
            CreationInputsXDSMainNode = GetNd("creation/inputs/xds/main")
        End Get
    End Property

    'El XDS principal con el mismo nombre en la carpeta app-syst de los ajustes de la aplicacion
    Public ReadOnly Property CreationInputXDSMainRemake() As String
        Get
            ' Keeps only the file name after the last backslash of the stored main input and puts
            ' it under the app-syst folder from the settings. For example, "x\y\main.xds" becomes
            ' BasicReplicFoldersAppSyst & "\main.xds"; a name with no backslash is used whole,
            ' because InStrRev returns 0.
            CreationInputXDSMainRemake = rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & _
                Mid(CreationInputsXDSMain, InStrRev(CreationInputsXDSMain, "\") + 1)
        End Get
    End Property

    Public ReadOnly Property CreationInputsXDSAdditionalCount() As Integer
        Get
            ' Counts the direct "additional" children only. A fresh SetAsNew document gives 0.
            CreationInputsXDSAdditionalCount = CreationInputsXDS.selectNodes("additional").length
        End Get
    End Property

    Public ReadOnly Property CreationInputsXDSAdditionalList(ByVal intIndex As Integer) As MSXML2.IXMLDOMElement
        Get
            ' The node list is queried again on every access. An index outside the range gets a
            ' null item from MSXML, which is why GetAdditionalXDSWay checks bounds first.
            CreationInputsXDSAdditionalList = CreationInputsXDS.selectNodes("additional").item(intIndex)
        End Get
    End Property

    Public Property CreationInputsXDSOnlyMain() As Boolean
        Get
            CreationInputsXDSOnlyMain = GetBln("creation/inputs/xds-only-main")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("creation/inputs/xds-only-main", Value)
        End Set
    End Property

    Public ReadOnly Property CreationInputsXDSOnlyMainNode() As MSXML2.IXMLDOMElement
        Get
            CreationInputsXDSOnlyMainNode = GetNd("creation/inputs/xds-only-main")
        End Get
    End Property

    Public Property CreationInputsLUpFilter() As String
        Get
            CreationInputsLUpFilter = GetTxt("creation/inputs/l-up-filter")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/inputs/l-up-filter", Value)
        End Set
    End Property

    Public Property CreationInputsLUpFilterOn() As Boolean
        Get
            CreationInputsLUpFilterOn = GetBln("creation/inputs/l-up-filter-on")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("creation/inputs/l-up-filter-on", Value)
        End Set
    End Property

    Public ReadOnly Property CreationInputsLUpFilterOnNode() As MSXML2.IXMLDOMElement
        Get
            CreationInputsLUpFilterOnNode = GetNd("creation/inputs/l-up-filter-on")
        End Get
    End Property

    Public Property CreationInputsUsersAreNew() As Boolean
        Get
            CreationInputsUsersAreNew = GetBln("creation/inputs/users-are-new")
        End Get
        Set(ByVal Value As Boolean)
            SetBln("creation/inputs/users-are-new", Value)
        End Set
    End Property

    '--- change lists ---

    Public ReadOnly Property ChangedDocTypes() As String()
        Get
            ' Returns a new array on each read. Changing it does not change the document; use
            ' AddChangedDocType or ClearChangedDocTypeList for that.
            ChangedDocTypes = GetList("creation/changed-doc-types")
        End Get
    End Property

    Public ReadOnly Property ChangedIntfTypes() As String()
        Get
            ChangedIntfTypes = GetList("creation/changed-intf-types")
        End Get
    End Property

    ''' <summary>
    ''' Filled only by SetNoneUpdatingDbTypesOfUpdViews, which rebuilds it from a final XDS
    ''' document.
    ''' </summary>
    Public ReadOnly Property NoneUpdatingDbTypesOfUpdViews() As String()
        Get
            NoneUpdatingDbTypesOfUpdViews = GetList("creation/none-updating-db-types")
        End Get
    End Property

    '--- creation steps (creator, start and end time of the five build steps) ---

    Public Property CreationStepsXDSCmplCreator() As String
        Get
            ' Step creator and times are stored exactly as the caller's strings, with no date
            ' parsing. ClearCrtStepXDSCpl blanks all three fields of this step.
            CreationStepsXDSCmplCreator = GetTxt("creation/steps/xds-cmpl/creator")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/xds-cmpl/creator", Value)
        End Set
    End Property

    Public Property CreationStepsXDSCmplStartTime() As String
        Get
            CreationStepsXDSCmplStartTime = GetTxt("creation/steps/xds-cmpl/start-time")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/xds-cmpl/start-time", Value)
        End Set
    End Property

    Public Property CreationStepsXDSCmplEndTime() As String
        Get
            CreationStepsXDSCmplEndTime = GetTxt("creation/steps/xds-cmpl/end-time")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/xds-cmpl/end-time", Value)
        End Set
    End Property

    ''' <summary>
    ''' The DAD creation step keeps the same three fields as the other steps. ClearCrtStepDADCrt
    ''' blanks them.
    ''' </summary>
    Public Property CreationStepsDADCrtCreator() As String
        Get
            CreationStepsDADCrtCreator = GetTxt("creation/steps/dad-crt/creator")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/dad-crt/creator", Value)
        End Set
    End Property

    Public Property CreationStepsDADCrtStartTime() As String
        Get
            CreationStepsDADCrtStartTime = GetTxt("creation/steps/dad-crt/start-time")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/dad-crt/start-time", Value)
        End Set
    End Property

    Public Property CreationStepsDADCrtEndTime() As String
        Get
            CreationStepsDADCrtEndTime = GetTxt("creation/steps/dad-crt/end-time")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/dad-crt/end-time", Value)
        End Set
    End Property

    ''' <summary>
    ''' The cloud distribution step's fields are blanked by ClearCrtStepCldDistr.
    ''' </summary>
    Public Property CreationStepsCloudDistribCreator() As String
        Get
            CreationStepsCloudDistribCreator = GetTxt("creation/steps/cloud-distrib/creator")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/cloud-distrib/creator", Value)
        End Set
    End Property

    Public Property CreationStepsCloudDistribStartTime() As String
        Get
            CreationStepsCloudDistribStartTime = GetTxt("creation/steps/cloud-distrib/start-time")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/cloud-distrib/start-time", Value)
        End Set
    End Property

    Public Property CreationStepsCloudDistribEndTime() As String
        Get
            CreationStepsCloudDistribEndTime = GetTxt("creation/steps/cloud-distrib/end-time")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/cloud-distrib/end-time", Value)
        End Set
    End Property

    ''' <summary>
    ''' The pages creation step's fields are blanked by ClearCrtStepPagesCrt.
    ''' </summary>
    Public Property CreationStepsPagesCrtCreator() As String
        Get
            CreationStepsPagesCrtCreator = GetTxt("creation/steps/pages-crt/creator")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/pages-crt/creator", Value)
        End Set
    End Property

    Public Property CreationStepsPagesCrtStartTime() As String
        Get
            CreationStepsPagesCrtStartTime = GetTxt("creation/steps/pages-crt/start-time")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/pages-crt/start-time", Value)
        End Set
    End Property

    Public Property CreationStepsPagesCrtEndTime() As String
        Get
            CreationStepsPagesCrtEndTime = GetTxt("creation/steps/pages-crt/end-time")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/pages-crt/end-time", Value)
        End Set
    End Property

    ''' <summary>
    ''' The install step's fields are blanked by ClearCrtStepInstall.
    ''' </summary>
    Public Property CreationStepsInstallCreator() As String
        Get
            CreationStepsInstallCreator = GetTxt("creation/steps/install/creator")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/install/creator", Value)
        End Set
    End Property

    Public Property CreationStepsInstallStartTime() As String
        Get
            CreationStepsInstallStartTime = GetTxt("creation/steps/install/start-time")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/install/start-time", Value)
        End Set
    End Property

    Public Property CreationStepsInstallEndTime() As String
        Get
            ' Returns an empty string while the install step has not been finished or after it was
            ' cleared, the same as for an unloaded document.
            CreationStepsInstallEndTime = GetTxt("creation/steps/install/end-time")
        End Get
        Set(ByVal Value As String)
            SetTxt("creation/steps/install/end-time", Value)
        End Set
    End Property

#End Region

End Class
