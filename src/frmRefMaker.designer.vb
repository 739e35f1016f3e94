<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmRefMaker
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
	Public WithEvents cmdUseSelect As System.Windows.Forms.Button
	Public WithEvents cmdUseBasedOn As System.Windows.Forms.Button
	Public WithEvents cmdUseSource As System.Windows.Forms.Button
	Public WithEvents cmdTlCross As System.Windows.Forms.Button
	Public WithEvents cmdTlForward As System.Windows.Forms.Button
	Public WithEvents cmdTlBackward As System.Windows.Forms.Button
	Public WithEvents cmdTlToSuperior As System.Windows.Forms.Button
	Public WithEvents cmdTlCopy As System.Windows.Forms.Button
	Public WithEvents cmdActualize As System.Windows.Forms.Button
	Public WithEvents chkCopyOnlyName As System.Windows.Forms.CheckBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents chkUseValueCommas As System.Windows.Forms.CheckBox
	Public WithEvents optAreaTmp As System.Windows.Forms.RadioButton
	Public WithEvents optDoc As System.Windows.Forms.RadioButton
	Public WithEvents txtFindName As System.Windows.Forms.TextBox
	Public WithEvents txtRelativeReference As System.Windows.Forms.TextBox
	Public WithEvents chkCopyRelative As System.Windows.Forms.CheckBox
	Public WithEvents chkCopyOnAnyChange As System.Windows.Forms.CheckBox
	Public WithEvents txtProperties As System.Windows.Forms.TextBox
	Public WithEvents lstChildNames As System.Windows.Forms.ListBox
	Public WithEvents txtResultReference As System.Windows.Forms.TextBox
	Public WithEvents cmbNameList As System.Windows.Forms.ComboBox
	Public WithEvents optDocService As System.Windows.Forms.RadioButton
	Public WithEvents optDocBody As System.Windows.Forms.RadioButton
	Public WithEvents fraDocRootType As System.Windows.Forms.GroupBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRefMaker))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdTlCross = New System.Windows.Forms.Button()
		Me.cmdTlForward = New System.Windows.Forms.Button()
		Me.cmdTlBackward = New System.Windows.Forms.Button()
		Me.cmdTlCopy = New System.Windows.Forms.Button()
		Me.cmdActualize = New System.Windows.Forms.Button()
		Me.chkCopyOnlyName = New System.Windows.Forms.CheckBox()
		Me.chkUseValueCommas = New System.Windows.Forms.CheckBox()
		Me.txtFindName = New System.Windows.Forms.TextBox()
		Me.chkCopyRelative = New System.Windows.Forms.CheckBox()
		Me.chkCopyOnAnyChange = New System.Windows.Forms.CheckBox()
		Me.txtResultReference = New System.Windows.Forms.TextBox()
		Me.cmdUseSelect = New System.Windows.Forms.Button()
		Me.cmdUseBasedOn = New System.Windows.Forms.Button()
		Me.cmdUseSource = New System.Windows.Forms.Button()
		Me.cmdTlToSuperior = New System.Windows.Forms.Button()
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.optAreaTmp = New System.Windows.Forms.RadioButton()
		Me.optDoc = New System.Windows.Forms.RadioButton()
		Me.txtRelativeReference = New System.Windows.Forms.TextBox()
		Me.txtProperties = New System.Windows.Forms.TextBox()
		Me.lstChildNames = New System.Windows.Forms.ListBox()
		Me.cmbNameList = New System.Windows.Forms.ComboBox()
		Me.fraDocRootType = New System.Windows.Forms.GroupBox()
		Me.optDocService = New System.Windows.Forms.RadioButton()
		Me.optDocBody = New System.Windows.Forms.RadioButton()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.fraDocRootType.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdTlCross
		'
		Me.cmdTlCross.BackColor = System.Drawing.Color.FromArgb(244, 244, 244)
		Me.cmdTlCross.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTlCross.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 80, 80)
		Me.cmdTlCross.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(188, 122, 122)
		Me.cmdTlCross.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.cmdTlCross.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdTlCross.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.cmdTlCross.Image = CType(resources.GetObject("cmdTlCross.Image"), System.Drawing.Image)
		Me.cmdTlCross.Location = New System.Drawing.Point(12, 120)
		Me.cmdTlCross.Name = "cmdTlCross"
		Me.cmdTlCross.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTlCross.Size = New System.Drawing.Size(25, 25)
		Me.cmdTlCross.TabIndex = 27
		Me.cmdTlCross.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdTlCross, "Natavit jako výchozí bod pro relativní.")
		Me.cmdTlCross.UseVisualStyleBackColor = False
		'
		'cmdTlForward
		'
		Me.cmdTlForward.BackColor = System.Drawing.Color.FromArgb(244, 244, 244)
		Me.cmdTlForward.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTlForward.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 80, 80)
		Me.cmdTlForward.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(188, 122, 122)
		Me.cmdTlForward.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.cmdTlForward.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdTlForward.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.cmdTlForward.Image = CType(resources.GetObject("cmdTlForward.Image"), System.Drawing.Image)
		Me.cmdTlForward.Location = New System.Drawing.Point(260, 68)
		Me.cmdTlForward.Name = "cmdTlForward"
		Me.cmdTlForward.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTlForward.Size = New System.Drawing.Size(25, 25)
		Me.cmdTlForward.TabIndex = 26
		Me.cmdTlForward.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdTlForward, "Najít další výskyt")
		Me.cmdTlForward.UseVisualStyleBackColor = False
		'
		'cmdTlBackward
		'
		Me.cmdTlBackward.BackColor = System.Drawing.Color.FromArgb(244, 244, 244)
		Me.cmdTlBackward.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTlBackward.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 80, 80)
		Me.cmdTlBackward.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(188, 122, 122)
		Me.cmdTlBackward.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.cmdTlBackward.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdTlBackward.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.cmdTlBackward.Image = CType(resources.GetObject("cmdTlBackward.Image"), System.Drawing.Image)
		Me.cmdTlBackward.Location = New System.Drawing.Point(232, 68)
		Me.cmdTlBackward.Name = "cmdTlBackward"
		Me.cmdTlBackward.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTlBackward.Size = New System.Drawing.Size(25, 25)
		Me.cmdTlBackward.TabIndex = 25
		Me.cmdTlBackward.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdTlBackward, "Najít předchozí výskyt")
		Me.cmdTlBackward.UseVisualStyleBackColor = False
		'
		'cmdTlCopy
		'
		Me.cmdTlCopy.BackColor = System.Drawing.Color.FromArgb(244, 244, 244)
		Me.cmdTlCopy.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTlCopy.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 80, 80)
		Me.cmdTlCopy.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(188, 122, 122)
		Me.cmdTlCopy.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.cmdTlCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdTlCopy.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.cmdTlCopy.Image = CType(resources.GetObject("cmdTlCopy.Image"), System.Drawing.Image)
		Me.cmdTlCopy.Location = New System.Drawing.Point(416, 68)
		Me.cmdTlCopy.Name = "cmdTlCopy"
		Me.cmdTlCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTlCopy.Size = New System.Drawing.Size(25, 25)
		Me.cmdTlCopy.TabIndex = 23
		Me.cmdTlCopy.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdTlCopy, "Kopírovat odkaz")
		Me.cmdTlCopy.UseVisualStyleBackColor = False
		'
		'cmdActualize
		'
		Me.cmdActualize.BackColor = System.Drawing.Color.FromArgb(244, 244, 244)
		Me.cmdActualize.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdActualize.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 80, 80)
		Me.cmdActualize.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(188, 122, 122)
		Me.cmdActualize.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.cmdActualize.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdActualize.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.cmdActualize.Image = CType(resources.GetObject("cmdActualize.Image"), System.Drawing.Image)
		Me.cmdActualize.Location = New System.Drawing.Point(692, 4)
		Me.cmdActualize.Name = "cmdActualize"
		Me.cmdActualize.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdActualize.Size = New System.Drawing.Size(25, 25)
		Me.cmdActualize.TabIndex = 22
		Me.cmdActualize.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdActualize, "Aktualizovat podkladová data")
		Me.cmdActualize.UseVisualStyleBackColor = False
		'
		'chkCopyOnlyName
		'
		Me.chkCopyOnlyName.BackColor = System.Drawing.SystemColors.Window
		Me.chkCopyOnlyName.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCopyOnlyName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCopyOnlyName.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.chkCopyOnlyName.Location = New System.Drawing.Point(716, 72)
		Me.chkCopyOnlyName.Name = "chkCopyOnlyName"
		Me.chkCopyOnlyName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCopyOnlyName.Size = New System.Drawing.Size(93, 21)
		Me.chkCopyOnlyName.TabIndex = 21
		Me.chkCopyOnlyName.Text = "jen jméno"
		Me.ToolTip1.SetToolTip(Me.chkCopyOnlyName, "Od místa, kde zvolíte volbu 'relativní' se bude odvíjet relativní cesta, která se bude rovněž kopírovat (po vypnutí volby se opět kopíruje absolutní cesta)")
		Me.chkCopyOnlyName.UseVisualStyleBackColor = False
		'
		'chkUseValueCommas
		'
		Me.chkUseValueCommas.BackColor = System.Drawing.SystemColors.Window
		Me.chkUseValueCommas.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkUseValueCommas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkUseValueCommas.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.chkUseValueCommas.Location = New System.Drawing.Point(572, 576)
		Me.chkUseValueCommas.Name = "chkUseValueCommas"
		Me.chkUseValueCommas.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkUseValueCommas.Size = New System.Drawing.Size(225, 17)
		Me.chkUseValueCommas.TabIndex = 19
		Me.chkUseValueCommas.Text = "zobrazovat obsah vlastností v uvozovkách"
		Me.ToolTip1.SetToolTip(Me.chkUseValueCommas, "Od místa, kde zvolíte volbu 'relativní' se bude odvíjet relativní cesta, která se bude rovněž kopírovat (po vypnutí volby se opět kopíruje absolutní cesta)")
		Me.chkUseValueCommas.UseVisualStyleBackColor = False
		'
		'txtFindName
		'
		Me.txtFindName.AcceptsReturn = True
		Me.txtFindName.BackColor = System.Drawing.Color.FromArgb(250, 250, 250)
		Me.txtFindName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFindName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFindName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFindName.Location = New System.Drawing.Point(112, 40)
		Me.txtFindName.MaxLength = 0
		Me.txtFindName.Name = "txtFindName"
		Me.txtFindName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFindName.Size = New System.Drawing.Size(97, 20)
		Me.txtFindName.TabIndex = 2
		Me.ToolTip1.SetToolTip(Me.txtFindName, "Hledání dokumentu dle počátečních znaků jména")
		'
		'chkCopyRelative
		'
		Me.chkCopyRelative.BackColor = System.Drawing.SystemColors.Window
		Me.chkCopyRelative.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCopyRelative.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCopyRelative.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.chkCopyRelative.Location = New System.Drawing.Point(600, 72)
		Me.chkCopyRelative.Name = "chkCopyRelative"
		Me.chkCopyRelative.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCopyRelative.Size = New System.Drawing.Size(93, 21)
		Me.chkCopyRelative.TabIndex = 15
		Me.chkCopyRelative.Text = "použít &relativní"
		Me.ToolTip1.SetToolTip(Me.chkCopyRelative, "Od místa, kde zvolíte volbu 'relativní' se bude odvíjet relativní cesta, která se bude rovněž kopírovat (po vypnutí volby se opět kopíruje absolutní cesta)")
		Me.chkCopyRelative.UseVisualStyleBackColor = False
		'
		'chkCopyOnAnyChange
		'
		Me.chkCopyOnAnyChange.BackColor = System.Drawing.SystemColors.Window
		Me.chkCopyOnAnyChange.Checked = True
		Me.chkCopyOnAnyChange.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkCopyOnAnyChange.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCopyOnAnyChange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCopyOnAnyChange.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.chkCopyOnAnyChange.Location = New System.Drawing.Point(460, 72)
		Me.chkCopyOnAnyChange.Name = "chkCopyOnAnyChange"
		Me.chkCopyOnAnyChange.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCopyOnAnyChange.Size = New System.Drawing.Size(117, 21)
		Me.chkCopyOnAnyChange.TabIndex = 14
		Me.chkCopyOnAnyChange.Text = "Kopírovat při změně"
		Me.ToolTip1.SetToolTip(Me.chkCopyOnAnyChange, "Pokud je tato volba použita, je obsah schránky neustále aktualizován dle současného obsahu řádku s tvořeným odkazem")
		Me.chkCopyOnAnyChange.UseVisualStyleBackColor = False
		'
		'txtResultReference
		'
		Me.txtResultReference.AcceptsReturn = True
		Me.txtResultReference.BackColor = System.Drawing.Color.FromArgb(250, 250, 250)
		Me.txtResultReference.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtResultReference.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtResultReference.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.txtResultReference.Location = New System.Drawing.Point(12, 96)
		Me.txtResultReference.MaxLength = 0
		Me.txtResultReference.Name = "txtResultReference"
		Me.txtResultReference.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtResultReference.Size = New System.Drawing.Size(785, 20)
		Me.txtResultReference.TabIndex = 8
		Me.ToolTip1.SetToolTip(Me.txtResultReference, "Tvořený absolutní odkaz")
		'
		'cmdUseSelect
		'
		Me.cmdUseSelect.BackColor = System.Drawing.Color.FromArgb(244, 244, 244)
		Me.cmdUseSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUseSelect.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 80, 80)
		Me.cmdUseSelect.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(188, 122, 122)
		Me.cmdUseSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.cmdUseSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdUseSelect.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.cmdUseSelect.Location = New System.Drawing.Point(680, 152)
		Me.cmdUseSelect.Name = "cmdUseSelect"
		Me.cmdUseSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUseSelect.Size = New System.Drawing.Size(101, 25)
		Me.cmdUseSelect.TabIndex = 31
		Me.cmdUseSelect.Text = "Výběr kurzorem"
		Me.cmdUseSelect.UseVisualStyleBackColor = False
		'
		'cmdUseBasedOn
		'
		Me.cmdUseBasedOn.BackColor = System.Drawing.Color.FromArgb(244, 244, 244)
		Me.cmdUseBasedOn.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUseBasedOn.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 80, 80)
		Me.cmdUseBasedOn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(188, 122, 122)
		Me.cmdUseBasedOn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.cmdUseBasedOn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdUseBasedOn.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.cmdUseBasedOn.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.cmdUseBasedOn.Location = New System.Drawing.Point(600, 152)
		Me.cmdUseBasedOn.Name = "cmdUseBasedOn"
		Me.cmdUseBasedOn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUseBasedOn.Size = New System.Drawing.Size(77, 25)
		Me.cmdUseBasedOn.TabIndex = 30
		Me.cmdUseBasedOn.Text = "based-on"
		Me.cmdUseBasedOn.UseVisualStyleBackColor = False
		'
		'cmdUseSource
		'
		Me.cmdUseSource.BackColor = System.Drawing.Color.FromArgb(244, 244, 244)
		Me.cmdUseSource.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUseSource.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 80, 80)
		Me.cmdUseSource.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(188, 122, 122)
		Me.cmdUseSource.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.cmdUseSource.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdUseSource.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.cmdUseSource.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.cmdUseSource.Location = New System.Drawing.Point(532, 152)
		Me.cmdUseSource.Name = "cmdUseSource"
		Me.cmdUseSource.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUseSource.Size = New System.Drawing.Size(65, 25)
		Me.cmdUseSource.TabIndex = 29
		Me.cmdUseSource.Text = "source"
		Me.cmdUseSource.UseVisualStyleBackColor = False
		'
		'cmdTlToSuperior
		'
		Me.cmdTlToSuperior.BackColor = System.Drawing.Color.FromArgb(244, 244, 244)
		Me.cmdTlToSuperior.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTlToSuperior.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 80, 80)
		Me.cmdTlToSuperior.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(188, 122, 122)
		Me.cmdTlToSuperior.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.cmdTlToSuperior.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdTlToSuperior.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.cmdTlToSuperior.Image = CType(resources.GetObject("cmdTlToSuperior.Image"), System.Drawing.Image)
		Me.cmdTlToSuperior.Location = New System.Drawing.Point(320, 68)
		Me.cmdTlToSuperior.Name = "cmdTlToSuperior"
		Me.cmdTlToSuperior.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTlToSuperior.Size = New System.Drawing.Size(25, 25)
		Me.cmdTlToSuperior.TabIndex = 24
		Me.cmdTlToSuperior.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdTlToSuperior.UseVisualStyleBackColor = False
		'
		'cmdClose
		'
		Me.cmdClose.BackColor = System.Drawing.Color.FromArgb(244, 244, 244)
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 80, 80)
		Me.cmdClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(188, 122, 122)
		Me.cmdClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdClose.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.cmdClose.Location = New System.Drawing.Point(720, 4)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(77, 25)
		Me.cmdClose.TabIndex = 20
		Me.cmdClose.Text = "Zavřít"
		Me.cmdClose.UseVisualStyleBackColor = False
		'
		'optAreaTmp
		'
		Me.optAreaTmp.BackColor = System.Drawing.SystemColors.Window
		Me.optAreaTmp.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAreaTmp.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.optAreaTmp.Location = New System.Drawing.Point(344, 10)
		Me.optAreaTmp.Name = "optAreaTmp"
		Me.optAreaTmp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAreaTmp.Size = New System.Drawing.Size(145, 20)
		Me.optAreaTmp.TabIndex = 17
		Me.optAreaTmp.TabStop = True
		Me.optAreaTmp.Text = "&šablonu oblasti"
		Me.optAreaTmp.UseVisualStyleBackColor = False
		'
		'optDoc
		'
		Me.optDoc.BackColor = System.Drawing.SystemColors.Window
		Me.optDoc.Checked = True
		Me.optDoc.Cursor = System.Windows.Forms.Cursors.Default
		Me.optDoc.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.optDoc.Location = New System.Drawing.Point(220, 10)
		Me.optDoc.Name = "optDoc"
		Me.optDoc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optDoc.Size = New System.Drawing.Size(113, 20)
		Me.optDoc.TabIndex = 16
		Me.optDoc.TabStop = True
		Me.optDoc.Text = "&dokument"
		Me.optDoc.UseVisualStyleBackColor = False
		'
		'txtRelativeReference
		'
		Me.txtRelativeReference.AcceptsReturn = True
		Me.txtRelativeReference.BackColor = System.Drawing.Color.FromArgb(250, 250, 250)
		Me.txtRelativeReference.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtRelativeReference.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRelativeReference.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
		Me.txtRelativeReference.Location = New System.Drawing.Point(44, 120)
		Me.txtRelativeReference.MaxLength = 0
		Me.txtRelativeReference.Name = "txtRelativeReference"
		Me.txtRelativeReference.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRelativeReference.Size = New System.Drawing.Size(752, 20)
		Me.txtRelativeReference.TabIndex = 9
		Me.txtRelativeReference.Tag = "Tvořený relativní odkaz"
		'
		'txtProperties
		'
		Me.txtProperties.AcceptsReturn = True
		Me.txtProperties.BackColor = System.Drawing.Color.FromArgb(250, 250, 250)
		Me.txtProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtProperties.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtProperties.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.txtProperties.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
		Me.txtProperties.Location = New System.Drawing.Point(256, 176)
		Me.txtProperties.MaxLength = 0
		Me.txtProperties.Multiline = True
		Me.txtProperties.Name = "txtProperties"
		Me.txtProperties.ReadOnly = True
		Me.txtProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtProperties.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtProperties.Size = New System.Drawing.Size(541, 392)
		Me.txtProperties.TabIndex = 13
		'
		'lstChildNames
		'
		Me.lstChildNames.BackColor = System.Drawing.Color.FromArgb(250, 250, 250)
		Me.lstChildNames.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lstChildNames.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstChildNames.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.lstChildNames.Location = New System.Drawing.Point(16, 176)
		Me.lstChildNames.Name = "lstChildNames"
		Me.lstChildNames.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstChildNames.Size = New System.Drawing.Size(233, 390)
		Me.lstChildNames.TabIndex = 11
		'
		'cmbNameList
		'
		Me.cmbNameList.BackColor = System.Drawing.Color.FromArgb(250, 250, 250)
		Me.cmbNameList.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbNameList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbNameList.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbNameList.Location = New System.Drawing.Point(216, 40)
		Me.cmbNameList.Name = "cmbNameList"
		Me.cmbNameList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbNameList.Size = New System.Drawing.Size(273, 21)
		Me.cmbNameList.TabIndex = 3
		'
		'fraDocRootType
		'
		Me.fraDocRootType.BackColor = System.Drawing.SystemColors.Window
		Me.fraDocRootType.Controls.Add(Me.optDocService)
		Me.fraDocRootType.Controls.Add(Me.optDocBody)
		Me.fraDocRootType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.fraDocRootType.Location = New System.Drawing.Point(504, 20)
		Me.fraDocRootType.Name = "fraDocRootType"
		Me.fraDocRootType.Padding = New System.Windows.Forms.Padding(0)
		Me.fraDocRootType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraDocRootType.Size = New System.Drawing.Size(173, 41)
		Me.fraDocRootType.TabIndex = 4
		Me.fraDocRootType.TabStop = False
		'
		'optDocService
		'
		Me.optDocService.BackColor = System.Drawing.SystemColors.Window
		Me.optDocService.Cursor = System.Windows.Forms.Cursors.Default
		Me.optDocService.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.optDocService.Location = New System.Drawing.Point(88, 16)
		Me.optDocService.Name = "optDocService"
		Me.optDocService.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optDocService.Size = New System.Drawing.Size(73, 17)
		Me.optDocService.TabIndex = 6
		Me.optDocService.TabStop = True
		Me.optDocService.Text = "&službu"
		Me.optDocService.UseVisualStyleBackColor = False
		'
		'optDocBody
		'
		Me.optDocBody.BackColor = System.Drawing.SystemColors.Window
		Me.optDocBody.Checked = True
		Me.optDocBody.Cursor = System.Windows.Forms.Cursors.Default
		Me.optDocBody.ForeColor = System.Drawing.Color.FromArgb(128, 64, 64)
		Me.optDocBody.Location = New System.Drawing.Point(8, 16)
		Me.optDocBody.Name = "optDocBody"
		Me.optDocBody.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optDocBody.Size = New System.Drawing.Size(73, 17)
		Me.optDocBody.TabIndex = 5
		Me.optDocBody.TabStop = True
		Me.optDocBody.Text = "&tělo"
		Me.optDocBody.UseVisualStyleBackColor = False
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.Color.White
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
		Me.Label7.Location = New System.Drawing.Point(392, 152)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(133, 17)
		Me.Label7.TabIndex = 28
		Me.Label7.Text = "Z vlastností použít:"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.Color.White
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
		Me.Label6.Location = New System.Drawing.Point(110, 77)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(116, 16)
		Me.Label6.TabIndex = 18
		Me.Label6.Text = "(absolutní a relativní)"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.White
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
		Me.Label2.Location = New System.Drawing.Point(40, 42)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(73, 17)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "&Hledat jméno:"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.Color.White
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
		Me.Label5.Location = New System.Drawing.Point(12, 76)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(113, 17)
		Me.Label5.TabIndex = 7
		Me.Label5.Text = "&Tvořený odkaz:"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.Color.White
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
		Me.Label4.Location = New System.Drawing.Point(256, 160)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(69, 17)
		Me.Label4.TabIndex = 12
		Me.Label4.Text = "&Vlastnosti:"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.Color.White
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
		Me.Label3.Location = New System.Drawing.Point(12, 160)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(153, 17)
		Me.Label3.TabIndex = 10
		Me.Label3.Text = "&Přehled potomků: "
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.White
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(137, 25)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Sestavit odkaz na"
		'
		'frmRefMaker
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(807, 596)
		Me.Controls.Add(Me.cmdUseSelect)
		Me.Controls.Add(Me.cmdUseBasedOn)
		Me.Controls.Add(Me.cmdUseSource)
		Me.Controls.Add(Me.cmdTlCross)
		Me.Controls.Add(Me.cmdTlForward)
		Me.Controls.Add(Me.cmdTlBackward)
		Me.Controls.Add(Me.cmdTlToSuperior)
		Me.Controls.Add(Me.cmdTlCopy)
		Me.Controls.Add(Me.cmdActualize)
		Me.Controls.Add(Me.chkCopyOnlyName)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.chkUseValueCommas)
		Me.Controls.Add(Me.optAreaTmp)
		Me.Controls.Add(Me.optDoc)
		Me.Controls.Add(Me.txtFindName)
		Me.Controls.Add(Me.txtRelativeReference)
		Me.Controls.Add(Me.chkCopyRelative)
		Me.Controls.Add(Me.chkCopyOnAnyChange)
		Me.Controls.Add(Me.txtProperties)
		Me.Controls.Add(Me.lstChildNames)
		Me.Controls.Add(Me.txtResultReference)
		Me.Controls.Add(Me.cmbNameList)
		Me.Controls.Add(Me.fraDocRootType)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmRefMaker"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Sestavování odkazu na dokument"
		Me.fraDocRootType.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
