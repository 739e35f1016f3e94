<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSubstepsTester
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSubstepsTester))
        Me.lblActionFolder = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtBuildFld = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtOutputFolder = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtRequestDestin = New System.Windows.Forms.TextBox()
        Me.chbSendCheck = New System.Windows.Forms.CheckBox()
        Me.chbFormCall = New System.Windows.Forms.CheckBox()
        Me.chbOutputCheck = New System.Windows.Forms.CheckBox()
        Me.chbInputCheck = New System.Windows.Forms.CheckBox()
        Me.chbResponseCheck = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtServerAdr = New System.Windows.Forms.ComboBox()
        Me.txtActionFolder = New System.Windows.Forms.ComboBox()
        Me.lblServerAdr = New System.Windows.Forms.Label()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.txtRestApiFilter = New System.Windows.Forms.TextBox()
        Me.chbRestApiCall = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblActionFolder
        '
        Me.lblActionFolder.AutoSize = True
        Me.lblActionFolder.ForeColor = System.Drawing.Color.White
        Me.lblActionFolder.Location = New System.Drawing.Point(9, 80)
        Me.lblActionFolder.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblActionFolder.Name = "lblActionFolder"
        Me.lblActionFolder.Size = New System.Drawing.Size(107, 17)
        Me.lblActionFolder.TabIndex = 0
        Me.lblActionFolder.Text = "Podsložka akce"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(9, 23)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Server"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(363, 80)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "build"
        '
        'txtBuildFld
        '
        Me.txtBuildFld.Location = New System.Drawing.Point(366, 102)
        Me.txtBuildFld.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBuildFld.Name = "txtBuildFld"
        Me.txtBuildFld.Size = New System.Drawing.Size(308, 22)
        Me.txtBuildFld.TabIndex = 2
        Me.txtBuildFld.Text = "2015-04-07_18-26-47-053_1"
        Me.txtBuildFld.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(9, 200)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(186, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Složka pro výstupní soubory"
        '
        'txtOutputFolder
        '
        Me.txtOutputFolder.Location = New System.Drawing.Point(12, 221)
        Me.txtOutputFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.txtOutputFolder.Name = "txtOutputFolder"
        Me.txtOutputFolder.Size = New System.Drawing.Size(664, 22)
        Me.txtOutputFolder.TabIndex = 1
        Me.txtOutputFolder.Text = "c:\alvaro\substep-tests\my-action-1234"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(9, 131)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(142, 17)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Testovací požadavek"
        '
        'txtRequestDestin
        '
        Me.txtRequestDestin.Location = New System.Drawing.Point(12, 152)
        Me.txtRequestDestin.Margin = New System.Windows.Forms.Padding(4)
        Me.txtRequestDestin.Name = "txtRequestDestin"
        Me.txtRequestDestin.Size = New System.Drawing.Size(663, 22)
        Me.txtRequestDestin.TabIndex = 1
        Me.txtRequestDestin.Text = "c:\alvaro\substep-tests\request-1234.xml"
        '
        'chbSendCheck
        '
        Me.chbSendCheck.AutoSize = True
        Me.chbSendCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.139131!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.chbSendCheck.ForeColor = System.Drawing.Color.White
        Me.chbSendCheck.Location = New System.Drawing.Point(366, 317)
        Me.chbSendCheck.Margin = New System.Windows.Forms.Padding(4)
        Me.chbSendCheck.Name = "chbSendCheck"
        Me.chbSendCheck.Size = New System.Drawing.Size(217, 21)
        Me.chbSendCheck.TabIndex = 4
        Me.chbSendCheck.Text = "potvrzovat každé odeslání"
        Me.chbSendCheck.UseVisualStyleBackColor = True
        '
        'chbFormCall
        '
        Me.chbFormCall.AutoSize = True
        Me.chbFormCall.ForeColor = System.Drawing.Color.White
        Me.chbFormCall.Location = New System.Drawing.Point(468, 182)
        Me.chbFormCall.Margin = New System.Windows.Forms.Padding(4)
        Me.chbFormCall.Name = "chbFormCall"
        Me.chbFormCall.Size = New System.Drawing.Size(206, 21)
        Me.chbFormCall.TabIndex = 5
        Me.chbFormCall.Text = "formulářové volání (šablony)"
        Me.chbFormCall.UseVisualStyleBackColor = True
        '
        'chbOutputCheck
        '
        Me.chbOutputCheck.AutoSize = True
        Me.chbOutputCheck.ForeColor = System.Drawing.Color.White
        Me.chbOutputCheck.Location = New System.Drawing.Point(88, 346)
        Me.chbOutputCheck.Margin = New System.Windows.Forms.Padding(4)
        Me.chbOutputCheck.Name = "chbOutputCheck"
        Me.chbOutputCheck.Size = New System.Drawing.Size(202, 21)
        Me.chbOutputCheck.TabIndex = 103
        Me.chbOutputCheck.Text = "náhled výstup transformace"
        Me.chbOutputCheck.UseVisualStyleBackColor = True
        '
        'chbInputCheck
        '
        Me.chbInputCheck.AutoSize = True
        Me.chbInputCheck.ForeColor = System.Drawing.Color.White
        Me.chbInputCheck.Location = New System.Drawing.Point(88, 317)
        Me.chbInputCheck.Margin = New System.Windows.Forms.Padding(4)
        Me.chbInputCheck.Name = "chbInputCheck"
        Me.chbInputCheck.Size = New System.Drawing.Size(171, 21)
        Me.chbInputCheck.TabIndex = 104
        Me.chbInputCheck.Text = "náhled na vstupní data"
        Me.chbInputCheck.UseVisualStyleBackColor = True
        '
        'chbResponseCheck
        '
        Me.chbResponseCheck.AutoSize = True
        Me.chbResponseCheck.ForeColor = System.Drawing.Color.White
        Me.chbResponseCheck.Location = New System.Drawing.Point(366, 346)
        Me.chbResponseCheck.Margin = New System.Windows.Forms.Padding(4)
        Me.chbResponseCheck.Name = "chbResponseCheck"
        Me.chbResponseCheck.Size = New System.Drawing.Size(187, 21)
        Me.chbResponseCheck.TabIndex = 105
        Me.chbResponseCheck.Text = "náhled na výstup serveru"
        Me.chbResponseCheck.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(13, 417)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 106
        Me.Label5.Text = "© 2023 9.50"
        '
        'txtServerAdr
        '
        Me.txtServerAdr.FormattingEnabled = True
        Me.txtServerAdr.Location = New System.Drawing.Point(12, 44)
        Me.txtServerAdr.Name = "txtServerAdr"
        Me.txtServerAdr.Size = New System.Drawing.Size(339, 24)
        Me.txtServerAdr.TabIndex = 107
        '
        'txtActionFolder
        '
        Me.txtActionFolder.FormattingEnabled = True
        Me.txtActionFolder.Location = New System.Drawing.Point(12, 100)
        Me.txtActionFolder.Name = "txtActionFolder"
        Me.txtActionFolder.Size = New System.Drawing.Size(339, 24)
        Me.txtActionFolder.TabIndex = 108
        '
        'lblServerAdr
        '
        Me.lblServerAdr.AutoSize = True
        Me.lblServerAdr.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblServerAdr.ForeColor = System.Drawing.Color.White
        Me.lblServerAdr.Location = New System.Drawing.Point(118, 9)
        Me.lblServerAdr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblServerAdr.Name = "lblServerAdr"
        Me.lblServerAdr.Size = New System.Drawing.Size(56, 18)
        Me.lblServerAdr.TabIndex = 110
        Me.lblServerAdr.Text = "Server"
        Me.lblServerAdr.Visible = False
        '
        'btnNew
        '
        Me.btnNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnNew.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnNew.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnNew.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnNew.ForeColor = System.Drawing.Color.White
        Me.btnNew.Image = My.Resources.Resources.plus_25
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.Location = New System.Drawing.Point(518, 23)
        Me.btnNew.Margin = New System.Windows.Forms.Padding(4)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(156, 38)
        Me.btnNew.TabIndex = 109
        Me.btnNew.Text = "Nový test"
        Me.btnNew.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox1.Image = My.Resources.Resources.logo_motyl_64
        Me.PictureBox1.Location = New System.Drawing.Point(589, 370)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(85, 76)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 102
        Me.PictureBox1.TabStop = False
        '
        'btnRun
        '
        Me.btnRun.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnRun.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnRun.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnRun.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnRun.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRun.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnRun.ForeColor = System.Drawing.Color.White
        Me.btnRun.Image = My.Resources.Resources.arrow_30
        Me.btnRun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRun.Location = New System.Drawing.Point(260, 392)
        Me.btnRun.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(166, 38)
        Me.btnRun.TabIndex = 3
        Me.btnRun.Text = "Provést"
        Me.btnRun.UseVisualStyleBackColor = False
        '
        'txtRestApiFilter
        '
        Me.txtRestApiFilter.Location = New System.Drawing.Point(172, 271)
        Me.txtRestApiFilter.Margin = New System.Windows.Forms.Padding(4)
        Me.txtRestApiFilter.Name = "txtRestApiFilter"
        Me.txtRestApiFilter.Size = New System.Drawing.Size(504, 22)
        Me.txtRestApiFilter.TabIndex = 112
        '
        'chbRestApiCall
        '
        Me.chbRestApiCall.AutoSize = True
        Me.chbRestApiCall.ForeColor = System.Drawing.Color.White
        Me.chbRestApiCall.Location = New System.Drawing.Point(12, 273)
        Me.chbRestApiCall.Margin = New System.Windows.Forms.Padding(4)
        Me.chbRestApiCall.Name = "chbRestApiCall"
        Me.chbRestApiCall.Size = New System.Drawing.Size(140, 21)
        Me.chbRestApiCall.TabIndex = 113
        Me.chbRestApiCall.Text = "REST API 2.0 filtr:"
        Me.chbRestApiCall.UseVisualStyleBackColor = True
        '
        'frmSubstepsTester
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(701, 466)
        Me.Controls.Add(Me.chbRestApiCall)
        Me.Controls.Add(Me.txtRestApiFilter)
        Me.Controls.Add(Me.lblServerAdr)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.txtActionFolder)
        Me.Controls.Add(Me.txtServerAdr)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chbResponseCheck)
        Me.Controls.Add(Me.chbInputCheck)
        Me.Controls.Add(Me.chbOutputCheck)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.chbFormCall)
        Me.Controls.Add(Me.chbSendCheck)
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.txtBuildFld)
        Me.Controls.Add(Me.txtRequestDestin)
        Me.Controls.Add(Me.txtOutputFolder)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblActionFolder)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "frmSubstepsTester"
        Me.Text = "Test alvaro SOAP akcí"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblActionFolder As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtBuildFld As System.Windows.Forms.TextBox
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOutputFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtRequestDestin As System.Windows.Forms.TextBox
    Friend WithEvents chbSendCheck As System.Windows.Forms.CheckBox
    Friend WithEvents chbFormCall As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents chbOutputCheck As System.Windows.Forms.CheckBox
    Friend WithEvents chbInputCheck As System.Windows.Forms.CheckBox
    Friend WithEvents chbResponseCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtServerAdr As ComboBox
    Friend WithEvents txtActionFolder As ComboBox
    Friend WithEvents btnNew As Button
    Friend WithEvents lblServerAdr As Label
    Friend WithEvents txtRestApiFilter As TextBox
    Friend WithEvents chbRestApiCall As CheckBox
End Class
