<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmIntranet
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmIntranet))
        Me.webIntranet = New System.Windows.Forms.WebBrowser()
        Me.lblQuavarel = New System.Windows.Forms.Label()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.lblAdress = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblError = New System.Windows.Forms.Label()
        Me.pnlForceEnd = New System.Windows.Forms.Panel()
        Me.cmdForceNo = New System.Windows.Forms.Button()
        Me.cmdForceYes = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblGoodBye = New System.Windows.Forms.Label()
        Me.cmdZoomIn = New System.Windows.Forms.Button()
        Me.cmdOtherSrv = New System.Windows.Forms.Button()
        Me.cmdLoginRefresh = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cmdZoomOut = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pctDna = New System.Windows.Forms.PictureBox()
        Me.pnlForceEnd.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctDna, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'webIntranet
        '
        Me.webIntranet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webIntranet.Location = New System.Drawing.Point(0, 0)
        Me.webIntranet.Margin = New System.Windows.Forms.Padding(4)
        Me.webIntranet.MinimumSize = New System.Drawing.Size(27, 25)
        Me.webIntranet.Name = "webIntranet"
        Me.webIntranet.Size = New System.Drawing.Size(1427, 884)
        Me.webIntranet.TabIndex = 0
        Me.webIntranet.Visible = False
        '
        'lblQuavarel
        '
        Me.lblQuavarel.AutoSize = True
        Me.lblQuavarel.BackColor = System.Drawing.Color.White
        Me.lblQuavarel.Font = New System.Drawing.Font("Microsoft Sans Serif", 150.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuavarel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblQuavarel.Location = New System.Drawing.Point(213, 220)
        Me.lblQuavarel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblQuavarel.Name = "lblQuavarel"
        Me.lblQuavarel.Size = New System.Drawing.Size(943, 272)
        Me.lblQuavarel.TabIndex = 7
        Me.lblQuavarel.Text = "alvaro"
        '
        'lblCaption
        '
        Me.lblCaption.BackColor = System.Drawing.Color.White
        Me.lblCaption.Font = New System.Drawing.Font("Segoe UI", 40.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCaption.ForeColor = System.Drawing.Color.Gray
        Me.lblCaption.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lblCaption.Location = New System.Drawing.Point(16, 11)
        Me.lblCaption.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Padding = New System.Windows.Forms.Padding(13, 12, 13, 12)
        Me.lblCaption.Size = New System.Drawing.Size(609, 126)
        Me.lblCaption.TabIndex = 9
        Me.lblCaption.Text = "alvaro intranet"
        '
        'lblAdress
        '
        Me.lblAdress.BackColor = System.Drawing.Color.White
        Me.lblAdress.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblAdress.ForeColor = System.Drawing.Color.Gray
        Me.lblAdress.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lblAdress.Location = New System.Drawing.Point(28, 137)
        Me.lblAdress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAdress.Name = "lblAdress"
        Me.lblAdress.Size = New System.Drawing.Size(531, 67)
        Me.lblAdress.TabIndex = 13
        Me.lblAdress.Text = "Zadejte adresu vašeho alvaro serveru..."
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.White
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.Gray
        Me.lblVersion.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lblVersion.Location = New System.Drawing.Point(665, 779)
        Me.lblVersion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(268, 27)
        Me.lblVersion.TabIndex = 14
        Me.lblVersion.Text = "Verze"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.White
        Me.lblError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblError.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblError.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lblError.Location = New System.Drawing.Point(892, 26)
        Me.lblError.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblError.Name = "lblError"
        Me.lblError.Padding = New System.Windows.Forms.Padding(13, 12, 13, 12)
        Me.lblError.Size = New System.Drawing.Size(285, 93)
        Me.lblError.TabIndex = 15
        Me.lblError.Text = "Server alvaro není připojen."
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblError.Visible = False
        '
        'pnlForceEnd
        '
        Me.pnlForceEnd.BackColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlForceEnd.Controls.Add(Me.cmdForceNo)
        Me.pnlForceEnd.Controls.Add(Me.cmdForceYes)
        Me.pnlForceEnd.Controls.Add(Me.Label1)
        Me.pnlForceEnd.Controls.Add(Me.PictureBox1)
        Me.pnlForceEnd.Location = New System.Drawing.Point(12, 82)
        Me.pnlForceEnd.Name = "pnlForceEnd"
        Me.pnlForceEnd.Size = New System.Drawing.Size(655, 155)
        Me.pnlForceEnd.TabIndex = 17
        Me.pnlForceEnd.Visible = False
        '
        'cmdForceNo
        '
        Me.cmdForceNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdForceNo.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdForceNo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdForceNo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdForceNo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdForceNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdForceNo.ForeColor = System.Drawing.Color.White
        Me.cmdForceNo.Location = New System.Drawing.Point(347, 96)
        Me.cmdForceNo.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdForceNo.Name = "cmdForceNo"
        Me.cmdForceNo.Size = New System.Drawing.Size(172, 38)
        Me.cmdForceNo.TabIndex = 20
        Me.cmdForceNo.Text = "Počkat"
        Me.cmdForceNo.UseVisualStyleBackColor = False
        '
        'cmdForceYes
        '
        Me.cmdForceYes.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdForceYes.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdForceYes.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdForceYes.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdForceYes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdForceYes.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdForceYes.ForeColor = System.Drawing.Color.White
        Me.cmdForceYes.Location = New System.Drawing.Point(142, 96)
        Me.cmdForceYes.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdForceYes.Name = "cmdForceYes"
        Me.cmdForceYes.Size = New System.Drawing.Size(139, 38)
        Me.cmdForceYes.TabIndex = 19
        Me.cmdForceYes.Text = "Ukončit"
        Me.cmdForceYes.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.26957!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(138, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(442, 72)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Zdá se, že skript nebo server neodpovídají. Přejete si ukončení vynutit?"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGoodBye
        '
        Me.lblGoodBye.AutoSize = True
        Me.lblGoodBye.BackColor = System.Drawing.Color.White
        Me.lblGoodBye.Font = New System.Drawing.Font("Microsoft Sans Serif", 90.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGoodBye.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblGoodBye.Location = New System.Drawing.Point(177, 276)
        Me.lblGoodBye.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGoodBye.Name = "lblGoodBye"
        Me.lblGoodBye.Size = New System.Drawing.Size(1052, 163)
        Me.lblGoodBye.TabIndex = 18
        Me.lblGoodBye.Text = "Nashledanou..."
        Me.lblGoodBye.Visible = False
        '
        'cmdZoomIn
        '
        Me.cmdZoomIn.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdZoomIn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdZoomIn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdZoomIn.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdZoomIn.FlatAppearance.BorderSize = 2
        Me.cmdZoomIn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdZoomIn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdZoomIn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdZoomIn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdZoomIn.Image = My.Resources.zoom_in1
        Me.cmdZoomIn.Location = New System.Drawing.Point(1338, 837)
        Me.cmdZoomIn.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdZoomIn.Name = "cmdZoomIn"
        Me.cmdZoomIn.Size = New System.Drawing.Size(42, 38)
        Me.cmdZoomIn.TabIndex = 19
        Me.cmdZoomIn.UseVisualStyleBackColor = False
        Me.cmdZoomIn.Visible = False
        '
        'cmdOtherSrv
        '
        Me.cmdOtherSrv.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdOtherSrv.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdOtherSrv.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdOtherSrv.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdOtherSrv.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdOtherSrv.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOtherSrv.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOtherSrv.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdOtherSrv.Location = New System.Drawing.Point(267, 816)
        Me.cmdOtherSrv.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOtherSrv.Name = "cmdOtherSrv"
        Me.cmdOtherSrv.Size = New System.Drawing.Size(192, 42)
        Me.cmdOtherSrv.TabIndex = 16
        Me.cmdOtherSrv.Text = "    Vybrat z historie"
        Me.cmdOtherSrv.UseVisualStyleBackColor = False
        Me.cmdOtherSrv.Visible = False
        '
        'cmdLoginRefresh
        '
        Me.cmdLoginRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdLoginRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdLoginRefresh.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdLoginRefresh.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdLoginRefresh.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdLoginRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLoginRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdLoginRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdLoginRefresh.Location = New System.Drawing.Point(1185, 26)
        Me.cmdLoginRefresh.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdLoginRefresh.Name = "cmdLoginRefresh"
        Me.cmdLoginRefresh.Size = New System.Drawing.Size(193, 42)
        Me.cmdLoginRefresh.TabIndex = 12
        Me.cmdLoginRefresh.Text = "Přihlášení"
        Me.cmdLoginRefresh.UseVisualStyleBackColor = False
        '
        'cmdSettings
        '
        Me.cmdSettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdSettings.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdSettings.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdSettings.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdSettings.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSettings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdSettings.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSettings.Location = New System.Drawing.Point(26, 816)
        Me.cmdSettings.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(236, 42)
        Me.cmdSettings.TabIndex = 11
        Me.cmdSettings.Text = "Nastavení serveru"
        Me.cmdSettings.UseVisualStyleBackColor = False
        Me.cmdSettings.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(841, 185)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Padding = New System.Windows.Forms.Padding(10)
        Me.lblStatus.Size = New System.Drawing.Size(147, 53)
        Me.lblStatus.TabIndex = 21
        Me.lblStatus.Text = "lblStatus"
        Me.lblStatus.Visible = False
        '
        'cmdZoomOut
        '
        Me.cmdZoomOut.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdZoomOut.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdZoomOut.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdZoomOut.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdZoomOut.FlatAppearance.BorderSize = 2
        Me.cmdZoomOut.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdZoomOut.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdZoomOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdZoomOut.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdZoomOut.Image = My.Resources.zoom_out1
        Me.cmdZoomOut.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdZoomOut.Location = New System.Drawing.Point(1290, 837)
        Me.cmdZoomOut.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdZoomOut.Name = "cmdZoomOut"
        Me.cmdZoomOut.Size = New System.Drawing.Size(42, 38)
        Me.cmdZoomOut.TabIndex = 20
        Me.cmdZoomOut.UseVisualStyleBackColor = False
        Me.cmdZoomOut.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = My.Resources.white_quavarel_bf_50
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox1.Location = New System.Drawing.Point(14, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(67, 56)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'pctDna
        '
        Me.pctDna.BackColor = System.Drawing.Color.White
        Me.pctDna.BackgroundImage = My.Resources.White_DNA_100
        Me.pctDna.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pctDna.Location = New System.Drawing.Point(960, 484)
        Me.pctDna.Margin = New System.Windows.Forms.Padding(4)
        Me.pctDna.Name = "pctDna"
        Me.pctDna.Padding = New System.Windows.Forms.Padding(0, 62, 0, 0)
        Me.pctDna.Size = New System.Drawing.Size(347, 322)
        Me.pctDna.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctDna.TabIndex = 8
        Me.pctDna.TabStop = False
        '
        'frmIntranet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1427, 884)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.cmdZoomOut)
        Me.Controls.Add(Me.cmdZoomIn)
        Me.Controls.Add(Me.lblGoodBye)
        Me.Controls.Add(Me.pnlForceEnd)
        Me.Controls.Add(Me.cmdOtherSrv)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblAdress)
        Me.Controls.Add(Me.cmdLoginRefresh)
        Me.Controls.Add(Me.cmdSettings)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.pctDna)
        Me.Controls.Add(Me.lblQuavarel)
        Me.Controls.Add(Me.webIntranet)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmIntranet"
        Me.Text = "alvaro intranet"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnlForceEnd.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctDna, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents webIntranet As WebBrowser
    Friend WithEvents lblQuavarel As Label
    Friend WithEvents pctDna As PictureBox
    Friend WithEvents lblCaption As Label
    Friend WithEvents cmdSettings As Button
    Friend WithEvents cmdLoginRefresh As Button
    Friend WithEvents lblAdress As Label
    Friend WithEvents lblVersion As Label
    Friend WithEvents lblError As Label
    Friend WithEvents cmdOtherSrv As Button
    Friend WithEvents pnlForceEnd As Panel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdForceNo As Button
    Friend WithEvents cmdForceYes As Button
    Friend WithEvents lblGoodBye As Label
    Friend WithEvents cmdZoomIn As Button
    Friend WithEvents cmdZoomOut As Button
    Friend WithEvents lblStatus As Label
End Class
