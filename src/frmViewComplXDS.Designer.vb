<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewComplXDS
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
	Public WithEvents cmdFind As System.Windows.Forms.Button
	Public WithEvents cmdView As System.Windows.Forms.Button
	Public WithEvents cmdTlCopy As System.Windows.Forms.Button
	Public WithEvents cmdTlToSuperior As System.Windows.Forms.Button
	Public WithEvents cmdTlBackward As System.Windows.Forms.Button
	Public WithEvents cmdTlForward As System.Windows.Forms.Button
	Public WithEvents cmdTlCross As System.Windows.Forms.Button
	Public WithEvents cmdAllChildren As System.Windows.Forms.Button
	Public WithEvents cmdRcg As System.Windows.Forms.Button
	Public WithEvents cmdActualize As System.Windows.Forms.Button
	Public WithEvents chkSort As System.Windows.Forms.CheckBox
	Public WithEvents chkPrefix As System.Windows.Forms.CheckBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdUseKeyRef As System.Windows.Forms.Button
	Public WithEvents cmdUseRef As System.Windows.Forms.Button
	Public WithEvents chkCopyOnAnyChange As System.Windows.Forms.CheckBox
	Public WithEvents lstChildListNotSorted As System.Windows.Forms.ListBox
	Public WithEvents txtProperties As System.Windows.Forms.TextBox
	Public WithEvents lstChildListSorted As System.Windows.Forms.ListBox
	Public WithEvents txtPath As System.Windows.Forms.TextBox
	Public WithEvents lblChildren As System.Windows.Forms.Label
	Public WithEvents lblFndCnt As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewComplXDS))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.cmdTlCopy = New System.Windows.Forms.Button()
