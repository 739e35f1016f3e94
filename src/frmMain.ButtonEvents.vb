' Event handlers of the main form pass button clicks on to form-level routines for application
' settings, versions, the XDS designer and viewer, SQL and transform tools, and the intranet and
' tools windows. The intranet and tools buttons remember the server name each window was opened
' for, in mstrIntraAddress and mstrToolsAddress. They reuse the open window only while that name
' still equals the server name in the current settings. Otherwise they end the old session first.
' Option Compare Text makes every = and <> string comparison in this file case-insensitive, so
' those address checks ignore letter case. FormLangLoad fills captions and tooltips from the
' language table, and frmMain_Load runs the startup steps in a fixed order.
Option Compare Text

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    '--- commands
    '
    Private Sub cmdAppIntranet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAppIntranet.Click
        ' An empty mstrIntraAddress means no intranet window has been opened yet. For example, if
        ' it holds "srvA" and the settings still name "SRVA", the existing form is shown because
        ' the comparison ignores case. If the settings now name "srvB", IntranetTerminate runs
        ' first and the code falls through to a fresh login.
        If mstrIntraAddress <> "" Then
            If mstrIntraAddress = rpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvName Then
                mfrmIntraForm.Show()
                Exit Sub
            Else
                IntranetTerminate()
            End If
        End If
        ' The client is built only to test the configured server name and combined authentication
        ' against the intranet server type. It is not kept after the test.
        Dim srv As New CDatClient
        srv.FxnServerAddress = rpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvName
        srv.FxnCombinatedAuth = rpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvCombAuth
        srv.FxnServerType = eServerType._SvtIntranet
        ' On failure the message box shows the server name and srv.sError. Neither
        ' mstrIntraAddress nor mfrmIntraForm is assigned on this path.
        If Not srv.LoginToServer(True) Then
            MsgBox("Přihlášení k serveru " & rpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvName & " nebylo úspěšné. " & srv.sError)
        Else
            ' After a successful test login the client is logged off and released straight away.
            ' The new frmIntranet does not receive it.
            srv.LogoffServer(False)
            srv = Nothing
            ' The address is recorded only after a successful login, so the reuse check above
            ' compares against a server that was actually reachable.
            mstrIntraAddress = rpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvName
            ' A new frmIntranet replaces the previous reference each time the server changes or no
            ' window existed yet.
            mfrmIntraForm = New frmIntranet
            mfrmIntraForm.Show()
        End If
    End Sub

    Private Sub cmdAppQuavarelTools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAppQuavarelTools.Click
        ' This follows the same address rule as the intranet button, but without any login test.
        ' The address is recorded and the default frmTools instance is shown directly.
        If mstrToolsAddress <> "" Then
            If mstrToolsAddress = rpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvName Then
                frmTools.Show()
                Exit Sub
            Else
                ' The server named in the settings differs from the one the tools window was
                ' opened for, so the old tools session is ended before the new address is stored.
                ToolsTerminate()
            End If
        End If
        mstrToolsAddress = rpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvName
        frmTools.Show()
    End Sub

    Private Sub cmdAppSettingsViewer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppSettingsViewer.Click
        Call ShowSettViewer("")
    End Sub

    Private Sub cmdAppSQL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppSQL.Click
        ShowSqlSelMaker()
    End Sub

    Private Sub cmdAppTransforms_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppTransforms.Click
        OpenFxnClient(True)
    End Sub

    Private Sub cmdAppVersAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppVersAdd.Click
        EstablishNewVersion()
    End Sub

    Private Sub cmdAppVersClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppVersClose.Click
        CloseLastVersion()
    End Sub

    Private Sub cmdAppVersBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppVersBack.Click
        VersionXdsRestore()
    End Sub

    Private Sub cmdAppVersDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppVersDetail.Click
        ShowSelVersionDetail()
    End Sub

    Private Sub cmdAppVersEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppVersEdit.Click
        EditLastVersion()
    End Sub

    Private Sub cmdAppVersRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppVersRemove.Click
        RemoveLastVersion()
    End Sub

    Private Sub cmdAppXdsCompare_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppXdsCompare.Click
        ShowCompareVersXDSWindow()
    End Sub

    Private Sub cmdAppXdsDesigner_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppXdsDesigner.Click
        With rpTransfer.rpSettings
            ' The designer opens only when the settings allow version creation. Otherwise
            ' ReadPossibleError reports the reason held in RpError.
            If .IsPossibleToStartCreation(False) Then
                frmXdsDesigner.Show()
            Else
                Call ReadPossibleError(rpTransfer.rpSettings.RpError)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The designer is closed before CreateVersion(True) runs, so version creation never proceeds
    ''' with the designer window still open.
    ''' </summary>
    Friend Sub CreateVersionByDsgRun()
        frmXdsDesigner.Close()
        Call CreateVersion(True)
    End Sub

    Private Sub cmdAppXdsViewer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppXdsViewer.Click
        ' The help page is shown only when PrepareDefPreview returns True. It loads
        ' xds-preview.htm from the folder in mstrPath.
        If PrepareDefPreview() Then
            rpTransfer.rpFrmLdr.Help.ShowPage(mstrPath & "\xds-preview.htm")
        End If
    End Sub

    Private Sub cmdIntAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIntAbout.Click
        rpTransfer.rpFrmLdr.About.ShowDialog()
    End Sub

    Private Sub cmdAppBasicSettsWzd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppBasicSettsWzd.Click
        StartNewAppWizard()
    End Sub

    Private Sub cmdIntCerateApp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIntCerateApp.Click
        With rpTransfer.rpSettings
            ' When NewClientApp fails, the error held in RpError is reported and nothing else
            ' changes. On success the view is refreshed before the user is asked whether to start
            ' the wizard, so the new application is already displayed behind the question.
            If Not .NewClientApp(False) Then
                Call ReadPossibleError(.RpError)
            Else
                Call RefreshView(False)
                If MsgBox(rpTransfer.rpLang("frmMain", 4, 1, 1, False, "", False), MsgBoxStyle.YesNo, rpTransfer.rpData.Caption) = MsgBoxResult.Yes Then
                    StartNewAppWizard()
                End If
            End If
        End With
    End Sub

    Private Sub cmdIntOpenApp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIntOpenApp.Click
        OpenAppSettings()
    End Sub

    Private Sub cmdIntOpenAppItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIntOpenAppItem.Click
        ' The list index is zero-based, but OpenLastAppSettings receives a one-based Short.
        ' Selecting the first entry (index 0) passes 1. With no selection (index -1) the handler
        ' exits.
        If lstIntApps.SelectedIndex < 0 Then Exit Sub
        Call OpenLastAppSettings(CShort(lstIntApps.SelectedIndex + 1))
    End Sub

    Private Sub cmdIntRemoveLast_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIntRemoveLast.Click
        If lstIntApps.SelectedIndex < 0 Then Exit Sub
        ' This uses the same zero-to-one-based conversion as opening a recent application. For
        ' example, the third list entry (index 2) removes entry 3.
        Call RemoveLastAppSettings(CShort(lstIntApps.SelectedIndex + 1))
    End Sub

    Private Sub chkIntOpenAppAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIntOpenAppAuto.CheckedChanged
        ' While mblnInitDrivOff is set, checkbox changes are not written to InitLastAppAutoopen.
        If mblnInitDrivOff Then Exit Sub
        ' CheckState converts to 0 for Unchecked, 1 for Checked and 2 for Indeterminate. Any
        ' nonzero state stores True.
        rpTransfer.rpData.InitLastAppAutoopen = (CInt(chkIntOpenAppAuto.CheckState) <> 0)
    End Sub

    Private Sub chkIntStopUpdates_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIntStopUpdates.CheckedChanged
        If mblnInitDrivOff Then
        End If
    End Sub

    Private Sub lstIntApps_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstIntApps.DoubleClick
        ' The double-click is ignored while mblnInitDrivOff is set or when nothing is selected.
        ' Otherwise it opens the same one-based entry as the open button.
        If mblnInitDrivOff Then Exit Sub
        If lstIntApps.SelectedIndex < 0 Then Exit Sub
        Call OpenLastAppSettings(CShort(lstIntApps.SelectedIndex + 1))
    End Sub

    Private Sub frmMain_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' The picture box spans the full form width and the form height minus 88 pixels. A form of
        ' 800 by 600 gives a view of 800 by 512.
        pctAppView.Size = New System.Drawing.Size(Me.Width, Me.Height - 88)
    End Sub

    ''' <summary>
    ''' The caption depends on whether settings are loaded. The last entry of the version combo is
    ''' refreshed from the last version's properties as well.
    ''' </summary>
    Public Sub RefreshCaption()
        With rpTransfer.rpSettings.AppSettings
            If .Loaded Then
                ' An empty FolderAndFile gets a language-table prefix in front of the application
                ' caption instead of a file name.
                If .FolderAndFile = "" Then
                    Me.Text = rpTransfer.rpLang("frmMain", 4, 2, 1, False, "", False) & rpTransfer.rpData.Caption
                Else
                    ' Element (1) of the array returned by GetFileNmAndWay is placed before the
                    ' application caption.
                    Me.Text = rpTransfer.rpU.GetFileNmAndWay(.FolderAndFile)(1) & " - " & rpTransfer.rpData.Caption
                End If
                Me.Text = rpTransfer.rpData.CaptionSmall & " - " & .BasicCustomerName
                ' The combo update is skipped when the version list is empty, which avoids
                ' indexing position -1.
                If cmbAppVersions.Items.Count > 0 Then
                    ' The last combo entry is rewritten to describe the last version, and the "T"
                    ' between date and time in create-time becomes a space.
                    Me.cmbAppVersions.Items(cmbAppVersions.Items.Count - 1) = .VersionsLastVersionPropertyValue("subfolder") & " [" & .VersionsLastVersionPropertyValue("status") & "]  (" & Replace(.VersionsLastVersionPropertyValue("create-time"), "T", " ") & ") " & .VersionsLastVersionPropertyValue("caption")
                End If
            Else
                ' With no settings loaded, only the plain application caption is shown.
                Me.Text = rpTransfer.rpData.Caption
            End If
        End With
    End Sub

    ''' <summary>
    ''' Every text comes from rpLang under the "frmMain" section, keyed by numbers. Tooltip texts
    ''' pass through AddLnEndsBtwSenteces before being set, while button and label captions are used
    ''' as returned.
    ''' </summary>
    Private Sub FormLangLoad()
        Call ToolTip1.SetToolTip(Me.cmdIntRemoveLast, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 2, 1, False, "", False)))
        Call ToolTip1.SetToolTip(Me.cmdAppVersAdd, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 3, 1, False, "", False)))
        Call ToolTip1.SetToolTip(Me.cmdAppVersEdit, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 4, 1, False, "", False)))
        Call ToolTip1.SetToolTip(Me.cmdAppVersRemove, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 5, 1, False, "", False)))
        Call ToolTip1.SetToolTip(Me.cmdAppVersClose, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 6, 1, False, "", False)))
        Call ToolTip1.SetToolTip(Me.cmdAppVersDetail, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 7, 1, False, "", False)))
        With Me
            .cmdAppBasicSettsWzd.Text = rpTransfer.rpLang("frmMain", 51, 13, 1, False, "", False)
            .cmdAppRcgViewer.Text = rpTransfer.rpLang("frmMain", 51, 14, 1, False, "", False)
            .cmdAppUpdate.Text = rpTransfer.rpLang("frmMain", 51, 15, 1, False, "", False)
            .cmdAppAbout.Text = rpTransfer.rpLang("frmMain", 51, 16, 1, False, "", False)
            .cmdAppXdsDesigner.Text = rpTransfer.rpLang("frmMain", 51, 17, 1, False, "", False)
            .cmdAppSettings.Text = rpTransfer.rpLang("frmMain", 51, 18, 1, False, "", False)
            ' cmdAppIntranet reads the second variant of key 18, while cmdAppSettings reads the
            ' first variant of the same key.
            .cmdAppIntranet.Text = rpTransfer.rpLang("frmMain", 51, 18, 2, False, "", False)
            .cmdAppCreate.Text = rpTransfer.rpLang("frmMain", 51, 19, 1, False, "", False)
            .cmdAppRoleList.Text = rpTransfer.rpLang("frmMain", 51, 21, 1, False, "", False)
            .cmdAppReplicWizard.Text = rpTransfer.rpLang("frmMain", 51, 22, 1, False, "", False)
            .cmdAppTransforms.Text = rpTransfer.rpLang("frmMain", 51, 23, 1, False, "", False)
            .cmdAppErrors.Text = rpTransfer.rpLang("frmMain", 51, 25, 1, False, "", False)
            .cmdAppAnalyseCompl.Text = rpTransfer.rpLang("frmMain", 51, 26, 1, False, "", False)
            .cmdAppComplViewer.Text = rpTransfer.rpLang("frmMain", 51, 27, 1, False, "", False)
            .cmdAppSQL.Text = rpTransfer.rpLang("frmMain", 51, 30, 1, False, "", False)
            .cmdAppDadViewer.Text = rpTransfer.rpLang("frmMain", 51, 31, 1, False, "", False)
            .cmdAppXdsViewer.Text = rpTransfer.rpLang("frmMain", 51, 32, 1, False, "", False)
            .cmdAppXdsCompare.Text = rpTransfer.rpLang("frmMain", 51, 33, 1, False, "", False)
            .cmdAppFormsViewer.Text = rpTransfer.rpLang("frmMain", 51, 34, 1, False, "", False)
            .cmdAppSettingsViewer.Text = rpTransfer.rpLang("frmMain", 51, 35, 1, False, "", False)
        End With
        Call ToolTip1.SetToolTip(Me.cmdAppUpdate, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 20, 1, False, "", False)))
        Call ToolTip1.SetToolTip(Me.pctDisconnected, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 21, 2, False, "", False)))
        Call ToolTip1.SetToolTip(Me.cmdAppAbout, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 36, 1, False, "", False)))
        Call ToolTip1.SetToolTip(Me.cmdAppRoleList, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 8, 1, False, "", False)))
        With Me
            .lblAppCaptCreateVer.Text = rpTransfer.rpLang("frmMain", 51, 37, 1, False, "", False)
            Call ToolTip1.SetToolTip(.cmdAppXdsDesigner, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 38, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppIntranet, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 29, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppSettings, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 39, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppCreate, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 40, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppClose, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 41, 1, False, "", False)))
            .lblAppCaptChange.Text = rpTransfer.rpLang("frmMain", 51, 42, 1, False, "", False)
            Call ToolTip1.SetToolTip(.cmdAppAnalyseCompl, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 11, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppComplViewer, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 12, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppReplicWizard, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 50, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppTransforms, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 52, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppErrors, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 9, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppIconDownload, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 53, 1, False, "", False)))
            .lblAppCaptProblems.Text = rpTransfer.rpLang("frmMain", 51, 54, 1, False, "", False)
            .lblAppCaptTools.Text = rpTransfer.rpLang("frmMain", 51, 55, 1, False, "", False)
            Call ToolTip1.SetToolTip(.cmdAppFunsViewer, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 1, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppDevBranches, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 57, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppXdsViewer, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 58, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppSettingsViewer, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 59, 1, False, "", False)))
        End With
        With Me
            .chkIntOpenAppAuto.Text = rpTransfer.rpLang("frmMain", 51, 61, 1, False, "", False)
            .cmdIntAbout.Text = rpTransfer.rpLang("frmMain", 51, 62, 1, False, "", False)
            .cmdIntOpenApp.Text = rpTransfer.rpLang("frmMain", 51, 63, 1, False, "", False)
            ' cmdIntCerateApp reads key 19, the same key as cmdAppCreate, so the two buttons show
            ' the same caption.
            .cmdIntCerateApp.Text = rpTransfer.rpLang("frmMain", 51, 19, 1, False, "", False)
            Call ToolTip1.SetToolTip(.cmdIntAbout, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 65, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdIntCerateApp, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 66, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdIntOpenApp, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 69, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdIntOpenAppItem, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 60, 1, False, "", False)))
            .lblIntQuavarelFolder.Text = rpTransfer.rpLang("frmMain", 51, 68, 1, False, "", False)
            .cmdIntOpenLastApp.Text = rpTransfer.rpLang("frmMain", 51, 67, 1, False, "", False)
        End With
        With Me
            Call ToolTip1.SetToolTip(.cmdAppSQL, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 70, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppDadViewer, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 71, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppXdsCompare, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 72, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppFormsViewer, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 73, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppRcgViewer, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 74, 1, False, "", False)))
            Call ToolTip1.SetToolTip(.cmdAppClient, rpTransfer.rpU.AddLnEndsBtwSenteces(rpTransfer.rpLang("frmMain", 51, 75, 1, False, "", False)))
        End With
    End Sub

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The order here is TestingSub, then layout, then setting the mblnServeVOLEvent flag. The
        ' flag is set only after SetControlsLayout has run.
        Call TestingSub()
        Call SetControlsLayout()
        mblnServeVOLEvent = True
        ' The caption starts as the plain application caption. RefreshCaption supplies the
        ' settings-dependent form once settings are loaded.
        Me.Text = rpTransfer.rpData.Caption
        ' The panel index is read from the default splash screen instance, so that form's value
        ' must be set before the main form loads.
        rpTransfer.rpData.PanelIndexW10 = frmSplashScreen.PanelIndexW10
    End Sub
End Class
