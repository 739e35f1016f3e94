<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmXdsViewer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmXdsViewer))
        Me.panTop = New System.Windows.Forms.Panel()
        Me.sptMain = New System.Windows.Forms.SplitContainer()
        Me.webXdsView = New System.Windows.Forms.WebBrowser()
        Me.tbcBottom = New System.Windows.Forms.TabControl()
        Me.tpgErrorLog = New System.Windows.Forms.TabPage()
        Me.tpgAnalyse = New System.Windows.Forms.TabPage()
        Me.grdErrors = New System.Windows.Forms.DataGridView()
        Me.colDateTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colClassProcess = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.sptMain.Panel1.SuspendLayout()
        Me.sptMain.Panel2.SuspendLayout()
        Me.sptMain.SuspendLayout()
        Me.tbcBottom.SuspendLayout()
        Me.tpgErrorLog.SuspendLayout()
        CType(Me.grdErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panTop
        '
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(1239, 31)
        Me.panTop.TabIndex = 0
        '
        'sptMain
        '
        Me.sptMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sptMain.Location = New System.Drawing.Point(0, 31)
        Me.sptMain.Name = "sptMain"
        Me.sptMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sptMain.Panel1
        '
        Me.sptMain.Panel1.Controls.Add(Me.webXdsView)
        '
        'sptMain.Panel2
        '
        Me.sptMain.Panel2.Controls.Add(Me.tbcBottom)
        Me.sptMain.Size = New System.Drawing.Size(1239, 633)
        Me.sptMain.SplitterDistance = 428
        Me.sptMain.TabIndex = 1
        '
        'webXdsView
        '
        Me.webXdsView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webXdsView.Location = New System.Drawing.Point(0, 0)
        Me.webXdsView.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webXdsView.Name = "webXdsView"
        Me.webXdsView.Size = New System.Drawing.Size(1239, 428)
        Me.webXdsView.TabIndex = 0
        '
        'tbcBottom
        '
        Me.tbcBottom.Controls.Add(Me.tpgErrorLog)
        Me.tbcBottom.Controls.Add(Me.tpgAnalyse)
        Me.tbcBottom.Controls.Add(Me.TabPage1)
        Me.tbcBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcBottom.Location = New System.Drawing.Point(0, 0)
        Me.tbcBottom.Name = "tbcBottom"
        Me.tbcBottom.SelectedIndex = 0
        Me.tbcBottom.Size = New System.Drawing.Size(1239, 201)
        Me.tbcBottom.TabIndex = 0
        '
        'tpgErrorLog
        '
        Me.tpgErrorLog.Controls.Add(Me.grdErrors)
        Me.tpgErrorLog.Location = New System.Drawing.Point(4, 22)
        Me.tpgErrorLog.Name = "tpgErrorLog"
        Me.tpgErrorLog.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgErrorLog.Size = New System.Drawing.Size(1231, 175)
        Me.tpgErrorLog.TabIndex = 0
        Me.tpgErrorLog.Text = "Historie chyb verze"
        Me.tpgErrorLog.UseVisualStyleBackColor = True
        '
        'tpgAnalyse
        '
        Me.tpgAnalyse.Location = New System.Drawing.Point(4, 22)
        Me.tpgAnalyse.Name = "tpgAnalyse"
        Me.tpgAnalyse.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgAnalyse.Size = New System.Drawing.Size(1231, 175)
        Me.tpgAnalyse.TabIndex = 1
        Me.tpgAnalyse.Text = "Seznam nekompletních"
        Me.tpgAnalyse.UseVisualStyleBackColor = True
        '
        'grdErrors
        '
        Me.grdErrors.AllowUserToAddRows = False
        Me.grdErrors.AllowUserToDeleteRows = False
        Me.grdErrors.AllowUserToOrderColumns = True
        Me.grdErrors.AllowUserToResizeRows = False
        Me.grdErrors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdErrors.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDateTime, Me.colClassProcess, Me.colNumber, Me.colDescription})
        Me.grdErrors.Dock = System.Windows.Forms.DockStyle.Top
        Me.grdErrors.Location = New System.Drawing.Point(3, 3)
        Me.grdErrors.Name = "grdErrors"
        Me.grdErrors.RowHeadersVisible = False
        Me.grdErrors.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdErrors.Size = New System.Drawing.Size(1225, 119)
        Me.grdErrors.TabIndex = 14
        '
        'colDateTime
        '
        Me.colDateTime.HeaderText = "Časová zn."
        Me.colDateTime.Name = "colDateTime"
        Me.colDateTime.ReadOnly = True
        '
        'colClassProcess
        '
        Me.colClassProcess.HeaderText = "třída.proces"
        Me.colClassProcess.Name = "colClassProcess"
        Me.colClassProcess.ReadOnly = True
        '
        'colNumber
        '
        Me.colNumber.HeaderText = "Č. chyby"
        Me.colNumber.Name = "colNumber"
        Me.colNumber.ReadOnly = True
        '
        'colDescription
        '
        Me.colDescription.HeaderText = "Popis"
        Me.colDescription.Name = "colDescription"
        Me.colDescription.Width = 300
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1231, 175)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'frmXdsViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1239, 664)
        Me.Controls.Add(Me.sptMain)
        Me.Controls.Add(Me.panTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmXdsViewer"
        Me.Text = "frmXdsViewer"
        Me.sptMain.Panel1.ResumeLayout(False)
        Me.sptMain.Panel2.ResumeLayout(False)
        Me.sptMain.ResumeLayout(False)
        Me.tbcBottom.ResumeLayout(False)
        Me.tpgErrorLog.ResumeLayout(False)
        CType(Me.grdErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panTop As Panel
    Friend WithEvents sptMain As SplitContainer
    Friend WithEvents webXdsView As WebBrowser
    Friend WithEvents tbcBottom As TabControl
    Friend WithEvents tpgErrorLog As TabPage
    Friend WithEvents tpgAnalyse As TabPage
    Friend WithEvents grdErrors As DataGridView
    Friend WithEvents colDateTime As DataGridViewTextBoxColumn
    Friend WithEvents colClassProcess As DataGridViewTextBoxColumn
    Friend WithEvents colNumber As DataGridViewTextBoxColumn
    Friend WithEvents colDescription As DataGridViewTextBoxColumn
    Friend WithEvents TabPage1 As TabPage
End Class
