<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgDevBranches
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgDevBranches))
    Me.OK_Button = New System.Windows.Forms.Button()
    Me.txtValue = New System.Windows.Forms.TextBox()
    Me.lstNames = New System.Windows.Forms.ListBox()
    Me.cmdEdit = New System.Windows.Forms.Button()
    Me.cmdRemove = New System.Windows.Forms.Button()
    Me.cmdAdd = New System.Windows.Forms.Button()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.lblInfo = New System.Windows.Forms.Label()
    Me.cmbUsedInInstance = New System.Windows.Forms.ComboBox()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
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
    Me.OK_Button.Location = New System.Drawing.Point(671, 426)
    Me.OK_Button.Margin = New System.Windows.Forms.Padding(4)
    Me.OK_Button.Name = "OK_Button"
    Me.OK_Button.Size = New System.Drawing.Size(109, 41)
    Me.OK_Button.TabIndex = 0
    Me.OK_Button.Text = "OK"
    Me.OK_Button.UseVisualStyleBackColor = False
    '
    'txtValue
    '
    Me.txtValue.AcceptsReturn = True
    Me.txtValue.BackColor = System.Drawing.Color.White
    Me.txtValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtValue.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
    Me.txtValue.ForeColor = System.Drawing.Color.Green
    Me.txtValue.Location = New System.Drawing.Point(537, 142)
    Me.txtValue.Margin = New System.Windows.Forms.Padding(4)
    Me.txtValue.MaxLength = 0
    Me.txtValue.Multiline = True
    Me.txtValue.Name = "txtValue"
    Me.txtValue.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtValue.Size = New System.Drawing.Size(243, 266)
    Me.txtValue.TabIndex = 268
    '
    'lstNames
    '
    Me.lstNames.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lstNames.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
    Me.lstNames.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.lstNames.FormattingEnabled = True
    Me.lstNames.ItemHeight = 17
    Me.lstNames.Location = New System.Drawing.Point(26, 32)
    Me.lstNames.Margin = New System.Windows.Forms.Padding(4)
    Me.lstNames.Name = "lstNames"
    Me.lstNames.Size = New System.Drawing.Size(492, 376)
    Me.lstNames.TabIndex = 269
    '
    'cmdEdit
    '
    Me.cmdEdit.BackColor = System.Drawing.Color.White
    Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdEdit.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdEdit.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
    Me.cmdEdit.FlatAppearance.BorderSize = 0
    Me.cmdEdit.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
    Me.cmdEdit.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    Me.cmdEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.cmdEdit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
    Me.cmdEdit.Image = Global.sellaVan.My.Resources.Resources.Write3
    Me.cmdEdit.Location = New System.Drawing.Point(747, 372)
    Me.cmdEdit.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdEdit.Name = "cmdEdit"
    Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdEdit.Size = New System.Drawing.Size(36, 41)
    Me.cmdEdit.TabIndex = 272
    Me.cmdEdit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdEdit.UseVisualStyleBackColor = False
    '
    'cmdRemove
    '
    Me.cmdRemove.BackColor = System.Drawing.Color.White
    Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdRemove.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdRemove.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
    Me.cmdRemove.FlatAppearance.BorderSize = 0
    Me.cmdRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
    Me.cmdRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    Me.cmdRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.cmdRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
    Me.cmdRemove.Image = Global.sellaVan.My.Resources.Resources.Cancel
    Me.cmdRemove.Location = New System.Drawing.Point(570, 32)
    Me.cmdRemove.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdRemove.Name = "cmdRemove"
    Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdRemove.Size = New System.Drawing.Size(36, 41)
    Me.cmdRemove.TabIndex = 271
    Me.cmdRemove.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdRemove.UseVisualStyleBackColor = False
    '
    'cmdAdd
    '
    Me.cmdAdd.BackColor = System.Drawing.Color.White
    Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdAdd.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdAdd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
    Me.cmdAdd.FlatAppearance.BorderSize = 0
    Me.cmdAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
    Me.cmdAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.cmdAdd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
    Me.cmdAdd.Image = Global.sellaVan.My.Resources.Resources.Plus1
    Me.cmdAdd.Location = New System.Drawing.Point(526, 32)
    Me.cmdAdd.Margin = New System.Windows.Forms.Padding(4)
    Me.cmdAdd.Name = "cmdAdd"
    Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdAdd.Size = New System.Drawing.Size(36, 41)
    Me.cmdAdd.TabIndex = 270
    Me.cmdAdd.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdAdd.UseVisualStyleBackColor = False
    '
    'PictureBox1
    '
    Me.PictureBox1.Image = Global.sellaVan.My.Resources.Resources.replication_quavarel_64
    Me.PictureBox1.Location = New System.Drawing.Point(695, 15)
    Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(85, 79)
    Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureBox1.TabIndex = 266
    Me.PictureBox1.TabStop = False
    '
    'lblInfo
    '
    Me.lblInfo.AutoSize = True
    Me.lblInfo.BackColor = System.Drawing.Color.Transparent
    Me.lblInfo.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblInfo.ForeColor = System.Drawing.Color.LightSlateGray
    Me.lblInfo.Location = New System.Drawing.Point(23, 438)
    Me.lblInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblInfo.Name = "lblInfo"
    Me.lblInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblInfo.Size = New System.Drawing.Size(450, 17)
    Me.lblInfo.TabIndex = 273
    Me.lblInfo.Text = "Přehled vývojových větví aplikace s vyznačením příslušnosti k instanci."
    Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'cmbUsedInInstance
    '
    Me.cmbUsedInInstance.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
    Me.cmbUsedInInstance.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbUsedInInstance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbUsedInInstance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.cmbUsedInInstance.IntegralHeight = False
    Me.cmbUsedInInstance.Location = New System.Drawing.Point(537, 102)
    Me.cmbUsedInInstance.Margin = New System.Windows.Forms.Padding(4)
    Me.cmbUsedInInstance.Name = "cmbUsedInInstance"
    Me.cmbUsedInInstance.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbUsedInInstance.Size = New System.Drawing.Size(157, 24)
    Me.cmbUsedInInstance.TabIndex = 274
    '
    'dlgDevBranches
    '
    Me.AcceptButton = Me.OK_Button
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.White
    Me.CancelButton = Me.OK_Button
    Me.ClientSize = New System.Drawing.Size(809, 481)
    Me.Controls.Add(Me.cmbUsedInInstance)
    Me.Controls.Add(Me.lblInfo)
    Me.Controls.Add(Me.OK_Button)
    Me.Controls.Add(Me.cmdEdit)
    Me.Controls.Add(Me.cmdRemove)
    Me.Controls.Add(Me.cmdAdd)
    Me.Controls.Add(Me.lstNames)
    Me.Controls.Add(Me.txtValue)
    Me.Controls.Add(Me.PictureBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Margin = New System.Windows.Forms.Padding(4)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "dlgDevBranches"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Dev Branches"
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents OK_Button As Button
  Friend WithEvents PictureBox1 As PictureBox
  Public WithEvents txtValue As TextBox
  Friend WithEvents lstNames As ListBox
  Public WithEvents cmdAdd As Button
  Public WithEvents cmdRemove As Button
  Public WithEvents cmdEdit As Button
  Public WithEvents lblInfo As Label
  Public WithEvents cmbUsedInInstance As System.Windows.Forms.ComboBox
End Class
