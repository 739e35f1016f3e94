' Runs the wizard's three install jobs, chosen by the Parameters string: update installation,
' icon-pack installation, or building and closing a version; ShowDetails separately gathers the
' comments of pending updates into one page. StartDoing first calls CheckServerStatus and then
' InstallUpdate (CheckReplicUpdaterFolders, CopyUpdateFiles, InstallCustomUpdates),
' InstallIconPack (GetIconPackFileList, SetIconCustReg, CopyFileList) or InstallVersion. Failures
' are collected in mobjError, which StartDoing reads at the end and RpError exposes.
' GetIconPackFileList must load mobjIcnReg before SetIconCustReg clones from it. Option Compare
' Text makes every string "=" and "<>" here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2


''' <summary>
''' Callers set Parameters before calling StartDoing, because the parameter string alone decides
''' which install job runs.
''' </summary>
Friend Class CblvInsMaster
    Implements _CMainCLASS

    ''' <summary>
    ''' Shared by InstallVersion and InstallIconPack; after its calls fail, its RpError is copied
    ''' into mobjError or checked directly.
    ''' </summary>
    Private mobjDatInst As New CDatInstall
    ''' <summary>
    ''' Icon register loaded by GetIconPackFileList; SetIconCustReg clones a group node from it, so
    ''' it is only usable after that load succeeds.
    ''' </summary>
    Private mobjIcnReg As New CdatXML

    ''' <summary>
    ''' "update" and "icons" select those jobs; any other value, including the empty default, builds
    ''' a version.
    ''' </summary>
    Private mstrParams As String = ""

    ''' <summary>
    ''' Number 0 means no error so far; StartDoing only writes its generic error when this is still
    ''' 0, so a more specific error from a helper is kept.
    ''' </summary>
    Private mobjError As New CError

    ''' <summary>
    ''' Shows the update comments only when at least one basic or custom area offers a version above
    ''' the installed one; otherwise it returns without showing anything.
    ''' </summary>
    Private Sub _CMainCLASS_ShowDetails() Implements _CMainCLASS.ShowDetails

        Dim objXml As MSXML2.DOMDocument60 = Nothing
        Dim objUpdater As New CdatUpdater
        Dim blnUp As Boolean = False
        Dim strV_Intra As String
        Dim strV_Brimeria As String
        Dim lngV_Intra As Long
        Dim strUrl_Intra As String
        Dim lngV_Brimeria As Long
        Dim strUrl_Brimeria As String

        Dim objCustUpd As CdatAppSets = rpSettings.AppSettings
        Dim clListNodes As MSXML2.IXMLDOMNodeList
        Dim lngV As Long
        Dim strArea As String
        Dim lngVers As Long
        Dim strUpdFile As String

        ' intranet + brimeria + x
        strV_Intra = IIf(objCustUpd.BasicActuBetaV, "all", "no")
        ' The channel string is "all" when beta versions are included and "no" when they are not;
        ' custom updaters use their own beta setting, kept in strV_Brimeria.
        strV_Brimeria = IIf(objCustUpd.CustUpdatersBetaV, "all", "no")
        If Not objCustUpd.BasicActuOff Then
            ' Example: installed intranet version 12 and available 14 means comments are requested
            ' from version 13 upward.
            lngV_Intra = rpUpdater.GetAvailableAreaVersionNo("intranet", False, strV_Intra)
            If lngV_Intra > objCustUpd.BasicVersionOfIntranet Then
                ' The same objXml variable is passed to every GetUpdatesComments call and is the
                ' document saved below.
                rpUpdater.GetUpdatesComments(objXml, "intranet", objCustUpd.BasicVersionOfIntranet + 1, strV_Intra)
                blnUp = True
            End If
            ' Basic brimeria updates follow the basic beta setting, the same one used for intranet.
            lngV_Brimeria = rpUpdater.GetAvailableAreaVersionNo("brimeria", False, strV_Intra)
            If lngV_Brimeria > objCustUpd.BasicVersionOfBrimeria Then
                rpUpdater.GetUpdatesComments(objXml, "brimeria", objCustUpd.BasicVersionOfBrimeria + 1, strV_Intra)
                blnUp = True
            End If
        End If
        ' Each node may name a different server; the updater object is reused while consecutive
        ' nodes share the same server URL and is replaced when the URL changes, so nodes on
        ' servers S1, S1, S2 use two updater objects.
        If Not objCustUpd.CustUpdatersOff Then
            clListNodes = objCustUpd.CustUpdaterGetNodeList()
            For lngV = 0 To clListNodes.length - 1
                strUrl_Intra = objUpdater.DownloadUrl
                If strUrl_Intra <> objCustUpd.CustUpdaterGetProperty(lngV, "server") Then
                    objUpdater = New CdatUpdater
                    objUpdater.DownloadUrl = objCustUpd.CustUpdaterGetProperty(lngV, "server")
                End If
                strArea = objCustUpd.CustUpdaterGetProperty(lngV, "area")
                ' Node versions are stored as strings and are converted before being compared with
                ' the available number.
                lngVers = rpU.ConvStrToLngLng(objCustUpd.CustUpdaterGetProperty(lngV, "version"))
                ' Custom areas are queried with True as the second argument, while basic areas use
                ' False.
                lngV_Intra = objUpdater.GetAvailableAreaVersionNo(strArea, True, strV_Brimeria)
                If lngV_Intra > lngVers Then
                    objUpdater.GetUpdatesComments(objXml, strArea, lngVers + 1, strV_Brimeria)
                    blnUp = True
                End If
            Next
        End If

        ' blnUp is set only when some area is newer, so objXml is not touched when nothing is
        ' pending.
        If Not blnUp Then Exit Sub

        Dim strF As String

        ' The comments file goes into the viewer subfolder of the system replica folder,
        ' overwriting any earlier one.
        strF = objCustUpd.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfViewer & "\" & "update-comments.xml"
        Try
            ' If saving fails, the routine ends quietly and the help page is not opened.
            objXml.save(strF)
        Catch ex As Exception
            Exit Sub
        End Try
        frmHelp.ShowPage(strF)

        objCustUpd = Nothing

    End Sub

    ''' <summary>
    ''' Dispatches on mstrParams; whichever job runs, a non-zero mobjError is written to the
    ''' protocol at the end when protocolling is enabled.
    ''' </summary>
    Private Sub _CMainCLASS_StartDoing() Implements _CMainCLASS.StartDoing

        Dim lngV As Long
        Dim strMsg As String
        Dim blnSet As Boolean

        ' Because of Option Compare Text, "Update" or "UPDATE" also selects this branch.
        If mstrParams = "update" Then
            ' ======================================
            '  Install Updates
            ' ======================================
            If Not CheckServerStatus() Then Exit Sub
            ' Settings are saved only on success; this persists the version numbers
            ' CopyUpdateFiles and InstallCustomUpdates wrote into AppSettings.
            If InstallUpdate() Then

                ' VERSION SETTINGS ================================
                With rpSettings.AppSettings
                    .Save()
                End With

            ElseIf mobjError.Number = 0 Then
                ' Error 987 is a generic fallback for an InstallUpdate failure that left no error
                ' of its own.
                With mobjError
                    .ClassName = "CblvInsMaster"
                    .Description = rpLang("CblvInsMaster", 3, 10)
                    .Number = 987
                    .ProcedureName = "InstallUpdate"
                    frmMain.WizardAddDoneItem(.Description)
                End With
            End If

        ElseIf mstrParams = "icons" Then
            ' ======================================
            '  Install Icons
            ' ======================================
            If Not CheckServerStatus() Then Exit Sub
            ' The pack name comes from the main form; an empty name makes InstallIconPack fail,
            ' which leads to the generic error 988.
            If Not InstallIconPack(frmMain.SelectedIconPackToInstall) Then
                If mobjError.Number = 0 Then
                    With mobjError
                        .ClassName = "CblvInsMaster"
                        .Description = rpLang("CblvInsMaster", 4, 10)
                        .Number = 988
                        .ProcedureName = "InstallIconPack"
                        frmMain.WizardAddDoneItem(.Description)
                    End With
                End If
            End If

        Else
            ' ======================================
            '  Install Version
            ' ======================================

            If CShort(rpSettings.ConfigVer.CreationStatus) = 5 Then
                ' DONE
                Exit Sub
            End If

            ' Creation status 5 is what InstallVersion sets through SetStatusDone when it
            ' finishes, so the check above keeps a finished version from being rebuilt; the server
            ' check here uses the version's own online flag.
            If Not CheckServerStatus(True) Then Exit Sub

            ' VERSION SETTINGS ================================
            With rpSettings.AppSettings
                ' The creation time is stamped before the build starts, so it is set even if the
                ' build stops partway.
                .VersionsLastVersionSetProperty("create-time", Format(Now, "yyyy-MM-ddTHH:mm:ss"))
            End With
            ' =================================================


            InstallVersion()

        End If

        ' PROTOTOCOL PART ==========================================================
        If mobjError.Number <> 0 And rpSettings.ConfigVer.CreationDoProtocol Then
            ' Only errors still carrying a non-zero number reach this line; InstallVersion clears
            ' the number after a failed update install, so that case is not logged here.
            rpFrmLdr.Wizard.FormDoing.ProtocolObj.AddLine(mobjError.Description, False)
        End If
        ' ==========================================================================

    End Sub

    ''' <summary>
    ''' Returns True when no server check is needed, or when the login works (or the user agrees to
    ''' go on) and the user is an admin; blnByVersion chooses between the application's and the
    ''' version's online flag.
    ''' </summary>
    Private Function CheckServerStatus(Optional blnByVersion As Boolean = False) As Boolean

        Dim blnOk As Boolean
        Dim blnSrvEntSet As Boolean
        Dim blnCheckServer As Boolean

        frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 4, 1))

        ' And binds tighter than Or: this is VersionsCount = 1 Or (VersionsCloned And
        ' VersionsCount = 2); for example, two versions without cloning give False.
        blnSrvEntSet = rpSettings.AppSettings.VersionsCount = 1 Or _
                    rpSettings.AppSettings.VersionsCloned And rpSettings.AppSettings.VersionsCount = 2

        ' Read as (not by version and the application folders online) or (by version and the
        ' version folders online).
        blnCheckServer = Not blnByVersion And rpSettings.AppSettings.BasicServerFoldersIsOnLine _
                    Or blnByVersion And rpSettings.ConfigVer.FoldersServerOnLine

        If blnCheckServer Then
            ' The login result alone does not decide the outcome; the rpU client flags read below
            ' refine it.
            blnOk = rpU.CheckServerLogin(, , , "should-be", blnByVersion)

            ' Even after a successful login, a running server with the entry setting above needs
            ' explicit confirmation; any answer but Yes stops the job.
            If rpU.ClientSrvRunning And blnSrvEntSet Then
                If MsgBox(rpLang("CblvInsMaster", 4, 8), MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 4, 9))
                    Return False
                End If
            End If

            ' On a failed login, the client flags decide the next step: a server that is not
            ' running is accepted automatically when the entry setting holds and otherwise only
            ' after the user confirms; the other cases show a message and leave blnOk False.
            If Not blnOk Then
                If Not rpU.ClientSrvRunning Then
                    If blnSrvEntSet Then
                        ' srv_ent is set, ok I will run server
                        frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 4, 1, 2))
                        blnOk = True
                    Else
                        frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 4, 3, 1))
                        If MsgBox(rpLang("CblvInsMaster", 4, 3, 1) + vbNewLine + vbNewLine + _
                                  rpLang("CblvInsMaster", 4, 3, 2) + " (server: " + rpU.ClientServerAddress + ")" + vbNewLine + vbNewLine + _
                                  rpLang("CblvInsMaster", 4, 3, 3), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then
                            blnOk = True
                        End If
                    End If
                ElseIf Not rpU.ClientSrvEntered Then
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 4, 5, 1))
                    MsgBox(rpLang("CblvInsMaster", 4, 5, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                ElseIf Not rpU.ClientFtpFailed Then
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 4, 5, 2))
                    MsgBox(rpLang("CblvInsMaster", 4, 5, 2), MsgBoxStyle.OkOnly, rpData.Caption)
                Else
                    MsgBox(rpLang("CblvInsMaster", 4, 6, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                End If
            ElseIf Not rpU.ClientUserAdmin Then
                MsgBox(rpLang("CblvInsMaster", 4, 7, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                blnOk = False
            End If

            ' Every failure path ends here with a done-item and the default False return.
            If Not blnOk Then
                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 4, 9))
                Exit Function
            Else

                frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 4, 4, 1))

            End If
        Else
            ' When no server check applies, the step is marked done and the result is True.
            blnOk = True
            frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 4, 4, 2))
        End If

        Return blnOk

    End Function

    ''' <summary>
    ''' Builds a version as a fixed sequence: prepare folders, optionally install updates into the
    ''' new web root, copy files, check the work folders, remove role files, save the branch to
    ''' history, install the main history files, log in to the server folders, flag server-change,
    ''' close the version and set status 5. Each failing step exits early, leaving the creation
    ''' status at 4.
    ''' </summary>
    Private Sub InstallVersion()

        Dim lngChkResult As Long
        Dim blnExit As Boolean
        Dim objProtocol As New CDatTxtProtocol
        Dim objEProtocol As New CDatTxtProtocol
        Dim blnChangeSett As Boolean = False

        ' The copy-error protocol file, which the work-folder prompt below names to the user, is
        ' emptied at the start of each run.
        objProtocol.Clear(rpSettings.ConfigVer.FoldersDevelopment & "\" & rpSettings.System_Renamed.FlDevlCopyErrProt)

        rpFrmLdr.Wizard.FormDoing.DoProtocol = rpSettings.ConfigVer.CreationDoProtocol
        If rpSettings.ConfigVer.CreationDoProtocol Then _
            objEProtocol.Destination = rpSettings.ConfigVer.FoldersDevelopment & "\" & rpSettings.System_Renamed.FlDevlProtocol
        ' The protocol object is assigned even when protocolling is off; it then has no
        ' destination set here.
        rpFrmLdr.Wizard.FormDoing.ProtocolObj = objEProtocol

        ' Status 4 marks creation as in progress; only a complete run replaces it with 5 at the
        ' end.
        rpSettings.PrepareCreateStatus("4")

        rpFrmLdr.Wizard.AllowInterupt()

        frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 1))

        If Not mobjDatInst.PrepareFolders() Then
            mobjError.AdoptContent(mobjDatInst.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 2, 1) & mobjError.Number & rpLang("CblvInsMaster", 1, 2, 2))
            Exit Sub
        Else
            frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 1, 3, 1))
            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 4, 1))
            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 5, 1))
            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 6, 1))

            ' UPDATE INSTALLATION ==============================================
            Dim lngR As Short = IIf(rpSettings.ConfigVer.CreationForR01Only, rpSettings.ConfigVer.CreationForRoleNum, 0)
            ' lngR is the role number when building for one role only, otherwise 0; updates are
            ' installed only for a full build and when some update status is pending. They target
            ' the new version's web root in by-version mode. On failure the error is shown and its
            ' number reset to 0, so StartDoing does not log it again.
            If rpSettings.UpdateStatus <> "none" And lngR = 0 Then
                If Not InstallUpdate(mobjDatInst.WebRootFolder, True, mobjDatInst.RequestsRootOptFolder) Then
                    MsgBox(rpLang("CblvInsMaster", 3, 10) + vbNewLine + vbNewLine + mobjError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
                    mobjError.Number = 0
                    Exit Sub
                End If
            End If
            If rpSettings.ConfigVer.FoldersServerMakeVerFusXcf Then
                ' Writes the application's fus file into the new web root when the version
                ' settings ask for it.
                rpData.SetAppFusFile(mobjDatInst.WebRootFolder)
            End If

            ' CREATE VERSION ===================================================
            If Not mobjDatInst.CopyFiles(lngR) Then
                ' CopyFiles receives lngR, so a role-only build copies with that role number and a
                ' full build copies with 0.
                mobjError.AdoptContent(mobjDatInst.RpError)
                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 2, 1) & mobjError.Number & rpLang("CblvInsMaster", 1, 2, 2))
                Exit Sub
            End If
            ' ==================================================================

            If lngR > 0 Then
                ' A role-only build stops after these items; it skips history, closing and status
                ' 5.
                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 8, 1))
                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 9, 1))
                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 10, 1))
            Else
                With rpSettings.ConfigVer
                    ' When asked before closing, any answer but Yes turns auto-finish off, saves
                    ' that, and leaves the version open.
                    If .CreationAskBeforeCloseVer Then
                        If MsgBox(rpLang("CblvInsMaster", 1, 11, 1) _
                                  & IIf(.FoldersServerOnLine, vbNewLine + vbNewLine + rpLang("CblvInsMaster", 1, 11, IIf(.CreationSkipDadUpdate, 3, 2)), ""), _
                                  MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then
                            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 12, 1))
                            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 13, 1))
                            .CreationAutoFinish = False
                            .Save()
                            Exit Sub
                        End If
                    End If
                End With

                ' CHECK THE WORK FOLDERS ===================================================
                blnExit = IIf(mobjDatInst.ReCopyFiles() = 0, True, False)
                ' blnExit True means carry on closing: it is set when ReCopyFiles returns 0, or
                ' when the user answers anything but Yes to the prompt. Answering Yes keeps it
                ' False and takes the stop branch below.
                If Not blnExit Then
                    If MsgBox(rpLang("CblvInsMaster", 2, 6, 1) + vbNewLine + vbNewLine + _
                              rpLang("CblvInsMaster", 1, 11, 1) + vbNewLine + vbNewLine + _
                              rpLang("CblvInsMaster", 2, 8, 1) + vbNewLine + rpLang("CblvInsMaster", 2, 9, 1) & rpSettings.System_Renamed.FlDevlCopyErrProt, MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then

                        blnExit = True
                    End If
                End If
                ' ==================================================================

                If Not blnExit Then

                    ' Stop branch: lists the steps and where the copy-error protocol is, then
                    ' exits without closing the version.
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 6, 1))
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 7, 1))
                    frmMain.WizardChangeLastButOneItem(rpLang("CblvInsMaster", 2, 8, 1))
                    frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 2, 9, 1) & rpSettings.System_Renamed.FlDevlCopyErrProt)
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 10, 1))

                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 12, 1))
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 13, 1))
                    Exit Sub
                Else
                    ' SETTINGS =====================================================
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 14, 1))
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 1, 1))

                    ' remove the role files
                    mobjDatInst.RemoveRoleFilesFromReplicWork()
                    ' RemoveRoleFilesFromReplicWork gives no result, so its error is read from
                    ' mobjDatInst.RpError.
                    If mobjDatInst.RpError.Number <> 0 Then
                        mobjError.AdoptContent(mobjDatInst.RpError)
                        Exit Sub
                    End If
                End If

                ' CREATE end on the SERVER =====================================================
                frmMain.WizardChangeLastButOneItem(rpLang("CblvInsMaster", 2, 2, 1))
                frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 2, 3, 1))

                If rpSettings.ConfigVer.FoldersServerOnLine Then
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 4, 1))
                Else
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 5, 1))
                End If
                ' A failed history save records error 500 on mobjDatInst.RpError, not on
                ' mobjError, and skips every remaining close step.
                If Not rpSettings.AppSettings.BranchSaveToHistory(rpSettings.ConfigVer.WholeVersCode) Then
                    mobjDatInst.RpError.Number = 500
                    mobjDatInst.RpError.Description = rpLang("CblvInsMaster", 1, 7, 1)
                    frmMain.WizardAddDoneItem(mobjDatInst.RpError.Description)
                Else
                    ' Settings are written only if something marked them changed, for example the
                    ' version numbers from an update install.
                    If rpSettings.AppSettings.Changed Then
                        rpSettings.AppSettings.Save()
                    End If

                    ' =====================================================
                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 11, 1))

                    ' INSTALL CONFIG, MENUS and MYMAIN.JS
                    If Not mobjDatInst.SetMainHistoryFiles() Then
                        ' Main history files (config, menus, main script) must install before the
                        ' server login and the version close below.
                        mobjError.AdoptContent(mobjDatInst.RpError)
                        frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 1, 2, 1) & mobjError.Number & rpLang("CblvInsMaster", 1, 2, 2))
                        Exit Sub
                    End If

                    ' initiate the version
                    frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 2, 13, 1))
                    With rpSettings.AppSettings
                        ' Blank DAD or web directory values clear their flags, so the login below
                        ' receives "" for them instead of whitespace.
                        If .BasicServerFoldersSrvName <> "" And rpSettings.ConfigVer.FoldersServerOnLine Then
                            If .BasicServerFoldersDadDirBln And Trim(.BasicServerFoldersDadDirVal) = "" Then
                                .BasicServerFoldersDadDirBln = False
                            End If
                            If .BasicServerFoldersWebDirBln And Trim(.BasicServerFoldersWebDirVal) = "" Then
                                .BasicServerFoldersWebDirBln = False
                            End If
                            If .BasicServerFoldersWebDirBln Then
                                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 13, 2))
                            End If
                            ' The login receives a DAD or web directory only when its flag is set;
                            ' a failed login is reported but does not stop the close.
                            If rpU.CheckServerLogin(True, IIf(.BasicServerFoldersDadDirBln, .BasicServerFoldersDadDirVal, ""), _
                                                    IIf(.BasicServerFoldersWebDirBln, .BasicServerFoldersWebDirVal, ""), "", True) Then

                                If rpSettings.ConfigVer.CreationSkipDadUpdate Then
                                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 13, 3))
                                Else
                                    frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 14, 1))
                                End If
                            Else
                                ' DAD or WEB problem
                                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 12, 1))
                            End If
                        Else
                            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 2, 14, 2))
                        End If
                    End With

                    With rpSettings
                        ' Marks the last version (index VersionsCount - 1) with the folder setting
                        ' as lowercase "true" or "false".
                        .AppSettings.VersionsVersionSetProperty( _
                            .AppSettings.VersionsCount - 1, _
                            "server-change", _
                            LCase(CStr(.ConfigVer.FoldersServerMakeVerFolder)))
                    End With

                    ' The version is closed only after history, settings and server steps are
                    ' done; status 5 then marks the build finished for StartDoing's check.
                    rpSettings.AppSettings.MICloseTheVersion()

                    rpSettings.SetStatusDone("5")
                    '------------------------------------------------------------
                End If
            End If

        End If
        Exit Sub

    End Sub

    Private Function CheckInstallVers() As Boolean

    End Function

