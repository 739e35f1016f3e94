<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTransformsRegister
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
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdRemoveFolder As System.Windows.Forms.Button
	Public WithEvents cmdToolSaveFile As System.Windows.Forms.Button
	Public WithEvents cmdRemove As System.Windows.Forms.Button
	Public WithEvents txtRegDescr As System.Windows.Forms.TextBox
	Public WithEvents chkRegEnvirAddOn As System.Windows.Forms.CheckBox
	Public WithEvents chkRegEnvirForm As System.Windows.Forms.CheckBox
	Public WithEvents chkRegEnvirTable As System.Windows.Forms.CheckBox
	Public WithEvents txtRegOnlyForUser As System.Windows.Forms.TextBox
	Public WithEvents txtRegGroup As System.Windows.Forms.TextBox
	Public WithEvents txtRegOnlyForRole As System.Windows.Forms.TextBox
	Public WithEvents txtRegDocType As System.Windows.Forms.TextBox
	Public WithEvents txtRegComment As System.Windows.Forms.TextBox
	Public WithEvents txtRegLabel As System.Windows.Forms.TextBox
	Public WithEvents txtRegName As System.Windows.Forms.TextBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents lstRegistered As System.Windows.Forms.ListBox
	Public WithEvents lstNotRegistered As System.Windows.Forms.ListBox
	Public WithEvents lblFldDescr As System.Windows.Forms.Label
	Public WithEvents lblFldOnlyForUser As System.Windows.Forms.Label
	Public WithEvents lblFldGroup As System.Windows.Forms.Label
	Public WithEvents lblFldOnlyForRole As System.Windows.Forms.Label
	Public WithEvents lblFldDocType As System.Windows.Forms.Label
	Public WithEvents lblFldComment As System.Windows.Forms.Label
	Public WithEvents lblFldName As System.Windows.Forms.Label
	Public WithEvents lblNotRegDesc As System.Windows.Forms.Label
	Public WithEvents lblNotRegLabel As System.Windows.Forms.Label
	Public WithEvents lblRegistered As System.Windows.Forms.Label
	Public WithEvents lblNotRegistered As System.Windows.Forms.Label
	Public WithEvents lblDescr As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTransformsRegister))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdRemoveFolder = New System.Windows.Forms.Button
		Me.txtRegDescr = New System.Windows.Forms.TextBox
		Me.txtRegOnlyForUser = New System.Windows.Forms.TextBox
		Me.txtRegGroup = New System.Windows.Forms.TextBox
		Me.txtRegOnlyForRole = New System.Windows.Forms.TextBox
		Me.txtRegDocType = New System.Windows.Forms.TextBox
		Me.txtRegComment = New System.Windows.Forms.TextBox
		Me.txtRegLabel = New System.Windows.Forms.TextBox
		Me.txtRegName = New System.Windows.Forms.TextBox
		Me.txtRegParams = New System.Windows.Forms.TextBox
		Me.cmdAdd = New System.Windows.Forms.Button
		Me.cmdToolSaveFile = New System.Windows.Forms.Button
		Me.cmdRemove = New System.Windows.Forms.Button
		Me.chkRegEnvirAddOn = New System.Windows.Forms.CheckBox
		Me.chkRegEnvirForm = New System.Windows.Forms.CheckBox
		Me.chkRegEnvirTable = New System.Windows.Forms.CheckBox
		Me.cmdClose = New System.Windows.Forms.Button
		Me.lstRegistered = New System.Windows.Forms.ListBox
		Me.lstNotRegistered = New System.Windows.Forms.ListBox
		Me.lblFldDescr = New System.Windows.Forms.Label
		Me.lblFldOnlyForUser = New System.Windows.Forms.Label
		Me.lblFldGroup = New System.Windows.Forms.Label
		Me.lblFldOnlyForRole = New System.Windows.Forms.Label
		Me.lblFldDocType = New System.Windows.Forms.Label
		Me.lblFldComment = New System.Windows.Forms.Label
		Me.lblFldName = New System.Windows.Forms.Label
		Me.lblNotRegDesc = New System.Windows.Forms.Label
		Me.lblNotRegLabel = New System.Windows.Forms.Label
		Me.lblRegistered = New System.Windows.Forms.Label
		Me.lblNotRegistered = New System.Windows.Forms.Label
		Me.lblDescr = New System.Windows.Forms.Label
		Me.PictureBox2 = New System.Windows.Forms.PictureBox
		Me.chkRegEnvirServer = New System.Windows.Forms.CheckBox
		Me.chkRegOnBrimeria = New System.Windows.Forms.CheckBox
		Me.cmdToServer = New System.Windows.Forms.Button
		Me.chkUpdatableOnly = New System.Windows.Forms.CheckBox
		Me.lblStatus = New System.Windows.Forms.Label
		Me.lblParams = New System.Windows.Forms.Label
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdRemoveFolder
		'
		Me.cmdRemoveFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdRemoveFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRemoveFolder.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdRemoveFolder.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdRemoveFolder.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdRemoveFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdRemoveFolder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdRemoveFolder.Location = New System.Drawing.Point(496, 276)
		Me.cmdRemoveFolder.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdRemoveFolder.Name = "cmdRemoveFolder"
		Me.cmdRemoveFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRemoveFolder.Size = New System.Drawing.Size(140, 31)
		Me.cmdRemoveFolder.TabIndex = 31
		Me.cmdRemoveFolder.Text = "Odstranit složku"
		Me.ToolTip1.SetToolTip(Me.cmdRemoveFolder, "Odstranění neregistrované položky jako celé složky akce.")
		Me.cmdRemoveFolder.UseVisualStyleBackColor = False
		'
		'txtRegDescr
		'
		Me.txtRegDescr.AcceptsReturn = True
		Me.txtRegDescr.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRegDescr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRegDescr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRegDescr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.txtRegDescr.Location = New System.Drawing.Point(496, 444)
		Me.txtRegDescr.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRegDescr.MaxLength = 0
		Me.txtRegDescr.Multiline = True
		Me.txtRegDescr.Name = "txtRegDescr"
		Me.txtRegDescr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRegDescr.Size = New System.Drawing.Size(278, 46)
		Me.txtRegDescr.TabIndex = 15
		Me.ToolTip1.SetToolTip(Me.txtRegDescr, "Popis akce zobrazovaný uživateli, většinou v bublinové nápovědě.")
		'
		'txtRegOnlyForUser
		'
		Me.txtRegOnlyForUser.AcceptsReturn = True
		Me.txtRegOnlyForUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRegOnlyForUser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRegOnlyForUser.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRegOnlyForUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.txtRegOnlyForUser.Location = New System.Drawing.Point(496, 631)
		Me.txtRegOnlyForUser.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRegOnlyForUser.MaxLength = 0
		Me.txtRegOnlyForUser.Name = "txtRegOnlyForUser"
		Me.txtRegOnlyForUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRegOnlyForUser.Size = New System.Drawing.Size(278, 22)
		Me.txtRegOnlyForUser.TabIndex = 27
		Me.ToolTip1.SetToolTip(Me.txtRegOnlyForUser, "Vlastnost 'only-for-view' omezuje zobrazení akce v seznamu na uživatele patřící k vyjmenovaným rolím.")
		'
		'txtRegGroup
		'
		Me.txtRegGroup.AcceptsReturn = True
		Me.txtRegGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRegGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRegGroup.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRegGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.txtRegGroup.Location = New System.Drawing.Point(496, 414)
		Me.txtRegGroup.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRegGroup.MaxLength = 0
		Me.txtRegGroup.Name = "txtRegGroup"
		Me.txtRegGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRegGroup.Size = New System.Drawing.Size(278, 22)
		Me.txtRegGroup.TabIndex = 13
		Me.ToolTip1.SetToolTip(Me.txtRegGroup, "Uveďte skupinu (zobrazované jméno s diakritikou) v případě, že je zobrazovaných akcí (zejm. u přehledu) hodně a chcete je dělit do přehlednějších skupin.")
		'
		'txtRegOnlyForRole
		'
		Me.txtRegOnlyForRole.AcceptsReturn = True
		Me.txtRegOnlyForRole.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRegOnlyForRole.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRegOnlyForRole.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRegOnlyForRole.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.txtRegOnlyForRole.Location = New System.Drawing.Point(496, 607)
		Me.txtRegOnlyForRole.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRegOnlyForRole.MaxLength = 0
		Me.txtRegOnlyForRole.Name = "txtRegOnlyForRole"
		Me.txtRegOnlyForRole.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRegOnlyForRole.Size = New System.Drawing.Size(278, 22)
		Me.txtRegOnlyForRole.TabIndex = 25
		Me.ToolTip1.SetToolTip(Me.txtRegOnlyForRole, "Vlastnost 'only-for-view' omezuje zobrazení akce v seznamu na uživatele patřící k vyjmenovaným rolím.")
		'
		'txtRegDocType
		'
		Me.txtRegDocType.AcceptsReturn = True
		Me.txtRegDocType.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRegDocType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRegDocType.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRegDocType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.txtRegDocType.Location = New System.Drawing.Point(496, 582)
		Me.txtRegDocType.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRegDocType.MaxLength = 0
		Me.txtRegDocType.Name = "txtRegDocType"
		Me.txtRegDocType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRegDocType.Size = New System.Drawing.Size(278, 22)
		Me.txtRegDocType.TabIndex = 23
		Me.ToolTip1.SetToolTip(Me.txtRegDocType, "Vlastnost 'only-for-view' omezuje zobrazení akce v seznamu na přehledy založené na vyjmenovaných typech dokumentů.")
		'
		'txtRegComment
		'
		Me.txtRegComment.AcceptsReturn = True
		Me.txtRegComment.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRegComment.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRegComment.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRegComment.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.txtRegComment.Location = New System.Drawing.Point(496, 498)
		Me.txtRegComment.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRegComment.MaxLength = 0
		Me.txtRegComment.Multiline = True
		Me.txtRegComment.Name = "txtRegComment"
		Me.txtRegComment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRegComment.Size = New System.Drawing.Size(278, 45)
		Me.txtRegComment.TabIndex = 17
		Me.ToolTip1.SetToolTip(Me.txtRegComment, "Pracovní komentář zobrazovaný jen v registru, nikoli uživateli akce.")
		'
		'txtRegLabel
		'
		Me.txtRegLabel.AcceptsReturn = True
		Me.txtRegLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRegLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRegLabel.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRegLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.txtRegLabel.ForeColor = System.Drawing.Color.Gray
		Me.txtRegLabel.Location = New System.Drawing.Point(425, 347)
		Me.txtRegLabel.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRegLabel.MaxLength = 0
		Me.txtRegLabel.Name = "txtRegLabel"
		Me.txtRegLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRegLabel.Size = New System.Drawing.Size(349, 27)
		Me.txtRegLabel.TabIndex = 11
		Me.txtRegLabel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ToolTip1.SetToolTip(Me.txtRegLabel, "Uživateli zobrazovaný název akce v seznamu akcí.")
		'
		'txtRegName
		'
		Me.txtRegName.AcceptsReturn = True
		Me.txtRegName.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRegName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRegName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRegName.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.txtRegName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtRegName.Location = New System.Drawing.Point(496, 382)
		Me.txtRegName.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRegName.MaxLength = 0
		Me.txtRegName.Name = "txtRegName"
		Me.txtRegName.ReadOnly = True
		Me.txtRegName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRegName.Size = New System.Drawing.Size(278, 24)
		Me.txtRegName.TabIndex = 9
		Me.ToolTip1.SetToolTip(Me.txtRegName, "Systémový název akce pro její spouštění.")
		'
		'txtRegParams
		'
		Me.txtRegParams.AcceptsReturn = True
		Me.txtRegParams.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRegParams.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRegParams.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRegParams.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.txtRegParams.Location = New System.Drawing.Point(496, 655)
		Me.txtRegParams.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRegParams.MaxLength = 0
		Me.txtRegParams.Multiline = True
		Me.txtRegParams.Name = "txtRegParams"
		Me.txtRegParams.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRegParams.Size = New System.Drawing.Size(278, 46)
		Me.txtRegParams.TabIndex = 273
		Me.ToolTip1.SetToolTip(Me.txtRegParams, "Syntax: ({name}:varc|numb|decn|nkey|date|time|bool|text|area:{true|false}:{label})[(...)]...")
		'
		'cmdAdd
		'
		Me.cmdAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAdd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdAdd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdAdd.Image = My.Resources.Resources.arrowDown16
		Me.cmdAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cmdAdd.Location = New System.Drawing.Point(639, 276)
		Me.cmdAdd.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdd.Size = New System.Drawing.Size(135, 31)
		Me.cmdAdd.TabIndex = 32
		Me.cmdAdd.Text = "Registrovat"
		Me.cmdAdd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.cmdAdd.UseVisualStyleBackColor = False
		'
		'cmdToolSaveFile
		'
		Me.cmdToolSaveFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdToolSaveFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdToolSaveFile.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdToolSaveFile.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdToolSaveFile.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdToolSaveFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdToolSaveFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdToolSaveFile.Location = New System.Drawing.Point(529, 709)
		Me.cmdToolSaveFile.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdToolSaveFile.Name = "cmdToolSaveFile"
		Me.cmdToolSaveFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdToolSaveFile.Size = New System.Drawing.Size(96, 31)
		Me.cmdToolSaveFile.TabIndex = 30
		Me.cmdToolSaveFile.Text = "Uložit"
		Me.cmdToolSaveFile.UseVisualStyleBackColor = False
		'
		'cmdRemove
		'
		Me.cmdRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRemove.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdRemove.Location = New System.Drawing.Point(425, 709)
		Me.cmdRemove.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdRemove.Name = "cmdRemove"
		Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRemove.Size = New System.Drawing.Size(96, 31)
		Me.cmdRemove.TabIndex = 29
		Me.cmdRemove.Text = "Odstranit"
		Me.cmdRemove.UseVisualStyleBackColor = False
		'
		'chkRegEnvirAddOn
		'
		Me.chkRegEnvirAddOn.AutoSize = True
		Me.chkRegEnvirAddOn.BackColor = System.Drawing.SystemColors.Window
		Me.chkRegEnvirAddOn.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRegEnvirAddOn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkRegEnvirAddOn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.chkRegEnvirAddOn.Location = New System.Drawing.Point(626, 553)
		Me.chkRegEnvirAddOn.Margin = New System.Windows.Forms.Padding(4)
		Me.chkRegEnvirAddOn.Name = "chkRegEnvirAddOn"
		Me.chkRegEnvirAddOn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRegEnvirAddOn.Size = New System.Drawing.Size(71, 21)
		Me.chkRegEnvirAddOn.TabIndex = 21
		Me.chkRegEnvirAddOn.Text = "add-on"
		Me.chkRegEnvirAddOn.UseVisualStyleBackColor = False
		'
		'chkRegEnvirForm
		'
		Me.chkRegEnvirForm.AutoSize = True
		Me.chkRegEnvirForm.BackColor = System.Drawing.SystemColors.Window
		Me.chkRegEnvirForm.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRegEnvirForm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkRegEnvirForm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.chkRegEnvirForm.Location = New System.Drawing.Point(490, 553)
		Me.chkRegEnvirForm.Margin = New System.Windows.Forms.Padding(4)
		Me.chkRegEnvirForm.Name = "chkRegEnvirForm"
		Me.chkRegEnvirForm.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRegEnvirForm.Size = New System.Drawing.Size(54, 21)
		Me.chkRegEnvirForm.TabIndex = 20
		Me.chkRegEnvirForm.Text = "form"
		Me.chkRegEnvirForm.UseVisualStyleBackColor = False
		'
		'chkRegEnvirTable
		'
		Me.chkRegEnvirTable.AutoSize = True
		Me.chkRegEnvirTable.BackColor = System.Drawing.SystemColors.Window
		Me.chkRegEnvirTable.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRegEnvirTable.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkRegEnvirTable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.chkRegEnvirTable.Location = New System.Drawing.Point(425, 553)
		Me.chkRegEnvirTable.Margin = New System.Windows.Forms.Padding(4)
		Me.chkRegEnvirTable.Name = "chkRegEnvirTable"
		Me.chkRegEnvirTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRegEnvirTable.Size = New System.Drawing.Size(57, 21)
		Me.chkRegEnvirTable.TabIndex = 19
		Me.chkRegEnvirTable.Text = "table"
		Me.chkRegEnvirTable.UseVisualStyleBackColor = False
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
		Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.cmdClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdClose.Location = New System.Drawing.Point(19, 716)
		Me.cmdClose.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(129, 35)
		Me.cmdClose.TabIndex = 28
		Me.cmdClose.Text = "Zavřít"
		Me.cmdClose.UseVisualStyleBackColor = False
		'
		'lstRegistered
		'
		Me.lstRegistered.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.lstRegistered.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstRegistered.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstRegistered.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstRegistered.ItemHeight = 16
		Me.lstRegistered.Location = New System.Drawing.Point(19, 347)
		Me.lstRegistered.Margin = New System.Windows.Forms.Padding(4)
		Me.lstRegistered.Name = "lstRegistered"
		Me.lstRegistered.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstRegistered.Size = New System.Drawing.Size(383, 354)
		Me.lstRegistered.Sorted = True
		Me.lstRegistered.TabIndex = 7
		'
		'lstNotRegistered
		'
		Me.lstNotRegistered.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.lstNotRegistered.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstNotRegistered.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstNotRegistered.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstNotRegistered.ItemHeight = 16
		Me.lstNotRegistered.Location = New System.Drawing.Point(19, 98)
		Me.lstNotRegistered.Margin = New System.Windows.Forms.Padding(4)
		Me.lstNotRegistered.Name = "lstNotRegistered"
		Me.lstNotRegistered.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstNotRegistered.Size = New System.Drawing.Size(383, 194)
		Me.lstNotRegistered.Sorted = True
		Me.lstNotRegistered.TabIndex = 3
		'
		'lblFldDescr
		'
		Me.lblFldDescr.BackColor = System.Drawing.Color.White
		Me.lblFldDescr.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFldDescr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblFldDescr.Location = New System.Drawing.Point(415, 443)
		Me.lblFldDescr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblFldDescr.Name = "lblFldDescr"
		Me.lblFldDescr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFldDescr.Size = New System.Drawing.Size(77, 21)
		Me.lblFldDescr.TabIndex = 14
		Me.lblFldDescr.Text = "descr:"
		Me.lblFldDescr.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblFldOnlyForUser
		'
		Me.lblFldOnlyForUser.BackColor = System.Drawing.Color.White
		Me.lblFldOnlyForUser.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFldOnlyForUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblFldOnlyForUser.Location = New System.Drawing.Point(411, 631)
		Me.lblFldOnlyForUser.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblFldOnlyForUser.Name = "lblFldOnlyForUser"
		Me.lblFldOnlyForUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFldOnlyForUser.Size = New System.Drawing.Size(81, 21)
		Me.lblFldOnlyForUser.TabIndex = 26
		Me.lblFldOnlyForUser.Text = "only-for-user:"
		Me.lblFldOnlyForUser.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblFldGroup
		'
		Me.lblFldGroup.BackColor = System.Drawing.Color.White
		Me.lblFldGroup.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFldGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblFldGroup.Location = New System.Drawing.Point(416, 413)
		Me.lblFldGroup.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblFldGroup.Name = "lblFldGroup"
		Me.lblFldGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFldGroup.Size = New System.Drawing.Size(76, 21)
		Me.lblFldGroup.TabIndex = 12
		Me.lblFldGroup.Text = "group:"
		Me.lblFldGroup.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblFldOnlyForRole
		'
		Me.lblFldOnlyForRole.BackColor = System.Drawing.Color.White
		Me.lblFldOnlyForRole.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFldOnlyForRole.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblFldOnlyForRole.Location = New System.Drawing.Point(416, 607)
		Me.lblFldOnlyForRole.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblFldOnlyForRole.Name = "lblFldOnlyForRole"
		Me.lblFldOnlyForRole.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFldOnlyForRole.Size = New System.Drawing.Size(76, 21)
		Me.lblFldOnlyForRole.TabIndex = 24
		Me.lblFldOnlyForRole.Text = "only-for-role:"
		Me.lblFldOnlyForRole.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblFldDocType
		'
		Me.lblFldDocType.BackColor = System.Drawing.Color.White
		Me.lblFldDocType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFldDocType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblFldDocType.Location = New System.Drawing.Point(416, 582)
		Me.lblFldDocType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblFldDocType.Name = "lblFldDocType"
		Me.lblFldDocType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFldDocType.Size = New System.Drawing.Size(76, 21)
		Me.lblFldDocType.TabIndex = 22
		Me.lblFldDocType.Text = "doc-type:"
		Me.lblFldDocType.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblFldComment
		'
		Me.lblFldComment.BackColor = System.Drawing.Color.White
		Me.lblFldComment.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFldComment.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblFldComment.Location = New System.Drawing.Point(416, 497)
		Me.lblFldComment.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblFldComment.Name = "lblFldComment"
		Me.lblFldComment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFldComment.Size = New System.Drawing.Size(77, 20)
		Me.lblFldComment.TabIndex = 16
		Me.lblFldComment.Text = "comment:"
		Me.lblFldComment.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblFldName
		'
		Me.lblFldName.BackColor = System.Drawing.Color.White
		Me.lblFldName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFldName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblFldName.Location = New System.Drawing.Point(415, 382)
		Me.lblFldName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblFldName.Name = "lblFldName"
		Me.lblFldName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFldName.Size = New System.Drawing.Size(77, 25)
		Me.lblFldName.TabIndex = 8
		Me.lblFldName.Text = "name:"
		Me.lblFldName.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblNotRegDesc
		'
		Me.lblNotRegDesc.BackColor = System.Drawing.Color.White
		Me.lblNotRegDesc.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNotRegDesc.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblNotRegDesc.Location = New System.Drawing.Point(422, 143)
		Me.lblNotRegDesc.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblNotRegDesc.Name = "lblNotRegDesc"
		Me.lblNotRegDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNotRegDesc.Size = New System.Drawing.Size(352, 121)
		Me.lblNotRegDesc.TabIndex = 5
		Me.lblNotRegDesc.Text = " "
		'
		'lblNotRegLabel
		'
		Me.lblNotRegLabel.BackColor = System.Drawing.Color.White
		Me.lblNotRegLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNotRegLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblNotRegLabel.ForeColor = System.Drawing.Color.Gray
		Me.lblNotRegLabel.Location = New System.Drawing.Point(422, 98)
		Me.lblNotRegLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblNotRegLabel.Name = "lblNotRegLabel"
		Me.lblNotRegLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNotRegLabel.Size = New System.Drawing.Size(352, 41)
		Me.lblNotRegLabel.TabIndex = 4
		Me.lblNotRegLabel.Text = " "
		'
		'lblRegistered
		'
		Me.lblRegistered.BackColor = System.Drawing.Color.White
		Me.lblRegistered.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblRegistered.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblRegistered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblRegistered.Location = New System.Drawing.Point(16, 319)
		Me.lblRegistered.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblRegistered.Name = "lblRegistered"
		Me.lblRegistered.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRegistered.Size = New System.Drawing.Size(263, 21)
		Me.lblRegistered.TabIndex = 6
		Me.lblRegistered.Text = "Seznam již &registrovaných (pdk):"
		'
		'lblNotRegistered
		'
		Me.lblNotRegistered.BackColor = System.Drawing.Color.White
		Me.lblNotRegistered.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNotRegistered.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblNotRegistered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblNotRegistered.Location = New System.Drawing.Point(15, 73)
		Me.lblNotRegistered.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblNotRegistered.Name = "lblNotRegistered"
		Me.lblNotRegistered.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNotRegistered.Size = New System.Drawing.Size(263, 21)
		Me.lblNotRegistered.TabIndex = 2
		Me.lblNotRegistered.Text = "Seznam dosud &neregistrovaných:"
		'
		'lblDescr
		'
		Me.lblDescr.BackColor = System.Drawing.Color.White
		Me.lblDescr.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDescr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblDescr.Location = New System.Drawing.Point(16, 15)
		Me.lblDescr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblDescr.Name = "lblDescr"
		Me.lblDescr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDescr.Size = New System.Drawing.Size(658, 41)
		Me.lblDescr.TabIndex = 0
		Me.lblDescr.Text = "Registrace transformačních procedur jako nezávislých akcí spouštěných z přehledů či více typů dokumentů bez potřeby zapisovat kód akce."
		'
		'PictureBox2
		'
		Me.PictureBox2.Image = My.Resources.Resources.replication_quavarel_64
		Me.PictureBox2.Location = New System.Drawing.Point(689, 15)
		Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4)
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.Size = New System.Drawing.Size(85, 79)
		Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox2.TabIndex = 267
		Me.PictureBox2.TabStop = False
		'
		'chkRegEnvirServer
		'
		Me.chkRegEnvirServer.AutoSize = True
		Me.chkRegEnvirServer.BackColor = System.Drawing.SystemColors.Window
		Me.chkRegEnvirServer.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRegEnvirServer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkRegEnvirServer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.chkRegEnvirServer.Location = New System.Drawing.Point(552, 553)
		Me.chkRegEnvirServer.Margin = New System.Windows.Forms.Padding(4)
		Me.chkRegEnvirServer.Name = "chkRegEnvirServer"
		Me.chkRegEnvirServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRegEnvirServer.Size = New System.Drawing.Size(66, 21)
		Me.chkRegEnvirServer.TabIndex = 268
		Me.chkRegEnvirServer.Text = "server"
		Me.chkRegEnvirServer.UseVisualStyleBackColor = False
		'
		'chkRegOnBrimeria
		'
		Me.chkRegOnBrimeria.AutoSize = True
		Me.chkRegOnBrimeria.BackColor = System.Drawing.SystemColors.Window
		Me.chkRegOnBrimeria.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRegOnBrimeria.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkRegOnBrimeria.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.chkRegOnBrimeria.Location = New System.Drawing.Point(706, 553)
		Me.chkRegOnBrimeria.Margin = New System.Windows.Forms.Padding(4)
		Me.chkRegOnBrimeria.Name = "chkRegOnBrimeria"
		Me.chkRegOnBrimeria.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRegOnBrimeria.Size = New System.Drawing.Size(66, 21)
		Me.chkRegOnBrimeria.TabIndex = 269
		Me.chkRegOnBrimeria.Text = "brimeria"
		Me.chkRegOnBrimeria.UseVisualStyleBackColor = False
		'
		'cmdToServer
		'
		Me.cmdToServer.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdToServer.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdToServer.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdToServer.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdToServer.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdToServer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdToServer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdToServer.Location = New System.Drawing.Point(633, 709)
		Me.cmdToServer.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdToServer.Name = "cmdToServer"
		Me.cmdToServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdToServer.Size = New System.Drawing.Size(141, 31)
		Me.cmdToServer.TabIndex = 270
		Me.cmdToServer.Text = "Aktualizuj server"
		Me.cmdToServer.UseVisualStyleBackColor = False
		'
		'chkUpdatableOnly
		'
		Me.chkUpdatableOnly.AutoSize = True
		Me.chkUpdatableOnly.BackColor = System.Drawing.SystemColors.Window
		Me.chkUpdatableOnly.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkUpdatableOnly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkUpdatableOnly.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.chkUpdatableOnly.Location = New System.Drawing.Point(276, 315)
		Me.chkUpdatableOnly.Margin = New System.Windows.Forms.Padding(4)
		Me.chkUpdatableOnly.Name = "chkUpdatableOnly"
		Me.chkUpdatableOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkUpdatableOnly.Size = New System.Drawing.Size(119, 21)
		Me.chkUpdatableOnly.TabIndex = 271
		Me.chkUpdatableOnly.Text = "updatable only"
		Me.chkUpdatableOnly.UseVisualStyleBackColor = False
		'
		'lblStatus
		'
		Me.lblStatus.BackColor = System.Drawing.Color.White
		Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblStatus.Location = New System.Drawing.Point(168, 705)
		Me.lblStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStatus.Size = New System.Drawing.Size(234, 50)
		Me.lblStatus.TabIndex = 1
		Me.lblStatus.Text = "Aktualizuji odkazy na transformace v registru ..."
		Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblParams
		'
		Me.lblParams.BackColor = System.Drawing.Color.White
		Me.lblParams.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblParams.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblParams.Location = New System.Drawing.Point(415, 654)
		Me.lblParams.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblParams.Name = "lblParams"
		Me.lblParams.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblParams.Size = New System.Drawing.Size(77, 21)
		Me.lblParams.TabIndex = 272
		Me.lblParams.Text = "params:"
		Me.lblParams.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'frmTransformsRegister
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(794, 764)
		Me.Controls.Add(Me.txtRegParams)
		Me.Controls.Add(Me.lblParams)
		Me.Controls.Add(Me.lblNotRegLabel)
		Me.Controls.Add(Me.chkUpdatableOnly)
		Me.Controls.Add(Me.cmdToServer)
		Me.Controls.Add(Me.chkRegOnBrimeria)
		Me.Controls.Add(Me.chkRegEnvirServer)
		Me.Controls.Add(Me.PictureBox2)
		Me.Controls.Add(Me.cmdAdd)
		Me.Controls.Add(Me.cmdRemoveFolder)
		Me.Controls.Add(Me.cmdToolSaveFile)
		Me.Controls.Add(Me.cmdRemove)
		Me.Controls.Add(Me.txtRegDescr)
		Me.Controls.Add(Me.chkRegEnvirAddOn)
		Me.Controls.Add(Me.chkRegEnvirForm)
		Me.Controls.Add(Me.chkRegEnvirTable)
		Me.Controls.Add(Me.txtRegOnlyForUser)
		Me.Controls.Add(Me.txtRegGroup)
		Me.Controls.Add(Me.txtRegOnlyForRole)
		Me.Controls.Add(Me.txtRegDocType)
		Me.Controls.Add(Me.txtRegComment)
		Me.Controls.Add(Me.txtRegLabel)
		Me.Controls.Add(Me.txtRegName)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.lstRegistered)
		Me.Controls.Add(Me.lstNotRegistered)
		Me.Controls.Add(Me.lblFldDescr)
		Me.Controls.Add(Me.lblFldOnlyForUser)
		Me.Controls.Add(Me.lblFldGroup)
		Me.Controls.Add(Me.lblFldOnlyForRole)
		Me.Controls.Add(Me.lblFldDocType)
		Me.Controls.Add(Me.lblFldComment)
		Me.Controls.Add(Me.lblFldName)
		Me.Controls.Add(Me.lblNotRegDesc)
		Me.Controls.Add(Me.lblStatus)
		Me.Controls.Add(Me.lblRegistered)
		Me.Controls.Add(Me.lblNotRegistered)
		Me.Controls.Add(Me.lblDescr)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmTransformsRegister"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Registrace transformačních procedur"
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
	Public WithEvents chkRegEnvirServer As System.Windows.Forms.CheckBox
	Public WithEvents chkRegOnBrimeria As System.Windows.Forms.CheckBox
	Public WithEvents cmdToServer As System.Windows.Forms.Button
	Public WithEvents chkUpdatableOnly As System.Windows.Forms.CheckBox
	Public WithEvents lblStatus As System.Windows.Forms.Label
	Public WithEvents txtRegParams As System.Windows.Forms.TextBox
	Public WithEvents lblParams As System.Windows.Forms.Label
#End Region
End Class
