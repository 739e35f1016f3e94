<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCmpAnalyse
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    Public WithEvents cmdActualize As System.Windows.Forms.Button
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdOpenRef As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmbDocList As System.Windows.Forms.ComboBox
    Public WithEvents chkIncludeServices As System.Windows.Forms.CheckBox
    Public WithEvents cmbAnalyseList As System.Windows.Forms.ComboBox
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblAnalyseList As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCmpAnalyse))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOpenRef = New System.Windows.Forms.Button()
        Me.chkFatalOnly = New System.Windows.Forms.CheckBox()
        Me.cmdActualize = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmbDocList = New System.Windows.Forms.ComboBox()
        Me.chkIncludeServices = New System.Windows.Forms.CheckBox()
        Me.cmbAnalyseList = New System.Windows.Forms.ComboBox()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblAnalyseList = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdOpenRef
        '
        Me.cmdOpenRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdOpenRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpenRef.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdOpenRef.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdOpenRef.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdOpenRef.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOpenRef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOpenRef.Image = My.Resources.Resources.arrowRight16
        Me.cmdOpenRef.Location = New System.Drawing.Point(770, 4)
        Me.cmdOpenRef.Name = "cmdOpenRef"
        Me.cmdOpenRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpenRef.Size = New System.Drawing.Size(29, 25)
        Me.cmdOpenRef.TabIndex = 7
        Me.cmdOpenRef.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdOpenRef, "Přejít do designeru na segment dle odkazu.")
        Me.cmdOpenRef.UseVisualStyleBackColor = False
        '
        'chkFatalOnly
        '
        Me.chkFatalOnly.BackColor = System.Drawing.SystemColors.Window
        Me.chkFatalOnly.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFatalOnly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkFatalOnly.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkFatalOnly.Location = New System.Drawing.Point(916, 3)
        Me.chkFatalOnly.Name = "chkFatalOnly"
        Me.chkFatalOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFatalOnly.Size = New System.Drawing.Size(116, 25)
        Me.chkFatalOnly.TabIndex = 9
        Me.chkFatalOnly.Text = "jen fatální chyby"
        Me.ToolTip1.SetToolTip(Me.chkFatalOnly, "Zatržení má význam při kumulování chyb, které by jinak zastavily proces kompletace" &
        ".")
        Me.chkFatalOnly.UseVisualStyleBackColor = False
        '
        'cmdActualize
        '
        Me.cmdActualize.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdActualize.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdActualize.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdActualize.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdActualize.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdActualize.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdActualize.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdActualize.Location = New System.Drawing.Point(646, 4)
        Me.cmdActualize.Name = "cmdActualize"
        Me.cmdActualize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdActualize.Size = New System.Drawing.Size(121, 25)
        Me.cmdActualize.TabIndex = 8
        Me.cmdActualize.Text = "Aktualizovat"
        Me.cmdActualize.UseVisualStyleBackColor = False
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
        Me.cmdClose.Location = New System.Drawing.Point(822, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(77, 25)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Zavřít"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmbDocList
        '
        Me.cmbDocList.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.cmbDocList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDocList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDocList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmbDocList.Location = New System.Drawing.Point(304, 6)
        Me.cmbDocList.Name = "cmbDocList"
        Me.cmbDocList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDocList.Size = New System.Drawing.Size(209, 21)
        Me.cmbDocList.Sorted = True
        Me.cmbDocList.TabIndex = 4
        '
        'chkIncludeServices
        '
        Me.chkIncludeServices.BackColor = System.Drawing.SystemColors.Window
        Me.chkIncludeServices.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIncludeServices.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkIncludeServices.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkIncludeServices.Location = New System.Drawing.Point(524, 4)
        Me.chkIncludeServices.Name = "chkIncludeServices"
        Me.chkIncludeServices.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIncludeServices.Size = New System.Drawing.Size(116, 25)
        Me.chkIncludeServices.TabIndex = 3
        Me.chkIncludeServices.Text = "Zahrnout služby"
        Me.chkIncludeServices.UseVisualStyleBackColor = False
        '
        'cmbAnalyseList
        '
        Me.cmbAnalyseList.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.cmbAnalyseList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAnalyseList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnalyseList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmbAnalyseList.Location = New System.Drawing.Point(51, 6)
        Me.cmbAnalyseList.Name = "cmbAnalyseList"
        Me.cmbAnalyseList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAnalyseList.Size = New System.Drawing.Size(223, 21)
        Me.cmbAnalyseList.TabIndex = 2
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtResult.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtResult.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtResult.Location = New System.Drawing.Point(4, 32)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtResult.Size = New System.Drawing.Size(1161, 649)
        Me.txtResult.TabIndex = 0
        Me.txtResult.Text = "Pokusný text pro ověření barvičky. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtResult.WordWrap = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(280, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(25, 17)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Pro:"
        '
        'lblAnalyseList
        '
        Me.lblAnalyseList.BackColor = System.Drawing.Color.White
        Me.lblAnalyseList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAnalyseList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblAnalyseList.Location = New System.Drawing.Point(8, 8)
        Me.lblAnalyseList.Name = "lblAnalyseList"
        Me.lblAnalyseList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAnalyseList.Size = New System.Drawing.Size(49, 17)
        Me.lblAnalyseList.TabIndex = 1
        Me.lblAnalyseList.Text = "Sestav: "
        '
        'frmCmpAnalyse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(1170, 690)
        Me.Controls.Add(Me.chkFatalOnly)
        Me.Controls.Add(Me.cmdActualize)
        Me.Controls.Add(Me.cmdOpenRef)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmbDocList)
        Me.Controls.Add(Me.chkIncludeServices)
        Me.Controls.Add(Me.cmbAnalyseList)
        Me.Controls.Add(Me.txtResult)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblAnalyseList)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmCmpAnalyse"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Analýza kompletovaného XDS"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents chkFatalOnly As CheckBox
End Class