Me.cmdTlBackward = New System.Windows.Forms.Button()
Me.cmdTlForward = New System.Windows.Forms.Button()
Me.cmdTlCross = New System.Windows.Forms.Button()
Me.cmdAllChildren = New System.Windows.Forms.Button()
Me.cmdActualize = New System.Windows.Forms.Button()
Me.chkPrefix = New System.Windows.Forms.CheckBox()
Me.cmdUseKeyRef = New System.Windows.Forms.Button()
Me.cmdUseRef = New System.Windows.Forms.Button()
Me.chkCopyOnAnyChange = New System.Windows.Forms.CheckBox()
Me.txtPath = New System.Windows.Forms.TextBox()
Me.cmdFind = New System.Windows.Forms.Button()
Me.cmdView = New System.Windows.Forms.Button()
Me.cmdTlToSuperior = New System.Windows.Forms.Button()
Me.cmdRcg = New System.Windows.Forms.Button()
Me.chkSort = New System.Windows.Forms.CheckBox()
Me.cmdClose = New System.Windows.Forms.Button()
Me.lstChildListNotSorted = New System.Windows.Forms.ListBox()
Me.txtProperties = New System.Windows.Forms.TextBox()
Me.lstChildListSorted = New System.Windows.Forms.ListBox()
Me.lblChildren = New System.Windows.Forms.Label()
Me.lblFndCnt = New System.Windows.Forms.Label()
Me.Label1 = New System.Windows.Forms.Label()
Me.SuspendLayout()
'
'cmdTlCopy
'
Me.cmdTlCopy.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdTlCopy.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTlCopy.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdTlCopy.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdTlCopy.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdTlCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdTlCopy.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdTlCopy.Image = CType(resources.GetObject("cmdTlCopy.Image"), System.Drawing.Image)
Me.cmdTlCopy.Location = New System.Drawing.Point(404, 4)
Me.cmdTlCopy.Name = "cmdTlCopy"
Me.cmdTlCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTlCopy.Size = New System.Drawing.Size(25, 25)
Me.cmdTlCopy.TabIndex = 20
Me.cmdTlCopy.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.ToolTip1.SetToolTip(Me.cmdTlCopy, "Kopírovat odkaz")
Me.cmdTlCopy.UseVisualStyleBackColor = False
'
'cmdTlBackward
'
Me.cmdTlBackward.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdTlBackward.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTlBackward.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdTlBackward.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdTlBackward.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdTlBackward.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdTlBackward.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdTlBackward.Image = CType(resources.GetObject("cmdTlBackward.Image"), System.Drawing.Image)
Me.cmdTlBackward.Location = New System.Drawing.Point(712, 116)
Me.cmdTlBackward.Name = "cmdTlBackward"
Me.cmdTlBackward.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTlBackward.Size = New System.Drawing.Size(25, 25)
Me.cmdTlBackward.TabIndex = 18
Me.cmdTlBackward.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.ToolTip1.SetToolTip(Me.cmdTlBackward, "Najít předchozí výskyt")
Me.cmdTlBackward.UseVisualStyleBackColor = False
'
'cmdTlForward
'
Me.cmdTlForward.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdTlForward.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTlForward.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdTlForward.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdTlForward.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdTlForward.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdTlForward.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdTlForward.Image = CType(resources.GetObject("cmdTlForward.Image"), System.Drawing.Image)
Me.cmdTlForward.Location = New System.Drawing.Point(816, 116)
Me.cmdTlForward.Name = "cmdTlForward"
Me.cmdTlForward.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTlForward.Size = New System.Drawing.Size(25, 25)
Me.cmdTlForward.TabIndex = 17
Me.cmdTlForward.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.ToolTip1.SetToolTip(Me.cmdTlForward, "Najít další výskyt")
Me.cmdTlForward.UseVisualStyleBackColor = False
'
'cmdTlCross
'
Me.cmdTlCross.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdTlCross.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTlCross.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdTlCross.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdTlCross.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdTlCross.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdTlCross.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdTlCross.Image = CType(resources.GetObject("cmdTlCross.Image"), System.Drawing.Image)
Me.cmdTlCross.Location = New System.Drawing.Point(864, 56)
Me.cmdTlCross.Name = "cmdTlCross"
Me.cmdTlCross.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTlCross.Size = New System.Drawing.Size(25, 25)
Me.cmdTlCross.TabIndex = 16
Me.cmdTlCross.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.ToolTip1.SetToolTip(Me.cmdTlCross, "Vymazat zadaný odkaz")
Me.cmdTlCross.UseVisualStyleBackColor = False
'
'cmdAllChildren
'
Me.cmdAllChildren.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdAllChildren.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdAllChildren.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdAllChildren.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdAllChildren.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdAllChildren.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdAllChildren.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdAllChildren.Location = New System.Drawing.Point(440, 4)
Me.cmdAllChildren.Name = "cmdAllChildren"
Me.cmdAllChildren.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdAllChildren.Size = New System.Drawing.Size(117, 25)
Me.cmdAllChildren.TabIndex = 15
Me.cmdAllChildren.Text = "&Všechny potomky"
Me.ToolTip1.SetToolTip(Me.cmdAllChildren, "Použít odkaz na všechny potomky vybrané oblasti.")
Me.cmdAllChildren.UseVisualStyleBackColor = False
'
'cmdActualize
'
Me.cmdActualize.BackColor = System.Drawing.SystemColors.Control
Me.cmdActualize.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdActualize.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdActualize.Image = CType(resources.GetObject("cmdActualize.Image"), System.Drawing.Image)
Me.cmdActualize.Location = New System.Drawing.Point(740, 4)
Me.cmdActualize.Name = "cmdActualize"
Me.cmdActualize.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdActualize.Size = New System.Drawing.Size(25, 25)
Me.cmdActualize.TabIndex = 13
Me.cmdActualize.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.ToolTip1.SetToolTip(Me.cmdActualize, "Aktualizovat podkladová data")
Me.cmdActualize.UseVisualStyleBackColor = False
'
'chkPrefix
'
Me.chkPrefix.AutoSize = True
Me.chkPrefix.BackColor = System.Drawing.SystemColors.Window
Me.chkPrefix.Cursor = System.Windows.Forms.Cursors.Default
Me.chkPrefix.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.chkPrefix.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.chkPrefix.Location = New System.Drawing.Point(177, 8)
Me.chkPrefix.Name = "chkPrefix"
Me.chkPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkPrefix.Size = New System.Drawing.Size(48, 17)
Me.chkPrefix.TabIndex = 9
Me.chkPrefix.Text = "prefix"
Me.ToolTip1.SetToolTip(Me.chkPrefix, "Při použití v dotazu je možné vkládat před název prefix.")
Me.chkPrefix.UseVisualStyleBackColor = False
'
'cmdUseKeyRef
'
Me.cmdUseKeyRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdUseKeyRef.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdUseKeyRef.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdUseKeyRef.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdUseKeyRef.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdUseKeyRef.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdUseKeyRef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdUseKeyRef.Location = New System.Drawing.Point(648, 4)
Me.cmdUseKeyRef.Name = "cmdUseKeyRef"
Me.cmdUseKeyRef.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdUseKeyRef.Size = New System.Drawing.Size(89, 25)
Me.cmdUseKeyRef.TabIndex = 7
Me.cmdUseKeyRef.Text = "Odkaz na &klíč"
Me.ToolTip1.SetToolTip(Me.cmdUseKeyRef, "Použít odkaz na klíč vybraného segmentu.")
Me.cmdUseKeyRef.UseVisualStyleBackColor = False
'
'cmdUseRef
'
Me.cmdUseRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdUseRef.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdUseRef.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdUseRef.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdUseRef.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdUseRef.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdUseRef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdUseRef.Location = New System.Drawing.Point(560, 4)
Me.cmdUseRef.Name = "cmdUseRef"
Me.cmdUseRef.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdUseRef.Size = New System.Drawing.Size(85, 25)
Me.cmdUseRef.TabIndex = 6
Me.cmdUseRef.Text = "&Použít odkaz"
Me.ToolTip1.SetToolTip(Me.cmdUseRef, "Použít odkaz na vybraný, tj. otevřený segment")
Me.cmdUseRef.UseVisualStyleBackColor = False
'
'chkCopyOnAnyChange
'
Me.chkCopyOnAnyChange.AutoSize = True
Me.chkCopyOnAnyChange.BackColor = System.Drawing.SystemColors.Window
Me.chkCopyOnAnyChange.Cursor = System.Windows.Forms.Cursors.Default
Me.chkCopyOnAnyChange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.chkCopyOnAnyChange.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.chkCopyOnAnyChange.Location = New System.Drawing.Point(241, 8)
Me.chkCopyOnAnyChange.Name = "chkCopyOnAnyChange"
Me.chkCopyOnAnyChange.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkCopyOnAnyChange.Size = New System.Drawing.Size(151, 17)
Me.chkCopyOnAnyChange.TabIndex = 5
Me.chkCopyOnAnyChange.TabStop = False
Me.chkCopyOnAnyChange.Text = "Kopírovat při každé &změně"
Me.ToolTip1.SetToolTip(Me.chkCopyOnAnyChange, "Pokud je tato volba použita, je obsah schránky neustále aktualizován dle současné" & _
        "ho obsahu řádku s tvořeným odkazem")