#Region "_CMainCLASS"

    ''' <summary>
    ''' Returns mobjError as it is at the time of the call; some helpers assign a new error object
    ''' to mobjError instead of adopting into it.
    ''' </summary>
    Public ReadOnly Property RpError() As CError Implements _CMainCLASS.RpError
        Get
            Return mobjError
        End Get
    End Property

    ''' <summary>
    ''' Read by StartDoing through mstrParams to pick the install job.
    ''' </summary>
    Public Property Parameters() As String Implements _CMainCLASS.Parameters
        Get
            Return mstrParams
        End Get
        Set(ByVal Value As String)
            mstrParams = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Installs basic and custom updates into strToFolder; with no folder given, the target comes
    ''' from the online setting. Returns True without work when basic updates are off and custom
    ''' updaters are off or none are defined.
    ''' </summary>
    Private Function InstallUpdate(Optional ByVal strToFolder As String = "",
                                   Optional ByVal blnByVersion As Boolean = False,
                                   Optional ByVal strOffLineReqsFolder As String = "") As Boolean

        Dim blnOk As Boolean = False
        Dim blnInstCustomUp As Boolean

        ' An empty folder means a stand-alone update run from StartDoing, so the start item is
        ' shown; InstallVersion always passes its web root.
        If strToFolder = "" Then
            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 7))
        End If

        With rpSettings.AppSettings

            If strToFolder = "" Then
                ' Online targets the server web root without a request folder; offline targets the
                ' web and requests subfolders of the update replica folder.
                If .BasicServerFoldersIsOnLine Then
                    strToFolder = .BasicServerFoldersWebRoot
                    strOffLineReqsFolder = ""
                Else
                    strToFolder = .BasicReplicFoldersUpdate & "\" & rpSettings.System_Renamed.SfWeb
                    strOffLineReqsFolder = .BasicReplicFoldersUpdate & "\" & rpSettings.System_Renamed.SfRequests
                End If
            End If

            ' = BASIC + CUSTOM UPDATES CHECK ========================================================================

            blnInstCustomUp = (Not .BasicActuOff And _
                               rpUpdater.GetAvailableAreaVersionNo("brimeria", False, _
                                                                   IIf(.BasicActuBetaV, "all", "no")) _
                                                                                     > .BasicVersionOfBrimeria)

            ' Parsed as BasicActuOff And (CustUpdatersOff Or no nodes); if basic is off but custom
            ' updaters exist, only the custom part runs.
            If .BasicActuOff And (.CustUpdatersOff Or .CustUpdaterGetNodeList.length = 0) Then
                ' basic OFF, customUpdaters OFF OR customUpdaters not defined
                blnOk = True
            Else
                ' BASIC UPDATE ==============================================================
                If Not .BasicActuOff Then
                    ' The local updater folders must be current before the download map copies
                    ' from them.
                    If Not CheckReplicUpdaterFolders() Then Exit Function
                    If Not CopyUpdateFiles(strToFolder, blnByVersion, strOffLineReqsFolder) Then Exit Function
                End If

                ' CUSTOM UPDATES ============================================================
                If Not InstallCustomUpdates(strToFolder, strOffLineReqsFolder, blnByVersion) Then Exit Function

                ' DONE ======================================================================
                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 8))

                ' Reached only when every enabled part succeeded; any failure above leaves the
                ' default False.
                blnOk = True
            End If
        End With

        Return blnOk

    End Function

