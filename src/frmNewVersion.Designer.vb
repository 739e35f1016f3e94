<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewVersion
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
	Public WithEvents cmdCreate As System.Windows.Forms.Button
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Public WithEvents txtCaption As System.Windows.Forms.TextBox
	Public WithEvents txtFolder As System.Windows.Forms.TextBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtRevision As System.Windows.Forms.TextBox
    Public WithEvents txtMinor As System.Windows.Forms.TextBox
    Public WithEvents txtMajor As System.Windows.Forms.TextBox
    Public WithEvents cmbVersionImportance As System.Windows.Forms.ComboBox
    Public WithEvents lblCaption As System.Windows.Forms.Label
    Public WithEvents lblFolder As System.Windows.Forms.Label
    Public WithEvents lblRevision As System.Windows.Forms.Label
    Public WithEvents lblMinor As System.Windows.Forms.Label
    Public WithEvents lblMajor As System.Windows.Forms.Label
    Public WithEvents lblVersionNumbers As System.Windows.Forms.Label
    Public WithEvents lblVersionImportance As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewVersion))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCreate = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.txtCaption = New System.Windows.Forms.TextBox()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtRevision = New System.Windows.Forms.TextBox()
        Me.txtMinor = New System.Windows.Forms.TextBox()
        Me.txtMajor = New System.Windows.Forms.TextBox()
        Me.cmbVersionImportance = New System.Windows.Forms.ComboBox()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.lblFolder = New System.Windows.Forms.Label()
        Me.lblRevision = New System.Windows.Forms.Label()
        Me.lblMinor = New System.Windows.Forms.Label()
        Me.lblMajor = New System.Windows.Forms.Label()
        Me.lblVersionNumbers = New System.Windows.Forms.Label()
        Me.lblVersionImportance = New System.Windows.Forms.Label()
        Me.pctSmall = New System.Windows.Forms.PictureBox()
        Me.pctBig = New System.Windows.Forms.PictureBox()
        CType(Me.pctSmall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctBig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCreate
        '
        Me.cmdCreate.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCreate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCreate.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCreate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCreate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCreate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCreate.Location = New System.Drawing.Point(261, 367)
        Me.cmdCreate.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCreate.Name = "cmdCreate"
        Me.cmdCreate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCreate.Size = New System.Drawing.Size(106, 31)
        Me.cmdCreate.TabIndex = 3
        Me.cmdCreate.Text = "Replikovat >>"
        Me.cmdCreate.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdSave.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdSave.Location = New System.Drawing.Point(29, 367)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(106, 31)
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "&OK"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'txtCaption
        '
        Me.txtCaption.AcceptsReturn = True
        Me.txtCaption.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtCaption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCaption.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCaption.Location = New System.Drawing.Point(29, 250)
        Me.txtCaption.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCaption.MaxLength = 0
        Me.txtCaption.Multiline = True
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCaption.Size = New System.Drawing.Size(337, 50)
        Me.txtCaption.TabIndex = 0
        '
        'txtFolder
        '
        Me.txtFolder.AcceptsReturn = True
        Me.txtFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtFolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFolder.Enabled = False
        Me.txtFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFolder.Location = New System.Drawing.Point(29, 191)
        Me.txtFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFolder.MaxLength = 0
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFolder.Size = New System.Drawing.Size(337, 22)
        Me.txtFolder.TabIndex = 4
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
        Me.cmdCancel.Location = New System.Drawing.Point(143, 367)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(106, 31)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Storno"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'txtRevision
        '
        Me.txtRevision.AcceptsReturn = True
        Me.txtRevision.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtRevision.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRevision.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRevision.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRevision.Location = New System.Drawing.Point(333, 126)
        Me.txtRevision.Margin = New System.Windows.Forms.Padding(4)
        Me.txtRevision.MaxLength = 0
        Me.txtRevision.Name = "txtRevision"
        Me.txtRevision.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRevision.Size = New System.Drawing.Size(33, 22)
        Me.txtRevision.TabIndex = 3
        '
        'txtMinor
        '
        Me.txtMinor.AcceptsReturn = True
        Me.txtMinor.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtMinor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMinor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinor.Location = New System.Drawing.Point(333, 94)
        Me.txtMinor.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMinor.MaxLength = 0
        Me.txtMinor.Name = "txtMinor"
        Me.txtMinor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinor.Size = New System.Drawing.Size(33, 22)
        Me.txtMinor.TabIndex = 2
        '
        'txtMajor
        '
        Me.txtMajor.AcceptsReturn = True
        Me.txtMajor.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtMajor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMajor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMajor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMajor.Location = New System.Drawing.Point(333, 62)
        Me.txtMajor.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMajor.MaxLength = 0
        Me.txtMajor.Name = "txtMajor"
        Me.txtMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMajor.Size = New System.Drawing.Size(33, 22)
        Me.txtMajor.TabIndex = 1
        '
        'cmbVersionImportance
        '
        Me.cmbVersionImportance.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.cmbVersionImportance.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbVersionImportance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVersionImportance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmbVersionImportance.IntegralHeight = False
        Me.cmbVersionImportance.Location = New System.Drawing.Point(145, 26)
        Me.cmbVersionImportance.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbVersionImportance.Name = "cmbVersionImportance"
        Me.cmbVersionImportance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbVersionImportance.Size = New System.Drawing.Size(220, 24)
        Me.cmbVersionImportance.TabIndex = 8
        '
        'lblCaption
        '
        Me.lblCaption.BackColor = System.Drawing.Color.White
        Me.lblCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblCaption.Location = New System.Drawing.Point(29, 230)
        Me.lblCaption.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCaption.Size = New System.Drawing.Size(97, 21)
        Me.lblCaption.TabIndex = 14
        Me.lblCaption.Text = "Titulek verze:"
        '
        'lblFolder
        '
        Me.lblFolder.BackColor = System.Drawing.Color.White
        Me.lblFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFolder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblFolder.Location = New System.Drawing.Point(29, 171)
        Me.lblFolder.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFolder.Size = New System.Drawing.Size(108, 21)
        Me.lblFolder.TabIndex = 13
        Me.lblFolder.Text = "Složka verze:"
        '
        'lblRevision
        '
        Me.lblRevision.BackColor = System.Drawing.Color.White
        Me.lblRevision.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRevision.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblRevision.Location = New System.Drawing.Point(240, 128)
        Me.lblRevision.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRevision.Name = "lblRevision"
        Me.lblRevision.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRevision.Size = New System.Drawing.Size(65, 21)
        Me.lblRevision.TabIndex = 12
        Me.lblRevision.Text = "Revision:"
        '
        'lblMinor
        '
        Me.lblMinor.BackColor = System.Drawing.Color.White
        Me.lblMinor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblMinor.Location = New System.Drawing.Point(240, 96)
        Me.lblMinor.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMinor.Name = "lblMinor"
        Me.lblMinor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinor.Size = New System.Drawing.Size(44, 21)
        Me.lblMinor.TabIndex = 11
        Me.lblMinor.Text = "Minor:"
        '
        'lblMajor
        '
        Me.lblMajor.BackColor = System.Drawing.Color.White
        Me.lblMajor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMajor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblMajor.Location = New System.Drawing.Point(240, 64)
        Me.lblMajor.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMajor.Name = "lblMajor"
        Me.lblMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMajor.Size = New System.Drawing.Size(44, 21)
        Me.lblMajor.TabIndex = 10
        Me.lblMajor.Text = "Major:"
        '
        'lblVersionNumbers
        '
        Me.lblVersionNumbers.BackColor = System.Drawing.Color.White
        Me.lblVersionNumbers.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersionNumbers.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblVersionNumbers.Location = New System.Drawing.Point(194, 342)
        Me.lblVersionNumbers.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVersionNumbers.Name = "lblVersionNumbers"
        Me.lblVersionNumbers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersionNumbers.Size = New System.Drawing.Size(173, 21)
        Me.lblVersionNumbers.TabIndex = 9
        Me.lblVersionNumbers.Text = "Číslování verze:"
        Me.lblVersionNumbers.Visible = False
        '
        'lblVersionImportance
        '
        Me.lblVersionImportance.BackColor = System.Drawing.Color.White
        Me.lblVersionImportance.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersionImportance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblVersionImportance.Location = New System.Drawing.Point(29, 26)
        Me.lblVersionImportance.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVersionImportance.Name = "lblVersionImportance"
        Me.lblVersionImportance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersionImportance.Size = New System.Drawing.Size(108, 21)
        Me.lblVersionImportance.TabIndex = 0
        Me.lblVersionImportance.Text = "Význam vezre:"
        '
        'pctSmall
        '
        Me.pctSmall.Image = My.Resources.Resources.replication_quavarel_64
        Me.pctSmall.Location = New System.Drawing.Point(29, 62)
        Me.pctSmall.Margin = New System.Windows.Forms.Padding(4)
        Me.pctSmall.Name = "pctSmall"
        Me.pctSmall.Size = New System.Drawing.Size(85, 79)
        Me.pctSmall.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pctSmall.TabIndex = 267
        Me.pctSmall.TabStop = False
        '
        'pctBig
        '
        Me.pctBig.Image = My.Resources.Resources.replication_quavarel_128
        Me.pctBig.Location = New System.Drawing.Point(130, 162)
        Me.pctBig.Margin = New System.Windows.Forms.Padding(4)
        Me.pctBig.Name = "pctBig"
        Me.pctBig.Size = New System.Drawing.Size(128, 128)
        Me.pctBig.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pctBig.TabIndex = 268
        Me.pctBig.TabStop = False
        '
        'frmNewVersion
        '
        Me.AcceptButton = Me.cmdSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(400, 452)
        Me.Controls.Add(Me.pctBig)
        Me.Controls.Add(Me.pctSmall)
        Me.Controls.Add(Me.cmdCreate)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.txtCaption)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtRevision)
        Me.Controls.Add(Me.txtMinor)
        Me.Controls.Add(Me.txtMajor)
        Me.Controls.Add(Me.cmbVersionImportance)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.lblFolder)
        Me.Controls.Add(Me.lblRevision)
        Me.Controls.Add(Me.lblMinor)
        Me.Controls.Add(Me.lblMajor)
        Me.Controls.Add(Me.lblVersionNumbers)
        Me.Controls.Add(Me.lblVersionImportance)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmNewVersion"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Indikace nové verze"
        CType(Me.pctSmall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctBig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pctSmall As PictureBox
    Friend WithEvents pctBig As PictureBox
#End Region
End Class
