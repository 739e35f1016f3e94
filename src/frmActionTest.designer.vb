<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActionTest
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents cmdDoNext As System.Windows.Forms.Button
    Public WithEvents cmdChange As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents cmdToolSaveFile As System.Windows.Forms.Button
    Public WithEvents cmdRemoveFolder As System.Windows.Forms.Button
    Public WithEvents cmdNewProcedFolder As System.Windows.Forms.Button
    Public WithEvents cmdActRegister As System.Windows.Forms.Button
    Public WithEvents lstActions As System.Windows.Forms.ListBox
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents txtNotes As System.Windows.Forms.TextBox
    Public WithEvents txtLabel As System.Windows.Forms.TextBox
    Public WithEvents lstActSteps As System.Windows.Forms.ListBox
    Public WithEvents lblNotes As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblActStepList As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActionTest))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lstActions = New System.Windows.Forms.ListBox()
        Me.btnSplitActionTester = New System.Windows.Forms.Button()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.lstActSteps = New System.Windows.Forms.ListBox()
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblActStepList = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdDoNext = New System.Windows.Forms.Button()
        Me.cmdChange = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdToolSaveFile = New System.Windows.Forms.Button()
        Me.cmdRemoveFolder = New System.Windows.Forms.Button()
        Me.cmdNewProcedFolder = New System.Windows.Forms.Button()
        Me.cmdActRegister = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmdActAreas = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstActions
        '
        Me.lstActions.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lstActions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstActions.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstActions.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lstActions.ItemHeight = 16
        Me.lstActions.Location = New System.Drawing.Point(11, 34)
        Me.lstActions.Margin = New System.Windows.Forms.Padding(4)
        Me.lstActions.Name = "lstActions"
        Me.lstActions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstActions.Size = New System.Drawing.Size(278, 642)
        Me.lstActions.Sorted = True
        Me.lstActions.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.lstActions, "Seznam je vytvářen na základě složek umístěných v //action/_styles")
        '
        'btnSplitActionTester
        '
        Me.btnSplitActionTester.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSplitActionTester.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSplitActionTester.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnSplitActionTester.FlatAppearance.BorderSize = 0
        Me.btnSplitActionTester.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.btnSplitActionTester.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnSplitActionTester.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSplitActionTester.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnSplitActionTester.Image = My.Resources.Resources.actiontester_btn_32
        Me.btnSplitActionTester.Location = New System.Drawing.Point(586, 687)
        Me.btnSplitActionTester.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSplitActionTester.Name = "btnSplitActionTester"
        Me.btnSplitActionTester.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSplitActionTester.Size = New System.Drawing.Size(34, 34)
        Me.btnSplitActionTester.TabIndex = 268
        Me.ToolTip1.SetToolTip(Me.btnSplitActionTester, "Server Action Substeps Tester")
        Me.btnSplitActionTester.UseVisualStyleBackColor = False
        '
        'txtNotes
        '
        Me.txtNotes.AcceptsReturn = True
        Me.txtNotes.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtNotes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNotes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNotes.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtNotes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNotes.Location = New System.Drawing.Point(320, 405)
        Me.txtNotes.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNotes.MaxLength = 0
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(582, 270)
        Me.txtNotes.TabIndex = 8
        '
        'txtLabel
        '
        Me.txtLabel.AcceptsReturn = True
        Me.txtLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtLabel.Location = New System.Drawing.Point(320, 43)
        Me.txtLabel.Margin = New System.Windows.Forms.Padding(4)
        Me.txtLabel.MaxLength = 0
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLabel.Size = New System.Drawing.Size(361, 22)
        Me.txtLabel.TabIndex = 3
        '
        'lstActSteps
        '
        Me.lstActSteps.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lstActSteps.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstActSteps.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstActSteps.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lstActSteps.ItemHeight = 16
        Me.lstActSteps.Location = New System.Drawing.Point(320, 116)
        Me.lstActSteps.Margin = New System.Windows.Forms.Padding(4)
        Me.lstActSteps.Name = "lstActSteps"
        Me.lstActSteps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstActSteps.Size = New System.Drawing.Size(571, 210)
        Me.lstActSteps.TabIndex = 5
        '
        'lblNotes
        '
        Me.lblNotes.BackColor = System.Drawing.Color.White
        Me.lblNotes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNotes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblNotes.Location = New System.Drawing.Point(320, 380)
        Me.lblNotes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNotes.Size = New System.Drawing.Size(172, 21)
        Me.lblNotes.TabIndex = 6
        Me.lblNotes.Text = "Pozná&mky k proceduře:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(11, 10)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(151, 21)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "&Dostupné procedury:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(316, 20)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(161, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "&Název procedury:"
        '
        'lblActStepList
        '
        Me.lblActStepList.BackColor = System.Drawing.Color.White
        Me.lblActStepList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblActStepList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblActStepList.Location = New System.Drawing.Point(316, 91)
        Me.lblActStepList.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblActStepList.Name = "lblActStepList"
        Me.lblActStepList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblActStepList.Size = New System.Drawing.Size(215, 21)
        Me.lblActStepList.TabIndex = 4
        Me.lblActStepList.Text = "&Seznam kroků procedury:"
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
        Me.cmdClose.Location = New System.Drawing.Point(810, 689)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(92, 31)
        Me.cmdClose.TabIndex = 7
        Me.cmdClose.Text = "Zavřít"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdDoNext
        '
        Me.cmdDoNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdDoNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDoNext.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdDoNext.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdDoNext.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdDoNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDoNext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdDoNext.Location = New System.Drawing.Point(693, 334)
        Me.cmdDoNext.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdDoNext.Name = "cmdDoNext"
        Me.cmdDoNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDoNext.Size = New System.Drawing.Size(199, 31)
        Me.cmdDoNext.TabIndex = 13
        Me.cmdDoNext.Text = ">> Provést krok"
        Me.cmdDoNext.UseVisualStyleBackColor = False
        '
        'cmdChange
        '
        Me.cmdChange.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdChange.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdChange.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdChange.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdChange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdChange.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdChange.Location = New System.Drawing.Point(437, 334)
        Me.cmdChange.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChange.Size = New System.Drawing.Size(113, 31)
        Me.cmdChange.TabIndex = 11
        Me.cmdChange.Text = "Upravit krok ..."
        Me.cmdChange.UseVisualStyleBackColor = False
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
        Me.cmdAdd.Location = New System.Drawing.Point(320, 334)
        Me.cmdAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(113, 31)
        Me.cmdAdd.TabIndex = 10
        Me.cmdAdd.Text = "Přidat krok ..."
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdToolSaveFile
        '
        Me.cmdToolSaveFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdToolSaveFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdToolSaveFile.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdToolSaveFile.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdToolSaveFile.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdToolSaveFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdToolSaveFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.139131!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdToolSaveFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdToolSaveFile.Location = New System.Drawing.Point(673, 689)
        Me.cmdToolSaveFile.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdToolSaveFile.Name = "cmdToolSaveFile"
        Me.cmdToolSaveFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdToolSaveFile.Size = New System.Drawing.Size(129, 31)
        Me.cmdToolSaveFile.TabIndex = 9
        Me.cmdToolSaveFile.Text = "Uložit"
        Me.cmdToolSaveFile.UseVisualStyleBackColor = False
        '
        'cmdRemoveFolder
        '
        Me.cmdRemoveFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdRemoveFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemoveFolder.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdRemoveFolder.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdRemoveFolder.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdRemoveFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRemoveFolder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdRemoveFolder.Location = New System.Drawing.Point(155, 689)
        Me.cmdRemoveFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdRemoveFolder.Name = "cmdRemoveFolder"
        Me.cmdRemoveFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemoveFolder.Size = New System.Drawing.Size(135, 31)
        Me.cmdRemoveFolder.TabIndex = 15
        Me.cmdRemoveFolder.Text = "Odstranit"
        Me.cmdRemoveFolder.UseVisualStyleBackColor = False
        '
        'cmdNewProcedFolder
        '
        Me.cmdNewProcedFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdNewProcedFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNewProcedFolder.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdNewProcedFolder.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdNewProcedFolder.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdNewProcedFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdNewProcedFolder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdNewProcedFolder.Location = New System.Drawing.Point(11, 689)
        Me.cmdNewProcedFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdNewProcedFolder.Name = "cmdNewProcedFolder"
        Me.cmdNewProcedFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNewProcedFolder.Size = New System.Drawing.Size(135, 31)
        Me.cmdNewProcedFolder.TabIndex = 14
        Me.cmdNewProcedFolder.Text = "Nová ..."
        Me.cmdNewProcedFolder.UseVisualStyleBackColor = False
        '
        'cmdActRegister
        '
        Me.cmdActRegister.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdActRegister.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdActRegister.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdActRegister.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdActRegister.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdActRegister.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdActRegister.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdActRegister.Location = New System.Drawing.Point(320, 689)
        Me.cmdActRegister.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdActRegister.Name = "cmdActRegister"
        Me.cmdActRegister.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdActRegister.Size = New System.Drawing.Size(137, 31)
        Me.cmdActRegister.TabIndex = 16
        Me.cmdActRegister.Text = "Registrace akcí..."
        Me.cmdActRegister.UseVisualStyleBackColor = False
        '
        'cmdRemove
        '
        Me.cmdRemove.AutoSize = True
        Me.cmdRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemove.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdRemove.Location = New System.Drawing.Point(555, 334)
        Me.cmdRemove.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemove.Size = New System.Drawing.Size(129, 31)
        Me.cmdRemove.TabIndex = 12
        Me.cmdRemove.Text = "Odstranit krok ..."
        Me.cmdRemove.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.replication_quavarel_64
        Me.PictureBox1.Location = New System.Drawing.Point(760, 15)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(85, 79)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 267
        Me.PictureBox1.TabStop = False
        '
        'cmdActAreas
        '
        Me.cmdActAreas.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdActAreas.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdActAreas.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdActAreas.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdActAreas.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdActAreas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdActAreas.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdActAreas.Location = New System.Drawing.Point(465, 689)
        Me.cmdActAreas.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdActAreas.Name = "cmdActAreas"
        Me.cmdActAreas.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdActAreas.Size = New System.Drawing.Size(113, 31)
        Me.cmdActAreas.TabIndex = 269
        Me.cmdActAreas.Text = "Oblasti..."
        Me.cmdActAreas.UseVisualStyleBackColor = False
        '
        'frmActionTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(921, 732)
        Me.Controls.Add(Me.cmdActAreas)
        Me.Controls.Add(Me.btnSplitActionTester)
        Me.Controls.Add(Me.cmdDoNext)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdChange)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdToolSaveFile)
        Me.Controls.Add(Me.cmdRemoveFolder)
        Me.Controls.Add(Me.cmdNewProcedFolder)
        Me.Controls.Add(Me.cmdActRegister)
        Me.Controls.Add(Me.lstActions)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.lstActSteps)
        Me.Controls.Add(Me.lblNotes)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblActStepList)
        Me.Controls.Add(Me.PictureBox1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActionTest"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Testování transformačních procedur"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents cmdRemove As System.Windows.Forms.Button
    Public WithEvents btnSplitActionTester As System.Windows.Forms.Button
    Public WithEvents cmdActAreas As System.Windows.Forms.Button
End Class