#Region "BASIC UPDATES"

#Region "INSTALL"
    ''' <summary>
    ''' Called with no area, it recurses in fixed order (intranet beta-only, intranet normal with
    ''' defaults, brimeria beta-only, brimeria normal with defaults) and stops at the first failure.
    ''' Called with an area, it brings that local folder up to the available version and records the
    ''' new version.
    ''' </summary>
    Private Function CheckReplicUpdaterFolders( _
                            Optional strAreaType As String = "", _
                            Optional strBeta As String = "no", _
                            Optional ByVal blnIncludeDef As Boolean = False) As Boolean

        Dim blnOk As Boolean = False

        ' 1. call all UPDATES
        If strAreaType = "" Then

            If Not CheckReplicUpdaterFolders("intranet", "only") Then Exit Function
            If Not CheckReplicUpdaterFolders("intranet", "no", True) Then Exit Function

            If Not CheckReplicUpdaterFolders("brimeria", "only") Then Exit Function
            If Not CheckReplicUpdaterFolders("brimeria", "no", True) Then Exit Function

            blnOk = True

            Return blnOk
        End If

        ' 2. install updates for single AREA and BETA
        Dim strFolder As String
        Dim lngReplVers As Long
        Dim lngGetVers As Long
        Dim lngNextVers As Long

        If strBeta = "only" Then
            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 4) & " [" & strAreaType & "]...")
        End If

        ' Beta-only content goes into a beta subfolder of the area folder; the "no" pass uses the
        ' area folder itself.
        strFolder = rpData.WorkFolder & "\" & rpSettings.System_Renamed.SfUpdater & "\" & strAreaType _
                    & IIf(strBeta = "only", "\" & rpSettings.System_Renamed.SfBeta, "")

        lngGetVers = rpUpdater.GetAvailableAreaVersionNo(strAreaType, blnIncludeDef, strBeta)

        ' Any beta value other than "no" reads and writes the beta version slot.
        lngReplVers = rpSettings.GetFusAreaVersion(strAreaType, (strBeta <> "no"))

        lngNextVers = lngReplVers + 1
        ' Example: replicated 3, available 5, default 4 with defaults included gives a full
        ' InstallFolder; with default 2 it updates from version 4. Either way the stored version
        ' becomes 5.
        If lngReplVers < lngGetVers Then

            If lngReplVers < rpUpdater.GetAreaDefaultVersionNo(strAreaType) _
                And blnIncludeDef Then
                blnOk = rpUpdater.InstallFolder(strAreaType, strFolder, True, strBeta)
            Else
                blnOk = rpUpdater.UpdateFolder(strAreaType, strFolder, lngNextVers, True, strBeta)
            End If
            If blnOk Then
                rpSettings.SetFusAreaVersion(strAreaType, lngGetVers, False, (strBeta <> "no"))
            Else
                ' ELSE FAILED
                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 5) & " [" & strAreaType & "]")
                With mobjError
                    ' Error 508 carries the updater's own error text after the localized message.
                    .AdoptContent(bdGenerateError(508, rpLang("CblvInsMaster", 3, 5) & " [" & strAreaType & "]. " & rpUpdater.sError, "CblvInsMaster", "CheckReplicUpdaterFolders", ""))
                End With
                Exit Function
            End If

        End If

        ' Only the "no" pass adds the done-item, so each area reports completion once after its
        ' beta and normal passes.
        If strBeta = "no" Then
            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 6))
        End If

        blnOk = True

        Return blnOk

    End Function
