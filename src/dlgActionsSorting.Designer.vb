<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgActionsSorting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.txtDescr = New System.Windows.Forms.TextBox()
        Me.lstItems = New System.Windows.Forms.ListBox()
        Me.cmdEditCode = New System.Windows.Forms.Button()
        Me.cmdRemoveItem = New System.Windows.Forms.Button()
        Me.cmdAddItem = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.lblDescr = New System.Windows.Forms.Label()
        Me.grpEdit = New System.Windows.Forms.GroupBox()
        Me.rbtOperations = New System.Windows.Forms.RadioButton()
        Me.rbtAreas = New System.Windows.Forms.RadioButton()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cmdUpload = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.OK_Button.Location = New System.Drawing.Point(524, 676)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(109, 41)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'txtDescr
        '
        Me.txtDescr.AcceptsReturn = True
        Me.txtDescr.BackColor = System.Drawing.SystemColors.Window
        Me.txtDescr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDescr.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtDescr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtDescr.Location = New System.Drawing.Point(409, 454)
        Me.txtDescr.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDescr.MaxLength = 0
        Me.txtDescr.Multiline = True
        Me.txtDescr.Name = "txtDescr"
        Me.txtDescr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDescr.Size = New System.Drawing.Size(224, 184)
        Me.txtDescr.TabIndex = 268
        '
        'lstItems
        '
        Me.lstItems.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstItems.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lstItems.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lstItems.FormattingEnabled = True
        Me.lstItems.ItemHeight = 17
        Me.lstItems.Location = New System.Drawing.Point(17, 92)
        Me.lstItems.Margin = New System.Windows.Forms.Padding(4)
        Me.lstItems.Name = "lstItems"
        Me.lstItems.Size = New System.Drawing.Size(355, 546)
        Me.lstItems.TabIndex = 269
        '
        'cmdEditCode
        '
        Me.cmdEditCode.BackColor = System.Drawing.Color.White
        Me.cmdEditCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEditCode.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdEditCode.FlatAppearance.BorderSize = 0
        Me.cmdEditCode.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdEditCode.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdEditCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEditCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdEditCode.Image = My.Resources.Resources.Write3
        Me.cmdEditCode.Location = New System.Drawing.Point(600, 263)
        Me.cmdEditCode.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdEditCode.Name = "cmdEditCode"
        Me.cmdEditCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEditCode.Size = New System.Drawing.Size(36, 41)
        Me.cmdEditCode.TabIndex = 272
        Me.cmdEditCode.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEditCode.UseVisualStyleBackColor = False
        '
        'cmdRemoveItem
        '
        Me.cmdRemoveItem.BackColor = System.Drawing.Color.White
        Me.cmdRemoveItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemoveItem.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdRemoveItem.FlatAppearance.BorderSize = 0
        Me.cmdRemoveItem.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdRemoveItem.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdRemoveItem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRemoveItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdRemoveItem.Image = My.Resources.Resources.Cancel
        Me.cmdRemoveItem.Location = New System.Drawing.Point(336, 660)
        Me.cmdRemoveItem.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdRemoveItem.Name = "cmdRemoveItem"
        Me.cmdRemoveItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemoveItem.Size = New System.Drawing.Size(36, 41)
        Me.cmdRemoveItem.TabIndex = 271
        Me.cmdRemoveItem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdRemoveItem.UseVisualStyleBackColor = False
        '
        'cmdAddItem
        '
        Me.cmdAddItem.BackColor = System.Drawing.Color.White
        Me.cmdAddItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddItem.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdAddItem.FlatAppearance.BorderSize = 0
        Me.cmdAddItem.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdAddItem.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdAddItem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdAddItem.Image = My.Resources.Resources.Plus1
        Me.cmdAddItem.Location = New System.Drawing.Point(292, 660)
        Me.cmdAddItem.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdAddItem.Name = "cmdAddItem"
        Me.cmdAddItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddItem.Size = New System.Drawing.Size(36, 41)
        Me.cmdAddItem.TabIndex = 270
        Me.cmdAddItem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddItem.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.replication_quavarel_64
        Me.PictureBox1.Location = New System.Drawing.Point(548, 13)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(85, 79)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 266
        Me.PictureBox1.TabStop = False
        '
        'txtLabel
        '
        Me.txtLabel.ForeColor = System.Drawing.Color.Green
        Me.txtLabel.Location = New System.Drawing.Point(409, 343)
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.Size = New System.Drawing.Size(224, 22)
        Me.txtLabel.TabIndex = 273
        '
        'txtCode
        '
        Me.txtCode.Enabled = False
        Me.txtCode.ForeColor = System.Drawing.Color.Navy
        Me.txtCode.Location = New System.Drawing.Point(409, 280)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(184, 22)
        Me.txtCode.TabIndex = 275
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblCode.Location = New System.Drawing.Point(406, 260)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(41, 17)
        Me.lblCode.TabIndex = 280
        Me.lblCode.Text = "Code"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblLabel.Location = New System.Drawing.Point(406, 325)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(43, 17)
        Me.lblLabel.TabIndex = 281
        Me.lblLabel.Text = "Label"
        '
        'lblDescr
        '
        Me.lblDescr.AutoSize = True
        Me.lblDescr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDescr.Location = New System.Drawing.Point(406, 433)
        Me.lblDescr.Name = "lblDescr"
        Me.lblDescr.Size = New System.Drawing.Size(79, 17)
        Me.lblDescr.TabIndex = 282
        Me.lblDescr.Text = "Description"
        '
        'grpEdit
        '
        Me.grpEdit.Controls.Add(Me.rbtOperations)
        Me.grpEdit.Controls.Add(Me.rbtAreas)
        Me.grpEdit.Location = New System.Drawing.Point(17, 12)
        Me.grpEdit.Name = "grpEdit"
        Me.grpEdit.Size = New System.Drawing.Size(311, 65)
        Me.grpEdit.TabIndex = 283
        Me.grpEdit.TabStop = False
        Me.grpEdit.Text = "Edit:"
        '
        'rbtOperations
        '
        Me.rbtOperations.AutoSize = True
        Me.rbtOperations.Location = New System.Drawing.Point(161, 25)
        Me.rbtOperations.Name = "rbtOperations"
        Me.rbtOperations.Size = New System.Drawing.Size(117, 21)
        Me.rbtOperations.TabIndex = 1
        Me.rbtOperations.Text = "Typy, operace"
        Me.rbtOperations.UseVisualStyleBackColor = True
        '
        'rbtAreas
        '
        Me.rbtAreas.AutoSize = True
        Me.rbtAreas.Checked = True
        Me.rbtAreas.Location = New System.Drawing.Point(30, 25)
        Me.rbtAreas.Name = "rbtAreas"
        Me.rbtAreas.Size = New System.Drawing.Size(107, 21)
        Me.rbtAreas.TabIndex = 0
        Me.rbtAreas.TabStop = True
        Me.rbtAreas.Text = "Oblasti, části"
        Me.rbtAreas.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblInfo.ForeColor = System.Drawing.Color.Gray
        Me.lblInfo.Location = New System.Drawing.Point(405, 164)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(231, 59)
        Me.lblInfo.TabIndex = 284
        Me.lblInfo.Text = "Name"
        '
        'cmdUpload
        '
        Me.cmdUpload.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdUpload.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUpload.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdUpload.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdUpload.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdUpload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdUpload.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdUpload.Image = My.Resources.Resources.upload
        Me.cmdUpload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdUpload.Location = New System.Drawing.Point(17, 663)
        Me.cmdUpload.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdUpload.Name = "cmdUpload"
        Me.cmdUpload.Size = New System.Drawing.Size(167, 38)
        Me.cmdUpload.TabIndex = 285
        Me.cmdUpload.Text = "Server update   "
        Me.cmdUpload.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdUpload.UseVisualStyleBackColor = False
        '
        'dlgActionsSorting
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.OK_Button
        Me.ClientSize = New System.Drawing.Size(657, 745)
        Me.Controls.Add(Me.cmdUpload)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.grpEdit)
        Me.Controls.Add(Me.lblDescr)
        Me.Controls.Add(Me.lblLabel)
        Me.Controls.Add(Me.lblCode)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.cmdEditCode)
        Me.Controls.Add(Me.cmdRemoveItem)
        Me.Controls.Add(Me.cmdAddItem)
        Me.Controls.Add(Me.lstItems)
        Me.Controls.Add(Me.txtDescr)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgActionsSorting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Action Areas and Operations"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpEdit.ResumeLayout(False)
        Me.grpEdit.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents lstItems As System.Windows.Forms.ListBox
    Public WithEvents cmdAddItem As System.Windows.Forms.Button
    Public WithEvents cmdRemoveItem As System.Windows.Forms.Button
    Public WithEvents cmdEditCode As System.Windows.Forms.Button
    Friend WithEvents txtLabel As System.Windows.Forms.TextBox
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents lblDescr As System.Windows.Forms.Label
    Friend WithEvents grpEdit As System.Windows.Forms.GroupBox
    Friend WithEvents rbtOperations As System.Windows.Forms.RadioButton
    Friend WithEvents rbtAreas As System.Windows.Forms.RadioButton
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Public WithEvents cmdUpload As System.Windows.Forms.Button

End Class
