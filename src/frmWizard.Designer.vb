<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWizard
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
    Friend WithEvents lblMainCaption As System.Windows.Forms.Label
    Friend WithEvents cmdPrevious As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents Check2 As System.Windows.Forms.CheckBox
    Friend WithEvents Check3 As System.Windows.Forms.CheckBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Combo1 As System.Windows.Forms.ComboBox
    Friend WithEvents List1 As System.Windows.Forms.ListBox
    Friend WithEvents List3 As System.Windows.Forms.ListBox
    Friend WithEvents List4Courier As System.Windows.Forms.ListBox
    Friend WithEvents lblList4Caption As System.Windows.Forms.Label
    Friend WithEvents CheckList1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Image2 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdDetail As System.Windows.Forms.Button
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdStartDoing As System.Windows.Forms.Button
    Friend WithEvents cmdInterupt As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblMainCaption = New System.Windows.Forms.Label()
        Me.cmdPrevious = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.List1 = New System.Windows.Forms.ListBox()
        Me.List3 = New System.Windows.Forms.ListBox()
        Me.List4Courier = New System.Windows.Forms.ListBox()
        Me.lblList4Caption = New System.Windows.Forms.Label()
        Me.CheckList1 = New System.Windows.Forms.CheckedListBox()
        Me.Image2 = New System.Windows.Forms.PictureBox()
        Me.cmdDetail = New System.Windows.Forms.Button()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.cmdStartDoing = New System.Windows.Forms.Button()
        Me.cmdInterupt = New System.Windows.Forms.Button()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMainCaption
        '
        Me.lblMainCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblMainCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblMainCaption.Location = New System.Drawing.Point(198, 10)
        Me.lblMainCaption.Name = "lblMainCaption"
        Me.lblMainCaption.Size = New System.Drawing.Size(460, 30)
        Me.lblMainCaption.TabIndex = 0
        '
        'cmdPrevious
        '
        Me.cmdPrevious.Location = New System.Drawing.Point(312, 400)
        Me.cmdPrevious.Name = "cmdPrevious"
        Me.cmdPrevious.Size = New System.Drawing.Size(110, 28)
        Me.cmdPrevious.TabIndex = 20
        Me.cmdPrevious.Text = "< Back"
        Me.cmdPrevious.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(430, 400)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(110, 28)
        Me.cmdNext.TabIndex = 21
        Me.cmdNext.Text = "Next >"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(548, 400)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(110, 28)
        Me.cmdClose.TabIndex = 22
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(198, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(460, 67)
        Me.Label1.TabIndex = 1
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(198, 116)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(460, 96)
        Me.Label2.TabIndex = 2
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(198, 267)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(460, 60)
        Me.Label3.TabIndex = 3
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(204, 225)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Visible = False
        '
        'Check1
        '
        Me.Check1.Location = New System.Drawing.Point(213, 178)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(267, 17)
        Me.Check1.TabIndex = 5
        Me.Check1.Visible = False
        '
        'Check2
        '
        Me.Check2.Location = New System.Drawing.Point(213, 195)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(267, 17)
        Me.Check2.TabIndex = 6
        Me.Check2.Visible = False
        '
        'Check3
        '
        Me.Check3.Location = New System.Drawing.Point(213, 211)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(267, 17)
        Me.Check3.TabIndex = 7
        Me.Check3.Visible = False
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(293, 221)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(100, 20)
        Me.Text1.TabIndex = 8
        Me.Text1.Visible = False
        '
        'Combo1
        '
        Me.Combo1.Location = New System.Drawing.Point(198, 105)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(230, 21)
        Me.Combo1.TabIndex = 9
        Me.Combo1.Visible = False
        '
        'List1
        '
        Me.List1.IntegralHeight = False
        Me.List1.Location = New System.Drawing.Point(198, 159)
        Me.List1.Name = "List1"
        Me.List1.Size = New System.Drawing.Size(460, 95)
        Me.List1.TabIndex = 10
        Me.List1.Visible = False
        '
        'List3
        '
        Me.List3.IntegralHeight = False
        Me.List3.Location = New System.Drawing.Point(198, 120)
        Me.List3.Name = "List3"
        Me.List3.Size = New System.Drawing.Size(460, 160)
        Me.List3.TabIndex = 11
        Me.List3.Visible = False
        '
        'List4Courier
        '
        Me.List4Courier.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.List4Courier.IntegralHeight = False
        Me.List4Courier.Location = New System.Drawing.Point(390, 110)
        Me.List4Courier.Name = "List4Courier"
        Me.List4Courier.Size = New System.Drawing.Size(270, 180)
        Me.List4Courier.TabIndex = 12
        Me.List4Courier.Visible = False
        '
        'lblList4Caption
        '
        Me.lblList4Caption.Location = New System.Drawing.Point(390, 95)
        Me.lblList4Caption.Name = "lblList4Caption"
        Me.lblList4Caption.Size = New System.Drawing.Size(270, 15)
        Me.lblList4Caption.TabIndex = 13
        Me.lblList4Caption.Visible = False
        '
        'CheckList1
        '
        Me.CheckList1.IntegralHeight = False
        Me.CheckList1.Location = New System.Drawing.Point(198, 93)
        Me.CheckList1.Name = "CheckList1"
        Me.CheckList1.Size = New System.Drawing.Size(460, 160)
        Me.CheckList1.TabIndex = 14
        Me.CheckList1.Visible = False
        '
        'Image2
        '
        Me.Image2.Location = New System.Drawing.Point(198, 120)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(307, 155)
        Me.Image2.TabIndex = 15
        Me.Image2.TabStop = False
        Me.Image2.Visible = False
        '
        'cmdDetail
        '
        Me.cmdDetail.Location = New System.Drawing.Point(480, 178)
        Me.cmdDetail.Name = "cmdDetail"
        Me.cmdDetail.Size = New System.Drawing.Size(110, 28)
        Me.cmdDetail.TabIndex = 16
        Me.cmdDetail.Text = "Detail..."
        Me.cmdDetail.UseVisualStyleBackColor = True
        Me.cmdDetail.Visible = False
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(548, 195)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(110, 28)
        Me.cmdBrowse.TabIndex = 17
        Me.cmdBrowse.Text = "Browse..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        Me.cmdBrowse.Visible = False
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(430, 267)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(110, 28)
        Me.cmdAdd.TabIndex = 18
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = True
        Me.cmdAdd.Visible = False
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(548, 267)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(110, 28)
        Me.cmdRemove.TabIndex = 19
        Me.cmdRemove.Text = "Remove"
        Me.cmdRemove.UseVisualStyleBackColor = True
        Me.cmdRemove.Visible = False
        '
        'cmdStartDoing
        '
        Me.cmdStartDoing.Location = New System.Drawing.Point(198, 93)
        Me.cmdStartDoing.Name = "cmdStartDoing"
        Me.cmdStartDoing.Size = New System.Drawing.Size(180, 23)
        Me.cmdStartDoing.TabIndex = 23
        Me.cmdStartDoing.Text = "Start"
        Me.cmdStartDoing.UseVisualStyleBackColor = True
        Me.cmdStartDoing.Visible = False
        '
        'cmdInterupt
        '
        Me.cmdInterupt.Location = New System.Drawing.Point(220, 352)
        Me.cmdInterupt.Name = "cmdInterupt"
        Me.cmdInterupt.Size = New System.Drawing.Size(110, 28)
        Me.cmdInterupt.TabIndex = 24
        Me.cmdInterupt.Text = "Interrupt"
        Me.cmdInterupt.UseVisualStyleBackColor = True
        Me.cmdInterupt.Visible = False
        '
        'frmWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(670, 440)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.List1)
        Me.Controls.Add(Me.List3)
        Me.Controls.Add(Me.List4Courier)
        Me.Controls.Add(Me.CheckList1)
        Me.Controls.Add(Me.cmdDetail)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdStartDoing)
        Me.Controls.Add(Me.cmdInterupt)
        Me.Controls.Add(Me.cmdPrevious)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.Image2)
        Me.Controls.Add(Me.lblList4Caption)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblMainCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wizard"
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