#End Region

    ''' <summary>
    ''' For intranet and then brimeria, copies files by the download map when the available version
    ''' is above the installed one, starting from installed + 1, then raises the installed number to
    ''' the available one. Brimeria goes to a brimeria subfolder of the target. A brimeria failure
    ''' leaves the intranet number already raised.
    ''' </summary>
    Private Function CopyUpdateFiles(ByVal strToWebFolder As String, _
                                     Optional ByVal blnByVersion As Boolean = False, _
                                     Optional ByVal strOffLineReqsFolder As String = "") As Boolean

        Dim lngFilesCount As Long
        Dim blnOk As Boolean
        Dim strFromFolder As String = rpData.WorkFolder & "\" & rpSettings.System_Renamed.SfUpdater & "\"
        Dim strWebFolder As String = rpSettings.AppSettings.GetWebDirBySetts(blnByVersion)
        Dim strErrPart As String
        Dim strError As String
        Dim strPr As String
        Dim strSuf As String
        Dim blnReplaceBet As Boolean
        Dim blnReplaceIntra As Boolean

        ' 1. COPY FOR INTRANET ======================================================================================
        blnOk = False
        With rpSettings.AppSettings
            '----------------------------------------------------------------------------
            If rpUpdater.GetAvailableAreaVersionNo("intranet", False, _
                                                    IIf(.BasicActuBetaV, "all", "no")) > .BasicVersionOfIntranet Then

                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 1) & "intranet...")

                blnOk = rpUpdater.SetFilesByDownloadMap( _
                                "intranet", _
                                strFromFolder & "intranet", _
                                strToWebFolder, _
                                ( _
                                .BasicVersionOfIntranet + 1 _
                                ), strWebFolder, _
                    strOffLineReqsFolder, IIf(.BasicActuBetaV, "all", "no"))

                If Not blnOk Then
                    ' On failure mobjError is replaced by a new error object and False is
                    ' returned; later areas are not attempted.
                    mobjError = bdGenerateError(999, rpUpdater.sError, "CdatUpdater", "SetFilesByDownloadMap", "")
                    Exit Function
                End If

                ' Only the in-memory setting changes here; it is persisted later when the caller
                ' saves AppSettings.
                .BasicVersionOfIntranet = rpUpdater.GetAvailableAreaVersionNo("intranet", False, _
                                                                              IIf(.BasicActuBetaV, "all", "no"))
                frmMain.WizardChangeLastItem("intranet" & rpLang("CblvInsMaster", 3, 2, 1))

            End If
        End With

        ' 2. COPY FOR BRIMERIA =========================================================================================

        blnOk = False
        With rpSettings.AppSettings
            '----------------------------------------------------------------------------

            If rpUpdater.GetAvailableAreaVersionNo("brimeria", False, _
                                                        IIf(.BasicActuBetaV, "all", "no")) > .BasicVersionOfBrimeria Then

                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 1) & "brimeria...")

                blnOk = rpUpdater.SetFilesByDownloadMap( _
                                "brimeria", _
                                strFromFolder & "brimeria", _
                                strToWebFolder & "\brimeria", _
                                ( _
                                   .BasicVersionOfBrimeria + 1 _
                                ), strWebFolder, _
                    strOffLineReqsFolder, IIf(.BasicActuBetaV, "all", "no"))

                If Not blnOk Then
                    mobjError = bdGenerateError(999, rpUpdater.sError, "CdatUpdater", "SetFilesByDownloadMap", "")
                    Exit Function
                End If

                .BasicVersionOfBrimeria = rpUpdater.GetAvailableAreaVersionNo("brimeria", False, _
                                                                           IIf(.BasicActuBetaV, "all", "no"))
                frmMain.WizardChangeLastItem("brimeria" & rpLang("CblvInsMaster", 3, 2, 1))
            End If
        End With
        ' =====================================================================================================
        ' close, done
        blnOk = True

        Return blnOk

    End Function

