<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChooseDefs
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lstChkOptions = New System.Windows.Forms.CheckedListBox()
        Me.lstToAdd = New System.Windows.Forms.ListBox()
        Me.lstToRemove = New System.Windows.Forms.ListBox()
        Me.lblToAdd = New System.Windows.Forms.Label()
        Me.lblToRemove = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCancel.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancel.Location = New System.Drawing.Point(401, 552)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(193, 41)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Storno"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdOK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOK.Location = New System.Drawing.Point(200, 552)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(193, 41)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'lstChkOptions
        '
        Me.lstChkOptions.FormattingEnabled = True
        Me.lstChkOptions.Location = New System.Drawing.Point(23, 30)
        Me.lstChkOptions.Name = "lstChkOptions"
        Me.lstChkOptions.Size = New System.Drawing.Size(571, 327)
        Me.lstChkOptions.Sorted = True
        Me.lstChkOptions.TabIndex = 5
        '
        'lstToAdd
        '
        Me.lstToAdd.Enabled = False
        Me.lstToAdd.FormattingEnabled = True
        Me.lstToAdd.ItemHeight = 16
        Me.lstToAdd.Location = New System.Drawing.Point(23, 403)
        Me.lstToAdd.Name = "lstToAdd"
        Me.lstToAdd.Size = New System.Drawing.Size(279, 116)
        Me.lstToAdd.Sorted = True
        Me.lstToAdd.TabIndex = 6
        '
        'lstToRemove
        '
        Me.lstToRemove.Enabled = False
        Me.lstToRemove.FormattingEnabled = True
        Me.lstToRemove.ItemHeight = 16
        Me.lstToRemove.Location = New System.Drawing.Point(315, 403)
        Me.lstToRemove.Name = "lstToRemove"
        Me.lstToRemove.Size = New System.Drawing.Size(279, 116)
        Me.lstToRemove.Sorted = True
        Me.lstToRemove.TabIndex = 7
        '
        'lblToAdd
        '
        Me.lblToAdd.AutoSize = True
        Me.lblToAdd.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lblToAdd.Location = New System.Drawing.Point(20, 383)
        Me.lblToAdd.Name = "lblToAdd"
        Me.lblToAdd.Size = New System.Drawing.Size(117, 17)
        Me.lblToAdd.TabIndex = 8
        Me.lblToAdd.Text = "Zvolené k přidání"
        '
        'lblToRemove
        '
        Me.lblToRemove.AutoSize = True
        Me.lblToRemove.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lblToRemove.Location = New System.Drawing.Point(312, 383)
        Me.lblToRemove.Name = "lblToRemove"
        Me.lblToRemove.Size = New System.Drawing.Size(130, 17)
        Me.lblToRemove.TabIndex = 9
        Me.lblToRemove.Text = "Zvolené k odebrání"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.sellaVan.My.Resources.Resources.replication_quavarel_64
        Me.PictureBox1.Location = New System.Drawing.Point(63, 533)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(85, 79)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 268
        Me.PictureBox1.TabStop = False
        '
        'frmChooseDefs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(621, 633)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblToRemove)
        Me.Controls.Add(Me.lblToAdd)
        Me.Controls.Add(Me.lstToRemove)
        Me.Controls.Add(Me.lstToAdd)
        Me.Controls.Add(Me.lstChkOptions)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.Highlight
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChooseDefs"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zvolte definice, které chcete používat"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents cmdOK As System.Windows.Forms.Button
	Protected Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents lstChkOptions As CheckedListBox
	Friend WithEvents lstToAdd As ListBox
	Friend WithEvents lstToRemove As ListBox
	Friend WithEvents lblToAdd As Label
	Friend WithEvents lblToRemove As Label
	Friend WithEvents PictureBox1 As PictureBox
#End Region
End Class
