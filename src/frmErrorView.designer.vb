<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmErrorView
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents cmdOpenRef As System.Windows.Forms.Button
	Public WithEvents txtRef As System.Windows.Forms.TextBox
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents cmClose As System.Windows.Forms.Button
	Public WithEvents txtError As System.Windows.Forms.TextBox
	Public WithEvents lblStopReasonAtt As System.Windows.Forms.Label
	Public WithEvents lbl4 As System.Windows.Forms.Label
	Public WithEvents lblNumber As System.Windows.Forms.Label
	Public WithEvents lbl3 As System.Windows.Forms.Label
	Public WithEvents lblProcedure As System.Windows.Forms.Label
	Public WithEvents lbl2 As System.Windows.Forms.Label
	Public WithEvents lblClass As System.Windows.Forms.Label
	Public WithEvents lbl1 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErrorView))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdOpenRef = New System.Windows.Forms.Button
		Me.txtRef = New System.Windows.Forms.TextBox
		Me.txtError = New System.Windows.Forms.TextBox
		Me.lblStopReasonAtt = New System.Windows.Forms.Label
		Me.lbl4 = New System.Windows.Forms.Label
		Me.lblNumber = New System.Windows.Forms.Label
		Me.lbl3 = New System.Windows.Forms.Label
		Me.lblProcedure = New System.Windows.Forms.Label
		Me.lbl2 = New System.Windows.Forms.Label
		Me.lblClass = New System.Windows.Forms.Label
		Me.lbl1 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.cmClose = New System.Windows.Forms.Button
		Me.Picture1 = New System.Windows.Forms.PictureBox
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdOpenRef
		'
		Me.cmdOpenRef.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpenRef.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpenRef.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdOpenRef.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdOpenRef.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdOpenRef.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdOpenRef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdOpenRef.Image = My.Resources.Resources.arrowRight16
		Me.cmdOpenRef.Location = New System.Drawing.Point(604, 276)
		Me.cmdOpenRef.Name = "cmdOpenRef"
		Me.cmdOpenRef.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpenRef.Size = New System.Drawing.Size(29, 25)
		Me.cmdOpenRef.TabIndex = 13
		Me.cmdOpenRef.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdOpenRef, "Přejít do designeru na segment dle odkazu.")
		Me.cmdOpenRef.UseVisualStyleBackColor = False
		'
		'txtRef
		'
		Me.txtRef.AcceptsReturn = True
		Me.txtRef.BackColor = System.Drawing.SystemColors.Window
		Me.txtRef.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtRef.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.txtRef.Location = New System.Drawing.Point(88, 272)
		Me.txtRef.MaxLength = 0
		Me.txtRef.Multiline = True
		Me.txtRef.Name = "txtRef"
		Me.txtRef.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRef.Size = New System.Drawing.Size(509, 41)
		Me.txtRef.TabIndex = 11
		'
		'txtError
		'
		Me.txtError.AcceptsReturn = True
		Me.txtError.BackColor = System.Drawing.SystemColors.Info
		Me.txtError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtError.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtError.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.txtError.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.txtError.Location = New System.Drawing.Point(12, 28)
		Me.txtError.MaxLength = 0
		Me.txtError.Multiline = True
		Me.txtError.Name = "txtError"
		Me.txtError.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtError.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtError.Size = New System.Drawing.Size(621, 185)
		Me.txtError.TabIndex = 1
		'
		'lblStopReasonAtt
		'
		Me.lblStopReasonAtt.BackColor = System.Drawing.Color.Transparent
		Me.lblStopReasonAtt.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStopReasonAtt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblStopReasonAtt.ForeColor = System.Drawing.Color.Gray
		Me.lblStopReasonAtt.Location = New System.Drawing.Point(12, 316)
		Me.lblStopReasonAtt.Name = "lblStopReasonAtt"
		Me.lblStopReasonAtt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStopReasonAtt.Size = New System.Drawing.Size(621, 33)
		Me.lblStopReasonAtt.TabIndex = 12
		Me.lblStopReasonAtt.Text = resources.GetString("lblStopReasonAtt.Text")
		Me.lblStopReasonAtt.Visible = False
		'
		'lbl4
		'
		Me.lbl4.BackColor = System.Drawing.Color.White
		Me.lbl4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lbl4.Location = New System.Drawing.Point(12, 276)
		Me.lbl4.Name = "lbl4"
		Me.lbl4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl4.Size = New System.Drawing.Size(69, 13)
		Me.lbl4.TabIndex = 10
		Me.lbl4.Text = "segment"
		Me.lbl4.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblNumber
		'
		Me.lblNumber.BackColor = System.Drawing.Color.White
		Me.lblNumber.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNumber.ForeColor = System.Drawing.SystemColors.Highlight
		Me.lblNumber.Location = New System.Drawing.Point(88, 252)
		Me.lblNumber.Name = "lblNumber"
		Me.lblNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNumber.Size = New System.Drawing.Size(81, 13)
		Me.lblNumber.TabIndex = 7
		Me.lblNumber.Text = " "
		'
		'lbl3
		'
		Me.lbl3.BackColor = System.Drawing.Color.White
		Me.lbl3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lbl3.Location = New System.Drawing.Point(12, 252)
		Me.lbl3.Name = "lbl3"
		Me.lbl3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl3.Size = New System.Drawing.Size(69, 13)
		Me.lbl3.TabIndex = 6
		Me.lbl3.Text = "Číslo chyby"
		Me.lbl3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblProcedure
		'
		Me.lblProcedure.BackColor = System.Drawing.Color.White
		Me.lblProcedure.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblProcedure.ForeColor = System.Drawing.SystemColors.Highlight
		Me.lblProcedure.Location = New System.Drawing.Point(88, 236)
		Me.lblProcedure.Name = "lblProcedure"
		Me.lblProcedure.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblProcedure.Size = New System.Drawing.Size(229, 13)
		Me.lblProcedure.TabIndex = 5
		Me.lblProcedure.Text = " "
		'
		'lbl2
		'
		Me.lbl2.BackColor = System.Drawing.Color.White
		Me.lbl2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lbl2.Location = New System.Drawing.Point(12, 236)
		Me.lbl2.Name = "lbl2"
		Me.lbl2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl2.Size = New System.Drawing.Size(69, 13)
		Me.lbl2.TabIndex = 4
		Me.lbl2.Text = "Procedura"
		Me.lbl2.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblClass
		'
		Me.lblClass.BackColor = System.Drawing.Color.White
		Me.lblClass.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblClass.ForeColor = System.Drawing.SystemColors.Highlight
		Me.lblClass.Location = New System.Drawing.Point(88, 220)
		Me.lblClass.Name = "lblClass"
		Me.lblClass.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblClass.Size = New System.Drawing.Size(229, 13)
		Me.lblClass.TabIndex = 3
		Me.lblClass.Text = " "
		'
		'lbl1
		'
		Me.lbl1.BackColor = System.Drawing.Color.White
		Me.lbl1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lbl1.Location = New System.Drawing.Point(12, 220)
		Me.lbl1.Name = "lbl1"
		Me.lbl1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl1.Size = New System.Drawing.Size(69, 13)
		Me.lbl1.TabIndex = 2
		Me.lbl1.Text = "Zdrojová třída"
		Me.lbl1.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.Color.White
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(9, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(52, 17)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Chyba:"
		'
		'cmClose
		'
		Me.cmClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmClose.Location = New System.Drawing.Point(549, 236)
		Me.cmClose.Name = "cmClose"
		Me.cmClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmClose.Size = New System.Drawing.Size(84, 29)
		Me.cmClose.TabIndex = 8
		Me.cmClose.Text = "Zavřít"
		Me.cmClose.UseVisualStyleBackColor = False
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.Color.White
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picture1.Image = My.Resources.Resources.quavarel_warning
		Me.Picture1.Location = New System.Drawing.Point(312, 219)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(47, 53)
		Me.Picture1.TabIndex = 9
		Me.Picture1.TabStop = False
		'
		'frmErrorView
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.CancelButton = Me.cmClose
		Me.ClientSize = New System.Drawing.Size(643, 364)
		Me.Controls.Add(Me.cmdOpenRef)
		Me.Controls.Add(Me.txtRef)
		Me.Controls.Add(Me.Picture1)
		Me.Controls.Add(Me.cmClose)
		Me.Controls.Add(Me.txtError)
		Me.Controls.Add(Me.lblStopReasonAtt)
		Me.Controls.Add(Me.lbl4)
		Me.Controls.Add(Me.lblNumber)
		Me.Controls.Add(Me.lbl3)
		Me.Controls.Add(Me.lblProcedure)
		Me.Controls.Add(Me.lbl2)
		Me.Controls.Add(Me.lblClass)
		Me.Controls.Add(Me.lbl1)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmErrorView"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "flexiNet - hlášení chyby"
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
