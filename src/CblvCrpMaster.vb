' Generates the per-role output of a wizard run: it checks the configured creation status, loads
' templates and the role list, then builds, for each role in turn, its XDS and DAD files (a
' version copy and a "-hist" copy), its match-document list, its application mapping file and its
' templates, menus, lists and forms. StartDoing calls CreatingPages, which calls the private
' helpers in a fixed order. Helpers report failure by filling the shared mobjError, and callers
' check it after each step, usually also setting mobjRoles to Nothing to end the run. Across roles
' the class keeps the growing match list in mobjAllRlsDocsMatch, the version and history sources
' (loaded once and reused) and the blnAnyDbChange flag, which decides CreationSkipDadUpdate.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports MSXML2
Imports VB = Microsoft.VisualBasic
''' <summary>
''' Implements _CMainCLASS, where StartDoing is the entry point and RpError carries the outcome;
''' ShowDetails has an empty body and Parameters ignores any value it is given.
''' </summary>
Friend Class CblvCrpMaster
    Implements _CMainCLASS

    ''' <summary>
    ''' XSL that turns a role's XDS into its role-match-docs list. Its actualVersion and
    ''' lightUpgrade variables are rewritten once per run in PrepareRolesCreation, and updatingRole
    ''' is rewritten for each role, all in memory only.
    ''' </summary>
    Private mobjMatchXslDom As DOMDocument60
    Private mobjAplications As CblvCrpApplications
    Private mobjDatMenuLngSplit As CdatXML
    ''' <summary>
    ''' Holds one cloned role-match element per processed role, appended and saved after each role,
    ''' so a later role can be compared with documents of the roles before it.
    ''' </summary>
    Private mobjAllRlsDocsMatch As CdatXML
    Private mobjDatWrkTbBdXsl As CdatXML
    Private mobjDocInfoXsl As CdatXML
    Private mobjOwnColTDat As CdatXML
    Private mobjInputTDat As CdatXML
    Private mobjPrintTDat As CdatXML
    Private mobjMappsTDat As CdatXML
    Private mlngFormLineWidth As Long
    Private mlngFormWidthSett As Long
    Private mobjDatURD As CdatXML
    ''' <summary>
    ''' mobjCmpXDS and mobjHstXDS (and mobjVerDAD and mobjHstDAD below) are the version and history
    ''' sources for update-only merges; GetToUpdateXds and GetToUpdateDad load each on first use and
    ''' reuse it for every later role.
    ''' </summary>
    Private mobjCmpXDS As CdatXDS
    Private mobjHstXDS As CdatXDS
    Private mobjVerDAD As CdatDAD
    Private mobjHstDAD As CdatDAD
    Private mobjDatDAD As CdatDAD
    ''' <summary>
    ''' Backs DadCmpDom, loaded lazily from the "version" DAD on first access.
    ''' </summary>
    Private mobjCmpDAD As CdatDAD
    Private mobjRoles As CblvCrpRoles
    Private mobjError As CError
    ''' <summary>
    ''' Attribute names compared one by one in CheckDbChangeInDadOfARole; a difference in any of
    ''' these 13 on a field counts as a database change.
    ''' </summary>
    Private mstrFldAtts As String()


    Public Sub New()
        ' Publishes this instance through the global rpCreatingPgs before any helper object is
        ' built.
        rpCreatingPgs = Me
        mobjMatchXslDom = New DOMDocument60
        mobjAplications = New CblvCrpApplications
        mobjDatMenuLngSplit = Nothing
        mobjAllRlsDocsMatch = New CdatXML
        mobjDatWrkTbBdXsl = New CdatXML
        mobjDocInfoXsl = New CdatXML
        mobjOwnColTDat = New CdatXML
        mobjInputTDat = New CdatXML
        mobjPrintTDat = New CdatXML
        mobjMappsTDat = New CdatXML
        mobjDatURD = New CdatXML
        mobjCmpXDS = New CdatXDS
        mobjHstXDS = New CdatXDS
        mobjVerDAD = New CdatDAD
        mobjHstDAD = New CdatDAD
        mobjDatDAD = New CdatDAD
        mobjCmpDAD = New CdatDAD
        mobjError = New CError
        mstrFldAtts = {"xds-id", "join", "xjoin", "d-type", "default", "unique", "required", _
                       "index", "x-source", "gappy", "nullable", "mapp-to", "mapp-to-user"}
    End Sub


    ''' <summary>
    ''' Main sequence for the run. Each step reports through mobjError, and the method returns at
    ''' the first error without reaching TerminateRolesPagesCreation, so the status is marked done
    ''' only when every role and the application files succeed.
    ''' </summary>
    Public Sub CreatingPages()

        Dim intRleCnt As Integer
        Dim objAProtocol As CDatTxtProtocol
        Dim objRole As CblvCrpSingleRole
        Dim blnAnyDbChange As Boolean

        objAProtocol = New CDatTxtProtocol
        blnAnyDbChange = False

        ' The protocol flag always mirrors the configuration, but a destination file is set only
        ' when protocolling is on; the protocol object is handed to the form in both cases.
        rpFrmLdr.Wizard.FormDoing.DoProtocol = rpSettings.ConfigVer.CreationDoProtocol
        If rpSettings.ConfigVer.CreationDoProtocol Then _
            objAProtocol.Destination = rpSettings.ConfigVer.FoldersDevelopment & "\" & _
                                       rpSettings.System_Renamed.FlDevlProtocol
        rpFrmLdr.Wizard.FormDoing.ProtocolObj = objAProtocol

        ' StatusCorrect fills mobjError itself, so nothing more is reported here.
        If Not StatusCorrect() Then Exit Sub

        ' Moves the creation status to "3" before any file is touched; TerminateRolesPagesCreation
        ' later sets "4" on success.
        rpSettings.PrepareCreateStatus("3")
        rpFrmLdr.Wizard.AllowInterupt()

        ' Marks the shared DAD wrapper, exposed through the DAD property, as not loaded at the
        ' start of each run.
        mobjDatDAD.SetUnloaded()

        If Not rpU.LangDynLoad() Then
            mobjError.AdoptContent(bdGenerateError001(rpLang("CblvCmpMaster", 5, 3)))
            Exit Sub
        End If

        ' In update-only mode the last configuration is loaded first; on failure its error is
        ' adopted and a localized prefix is put before the description.
        If rpSettings.ConfigVer.CreationUpdateOnly Then
            If Not rpSettings.ConfigVerLbo.Load("", "", True) Then
                mobjError.AdoptContent(rpSettings.ConfigVerLbo.RpError)
                mobjError.Description = rpLang("CblvCmpMaster", 1, 2) & mobjError.Description
                Exit Sub
            End If
        End If

        ' The three template sets are loaded here and exposed through OwnColTemps, OwnInputTemps
        ' and OwnPrintTemps for the role builders.
        If Not mobjOwnColTDat.Load("temps-custom-cols", "", "") Then
            mobjError.AdoptContent(mobjOwnColTDat.RpError)
            Exit Sub
        End If
        If Not mobjInputTDat.Load("temps-custom-inputs", "", "") Then
            mobjError.AdoptContent(mobjInputTDat.RpError)
            Exit Sub
        End If
        If Not mobjPrintTDat.Load("temps-custom-sgm-prints", "", "") Then
            mobjError.AdoptContent(mobjPrintTDat.RpError)
            Exit Sub
        End If

        ' The role list is built from three configuration switches; a nonzero RpError.Number, not
        ' a return value, signals failure.
        mobjRoles = New CblvCrpRoles
        mobjRoles.SetContent(rpSettings.ConfigVer.CreationForR01Only, rpSettings.ConfigVer.CreationForRoleNum, _
                             rpSettings.ConfigVer.CreationUpdateOnly)
        If mobjRoles.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjRoles.RpError)
            mobjRoles = Nothing
            Exit Sub
        End If
        frmMain.WizardAddDoneItem(rpLang("CblvCrpMaster", 1, 1))

        ' CreateRoleFolder has no return value, so success is judged by mobjError.Number right
        ' after it.
        CreateRoleFolder()

        If mobjError.Number <> 0 Then
            mobjRoles = Nothing
            Exit Sub
        End If

        frmMain.WizardAddDoneItem(rpLang("CblvCrpMaster", 1, 2))
        ' Reset before the role loop; it can only become True again after the loop, when
        ' update-only mode found no database change.
        rpSettings.ConfigVer.CreationSkipDadUpdate = False

        ' PrepareRolesCreation signals failure by clearing mobjRoles, which is why the test below
        ' checks for Nothing rather than the error number.
        PrepareRolesCreation()

        If mobjRoles Is Nothing Then
            Exit Sub
        End If

        ' Roles are handled in list order. blnAnyDbChange is passed ByRef, so once any role sets
        ' it to True it stays True for the remaining roles.
        For intRleCnt = 0 To mobjRoles.Length - 1
            objRole = mobjRoles.Item(intRleCnt)
            CreateXDSAndDADForSingleRole(objRole, blnAnyDbChange)

            If mobjError.Number <> 0 Then
                mobjRoles = Nothing
                Exit Sub
            End If

            ' Two placeholder progress lines are added and then overwritten through
            ' WizardChangeLastButOneItem and WizardChangeLastItem, once the stage either runs or
            ' is skipped.
            frmMain.WizardAddDoneItem(" - ")
            frmMain.WizardAddDoneItem(" - ")
            ' Not binds tighter than And, so the stage runs when the role's files are not yet
            ' created and the role has version changes; a role with FilesCreated set skips all
            ' four stages.
            If Not objRole.FilesCreated And objRole.AnyVersionChanges Then
                frmMain.WizardChangeLastButOneItem(rpLang("CblvCrpMaster", 1, 3) & objRole.Id)
                objRole.CreateDocumentTemplates()
                If objRole.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objRole.RpError)
                    mobjRoles = Nothing
                    Exit Sub
                End If
            End If
            frmMain.WizardChangeLastButOneItem(rpLang("CblvCrpMaster", 1, 4))
            frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 1, 5))

            frmMain.WizardAddDoneItem(" - ")
            frmMain.WizardAddDoneItem(" - ")
            If Not objRole.FilesCreated And objRole.AnyVersionChanges Then
                frmMain.WizardChangeLastButOneItem(rpLang("CblvCrpMaster", 1, 6) & objRole.Id)
                objRole.CreateRoleTblSgmStrMenus()
                If objRole.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objRole.RpError)
                    mobjRoles = Nothing
                    Exit Sub
                End If
            End If
            frmMain.WizardChangeLastButOneItem(rpLang("CblvCrpMaster", 1, 7))
            frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 1, 8) & objRole.Id)

            ' This stage uses a single placeholder line, so only WizardChangeLastItem is used.
            frmMain.WizardAddDoneItem(" - ")
            If Not objRole.FilesCreated And objRole.AnyVersionChanges Then
                frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 1, 11) & objRole.Id)
                objRole.CreateDocListsAndTables()
                If objRole.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objRole.RpError)
                    mobjRoles = Nothing
                    Exit Sub
                End If
            End If
            frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 2, 1) & objRole.Id)

            frmMain.WizardAddDoneItem(" - ")
            frmMain.WizardAddDoneItem(" - ")
            If Not objRole.FilesCreated And objRole.AnyVersionChanges Then
                frmMain.WizardChangeLastButOneItem(rpLang("CblvCrpMaster", 2, 2) & objRole.Id)
                ' Both calls run before the error check, so an error from CreateRoleIntfTems is
                ' seen only after CreateRoleForms has also run.
                objRole.CreateRoleIntfTems()
                objRole.CreateRoleForms()
                If objRole.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objRole.RpError)
                    mobjRoles = Nothing
                    Exit Sub
                End If
                ' FilesCreated is set only after the last stage succeeds, which keeps the guards
                ' above true for every stage of this role; FilesCopied is reset to False.
                objRole.FilesCreated = True
                objRole.FilesCopied = False
            End If
            frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 2, 3) & objRole.Id)
            frmMain.WizardAddDoneItem(" ------------------------------------------------------------ ")

            ' The XDS built in CreateXDSAndDADForSingleRole is saved only when the role had
            ' version changes; unchanged roles had their XDS copied there instead.
            If objRole.AnyVersionChanges Then
                If Not objRole.SaveXds() Then
                    mobjError.AdoptContent(objRole.RpError)
                    Exit Sub
                End If
            End If

            ' Drops the role's XDS DOM reference and asks the role list to clear its entry once
            ' the role is finished.
            objRole.XDSDocument = Nothing
            mobjRoles.ClearRoleObject(intRleCnt)

        Next intRleCnt

        ' Example: update-only mode and no role reporting a DB change gives CreationSkipDadUpdate
        ' = True; a full run, or any change, leaves it False.
        If rpSettings.ConfigVer.CreationUpdateOnly And Not blnAnyDbChange Then rpSettings.ConfigVer.CreationSkipDadUpdate = True

        frmMain.WizardAddDoneItem(" - ")

        frmMain.WizardAddDoneItem(" - ")

        If Not mobjAplications.MakeApplicationFiles Then
            mobjError.AdoptContent(mobjAplications.RpError)
            mobjRoles = Nothing
            Exit Sub
        End If

        frmMain.WizardChangeLastButOneItem(rpLang("CblvCrpMaster", 1, 9))
        frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 1, 10))

        TerminateRolesPagesCreation()

    End Sub

    ''' <summary>
    ''' Ensures the "syst-user-drd-list" document exists; when it cannot be loaded, it is created
    ''' with one "author" select list (size 8) holding a single option with value "1" and content
    ''' "Administrator", then saved. An existing document is left untouched.
    ''' </summary>
    Private Sub CheckDrdAuthor()

        Dim objSUsrDrd As New CdatXML
        Dim objElmL As MSXML2.IXMLDOMElement
        Dim objElmO As MSXML2.IXMLDOMElement
        With objSUsrDrd
            If .Load("syst-user-drd-list", "", "") = False Then
                .SetAsNew("syst-user-drd-list")
                .InsertDocumentElement("dropdown-lists")
                objElmL = .AppendNewElement("select")
                objElmL.setAttribute("name", "author")
                objElmL.setAttribute("size", "8")
                objElmO = objElmL.appendChild(.CreateElement("option"))
                objElmO.setAttribute("value", "1")
                objElmO.setAttribute("content", "Administrator")
                .Save("", "", "")

            End If
        End With

    End Sub

    ''' <summary>
    ''' Status gate. Examples: "1" gives error 508; "2" gives error 509 when the user inputs are
    ''' flagged as new and passes otherwise; "3" or higher passes. CShort fails with an exception on
    ''' a non-numeric status string.
    ''' </summary>
    Private Function StatusCorrect() As Boolean

        If CShort(rpSettings.ConfigVer.CreationStatus) < 2 Then
            With mobjError
                .ClassName = "CblvUsaMaster"
                .Description = rpLang("CblvCrpMaster", 2, 5)
                .Number = 508
                .ProcedureName = "StatusCorrect"
            End With
            Return False
        ElseIf rpSettings.ConfigVer.CreationStatus = "2" Then
            If rpSettings.ConfigVer.CreationInputsUsersAreNew Then
                With mobjError
                    .ClassName = "CblvUsaMaster"
                    .Description = rpLang("CblvCrpMaster", 2, 6)
                    .Number = 509
                    .ProcedureName = "StatusCorrect"
                End With
                Return False
            Else
                Return True
            End If

        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Only a status that converts to exactly 5 passes; any other value fills mobjError with 508.
    ''' </summary>
    Private Function StatusCorrectForCreatingAdds() As Boolean

        If CShort(rpSettings.ConfigVer.CreationStatus) <> 5 Then
            With mobjError
                .ClassName = "CblvUsaMaster"
                .Description = rpLang("CblvCrpMaster", 2, 7)
                .Number = 508
                .ProcedureName = "StatusCorrectForCreatingAdds"
            End With
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Creates the folder of each role under the version folder's roles subfolder, setting
    ''' FolderCreated only for folders that did not yet exist. It stops at the first folder that
    ''' cannot be made, or when the user asks the wizard to stop.
    ''' </summary>
    Private Sub CreateRoleFolder()

        Dim objRole As CblvCrpSingleRole
        Dim strRoleId As String
        Dim strFolder As String
        Dim intRleCnt As Integer

        For intRleCnt = 0 To mobjRoles.Length - 1
            objRole = mobjRoles.Item(intRleCnt)
            ' Pads the id to seven characters with a leading "R". Example: Id "12" gives "0000000"
            ' & "12" = "000000012", whose last 7 characters give "R0000012"; ids longer than seven
            ' keep only their last seven characters.
            strRoleId = "R" & Right("0000000" & objRole.Id, 7)
            strFolder = rpSettings.ConfigVer.FoldersVersion & "\" & rpSettings.System_Renamed.SfRoles &
                        "\" & strRoleId
            ' MyDir returning an empty string is taken as "folder missing".
            If rpU.MyDir(strFolder, FileAttribute.Directory) = "" Then
                If Not rpU.MakeFolderWay(strFolder, False, False) Then GoTo MKFLD_FAIL
                objRole.FolderCreated = True
            End If

            ' Lets the form process messages so the stop button can set WizardStopEvent between
            ' roles.
            System.Windows.Forms.Application.DoEvents()
            If rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(bdGenerateError007())
                Exit Sub
            End If

        Next intRleCnt

        ' Keeps the normal path out of the error block below.
        Exit Sub

