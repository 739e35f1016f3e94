Partial Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmnDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.cmnDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.cmnDialog1FolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.pctAppView = New System.Windows.Forms.Panel()
        Me.lblAppUrl = New System.Windows.Forms.Label()
        Me.pctInitView = New System.Windows.Forms.Panel()
        Me.chkIntStopUpdates = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdIntOpenLastApp = New System.Windows.Forms.Button()
        Me.cmdIntOpenAppItem = New System.Windows.Forms.Button()
        Me.cmdIntRemoveLast = New System.Windows.Forms.Button()
        Me.chkIntOpenAppAuto = New System.Windows.Forms.CheckBox()
        Me.cmdIntAbout = New System.Windows.Forms.Button()
        Me.lstIntApps = New System.Windows.Forms.ListBox()
        Me.cmdIntOpenApp = New System.Windows.Forms.Button()
        Me.cmdIntCerateApp = New System.Windows.Forms.Button()
        Me.txtHidden = New System.Windows.Forms.TextBox()
        Me.lblIntQuavarelFolder = New System.Windows.Forms.Label()
        Me.cmdAppQuavarelTools = New System.Windows.Forms.Button()
        Me.cmdAppIntranet = New System.Windows.Forms.Button()
        Me.pctDisconnected = New System.Windows.Forms.PictureBox()
        Me.lblAppUpdImportant = New System.Windows.Forms.Label()
        Me.cmdAppUpdate = New System.Windows.Forms.Button()
        Me.cmdAppVersBack = New System.Windows.Forms.Button()
        Me.cmdAppBasicSettsWzd = New System.Windows.Forms.Button()
        Me.cmdAppRcgViewer = New System.Windows.Forms.Button()
        Me.lblFoot = New System.Windows.Forms.Label()
        Me.cmdAppFunsViewer = New System.Windows.Forms.Button()
        Me.cmdAppAbout = New System.Windows.Forms.Button()
        Me.cmdAppXdsDesigner = New System.Windows.Forms.Button()
        Me.cmdAppSettings = New System.Windows.Forms.Button()
        Me.cmdAppCreate = New System.Windows.Forms.Button()
        Me.cmdAppClose = New System.Windows.Forms.Button()
        Me.cmdAppRoleList = New System.Windows.Forms.Button()
        Me.cmdAppReplicWizard = New System.Windows.Forms.Button()
        Me.cmbAppVersions = New System.Windows.Forms.ComboBox()
        Me.cmdAppVersAdd = New System.Windows.Forms.Button()
        Me.cmdAppVersEdit = New System.Windows.Forms.Button()
        Me.cmdAppVersRemove = New System.Windows.Forms.Button()
        Me.cmdAppVersClose = New System.Windows.Forms.Button()
        Me.cmdAppVersDetail = New System.Windows.Forms.Button()
        Me.cmdAppTransforms = New System.Windows.Forms.Button()
        Me.cmdAppIconDownload = New System.Windows.Forms.Button()
        Me.cmdAppErrors = New System.Windows.Forms.Button()
        Me.cmdAppAnalyseCompl = New System.Windows.Forms.Button()
        Me.cmdAppComplViewer = New System.Windows.Forms.Button()
        Me.cmdAppDevBranches = New System.Windows.Forms.Button()
        Me.cmdAppClient = New System.Windows.Forms.Button()
        Me.cmdAppSQL = New System.Windows.Forms.Button()
        Me.cmdAppDadViewer = New System.Windows.Forms.Button()
        Me.cmdAppXdsViewer = New System.Windows.Forms.Button()
        Me.cmdAppXdsCompare = New System.Windows.Forms.Button()
        Me.cmdAppFormsViewer = New System.Windows.Forms.Button()
        Me.cmdAppSettingsViewer = New System.Windows.Forms.Button()
        Me.lblAppCaptCreateVer = New System.Windows.Forms.Label()
        Me.lblAppCaptChange = New System.Windows.Forms.Label()
        Me.lblAppVersCount = New System.Windows.Forms.Label()
        Me.lblAppCaptProblems = New System.Windows.Forms.Label()
        Me.lblAppCaptTools = New System.Windows.Forms.Label()
        Me.tmrVisibilyty = New System.Windows.Forms.Timer(Me.components)
        Me.fmrFileChecker = New System.Windows.Forms.Timer(Me.components)
        Me.pctAppView.SuspendLayout()
        Me.pctInitView.SuspendLayout()
        CType(Me.pctDisconnected, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmnDialog1Open
        '
        Me.cmnDialog1Open.InitialDirectory = "C:\Dokumenty"
        '
        'cmnDialog1Save
        '
        Me.cmnDialog1Save.InitialDirectory = "C:\Dokumenty"
        '
        'pctAppView
        '
        Me.pctAppView.AutoScroll = True
        Me.pctAppView.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pctAppView.BackColor = System.Drawing.Color.FromArgb(160, 80, 80)
        Me.pctAppView.Controls.Add(Me.lblAppUrl)
        Me.pctAppView.Controls.Add(Me.cmdAppQuavarelTools)
        Me.pctAppView.Controls.Add(Me.cmdAppIntranet)
        Me.pctAppView.Controls.Add(Me.pctDisconnected)
        Me.pctAppView.Controls.Add(Me.lblAppUpdImportant)
        Me.pctAppView.Controls.Add(Me.cmdAppUpdate)
        Me.pctAppView.Controls.Add(Me.cmdAppVersBack)
        Me.pctAppView.Controls.Add(Me.cmdAppBasicSettsWzd)
        Me.pctAppView.Controls.Add(Me.cmdAppRcgViewer)
        Me.pctAppView.Controls.Add(Me.lblFoot)
        Me.pctAppView.Controls.Add(Me.cmdAppFunsViewer)
        Me.pctAppView.Controls.Add(Me.cmdAppAbout)
        Me.pctAppView.Controls.Add(Me.cmdAppXdsDesigner)
        Me.pctAppView.Controls.Add(Me.cmdAppSettings)
        Me.pctAppView.Controls.Add(Me.cmdAppCreate)
        Me.pctAppView.Controls.Add(Me.cmdAppClose)
        Me.pctAppView.Controls.Add(Me.cmdAppRoleList)
        Me.pctAppView.Controls.Add(Me.cmdAppReplicWizard)
        Me.pctAppView.Controls.Add(Me.cmbAppVersions)
        Me.pctAppView.Controls.Add(Me.cmdAppVersAdd)
        Me.pctAppView.Controls.Add(Me.cmdAppVersEdit)
        Me.pctAppView.Controls.Add(Me.cmdAppVersRemove)
        Me.pctAppView.Controls.Add(Me.cmdAppVersClose)
        Me.pctAppView.Controls.Add(Me.cmdAppVersDetail)
        Me.pctAppView.Controls.Add(Me.cmdAppTransforms)
        Me.pctAppView.Controls.Add(Me.cmdAppIconDownload)
        Me.pctAppView.Controls.Add(Me.cmdAppErrors)
        Me.pctAppView.Controls.Add(Me.cmdAppAnalyseCompl)
        Me.pctAppView.Controls.Add(Me.cmdAppComplViewer)
        Me.pctAppView.Controls.Add(Me.cmdAppDevBranches)
        Me.pctAppView.Controls.Add(Me.cmdAppClient)
        Me.pctAppView.Controls.Add(Me.cmdAppSQL)
        Me.pctAppView.Controls.Add(Me.cmdAppDadViewer)
        Me.pctAppView.Controls.Add(Me.cmdAppXdsViewer)
        Me.pctAppView.Controls.Add(Me.cmdAppXdsCompare)
        Me.pctAppView.Controls.Add(Me.cmdAppFormsViewer)
        Me.pctAppView.Controls.Add(Me.cmdAppSettingsViewer)
        Me.pctAppView.Controls.Add(Me.lblAppCaptCreateVer)
        Me.pctAppView.Controls.Add(Me.lblAppCaptChange)
        Me.pctAppView.Controls.Add(Me.lblAppVersCount)
        Me.pctAppView.Controls.Add(Me.lblAppCaptProblems)
        Me.pctAppView.Controls.Add(Me.lblAppCaptTools)
        Me.pctAppView.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctAppView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pctAppView.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctAppView.Location = New System.Drawing.Point(0, 0)
        Me.pctAppView.Name = "pctAppView"
        Me.pctAppView.Size = New System.Drawing.Size(879, 779)
        Me.pctAppView.TabIndex = 15
        Me.pctAppView.TabStop = True
        Me.pctAppView.Visible = False
        '
        'lblAppUrl
        '
        Me.lblAppUrl.BackColor = System.Drawing.Color.Transparent
        Me.lblAppUrl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAppUrl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblAppUrl.ForeColor = System.Drawing.Color.White
        Me.lblAppUrl.Location = New System.Drawing.Point(460, 50)
        Me.lblAppUrl.Name = "lblAppUrl"
        Me.lblAppUrl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAppUrl.Size = New System.Drawing.Size(349, 17)
        Me.lblAppUrl.TabIndex = 123
        Me.lblAppUrl.Text = "(0)"
        Me.lblAppUrl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pctInitView
        '
        Me.pctInitView.AutoScroll = True
        Me.pctInitView.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pctInitView.BackColor = System.Drawing.Color.FromArgb(160, 80, 80)
        Me.pctInitView.Controls.Add(Me.chkIntStopUpdates)
        Me.pctInitView.Controls.Add(Me.Label6)
        Me.pctInitView.Controls.Add(Me.cmdIntOpenLastApp)
        Me.pctInitView.Controls.Add(Me.cmdIntOpenAppItem)
        Me.pctInitView.Controls.Add(Me.cmdIntRemoveLast)
        Me.pctInitView.Controls.Add(Me.chkIntOpenAppAuto)
        Me.pctInitView.Controls.Add(Me.cmdIntAbout)
        Me.pctInitView.Controls.Add(Me.lstIntApps)
        Me.pctInitView.Controls.Add(Me.cmdIntOpenApp)
        Me.pctInitView.Controls.Add(Me.cmdIntCerateApp)
        Me.pctInitView.Controls.Add(Me.txtHidden)
        Me.pctInitView.Controls.Add(Me.lblIntQuavarelFolder)
        Me.pctInitView.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctInitView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pctInitView.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctInitView.Location = New System.Drawing.Point(0, 0)
        Me.pctInitView.Name = "pctInitView"
        Me.pctInitView.Size = New System.Drawing.Size(879, 779)
        Me.pctInitView.TabIndex = 18
        Me.pctInitView.TabStop = True
        Me.pctInitView.Visible = False
        '
        'chkIntStopUpdates
        '
        Me.chkIntStopUpdates.AutoSize = True
        Me.chkIntStopUpdates.BackColor = System.Drawing.Color.Transparent
        Me.chkIntStopUpdates.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIntStopUpdates.ForeColor = System.Drawing.Color.White
        Me.chkIntStopUpdates.Location = New System.Drawing.Point(71, 713)
        Me.chkIntStopUpdates.Name = "chkIntStopUpdates"
        Me.chkIntStopUpdates.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIntStopUpdates.Size = New System.Drawing.Size(183, 17)
        Me.chkIntStopUpdates.TabIndex = 91
        Me.chkIntStopUpdates.Text = "pozastavit aktualizace replikátoru"
        Me.chkIntStopUpdates.UseVisualStyleBackColor = False
        Me.chkIntStopUpdates.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(160, 80, 80)
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(63, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(154, 26)
        Me.Label6.TabIndex = 90
        Me.Label6.Text = "Volba aplikace"
        '
        'cmdIntOpenLastApp
        '
        Me.cmdIntOpenLastApp.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdIntOpenLastApp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIntOpenLastApp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdIntOpenLastApp.ForeColor = System.Drawing.Color.White
        Me.cmdIntOpenLastApp.Image = My.Resources.to_application_arrow_60
        Me.cmdIntOpenLastApp.Location = New System.Drawing.Point(68, 81)
        Me.cmdIntOpenLastApp.Name = "cmdIntOpenLastApp"
        Me.cmdIntOpenLastApp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIntOpenLastApp.Size = New System.Drawing.Size(87, 87)
        Me.cmdIntOpenLastApp.TabIndex = 89
        Me.cmdIntOpenLastApp.Text = "Poslední"
        Me.cmdIntOpenLastApp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdIntOpenLastApp.UseVisualStyleBackColor = False
        '
        'cmdIntOpenAppItem
        '
        Me.cmdIntOpenAppItem.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdIntOpenAppItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIntOpenAppItem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdIntOpenAppItem.ForeColor = System.Drawing.Color.White
        Me.cmdIntOpenAppItem.Image = My.Resources.to_application_arrow_25
        Me.cmdIntOpenAppItem.Location = New System.Drawing.Point(782, 516)
        Me.cmdIntOpenAppItem.Name = "cmdIntOpenAppItem"
        Me.cmdIntOpenAppItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIntOpenAppItem.Size = New System.Drawing.Size(42, 42)
        Me.cmdIntOpenAppItem.TabIndex = 88
        Me.cmdIntOpenAppItem.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdIntOpenAppItem.UseVisualStyleBackColor = False
        '
        'cmdIntRemoveLast
        '
        Me.cmdIntRemoveLast.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdIntRemoveLast.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIntRemoveLast.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdIntRemoveLast.ForeColor = System.Drawing.Color.White
        Me.cmdIntRemoveLast.Image = My.Resources.close
        Me.cmdIntRemoveLast.Location = New System.Drawing.Point(737, 516)
        Me.cmdIntRemoveLast.Name = "cmdIntRemoveLast"
        Me.cmdIntRemoveLast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIntRemoveLast.Size = New System.Drawing.Size(42, 42)
        Me.cmdIntRemoveLast.TabIndex = 82
        Me.cmdIntRemoveLast.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdIntRemoveLast.UseVisualStyleBackColor = False
        '
        'chkIntOpenAppAuto
        '
        Me.chkIntOpenAppAuto.AutoSize = True
        Me.chkIntOpenAppAuto.BackColor = System.Drawing.Color.Transparent
        Me.chkIntOpenAppAuto.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIntOpenAppAuto.ForeColor = System.Drawing.Color.White
        Me.chkIntOpenAppAuto.Location = New System.Drawing.Point(469, 163)
        Me.chkIntOpenAppAuto.Name = "chkIntOpenAppAuto"
        Me.chkIntOpenAppAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIntOpenAppAuto.Size = New System.Drawing.Size(199, 17)
        Me.chkIntOpenAppAuto.TabIndex = 14
        Me.chkIntOpenAppAuto.Text = "automaticky otevřít při příštím startu"
        Me.chkIntOpenAppAuto.UseVisualStyleBackColor = False
        '
        'cmdIntAbout
        '
        Me.cmdIntAbout.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdIntAbout.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIntAbout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdIntAbout.ForeColor = System.Drawing.Color.White
        Me.cmdIntAbout.Image = My.Resources.about_quarter_50
        Me.cmdIntAbout.Location = New System.Drawing.Point(737, 645)
        Me.cmdIntAbout.Name = "cmdIntAbout"
        Me.cmdIntAbout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIntAbout.Size = New System.Drawing.Size(87, 87)
        Me.cmdIntAbout.TabIndex = 12
        Me.cmdIntAbout.Text = "O programu ..."
        Me.cmdIntAbout.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdIntAbout.UseVisualStyleBackColor = False
        '
        'lstIntApps
        '
        Me.lstIntApps.BackColor = System.Drawing.Color.FromArgb(160, 80, 80)
        Me.lstIntApps.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstIntApps.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstIntApps.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lstIntApps.ForeColor = System.Drawing.Color.White
        Me.lstIntApps.ItemHeight = 16
        Me.lstIntApps.Location = New System.Drawing.Point(68, 203)
        Me.lstIntApps.MaximumSize = New System.Drawing.Size(840, 289)
        Me.lstIntApps.MinimumSize = New System.Drawing.Size(84, 28)
        Me.lstIntApps.Name = "lstIntApps"
        Me.lstIntApps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstIntApps.Size = New System.Drawing.Size(756, 288)
        Me.lstIntApps.TabIndex = 11
        '
        'cmdIntOpenApp
        '
        Me.cmdIntOpenApp.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdIntOpenApp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIntOpenApp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdIntOpenApp.ForeColor = System.Drawing.Color.White
        Me.cmdIntOpenApp.Image = My.Resources.folder_open_50b
        Me.cmdIntOpenApp.Location = New System.Drawing.Point(161, 81)
        Me.cmdIntOpenApp.Name = "cmdIntOpenApp"
        Me.cmdIntOpenApp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIntOpenApp.Size = New System.Drawing.Size(87, 87)
        Me.cmdIntOpenApp.TabIndex = 9
        Me.cmdIntOpenApp.Text = "Otevřít..."
        Me.cmdIntOpenApp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdIntOpenApp.UseVisualStyleBackColor = False
        '
        'cmdIntCerateApp
        '
        Me.cmdIntCerateApp.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdIntCerateApp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIntCerateApp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdIntCerateApp.ForeColor = System.Drawing.Color.White
        Me.cmdIntCerateApp.Image = My.Resources.plus_50
        Me.cmdIntCerateApp.Location = New System.Drawing.Point(254, 81)
        Me.cmdIntCerateApp.Name = "cmdIntCerateApp"
        Me.cmdIntCerateApp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIntCerateApp.Size = New System.Drawing.Size(87, 87)
        Me.cmdIntCerateApp.TabIndex = 7
        Me.cmdIntCerateApp.Text = "Novou ..."
        Me.cmdIntCerateApp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdIntCerateApp.UseVisualStyleBackColor = False
        '
        'txtHidden
        '
        Me.txtHidden.AcceptsReturn = True
        Me.txtHidden.BackColor = System.Drawing.SystemColors.Window
        Me.txtHidden.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHidden.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHidden.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHidden.Location = New System.Drawing.Point(515, 81)
        Me.txtHidden.MaxLength = 0
        Me.txtHidden.Name = "txtHidden"
        Me.txtHidden.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHidden.Size = New System.Drawing.Size(177, 20)
        Me.txtHidden.TabIndex = 4
        Me.txtHidden.Text = " hidden"
        Me.txtHidden.Visible = False
        '
        'lblIntQuavarelFolder
        '
        Me.lblIntQuavarelFolder.BackColor = System.Drawing.Color.Transparent
        Me.lblIntQuavarelFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIntQuavarelFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblIntQuavarelFolder.ForeColor = System.Drawing.Color.White
        Me.lblIntQuavarelFolder.Location = New System.Drawing.Point(71, 578)
        Me.lblIntQuavarelFolder.Name = "lblIntQuavarelFolder"
        Me.lblIntQuavarelFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIntQuavarelFolder.Size = New System.Drawing.Size(755, 53)
        Me.lblIntQuavarelFolder.TabIndex = 5
        Me.lblIntQuavarelFolder.Text = "Program pro tvorbu a úpravu aplikací - alvaro replikator. Nastavená pracovní složka "
        '
        'cmdAppQuavarelTools
        '
        Me.cmdAppQuavarelTools.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppQuavarelTools.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppQuavarelTools.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppQuavarelTools.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppQuavarelTools.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppQuavarelTools.ForeColor = System.Drawing.Color.White
        Me.cmdAppQuavarelTools.Image = My.Resources.tools_50
        Me.cmdAppQuavarelTools.Location = New System.Drawing.Point(718, 537)
        Me.cmdAppQuavarelTools.Name = "cmdAppQuavarelTools"
        Me.cmdAppQuavarelTools.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppQuavarelTools.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppQuavarelTools.TabIndex = 122
        Me.cmdAppQuavarelTools.Text = "Tools"
        Me.cmdAppQuavarelTools.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppQuavarelTools.UseVisualStyleBackColor = False
        '
        'cmdAppIntranet
        '
        Me.cmdAppIntranet.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppIntranet.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppIntranet.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppIntranet.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppIntranet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppIntranet.ForeColor = System.Drawing.Color.White
        Me.cmdAppIntranet.Image = My.Resources.white_quavarel_bf_50
        Me.cmdAppIntranet.Location = New System.Drawing.Point(719, 81)
        Me.cmdAppIntranet.Name = "cmdAppIntranet"
        Me.cmdAppIntranet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppIntranet.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppIntranet.TabIndex = 121
        Me.cmdAppIntranet.Text = "Intranet"
        Me.cmdAppIntranet.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppIntranet.UseVisualStyleBackColor = False
        '
        'pctDisconnected
        '
        Me.pctDisconnected.Image = My.Resources.disconnected_50
        Me.pctDisconnected.Location = New System.Drawing.Point(440, 328)
        Me.pctDisconnected.Name = "pctDisconnected"
        Me.pctDisconnected.Size = New System.Drawing.Size(87, 86)
        Me.pctDisconnected.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctDisconnected.TabIndex = 120
        Me.pctDisconnected.TabStop = False
        Me.pctDisconnected.Visible = False
        '
        'lblAppUpdImportant
        '
        Me.lblAppUpdImportant.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.lblAppUpdImportant.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAppUpdImportant.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblAppUpdImportant.ForeColor = System.Drawing.Color.White
        Me.lblAppUpdImportant.Location = New System.Drawing.Point(509, 328)
        Me.lblAppUpdImportant.Name = "lblAppUpdImportant"
        Me.lblAppUpdImportant.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAppUpdImportant.Size = New System.Drawing.Size(18, 36)
        Me.lblAppUpdImportant.TabIndex = 119
        Me.lblAppUpdImportant.Text = "!"
        Me.lblAppUpdImportant.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAppUpdImportant.Visible = False
        '
        'cmdAppUpdate
        '
        Me.cmdAppUpdate.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppUpdate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdAppUpdate.ForeColor = System.Drawing.Color.White
        Me.cmdAppUpdate.Image = My.Resources.update_50
        Me.cmdAppUpdate.Location = New System.Drawing.Point(440, 328)
        Me.cmdAppUpdate.Name = "cmdAppUpdate"
        Me.cmdAppUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppUpdate.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppUpdate.TabIndex = 118
        Me.cmdAppUpdate.Text = "Aktualizace"
        Me.cmdAppUpdate.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppUpdate.UseVisualStyleBackColor = False
        Me.cmdAppUpdate.Visible = False
        '
        'cmdAppVersBack
        '
        Me.cmdAppVersBack.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppVersBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppVersBack.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppVersBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppVersBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAppVersBack.Image = My.Resources.ver_restore
        Me.cmdAppVersBack.Location = New System.Drawing.Point(718, 373)
        Me.cmdAppVersBack.Name = "cmdAppVersBack"
        Me.cmdAppVersBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppVersBack.Size = New System.Drawing.Size(42, 42)
        Me.cmdAppVersBack.TabIndex = 117
        Me.cmdAppVersBack.TabStop = False
        Me.cmdAppVersBack.UseVisualStyleBackColor = False
        '
        'cmdAppBasicSettsWzd
        '
        Me.cmdAppBasicSettsWzd.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppBasicSettsWzd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppBasicSettsWzd.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppBasicSettsWzd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppBasicSettsWzd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdAppBasicSettsWzd.ForeColor = System.Drawing.Color.White
        Me.cmdAppBasicSettsWzd.Image = My.Resources.to_application_arrow_60
        Me.cmdAppBasicSettsWzd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAppBasicSettsWzd.Location = New System.Drawing.Point(626, 81)
        Me.cmdAppBasicSettsWzd.Name = "cmdAppBasicSettsWzd"
        Me.cmdAppBasicSettsWzd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppBasicSettsWzd.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppBasicSettsWzd.TabIndex = 116
        Me.cmdAppBasicSettsWzd.Text = "Založení..."
        Me.cmdAppBasicSettsWzd.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppBasicSettsWzd.UseVisualStyleBackColor = False
        Me.cmdAppBasicSettsWzd.Visible = False
        '
        'cmdAppRcgViewer
        '
        Me.cmdAppRcgViewer.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppRcgViewer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppRcgViewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppRcgViewer.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppRcgViewer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppRcgViewer.ForeColor = System.Drawing.Color.White
        Me.cmdAppRcgViewer.Image = My.Resources.my_wizard_stick_50
        Me.cmdAppRcgViewer.Location = New System.Drawing.Point(442, 630)
        Me.cmdAppRcgViewer.Name = "cmdAppRcgViewer"
        Me.cmdAppRcgViewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppRcgViewer.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppRcgViewer.TabIndex = 19
        Me.cmdAppRcgViewer.Text = "Výrazy..."
        Me.cmdAppRcgViewer.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppRcgViewer.UseVisualStyleBackColor = False
        '
        'lblFoot
        '
        Me.lblFoot.AutoSize = True
        Me.lblFoot.ForeColor = System.Drawing.Color.FromArgb(238, 238, 238)
        Me.lblFoot.Location = New System.Drawing.Point(672, 749)
        Me.lblFoot.Name = "lblFoot"
        Me.lblFoot.Size = New System.Drawing.Size(88, 13)
        Me.lblFoot.TabIndex = 113
        Me.lblFoot.Text = "(c) 20.. alvaro .."
        '
        'cmdAppFunsViewer
        '
        Me.cmdAppFunsViewer.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppFunsViewer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppFunsViewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppFunsViewer.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppFunsViewer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppFunsViewer.ForeColor = System.Drawing.Color.White
        Me.cmdAppFunsViewer.Image = My.Resources.funs_25
        Me.cmdAppFunsViewer.Location = New System.Drawing.Point(764, 235)
        Me.cmdAppFunsViewer.Name = "cmdAppFunsViewer"
        Me.cmdAppFunsViewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppFunsViewer.Size = New System.Drawing.Size(42, 42)
        Me.cmdAppFunsViewer.TabIndex = 18
        Me.cmdAppFunsViewer.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppFunsViewer.UseVisualStyleBackColor = False
        '
        'cmdAppAbout
        '
        Me.cmdAppAbout.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppAbout.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppAbout.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppAbout.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppAbout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppAbout.ForeColor = System.Drawing.Color.White
        Me.cmdAppAbout.Image = My.Resources.about_quarter_50
        Me.cmdAppAbout.Location = New System.Drawing.Point(718, 630)
        Me.cmdAppAbout.Name = "cmdAppAbout"
        Me.cmdAppAbout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppAbout.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppAbout.TabIndex = 20
        Me.cmdAppAbout.Text = "O programu..."
        Me.cmdAppAbout.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppAbout.UseVisualStyleBackColor = False
        '
        'cmdAppXdsDesigner
        '
        Me.cmdAppXdsDesigner.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppXdsDesigner.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppXdsDesigner.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppXdsDesigner.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppXdsDesigner.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppXdsDesigner.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdAppXdsDesigner.ForeColor = System.Drawing.Color.White
        Me.cmdAppXdsDesigner.Image = My.Resources.White_DNA_100
        Me.cmdAppXdsDesigner.Location = New System.Drawing.Point(68, 235)
        Me.cmdAppXdsDesigner.Name = "cmdAppXdsDesigner"
        Me.cmdAppXdsDesigner.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppXdsDesigner.Size = New System.Drawing.Size(180, 180)
        Me.cmdAppXdsDesigner.TabIndex = 1
        Me.cmdAppXdsDesigner.Text = "XDS Designer"
        Me.cmdAppXdsDesigner.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppXdsDesigner.UseVisualStyleBackColor = False
        '
        'cmdAppSettings
        '
        Me.cmdAppSettings.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppSettings.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppSettings.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppSettings.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppSettings.ForeColor = System.Drawing.Color.White
        Me.cmdAppSettings.Image = My.Resources.gear_50
        Me.cmdAppSettings.Location = New System.Drawing.Point(440, 81)
        Me.cmdAppSettings.Name = "cmdAppSettings"
        Me.cmdAppSettings.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppSettings.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppSettings.TabIndex = 23
        Me.cmdAppSettings.Text = "Nastavení..."
        Me.cmdAppSettings.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppSettings.UseVisualStyleBackColor = False
        '
        'cmdAppCreate
        '
        Me.cmdAppCreate.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppCreate.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppCreate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppCreate.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppCreate.ForeColor = System.Drawing.Color.White
        Me.cmdAppCreate.Image = My.Resources.plus_50
        Me.cmdAppCreate.Location = New System.Drawing.Point(533, 81)
        Me.cmdAppCreate.Name = "cmdAppCreate"
        Me.cmdAppCreate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppCreate.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppCreate.TabIndex = 22
        Me.cmdAppCreate.Text = "Novou"
        Me.cmdAppCreate.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppCreate.UseVisualStyleBackColor = False
        '
        'cmdAppClose
        '
        Me.cmdAppClose.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppClose.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 22.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdAppClose.ForeColor = System.Drawing.Color.White
        Me.cmdAppClose.Image = My.Resources.from_application_arrow_60
        Me.cmdAppClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAppClose.Location = New System.Drawing.Point(68, 81)
        Me.cmdAppClose.Name = "cmdAppClose"
        Me.cmdAppClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppClose.Size = New System.Drawing.Size(366, 87)
        Me.cmdAppClose.TabIndex = 21
        Me.cmdAppClose.Text = "Milalio s.r.o."
        Me.cmdAppClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAppClose.UseVisualStyleBackColor = True
        '
        'cmdAppRoleList
        '
        Me.cmdAppRoleList.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppRoleList.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppRoleList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppRoleList.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppRoleList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppRoleList.ForeColor = System.Drawing.Color.White
        Me.cmdAppRoleList.Image = My.Resources.roles_50
        Me.cmdAppRoleList.Location = New System.Drawing.Point(440, 235)
        Me.cmdAppRoleList.Name = "cmdAppRoleList"
        Me.cmdAppRoleList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppRoleList.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppRoleList.TabIndex = 2
        Me.cmdAppRoleList.Text = "Seznam rolí"
        Me.cmdAppRoleList.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppRoleList.UseVisualStyleBackColor = False
        '
        'cmdAppReplicWizard
        '
        Me.cmdAppReplicWizard.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppReplicWizard.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppReplicWizard.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppReplicWizard.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppReplicWizard.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppReplicWizard.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdAppReplicWizard.ForeColor = System.Drawing.Color.White
        Me.cmdAppReplicWizard.Image = My.Resources.replication_100
        Me.cmdAppReplicWizard.Location = New System.Drawing.Point(254, 235)
        Me.cmdAppReplicWizard.Name = "cmdAppReplicWizard"
        Me.cmdAppReplicWizard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppReplicWizard.Size = New System.Drawing.Size(180, 180)
        Me.cmdAppReplicWizard.TabIndex = 3
        Me.cmdAppReplicWizard.Text = "Replikuj verzi..."
        Me.cmdAppReplicWizard.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppReplicWizard.UseVisualStyleBackColor = False
        '
        'cmbAppVersions
        '
        Me.cmbAppVersions.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmbAppVersions.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAppVersions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAppVersions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbAppVersions.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmbAppVersions.ForeColor = System.Drawing.Color.White
        Me.cmbAppVersions.Location = New System.Drawing.Point(68, 432)
        Me.cmbAppVersions.Name = "cmbAppVersions"
        Me.cmbAppVersions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAppVersions.Size = New System.Drawing.Size(738, 26)
        Me.cmbAppVersions.TabIndex = 4
        '
        'cmdAppVersAdd
        '
        Me.cmdAppVersAdd.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppVersAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppVersAdd.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppVersAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppVersAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAppVersAdd.Image = My.Resources.ver_new
        Me.cmdAppVersAdd.Location = New System.Drawing.Point(533, 373)
        Me.cmdAppVersAdd.Name = "cmdAppVersAdd"
        Me.cmdAppVersAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppVersAdd.Size = New System.Drawing.Size(42, 42)
        Me.cmdAppVersAdd.TabIndex = 34
        Me.cmdAppVersAdd.TabStop = False
        Me.cmdAppVersAdd.UseVisualStyleBackColor = False
        '
        'cmdAppVersEdit
        '
        Me.cmdAppVersEdit.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppVersEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppVersEdit.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppVersEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppVersEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAppVersEdit.Image = My.Resources.ver_write
        Me.cmdAppVersEdit.Location = New System.Drawing.Point(578, 373)
        Me.cmdAppVersEdit.Name = "cmdAppVersEdit"
        Me.cmdAppVersEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppVersEdit.Size = New System.Drawing.Size(42, 42)
        Me.cmdAppVersEdit.TabIndex = 33
        Me.cmdAppVersEdit.TabStop = False
        Me.cmdAppVersEdit.UseVisualStyleBackColor = False
        '
        'cmdAppVersRemove
        '
        Me.cmdAppVersRemove.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppVersRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppVersRemove.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppVersRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppVersRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAppVersRemove.Image = My.Resources.ver_close
        Me.cmdAppVersRemove.Location = New System.Drawing.Point(764, 373)
        Me.cmdAppVersRemove.Name = "cmdAppVersRemove"
        Me.cmdAppVersRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppVersRemove.Size = New System.Drawing.Size(42, 42)
        Me.cmdAppVersRemove.TabIndex = 32
        Me.cmdAppVersRemove.TabStop = False
        Me.cmdAppVersRemove.UseVisualStyleBackColor = False
        '
        'cmdAppVersClose
        '
        Me.cmdAppVersClose.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppVersClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppVersClose.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppVersClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppVersClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAppVersClose.Image = My.Resources.ver_lock
        Me.cmdAppVersClose.Location = New System.Drawing.Point(671, 373)
        Me.cmdAppVersClose.Name = "cmdAppVersClose"
        Me.cmdAppVersClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppVersClose.Size = New System.Drawing.Size(42, 42)
        Me.cmdAppVersClose.TabIndex = 31
        Me.cmdAppVersClose.TabStop = False
        Me.cmdAppVersClose.UseVisualStyleBackColor = False
        '
        'cmdAppVersDetail
        '
        Me.cmdAppVersDetail.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppVersDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppVersDetail.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppVersDetail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppVersDetail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAppVersDetail.Image = My.Resources.ver_preview
        Me.cmdAppVersDetail.Location = New System.Drawing.Point(626, 373)
        Me.cmdAppVersDetail.Name = "cmdAppVersDetail"
        Me.cmdAppVersDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppVersDetail.Size = New System.Drawing.Size(42, 42)
        Me.cmdAppVersDetail.TabIndex = 30
        Me.cmdAppVersDetail.TabStop = False
        Me.cmdAppVersDetail.UseVisualStyleBackColor = False
        '
        'cmdAppTransforms
        '
        Me.cmdAppTransforms.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppTransforms.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppTransforms.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppTransforms.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppTransforms.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppTransforms.ForeColor = System.Drawing.Color.White
        Me.cmdAppTransforms.Image = My.Resources.transforms_50
        Me.cmdAppTransforms.Location = New System.Drawing.Point(533, 235)
        Me.cmdAppTransforms.Name = "cmdAppTransforms"
        Me.cmdAppTransforms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppTransforms.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppTransforms.TabIndex = 5
        Me.cmdAppTransforms.Text = "Registr akcí"
        Me.cmdAppTransforms.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppTransforms.UseVisualStyleBackColor = False
        '
        'cmdAppIconDownload
        '
        Me.cmdAppIconDownload.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppIconDownload.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppIconDownload.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppIconDownload.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppIconDownload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppIconDownload.ForeColor = System.Drawing.Color.White
        Me.cmdAppIconDownload.Image = My.Resources.icon_download_25
        Me.cmdAppIconDownload.Location = New System.Drawing.Point(764, 280)
        Me.cmdAppIconDownload.Name = "cmdAppIconDownload"
        Me.cmdAppIconDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppIconDownload.Size = New System.Drawing.Size(42, 42)
        Me.cmdAppIconDownload.TabIndex = 6
        Me.cmdAppIconDownload.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppIconDownload.UseVisualStyleBackColor = False
        '
        'cmdAppErrors
        '
        Me.cmdAppErrors.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppErrors.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppErrors.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppErrors.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppErrors.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppErrors.ForeColor = System.Drawing.Color.White
        Me.cmdAppErrors.Image = My.Resources.errors_50
        Me.cmdAppErrors.Location = New System.Drawing.Point(254, 537)
        Me.cmdAppErrors.Name = "cmdAppErrors"
        Me.cmdAppErrors.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppErrors.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppErrors.TabIndex = 7
        Me.cmdAppErrors.Text = "Chyby"
        Me.cmdAppErrors.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppErrors.UseVisualStyleBackColor = False
        '
        'cmdAppAnalyseCompl
        '
        Me.cmdAppAnalyseCompl.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppAnalyseCompl.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppAnalyseCompl.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppAnalyseCompl.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppAnalyseCompl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppAnalyseCompl.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdAppAnalyseCompl.ForeColor = System.Drawing.Color.White
        Me.cmdAppAnalyseCompl.Image = My.Resources.bulb_100
        Me.cmdAppAnalyseCompl.Location = New System.Drawing.Point(68, 537)
        Me.cmdAppAnalyseCompl.Name = "cmdAppAnalyseCompl"
        Me.cmdAppAnalyseCompl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppAnalyseCompl.Size = New System.Drawing.Size(180, 180)
        Me.cmdAppAnalyseCompl.TabIndex = 8
        Me.cmdAppAnalyseCompl.Text = "Analýza..."
        Me.cmdAppAnalyseCompl.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppAnalyseCompl.UseVisualStyleBackColor = False
        '
        'cmdAppComplViewer
        '
        Me.cmdAppComplViewer.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppComplViewer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppComplViewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppComplViewer.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppComplViewer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppComplViewer.ForeColor = System.Drawing.Color.White
        Me.cmdAppComplViewer.Image = My.Resources.preview_compl_50
        Me.cmdAppComplViewer.Location = New System.Drawing.Point(254, 630)
        Me.cmdAppComplViewer.Name = "cmdAppComplViewer"
        Me.cmdAppComplViewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppComplViewer.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppComplViewer.TabIndex = 9
        Me.cmdAppComplViewer.Text = "Kompletované"
        Me.cmdAppComplViewer.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppComplViewer.UseVisualStyleBackColor = False
        '
        'cmdAppDevBranches
        '
        Me.cmdAppDevBranches.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppDevBranches.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppDevBranches.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppDevBranches.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppDevBranches.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppDevBranches.ForeColor = System.Drawing.Color.White
        Me.cmdAppDevBranches.Image = My.Resources.replication_25_dots
        Me.cmdAppDevBranches.Location = New System.Drawing.Point(719, 280)
        Me.cmdAppDevBranches.Name = "cmdAppDevBranches"
        Me.cmdAppDevBranches.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppDevBranches.Size = New System.Drawing.Size(42, 42)
        Me.cmdAppDevBranches.TabIndex = 10
        Me.cmdAppDevBranches.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppDevBranches.UseVisualStyleBackColor = False
        '
        'cmdAppClient
        '
        Me.cmdAppClient.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppClient.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppClient.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppClient.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppClient.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdAppClient.ForeColor = System.Drawing.Color.White
        Me.cmdAppClient.Image = My.Resources.user_25
        Me.cmdAppClient.Location = New System.Drawing.Point(719, 235)
        Me.cmdAppClient.Name = "cmdAppClient"
        Me.cmdAppClient.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppClient.Size = New System.Drawing.Size(42, 42)
        Me.cmdAppClient.TabIndex = 11
        Me.cmdAppClient.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppClient.UseVisualStyleBackColor = False
        '
        'cmdAppSQL
        '
        Me.cmdAppSQL.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppSQL.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppSQL.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppSQL.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppSQL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppSQL.ForeColor = System.Drawing.Color.White
        Me.cmdAppSQL.Image = My.Resources.sql_50
        Me.cmdAppSQL.Location = New System.Drawing.Point(533, 630)
        Me.cmdAppSQL.Name = "cmdAppSQL"
        Me.cmdAppSQL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppSQL.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppSQL.TabIndex = 12
        Me.cmdAppSQL.Text = "SQL dotazy..."
        Me.cmdAppSQL.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppSQL.UseVisualStyleBackColor = False
        '
        'cmdAppDadViewer
        '
        Me.cmdAppDadViewer.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppDadViewer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppDadViewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppDadViewer.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppDadViewer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppDadViewer.ForeColor = System.Drawing.Color.White
        Me.cmdAppDadViewer.Image = My.Resources.magnifying_glass_50
        Me.cmdAppDadViewer.Location = New System.Drawing.Point(442, 537)
        Me.cmdAppDadViewer.Name = "cmdAppDadViewer"
        Me.cmdAppDadViewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppDadViewer.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppDadViewer.TabIndex = 13
        Me.cmdAppDadViewer.Text = "DAD "
        Me.cmdAppDadViewer.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppDadViewer.UseVisualStyleBackColor = False
        '
        'cmdAppXdsViewer
        '
        Me.cmdAppXdsViewer.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppXdsViewer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppXdsViewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppXdsViewer.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppXdsViewer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppXdsViewer.ForeColor = System.Drawing.Color.White
        Me.cmdAppXdsViewer.Image = My.Resources.magnifying_glass_50
        Me.cmdAppXdsViewer.Location = New System.Drawing.Point(533, 537)
        Me.cmdAppXdsViewer.Name = "cmdAppXdsViewer"
        Me.cmdAppXdsViewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppXdsViewer.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppXdsViewer.TabIndex = 14
        Me.cmdAppXdsViewer.Text = "XDS "
        Me.cmdAppXdsViewer.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppXdsViewer.UseVisualStyleBackColor = False
        '
        'cmdAppXdsCompare
        '
        Me.cmdAppXdsCompare.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppXdsCompare.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppXdsCompare.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppXdsCompare.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppXdsCompare.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppXdsCompare.ForeColor = System.Drawing.Color.White
        Me.cmdAppXdsCompare.Image = My.Resources.compare_vers
        Me.cmdAppXdsCompare.Location = New System.Drawing.Point(626, 235)
        Me.cmdAppXdsCompare.Name = "cmdAppXdsCompare"
        Me.cmdAppXdsCompare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppXdsCompare.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppXdsCompare.TabIndex = 15
        Me.cmdAppXdsCompare.Text = "Rozdíly verzí"
        Me.cmdAppXdsCompare.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppXdsCompare.UseVisualStyleBackColor = False
        '
        'cmdAppFormsViewer
        '
        Me.cmdAppFormsViewer.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppFormsViewer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppFormsViewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppFormsViewer.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppFormsViewer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppFormsViewer.ForeColor = System.Drawing.Color.White
        Me.cmdAppFormsViewer.Image = My.Resources.magnifying_doc_501
        Me.cmdAppFormsViewer.Location = New System.Drawing.Point(626, 630)
        Me.cmdAppFormsViewer.Name = "cmdAppFormsViewer"
        Me.cmdAppFormsViewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppFormsViewer.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppFormsViewer.TabIndex = 16
        Me.cmdAppFormsViewer.Text = "Nové formuláře..."
        Me.cmdAppFormsViewer.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppFormsViewer.UseVisualStyleBackColor = False
        '
        'cmdAppSettingsViewer
        '
        Me.cmdAppSettingsViewer.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.cmdAppSettingsViewer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAppSettingsViewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAppSettingsViewer.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAppSettingsViewer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAppSettingsViewer.ForeColor = System.Drawing.Color.White
        Me.cmdAppSettingsViewer.Image = My.Resources.magnifying_gear_50
        Me.cmdAppSettingsViewer.Location = New System.Drawing.Point(625, 537)
        Me.cmdAppSettingsViewer.Name = "cmdAppSettingsViewer"
        Me.cmdAppSettingsViewer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAppSettingsViewer.Size = New System.Drawing.Size(87, 87)
        Me.cmdAppSettingsViewer.TabIndex = 17
        Me.cmdAppSettingsViewer.Text = "XML settings"
        Me.cmdAppSettingsViewer.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdAppSettingsViewer.UseVisualStyleBackColor = False
        '
        'lblAppCaptCreateVer
        '
        Me.lblAppCaptCreateVer.AutoSize = True
        Me.lblAppCaptCreateVer.BackColor = System.Drawing.Color.Transparent
        Me.lblAppCaptCreateVer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAppCaptCreateVer.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblAppCaptCreateVer.ForeColor = System.Drawing.Color.White
        Me.lblAppCaptCreateVer.Location = New System.Drawing.Point(66, 193)
        Me.lblAppCaptCreateVer.Name = "lblAppCaptCreateVer"
        Me.lblAppCaptCreateVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAppCaptCreateVer.Size = New System.Drawing.Size(224, 25)
        Me.lblAppCaptCreateVer.TabIndex = 77
        Me.lblAppCaptCreateVer.Text = "Tvorba verze aplikace"
        '
        'lblAppCaptChange
        '
        Me.lblAppCaptChange.AutoSize = True
        Me.lblAppCaptChange.BackColor = System.Drawing.Color.Transparent
        Me.lblAppCaptChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAppCaptChange.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblAppCaptChange.ForeColor = System.Drawing.Color.White
        Me.lblAppCaptChange.Location = New System.Drawing.Point(64, 44)
        Me.lblAppCaptChange.Name = "lblAppCaptChange"
        Me.lblAppCaptChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAppCaptChange.Size = New System.Drawing.Size(153, 25)
        Me.lblAppCaptChange.TabIndex = 72
        Me.lblAppCaptChange.Text = "Volba aplikace"
        '
        'lblAppVersCount
        '
        Me.lblAppVersCount.BackColor = System.Drawing.Color.Transparent
        Me.lblAppVersCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAppVersCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblAppVersCount.ForeColor = System.Drawing.Color.White
        Me.lblAppVersCount.Location = New System.Drawing.Point(707, 340)
        Me.lblAppVersCount.Name = "lblAppVersCount"
        Me.lblAppVersCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAppVersCount.Size = New System.Drawing.Size(109, 21)
        Me.lblAppVersCount.TabIndex = 59
        Me.lblAppVersCount.Text = "(0)"
        Me.lblAppVersCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblAppVersCount.Visible = False
        '
        'lblAppCaptProblems
        '
        Me.lblAppCaptProblems.AutoSize = True
        Me.lblAppCaptProblems.BackColor = System.Drawing.Color.Transparent
        Me.lblAppCaptProblems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAppCaptProblems.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblAppCaptProblems.ForeColor = System.Drawing.Color.White
        Me.lblAppCaptProblems.Location = New System.Drawing.Point(63, 496)
        Me.lblAppCaptProblems.Name = "lblAppCaptProblems"
        Me.lblAppCaptProblems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAppCaptProblems.Size = New System.Drawing.Size(174, 25)
        Me.lblAppCaptProblems.TabIndex = 55
        Me.lblAppCaptProblems.Text = "Řešení problémů"
        '
        'lblAppCaptTools
        '
        Me.lblAppCaptTools.AutoSize = True
        Me.lblAppCaptTools.BackColor = System.Drawing.Color.Transparent
        Me.lblAppCaptTools.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAppCaptTools.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblAppCaptTools.ForeColor = System.Drawing.Color.White
        Me.lblAppCaptTools.Location = New System.Drawing.Point(435, 496)
        Me.lblAppCaptTools.Name = "lblAppCaptTools"
        Me.lblAppCaptTools.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAppCaptTools.Size = New System.Drawing.Size(143, 25)
        Me.lblAppCaptTools.TabIndex = 52
        Me.lblAppCaptTools.Text = "Další nástroje"
        '
        'tmrVisibilyty
        '
        Me.tmrVisibilyty.Interval = 50
        '
        'fmrFileChecker
        '
        Me.fmrFileChecker.Enabled = True
        Me.fmrFileChecker.Interval = 1000
        '
        'frmMain
        '
        Me.BackColor = System.Drawing.Color.FromArgb(128, 64, 64)
        Me.ClientSize = New System.Drawing.Size(879, 779)
        Me.Controls.Add(Me.pctInitView)
        Me.Controls.Add(Me.pctAppView)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(11, 30)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "alvaro replicator"
        Me.pctAppView.ResumeLayout(False)
        Me.pctAppView.PerformLayout()
        Me.pctInitView.ResumeLayout(False)
        Me.pctInitView.PerformLayout()
        CType(Me.pctDisconnected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmnDialog1Open As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmnDialog1Save As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmnDialog1FolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label6 As Label
    Friend WithEvents pctDisconnected As PictureBox
    Friend WithEvents lblFoot As Label
    Friend WithEvents tmrVisibilyty As Timer
End Class
