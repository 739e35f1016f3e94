<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPutAProtTogether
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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtServiceUrl = New System.Windows.Forms.TextBox()
        Me.lstMethods = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbInputData = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbOutputData = New System.Windows.Forms.ComboBox()
        Me.txtRelUrl = New System.Windows.Forms.TextBox()
        Me.lblRelUrl = New System.Windows.Forms.Label()
        Me.lblServiceName = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lstParemeters = New System.Windows.Forms.ListBox()
        Me.cmdEditParam = New System.Windows.Forms.Button()
        Me.cmdRemoveParam = New System.Windows.Forms.Button()
        Me.cmdAddParam = New System.Windows.Forms.Button()
        Me.cmdEditMethod = New System.Windows.Forms.Button()
        Me.cmdRemoveMethod = New System.Windows.Forms.Button()
        Me.cmdAddMethod = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtGroup = New System.Windows.Forms.TextBox()
        Me.lblErrXPath = New System.Windows.Forms.Label()
        Me.txtErrLocn = New System.Windows.Forms.TextBox()
        Me.txtErrDetl = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtServiceUrl
        '
        Me.txtServiceUrl.AcceptsReturn = True
        Me.txtServiceUrl.BackColor = System.Drawing.SystemColors.Window
        Me.txtServiceUrl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtServiceUrl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtServiceUrl.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold)
        Me.txtServiceUrl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtServiceUrl.Location = New System.Drawing.Point(13, 90)
        Me.txtServiceUrl.Margin = New System.Windows.Forms.Padding(4)
        Me.txtServiceUrl.MaxLength = 0
        Me.txtServiceUrl.Name = "txtServiceUrl"
        Me.txtServiceUrl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtServiceUrl.Size = New System.Drawing.Size(667, 24)
        Me.txtServiceUrl.TabIndex = 0
        Me.txtServiceUrl.Text = "http://application.com"
        Me.txtServiceUrl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lstMethods
        '
        Me.lstMethods.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstMethods.Font = New System.Drawing.Font("Consolas", 9.0!)
        Me.lstMethods.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lstMethods.FormattingEnabled = True
        Me.lstMethods.ItemHeight = 17
        Me.lstMethods.Location = New System.Drawing.Point(13, 165)
        Me.lstMethods.Margin = New System.Windows.Forms.Padding(4)
        Me.lstMethods.Name = "lstMethods"
        Me.lstMethods.Size = New System.Drawing.Size(231, 410)
        Me.lstMethods.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(180, 17)
        Me.Label2.TabIndex = 275
        Me.Label2.Text = "Metody služby (požadavky)"
        '
        'cmbInputData
        '
        Me.cmbInputData.FormattingEnabled = True
        Me.cmbInputData.Location = New System.Drawing.Point(316, 251)
        Me.cmbInputData.Name = "cmbInputData"
        Me.cmbInputData.Size = New System.Drawing.Size(364, 24)
        Me.cmbInputData.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(313, 231)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 17)
        Me.Label3.TabIndex = 281
        Me.Label3.Text = "Vstupní data (schema)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(313, 286)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(157, 17)
        Me.Label4.TabIndex = 283
        Me.Label4.Text = "Výstupní data (schema)"
        '
        'cmbOutputData
        '
        Me.cmbOutputData.FormattingEnabled = True
        Me.cmbOutputData.Location = New System.Drawing.Point(316, 306)
        Me.cmbOutputData.Name = "cmbOutputData"
        Me.cmbOutputData.Size = New System.Drawing.Size(364, 24)
        Me.cmbOutputData.TabIndex = 8
        '
        'txtRelUrl
        '
        Me.txtRelUrl.AcceptsReturn = True
        Me.txtRelUrl.BackColor = System.Drawing.SystemColors.Window
        Me.txtRelUrl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRelUrl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRelUrl.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtRelUrl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtRelUrl.Location = New System.Drawing.Point(316, 196)
        Me.txtRelUrl.Margin = New System.Windows.Forms.Padding(4)
        Me.txtRelUrl.MaxLength = 0
        Me.txtRelUrl.Name = "txtRelUrl"
        Me.txtRelUrl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRelUrl.Size = New System.Drawing.Size(364, 24)
        Me.txtRelUrl.TabIndex = 6
        Me.txtRelUrl.Text = "/api/method"
        Me.txtRelUrl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblRelUrl
        '
        Me.lblRelUrl.AutoSize = True
        Me.lblRelUrl.Location = New System.Drawing.Point(313, 176)
        Me.lblRelUrl.Name = "lblRelUrl"
        Me.lblRelUrl.Size = New System.Drawing.Size(150, 17)
        Me.lblRelUrl.TabIndex = 285
        Me.lblRelUrl.Text = "Rel. odkaz  na metodu"
        '
        'lblServiceName
        '
        Me.lblServiceName.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblServiceName.ForeColor = System.Drawing.Color.Green
        Me.lblServiceName.Location = New System.Drawing.Point(15, 26)
        Me.lblServiceName.Name = "lblServiceName"
        Me.lblServiceName.Size = New System.Drawing.Size(665, 43)
        Me.lblServiceName.TabIndex = 286
        Me.lblServiceName.Text = "forign_service"
        Me.lblServiceName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(198, 17)
        Me.Label7.TabIndex = 287
        Me.Label7.Text = "Výchozí URL (doména) služby"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(313, 414)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(166, 17)
        Me.Label6.TabIndex = 289
        Me.Label6.Text = "Vstupní parametry (GET)"
        '
        'lstParemeters
        '
        Me.lstParemeters.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstParemeters.Font = New System.Drawing.Font("Consolas", 9.0!)
        Me.lstParemeters.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lstParemeters.FormattingEnabled = True
        Me.lstParemeters.ItemHeight = 17
        Me.lstParemeters.Location = New System.Drawing.Point(316, 435)
        Me.lstParemeters.Margin = New System.Windows.Forms.Padding(4)
        Me.lstParemeters.Name = "lstParemeters"
        Me.lstParemeters.Size = New System.Drawing.Size(320, 138)
        Me.lstParemeters.TabIndex = 9
        '
        'cmdEditParam
        '
        Me.cmdEditParam.BackColor = System.Drawing.Color.White
        Me.cmdEditParam.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEditParam.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdEditParam.FlatAppearance.BorderSize = 0
        Me.cmdEditParam.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdEditParam.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdEditParam.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEditParam.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdEditParam.Image = My.Resources.Resources.Write3
        Me.cmdEditParam.Location = New System.Drawing.Point(644, 481)
        Me.cmdEditParam.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdEditParam.Name = "cmdEditParam"
        Me.cmdEditParam.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEditParam.Size = New System.Drawing.Size(36, 41)
        Me.cmdEditParam.TabIndex = 11
        Me.cmdEditParam.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEditParam.UseVisualStyleBackColor = False
        '
        'cmdRemoveParam
        '
        Me.cmdRemoveParam.BackColor = System.Drawing.Color.White
        Me.cmdRemoveParam.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemoveParam.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdRemoveParam.FlatAppearance.BorderSize = 0
        Me.cmdRemoveParam.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdRemoveParam.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdRemoveParam.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRemoveParam.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdRemoveParam.Image = My.Resources.Resources.Cancel
        Me.cmdRemoveParam.Location = New System.Drawing.Point(644, 530)
        Me.cmdRemoveParam.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdRemoveParam.Name = "cmdRemoveParam"
        Me.cmdRemoveParam.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemoveParam.Size = New System.Drawing.Size(36, 41)
        Me.cmdRemoveParam.TabIndex = 12
        Me.cmdRemoveParam.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdRemoveParam.UseVisualStyleBackColor = False
        '
        'cmdAddParam
        '
        Me.cmdAddParam.BackColor = System.Drawing.Color.White
        Me.cmdAddParam.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddParam.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdAddParam.FlatAppearance.BorderSize = 0
        Me.cmdAddParam.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdAddParam.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdAddParam.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddParam.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdAddParam.Image = My.Resources.Resources.Plus1
        Me.cmdAddParam.Location = New System.Drawing.Point(642, 433)
        Me.cmdAddParam.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdAddParam.Name = "cmdAddParam"
        Me.cmdAddParam.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddParam.Size = New System.Drawing.Size(40, 42)
        Me.cmdAddParam.TabIndex = 10
        Me.cmdAddParam.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddParam.UseVisualStyleBackColor = False
        '
        'cmdEditMethod
        '
        Me.cmdEditMethod.BackColor = System.Drawing.Color.White
        Me.cmdEditMethod.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEditMethod.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdEditMethod.FlatAppearance.BorderSize = 0
        Me.cmdEditMethod.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdEditMethod.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdEditMethod.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEditMethod.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdEditMethod.Image = My.Resources.Resources.Write3
        Me.cmdEditMethod.Location = New System.Drawing.Point(254, 483)
        Me.cmdEditMethod.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdEditMethod.Name = "cmdEditMethod"
        Me.cmdEditMethod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEditMethod.Size = New System.Drawing.Size(36, 41)
        Me.cmdEditMethod.TabIndex = 3
        Me.cmdEditMethod.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEditMethod.UseVisualStyleBackColor = False
        '
        'cmdRemoveMethod
        '
        Me.cmdRemoveMethod.BackColor = System.Drawing.Color.White
        Me.cmdRemoveMethod.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemoveMethod.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdRemoveMethod.FlatAppearance.BorderSize = 0
        Me.cmdRemoveMethod.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdRemoveMethod.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdRemoveMethod.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRemoveMethod.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdRemoveMethod.Image = My.Resources.Resources.Cancel
        Me.cmdRemoveMethod.Location = New System.Drawing.Point(254, 532)
        Me.cmdRemoveMethod.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdRemoveMethod.Name = "cmdRemoveMethod"
        Me.cmdRemoveMethod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemoveMethod.Size = New System.Drawing.Size(36, 41)
        Me.cmdRemoveMethod.TabIndex = 4
        Me.cmdRemoveMethod.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdRemoveMethod.UseVisualStyleBackColor = False
        '
        'cmdAddMethod
        '
        Me.cmdAddMethod.BackColor = System.Drawing.Color.White
        Me.cmdAddMethod.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddMethod.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdAddMethod.FlatAppearance.BorderSize = 0
        Me.cmdAddMethod.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdAddMethod.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdAddMethod.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddMethod.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdAddMethod.Image = My.Resources.Resources.Plus1
        Me.cmdAddMethod.Location = New System.Drawing.Point(250, 165)
        Me.cmdAddMethod.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdAddMethod.Name = "cmdAddMethod"
        Me.cmdAddMethod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddMethod.Size = New System.Drawing.Size(40, 42)
        Me.cmdAddMethod.TabIndex = 2
        Me.cmdAddMethod.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddMethod.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.replication_quavarel_64
        Me.PictureBox1.Location = New System.Drawing.Point(79, 593)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(85, 79)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 266
        Me.PictureBox1.TabStop = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Cancel_Button.Location = New System.Drawing.Point(174, 9)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(153, 35)
        Me.Cancel_Button.TabIndex = 14
        Me.Cancel_Button.Text = "Storno"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.OK_Button.Location = New System.Drawing.Point(4, 8)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(158, 37)
        Me.OK_Button.TabIndex = 13
        Me.OK_Button.Text = "Uložit protokol"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(348, 613)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(334, 53)
        Me.TableLayoutPanel1.TabIndex = 273
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(313, 139)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 17)
        Me.Label1.TabIndex = 295
        Me.Label1.Text = "Ve skupině metod"
        '
        'txtGroup
        '
        Me.txtGroup.AcceptsReturn = True
        Me.txtGroup.BackColor = System.Drawing.SystemColors.Window
        Me.txtGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGroup.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGroup.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtGroup.ForeColor = System.Drawing.Color.Green
        Me.txtGroup.Location = New System.Drawing.Point(441, 137)
        Me.txtGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGroup.MaxLength = 0
        Me.txtGroup.Name = "txtGroup"
        Me.txtGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGroup.Size = New System.Drawing.Size(239, 24)
        Me.txtGroup.TabIndex = 5
        Me.txtGroup.Text = "main"
        Me.txtGroup.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblErrXPath
        '
        Me.lblErrXPath.AutoSize = True
        Me.lblErrXPath.Location = New System.Drawing.Point(313, 351)
        Me.lblErrXPath.Name = "lblErrXPath"
        Me.lblErrXPath.Size = New System.Drawing.Size(93, 17)
        Me.lblErrXPath.TabIndex = 297
        Me.lblErrXPath.Text = "error-location"
        '
        'txtErrLocn
        '
        Me.txtErrLocn.AcceptsReturn = True
        Me.txtErrLocn.BackColor = System.Drawing.SystemColors.Window
        Me.txtErrLocn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtErrLocn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtErrLocn.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtErrLocn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtErrLocn.Location = New System.Drawing.Point(413, 349)
        Me.txtErrLocn.Margin = New System.Windows.Forms.Padding(4)
        Me.txtErrLocn.MaxLength = 0
        Me.txtErrLocn.Name = "txtErrLocn"
        Me.txtErrLocn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtErrLocn.Size = New System.Drawing.Size(267, 24)
        Me.txtErrLocn.TabIndex = 296
        Me.txtErrLocn.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtErrDetl
        '
        Me.txtErrDetl.AcceptsReturn = True
        Me.txtErrDetl.BackColor = System.Drawing.SystemColors.Window
        Me.txtErrDetl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtErrDetl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtErrDetl.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtErrDetl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtErrDetl.Location = New System.Drawing.Point(413, 376)
        Me.txtErrDetl.Margin = New System.Windows.Forms.Padding(4)
        Me.txtErrDetl.MaxLength = 0
        Me.txtErrDetl.Name = "txtErrDetl"
        Me.txtErrDetl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtErrDetl.Size = New System.Drawing.Size(267, 24)
        Me.txtErrDetl.TabIndex = 298
        Me.txtErrDetl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(313, 378)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 17)
        Me.Label5.TabIndex = 299
        Me.Label5.Text = "error-detail"
        '
        'dlgPutAProtTogether
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(703, 694)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtErrDetl)
        Me.Controls.Add(Me.lblErrXPath)
        Me.Controls.Add(Me.txtErrLocn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtGroup)
        Me.Controls.Add(Me.cmdEditParam)
        Me.Controls.Add(Me.cmdRemoveParam)
        Me.Controls.Add(Me.lstParemeters)
        Me.Controls.Add(Me.cmdAddParam)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblServiceName)
        Me.Controls.Add(Me.lblRelUrl)
        Me.Controls.Add(Me.txtRelUrl)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbOutputData)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbInputData)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.cmdEditMethod)
        Me.Controls.Add(Me.cmdRemoveMethod)
        Me.Controls.Add(Me.cmdAddMethod)
        Me.Controls.Add(Me.lstMethods)
        Me.Controls.Add(Me.txtServiceUrl)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgPutAProtTogether"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Put a protocol together"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents txtServiceUrl As System.Windows.Forms.TextBox
    Friend WithEvents lstMethods As System.Windows.Forms.ListBox
    Public WithEvents cmdAddMethod As System.Windows.Forms.Button
    Public WithEvents cmdRemoveMethod As System.Windows.Forms.Button
    Public WithEvents cmdEditMethod As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbInputData As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbOutputData As System.Windows.Forms.ComboBox
    Public WithEvents txtRelUrl As System.Windows.Forms.TextBox
    Friend WithEvents lblRelUrl As System.Windows.Forms.Label
    Friend WithEvents lblServiceName As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents cmdAddParam As System.Windows.Forms.Button
    Friend WithEvents lstParemeters As System.Windows.Forms.ListBox
    Public WithEvents cmdEditParam As System.Windows.Forms.Button
    Public WithEvents cmdRemoveParam As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtGroup As System.Windows.Forms.TextBox
    Friend WithEvents lblErrXPath As System.Windows.Forms.Label
    Public WithEvents txtErrLocn As System.Windows.Forms.TextBox
    Public WithEvents txtErrDetl As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label

End Class
