<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVersXDSCompare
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblVersNew = New System.Windows.Forms.Label()
        Me.cboVersNew = New System.Windows.Forms.ComboBox()
        Me.lblVersOrig = New System.Windows.Forms.Label()
        Me.cboVersOrig = New System.Windows.Forms.ComboBox()
        Me.cmdCompare = New System.Windows.Forms.Button()
        Me.lstChanges = New System.Windows.Forms.ListBox()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblVersNew
        '
        Me.lblVersNew.AutoSize = True
        Me.lblVersNew.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblVersNew.Location = New System.Drawing.Point(14, 14)
        Me.lblVersNew.Name = "lblVersNew"
        Me.lblVersNew.Size = New System.Drawing.Size(96, 17)
        Me.lblVersNew.TabIndex = 5
        Me.lblVersNew.Text = "Newer version"
        '
        'cboVersNew
        '
        Me.cboVersNew.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVersNew.FormattingEnabled = True
        Me.cboVersNew.Location = New System.Drawing.Point(17, 34)
        Me.cboVersNew.Name = "cboVersNew"
        Me.cboVersNew.Size = New System.Drawing.Size(300, 24)
        Me.cboVersNew.TabIndex = 0
        '
        'lblVersOrig
        '
        Me.lblVersOrig.AutoSize = True
        Me.lblVersOrig.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblVersOrig.Location = New System.Drawing.Point(334, 14)
        Me.lblVersOrig.Name = "lblVersOrig"
        Me.lblVersOrig.Size = New System.Drawing.Size(114, 17)
        Me.lblVersOrig.TabIndex = 6
        Me.lblVersOrig.Text = "Original version"
        '
        'cboVersOrig
        '
        Me.cboVersOrig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVersOrig.FormattingEnabled = True
        Me.cboVersOrig.Location = New System.Drawing.Point(337, 34)
        Me.cboVersOrig.Name = "cboVersOrig"
        Me.cboVersOrig.Size = New System.Drawing.Size(300, 24)
        Me.cboVersOrig.TabIndex = 1
        '
        'cmdCompare
        '
        Me.cmdCompare.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCompare.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCompare.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCompare.Location = New System.Drawing.Point(654, 27)
        Me.cmdCompare.Name = "cmdCompare"
        Me.cmdCompare.Size = New System.Drawing.Size(120, 36)
        Me.cmdCompare.TabIndex = 2
        Me.cmdCompare.Text = "Compare"
        Me.cmdCompare.UseVisualStyleBackColor = False
        '
        'lstChanges
        '
        Me.lstChanges.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstChanges.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstChanges.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lstChanges.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lstChanges.FormattingEnabled = True
        Me.lstChanges.HorizontalScrollbar = True
        Me.lstChanges.IntegralHeight = False
        Me.lstChanges.Location = New System.Drawing.Point(17, 76)
        Me.lstChanges.Name = "lstChanges"
        Me.lstChanges.Size = New System.Drawing.Size(757, 420)
        Me.lstChanges.TabIndex = 3
        '
        'lblResult
        '
        Me.lblResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblResult.AutoSize = True
        Me.lblResult.ForeColor = System.Drawing.Color.Gray
        Me.lblResult.Location = New System.Drawing.Point(14, 517)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(0, 17)
        Me.lblResult.TabIndex = 7
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdClose.Location = New System.Drawing.Point(665, 508)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(109, 36)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'frmVersXDSCompare
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(791, 557)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.lstChanges)
        Me.Controls.Add(Me.cmdCompare)
        Me.Controls.Add(Me.cboVersOrig)
        Me.Controls.Add(Me.lblVersOrig)
        Me.Controls.Add(Me.cboVersNew)
        Me.Controls.Add(Me.lblVersNew)
        Me.MinimizeBox = False
        Me.Name = "frmVersXDSCompare"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Compare the XDS of two versions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblVersNew As System.Windows.Forms.Label
    Friend WithEvents cboVersNew As System.Windows.Forms.ComboBox
    Friend WithEvents lblVersOrig As System.Windows.Forms.Label
    Friend WithEvents cboVersOrig As System.Windows.Forms.ComboBox
    Friend WithEvents cmdCompare As System.Windows.Forms.Button
    Friend WithEvents lstChanges As System.Windows.Forms.ListBox
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
End Class