' objRole and strRoleId still hold the role whose folder failed, so the message names both the id
' and the folder name.
MKFLD_FAIL:
        With mobjError
            .ClassName = "CblvCrpMaster"
            .Description = rpLang("CblvCrpMaster", 2, 8, 1) & objRole.Id &
                           rpLang("CblvCrpMaster", 2, 8, 2) & strRoleId &
                           rpLang("CblvCrpMaster", 2, 8, 3)
            .Number = 403
            .ProcedureName = "CreateRoleFolder"
        End With

    End Sub

    ''' <summary>
    ''' Prepares the state shared by all roles: an empty match list with root "match-docs", the
    ''' match XSL with its version variables filled in, and the work-table-body XSL. Failure is
    ''' signalled only by setting mobjRoles to Nothing, with mobjError filled.
    ''' </summary>
    Private Sub PrepareRolesCreation()

        mobjAllRlsDocsMatch.SetAsNew("devl-match-docs")

        mobjAllRlsDocsMatch.InsertDocumentElement("match-docs")

        If Not mobjMatchXslDom.load(rpSettings.AppSettings.BasicReplicFoldersSystem & "\" &
                                    rpSettings.System_Renamed.FlSystemRoleMatchDocsXsl) Then
            mobjError.AdoptContent(bdGenerateError001(rpLang("CblvCrpMaster", 3, 4)))
            mobjRoles = Nothing
            Exit Sub
        End If

        ' The version code is wrapped in single quotes so XSLT reads the select as a string
        ' literal; for code 3.2 the attribute becomes '3.2'.
        rpU.SetChildNdAttr(mobjMatchXslDom.documentElement, "*[local-name()='variable' and @name='actualVersion']", _
                           "select", "'" & rpSettings.ConfigVer.WholeVersCode & "'")
        ' The flag becomes the XPath expression true() or false(), not a string, so the XSL sees a
        ' real boolean.
        rpU.SetChildNdAttr(mobjMatchXslDom.documentElement, "*[local-name()='variable' and @name='lightUpgrade']", _
                           "select", IIf(rpSettings.ConfigVer.CreationUpdateOnly, "true()", "false()"))
        If Not LoadWorkTableBody Then
            mobjRoles = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Builds one role's XDS and DAD and its history pair, its match-doc list and its application
    ''' mapping file. It does nothing but update progress when the role's files already exist, and
    ''' it returns at the first error, leaving mobjError filled.
    ''' </summary>
    Private Sub CreateXDSAndDADForSingleRole(ByRef objRole As CblvCrpSingleRole,
                                             ByRef blnAnyDbChange As Boolean)

        Dim objXdsSgmInDad As CblvCrpXDSSegment
        Dim objXdsSgmInSel As CblvCrpXDSSegment
        Dim objSgmSelectNds As IXMLDOMNodeList
        Dim objSgmSelectNd As MSXML2.IXMLDOMElement
        Dim objSegSelectNds As IXMLDOMNodeList
        Dim objSgmNd As MSXML2.IXMLDOMElement
        Dim objIntNds As IXMLDOMNodeList
        Dim objLboRleDad As CdatDAD = Nothing
        Dim objRoleDocListPrivate As New CdatXML
        Dim objUpdtMatchDocNds As IXMLDOMNodeList
        Dim objUpdtMatchDocNd As MSXML2.IXMLDOMElement
        Dim objLboMatchDocNd As MSXML2.IXMLDOMElement
        Dim objUpDateXds As CdatXDS


        frmMain.WizardAddDoneItem(rpLang("CblvCrpMaster", 2, 11) & objRole.Id)
        frmMain.WizardAddDoneItem(rpLang("CblvCrpMaster", 2, 10))
        If Not objRole.FilesCreated Then

            Dim objDatXdsDad As CdatDAD

            objDatXdsDad = New CdatDAD
            objUpDateXds = New CdatXDS

            Dim objRoleDxsWorkFileDad As CdatDAD
            Dim objCumXDS As CdatXDS
            Dim objInsertmentXDS As CdatXDS

            objRoleDxsWorkFileDad = New CdatDAD
            objCumXDS = New CdatXDS
            objInsertmentXDS = New CdatXDS


            objRole.CreateRoleInfoFile()
            If objRole.RpError.Number <> 0 Then
                mobjError.AdoptContent(objRole.RpError)
                Exit Sub
            End If

            ' A role is new in this version when the role list does not find it in the last
            ' version.
            objRole.NewInVersion = Not mobjRoles.WasTheRoleInLastVersion(objRole.Id)

            ' Update-only runs on a role not being rebuilt as a whole start from the role's own
            ' existing files and merge in the updated documents; otherwise the complete XDS and
            ' the version DAD are loaded fresh.
            If rpSettings.ConfigVer.CreationUpdateOnly And Not objRole.UpdatingWholeRole Then
                If Not GetToUpdateDad(objDatXdsDad, "version", objRole.RoleSubFolder, Nothing) Then Exit Sub
                If Not GetToUpdateXds(objUpDateXds, "complete", objRole.RoleSubFolder) Then Exit Sub
            Else
                objUpDateXds.Load("complete")
                If objUpDateXds.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objUpDateXds.RpError)
                    Exit Sub

                End If

                objDatXdsDad.Load("version")

                If objDatXdsDad.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objDatXdsDad.RpError)
                    Exit Sub

                End If
            End If

            ' Both documents are cleared of marks and stamped with the role id before any segment
            ' is processed.
            rXdU.ClearOnlyForMarkedNodes(objUpDateXds.DocumentElement)
            rDdU.ClearOnlyForMarkedNodes(objDatXdsDad.DocumentElement)

            objUpDateXds.DocumentElement.setAttribute("role-id", objRole.Id)
            objDatXdsDad.DocumentElement.setAttribute("role-id", objRole.Id)

            ' First pass: real documents (not views, pseudo empty or "none") that carry an
            ' admin-filter. Their admin filters are written into the DAD before the general pass
            ' below.
            objSgmSelectNds = objUpDateXds.DOM.selectNodes(rXdU.XdsFinalDocRef &
                                                           objRole.UpdateCondition & "[(not(view-of[.!='']) and not(pseudo[.!='none' and .!=''])) and admin-filter]")
            For intRleCnt As Int16 = 0 To objSgmSelectNds.length - 1
                objXdsSgmInSel = New CblvCrpXDSSegment
                objXdsSgmInSel.SetContent(objSgmSelectNds(intRleCnt))

                ' Only a False value is tested, so the first segment with
                ' adm-filter-changed="true" sets the flag and later ones are not checked.
                If Not blnAnyDbChange Then
                    If rpU.GetAttribute(objSgmSelectNds(intRleCnt), "adm-filter-changed") = "true" Then blnAnyDbChange = True
                End If

                frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 2, 12) & objXdsSgmInSel.Label)
                objXdsSgmInSel.AcurateToRole(objRole, False, objDatXdsDad, True, True)
                If Not objXdsSgmInSel.WillBeRemoved Then
                    ' DadCmpDom loads the version DAD on first use; this is the only place in this
                    ' method that reads it.
                    objXdsSgmInSel.SetDocDadAdminFilter(objRole, objDatXdsDad, DadCmpDom)
                    If objXdsSgmInSel.RpError.Number <> 0 Then
                        mobjError.AdoptContent(objXdsSgmInSel.RpError)
                        Exit Sub
                    End If

                    System.Windows.Forms.Application.DoEvents()
                    If rpFrmLdr.WizardStopEvent Then
                        mobjError.AdoptContent(bdGenerateError007())
                        Exit Sub
                    End If
                End If
            Next intRleCnt

            ' Second pass over every final document matching the role's update condition,
            ' including views and pseudo documents.
            objSgmSelectNds = objUpDateXds.DOM.selectNodes(rXdU.XdsFinalDocRef & objRole.UpdateCondition)

            For intRleCnt As Int16 = 0 To objSgmSelectNds.length - 1
                objXdsSgmInDad = New CblvCrpXDSSegment
                objXdsSgmInDad.SetContent(objSgmSelectNds(intRleCnt))

                frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 3, 1) & objXdsSgmInDad.Label)
                ' CDbl makes any spelling of role 1 match, for example "1" or "0001". The doc-info
                ' output is written to the fixed folder R0000001, the name CreateRoleFolder gives
                ' role 1.
                If CDbl(objRole.Id) = 1.0# Then
                    ' On failure MakeDocInfoHtml has already filled mobjError.
                    If Not MakeDocInfoHtml(objXdsSgmInDad) Then Exit Sub
                End If

                objXdsSgmInDad.SetRoleDocChecks(objRole)
                objXdsSgmInDad.SetRoleDocActions(objRole)
                objXdsSgmInDad.SetRoleDocOutProcNds(objRole)

                objXdsSgmInDad.AcurateToRole(objRole, False, objDatXdsDad)
                If objXdsSgmInDad.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objXdsSgmInDad.RpError)
                    Exit Sub
                End If

                System.Windows.Forms.Application.DoEvents()
                If rpFrmLdr.WizardStopEvent Then
                    mobjError.AdoptContent(bdGenerateError007())
                    Exit Sub
                End If
            Next intRleCnt

            ' The selection runs again after both passes, so AnyVersionChanges is computed from
            ' the XDS as those passes left it.
            objSegSelectNds = objUpDateXds.DOM.selectNodes(rXdU.XdsFinalDocRef & objRole.UpdateCondition)

            objIntNds = objUpDateXds.DOM.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef" &
                                                      objRole.UpdateCondition)

            ' A role has version changes when at least one document or one interface definition
            ' matches its update condition; Or on two Booleans gives the logical result here.
            objRole.AnyVersionChanges = (objSegSelectNds.length > 0 Or
                                          objIntNds.length > 0)

            If objRole.AnyVersionChanges Then
                For intRleCnt As Int16 = 0 To objIntNds.length - 1
                    objXdsSgmInDad = New CblvCrpXDSSegment
                    objXdsSgmInDad.SetContent(objIntNds(intRleCnt))

                    frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 3, 2) & objXdsSgmInDad.Label)
                    ' Passing True to AcurateToRole marks these segments as interface definitions
                    ' rather than documents.
                    objXdsSgmInDad.AcurateToRole(objRole, True, objDatXdsDad)
                    If objXdsSgmInDad.RpError.Number <> 0 Then
                        mobjError.AdoptContent(objXdsSgmInDad.RpError)
                        Exit Sub
                    End If

                    System.Windows.Forms.Application.DoEvents()
                    If rpFrmLdr.WizardStopEvent Then
                        mobjError.AdoptContent(bdGenerateError007())
                        Exit Sub
                    End If
                Next intRleCnt

                frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 3, 3))
                ' Nodes with select-num whose xsource-way path finds nothing in the XDS are solved
                ' against the role DAD; nodes whose path resolves are left as they are.
                objSgmSelectNds = objUpDateXds.DOM.selectNodes(rXdU.XdsFinalDocRef & objRole.UpdateCondition & _
                                                               "/content//*[@select-num]")
                For Each objSgmNd In objSgmSelectNds
                    If objUpDateXds.SelectNodes(rpU.GetAttribute(objSgmNd, "xsource-way")).length = 0 Then
                        objXdsSgmInSel = New CblvCrpXDSSegment
                        objXdsSgmInSel.SetContent(objSgmNd)
                        objXdsSgmInSel.SolveSelNodeForSgm(objDatXdsDad.DOM)
                    End If

                    System.Windows.Forms.Application.DoEvents()
                    If rpFrmLdr.WizardStopEvent Then
                        mobjError.AdoptContent(bdGenerateError007())
                        Exit Sub
                    End If
                Next objSgmNd
                ' Set per role, so the same XSL instance produces whole-role or partial match
                ' lists.
                rpU.SetChildNdAttr(mobjMatchXslDom.documentElement, "*[local-name()='variable' and @name='updatingRole']", _
                                   "select", IIf(objRole.UpdatingWholeRole, "true()", "false()"))

                frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 3, 5))
                objRoleDocListPrivate.SetAsNew("role-match-docs", objRole.RoleSubFolder)
                TransformDomToObject(objUpDateXds.DOM, mobjMatchXslDom, _
                                     objRoleDocListPrivate.DOM)
                objRoleDocListPrivate.DocumentElement.setAttribute("role-id", objRole.Id)
                ' Only runs once an earlier role has been appended, so the first role is never
                ' linked to another.
                If mobjAllRlsDocsMatch.DocumentElement.childNodes.length > 0 Then
                    objUpdtMatchDocNds = objRoleDocListPrivate.SelectNodes("/*/role-doc-list/document")
                    For Each objUpdtMatchDocNd In objUpdtMatchDocNds
                        ' Looks for a document of an earlier role with the same name, built by the
                        ' current version, not itself linked, and with equal ed-code, sl-code and
                        ' ro-code. The codes are compared without quotes, so XPath compares them
                        ' as numbers.
                        objLboMatchDocNd = mobjAllRlsDocsMatch.SelectSingleNode("/*/role-match/role-doc-list/" &
                                                                              "document[@name='" +
                                                                              objUpdtMatchDocNd.getAttribute("name") +
                                                                              "' and @by-version='" &
                                                                              rpSettings.ConfigVer.WholeVersCode &
                                                                              "' and not(the-same-in-role) and @ed-code=" +
                                                                             objUpdtMatchDocNd.getAttribute("ed-code") + " and @sl-code=" +
                                                                             objUpdtMatchDocNd.getAttribute("sl-code") + " and @ro-code=" +
                                                                             objUpdtMatchDocNd.getAttribute("ro-code") +
                                                                              "]")
                        If Not objLboMatchDocNd Is Nothing Then
                            ' The matched node is role-match/role-doc-list/document, so its
                            ' grandparent is the earlier role's role-match element carrying
                            ' role-id. Both this role's list entry and its XDS document get that
                            ' id.
                            objUpdtMatchDocNd.setAttribute("the-same-in-role", rpU.GetAttribute(objLboMatchDocNd.parentNode.parentNode, _
                                                                                                "role-id"))
                            rpU.SetAttribute(objUpDateXds.DOM.selectSingleNode(rXdU.XdsFinalDocRef &
                                             "[name='" + objUpdtMatchDocNd.getAttribute("name") + "']"),
                                             "the-same-in-role", rpU.GetAttribute(objLboMatchDocNd.parentNode.parentNode, _
                                                                                                "role-id"))
                        End If

                    Next objUpdtMatchDocNd

                End If

            Else
                ' Without changes the saved list is reused, or a new list with an empty
                ' role-match/role-doc-list is created when none exists; the "updating" markers
                ' from an earlier run are then removed.
                If Not objRoleDocListPrivate.Load("role-match-docs", objRole.RoleSubFolder, "", 0, "", False, True) Then
                    objRoleDocListPrivate.SetAsNew("role-match-docs", objRole.RoleSubFolder, "", 0)
                    rpU.InsertElm(objRoleDocListPrivate.AppendNewDocElement("role-match"), "role-doc-list", False)
                End If
                objRoleDocListPrivate.DocumentElement.setAttribute("role-id", objRole.Id)
                objUpdtMatchDocNds = objRoleDocListPrivate.SelectNodes("/role-match/role-doc-list/document[@updating]")
                For Each objUpdtMatchDocNd In objUpdtMatchDocNds
                    objUpdtMatchDocNd.removeAttribute("updating")
                Next objUpdtMatchDocNd
            End If

            ' Both flags are set first and removed when they do not apply, so the saved list
            ' carries only the flags that hold for this role.
            objRoleDocListPrivate.DocumentElement.setAttribute("any-update", "true")
            objRoleDocListPrivate.DocumentElement.setAttribute("whole-update", "true")

            If Not objRole.AnyVersionChanges Then objRoleDocListPrivate.DocumentElement.removeAttribute("any-update")
            If Not objRole.UpdatingWholeRole Then objRoleDocListPrivate.DocumentElement.removeAttribute("whole-update")

            If Not objRoleDocListPrivate.Save("", "", "") Then
                mobjError.AdoptContent(objRoleDocListPrivate.RpError)
                Exit Sub
            End If

            ' The combined list is saved after every role, so the matching above always sees all
            ' earlier roles of this run.
            mobjAllRlsDocsMatch.DocumentElement.appendChild(objRoleDocListPrivate.DocumentElement.cloneNode(True))
            mobjAllRlsDocsMatch.Save("", "", "")

            If mobjAllRlsDocsMatch.RpError.Number <> 0 Then
                mobjError.AdoptContent(mobjAllRlsDocsMatch.RpError)
                Exit Sub
            End If

            If Not MakeApplicMappsFile(objUpDateXds, objRole) Then Exit Sub

            ' A changed role hands its updated XDS to the role object, which CreatingPages saves
            ' later; an unchanged role has its existing XDS carried over by CopyTo instead.
            If objRole.AnyVersionChanges Then
                objRole.XDSDocument = objUpDateXds.DOM
            Else
                objInsertmentXDS.SetAsNew(objRole.RoleSubFolder)
                objInsertmentXDS.CopyTo(objInsertmentXDS.Folder, objRole.RoleSubFolder, "", False, True)
                If objInsertmentXDS.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objInsertmentXDS.RpError)
                    Exit Sub
                End If
            End If

            'remove nodes containing lex keys

            rpU.RemoveChildren(objDatXdsDad.DocumentElement, "//*[@lex-key='true']")

            objDatXdsDad.Save(objRole.RoleSubFolder)
                If objDatXdsDad.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objDatXdsDad.RpError)
                    Exit Sub
                End If

                ' A non-Nothing object tells GetToUpdateDad to replace it with a copy of the
                ' role's history DAD as it was before the merge; this copy is the baseline for
                ' CheckDbChangeInDadOfARole. In the whole-role branch it stays a fresh, unloaded
                ' object.
                objLboRleDad = New CdatDAD

                If objRole.AnyVersionChanges Then

                    If rpSettings.ConfigVer.CreationUpdateOnly And Not objRole.UpdatingWholeRole Then

                        ' Same merge as above, but for the "-hist" pair and against the history
                        ' sources, followed by carrying the version attributes of the role DAD
                        ' into the history DAD.
                        If Not GetToUpdateDad(objRoleDxsWorkFileDad, "ver-hist", objRole.RoleSubFolder & "-hist", objLboRleDad, True) Then Exit Sub

                        If Not GetToUpdateXds(objCumXDS, "ver-hist", objRole.RoleSubFolder & "-hist", True) Then Exit Sub

                        rDdU.UpdateToVersionAttribs(objRoleDxsWorkFileDad.DOM, objDatXdsDad.DOM, True)
                    Else
                        objCumXDS.Load("ver-hist")
                        If objCumXDS.RpError.Number <> 0 Then
                            mobjError.AdoptContent(objCumXDS.RpError)
                            Exit Sub

                        End If

                        objRoleDxsWorkFileDad.Load("ver-hist")

                        If objRoleDxsWorkFileDad.RpError.Number <> 0 Then
                            mobjError.AdoptContent(objRoleDxsWorkFileDad.RpError)
                            Exit Sub
                        End If

                    End If
                    ' marking
                    rXdU.ClearOnlyForMarkedNodes(objCumXDS.DocumentElement)
                    rDdU.ClearOnlyForMarkedNodes(objRoleDxsWorkFileDad.DocumentElement)

                    objCumXDS.DocumentElement.setAttribute("role-id", objRole.Id)
                    objRoleDxsWorkFileDad.DocumentElement.setAttribute("role-id", objRole.Id)
                    ' Areas and area elements marked clone='not-used' are removed from the history
                    ' XDS, and arrays and fields so marked from the history DAD, before the
                    ' segment pass.
                    objSgmSelectNds = objCumXDS.SelectNodes(rXdU.XdsFinalDocRef & objRole.UpdateCondition &
                                                               "/content//area[@clone='not-used']")
                    For Each objSgmSelectNd In objSgmSelectNds
                        objSgmSelectNd.parentNode.removeChild(objSgmSelectNd)
                    Next objSgmSelectNd
                    objSgmSelectNds = objCumXDS.SelectNodes(rXdU.XdsFinalDocRef & objRole.UpdateCondition &
                                                               "/content/area//element[@clone='not-used']")
                    For Each objSgmSelectNd In objSgmSelectNds
                        objSgmSelectNd.parentNode.removeChild(objSgmSelectNd)
                    Next objSgmSelectNd
                    objSgmSelectNds = objRoleDxsWorkFileDad.SelectNodes(rDdU.DadDocRef & "/array[@clone='not-used']")
                    For Each objSgmSelectNd In objSgmSelectNds
                        objSgmSelectNd.parentNode.removeChild(objSgmSelectNd)
                    Next objSgmSelectNd
                    objSgmSelectNds = objRoleDxsWorkFileDad.SelectNodes(rDdU.DadDocRef & "/array/field[@clone='not-used']")
                    For Each objSgmSelectNd In objSgmSelectNds
                        objSgmSelectNd.parentNode.removeChild(objSgmSelectNd)
                    Next objSgmSelectNd

                    objSgmSelectNds = objCumXDS.DOM.selectNodes(rXdU.XdsFinalDocRef & objRole.UpdateCondition)
                    For intRleCnt As Int16 = 0 To objSgmSelectNds.length - 1
                        objXdsSgmInDad = New CblvCrpXDSSegment
                        objXdsSgmInDad.SetContent(objSgmSelectNds(intRleCnt))

                        frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 3, 6) & objXdsSgmInDad.Name)
                        objXdsSgmInDad.AcurateToRole(objRole, False, objRoleDxsWorkFileDad)
                        If objXdsSgmInDad.RpError.Number <> 0 Then
                            mobjError.AdoptContent(objXdsSgmInDad.RpError)
                            Exit Sub
                        End If

                        ' Checked only while no change is known yet, when a baseline object exists
                        ' and for non-view documents; the document name comes from the segment's
                        ' name child.
                        If Not blnAnyDbChange And Not objLboRleDad Is Nothing And objXdsSgmInDad.ViewOf = "" Then
                            CheckDbChangeInDadOfARole(objRole, blnAnyDbChange, objDatXdsDad, objLboRleDad, rpU.GetChildNdText(objSgmSelectNds(intRleCnt), "name"))
                        End If

                        System.Windows.Forms.Application.DoEvents()
                        If rpFrmLdr.WizardStopEvent Then
                            mobjError.AdoptContent(bdGenerateError007())
                            Exit Sub
                        End If
                    Next intRleCnt

                    frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 3, 8))
                    ' Unlike the version pass, select-num nodes whose xsource-way finds nothing in
                    ' the history XDS are removed, not solved.
                    objSgmSelectNds = objCumXDS.DOM.selectNodes(rXdU.XdsFinalDocRef & objRole.UpdateCondition & _
                                                                   "/content//*[@select-num]")
                    For Each objSgmSelectNd In objSgmSelectNds
                        If objCumXDS.SelectNodes(rpU.GetAttribute(objSgmSelectNd, "xsource-way")
                                ).length = 0 Then
                            objSgmSelectNd.parentNode.removeChild(objSgmSelectNd)

                        End If

                        System.Windows.Forms.Application.DoEvents()
                        If rpFrmLdr.WizardStopEvent Then
                            mobjError.AdoptContent(bdGenerateError007())
                            Exit Sub
                        End If
                    Next

                    objCumXDS.Save(objRole.RoleSubFolder & "-hist")
                    If objCumXDS.RpError.Number <> 0 Then
                        mobjError.AdoptContent(objCumXDS.RpError)
                        Exit Sub
                    End If
                    ' remove nodes used as lex keys
                    rpU.RemoveChildren(objRoleDxsWorkFileDad.DocumentElement, "//*[@lex-key='true']")
                    objRoleDxsWorkFileDad.Save(objRole.RoleSubFolder & "-hist")
                    If objRoleDxsWorkFileDad.RpError.Number <> 0 Then
                        mobjError.AdoptContent(objRoleDxsWorkFileDad.RpError)
                        Exit Sub
                    End If
                Else
                    ' Without changes the history XDS and DAD are copied into the role's folders
                    ' rather than rebuilt.
                    objInsertmentXDS.SetAsNew(objRole.RoleSubFolder)
                    objCumXDS.CopyTo(objInsertmentXDS.Folder, _
                                     objRole.RoleSubFolder & "-hist", objRole.RoleSubFolder, False, True)
                    If objCumXDS.RpError.Number <> 0 Then
                        mobjError.AdoptContent(objCumXDS.RpError)
                        Exit Sub
                    End If

                    objRoleDxsWorkFileDad.CopyTo(objDatXdsDad.Folder, _
                                            objRole.RoleSubFolder & "-hist", False, True)
                    If objRoleDxsWorkFileDad.RpError.Number <> 0 Then
                        mobjError.AdoptContent(objRoleDxsWorkFileDad.RpError)
                        Exit Sub
                    End If

                End If
        End If

        frmMain.WizardChangeLastButOneItem(rpLang("CblvCrpMaster", 3, 9))
        frmMain.WizardChangeLastItem(rpLang("CblvCrpMaster", 3, 10) & objRole.Id)

    End Sub





    ''' <summary>
    ''' Saves the combined match list once more; then, unless the run is limited to role R01, saves
    ''' the role list and marks the status "4". In R01-only runs the status stays unchanged and the
    ''' role list is not saved.
    ''' </summary>
    Private Sub TerminateRolesPagesCreation()

        If Not mobjAllRlsDocsMatch.Save("", "", "") Then
            mobjError.AdoptContent(mobjAllRlsDocsMatch.RpError)
        Else
            If rpSettings.ConfigVer.CreationForR01Only Then
                mobjRoles = Nothing
            Else
                If Not mobjRoles.Save() Then
                    mobjError.AdoptContent(mobjRoles.RpError)
                    mobjRoles = Nothing
                Else
                    frmMain.WizardAddDoneItem(rpLang("CblvCrpMaster", 2, 4))
                    rpSettings.SetStatusDone("4")

                    mobjRoles = Nothing
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the role's DAD from strRoleType and merges the updated documents from the version or
    ''' history DAD into it. The source is chosen by blnHistoryFile and loaded only once per
    ''' instance. The result is that of MoveUpdatedDocsToDad, and load failures return False with
    ''' mobjError filled.
    ''' </summary>
    Private Function GetToUpdateDad(ByRef objDad As CdatDAD, ByRef strDevType As String, ByRef strRoleType As String,
                                    ByRef objLboRleDad As CdatDAD, Optional ByVal blnHistoryFile As Boolean = False) As Boolean

        Dim objPriRleDad As CdatDAD
        If Not blnHistoryFile Then
            objPriRleDad = mobjVerDAD
        Else
            objPriRleDad = mobjHstDAD
        End If
        GetToUpdateDad = False

        If Not objPriRleDad.Loaded Then
            If Not objPriRleDad.Load(strDevType) Then
                mobjError.AdoptContent(objPriRleDad.RpError)
                Exit Function
            End If
        End If

        objDad.Load(strRoleType, True)
        If objDad.RpError.Number <> 0 Then
            mobjError.AdoptContent(objDad.RpError)
            Exit Function

        End If

        ' Replaces the caller's object (passed ByRef) with a new DAD whose root is a deep copy of
        ' the role DAD before the merge below, so the caller keeps the previous state for
        ' comparison.
        If Not (objLboRleDad Is Nothing) Then
            objLboRleDad = New CdatDAD
            objLboRleDad.SetAsNew()
            objLboRleDad.DOM.removeChild(objLboRleDad.DOM.documentElement)
            objLboRleDad.DOM.appendChild(objDad.DocumentElement.cloneNode(True))
        End If

        Return rDdU.MoveUpdatedDocsToDad(objPriRleDad.DOM, objDad.DOM, blnHistoryFile)

    End Function

    ''' <summary>
    ''' XDS counterpart of GetToUpdateDad. For version files the updated interfaces and the
    ''' document-groups definition node are also moved, each step running only when the one before
    ''' it succeeded.
    ''' </summary>
    Private Function GetToUpdateXds(ByRef objXds As CdatXDS, ByRef strDevType As String,
                                    ByRef strRoleType As String, Optional ByVal blnHistoryFile As Boolean = False) As Boolean

        Dim objPriRleXds As CdatXDS

        If Not blnHistoryFile Then
            objPriRleXds = mobjCmpXDS
        Else
            objPriRleXds = mobjHstXDS
        End If
        GetToUpdateXds = False

        If Not objPriRleXds.Loaded Then
            If Not objPriRleXds.Load(strDevType) Then
                mobjError.AdoptContent(objPriRleXds.RpError)
                Exit Function
            End If
        End If

        objXds.Load(strRoleType, True)
        If objXds.RpError.Number <> 0 Then
            mobjError.AdoptContent(objXds.RpError)
            Exit Function

        End If

        GetToUpdateXds = rXdU.MoveUpdatedDocsToXds(objPriRleXds.DOM, objXds.DOM, blnHistoryFile)
        If Not blnHistoryFile And GetToUpdateXds Then
            GetToUpdateXds = rXdU.MoveUpdatedIntfssToXds(objPriRleXds.DOM, objXds.DOM)
            If GetToUpdateXds Then
                GetToUpdateXds = rXdU.CloneDocGroupsDefNode(objPriRleXds.DOM, objXds.DOM)
            End If
        End If
        ' Any failed merge step leads to error 123, using rXdU.sError when set and a localized
        ' default text otherwise; load failures exit earlier with the loader's own error.
        If GetToUpdateXds Then Exit Function

        mobjError.Number = 123
        mobjError.Description = IIf(rXdU.sError = "", rpLang("CReplicXdsUtilities", 1, 2), rXdU.sError)
        mobjError.ClassName = "CblvCrpMaster"
        mobjError.ProcedureName = "GetToUpdateXds"

    End Function

    ''' <summary>
    ''' Compares one document of the new DAD with the baseline and sets blnAnyDbChange at the first
    ''' difference. The walk goes from the new side only, so arrays or fields that exist only in the
    ''' baseline are not detected.
    ''' </summary>
    Private Sub CheckDbChangeInDadOfARole(ByRef objRole As CblvCrpSingleRole, ByRef blnAnyDbChange As Boolean,
                                           ByRef objRleDAD As CdatDAD, ByRef objLboRleDAD As CdatDAD,
                                           ByVal strForDocName As String)

        If blnAnyDbChange Then Exit Sub

        With objLboRleDAD

            Dim objLboDocNd As MSXML2.IXMLDOMElement
            Dim objLboArrNd As MSXML2.IXMLDOMElement
            Dim objLboFieNd As MSXML2.IXMLDOMElement
            Dim objLboRleAts As MSXML2.IXMLDOMNode
            Dim objRecRleAts As MSXML2.IXMLDOMNode
            Dim objUpDtArrNds As IXMLDOMNodeList
            Dim objUpDtFieNds As IXMLDOMNodeList
            Dim objUpDtDocNd As MSXML2.IXMLDOMElement
            Dim objUpDtArrNd As MSXML2.IXMLDOMElement
            Dim objUpDtFldNd As MSXML2.IXMLDOMElement
            Dim lngCntr As Long

            objLboDocNd = .SelectSingleNode(rDdU.DadDocRef & "[@name='" & strForDocName & "']")
            With objRleDAD
                objUpDtDocNd = .SelectSingleNode(rDdU.DadDocRef & "[@name='" & strForDocName & "']")
            End With
            ' A document missing on either side counts as a change.
            If objLboDocNd Is Nothing Or objUpDtDocNd Is Nothing Then
                blnAnyDbChange = True
            Else
                ' Only arrays with an id and select='True' are compared; XPath compares that value
                ' case-sensitively.
                objUpDtArrNds = objUpDtDocNd.selectNodes("array[@id and @select='True']")

                For Each objUpDtArrNd In objUpDtArrNds

                    objLboArrNd = objLboDocNd.selectSingleNode("array[@id='" & objUpDtArrNd.getAttribute("id") & "']")
                    If objLboArrNd Is Nothing Then
                        blnAnyDbChange = True
                        Exit Sub
                    End If
                    objUpDtFieNds = objUpDtArrNd.selectNodes("field[@name]")

                    For Each objUpDtFldNd In objUpDtFieNds

                        objLboFieNd = objLboArrNd.selectSingleNode("field[@name='" & objUpDtFldNd.getAttribute("name") & "']")
                        If objLboFieNd Is Nothing Then
                            blnAnyDbChange = True
                            Exit Sub
                        End If

                        ' For each listed attribute: absent on both sides is equal, present on
                        ' both must have equal text, present on one side only is a change.
                        ' Example: d-type "int" against "decimal" sets the flag.
                        For lngCntr = 0 To UBound(mstrFldAtts)

                            objLboRleAts = objLboFieNd.getAttributeNode(mstrFldAtts(lngCntr))
                            objRecRleAts = objUpDtFldNd.getAttributeNode(mstrFldAtts(lngCntr))

                            If Not objLboRleAts Is Nothing And Not objRecRleAts Is Nothing Then
                                ' Option Compare Text makes this comparison case-insensitive, so
                                ' "True" and "true" count as equal.
                                If Not objRecRleAts.text = objLboRleAts.text Then
                                    blnAnyDbChange = True
                                    Exit Sub
                                End If
                            ElseIf Not objLboRleAts Is Nothing Or Not objRecRleAts Is Nothing Then
                                blnAnyDbChange = True
                                Exit Sub
                            End If

                        Next lngCntr

                    Next objUpDtFldNd 'fields

                Next objUpDtArrNd 'arrays

            End If

        End With

    End Sub

    ''' <summary>
    ''' Writes the role's "role-apps-mapp" file: for each configured application that has pack
    ''' mappings in the role's final documents, it adds one application element with one
    ''' root-element per document and, for packs that name their own document, pack-of entries. It
    ''' returns True only when the save succeeds.
    ''' </summary>
    Private Function MakeApplicMappsFile(ByRef objXds As CdatXDS, ByRef objRole As CblvCrpSingleRole) As Boolean

        Dim objNodesList As IXMLDOMNodeList
        Dim objSgmPacks As IXMLDOMNodeList
        Dim objSgmPack As MSXML2.IXMLDOMElement
        Dim objApplcNd As MSXML2.IXMLDOMElement
        Dim objAppUriNd As MSXML2.IXMLDOMElement
        Dim objDocRootNd As MSXML2.IXMLDOMElement
        Dim objDocPackNd As MSXML2.IXMLDOMElement
        Dim objRoleAppMapp As CdatXML
        Dim strApplic As String
        Dim strRtNdName As String
        Dim blnIsObject As Boolean

        MakeApplicMappsFile = False

        objRoleAppMapp = New CdatXML
        With objRoleAppMapp
            .SetAsNew("role-apps-mapp", objRole.RoleSubFolder)
            .InsertDocumentElement("applications-mapp")

            For Each objApplcNd In rpSettings.AppSettings.ApplicationNdList
                strApplic = objApplcNd.text
                objSgmPacks = objXds.SelectNodes(rXdU.XdsFinalDocRef & "/mapp-to-app[@application='" & strApplic & _
                                                 "']/pack")
                If objSgmPacks.length > 0 Then
                    objAppUriNd = .AppendNewElement("application")
                    objAppUriNd.setAttribute("name", strApplic)
                    For Each objSgmPack In objSgmPacks
                        strRtNdName = rpU.GetAttribute(objSgmPack, "document")
                        ' A pack without its own document attribute takes the document of its
                        ' mapp-to-app parent and counts as an object, which gets a root-element
                        ' but no pack-of entry.
                        If strRtNdName = "" Then
                            strRtNdName = rpU.GetAttribute(objSgmPack.parentNode, "document")
                            blnIsObject = True
                        Else
                            blnIsObject = False
                        End If
                        ' Looked up by local-name first, so several packs of the same document
                        ' share one root-element; its uri is read from the matching
                        ' External_Application DocumentDef xml-ns node.
                        objDocRootNd = objAppUriNd.selectSingleNode("root-element[" &
                                                                    "@local-name='" & strRtNdName & "']")
                        If objDocRootNd Is Nothing Then
                            objDocRootNd = rpU.InsertElm(objAppUriNd, "root-element", False)
                            objDocRootNd.setAttribute("local-name", strRtNdName)
                            objDocRootNd.setAttribute("uri", rpU.GetAttribute(
                                objXds.SelectSingleNode("/XDS/External_Definitions/External_Application[" &
                                                                    "@name='" & strApplic & "']/DocumentDef[name='" & strRtNdName & "']/xml-ns"), "uri"))
                        End If
                        If Not blnIsObject Then
                            objDocPackNd = rpU.InsertElm(objDocRootNd, "pack-of")
                            objDocPackNd.setAttribute("type", rpU.GetAttribute(objSgmPack.parentNode, "document"))
                            ' The parent attribute stores what SubstrAfter returns for the "~aa/"
                            ' marker in the pack's parent-node-ref; the parent's xml-ns children
                            ' are copied as deep clones.
                            objDocPackNd.setAttribute("parent", rpU.SubstrAfter(rpU.GetAttribute(objSgmPack, "parent-node-ref"), "~aa/"))
                            objNodesList = objSgmPack.parentNode.selectNodes("xml-ns")
                            For lngCntr As Int16 = 0 To objNodesList.length - 1
                                objDocPackNd.appendChild(objNodesList(lngCntr).cloneNode(True))
                            Next lngCntr
                        End If

                    Next objSgmPack


                End If
            Next objApplcNd

            If Not .Save("", "", "") Then
                mobjError.AdoptContent(objRoleAppMapp.RpError)
            Else
                Return True
            End If

        End With

    End Function

    ''' <summary>
    ''' Work-table-body XSL, loaded by LoadWorkTableBody during PrepareRolesCreation.
    ''' </summary>
    Public ReadOnly Property WorkTableBodyXSL() As CdatXML
        Get
            WorkTableBodyXSL = mobjDatWrkTbBdXsl
        End Get
    End Property


    Public Property FormLineWidth() As Long
        Get
            FormLineWidth = mlngFormLineWidth
        End Get
        Set(ByVal Value As Long)
            mlngFormLineWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes a doc-info file for one document by transforming its own definition node with the
    ''' makedocinfo XSL, which is loaded on first use and reused. The file always goes under
    ''' R0000001 and is named after the document.
    ''' </summary>
    Private Function MakeDocInfoHtml(ByVal objXdsDocument As CblvCrpXDSSegment) As Boolean

        Dim objSMakeDocInfoHTM As MSXML2.DOMDocument60
        Dim objActDocInfo As CdatXML

        objSMakeDocInfoHTM = New MSXML2.DOMDocument60
        objActDocInfo = New CdatXML

        MakeDocInfoHtml = False

        If Not mobjDocInfoXsl.Loaded Then
            If Not mobjDocInfoXsl.Load("syst-makedocinfo-xsl", "", "") Then
                mobjError.AdoptContent(mobjDocInfoXsl.RpError)
                Exit Function
            End If
        End If

        With objActDocInfo
            .SetAsNew("doc-info", "R0000001", objXdsDocument.Name)
            TransformElemToObject(objXdsDocument.OwnDocDefNd, mobjDocInfoXsl.DOM, .DOM)
            If Not .Save("", "", "") Then
                mobjError.AdoptContent(objActDocInfo.RpError)
                Exit Function
            End If

        End With

        MakeDocInfoHtml = True

    End Function

    Public Property FormWidthSett() As Long
        Get
            FormWidthSett = mlngFormWidthSett
        End Get
        Set(ByVal Value As Long)
            mlngFormWidthSett = Value
        End Set
    End Property

    ''' <summary>
    ''' These three DOMs are loaded at the start of CreatingPages and stay in place until the next
    ''' run reloads them.
    ''' </summary>
    Public ReadOnly Property OwnColTemps() As DOMDocument60
        Get
            OwnColTemps = mobjOwnColTDat.DOM
        End Get
    End Property

    Public ReadOnly Property OwnInputTemps() As DOMDocument60
        Get
            OwnInputTemps = mobjInputTDat.DOM
        End Get
    End Property

    Public ReadOnly Property OwnPrintTemps() As DOMDocument60
        Get
            OwnPrintTemps = mobjPrintTDat.DOM
        End Get
    End Property

    Public ReadOnly Property OwnMappTemps() As DOMDocument60
        Get
            OwnMappTemps = mobjMappsTDat.DOM
        End Get
    End Property


    Public ReadOnly Property RpError() As CError Implements _CMainCLASS.RpError
        Get
            RpError = mobjError
        End Get
    End Property

    ''' <summary>
    ''' DOM of mobjDatDAD, which CreatingPages marks as unloaded at the start of each run.
    ''' </summary>
    Public ReadOnly Property DAD() As DOMDocument60

        Get
            DAD = mobjDatDAD.DOM
        End Get
    End Property

    Private ReadOnly Property _CMainCLASS_RpError() As CError
        Get
            _CMainCLASS_RpError = mobjError

        End Get
    End Property

    Public Property AllRlsDocsMatch() As CdatXML
        Get
            AllRlsDocsMatch = mobjAllRlsDocsMatch

        End Get
        Set(ByVal Value As CdatXML)
            mobjAllRlsDocsMatch = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the "devl-urd" document on first access and returns the first child of its root; when
    ''' the load fails the property returns Nothing.
    ''' </summary>
    Public ReadOnly Property UsersRegDefDocElem() As MSXML2.IXMLDOMElement

        Get
            If Not mobjDatURD.Loaded Then

                If Not mobjDatURD.Load("devl-urd", "", "") Then Exit Property

            End If

            UsersRegDefDocElem = mobjDatURD.DocumentElement.firstChild

        End Get

    End Property


    ''' <summary>
    ''' Loads the "version" DAD once and reuses it; a failed load returns Nothing and is tried again
    ''' on the next access.
    ''' </summary>
    Public ReadOnly Property DadCmpDom() As MSXML2.DOMDocument60

        Get

            If Not mobjCmpDAD.Loaded Then

                If Not mobjCmpDAD.Load("version") Then Exit Property

            End If

            DadCmpDom = mobjCmpDAD.DOM

        End Get

    End Property

    ''' <summary>
    ''' The getter always returns an empty string and the setter discards its value.
    ''' </summary>
    Public Property Parameters() As String Implements _CMainCLASS.Parameters
        Get
            Parameters = ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' Returns True only after a successful load; on failure the function keeps its default False
    ''' and mobjError is filled.
    ''' </summary>
    Private Function LoadWorkTableBody() As Boolean

        With mobjDatWrkTbBdXsl

            If Not .Load("sh-wtb", "", "") Then
                mobjError.AdoptContent(mobjDatWrkTbBdXsl.RpError)
            Else
                LoadWorkTableBody = True
            End If

        End With

    End Function

    Private Sub _CMainCLASS_ShowDetails() Implements _CMainCLASS.ShowDetails

    End Sub

    ''' <summary>
    ''' Does nothing when the status is already 5. Otherwise it records the creation time on the
    ''' last version entry, runs CreatingPages and, when protocolling is on, writes any resulting
    ''' error description to the protocol.
    ''' </summary>
    Private Sub _CMainCLASS_StartDoing() Implements _CMainCLASS.StartDoing

        With rpSettings
            If CShort(.ConfigVer.CreationStatus) = 5 Then

                Exit Sub

            End If
            rpSettings.AppSettings.VersionsLastVersionSetProperty("create-time", Format(Now, "yyyy-MM-ddTHH:mm:ss"))
            CreatingPages()
            If mobjError.Number <> 0 And .ConfigVer.CreationDoProtocol Then
                rpFrmLdr.Wizard.FormDoing.ProtocolObj.AddLine(mobjError.Description, False, "")
            End If
        End With

    End Sub


End Class
