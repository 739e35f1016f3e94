<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSqlSelectMaker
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
	Public WithEvents cmdInsertRef As System.Windows.Forms.Button
	Public WithEvents cmdMakeQry As System.Windows.Forms.Button
	Public WithEvents cmdTlCopy As System.Windows.Forms.Button
	Public WithEvents cmdJoinFrgn As System.Windows.Forms.Button
	Public WithEvents cmdLabel As System.Windows.Forms.Button
	Public WithEvents cmdRemove As System.Windows.Forms.Button
	Public WithEvents cmdDuplicate As System.Windows.Forms.Button
	Public WithEvents cmdChange As System.Windows.Forms.Button
	Public WithEvents cmdTlNew As System.Windows.Forms.Button
	Public WithEvents cmdTlOpen As System.Windows.Forms.Button
	Public WithEvents cmdTlSave As System.Windows.Forms.Button
	Public WithEvents lblAlert As System.Windows.Forms.Label
	Public WithEvents pctAlert As System.Windows.Forms.Panel
	Public WithEvents txtResultSelect As System.Windows.Forms.TextBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents txtCondExpress As System.Windows.Forms.TextBox
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents lstCols As System.Windows.Forms.ListBox
	Public WithEvents cmbNameList As System.Windows.Forms.ComboBox
	Public WithEvents txtFindName As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSqlSelectMaker))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbNameList = New System.Windows.Forms.ComboBox()
        Me.txtFindName = New System.Windows.Forms.TextBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.pctAlert = New System.Windows.Forms.Panel()
        Me.lblAlert = New System.Windows.Forms.Label()
        Me.txtResultSelect = New System.Windows.Forms.TextBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.txtCondExpress = New System.Windows.Forms.TextBox()
        Me.lstCols = New System.Windows.Forms.ListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdInsertRef = New System.Windows.Forms.Button()
        Me.cmdMakeQry = New System.Windows.Forms.Button()
        Me.cmdTlCopy = New System.Windows.Forms.Button()
        Me.cmdJoinFrgn = New System.Windows.Forms.Button()
        Me.cmdLabel = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.cmdDuplicate = New System.Windows.Forms.Button()
        Me.cmdChange = New System.Windows.Forms.Button()
        Me.cmdTlNew = New System.Windows.Forms.Button()
        Me.cmdTlOpen = New System.Windows.Forms.Button()
        Me.cmdTlSave = New System.Windows.Forms.Button()
        Me.pctAlert.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbNameList
        '
        Me.cmbNameList.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.cmbNameList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbNameList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNameList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbNameList.Location = New System.Drawing.Point(225, 38)
        Me.cmbNameList.Name = "cmbNameList"
        Me.cmbNameList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbNameList.Size = New System.Drawing.Size(325, 21)
        Me.cmbNameList.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmbNameList, "Seznam dokumentů jako základu dotazu.")
        '
        'txtFindName
        '
        Me.txtFindName.AcceptsReturn = True
        Me.txtFindName.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtFindName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFindName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFindName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtFindName.Location = New System.Drawing.Point(104, 38)
        Me.txtFindName.MaxLength = 0
        Me.txtFindName.Name = "txtFindName"
        Me.txtFindName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFindName.Size = New System.Drawing.Size(102, 20)
        Me.txtFindName.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtFindName, "Hledání dokumentu dle počátečních znaků jména")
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
        Me.cmdAdd.Location = New System.Drawing.Point(645, 98)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(81, 21)
        Me.cmdAdd.TabIndex = 7
        Me.cmdAdd.Text = "&Přidat ..."
        Me.ToolTip1.SetToolTip(Me.cmdAdd, "Přidat sloupec na konec seznamu")
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'pctAlert
        '
        Me.pctAlert.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pctAlert.Controls.Add(Me.lblAlert)
        Me.pctAlert.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctAlert.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctAlert.Location = New System.Drawing.Point(213, 74)
        Me.pctAlert.Name = "pctAlert"
        Me.pctAlert.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctAlert.Size = New System.Drawing.Size(341, 85)
        Me.pctAlert.TabIndex = 13
        Me.pctAlert.TabStop = True
        Me.pctAlert.Visible = False
        '
        'lblAlert
        '
        Me.lblAlert.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblAlert.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAlert.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblAlert.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblAlert.Image = My.Resources.Resources.myAlert
        Me.lblAlert.Location = New System.Drawing.Point(4, 4)
        Me.lblAlert.Name = "lblAlert"
        Me.lblAlert.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAlert.Size = New System.Drawing.Size(333, 77)
        Me.lblAlert.TabIndex = 14
        Me.lblAlert.Text = " "
        Me.lblAlert.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtResultSelect
        '
        Me.txtResultSelect.AcceptsReturn = True
        Me.txtResultSelect.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtResultSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtResultSelect.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResultSelect.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtResultSelect.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtResultSelect.Location = New System.Drawing.Point(5, 414)
        Me.txtResultSelect.MaxLength = 0
        Me.txtResultSelect.Multiline = True
        Me.txtResultSelect.Name = "txtResultSelect"
        Me.txtResultSelect.ReadOnly = True
        Me.txtResultSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResultSelect.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResultSelect.Size = New System.Drawing.Size(721, 161)
        Me.txtResultSelect.TabIndex = 11
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(505, 546)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(61, 25)
        Me.cmdClose.TabIndex = 12
        Me.cmdClose.Text = "Zavřít"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'txtCondExpress
        '
        Me.txtCondExpress.AcceptsReturn = True
        Me.txtCondExpress.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.txtCondExpress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCondExpress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCondExpress.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtCondExpress.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCondExpress.Location = New System.Drawing.Point(21, 298)
        Me.txtCondExpress.MaxLength = 0
        Me.txtCondExpress.Multiline = True
        Me.txtCondExpress.Name = "txtCondExpress"
        Me.txtCondExpress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCondExpress.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCondExpress.Size = New System.Drawing.Size(705, 81)
        Me.txtCondExpress.TabIndex = 9
        '
        'lstCols
        '
        Me.lstCols.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lstCols.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCols.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCols.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lstCols.Location = New System.Drawing.Point(21, 98)
        Me.lstCols.Name = "lstCols"
        Me.lstCols.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCols.Size = New System.Drawing.Size(613, 158)
        Me.lstCols.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(13, 394)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(141, 23)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "4. Výsledný dotaz:"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(557, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(169, 61)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Výběrové dotazy je možné zde tvořit jen v rámci jednoho dokumentu - výběr jiného " & _
            "způsobí založení nového dotazu."
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(13, 278)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(285, 23)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "3. Zadejte výraz podmínky (nepovinné):"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(13, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(285, 23)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "2. Vyberte seznam prvků jako sloupce:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(13, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(201, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "1. Zvolte rámcový dokument:"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(18, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(94, 18)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "&Hledat jméno:"
        '
        'cmdInsertRef
        '
        Me.cmdInsertRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdInsertRef.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInsertRef.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdInsertRef.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdInsertRef.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdInsertRef.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdInsertRef.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdInsertRef.Location = New System.Drawing.Point(521, 267)
        Me.cmdInsertRef.Name = "cmdInsertRef"
        Me.cmdInsertRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInsertRef.Size = New System.Drawing.Size(113, 25)
        Me.cmdInsertRef.TabIndex = 25
        Me.cmdInsertRef.Text = "&Vložit odkaz..."
        Me.cmdInsertRef.UseVisualStyleBackColor = False
        '
        'cmdMakeQry
        '
        Me.cmdMakeQry.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdMakeQry.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMakeQry.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdMakeQry.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdMakeQry.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdMakeQry.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdMakeQry.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdMakeQry.Image = My.Resources.Resources.arrowDown16
        Me.cmdMakeQry.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdMakeQry.Location = New System.Drawing.Point(521, 383)
        Me.cmdMakeQry.Name = "cmdMakeQry"
        Me.cmdMakeQry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMakeQry.Size = New System.Drawing.Size(113, 25)
        Me.cmdMakeQry.TabIndex = 24
        Me.cmdMakeQry.Text = "&Sestavit dotaz  "
        Me.cmdMakeQry.UseVisualStyleBackColor = False
        '
        'cmdTlCopy
        '
        Me.cmdTlCopy.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdTlCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTlCopy.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdTlCopy.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdTlCopy.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdTlCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTlCopy.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdTlCopy.Image = My.Resources.Resources.copy16
        Me.cmdTlCopy.Location = New System.Drawing.Point(681, 383)
        Me.cmdTlCopy.Name = "cmdTlCopy"
        Me.cmdTlCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTlCopy.Size = New System.Drawing.Size(45, 25)
        Me.cmdTlCopy.TabIndex = 23
        Me.cmdTlCopy.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdTlCopy.UseVisualStyleBackColor = False
        '
        'cmdJoinFrgn
        '
        Me.cmdJoinFrgn.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdJoinFrgn.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdJoinFrgn.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdJoinFrgn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdJoinFrgn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdJoinFrgn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdJoinFrgn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdJoinFrgn.Location = New System.Drawing.Point(645, 218)
        Me.cmdJoinFrgn.Name = "cmdJoinFrgn"
        Me.cmdJoinFrgn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdJoinFrgn.Size = New System.Drawing.Size(81, 21)
        Me.cmdJoinFrgn.TabIndex = 22
        Me.cmdJoinFrgn.Text = "Připojit &cizí..."
        Me.cmdJoinFrgn.UseVisualStyleBackColor = False
        '
        'cmdLabel
        '
        Me.cmdLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLabel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdLabel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdLabel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdLabel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdLabel.Location = New System.Drawing.Point(645, 194)
        Me.cmdLabel.Name = "cmdLabel"
        Me.cmdLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLabel.Size = New System.Drawing.Size(81, 21)
        Me.cmdLabel.TabIndex = 21
        Me.cmdLabel.Text = "&Název..."
        Me.cmdLabel.UseVisualStyleBackColor = False
        '
        'cmdRemove
        '
        Me.cmdRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemove.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdRemove.Location = New System.Drawing.Point(645, 170)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemove.Size = New System.Drawing.Size(81, 21)
        Me.cmdRemove.TabIndex = 20
        Me.cmdRemove.Text = "&Odstranit"
        Me.cmdRemove.UseVisualStyleBackColor = False
        '
        'cmdDuplicate
        '
        Me.cmdDuplicate.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdDuplicate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDuplicate.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdDuplicate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdDuplicate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdDuplicate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDuplicate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdDuplicate.Location = New System.Drawing.Point(645, 146)
        Me.cmdDuplicate.Name = "cmdDuplicate"
        Me.cmdDuplicate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDuplicate.Size = New System.Drawing.Size(81, 21)
        Me.cmdDuplicate.TabIndex = 19
        Me.cmdDuplicate.Text = "&Duplikovat"
        Me.cmdDuplicate.UseVisualStyleBackColor = False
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
        Me.cmdChange.Location = New System.Drawing.Point(645, 122)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChange.Size = New System.Drawing.Size(81, 21)
        Me.cmdChange.TabIndex = 18
        Me.cmdChange.Text = "&Upravit..."
        Me.cmdChange.UseVisualStyleBackColor = False
        '
        'cmdTlNew
        '
        Me.cmdTlNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdTlNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTlNew.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdTlNew.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdTlNew.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdTlNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTlNew.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdTlNew.Image = My.Resources.Resources.newDoc16
        Me.cmdTlNew.Location = New System.Drawing.Point(442, 1)
        Me.cmdTlNew.Name = "cmdTlNew"
        Me.cmdTlNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTlNew.Size = New System.Drawing.Size(32, 32)
        Me.cmdTlNew.TabIndex = 17
        Me.cmdTlNew.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdTlNew.UseVisualStyleBackColor = False
        '
        'cmdTlOpen
        '
        Me.cmdTlOpen.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdTlOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTlOpen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdTlOpen.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdTlOpen.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdTlOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTlOpen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdTlOpen.Image = My.Resources.Resources.fldOpen16
        Me.cmdTlOpen.Location = New System.Drawing.Point(478, 1)
        Me.cmdTlOpen.Name = "cmdTlOpen"
        Me.cmdTlOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTlOpen.Size = New System.Drawing.Size(32, 32)
        Me.cmdTlOpen.TabIndex = 16
        Me.cmdTlOpen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdTlOpen.UseVisualStyleBackColor = False
        '
        'cmdTlSave
        '
        Me.cmdTlSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdTlSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTlSave.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdTlSave.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdTlSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdTlSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTlSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdTlSave.Image = My.Resources.Resources.save16
        Me.cmdTlSave.Location = New System.Drawing.Point(514, 1)
        Me.cmdTlSave.Name = "cmdTlSave"
        Me.cmdTlSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTlSave.Size = New System.Drawing.Size(32, 32)
        Me.cmdTlSave.TabIndex = 15
        Me.cmdTlSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdTlSave.UseVisualStyleBackColor = False
        '
        'frmSqlSelectMaker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(739, 582)
        Me.Controls.Add(Me.cmdInsertRef)
        Me.Controls.Add(Me.cmdMakeQry)
        Me.Controls.Add(Me.cmdTlCopy)
        Me.Controls.Add(Me.cmdJoinFrgn)
        Me.Controls.Add(Me.cmdLabel)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdDuplicate)
        Me.Controls.Add(Me.cmdChange)
        Me.Controls.Add(Me.cmdTlNew)
        Me.Controls.Add(Me.cmdTlOpen)
        Me.Controls.Add(Me.cmdTlSave)
        Me.Controls.Add(Me.pctAlert)
        Me.Controls.Add(Me.txtResultSelect)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.txtCondExpress)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.lstCols)
        Me.Controls.Add(Me.cmbNameList)
        Me.Controls.Add(Me.txtFindName)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSqlSelectMaker"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tvorba SQL dotazu"
        Me.pctAlert.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
