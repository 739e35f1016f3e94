<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDocAndRoles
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
	Public WithEvents cmdStructure As System.Windows.Forms.Button
	Public WithEvents cmdView As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdViewForm As System.Windows.Forms.Button
	Public WithEvents lstDocInRole As System.Windows.Forms.ListBox
	Public WithEvents lstRoles As System.Windows.Forms.ListBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDocAndRoles))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdView = New System.Windows.Forms.Button()
        Me.cmdStructure = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdViewForm = New System.Windows.Forms.Button()
        Me.lstDocInRole = New System.Windows.Forms.ListBox()
        Me.lstRoles = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pctReplic = New System.Windows.Forms.PictureBox()
        CType(Me.pctReplic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdView
        '
        Me.cmdView.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdView.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdView.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdView.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdView.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdView.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdView.Location = New System.Drawing.Point(704, 455)
        Me.cmdView.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdView.Name = "cmdView"
        Me.cmdView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdView.Size = New System.Drawing.Size(108, 34)
        Me.cmdView.TabIndex = 6
        Me.cmdView.Text = "Popis dok..."
        Me.ToolTip1.SetToolTip(Me.cmdView, "Zobrazí popis struktury dokumentu.")
        Me.cmdView.UseVisualStyleBackColor = False
        '
        'cmdStructure
        '
        Me.cmdStructure.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdStructure.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStructure.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdStructure.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdStructure.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdStructure.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdStructure.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdStructure.Location = New System.Drawing.Point(704, 494)
        Me.cmdStructure.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdStructure.Name = "cmdStructure"
        Me.cmdStructure.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStructure.Size = New System.Drawing.Size(108, 34)
        Me.cmdStructure.TabIndex = 7
        Me.cmdStructure.Text = "Strukturu..."
        Me.cmdStructure.UseVisualStyleBackColor = False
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
        Me.cmdClose.Location = New System.Drawing.Point(704, 567)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(108, 34)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Text = "Zavřít"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdViewForm
        '
        Me.cmdViewForm.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdViewForm.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdViewForm.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdViewForm.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdViewForm.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdViewForm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdViewForm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdViewForm.Location = New System.Drawing.Point(704, 385)
        Me.cmdViewForm.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdViewForm.Name = "cmdViewForm"
        Me.cmdViewForm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdViewForm.Size = New System.Drawing.Size(108, 34)
        Me.cmdViewForm.TabIndex = 2
        Me.cmdViewForm.Text = "Formulář..."
        Me.cmdViewForm.UseVisualStyleBackColor = False
        Me.cmdViewForm.Visible = False
        '
        'lstDocInRole
        '
        Me.lstDocInRole.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lstDocInRole.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstDocInRole.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstDocInRole.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDocInRole.ItemHeight = 16
        Me.lstDocInRole.Location = New System.Drawing.Point(187, 39)
        Me.lstDocInRole.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lstDocInRole.Name = "lstDocInRole"
        Me.lstDocInRole.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstDocInRole.Size = New System.Drawing.Size(491, 562)
        Me.lstDocInRole.Sorted = True
        Me.lstDocInRole.TabIndex = 1
        '
        'lstRoles
        '
        Me.lstRoles.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lstRoles.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstRoles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstRoles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstRoles.ItemHeight = 16
        Me.lstRoles.Location = New System.Drawing.Point(11, 39)
        Me.lstRoles.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lstRoles.Name = "lstRoles"
        Me.lstRoles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstRoles.Size = New System.Drawing.Size(161, 418)
        Me.lstRoles.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(187, 15)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(257, 21)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Dokumenty zařazené ve vybrané roli:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(161, 21)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Existující role:"
        '
        'pctReplic
        '
        Me.pctReplic.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pctReplic.Image = My.Resources.Resources.replication_quavarel_64
        Me.pctReplic.Location = New System.Drawing.Point(704, 39)
        Me.pctReplic.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pctReplic.Name = "pctReplic"
        Me.pctReplic.Size = New System.Drawing.Size(108, 80)
        Me.pctReplic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctReplic.TabIndex = 8
        Me.pctReplic.TabStop = False
        '
        'frmDocAndRoles
        '
        Me.AcceptButton = Me.cmdViewForm
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(831, 617)
        Me.Controls.Add(Me.pctReplic)
        Me.Controls.Add(Me.cmdStructure)
        Me.Controls.Add(Me.cmdView)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdViewForm)
        Me.Controls.Add(Me.lstDocInRole)
        Me.Controls.Add(Me.lstRoles)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDocAndRoles"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Přehled rolí a zařazených dokumentů"
        CType(Me.pctReplic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pctReplic As System.Windows.Forms.PictureBox
#End Region 
End Class
