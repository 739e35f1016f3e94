<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuery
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
	Public WithEvents cmdMoveDown As System.Windows.Forms.Button
	Public WithEvents cmdSqlSelectMaker As System.Windows.Forms.Button
	Public WithEvents cmbInsertVar As System.Windows.Forms.ComboBox
	Public WithEvents txtNote As System.Windows.Forms.TextBox
	Public WithEvents txtQueryName As System.Windows.Forms.TextBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents txtQuery As System.Windows.Forms.TextBox
	Public WithEvents lblInsertVar As System.Windows.Forms.Label
	Public WithEvents lblNote As System.Windows.Forms.Label
	Public WithEvents lblQueryName As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQuery))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtQueryName = New System.Windows.Forms.TextBox()
        Me.cmdMoveDown = New System.Windows.Forms.Button()
        Me.cmdSqlSelectMaker = New System.Windows.Forms.Button()
        Me.cmbInsertVar = New System.Windows.Forms.ComboBox()
        Me.txtNote = New System.Windows.Forms.TextBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.txtQuery = New System.Windows.Forms.TextBox()
        Me.lblInsertVar = New System.Windows.Forms.Label()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.lblQueryName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtQueryName
        '
        Me.txtQueryName.AcceptsReturn = True
        Me.txtQueryName.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtQueryName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtQueryName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtQueryName.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtQueryName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtQueryName.Location = New System.Drawing.Point(100, 7)
        Me.txtQueryName.MaxLength = 0
        Me.txtQueryName.Name = "txtQueryName"
        Me.txtQueryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtQueryName.Size = New System.Drawing.Size(207, 24)
        Me.txtQueryName.TabIndex = 1
        Me.txtQueryName.Text = "Text1"
        Me.ToolTip1.SetToolTip(Me.txtQueryName, "Název ve formátu QName identifikující výsledek dotazu, pokud jich je použito víc" &
        "e.")
        '
        'cmdMoveDown
        '
        Me.cmdMoveDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdMoveDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveDown.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdMoveDown.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdMoveDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdMoveDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdMoveDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveDown.Image = My.Resources.Resources.arrowDown16
        Me.cmdMoveDown.Location = New System.Drawing.Point(495, 6)
        Me.cmdMoveDown.Name = "cmdMoveDown"
        Me.cmdMoveDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveDown.Size = New System.Drawing.Size(28, 25)
        Me.cmdMoveDown.TabIndex = 10
        Me.cmdMoveDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdMoveDown.UseVisualStyleBackColor = False
        '
        'cmdSqlSelectMaker
        '
        Me.cmdSqlSelectMaker.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdSqlSelectMaker.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSqlSelectMaker.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdSqlSelectMaker.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdSqlSelectMaker.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdSqlSelectMaker.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSqlSelectMaker.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdSqlSelectMaker.Location = New System.Drawing.Point(537, 6)
        Me.cmdSqlSelectMaker.Name = "cmdSqlSelectMaker"
        Me.cmdSqlSelectMaker.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSqlSelectMaker.Size = New System.Drawing.Size(177, 25)
        Me.cmdSqlSelectMaker.TabIndex = 9
        Me.cmdSqlSelectMaker.Text = "Stručný tvůrce SQL dotazů..."
        Me.cmdSqlSelectMaker.UseVisualStyleBackColor = False
        '
        'cmbInsertVar
        '
        Me.cmbInsertVar.BackColor = System.Drawing.SystemColors.Window
        Me.cmbInsertVar.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbInsertVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInsertVar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbInsertVar.Items.AddRange(New Object() {"##pdkList##", "##userId##", "-----------------", "##varName##"})
        Me.cmbInsertVar.Location = New System.Drawing.Point(352, 8)
        Me.cmbInsertVar.Name = "cmbInsertVar"
        Me.cmbInsertVar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbInsertVar.Size = New System.Drawing.Size(141, 21)
        Me.cmbInsertVar.TabIndex = 7
        '
        'txtNote
        '
        Me.txtNote.AcceptsReturn = True
        Me.txtNote.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtNote.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNote.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNote.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNote.Location = New System.Drawing.Point(0, 551)
        Me.txtNote.MaxLength = 0
        Me.txtNote.Multiline = True
        Me.txtNote.Name = "txtNote"
        Me.txtNote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNote.Size = New System.Drawing.Size(809, 84)
        Me.txtNote.TabIndex = 5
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
        Me.cmdClose.Location = New System.Drawing.Point(720, 6)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(85, 25)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Zavřít"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'txtQuery
        '
        Me.txtQuery.AcceptsReturn = True
        Me.txtQuery.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtQuery.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtQuery.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtQuery.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQuery.Location = New System.Drawing.Point(0, 44)
        Me.txtQuery.MaxLength = 0
        Me.txtQuery.Multiline = True
        Me.txtQuery.Name = "txtQuery"
        Me.txtQuery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtQuery.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtQuery.Size = New System.Drawing.Size(809, 497)
        Me.txtQuery.TabIndex = 3
        '
        'lblInsertVar
        '
        Me.lblInsertVar.BackColor = System.Drawing.SystemColors.Window
        Me.lblInsertVar.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInsertVar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblInsertVar.Location = New System.Drawing.Point(313, 14)
        Me.lblInsertVar.Name = "lblInsertVar"
        Me.lblInsertVar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInsertVar.Size = New System.Drawing.Size(33, 17)
        Me.lblInsertVar.TabIndex = 8
        Me.lblInsertVar.Text = "Vložit:"
        '
        'lblNote
        '
        Me.lblNote.BackColor = System.Drawing.Color.White
        Me.lblNote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNote.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblNote.Location = New System.Drawing.Point(8, 540)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNote.Size = New System.Drawing.Size(45, 13)
        Me.lblNote.TabIndex = 6
        Me.lblNote.Text = "Poznámky"
        '
        'lblQueryName
        '
        Me.lblQueryName.BackColor = System.Drawing.Color.Transparent
        Me.lblQueryName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblQueryName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblQueryName.Location = New System.Drawing.Point(4, 8)
        Me.lblQueryName.Name = "lblQueryName"
        Me.lblQueryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblQueryName.Size = New System.Drawing.Size(100, 21)
        Me.lblQueryName.TabIndex = 0
        Me.lblQueryName.Text = "ID &název dotazu:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(77, 17)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Použitý &dotaz:"
        '
        'frmQuery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(810, 650)
        Me.Controls.Add(Me.cmdMoveDown)
        Me.Controls.Add(Me.cmdSqlSelectMaker)
        Me.Controls.Add(Me.cmbInsertVar)
        Me.Controls.Add(Me.txtNote)
        Me.Controls.Add(Me.txtQueryName)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.txtQuery)
        Me.Controls.Add(Me.lblInsertVar)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.lblQueryName)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmQuery"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Úprava dotazu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
