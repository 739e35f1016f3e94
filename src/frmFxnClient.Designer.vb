<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFxnClient
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdReqRespWind As System.Windows.Forms.Button
	Public WithEvents cmdTranfProcRegister As System.Windows.Forms.Button
	Public WithEvents cmdTranfProcTests As System.Windows.Forms.Button
	Public WithEvents chkEnforcePsw As System.Windows.Forms.CheckBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public cmnDialog1Open As System.Windows.Forms.OpenFileDialog
	Public cmnDialog1Save As System.Windows.Forms.SaveFileDialog
	Public cmnDialog1Font As System.Windows.Forms.FontDialog
	Public cmnDialog1Color As System.Windows.Forms.ColorDialog
	Public cmnDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents lblInfo As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFxnClient))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdReqRespWind = New System.Windows.Forms.Button()
		Me.cmdTranfProcRegister = New System.Windows.Forms.Button()
		Me.cmdTranfProcTests = New System.Windows.Forms.Button()
		Me.chkEnforcePsw = New System.Windows.Forms.CheckBox()
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.cmnDialog1Open = New System.Windows.Forms.OpenFileDialog()
		Me.cmnDialog1Save = New System.Windows.Forms.SaveFileDialog()
		Me.cmnDialog1Font = New System.Windows.Forms.FontDialog()
		Me.cmnDialog1Color = New System.Windows.Forms.ColorDialog()
		Me.cmnDialog1Print = New System.Windows.Forms.PrintDialog()
		Me.lblInfo = New System.Windows.Forms.Label()
		Me.cmdSendDadUpdate = New System.Windows.Forms.Button()
		Me.cmdSendDirUpdate = New System.Windows.Forms.Button()
		Me.lblServerVer = New System.Windows.Forms.Label()
		Me.cmdXSettings = New System.Windows.Forms.Button()
		Me.cmdSiteFiles = New System.Windows.Forms.Button()
		Me.cmdLsvRegister = New System.Windows.Forms.Button()
		Me.cmdCustomColTemps = New System.Windows.Forms.Button()
		Me.PictureBox2 = New System.Windows.Forms.PictureBox()
		Me.PictureBox1 = New System.Windows.Forms.PictureBox()
		Me.cmdXVirtItems = New System.Windows.Forms.Button()
		Me.cmdOBVETRO = New System.Windows.Forms.Button()
		Me.lblObvetroLog = New System.Windows.Forms.Label()
		Me.cmdOBVETROSet = New System.Windows.Forms.Button()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdReqRespWind
		'
		Me.cmdReqRespWind.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdReqRespWind.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdReqRespWind.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdReqRespWind.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdReqRespWind.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdReqRespWind.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdReqRespWind.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdReqRespWind.Location = New System.Drawing.Point(167, 132)
		Me.cmdReqRespWind.Name = "cmdReqRespWind"
		Me.cmdReqRespWind.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdReqRespWind.Size = New System.Drawing.Size(226, 29)
		Me.cmdReqRespWind.TabIndex = 3
		Me.cmdReqRespWind.Text = "Testování požadavků ..."
		Me.cmdReqRespWind.UseVisualStyleBackColor = False
		'
		'cmdTranfProcRegister
		'
		Me.cmdTranfProcRegister.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdTranfProcRegister.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTranfProcRegister.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdTranfProcRegister.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdTranfProcRegister.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdTranfProcRegister.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdTranfProcRegister.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdTranfProcRegister.Location = New System.Drawing.Point(167, 96)
		Me.cmdTranfProcRegister.Name = "cmdTranfProcRegister"
		Me.cmdTranfProcRegister.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTranfProcRegister.Size = New System.Drawing.Size(226, 29)
		Me.cmdTranfProcRegister.TabIndex = 2
		Me.cmdTranfProcRegister.Text = "Registr transf. procedur ..."
		Me.cmdTranfProcRegister.UseVisualStyleBackColor = False
		'
		'cmdTranfProcTests
		'
		Me.cmdTranfProcTests.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdTranfProcTests.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTranfProcTests.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdTranfProcTests.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdTranfProcTests.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdTranfProcTests.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdTranfProcTests.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdTranfProcTests.Location = New System.Drawing.Point(167, 60)
		Me.cmdTranfProcTests.Name = "cmdTranfProcTests"
		Me.cmdTranfProcTests.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTranfProcTests.Size = New System.Drawing.Size(226, 29)
		Me.cmdTranfProcTests.TabIndex = 1
		Me.cmdTranfProcTests.Text = "Transformační procedury ..."
		Me.cmdTranfProcTests.UseVisualStyleBackColor = False
		'
		'chkEnforcePsw
		'
		Me.chkEnforcePsw.AutoSize = True
		Me.chkEnforcePsw.BackColor = System.Drawing.SystemColors.Window
		Me.chkEnforcePsw.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkEnforcePsw.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkEnforcePsw.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.chkEnforcePsw.Location = New System.Drawing.Point(102, 423)
		Me.chkEnforcePsw.Name = "chkEnforcePsw"
		Me.chkEnforcePsw.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkEnforcePsw.Size = New System.Drawing.Size(141, 17)
		Me.chkEnforcePsw.TabIndex = 10
		Me.chkEnforcePsw.Text = "vynucovat jméno a heslo"
		Me.chkEnforcePsw.UseVisualStyleBackColor = False
		'
		'cmdClose
		'
		Me.cmdClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdClose.Location = New System.Drawing.Point(280, 453)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(113, 34)
		Me.cmdClose.TabIndex = 0
		Me.cmdClose.Text = "Zavřít"
		Me.cmdClose.UseVisualStyleBackColor = False
		'
		'lblInfo
		'
		Me.lblInfo.BackColor = System.Drawing.Color.White
		Me.lblInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblInfo.Location = New System.Drawing.Point(16, 20)
		Me.lblInfo.Name = "lblInfo"
		Me.lblInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInfo.Size = New System.Drawing.Size(377, 37)
		Me.lblInfo.TabIndex = 0
		Me.lblInfo.Text = "Tato aplikace zpřístupňuje server alvaro pro následující úkony:"
		'
		'cmdSendDadUpdate
		'
		Me.cmdSendDadUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdSendDadUpdate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSendDadUpdate.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdSendDadUpdate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdSendDadUpdate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdSendDadUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdSendDadUpdate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdSendDadUpdate.Location = New System.Drawing.Point(167, 203)
		Me.cmdSendDadUpdate.Name = "cmdSendDadUpdate"
		Me.cmdSendDadUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSendDadUpdate.Size = New System.Drawing.Size(226, 29)
		Me.cmdSendDadUpdate.TabIndex = 5
		Me.cmdSendDadUpdate.Text = "Zadat dad-update"
		Me.cmdSendDadUpdate.UseVisualStyleBackColor = False
		'
		'cmdSendDirUpdate
		'
		Me.cmdSendDirUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdSendDirUpdate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSendDirUpdate.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdSendDirUpdate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdSendDirUpdate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdSendDirUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdSendDirUpdate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdSendDirUpdate.Location = New System.Drawing.Point(167, 167)
		Me.cmdSendDirUpdate.Name = "cmdSendDirUpdate"
		Me.cmdSendDirUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSendDirUpdate.Size = New System.Drawing.Size(226, 29)
		Me.cmdSendDirUpdate.TabIndex = 4
		Me.cmdSendDirUpdate.Text = "Zadat dad/web dir (soub.) update"
		Me.cmdSendDirUpdate.UseVisualStyleBackColor = False
		'
		'lblServerVer
		'
		Me.lblServerVer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.lblServerVer.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblServerVer.Font = New System.Drawing.Font("Courier New", 8.139131!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblServerVer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblServerVer.Location = New System.Drawing.Point(89, 453)
		Me.lblServerVer.Name = "lblServerVer"
		Me.lblServerVer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblServerVer.Size = New System.Drawing.Size(185, 34)
		Me.lblServerVer.TabIndex = 11
		Me.lblServerVer.Text = "server ver.: 8045678"
		Me.lblServerVer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'cmdXSettings
		'
		Me.cmdXSettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdXSettings.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdXSettings.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdXSettings.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdXSettings.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdXSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdXSettings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdXSettings.Location = New System.Drawing.Point(167, 310)
		Me.cmdXSettings.Name = "cmdXSettings"
		Me.cmdXSettings.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdXSettings.Size = New System.Drawing.Size(226, 29)
		Me.cmdXSettings.TabIndex = 8
		Me.cmdXSettings.Text = "X settings ..."
		Me.cmdXSettings.UseVisualStyleBackColor = False
		'
		'cmdSiteFiles
		'
		Me.cmdSiteFiles.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdSiteFiles.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSiteFiles.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdSiteFiles.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdSiteFiles.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdSiteFiles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdSiteFiles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdSiteFiles.Location = New System.Drawing.Point(167, 275)
		Me.cmdSiteFiles.Name = "cmdSiteFiles"
		Me.cmdSiteFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSiteFiles.Size = New System.Drawing.Size(226, 29)
		Me.cmdSiteFiles.TabIndex = 7
		Me.cmdSiteFiles.Text = "Volitelné soubory sídla..."
		Me.cmdSiteFiles.UseVisualStyleBackColor = False
		'
		'cmdLsvRegister
		'
		Me.cmdLsvRegister.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdLsvRegister.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLsvRegister.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdLsvRegister.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdLsvRegister.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdLsvRegister.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdLsvRegister.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdLsvRegister.Location = New System.Drawing.Point(167, 380)
		Me.cmdLsvRegister.Name = "cmdLsvRegister"
		Me.cmdLsvRegister.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLsvRegister.Size = New System.Drawing.Size(226, 29)
		Me.cmdLsvRegister.TabIndex = 9
		Me.cmdLsvRegister.Text = "BRIMERIA LSV Register..."
		Me.cmdLsvRegister.UseVisualStyleBackColor = False
		'
		'cmdCustomColTemps
		'
		Me.cmdCustomColTemps.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdCustomColTemps.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCustomColTemps.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdCustomColTemps.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdCustomColTemps.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdCustomColTemps.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdCustomColTemps.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdCustomColTemps.Location = New System.Drawing.Point(167, 239)
		Me.cmdCustomColTemps.Name = "cmdCustomColTemps"
		Me.cmdCustomColTemps.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCustomColTemps.Size = New System.Drawing.Size(226, 29)
		Me.cmdCustomColTemps.TabIndex = 6
		Me.cmdCustomColTemps.Text = "Tabulkové šablony..."
		Me.cmdCustomColTemps.UseVisualStyleBackColor = False
		'
		'PictureBox2
		'
		Me.PictureBox2.Image = My.Resources.Resources.tools2
		Me.PictureBox2.Location = New System.Drawing.Point(19, 60)
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.Size = New System.Drawing.Size(358, 357)
		Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox2.TabIndex = 267
		Me.PictureBox2.TabStop = False
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = My.Resources.Resources.replication_quavarel_64
		Me.PictureBox1.Location = New System.Drawing.Point(19, 423)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
		Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox1.TabIndex = 266
		Me.PictureBox1.TabStop = False
		'
		'cmdXVirtItems
		'
		Me.cmdXVirtItems.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdXVirtItems.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdXVirtItems.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdXVirtItems.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdXVirtItems.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdXVirtItems.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdXVirtItems.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdXVirtItems.Location = New System.Drawing.Point(167, 345)
		Me.cmdXVirtItems.Name = "cmdXVirtItems"
		Me.cmdXVirtItems.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdXVirtItems.Size = New System.Drawing.Size(226, 29)
		Me.cmdXVirtItems.TabIndex = 8
		Me.cmdXVirtItems.Text = "Virtual  X-items ..."
		Me.cmdXVirtItems.UseVisualStyleBackColor = False
		'
		'cmdOBVETRO
		'
		Me.cmdOBVETRO.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdOBVETRO.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOBVETRO.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdOBVETRO.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdOBVETRO.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdOBVETRO.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdOBVETRO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdOBVETRO.Location = New System.Drawing.Point(21, 380)
		Me.cmdOBVETRO.Name = "cmdOBVETRO"
		Me.cmdOBVETRO.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOBVETRO.Size = New System.Drawing.Size(62, 29)
		Me.cmdOBVETRO.TabIndex = 9
		Me.cmdOBVETRO.Text = "adminGet"
		Me.cmdOBVETRO.UseVisualStyleBackColor = False
		Me.cmdOBVETRO.Visible = False
		'
		'lblObvetroLog
		'
		Me.lblObvetroLog.BackColor = System.Drawing.Color.Transparent
		Me.lblObvetroLog.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblObvetroLog.ForeColor = System.Drawing.Color.Navy
		Me.lblObvetroLog.Location = New System.Drawing.Point(24, 64)
		Me.lblObvetroLog.Name = "lblObvetroLog"
		Me.lblObvetroLog.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblObvetroLog.Size = New System.Drawing.Size(140, 306)
		Me.lblObvetroLog.TabIndex = 268
		Me.lblObvetroLog.Text = "obvetro log:"
		Me.lblObvetroLog.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		Me.lblObvetroLog.Visible = False
		'
		'cmdOBVETROSet
		'
		Me.cmdOBVETROSet.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdOBVETROSet.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOBVETROSet.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdOBVETROSet.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdOBVETROSet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdOBVETROSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdOBVETROSet.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdOBVETROSet.Location = New System.Drawing.Point(89, 380)
		Me.cmdOBVETROSet.Name = "cmdOBVETROSet"
		Me.cmdOBVETROSet.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOBVETROSet.Size = New System.Drawing.Size(62, 29)
		Me.cmdOBVETROSet.TabIndex = 269
		Me.cmdOBVETROSet.Text = "boWrite"
		Me.cmdOBVETROSet.UseVisualStyleBackColor = False
		Me.cmdOBVETROSet.Visible = False
		'
		'frmFxnClient
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(410, 513)
		Me.Controls.Add(Me.cmdOBVETROSet)
		Me.Controls.Add(Me.lblObvetroLog)
		Me.Controls.Add(Me.cmdCustomColTemps)
		Me.Controls.Add(Me.cmdOBVETRO)
		Me.Controls.Add(Me.cmdLsvRegister)
		Me.Controls.Add(Me.cmdSiteFiles)
		Me.Controls.Add(Me.cmdXVirtItems)
		Me.Controls.Add(Me.cmdXSettings)
		Me.Controls.Add(Me.lblServerVer)
		Me.Controls.Add(Me.cmdSendDirUpdate)
		Me.Controls.Add(Me.PictureBox1)
		Me.Controls.Add(Me.cmdSendDadUpdate)
		Me.Controls.Add(Me.cmdReqRespWind)
		Me.Controls.Add(Me.cmdTranfProcRegister)
		Me.Controls.Add(Me.cmdTranfProcTests)
		Me.Controls.Add(Me.chkEnforcePsw)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.lblInfo)
		Me.Controls.Add(Me.PictureBox2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFxnClient"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Testovací klient serveru alvaro"
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents cmdSendDadUpdate As System.Windows.Forms.Button
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Public WithEvents cmdSendDirUpdate As System.Windows.Forms.Button
	Public WithEvents lblServerVer As System.Windows.Forms.Label
	Public WithEvents cmdXSettings As System.Windows.Forms.Button
	Public WithEvents cmdSiteFiles As System.Windows.Forms.Button
	Public WithEvents cmdLsvRegister As System.Windows.Forms.Button
	Public WithEvents cmdCustomColTemps As System.Windows.Forms.Button
	Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
	Public WithEvents cmdXVirtItems As System.Windows.Forms.Button
	Public WithEvents cmdOBVETRO As System.Windows.Forms.Button
	Public WithEvents lblObvetroLog As System.Windows.Forms.Label
	Public WithEvents cmdOBVETROSet As System.Windows.Forms.Button
#End Region 
End Class
