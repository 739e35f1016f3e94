<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmToolTaskNm
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			Static fTerminateCalled As Boolean
			If Not fTerminateCalled Then
				Form_Terminate_Renamed()
				fTerminateCalled = True
			End If
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtSubFolder As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtLabel As System.Windows.Forms.TextBox
    Public WithEvents lblSubFolder As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents lblSrvDescr As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmToolTaskNm))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtSubFolder = New System.Windows.Forms.TextBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.txtLabel = New System.Windows.Forms.TextBox
		Me.lblSubFolder = New System.Windows.Forms.Label
		Me.lblLabel = New System.Windows.Forms.Label
		Me.lblSrvDescr = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer))
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(566, 214)
		Me.Controls.Add(txtSubFolder)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(txtLabel)
		Me.Controls.Add(lblSubFolder)
		Me.Controls.Add(lblLabel)
		Me.Controls.Add(lblSrvDescr)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmTaskName"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text = "Jméno a podsložka úlohy"
		Me.txtSubFolder.AcceptsReturn = True
		Me.txtSubFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer))
		Me.txtSubFolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtSubFolder.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSubFolder.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSubFolder.Location = New System.Drawing.Point(180, 105)
		Me.txtSubFolder.MaxLength = 0
		Me.txtSubFolder.Name = "txtSubFolder"
		Me.txtSubFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSubFolder.Size = New System.Drawing.Size(263, 20)
		Me.txtSubFolder.TabIndex = 4
		Me.txtSubFolder.Text = " "
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(180, 155)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(105, 25)
		Me.cmdOK.TabIndex = 5
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(288, 155)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(105, 25)
		Me.cmdCancel.TabIndex = 6
		Me.cmdCancel.Text = "Storno"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.txtLabel.AcceptsReturn = True
		Me.txtLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(233, Byte), Integer))
		Me.txtLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtLabel.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLabel.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLabel.Location = New System.Drawing.Point(180, 77)
		Me.txtLabel.MaxLength = 0
		Me.txtLabel.Name = "txtLabel"
		Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLabel.Size = New System.Drawing.Size(307, 20)
		Me.txtLabel.TabIndex = 2
		Me.txtLabel.Text = " "
		Me.lblSubFolder.BackColor = System.Drawing.Color.Transparent
		Me.lblSubFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSubFolder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSubFolder.Location = New System.Drawing.Point(31, 107)
		Me.lblSubFolder.Name = "lblSubFolder"
		Me.lblSubFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSubFolder.Size = New System.Drawing.Size(143, 17)
		Me.lblSubFolder.TabIndex = 3
		Me.lblSubFolder.Text = "Pracovní podsložka: "
		Me.lblSubFolder.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblLabel.BackColor = System.Drawing.Color.Transparent
		Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLabel.Location = New System.Drawing.Point(31, 79)
		Me.lblLabel.Name = "lblLabel"
		Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabel.Size = New System.Drawing.Size(143, 17)
		Me.lblLabel.TabIndex = 1
		Me.lblLabel.Text = "Název úlohy: "
		Me.lblLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblSrvDescr.BackColor = System.Drawing.Color.Transparent
		Me.lblSrvDescr.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSrvDescr.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblSrvDescr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblSrvDescr.Location = New System.Drawing.Point(28, 12)
		Me.lblSrvDescr.Name = "lblSrvDescr"
		Me.lblSrvDescr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSrvDescr.Size = New System.Drawing.Size(508, 49)
		Me.lblSrvDescr.TabIndex = 0
		Me.lblSrvDescr.Text = "Zadejte / upravte zobrazované jméno úlohy a podsložku ve složce nástroje, kam se " & _
			"bude ukládat obsah formuláře a také případný protokol a další soubory spojené s " & _
			"typem nástroje:"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
