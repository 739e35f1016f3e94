<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLogin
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
        Me.lblSrvAddress = New System.Windows.Forms.Label()
        Me.txtSrvAddress = New System.Windows.Forms.TextBox()
        Me.lblFtpInfo = New System.Windows.Forms.Label()
        Me.lblLogName = New System.Windows.Forms.Label()
        Me.txtLogName = New System.Windows.Forms.TextBox()
        Me.lblLogPassword = New System.Windows.Forms.Label()
        Me.txtLogPassword = New System.Windows.Forms.TextBox()
        Me.lblVarning = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSrvAddress
        '
        Me.lblSrvAddress.AutoSize = True
        Me.lblSrvAddress.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSrvAddress.Location = New System.Drawing.Point(14, 14)
        Me.lblSrvAddress.Name = "lblSrvAddress"
        Me.lblSrvAddress.Size = New System.Drawing.Size(50, 17)
        Me.lblSrvAddress.TabIndex = 7
        Me.lblSrvAddress.Text = "Server"
        '
        'txtSrvAddress
        '
        Me.txtSrvAddress.ForeColor = System.Drawing.Color.Navy
        Me.txtSrvAddress.Location = New System.Drawing.Point(17, 34)
        Me.txtSrvAddress.Name = "txtSrvAddress"
        Me.txtSrvAddress.Size = New System.Drawing.Size(380, 22)
        Me.txtSrvAddress.TabIndex = 0
        '
        'lblFtpInfo
        '
        Me.lblFtpInfo.AutoSize = True
        Me.lblFtpInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblFtpInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblFtpInfo.Location = New System.Drawing.Point(360, 14)
        Me.lblFtpInfo.Name = "lblFtpInfo"
        Me.lblFtpInfo.Size = New System.Drawing.Size(31, 17)
        Me.lblFtpInfo.TabIndex = 8
        Me.lblFtpInfo.Text = "FTP"
        Me.lblFtpInfo.Visible = False
        '
        'lblLogName
        '
        Me.lblLogName.AutoSize = True
        Me.lblLogName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblLogName.Location = New System.Drawing.Point(14, 68)
        Me.lblLogName.Name = "lblLogName"
        Me.lblLogName.Size = New System.Drawing.Size(79, 17)
        Me.lblLogName.TabIndex = 5
        Me.lblLogName.Text = "User name"
        '
        'txtLogName
        '
        Me.txtLogName.Location = New System.Drawing.Point(17, 88)
        Me.txtLogName.Name = "txtLogName"
        Me.txtLogName.Size = New System.Drawing.Size(380, 22)
        Me.txtLogName.TabIndex = 1
        '
        'lblLogPassword
        '
        Me.lblLogPassword.AutoSize = True
        Me.lblLogPassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblLogPassword.Location = New System.Drawing.Point(14, 122)
        Me.lblLogPassword.Name = "lblLogPassword"
        Me.lblLogPassword.Size = New System.Drawing.Size(69, 17)
        Me.lblLogPassword.TabIndex = 6
        Me.lblLogPassword.Text = "Password"
        '
        'txtLogPassword
        '
        Me.txtLogPassword.Location = New System.Drawing.Point(17, 142)
        Me.txtLogPassword.Name = "txtLogPassword"
        Me.txtLogPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLogPassword.Size = New System.Drawing.Size(380, 22)
        Me.txtLogPassword.TabIndex = 2
        '
        'lblVarning
        '
        Me.lblVarning.ForeColor = System.Drawing.Color.Red
        Me.lblVarning.Location = New System.Drawing.Point(14, 176)
        Me.lblVarning.Name = "lblVarning"
        Me.lblVarning.Size = New System.Drawing.Size(383, 40)
        Me.lblVarning.TabIndex = 9
        '
        'OK_Button
        '
        Me.OK_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.OK_Button.Location = New System.Drawing.Point(171, 224)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(109, 36)
        Me.OK_Button.TabIndex = 3
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Cancel_Button.Location = New System.Drawing.Point(288, 224)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(109, 36)
        Me.Cancel_Button.TabIndex = 4
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'dlgLogin
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(414, 275)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.lblVarning)
        Me.Controls.Add(Me.txtLogPassword)
        Me.Controls.Add(Me.lblLogPassword)
        Me.Controls.Add(Me.txtLogName)
        Me.Controls.Add(Me.lblLogName)
        Me.Controls.Add(Me.lblFtpInfo)
        Me.Controls.Add(Me.txtSrvAddress)
        Me.Controls.Add(Me.lblSrvAddress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgLogin"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSrvAddress As System.Windows.Forms.Label
    Friend WithEvents txtSrvAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblFtpInfo As System.Windows.Forms.Label
    Friend WithEvents lblLogName As System.Windows.Forms.Label
    Friend WithEvents txtLogName As System.Windows.Forms.TextBox
    Friend WithEvents lblLogPassword As System.Windows.Forms.Label
    Friend WithEvents txtLogPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblVarning As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
