<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmXdsDsgSetts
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
	Public WithEvents txtSaveInterval As System.Windows.Forms.TextBox
	Public WithEvents chkViewChgDefOnly As System.Windows.Forms.CheckBox
	Public WithEvents chkViewChg As System.Windows.Forms.CheckBox
	Public WithEvents chkViewFnd As System.Windows.Forms.CheckBox
	Public WithEvents chkViewBkm As System.Windows.Forms.CheckBox
	Public WithEvents chkViewChd As System.Windows.Forms.CheckBox
	Public WithEvents chkViewSbl As System.Windows.Forms.CheckBox
	Public WithEvents txtSzsChdHeight As System.Windows.Forms.TextBox
	Public WithEvents txtSzsListsWidth As System.Windows.Forms.TextBox
	Public WithEvents txtSzsWinPaddBtm As System.Windows.Forms.TextBox
	Public WithEvents txtSzsWinPaddRght As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents lblSaveInterval As System.Windows.Forms.Label
	Public WithEvents lblBCaption As System.Windows.Forms.Label
	Public WithEvents lblSzsChdHeight As System.Windows.Forms.Label
	Public WithEvents lblSzsListsWidth As System.Windows.Forms.Label
	Public WithEvents lblSzsWinPaddBtm As System.Windows.Forms.Label
	Public WithEvents lblSzsWinPaddRght As System.Windows.Forms.Label
	Public WithEvents lblACaption As System.Windows.Forms.Label
	Public WithEvents lblMainCaption As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmXdsDsgSetts))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtSaveInterval = New System.Windows.Forms.TextBox()
        Me.chkViewChgDefOnly = New System.Windows.Forms.CheckBox()
        Me.chkViewChg = New System.Windows.Forms.CheckBox()
        Me.chkViewFnd = New System.Windows.Forms.CheckBox()
        Me.chkViewBkm = New System.Windows.Forms.CheckBox()
        Me.chkViewChd = New System.Windows.Forms.CheckBox()
        Me.chkViewSbl = New System.Windows.Forms.CheckBox()
        Me.txtSzsChdHeight = New System.Windows.Forms.TextBox()
        Me.txtSzsListsWidth = New System.Windows.Forms.TextBox()
        Me.txtSzsWinPaddBtm = New System.Windows.Forms.TextBox()
        Me.txtSzsWinPaddRght = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.lblSaveInterval = New System.Windows.Forms.Label()
        Me.lblBCaption = New System.Windows.Forms.Label()
        Me.lblSzsChdHeight = New System.Windows.Forms.Label()
        Me.lblSzsListsWidth = New System.Windows.Forms.Label()
        Me.lblSzsWinPaddBtm = New System.Windows.Forms.Label()
        Me.lblSzsWinPaddRght = New System.Windows.Forms.Label()
        Me.lblACaption = New System.Windows.Forms.Label()
        Me.lblMainCaption = New System.Windows.Forms.Label()
        Me.txtSzsFrmsMrgn = New System.Windows.Forms.TextBox()
        Me.lblSzsFrmsMrgn = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmbPanels = New System.Windows.Forms.ComboBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtSaveInterval
        '
        Me.txtSaveInterval.AcceptsReturn = True
        Me.txtSaveInterval.BackColor = System.Drawing.SystemColors.Window
        Me.txtSaveInterval.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSaveInterval.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSaveInterval.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSaveInterval.Location = New System.Drawing.Point(560, 22)
        Me.txtSaveInterval.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSaveInterval.MaxLength = 0
        Me.txtSaveInterval.Name = "txtSaveInterval"
        Me.txtSaveInterval.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSaveInterval.Size = New System.Drawing.Size(75, 22)
        Me.txtSaveInterval.TabIndex = 19
        Me.txtSaveInterval.Text = "0"
        Me.txtSaveInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtSaveInterval, "Počet minut po kterých se uloží otevřený set, nikoli dílčí definice ( 0 = neukládat" &
        ").")
        '
        'chkViewChgDefOnly
        '
        Me.chkViewChgDefOnly.AutoSize = True
        Me.chkViewChgDefOnly.BackColor = System.Drawing.SystemColors.Window
        Me.chkViewChgDefOnly.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkViewChgDefOnly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkViewChgDefOnly.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkViewChgDefOnly.Location = New System.Drawing.Point(435, 300)
        Me.chkViewChgDefOnly.Margin = New System.Windows.Forms.Padding(4)
        Me.chkViewChgDefOnly.Name = "chkViewChgDefOnly"
        Me.chkViewChgDefOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkViewChgDefOnly.Size = New System.Drawing.Size(198, 21)
        Me.chkViewChgDefOnly.TabIndex = 16
        Me.chkViewChgDefOnly.Text = "- zobr. jen měněné definice"
        Me.chkViewChgDefOnly.UseVisualStyleBackColor = False
        '
        'chkViewChg
        '
        Me.chkViewChg.AutoSize = True
        Me.chkViewChg.BackColor = System.Drawing.SystemColors.Window
        Me.chkViewChg.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkViewChg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkViewChg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkViewChg.Location = New System.Drawing.Point(402, 272)
        Me.chkViewChg.Margin = New System.Windows.Forms.Padding(4)
        Me.chkViewChg.Name = "chkViewChg"
        Me.chkViewChg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkViewChg.Size = New System.Drawing.Size(180, 21)
        Me.chkViewChg.TabIndex = 15
        Me.chkViewChg.Text = "zobr. seznam měněných"
        Me.chkViewChg.UseVisualStyleBackColor = False
        '
        'chkViewFnd
        '
        Me.chkViewFnd.AutoSize = True
        Me.chkViewFnd.BackColor = System.Drawing.SystemColors.Window
        Me.chkViewFnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkViewFnd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkViewFnd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkViewFnd.Location = New System.Drawing.Point(402, 244)
        Me.chkViewFnd.Margin = New System.Windows.Forms.Padding(4)
        Me.chkViewFnd.Name = "chkViewFnd"
        Me.chkViewFnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkViewFnd.Size = New System.Drawing.Size(187, 21)
        Me.chkViewFnd.TabIndex = 14
        Me.chkViewFnd.Text = "zobr. seznam nalezených"
        Me.chkViewFnd.UseVisualStyleBackColor = False
        '
        'chkViewBkm
        '
        Me.chkViewBkm.AutoSize = True
        Me.chkViewBkm.BackColor = System.Drawing.SystemColors.Window
        Me.chkViewBkm.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkViewBkm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkViewBkm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkViewBkm.Location = New System.Drawing.Point(402, 215)
        Me.chkViewBkm.Margin = New System.Windows.Forms.Padding(4)
        Me.chkViewBkm.Name = "chkViewBkm"
        Me.chkViewBkm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkViewBkm.Size = New System.Drawing.Size(163, 21)
        Me.chkViewBkm.TabIndex = 13
        Me.chkViewBkm.Text = "zobr. seznam záložek"
        Me.chkViewBkm.UseVisualStyleBackColor = False
        '
        'chkViewChd
        '
        Me.chkViewChd.AutoSize = True
        Me.chkViewChd.BackColor = System.Drawing.SystemColors.Window
        Me.chkViewChd.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkViewChd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkViewChd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkViewChd.Location = New System.Drawing.Point(402, 187)
        Me.chkViewChd.Margin = New System.Windows.Forms.Padding(4)
        Me.chkViewChd.Name = "chkViewChd"
        Me.chkViewChd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkViewChd.Size = New System.Drawing.Size(169, 21)
        Me.chkViewChd.TabIndex = 12
        Me.chkViewChd.Text = "zobr. seznam potomků"
        Me.chkViewChd.UseVisualStyleBackColor = False
        '
        'chkViewSbl
        '
        Me.chkViewSbl.AutoSize = True
        Me.chkViewSbl.BackColor = System.Drawing.SystemColors.Window
        Me.chkViewSbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkViewSbl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkViewSbl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkViewSbl.Location = New System.Drawing.Point(402, 159)
        Me.chkViewSbl.Margin = New System.Windows.Forms.Padding(4)
        Me.chkViewSbl.Name = "chkViewSbl"
        Me.chkViewSbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkViewSbl.Size = New System.Drawing.Size(189, 21)
        Me.chkViewSbl.TabIndex = 11
        Me.chkViewSbl.Text = "zobr. seznam sourozenců"
        Me.chkViewSbl.UseVisualStyleBackColor = False
        '
        'txtSzsChdHeight
        '
        Me.txtSzsChdHeight.AcceptsReturn = True
        Me.txtSzsChdHeight.BackColor = System.Drawing.SystemColors.Window
        Me.txtSzsChdHeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSzsChdHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSzsChdHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSzsChdHeight.Location = New System.Drawing.Point(211, 229)
        Me.txtSzsChdHeight.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSzsChdHeight.MaxLength = 0
        Me.txtSzsChdHeight.Name = "txtSzsChdHeight"
        Me.txtSzsChdHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSzsChdHeight.Size = New System.Drawing.Size(75, 22)
        Me.txtSzsChdHeight.TabIndex = 9
        Me.txtSzsChdHeight.Text = "0"
        Me.txtSzsChdHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSzsListsWidth
        '
        Me.txtSzsListsWidth.AcceptsReturn = True
        Me.txtSzsListsWidth.BackColor = System.Drawing.SystemColors.Window
        Me.txtSzsListsWidth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSzsListsWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSzsListsWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSzsListsWidth.Location = New System.Drawing.Point(211, 197)
        Me.txtSzsListsWidth.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSzsListsWidth.MaxLength = 0
        Me.txtSzsListsWidth.Name = "txtSzsListsWidth"
        Me.txtSzsListsWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSzsListsWidth.Size = New System.Drawing.Size(75, 22)
        Me.txtSzsListsWidth.TabIndex = 7
        Me.txtSzsListsWidth.Text = "0"
        Me.txtSzsListsWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSzsWinPaddBtm
        '
        Me.txtSzsWinPaddBtm.AcceptsReturn = True
        Me.txtSzsWinPaddBtm.BackColor = System.Drawing.SystemColors.Window
        Me.txtSzsWinPaddBtm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSzsWinPaddBtm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSzsWinPaddBtm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSzsWinPaddBtm.Location = New System.Drawing.Point(211, 154)
        Me.txtSzsWinPaddBtm.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSzsWinPaddBtm.MaxLength = 0
        Me.txtSzsWinPaddBtm.Name = "txtSzsWinPaddBtm"
        Me.txtSzsWinPaddBtm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSzsWinPaddBtm.Size = New System.Drawing.Size(75, 22)
        Me.txtSzsWinPaddBtm.TabIndex = 5
        Me.txtSzsWinPaddBtm.Text = "0"
        Me.txtSzsWinPaddBtm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSzsWinPaddRght
        '
        Me.txtSzsWinPaddRght.AcceptsReturn = True
        Me.txtSzsWinPaddRght.BackColor = System.Drawing.SystemColors.Window
        Me.txtSzsWinPaddRght.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSzsWinPaddRght.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSzsWinPaddRght.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSzsWinPaddRght.Location = New System.Drawing.Point(211, 122)
        Me.txtSzsWinPaddRght.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSzsWinPaddRght.MaxLength = 0
        Me.txtSzsWinPaddRght.Name = "txtSzsWinPaddRght"
        Me.txtSzsWinPaddRght.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSzsWinPaddRght.Size = New System.Drawing.Size(75, 22)
        Me.txtSzsWinPaddRght.TabIndex = 3
        Me.txtSzsWinPaddRght.Text = "0"
        Me.txtSzsWinPaddRght.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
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
        Me.cmdCancel.Location = New System.Drawing.Point(579, 372)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(113, 31)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.TabStop = False
        Me.cmdCancel.Text = "Storno"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdOk.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOk.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOk.Location = New System.Drawing.Point(456, 372)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(113, 31)
        Me.cmdOk.TabIndex = 17
        Me.cmdOk.TabStop = False
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'lblSaveInterval
        '
        Me.lblSaveInterval.AutoSize = True
        Me.lblSaveInterval.BackColor = System.Drawing.Color.White
        Me.lblSaveInterval.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSaveInterval.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSaveInterval.Location = New System.Drawing.Point(384, 25)
        Me.lblSaveInterval.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSaveInterval.Name = "lblSaveInterval"
        Me.lblSaveInterval.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSaveInterval.Size = New System.Drawing.Size(131, 17)
        Me.lblSaveInterval.TabIndex = 20
        Me.lblSaveInterval.Text = "Interval autouložení"
        Me.lblSaveInterval.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBCaption
        '
        Me.lblBCaption.AutoSize = True
        Me.lblBCaption.BackColor = System.Drawing.Color.White
        Me.lblBCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblBCaption.Location = New System.Drawing.Point(385, 86)
        Me.lblBCaption.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBCaption.Name = "lblBCaption"
        Me.lblBCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBCaption.Size = New System.Drawing.Size(206, 17)
        Me.lblBCaption.TabIndex = 10
        Me.lblBCaption.Text = "B) Výchozí zobrazení seznamů:"
        '
        'lblSzsChdHeight
        '
        Me.lblSzsChdHeight.BackColor = System.Drawing.Color.White
        Me.lblSzsChdHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSzsChdHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSzsChdHeight.Location = New System.Drawing.Point(23, 231)
        Me.lblSzsChdHeight.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSzsChdHeight.Name = "lblSzsChdHeight"
        Me.lblSzsChdHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSzsChdHeight.Size = New System.Drawing.Size(180, 26)
        Me.lblSzsChdHeight.TabIndex = 8
        Me.lblSzsChdHeight.Text = "Výška s. potomků (body)"
        Me.lblSzsChdHeight.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSzsListsWidth
        '
        Me.lblSzsListsWidth.BackColor = System.Drawing.Color.White
        Me.lblSzsListsWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSzsListsWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSzsListsWidth.Location = New System.Drawing.Point(23, 199)
        Me.lblSzsListsWidth.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSzsListsWidth.Name = "lblSzsListsWidth"
        Me.lblSzsListsWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSzsListsWidth.Size = New System.Drawing.Size(180, 26)
        Me.lblSzsListsWidth.TabIndex = 6
        Me.lblSzsListsWidth.Text = "Šířka seznamů (body)"
        Me.lblSzsListsWidth.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSzsWinPaddBtm
        '
        Me.lblSzsWinPaddBtm.BackColor = System.Drawing.Color.White
        Me.lblSzsWinPaddBtm.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSzsWinPaddBtm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSzsWinPaddBtm.Location = New System.Drawing.Point(23, 158)
        Me.lblSzsWinPaddBtm.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSzsWinPaddBtm.Name = "lblSzsWinPaddBtm"
        Me.lblSzsWinPaddBtm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSzsWinPaddBtm.Size = New System.Drawing.Size(180, 26)
        Me.lblSzsWinPaddBtm.TabIndex = 4
        Me.lblSzsWinPaddBtm.Text = "Výška okna (body)"
        Me.lblSzsWinPaddBtm.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSzsWinPaddRght
        '
        Me.lblSzsWinPaddRght.BackColor = System.Drawing.Color.White
        Me.lblSzsWinPaddRght.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSzsWinPaddRght.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSzsWinPaddRght.Location = New System.Drawing.Point(23, 124)
        Me.lblSzsWinPaddRght.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSzsWinPaddRght.Name = "lblSzsWinPaddRght"
        Me.lblSzsWinPaddRght.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSzsWinPaddRght.Size = New System.Drawing.Size(180, 26)
        Me.lblSzsWinPaddRght.TabIndex = 2
        Me.lblSzsWinPaddRght.Text = "Šířka okna (body)"
        Me.lblSzsWinPaddRght.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblACaption
        '
        Me.lblACaption.AutoSize = True
        Me.lblACaption.BackColor = System.Drawing.Color.White
        Me.lblACaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblACaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblACaption.Location = New System.Drawing.Point(39, 86)
        Me.lblACaption.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblACaption.Name = "lblACaption"
        Me.lblACaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblACaption.Size = New System.Drawing.Size(193, 17)
        Me.lblACaption.TabIndex = 1
        Me.lblACaption.Text = "A) Velikosti okna a jeho částí:"
        '
        'lblMainCaption
        '
        Me.lblMainCaption.AutoSize = True
        Me.lblMainCaption.BackColor = System.Drawing.Color.White
        Me.lblMainCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMainCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblMainCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblMainCaption.Location = New System.Drawing.Point(21, 20)
        Me.lblMainCaption.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMainCaption.Name = "lblMainCaption"
        Me.lblMainCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMainCaption.Size = New System.Drawing.Size(290, 25)
        Me.lblMainCaption.TabIndex = 0
        Me.lblMainCaption.Text = "Nastavení vlastností tvůrce XDS"
        '
        'txtSzsFrmsMrgn
        '
        Me.txtSzsFrmsMrgn.AcceptsReturn = True
        Me.txtSzsFrmsMrgn.BackColor = System.Drawing.SystemColors.Window
        Me.txtSzsFrmsMrgn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSzsFrmsMrgn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSzsFrmsMrgn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSzsFrmsMrgn.Location = New System.Drawing.Point(211, 274)
        Me.txtSzsFrmsMrgn.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSzsFrmsMrgn.MaxLength = 0
        Me.txtSzsFrmsMrgn.Name = "txtSzsFrmsMrgn"
        Me.txtSzsFrmsMrgn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSzsFrmsMrgn.Size = New System.Drawing.Size(75, 22)
        Me.txtSzsFrmsMrgn.TabIndex = 23
        Me.txtSzsFrmsMrgn.Text = "0"
        Me.txtSzsFrmsMrgn.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSzsFrmsMrgn
        '
        Me.lblSzsFrmsMrgn.BackColor = System.Drawing.Color.White
        Me.lblSzsFrmsMrgn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSzsFrmsMrgn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSzsFrmsMrgn.Location = New System.Drawing.Point(23, 277)
        Me.lblSzsFrmsMrgn.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSzsFrmsMrgn.Name = "lblSzsFrmsMrgn"
        Me.lblSzsFrmsMrgn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSzsFrmsMrgn.Size = New System.Drawing.Size(180, 26)
        Me.lblSzsFrmsMrgn.TabIndex = 22
        Me.lblSzsFrmsMrgn.Text = "Okraje rámců (body)"
        Me.lblSzsFrmsMrgn.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.replication_quavarel_64
        Me.PictureBox1.Location = New System.Drawing.Point(169, 327)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(96, 75)
        Me.PictureBox1.TabIndex = 21
        Me.PictureBox1.TabStop = False
        '
        'cmbPanels
        '
        Me.cmbPanels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPanels.FormattingEnabled = True
        Me.cmbPanels.Items.AddRange(New Object() {"none panels", "left definition tree", "right definition tree"})
        Me.cmbPanels.Location = New System.Drawing.Point(402, 120)
        Me.cmbPanels.Name = "cmbPanels"
        Me.cmbPanels.Size = New System.Drawing.Size(167, 24)
        Me.cmbPanels.TabIndex = 24
        '
        'frmXdsDsgSetts
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(723, 428)
        Me.Controls.Add(Me.cmbPanels)
        Me.Controls.Add(Me.txtSzsFrmsMrgn)
        Me.Controls.Add(Me.lblSzsFrmsMrgn)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.txtSaveInterval)
        Me.Controls.Add(Me.chkViewChgDefOnly)
        Me.Controls.Add(Me.chkViewChg)
        Me.Controls.Add(Me.chkViewFnd)
        Me.Controls.Add(Me.chkViewBkm)
        Me.Controls.Add(Me.chkViewChd)
        Me.Controls.Add(Me.chkViewSbl)
        Me.Controls.Add(Me.txtSzsChdHeight)
        Me.Controls.Add(Me.txtSzsListsWidth)
        Me.Controls.Add(Me.txtSzsWinPaddBtm)
        Me.Controls.Add(Me.txtSzsWinPaddRght)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblSaveInterval)
        Me.Controls.Add(Me.lblBCaption)
        Me.Controls.Add(Me.lblSzsChdHeight)
        Me.Controls.Add(Me.lblSzsListsWidth)
        Me.Controls.Add(Me.lblSzsWinPaddBtm)
        Me.Controls.Add(Me.lblSzsWinPaddRght)
        Me.Controls.Add(Me.lblACaption)
        Me.Controls.Add(Me.lblMainCaption)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmXdsDsgSetts"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Nastavení tvůrce XDS"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Public WithEvents txtSzsFrmsMrgn As System.Windows.Forms.TextBox
	Public WithEvents lblSzsFrmsMrgn As System.Windows.Forms.Label
	Friend WithEvents cmbPanels As System.Windows.Forms.ComboBox
#End Region 
End Class
