' Wraps one MSXML DOMDocument60 and works out where its XML lives from a short type key plus role,
' document, number and name arguments: a folder, a file name, and optionally a template file and
' an alternate folder. SetDestinByType is the shared router. SetAsNew, both SetContent overloads,
' Load, CopyTo and Save with a type all call it first, and it leaves its results in class fields
' that Save, CopyTo, ExistSavedVersionOfFile and the properties read later. Load and Save try the
' routed folder first and the alternate folder when that fails. Load, CopyTo and Save report
' failures by returning False and filling the CError exposed by RpError. Text comparison mode
' makes every string "=" and Select Case match case-insensitively, so "DOC-INFO" routes like
' "doc-info".
Option Compare Text

#Region " Imports "

Imports System.IO
Imports MSXML2
Imports VB = Microsoft.VisualBasic


#End Region

''' <summary>
''' A folder must be set before a parameterless Save, by routing, LoadDom or SaveAs; with an empty
''' folder Save records an error instead of writing.
''' </summary>
Friend Class CdatXML

#Region " Common classes "

    ''' <summary>
    ''' CopyTo failures append one line here, written to the copy-error protocol file in the
    ''' development folder.
    ''' </summary>
    Private mobjCopyErrProt As New CDatTxtProtocol
    ''' <summary>
    ''' The single document that every method reads and edits. SetAsNew's empty case and the element
    ''' overload of SetContent replace it with a fresh object. The DOM overload and the DOM setter
    ''' swap in the caller's document.
    ''' </summary>
    Private mobjDOM As New MSXML2.DOMDocument60
    ''' <summary>
    ''' Holds the routing arguments of the last SetDestinByType call that reached a known type. Save
    ''' reuses them to re-route a document that was opened from the last-but-one configuration.
    ''' </summary>
    Private mstrType As String
    Private mstrRoleF As String
    Private mstrDcName As String
    Private mvarNumber As Integer
    ''' <summary>
    ''' True when the current routing used the last-but-one configuration. Save clears it by
    ''' re-routing, and SaveAs clears it directly.
    ''' </summary>
    Private mblnLboFile As Boolean
    Private mstrSpecName As String
    ''' <summary>
    ''' The target folder. It is set by routing, LoadDom and SaveAs, and switched to the alternate
    ''' folder when Load or Save falls back to it.
    ''' </summary>
    Private mstrFolder As String
    ''' <summary>
    ''' The explicit full path given to SaveAs. Location prefers it over folder plus file name;
    ''' LoadDom and an unknown type clear it.
    ''' </summary>
    Private mstrDestin As String
    ''' <summary>
    ''' The fallback folder that Load and Save try after the routed folder fails; empty means there
    ''' is no fallback.
    ''' </summary>
    Private mstrAlterFld As String
    Private mstrQuavarelUpFld As String
    Private mstrFileName As String
    ''' <summary>
    ''' The template file name for SetAsNew; empty means SetAsNew starts an empty document instead.
    ''' </summary>
    Private mstrTempFileNm As String
    ''' <summary>
    ''' Set True after a successful load, content assignment or new document; the load paths set it
    ''' False on failure.
    ''' </summary>
    Private mblnLoaded As Boolean
    ''' <summary>
    ''' Holds the last error's class, procedure, number and text.
    ''' </summary>
    Private mobjError As New CError

    ''' <summary>
    ''' File name used for the "work-fus" type, placed directly in the work folder.
    ''' </summary>
    Private Const FUS_FILE As String = "fus.xcf"


    ''' <summary>
    ''' Routes in two stages. The first Select picks the file name from the full type key, and for
    ''' some types a template and an alternate folder. The second picks the folder from the key's
    ''' leading segment as returned by SubstrBefore, so "doc-dsn" and "doc-schema" both land in the
    ''' role's document folder. A new type needs a case in the first Select or it is treated as
    ''' unknown. It also needs a prefix the second Select knows, or it falls to the version folder.
    ''' </summary>
    Private Sub SetDestinByType( _
                ByRef strType As String, _
                ByRef strRoleF As String, _
                ByRef strDcName As String, _
                ByRef varNumber As Integer, _
                ByRef strSpecName As String, _
                Optional ByVal blnLastButOne As Boolean = False)
        'strRoleF can also-it has to be-expresed ponly with main folder name instead of role folder name. The last has to be formated as: roleNameF / app_name.

        Dim objConfigVer As CdatConfigVer
        Dim strMnGrp As String = ""

        ' The last-but-one configuration supplies the older version's folders. The flag is stored
        ' so Save can later re-route the same document to the current version.
        If blnLastButOne Then
            objConfigVer = RpTransfer.rpSettings.ConfigVerLbo
        Else
            objConfigVer = RpTransfer.rpSettings.ConfigVer
        End If

        mblnLboFile = blnLastButOne
        ' Each call starts with no template and no alternate folder, so values from the previously
        ' routed type cannot carry over into this one.
        mstrTempFileNm = ""
        mstrAlterFld = ""
        mstrQuavarelUpFld = ""

        With RpTransfer.rpSettings
            Select Case strType

                'quavarel
                Case "quavarel-icons-reg"
                    mstrFileName = .System_Renamed.FlSystemServiceIconsRegister
                Case "quavarel-icons-creg"
                    mstrFileName = .System_Renamed.FlSystemServiceIconsCustomRegister

                'devl
                Case "devl-area-temps"
                    mstrFileName = .System_Renamed.FlDevlGenAreas
                Case "devl-elem-temps"
                    mstrFileName = .System_Renamed.FlDevlGenElements
                Case "devl-not-compl"
                    mstrFileName = .System_Renamed.FlDevlNotCompleted
                Case "devl-errors"
                    mstrFileName = .System_Renamed.FlDevlErrorList
                Case "devl-match-docs"
                    mstrFileName = .System_Renamed.FlDevlMatchDocs
                Case "devl-urd"
                    mstrFileName = .System_Renamed.FlDevlUsersRegDef
                Case "syst-dev-branches"
                    mstrFileName = .System_Renamed.FlDevlDevBranches
                Case "devl-drd-register"
                    mstrFileName = .System_Renamed.FlDevlDrdRegister
                Case "devl-prepared-cba"
                    mstrFileName = .System_Renamed.FlDevlPreparedCba

                'doc
                Case "doc-menus"
                    mstrFileName = .System_Renamed.FlOutputRolesDocMenus
                Case "doc-actions"
                    mstrFileName = .System_Renamed.FlOutputRolesDocActions
                Case "doc-dsn"
                    ' "[numb]" becomes the number as text, so varNumber 2 puts "2" into the name
                    ' and 0 puts "0".
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocDsnTemp, "[numb]", CStr(varNumber), , , vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsDsn
                Case "doc-dupl-reds"
                    mstrFileName = .System_Renamed.FlOutputRolesDocDuplReds
                    mstrTempFileNm = .System_Renamed.FlSystemTempsDuplReds
                Case "doc-info"
                    mstrFileName = .System_Renamed.FlOutputRolesDocInfo
                    mstrTempFileNm = ""
                Case "doc-remt-sel"
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocRemoteSelect, "[numb]", CStr(varNumber), , , vbTextCompare)
                    ' Two values are filled in here: the number goes into the output file name,
                    ' and strSpecName goes into the template name.
                    mstrTempFileNm = Replace(.System_Renamed.FlSystemTempsRemoteSel, "[name]", strSpecName, , , vbTextCompare)
                Case "doc-ssn"
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocSsnTemp, "[numb]", CStr(varNumber), , , vbTextCompare)
                    ' Only "mult" and "sing", in any letter case, choose a template. Any other
                    ' strSpecName leaves none, so SetAsNew would start from an empty document.
                    If strSpecName = "mult" Then mstrTempFileNm = .System_Renamed.FlSystemTempsSsnMult
                    If strSpecName = "sing" Then mstrTempFileNm = .System_Renamed.FlSystemTempsSsnSing
                Case "doc-sn-list"
                    mstrFileName = .System_Renamed.FlOutputRolesDocSnList
                Case "doc-h-read"
                    mstrFileName = .System_Renamed.FlOutputRolesDocHtmlRead
                    mstrTempFileNm = .System_Renamed.FlSystemTempsHtmlRead
                Case "doc-hr-lang"
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocHrLang, "[lang]", strSpecName, , , vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsHrLang
                Case "doc-new"
                    mstrFileName = .System_Renamed.FlOutputRolesDocNew
                    mstrTempFileNm = .System_Renamed.FlSystemTempsNewDoc
                Case "doc-print-temp"
                    ' varNumber 0 removes the placeholder, while 3 replaces it with "-n3". The
                    ' unnumbered print template therefore has no suffix.
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocPrintTemp, "[numb]", CStr(IIf(varNumber = 0, "", "-n" & CStr(varNumber))), , , vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsPrintDoc
                Case "doc-recount-plan"
                    mstrFileName = .System_Renamed.FlOutputRolesDocRecntPlan
                Case "doc-structure"
                    mstrFileName = .System_Renamed.FlOutputRolesDocStructure
                Case "doc-brimeria-form"
                    mstrFileName = .System_Renamed.FlOutputRolesDocBrimeriaForm
                Case "doc-brimeria-lang"
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocBrimeriaLang, "[lang]", strSpecName, , , vbTextCompare)
                Case "doc-brimeria-preview"
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocBrimeriaPreview, "[lang]", strSpecName, , , vbTextCompare)

                    'extd, input types
                Case "doc-schema"
                    mstrFileName = .System_Renamed.FlOutputRolesDocSchema
                    mstrTempFileNm = .System_Renamed.FlSystemTempsSchema
                Case "doc-act-prot"
                    mstrFileName = .System_Renamed.FlOutputRolesDocActionProtocol
                    mstrTempFileNm = .System_Renamed.FlSystemTempsAppSchProtocol
                Case "doc-as-new"
                    mstrFileName = .System_Renamed.FlOutputRolesDocAsNew
                    mstrTempFileNm = .System_Renamed.FlSystemTempsAsNewDoc
                Case "doc-validt-draft"
                    mstrFileName = .System_Renamed.FlOutputRolesDocValdtDraft
                    mstrTempFileNm = .System_Renamed.FlSystemTempsValidtDocDraft
                Case "doc-temp-list"
                    mstrFileName = .System_Renamed.FlOutputRolesDocTempList
                Case "doc-load-view"
                    mstrFileName = .System_Renamed.FlOutputRolesDocLoadView
                    mstrTempFileNm = .System_Renamed.FlSystemTempsLoadView
                Case "doc-save-view"
                    mstrFileName = .System_Renamed.FlOutputRolesDocSaveView
                    mstrTempFileNm = .System_Renamed.FlSystemTempsSaveView
                Case "doc-save-elems"
                    mstrFileName = .System_Renamed.FlOutputRolesDocSaveElems
                    mstrTempFileNm = .System_Renamed.FlSystemTempsSaveElems
                Case "doc-load-pseudo"
                    mstrFileName = .System_Renamed.FlOutputRolesDocLoadPseudo
                    mstrTempFileNm = .System_Renamed.FlSystemTempsLoadPseudo
                Case "doc-save-pseudo"
                    mstrFileName = .System_Renamed.FlOutputRolesDocSavePseudo
                    mstrTempFileNm = .System_Renamed.FlSystemTempsSavePseudo
                Case "doc-mapp-get"
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocGetMapp, "[pps]", strSpecName, , , vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsMappGet
                Case "doc-mapp-set"
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocSetMapp, "[pps]", strSpecName, , , vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsMappSet
                Case "doc-intf-src"
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocIntfSrcTemp, "[name]", strSpecName, , , vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsIntfSrc
                Case "doc-mapp-get", "extdc-mapp-get", "doc-mapp-set", "extdc-mapp-set"
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocIntfSrcTemp, "[name]", strSpecName, , , vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsIntfSrc

                Case "input-print-temp"
                    mstrFileName = strSpecName
                    ' The file name is the caller's name as given. The alternate folder points at
                    ' user templates, with a strDcName subfolder when one is given. The "input"
                    ' prefix step below then makes this the primary folder.
                    mstrAlterFld = objConfigVer.FoldersAppSyst & "\" & .System_Renamed.SfUserTemps & IIf(Not strDcName = "", "\" & strDcName, "")
                Case "input-app-schema"
                    mstrFileName = strSpecName
                    ' Without an explicit name, the file is derived from the document name:
                    ' strDcName "orders" gives "orders." followed by the configured schema suffix.
                    If mstrFileName = "" Then mstrFileName = strDcName & "." & .System_Renamed.FlInputSchemaSuffix
                    ' These types live under the role's subfolder of the application-types folder
                    ' inside the replicated app-system folder.
                    mstrAlterFld = .AppSettings.BasicReplicFoldersAppSyst & "\" & .System_Renamed.SfAppTypes & "\" & strRoleF
                Case "input-app-fxstruct"
                    mstrFileName = strSpecName
                    If mstrFileName = "" Then mstrFileName = strDcName & "." & .System_Renamed.FlInputFxsSuffix
                    mstrAlterFld = .AppSettings.BasicReplicFoldersAppSyst & "\" & .System_Renamed.SfAppTypes & "\" & strRoleF

                'role
                Case "role-doc-list"
                    mstrFileName = .System_Renamed.FlOutputRolesDocList
                Case "role-doc-in-grs"
                    mstrFileName = .System_Renamed.FlOutputRolesDocsInGroups
                Case "role-mapps-menu"
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesMapsMenu, "[app]", strSpecName, , , vbTextCompare)
                Case "role-drd-lists"
                    mstrFileName = .System_Renamed.FlOutputRolesDrdLists
                    mstrTempFileNm = .System_Renamed.FlSystemTempsDrdLists
                Case "role-drd-lists-syst"
                    mstrFileName = .System_Renamed.FlOutputRolesDrdLists
                    mstrTempFileNm = .System_Renamed.FlSystemTempsDrdListsSyst
                Case "role-intf-list"
                    mstrFileName = .System_Renamed.FlOutputRolesInterfList
                Case "role-menu-gr"
                    ' The file name is the configured prefix, strSpecName, a dot, then the
                    ' configured suffix. With strSpecName "g1", "g1" sits between prefix and dot.
                    mstrFileName = .System_Renamed.FlOutputRolesMnGrPrefix & strSpecName & "." & .System_Renamed.FlOutputRolesMnGrSuffix
                Case "role-menus"
                    mstrFileName = .System_Renamed.FlOutputRolesMenus
                    mstrTempFileNm = .System_Renamed.FlSystemTempsRoleMenus
                Case "role-info"
                    mstrFileName = .System_Renamed.FlOutputRolesInfo
                Case "role-match-docs"
                    mstrFileName = .System_Renamed.FlOutputRolesMatchDocs
                Case "role-apps-mapp"
                    mstrFileName = .System_Renamed.FlOutputRolesAppsMapp

                'sh
                Case "sh-doc-action"
                    ' The action file name is strSpecName plus a dot and the configured actions
                    ' suffix.
                    mstrFileName = strSpecName & "." & .System_Renamed.FlInputActionsSuffix
                Case "sh-langs"
                    mstrFileName = .System_Renamed.FlOutputOtherLanguages
                Case "sh-setts"
                    mstrFileName = .System_Renamed.FlOutputOtherIntraSetts
                Case "sh-sections"
                    mstrFileName = .System_Renamed.FlOutputOtherIntraSectns
                Case "sh-x-common"
                    ' Output and template share one base name. A non-empty strSpecName is inserted
                    ' before each dot, so "a.xml" with strSpecName "en" becomes "a-en.xml" for
                    ' both, and a name with two dots gets the insert twice.
                    mstrFileName = .System_Renamed.FlSystemTempsXCommon
                    mstrTempFileNm = .System_Renamed.FlSystemTempsXCommon
                    If Not strSpecName = "" Then
                        mstrFileName = Replace(mstrFileName, ".", "-" & strSpecName & ".",,, vbTextCompare)
                        mstrTempFileNm = Replace(mstrTempFileNm, ".", "-" & strSpecName & ".",,, vbTextCompare)
                    End If
                Case "sh-system-xds"
                    mstrFileName = .System_Renamed.FlSystemTempsSystemXds
                    mstrTempFileNm = .System_Renamed.FlSystemTempsSystemXds

                'work
                Case "work-fus"
                    mstrFileName = FUS_FILE

                    ' Brimeria
                Case "syst-brimeria-viewsel-xsl"
                    mstrFileName = .System_Renamed.FlSystemGetBrimeriaViewSel

                Case "syst-act-sorts"
                    mstrFileName = .System_Renamed.FlSystemActnSorts
                    mstrTempFileNm = .System_Renamed.FlSystemTempsActSorts
                    mstrAlterFld = ""

                Case "syst-lsv-regs"
                    mstrFileName = .System_Renamed.FlSystemLsvRegs
                    mstrAlterFld = ""

                Case "syst-virtual-x-items"
                    mstrFileName = .System_Renamed.FlSystemVirtualXitems
                    mstrAlterFld = ""
                ' Some "syst" types set an alternate folder here, but the "syst" prefix step below
                ' overwrites mstrAlterFld for every syst type. It becomes empty for last-but-one
                ' and the replicated system folder otherwise.
                Case "syst-dadtbs-xsl"
                    mstrFileName = .System_Renamed.FlSystemDADTabsXSL
                    mstrAlterFld = objConfigVer.FoldersSystem
                Case "syst-makedocinfo-xsl"
                    mstrFileName = .System_Renamed.FlSystemMakeDocInfoXsl
                    mstrAlterFld = objConfigVer.FoldersSystem

                Case "temps-seg-styles"
                    mstrFileName = .System_Renamed.FlSystemTempsSegmentStyles
                    mstrAlterFld = ""
                Case "syst-srv-cfg-str"
                    mstrFileName = .System_Renamed.FlSystemSrvConfigStructure
                    mstrAlterFld = ""
                Case "syst-estb-hist-xsl"
                    mstrFileName = .System_Renamed.FlSystemEstablishHistoryXsl
                    mstrAlterFld = objConfigVer.FoldersSystem
                Case "syst-sql-key-words"
                    mstrFileName = .System_Renamed.FlSystemSqlKeyWords
                Case "syst-exist-roles"
                    mstrFileName = .System_Renamed.FlSystemExistRoles
                    mstrTempFileNm = .System_Renamed.FlSystemTempsRoles

                Case "syst-meta-info"
                    mstrFileName = .System_Renamed.FlSystemAppMetaInfo
                    mstrTempFileNm = ""

                Case "syst-make-idx-xds"
                    mstrFileName = .System_Renamed.FlSystemMakeIdxXdsXsl
                    mstrAlterFld = .AppSettings.BasicReplicFoldersSystem

                Case "syst-fn-list"
                    mstrFileName = .System_Renamed.FlSystemFunctions
                    mstrAlterFld = .AppSettings.BasicReplicFoldersSystem

                    ' The same as above ("syst-fn-list") except MenuL/MenuT separator:
                Case "syst-mn-split-temp"
                    mstrFileName = .System_Renamed.FlSystemMenuLangSplitTemp

                Case "syst-make-vdd-temp"
                    mstrFileName = .System_Renamed.FlSystemMakeVddTemp

                Case "syst-get-xsd-by-json-temp"
                    mstrFileName = .System_Renamed.FlSystemGetXsdByJsonXsl

                Case "syst-get-prot-by-jwsp-temp"
                    mstrFileName = .System_Renamed.FlSystemGetProtByJwspXsl

                Case "syst-make-setts-save-xsl"
                    mstrFileName = .System_Renamed.FlSystemMakeSettsSaveXsl

                Case "syst-xs-equiv"
                    mstrFileName = .System_Renamed.FlSystemXsEquivalents
                    mstrAlterFld = .AppSettings.BasicReplicFoldersSystem


                Case "temps-custom-cols"
                    mstrFileName = .System_Renamed.FlSystemOwnColTemps

                Case "temps-custom-inputs"
                    mstrFileName = .System_Renamed.FlSystemOwnInputTemps

                Case "temps-custom-mapps"
                    mstrFileName = .System_Renamed.FlSystemOwnMappTemps

                Case "temps-custom-sgm-prints"
                    mstrFileName = .System_Renamed.FlSystemOwnPrintTemps

                Case "sh-wtb"
                    mstrFileName = .System_Renamed.FlOutputOtherWrkTbBd
                    mstrTempFileNm = .System_Renamed.FlSystemTempsWrkTbBdXsl
                    ' Setting strMnGrp makes the "sh" prefix step put this file under a "styles"
                    ' subfolder of the shared folder instead of the "other" subfolder.
                    strMnGrp = "styles"

                'prot
                Case "prot-ws-protocol"
                    ' The web-service name and strRoleF fill the "[wsn]" and "[app]" placeholders.
                    ' With strRoleF "___" the name is fixed to protocol.xml, and the prot folder
                    ' step adds strSpecName as a subfolder instead.
                    mstrFileName = Replace(Replace(.System_Renamed.FlOutputProtWsAppProt, "[wsn]", strSpecName, , , vbTextCompare), "[app]", strRoleF, , , vbTextCompare)
                    If strRoleF = "___" Then mstrFileName = "protocol.xml"
                    mstrTempFileNm = .System_Renamed.FlSystemTempsAppWsProtocol
                Case "prot-sch-protocol"
                    mstrFileName = Replace(Replace(.System_Renamed.FlOutputProtSchAppProt, "[eln]", strSpecName, , , vbTextCompare), "[app]", strRoleF, , , vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsAppSchProtocol
                Case "prot-ws-list"
                    mstrFileName = .System_Renamed.FlOutputProtWsList
                    mstrTempFileNm = .System_Renamed.FlSystemTempsAppWsList

                Case "sitfs-reg"
                    mstrFileName = .System_Renamed.FlOutputOtherSiteFlsReg

                Case "dsg-xds-schema"
                    mstrFileName = RpTransfer.rpSettings.System_Renamed.FlSystemXdsDesignSchema

                Case "est-xds"
                    mstrFileName = .System_Renamed.FlSystemNewAppXds
                Case "est-xrl"
                    mstrFileName = .System_Renamed.FlSystemNewExistRoles
                Case "est-settings"
                    mstrFileName = .System_Renamed.FlSystemNewAppSettings
                    'Language settings:
                Case "work-lang"
                    ' Uses the current language code from settings: code "en" gives "en-repl.xml"
                    ' in the language subfolder. "work-wlang" takes its code from strSpecName
                    ' instead.
                    mstrFileName = .System_Renamed.SfLang & "\" & RpTransfer.rpSettings.LangCode & "-repl.xml"
                Case "work-wlang"
                    mstrFileName = .System_Renamed.SfLang & "\" & strSpecName & "-web.xml"
                ' An unknown type clears folder, file name and explicit destination. It returns
                ' before the routing arguments are stored, so the previous mstrType and related
                ' fields stay as they were.
                Case Else
                    mstrFolder = ""
                    mstrFileName = ""
                    mstrDestin = ""
                    Exit Sub
            End Select

            ' Only the segment before the first hyphen counts. So "syst-dev-branches" lands in the
            ' syst folder, not the development folder.
            Select Case RpTransfer.rpU.SubstrBefore(strType, "-")
                Case "quavarel"
                    mstrFolder = .System_Renamed.OthAdminAppRef
                    ' The admin-app reference is joined with "/" as a web-style path. Only the
                    ' icons register adds the icons root below it.
                    If strType = "quavarel-icons-reg" Then mstrFolder = mstrFolder & "/" & .System_Renamed.OthIconsRegRootRef
                Case "devl"
                    mstrFolder = objConfigVer.FoldersDevelopment
                Case "doc"
                    ' Gives version folder, roles subfolder, strRoleF, then strDcName, joined with
                    ' "\".
                    mstrFolder = objConfigVer.FoldersVersion & "\" & .System_Renamed.SfRoles & "\" & strRoleF & "\" & strDcName
                Case "extd"
                    mstrFolder = objConfigVer.FoldersVersion & "\" & .System_Renamed.SfRoles & "\" & strRoleF & "\" & .System_Renamed.SfRoleApps & "\" & strSpecName & "\" & strDcName
                Case "input"
                    ' Types that set an alternate folder use it as their primary location;
                    ' otherwise the chosen configuration's app-system folder is used.
                    mstrFolder = mstrAlterFld
                    If mstrFolder = "" Then mstrFolder = objConfigVer.FoldersAppSyst
                Case "temps"
                    ' Templates are looked up in the replicated app-system temps first and in the
                    ' system temps second. This is the same pair SetAsNew searches for template
                    ' files.
                    mstrFolder = .AppSettings.BasicReplicFoldersAppSyst & "\" & .System_Renamed.SfTemps
                    mstrAlterFld = .AppSettings.BasicReplicFoldersSystem & "\" & .System_Renamed.SfTemps
                Case "role"
                    ' Last-but-one role data sits under the app-data subfolder; the current
                    ' version's sits under the roles subfolder.
                    If blnLastButOne Then
                        mstrFolder = objConfigVer.FoldersVersion & "\" & .System_Renamed.SfAppData & "\" & strRoleF
                    Else
                        mstrFolder = objConfigVer.FoldersVersion & "\" & .System_Renamed.SfRoles & "\" & strRoleF
                    End If
                Case "est"
                    mstrFolder = RpTransfer.rpData.WorkFolder & "\" & .System_Renamed.SfTemps & "\" & .System_Renamed.SfNewApp
                Case "shsts"
                    mstrFolder = objConfigVer.FoldersVersion & "\" & .System_Renamed.SfShared
                Case "sh"
                    mstrFolder = objConfigVer.FoldersVersion & "\" & .System_Renamed.SfShared
                    If Not strMnGrp = "" Then
                        mstrFolder = mstrFolder & "\" & strMnGrp
                    Else
                        mstrFolder = mstrFolder & "\" & .System_Renamed.SfOther
                    End If
                Case "syst"
                    ' Last-but-one system files have no fallback. Current ones fall back from the
                    ' replicated app-system data folder to the replicated system folder.
                    If blnLastButOne Then
                        mstrFolder = objConfigVer.FoldersVersion & "\" & .System_Renamed.SfAppData
                        mstrAlterFld = ""
                    Else
                        mstrFolder = .AppSettings.BasicReplicFoldersAppSyst & "\" & .System_Renamed.SfAppData
                        mstrAlterFld = .AppSettings.BasicReplicFoldersSystem
                    End If
                Case "dsg"
                    mstrFolder = .AppSettings.BasicReplicFoldersSystem & "\" & .System_Renamed.SfXdsDesigner
                Case "prot"
                    ' A non-empty strRoleF adds a subfolder. strSpecName is added only when
                    ' strRoleF is "___", so "___" with "w1" ends in "\___\w1" under the protocols
                    ' subfolder.
                    mstrFolder = .AppSettings.BasicReplicFoldersAppSyst & "\" & .System_Renamed.SfProtocols & IIf(Not strRoleF = "", "\" & strRoleF, "") & IIf(strRoleF = "___" And Not strSpecName = "", "\" & strSpecName, "")
                Case "sitfs"
                    mstrFolder = .AppSettings.BasicReplicFoldersAppSyst & "\" & .System_Renamed.SfAppSiteFiles
                Case "work"
                    mstrFolder = RpTransfer.rpData.WorkFolder
                ' Any other leading segment uses the version folder of the chosen configuration.
                Case Else
                    mstrFolder = objConfigVer.FoldersVersion
            End Select
        End With

        ' Stored only once a known type has been routed; Save relies on these values to re-route a
        ' last-but-one document.
        mstrType = strType
        mstrRoleF = strRoleF
        mstrDcName = strDcName
        mvarNumber = varNumber
        mstrSpecName = strSpecName
    End Sub


#End Region
#Region " Public functions "

    ''' <summary>
    ''' Routes the type, then fills mobjDOM either from the type's template or as an empty document
    ''' holding only an XML declaration. Success sets mblnLoaded. An empty strType routes as unknown
    ''' and leaves folder and name empty.
    ''' </summary>
    Public Function SetAsNew( _
                    Optional ByRef strType As String = "", _
                    Optional ByRef strRoleF As String = "", _
                    Optional ByRef strDcName As String = "", _
                    Optional ByVal varNumber As Integer = 0, _
                    Optional ByRef strSpecName As String = "", _
                    Optional ByVal blnLastButOne As Boolean = False) As Boolean

        Dim strRemoteFile As String

        'strDcName: Used also for application name in .extd-f-(xsd/fxs/xml) filename

        Call SetDestinByType(strType, strRoleF, strDcName, varNumber, strSpecName, blnLastButOne)

        ' The template is searched first in the replicated app-system temps folder. If MyDir
        ' returns anything other than the template name, the file is absent there and the system
        ' temps folder is used instead.
        If Not mstrTempFileNm = "" Then
            strRemoteFile = RpTransfer.rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & RpTransfer.rpSettings.System_Renamed.SfTemps & "\" & mstrTempFileNm
            If Not RpTransfer.rpU.MyDir(strRemoteFile, FileAttribute.Normal) = mstrTempFileNm Then strRemoteFile = RpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & RpTransfer.rpSettings.System_Renamed.SfTemps & "\" & mstrTempFileNm
            ' Loads into the existing document object, so the XPath and synchronous settings from
            ' the constructor still apply. On failure, error 1 with the parser reason is recorded
            ' and False returned.
            If Not mobjDOM.load(strRemoteFile) Then
                With mobjError
                    .ClassName = "CdatXML"
                    .Description = RpTransfer.rpLang("CdatXML", 1, 1, 1, False, "", False) & strType & RpTransfer.rpLang("CdatXML", 1, 1, 2, False, "", False) & strRemoteFile & "'. " & mobjDOM.parseError.reason
                    .Number = 1
                    .ProcedureName = "SetAsNew"
                End With
                mblnLoaded = False
                Exit Function
            End If
        Else
            ' A fresh object needs its selection language and synchronous mode set again. The
            ' declaration is its only node until callers add a root.
            mobjDOM = New DOMDocument60
            With mobjDOM
                .async = False
                .setProperty("SelectionLanguage", "XPath")
                .appendChild(.createProcessingInstruction("xml", "version='1.0' encoding='utf-8'"))
            End With
        End If

        mblnLoaded = True
        Return True
    End Function

    ''' <summary>
    ''' Wraps a caller's root element in a new document and routes it, so a later Save without
    ''' arguments writes it to the routed location. A Nothing element returns False and marks the
    ''' instance not loaded.
    ''' </summary>
    Public Function SetContent( _
                    ByRef objDocElem As IXMLDOMElement, _
                    Optional ByRef strType As String = "", _
                    Optional ByRef strRoleF As String = "", _
                    Optional ByRef strDcName As String = "", _
                    Optional ByVal varNumber As Integer = 0, _
                    Optional ByRef strSpecName As String = "", _
                    Optional ByVal blnLastButOne As Boolean = False) As Boolean

        If objDocElem Is Nothing Then
            mblnLoaded = False
            Exit Function
        End If

        mobjDOM = New DOMDocument60
        With mobjDOM
            .async = False
            .setProperty("SelectionLanguage", "XPath")
            .appendChild(objDocElem)
            ' The declaration is inserted before the already appended root, so it ends up first in
            ' the document.
            .insertBefore(.createProcessingInstruction("xml", "version=""1.0"" encoding=""utf-8"""), .documentElement)
        End With

        ' Routing happens after the document is built; a Nothing type is turned into empty and
        ' routes as unknown.
        If IsNothing(strType) Then strType = ""
        Call SetDestinByType(strType, strRoleF, strDcName, varNumber, strSpecName, blnLastButOne)

        mblnLoaded = True
        Return True
    End Function 'SetContent

    ''' <summary>
    ''' Adopts the caller's whole document instead of building one. Its selection language and async
    ''' settings are whatever the caller gave it.
    ''' </summary>
    Public Function SetContent( _
                    ByRef objDom As DOMDocument60, _
                    Optional ByRef strType As String = "", _
                    Optional ByRef strRoleF As String = "", _
                    Optional ByRef strDcName As String = "", _
                    Optional ByVal varNumber As Integer = 0, _
                    Optional ByRef strSpecName As String = "", _
                    Optional ByVal blnLastButOne As Boolean = False) As Boolean

        If objDom Is Nothing Then
            mblnLoaded = False
            Exit Function
        End If

        If IsNothing(strType) Then strType = ""
        Call SetDestinByType(strType, strRoleF, strDcName, varNumber, strSpecName, blnLastButOne)

        mobjDOM = objDom
        mblnLoaded = True
        Return True
    End Function

    ''' <summary>
    ''' Routes, loads the file synchronously, and falls back to the alternate folder when the file
    ''' is missing or the load is remote. True means mobjDOM holds the parsed file. blnSkipError
    ''' suppresses only the error record, not the False result.
    ''' </summary>
    Public Function Load( _
                    ByRef strType As String, _
                    Optional ByRef strRoleF As String = "", _
                    Optional ByRef strDcName As String = "", _
                    Optional ByVal varNumber As Integer = 0, _
                    Optional ByRef strSpecName As String = "", _
                    Optional ByRef blnSkipError As Boolean = False, _
                    Optional ByVal blnLastButOne As Boolean = False _
                    ) As Boolean
        Dim strSlash As String = "\"

        Call SetDestinByType(strType, strRoleF, strDcName, varNumber, strSpecName, blnLastButOne)
        ' http folders are joined with "/", everything else with "\".
        If RpTransfer.rpU.StartsWith(mstrFolder, "http") Then strSlash = "/"
        mobjDOM.async = False
        If Not mobjDOM.load(mstrFolder & strSlash & mstrFileName) Then

            ' Separates a content error from a missing file. For a local path where the file
            ' exists, the failure is treated as a parse problem: it is recorded and no fallback is
            ' tried.
            If Not RpTransfer.rpU.StartsWith(mstrFolder, "http") And Not RpTransfer.rpU.StartsWith(mstrFolder, "ftp") AndAlso Not RpTransfer.rpU.MyDir(mstrFolder & strSlash & mstrFileName, FileAttribute.Normal) = "" Then
                If Not blnSkipError Then
                    mobjError.AdoptContent(RpTransfer.bdGenerateError001(RpTransfer.rpLang("CdatXML", 1, 2, 1, False, "", False) & strType & RpTransfer.rpLang("CdatXML", 1, 2, 2, False, "", False) & mstrFolder & strSlash & mstrFileName & "'. " & mobjDOM.parseError.reason & vbCrLf & mobjDOM.parseError.srcText))
                End If
                mblnLoaded = False
                Exit Function
            End If
            mblnLoaded = False
            ' A missing error-list file returns False without recording anything.
            If mstrType = "devl-errors" Then Exit Function
            If Not mstrAlterFld = "" Then
                ' mstrFolder switches to the alternate folder, so Folder, Location and a later
                ' Save point where the file was found.
                mstrFolder = mstrAlterFld
                strSlash = CStr(IIf(RpTransfer.rpU.StartsWith(mstrFolder, "http"), "/", "\"))
                If Not mobjDOM.load(mstrFolder & strSlash & mstrFileName) Then
                    If Not blnSkipError Then
                        mobjError.AdoptContent(RpTransfer.bdGenerateError001(RpTransfer.rpLang("CdatXML", 1, 2, 1, False, "", False) & strType & RpTransfer.rpLang("CdatXML", 1, 2, 2, False, "", False) & mstrFolder & strSlash & mstrFileName & "'. " & mobjDOM.parseError.reason & vbCrLf & mobjDOM.parseError.srcText))
                    End If
                    mblnLoaded = False
                    Exit Function
                Else
                    mblnLoaded = True
                End If
            End If
        Else
            mblnLoaded = True
        End If

        If mblnLoaded And Not mstrQuavarelUpFld = "" Then
            mobjDOM.setProperty("SelectionNamespaces", "xmlns:frp='" & RpTransfer.rpData.NsRpl & "'")
            If Math.Round(CDec(RpTransfer.rpData.VersionLng), -3) > RpTransfer.rpU.ConvStrToLngLng(RpTransfer.rpU.GetChildNdText(mobjDOM.documentElement, "/*/@frp:required-version")) Then
                mblnLoaded = False
            End If
        End If

        If Not mblnLoaded And Not mstrQuavarelUpFld = "" Then
            mblnLoaded = mobjDOM.load(RpTransfer.rpData.UpRplWF & "/" & mstrFileName)
        End If

        ' Reached when the file was missing and no alternate folder exists. The message names the
        ' last folder tried.
        If Not mblnLoaded Then
            If Not blnSkipError Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError001(RpTransfer.rpLang("CdatXML", 1, 3, 1, False, "", False) & strType & RpTransfer.rpLang("CdatXML", 1, 3, 2, False, "", False) & mstrFolder & strSlash & mstrFileName & "'. " & mobjDOM.parseError.reason & vbCrLf & mobjDOM.parseError.srcText))
            End If
            mblnLoaded = False
            Exit Function
        Else
            mblnLoaded = True
        End If

        Return True
    End Function

    ''' <summary>
    ''' Loads from an explicit path or URL without routing, so type and alternate folder from
    ''' earlier routing stay as they were. Err.Raise inside the Try throws, so both a load failure
    ''' and a non-zero parse code end in the Catch, which records the error and returns False.
    ''' </summary>
    Public Function LoadDom(ByRef strDestin As String) As Boolean
        Dim strParts As String()
        Try
            mobjDOM.async = False
            If Not mobjDOM.load(strDestin) Then
                Err.Raise(1)
            End If
            If Not mobjDOM.parseError.errorCode = 0 Then
                Err.Raise(1)
            End If
        Catch
            mobjError.AdoptContent(RpTransfer.bdGenerateError001(RpTransfer.rpLang("CdatXML", 1, 3, 1, False, "", False) & RpTransfer.rpLang("CdatXML", 1, 3, 2, False, "", False) & strDestin & "'. " & _
                mobjDOM.parseError.reason & vbCrLf & mobjDOM.parseError.srcText))
            Exit Function
        End Try

        ' Splits the path into folder (index 0) and name (index 1) for Folder, FileName and Save.
        ' Clearing mstrDestin makes Location rebuild from them.
        strParts = RpTransfer.rpU.RemoveFileName(strDestin, False)
        mstrFolder = strParts(0)
        mstrFileName = strParts(1)
        mstrDestin = ""

        mblnLoaded = True
        Return True
    End Function

    ''' <summary>
    ''' Copies the routed source file into a server folder tree that mirrors role and document
    ''' names. On Error sends every failure, including a False from CopyFile, to ErrorHandler.
    ''' </summary>
    Public Function CopyTo( _
                    ByRef strSrvFolder As String, _
                    ByRef strType As String, _
                    Optional ByRef strRoleF As String = "", _
                    Optional ByRef strDcName As String = "", _
                    Optional ByVal varNumber As Integer = 0, _
                    Optional ByRef strSpecName As String = "", _
                    Optional ByRef blnNoneExistPossible As Boolean = False, _
                    Optional ByRef blnDontChangeInfo As Boolean = False, _
                    Optional ByRef strToRoleSF As String = "", _
                    Optional ByVal blnFromLastButOne As Boolean = False) As Boolean

        Dim strSrvDir As String

        On Error GoTo ErrorHandler

        Call SetDestinByType(strType, strRoleF, strDcName, varNumber, strSpecName, blnFromLastButOne)
        strSrvDir = strSrvFolder
        ' strToRoleSF overrides strRoleF as the role subfolder, and "___" is never used as a
        ' folder. Example: server "S", strRoleF "r1" and strDcName "d1" give "S\r1\d1".
        If Not strToRoleSF = "" Then
            strSrvDir = strSrvDir & "\" & strToRoleSF
        Else
            If Not strRoleF = "" And Not strRoleF = "___" Then
                strSrvDir = strSrvDir & "\" & strRoleF
            End If
        End If

        If Not strDcName = "" Then
            strSrvDir = strSrvDir & "\" & strDcName
        End If

        ' A missing source counts as success only when the caller allows it; otherwise Err.Raise
        ' jumps to ErrorHandler.
        If RpTransfer.rpU.MyDir(mstrFolder & "\" & mstrFileName, FileAttribute.Normal) = "" Then
            If blnNoneExistPossible Then
                Return True
            Else
                Err.Raise(1, , RpTransfer.rpLang("CdatXML", 1, 4, 1, False, "", False))
            End If
        End If

        ' Creates the whole target path when its directory is missing.
        If RpTransfer.rpU.MyDir(strSrvDir, FileAttribute.Directory) = "" Then
            RpTransfer.rpU.MakeFolderWay(strSrvDir, False, False)
        End If

        If RpTransfer.rpU.CopyFile(mstrFolder & "\" & mstrFileName, strSrvDir & "\" & mstrFileName, False) Then
            On Error GoTo 0
            Return True
        End If

' Reached on a raised error or when CopyFile returns False. The failure is logged to the protocol
' file and recorded as error 2.
ErrorHandler:
        mobjCopyErrProt.AddLine("|copy-from|" & mstrFolder & "\" & mstrFileName & "|to|" & strSrvDir & "\" & mstrFileName, False, RpTransfer.rpSettings.ConfigVer.FoldersDevelopment & "\" & RpTransfer.rpSettings.System_Renamed.FlDevlCopyErrProt)
        With mobjError
            .ClassName = "CdatXML"
            .Description = RpTransfer.rpLang("CdatXML", 1, 5, 1, False, "", False) & mstrFolder & "\" & mstrFileName & RpTransfer.rpLang("CdatXML", 1, 5, 2, False, "", False) & strSrvFolder & "'." & vbCrLf & Err.Description
            .Number = 2
            .ProcedureName = "CopyTo"
        End With

        Err.Clear()
        On Error GoTo 0
        Return False
    End Function

    ''' <summary>
    ''' An empty destination returns False without changing any state.
    ''' </summary>
    Public Function SaveAs(ByRef strDestin As String) As Boolean
        Dim blnSaved As Boolean

        blnSaved = False
        If strDestin = "" Then
            Exit Function
        End If

        mstrDestin = strDestin
        ' Clearing type, alternate folder and last-but-one flag means Save tries only this path,
        ' with no fallback and no special handling of "devl-errors".
        mstrAlterFld = ""
        mstrType = ""
        mblnLboFile = False
        ' http and ftp destinations are split on "/" after converting any "\"; local ones are
        ' split on the last "\" or "/".
        If RpTransfer.rpU.IsItHttpPath(mstrDestin) Or LCase(Left(mstrDestin, 4)) = "ftp:" Then
            If InStr(mstrDestin, "\") > 0 Then mstrDestin = mstrDestin.Replace("\", "/")
            mstrFolder = RpTransfer.rpU.SubstrBeforeLast(mstrDestin, "/")
            mstrFileName = RpTransfer.rpU.SubstrAfterLast(mstrDestin, "/")
        Else
            mstrFolder = RpTransfer.rpU.SubstrBeforeLast(mstrDestin.Replace("/", "\"), "\")
            mstrFileName = RpTransfer.rpU.SubstrAfterLast(mstrDestin.Replace("/", "\"), "\")
        End If
        ' With no type argument and the last-but-one flag cleared, Save writes exactly to the
        ' folder and name split above.
        blnSaved = Save()

        Return blnSaved
    End Function

    ''' <summary>
    ''' Writes mobjDOM to the routed folder, optionally re-routing first, and falls back to the
    ''' alternate folder on failure. It returns True only after SaveDOM reports success. Failures
    ''' record error 6, except for "devl-errors", which fails silently.
    ''' </summary>
    Public Function Save( _
                    Optional ByRef strAsType As String = "", _
                    Optional ByRef strRoleF As String = "", _
                    Optional ByRef strDcName As String = "", _
                    Optional ByVal varNumber As Integer = 0, _
                    Optional ByRef strSpecName As String = "", _
                    Optional ByVal blnLastButOne As Boolean = False) As Boolean
        Dim blnSlash As Boolean
        Dim strReturn As String = ""

        Save = False
        If IsNothing(strAsType) Then strAsType = ""

        ' A document without a root is refused with error 006 naming the type.
        If mobjDOM.documentElement Is Nothing Then
            mobjError.AdoptContent(RpTransfer.bdGenerateError006(RpTransfer.rpLang("RpTransfer", 1, 4, 1, False, "", False) & IIf(Not strAsType = "", strAsType, mstrType)))
            Exit Function
        End If

        ' A type argument re-routes to it and changes the stored target. A document loaded from
        ' the last-but-one configuration is re-routed with its stored arguments to the current
        ' configuration, so it is not written back to the older version.
        If Not strAsType = "" Then
            Call SetDestinByType(strAsType, strRoleF, strDcName, varNumber, strSpecName, blnLastButOne)
        ElseIf mblnLboFile Then
            Call SetDestinByType(mstrType, mstrRoleF, mstrDcName, mvarNumber, mstrSpecName, False)
        End If

        If mstrFolder = "" Then GoTo ErrorHandler

        ' True for local paths. Local folders then use "\" throughout and remote ones "/".
        blnSlash = Not RpTransfer.rpU.IsItHttpPath(mstrFolder) And Not LCase(Left(mstrFolder, 4)) = "ftp:"
        If blnSlash Then
            If InStr(mstrFolder, "/") > 0 Then mstrFolder = mstrFolder.Replace("/", "\")
        Else
            If InStr(mstrFolder, "\") > 0 Then mstrFolder = mstrFolder.Replace("\", "/")
        End If

        ' strReturn holds the folder-creation message first, so the error text explains a failed
        ' MakeFolderWay. It is cleared once the folder exists.
        If RpTransfer.rpU.MyDir(mstrFolder, FileAttribute.Directory) = "" Then
            strReturn = RpTransfer.rpLang("CdatXML", 1, 6, 1, False, "", False)
            If Not RpTransfer.rpU.MakeFolderWay(mstrFolder, True, False) Then
                GoTo ErrorHandler
            Else
                strReturn = ""
            End If
        End If

        ' Runs before any write, so every saved file passes through SetReplicHeadAtts.
        Call RpTransfer.rpU.SetReplicHeadAtts(mobjDOM)

        If mstrFolder = "" And mstrAlterFld = "" Then
            GoTo ErrorHandler
        End If

        If mstrFolder = "" Then
            mstrFolder = mstrAlterFld
            strReturn = RpTransfer.rpU.SaveDOM(mobjDOM, mstrAlterFld & IIf(blnSlash, "\", "/") & mstrFileName, False)
            If Not strReturn = "" Then GoTo ErrorHandler
        Else
            ' SaveDOM returns an empty string on success and a message otherwise.
            strReturn = RpTransfer.rpU.SaveDOM(mobjDOM, mstrFolder & IIf(blnSlash, "\", "/") & mstrFileName, False)
            If Not strReturn = "" Then
                If mstrType = "devl-errors" Or strAsType = "devl-errors" Then Exit Function
                If Not mstrAlterFld = "" Then
                    ' On fallback, mstrFolder becomes the alternate folder, so Folder and Location
                    ' report where the file was written.
                    mstrFolder = mstrAlterFld
                    strReturn = RpTransfer.rpU.SaveDOM(mobjDOM, mstrAlterFld & IIf(blnSlash, "\", "/") & mstrFileName, False)
                    If Not strReturn = "" Then GoTo ErrorHandler
                Else
                    GoTo ErrorHandler
                End If
            End If
        End If

        Save = True
        Exit Function

' All error paths end here. The message combines the path, the type when known, and strReturn as
' the reason.
ErrorHandler:
        If mstrType = "devl-errors" Then Exit Function
        With mobjError
            .ClassName = "CdatXML"
            .Description = RpTransfer.rpLang("CdatXML", 1, 7, 1, False, "", False) & mstrFolder & IIf(blnSlash, "\", "/") & mstrFileName & "'." & IIf(Not mstrType = "", RpTransfer.rpLang("CdatXML", 1, 7, 2, False, "", False) & mstrType & "'.", "") & vbCrLf & RpTransfer.rpLang("CdatXML", 1, 7, 3, False, "", False) & strReturn
            .Number = 6
            .ProcedureName = "Save"
        End With

    End Function

    ''' <summary>
    ''' Replaces any existing root with a new empty element, in the given namespace when strNsUri is
    ''' set, and returns it.
    ''' </summary>
    Public Function InsertDocumentElement(ByRef strElementName As String, Optional strNsUri As String = "") As MSXML2.IXMLDOMElement
        If Not DocumentElement Is Nothing Then
            'remove saved element with next file content
            DOM.removeChild(DocumentElement)
        End If

        If strNsUri <> "" Then
            InsertDocumentElement = DOM.appendChild(DOM.createNode(DOMNodeType.NODE_ELEMENT, strElementName, strNsUri))
        Else
            InsertDocumentElement = DOM.appendChild(DOM.createElement(strElementName))
        End If
    End Function

    ''' <summary>
    ''' True when the routed file exists. MyDir returns the found name, compared case-insensitively.
    ''' With folder or name empty, only an explicit destination can be checked; without one the
    ''' answer is False.
    ''' </summary>
    Public Function ExistSavedVersionOfFile() As Boolean
        ExistSavedVersionOfFile = False
        If mstrFolder = "" Or mstrFileName = "" Then
            If Not mstrDestin = "" Then
                If RpTransfer.rpU.MyDir(mstrDestin, FileAttribute.Normal) = mstrFileName Then
                    ExistSavedVersionOfFile = True
                End If
            Else
                Exit Function
            End If
        End If
        If RpTransfer.rpU.MyDir(mstrFolder & "\" & mstrFileName, FileAttribute.Normal) = mstrFileName Then
            ExistSavedVersionOfFile = True
        End If
    End Function

    ''' <summary>
    ''' Adds a new element as the root's first child: it is appended, then moved in front of the old
    ''' first child, so children a, b become x, a, b. Returns Nothing when there is no root.
    ''' </summary>
    Public Function InsertFirstDocElmChild(ByRef strTagName As String) As IXMLDOMElement
        InsertFirstDocElmChild = Nothing
        If Not DocumentElement Is Nothing Then
            InsertFirstDocElmChild = DocumentElement.appendChild(DOM.createElement(strTagName))
            If DocumentElement.childNodes.length > 1 Then
                DocumentElement.insertBefore(InsertFirstDocElmChild, DocumentElement.firstChild)
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds the new element as the root's last child; returns Nothing when there is no root.
    ''' </summary>
    Public Function AppendNewElement(ByRef strTagName As String) As IXMLDOMElement
        AppendNewElement = Nothing
        If Not DocumentElement Is Nothing Then
            AppendNewElement = DocumentElement.appendChild(Me.CreateElement(strTagName))
        End If
    End Function

    ''' <summary>
    ''' Like InsertDocumentElement without a namespace: replaces the root and returns the new one.
    ''' </summary>
    Public Function AppendNewDocElement(ByRef strTagName As String) As IXMLDOMElement
        If Not DocumentElement Is Nothing Then
            'remove saved element with next file content
            DOM.removeChild(DocumentElement)
        End If
        Return DOM.appendChild(Me.CreateElement(strTagName))
    End Function

    Public ReadOnly Property DocumentElement() As MSXML2.IXMLDOMElement
        Get
            Return mobjDOM.documentElement
        End Get
    End Property

    Public ReadOnly Property Folder() As String
        Get
            Return mstrFolder
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return mstrFileName
        End Get
    End Property

    ''' <summary>
    ''' Returns the explicit SaveAs path first, then folder and name joined with "\", then the bare
    ''' name, else empty.
    ''' </summary>
    Public ReadOnly Property Location() As String
        Get
            If mstrDestin <> "" Then
                Return mstrDestin
            ElseIf mstrFileName <> "" And mstrFolder <> "" Then
                Return mstrFolder & "\" & mstrFileName
            ElseIf mstrFileName <> "" Then
                Return mstrFileName
            End If
            Return ""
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

    ''' <summary>
    ''' Setting a document marks the instance loaded without routing. The folder, file name and type
    ''' from earlier calls stay in effect for Save.
    ''' </summary>
    Public Property DOM() As MSXML2.DOMDocument60
        Get
            Return mobjDOM
        End Get
        Set(ByVal Value As MSXML2.DOMDocument60)
            mblnLoaded = True
            mobjDOM = Value
        End Set
    End Property

    Public ReadOnly Property RpError() As CError
        Get
            Return mobjError
        End Get
    End Property

    Public ReadOnly Property LboFile() As Boolean
        Get
            Return mblnLboFile
        End Get
    End Property

    ''' <summary>
    ''' An invalid query yields Nothing instead of an exception.
    ''' </summary>
    Public Function SelectSingleNode(ByRef strQuery As String) As IXMLDOMNode
        Try
            Return mobjDOM.selectSingleNode(strQuery)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' On a bad query, a second query that matches no element ("::" is not a valid element name)
    ''' gives an empty node list, so callers can loop without a Nothing check. Only if that also
    ''' fails is Nothing returned, with error 10.
    ''' </summary>
    Public Function SelectNodes(ByRef strQuery As String) As IXMLDOMNodeList
        Try
            Return mobjDOM.selectNodes(strQuery)
        Catch ex As Exception
            Try
                Return mobjDOM.selectNodes("/*[name()='::']")
            Catch ex2 As Exception
                SelectNodes = Nothing
                With mobjError
                    .Number = 10
                    .Description = ex.Message
                End With
            End Try
        End Try
    End Function

    ''' <summary>
    ''' An invalid name returns Nothing instead of throwing; AppendNewElement and
    ''' AppendNewDocElement pass that result on to appendChild.
    ''' </summary>
    Public Function CreateElement(ByRef strName As String) As IXMLDOMElement
        Try
            Return mobjDOM.createElement(strName)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces the root with the given element and returns what appendChild returns.
    ''' </summary>
    Public Function AppendChild(ByRef objNewRootElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        If Not DocumentElement Is Nothing Then
            'remove saved element with next file content
            DOM.removeChild(DocumentElement)
        End If
        Return mobjDOM.appendChild(objNewRootElem)
    End Function

#Region " Common functions "
    ''' <summary>
    ''' Sets XPath for selectSingleNode and selectNodes, and synchronous loading so load returns
    ''' only after parsing. Documents created later need the same settings set again.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mobjDOM.setProperty("SelectionLanguage", "XPath")
        mobjDOM.async = False
    End Sub

    ''' <summary>
    ''' Configures the document created by the field initializer.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

#End Region   'common functions 
#End Region  'public definitions 

End Class
