<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRolesEdit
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
	Public WithEvents cmdRemoveRole As System.Windows.Forms.Button
	Public WithEvents cmdAddRole As System.Windows.Forms.Button
	Public WithEvents cmdRemoveSection As System.Windows.Forms.Button
	Public WithEvents cmdRename As System.Windows.Forms.Button
	Public WithEvents cmdAddSection As System.Windows.Forms.Button
	Public WithEvents lstSectionLevels As System.Windows.Forms.ListBox
	Public WithEvents txtRoleDescr As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents txtSecrecyLev As System.Windows.Forms.TextBox
	Public WithEvents lstSections As System.Windows.Forms.ListBox
	Public WithEvents txtRoleId As System.Windows.Forms.TextBox
	Public WithEvents cmbRoleType As System.Windows.Forms.ComboBox
	Public WithEvents lstRoles As System.Windows.Forms.ListBox
	Public WithEvents lblLevelsInfo As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRolesEdit))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.txtRoleDescr = New System.Windows.Forms.TextBox
		Me.cmdRemoveRole = New System.Windows.Forms.Button
		Me.cmdAddRole = New System.Windows.Forms.Button
		Me.cmdRemoveSection = New System.Windows.Forms.Button
		Me.cmdRename = New System.Windows.Forms.Button
		Me.cmdAddSection = New System.Windows.Forms.Button
		Me.lstSectionLevels = New System.Windows.Forms.ListBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.txtSecrecyLev = New System.Windows.Forms.TextBox
		Me.lstSections = New System.Windows.Forms.ListBox
		Me.txtRoleId = New System.Windows.Forms.TextBox
		Me.cmbRoleType = New System.Windows.Forms.ComboBox
		Me.lstRoles = New System.Windows.Forms.ListBox
		Me.lblLevelsInfo = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.txtRoleLabel = New System.Windows.Forms.TextBox
		Me.lblRoleLabel = New System.Windows.Forms.Label
		Me.lblRoleCoef = New System.Windows.Forms.Label
		Me.txtRoleCoef = New System.Windows.Forms.TextBox
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'txtRoleDescr
		'
		Me.txtRoleDescr.AcceptsReturn = True
		Me.txtRoleDescr.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRoleDescr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRoleDescr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRoleDescr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.txtRoleDescr.Location = New System.Drawing.Point(203, 164)
		Me.txtRoleDescr.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRoleDescr.MaxLength = 0
		Me.txtRoleDescr.Multiline = True
		Me.txtRoleDescr.Name = "txtRoleDescr"
		Me.txtRoleDescr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRoleDescr.Size = New System.Drawing.Size(406, 66)
		Me.txtRoleDescr.TabIndex = 10
		Me.ToolTip1.SetToolTip(Me.txtRoleDescr, "Popisek role (název, využití / účel atd.)")
		'
		'cmdRemoveRole
		'
		Me.cmdRemoveRole.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdRemoveRole.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRemoveRole.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdRemoveRole.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdRemoveRole.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdRemoveRole.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdRemoveRole.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdRemoveRole.Location = New System.Drawing.Point(181, 532)
		Me.cmdRemoveRole.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdRemoveRole.Name = "cmdRemoveRole"
		Me.cmdRemoveRole.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRemoveRole.Size = New System.Drawing.Size(172, 31)
		Me.cmdRemoveRole.TabIndex = 21
		Me.cmdRemoveRole.Text = "Odebrat poslední r."
		Me.cmdRemoveRole.UseVisualStyleBackColor = False
		'
		'cmdAddRole
		'
		Me.cmdAddRole.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdAddRole.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddRole.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdAddRole.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdAddRole.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdAddRole.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdAddRole.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdAddRole.Location = New System.Drawing.Point(181, 497)
		Me.cmdAddRole.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdAddRole.Name = "cmdAddRole"
		Me.cmdAddRole.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddRole.Size = New System.Drawing.Size(172, 31)
		Me.cmdAddRole.TabIndex = 20
		Me.cmdAddRole.Text = "Přidat novou roli..."
		Me.cmdAddRole.UseVisualStyleBackColor = False
		'
		'cmdRemoveSection
		'
		Me.cmdRemoveSection.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdRemoveSection.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRemoveSection.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdRemoveSection.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdRemoveSection.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdRemoveSection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdRemoveSection.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdRemoveSection.Location = New System.Drawing.Point(463, 432)
		Me.cmdRemoveSection.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdRemoveSection.Name = "cmdRemoveSection"
		Me.cmdRemoveSection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRemoveSection.Size = New System.Drawing.Size(145, 31)
		Me.cmdRemoveSection.TabIndex = 19
		Me.cmdRemoveSection.Text = "Odebrat oddělení"
		Me.cmdRemoveSection.UseVisualStyleBackColor = False
		'
		'cmdRename
		'
		Me.cmdRename.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdRename.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRename.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdRename.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdRename.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdRename.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdRename.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdRename.Location = New System.Drawing.Point(462, 393)
		Me.cmdRename.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdRename.Name = "cmdRename"
		Me.cmdRename.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRename.Size = New System.Drawing.Size(146, 31)
		Me.cmdRename.TabIndex = 18
		Me.cmdRename.Text = "Přejmenovat..."
		Me.cmdRename.UseVisualStyleBackColor = False
		'
		'cmdAddSection
		'
		Me.cmdAddSection.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdAddSection.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddSection.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdAddSection.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdAddSection.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdAddSection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdAddSection.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdAddSection.Location = New System.Drawing.Point(462, 354)
		Me.cmdAddSection.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdAddSection.Name = "cmdAddSection"
		Me.cmdAddSection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddSection.Size = New System.Drawing.Size(146, 31)
		Me.cmdAddSection.TabIndex = 17
		Me.cmdAddSection.Text = "Přidat oddělení..."
		Me.cmdAddSection.UseVisualStyleBackColor = False
		'
		'lstSectionLevels
		'
		Me.lstSectionLevels.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.lstSectionLevels.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstSectionLevels.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstSectionLevels.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lstSectionLevels.ItemHeight = 16
		Me.lstSectionLevels.Location = New System.Drawing.Point(416, 301)
		Me.lstSectionLevels.Margin = New System.Windows.Forms.Padding(4)
		Me.lstSectionLevels.Name = "lstSectionLevels"
		Me.lstSectionLevels.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstSectionLevels.Size = New System.Drawing.Size(38, 162)
		Me.lstSectionLevels.TabIndex = 15
		Me.lstSectionLevels.TabStop = False
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdCancel.Location = New System.Drawing.Point(447, 497)
		Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(161, 31)
		Me.cmdCancel.TabIndex = 14
		Me.cmdCancel.Text = "Storno"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdOK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdOK.Location = New System.Drawing.Point(447, 532)
		Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(161, 43)
		Me.cmdOK.TabIndex = 13
		Me.cmdOK.Text = "OK - Uložit"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'txtSecrecyLev
		'
		Me.txtSecrecyLev.AcceptsReturn = True
		Me.txtSecrecyLev.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtSecrecyLev.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtSecrecyLev.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSecrecyLev.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.txtSecrecyLev.Location = New System.Drawing.Point(417, 238)
		Me.txtSecrecyLev.Margin = New System.Windows.Forms.Padding(4)
		Me.txtSecrecyLev.MaxLength = 0
		Me.txtSecrecyLev.Name = "txtSecrecyLev"
		Me.txtSecrecyLev.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSecrecyLev.Size = New System.Drawing.Size(38, 22)
		Me.txtSecrecyLev.TabIndex = 8
		Me.txtSecrecyLev.Text = "1"
		Me.txtSecrecyLev.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'lstSections
		'
		Me.lstSections.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.lstSections.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstSections.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstSections.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lstSections.ItemHeight = 16
		Me.lstSections.Location = New System.Drawing.Point(203, 301)
		Me.lstSections.Margin = New System.Windows.Forms.Padding(4)
		Me.lstSections.Name = "lstSections"
		Me.lstSections.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstSections.Size = New System.Drawing.Size(209, 162)
		Me.lstSections.TabIndex = 12
		'
		'txtRoleId
		'
		Me.txtRoleId.AcceptsReturn = True
		Me.txtRoleId.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRoleId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRoleId.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRoleId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.139131!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.txtRoleId.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.txtRoleId.Location = New System.Drawing.Point(363, 120)
		Me.txtRoleId.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRoleId.MaxLength = 0
		Me.txtRoleId.Name = "txtRoleId"
		Me.txtRoleId.ReadOnly = True
		Me.txtRoleId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRoleId.Size = New System.Drawing.Size(73, 22)
		Me.txtRoleId.TabIndex = 6
		Me.txtRoleId.Text = "1"
		Me.txtRoleId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'cmbRoleType
		'
		Me.cmbRoleType.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.cmbRoleType.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbRoleType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbRoleType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.cmbRoleType.Location = New System.Drawing.Point(295, 58)
		Me.cmbRoleType.Margin = New System.Windows.Forms.Padding(4)
		Me.cmbRoleType.Name = "cmbRoleType"
		Me.cmbRoleType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbRoleType.Size = New System.Drawing.Size(194, 24)
		Me.cmbRoleType.TabIndex = 4
		'
		'lstRoles
		'
		Me.lstRoles.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.lstRoles.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstRoles.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstRoles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lstRoles.ItemHeight = 16
		Me.lstRoles.Location = New System.Drawing.Point(16, 49)
		Me.lstRoles.Margin = New System.Windows.Forms.Padding(4)
		Me.lstRoles.Name = "lstRoles"
		Me.lstRoles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstRoles.Size = New System.Drawing.Size(161, 514)
		Me.lstRoles.TabIndex = 1
		'
		'lblLevelsInfo
		'
		Me.lblLevelsInfo.BackColor = System.Drawing.Color.White
		Me.lblLevelsInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLevelsInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblLevelsInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblLevelsInfo.Location = New System.Drawing.Point(463, 251)
		Me.lblLevelsInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLevelsInfo.Name = "lblLevelsInfo"
		Me.lblLevelsInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLevelsInfo.Size = New System.Drawing.Size(147, 113)
		Me.lblLevelsInfo.TabIndex = 16
		Me.lblLevelsInfo.Text = "Každá role má svou základní přístupovou úroveň a v rámci jednotlivých oddělení je " & _
		"možné ji dále upravit při přejmenování odd."
		Me.lblLevelsInfo.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.Color.White
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(203, 144)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(90, 17)
		Me.Label7.TabIndex = 9
		Me.Label7.Text = "Popis využití:"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.Color.White
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(201, 240)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(213, 17)
		Me.Label6.TabIndex = 7
		Me.Label6.Text = "Přístupová úroveň (secrecy-lev):"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.Color.White
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(200, 280)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(92, 17)
		Me.Label5.TabIndex = 11
		Me.Label5.Text = "Pro oddělení:"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.Color.White
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.139131!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(292, 122)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(61, 17)
		Me.Label4.TabIndex = 5
		Me.Label4.Text = "ID role:"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.Color.White
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(203, 61)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(64, 17)
		Me.Label3.TabIndex = 3
		Me.Label3.Text = "Typ role:"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.White
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(203, 20)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(199, 21)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Vlastnosti vybrané role:"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.White
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(16, 20)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(151, 21)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Aktuální role:"
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = My.Resources.Resources.replication_quavarel_64
		Me.PictureBox1.Location = New System.Drawing.Point(524, -2)
		Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(85, 79)
		Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox1.TabIndex = 267
		Me.PictureBox1.TabStop = False
		'
		'txtRoleLabel
		'
		Me.txtRoleLabel.AcceptsReturn = True
		Me.txtRoleLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRoleLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRoleLabel.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRoleLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.txtRoleLabel.Location = New System.Drawing.Point(295, 90)
		Me.txtRoleLabel.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRoleLabel.MaxLength = 0
		Me.txtRoleLabel.Name = "txtRoleLabel"
		Me.txtRoleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRoleLabel.Size = New System.Drawing.Size(313, 22)
		Me.txtRoleLabel.TabIndex = 269
		Me.txtRoleLabel.Text = "1"
		'
		'lblRoleLabel
		'
		Me.lblRoleLabel.AutoSize = True
		Me.lblRoleLabel.BackColor = System.Drawing.Color.White
		Me.lblRoleLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblRoleLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblRoleLabel.Location = New System.Drawing.Point(203, 95)
		Me.lblRoleLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblRoleLabel.Name = "lblRoleLabel"
		Me.lblRoleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRoleLabel.Size = New System.Drawing.Size(47, 17)
		Me.lblRoleLabel.TabIndex = 268
		Me.lblRoleLabel.Text = "Štítek:"
		'
		'lblRoleCoef
		'
		Me.lblRoleCoef.AutoSize = True
		Me.lblRoleCoef.BackColor = System.Drawing.Color.White
		Me.lblRoleCoef.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblRoleCoef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.139131!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblRoleCoef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblRoleCoef.Location = New System.Drawing.Point(479, 122)
		Me.lblRoleCoef.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblRoleCoef.Name = "lblRoleCoef"
		Me.lblRoleCoef.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRoleCoef.Size = New System.Drawing.Size(68, 17)
		Me.lblRoleCoef.TabIndex = 270
		Me.lblRoleCoef.Text = "koeficient"
		'
		'txtRoleCoef
		'
		Me.txtRoleCoef.AcceptsReturn = True
		Me.txtRoleCoef.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtRoleCoef.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRoleCoef.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRoleCoef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.139131!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.txtRoleCoef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.txtRoleCoef.Location = New System.Drawing.Point(571, 120)
		Me.txtRoleCoef.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRoleCoef.MaxLength = 0
		Me.txtRoleCoef.Name = "txtRoleCoef"
		Me.txtRoleCoef.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRoleCoef.Size = New System.Drawing.Size(38, 22)
		Me.txtRoleCoef.TabIndex = 271
		Me.txtRoleCoef.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'frmRolesEdit
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(637, 597)
		Me.Controls.Add(Me.txtRoleCoef)
		Me.Controls.Add(Me.lblRoleCoef)
		Me.Controls.Add(Me.txtRoleLabel)
		Me.Controls.Add(Me.lblRoleLabel)
		Me.Controls.Add(Me.cmdRemoveRole)
		Me.Controls.Add(Me.cmdAddRole)
		Me.Controls.Add(Me.cmdRemoveSection)
		Me.Controls.Add(Me.cmdRename)
		Me.Controls.Add(Me.cmdAddSection)
		Me.Controls.Add(Me.lstSectionLevels)
		Me.Controls.Add(Me.txtRoleDescr)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.txtSecrecyLev)
		Me.Controls.Add(Me.lstSections)
		Me.Controls.Add(Me.txtRoleId)
		Me.Controls.Add(Me.cmbRoleType)
		Me.Controls.Add(Me.lstRoles)
		Me.Controls.Add(Me.lblLevelsInfo)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.PictureBox1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmRolesEdit"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Editace seznamu rolí"
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Public WithEvents txtRoleLabel As System.Windows.Forms.TextBox
	Public WithEvents lblRoleLabel As System.Windows.Forms.Label
	Public WithEvents lblRoleCoef As System.Windows.Forms.Label
	Public WithEvents txtRoleCoef As System.Windows.Forms.TextBox
#End Region 
End Class
