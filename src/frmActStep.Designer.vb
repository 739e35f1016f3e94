<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActStep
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
	Public WithEvents cmdCheckResSett As System.Windows.Forms.Button
	Public WithEvents cmdCheckInpSett As System.Windows.Forms.Button
	Public WithEvents cmdAddInput As System.Windows.Forms.Button
	Public WithEvents cmdRemoveInput As System.Windows.Forms.Button
	Public WithEvents cmdOptions As System.Windows.Forms.Button
	Public WithEvents cmdChooseTemp As System.Windows.Forms.Button
	Public WithEvents chkFileRequired As System.Windows.Forms.CheckBox
	Public WithEvents chkOpenDocSet As System.Windows.Forms.CheckBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents chkSendToServer As System.Windows.Forms.CheckBox
	Public WithEvents chkInputAndApply As System.Windows.Forms.CheckBox
	Public WithEvents lstInputIndex As System.Windows.Forms.ListBox
	Public WithEvents cmdOpenQuery As System.Windows.Forms.Button
	Public WithEvents optApplyOnUserDetail As System.Windows.Forms.RadioButton
	Public WithEvents txtInDocRefs As System.Windows.Forms.TextBox
	Public WithEvents optApplyOnDocRefs As System.Windows.Forms.RadioButton
	Public WithEvents txtInFile As System.Windows.Forms.TextBox
	Public WithEvents optApplyOnFile As System.Windows.Forms.RadioButton
	Public WithEvents optApplyOnBeforeOut As System.Windows.Forms.RadioButton
	Public WithEvents optApplyOnBeforeIn As System.Windows.Forms.RadioButton
	Public WithEvents optApplyOnPdkList As System.Windows.Forms.RadioButton
	Public WithEvents optApplyOnQueryResult As System.Windows.Forms.RadioButton
	Public WithEvents fraApplyOn As System.Windows.Forms.GroupBox
	Public WithEvents txtVarName As System.Windows.Forms.TextBox
	Public WithEvents cmbDType As System.Windows.Forms.ComboBox
	Public WithEvents chkInputOnly As System.Windows.Forms.CheckBox
    Public WithEvents chkTextIsError As System.Windows.Forms.CheckBox
    Public WithEvents txtNotes As System.Windows.Forms.TextBox
	Public WithEvents chkUseInForm As System.Windows.Forms.CheckBox
	Public WithEvents optSaveXml As System.Windows.Forms.RadioButton
	Public WithEvents optSaveTxt As System.Windows.Forms.RadioButton
	Public WithEvents fraSaveAs As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents txtLabel As System.Windows.Forms.TextBox
    Public WithEvents txtTempName As System.Windows.Forms.TextBox
	Public WithEvents lblResult As System.Windows.Forms.Label
	Public WithEvents lblNarrows As System.Windows.Forms.Label
	Public WithEvents lblApplyTo As System.Windows.Forms.Label
	Public WithEvents lblVarName As System.Windows.Forms.Label
	Public WithEvents lblDType As System.Windows.Forms.Label
	Public WithEvents lblNotes As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents lblTempName As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActStep))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkFileRequired = New System.Windows.Forms.CheckBox
        Me.chkOpenDocSet = New System.Windows.Forms.CheckBox
        Me.chkInputAndApply = New System.Windows.Forms.CheckBox
        Me.txtInDocRefs = New System.Windows.Forms.TextBox
        Me.txtInFile = New System.Windows.Forms.TextBox
        Me.txtVarName = New System.Windows.Forms.TextBox
        Me.cmbDType = New System.Windows.Forms.ComboBox
        Me.chkInputOnly = New System.Windows.Forms.CheckBox
        Me.chkTextIsError = New System.Windows.Forms.CheckBox
        Me.cmdCheckResSett = New System.Windows.Forms.Button
        Me.cmdCheckInpSett = New System.Windows.Forms.Button
        Me.cmdAddInput = New System.Windows.Forms.Button
        Me.cmdRemoveInput = New System.Windows.Forms.Button
        Me.cmdOptions = New System.Windows.Forms.Button
        Me.cmdChooseTemp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.chkSendToServer = New System.Windows.Forms.CheckBox
        Me.lstInputIndex = New System.Windows.Forms.ListBox
        Me.fraApplyOn = New System.Windows.Forms.GroupBox
        Me.cmdOpenQuery = New System.Windows.Forms.Button
        Me.optApplyOnUserDetail = New System.Windows.Forms.RadioButton
        Me.optApplyOnDocRefs = New System.Windows.Forms.RadioButton
        Me.optApplyOnFile = New System.Windows.Forms.RadioButton
        Me.optApplyOnBeforeOut = New System.Windows.Forms.RadioButton
        Me.optApplyOnBeforeIn = New System.Windows.Forms.RadioButton
        Me.optApplyOnPdkList = New System.Windows.Forms.RadioButton
        Me.optApplyOnQueryResult = New System.Windows.Forms.RadioButton
        Me.txtNotes = New System.Windows.Forms.TextBox
        Me.chkUseInForm = New System.Windows.Forms.CheckBox
        Me.fraSaveAs = New System.Windows.Forms.GroupBox
        Me.optSaveXml = New System.Windows.Forms.RadioButton
        Me.optSaveTxt = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtLabel = New System.Windows.Forms.TextBox
        Me.txtTempName = New System.Windows.Forms.TextBox
        Me.lblResult = New System.Windows.Forms.Label
        Me.lblNarrows = New System.Windows.Forms.Label
        Me.lblApplyTo = New System.Windows.Forms.Label
        Me.lblVarName = New System.Windows.Forms.Label
        Me.lblDType = New System.Windows.Forms.Label
        Me.lblNotes = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblTempName = New System.Windows.Forms.Label
        Me.fraApplyOn.SuspendLayout()
        Me.fraSaveAs.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkFileRequired
        '
        Me.chkFileRequired.BackColor = System.Drawing.SystemColors.Window
        Me.chkFileRequired.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFileRequired.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkFileRequired.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkFileRequired.Location = New System.Drawing.Point(207, 111)
        Me.chkFileRequired.Name = "chkFileRequired"
        Me.chkFileRequired.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFileRequired.Size = New System.Drawing.Size(17, 25)
        Me.chkFileRequired.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.chkFileRequired, "Zaškrtnutí volby způsobí, že vstupní soubor je povinný a jeho nepřipravení zastaví " & _
                "akci.")
        Me.chkFileRequired.UseVisualStyleBackColor = False
        '
        'chkOpenDocSet
        '
        Me.chkOpenDocSet.BackColor = System.Drawing.SystemColors.Window
        Me.chkOpenDocSet.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkOpenDocSet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkOpenDocSet.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkOpenDocSet.Location = New System.Drawing.Point(155, 71)
        Me.chkOpenDocSet.Name = "chkOpenDocSet"
        Me.chkOpenDocSet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkOpenDocSet.Size = New System.Drawing.Size(69, 25)
        Me.chkOpenDocSet.TabIndex = 17
        Me.chkOpenDocSet.Text = "otevřít"
        Me.ToolTip1.SetToolTip(Me.chkOpenDocSet, "Přidat otevření celého dokumentu dle pdk klíče - open-doc-set (např. u práce s ins" & _
                "tancí formuláře nutno zatrnout)")
        Me.chkOpenDocSet.UseVisualStyleBackColor = False
        '
        'chkInputAndApply
        '
        Me.chkInputAndApply.BackColor = System.Drawing.SystemColors.Window
        Me.chkInputAndApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkInputAndApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkInputAndApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.chkInputAndApply.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkInputAndApply.Location = New System.Drawing.Point(12, 76)
        Me.chkInputAndApply.Name = "chkInputAndApply"
        Me.chkInputAndApply.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkInputAndApply.Size = New System.Drawing.Size(77, 17)
        Me.chkInputAndApply.TabIndex = 29
        Me.chkInputAndApply.Text = "obojí"
        Me.ToolTip1.SetToolTip(Me.chkInputAndApply, "Při zvolení této varianty, se provede zadání jednoho vstupního údaje a zároveň se " & _
                "aplikuje šablona.")
        Me.chkInputAndApply.UseVisualStyleBackColor = False
        '
        'txtInDocRefs
        '
        Me.txtInDocRefs.AcceptsReturn = True
        Me.txtInDocRefs.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtInDocRefs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInDocRefs.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInDocRefs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtInDocRefs.Location = New System.Drawing.Point(28, 156)
        Me.txtInDocRefs.MaxLength = 0
        Me.txtInDocRefs.Name = "txtInDocRefs"
        Me.txtInDocRefs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInDocRefs.Size = New System.Drawing.Size(173, 20)
        Me.txtInDocRefs.TabIndex = 31
        Me.ToolTip1.SetToolTip(Me.txtInDocRefs, "Zadejte název proměnné, která pojmenovává XML s vybranými odkazy na dokumenty.")
        '
        'txtInFile
        '
        Me.txtInFile.AcceptsReturn = True
        Me.txtInFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtInFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtInFile.Location = New System.Drawing.Point(28, 116)
        Me.txtInFile.MaxLength = 0
        Me.txtInFile.Name = "txtInFile"
        Me.txtInFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInFile.Size = New System.Drawing.Size(173, 20)
        Me.txtInFile.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.txtInFile, "Zadejte platný název souboru umisťovaného do složky import, který slouží jako pomo" & _
                "cný pro akci. POZOR: Soubor se po použití neodstraňuje!")
        '
        'txtVarName
        '
        Me.txtVarName.AcceptsReturn = True
        Me.txtVarName.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtVarName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtVarName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVarName.Enabled = False
        Me.txtVarName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtVarName.Location = New System.Drawing.Point(28, 104)
        Me.txtVarName.MaxLength = 0
        Me.txtVarName.Name = "txtVarName"
        Me.txtVarName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVarName.Size = New System.Drawing.Size(125, 20)
        Me.txtVarName.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtVarName, "Název XSLT proměnné která má být zadanou vstupní hodnotou naplněna.")
        '
        'cmbDType
        '
        Me.cmbDType.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.cmbDType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDType.Enabled = False
        Me.cmbDType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDType.Location = New System.Drawing.Point(191, 104)
        Me.cmbDType.Name = "cmbDType"
        Me.cmbDType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDType.Size = New System.Drawing.Size(145, 21)
        Me.cmbDType.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.cmbDType, "Datový typ zadávané vstupní proměnné")
        '
        'chkInputOnly
        '
        Me.chkInputOnly.BackColor = System.Drawing.Color.White
        Me.chkInputOnly.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkInputOnly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkInputOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.chkInputOnly.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkInputOnly.Location = New System.Drawing.Point(12, 54)
        Me.chkInputOnly.Name = "chkInputOnly"
        Me.chkInputOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkInputOnly.Size = New System.Drawing.Size(113, 18)
        Me.chkInputOnly.TabIndex = 2
        Me.chkInputOnly.Text = "&zadávací krok"
        Me.ToolTip1.SetToolTip(Me.chkInputOnly, "Při zvolení této varianty, se neaplikuje žádná šablona, krok slouží pouze pro zadá" & _
                "ní jednoho vstupního údaje.")
        Me.chkInputOnly.UseVisualStyleBackColor = False
        '
        'chkTextIsError
        '
        Me.chkTextIsError.BackColor = System.Drawing.SystemColors.Window
        Me.chkTextIsError.Checked = True
        Me.chkTextIsError.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTextIsError.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTextIsError.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkTextIsError.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkTextIsError.Location = New System.Drawing.Point(328, 308)
        Me.chkTextIsError.Name = "chkTextIsError"
        Me.chkTextIsError.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTextIsError.Size = New System.Drawing.Size(145, 37)
        Me.chkTextIsError.TabIndex = 25
        Me.chkTextIsError.Text = "text na výstupu je &hlášením problému"
        Me.ToolTip1.SetToolTip(Me.chkTextIsError, "Tato volba je platná u textových výsledků, které mohou být buď jen průběžným hláš" & _
                "ením nebo hlášením problému, který akci zastaví.")
        Me.chkTextIsError.UseVisualStyleBackColor = False
        '
        'cmdCheckResSett
        '
        Me.cmdCheckResSett.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCheckResSett.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCheckResSett.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCheckResSett.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCheckResSett.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCheckResSett.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCheckResSett.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCheckResSett.Location = New System.Drawing.Point(304, 264)
        Me.cmdCheckResSett.Name = "cmdCheckResSett"
        Me.cmdCheckResSett.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCheckResSett.Size = New System.Drawing.Size(169, 30)
        Me.cmdCheckResSett.TabIndex = 42
        Me.cmdCheckResSett.Text = "Kontroly XML výsledku..."
        Me.cmdCheckResSett.UseVisualStyleBackColor = False
        '
        'cmdCheckInpSett
        '
        Me.cmdCheckInpSett.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCheckInpSett.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCheckInpSett.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCheckInpSett.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCheckInpSett.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCheckInpSett.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCheckInpSett.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCheckInpSett.Location = New System.Drawing.Point(100, 384)
        Me.cmdCheckInpSett.Name = "cmdCheckInpSett"
        Me.cmdCheckInpSett.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCheckInpSett.Size = New System.Drawing.Size(197, 30)
        Me.cmdCheckInpSett.TabIndex = 41
        Me.cmdCheckInpSett.Text = "Kontroly vstupních dat ..."
        Me.cmdCheckInpSett.UseVisualStyleBackColor = False
        '
        'cmdAddInput
        '
        Me.cmdAddInput.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdAddInput.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddInput.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdAddInput.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdAddInput.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdAddInput.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddInput.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdAddInput.Location = New System.Drawing.Point(8, 356)
        Me.cmdAddInput.Name = "cmdAddInput"
        Me.cmdAddInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddInput.Size = New System.Drawing.Size(89, 25)
        Me.cmdAddInput.TabIndex = 40
        Me.cmdAddInput.Text = "Přidat vstup"
        Me.cmdAddInput.UseVisualStyleBackColor = False
        '
        'cmdRemoveInput
        '
        Me.cmdRemoveInput.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdRemoveInput.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemoveInput.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdRemoveInput.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdRemoveInput.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdRemoveInput.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRemoveInput.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdRemoveInput.Location = New System.Drawing.Point(100, 356)
        Me.cmdRemoveInput.Name = "cmdRemoveInput"
        Me.cmdRemoveInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemoveInput.Size = New System.Drawing.Size(85, 25)
        Me.cmdRemoveInput.TabIndex = 39
        Me.cmdRemoveInput.Text = "Odebrat vstup"
        Me.cmdRemoveInput.UseVisualStyleBackColor = False
        '
        'cmdOptions
        '
        Me.cmdOptions.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdOptions.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOptions.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdOptions.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdOptions.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOptions.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOptions.Location = New System.Drawing.Point(350, 104)
        Me.cmdOptions.Name = "cmdOptions"
        Me.cmdOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOptions.Size = New System.Drawing.Size(131, 24)
        Me.cmdOptions.TabIndex = 37
        Me.cmdOptions.Text = "Seznam možností..."
        Me.cmdOptions.UseVisualStyleBackColor = False
        '
        'cmdChooseTemp
        '
        Me.cmdChooseTemp.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdChooseTemp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdChooseTemp.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdChooseTemp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdChooseTemp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdChooseTemp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdChooseTemp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdChooseTemp.Location = New System.Drawing.Point(460, 64)
        Me.cmdChooseTemp.Name = "cmdChooseTemp"
        Me.cmdChooseTemp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChooseTemp.Size = New System.Drawing.Size(21, 21)
        Me.cmdChooseTemp.TabIndex = 36
        Me.cmdChooseTemp.Text = "..."
        Me.cmdChooseTemp.UseVisualStyleBackColor = False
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
        Me.cmdCancel.Location = New System.Drawing.Point(388, 360)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(85, 25)
        Me.cmdCancel.TabIndex = 34
        Me.cmdCancel.Text = "Storno"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'chkSendToServer
        '
        Me.chkSendToServer.BackColor = System.Drawing.SystemColors.Window
        Me.chkSendToServer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSendToServer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSendToServer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkSendToServer.Location = New System.Drawing.Point(328, 224)
        Me.chkSendToServer.Name = "chkSendToServer"
        Me.chkSendToServer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSendToServer.Size = New System.Drawing.Size(114, 17)
        Me.chkSendToServer.TabIndex = 32
        Me.chkSendToServer.Text = "od&eslat na server"
        Me.chkSendToServer.UseVisualStyleBackColor = False
        '
        'lstInputIndex
        '
        Me.lstInputIndex.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lstInputIndex.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstInputIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstInputIndex.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lstInputIndex.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lstInputIndex.ItemHeight = 24
        Me.lstInputIndex.Location = New System.Drawing.Point(12, 154)
        Me.lstInputIndex.Name = "lstInputIndex"
        Me.lstInputIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstInputIndex.Size = New System.Drawing.Size(41, 122)
        Me.lstInputIndex.TabIndex = 10
        '
        'fraApplyOn
        '
        Me.fraApplyOn.BackColor = System.Drawing.SystemColors.Window
        Me.fraApplyOn.Controls.Add(Me.cmdOpenQuery)
        Me.fraApplyOn.Controls.Add(Me.optApplyOnUserDetail)
        Me.fraApplyOn.Controls.Add(Me.txtInDocRefs)
        Me.fraApplyOn.Controls.Add(Me.optApplyOnDocRefs)
        Me.fraApplyOn.Controls.Add(Me.txtInFile)
        Me.fraApplyOn.Controls.Add(Me.optApplyOnFile)
        Me.fraApplyOn.Controls.Add(Me.chkFileRequired)
        Me.fraApplyOn.Controls.Add(Me.chkOpenDocSet)
        Me.fraApplyOn.Controls.Add(Me.optApplyOnBeforeOut)
        Me.fraApplyOn.Controls.Add(Me.optApplyOnBeforeIn)
        Me.fraApplyOn.Controls.Add(Me.optApplyOnPdkList)
        Me.fraApplyOn.Controls.Add(Me.optApplyOnQueryResult)
        Me.fraApplyOn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fraApplyOn.Location = New System.Drawing.Point(59, 148)
        Me.fraApplyOn.Name = "fraApplyOn"
        Me.fraApplyOn.Padding = New System.Windows.Forms.Padding(0)
        Me.fraApplyOn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraApplyOn.Size = New System.Drawing.Size(238, 205)
        Me.fraApplyOn.TabIndex = 12
        Me.fraApplyOn.TabStop = False
        '
        'cmdOpenQuery
        '
        Me.cmdOpenQuery.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdOpenQuery.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpenQuery.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdOpenQuery.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdOpenQuery.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdOpenQuery.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOpenQuery.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOpenQuery.Location = New System.Drawing.Point(155, 11)
        Me.cmdOpenQuery.Name = "cmdOpenQuery"
        Me.cmdOpenQuery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpenQuery.Size = New System.Drawing.Size(77, 26)
        Me.cmdOpenQuery.TabIndex = 38
        Me.cmdOpenQuery.Text = "Dotaz..."
        Me.cmdOpenQuery.UseVisualStyleBackColor = False
        '
        'optApplyOnUserDetail
        '
        Me.optApplyOnUserDetail.BackColor = System.Drawing.SystemColors.Window
        Me.optApplyOnUserDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.optApplyOnUserDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optApplyOnUserDetail.Location = New System.Drawing.Point(12, 180)
        Me.optApplyOnUserDetail.Name = "optApplyOnUserDetail"
        Me.optApplyOnUserDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optApplyOnUserDetail.Size = New System.Drawing.Size(209, 17)
        Me.optApplyOnUserDetail.TabIndex = 35
        Me.optApplyOnUserDetail.TabStop = True
        Me.optApplyOnUserDetail.Text = "&info o aktuálně přihlášeném uživateli"
        Me.optApplyOnUserDetail.UseVisualStyleBackColor = False
        '
        'optApplyOnDocRefs
        '
        Me.optApplyOnDocRefs.BackColor = System.Drawing.SystemColors.Window
        Me.optApplyOnDocRefs.Cursor = System.Windows.Forms.Cursors.Default
        Me.optApplyOnDocRefs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optApplyOnDocRefs.Location = New System.Drawing.Point(12, 140)
        Me.optApplyOnDocRefs.Name = "optApplyOnDocRefs"
        Me.optApplyOnDocRefs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optApplyOnDocRefs.Size = New System.Drawing.Size(197, 17)
        Me.optApplyOnDocRefs.TabIndex = 30
        Me.optApplyOnDocRefs.TabStop = True
        Me.optApplyOnDocRefs.Text = "vybraný/é odkaz(y) z proměnné:"
        Me.optApplyOnDocRefs.UseVisualStyleBackColor = False
        '
        'optApplyOnFile
        '
        Me.optApplyOnFile.BackColor = System.Drawing.SystemColors.Window
        Me.optApplyOnFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.optApplyOnFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optApplyOnFile.Location = New System.Drawing.Point(12, 96)
        Me.optApplyOnFile.Name = "optApplyOnFile"
        Me.optApplyOnFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optApplyOnFile.Size = New System.Drawing.Size(201, 17)
        Me.optApplyOnFile.TabIndex = 18
        Me.optApplyOnFile.TabStop = True
        Me.optApplyOnFile.Text = "Na &soubor jméno (ve sl. [site]/work):"
        Me.optApplyOnFile.UseVisualStyleBackColor = False
        '
        'optApplyOnBeforeOut
        '
        Me.optApplyOnBeforeOut.BackColor = System.Drawing.SystemColors.Window
        Me.optApplyOnBeforeOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.optApplyOnBeforeOut.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optApplyOnBeforeOut.Location = New System.Drawing.Point(12, 56)
        Me.optApplyOnBeforeOut.Name = "optApplyOnBeforeOut"
        Me.optApplyOnBeforeOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optApplyOnBeforeOut.Size = New System.Drawing.Size(196, 17)
        Me.optApplyOnBeforeOut.TabIndex = 15
        Me.optApplyOnBeforeOut.TabStop = True
        Me.optApplyOnBeforeOut.Text = "výstup z &předchozího kroku"
        Me.optApplyOnBeforeOut.UseVisualStyleBackColor = False
        '
        'optApplyOnBeforeIn
        '
        Me.optApplyOnBeforeIn.BackColor = System.Drawing.SystemColors.Window
        Me.optApplyOnBeforeIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.optApplyOnBeforeIn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optApplyOnBeforeIn.Location = New System.Drawing.Point(12, 36)
        Me.optApplyOnBeforeIn.Name = "optApplyOnBeforeIn"
        Me.optApplyOnBeforeIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optApplyOnBeforeIn.Size = New System.Drawing.Size(209, 17)
        Me.optApplyOnBeforeIn.TabIndex = 14
        Me.optApplyOnBeforeIn.TabStop = True
        Me.optApplyOnBeforeIn.Text = "&vstup z předchozího kroku"
        Me.optApplyOnBeforeIn.UseVisualStyleBackColor = False
        '
        'optApplyOnPdkList
        '
        Me.optApplyOnPdkList.BackColor = System.Drawing.SystemColors.Window
        Me.optApplyOnPdkList.Cursor = System.Windows.Forms.Cursors.Default
        Me.optApplyOnPdkList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optApplyOnPdkList.Location = New System.Drawing.Point(12, 76)
        Me.optApplyOnPdkList.Name = "optApplyOnPdkList"
        Me.optApplyOnPdkList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optApplyOnPdkList.Size = New System.Drawing.Size(145, 17)
        Me.optApplyOnPdkList.TabIndex = 16
        Me.optApplyOnPdkList.TabStop = True
        Me.optApplyOnPdkList.Text = "pd&k XML list / dokument"
        Me.optApplyOnPdkList.UseVisualStyleBackColor = False
        '
        'optApplyOnQueryResult
        '
        Me.optApplyOnQueryResult.BackColor = System.Drawing.SystemColors.Window
        Me.optApplyOnQueryResult.Checked = True
        Me.optApplyOnQueryResult.Cursor = System.Windows.Forms.Cursors.Default
        Me.optApplyOnQueryResult.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optApplyOnQueryResult.Location = New System.Drawing.Point(12, 16)
        Me.optApplyOnQueryResult.Name = "optApplyOnQueryResult"
        Me.optApplyOnQueryResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optApplyOnQueryResult.Size = New System.Drawing.Size(121, 17)
        Me.optApplyOnQueryResult.TabIndex = 13
        Me.optApplyOnQueryResult.TabStop = True
        Me.optApplyOnQueryResult.Text = "výsledek &dotazu"
        Me.optApplyOnQueryResult.UseVisualStyleBackColor = False
        '
        'txtNotes
        '
        Me.txtNotes.AcceptsReturn = True
        Me.txtNotes.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtNotes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNotes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNotes.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtNotes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNotes.Location = New System.Drawing.Point(0, 428)
        Me.txtNotes.MaxLength = 0
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(493, 113)
        Me.txtNotes.TabIndex = 28
        '
        'chkUseInForm
        '
        Me.chkUseInForm.BackColor = System.Drawing.SystemColors.Window
        Me.chkUseInForm.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseInForm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkUseInForm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkUseInForm.Location = New System.Drawing.Point(328, 240)
        Me.chkUseInForm.Name = "chkUseInForm"
        Me.chkUseInForm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseInForm.Size = New System.Drawing.Size(114, 21)
        Me.chkUseInForm.TabIndex = 24
        Me.chkUseInForm.Text = "vložit do formuláře"
        Me.chkUseInForm.UseVisualStyleBackColor = False
        '
        'fraSaveAs
        '
        Me.fraSaveAs.BackColor = System.Drawing.SystemColors.Window
        Me.fraSaveAs.Controls.Add(Me.optSaveXml)
        Me.fraSaveAs.Controls.Add(Me.optSaveTxt)
        Me.fraSaveAs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fraSaveAs.Location = New System.Drawing.Point(308, 148)
        Me.fraSaveAs.Name = "fraSaveAs"
        Me.fraSaveAs.Padding = New System.Windows.Forms.Padding(0)
        Me.fraSaveAs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSaveAs.Size = New System.Drawing.Size(165, 57)
        Me.fraSaveAs.TabIndex = 21
        Me.fraSaveAs.TabStop = False
        Me.fraSaveAs.Text = "Výsledkem &je: "
        '
        'optSaveXml
        '
        Me.optSaveXml.BackColor = System.Drawing.SystemColors.Window
        Me.optSaveXml.Checked = True
        Me.optSaveXml.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSaveXml.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optSaveXml.Location = New System.Drawing.Point(16, 36)
        Me.optSaveXml.Name = "optSaveXml"
        Me.optSaveXml.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSaveXml.Size = New System.Drawing.Size(101, 17)
        Me.optSaveXml.TabIndex = 23
        Me.optSaveXml.TabStop = True
        Me.optSaveXml.Text = "&XML"
        Me.optSaveXml.UseVisualStyleBackColor = False
        '
        'optSaveTxt
        '
        Me.optSaveTxt.BackColor = System.Drawing.SystemColors.Window
        Me.optSaveTxt.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSaveTxt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optSaveTxt.Location = New System.Drawing.Point(16, 16)
        Me.optSaveTxt.Name = "optSaveTxt"
        Me.optSaveTxt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSaveTxt.Size = New System.Drawing.Size(101, 17)
        Me.optSaveTxt.TabIndex = 22
        Me.optSaveTxt.TabStop = True
        Me.optSaveTxt.Text = "pros&tý text (txt)"
        Me.optSaveTxt.UseVisualStyleBackColor = False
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
        Me.cmdOK.Location = New System.Drawing.Point(308, 360)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(77, 25)
        Me.cmdOK.TabIndex = 26
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'txtLabel
        '
        Me.txtLabel.AcceptsReturn = True
        Me.txtLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtLabel.Location = New System.Drawing.Point(12, 28)
        Me.txtLabel.MaxLength = 0
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLabel.Size = New System.Drawing.Size(469, 23)
        Me.txtLabel.TabIndex = 1
        '
        'txtTempName
        '
        Me.txtTempName.AcceptsReturn = True
        Me.txtTempName.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtTempName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTempName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTempName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtTempName.Location = New System.Drawing.Point(244, 64)
        Me.txtTempName.MaxLength = 0
        Me.txtTempName.Name = "txtTempName"
        Me.txtTempName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTempName.Size = New System.Drawing.Size(213, 20)
        Me.txtTempName.TabIndex = 8
        '
        'lblResult
        '
        Me.lblResult.BackColor = System.Drawing.Color.White
        Me.lblResult.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblResult.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblResult.Location = New System.Drawing.Point(308, 212)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblResult.Size = New System.Drawing.Size(57, 17)
        Me.lblResult.TabIndex = 33
        Me.lblResult.Text = "Výsledek:"
        '
        'lblNarrows
        '
        Me.lblNarrows.BackColor = System.Drawing.Color.White
        Me.lblNarrows.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNarrows.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblNarrows.Location = New System.Drawing.Point(28, 300)
        Me.lblNarrows.Name = "lblNarrows"
        Me.lblNarrows.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNarrows.Size = New System.Drawing.Size(25, 17)
        Me.lblNarrows.TabIndex = 11
        Me.lblNarrows.Text = ">>>"
        '
        'lblApplyTo
        '
        Me.lblApplyTo.BackColor = System.Drawing.Color.White
        Me.lblApplyTo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblApplyTo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblApplyTo.Location = New System.Drawing.Point(12, 136)
        Me.lblApplyTo.Name = "lblApplyTo"
        Me.lblApplyTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblApplyTo.Size = New System.Drawing.Size(133, 13)
        Me.lblApplyTo.TabIndex = 9
        Me.lblApplyTo.Text = "Šablonu &aplikovat na: "
        '
        'lblVarName
        '
        Me.lblVarName.BackColor = System.Drawing.Color.White
        Me.lblVarName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVarName.Enabled = False
        Me.lblVarName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblVarName.Location = New System.Drawing.Point(12, 108)
        Me.lblVarName.Name = "lblVarName"
        Me.lblVarName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVarName.Size = New System.Drawing.Size(13, 17)
        Me.lblVarName.TabIndex = 3
        Me.lblVarName.Text = "$ :"
        '
        'lblDType
        '
        Me.lblDType.AutoSize = True
        Me.lblDType.BackColor = System.Drawing.Color.White
        Me.lblDType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDType.Enabled = False
        Me.lblDType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDType.Location = New System.Drawing.Point(188, 86)
        Me.lblDType.Name = "lblDType"
        Me.lblDType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDType.Size = New System.Drawing.Size(61, 13)
        Me.lblDType.TabIndex = 5
        Me.lblDType.Text = "D&atový typ:"
        '
        'lblNotes
        '
        Me.lblNotes.BackColor = System.Drawing.Color.White
        Me.lblNotes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNotes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblNotes.Location = New System.Drawing.Point(0, 412)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNotes.Size = New System.Drawing.Size(77, 13)
        Me.lblNotes.TabIndex = 27
        Me.lblNotes.Text = "Pozná&mky:"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(12, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(153, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "&Název kroku"
        '
        'lblTempName
        '
        Me.lblTempName.BackColor = System.Drawing.Color.White
        Me.lblTempName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTempName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblTempName.Location = New System.Drawing.Point(160, 68)
        Me.lblTempName.Name = "lblTempName"
        Me.lblTempName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTempName.Size = New System.Drawing.Size(85, 17)
        Me.lblTempName.TabIndex = 7
        Me.lblTempName.Text = "Soubor ša&blony:"
        '
        'frmActStep
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(493, 539)
        Me.Controls.Add(Me.cmdCheckResSett)
        Me.Controls.Add(Me.cmdCheckInpSett)
        Me.Controls.Add(Me.cmdAddInput)
        Me.Controls.Add(Me.cmdRemoveInput)
        Me.Controls.Add(Me.cmdOptions)
        Me.Controls.Add(Me.cmdChooseTemp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.chkSendToServer)
        Me.Controls.Add(Me.chkInputAndApply)
        Me.Controls.Add(Me.lstInputIndex)
        Me.Controls.Add(Me.fraApplyOn)
        Me.Controls.Add(Me.txtVarName)
        Me.Controls.Add(Me.cmbDType)
        Me.Controls.Add(Me.chkInputOnly)
        Me.Controls.Add(Me.chkTextIsError)
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.chkUseInForm)
        Me.Controls.Add(Me.fraSaveAs)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.txtTempName)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.lblNarrows)
        Me.Controls.Add(Me.lblApplyTo)
        Me.Controls.Add(Me.lblVarName)
        Me.Controls.Add(Me.lblDType)
        Me.Controls.Add(Me.lblNotes)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblTempName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActStep"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Nastavení transformace jednoho kroku"
        Me.fraApplyOn.ResumeLayout(False)
        Me.fraApplyOn.PerformLayout()
        Me.fraSaveAs.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
