Partial Class frmTools
    Inherits System.Windows.Forms.Form

    Private mstrToolNameList(12) As String
    Private mintPosTxt(14, 5) As Short
    Private mintPosChk(14, 3) As Short
    Private mintPosTxa(3, 5) As Short
    Private mintPosCmb(5, 4) As Short
    Private mintPosCmd(5, 3) As Short
    Private mintPosLst(2, 3) As Short
    Private mintTxtForSelcA(4) As Short
    Private mintTxtForSelcB(4) As Short
    Private mobjNdLstCmb(5) As MSXML2.IXMLDOMNodeList
    Private mobjNdLstTypeCmb(5, 2) As String
    Private mobjNdLstLst(3) As MSXML2.IXMLDOMNodeList
    Private mobjNdLstTypeLst(3, 2) As String

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblTopBig = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblServerAddr = New System.Windows.Forms.Label()
        Me.cmbServerList = New System.Windows.Forms.ComboBox()
        Me.cmdGenSettings = New System.Windows.Forms.Button()
        Me.btnMinimalize = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblTool01 = New System.Windows.Forms.Label()
        Me.lblTool02 = New System.Windows.Forms.Label()
        Me.lblTool03 = New System.Windows.Forms.Label()
        Me.lblTool04 = New System.Windows.Forms.Label()
        Me.lblTool05 = New System.Windows.Forms.Label()
        Me.lblTool06 = New System.Windows.Forms.Label()
        Me.lblTool07 = New System.Windows.Forms.Label()
        Me.lblTool08 = New System.Windows.Forms.Label()
        Me.lblTool09 = New System.Windows.Forms.Label()
        Me.lblTool10 = New System.Windows.Forms.Label()
        Me.lblTool11 = New System.Windows.Forms.Label()
        Me.lblTool12 = New System.Windows.Forms.Label()
        Me.chkWriteProtocolFile = New System.Windows.Forms.CheckBox()
        Me.lblPrgVersion = New System.Windows.Forms.Label()
        Me.pctForm = New System.Windows.Forms.Panel()
        Me.txtTaskListCapt = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lstTaskList = New System.Windows.Forms.ListBox()
        Me.cmdAddTask = New System.Windows.Forms.Button()
        Me.cmdRenameTask = New System.Windows.Forms.Button()
        Me.cmdDuplicateTask = New System.Windows.Forms.Button()
        Me.cmdRemoveTask = New System.Windows.Forms.Button()
        Me.cmdSaveTask = New System.Windows.Forms.Button()
        Me.lblToolDescr = New System.Windows.Forms.Label()
        Me.lblStartInstruction = New System.Windows.Forms.Label()
        Me.lblWatchFld = New System.Windows.Forms.Label()
        Me.cmdWatchFolder = New System.Windows.Forms.Button()
        Me.lblOptionTxt01 = New System.Windows.Forms.Label()
        Me.txtOption01 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt02 = New System.Windows.Forms.Label()
        Me.txtOption02 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt03 = New System.Windows.Forms.Label()
        Me.txtOption03 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt04 = New System.Windows.Forms.Label()
        Me.txtOption04 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt05 = New System.Windows.Forms.Label()
        Me.txtOption05 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt06 = New System.Windows.Forms.Label()
        Me.txtOption06 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt07 = New System.Windows.Forms.Label()
        Me.txtOption07 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt08 = New System.Windows.Forms.Label()
        Me.txtOption08 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt09 = New System.Windows.Forms.Label()
        Me.txtOption09 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt10 = New System.Windows.Forms.Label()
        Me.txtOption10 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt11 = New System.Windows.Forms.Label()
        Me.txtOption11 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt12 = New System.Windows.Forms.Label()
        Me.txtOption12 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt13 = New System.Windows.Forms.Label()
        Me.txtOption13 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxt14 = New System.Windows.Forms.Label()
        Me.txtOption14 = New System.Windows.Forms.TextBox()
        Me.cmdSelectorA1 = New System.Windows.Forms.Button()
        Me.cmdSelectorA2 = New System.Windows.Forms.Button()
        Me.cmdSelectorA3 = New System.Windows.Forms.Button()
        Me.cmdSelectorA4 = New System.Windows.Forms.Button()
        Me.cmdSelectorB1 = New System.Windows.Forms.Button()
        Me.cmdSelectorB2 = New System.Windows.Forms.Button()
        Me.cmdSelectorB3 = New System.Windows.Forms.Button()
        Me.cmdSelectorB4 = New System.Windows.Forms.Button()
        Me.lblOptionTxa01 = New System.Windows.Forms.Label()
        Me.txaOption01 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxa02 = New System.Windows.Forms.Label()
        Me.txaOption02 = New System.Windows.Forms.TextBox()
        Me.lblOptionTxa03 = New System.Windows.Forms.Label()
        Me.txaOption03 = New System.Windows.Forms.TextBox()
        Me.lblOptionLst01 = New System.Windows.Forms.Label()
        Me.lstOption01 = New System.Windows.Forms.ListBox()
        Me.lblOptionLst02 = New System.Windows.Forms.Label()
        Me.lstOption02 = New System.Windows.Forms.ListBox()
        Me.lblOptionCmb01 = New System.Windows.Forms.Label()
        Me.cmbOption01 = New System.Windows.Forms.ComboBox()
        Me.lblOptionCmb02 = New System.Windows.Forms.Label()
        Me.cmbOption02 = New System.Windows.Forms.ComboBox()
        Me.lblOptionCmb03 = New System.Windows.Forms.Label()
        Me.cmbOption03 = New System.Windows.Forms.ComboBox()
        Me.lblOptionCmb04 = New System.Windows.Forms.Label()
        Me.cmbOption04 = New System.Windows.Forms.ComboBox()
        Me.lblOptionCmb05 = New System.Windows.Forms.Label()
        Me.cmbOption05 = New System.Windows.Forms.ComboBox()
        Me.chkOption01 = New System.Windows.Forms.CheckBox()
        Me.chkOption02 = New System.Windows.Forms.CheckBox()
        Me.chkOption03 = New System.Windows.Forms.CheckBox()
        Me.chkOption04 = New System.Windows.Forms.CheckBox()
        Me.chkOption05 = New System.Windows.Forms.CheckBox()
        Me.chkOption06 = New System.Windows.Forms.CheckBox()
        Me.chkOption07 = New System.Windows.Forms.CheckBox()
        Me.chkOption08 = New System.Windows.Forms.CheckBox()
        Me.chkOption09 = New System.Windows.Forms.CheckBox()
        Me.chkOption10 = New System.Windows.Forms.CheckBox()
        Me.chkOption11 = New System.Windows.Forms.CheckBox()
        Me.chkOption12 = New System.Windows.Forms.CheckBox()
        Me.chkOption13 = New System.Windows.Forms.CheckBox()
        Me.chkOption14 = New System.Windows.Forms.CheckBox()
        Me.cmdOption01 = New System.Windows.Forms.Button()
        Me.cmdOption02 = New System.Windows.Forms.Button()
        Me.cmdOption03 = New System.Windows.Forms.Button()
        Me.cmdOption04 = New System.Windows.Forms.Button()
        Me.cmdOption05 = New System.Windows.Forms.Button()
        Me.lblInfoCaption = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pctForm.SuspendLayout()
        Me.txtTaskListCapt.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnClose)
        Me.Panel2.Controls.Add(Me.btnMinimalize)
        Me.Panel2.Controls.Add(Me.cmdGenSettings)
        Me.Panel2.Controls.Add(Me.cmbServerList)
        Me.Panel2.Controls.Add(Me.lblServerAddr)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.lblTopBig)
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(960, 48)
        Me.Panel2.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.tools_50
        Me.PictureBox1.Location = New System.Drawing.Point(8, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(40, 40)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'lblTopBig
        '
        Me.lblTopBig.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTopBig.ForeColor = System.Drawing.Color.White
        Me.lblTopBig.Location = New System.Drawing.Point(56, 8)
        Me.lblTopBig.Name = "lblTopBig"
        Me.lblTopBig.Size = New System.Drawing.Size(260, 32)
        Me.lblTopBig.TabIndex = 2
        Me.lblTopBig.Text = "Nástroje"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(330, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Server:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblServerAddr
        '
        Me.lblServerAddr.ForeColor = System.Drawing.Color.White
        Me.lblServerAddr.Location = New System.Drawing.Point(396, 16)
        Me.lblServerAddr.Name = "lblServerAddr"
        Me.lblServerAddr.Size = New System.Drawing.Size(400, 17)
        Me.lblServerAddr.TabIndex = 4
        '
        'cmbServerList
        '
        Me.cmbServerList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbServerList.Location = New System.Drawing.Point(396, 13)
        Me.cmbServerList.Name = "cmbServerList"
        Me.cmbServerList.Size = New System.Drawing.Size(300, 21)
        Me.cmbServerList.TabIndex = 5
        '
        'cmdGenSettings
        '
        Me.cmdGenSettings.Location = New System.Drawing.Point(702, 11)
        Me.cmdGenSettings.Name = "cmdGenSettings"
        Me.cmdGenSettings.Size = New System.Drawing.Size(100, 26)
        Me.cmdGenSettings.TabIndex = 6
        Me.cmdGenSettings.Text = "Nastavení"
        Me.cmdGenSettings.UseVisualStyleBackColor = True
        '
        'btnMinimalize
        '
        Me.btnMinimalize.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMinimalize.ForeColor = System.Drawing.Color.White
        Me.btnMinimalize.Location = New System.Drawing.Point(884, 10)
        Me.btnMinimalize.Name = "btnMinimalize"
        Me.btnMinimalize.Size = New System.Drawing.Size(30, 28)
        Me.btnMinimalize.TabIndex = 7
        Me.btnMinimalize.TabStop = False
        Me.btnMinimalize.Text = "_"
        '
        'btnClose
        '
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(920, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(30, 28)
        Me.btnClose.TabIndex = 8
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "X"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblPrgVersion)
        Me.Panel1.Controls.Add(Me.chkWriteProtocolFile)
        Me.Panel1.Controls.Add(Me.lblTool12)
        Me.Panel1.Controls.Add(Me.lblTool11)
        Me.Panel1.Controls.Add(Me.lblTool10)
        Me.Panel1.Controls.Add(Me.lblTool09)
        Me.Panel1.Controls.Add(Me.lblTool08)
        Me.Panel1.Controls.Add(Me.lblTool07)
        Me.Panel1.Controls.Add(Me.lblTool06)
        Me.Panel1.Controls.Add(Me.lblTool05)
        Me.Panel1.Controls.Add(Me.lblTool04)
        Me.Panel1.Controls.Add(Me.lblTool03)
        Me.Panel1.Controls.Add(Me.lblTool02)
        Me.Panel1.Controls.Add(Me.lblTool01)
        Me.Panel1.Location = New System.Drawing.Point(0, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(188, 592)
        Me.Panel1.TabIndex = 9
        '
        'lblTool01
        '
        Me.lblTool01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool01.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool01.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool01.Location = New System.Drawing.Point(12, 16)
        Me.lblTool01.Name = "lblTool01"
        Me.lblTool01.Size = New System.Drawing.Size(168, 24)
        Me.lblTool01.TabIndex = 10
        Me.lblTool01.Visible = False
        '
        'lblTool02
        '
        Me.lblTool02.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool02.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool02.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool02.Location = New System.Drawing.Point(12, 46)
        Me.lblTool02.Name = "lblTool02"
        Me.lblTool02.Size = New System.Drawing.Size(168, 24)
        Me.lblTool02.TabIndex = 11
        Me.lblTool02.Visible = False
        '
        'lblTool03
        '
        Me.lblTool03.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool03.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool03.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool03.Location = New System.Drawing.Point(12, 76)
        Me.lblTool03.Name = "lblTool03"
        Me.lblTool03.Size = New System.Drawing.Size(168, 24)
        Me.lblTool03.TabIndex = 12
        Me.lblTool03.Visible = False
        '
        'lblTool04
        '
        Me.lblTool04.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool04.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool04.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool04.Location = New System.Drawing.Point(12, 106)
        Me.lblTool04.Name = "lblTool04"
        Me.lblTool04.Size = New System.Drawing.Size(168, 24)
        Me.lblTool04.TabIndex = 13
        Me.lblTool04.Visible = False
        '
        'lblTool05
        '
        Me.lblTool05.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool05.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool05.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool05.Location = New System.Drawing.Point(12, 136)
        Me.lblTool05.Name = "lblTool05"
        Me.lblTool05.Size = New System.Drawing.Size(168, 24)
        Me.lblTool05.TabIndex = 14
        Me.lblTool05.Visible = False
        '
        'lblTool06
        '
        Me.lblTool06.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool06.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool06.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool06.Location = New System.Drawing.Point(12, 166)
        Me.lblTool06.Name = "lblTool06"
        Me.lblTool06.Size = New System.Drawing.Size(168, 24)
        Me.lblTool06.TabIndex = 15
        Me.lblTool06.Visible = False
        '
        'lblTool07
        '
        Me.lblTool07.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool07.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool07.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool07.Location = New System.Drawing.Point(12, 196)
        Me.lblTool07.Name = "lblTool07"
        Me.lblTool07.Size = New System.Drawing.Size(168, 24)
        Me.lblTool07.TabIndex = 16
        Me.lblTool07.Visible = False
        '
        'lblTool08
        '
        Me.lblTool08.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool08.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool08.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool08.Location = New System.Drawing.Point(12, 226)
        Me.lblTool08.Name = "lblTool08"
        Me.lblTool08.Size = New System.Drawing.Size(168, 24)
        Me.lblTool08.TabIndex = 17
        Me.lblTool08.Visible = False
        '
        'lblTool09
        '
        Me.lblTool09.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool09.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool09.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool09.Location = New System.Drawing.Point(12, 256)
        Me.lblTool09.Name = "lblTool09"
        Me.lblTool09.Size = New System.Drawing.Size(168, 24)
        Me.lblTool09.TabIndex = 18
        Me.lblTool09.Visible = False
        '
        'lblTool10
        '
        Me.lblTool10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool10.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool10.Location = New System.Drawing.Point(12, 286)
        Me.lblTool10.Name = "lblTool10"
        Me.lblTool10.Size = New System.Drawing.Size(168, 24)
        Me.lblTool10.TabIndex = 19
        Me.lblTool10.Visible = False
        '
        'lblTool11
        '
        Me.lblTool11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool11.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool11.Location = New System.Drawing.Point(12, 316)
        Me.lblTool11.Name = "lblTool11"
        Me.lblTool11.Size = New System.Drawing.Size(168, 24)
        Me.lblTool11.TabIndex = 20
        Me.lblTool11.Visible = False
        '
        'lblTool12
        '
        Me.lblTool12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTool12.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTool12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblTool12.Location = New System.Drawing.Point(12, 346)
        Me.lblTool12.Name = "lblTool12"
        Me.lblTool12.Size = New System.Drawing.Size(168, 24)
        Me.lblTool12.TabIndex = 21
        Me.lblTool12.Visible = False
        '
        'chkWriteProtocolFile
        '
        Me.chkWriteProtocolFile.ForeColor = System.Drawing.Color.White
        Me.chkWriteProtocolFile.Location = New System.Drawing.Point(12, 500)
        Me.chkWriteProtocolFile.Name = "chkWriteProtocolFile"
        Me.chkWriteProtocolFile.Size = New System.Drawing.Size(170, 34)
        Me.chkWriteProtocolFile.TabIndex = 22
        Me.chkWriteProtocolFile.Text = "Zapisovat protokol do souboru"
        '
        'lblPrgVersion
        '
        Me.lblPrgVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblPrgVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer), CType(CType(144, Byte), Integer))
        Me.lblPrgVersion.Location = New System.Drawing.Point(12, 544)
        Me.lblPrgVersion.Name = "lblPrgVersion"
        Me.lblPrgVersion.Size = New System.Drawing.Size(170, 40)
        Me.lblPrgVersion.TabIndex = 23
        '
        'pctForm
        '
        Me.pctForm.Controls.Add(Me.cmdOption05)
        Me.pctForm.Controls.Add(Me.cmdOption04)
        Me.pctForm.Controls.Add(Me.cmdOption03)
        Me.pctForm.Controls.Add(Me.cmdOption02)
        Me.pctForm.Controls.Add(Me.cmdOption01)
        Me.pctForm.Controls.Add(Me.chkOption14)
        Me.pctForm.Controls.Add(Me.chkOption13)
        Me.pctForm.Controls.Add(Me.chkOption12)
        Me.pctForm.Controls.Add(Me.chkOption11)
        Me.pctForm.Controls.Add(Me.chkOption10)
        Me.pctForm.Controls.Add(Me.chkOption09)
        Me.pctForm.Controls.Add(Me.chkOption08)
        Me.pctForm.Controls.Add(Me.chkOption07)
        Me.pctForm.Controls.Add(Me.chkOption06)
        Me.pctForm.Controls.Add(Me.chkOption05)
        Me.pctForm.Controls.Add(Me.chkOption04)
        Me.pctForm.Controls.Add(Me.chkOption03)
        Me.pctForm.Controls.Add(Me.chkOption02)
        Me.pctForm.Controls.Add(Me.chkOption01)
        Me.pctForm.Controls.Add(Me.cmbOption05)
        Me.pctForm.Controls.Add(Me.lblOptionCmb05)
        Me.pctForm.Controls.Add(Me.cmbOption04)
        Me.pctForm.Controls.Add(Me.lblOptionCmb04)
        Me.pctForm.Controls.Add(Me.cmbOption03)
        Me.pctForm.Controls.Add(Me.lblOptionCmb03)
        Me.pctForm.Controls.Add(Me.cmbOption02)
        Me.pctForm.Controls.Add(Me.lblOptionCmb02)
        Me.pctForm.Controls.Add(Me.cmbOption01)
        Me.pctForm.Controls.Add(Me.lblOptionCmb01)
        Me.pctForm.Controls.Add(Me.lstOption02)
        Me.pctForm.Controls.Add(Me.lblOptionLst02)
        Me.pctForm.Controls.Add(Me.lstOption01)
        Me.pctForm.Controls.Add(Me.lblOptionLst01)
        Me.pctForm.Controls.Add(Me.txaOption03)
        Me.pctForm.Controls.Add(Me.lblOptionTxa03)
        Me.pctForm.Controls.Add(Me.txaOption02)
        Me.pctForm.Controls.Add(Me.lblOptionTxa02)
        Me.pctForm.Controls.Add(Me.txaOption01)
        Me.pctForm.Controls.Add(Me.lblOptionTxa01)
        Me.pctForm.Controls.Add(Me.cmdSelectorB4)
        Me.pctForm.Controls.Add(Me.cmdSelectorB3)
        Me.pctForm.Controls.Add(Me.cmdSelectorB2)
        Me.pctForm.Controls.Add(Me.cmdSelectorB1)
        Me.pctForm.Controls.Add(Me.cmdSelectorA4)
        Me.pctForm.Controls.Add(Me.cmdSelectorA3)
        Me.pctForm.Controls.Add(Me.cmdSelectorA2)
        Me.pctForm.Controls.Add(Me.cmdSelectorA1)
        Me.pctForm.Controls.Add(Me.txtOption14)
        Me.pctForm.Controls.Add(Me.lblOptionTxt14)
        Me.pctForm.Controls.Add(Me.txtOption13)
        Me.pctForm.Controls.Add(Me.lblOptionTxt13)
        Me.pctForm.Controls.Add(Me.txtOption12)
        Me.pctForm.Controls.Add(Me.lblOptionTxt12)
        Me.pctForm.Controls.Add(Me.txtOption11)
        Me.pctForm.Controls.Add(Me.lblOptionTxt11)
        Me.pctForm.Controls.Add(Me.txtOption10)
        Me.pctForm.Controls.Add(Me.lblOptionTxt10)
        Me.pctForm.Controls.Add(Me.txtOption09)
        Me.pctForm.Controls.Add(Me.lblOptionTxt09)
        Me.pctForm.Controls.Add(Me.txtOption08)
        Me.pctForm.Controls.Add(Me.lblOptionTxt08)
        Me.pctForm.Controls.Add(Me.txtOption07)
        Me.pctForm.Controls.Add(Me.lblOptionTxt07)
        Me.pctForm.Controls.Add(Me.txtOption06)
        Me.pctForm.Controls.Add(Me.lblOptionTxt06)
        Me.pctForm.Controls.Add(Me.txtOption05)
        Me.pctForm.Controls.Add(Me.lblOptionTxt05)
        Me.pctForm.Controls.Add(Me.txtOption04)
        Me.pctForm.Controls.Add(Me.lblOptionTxt04)
        Me.pctForm.Controls.Add(Me.txtOption03)
        Me.pctForm.Controls.Add(Me.lblOptionTxt03)
        Me.pctForm.Controls.Add(Me.txtOption02)
        Me.pctForm.Controls.Add(Me.lblOptionTxt02)
        Me.pctForm.Controls.Add(Me.txtOption01)
        Me.pctForm.Controls.Add(Me.lblOptionTxt01)
        Me.pctForm.Controls.Add(Me.cmdWatchFolder)
        Me.pctForm.Controls.Add(Me.lblWatchFld)
        Me.pctForm.Controls.Add(Me.lblStartInstruction)
        Me.pctForm.Controls.Add(Me.lblToolDescr)
        Me.pctForm.Controls.Add(Me.cmdSaveTask)
        Me.pctForm.Controls.Add(Me.cmdRemoveTask)
        Me.pctForm.Controls.Add(Me.cmdDuplicateTask)
        Me.pctForm.Controls.Add(Me.cmdRenameTask)
        Me.pctForm.Controls.Add(Me.cmdAddTask)
        Me.pctForm.Controls.Add(Me.lstTaskList)
        Me.pctForm.Controls.Add(Me.txtTaskListCapt)
        Me.pctForm.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.pctForm.Location = New System.Drawing.Point(196, 56)
        Me.pctForm.Name = "pctForm"
        Me.pctForm.Size = New System.Drawing.Size(756, 440)
        Me.pctForm.TabIndex = 24
        '
        'txtTaskListCapt
        '
        Me.txtTaskListCapt.Controls.Add(Me.Label2)
        Me.txtTaskListCapt.BackColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.txtTaskListCapt.Location = New System.Drawing.Point(8, 8)
        Me.txtTaskListCapt.Name = "txtTaskListCapt"
        Me.txtTaskListCapt.Size = New System.Drawing.Size(150, 24)
        Me.txtTaskListCapt.TabIndex = 25
        Me.txtTaskListCapt.Visible = False
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(142, 16)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Úlohy"
        '
        'lstTaskList
        '
        Me.lstTaskList.Location = New System.Drawing.Point(8, 34)
        Me.lstTaskList.Name = "lstTaskList"
        Me.lstTaskList.Size = New System.Drawing.Size(150, 264)
        Me.lstTaskList.TabIndex = 27
        Me.lstTaskList.Visible = False
        '
        'cmdAddTask
        '
        Me.cmdAddTask.Location = New System.Drawing.Point(8, 304)
        Me.cmdAddTask.Name = "cmdAddTask"
        Me.cmdAddTask.Size = New System.Drawing.Size(150, 24)
        Me.cmdAddTask.TabIndex = 28
        Me.cmdAddTask.Text = "Přidat"
        Me.cmdAddTask.UseVisualStyleBackColor = True
        Me.cmdAddTask.Visible = False
        '
        'cmdRenameTask
        '
        Me.cmdRenameTask.Location = New System.Drawing.Point(8, 330)
        Me.cmdRenameTask.Name = "cmdRenameTask"
        Me.cmdRenameTask.Size = New System.Drawing.Size(150, 24)
        Me.cmdRenameTask.TabIndex = 29
        Me.cmdRenameTask.Text = "Přejmenovat"
        Me.cmdRenameTask.UseVisualStyleBackColor = True
        Me.cmdRenameTask.Visible = False
        '
        'cmdDuplicateTask
        '
        Me.cmdDuplicateTask.Location = New System.Drawing.Point(8, 356)
        Me.cmdDuplicateTask.Name = "cmdDuplicateTask"
        Me.cmdDuplicateTask.Size = New System.Drawing.Size(150, 24)
        Me.cmdDuplicateTask.TabIndex = 30
        Me.cmdDuplicateTask.Text = "Duplikovat"
        Me.cmdDuplicateTask.UseVisualStyleBackColor = True
        Me.cmdDuplicateTask.Visible = False
        '
        'cmdRemoveTask
        '
        Me.cmdRemoveTask.Location = New System.Drawing.Point(8, 382)
        Me.cmdRemoveTask.Name = "cmdRemoveTask"
        Me.cmdRemoveTask.Size = New System.Drawing.Size(150, 24)
        Me.cmdRemoveTask.TabIndex = 31
        Me.cmdRemoveTask.Text = "Odstranit"
        Me.cmdRemoveTask.UseVisualStyleBackColor = True
        Me.cmdRemoveTask.Visible = False
        '
        'cmdSaveTask
        '
        Me.cmdSaveTask.Location = New System.Drawing.Point(8, 408)
        Me.cmdSaveTask.Name = "cmdSaveTask"
        Me.cmdSaveTask.Size = New System.Drawing.Size(150, 24)
        Me.cmdSaveTask.TabIndex = 32
        Me.cmdSaveTask.Text = "Uložit"
        Me.cmdSaveTask.UseVisualStyleBackColor = True
        Me.cmdSaveTask.Visible = False
        '
        'lblToolDescr
        '
        Me.lblToolDescr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblToolDescr.Location = New System.Drawing.Point(16, 8)
        Me.lblToolDescr.Name = "lblToolDescr"
        Me.lblToolDescr.Size = New System.Drawing.Size(624, 56)
        Me.lblToolDescr.TabIndex = 33
        '
        'lblStartInstruction
        '
        Me.lblStartInstruction.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblStartInstruction.Location = New System.Drawing.Point(16, 69)
        Me.lblStartInstruction.Name = "lblStartInstruction"
        Me.lblStartInstruction.Size = New System.Drawing.Size(724, 48)
        Me.lblStartInstruction.TabIndex = 34
        Me.lblStartInstruction.Text = "Vyberte nástroj v levém sloupci."
        '
        'lblWatchFld
        '
        Me.lblWatchFld.Location = New System.Drawing.Point(16, 124)
        Me.lblWatchFld.Name = "lblWatchFld"
        Me.lblWatchFld.Size = New System.Drawing.Size(724, 40)
        Me.lblWatchFld.TabIndex = 35
        Me.lblWatchFld.Visible = False
        '
        'cmdWatchFolder
        '
        Me.cmdWatchFolder.Location = New System.Drawing.Point(16, 170)
        Me.cmdWatchFolder.Name = "cmdWatchFolder"
        Me.cmdWatchFolder.Size = New System.Drawing.Size(180, 26)
        Me.cmdWatchFolder.TabIndex = 36
        Me.cmdWatchFolder.Text = "Sledovat složku..."
        Me.cmdWatchFolder.UseVisualStyleBackColor = True
        Me.cmdWatchFolder.Visible = False
        '
        'lblOptionTxt01
        '
        Me.lblOptionTxt01.Location = New System.Drawing.Point(169, 69)
        Me.lblOptionTxt01.Name = "lblOptionTxt01"
        Me.lblOptionTxt01.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt01.TabIndex = 37
        Me.lblOptionTxt01.Visible = False
        '
        'txtOption01
        '
        Me.txtOption01.Location = New System.Drawing.Point(265, 69)
        Me.txtOption01.Name = "txtOption01"
        Me.txtOption01.Size = New System.Drawing.Size(88, 20)
        Me.txtOption01.TabIndex = 38
        Me.txtOption01.Visible = False
        '
        'lblOptionTxt02
        '
        Me.lblOptionTxt02.Location = New System.Drawing.Point(361, 69)
        Me.lblOptionTxt02.Name = "lblOptionTxt02"
        Me.lblOptionTxt02.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt02.TabIndex = 39
        Me.lblOptionTxt02.Visible = False
        '
        'txtOption02
        '
        Me.txtOption02.Location = New System.Drawing.Point(457, 69)
        Me.txtOption02.Name = "txtOption02"
        Me.txtOption02.Size = New System.Drawing.Size(88, 20)
        Me.txtOption02.TabIndex = 40
        Me.txtOption02.Visible = False
        '
        'lblOptionTxt03
        '
        Me.lblOptionTxt03.Location = New System.Drawing.Point(553, 69)
        Me.lblOptionTxt03.Name = "lblOptionTxt03"
        Me.lblOptionTxt03.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt03.TabIndex = 41
        Me.lblOptionTxt03.Visible = False
        '
        'txtOption03
        '
        Me.txtOption03.Location = New System.Drawing.Point(649, 69)
        Me.txtOption03.Name = "txtOption03"
        Me.txtOption03.Size = New System.Drawing.Size(88, 20)
        Me.txtOption03.TabIndex = 42
        Me.txtOption03.Visible = False
        '
        'lblOptionTxt04
        '
        Me.lblOptionTxt04.Location = New System.Drawing.Point(169, 92)
        Me.lblOptionTxt04.Name = "lblOptionTxt04"
        Me.lblOptionTxt04.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt04.TabIndex = 43
        Me.lblOptionTxt04.Visible = False
        '
        'txtOption04
        '
        Me.txtOption04.Location = New System.Drawing.Point(265, 92)
        Me.txtOption04.Name = "txtOption04"
        Me.txtOption04.Size = New System.Drawing.Size(88, 20)
        Me.txtOption04.TabIndex = 44
        Me.txtOption04.Visible = False
        '
        'lblOptionTxt05
        '
        Me.lblOptionTxt05.Location = New System.Drawing.Point(361, 92)
        Me.lblOptionTxt05.Name = "lblOptionTxt05"
        Me.lblOptionTxt05.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt05.TabIndex = 45
        Me.lblOptionTxt05.Visible = False
        '
        'txtOption05
        '
        Me.txtOption05.Location = New System.Drawing.Point(457, 92)
        Me.txtOption05.Name = "txtOption05"
        Me.txtOption05.Size = New System.Drawing.Size(88, 20)
        Me.txtOption05.TabIndex = 46
        Me.txtOption05.Visible = False
        '
        'lblOptionTxt06
        '
        Me.lblOptionTxt06.Location = New System.Drawing.Point(553, 92)
        Me.lblOptionTxt06.Name = "lblOptionTxt06"
        Me.lblOptionTxt06.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt06.TabIndex = 47
        Me.lblOptionTxt06.Visible = False
        '
        'txtOption06
        '
        Me.txtOption06.Location = New System.Drawing.Point(649, 92)
        Me.txtOption06.Name = "txtOption06"
        Me.txtOption06.Size = New System.Drawing.Size(88, 20)
        Me.txtOption06.TabIndex = 48
        Me.txtOption06.Visible = False
        '
        'lblOptionTxt07
        '
        Me.lblOptionTxt07.Location = New System.Drawing.Point(169, 115)
        Me.lblOptionTxt07.Name = "lblOptionTxt07"
        Me.lblOptionTxt07.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt07.TabIndex = 49
        Me.lblOptionTxt07.Visible = False
        '
        'txtOption07
        '
        Me.txtOption07.Location = New System.Drawing.Point(265, 115)
        Me.txtOption07.Name = "txtOption07"
        Me.txtOption07.Size = New System.Drawing.Size(88, 20)
        Me.txtOption07.TabIndex = 50
        Me.txtOption07.Visible = False
        '
        'lblOptionTxt08
        '
        Me.lblOptionTxt08.Location = New System.Drawing.Point(361, 115)
        Me.lblOptionTxt08.Name = "lblOptionTxt08"
        Me.lblOptionTxt08.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt08.TabIndex = 51
        Me.lblOptionTxt08.Visible = False
        '
        'txtOption08
        '
        Me.txtOption08.Location = New System.Drawing.Point(457, 115)
        Me.txtOption08.Name = "txtOption08"
        Me.txtOption08.Size = New System.Drawing.Size(88, 20)
        Me.txtOption08.TabIndex = 52
        Me.txtOption08.Visible = False
        '
        'lblOptionTxt09
        '
        Me.lblOptionTxt09.Location = New System.Drawing.Point(553, 115)
        Me.lblOptionTxt09.Name = "lblOptionTxt09"
        Me.lblOptionTxt09.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt09.TabIndex = 53
        Me.lblOptionTxt09.Visible = False
        '
        'txtOption09
        '
        Me.txtOption09.Location = New System.Drawing.Point(649, 115)
        Me.txtOption09.Name = "txtOption09"
        Me.txtOption09.Size = New System.Drawing.Size(88, 20)
        Me.txtOption09.TabIndex = 54
        Me.txtOption09.Visible = False
        '
        'lblOptionTxt10
        '
        Me.lblOptionTxt10.Location = New System.Drawing.Point(169, 138)
        Me.lblOptionTxt10.Name = "lblOptionTxt10"
        Me.lblOptionTxt10.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt10.TabIndex = 55
        Me.lblOptionTxt10.Visible = False
        '
        'txtOption10
        '
        Me.txtOption10.Location = New System.Drawing.Point(265, 138)
        Me.txtOption10.Name = "txtOption10"
        Me.txtOption10.Size = New System.Drawing.Size(88, 20)
        Me.txtOption10.TabIndex = 56
        Me.txtOption10.Visible = False
        '
        'lblOptionTxt11
        '
        Me.lblOptionTxt11.Location = New System.Drawing.Point(361, 138)
        Me.lblOptionTxt11.Name = "lblOptionTxt11"
        Me.lblOptionTxt11.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt11.TabIndex = 57
        Me.lblOptionTxt11.Visible = False
        '
        'txtOption11
        '
        Me.txtOption11.Location = New System.Drawing.Point(457, 138)
        Me.txtOption11.Name = "txtOption11"
        Me.txtOption11.Size = New System.Drawing.Size(88, 20)
        Me.txtOption11.TabIndex = 58
        Me.txtOption11.Visible = False
        '
        'lblOptionTxt12
        '
        Me.lblOptionTxt12.Location = New System.Drawing.Point(553, 138)
        Me.lblOptionTxt12.Name = "lblOptionTxt12"
        Me.lblOptionTxt12.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt12.TabIndex = 59
        Me.lblOptionTxt12.Visible = False
        '
        'txtOption12
        '
        Me.txtOption12.Location = New System.Drawing.Point(649, 138)
        Me.txtOption12.Name = "txtOption12"
        Me.txtOption12.Size = New System.Drawing.Size(88, 20)
        Me.txtOption12.TabIndex = 60
        Me.txtOption12.Visible = False
        '
        'lblOptionTxt13
        '
        Me.lblOptionTxt13.Location = New System.Drawing.Point(169, 161)
        Me.lblOptionTxt13.Name = "lblOptionTxt13"
        Me.lblOptionTxt13.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt13.TabIndex = 61
        Me.lblOptionTxt13.Visible = False
        '
        'txtOption13
        '
        Me.txtOption13.Location = New System.Drawing.Point(265, 161)
        Me.txtOption13.Name = "txtOption13"
        Me.txtOption13.Size = New System.Drawing.Size(88, 20)
        Me.txtOption13.TabIndex = 62
        Me.txtOption13.Visible = False
        '
        'lblOptionTxt14
        '
        Me.lblOptionTxt14.Location = New System.Drawing.Point(361, 161)
        Me.lblOptionTxt14.Name = "lblOptionTxt14"
        Me.lblOptionTxt14.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxt14.TabIndex = 63
        Me.lblOptionTxt14.Visible = False
        '
        'txtOption14
        '
        Me.txtOption14.Location = New System.Drawing.Point(457, 161)
        Me.txtOption14.Name = "txtOption14"
        Me.txtOption14.Size = New System.Drawing.Size(88, 20)
        Me.txtOption14.TabIndex = 64
        Me.txtOption14.Visible = False
        '
        'cmdSelectorA1
        '
        Me.cmdSelectorA1.Location = New System.Drawing.Point(553, 161)
        Me.cmdSelectorA1.Name = "cmdSelectorA1"
        Me.cmdSelectorA1.Size = New System.Drawing.Size(32, 22)
        Me.cmdSelectorA1.TabIndex = 65
        Me.cmdSelectorA1.Text = "..."
        Me.cmdSelectorA1.UseVisualStyleBackColor = True
        Me.cmdSelectorA1.Visible = False
        '
        'cmdSelectorA2
        '
        Me.cmdSelectorA2.Location = New System.Drawing.Point(649, 161)
        Me.cmdSelectorA2.Name = "cmdSelectorA2"
        Me.cmdSelectorA2.Size = New System.Drawing.Size(32, 22)
        Me.cmdSelectorA2.TabIndex = 66
        Me.cmdSelectorA2.Text = "..."
        Me.cmdSelectorA2.UseVisualStyleBackColor = True
        Me.cmdSelectorA2.Visible = False
        '
        'cmdSelectorA3
        '
        Me.cmdSelectorA3.Location = New System.Drawing.Point(169, 184)
        Me.cmdSelectorA3.Name = "cmdSelectorA3"
        Me.cmdSelectorA3.Size = New System.Drawing.Size(32, 22)
        Me.cmdSelectorA3.TabIndex = 67
        Me.cmdSelectorA3.Text = "..."
        Me.cmdSelectorA3.UseVisualStyleBackColor = True
        Me.cmdSelectorA3.Visible = False
        '
        'cmdSelectorA4
        '
        Me.cmdSelectorA4.Location = New System.Drawing.Point(265, 184)
        Me.cmdSelectorA4.Name = "cmdSelectorA4"
        Me.cmdSelectorA4.Size = New System.Drawing.Size(32, 22)
        Me.cmdSelectorA4.TabIndex = 68
        Me.cmdSelectorA4.Text = "..."
        Me.cmdSelectorA4.UseVisualStyleBackColor = True
        Me.cmdSelectorA4.Visible = False
        '
        'cmdSelectorB1
        '
        Me.cmdSelectorB1.Location = New System.Drawing.Point(361, 184)
        Me.cmdSelectorB1.Name = "cmdSelectorB1"
        Me.cmdSelectorB1.Size = New System.Drawing.Size(32, 22)
        Me.cmdSelectorB1.TabIndex = 69
        Me.cmdSelectorB1.Text = "..."
        Me.cmdSelectorB1.UseVisualStyleBackColor = True
        Me.cmdSelectorB1.Visible = False
        '
        'cmdSelectorB2
        '
        Me.cmdSelectorB2.Location = New System.Drawing.Point(457, 184)
        Me.cmdSelectorB2.Name = "cmdSelectorB2"
        Me.cmdSelectorB2.Size = New System.Drawing.Size(32, 22)
        Me.cmdSelectorB2.TabIndex = 70
        Me.cmdSelectorB2.Text = "..."
        Me.cmdSelectorB2.UseVisualStyleBackColor = True
        Me.cmdSelectorB2.Visible = False
        '
        'cmdSelectorB3
        '
        Me.cmdSelectorB3.Location = New System.Drawing.Point(553, 184)
        Me.cmdSelectorB3.Name = "cmdSelectorB3"
        Me.cmdSelectorB3.Size = New System.Drawing.Size(32, 22)
        Me.cmdSelectorB3.TabIndex = 71
        Me.cmdSelectorB3.Text = "..."
        Me.cmdSelectorB3.UseVisualStyleBackColor = True
        Me.cmdSelectorB3.Visible = False
        '
        'cmdSelectorB4
        '
        Me.cmdSelectorB4.Location = New System.Drawing.Point(649, 184)
        Me.cmdSelectorB4.Name = "cmdSelectorB4"
        Me.cmdSelectorB4.Size = New System.Drawing.Size(32, 22)
        Me.cmdSelectorB4.TabIndex = 72
        Me.cmdSelectorB4.Text = "..."
        Me.cmdSelectorB4.UseVisualStyleBackColor = True
        Me.cmdSelectorB4.Visible = False
        '
        'lblOptionTxa01
        '
        Me.lblOptionTxa01.Location = New System.Drawing.Point(169, 207)
        Me.lblOptionTxa01.Name = "lblOptionTxa01"
        Me.lblOptionTxa01.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxa01.TabIndex = 73
        Me.lblOptionTxa01.Visible = False
        '
        'txaOption01
        '
        Me.txaOption01.AcceptsReturn = True
        Me.txaOption01.Location = New System.Drawing.Point(265, 207)
        Me.txaOption01.Multiline = True
        Me.txaOption01.Name = "txaOption01"
        Me.txaOption01.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txaOption01.Size = New System.Drawing.Size(88, 20)
        Me.txaOption01.TabIndex = 74
        Me.txaOption01.Visible = False
        '
        'lblOptionTxa02
        '
        Me.lblOptionTxa02.Location = New System.Drawing.Point(361, 207)
        Me.lblOptionTxa02.Name = "lblOptionTxa02"
        Me.lblOptionTxa02.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxa02.TabIndex = 75
        Me.lblOptionTxa02.Visible = False
        '
        'txaOption02
        '
        Me.txaOption02.AcceptsReturn = True
        Me.txaOption02.Location = New System.Drawing.Point(457, 207)
        Me.txaOption02.Multiline = True
        Me.txaOption02.Name = "txaOption02"
        Me.txaOption02.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txaOption02.Size = New System.Drawing.Size(88, 20)
        Me.txaOption02.TabIndex = 76
        Me.txaOption02.Visible = False
        '
        'lblOptionTxa03
        '
        Me.lblOptionTxa03.Location = New System.Drawing.Point(553, 207)
        Me.lblOptionTxa03.Name = "lblOptionTxa03"
        Me.lblOptionTxa03.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionTxa03.TabIndex = 77
        Me.lblOptionTxa03.Visible = False
        '
        'txaOption03
        '
        Me.txaOption03.AcceptsReturn = True
        Me.txaOption03.Location = New System.Drawing.Point(649, 207)
        Me.txaOption03.Multiline = True
        Me.txaOption03.Name = "txaOption03"
        Me.txaOption03.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txaOption03.Size = New System.Drawing.Size(88, 20)
        Me.txaOption03.TabIndex = 78
        Me.txaOption03.Visible = False
        '
        'lblOptionLst01
        '
        Me.lblOptionLst01.Location = New System.Drawing.Point(169, 230)
        Me.lblOptionLst01.Name = "lblOptionLst01"
        Me.lblOptionLst01.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionLst01.TabIndex = 79
        Me.lblOptionLst01.Visible = False
        '
        'lstOption01
        '
        Me.lstOption01.Location = New System.Drawing.Point(265, 230)
        Me.lstOption01.Name = "lstOption01"
        Me.lstOption01.Size = New System.Drawing.Size(88, 95)
        Me.lstOption01.TabIndex = 80
        Me.lstOption01.Visible = False
        '
        'lblOptionLst02
        '
        Me.lblOptionLst02.Location = New System.Drawing.Point(361, 230)
        Me.lblOptionLst02.Name = "lblOptionLst02"
        Me.lblOptionLst02.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionLst02.TabIndex = 81
        Me.lblOptionLst02.Visible = False
        '
        'lstOption02
        '
        Me.lstOption02.Location = New System.Drawing.Point(457, 230)
        Me.lstOption02.Name = "lstOption02"
        Me.lstOption02.Size = New System.Drawing.Size(88, 95)
        Me.lstOption02.TabIndex = 82
        Me.lstOption02.Visible = False
        '
        'lblOptionCmb01
        '
        Me.lblOptionCmb01.Location = New System.Drawing.Point(553, 230)
        Me.lblOptionCmb01.Name = "lblOptionCmb01"
        Me.lblOptionCmb01.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionCmb01.TabIndex = 83
        Me.lblOptionCmb01.Visible = False
        '
        'cmbOption01
        '
        Me.cmbOption01.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOption01.Location = New System.Drawing.Point(649, 230)
        Me.cmbOption01.Name = "cmbOption01"
        Me.cmbOption01.Size = New System.Drawing.Size(88, 21)
        Me.cmbOption01.TabIndex = 84
        Me.cmbOption01.Visible = False
        '
        'lblOptionCmb02
        '
        Me.lblOptionCmb02.Location = New System.Drawing.Point(169, 253)
        Me.lblOptionCmb02.Name = "lblOptionCmb02"
        Me.lblOptionCmb02.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionCmb02.TabIndex = 85
        Me.lblOptionCmb02.Visible = False
        '
        'cmbOption02
        '
        Me.cmbOption02.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOption02.Location = New System.Drawing.Point(265, 253)
        Me.cmbOption02.Name = "cmbOption02"
        Me.cmbOption02.Size = New System.Drawing.Size(88, 21)
        Me.cmbOption02.TabIndex = 86
        Me.cmbOption02.Visible = False
        '
        'lblOptionCmb03
        '
        Me.lblOptionCmb03.Location = New System.Drawing.Point(361, 253)
        Me.lblOptionCmb03.Name = "lblOptionCmb03"
        Me.lblOptionCmb03.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionCmb03.TabIndex = 87
        Me.lblOptionCmb03.Visible = False
        '
        'cmbOption03
        '
        Me.cmbOption03.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOption03.Location = New System.Drawing.Point(457, 253)
        Me.cmbOption03.Name = "cmbOption03"
        Me.cmbOption03.Size = New System.Drawing.Size(88, 21)
        Me.cmbOption03.TabIndex = 88
        Me.cmbOption03.Visible = False
        '
        'lblOptionCmb04
        '
        Me.lblOptionCmb04.Location = New System.Drawing.Point(553, 253)
        Me.lblOptionCmb04.Name = "lblOptionCmb04"
        Me.lblOptionCmb04.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionCmb04.TabIndex = 89
        Me.lblOptionCmb04.Visible = False
        '
        'cmbOption04
        '
        Me.cmbOption04.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOption04.Location = New System.Drawing.Point(649, 253)
        Me.cmbOption04.Name = "cmbOption04"
        Me.cmbOption04.Size = New System.Drawing.Size(88, 21)
        Me.cmbOption04.TabIndex = 90
        Me.cmbOption04.Visible = False
        '
        'lblOptionCmb05
        '
        Me.lblOptionCmb05.Location = New System.Drawing.Point(169, 276)
        Me.lblOptionCmb05.Name = "lblOptionCmb05"
        Me.lblOptionCmb05.Size = New System.Drawing.Size(88, 17)
        Me.lblOptionCmb05.TabIndex = 91
        Me.lblOptionCmb05.Visible = False
        '
        'cmbOption05
        '
        Me.cmbOption05.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOption05.Location = New System.Drawing.Point(265, 276)
        Me.cmbOption05.Name = "cmbOption05"
        Me.cmbOption05.Size = New System.Drawing.Size(88, 21)
        Me.cmbOption05.TabIndex = 92
        Me.cmbOption05.Visible = False
        '
        'chkOption01
        '
        Me.chkOption01.Location = New System.Drawing.Point(361, 276)
        Me.chkOption01.Name = "chkOption01"
        Me.chkOption01.Size = New System.Drawing.Size(88, 19)
        Me.chkOption01.TabIndex = 93
        Me.chkOption01.Visible = False
        '
        'chkOption02
        '
        Me.chkOption02.Location = New System.Drawing.Point(457, 276)
        Me.chkOption02.Name = "chkOption02"
        Me.chkOption02.Size = New System.Drawing.Size(88, 19)
        Me.chkOption02.TabIndex = 94
        Me.chkOption02.Visible = False
        '
        'chkOption03
        '
        Me.chkOption03.Location = New System.Drawing.Point(553, 276)
        Me.chkOption03.Name = "chkOption03"
        Me.chkOption03.Size = New System.Drawing.Size(88, 19)
        Me.chkOption03.TabIndex = 95
        Me.chkOption03.Visible = False
        '
        'chkOption04
        '
        Me.chkOption04.Location = New System.Drawing.Point(649, 276)
        Me.chkOption04.Name = "chkOption04"
        Me.chkOption04.Size = New System.Drawing.Size(88, 19)
        Me.chkOption04.TabIndex = 96
        Me.chkOption04.Visible = False
        '
        'chkOption05
        '
        Me.chkOption05.Location = New System.Drawing.Point(169, 299)
        Me.chkOption05.Name = "chkOption05"
        Me.chkOption05.Size = New System.Drawing.Size(88, 19)
        Me.chkOption05.TabIndex = 97
        Me.chkOption05.Visible = False
        '
        'chkOption06
        '
        Me.chkOption06.Location = New System.Drawing.Point(265, 299)
        Me.chkOption06.Name = "chkOption06"
        Me.chkOption06.Size = New System.Drawing.Size(88, 19)
        Me.chkOption06.TabIndex = 98
        Me.chkOption06.Visible = False
        '
        'chkOption07
        '
        Me.chkOption07.Location = New System.Drawing.Point(361, 299)
        Me.chkOption07.Name = "chkOption07"
        Me.chkOption07.Size = New System.Drawing.Size(88, 19)
        Me.chkOption07.TabIndex = 99
        Me.chkOption07.Visible = False
        '
        'chkOption08
        '
        Me.chkOption08.Location = New System.Drawing.Point(457, 299)
        Me.chkOption08.Name = "chkOption08"
        Me.chkOption08.Size = New System.Drawing.Size(88, 19)
        Me.chkOption08.TabIndex = 100
        Me.chkOption08.Visible = False
        '
        'chkOption09
        '
        Me.chkOption09.Location = New System.Drawing.Point(553, 299)
        Me.chkOption09.Name = "chkOption09"
        Me.chkOption09.Size = New System.Drawing.Size(88, 19)
        Me.chkOption09.TabIndex = 101
        Me.chkOption09.Visible = False
        '
        'chkOption10
        '
        Me.chkOption10.Location = New System.Drawing.Point(649, 299)
        Me.chkOption10.Name = "chkOption10"
        Me.chkOption10.Size = New System.Drawing.Size(88, 19)
        Me.chkOption10.TabIndex = 102
        Me.chkOption10.Visible = False
        '
        'chkOption11
        '
        Me.chkOption11.Location = New System.Drawing.Point(169, 322)
        Me.chkOption11.Name = "chkOption11"
        Me.chkOption11.Size = New System.Drawing.Size(88, 19)
        Me.chkOption11.TabIndex = 103
        Me.chkOption11.Visible = False
        '
        'chkOption12
        '
        Me.chkOption12.Location = New System.Drawing.Point(265, 322)
        Me.chkOption12.Name = "chkOption12"
        Me.chkOption12.Size = New System.Drawing.Size(88, 19)
        Me.chkOption12.TabIndex = 104
        Me.chkOption12.Visible = False
        '
        'chkOption13
        '
        Me.chkOption13.Location = New System.Drawing.Point(361, 322)
        Me.chkOption13.Name = "chkOption13"
        Me.chkOption13.Size = New System.Drawing.Size(88, 19)
        Me.chkOption13.TabIndex = 105
        Me.chkOption13.Visible = False
        '
        'chkOption14
        '
        Me.chkOption14.Location = New System.Drawing.Point(457, 322)
        Me.chkOption14.Name = "chkOption14"
        Me.chkOption14.Size = New System.Drawing.Size(88, 19)
        Me.chkOption14.TabIndex = 106
        Me.chkOption14.Visible = False
        '
        'cmdOption01
        '
        Me.cmdOption01.Location = New System.Drawing.Point(553, 322)
        Me.cmdOption01.Name = "cmdOption01"
        Me.cmdOption01.Size = New System.Drawing.Size(32, 22)
        Me.cmdOption01.TabIndex = 107
        Me.cmdOption01.UseVisualStyleBackColor = True
        Me.cmdOption01.Visible = False
        '
        'cmdOption02
        '
        Me.cmdOption02.Location = New System.Drawing.Point(649, 322)
        Me.cmdOption02.Name = "cmdOption02"
        Me.cmdOption02.Size = New System.Drawing.Size(32, 22)
        Me.cmdOption02.TabIndex = 108
        Me.cmdOption02.UseVisualStyleBackColor = True
        Me.cmdOption02.Visible = False
        '
        'cmdOption03
        '
        Me.cmdOption03.Location = New System.Drawing.Point(169, 345)
        Me.cmdOption03.Name = "cmdOption03"
        Me.cmdOption03.Size = New System.Drawing.Size(32, 22)
        Me.cmdOption03.TabIndex = 109
        Me.cmdOption03.UseVisualStyleBackColor = True
        Me.cmdOption03.Visible = False
        '
        'cmdOption04
        '
        Me.cmdOption04.Location = New System.Drawing.Point(265, 345)
        Me.cmdOption04.Name = "cmdOption04"
        Me.cmdOption04.Size = New System.Drawing.Size(32, 22)
        Me.cmdOption04.TabIndex = 110
        Me.cmdOption04.UseVisualStyleBackColor = True
        Me.cmdOption04.Visible = False
        '
        'cmdOption05
        '
        Me.cmdOption05.Location = New System.Drawing.Point(361, 345)
        Me.cmdOption05.Name = "cmdOption05"
        Me.cmdOption05.Size = New System.Drawing.Size(32, 22)
        Me.cmdOption05.TabIndex = 111
        Me.cmdOption05.UseVisualStyleBackColor = True
        Me.cmdOption05.Visible = False
        '
        'lblInfoCaption
        '
        Me.lblInfoCaption.ForeColor = System.Drawing.Color.White
        Me.lblInfoCaption.Location = New System.Drawing.Point(196, 500)
        Me.lblInfoCaption.Name = "lblInfoCaption"
        Me.lblInfoCaption.Size = New System.Drawing.Size(200, 16)
        Me.lblInfoCaption.TabIndex = 112
        Me.lblInfoCaption.Text = "Informace:"
        '
        'lblInfo
        '
        Me.lblInfo.ForeColor = System.Drawing.Color.White
        Me.lblInfo.Location = New System.Drawing.Point(196, 518)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(756, 112)
        Me.lblInfo.TabIndex = 113
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmTools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(960, 640)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblInfoCaption)
        Me.Controls.Add(Me.pctForm)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmTools"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Nástroje"
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pctForm.ResumeLayout(False)
        Me.txtTaskListCapt.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents cmbServerList As System.Windows.Forms.ComboBox
    Public WithEvents cmdGenSettings As System.Windows.Forms.Button
    Public WithEvents chkWriteProtocolFile As System.Windows.Forms.CheckBox
    Public WithEvents chkOption12 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption11 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption01 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption02 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption03 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption04 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption05 As System.Windows.Forms.CheckBox
    Public WithEvents cmdSaveTask As System.Windows.Forms.Button
    Public WithEvents txaOption03 As System.Windows.Forms.TextBox
    Public WithEvents txaOption02 As System.Windows.Forms.TextBox
    Public WithEvents txaOption01 As System.Windows.Forms.TextBox
    Public WithEvents chkOption10 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption09 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption08 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption07 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption06 As System.Windows.Forms.CheckBox
    Public WithEvents lstTaskList As System.Windows.Forms.ListBox
    Public WithEvents txtOption12 As System.Windows.Forms.TextBox
    Public WithEvents txtOption11 As System.Windows.Forms.TextBox
    Public WithEvents cmbOption05 As System.Windows.Forms.ComboBox
    Public WithEvents cmbOption04 As System.Windows.Forms.ComboBox
    Public WithEvents cmbOption03 As System.Windows.Forms.ComboBox
    Public WithEvents cmbOption02 As System.Windows.Forms.ComboBox
    Public WithEvents cmbOption01 As System.Windows.Forms.ComboBox
    Public WithEvents lstOption02 As System.Windows.Forms.ListBox
    Public WithEvents lstOption01 As System.Windows.Forms.ListBox
    Public WithEvents txtOption10 As System.Windows.Forms.TextBox
    Public WithEvents txtOption09 As System.Windows.Forms.TextBox
    Public WithEvents txtOption08 As System.Windows.Forms.TextBox
    Public WithEvents txtOption07 As System.Windows.Forms.TextBox
    Public WithEvents txtOption06 As System.Windows.Forms.TextBox
    Public WithEvents txtOption05 As System.Windows.Forms.TextBox
    Public WithEvents txtOption04 As System.Windows.Forms.TextBox
    Public WithEvents txtOption03 As System.Windows.Forms.TextBox
    Public WithEvents txtOption02 As System.Windows.Forms.TextBox
    Public WithEvents cmdOption05 As System.Windows.Forms.Button
    Public WithEvents cmdOption04 As System.Windows.Forms.Button
    Public WithEvents cmdOption03 As System.Windows.Forms.Button
    Public WithEvents cmdOption02 As System.Windows.Forms.Button
    Public WithEvents cmdOption01 As System.Windows.Forms.Button
    Public WithEvents txtOption01 As System.Windows.Forms.TextBox
    Public WithEvents lblOptionTxa01 As System.Windows.Forms.Label
    Public WithEvents lblOptionTxa02 As System.Windows.Forms.Label
End Class
