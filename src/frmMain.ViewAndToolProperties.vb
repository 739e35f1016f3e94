' Runs the main window. On its first activation it loads the system and language data, reports
' install or update problems, and then fills either the start view (recent apps read from the init
' XML) or the app view (the versions of the loaded app settings). RefreshView is the central
' redraw. While it refills the start view, the flag mblnInitDrivOff keeps flag-checking event
' handlers from acting. Update state passes from rpUpdater through RefreshUpdateAlertVisibility
' into a timer that fades the update button in. The other members pass values to dialogs, tool
' windows and the viewer through shared fields and read-only properties. Option Compare Text makes
' every = and <> string test here ignore case.
Option Compare Text

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    'Variables and properties to handling form       +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    'This bule contain value with help subsection path

    'Forms variables ++++++++++++++++++++++++++++++

    Public WithEvents pctInitView As System.Windows.Forms.Panel
    Public WithEvents chkIntOpenAppAuto As System.Windows.Forms.CheckBox
    Public WithEvents lstIntApps As System.Windows.Forms.ListBox
    Public WithEvents cmdIntOpenApp As System.Windows.Forms.Button
    Public WithEvents lblIntQuavarelFolder As System.Windows.Forms.Label
    Public WithEvents cmdAppBasicSettsWzd As System.Windows.Forms.Button
    Public WithEvents cmdAppUpdate As System.Windows.Forms.Button
    Public WithEvents lblAppUpdImportant As System.Windows.Forms.Label
    Public WithEvents chkIntStopUpdates As System.Windows.Forms.CheckBox
    Public WithEvents lblAppUrl As System.Windows.Forms.Label

    ''' <summary>
    ''' Activated fires each time the window regains focus, so mblnLoaded lets the startup body run
    ''' only on the first activation.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If mblnLoaded Then Exit Sub
        mblnLoaded = True

        'Read system instalation data and language file
        rpData.InitOpenFile()
        ' Opening and loading go together. An install error ends the process at once. Any other
        ' failure clears WorkFolder, reopens and retries once, and the process ends if that retry
        ' also fails.
        If Not rpSettings.LoadSystemAndLanguage() Then
            If rpSettings.FusAnyInstallError Then
                MsgBox("Replacator has not be installed. Please try again or contact support on support@vendor.example")
                'Make no sense this instance continue as replicator cannot be functional
                'No replcator updat could help
                End
            Else
                MsgBox("It's not possible to load the system.xcf or language file from work folder: " & rpData.WorkFolder)
                ' Try to load again froom default system folder 
                rpData.WorkFolder = ""
                rpData.InitOpenFile()
                If Not rpSettings.LoadSystemAndLanguage() Then
                    End
                End If
            End If
        End If

        'Check FusAnyError (see detailed comments in the function)
        If rpSettings.FusAnyInstallError Then
            'Actor: operator
            'Response: MsgBox / rpLang(cState: "frm_Main", cGroup: 5, cItem:  8, cLang: oData.ActLang)
            'terminate application
            MsgBox(rpLang("frmMain", 5, 8), , rpData.Caption)
            End
        ElseIf rpSettings.FusAnyUpdateError Then
            'Actor: operator
            'Response: MsgBox / rpLang(cState: "frm_Main", cGroup: 5, cItem:  9, cLang: oData.ActLang)
            MsgBox(rpLang("frmMain", 5, 9), , rpData.Caption)
        End If

        'Set all caption of controls according to actual language
        FormLangLoad()

        ' This check runs after FormLangLoad, so the notice uses the loaded language. A newer
        ' replicator version reported by the updater only informs the user and does not block
        ' startup, unlike the install error above, which ends the process even after a successful
        ' load.
        If rpUpdater.TheHighestUpdateReplicVer > rpData.VersionLng Then
            'Actor: operator
            'Response: MsgBox / rpLang(cState: "frm_Main", cGroup: 6, cItem: 3, cLang: oData.ActLang)
            MsgBox(rpLang("frmMain", 6, 3) & vbCrLf & vbCrLf & rpLang("frmMain", 6, 4), , rpData.Caption)
        End If

        RefreshView()

        ' mblnAutoCheck limits the automatic opening of the last app to one attempt per form
        ' lifetime. OpenLastAppSettings(1) takes the first recent entry, and RefreshView runs
        ' again so the app view replaces the start view.
        If Not mblnAutoCheck Then 'Initial autocheck and possibly appupdate (if default value for auto open app setting is true)
            mblnAutoCheck = True
            If rpData.InitLastAppAutoopen Then
                OpenLastAppSettings(1)
                RefreshView()
            End If
        End If

    End Sub

    Private Sub TestingSub()

    End Sub

    ''' <summary>
    ''' Loaded app settings choose the app view, otherwise the start view is filled. Both paths end
    ''' with the caption refresh and a focus that matches the view. Passing blnSkipVersions keeps
    ''' the version combo, its selection and rpData.SubfldOfSelectVers as they were.
    ''' </summary>
    Public Sub RefreshView(Optional ByRef blnSkipVersions As Boolean = False)
        Dim xnlVersions As MSXML2.IXMLDOMNodeList
        Dim i As Integer
        If rpSettings.AppSettings.Loaded Then
            If pctInitView.Visible Then pctInitView.Visible = False
            If Not pctAppView.Visible Then pctAppView.Visible = True
            ' Names longer than 16 characters are cut and get "..." appended. A 20-character name
            ' shows its first 16 characters plus "...", while a 16-character name is shown whole.
            cmdAppClose.Text = Strings.Left(rpSettings.AppSettings.BasicCustomerName, 16) & IIf(Len(rpSettings.AppSettings.BasicCustomerName) > 16, "...", "")
            lblAppUrl.Text = rpSettings.AppSettings.BasicServerFoldersSrvName

            'Fill Appversions of state from Apps Settings (settings of transfered app)
            If Not blnSkipVersions Then
                ' Items are added in the same order as VersionsList, and
                ' cmbAppVersions_SelectedIndexChanged relies on that order to map a combo index
                ' back to its node.
                cmbAppVersions.Items.Clear()
                xnlVersions = rpSettings.AppSettings.VersionsList
                For i = 0 To xnlVersions.length - 1
                    ' Each item reads: subfolder [status]  (create-time) caption. The "T" between
                    ' the date and time parts of create-time is turned into a space.
                    cmbAppVersions.Items.Add(rpU.GetAttribute(CType(xnlVersions(i), MSXML2.IXMLDOMElement), "subfolder") & " [" & rpU.GetAttribute(CType(xnlVersions(i), MSXML2.IXMLDOMElement), "status") & "]  (" & Replace(rpU.GetAttribute(CType(xnlVersions(i), MSXML2.IXMLDOMElement), "create-time"), "T", " ") & ") " & rpU.GetAttribute(CType(xnlVersions(i), MSXML2.IXMLDOMElement), "caption"))
                Next i
                ' The last version is preselected. This branch does not raise mblnInitDrivOff, so
                ' the change event then stores that version's subfolder in
                ' rpData.SubfldOfSelectVers. An empty list leaves both the selection and the
                ' stored subfolder untouched.
                If xnlVersions.length > 0 Then cmbAppVersions.SelectedIndex = xnlVersions.length - 1
            End If
            ' The basic settings wizard button is offered only while the app's system folder value
            ' is blank.
            If rpSettings.AppSettings.BasicReplicFoldersAppSyst = "" Then
                'Actor: system
                'Response: Show if Basic Customer Data for current app is not set. Otherwise there is no reason to proceed with App BL Data definition
                cmdAppBasicSettsWzd.Visible = True
            Else
                cmdAppBasicSettsWzd.Visible = False
            End If
            RefreshUpdateAlertVisibility()

        Else
            If Not pctInitView.Visible Then pctInitView.Visible = True
            If pctAppView.Visible Then pctAppView.Visible = False
            'Blocked drivent functions calls in events due fill of the objects contents and positions
            mblnInitDrivOff = True
            'Fill init default state for the form
            lblIntQuavarelFolder.Text =
                rpLang("frmMain", 4, 6) & rpData.Caption & rpLang("frmMain", 4, 6, 2) &
                rpU.GetChildNdText(rpData.xInit.documentElement, "work-folder") & "   [fus: " & rpSettings.FusReplicatorVersion & "]"

            ' From here until mblnInitDrivOff is cleared, handlers that test the flag ignore the
            ' events raised by clearing and refilling the list and setting the check boxes.
            lstIntApps.Items.Clear()
            ' Each last-app-sett element under the root becomes one row. The row's position plus
            ' one is the number the keypress handler passes to OpenLastAppSettings.
            xnlVersions = rpData.xInit.selectNodes("/*/last-app-setts/last-app-sett")

            For i = 0 To xnlVersions.length - 1
                ' The company is padded with 22 spaces and then cut to 20 characters, so the
                ' element text always starts in the same column. A company of "Abc" gives "Abc"
                ' plus 17 spaces, and longer names lose everything past 20 characters.
                lstIntApps.Items.Add(
                    Strings.Left(rpU.GetAttribute(CType(xnlVersions.item(i), MSXML2.IXMLDOMElement), "company") +
                    "                      ", 20) & xnlVersions.item(i).text)
            Next i

            ' Only the text "true", in any case, checks the box. A missing element or any other
            ' value leaves it unchecked. The same rule applies to stop-updates below.
            If rpU.GetChildNdText(rpData.xInit.documentElement, "last-app-autoopen") = "true" Then
                chkIntOpenAppAuto.CheckState = CheckState.Checked
            Else
                chkIntOpenAppAuto.CheckState = CheckState.Unchecked
            End If

            If rpU.GetChildNdText(rpData.xInit.documentElement, "stop-updates") = "true" Then
                chkIntStopUpdates.CheckState = CheckState.Checked
            Else
                chkIntStopUpdates.CheckState = CheckState.Unchecked
            End If
            ' If this reset were skipped, the keypress and open-last-app handlers would stay
            ' disabled.
            mblnInitDrivOff = False
        End If

        RefreshCaption()

        'Set default focus control according to actual state
        If rpSettings.AppSettings.Loaded Then
            cmdAppXdsDesigner.Focus()
        Else
            cmdIntOpenApp.Focus()
        End If

    End Sub

    'Show detail page of the selected version
    Private Sub ShowSelVersionDetail()
        Dim strSelVersFoder As String
        ' Without a selected version subfolder there is no path to build, so the user is told and
        ' nothing opens.
        If rpData.SubfldOfSelectVers = "" Then
            'Actor: operator
            'Response: MsgBox / rpLang(cState: "frm_Main", cGroup: 4, cItem:  7, cLang: oData.ActLang)
            MsgBox(rpLang("frmMain", 4, 7), , rpData.Caption)
            Exit Sub
        End If
        ' The path joins the versions folder, the selected subfolder, the develop subfolder and
        ' the config file name with forward slashes.
        strSelVersFoder = rpSettings.AppSettings.BasicReplicFoldersVersions & "/" & rpData.SubfldOfSelectVers & "/" & rpSettings.System_Renamed.SfDevelop & "/" & rpSettings.System_Renamed.FlDevlConfigVer
        ' Dir returns an empty string when nothing exists at the path, and the message then shows
        ' the full path that was tried.
        If Dir(strSelVersFoder) = "" Then
            'Actor: operator
            'Response: MsgBox / rpLang(cState: "frm_Main", cGroup: 4, cItem: 8, cLang: oData.ActLang)
            MsgBox(rpLang("frmMain", 4, 8) & rpData.SubfldOfSelectVers & rpLang("frmMain", 4, 8, 2) & vbCrLf & vbCrLf & strSelVersFoder, , rpData.Caption)
        Else
            rpFrmLdr.Help.ShowPage(strSelVersFoder)
        End If
    End Sub

    ''' <summary>
    ''' The Wizard* methods pass straight through to the wizard's progress form.
    ''' </summary>
    Public Sub WizardAddDoneItem(ByRef strItemText As String)
        rpFrmLdr.Wizard.FormDoing.AddDoneItem(strItemText)
    End Sub

    Public Sub WizardChangeLastItem(ByRef strChangedItemText As String)
        rpFrmLdr.Wizard.FormDoing.ChangeLastItem(strChangedItemText)
    End Sub

    Public Sub WizardChangeLastButOneItem(ByRef strChangedItemText As String)
        rpFrmLdr.Wizard.FormDoing.ChangeLastButOneItem(strChangedItemText)
    End Sub
    ''' <summary>
    ''' The result passes through the shared field mstrValueChoose. The value list and caption info
    ''' are stored in the fields behind ValueChoose and ValueChooseInfo before the modal dialog
    ''' opens. Whatever mstrValueChoose holds when the dialog closes is returned.
    ''' </summary>
    Public Function ChooseValue(ByRef strValues As String, Optional strCaptionInfo As String = "") As String
        ChooseValue = ""
        ' A list is accepted only when a colon follows at least one character. "a:b" passes, while
        ' "", ":b" (colon at index 0) and "ab" (IndexOf gives -1) show a message and return "".
        If strValues = "" Or strValues.IndexOf(":") <= 0 Then
            'Actor: setting manager
            'Response: Display MsgBox
            MsgBox(rpLang("frmMain", 4, 9), , rpData.Caption)
        Else
            mstrValueChoose = strValues
            mstrValueChooseInfo = strCaptionInfo
            frmChooseValue.ShowDialog()
            ChooseValue = mstrValueChoose
            ' Clearing the field after the dialog makes ValueChoose read "" outside a call, so a
            ' later call never sees a stale choice. If the dialog leaves the field unchanged, the
            ' input list itself is returned.
            mstrValueChoose = ""
        End If
    End Function

    Public Property ValueChoose As String
        Get
            Return mstrValueChoose
        End Get
        Set(value As String)
            mstrValueChoose = value
        End Set
    End Property

    Public ReadOnly Property ValueChooseInfo As String
        Get
            Return mstrValueChooseInfo
        End Get
    End Property

    ''' <summary>
    ''' The save or open dialog component is chosen by blnSaveAsWindow. The method returns the
    ''' chosen path, or "" when the user cancels or an exception is raised, in which case the
    ''' exception text is shown. The components are reused, so each call overwrites the title,
    ''' folder, name and filter left by the previous call.
    ''' </summary>
    Public Function ChooseFile(ByVal strDialogTitle As String, ByVal strInitFolder As String, ByVal strFileName As String, ByVal strFilter As String, Optional ByRef blnSaveAsWindow As Boolean = False) As String

        ChooseFile = ""

        If IsNothing(blnSaveAsWindow) Then blnSaveAsWindow = False

        Try

            If blnSaveAsWindow Then


                With cmnDialog1Save
                    .Title = strDialogTitle
                    .InitialDirectory = strInitFolder
                    .FileName = strFileName
                    .Filter = strFilter

                    ' Cancel exits with the "" result already assigned above.
                    If .ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Exit Function

                    ChooseFile = .FileName

                End With


            Else


                With cmnDialog1Open
                    .Title = strDialogTitle
                    .InitialDirectory = strInitFolder
                    .FileName = strFileName
                    .Filter = strFilter

                    If .ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Exit Function

                    ChooseFile = .FileName

                End With


            End If

        Catch excErr As Exception
            MsgBox(excErr.ToString, , rpData.Caption)
        End Try

    End Function

    ''' <summary>
    ''' CloseClientApp decides the outcome. False keeps the window open, and True ends the whole
    ''' process with End rather than just closing this form.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not rpSettings.CloseClientApp() Then
            e.Cancel = True
        Else
            End
        End If
    End Sub

    Private Sub SetControlsLayout()
        lblFoot.Text = "(c) " & rpData.VersionYear & " - " & rpData.Caption
    End Sub

    Private Sub cmdIntOpenLastApp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIntOpenLastApp.Click
        If mblnInitDrivOff Then Exit Sub
        OpenLastAppSettings(1)
    End Sub

    Private Sub cmbAppVersions_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAppVersions.SelectedIndexChanged
        If mblnInitDrivOff Then Exit Sub
        ' The index is -1 while the combo is cleared, and there is no node for it.
        If cmbAppVersions.SelectedIndex < 0 Then Exit Sub
        ' The combo index maps straight onto VersionsList because RefreshView fills the combo in
        ' that same order.
        rpData.SubfldOfSelectVers = rpU.GetAttribute(CType(rpSettings.AppSettings.VersionsList(cmbAppVersions.SelectedIndex), MSXML2.IXMLDOMElement), "subfolder")
    End Sub

    Private Sub btnMinimalize_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        WindowState = System.Windows.Forms.FormWindowState.Minimized
    End Sub


    ''' <summary>
    ''' Clicking the icon resets the updater's availability status and reruns the check, which shows
    ''' the icon again if updates are still unavailable.
    ''' </summary>
    Private Sub pctDisconnected_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pctDisconnected.Click
        pctDisconnected.Visible = False
        rpUpdater.ResetAvailabilityStatus()
        RefreshUpdateAlertVisibility()
    End Sub

    Private Sub cmdAppUpdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppUpdate.Click
        ' UpdateStatus is compared without case. "none" only informs the user, "complete" asks and
        ' calls CreateVersion(True) on Yes, and any other value opens the update web.
        If rpSettings.UpdateStatus = "none" Then
            'Actor: operator
            'Response: MsgBox / rpLang(cState: "frm_Main", cGroup: 6, cItem: 1, cLang: oData.ActLang)
            MsgBox(rpLang("frmMain", 6, 1), , rpData.Caption)
            Exit Sub
        ElseIf rpSettings.UpdateStatus = "complete" Then
            'Actor: operator
            'Response: query: rpLang(cState: "frm_Main", cGroup: 6, cItem: 2, cLang: oData.ActLang)
            If MsgBox(rpLang("frmMain", 6, 2), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then
                'Actor: program
                'Response: try auto check (creating and preparing version) first time after main app starting
                CreateVersion(True)
            Else 'Actor: operator continue with updating previews state
                Exit Sub
            End If
        Else
            'Actor: operator
            'Response: Go to update web for info anout ubdate or ubdate service
            UpdateWeb()
        End If
    End Sub

    ''' <summary>
    ''' When no updates are available, the disconnected icon is shown and the alert hidden. When
    ''' they are available, the icon is hidden and the Opening form runs "check-for-updates", whose
    ''' BoolResult decides whether the alert animates in.
    ''' </summary>
    Private Sub RefreshUpdateAlertVisibility()
        If rpUpdater.UpdatesAvailable Then
            pctDisconnected.Visible = False
            rpFrmLdr.Opening.ProcedeShow("check-for-updates")
            If rpFrmLdr.Opening.BoolResult Then
                ShowAppUpdateAlert()
            Else
                HideAppUpdateAlert()
            End If
        Else
            pctDisconnected.Visible = True
            HideAppUpdateAlert()
        End If
    End Sub

    Private Sub ShowAppUpdateAlert()
        ' Starting at -20 makes the timer wait several ticks before the button appears (see the
        ' tick handler).
        mlngUpdDispVal = -20
        tmrVisibilyty.Enabled = True
    End Sub

    Private Sub HideAppUpdateAlert()
        ' Hiding is immediate: the counter is reset, both controls are hidden and the timer stops,
        ' so no animation step can show them again.
        mlngUpdDispVal = 0
        cmdAppUpdate.Visible = False
        lblAppUpdImportant.Visible = False
        tmrVisibilyty.Enabled = False
    End Sub

    ''' <summary>
    ''' Each tick uses mlngUpdDispVal as a step counter into a table of button colors and then
    ''' advances it by one.
    ''' </summary>
    Private Sub tmrVisibilyty_Tick(ByVal eventSender As System.Object,
                                   ByVal eventArgs As System.EventArgs) Handles tmrVisibilyty.Tick
        Dim iColor As Integer
        Dim blnLastColor As Boolean = False
        ' Clamping makes any value above 22 jump straight to the final step.
        If mlngUpdDispVal > 22 Then
            mlngUpdDispVal = 22
        End If
        ' Starting from -20, ticks at -20 through -5 (16 ticks) only count up. At -4 the button
        ' appears in the lightest shade (197,104,104), darkens to its deepest at 17 (112,53,53),
        ' then lightens back to 128,64,64 at 22, which is the 43rd tick.
        Select Case mlngUpdDispVal
            Case 22 : iColor = RGB(128, 64, 64) : blnLastColor = True
            Case 21 : iColor = RGB(120, 57, 57)
            Case 20 : iColor = RGB(118, 56, 56)
            Case 19 : iColor = RGB(116, 55, 55)
            Case 18 : iColor = RGB(114, 54, 54)
            Case 17 : iColor = RGB(112, 53, 53)
            Case 16 : iColor = RGB(114, 54, 54)
            Case 15 : iColor = RGB(116, 55, 55)
            Case 14 : iColor = RGB(118, 56, 56)
            Case 13 : iColor = RGB(120, 57, 57)
            Case 12 : iColor = RGB(128, 64, 64)
            Case 11 : iColor = RGB(130, 65, 65)
            Case 10 : iColor = RGB(132, 66, 66)
            Case 9 : iColor = RGB(134, 67, 67)
            Case 8 : iColor = RGB(136, 68, 68)
            Case 7 : iColor = RGB(144, 69, 69)
            Case 6 : iColor = RGB(146, 70, 70)
            Case 5 : iColor = RGB(148, 71, 71)
            Case 4 : iColor = RGB(150, 72, 72)
            Case 3 : iColor = RGB(152, 73, 73)
            Case 2 : iColor = RGB(160, 80, 80)
            Case 1 : iColor = RGB(162, 81, 81)
            Case 0 : iColor = RGB(164, 82, 82)
            Case -1 : iColor = RGB(168, 84, 84)
            Case -2 : iColor = RGB(173, 86, 86)
            Case -3 : iColor = RGB(181, 96, 96)
            Case -4 : iColor = RGB(197, 104, 104)
            ' Only values below -4 reach this branch, because -4 through 22 are listed and larger
            ' values were clamped. They just count up without showing anything.
            Case Else
                mlngUpdDispVal = mlngUpdDispVal + 1
                Exit Sub
        End Select

        ' RGB places red in the low byte, which is the layout FromOle reads, so the components map
        ' across unchanged.
        cmdAppUpdate.BackColor = ColorTranslator.FromOle(iColor)
        If Not cmdAppUpdate.Visible Then cmdAppUpdate.Visible = True
        ' The final step shows the "important" label, stops the timer and resets the counter.
        If blnLastColor Then
            lblAppUpdImportant.Visible = True
            tmrVisibilyty.Enabled = False
            mlngUpdDispVal = 0
        Else
            mlngUpdDispVal = mlngUpdDispVal + 1
        End If
    End Sub

    Private Sub fmrFileChecker_Tick(ByVal eventSender As System.Object,
                                    ByVal eventArgs As System.EventArgs) Handles fmrFileChecker.Tick
        ' mblnDeciding keeps a tick from starting while an earlier one has not finished, and each
        ' exit path clears it again. Settings are reloaded only when FileTimeStampCheck returns
        ' True.
        If mblnDeciding Then Exit Sub
        mblnDeciding = True
        If Not rpSettings.AppSettings.FileTimeStampCheck Then
            mblnDeciding = False
            Exit Sub
        End If
        rpSettings.AppSettings.ReLoad()

        mblnDeciding = False
    End Sub

    Public Property HelpRestVal As String
        Set
            mstrHelpRestVal = Value
        End Set
        Get
            HelpRestVal = mstrHelpRestVal
        End Get
    End Property

    Public ReadOnly Property SelectedIconPackToInstall As String
        Get
            SelectedIconPackToInstall = mstrSelectedIconPack
        End Get
    End Property

    ''' <summary>
    ''' The designer is closed only if it was marked opened and is still visible, and ForceClose
    ''' runs before Hide.
    ''' </summary>
    Public Sub XdsDsgHide()
        If mblnXdsDsgOpened Then
            If frmXdsDesigner.StillVisible Then
                frmXdsDesigner.ForceClose()
                frmXdsDesigner.Hide()
            End If
        End If
    End Sub

    Friend Property XdsDsgOpened As Boolean
        Get
            Return mblnXdsDsgOpened
        End Get
        Set(value As Boolean)
            mblnXdsDsgOpened = value
        End Set
    End Property

    ''' <summary>
    ''' Clearing the address and dropping the form reference makes IntranetHide return early until a
    ''' new intranet form is set. Any exception is ignored.
    ''' </summary>
    Public Sub IntranetTerminate()
        Try
            mstrIntraAddress = ""
            mfrmIntraForm = Nothing
        Catch excErr As Exception
            'nothing
        End Try
    End Sub
    Public Sub IntranetHide()
        If mfrmIntraForm Is Nothing Then Exit Sub
        If Not mfrmIntraForm.Visible Then Exit Sub
        ' A visible intranet form is closed only while an address is set.
        If mstrIntraAddress <> "" Then
            mfrmIntraForm.Close()
        End If
    End Sub

    Friend Sub ToolsSettingsEdit()
    End Sub

    ''' <summary>
    ''' ToolsOpened is cleared before the form is hidden. Exceptions from either step are swallowed,
    ''' as they are in ToolsHide.
    ''' </summary>
    Friend Sub ToolsTerminate()
        Try
            mstrToolsAddress = ""
            frmTools.ToolsOpened = False
            frmTools.Hide()
        Catch excErr As Exception
        End Try
    End Sub
    Friend Sub ToolsHide()
        Try
            If Not frmTools.Visible Then Exit Sub
            frmTools.Hide()
        Catch excErr As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The tools folder is the app's system folder with "\tools" appended.
    ''' </summary>
    Friend ReadOnly Property ToolsWorkfolder As String
        Get
            ToolsWorkfolder = rpSettings.AppSettings.BasicReplicFoldersSystem & "\tools"
        End Get
    End Property

    Friend ReadOnly Property ToolsSrvSubfolder As String
        Get
            ToolsSrvSubfolder = ""
        End Get
    End Property

    Friend ReadOnly Property ToolsServerAddress As String
        Get
            ToolsServerAddress = rpSettings.AppSettings.BasicServerFoldersSrvName
        End Get
    End Property

    Friend ReadOnly Property ToolsSingleMode As Boolean
        Get
            ToolsSingleMode = False
        End Get
    End Property

    Friend ReadOnly Property ToolsWebRootFolder As String
        Get
            ToolsWebRootFolder = rpSettings.AppSettings.BasicServerFoldersWebRoot
        End Get
    End Property

    Friend ReadOnly Property ToolsServerType As Short
        Get
            ToolsServerType = glbFxnMarshaller
        End Get
    End Property

    Friend ReadOnly Property ToolsServerEnforcePwd As Boolean
        Get
            ToolsServerEnforcePwd = False
        End Get
    End Property

    Friend ReadOnly Property ToolsServerCombinatedAuth As Boolean
        Get
            ToolsServerCombinatedAuth = rpSettings.AppSettings.BasicServerFoldersSrvCombAuth
        End Get
    End Property

    Friend ReadOnly Property ToolsServerWorkSubfolder As String
        Get
            Dim srvURI As New System.Uri(ToolsServerAddress)
            ToolsServerWorkSubfolder = srvURI.Authority.Replace(":", "-")
        End Get
    End Property

    Friend ReadOnly Property ToolsServerLabel As String
        Get
            ' The label is the same text as the work subfolder.
            ToolsServerLabel = ToolsServerWorkSubfolder
        End Get
    End Property

    Friend ReadOnly Property ToolsLangCodeDefault As String
        Get
            ToolsLangCodeDefault = rpSettings.AppSettings.BasicCustomerDefaultLang
            ' An empty customer default language falls back to "cs".
            If ToolsLangCodeDefault = "" Then ToolsLangCodeDefault = "cs"
        End Get
    End Property

    Friend ReadOnly Property ToolsFolderSelect As CdatFolderSelect
        Get
            ToolsFolderSelect = rpData.FolderSelect
        End Get
    End Property

    Friend ReadOnly Property ToolsRpVersion As String
        Get
            ToolsRpVersion = rpData.Version
        End Get
    End Property

    Public Property AstWorkFld As String
        Get
            ' The viewer work folder is the app's system folder joined with the viewer subfolder
            ' by a backslash.
            AstWorkFld = rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfViewer
        End Get
        Set(value As String)

        End Set

    End Property

    Public ReadOnly Property AstSingleMode As Boolean
        Get
            AstSingleMode = False
        End Get
    End Property

    Public ReadOnly Property AstDefServerAddress As String
        Get
            AstDefServerAddress = rpSettings.AppSettings.BasicServerFoldersSrvName
        End Get
    End Property

    Private Sub lstIntApps_KeyPress(sender As Object, e As KeyPressEventArgs) Handles lstIntApps.KeyPress
        If mblnInitDrivOff Then Exit Sub
        ' Only Enter opens an entry. The selected position plus one matches the numbering that
        ' OpenLastAppSettings(1) uses for the first recent app.
        If CStr(e.KeyChar) <> vbCr Then Exit Sub
        If lstIntApps.SelectedIndex < 0 Then Exit Sub
        OpenLastAppSettings(CShort(lstIntApps.SelectedIndex + 1))
    End Sub
End Class
