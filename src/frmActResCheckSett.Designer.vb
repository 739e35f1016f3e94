<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActResCheckSett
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
	Public WithEvents cmdRemove As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdMoveDown As System.Windows.Forms.Button
	Public WithEvents cmdMoveUp As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents txtTitle As System.Windows.Forms.TextBox
	Public WithEvents txtXPath As System.Windows.Forms.TextBox
	Public WithEvents optErrorText As System.Windows.Forms.RadioButton
	Public WithEvents optInfoText As System.Windows.Forms.RadioButton
	Public WithEvents optErrorCount As System.Windows.Forms.RadioButton
	Public WithEvents optInfoCount As System.Windows.Forms.RadioButton
	Public WithEvents frmUseLike As System.Windows.Forms.GroupBox
	Public WithEvents lstQueryIndex As System.Windows.Forms.ListBox
	Public WithEvents lblTitle As System.Windows.Forms.Label
	Public WithEvents lblXPath As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActResCheckSett))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdRemove = New System.Windows.Forms.Button()
		Me.cmdAdd = New System.Windows.Forms.Button()
		Me.cmdMoveDown = New System.Windows.Forms.Button()
		Me.cmdMoveUp = New System.Windows.Forms.Button()
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.txtTitle = New System.Windows.Forms.TextBox()
		Me.txtXPath = New System.Windows.Forms.TextBox()
		Me.frmUseLike = New System.Windows.Forms.GroupBox()
		Me.optErrorText = New System.Windows.Forms.RadioButton()
		Me.optInfoText = New System.Windows.Forms.RadioButton()
		Me.optErrorCount = New System.Windows.Forms.RadioButton()
		Me.optInfoCount = New System.Windows.Forms.RadioButton()
		Me.lstQueryIndex = New System.Windows.Forms.ListBox()
		Me.lblTitle = New System.Windows.Forms.Label()
		Me.lblXPath = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.frmUseLike.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdRemove
		'
		Me.cmdRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRemove.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdRemove.Location = New System.Drawing.Point(267, 144)
		Me.cmdRemove.Name = "cmdRemove"
		Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRemove.Size = New System.Drawing.Size(78, 25)
		Me.cmdRemove.TabIndex = 15
		Me.cmdRemove.Text = "Odstranit"
		Me.cmdRemove.UseVisualStyleBackColor = False
		'
		'cmdAdd
		'
		Me.cmdAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAdd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdAdd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdAdd.Location = New System.Drawing.Point(180, 144)
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdd.Size = New System.Drawing.Size(81, 25)
		Me.cmdAdd.TabIndex = 14
		Me.cmdAdd.Text = "Přidat"
		Me.cmdAdd.UseVisualStyleBackColor = False
		'
		'cmdMoveDown
		'
		Me.cmdMoveDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdMoveDown.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMoveDown.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdMoveDown.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdMoveDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdMoveDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdMoveDown.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdMoveDown.Image = CType(resources.GetObject("cmdMoveDown.Image"), System.Drawing.Image)
		Me.cmdMoveDown.Location = New System.Drawing.Point(15, 117)
		Me.cmdMoveDown.Name = "cmdMoveDown"
		Me.cmdMoveDown.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMoveDown.Size = New System.Drawing.Size(21, 21)
		Me.cmdMoveDown.TabIndex = 13
		Me.cmdMoveDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdMoveDown.UseVisualStyleBackColor = False
		'
		'cmdMoveUp
		'
		Me.cmdMoveUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdMoveUp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMoveUp.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdMoveUp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdMoveUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdMoveUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdMoveUp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdMoveUp.Image = CType(resources.GetObject("cmdMoveUp.Image"), System.Drawing.Image)
		Me.cmdMoveUp.Location = New System.Drawing.Point(15, 36)
		Me.cmdMoveUp.Name = "cmdMoveUp"
		Me.cmdMoveUp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMoveUp.Size = New System.Drawing.Size(21, 21)
		Me.cmdMoveUp.TabIndex = 12
		Me.cmdMoveUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdMoveUp.UseVisualStyleBackColor = False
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
		Me.cmdClose.Location = New System.Drawing.Point(254, 386)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(93, 25)
		Me.cmdClose.TabIndex = 11
		Me.cmdClose.Text = "Z&avřít"
		Me.cmdClose.UseVisualStyleBackColor = False
		'
		'txtTitle
		'
		Me.txtTitle.AcceptsReturn = True
		Me.txtTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtTitle.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.txtTitle.Location = New System.Drawing.Point(14, 299)
		Me.txtTitle.MaxLength = 0
		Me.txtTitle.Multiline = True
		Me.txtTitle.Name = "txtTitle"
		Me.txtTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTitle.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtTitle.Size = New System.Drawing.Size(349, 73)
		Me.txtTitle.TabIndex = 10
		'
		'txtXPath
		'
		Me.txtXPath.AcceptsReturn = True
		Me.txtXPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.txtXPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtXPath.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtXPath.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.txtXPath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.txtXPath.Location = New System.Drawing.Point(14, 199)
		Me.txtXPath.MaxLength = 0
		Me.txtXPath.Multiline = True
		Me.txtXPath.Name = "txtXPath"
		Me.txtXPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtXPath.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtXPath.Size = New System.Drawing.Size(349, 63)
		Me.txtXPath.TabIndex = 8
		'
		'frmUseLike
		'
		Me.frmUseLike.BackColor = System.Drawing.Color.White
		Me.frmUseLike.Controls.Add(Me.optErrorText)
		Me.frmUseLike.Controls.Add(Me.optInfoText)
		Me.frmUseLike.Controls.Add(Me.optErrorCount)
		Me.frmUseLike.Controls.Add(Me.optInfoCount)
		Me.frmUseLike.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.frmUseLike.Location = New System.Drawing.Point(91, 30)
		Me.frmUseLike.Name = "frmUseLike"
		Me.frmUseLike.Padding = New System.Windows.Forms.Padding(0)
		Me.frmUseLike.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmUseLike.Size = New System.Drawing.Size(254, 108)
		Me.frmUseLike.TabIndex = 2
		Me.frmUseLike.TabStop = False
		Me.frmUseLike.Text = "použít  jako: "
		'
		'optErrorText
		'
		Me.optErrorText.BackColor = System.Drawing.SystemColors.Window
		Me.optErrorText.Cursor = System.Windows.Forms.Cursors.Default
		Me.optErrorText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.optErrorText.Location = New System.Drawing.Point(17, 76)
		Me.optErrorText.Name = "optErrorText"
		Me.optErrorText.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optErrorText.Size = New System.Drawing.Size(200, 21)
		Me.optErrorText.TabIndex = 6
		Me.optErrorText.TabStop = True
		Me.optErrorText.Text = "zdroj textu c&hyby (ukončí proces)"
		Me.optErrorText.UseVisualStyleBackColor = False
		'
		'optInfoText
		'
		Me.optInfoText.BackColor = System.Drawing.SystemColors.Window
		Me.optInfoText.Cursor = System.Windows.Forms.Cursors.Default
		Me.optInfoText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.optInfoText.Location = New System.Drawing.Point(17, 56)
		Me.optInfoText.Name = "optInfoText"
		Me.optInfoText.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optInfoText.Size = New System.Drawing.Size(200, 21)
		Me.optInfoText.TabIndex = 5
		Me.optInfoText.TabStop = True
		Me.optInfoText.Text = "&zdroj textu pro informaci"
		Me.optInfoText.UseVisualStyleBackColor = False
		'
		'optErrorCount
		'
		Me.optErrorCount.BackColor = System.Drawing.SystemColors.Window
		Me.optErrorCount.Cursor = System.Windows.Forms.Cursors.Default
		Me.optErrorCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.optErrorCount.Location = New System.Drawing.Point(17, 36)
		Me.optErrorCount.Name = "optErrorCount"
		Me.optErrorCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optErrorCount.Size = New System.Drawing.Size(200, 21)
		Me.optErrorCount.TabIndex = 4
		Me.optErrorCount.TabStop = True
		Me.optErrorCount.Text = "počet &chyb (chyba ukončí proces)"
		Me.optErrorCount.UseVisualStyleBackColor = False
		'
		'optInfoCount
		'
		Me.optInfoCount.BackColor = System.Drawing.SystemColors.Window
		Me.optInfoCount.Cursor = System.Windows.Forms.Cursors.Default
		Me.optInfoCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.optInfoCount.Location = New System.Drawing.Point(17, 16)
		Me.optInfoCount.Name = "optInfoCount"
		Me.optInfoCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optInfoCount.Size = New System.Drawing.Size(200, 21)
		Me.optInfoCount.TabIndex = 3
		Me.optInfoCount.TabStop = True
		Me.optInfoCount.Text = "&informativní počet položek"
		Me.optInfoCount.UseVisualStyleBackColor = False
		'
		'lstQueryIndex
		'
		Me.lstQueryIndex.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.lstQueryIndex.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstQueryIndex.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstQueryIndex.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lstQueryIndex.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lstQueryIndex.ItemHeight = 20
		Me.lstQueryIndex.Location = New System.Drawing.Point(42, 36)
		Me.lstQueryIndex.Name = "lstQueryIndex"
		Me.lstQueryIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstQueryIndex.Size = New System.Drawing.Size(43, 102)
		Me.lstQueryIndex.TabIndex = 1
		'
		'lblTitle
		'
		Me.lblTitle.BackColor = System.Drawing.Color.White
		Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblTitle.Location = New System.Drawing.Point(14, 283)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTitle.Size = New System.Drawing.Size(257, 17)
		Me.lblTitle.TabIndex = 9
		Me.lblTitle.Text = "Doprovodný t&ext vkládaný před výsledek dotazu:"
		'
		'lblXPath
		'
		Me.lblXPath.BackColor = System.Drawing.Color.White
		Me.lblXPath.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblXPath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblXPath.Location = New System.Drawing.Point(14, 183)
		Me.lblXPath.Name = "lblXPath"
		Me.lblXPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblXPath.Size = New System.Drawing.Size(121, 17)
		Me.lblXPath.TabIndex = 7
		Me.lblXPath.Text = "Výraz dotazu (&XPath):"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.White
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(12, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(121, 17)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "XPath &dotaz"
		'
		'frmActResCheckSett
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(375, 425)
		Me.Controls.Add(Me.cmdRemove)
		Me.Controls.Add(Me.cmdAdd)
		Me.Controls.Add(Me.cmdMoveDown)
		Me.Controls.Add(Me.cmdMoveUp)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.txtTitle)
		Me.Controls.Add(Me.txtXPath)
		Me.Controls.Add(Me.frmUseLike)
		Me.Controls.Add(Me.lstQueryIndex)
		Me.Controls.Add(Me.lblTitle)
		Me.Controls.Add(Me.lblXPath)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmActResCheckSett"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Kontrola obsahu odpovědi serveru"
		Me.frmUseLike.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
