' Builds the server-side output of a generated web application. It resolves and creates the target
' folder tree, then copies per-role document files, menus, checks, array files, action files,
' web-service protocols and version lists into that tree. PrepareFolders must run first, because
' it stores the web root, the requests root and each server subfolder in module fields; CopyFiles,
' CopyRoleFiles, CopySharedFiles and the Save helpers join those fields into target paths, and
' MakeActionFiles calls PrepareFolders itself. CopyFiles runs CopyRoleFiles for each selected role
' and then CopySharedFiles, which writes checks, arrays, the actual-version lists and separate
' settings files. Most operations report failure by returning False after filling the shared error
' object exposed by RpError, and they send progress text to the wizard form.
Option Compare Text

Imports MSXML2

''' <summary>
''' State is kept per instance. The folder fields hold usable paths only after PrepareFolders
''' succeeds, and the two cached XML templates persist between SplitMenuFile calls. Because of
''' Option Compare Text, every string comparison in the class ignores case, including the "true"
''' attribute tests and the path checks.
''' </summary>
Class CDatInstall

  '=== Basic CdatInstall properties ===================================================================================

    '--- basic variables --------------------------------------------------------------------------------------------
    Private mobjError As New CError                                              'Eventual error object

    '--- variables for folders --------------------------------------------------------------------------------------
    Private mstrWebRoot As String                       'Set for whole installation
    ''' <summary>
    ''' Requests root. In online mode it is an empty string; otherwise it is the requests subfolder
    ''' under the install-prepare folder. RequestsRootOptFolder returns it.
    ''' </summary>
    Private mstrReqRoot As String

    '--- server subfolders base defined in PrepareFolders -----------------------------------------------------------
    Private mstrSrvVerFld As String                     'Version folder
    ''' <summary>
    ''' PrepareFolders assigns each of these fields only after the folder was prepared.
    ''' SaveOneActionFile can also assign the shared-actions field. So the values are real target
    ''' folders only once PrepareFolders has returned True.
    ''' </summary>
    Private mstrSrvWebRlsFld As String                  'Web roles folder
    Private mstrSrvDbRlsFld As String                   'Database roles folder
    Private mstrSrvDivDadsFld As String                 'DivDad structure folder
    Private mstrSrvChecksFld As String                  'Checks folder
    Private mstrSrvShrdOthFld As String                 'Shared Other folder
    Private mstrSrvShrdActFld As String                 'Shared ACtions (.XSLs) folder
    Private mstrSrvShStylesFld As String                'Shared stylesheets (.XSLs) folder

    '--- XML auxiliary object ---------------------------------------------------------------------------------------
    Private mobjTempDat As CdatXML = Nothing                'All menu files settings
    ''' <summary>
    ''' Cached language-split template. It is loaded on first need and then reused for every later
    ''' menu of this instance.
    ''' </summary>
    Private mobjDatMenuLngSplit As CdatXML = Nothing

    '--- functional methods -----------------------------------------------------------------------------------------
    Function PrepareFolders() As Boolean 'All folders for whole web start here
        'Puvodni funkce rpCheckPrepareServerFolders

        Dim strVerSubFolder As String = ""
        Dim strFolder, strRptFolder, strSrvFolder, strSrvDBFolder, strSubFolder As String
        Dim intLast As Short

        ' The version subfolder name is read first because both folder layouts and the versions
        ' folder below are built from it.
        With rpSettings.ConfigVer

            strSubFolder = .FoldersVersionSubFolder

            ' Online mode writes straight to the configured server web and database roots and has
            ' no requests folder. Offline mode builds all three under the install-prepare folder.
            If rpSettings.ConfigVer.FoldersServerOnLine Then
                strFolder = .FoldersServerWebRoot
                ' PrepareTargetFolder also returns False for an empty path, so a missing setting
                ' lands on the error label too, and strFolder names the path that failed.
                If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
                strSrvFolder = strFolder
                strFolder = .FoldersServerDatabase
                If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
                strSrvDBFolder = strFolder
                strRptFolder = ""
            Else
                ' Offline example: prepare folder P, subfolder v7 and web subfolder name web give
                ' P\v7\web. The database and requests folders are siblings under P\v7.
                strFolder = .FoldersInstallPrepare & "\" & strSubFolder & "\" & rpSettings.System.SfWeb
                If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
                strSrvFolder = strFolder
                strFolder = .FoldersInstallPrepare & "\" & strSubFolder & "\" & rpSettings.System.SfDatabase
                If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
                strSrvDBFolder = strFolder
                strRptFolder = .FoldersInstallPrepare & "\" & strSubFolder & "\" & rpSettings.System.SfRequests
            End If

            ' When no dedicated version folder is made, strVerSubFolder takes the subfolder name.
            ' The versions folder is then picked from the application's version history instead of
            ' the current subfolder.
            If Not .FoldersServerMakeVerFolder Then
                strVerSubFolder = strSubFolder
            End If

        End With

        ' The roots are stored before the subfolders are prepared, so WebRootFolder is already set
        ' even if a later subfolder fails.
        mstrWebRoot = strSrvFolder
        mstrReqRoot = strRptFolder

        With rpSettings.System

            'Versions folder
            If strVerSubFolder = "" Then
                ' Example: web root W, versions subfolder name Vs and current subfolder v3 give
                ' W\Vs\v3.
                strFolder = strSrvFolder & "\" & .SfVersions & "\" & strSubFolder
            Else
                With rpSettings.AppSettings
                    strFolder = ""
                    ' The loop walks the version list from the highest index down. It takes the
                    ' subfolder of the first version flagged server-change, and index 0 is taken
                    ' unconditionally once reached. Example: with four versions where only index 1
                    ' is flagged, indexes 3 and 2 are skipped and index 1's subfolder is used.
                    For intLast = .VersionsCount - 1 To 0 Step -1
                        If .VersionsVersionGetProperty(intLast, "server-change") = "true" Or intLast = 0 Then
                            strFolder = .VersionsVersionGetProperty(intLast, "subfolder")
                            Exit For
                        End If
                    Next
                    ' This covers a found version whose subfolder is empty. It also covers a
                    ' VersionsCount of 0, where the loop body never runs.
                    If strFolder = "" Then : strFolder = .VersionsVersionGetProperty(0, "subfolder") : End If
                End With
                strFolder = strSrvFolder & "\" & .SfVersions & "\" & strFolder
            End If
            If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
            mstrSrvVerFld = strFolder

            'Web Roles folder
            strFolder = strSrvFolder & "\" & .SfRoles
            If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
            mstrSrvWebRlsFld = strFolder

            'Database Roles folder
            strFolder = strSrvDBFolder & "\" & .SfRoles
            ' Database roles sit under the database root rather than the web root. In online mode
            ' they therefore land in the separately configured database folder.
            If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
            mstrSrvDbRlsFld = strFolder

            'DivDads folder
            strFolder = strSrvFolder & "\" & .SfShared & "\" & .SfDivDad
            ' SaveOneArrayFile creates A-prefixed subfolders beneath this DivDad folder.
            If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
            mstrSrvDivDadsFld = strFolder

            'XML_def folder
            strFolder = strSrvFolder & "\" & .SfShared & "\" & .SfChecks
            ' SaveOneChecksFile writes one file per document type into this checks folder.
            If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
            mstrSrvChecksFld = strFolder

            'Shared Actions folder
            strFolder = strSrvFolder & "\" & .SfShared & "\" & .SfActions
            If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
            mstrSrvShrdActFld = strFolder

            'Shared Other folder
            strFolder = strSrvFolder & "\" & .SfShared & "\" & .SfOther
            If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
            mstrSrvShrdOthFld = strFolder

            'Stylesheets general folder
            strFolder = strSrvFolder & "\stylesheets-g"
            ' The general stylesheets folder is created but not stored; no field keeps its path.
            If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If

            'Stylesheets shared folder
            strFolder = strSrvFolder & "\" & .SfShared & "\" & .SfStyles
            If Not PrepareTargetFolder(strFolder) Then : GoTo PrepFoldErr : End If
            mstrSrvShStylesFld = strFolder

        End With

        ' Success returns here. The label path runs off the end of the function, so after the
        ' error is filled the result is False.
        Return True

PrepFoldErr:
        With mobjError
            .ClassName = "CblvInsMaster"
            ' strFolder still holds the path whose preparation failed, so the message names
            ' exactly that folder.
            .Description = rpLang("CDatInstall", 1, 1) & strFolder & "'."
            .Number = 500
            .ProcedureName = "PrepareFolders"
        End With
    End Function

    ''' <summary>
    ''' Makes sure a target folder exists and chooses the method by path kind. Paths whose first
    ''' five characters read ftp: go to the FTP preparer. http paths are accepted as ready without
    ''' any check. Anything else is created as a local folder. An empty path returns False and this
    ''' method sets no error, so each caller writes its own message.
    ''' </summary>
    Private Function PrepareTargetFolder(ByRef strPath As String) As Boolean
        ' No error message is set here.
        If strPath = "" Then Return False
        If rpU.StartsWith(LCase(Trim(Left(strPath, 5))), "ftp:") Then
            Return rpU.PrepareFtpFolder(strPath, False)
        Else
            If rpU.IsItHttpPath(strPath) Then Return True
            Return rpU.PrepareFolder(strPath)
        End If
    End Function

    ''' <summary>
    ''' Copies role files for every role in the existing-roles list, or only for the role whose id
    ''' equals intOnlyForRoleId when that is above zero. It also builds a sections list that maps
    ''' role folders to labels. A full run then saves that list and the updated role list and copies
    ''' all shared files. A single-role run skips both saves and only rewrites checks when the
    ''' configuration asks for it.
    ''' </summary>
    Function CopyFiles(Optional intOnlyForRoleId As Short = 0) As Boolean
        Dim objFileList As New CdatXML
        Dim objMatchXML As New CdatXML
        Dim objNodeList As IXMLDOMNodeList
        Dim objRoleItem, objMatchItem As IXMLDOMElement
        Dim strRlsFld, strSrvWebName As String

        'Open list of all roles and prepare matching list
        Call objFileList.CopyTo(mstrSrvDbRlsFld, "syst-exist-roles")
        ' The result of the copy is not checked. Its error content is merged into mobjError, and
        ' the Load below decides whether the method continues.
        mobjError.AdoptContent(objFileList.RpError)
        If Not (objFileList.Load("syst-exist-roles")) Then
            mobjError.AdoptContent(objFileList.RpError) : Exit Function
        End If
        ' XPath example: intOnlyForRoleId 5 gives /Roles/role[id=5], while 0 selects all roles.
        objNodeList = objFileList.DOM.selectNodes("/Roles/role" & IIf(intOnlyForRoleId > 0, "[id=" & intOnlyForRoleId & "]", ""))
        Call objMatchXML.SetAsNew("sh-sections")
        objMatchXML.AppendNewDocElement("sections")

        'Prepare all roles files
        For Each objRoleItem In objNodeList
            ' The role folder name is R plus the last seven characters of the zero-padded id. For
            ' example, id 12 gives R0000012; an id longer than seven digits keeps only its last
            ' seven.
            strRlsFld = "R" & Right("00000000" & objRoleItem.selectSingleNode("id").text, 7)
            frmMain.WizardChangeLastButOneItem(rpLang("CDatInstall", 1, 2) & strRlsFld & ":")
            ' A failing role stops the whole run. The files-copied marks set on earlier roles
            ' exist only in memory, because the role list is saved after the loop.
            If Not CopyRoleFiles(strRlsFld, (intOnlyForRoleId > 0)) Then Exit Function
            objRoleItem.setAttribute("files-copied", "true")
            objMatchItem = rpU.InsertElm(objMatchXML.DocumentElement, "section")
            objMatchItem.setAttribute("name", LCase(strRlsFld))
            strSrvWebName = Trim(rpU.GetAttribute(objRoleItem, "label"))
            ' A blank label falls back to the folder name, so id 12 without a label gets the label
            ' R0000012.
            If strSrvWebName = "" Then : strSrvWebName = strRlsFld : End If
            objMatchItem.setAttribute("descr", rpU.GetAttribute(objRoleItem, "descr"))
            objMatchItem.setAttribute("label", strSrvWebName)
        Next

        ' Single-role mode returns here, so neither the sections list nor the role list with
        ' files-copied marks is saved.
        If intOnlyForRoleId > 0 Then
            If rpSettings.ConfigVer.CreationSetChecks Then
                If Not CopySharedFiles(True) Then Exit Function
            End If
            Return True
        End If

        'Save Matching list of roles
        Call objMatchXML.SaveAs(mstrSrvShrdOthFld & "\" & objMatchXML.FileName)

        'Save original role-list file
        Call objFileList.Save("", "")

        'Copy shared files
        frmMain.WizardChangeLastButOneItem(rpLang("CDatInstall", 1, 3))
        frmMain.WizardChangeLastButOneItem(rpLang("CDatInstall", 1, 4))
        ' Shared files are copied only after every selected role succeeded.
        If Not CopySharedFiles() Then Exit Function
        frmMain.WizardChangeLastButOneItem(rpLang("CDatInstall", 1, 5))
        CopyFiles = True
    End Function

    '--- CopyRoleFiles ----------------------------------------------------------------------------------------------
    Private Function CopyRoleFiles(ByRef strRoleSubFolder As String, Optional ByRef blnSkipDadCopy As Boolean = False) As Boolean

        ' CopyRoleFiles copies everything one role needs into the web role, version role and
        ' database role folders. For each selected document it writes the form variants, menus,
        ' compiled files, per-language files, mapping files, print templates and static-value
        ' files. It then handles interface menus, DAD tables, role menus, group and application
        ' menus, and admin forms. Helper errors are collected and checked once per document and
        ' once at the end; a stop request from the wizard ends the run with error 007.
        Dim objAuxDAT As New CdatXML                      'Auxiliary Dat file (for menu files)
        Dim objAuxTXT As New CdatTXT
        Dim objAuxDAD As New CdatDAD
        Dim strRlsFld, strVersFld, strDbRlsFld As String              'Target server folders

        Dim objParams As New CdatXML                      'Role documents matching file
        Dim objDocLst As IXMLDOMNodeList                    'Document list for roles document structures
        Dim objDocInst As IXMLDOMElement
        Dim objDatDocList As New CdatXML                  'List of interfaces for a given role
        Dim objRlsInfo As IXMLDOMElement                    'One interface information
        Dim objRlsLst As IXMLDOMNodeList

        ' Role R0000001 is treated as the default role, and only it publishes doc-info files.
        Dim blnIsDefaultRole As Boolean = (LCase(strRoleSubFolder) = "r0000001")
        Dim objItem As IXMLDOMElement
        Dim arrNoneUpdTypes() As String
        Dim strSuffixCond As String
        Dim blnRoleUpdSet, blnAnyUpdate As Boolean
        Dim strIntfName As String
        Dim arrActions(), arrIntfDocs() As String
        Dim strActiType, strReqName, strRlsFldR As String
        Dim strAddFileR As String = ""
        Dim arrLangList() As String
        Dim strRlsRoot As String
        Dim intSecSys As Short
        Dim strVerRoot As String
        Dim strDocName As String = ""
        Dim strGName As String
        Dim intLast, intLoop, intLang As Short

        CopyRoleFiles = False

        ' role-match-docs drives which documents are copied; without it nothing of this role can
        ' be processed.
        If Not (objParams.Load("role-match-docs", strRoleSubFolder)) Then
            mobjError.AdoptContent(objParams.RpError) : Exit Function
        End If

        ' In update-only mode, a role with neither whole-update nor any-update set to true is
        ' skipped and counts as success. Outside that mode the whole role is always taken.
        If rpSettings.ConfigVer.CreationUpdateOnly Then
            blnRoleUpdSet = (rpU.GetAttribute(objParams.DocumentElement, "whole-update") = "true")
            blnAnyUpdate = (rpU.GetAttribute(objParams.DocumentElement, "any-update") = "true")
            If Not blnAnyUpdate And Not blnRoleUpdSet Then : Return True : End If
        Else
            blnRoleUpdSet = True
        End If

        ' Targets of copying --------------------------------------------------------------------------------------------------------
        strRlsFld = mstrSrvWebRlsFld & "\" & strRoleSubFolder
        ' All three targets use the role folder name, e.g. R0000012 under the web roles, versions
        ' and database roles roots.
        strVersFld = mstrSrvVerFld & "\" & strRoleSubFolder
        strDbRlsFld = mstrSrvDbRlsFld & "\" & strRoleSubFolder
        strReqName = strRoleSubFolder
        strRlsRoot = mstrSrvWebRlsFld
        strVerRoot = mstrSrvVerFld
        With rpSettings.AppSettings
            ' These are the customer languages for which per-language files are copied below.
            arrLangList = .BasicCustomerGetAppLangList(True)
        End With

        With objAuxDAT

            'Prepare folders -START --------------------------------------------------------------------------------------------------
            'Target - Web role folder
            If rpU.MyDir(strRlsFld, FileAttribute.Directory) = "" Then
                If Not (rpU.MyMkDir(strRlsFld)) Then : Exit Function : End If
            End If

            'Target - Admin version role folder
            If rpU.MyDir(strVersFld, FileAttribute.Directory) = "" Then
                If Not (rpU.MyMkDir(strVersFld)) Then : Exit Function : End If
            End If

            'Target - Database role folder
            If rpU.MyDir(strDbRlsFld, FileAttribute.Directory) = "" Then
                If Not (rpU.MyMkDir(strDbRlsFld)) Then : Exit Function : End If
            End If
            'Prepare folders-END --------------------------------------------------------------------------------------------------

            ' Final files copying -------------------------------------------------------------------------------------------------------

            'Copy role structure file and role document list
            Call .CopyTo(strRlsRoot, "role-match-docs", strReqName)
            ' The role structure and the role document list go into the web roles root under the
            ' role name.
            Call .CopyTo(strRlsRoot, "role-doc-list", strReqName)

            ' A whole-role update takes every document. Otherwise the configured update condition
            ' is appended as an XPath predicate, so only the documents it selects are copied.
            strSuffixCond = IIf(blnRoleUpdSet, "", rpSettings.ConfigVer.UpdateCondition)
            objDocLst = objParams.SelectNodes("/role-match/role-doc-list/document" & strSuffixCond)
            For Each objDocInst In objDocLst
                strDocName = objDocInst.getAttribute("name")
                frmMain.WizardChangeLastItem(rpLang("CDatInstall", 1, 6) & "/" & strDocName)
                ' Document subfolders are created without checking the result.
                If rpU.MyDir(strRlsFld & "\" & strDocName, FileAttribute.Directory) = "" Then
                    Call rpU.MyMkDir(strRlsFld & "\" & strDocName)
                End If
                If rpU.MyDir(strVersFld & "\" & strDocName, FileAttribute.Directory) = "" Then
                    Call rpU.MyMkDir(strVersFld & "\" & strDocName)
                End If

                ' When a document is marked as identical to one in another role and page
                ' optimization is on, its source files are read from that role; the-same-in-role 3
                ' gives R0000003. strAddFileR then passes the current role name to the copy and
                ' save calls. Otherwise the role uses its own files.
                If Not IsDBNull(objDocInst.getAttribute("the-same-in-role")) And (Not rpSettings.AppSettings.PagesDoNotUseOptimz) Then
                    strRlsFldR = "R" & Right("00000000" + objDocInst.getAttribute("the-same-in-role"), 7)
                    strAddFileR = strReqName
                Else
                    strRlsFldR = strReqName
                    strAddFileR = ""
                End If

                ' One form variant is written per group from 0 to FlOutputRolesDocGNumber. Group 0
                ' is named g-99 and others are padded to two digits, so group 3 gives g-03 and the
                ' suffix -g-03. The template is reloaded on each pass so earlier replacements do
                ' not carry over.
                For intSecSys = 0 To rpSettings.System.FlOutputRolesDocGNumber
                    strGName = "g-" & Right("00" & IIf(intSecSys = 0, "99", CStr(intSecSys)), 2)
                    ' Simple values (without names)
                    Call objAuxTXT.Load("form", strRlsFldR, strDocName)
                    ' For group 3 the placeholders become -g, /g-03 and /g-03/page.
                    Call objAuxTXT.ReplaceText("##g##", "-g")
                    Call objAuxTXT.ReplaceText("##gxx##", "/" & strGName)
                    Call objAuxTXT.ReplaceText("##gxx-pg##", "/" & strGName & "/page")
                    Call objAuxTXT.Save("form", strRlsFldR, strDocName, "-" & strGName, strRlsRoot, strAddFileR)
                Next

                ' The plain form variant without a suffix has all group placeholders removed.
                Call objAuxTXT.Load("form", strRlsFldR, strDocName)
                Call objAuxTXT.ReplaceText("##g##", "")
                Call objAuxTXT.ReplaceText("##gxx##", "")
                Call objAuxTXT.ReplaceText("##gxx-pg##", "")
                Call objAuxTXT.Save("form", strRlsFldR, strDocName, "", strRlsRoot, strAddFileR)

                ' Document menus
                Call SplitMenuFile(strRlsRoot, "doc-menus", strReqName, strDocName, 0, "", False, False, "", False, "syst-brimeria-viewsel-xsl")
                ' From here on, files are read from the source role strRlsFldR and written with
                ' strAddFileR. An optimized document therefore reuses another role's compiled
                ' files, while the menus above always come from the current role.
                Call .CopyTo(strRlsRoot, "doc-validt-draft", strRlsFldR, strDocName, 0, "", False, False, strAddFileR)

                'Compiled form objects hierarchy
                Call .CopyTo(strRlsRoot, "doc-as-new", strRlsFldR, strDocName, 0, "", False, False, strAddFileR)
                Call .CopyTo(strRlsRoot, "doc-new", strRlsFldR, strDocName, 0, "", False, False, strAddFileR)

                Call .CopyTo(strRlsRoot, "doc-actions", strRlsFldR, strDocName, 0, "", False, False, strAddFileR)

                Call .CopyTo(strRlsRoot, "doc-structure", strRlsFldR, strDocName, 0, "", False, False, strAddFileR)

                'Brimeria.xsl
                Call .CopyTo(strRlsRoot, "doc-brimeria-form", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)
                ' The brimeria form goes to both the web role folder and the version role folder.
                ' Schema, template list, load view and print templates below follow the same rule.
                Call .CopyTo(strVerRoot, "doc-brimeria-form", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)

                ' Three language-specific files are copied per customer language, with the
                ' language code passed as the spec-name argument.
                For intLang = 0 To UBound(arrLangList)
                    ' Language files
                    Call .CopyTo(strRlsRoot, "doc-brimeria-preview", strRlsFldR, strDocName, 0, arrLangList(intLang), True, False, strAddFileR)
                    Call .CopyTo(strRlsRoot, "doc-brimeria-lang", strRlsFldR, strDocName, 0, arrLangList(intLang), True, False, strAddFileR)
                    Call .CopyTo(strRlsRoot, "doc-hr-lang", strRlsFldR, strDocName, 0, arrLangList(intLang), True, False, strAddFileR)
                Next

                'Schemas and Filters
                Call .CopyTo(strVerRoot, "doc-schema", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)
                Call .CopyTo(strRlsRoot, "doc-schema", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)

                Call .CopyTo(strRlsRoot, "doc-act-prot", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)

                Call .CopyTo(strRlsRoot, "doc-h-read", strRlsFldR, strDocName, 0, "", False, False, strAddFileR)

                ' Only the default role publishes doc-info, and it passes no add-file name.
                If blnIsDefaultRole Then
                    Call .CopyTo(strRlsRoot, "doc-info", strRlsFldR, strDocName, 0, "", False, False, "")
                End If

                Call .CopyTo(strRlsRoot, "doc-temp-list", strRlsFldR, strDocName, 0, "", False, False, strAddFileR)
                Call .CopyTo(strVerRoot, "doc-temp-list", strRlsFldR, strDocName, 0, "", False, False, strAddFileR)
                Call .CopyTo(strRlsRoot, "doc-sn-list", strRlsFldR, strDocName, 0, "", False, False, strAddFileR)
                Call .CopyTo(strRlsRoot, "doc-recount-plan", strRlsFldR, strDocName, 0, "", False, False, strAddFileR)

                Call .CopyTo(strRlsRoot, "doc-load-view", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)
                Call .CopyTo(strVerRoot, "doc-load-view", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)

                Call .CopyTo(strRlsRoot, "doc-save-view", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)
                Call .CopyTo(strRlsRoot, "doc-dupl-reds", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)

                Call .CopyTo(strRlsRoot, "doc-load-pseudo", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)
                Call .CopyTo(strRlsRoot, "doc-save-pseudo", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)

                Call .CopyTo(strRlsRoot, "doc-save-elems", strRlsFldR, strDocName, 0, "", True, False, strAddFileR)

                ' ext-purposes is a comma list. Each entry yields a set mapping file and a get
                ' mapping file, so "a,b" gives four copies.
                strActiType = rpU.GetAttribute(objDocInst, "ext-purposes")
                If strActiType <> "" Then
                    arrActions = Split(strActiType, ",")
                    For intLast = 0 To UBound(arrActions)
                        Call .CopyTo(strRlsRoot, "doc-mapp-set", strRlsFldR, strDocName, 0, arrActions(intLast), True, False, strAddFileR)
                        Call .CopyTo(strRlsRoot, "doc-mapp-get", strRlsFldR, strDocName, 0, arrActions(intLast), True, False, strAddFileR)
                    Next
                End If

                ' Print templates
                If Not .Load("doc-temp-list", strRlsFldR, strDocName) Then : GoTo BadEndDatCopying : End If
                ' Print templates are addressed by their position in the template list just
                ' loaded, from 0 to count-1, and each is copied to both roots. The Load reuses
                ' objAuxDAT, replacing its previous content.
                For intLoop = 0 To .SelectNodes("/temp-list/temp").length - 1
                    Call .CopyTo(strRlsRoot, "doc-print-temp", strRlsFldR, strDocName, intLoop, "", False, False, strAddFileR)
                    Call .CopyTo(strVerRoot, "doc-print-temp", strRlsFldR, strDocName, intLoop, "", False, False, strAddFileR)
                Next

                ' ... and the list of static values the same way
                If Not .Load("doc-sn-list", strRlsFldR, strDocName) Then : GoTo BadEndDatCopying : End If
                If .RpError.Number > 0 Then : GoTo BadEndDatCopying : End If
                ' Each static-value entry names its own file type (doc- plus the type attribute)
                ' and its id as the number argument.
                For Each objItem In .SelectNodes("/sn-list/sn")
                    Call .CopyTo(strRlsRoot, "doc-" & objItem.getAttribute("type"), strRlsFldR, strDocName, objItem.getAttribute("id"), "", False, False, strAddFileR)
                    ' The error number is reset after each copy, so a failed static-value copy
                    ' does not trip the per-document error check below.
                    .RpError.Number = 0
                Next

                ' This lets the wizard handle a Stop click between documents; a stop records error
                ' 007 and returns False.
                Application.DoEvents()
                If rpFrmLdr.WizardStopEvent Then
                    mobjError.AdoptContent(bdGenerateError007()) : Exit Function
                End If

                ' Errors of the text and copy helpers accumulate unchecked through the document
                ' and are tested here, once per document. Each jump goes to the label that adopts
                ' the matching helper's error.
                If objAuxTXT.RpError.Number > 0 Then : GoTo BadEndCopying : End If
                If objAuxDAT.RpError.Number > 0 Then : GoTo BadEndDatCopying : End If
            Next

            'Menu files of the document types which are not updated
            If strSuffixCond <> "" Then
                ' Only in a partial update: menus of the configured non-updated types are split
                ' again with missing files allowed, so their menus stay present in the role.
                arrNoneUpdTypes = rpSettings.ConfigVer.NoneUpdatingDbTypesOfUpdViews
                For intLoop = 0 To UBound(arrNoneUpdTypes)
                    Call SplitMenuFile(strRlsRoot, "doc-menus", strReqName, arrNoneUpdTypes(intLoop), 0, "", True, False, "", False, "syst-brimeria-viewsel-xsl")
                Next
            End If

            'Role interface menu files
            If Not objDatDocList.Load("role-intf-list", strRoleSubFolder) Then
                mobjError.AdoptContent(objDatDocList.RpError) : Exit Function
            End If
            ' The interface list is copied even when no interface passes the filter below.
            Call .CopyTo(strRlsRoot, "role-intf-list", strReqName)
            ' Unlike documents, interfaces are always filtered by the update condition, even when
            ' the whole role is being updated.
            objRlsLst = objDatDocList.SelectNodes("/interface-list/interface" & rpSettings.ConfigVer.UpdateCondition)
            For Each objRlsInfo In objRlsLst
                strIntfName = objRlsInfo.getAttribute("name")
                frmMain.WizardChangeLastItem(rpLang("CDatInstall", 1, 7) & strIntfName)
                If rpU.MyDir(strRlsFld & "\" & strIntfName, FileAttribute.Directory) = "" Then
                    Call rpU.MyMkDir(strRlsFld & "\" & strIntfName)
                End If
                ' Menu files
                Call SplitMenuFile(strRlsRoot, "doc-menus", strReqName, strIntfName, 0, "", False, False, "", False, "")
                ' Intro files
                arrIntfDocs = Split("," & rpU.GetAttribute(objRlsInfo, "docs"), ",")
                ' A comma is prepended so the split yields an empty item at index 0. For docs
                ' "a,b" the text ",a,b" splits into "", a and b, and the loop from 1 copies a and
                ' b.
                For intLoop = 1 To UBound(arrIntfDocs)
                    Call .CopyTo(strRlsRoot, "doc-intf-src", strReqName, strIntfName, 0, arrIntfDocs(intLoop), True, False, "")
                Next

                Application.DoEvents()
                If rpFrmLdr.WizardStopEvent Then : mobjError.AdoptContent(bdGenerateError007()) : Exit Function : End If
            Next

            ' Single-role runs from CopyFiles skip the copies of the database table and the
            ' history table.
            If Not blnSkipDadCopy Then
                'Initiating table
                Call objAuxDAD.CopyTo(mstrSrvDbRlsFld & "\" & strReqName, strReqName, False)

                'History table
                Call objAuxDAD.CopyTo(mstrSrvDbRlsFld & "\" & strReqName, strReqName & "-hist", False)
            End If

            frmMain.WizardChangeLastItem(rpLang("CDatInstall", 1, 8))

            '-- Copy role information
            Call .CopyTo(strRlsRoot, "role-info", strReqName, "", 0, "", False, False, "")

            '-- Copy role lists
            Call .CopyTo(strRlsRoot, "role-drd-lists", strReqName)

            'Actual menu
            Call SplitMenuFile(strRlsRoot, "role-menus", strReqName, "", 0, "", False, False, "", False, "")

            'Group menu
            Call SplitMenuFile(strRlsRoot, "role-doc-in-grs", strReqName, "", 0, "", False, False, "", False, "")
            ' The group structure is loaded again after it was split, so that one group menu can
            ' be split per item of type group, named after the item.
            If Not .Load("role-doc-in-grs", strReqName) Then : GoTo BadEndDatCopying : End If
            For Each objItem In .SelectNodes("/structure/item[@type='group']")
                Call SplitMenuFile(strRlsRoot, "role-menu-gr", strReqName, "", 0, objItem.getAttribute("name"), False, False, "", False, "")
            Next

            '--- Application menu --------------------------------------------------------------------------------------------------------------------
            Call .CopyTo(strRlsRoot, "role-apps-mapp", strReqName, "", 0, "", True, False, "")
            ' The application mapping is optional. If it does not load, no application menus are
            ' split and the method continues.
            If .Load("role-apps-mapp", strReqName) Then
                For Each objItem In .SelectNodes("/applications-mapp/application[@name!='']")
                    Call SplitMenuFile(strRlsRoot, "role-mapps-menu", strReqName, "", 0, objItem.getAttribute("name"), True, False, "", False, "")
                Next
            End If

            'Admin .xsl files
            For intSecSys = 0 To rpSettings.System.FlOutputRolesDocGNumber
                ' Admin forms use the same group naming as the document forms: group 0 is g-99,
                ' others are padded to two digits.
                strGName = "g-" & Right("00" & IIf(intSecSys = 0, "99", CStr(intSecSys)), 2)
                ' Simple values (without names)
                Call objAuxTXT.Load("form", strReqName, "x_whole_edit", "", False, True)
                ' A variant is written only when the template was loaded with content.
                If objAuxTXT.Content <> "" Then
                    Call objAuxTXT.ReplaceText("##g##", "-g")
                    Call objAuxTXT.ReplaceText("##gxx##", "/" & strGName)
                    Call objAuxTXT.ReplaceText("##gxx-pg##", "/" & strGName & "/page")
                    Call objAuxTXT.Save("form", strReqName, "x_whole_edit", "-" & strGName, strRlsRoot, "")
                End If
                Call objAuxTXT.Load("new-select", strReqName)
                If objAuxTXT.Content <> "" Then
                    Call objAuxTXT.ReplaceText("##g##", "-g")
                    Call objAuxTXT.ReplaceText("##gxx##", "/" & strGName)
                    Call objAuxTXT.ReplaceText("##gxx-pg##", "/" & strGName & "/page")
                    Call objAuxTXT.Save("new-select", strReqName, "", "-" & strGName, strRlsRoot, "")
                End If
            Next

            Application.DoEvents()
            If rpFrmLdr.WizardStopEvent Then : mobjError.AdoptContent(bdGenerateError007()) : Exit Function : End If
            ' This is the final check of helper errors left by the role-level steps after the
            ' document loop.
            If objAuxTXT.RpError.Number > 0 Then : GoTo BadEndCopying : End If
            If objAuxDAT.RpError.Number > 0 Then : GoTo BadEndDatCopying : End If
        End With

        On Error GoTo 0
        Return True

' These labels are reached only by GoTo. The text-helper label exits before the data label, and
' both paths return False.
BadEndCopying:
        mobjError.AdoptContent(objAuxTXT.RpError) : Exit Function

BadEndDatCopying:
        mobjError.AdoptContent(objAuxDAT.RpError)
    End Function

    '--- SetMainHistoryFiles ----------------------------------------------------------------------------------------
    Function SetMainHistoryFiles() As Boolean
        'Puvodni funkce rpRenameSupStornos

        Dim objDAD As New CdatDAD
        Dim objXDS As New CdatXDS

        ' SetMainHistoryFiles copies the version history DAD file and then the XDS file onto the
        ' database main history files, and afterwards writes their ids into the application
        ' settings. Each step runs only if the previous one succeeded, and any failure returns
        ' False.
        frmMain.WizardChangeLastItem(rpLang("CDatInstall", 1, 9))

        'Load class history DAD file
        If Not objDAD.Load("ver-hist") Then : mobjError.AdoptContent(objDAD.RpError) : Exit Function : End If
        'Copy it into the Db main history DAD file
        If Not objDAD.Save("history") Then : mobjError.AdoptContent(objDAD.RpError) : Exit Function : End If

        'Load Admin version history XDS file
        If Not objXDS.Load("ver-hist") Then : mobjError.AdoptContent(objXDS.RpError) : Exit Function : End If
        'Copy it into the Db main history XDS file
        If Not objXDS.Save("history") Then : mobjError.AdoptContent(objXDS.RpError) : Exit Function : End If

        ' This runs only after both history files were saved. On failure the GoTo skips the
        ' success assignment, so the result stays False.
        If Not rpSettings.SetXdsAndDadIdsToAppSettsOnVersionClose() Then
            mobjError.AdoptContent(rpSettings.RpError) : GoTo SHIFinal
        End If

        frmMain.WizardChangeLastItem(rpLang("CDatInstall", 1, 10))
        SetMainHistoryFiles = True

SHIFinal:
    End Function

    ''' <summary>
    ''' Writes a checks file for each DocumentDef in the prepared CBA file. Unless blnChecksOnlyMode
    ''' is set, it then copies the shared stylesheets, writes one file per DAD array, optionally
    ''' updates the application version file, and writes the actual-version lists and the separate
    ''' intra-settings and languages files. Any failing step returns False; the checks step runs in
    ''' both modes.
    ''' </summary>
    Private Function CopySharedFiles(Optional ByVal blnChecksOnlyMode As Boolean = False) As Boolean

        Dim objAuxXML As New MSXML2.DOMDocument60

        Dim objArray, objActionList As IXMLDOMNodeList
        Dim objActionItem, objArrayItem As IXMLDOMElement

        Dim objAuxDAT As New CdatXML
        Dim objFILE As New CdatTXT
        Dim objAuxDAD As New CdatDAD

        Dim objParams As New CdatXML

        Dim strActUpdFld As String

        If Not objParams.Load("devl-prepared-cba") Then : mobjError.AdoptContent(objParams.RpError) : Exit Function : End If
        frmMain.WizardAddDoneItem(rpLang("CDatInstall", 2, 3))
        ' The False result is assigned after the load, and a failed load also leaves the default
        ' False.
        CopySharedFiles = False

        'Save Checks
        frmMain.WizardAddDoneItem(rpLang("CDatInstall", 2, 4))

        'As new checks
        objActionList = objParams.SelectNodes("/*/DocumentDef")
        For Each objActionItem In objActionList
            ' The first checks file that fails to save stops the whole shared copy.
            If Not SaveOneChecksFile(objActionItem) Then Exit Function
        Next
        frmMain.WizardChangeLastItem(rpLang("CDatInstall", 2, 5))

        'Exit for the checks only mode
        If blnChecksOnlyMode Then Return True

        'Copy Stylesheets
        Call objAuxDAT.CopyTo(mstrSrvShStylesFld, "sh-wtb")

        'Save arrays
        frmMain.WizardChangeLastItem(rpLang("CDatInstall", 1, 11))

        ' Update-only runs read the current version DAD; full runs read the version history DAD.
        If Not objAuxDAD.Load(IIf(rpSettings.ConfigVer.CreationUpdateOnly, "version", "ver-hist")) Then
            mobjError.AdoptContent(objAuxDAD.RpError) : Exit Function
        End If

        ' The update condition narrows the document references before their arrays are selected,
        ' so a partial update writes only the arrays it selects.
        objArray = objAuxDAD.SelectNodes(rDdU.DadDocRef & rpSettings.ConfigVer.UpdateCondition & "/array")
        For Each objArrayItem In objArray
            If Not SaveOneArrayFile(objArrayItem) Then
                Exit Function
            End If
        Next
        frmMain.WizardChangeLastItem(rpLang("CDatInstall", 2, 1))

        'Change the version.xcf application version is created on the server
        If rpSettings.ConfigVer.FoldersServerMakeVerFusXcf AndAlso Not rpData.SetAppFusFile(mstrWebRoot, False) Then
            Exit Function
        End If

        ' This is always true here, because checks-only mode has already returned above.
        If Not blnChecksOnlyMode Then
            If Not (MakeActuList()) Then : Exit Function : End If

            ' The trailing backslash lets the output file names be appended directly.
            strActUpdFld = mstrWebRoot & "\" & rpSettings.System.SfShared & "\" & rpSettings.System.SfOther & "\"

            'flOutputOtherIntraSetts
            If Not rpSettings.AppSettings.SaveSeparateIntraSetts(strActUpdFld & rpSettings.System.FlOutputOtherIntraSetts) Then
                Exit Function
            End If

            'flOutputOtherLanguages
            If Not rpSettings.AppSettings.SaveSeparateLanguagesFile(strActUpdFld & rpSettings.System.FlOutputOtherLanguages) Then
                Exit Function
            End If
        End If

        frmMain.WizardChangeLastItem(rpLang("CDatInstall", 2, 13))
        Return True

    End Function

    '--- SplitMenuFile - Saves a menu file, optionally transformed and split by languages -------------------------------------------------------------
    Private Function SplitMenuFile(ByRef strSrvFolder As String, _
                                   ByRef strType As String, _
                                   Optional ByRef strRoleF As String = "", _
                                   Optional ByRef strDcName As String = "", _
                                   Optional ByVal varNumber As Integer = 0, _
                                   Optional ByRef strSpecName As String = "", _
                                   Optional ByRef blnNoneExistPossible As Boolean = False, _
                                   Optional ByRef blnDontChangeInfo As Boolean = False, _
                                   Optional ByRef strToRoleSF As String = "", _
                                   Optional blnFromLastButOne As Boolean = False, _
                                   Optional strOtherFilesTempType As String = "") As Boolean

        ' SplitMenuFile loads a menu file of strType for an optional role, document and number,
        ' and writes it into strTargDir. When strOtherFilesTempType is given, it first transforms
        ' the source with that cached template and saves each top-level output element that
        ' carries save-as. Then, if the source declares lang-codes, it writes one default file
        ' plus one file per language code; otherwise it saves the source unchanged. A missing
        ' source returns True only when blnNoneExistPossible is set.
        Dim objNdList As IXMLDOMNodeList
        Dim objList As IXMLDOMElement
        Dim objToTransform As MSXML2.DOMDocument60
        Dim objSrcDat As New CdatXML
        Dim objToSave As New CdatXML
        ' Example: folder W, role R0000002 and document inv give W\R0000002\inv; empty parts are
        ' left out.
        Dim strTargDir As String = strSrvFolder & IIf(strRoleF <> "", "\" & strRoleF, "") & IIf(strDcName <> "", "\" & strDcName, "")
        Dim strLangCodes As String
        Dim arrXsl() As String
        Dim strXslItem As String
        Dim lonLast As Long
        Dim blnSaveOk As Boolean

        'Load menu file
        With objSrcDat
            If Not .Load(strType, strRoleF, strDcName, varNumber, strSpecName, True, blnFromLastButOne) Then
                If blnNoneExistPossible Then
                    Return True
                Else
                    mobjError.AdoptContent(objSrcDat.RpError) : Return False
                End If
            End If
        End With

        If strOtherFilesTempType <> "" Then
            If Not mobjTempDat Is Nothing Then
                ' The cache holds one template at a time, and asking for a different type drops
                ' it.
                If mobjTempDat.TypeStr <> strOtherFilesTempType Then
                    mobjTempDat = Nothing
                End If
            End If
            If mobjTempDat Is Nothing Then
                mobjTempDat = New CdatXML
                With mobjTempDat
                    ' After loading, the template's defaultLang parameter is set to the customer
                    ' default language as a quoted string literal such as 'en'. The cached
                    ' template keeps that setting.
                    If Not .Load(strOtherFilesTempType) Then
                        mobjError.AdoptContent(mobjTempDat.RpError) : Return False
                    End If
                End With

                'Default language of the template
                Call rpU.SetChildNdAttr(mobjTempDat.DocumentElement, "*[@name='defaultLang']", "select", "'" & rpSettings.AppSettings.BasicCustomerDefaultLang & "'", True)
            End If

            objToTransform = New MSXML2.DOMDocument60
            objToTransform.setProperty("SelectionLanguage", "XPath")
            objToTransform.async = False
            ' Any transform exception becomes a generic error 001 that names the template type,
            ' and the method returns False.
            Try
                TransformDomToObject(objSrcDat.DOM, mobjTempDat.DOM, objToTransform)
            Catch ex As Exception
                mobjError.AdoptContent(bdGenerateError001("Menu transform error by temp type '" & strOtherFilesTempType & "'.")) : Return False
            End Try
            ' Only top-level children with a non-empty save-as attribute are saved. The attribute
            ' is removed first, so it does not appear in the written file.
            objNdList = objToTransform.selectNodes("/*/*[@save-as[.!='']]")

            For Each objList In objNdList
                strXslItem = objList.getAttribute("save-as")
                objList.removeAttribute("save-as")
                ' Each element is saved in the target folder under its save-as value, so x.xsl
                ' gives strTargDir\x.xsl. These saves do not affect the returned result.
                Call objToSave.SetContent(objList, strType, strRoleF, strDcName, varNumber, strSpecName, False)
                Call objToSave.SaveAs(strTargDir & "\" & strXslItem)
            Next
        End If

        strLangCodes = rpU.GetAttribute(objSrcDat.DOM.documentElement, "lang-codes")

        If strLangCodes <> "" Then
            ' lang-codes has the form (a)(b)(c). The text between the first ( and the last ) is
            ' a)(b)(c, and splitting it on )( gives a, b and c.
            arrXsl = Split(rpU.SubstrBeforeLast(rpU.SubstrAfter(strLangCodes, "("), ")"), ")(")
            If mobjDatMenuLngSplit Is Nothing Then
                mobjDatMenuLngSplit = New CdatXML
                If Not mobjDatMenuLngSplit.Load("syst-mn-split-temp") Then
                    mobjError.AdoptContent(mobjDatMenuLngSplit.RpError) : Return False
                End If
            End If

            objToTransform = New MSXML2.DOMDocument60
            objToTransform.async = False
            objToTransform.setProperty("SelectionLanguage", "XPath")
            Try
                TransformDomToObject(objSrcDat.DOM, mobjDatMenuLngSplit.DOM, objToTransform)
            Catch ex As Exception
                mobjError.AdoptContent(bdGenerateError001("Menu lang transform or load error.")) : Return False
            End Try

            'Save default menu file
            objList = objToTransform.selectSingleNode("/all-menu-files/default-file/*")
            Call objToSave.SetContent(objList, strType, strRoleF, strDcName, varNumber, strSpecName, False)
            ' The default file keeps the source file name. A failed save is recorded, but the
            ' language files are still attempted.
            blnSaveOk = objToSave.SaveAs(strTargDir & "\" & objSrcDat.FileName)
            If Not blnSaveOk Then mobjError.AdoptContent(objToSave.RpError)

            'Save language menu files
            For lonLast = 0 To UBound(arrXsl)
                ' This picks the language template whose lang-code parameter's select contains the
                ' code, and saves it as the source name without extension plus -code.xsl. For
                ' example, menu.xsl with code en gives menu-en.xsl.
                objList = objToTransform.selectSingleNode("/all-menu-files/lang-templates/*[*[@name='lang-code' and contains(@select, '" & arrXsl(lonLast) & "')]]")
                Call objToSave.SetContent(objList, strType, strRoleF, strDcName, varNumber, strSpecName, False)
                If Not objToSave.SaveAs(strTargDir & "\" & rpU.SubstrBeforeLast(objSrcDat.FileName, ".") & "-" & arrXsl(lonLast) & ".xsl") Then
                    blnSaveOk = False : mobjError.AdoptContent(objToSave.RpError)
                End If
            Next
        Else
            blnSaveOk = objSrcDat.SaveAs(strTargDir & "\" & objSrcDat.FileName)
            If Not blnSaveOk Then
                mobjError.AdoptContent(objSrcDat.RpError)
            End If
        End If

        ' The result is True only if every save in the language branch, or the single plain save,
        ' succeeded.
        Return blnSaveOk
    End Function

    '--- MakeActionFiles --------------------------------------------------------------------------------------------
    Public Function MakeActionFiles(ByRef objCmpXDS As CdatXDS) As Boolean

        Dim objNodeList As IXMLDOMNodeList
        Dim objNodeItem As IXMLDOMElement

        ' MakeActionFiles prepares the folder tree itself, then writes one action file per
        ' cba/action under the final document reference of the compiled XDS. The first failing
        ' file stops the method with False.
        If Not PrepareFolders() Then : Exit Function : End If

        With objCmpXDS
            objNodeList = .SelectNodes(rXdU.XdsFinalDocRef & "/cba/action")
            For Each objNodeItem In objNodeList
                If Not SaveOneActionFile(objNodeItem) Then Exit Function
            Next
        End With
        Return True
    End Function

    '--- CopyWsProtocols --------------------------------------------------------------------------------------------
    Function CopyWsProtocols() As Boolean
        ' CopyWsProtocols publishes web-service protocol documentation under the shared protocols
        ' folder of the web root. It copies the protocol list, then one protocol file per service
        ' of each application other than pattern, and one per schema of each application other
        ' than ___ and pattern. For an http web root it finishes with SendProposalWebDir.
        Dim objSvcNodeList As IXMLDOMNodeList
        Dim objSvcNdItem As IXMLDOMElement
        Dim objProtDoc As New CdatXML
        Dim objSrvcFile As New CdatXML
        Dim objShrdProtocol As New CdatXML

        ' If PrepareFolders has not set a web root, the configured one is used, so this method can
        ' also run on its own.
        If mstrWebRoot = "" Then
            mstrWebRoot = rpSettings.AppSettings.BasicServerFoldersWebRoot
        End If

        Dim strTypeDire, strAppJmType, strServiceX, strWebDir As String

        If mstrWebRoot = "" Then
            mobjError.AdoptContent(bdGenerateError001("Není možné registrovat služby na webovém sídle generované aplikace, protože není v aplikačních nastaveních zadána souborová cesta ke kmeni tohto sídla."))
            Exit Function
        End If

        'Read shared protocols list
        If Not objShrdProtocol.Load("prot-ws-list") Then
            Return True
        End If

        strWebDir = mstrWebRoot & "\" & rpSettings.System.SfShared & "\" & rpSettings.System.SfProtocols
        ' A folder that cannot be prepared fills mobjError but does not stop the method; the list
        ' copy below decides whether it continues.
        If Not rpU.PrepareFolder(strWebDir) Then
            With mobjError
                .ClassName = "CblvInsMaster"
                .Description = rpLang("CDatInstall", 1, 1) & strWebDir & "'."
                .Number = 500
                .ProcedureName = "PrepareFolders"
            End With
        End If

        strTypeDire = mstrWebRoot & "\" & rpSettings.System.SfShared & "\" & rpSettings.System.SfActions & "\" & rpSettings.System.SfTransforms
        If Not rpU.PrepareFolder(strTypeDire) Then
            With mobjError
                .ClassName = "CblvInsMaster"
                .Description = rpLang("CDatInstall", 1, 1) & strTypeDire & "'."
                .Number = 500
                .ProcedureName = "PrepareFolders"
            End With
        End If

        ' Copying the protocol list is the first step whose failure ends the method.
        If Not objShrdProtocol.CopyTo(strWebDir, "prot-ws-list") Then mobjError.AdoptContent(objShrdProtocol.RpError) : Exit Function

        ' This binds the pd prefix to the protocol namespace so the XPath selections below match
        ' the namespaced elements.
        objShrdProtocol.DOM.setProperty("SelectionNamespaces", "xmlns:pd='" & rpData.NsActProtD & "'")

        'Copy services documentation files of all application native schemas
        objSvcNodeList = objShrdProtocol.SelectNodes("/pd:list-of-services/pd:application[@name[.!='pattern']]/pd:service[@name]")
        For Each objSvcNdItem In objSvcNodeList
            strAppJmType = rpU.GetAttribute(objSvcNdItem.parentNode, "name")
            strServiceX = objSvcNdItem.getAttribute("name")
            ' Services of application ___ go to the transforms folder plus the service name, one
            ' subfolder per service. Services of other applications go to the protocols folder.
            If Not objSrvcFile.CopyTo(IIf(strAppJmType = "___", strTypeDire & "\" & strServiceX, strWebDir), "prot-ws-protocol", strAppJmType, "", 0, strServiceX) Then
                mobjError.AdoptContent(objSrvcFile.RpError) : Exit Function
            End If
        Next

        'Copy services documentation files of all not-native schemas
        objSvcNodeList = objShrdProtocol.SelectNodes("/pd:list-of-services/pd:application[@name[.!='___' and .!='pattern']]/pd:schema[@name]")
        For Each objSvcNdItem In objSvcNodeList
            strAppJmType = rpU.GetAttribute(objSvcNdItem.parentNode, "name")
            strServiceX = objSvcNdItem.getAttribute("name")

            ' On failure, the application and schema names are appended to the error message to
            ' identify the failing entry.
            If Not objSrvcFile.CopyTo(strWebDir, "prot-sch-protocol", strAppJmType, "", 0, strServiceX) Then
                mobjError.AdoptContent(objSrvcFile.RpError) : mobjError.Description = mobjError.Description & vbCrLf & vbCrLf & "Application: " & strAppJmType & vbCrLf & "Type: " & strServiceX : Exit Function
            End If

        Next

        ' For an http web root the result comes from sending the proposal; a local root returns
        ' True.
        If rpU.IsItHttpPath(strWebDir) Then
            CopyWsProtocols = rpU.SendProposalWebDir()

            If Not CopyWsProtocols Then
                With mobjError
                    .ClassName = "CDatInstall"
                    .Description = rpLang("CDatInstall", 3, 4) & " " & rpU.sError
                    .Number = 555
                    .ProcedureName = "CopyWsProtocols"
                End With
            End If
        Else
            CopyWsProtocols = True
        End If
    End Function

    ''' <summary>
    ''' MakeActuList writes two files into the web root's versions folder. The first is
    ''' actual-version info with the whole version code, a timestamp and one type element per
    ''' changed document type. The second is the updates list from the application settings, sorted
    ''' by an XSL taken from the replication system folder. Any failure records the error through
    ''' RpError and returns False.
    ''' </summary>
    Private Function MakeActuList() As Boolean
        Dim arrAuxTypes() As String
        Dim arrLast As Long

        Dim objUpdList As IXMLDOMNodeList

        Dim objTrSsh As New CdatXML
        Dim objListNew As New CdatXML
        Dim objNewDat As New CdatXML
        Dim objRoamLast As IXMLDOMElement

        'Load List of changed types
        arrAuxTypes = rpSettings.ConfigVer.ChangedDocTypes

        MakeActuList = False

        'Try to create actual version info file
        objRoamLast = objNewDat.InsertDocumentElement("actual-version", "")
        objRoamLast.setAttribute("code", rpSettings.ConfigVer.WholeVersCode)
        ' The time stamp uses local time with date and time joined by T and no time-zone part.
        objRoamLast.setAttribute("time-stamp", Format(Now, "yyyy-MM-ddTHH:mm:ss"))

        objRoamLast = rpU.InsertElm(objRoamLast, "updated-types")
        For arrLast = 0 To UBound(arrAuxTypes)
            rpU.InsertElm(objRoamLast, "type").text = arrAuxTypes(arrLast)
        Next

        If Not objNewDat.SaveAs(mstrWebRoot & "\" & rpSettings.System.SfVersions & "\" & rpSettings.System.FlOutputVersActuInfo) Then
            RpError.AdoptContent(objNewDat.RpError)
            Exit Function
        End If

        'Create reversed list of updates based on the Application settings list using XSL
        objNewDat = New CdatXML
        ' A fresh document replaces the one already saved above.
        objRoamLast = objNewDat.InsertDocumentElement("updates-list", "")
        objRoamLast.setAttribute("last-version-code", rpSettings.ConfigVer.WholeVersCode)
        objRoamLast.setAttribute("time-stamp", Format(Now, "yyyy-MM-ddTHH:mm:ss"))

        objUpdList = rpSettings.AppSettings.GetUpdatesList()
        For arrLast = 0 To objUpdList.length - 1
            ' Clones are appended so the nodes of the settings list are not moved out of their own
            ' document.
            objRoamLast.appendChild(objUpdList(arrLast).cloneNode(True))
        Next

        If Not objTrSsh.LoadDom(rpSettings.AppSettings.BasicReplicFoldersSystem & "\sort-updates-list.xsl") Then
            RpError.AdoptContent(objTrSsh.RpError)
            Exit Function
        End If

        ' The transform exception text is kept in the error message.
        Try
            TransformElemToObject(objNewDat.DocumentElement, objTrSsh.DOM, objListNew.DOM)
        Catch ex As Exception
            RpError.AdoptContent(bdGenerateError001("Updates list sort transform error. " & ex.Message))
            Exit Function
        End Try
        If Not objListNew.SaveAs(mstrWebRoot & "\" & rpSettings.System.SfVersions & "\" & rpSettings.System.FlOutputVersActuList) Then
            RpError.AdoptContent(objListNew.RpError)
            Exit Function
        End If
        MakeActuList = True
    End Function


    '--- SaveArrayFile ------------------------------------------------------------------------------------------
    Private Function SaveOneArrayFile(ByRef objArrayElm As IXMLDOMElement) As Boolean
        ' SaveOneArrayFile writes one array element as its own XML file. The folder is A plus the
        ' first four characters of its id under the DivDad folder, and the file name is the last
        ' two characters plus .mxl; id 123456 goes to A1234\56.mxl. The copy gets a for-doc
        ' attribute holding its parent's name. A folder or save failure returns False with error
        ' 507.
        Dim objNewXml As New DOMDocument60
        Dim strTargetFolder As String
        Dim strSaveFileName As String = Right(objArrayElm.getAttribute("id"), 2) & ".mxl"

        strTargetFolder = mstrSrvDivDadsFld & "\A" & Left(objArrayElm.getAttribute("id"), 4)

        If rpU.MyDir(strTargetFolder, FileAttribute.Directory) = "" Then
            If Not rpU.MakeFolderWay(strTargetFolder) Then : GoTo BadFldSaveArr : End If
            ' The progress text is shown only when a new A folder is created, so it appears once
            ' per id prefix.
            frmMain.WizardChangeLastItem(rpLang("CDatInstall", 2, 7) & Left(objArrayElm.getAttribute("id"), 4) & "..")
        End If
        ' The xml declaration is appended before the element so the saved file starts with it.
        objNewXml.appendChild(objNewXml.createProcessingInstruction("xml", "version=""1.0"" encoding=""utf-8"""))
        rpU.SetAttribute(objNewXml.appendChild(objArrayElm.cloneNode(True)), "for-doc", rpU.GetAttribute(objArrayElm.parentNode, "name"))
        ' SaveDOM returns an empty string on success and other text on failure.
        If rpU.SaveDOM(objNewXml, strTargetFolder & "\" & strSaveFileName) <> "" Then
            GoTo BadFldSaveArr
        Else
            Return True
        End If

BadFldSaveArr:
        With mobjError
            .ClassName = "CblvInsMaster"
            .Description = rpLang("CDatInstall", 2, 8, 1) & strTargetFolder & "\" & strSaveFileName & rpLang("CDatInstall", 2, 8, 2)
            .Number = 507
            .ProcedureName = "SaveOneArrayFile"
        End With
    End Function

    ''' <summary>
    ''' SaveOneActionFile saves a cloned action element as its name plus the actions suffix under
    ''' the shared actions folder. It goes into _independent when its public attribute converts to
    ''' true, and otherwise into a folder named after the application. The result of folder creation
    ''' is not checked; only the save result decides.
    ''' </summary>
    Private Function SaveOneActionFile(ByRef objActionElm As IXMLDOMElement) As Boolean
        Dim objNewXml As New MSXML2.DOMDocument60
        ' The application name is read from the name child of the action's grandparent.
        Dim strAppName As String = objActionElm.selectSingleNode("../../name").text
        Dim strActionName As String = objActionElm.getAttribute("name")
        Dim blnDoPublic As Boolean
        Dim strTargetFolder As String
        Dim strSaveCode As String
        blnDoPublic = rpU.ConvertToBoolean(rpU.GetAttribute(objActionElm, "public"))

        objNewXml.createProcessingInstruction("xml", "version=""1.0"" encoding=""utf-8""")
        objNewXml.appendChild(objActionElm.cloneNode(True))

        'Ulozit soubor do adresare
        If mstrSrvShrdActFld = "" Then
            'Temporary for not opened Server
            mstrSrvShrdActFld = " x "
        End If
        strTargetFolder = mstrSrvShrdActFld & "\" & IIf(blnDoPublic, "_independent", strAppName)

        Call rpU.MakeFolderWay(strTargetFolder)
        strSaveCode = rpU.SaveDOM(objNewXml, strTargetFolder & "\" & strActionName & "." & rpSettings.System.FlOutputOtherActionsSuffix)
        If strSaveCode <> "" Then
            mobjError.AdoptContent(bdGenerateError006(rpLang("CDatInstall", 2, 9) & strTargetFolder & "\" & strActionName & "." & rpSettings.System.FlOutputOtherActionsSuffix & "'."))
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' SaveOneChecksFile gathers copies of each cba/check of one document definition under a new
    ''' checks root that carries doc-name. It saves the result as the type name plus the checks
    ''' suffix in the checks folder. A definition without checks still gets a file with an empty
    ''' root.
    ''' </summary>
    Private Function SaveOneChecksFile(ByRef objDocDefElm As IXMLDOMElement) As Boolean

        Dim objNewXml As New MSXML2.DOMDocument60
        Dim objNewChecks As IXMLDOMElement
        Dim objCheckNds As IXMLDOMNodeList
        Dim grxCheckNd As IXMLDOMElement
        Dim strTypeName As String = objDocDefElm.selectSingleNode("name").text

        Dim strSaveCode As String

        objNewXml.createProcessingInstruction("xml", "version=""1.0"" encoding=""utf-8""")
        objNewChecks = objNewXml.appendChild(objNewXml.createElement("checks"))
        objNewXml.documentElement.setAttribute("doc-name", strTypeName)

        objCheckNds = objDocDefElm.selectNodes("cba/check")
        For Each grxCheckNd In objCheckNds
            objNewChecks.appendChild(grxCheckNd.cloneNode(True))
        Next

        ' For example, type T and suffix S give ChecksFolder\T.S.
        strSaveCode = rpU.SaveDOM(objNewXml, mstrSrvChecksFld & "\" & strTypeName & "." & rpSettings.System.FlOutputOtherCheckSuffix)
        If strSaveCode <> "" Then
            mobjError.AdoptContent(bdGenerateError006(rpLang("CDatInstall", 2, 10) & strTypeName & ": '" & mstrSrvChecksFld & "\" & strTypeName & "." & rpSettings.System.FlOutputOtherCheckSuffix & "'."))
        Else
            Return True
        End If
    End Function

    '--- RemoveRoleFilesFromReplicWork ----------------------------------------------------------------------------------
    Public Sub RemoveRoleFilesFromReplicWork()
        'Copies role files into the replication working folders and removes the roles folder
        Dim arrFolders() As String
        ' For each role subfolder of the version's roles folder, this copies the DAD and history
        ' DAD into the database working folder, and the XDS, history XDS and match-docs files into
        ' the app-data folder. It also copies the application's existing-roles file, then deletes
        ' the roles folder. strFolder is updated before each step so an error message names where
        ' it happened.
        Dim strRoles, strWrkFld, strToFld, fromXDS, strFolder, strFromFld As String
        Dim strFromXDS As String = ""
        Dim objObjects As Object
        Dim lngFld As Short

        ' Any runtime error, including a failed FileCopy, jumps to BadWrkCopy, which only fills
        ' mobjError.
        On Error GoTo BadWrkCopy

        strWrkFld = rpSettings.ConfigVer.FoldersVersion & "\" & rpSettings.System.SfDatabase
        strFolder = rpLang("CDatInstall", 2, 11) & strWrkFld
        If Not rpU.MakeFolderWay(strWrkFld, True) Then GoTo BadWrkCopy

        strToFld = rpSettings.ConfigVer.FoldersVersion & "\" & rpSettings.System.SfAppData
        strFolder = rpLang("CDatInstall", 3, 1) & strToFld
        If Not rpU.MakeFolderWay(strToFld, True) Then GoTo BadWrkCopy

        strFromFld = rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System.SfAppData
        strFolder = rpLang("CDatInstall", 3, 2)

        strRoles = rpSettings.ConfigVer.FoldersVersion & "\" & rpSettings.System.SfRoles
        arrFolders = rpU.GetSubfolderList(strRoles)

        ' The loop starts at 1, so index 0 of the subfolder list is not processed as a role.
        For lngFld = 1 To UBound(arrFolders)
            strFromXDS = "" : strFolder = rpLang("CDatInstall", 3, 3) & CStr(lngFld) & "."
            'Original role files
            If Not rpU.MakeFolderWay(strWrkFld & "\" & arrFolders(lngFld), True) Then GoTo BadWrkCopy
            If Not rpU.MakeFolderWay(strToFld & "\" & arrFolders(lngFld), True) Then GoTo BadWrkCopy

            'the role .dad files
            fromXDS = Dir(strRoles & "\" & arrFolders(lngFld) & "\" & rpSettings.System.FlOutputRolesDAD, FileAttribute.Normal)
            ' Dir returns the matching file name or an empty string, and only found files are
            ' copied. strFromXDS keeps the last target path for the error message.
            strFromXDS = strWrkFld & "\" & arrFolders(lngFld) & "\" & fromXDS
            If fromXDS <> "" Then
                FileCopy(strRoles & "\" & arrFolders(lngFld) & "\" & fromXDS, strFromXDS)
            End If
            'the role historical .dad files
            fromXDS = Dir(strRoles & "\" & arrFolders(lngFld) & "\" & rpSettings.System.FlOutputRolesHistDAD, FileAttribute.Normal)
            strFromXDS = strWrkFld & "\" & arrFolders(lngFld) & "\" & fromXDS
            If fromXDS <> "" Then
                FileCopy(strRoles & "\" & arrFolders(lngFld) & "\" & fromXDS, strFromXDS)
            End If

            'the role .xds files
            Application.DoEvents()
            fromXDS = Dir(strRoles & "\" & arrFolders(lngFld) & "\" & rpSettings.System.FlOutputRolesXDS, FileAttribute.Normal)
            strFromXDS = strToFld & "\" & arrFolders(lngFld) & "\" & fromXDS
            If fromXDS <> "" Then
                FileCopy(strRoles & "\" & arrFolders(lngFld) & "\" & fromXDS, strFromXDS)
            End If
            'the role historical xds files
            fromXDS = Dir(strRoles & "\" & arrFolders(lngFld) & "\" & rpSettings.System.FlOutputRolesHistXDS, FileAttribute.Normal)
            strFromXDS = strToFld & "\" & arrFolders(lngFld) & "\" & fromXDS
            If fromXDS <> "" Then
                FileCopy(strRoles & "\" & arrFolders(lngFld) & "\" & fromXDS, strFromXDS)
            End If

            'the role web document section
            Application.DoEvents()
            fromXDS = Dir(strRoles & "\" & arrFolders(lngFld) & "\" & rpSettings.System.FlOutputRolesMatchDocs, FileAttribute.Normal)
            strFromXDS = strToFld & "\" & arrFolders(lngFld) & "\" & fromXDS
            If fromXDS <> "" Then
                FileCopy(strRoles & "\" & arrFolders(lngFld) & "\" & fromXDS, strFromXDS)
            End If
            'Now the application layer
            fromXDS = Dir(strFromFld & "\" & rpSettings.System.FlSystemExistRoles, FileAttribute.Normal)
            ' The existing-roles file does not depend on the role, yet it is copied on every pass
            ' of the loop.
            If fromXDS <> "" Then
                FileCopy(strFromFld & "\" & fromXDS, strToFld & "\" & fromXDS)
            End If
        Next lngFld

        'Remove roles folder
        Call Dir(rpSettings.ConfigVer.FoldersVersion, FileAttribute.Normal)
        ' After all roles were copied, the roles folder is removed through a late-bound
        ' Scripting.FileSystemObject.
        objObjects = CreateObject("Scripting.FileSystemObject")
        On Error Resume Next            'To bypass error due to the fact that the target folder already does not exist
        Call objObjects.DeleteFolder(strRoles)
        On Error GoTo 0

        Exit Sub

BadWrkCopy:
        With mobjError
            .ClassName = "CDatInstall"
            .Description = strFolder & strFromXDS & vbCrLf & Err.Description
            .Number = 10
            .ProcedureName = "RemoveRoleFilesFromReplicWork"
        End With

    End Sub

    '--- ReCopyFiles ------------------------------------------------------------------------------------------------
    Function ReCopyFiles() As Short
        ' Pokud najde soubory k pretransferovani, vrati pocet odmitnutych souboru
        Dim objCSVFile As New CDatCSV
        ' ReCopyFiles retries the copies listed in the development copy-error protocol, a
        ' |-delimited file that gives the source in item 2 and the target in item 4. Lines with
        ' four or fewer items are ignored. Lines that still fail are written to a new protocol
        ' that replaces the old file, and their count is returned. A protocol that does not load
        ' returns 0.
        Dim objCSVProb As New CDatCSV
        Dim intLast As Integer

        objCSVFile.Delimiter = "|"
        ReCopyFiles = 0

        If Not (objCSVFile.Load(rpSettings.ConfigVer.FoldersDevelopment & "\" & rpSettings.System.FlDevlCopyErrProt, True)) Then Exit Function

        For intLast = 0 To objCSVFile.LinesCount - 1
            objCSVFile.ActualLineIndex = intLast
            If objCSVFile.ItemsCount > 4 Then
                If Not rpU.CopyFile((objCSVFile.GetLineItem(2)), (objCSVFile.GetLineItem(4)), False) Then
                    objCSVProb.AddLine()
                    objCSVProb.SetLineString((objCSVFile.Lines(intLast)))
                    ReCopyFiles += 1
                End If
            End If
        Next intLast

        objCSVProb.Save(rpSettings.ConfigVer.FoldersDevelopment & "\" & rpSettings.System.FlDevlCopyErrProt)
    End Function

    ''' <summary>
    ''' This returns the error object the methods fill. CopyFileList replaces it with a new object
    ''' on failure, so a reference taken before that points to the old one.
    ''' </summary>
    Public ReadOnly Property RpError() As CError
        Get
            Return mobjError
        End Get
    End Property

    ''' <summary>
    ''' The web root stays empty until PrepareFolders or CopyWsProtocols sets it.
    ''' </summary>
    Public ReadOnly Property WebRootFolder As String
        Get
            Return mstrWebRoot
        End Get
    End Property

    Public ReadOnly Property RequestsRootOptFolder As String
        Get
            Return mstrReqRoot
        End Get
    End Property

    ''' <summary>
    ''' CopyFileList copies the named files from one folder to another, converting each name's
    ''' separators for each side and optionally dropping its subfolders. Web sources go through the
    ''' download dialog; local ones go through CopyFile and stop at the first failure. When
    ''' strWebDir is given and anything was copied, a server login check follows.
    ''' </summary>
    Public Function CopyFileList(ByRef strFileList As String(), _
                                 ByVal strFromFolder As String, _
                                 ByVal strToFolder As String, _
                                 Optional ByVal strWebDir As String = "", _
                                 Optional ByVal strFromDelimiter As String = "\", _
                                 Optional ByVal strToDelimiter As String = "/", _
                                 Optional blnInsertOnly As Boolean = False, _
                                 Optional blnClearFromSubFolder As Boolean = False, _
                                 Optional blnClearToSubFolder As Boolean = False) As Boolean
        ' blnInsertOnly = pokud true, kopíruje se pouze na strToFolder\strFileList, existuje-li, sem nic nekopíruje
        '  Parameters:
        '    strToDelimiter - attention, as an argument used to build both target folder, and target data list

        Dim blnCopiedFromWeb As Boolean = rpU.IsItHttpPath(strFromFolder)
        Dim blnFileExist As Boolean = False
        Dim arrRemove As String() = New String() {}
        Dim arrFileToCopy As String() = New String() {}
        Dim lngOne As Long

        CopyFileList = False

        With rpU
            If Not .MakeFolderWay(strToFolder) Then
                mobjError = bdGenerateError(999, rpLang("CDatInstall", 3, 5) & " " & strToFolder, "CDatInstall", "CopyFileList", "")
                Exit Function
            End If
        End With

        ' Existence cannot be checked on an http target, so insert-only is switched off there.
        If blnInsertOnly And rpU.IsItHttpPath(strToFolder) Then blnInsertOnly = False

        For lngOne = 0 To UBound(strFileList)
            ' Check if the target file not exists function
            If blnInsertOnly Then blnFileExist = (rpU.MyDir(strToFolder & strToDelimiter & strFileList(lngOne), FileAttribute.Normal) <> "")

            ' Each entry is stored as source|target|. For example, sub/a.xml from C:\S to T with
            ' delimiters \ and / gives C:\S\sub\a.xml|T/sub/a.xml|.
            If Not blnFileExist Then
                ' Prepare a simple files array without double paths
                rpU.AddStringToArray(arrFileToCopy, strFromFolder & GetFinalFileItem(strFileList(lngOne), strFromDelimiter, blnClearFromSubFolder) & "|" & strToFolder & GetFinalFileItem(strFileList(lngOne), strToDelimiter, blnClearToSubFolder) & "|")
            End If
        Next

        If arrFileToCopy.Length > 0 Then
            If blnCopiedFromWeb Then
                frmDownloading.FileList = arrFileToCopy
                ' The remove lists are empty arrays, so the dialog is given nothing to remove.
                frmDownloading.FolderRemoveList = arrRemove
                frmDownloading.FileRemoveList = arrRemove
                If frmDownloading.AnyItemInList Then
                    frmDownloading.ShowDialog()
                    If Not frmDownloading.DownloadedAll Then : Exit Function : End If
                End If
            Else
                ' Copying files
                For lngOne = 0 To UBound(arrFileToCopy)
                    ' SubstrBetween takes the target path between the two | marks of the entry.
                    If Not rpU.CopyFile(rpU.SubstrBefore(arrFileToCopy(lngOne), "|"), rpU.SubstrBetween(arrFileToCopy(lngOne), "|"), False) Then
                        mobjError = bdGenerateError(999, rpLang("CDatInstall", 3, 6) & arrFileToCopy(lngOne), "CDatInstall", "CopyFileList", "") : Exit Function
                    End If
                Next
            End If

            If strWebDir <> "" Then
                If Not rpU.CheckServerLogin(False, "", strWebDir, "", False) Then
                    mobjError = bdGenerateError(999, (rpLang("CDatInstall", 3, 7)), "CDatInstall", "CopyFileList", "") : Exit Function
                End If
            End If
        End If

        CopyFileList = True 'Vse bez chyby
    End Function

    ''' <summary>
    ''' GetFinalFileItem converts a list item to one separator and prefixes it. The other separator
    ''' is replaced, only the part after the last separator is kept when subfolders are removed, and
    ''' the result starts with the separator. For example, a/b\c.xml with \ gives \a\b\c.xml, or
    ''' \c.xml when subfolders are removed.
    ''' </summary>
    Private Function GetFinalFileItem(ByRef strItem As String, _
                                      ByVal strDelim As String, _
                                      Optional blnRemoveSubfolder As Boolean = False) As String

        Dim strReplacingDelim As String = IIf(strDelim = "\", "/", "\")
        GetFinalFileItem = Replace(strItem, strReplacingDelim, strDelim)

        If blnRemoveSubfolder Then
            GetFinalFileItem = rpU.SubstrAfterLast(strDelim & GetFinalFileItem, strDelim)
        End If

        GetFinalFileItem = strDelim & GetFinalFileItem

    End Function

    ''' <summary>
    ''' The web root starts as an empty string, so WebRootFolder and the fallback test in
    ''' CopyWsProtocols see "" before any preparation.
    ''' </summary>
    Sub New()
        MyBase.New()
        mstrWebRoot = ""
    End Sub


End Class
