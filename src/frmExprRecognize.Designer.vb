<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmExprRecognize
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
	Public WithEvents cmdSyntetise As System.Windows.Forms.Button
	Public WithEvents cmdAnalyse As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents chkOneEqualAssignPossible As System.Windows.Forms.CheckBox
	Public WithEvents txtOutput As System.Windows.Forms.TextBox
	Public WithEvents txtInput As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExprRecognize))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.chkOneEqualAssignPossible = New System.Windows.Forms.CheckBox
		Me.txtOutput = New System.Windows.Forms.TextBox
		Me.txtInput = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.cmdSyntetise = New System.Windows.Forms.Button
		Me.cmdAnalyse = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.chkOneEqualAssignPossible.BackColor = System.Drawing.SystemColors.Window
		Me.chkOneEqualAssignPossible.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOneEqualAssignPossible.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkOneEqualAssignPossible.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.chkOneEqualAssignPossible.Location = New System.Drawing.Point(536, 60)
		Me.chkOneEqualAssignPossible.Name = "chkOneEqualAssignPossible"
		Me.chkOneEqualAssignPossible.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOneEqualAssignPossible.Size = New System.Drawing.Size(173, 17)
		Me.chkOneEqualAssignPossible.TabIndex = 3
		Me.chkOneEqualAssignPossible.Text = "jedno '=' brát jako přiřazovací"
		Me.chkOneEqualAssignPossible.UseVisualStyleBackColor = False
		Me.txtOutput.AcceptsReturn = True
		Me.txtOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtOutput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtOutput.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtOutput.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtOutput.Location = New System.Drawing.Point(4, 252)
		Me.txtOutput.MaxLength = 0
		Me.txtOutput.Multiline = True
		Me.txtOutput.Name = "txtOutput"
		Me.txtOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtOutput.Size = New System.Drawing.Size(705, 133)
		Me.txtOutput.TabIndex = 2
		Me.txtInput.AcceptsReturn = True
		Me.txtInput.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtInput.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtInput.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtInput.Location = New System.Drawing.Point(4, 92)
		Me.txtInput.MaxLength = 0
		Me.txtInput.Multiline = True
		Me.txtInput.Name = "txtInput"
		Me.txtInput.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtInput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtInput.Size = New System.Drawing.Size(705, 117)
		Me.txtInput.TabIndex = 1
		Me.Label3.BackColor = System.Drawing.Color.White
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(4, 9)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(701, 60)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = resources.GetString("Label3.Text")
		Me.Label2.BackColor = System.Drawing.Color.White
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(4, 236)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(105, 13)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "Rozložený výraz (~):"
		Me.Label1.BackColor = System.Drawing.Color.White
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(4, 76)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(77, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Běžný výraz:"
		Me.cmdSyntetise.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdSyntetise.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSyntetise.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdSyntetise.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdSyntetise.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdSyntetise.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdSyntetise.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdSyntetise.Image = My.Resources.Resources.arrowUp16
		Me.cmdSyntetise.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.cmdSyntetise.Location = New System.Drawing.Point(608, 215)
		Me.cmdSyntetise.Name = "cmdSyntetise"
		Me.cmdSyntetise.Size = New System.Drawing.Size(85, 25)
		Me.cmdSyntetise.TabIndex = 8
		Me.cmdSyntetise.Text = "Složit  "
		Me.cmdSyntetise.UseVisualStyleBackColor = False
		Me.cmdAnalyse.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdAnalyse.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAnalyse.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdAnalyse.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdAnalyse.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdAnalyse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdAnalyse.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdAnalyse.Image = My.Resources.Resources.arrowDown16
		Me.cmdAnalyse.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cmdAnalyse.Location = New System.Drawing.Point(516, 215)
		Me.cmdAnalyse.Name = "cmdAnalyse"
		Me.cmdAnalyse.Size = New System.Drawing.Size(85, 25)
		Me.cmdAnalyse.TabIndex = 7
		Me.cmdAnalyse.Text = "    Rozložit"
		Me.cmdAnalyse.UseVisualStyleBackColor = False
		Me.cmdClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdClose.Location = New System.Drawing.Point(588, 396)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(105, 25)
		Me.cmdClose.TabIndex = 5
		Me.cmdClose.Text = "Zavřít"
		Me.cmdClose.UseVisualStyleBackColor = False
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.ClientSize = New System.Drawing.Size(731, 436)
		Me.Controls.Add(Me.cmdSyntetise)
		Me.Controls.Add(Me.cmdAnalyse)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.chkOneEqualAssignPossible)
		Me.Controls.Add(Me.txtOutput)
		Me.Controls.Add(Me.txtInput)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmExprRecognize"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Rozpoznávač výrazů"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