#End Region

#Region "CUSTOM UPDATES"

#Region "INSTALL"
    ''' <summary>
    ''' Installs every custom updater whose server offers a newer version, updating its local folder
    ''' and copying files to strToFolder plus the node's target. New version numbers are written
    ''' back to the nodes only after all of them succeed.
    ''' </summary>
    Private Function InstallCustomUpdates(ByVal strToFolder As String, _
                                Optional strOffLineReqsFolder As String = "", _
                                Optional ByVal blnByVersion As Boolean = False) As Boolean

        Dim colUpd As MSXML2.IXMLDOMNodeList = rpSettings.AppSettings.CustUpdaterGetNodeList()
        Dim objUpd As New CdatUpdater
        Dim blnOk As Boolean
        Dim lngNextVers As Long
        Dim lngReplVers As Long
        Dim lngVerArr() As Long = {}
        Dim lngV As Long
        Dim strFolder As String
        Dim strArea As String
        Dim strName As String
        Dim strWebTarget As String = ""
        Dim blnAsBr As Boolean

        Dim strError As String
        Dim strErrPart As String
        Dim strPr As String
        Dim strSuf As String
        Dim strUrl_Intra As String
        Dim strWebFolder As String = rpSettings.AppSettings.GetWebDirBySetts(blnByVersion)

        blnOk = True

        ' With no updater nodes or no available updates, the result is True; after that point it
        ' is False unless the loop completes.
        If colUpd.length = 0 Then
            Return blnOk ' no customUpdaters defined, that's all
        End If

        If Not rpSettings.AnyAvailableUpdates(, , True) Then Return blnOk
        blnOk = False

        ' From this point an empty target, or custom updaters switched off, returns False.
        If strToFolder = "" Then Exit Function ' no updates, not toFolder defined

        With rpSettings.AppSettings

            If .CustUpdatersOff Then Exit Function ' no customUpdaters updates

            ' UPDATES (VERSIONS)
            If .BasicServerFoldersSrvName <> "" _
                And IIf(blnByVersion, rpSettings.ConfigVer.FoldersServerOnLine, .BasicServerFoldersIsOnLine) Then
                ' A web target is used only with a server name, the relevant online flag, and a
                ' set, non-blank web directory; otherwise it stays "".
                If .BasicServerFoldersWebDirBln _
                    And Trim(.BasicServerFoldersWebDirVal) <> "" Then strWebTarget = .BasicServerFoldersWebDirVal
            End If

            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 3))
            ' One slot per node; 0 means the node was not updated and keeps its stored version.
            ReDim lngVerArr(colUpd.length - 1)

            For lngV = 0 To colUpd.length - 1

                strUrl_Intra = objUpd.DownloadUrl
                If strUrl_Intra <> .CustUpdaterGetProperty(lngV, "server") Then
                    objUpd = New CdatUpdater
                    objUpd.DownloadUrl = .CustUpdaterGetProperty(lngV, "server")
                End If
                strName = .CustUpdaterGetProperty(lngV, "name")
                strArea = .CustUpdaterGetProperty(lngV, "area")
                blnAsBr = .CustUpdaterGetProperty(lngV, "as-br-transf") = "true"
                lngReplVers = rpU.ConvStrToLngLng(.CustUpdaterGetProperty(lngV, "version"))

                lngVerArr(lngV) = 0

                If objUpd.GetAvailableAreaVersionNo(strArea, True, IIf(.CustUpdatersBetaV, "all", "no")) > lngReplVers Then
                    '-------------------------------------------------------------------------------------------------

                    lngVerArr(lngV) = _
                        objUpd.GetAvailableAreaVersionNo(strArea, True, IIf(.CustUpdatersBetaV, "all", "no"))

                    ' The local folder for each updater is named after its name property under the
                    ' updater subfolder of the application system folder.
                    frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 3, 1) & "   [" & strName & "] ...")

                    strFolder = .BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfUpdater & "\" & strName
                    If Not rpU.MakeFolderWay(strFolder) Then Exit Function

                    If Not blnAsBr Then

                        ' Example: default version 3 with replicated 5 updates from version 6;
                        ' with replicated 1 it does a full install instead.
                        If objUpd.GetAreaDefaultVersionNo(strArea) <= lngReplVers Then
                            blnOk = objUpd.UpdateFolder(strArea, _
                                                    strFolder, _
                                                    lngReplVers + 1, True, IIf(.CustUpdatersBetaV, "all", "no"))
                        Else
                            blnOk = objUpd.InstallFolder(strArea, _
                                                    strFolder, True, IIf(.CustUpdatersBetaV, "all", "no"))
                        End If

                        If Not blnOk Then
                            ' ELSE FAILED
                            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 9, 1) & " [" & strName & "]")
                            mobjError.AdoptContent(bdGenerateError(508, rpLang("CblvInsMaster", 3, 5) & " [" & strName & "]. " & objUpd.sError, "CblvInsMaster", "CheckReplicUpdaterFolders", ""))
                            Exit Function
                        Else
                            ' The download map starts at replicated + 1, the same point the
                            ' incremental update used.
                            blnOk = objUpd.SetFilesByDownloadMap(strArea, _
                                strFolder, strToFolder & .CustUpdaterGetProperty(lngV, "target"), _
                            ( _
                                 lngReplVers + 1 _
                            ), strWebTarget, strOffLineReqsFolder, IIf(.CustUpdatersBetaV, "all", "no"))

                            If Not blnOk Then Exit Function
                        End If
                    Else
                        ' Branch-transfer updaters cannot run when an offline request folder is in
                        ' use, so that combination fails with error 963.
                        If strOffLineReqsFolder <> "" Then
                            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 9, 1) & " [" & strName & "]")
                            mobjError = bdGenerateError(963, _
                                    rpLang("CblvInsMaster", 3, 9, 1) & _
                                    " [" & strName & "]" & vbNewLine + vbNewLine + _
                                    rpLang("CblvInsMaster", 3, 11, 1), _
                                "CblvInsMaster", "InstallCustomUpdates", "")
                            Exit Function
                        Else

                            ' A node never installed (version 0) transfers from 0; otherwise from
                            ' the next version after the stored one.
                            If Not objUpd.UpdateAreaBranchTransfer(strArea, IIf(lngReplVers = 0, 0, lngReplVers + 1), IIf(.CustUpdatersBetaV, "all", "no")) Then

                                frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 9, 1) & " [" & strName & "]")
                                mobjError.AdoptContent(bdGenerateError(508, rpLang("CblvInsMaster", 3, 5) & " [" & strName & "]. " & objUpd.sError, "CblvInsMaster", "CheckReplicUpdaterFolders", ""))
                                Exit Function
                            End If

                        End If
                    End If

                    frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 3, 1) & strName & "...")
                End If
            Next

            ' Any Exit Function in the loop above skips this write-back, so a failure leaves every
            ' node's stored version unchanged, even for nodes already copied.
            For lngV = 0 To UBound(lngVerArr)
                If lngVerArr(lngV) > 0 Then
                    .CustUpdaterSetProperty(lngV, "version", CStr(lngVerArr(lngV)))
                End If
            Next

        End With

        If strToFolder = "" Then
            frmMain.WizardChangeLastItem(rpLang("CblvInsMaster", 3, 8))
        End If

        blnOk = True

        Return blnOk

    End Function
#End Region

#End Region

#Region "ICONS INSTALL"

    ''' <summary>
    ''' Downloads the pack's files into the local icons folder, registers the pack in the custom
    ''' register, then copies PNG files to icons/g-01 and SVG files to brimeria/images/ico/svg. The
    ''' first failing step stops the rest, and only full success returns True.
    ''' </summary>
    Private Function InstallIconPack(ByVal strPackGroupName As String) As Boolean

        Dim strTargetIcons As String
        Dim strWebFolder As String
        Dim blnOk As Boolean
        Dim strFiles As String
        Dim arrFiles() As String
        Dim arrPngFiles() As String
        Dim arrSvgFiles() As String
        Dim strLPart As String
        Dim bln2Part As Boolean
        Dim lngR As Long
        Dim strRootFoldToFusCheck As String

        strWebFolder = rpSettings.AppSettings.GetWebDirBySetts()

        blnOk = False

        If strPackGroupName = "" Then Exit Function
        ' An admin login is required before anything is downloaded.
        If Not rpU.CheckAdminServerLogin() Then Exit Function

        arrFiles = GetIconPackFileList(strPackGroupName)
        If arrFiles Is Nothing Then Exit Function
        ' Files are first fetched into icons\<pack> under the updater folder of the system replica
        ' folder; the copies below read from there.
        strTargetIcons = rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & _
                        rpSettings.System_Renamed.SfUpdater
        strTargetIcons = strTargetIcons & "\" & rpSettings.System_Renamed.SfIcons & "\" & strPackGroupName

        ' copy to App Updater folder
        mobjDatInst.CopyFileList(arrFiles, _
                                   rpSettings.System_Renamed.OthAdminAppIconsDownRef & "/" & strPackGroupName, _
                                   strTargetIcons, "", "/", "\", True, False, False)

        frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 7))

        ' Both arrays start empty so AddStringToArray can grow them from zero.
        ReDim arrPngFiles(-1)
        ReDim arrSvgFiles(-1)

        ' Each png entry goes to the PNG list; if the next entry is svg, the index skips ahead and
        ' that svg goes to the SVG list, otherwise the png entry itself goes there too. Example:
        ' png/a.png, svg/a.svg, png/b.png gives PNG a.png and b.png, and SVG a.svg and b.png.
        ' Entries reached with any other prefix are skipped.
        For lngR = 0 To UBound(arrFiles)
            If rpU.SubstrBefore(arrFiles(lngR), "/") = "png" Then
                rpU.AddStringToArray(arrPngFiles, arrFiles(lngR))
                bln2Part = False
                If lngR < UBound(arrFiles) Then
                    If rpU.SubstrBefore(arrFiles(lngR + 1), "/") = "svg" Then
                        bln2Part = True
                    End If
                End If
                If bln2Part Then
                    lngR = lngR + 1
                End If
                rpU.AddStringToArray(arrSvgFiles, arrFiles(lngR))
            End If
        Next

        frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 1) & rpSettings.System_Renamed.SfIcons & "/" & strPackGroupName)

        ' The copy root follows the same online or offline choice as InstallUpdate.
        If rpSettings.AppSettings.BasicServerFoldersIsOnLine Then
            strRootFoldToFusCheck = rpSettings.AppSettings.BasicServerFoldersWebRoot
        Else
            strRootFoldToFusCheck = rpSettings.AppSettings.BasicReplicFoldersUpdate & "\" & rpSettings.System_Renamed.SfWeb
        End If

        strLPart = "\"
        ' Target paths use "/" when the root is an http or ftp path and "\" otherwise.
        If rpU.IsItHttpPath(strRootFoldToFusCheck) Or LCase(Left(strRootFoldToFusCheck, 4) = "ftp:") Then strLPart = "/"

        ' The register is written first, so the copies run only after the pack is registered.
        If Not SetIconCustReg(strPackGroupName, _
                          strRootFoldToFusCheck & _
                          "/icons/g-01") Then

            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 5) & " (icons/g-01/icons-custom-register.xml)")

        ElseIf Not mobjDatInst.CopyFileList(arrPngFiles, _
                       strTargetIcons, _
                       strRootFoldToFusCheck & _
                       "/icons/g-01", strWebFolder, "\", strLPart, False, False, True) Then

            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 5))

        ElseIf Not mobjDatInst.CopyFileList(arrSvgFiles, _
                       strTargetIcons, _
                       strRootFoldToFusCheck & _
                       "/brimeria/images/ico/svg", strWebFolder, "\", strLPart, False, False, True) Then

            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 5))

        Else
            blnOk = True

            ' successful
            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 2, 1))

            frmMain.WizardAddDoneItem(rpLang("CblvInsMaster", 3, 8))

        End If

        Return blnOk

    End Function

    ''' <summary>
    ''' Returns Nothing when the name is empty or the register fails to load; otherwise returns one
    ''' entry per icon plus one extra svg entry per colorable icon, each shaped as
    ''' "&lt;type&gt;/&lt;name&gt;.&lt;type&gt;".
    ''' </summary>
    Private Function GetIconPackFileList(ByVal strPackName As String) As String()

        Dim strIcon As String
        Dim strXPath As String
        Dim strExt As String
        Dim arrFiles() As String = {}
        Dim lngFiles As Long
        Dim lngNodes As Long
        Dim lngI As Long = 0
        Dim objNL As MSXML2.IXMLDOMNodeList
        Dim objNodEl As MSXML2.IXMLDOMElement

        GetIconPackFileList = Nothing

        If strPackName = "" Then Exit Function

        ' LOAD THE XML
        With mobjIcnReg
            If Not .Load("quavarel-icons-reg") Then
                mobjError.AdoptContent(mobjIcnReg.RpError)
                Exit Function
            End If
        End With
        ' SELECT THE NODELIST -------------------------------------------------
        strXPath = "/icons-register/group[@name='" & strPackName & "']/icon[@name[.!='']"
        ' The XPath's icon predicate is left open so either ending can close it; for pack x, one
        ' query counts icons matching @colorable='true' and the other selects all icons with a
        ' non-empty name.
        lngFiles = mobjIcnReg.SelectNodes(strXPath & " and @colorable='true']").length
        objNL = mobjIcnReg.SelectNodes(strXPath & "]")
        ' ---------------------------------------------------------------------
        If lngFiles > 0 Or objNL.length > 0 Then
            ' Example: three icons, one colorable, give four slots.
            ReDim arrFiles(objNL.length + lngFiles - 1)
            For Each objNodEl In objNL
                '--------------------------------------------------------
                strExt = rpU.GetAttribute(objNodEl, "type")
                ' Icons without a type attribute are listed as png.
                If strExt = "" Then strExt = "png"

                arrFiles(lngI) = strExt & "/" _
                                        & objNodEl.getAttribute("name") _
                                        & "." & strExt
                lngI = lngI + 1

                ' 2 PART PACK FOR ICON ------------------------------------
                If rpU.GetAttribute(objNodEl, "colorable") = "true" Then
                    arrFiles(lngI) = "svg/" _
                                        & objNodEl.getAttribute("name") & ".svg"
                    lngI = lngI + 1
                End If

            Next
        End If

        ' When no icons match, the result is an empty array, not Nothing.
        Return arrFiles

    End Function

    ''' <summary>
    ''' Builds the custom register, placing the pack's group from mobjIcnReg into it, saves it
    ''' locally and copies it to strToTargetIconFolder; returns False if saving or copying fails or
    ''' anything throws.
    ''' </summary>
    Private Function SetIconCustReg( _
                        ByVal strPackName As String, _
                        ByVal strToTargetIconFolder As String) As Boolean

        Dim strXp As String

        strXp = "/icons-register/group[@name='" & strPackName & "']"

        Try
            Dim objXmlIFR As New CdatXML

            ' LOAD/CREATE custom-register.xml
            With objXmlIFR
                ' Offline always starts from an empty register; online first tries the server copy
                ' and falls back to an empty one.
                .SetAsNew("quavarel-icons-creg")
                If Not rpU.ClientOnLine Then
                    .InsertDocumentElement("icons-register")
                Else
                    If Not .LoadDom(rpSettings.AppSettings.BasicServerFoldersSrvName & "/" & _
                                    rpSettings.System_Renamed.SfIcons & "/g-01/" & .FileName) Then
                        .InsertDocumentElement("icons-register")
                    End If
                End If
                ' if the pack exists there, remove it
                If .SelectSingleNode(strXp) Is Nothing = False Then
                    .DocumentElement.removeChild(.SelectSingleNode(strXp))
                End If
                ' COPY the node to the XML
                .DocumentElement.appendChild( _
                    mobjIcnReg.SelectSingleNode(strXp).cloneNode(True))

                ' The saved file goes under the updater folder of the system replica folder, and
                ' that local copy is the one sent to the target.
                SetIconCustReg = _
                .SaveAs(rpSettings.AppSettings.BasicReplicFoldersSystem & _
                        "\" & rpSettings.System_Renamed.SfUpdater & _
                        "\" & .FileName)

                If SetIconCustReg Then
                    ' XML SAVED, CONTINUE: COPY IT TO THE TARGET
                    ' OTHERWISE RETURN FALSE - ERROR
                    If Not rpU.CopyFile(.Folder & "\" & .FileName, _
                             strToTargetIconFolder & "\" & .FileName) Then
                        ' A failed copy turns an otherwise successful save into False.
                        SetIconCustReg = False
                        Exit Function
                    End If
                End If

            End With
        Catch ex As Exception
            SetIconCustReg = False
        End Try

    End Function

#End Region

End Class
