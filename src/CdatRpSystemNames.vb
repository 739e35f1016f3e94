' Reads one XML settings document, system.xcf, from a folder given to Load, and answers lookups of
' file names, subfolder names and other settings through read-only properties. Load parses the
' file into a single MSXML DOMDocument60 held for the life of the instance and sets the loaded
' flag. The settings properties read through one of three private helpers, GetFl, GetFd or GetOth,
' which put the property's key under /system_settings/files, /system_settings/subfolders or
' /system_settings/other as an XPath and return the text of the first matching node. Until a Load
' succeeds, or after Loaded is set to False, the helpers return an empty string, so the string
' properties yield empty text or their built-in fallback. Option Compare Text makes the VB string
' tests here case-insensitive, but XPath names are still matched case-sensitively.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

''' <summary>
''' One instance wraps one parsed settings document; a later successful Load replaces the document
''' and the remembered folder, and every property reads whatever the most recent Load left in place.
''' Being Friend, it can only be created from inside the same assembly.
''' </summary>
Friend Class CdatRpSystemNames
	
	'constant strings ---------------------------------------------------------------------------
    Private mstrFolder As String
    ''' <summary>
    ''' Gate for all three lookup helpers: while False they return an empty string at once without
    ''' querying the document. Load sets it, and the Loaded property can overwrite it from outside.
    ''' </summary>
    Private mblnLoaded As Boolean
	''' <summary>
	''' Created together with the instance and reused by every Load call, so there is never more
	''' than one settings document per instance.
	''' </summary>
	Private mobjXMLSystem As New MSXML2.DOMDocument60

    ''' <summary>
    ''' Appended to the folder passed to Load with a backslash in between; for example
    ''' Load("C:\srv") opens C:\srv\system.xcf.
    ''' </summary>
    Private Const MSTR_FILE_NAME As String = "system.xcf"
    ''' <summary>
    ''' Only handed out by SystemUpdatesFileName; no method in this class opens or parses this file.
    ''' </summary>
    Private Const MSTR_UPDATES As String = "updates.xml"


    'Es el texto que hay en las base de datos para la entrada de la aplicacion en la que puede vivir la flexi/1
    Private Const LOCAL_APP_AS As String = "(alvaro)"

    ''' <summary>
    ''' Written only by a failed Load; a successful Load leaves it as it was, so it only describes
    ''' the current state right after Load returned False.
    ''' </summary>
    Private mstrLoadErr As String

    'Lee el archivo del ssitema del servidor
    Public Function Load(strFolder As String) As Boolean

        ' MSXML load returns False when the file cannot be read or is not well-formed XML, and
        ' parseError then describes the problem.
        If mobjXMLSystem.load(strFolder & "\" & MSTR_FILE_NAME) = False Then
            ' The message is the text from RpTransfer.rpLang, the parser's reason, the full path
            ' and, after a line break, the source text the parser stopped on, joined with no
            ' separators added between them.
            mstrLoadErr = RpTransfer.rpLang("CdatRpSystemNames", 1, 1, 1) & mobjXMLSystem.parseError.reason & strFolder & "\" & MSTR_FILE_NAME & vbNewLine & mobjXMLSystem.parseError.srcText
            ' Clearing the flag makes every helper return empty text even if an earlier Load had
            ' succeeded; the function result is never assigned on this branch, so Load returns the
            ' Boolean default, False.
            mblnLoaded = False
        Else
            mblnLoaded = True
            ' Load returns True only here, after the document has parsed.
            Load = True
            ' The folder is stored only on success, so SystemFolder keeps the last folder that
            ' loaded and is empty before the first success.
            mstrFolder = strFolder
        End If

    End Function

    ''' <summary>
    ''' Empty until some Load fails; see mstrLoadErr for why it may be stale after a later success.
    ''' </summary>
    Public ReadOnly Property LoadErrStr() As String
        Get
            LoadErrStr = mstrLoadErr
        End Get
    End Property

    'Devuelve la ruta del archivo desde donde se carga desde el servidor
    Public ReadOnly Property SystemFolder() As String
        Get
            ' Returned exactly as the caller passed it to Load, with no backslash added or
            ' removed.
            SystemFolder = mstrFolder
        End Get
    End Property

    'Devuelve el nombre del archivo que contiene el sistema
    Public ReadOnly Property SystemFileName() As String
        Get
            ' A constant, available whether or not anything is loaded.
            SystemFileName = MSTR_FILE_NAME
        End Get
    End Property

    ''' <summary>
    ''' The bare file name; callers must combine it with a folder themselves.
    ''' </summary>
    Public ReadOnly Property SystemUpdatesFileName() As String
        Get
            SystemUpdatesFileName = MSTR_UPDATES
        End Get
    End Property

    'Devuelve true si el archivo se ha cargado correctamente
    Public Property Loaded() As Boolean
        Get
            ' Reports the flag, not the document: it can be True after a caller set it even though
            ' no file was ever parsed.
            Loaded = mblnLoaded
        End Get
        Set(ByVal Value As Boolean)
            ' Writing True loads nothing and lets the helpers query whatever the document holds;
            ' writing False makes all lookups return empty text without discarding the document.
            mblnLoaded = Value
        End Set
    End Property

    Public ReadOnly Property FlxTestSuffix() As String
        Get
            ' Held in a local so the fallback can be applied before the property returns.
            Dim strNewSuffix As String
            strNewSuffix = GetFl("@test-suffix")
            ' A missing attribute, an empty one and an unloaded document all give an empty string,
            ' so each case falls back to mxl; this property is never empty.
            If strNewSuffix = "" Then _
                strNewSuffix = "mxl"
            FlxTestSuffix = strNewSuffix
        End Get
    End Property

    ''' <summary>
    ''' Keys with a slash address nested elements: this one resolves to
    ''' /system_settings/files/input/users, so both input and users must exist.
    ''' </summary>
    Public ReadOnly Property FlInputUsers() As String
        Get
            FlInputUsers = GetFl("input/users")
        End Get
    End Property

    ''' <summary>
    ''' The input group holds suffix settings for actions, fxs and schema alongside the users entry.
    ''' </summary>
    Public ReadOnly Property FlInputActionsSuffix() As String
        Get
            FlInputActionsSuffix = GetFl("input/actions-suffix")
        End Get
    End Property

    Public ReadOnly Property FlInputFxsSuffix() As String
        Get
            FlInputFxsSuffix = GetFl("input/fxs-suffix")
        End Get
    End Property

    Public ReadOnly Property FlInputSchemaSuffix() As String
        Get
            FlInputSchemaSuffix = GetFl("input/schema-suffix")
        End Get
    End Property

    ''' <summary>
    ''' Development group: each property reads one child of files/development, and a missing child
    ''' gives empty text rather than an error.
    ''' </summary>
    Public ReadOnly Property FlDevlConfigVer() As String
        Get
            FlDevlConfigVer = GetFl("development/config-version")
        End Get
    End Property

    ''' <summary>
    ''' Key copy-err-prot under development.
    ''' </summary>
    Public ReadOnly Property FlDevlCopyErrProt() As String
        Get
            FlDevlCopyErrProt = GetFl("development/copy-err-prot")
        End Get
    End Property

    ''' <summary>
    ''' Key dev-branches under development.
    ''' </summary>
    Public ReadOnly Property FlDevlDevBranches() As String
        Get
            FlDevlDevBranches = GetFl("development/dev-branches")
        End Get
    End Property

    Public ReadOnly Property FlDevlDAD() As String
        Get
            FlDevlDAD = GetFl("development/dad")
        End Get
    End Property

    ''' <summary>
    ''' Key db-tabs-csv under development.
    ''' </summary>
    Public ReadOnly Property FlDevlDbTabsCsv() As String
        Get
            FlDevlDbTabsCsv = GetFl("development/db-tabs-csv")
        End Get
    End Property

    Public ReadOnly Property FlDevlErrorList() As String
        Get
            FlDevlErrorList = GetFl("development/error-list")
        End Get
    End Property

    ''' <summary>
    ''' match-docs also exists under output/roles; the section part of the path is what keeps the
    ''' two lookups apart.
    ''' </summary>
    Public ReadOnly Property FlDevlMatchDocs() As String
        Get
            FlDevlMatchDocs = GetFl("development/match-docs")
        End Get
    End Property

    Public ReadOnly Property FlDevlDrdRegister() As String
        Get
            FlDevlDrdRegister = GetFl("development/drd-register")
        End Get
    End Property

    ''' <summary>
    ''' Key general-areas; the property name abbreviates it.
    ''' </summary>
    Public ReadOnly Property FlDevlGenAreas() As String
        Get
            FlDevlGenAreas = GetFl("development/general-areas")
        End Get
    End Property

    Public ReadOnly Property FlDevlGenElements() As String
        Get
            FlDevlGenElements = GetFl("development/general-elements")
        End Get
    End Property

    ''' <summary>
    ''' history-dad appears under development, output/roles and system; three properties read three
    ''' separate elements.
    ''' </summary>
    Public ReadOnly Property FlDevlHistDAD() As String
        Get
            FlDevlHistDAD = GetFl("development/history-dad")
        End Get
    End Property

    ''' <summary>
    ''' history-xds follows the same three-section pattern as history-dad.
    ''' </summary>
    Public ReadOnly Property FlDevlHistXDS() As String
        Get
            FlDevlHistXDS = GetFl("development/history-xds")
        End Get
    End Property

    Public ReadOnly Property FlDevlMergeXDS() As String
        Get
            FlDevlMergeXDS = GetFl("development/merge-xds")
        End Get
    End Property

    Public ReadOnly Property FlDevlNotCompleted() As String
        Get
            FlDevlNotCompleted = GetFl("development/not-completed")
        End Get
    End Property

    Public ReadOnly Property FlDevlProtocol() As String
        Get
            FlDevlProtocol = GetFl("development/protocol")
        End Get
    End Property

    ''' <summary>
    ''' Key wash-xds under development.
    ''' </summary>
    Public ReadOnly Property FlDevlWashXDS() As String
        Get
            FlDevlWashXDS = GetFl("development/wash-xds")
        End Get
    End Property

    Public ReadOnly Property FlDevlUsersRegDef() As String
        Get
            FlDevlUsersRegDef = GetFl("development/users-reg-def")
        End Get
    End Property

    Public ReadOnly Property FlDevlPreparedCba() As String
        Get
            FlDevlPreparedCba = GetFl("development/prepared-cba")
        End Get
    End Property

    ''' <summary>
    ''' Key to-update-xds under development.
    ''' </summary>
    Public ReadOnly Property FlDevlToUpdateXDS() As String
        Get
            FlDevlToUpdateXDS = GetFl("development/to-update-xds")
        End Get
    End Property

    ''' <summary>
    ''' Plain xds here; output/roles/xds is read by FlOutputRolesXDS.
    ''' </summary>
    Public ReadOnly Property FlDevlXDS() As String
        Get
            FlDevlXDS = GetFl("development/xds")
        End Get
    End Property

    ''' <summary>
    ''' Keys under output/roles/document are three levels below files; output, roles and document
    ''' must all be present for a value to come back.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocActions() As String
        Get
            FlOutputRolesDocActions = GetFl("output/roles/document/actions")
        End Get
    End Property

    ''' <summary>
    ''' Key brimeria-form under output/roles/document.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocBrimeriaForm() As String
        Get
            FlOutputRolesDocBrimeriaForm = GetFl("output/roles/document/brimeria-form")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocHrLang() As String
        Get
            FlOutputRolesDocHrLang = GetFl("output/roles/document/hr-lang")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocBrimeriaLang() As String
        Get
            FlOutputRolesDocBrimeriaLang = GetFl("output/roles/document/brimeria-lang")
        End Get
    End Property

    ''' <summary>
    ''' This key's element name differs in spelling from the property name; system.xcf must use the
    ''' key exactly as written here, because XPath compares names character by character and
    ''' case-sensitively whatever Option Compare says.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocBrimeriaPreview() As String
        Get
            FlOutputRolesDocBrimeriaPreview = GetFl("output/roles/document/brimeria-prevew")
        End Get
    End Property

    ''' <summary>
    ''' Key dsn-temp; its system/temps counterpart is dsn, read by FlSystemTempsDsn.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocDsnTemp() As String
        Get
            FlOutputRolesDocDsnTemp = GetFl("output/roles/document/dsn-temp")
        End Get
    End Property

    ''' <summary>
    ''' duplicity-red-xsl is also read under system/temps by FlSystemTempsDuplReds.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocDuplReds() As String
        Get
            FlOutputRolesDocDuplReds = GetFl("output/roles/document/duplicity-red-xsl")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocForm() As String
        Get
            FlOutputRolesDocForm = GetFl("output/roles/document/form")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocInfo() As String
        Get
            FlOutputRolesDocInfo = GetFl("output/roles/document/info")
        End Get
    End Property

    ''' <summary>
    ''' The only numeric setting read from the files section; the result is produced by converting
    ''' text, not by reading a number.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocGNumber() As Short
        Get
            ' The text goes through RpTransfer.rpU.ConvStrToInt and the result is converted
            ' implicitly to Short, which Option Strict Off permits; if that call returns a wider
            ' integer, a value outside -32768 to 32767 raises an overflow at runtime. Unloaded,
            ' the input is an empty string.
            FlOutputRolesDocGNumber = RpTransfer.rpU.ConvStrToInt(GetFl("output/roles/document/g-number"))
        End Get
    End Property

    ''' <summary>
    ''' The key reads mapp-get, word order reversed from the property name; FlOutputRolesDocSetMapp
    ''' reads mapp-set.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocGetMapp() As String
        Get
            FlOutputRolesDocGetMapp = GetFl("output/roles/document/mapp-get")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocHtmlRead() As String
        Get
            FlOutputRolesDocHtmlRead = GetFl("output/roles/document/html-read")
        End Get
    End Property

    ''' <summary>
    ''' html-read-ext is a separate element from html-read, not a suffix added by this code.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocHtmlReadExt() As String
        Get
            FlOutputRolesDocHtmlReadExt = GetFl("output/roles/document/html-read-ext")
        End Get
    End Property

    ''' <summary>
    ''' Key intf-src-temp; the system/temps counterpart is intf-src.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocIntfSrcTemp() As String
        Get
            FlOutputRolesDocIntfSrcTemp = GetFl("output/roles/document/intf-src-temp")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocLoadPseudo() As String
        Get
            FlOutputRolesDocLoadPseudo = GetFl("output/roles/document/load-pseudo")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocLoadView() As String
        Get
            FlOutputRolesDocLoadView = GetFl("output/roles/document/load-view")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocMenus() As String
        Get
            FlOutputRolesDocMenus = GetFl("output/roles/document/menus")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocNew() As String
        Get
            FlOutputRolesDocNew = GetFl("output/roles/document/new")
        End Get
    End Property

    ''' <summary>
    ''' Key recount-plan; the property name abbreviates it.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocRecntPlan() As String
        Get
            FlOutputRolesDocRecntPlan = GetFl("output/roles/document/recount-plan")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocPrintTemp() As String
        Get
            FlOutputRolesDocPrintTemp = GetFl("output/roles/document/print-temp")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocSchema() As String
        Get
            FlOutputRolesDocSchema = GetFl("output/roles/document/schema")
        End Get
    End Property

    ''' <summary>
    ''' Key action-protocol under output/roles/document.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocActionProtocol() As String
        Get
            FlOutputRolesDocActionProtocol = GetFl("output/roles/document/action-protocol")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocAsNew() As String
        Get
            FlOutputRolesDocAsNew = GetFl("output/roles/document/as-new")
        End Get
    End Property

    ''' <summary>
    ''' Key validate-doc-draft, the same element name as the system/temps one read by
    ''' FlSystemTempsValidtDocDraft.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocValdtDraft() As String
        Get
            FlOutputRolesDocValdtDraft = GetFl("output/roles/document/validate-doc-draft")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocRemoteSelect() As String
        Get
            FlOutputRolesDocRemoteSelect = GetFl("output/roles/document/remote-select")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocSaveElems() As String
        Get
            FlOutputRolesDocSaveElems = GetFl("output/roles/document/save-elems")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocSavePseudo() As String
        Get
            FlOutputRolesDocSavePseudo = GetFl("output/roles/document/save-pseudo")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocSaveView() As String
        Get
            FlOutputRolesDocSaveView = GetFl("output/roles/document/save-view")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocSetMapp() As String
        Get
            FlOutputRolesDocSetMapp = GetFl("output/roles/document/mapp-set")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocSnList() As String
        Get
            FlOutputRolesDocSnList = GetFl("output/roles/document/sn-list")
        End Get
    End Property

    ''' <summary>
    ''' Key ssn-temp; system/temps splits this into ssn-mult and ssn-sing.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDocSsnTemp() As String
        Get
            FlOutputRolesDocSsnTemp = GetFl("output/roles/document/ssn-temp")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocStructure() As String
        Get
            FlOutputRolesDocStructure = GetFl("output/roles/document/structure")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocTempList() As String
        Get
            FlOutputRolesDocTempList = GetFl("output/roles/document/temp-list")
        End Get
    End Property

    ''' <summary>
    ''' From here on the roles keys sit directly under output/roles rather than under
    ''' output/roles/document.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesAppsMapp() As String
        Get
            FlOutputRolesAppsMapp = GetFl("output/roles/apps-mapp")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDAD() As String
        Get
            FlOutputRolesDAD = GetFl("output/roles/dad")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocsInGroups() As String
        Get
            FlOutputRolesDocsInGroups = GetFl("output/roles/docs-in-groups")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesDocList() As String
        Get
            FlOutputRolesDocList = GetFl("output/roles/doc-list")
        End Get
    End Property

    ''' <summary>
    ''' drd-lists also exists under system/temps, together with drd-lists-syst.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesDrdLists() As String
        Get
            FlOutputRolesDrdLists = GetFl("output/roles/drd-lists")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesHistDAD() As String
        Get
            FlOutputRolesHistDAD = GetFl("output/roles/history-dad")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesHistXDS() As String
        Get
            FlOutputRolesHistXDS = GetFl("output/roles/history-xds")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesInfo() As String
        Get
            FlOutputRolesInfo = GetFl("output/roles/info")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesInterfList() As String
        Get
            FlOutputRolesInterfList = GetFl("output/roles/interf-list")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesMapsMenu() As String
        Get
            FlOutputRolesMapsMenu = GetFl("output/roles/maps-menu")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesMatchDocs() As String
        Get
            FlOutputRolesMatchDocs = GetFl("output/roles/match-docs")
        End Get
    End Property

    ''' <summary>
    ''' Prefix and suffix are separate elements, menu-gr-prefix and menu-gr-suffix; nothing here
    ''' joins them.
    ''' </summary>
    Public ReadOnly Property FlOutputRolesMnGrPrefix() As String
        Get
            FlOutputRolesMnGrPrefix = GetFl("output/roles/menu-gr-prefix")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesMnGrSuffix() As String
        Get
            FlOutputRolesMnGrSuffix = GetFl("output/roles/menu-gr-suffix")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesMenus() As String
        Get
            FlOutputRolesMenus = GetFl("output/roles/menus")
        End Get
    End Property

    ''' <summary>
    ''' Reads system/temps/action-sorts although it is placed among output properties;
    ''' FlSystemActnSorts reads the separate system/action-sorts element.
    ''' </summary>
    Public ReadOnly Property FlSystemTempsActSorts() As String
        Get
            FlSystemTempsActSorts = GetFl("system/temps/action-sorts")
        End Get
    End Property

    ''' <summary>
    ''' Key segment-styles under system/temps.
    ''' </summary>
    Public ReadOnly Property FlSystemTempsSegmentStyles() As String
        Get
            FlSystemTempsSegmentStyles = GetFl("system/temps/segment-styles")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesSelectNewDoc() As String
        Get
            FlOutputRolesSelectNewDoc = GetFl("output/roles/select-new-doc")
        End Get
    End Property

    Public ReadOnly Property FlOutputRolesXDS() As String
        Get
            FlOutputRolesXDS = GetFl("output/roles/xds")
        End Get
    End Property

    ''' <summary>
    ''' output/other group; the key is actions-register, longer than the property name.
    ''' </summary>
    Public ReadOnly Property FlOutputOtherActionReg() As String
        Get
            FlOutputOtherActionReg = GetFl("output/other/actions-register")
        End Get
    End Property

    ''' <summary>
    ''' intra-settings and intra-sections are two separate elements.
    ''' </summary>
    Public ReadOnly Property FlOutputOtherIntraSetts() As String
        Get
            FlOutputOtherIntraSetts = GetFl("output/other/intra-settings")
        End Get
    End Property

    Public ReadOnly Property FlOutputOtherIntraSectns() As String
        Get
            FlOutputOtherIntraSectns = GetFl("output/other/intra-sections")
        End Get
    End Property

    Public ReadOnly Property FlOutputOtherUsers() As String
        Get
            FlOutputOtherUsers = GetFl("output/other/users")
        End Get
    End Property

    Public ReadOnly Property FlOutputOtherRoles() As String
        Get
            FlOutputOtherRoles = GetFl("output/other/roles")
        End Get
    End Property

    Public ReadOnly Property FlOutputOtherCheckSuffix() As String
        Get
            FlOutputOtherCheckSuffix = GetFl("output/other/check-suffix")
        End Get
    End Property

    ''' <summary>
    ''' Key site-files-register under output/other.
    ''' </summary>
    Public ReadOnly Property FlOutputOtherSiteFlsReg() As String
        Get
            FlOutputOtherSiteFlsReg = GetFl("output/other/site-files-register")
        End Get
    End Property

    Public ReadOnly Property FlOutputOtherTransfSetts() As String
        Get
            FlOutputOtherTransfSetts = GetFl("output/other/transf-setts")
        End Get
    End Property

    Public ReadOnly Property FlOutputOtherActionsSuffix() As String
        Get
            FlOutputOtherActionsSuffix = GetFl("output/other/actions-suffix")
        End Get
    End Property

    ''' <summary>
    ''' Key web-sh-settings; the word order differs from the property name.
    ''' </summary>
    Public ReadOnly Property FlOutputOtherShWebSetts() As String
        Get
            FlOutputOtherShWebSetts = GetFl("output/other/web-sh-settings")
        End Get
    End Property

    ''' <summary>
    ''' Reads from output/other even though the property name has no Other in it; the same holds for
    ''' FlOutputVersActuList.
    ''' </summary>
    Public ReadOnly Property FlOutputVersActuInfo() As String
        Get
            FlOutputVersActuInfo = GetFl("output/other/vers-actu-info")
        End Get
    End Property

    Public ReadOnly Property FlOutputVersActuList() As String
        Get
            FlOutputVersActuList = GetFl("output/other/vers-actu-list")
        End Get
    End Property

    Public ReadOnly Property FlOutputOtherLanguages() As String
        Get
            FlOutputOtherLanguages = GetFl("output/other/languages")
        End Get
    End Property

    ''' <summary>
    ''' output/protocol group; the key is ws-list-register.
    ''' </summary>
    Public ReadOnly Property FlOutputProtWsList() As String
        Get
            FlOutputProtWsList = GetFl("output/protocol/ws-list-register")
        End Get
    End Property

    Public ReadOnly Property FlOutputProtSchAppProt() As String
        Get
            FlOutputProtSchAppProt = GetFl("output/protocol/sch-app-protocol")
        End Get
    End Property

    Public ReadOnly Property FlOutputProtWsAppProt() As String
        Get
            FlOutputProtWsAppProt = GetFl("output/protocol/ws-app-protocol")
        End Get
    End Property

    ''' <summary>
    ''' Key work-table-body under output/other.
    ''' </summary>
    Public ReadOnly Property FlOutputOtherWrkTbBd() As String
        Get
            FlOutputOtherWrkTbBd = GetFl("output/other/work-table-body")
        End Get
    End Property

    ''' <summary>
    ''' Reads output/other/shared-work-table although the property name has no Other in it.
    ''' </summary>
    Public ReadOnly Property FlOutputSharedWrkTb() As String
        Get
            FlOutputSharedWrkTb = GetFl("output/other/shared-work-table")
        End Get
    End Property

    ''' <summary>
    ''' system group: one level below files, except the new-app, service and temps subgroups.
    ''' </summary>
    Public ReadOnly Property FlSystemDADTabsXSL() As String
        Get
            FlSystemDADTabsXSL = GetFl("system/dad-tabs-xsl")
        End Get
    End Property

    ''' <summary>
    ''' Key make-doc-info, with no -xsl ending although the property name has Xsl.
    ''' </summary>
    Public ReadOnly Property FlSystemMakeDocInfoXsl() As String
        Get
            FlSystemMakeDocInfoXsl = GetFl("system/make-doc-info")
        End Get
    End Property

    ''' <summary>
    ''' Key establish-hist-xsl under system.
    ''' </summary>
    Public ReadOnly Property FlSystemEstablishHistoryXsl() As String
        Get
            FlSystemEstablishHistoryXsl = GetFl("system/establish-hist-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemExistRoles() As String
        Get
            FlSystemExistRoles = GetFl("system/existing-roles")
        End Get
    End Property

    Public ReadOnly Property FlSystemAppMetaInfo() As String
        Get
            FlSystemAppMetaInfo = GetFl("system/app-meta-info")
        End Get
    End Property

    Public ReadOnly Property FlSystemUpdatesList() As String
        Get
            FlSystemUpdatesList = GetFl("system/updates-list")
        End Get
    End Property

    Public ReadOnly Property FlSystemExistUsers() As String
        Get
            FlSystemExistUsers = GetFl("system/existing-users")
        End Get
    End Property

    Public ReadOnly Property FlSystemFunctions() As String
        Get
            FlSystemFunctions = GetFl("system/functions")
        End Get
    End Property

    Public ReadOnly Property FlSystemHistoryDAD() As String
        Get
            FlSystemHistoryDAD = GetFl("system/history-dad")
        End Get
    End Property

    Public ReadOnly Property FlSystemHistoryXDS() As String
        Get
            FlSystemHistoryXDS = GetFl("system/history-xds")
        End Get
    End Property

    Public ReadOnly Property FlSystemMakeIdxXdsXsl() As String
        Get
            FlSystemMakeIdxXdsXsl = GetFl("system/make-idx-xds-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemMaskSuffix() As String
        Get
            FlSystemMaskSuffix = GetFl("system/mask-suffix")
        End Get
    End Property

    ''' <summary>
    ''' Reads make-vdd-xsl although the property name says Temp.
    ''' </summary>
    Public ReadOnly Property FlSystemMakeVddTemp() As String
        Get
            FlSystemMakeVddTemp = GetFl("system/make-vdd-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemGetXsdByJsonXsl() As String
        Get
            FlSystemGetXsdByJsonXsl = GetFl("system/get-xsd-by-json-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemGetProtByJwspXsl() As String
        Get
            FlSystemGetProtByJwspXsl = GetFl("system/get-prot-by-jwsp-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemMakeSettsSaveXsl() As String
        Get
            FlSystemMakeSettsSaveXsl = GetFl("system/make-setts-save-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemMenuLangSplitTemp() As String
        Get
            FlSystemMenuLangSplitTemp = GetFl("system/menu-lang-split-temp")
        End Get
    End Property

    ''' <summary>
    ''' Distinct from FlSystemTempsActSorts: this one reads system/action-sorts directly.
    ''' </summary>
    Public ReadOnly Property FlSystemActnSorts() As String
        Get
            FlSystemActnSorts = GetFl("system/action-sorts")
        End Get
    End Property

    ''' <summary>
    ''' Key lsv-register under system.
    ''' </summary>
    Public ReadOnly Property FlSystemLsvRegs() As String
        Get
            FlSystemLsvRegs = GetFl("system/lsv-register")
        End Get
    End Property

    Public ReadOnly Property FlSystemGetBrimeriaViewSel() As String
        Get
            FlSystemGetBrimeriaViewSel = GetFl("system/get-brimeria-view-sel")
        End Get
    End Property

    ''' <summary>
    ''' The four Own properties read custom- keys: custom-col-temps, custom-input-temps,
    ''' custom-mapp-temps and custom-print-temps.
    ''' </summary>
    Public ReadOnly Property FlSystemOwnColTemps() As String
        Get
            FlSystemOwnColTemps = GetFl("system/custom-col-temps")
        End Get
    End Property

    Public ReadOnly Property FlSystemOwnInputTemps() As String
        Get
            FlSystemOwnInputTemps = GetFl("system/custom-input-temps")
        End Get
    End Property

    Public ReadOnly Property FlSystemOwnMappTemps() As String
        Get
            FlSystemOwnMappTemps = GetFl("system/custom-mapp-temps")
        End Get
    End Property

    Public ReadOnly Property FlSystemOwnPrintTemps() As String
        Get
            FlSystemOwnPrintTemps = GetFl("system/custom-print-temps")
        End Get
    End Property

    Public ReadOnly Property FlSystemRoleMatchDocsXsl() As String
        Get
            FlSystemRoleMatchDocsXsl = GetFl("system/role-match-docs-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemSrvConfigStructure() As String
        Get
            FlSystemSrvConfigStructure = GetFl("system/srv-config-structure")
        End Get
    End Property

    ''' <summary>
    ''' Key virtual-x-items under system.
    ''' </summary>
    Public ReadOnly Property FlSystemVirtualXitems() As String
        Get
            FlSystemVirtualXitems = GetFl("system/virtual-x-items")
        End Get
    End Property

    ''' <summary>
    ''' Reads system/user-list-temp; FlSystemTempsUserLstXsl reads the same element name one level
    ''' deeper, under system/temps.
    ''' </summary>
    Public ReadOnly Property FlSystemUserListTemp() As String
        Get
            FlSystemUserListTemp = GetFl("system/user-list-temp")
        End Get
    End Property

    Public ReadOnly Property FlSystemSqlKeyWords() As String
        Get
            FlSystemSqlKeyWords = GetFl("system/sql-key-words")
        End Get
    End Property

    Public ReadOnly Property FlSystemUserDrdList() As String
        Get
            FlSystemUserDrdList = GetFl("system/user-drd-list")
        End Get
    End Property

    Public ReadOnly Property FlSystemXdsDesignDefsHtm() As String
        Get
            FlSystemXdsDesignDefsHtm = GetFl("system/xds-design-defs-htm")
        End Get
    End Property

    Public ReadOnly Property FlSystemXdsDesignDefsXsl() As String
        Get
            FlSystemXdsDesignDefsXsl = GetFl("system/xds-design-defs-xsl")
        End Get
    End Property

    ''' <summary>
    ''' Key xds-design-defa-xsl, distinct from xds-design-defs-xsl read just above.
    ''' </summary>
    Public ReadOnly Property FlSystemXdsDesignDefActXsl() As String
        Get
            FlSystemXdsDesignDefActXsl = GetFl("system/xds-design-defa-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemXdsDesignDraft() As String
        Get
            FlSystemXdsDesignDraft = GetFl("system/xds-design-draft")
        End Get
    End Property

    Public ReadOnly Property FlSystemXdsDesignFitToSave() As String
        Get
            FlSystemXdsDesignFitToSave = GetFl("system/xds-design-fit-to-save")
        End Get
    End Property

    Public ReadOnly Property FlSystemXdsDesignHelpHtm() As String
        Get
            FlSystemXdsDesignHelpHtm = GetFl("system/xds-design-help-htm")
        End Get
    End Property

    Public ReadOnly Property FlSystemXdsDesignHelpXml() As String
        Get
            FlSystemXdsDesignHelpXml = GetFl("system/xds-design-help-xml")
        End Get
    End Property

    Public ReadOnly Property FlSystemXdsDesignHelpXsl() As String
        Get
            FlSystemXdsDesignHelpXsl = GetFl("system/xds-design-help-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemXdsDesignSetts() As String
        Get
            FlSystemXdsDesignSetts = GetFl("system/xds-design-setts")
        End Get
    End Property

    Public ReadOnly Property FlSystemXdsDesignSchema() As String
        Get
            FlSystemXdsDesignSchema = GetFl("system/xds-design-schema")
        End Get
    End Property

    Public ReadOnly Property FlSystemXdsDtd() As String
        Get
            FlSystemXdsDtd = GetFl("system/xds-dtd")
        End Get
    End Property

    Public ReadOnly Property FlSystemXsEquivalents() As String
        Get
            FlSystemXsEquivalents = GetFl("system/xs-equivalents")
        End Get
    End Property

    ''' <summary>
    ''' new-app subgroup: resolves to /system_settings/files/system/new-app/xds, two levels below
    ''' files.
    ''' </summary>
    Public ReadOnly Property FlSystemNewAppXds() As String
        Get
            FlSystemNewAppXds = GetFl("system/new-app/xds")
        End Get
    End Property

    Public ReadOnly Property FlSystemNewAppSettings() As String
        Get
            FlSystemNewAppSettings = GetFl("system/new-app/settings")
        End Get
    End Property

    'Se aÃ±aden los siguientes campos
    Public ReadOnly Property FlSystemNewExistRoles() As String
        Get
            ' Reads new-app/exist-roles, a different element name from the existing-roles read by
            ' FlSystemExistRoles.
            FlSystemNewExistRoles = GetFl("system/new-app/exist-roles")
        End Get
    End Property

    'Se aÃ±ade el siguiente campo
    Public ReadOnly Property FlSystemNewUpdatesList() As String
        Get
            ' Counterpart under new-app of the system/updates-list element read by
            ' FlSystemUpdatesList.
            FlSystemNewUpdatesList = GetFl("system/new-app/updates-list")
        End Get
    End Property


    ''' <summary>
    ''' service subgroup under system.
    ''' </summary>
    Public ReadOnly Property FlSystemServiceIconsRegister() As String
        Get
            FlSystemServiceIconsRegister = GetFl("system/service/icons-register")
        End Get
    End Property

    Public ReadOnly Property FlSystemServiceIconsCustomRegister() As String
        Get
            FlSystemServiceIconsCustomRegister = GetFl("system/service/icons-custom-register")
        End Get
    End Property

    ''' <summary>
    ''' system/temps subgroup; most entries here mirror an output/roles or output/roles/document key
    ''' of the same or a similar name.
    ''' </summary>
    Public ReadOnly Property FlSystemTempsAppWsList() As String
        Get
            FlSystemTempsAppWsList = GetFl("system/temps/app-ws-list")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsAppWsProtocol() As String
        Get
            FlSystemTempsAppWsProtocol = GetFl("system/temps/app-ws-protocol")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsAppSchProtocol() As String
        Get
            FlSystemTempsAppSchProtocol = GetFl("system/temps/app-sch-protocol")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsAsNewDoc() As String
        Get
            FlSystemTempsAsNewDoc = GetFl("system/temps/as-new")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsValidtDocDraft() As String
        Get
            FlSystemTempsValidtDocDraft = GetFl("system/temps/validate-doc-draft")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsAuthorsXsl() As String
        Get
            FlSystemTempsAuthorsXsl = GetFl("system/temps/authors-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsDrdLists() As String
        Get
            FlSystemTempsDrdLists = GetFl("system/temps/drd-lists")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsDrdListsSyst() As String
        Get
            FlSystemTempsDrdListsSyst = GetFl("system/temps/drd-lists-syst")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsDsn() As String
        Get
            FlSystemTempsDsn = GetFl("system/temps/dsn")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsDuplReds() As String
        Get
            FlSystemTempsDuplReds = GetFl("system/temps/duplicity-red-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsMappGet() As String
        Get
            FlSystemTempsMappGet = GetFl("system/temps/mapp-get")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsMappSet() As String
        Get
            FlSystemTempsMappSet = GetFl("system/temps/mapp-set")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsHrLang() As String
        Get
            FlSystemTempsHrLang = GetFl("system/temps/hr-lang")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsHtmlRead() As String
        Get
            FlSystemTempsHtmlRead = GetFl("system/temps/html-read")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsHtmlReadExt() As String
        Get
            FlSystemTempsHtmlReadExt = GetFl("system/temps/html-read-ext")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsIntfSrc() As String
        Get
            FlSystemTempsIntfSrc = GetFl("system/temps/intf-src")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsLoadPseudo() As String
        Get
            FlSystemTempsLoadPseudo = GetFl("system/temps/load-pseudo")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsLoadView() As String
        Get
            FlSystemTempsLoadView = GetFl("system/temps/load-view")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsNewDoc() As String
        Get
            FlSystemTempsNewDoc = GetFl("system/temps/new-doc")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsNewForm() As String
        Get
            FlSystemTempsNewForm = GetFl("system/temps/new-form")
        End Get
    End Property

    ''' <summary>
    ''' Key new-form-whed, a separate element from new-form.
    ''' </summary>
    Public ReadOnly Property FlSystemTempsNewFormWhed() As String
        Get
            FlSystemTempsNewFormWhed = GetFl("system/temps/new-form-whed")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsPrintDoc() As String
        Get
            FlSystemTempsPrintDoc = GetFl("system/temps/print-doc")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsRemoteSel() As String
        Get
            FlSystemTempsRemoteSel = GetFl("system/temps/remote-sel")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsRoleMenus() As String
        Get
            FlSystemTempsRoleMenus = GetFl("system/temps/role-menus")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsRoles() As String
        Get
            FlSystemTempsRoles = GetFl("system/temps/roles")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsSaveElems() As String
        Get
            FlSystemTempsSaveElems = GetFl("system/temps/save-elems")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsSavePseudo() As String
        Get
            FlSystemTempsSavePseudo = GetFl("system/temps/save-pseudo")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsSaveView() As String
        Get
            FlSystemTempsSaveView = GetFl("system/temps/save-view")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsSchema() As String
        Get
            FlSystemTempsSchema = GetFl("system/temps/schema")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsSelectNewDoc() As String
        Get
            FlSystemTempsSelectNewDoc = GetFl("system/temps/select-new-doc")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsSsnMult() As String
        Get
            FlSystemTempsSsnMult = GetFl("system/temps/ssn-mult")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsSsnSing() As String
        Get
            FlSystemTempsSsnSing = GetFl("system/temps/ssn-sing")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsUsers() As String
        Get
            FlSystemTempsUsers = GetFl("system/temps/users")
        End Get
    End Property

    ''' <summary>
    ''' Reads system/temps/user-list-temp, not system/user-list-temp.
    ''' </summary>
    Public ReadOnly Property FlSystemTempsUserLstXsl() As String
        Get
            FlSystemTempsUserLstXsl = GetFl("system/temps/user-list-temp")
        End Get
    End Property

    ''' <summary>
    ''' Key work-tb-bd-xsl under system/temps.
    ''' </summary>
    Public ReadOnly Property FlSystemTempsWrkTbBdXsl() As String
        Get
            FlSystemTempsWrkTbBdXsl = GetFl("system/temps/work-tb-bd-xsl")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsXCommon() As String
        Get
            FlSystemTempsXCommon = GetFl("system/temps/x-common")
        End Get
    End Property

    Public ReadOnly Property FlSystemTempsSystemXds() As String
        Get
            FlSystemTempsSystemXds = GetFl("system/temps/system-xds")
        End Get
    End Property

    ''' <summary>
    ''' Subfolder names go through GetFd, which reads under /system_settings/subfolders; this one
    ''' resolves to /system_settings/subfolders/actions.
    ''' </summary>
    Public ReadOnly Property SfActions() As String
        Get
            SfActions = GetFd("actions")
        End Get
    End Property

    Public ReadOnly Property SfAppTypes() As String
        Get
            SfAppTypes = GetFd("app-types")
        End Get
    End Property

    Public ReadOnly Property SfActionStyles() As String
        Get
            SfActionStyles = GetFd("action-styles")
        End Get
    End Property

    Public ReadOnly Property SfAppData() As String
        Get
            SfAppData = GetFd("app-data")
        End Get
    End Property

    Public ReadOnly Property SfAppSiteFiles() As String
        Get
            SfAppSiteFiles = GetFd("app-site-files")
        End Get
    End Property

    ''' <summary>
    ''' Never empty: falls back to !beta when the element is missing, empty or nothing is loaded.
    ''' </summary>
    Public ReadOnly Property SfBeta() As String
        Get
            Dim strNewSfldr As String
            strNewSfldr = GetFd("beta")
            ' The test against an empty string is also true when GetFd hit its error handler,
            ' since that handler leaves the empty result in place.
            If strNewSfldr = "" Then _
                strNewSfldr = "!beta"
            SfBeta = strNewSfldr
        End Get
    End Property

    ''' <summary>
    ''' Same fallback rule as SfBeta, with cloned as the default name.
    ''' </summary>
    Public ReadOnly Property SfCloned() As String
        Get
            Dim strNewSfldr As String
            strNewSfldr = GetFd("cloned")
            If strNewSfldr = "" Then _
                strNewSfldr = "cloned"
            SfCloned = strNewSfldr
        End Get
    End Property

    Public ReadOnly Property SfDatabase() As String
        Get
            SfDatabase = GetFd("database")
        End Get
    End Property

    ''' <summary>
    ''' The key development is also a section name under files, but here it resolves under
    ''' subfolders, so the two never collide.
    ''' </summary>
    Public ReadOnly Property SfDevelop() As String
        Get
            SfDevelop = GetFd("development")
        End Get
    End Property

    Public ReadOnly Property SfDivDad() As String
        Get
            SfDivDad = GetFd("div-dad")
        End Get
    End Property

    Public ReadOnly Property SfChecks() As String
        Get
            SfChecks = GetFd("checks")
        End Get
    End Property

    Public ReadOnly Property SfIndependent() As String
        Get
            SfIndependent = GetFd("independent")
        End Get
    End Property

    Public ReadOnly Property SfInput() As String
        Get
            SfInput = GetFd("input")
        End Get
    End Property

    Public ReadOnly Property SfIcons() As String
        Get
            SfIcons = GetFd("icons")
        End Get
    End Property

	Public ReadOnly Property SfImages() As String
		Get
			SfImages = GetFd("images")
		End Get
	End Property

	''' <summary>
	''' lang and langs are two different elements, read by SfLang and SfLangs.
	''' </summary>
	Public ReadOnly Property SfLang() As String
        Get
            SfLang = GetFd("lang")
        End Get
    End Property

    Public ReadOnly Property SfLangs() As String
        Get
            SfLangs = GetFd("langs")
        End Get
    End Property

    Public ReadOnly Property SfOther() As String
        Get
            SfOther = GetFd("other")
        End Get
    End Property

    Public ReadOnly Property SfOutput() As String
        Get
            SfOutput = GetFd("output")
        End Get
    End Property

    Public ReadOnly Property SfNewApp() As String
        Get
            SfNewApp = GetFd("new-app")
        End Get
    End Property

    Public ReadOnly Property SfOtherResults() As String
        Get
            SfOtherResults = GetFd("other-results")
        End Get
    End Property

    Public ReadOnly Property SfRoleApps() As String
        Get
            SfRoleApps = GetFd("role-apps")
        End Get
    End Property

    Public ReadOnly Property SfRoles() As String
        Get
            SfRoles = GetFd("roles")
        End Get
    End Property

    Public ReadOnly Property SfShared() As String
        Get
            SfShared = GetFd("shared")
        End Get
    End Property

    Public ReadOnly Property SfProtocols() As String
        Get
            SfProtocols = GetFd("protocols")
        End Get
    End Property

    Public ReadOnly Property SfStyles() As String
        Get
            SfStyles = GetFd("styles")
        End Get
    End Property

    ''' <summary>
    ''' Key stylesheets; the G in the property name is not part of it.
    ''' </summary>
    Public ReadOnly Property SfStylesheetsG() As String
        Get
            SfStylesheetsG = GetFd("stylesheets")
        End Get
    End Property

    Public ReadOnly Property SfVersions() As String
        Get
            SfVersions = GetFd("versions")
        End Get
    End Property

    Public ReadOnly Property SfViewer() As String
        Get
            SfViewer = GetFd("viewer")
        End Get
    End Property

    Public ReadOnly Property SfTemps() As String
        Get
            SfTemps = GetFd("temps")
        End Get
    End Property

    Public ReadOnly Property SfTransforms() As String
        Get
            SfTransforms = GetFd("transforms")
        End Get
    End Property

    ''' <summary>
    ''' Reads the print-temps element; the property name does not follow the key.
    ''' </summary>
    Public ReadOnly Property SfUserTemps() As String
        Get
            SfUserTemps = GetFd("print-temps")
        End Get
    End Property

    Public ReadOnly Property SfUniStyles() As String
        Get
            SfUniStyles = GetFd("uni-styles")
        End Get
    End Property

    Public ReadOnly Property SfUpdater() As String
        Get
            SfUpdater = GetFd("updater")
        End Get
    End Property

    Public ReadOnly Property SfWeb() As String
        Get
            SfWeb = GetFd("web")
        End Get
    End Property

    Public ReadOnly Property SfRequests() As String
        Get
            SfRequests = GetFd("requests")
        End Get
    End Property

    Public ReadOnly Property SfXdsDesigner() As String
        Get
            SfXdsDesigner = GetFd("xds-designer")
        End Get
    End Property

    ''' <summary>
    ''' Settings under /system_settings/other go through GetOth; missing entries give empty text.
    ''' </summary>
    Public ReadOnly Property OthAdminAppRef() As String
        Get
            OthAdminAppRef = GetOth("admin-app-ref")
        End Get
    End Property

    Public ReadOnly Property OthAdminAppAuth() As String
        Get
            OthAdminAppAuth = GetOth("admin-app-auth")
        End Get
    End Property

    Public ReadOnly Property OthIconsRegSubref() As String
        Get
            OthIconsRegSubref = GetOth("icons-reg-subref")
        End Get
    End Property

	''' <summary>
	''' Built rather than read: SfIcons and OthIconsRegSubref joined by a slash. With icons set to
	''' icons and the subref to reg the result is icons/reg; with nothing loaded both parts are
	''' empty and the result is a lone slash.
	''' </summary>
	Public ReadOnly Property OthIconsRegRootRef() As String
		Get
			OthIconsRegRootRef = SfIcons & "/" & OthIconsRegSubref
		End Get
	End Property
	
	Public ReadOnly Property OthIconsDownRoot() As String
		Get
			OthIconsDownRoot = GetOth("icons-down-root")
		End Get
	End Property

	''' <summary>
	''' Joins OthAdminAppRef and OthIconsDownRoot with a slash; with app and dl the result is
	''' app/dl, and with nothing loaded it is a lone slash.
	''' </summary>
	Public ReadOnly Property OthAdminAppIconsDownRef() As String
		Get
			OthAdminAppIconsDownRef = OthAdminAppRef & "/" & OthIconsDownRoot
		End Get
	End Property
	
	''' <summary>
	''' Nests the composite above: admin ref app and icons/reg give app/icons/reg; with nothing
	''' loaded it is two slashes, //, never an empty string.
	''' </summary>
	Public ReadOnly Property OthAdminAppIconsPacks() As String
		Get
			OthAdminAppIconsPacks = OthAdminAppRef & "/" & OthIconsRegRootRef
		End Get
	End Property
	
	''' <summary>
	''' Returns the LOCAL_APP_AS constant, which does not depend on the loaded document.
	''' </summary>
	Public ReadOnly Property LocalAppAsName() As String
		Get
			LocalAppAsName = LOCAL_APP_AS
		End Get
	End Property

    ''' <summary>
    ''' Looks up one entry below /system_settings/files and returns its text, or empty text when
    ''' nothing is loaded or no node matches. strRelPath is ByRef but never written, so callers'
    ''' arguments stay unchanged, and literals work because VB passes a temporary copy.
    ''' </summary>
    Private Function GetFl(ByRef strRelPath As String) As String
        ' Assigned first so every early exit returns an empty string rather than Nothing.
        GetFl = ""
        If mblnLoaded = False Then Exit Function

        Dim objNode As IXMLDOMNode
        ' The key is pasted into the XPath as it stands, so it may hold several steps such as
        ' output/roles/menus or an attribute step such as @test-suffix; when several nodes match,
        ' selectSingleNode returns the first in document order.
        objNode = mobjXMLSystem.selectSingleNode("/system_settings/files/" & strRelPath)
        ' A missing node is handled by this test, whereas GetFd and GetOth handle it by trapping
        ' the error from reading text on Nothing.
        If Not objNode Is Nothing Then
            ' text returns the text of the node and all its descendants run together, so an
            ' element with child elements would yield their combined text.
            GetFl = objNode.text
        End If
    End Function
	
    ''' <summary>
    ''' Same rule as GetFl, but under /system_settings/subfolders: the matched node's text, or empty
    ''' text when nothing is loaded or the lookup fails.
    ''' </summary>
    Private Function GetFd(ByRef strRelPath As String) As String

        GetFd = ""
        If mblnLoaded = False Then Exit Function

        ' When no node matches, selectSingleNode returns Nothing and reading text raises an error
        ' that the handler catches; an XPath the parser rejects lands there too.
        On Error GoTo Cancel
        GetFd = mobjXMLSystem.selectSingleNode("/system_settings/subfolders/" & strRelPath).text
        ' Turns the handler off before the normal exit so it cannot trap anything else in this
        ' procedure.
        On Error GoTo 0

        Exit Function
' GetFd was already set to empty text and the failing assignment never finished, so empty text is
' what returns.
Cancel:
		' Clearing Err keeps the trapped error from being seen by the caller through the Err
		' object.
		Err.Clear()
		On Error GoTo 0

	End Function

    ''' <summary>
    ''' Same rule as GetFd, for /system_settings/other; read directly by three properties and
    ''' through them by the three composite ones.
    ''' </summary>
    Private Function GetOth(ByRef strRelPath As String) As String

        GetOth = ""
        If mblnLoaded = False Then Exit Function

		On Error GoTo Cancel

        ' A missing node raises the error caught at Cancel, so a missing key and an unloaded
        ' document both return empty text.
        GetOth = mobjXMLSystem.selectSingleNode("/system_settings/other/" & strRelPath).text

		On Error GoTo 0

		Exit Function
' Clears the trapped error and returns the empty text set at the start.
Cancel: 
		Err.Clear()
		On Error GoTo 0

	End Function

End Class