Me.chkCopyOnAnyChange.UseVisualStyleBackColor = False
'
'txtPath
'
Me.txtPath.AcceptsReturn = True
Me.txtPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
Me.txtPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtPath.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtPath.ForeColor = System.Drawing.SystemColors.Highlight
Me.txtPath.Location = New System.Drawing.Point(36, 35)
Me.txtPath.MaxLength = 0
Me.txtPath.Name = "txtPath"
Me.txtPath.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtPath.Size = New System.Drawing.Size(853, 20)
Me.txtPath.TabIndex = 1
Me.ToolTip1.SetToolTip(Me.txtPath, "zadejte cestu začínající jménem dokumentu či rozhraní nebo zadejte pouze 6-ti mís" & _
        "tné XDS id segmentu dokumentu")
'
'cmdFind
'
Me.cmdFind.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdFind.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdFind.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdFind.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdFind.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdFind.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdFind.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdFind.Location = New System.Drawing.Point(740, 116)
Me.cmdFind.Name = "cmdFind"
Me.cmdFind.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdFind.Size = New System.Drawing.Size(73, 25)
Me.cmdFind.TabIndex = 22
Me.cmdFind.Text = "Hledat ..."
Me.cmdFind.UseVisualStyleBackColor = False
'
'cmdView
'
Me.cmdView.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdView.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdView.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdView.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdView.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdView.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdView.Location = New System.Drawing.Point(712, 56)
Me.cmdView.Name = "cmdView"
Me.cmdView.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdView.Size = New System.Drawing.Size(129, 25)
Me.cmdView.TabIndex = 21
Me.cmdView.Text = "Popis dokumentu..."
Me.cmdView.UseVisualStyleBackColor = False
'
'cmdTlToSuperior
'
Me.cmdTlToSuperior.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdTlToSuperior.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTlToSuperior.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdTlToSuperior.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdTlToSuperior.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdTlToSuperior.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdTlToSuperior.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdTlToSuperior.Image = CType(resources.GetObject("cmdTlToSuperior.Image"), System.Drawing.Image)
Me.cmdTlToSuperior.Location = New System.Drawing.Point(664, 56)
Me.cmdTlToSuperior.Name = "cmdTlToSuperior"
Me.cmdTlToSuperior.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTlToSuperior.Size = New System.Drawing.Size(25, 25)
Me.cmdTlToSuperior.TabIndex = 19
Me.cmdTlToSuperior.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.cmdTlToSuperior.UseVisualStyleBackColor = False
'
'cmdRcg
'
Me.cmdRcg.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
Me.cmdRcg.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdRcg.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
Me.cmdRcg.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
Me.cmdRcg.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
Me.cmdRcg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdRcg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.cmdRcg.Location = New System.Drawing.Point(768, 4)
Me.cmdRcg.Name = "cmdRcg"
Me.cmdRcg.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdRcg.Size = New System.Drawing.Size(29, 25)
Me.cmdRcg.TabIndex = 14
Me.cmdRcg.Text = "Rcg"
Me.cmdRcg.UseVisualStyleBackColor = False
'
'chkSort
'
Me.chkSort.AutoSize = True
Me.chkSort.BackColor = System.Drawing.SystemColors.Window
Me.chkSort.Cursor = System.Windows.Forms.Cursors.Default
Me.chkSort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.chkSort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.chkSort.Location = New System.Drawing.Point(798, 205)
Me.chkSort.Name = "chkSort"
Me.chkSort.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkSort.Size = New System.Drawing.Size(95, 17)
Me.chkSort.TabIndex = 10
Me.chkSort.TabStop = False
Me.chkSort.Text = "řadit abecedně"
Me.chkSort.UseVisualStyleBackColor = False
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
Me.cmdClose.Location = New System.Drawing.Point(812, 4)
Me.cmdClose.Name = "cmdClose"
Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdClose.Size = New System.Drawing.Size(80, 25)
Me.cmdClose.TabIndex = 8
Me.cmdClose.TabStop = False
Me.cmdClose.Text = "Zavřít"
Me.cmdClose.UseVisualStyleBackColor = False
'
'lstChildListNotSorted
'
Me.lstChildListNotSorted.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
Me.lstChildListNotSorted.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.lstChildListNotSorted.Cursor = System.Windows.Forms.Cursors.Default
Me.lstChildListNotSorted.ForeColor = System.Drawing.SystemColors.Highlight
Me.lstChildListNotSorted.Location = New System.Drawing.Point(664, 224)
Me.lstChildListNotSorted.Name = "lstChildListNotSorted"
Me.lstChildListNotSorted.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lstChildListNotSorted.Size = New System.Drawing.Size(229, 366)
Me.lstChildListNotSorted.TabIndex = 2
'
'txtProperties
'
Me.txtProperties.AcceptsReturn = True
Me.txtProperties.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
Me.txtProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtProperties.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtProperties.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
Me.txtProperties.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
Me.txtProperties.Location = New System.Drawing.Point(8, 72)
Me.txtProperties.MaxLength = 0
Me.txtProperties.Multiline = True
Me.txtProperties.Name = "txtProperties"
Me.txtProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtProperties.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
Me.txtProperties.Size = New System.Drawing.Size(645, 517)
Me.txtProperties.TabIndex = 4
Me.txtProperties.Text = "Text2"
'
'lstChildListSorted
'
Me.lstChildListSorted.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
Me.lstChildListSorted.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.lstChildListSorted.Cursor = System.Windows.Forms.Cursors.Default
Me.lstChildListSorted.ForeColor = System.Drawing.SystemColors.Highlight
Me.lstChildListSorted.Location = New System.Drawing.Point(664, 224)
Me.lstChildListSorted.Name = "lstChildListSorted"
Me.lstChildListSorted.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lstChildListSorted.Size = New System.Drawing.Size(229, 366)
Me.lstChildListSorted.Sorted = True
Me.lstChildListSorted.TabIndex = 3
Me.lstChildListSorted.Visible = False
'
'lblChildren
'
Me.lblChildren.BackColor = System.Drawing.SystemColors.Window
Me.lblChildren.Cursor = System.Windows.Forms.Cursors.Default
Me.lblChildren.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.lblChildren.Location = New System.Drawing.Point(652, 196)
Me.lblChildren.Name = "lblChildren"
Me.lblChildren.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblChildren.Size = New System.Drawing.Size(133, 17)
Me.lblChildren.TabIndex = 12
Me.lblChildren.Text = ">> potomci uzlu definice:"
'
'lblFndCnt
'
Me.lblFndCnt.BackColor = System.Drawing.Color.White
Me.lblFndCnt.Cursor = System.Windows.Forms.Cursors.Default
Me.lblFndCnt.ForeColor = System.Drawing.SystemColors.ActiveCaption
Me.lblFndCnt.Location = New System.Drawing.Point(716, 152)
Me.lblFndCnt.Name = "lblFndCnt"
Me.lblFndCnt.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblFndCnt.Size = New System.Drawing.Size(120, 13)
Me.lblFndCnt.TabIndex = 11
Me.lblFndCnt.Text = "Label2"
Me.lblFndCnt.TextAlign = System.Drawing.ContentAlignment.TopCenter
'
'Label1
'
Me.Label1.BackColor = System.Drawing.Color.White
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
Me.Label1.Location = New System.Drawing.Point(12, 8)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(193, 25)
Me.Label1.TabIndex = 0
Me.Label1.Text = "Zvolte cestu k segmentu:"
'
'frmViewComplXDS
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.Color.White
Me.CancelButton = Me.cmdClose
Me.ClientSize = New System.Drawing.Size(904, 602)
Me.Controls.Add(Me.cmdFind)
Me.Controls.Add(Me.cmdView)
Me.Controls.Add(Me.cmdTlCopy)
Me.Controls.Add(Me.cmdTlToSuperior)
Me.Controls.Add(Me.cmdTlBackward)
Me.Controls.Add(Me.cmdTlForward)
Me.Controls.Add(Me.cmdTlCross)
Me.Controls.Add(Me.cmdAllChildren)
Me.Controls.Add(Me.cmdRcg)
Me.Controls.Add(Me.cmdActualize)
Me.Controls.Add(Me.chkSort)
Me.Controls.Add(Me.chkPrefix)
Me.Controls.Add(Me.cmdClose)
Me.Controls.Add(Me.cmdUseKeyRef)
Me.Controls.Add(Me.cmdUseRef)
Me.Controls.Add(Me.chkCopyOnAnyChange)
Me.Controls.Add(Me.lstChildListNotSorted)
Me.Controls.Add(Me.txtProperties)
Me.Controls.Add(Me.lstChildListSorted)
Me.Controls.Add(Me.txtPath)
Me.Controls.Add(Me.lblChildren)
Me.Controls.Add(Me.lblFndCnt)
Me.Controls.Add(Me.Label1)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(3, 22)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.Name = "frmViewComplXDS"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.Text = "Zkompletovaná struktura segmentů zvolené verze"
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
#End Region 
End Class
