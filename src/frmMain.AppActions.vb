' Gathers the main form's application actions, most of them run from toolbar buttons, and all of
' them work on the application settings held in rpSettings. Nearly every action first checks that
' settings are loaded, and wizard actions also check for a settings file path, showing a localized
' message through rpLang when a check fails. Wizard actions share one pattern: build a step
' object, register it with rpFrmLdr.Wizard, start it, then pass its RpError to ReadPossibleError,
' which reports it and clears the wizard stop flag. Preview actions rewrite init-preview.xml in
' the viewer folder before opening an HTML page, and navigation to a designer reference goes
' through ShowXdsDsgRef. With Option Compare Text, every string equality test in this file ignores
' case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Imports System.Diagnostics

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the version-creation wizard, passing blnFromBegining to StartWizard, only when settings
    ''' are loaded and name a file. The view is refreshed before any wizard error is shown, the
    ''' reverse of the order used in StartNewAppWizard.
    ''' </summary>
    Private Sub CreateVersion(Optional ByRef blnFromBegining As Boolean = False)
        Dim objCreateVer As _CStepsCLASS
        If Not rpSettings.AppSettings.Loaded Then
            MsgBox(rpLang("frmMain", 1, 7, 1, False, "", False) & " " & rpLang("frmMain", 1, 7, 2, False, "", False), , rpData.Caption)
        Else
            If rpSettings.AppSettings.FolderAndFile = "" Then
                MsgBox(rpLang("frmMain", 1, 8, 1, False, "", False), , rpData.Caption)
            Else
                ' The step object must be registered with the shared wizard before StartWizard
                ' runs, so the wizard drives this object's steps.
                objCreateVer = New CStepsCreateVersion
                rpFrmLdr.Wizard.SetStepReference(objCreateVer)
                objCreateVer.StartWizard(blnFromBegining)
                RefreshView(False)
                ReadPossibleError(objCreateVer.RpError)
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Runs the update-install wizard under the same two preconditions as CreateVersion, but does
    ''' not refresh the view afterwards.
    ''' </summary>
    Private Sub UpdateWeb()
        Dim objWebUpdate As _CStepsCLASS
        If Not rpSettings.AppSettings.Loaded Then
            MsgBox(rpLang("frmMain", 1, 7, 1, False, "", False) & " " & rpLang("frmMain", 1, 7, 3, False, "", False), , rpData.Caption)
        Else
            If rpSettings.AppSettings.FolderAndFile = "" Then
                MsgBox(rpLang("frmMain", 1, 8, 1, False, "", False), , rpData.Caption)
            Else
                objWebUpdate = New CStepsUpdateInstall
                rpFrmLdr.Wizard.SetStepReference(objWebUpdate)
                objWebUpdate.StartWizard(False)
                ' Because of Option Compare Text, a status of "None" or "NONE" also hides the
                ' update alert.
                If rpSettings.UpdateStatus = "none" Then
                    HideAppUpdateAlert()
                End If
                ReadPossibleError(objWebUpdate.RpError)
            End If
        End If
    End Sub
    
    'DOC: This merges xds only files
    Function SetXDSInputs() As Boolean
        Dim objMerge As _CStepsCLASS
        If Not rpSettings.AppSettings.Loaded Then
            MsgBox(rpLang("frmMain", 1, 9, 1, False, "", False), , rpData.Caption)
        Else
            objMerge = New CStepsPrepareMergeXdsOnly
            rpFrmLdr.Wizard.SetStepReference(objMerge)
            objMerge.StartWizard(False)
            If objMerge.RpError.Number = 0 Then
                SetXDSInputs = True
            Else
                ReadPossibleError(objMerge.RpError)
            End If
        End If
    End Function
    
    'NOTE: This was part. replic-creator:
    Private Sub SeparActionsCompile()
        Dim objComplActions As _CStepsCLASS
        MsgBox("The action compilation was removed from replicator principes.")
    End Sub

    Private Sub StartNewAppWizard()
        Dim objNewApp As _CStepsCLASS
        If Not rpSettings.AppSettings.Loaded Then
            MsgBox(rpLang("frmMain", 1, 11, 1, False, "", False), , rpData.Caption)
        Else
            objNewApp = New CStepsInitNewApplication
            rpFrmLdr.Wizard.SetStepReference(objNewApp)
            objNewApp.StartWizard(False)
            ReadPossibleError(objNewApp.RpError)
            ' The view is refreshed only after any wizard error has been shown.
            RefreshView(False)
        End If
    End Sub
    
    ''' <summary>
    ''' Recopies installation files when settings are loaded and rpSettings allows it. Otherwise the
    ''' reason is read from rpSettings.RpError.
    ''' </summary>
    Private Sub ReCopyInstall()
        Dim intReturn As Integer
        Dim objInstalData As New CDatInstall
        Dim fsoFiles As Object
        If Not rpSettings.AppSettings.Loaded Then
            MsgBox(rpLang("frmMain", 2, 1, 1), MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            If Not rpSettings.IsPossibleToStartRecopyInstall Then
                ReadPossibleError(rpSettings.RpError)
            Else
                ' ReCopyFiles returns 0 on success, and any other value is shown to the user as a
                ' code. For example, a return of 3 is appended right after the first message text.
                intReturn = objInstalData.ReCopyFiles()
                If intReturn = 0 Then
                    MsgBox(rpLang("frmMain", 2, 2, 1) & vbCrLf & vbCrLf & rpLang("frmMain", 2, 2, 2), MsgBoxStyle.OkOnly, rpData.Caption)
                    ' The roles subfolder under the version folder is deleted only after a
                    ' successful recopy. Errors from the deletion, such as a missing folder, are
                    ' ignored, and normal error handling is restored at once.
                    fsoFiles = CreateObject("Scripting.FileSystemObject")
                    On Error Resume Next
                    fsoFiles.DeleteFolder(rpSettings.ConfigVer.FoldersVersion & "\" & rpSettings.System_Renamed.SfRoles)
                    On Error GoTo 0
                    MsgBox(rpLang("frmMain", 2, 3, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                Else
                    MsgBox(rpLang("frmMain", 2, 4, 1) & intReturn & vbCrLf & rpLang("frmMain", 2, 4, 2), MsgBoxStyle.OkOnly, rpData.Caption)
                End If
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Shows the settings detail dialog modally, then clears AppSettsDetailLoaded and refreshes the
    ''' view with True.
    ''' </summary>
    Sub ShowDetailWindow()
        If rpSettings.AppSettings.Loaded Then
            rpFrmLdr.AppSettsDetail.ShowDialog()
            rpFrmLdr.AppSettsDetailLoaded = False
            RefreshView(True)
        Else
            MsgBox(rpLang("frmMain", 2, 5, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        End If
        ' Runs in both branches, so the last-settings list is updated with the current path and
        ' customer values even when no settings are loaded.
        rpData.InitLastAppSettFile(rpSettings.AppSettings.FolderAndFile, rpSettings.AppSettings.BasicCustomerName, rpSettings.AppSettings.BasicCustomerDivision)
    End Sub
    
    'RP_Modify: Add Begin
    'DOC: Visualize new wizard used for app-settings detail and app development:
    Private Sub ShowSqlSelMaker()
        If rpSettings.AppSettings.Loaded Then
            frmSqlSelectMaker.ShowDialog()
        Else
            MsgBox(rpLang("frmMain", 2, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        End If
    End Sub
    
    'DOC: This allow users to change which branch should be treated as dev<br />
    Private Sub ShowDevBranches()
        MsgBox("I'm afraid devBranches are no longer supported.", MsgBoxStyle.OkOnly, rpData.Caption)
    End Sub
    
    ''' <summary>
    ''' Runs the xds-only merge first and goes on only if it succeeded. The reference maker opens
    ''' only if rpSettings then allows creation, and otherwise the rpSettings error is reported.
    ''' </summary>
    Private Sub ShowRefMaker()
        If Not SetXDSInputs() Then
            Exit Sub
        End If
        If rpSettings.IsPossibleToStartCreation(False) Then
            rpFrmLdr.RefMaker.ShowDialog()
        Else
            ReadPossibleError(rpSettings.RpError)
        End If
    End Sub
    'RP_Modify: Add End
    
    Sub ShowComplAnalyseWindow(Optional ByRef blnSkipOpening As Boolean = False)
        ' With blnSkipOpening True, the analysis dialog is shown directly and modally, and any
        ' reference the user picked in it is opened in the designer. With the default False, the
        ' request goes through the Opening form with "not-complete-xds", unless that form is
        ' already visible.
        If rpSettings.AppSettings.Loaded Then
            If blnSkipOpening Then
                rpFrmLdr.CmpAnalyse.ShowDialog()
                If rpFrmLdr.CmpAnalyse.RefToShow <> "" Then
                    ShowXdsDsgRef(rpFrmLdr.CmpAnalyse.RefToShow)
                End If
            Else
                If Not rpFrmLdr.Opening.Visible Then
                    rpFrmLdr.Opening.ProcedeShow("not-complete-xds")
                End If
            End If
        Else
            MsgBox(rpLang("frmMain", 2, 7, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        End If
    End Sub
    
    ''' <summary>
    ''' Needs PrepareDefPreview to succeed first, because that call sets mstrPath. The error list
    ''' file is then copied from the develop subfolder of the last version into the viewer folder,
    ''' where error-preview.htm is opened.
    ''' </summary>
    Sub ShowErrorListWindow()
        If PrepareDefPreview() Then
            If rpU.CopyFile(rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & rpSettings.AppSettings.VersionsLastVersionPropertyValue("subfolder") & "\" & rpSettings.System_Renamed.SfDevelop & "\" & rpSettings.System_Renamed.FlDevlErrorList, mstrPath & "\" & rpSettings.System_Renamed.FlDevlErrorList, False) Then
                rpFrmLdr.Help.ShowPage(mstrPath & "\error-preview.htm")
            Else
                MsgBox(rpLang("frmMain", 2, 8, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            End If
        End If
    End Sub
    
    'DOC: visualize new wizard for two selected xds files compare
    Private Sub ShowCompareVersXDSWindow()
        If rpSettings.AppSettings.Loaded Then
            rpFrmLdr.VersXDSCompare.ShowDialog()
        Else
            MsgBox(rpLang("frmMain", 2, 9, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        End If
    End Sub
    
    ''' <summary>
    ''' Reports a wizard or settings error by sign. A negative number is reset to 0 and nothing is
    ''' shown, and 0 also shows nothing. A positive number is saved and shown in the error view, and
    ''' any reference the user picks there opens in the designer.
    ''' </summary>
    Private Sub ReadPossibleError(ByRef objError As CError)
        Dim objNewError As CError
        If objError.Number < 0 Then
            objError.Number = 0
        ElseIf objError.Number Then
            objError.Save(False)
            With rpFrmLdr.ErrorView
                .Text = rpData.Caption & rpLang("frmMain", 2, 10, 1, False, "", False)
                .Descr = objError.Description
                .Class_Renamed = objError.ClassName
                .Procd = objError.ProcedureName
                .Numb = CStr(objError.Number)
                .Ref = objError.Reference
                .lblStopReasonAtt.Visible = Not rpSettings.AppSettings.StopOnErrCumulation
                ' The dialog is opened only if it is not already on screen, but RefToShow is read
                ' in either case.
                If Not .Visible Then .ShowDialog()
                If .RefToShow <> "" Then
                    ShowXdsDsgRef(.RefToShow)
                End If
            End With
            objNewError = New CError
            objNewError.AdoptContent(objError)
        End If
        'NOTE: in every case switch off:
        rpFrmLdr.WizardStopEvent = False
    End Sub

    'RP_Modify: Add Begin
    'DOC: General sub to show the xds-dsg window on specific ref. If the window is not shown then it is brought on screen + the navigation. Otherwise the navigation is handled.
    Sub ShowXdsDsgRef(ByRef strRef As String)
        'NOTE: This var rmembers reference to show to other parents
        mstrRefToShow = strRef
        If rpSettings.IsPossibleToStartCreation(False) Then
            If Not frmXdsDesigner.Visible Then
                frmXdsDesigner.Show()
            Else
                frmXdsDesigner.NavigateTo(strRef)
            End If
        End If
        'NOTE: Action newly implemented.
        mstrRefToShow = ""
    End Sub
    
    Public Property RefToDsgShow() As String
        Get
            RefToDsgShow = mstrRefToShow
        End Get
        Set(ByVal Value As String)
            mstrRefToShow = Value
        End Set
    End Property
    'RP_Modify: Add End
    
    'DOC: This visualize code-edit html which is colored and thus better controllable<br />
    'USE: blnDirectTransforms - indicates directly sound forsm (used for sounds forsm when navigating in xsd designer)
    Private Sub OpenFxnClient(Optional ByRef blnDirectTransforms As Boolean = False)
        'RP_Modify: Add Begin
        ' Added a message if the target open fails
        ' Added second try-catch to open new dFxnClient dialog
        If rpSettings.AppSettings.Loaded Then
            With rpFrmLdr
                .FxnClient.TransformsDirect = blnDirectTransforms
                Try
                    .FxnClient.Show()
                Catch excep As Exception
                    Try
                        .FxnClientNew.Show()
                    Catch excep2 As Exception
                        MsgBox(rpLang("frmMain", 2, 11, 1, False, "", False) & vbNewLine & vbNewLine & excep2.Message, _
                                MsgBoxStyle.OkOnly, rpData.Caption)
                    End Try
                End Try
            End With
        Else
            MsgBox(rpLang("frmMain", 2, 11, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        End If
    End Sub
    
    ''' <summary>
    ''' Rewrites init-preview.xml in the viewer folder, setting the DAD and XDS history destinations
    ''' and the error-list file name. It returns True only after a successful parse and save, with
    ''' False as the default.
    ''' </summary>
    Private Function PrepareDefPreview() As Boolean
        Dim xmlMain As DOMDocument60
        xmlMain = New DOMDocument60

        If Not rpSettings.AppSettings.Loaded Then
            MsgBox(rpLang("frmMain", 3, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            ' mstrPath is set here and is read by callers after a True result, such as
            ' ShowErrorListWindow and the DAD viewer button. So this call must come before they
            ' build page paths.
            mstrPath = rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfViewer
            xmlMain.load(mstrPath & "\init-preview.xml")
            ' A nonzero parse error code counts as True. The reason shown is the parser's own
            ' text, next to the full file path.
            If xmlMain.parseError.errorCode Then
                MsgBox(rpLang("frmMain", 3, 2, 1, False, "", False) & vbCrLf & mstrPath & "\init-preview.xml" & vbCrLf & xmlMain.parseError.reason, MsgBoxStyle.OkOnly, rpData.Caption)
            Else
                xmlMain.documentElement.setAttribute("dad-destin", rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppData & "\" & rpSettings.System_Renamed.FlSystemHistoryDAD)
                xmlMain.documentElement.setAttribute("xds-destin", rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppData & "\" & rpSettings.System_Renamed.FlSystemHistoryXDS)
                xmlMain.documentElement.setAttribute("err-file", rpSettings.System_Renamed.FlDevlErrorList)
                xmlMain.save(mstrPath & "\init-preview.xml")
                PrepareDefPreview = True
            End If
        End If

    End Function

    Sub ShowForsmViewer()
        If Not rpSettings.AppSettings.Loaded Then
            MsgBox(rpLang("frmMain", 3, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            rpFrmLdr.DocAndRoles.ShowDialog()
        End If
    End Sub
    
    ''' <summary>
    ''' Rewrites the same init-preview.xml with the paths of the system, application and
    ''' last-version configuration files, then opens the settings preview page. A non-empty strType
    ''' is added as a query, so "app" opens settings-preview.htm?app.
    ''' </summary>
    Sub ShowSettViewer(Optional ByRef strType As String = "")
        Dim xmlMain As DOMDocument60
        Dim objRoot As IXMLDOMElement
        Dim strPath As String
        xmlMain = New DOMDocument60

        If Not rpSettings.AppSettings.Loaded Then
            MsgBox(rpLang("frmMain", 3, 4, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            strPath = rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfViewer
            xmlMain.load(strPath & "\init-preview.xml")
            If xmlMain.parseError.errorCode Then
                MsgBox(rpLang("frmMain", 3, 5, 1, False, "", False) & vbCrLf & strPath & "\init-preview.xml" & vbCrLf & xmlMain.parseError.reason, MsgBoxStyle.OkOnly, rpData.Caption)
            Else
                objRoot = xmlMain.documentElement
                objRoot.setAttribute("sett-destin-syst", rpSettings.AppSettings.BasicReplicFoldersSystem & "\system.xcf")
                objRoot.setAttribute("sett-destin-app", rpSettings.AppSettings.FolderAndFile)
                objRoot.setAttribute("sett-destin-ver", rpSettings.AppSettings.VersionsLastVersionPropertyValue("location") & "\" & rpSettings.System_Renamed.SfDevelop & "\" & rpSettings.System_Renamed.FlDevlConfigVer)
                ' The root reference is released before the document is saved back over the file
                ' it was loaded from.
                objRoot = Nothing
                xmlMain.save(strPath & "\init-preview.xml")
                rpFrmLdr.Help.ShowPage(strPath & "\settings-preview.htm" & IIf(strType = "", "", "?" & strType))
            End If
        End If

    End Sub
    
    'DOC: this sub is sent to delete last app setts
    Function RemoveLastAppSettings(ByRef intPosition As Short) As Boolean
        RemoveLastAppSettings = rpData.RemoveLastAppListItem(intPosition - 1)
        RefreshView()
    End Function
    
    ''' <summary>
    ''' An empty stored path shows a message and returns False. Otherwise the result follows
    ''' OpeningAppSettings, and a failed open leaves the default False.
    ''' </summary>
    Function OpenLastAppSettings(ByRef intIndex As Short) As Boolean
        Dim strSettFileWay As String
        strSettFileWay = rpData.InitGetLastAppSettFileWay(intIndex)
        If strSettFileWay = "" Then
            MsgBox(rpLang("frmMain", 3, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            OpenLastAppSettings = False
        Else
            If OpeningAppSettings(strSettFileWay) Then
                OpenLastAppSettings = True
            End If
        End If
    End Function
    
    Private Sub cmdAppFunsViewer_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppFunsViewer.Click
        If Not rpSettings.AppSettings.Loaded Then
            MsgBox(rpLang("frmMain", 3, 7, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            rpFrmLdr.Help.ShowPage(rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.FlSystemFunctions)
        End If
    End Sub
    
    Private Sub cmdAppAbout_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppAbout.Click
        rpFrmLdr.About.ShowDialog()
    End Sub
    
    ''' <summary>
    ''' Needs loaded settings, a settings file path and a successful admin server login, and each
    ''' failed check ends the handler. After the icon selector page is shown, HelpRestVal is cut
    ''' after "|" and then before "-". An empty result means no icon pack was chosen, and the wizard
    ''' does not start.
    ''' </summary>
    Private Sub cmdAppIconDownload_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppIconDownload.Click
        Dim objIconInst As _CStepsCLASS
        If Not rpSettings.AppSettings.Loaded Then
            MsgBox(rpLang("frmMain", 1, 7, 1, False, "", False) & " " & rpLang("frmMain", 1, 7, 3, False, "", False), , rpData.Caption)
        Else
            If rpSettings.AppSettings.FolderAndFile = "" Then
                MsgBox(rpLang("frmMain", 1, 8, 1, False, "", False), , rpData.Caption)
            Else
                If Not rpU.CheckAdminServerLogin() Then
                    'NOTE: Exit explicitly if is not possible to logged-in to admin-srv
                    Exit Sub
                End If
                frmHelp.ShowPage(rpSettings.System_Renamed.OthAdminAppRef & "/icon-selector-g-88.htm")
                ' mstrSelectedIconPack is set before the icon install wizard starts, and that
                ' order must be kept.
                mstrSelectedIconPack = rpU.SubstrBefore(rpU.SubstrAfter(HelpRestVal, "|"), "-")
                If mstrSelectedIconPack = "" Then
                    'NOTE: Exit if admin has not selected any icon strip to be downloaded.
                    Exit Sub
                End If
                objIconInst = New CStepsIconsInstall
                rpFrmLdr.Wizard.SetStepReference(objIconInst)
                objIconInst.StartWizard(False)
                ReadPossibleError(objIconInst.RpError)
            End If
        End If
    End Sub
    
    Private Sub cmdAppAnalyseCompl_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppAnalyseCompl.Click
        ShowComplAnalyseWindow()
    End Sub
    
    Private Sub cmdAppClient_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppClient.Click
        OpenFxnClient()
    End Sub
    
    Private Sub cmdAppClose_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppClose.Click
        CloseAppSettings()
    End Sub
    
    Private Sub cmdAppComplViewer_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppComplViewer.Click
        If rpSettings.AppSettings.Loaded Then
            rpFrmLdr.Opening.ProcedeShow("complete-xds")
        Else
            MsgBox(rpLang("frmMain", 3, 8, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        End If
    End Sub
    
    ''' <summary>
    ''' A new client app is created first. Only after it succeeds is the view refreshed and the user
    ''' asked whether to start the new-app wizard. If creation fails, its error is read from
    ''' rpSettings.RpError.
    ''' </summary>
    Private Sub cmdAppCreate_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppCreate.Click
        'NOTE: now is possible to choose the name of new app prior to user-login
        If Not rpSettings.NewClientApp(False) Then
            ReadPossibleError(rpSettings.RpError)
        Else
            RefreshView(False)
            If MsgBox(rpLang("frmMain", 3, 9, 1, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then StartNewAppWizard()
        End If
    End Sub
    
    ''' <summary>
    ''' The DAD preview page is opened only when PrepareDefPreview succeeds, because only then does
    ''' mstrPath point to the viewer folder.
    ''' </summary>
    Private Sub cmdAppDadViewer_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppDadViewer.Click
        If PrepareDefPreview() Then
            rpFrmLdr.Help.ShowPage(mstrPath & "\dad-preview.htm")
        End If
    End Sub
    
    Private Sub cmdAppErrors_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppErrors.Click
        ShowErrorListWindow()
    End Sub
    
    Private Sub cmdAppFormsViewer_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppFormsViewer.Click
        ShowForsmViewer()
    End Sub
    
    Private Sub cmdAppRcgViewer_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppRcgViewer.Click
        If rpSettings.AppSettings.Loaded Then
            rpFrmLdr.ExprRecognize.ShowDialog()
        Else
            MsgBox(rpLang("frmMain", 3, 10, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        End If
    End Sub
    
    Private Sub cmdAppDevBranches_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppDevBranches.Click
        ShowDevBranches()
    End Sub
    
    ''' <summary>
    ''' Starts the version wizard with the default False for blnFromBegining.
    ''' </summary>
    Private Sub cmdAppReplicWizard_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppReplicWizard.Click
        CreateVersion()
    End Sub
    
    Private Sub cmdAppRoleList_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppRoleList.Click
        If rpSettings.AppSettings.Loaded Then
            rpFrmLdr.RolesEdit.ShowDialog()
        Else
            MsgBox(rpLang("frmMain", 3, 11, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        End If
    End Sub
    
    Private Sub cmdAppSettings_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAppSettings.Click
        ShowDetailWindow()
    End Sub
End Class
