<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRequestResponse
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
	Public WithEvents cmdBrowse As System.Windows.Forms.Button
	Public WithEvents cmdSentRequest As System.Windows.Forms.Button
	Public WithEvents cmdMoveDown As System.Windows.Forms.Button
	Public WithEvents cmdOne As System.Windows.Forms.Button
	Public WithEvents cmdSqlSelectMaker As System.Windows.Forms.Button
	Public WithEvents cmdTlSaveRes As System.Windows.Forms.Button
	Public WithEvents cmdTlSave As System.Windows.Forms.Button
	Public WithEvents cmdTlOpen As System.Windows.Forms.Button
	Public WithEvents cmdTlNew As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents chkCheckError As System.Windows.Forms.CheckBox
	Public WithEvents chkSendImed As System.Windows.Forms.CheckBox
	Public WithEvents chkOnlyOneInOrder As System.Windows.Forms.CheckBox
	Public WithEvents txtOrderToSend As System.Windows.Forms.TextBox
	Public WithEvents txtWorkFolder As System.Windows.Forms.TextBox
	Public WithEvents txtRequest As System.Windows.Forms.TextBox
	Public WithEvents txtResponse As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents lblReqCount As System.Windows.Forms.Label
	Public WithEvents lblWorkFolder As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblResp As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRequestResponse))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.cmdBrowse = New System.Windows.Forms.Button()
Me.lblReqCount = New System.Windows.Forms.Label()
Me.cmdClose = New System.Windows.Forms.Button()
Me.chkCheckError = New System.Windows.Forms.CheckBox()
Me.chkSendImed = New System.Windows.Forms.CheckBox()
Me.chkOnlyOneInOrder = New System.Windows.Forms.CheckBox()
Me.txtOrderToSend = New System.Windows.Forms.TextBox()
Me.txtWorkFolder = New System.Windows.Forms.TextBox()
Me.txtRequest = New System.Windows.Forms.TextBox()
Me.txtResponse = New System.Windows.Forms.TextBox()
Me.Label4 = New System.Windows.Forms.Label()
Me.lblWorkFolder = New System.Windows.Forms.Label()
Me.Label1 = New System.Windows.Forms.Label()
Me.lblResp = New System.Windows.Forms.Label()
Me.cmdSqlSelectMaker = New System.Windows.Forms.Button()
Me.cmdSentRequest = New System.Windows.Forms.Button()
Me.cmdMoveDown = New System.Windows.Forms.Button()
Me.cmdOne = New System.Windows.Forms.Button()
Me.cmdTlSaveRes = New System.Windows.Forms.Button()
Me.cmdTlSave = New System.Windows.Forms.Button()
Me.cmdTlOpen = New System.Windows.Forms.Button()
Me.cmdTlNew = New System.Windows.Forms.Button()
Me.SuspendLayout()
'
'cmdBrowse
'
Me.cmdBrowse.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer))
Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdBrowse.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(80,Byte),Integer))
Me.cmdBrowse.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188,Byte),Integer), CType(CType(122,Byte),Integer), CType(CType(122,Byte),Integer))
Me.cmdBrowse.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdBrowse.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.cmdBrowse.Location = New System.Drawing.Point(633, 652)
Me.cmdBrowse.Name = "cmdBrowse"
Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdBrowse.Size = New System.Drawing.Size(31, 21)
Me.cmdBrowse.TabIndex = 21
Me.cmdBrowse.Text = "..."
Me.ToolTip1.SetToolTip(Me.cmdBrowse, "Vybrat složku")
Me.cmdBrowse.UseVisualStyleBackColor = false
'
'lblReqCount
'
Me.lblReqCount.BackColor = System.Drawing.Color.White
Me.lblReqCount.Cursor = System.Windows.Forms.Cursors.Default
Me.lblReqCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.lblReqCount.Location = New System.Drawing.Point(4, 308)
Me.lblReqCount.Name = "lblReqCount"
Me.lblReqCount.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblReqCount.Size = New System.Drawing.Size(121, 13)
Me.lblReqCount.TabIndex = 7
Me.lblReqCount.Text = "Počet požadavků:"
Me.ToolTip1.SetToolTip(Me.lblReqCount, "Počet potomků kmenového tagu request.")
'
'cmdClose
'
Me.cmdClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer))
Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
Me.cmdClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(80,Byte),Integer))
Me.cmdClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188,Byte),Integer), CType(CType(122,Byte),Integer), CType(CType(122,Byte),Integer))
Me.cmdClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.cmdClose.Location = New System.Drawing.Point(570, 4)
Me.cmdClose.Name = "cmdClose"
Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdClose.Size = New System.Drawing.Size(77, 30)
Me.cmdClose.TabIndex = 3
Me.cmdClose.TabStop = false
Me.cmdClose.Text = "Zavřít"
Me.ToolTip1.SetToolTip(Me.cmdClose, "Uloží požadavek do souboru.")
Me.cmdClose.UseVisualStyleBackColor = false
'
'chkCheckError
'
Me.chkCheckError.BackColor = System.Drawing.SystemColors.Window
Me.chkCheckError.Cursor = System.Windows.Forms.Cursors.Default
Me.chkCheckError.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.chkCheckError.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.chkCheckError.Location = New System.Drawing.Point(292, 628)
Me.chkCheckError.Name = "chkCheckError"
Me.chkCheckError.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkCheckError.Size = New System.Drawing.Size(185, 21)
Me.chkCheckError.TabIndex = 12
Me.chkCheckError.Text = "&hlásit nalezení chyby v odpovědi"
Me.chkCheckError.UseVisualStyleBackColor = false
'
'chkSendImed
'
Me.chkSendImed.BackColor = System.Drawing.SystemColors.Window
Me.chkSendImed.Cursor = System.Windows.Forms.Cursors.Default
Me.chkSendImed.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.chkSendImed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.chkSendImed.Location = New System.Drawing.Point(131, 321)
Me.chkSendImed.Name = "chkSendImed"
Me.chkSendImed.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkSendImed.Size = New System.Drawing.Size(106, 17)
Me.chkSendImed.TabIndex = 11
Me.chkSendImed.Text = "&rovnou odeslat"
Me.chkSendImed.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.chkSendImed.UseVisualStyleBackColor = false
'
'chkOnlyOneInOrder
'
Me.chkOnlyOneInOrder.BackColor = System.Drawing.SystemColors.Window
Me.chkOnlyOneInOrder.Cursor = System.Windows.Forms.Cursors.Default
Me.chkOnlyOneInOrder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.chkOnlyOneInOrder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.chkOnlyOneInOrder.Location = New System.Drawing.Point(131, 303)
Me.chkOnlyOneInOrder.Name = "chkOnlyOneInOrder"
Me.chkOnlyOneInOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkOnlyOneInOrder.Size = New System.Drawing.Size(187, 22)
Me.chkOnlyOneInOrder.TabIndex = 9
Me.chkOnlyOneInOrder.Text = "odeslat jen požadavek v &pořadí "
Me.chkOnlyOneInOrder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
Me.chkOnlyOneInOrder.UseVisualStyleBackColor = false
'
'txtOrderToSend
'
Me.txtOrderToSend.AcceptsReturn = true
Me.txtOrderToSend.BackColor = System.Drawing.Color.FromArgb(CType(CType(250,Byte),Integer), CType(CType(250,Byte),Integer), CType(CType(250,Byte),Integer))
Me.txtOrderToSend.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtOrderToSend.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtOrderToSend.ForeColor = System.Drawing.SystemColors.Highlight
Me.txtOrderToSend.Location = New System.Drawing.Point(324, 304)
Me.txtOrderToSend.MaxLength = 0
Me.txtOrderToSend.Name = "txtOrderToSend"
Me.txtOrderToSend.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtOrderToSend.Size = New System.Drawing.Size(37, 20)
Me.txtOrderToSend.TabIndex = 8
Me.txtOrderToSend.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
'
'txtWorkFolder
'
Me.txtWorkFolder.AcceptsReturn = true
Me.txtWorkFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(250,Byte),Integer), CType(CType(250,Byte),Integer), CType(CType(250,Byte),Integer))
Me.txtWorkFolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtWorkFolder.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtWorkFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238,Byte))
Me.txtWorkFolder.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtWorkFolder.Location = New System.Drawing.Point(4, 652)
Me.txtWorkFolder.MaxLength = 0
Me.txtWorkFolder.Name = "txtWorkFolder"
Me.txtWorkFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtWorkFolder.Size = New System.Drawing.Size(623, 21)
Me.txtWorkFolder.TabIndex = 5
'
'txtRequest
'
Me.txtRequest.AcceptsReturn = true
Me.txtRequest.BackColor = System.Drawing.Color.FromArgb(CType(CType(250,Byte),Integer), CType(CType(250,Byte),Integer), CType(CType(250,Byte),Integer))
Me.txtRequest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtRequest.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtRequest.Font = New System.Drawing.Font("Courier New", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238,Byte))
Me.txtRequest.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtRequest.Location = New System.Drawing.Point(0, 44)
Me.txtRequest.MaxLength = 0
Me.txtRequest.Multiline = true
Me.txtRequest.Name = "txtRequest"
Me.txtRequest.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtRequest.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
Me.txtRequest.Size = New System.Drawing.Size(665, 253)
Me.txtRequest.TabIndex = 1
'
'txtResponse
'
Me.txtResponse.AcceptsReturn = true
Me.txtResponse.BackColor = System.Drawing.Color.FromArgb(CType(CType(250,Byte),Integer), CType(CType(250,Byte),Integer), CType(CType(250,Byte),Integer))
Me.txtResponse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtResponse.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtResponse.Font = New System.Drawing.Font("Courier New", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238,Byte))
Me.txtResponse.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtResponse.Location = New System.Drawing.Point(0, 344)
Me.txtResponse.MaxLength = 0
Me.txtResponse.Multiline = true
Me.txtResponse.Name = "txtResponse"
Me.txtResponse.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtResponse.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
Me.txtResponse.Size = New System.Drawing.Size(665, 277)
Me.txtResponse.TabIndex = 3
'
'Label4
'
Me.Label4.BackColor = System.Drawing.Color.Transparent
Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
Me.Label4.ForeColor = System.Drawing.SystemColors.Highlight
Me.Label4.Location = New System.Drawing.Point(364, 308)
Me.Label4.Name = "Label4"
Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label4.Size = New System.Drawing.Size(13, 13)
Me.Label4.TabIndex = 10
Me.Label4.Text = "."
'
'lblWorkFolder
'
Me.lblWorkFolder.BackColor = System.Drawing.Color.White
Me.lblWorkFolder.Cursor = System.Windows.Forms.Cursors.Default
Me.lblWorkFolder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.lblWorkFolder.Location = New System.Drawing.Point(4, 636)
Me.lblWorkFolder.Name = "lblWorkFolder"
Me.lblWorkFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblWorkFolder.Size = New System.Drawing.Size(201, 13)
Me.lblWorkFolder.TabIndex = 4
Me.lblWorkFolder.Text = "&Nastavení pracovní složky pro ukládání:"
'
'Label1
'
Me.Label1.BackColor = System.Drawing.Color.White
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.Label1.Location = New System.Drawing.Point(4, 28)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(137, 17)
Me.Label1.TabIndex = 0
Me.Label1.Text = "XML požadav&ku:"
'
'lblResp
'
Me.lblResp.BackColor = System.Drawing.Color.White
Me.lblResp.Cursor = System.Windows.Forms.Cursors.Default
Me.lblResp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.lblResp.Location = New System.Drawing.Point(4, 328)
Me.lblResp.Name = "lblResp"
Me.lblResp.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblResp.Size = New System.Drawing.Size(137, 13)
Me.lblResp.TabIndex = 6
Me.lblResp.Text = "XML o&dpovědi:"
'
'cmdSqlSelectMaker
'
Me.cmdSqlSelectMaker.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer))
Me.cmdSqlSelectMaker.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdSqlSelectMaker.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(80,Byte),Integer))
Me.cmdSqlSelectMaker.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188,Byte),Integer), CType(CType(122,Byte),Integer), CType(CType(122,Byte),Integer))
Me.cmdSqlSelectMaker.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
Me.cmdSqlSelectMaker.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdSqlSelectMaker.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.cmdSqlSelectMaker.Location = New System.Drawing.Point(220, 4)
Me.cmdSqlSelectMaker.Name = "cmdSqlSelectMaker"
Me.cmdSqlSelectMaker.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdSqlSelectMaker.Size = New System.Drawing.Size(185, 30)
Me.cmdSqlSelectMaker.TabIndex = 1
Me.cmdSqlSelectMaker.TabStop = false
Me.cmdSqlSelectMaker.Text = "Stručný tvůrce SQL dotazů ..."
Me.cmdSqlSelectMaker.UseVisualStyleBackColor = false
'
'cmdSentRequest
'
Me.cmdSentRequest.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer))
Me.cmdSentRequest.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdSentRequest.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(80,Byte),Integer))
Me.cmdSentRequest.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188,Byte),Integer), CType(CType(122,Byte),Integer), CType(CType(122,Byte),Integer))
Me.cmdSentRequest.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
Me.cmdSentRequest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdSentRequest.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.cmdSentRequest.Image = My.Resources.Resources.arrowDown16
Me.cmdSentRequest.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
Me.cmdSentRequest.Location = New System.Drawing.Point(444, 304)
Me.cmdSentRequest.Name = "cmdSentRequest"
Me.cmdSentRequest.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdSentRequest.Size = New System.Drawing.Size(164, 30)
Me.cmdSentRequest.TabIndex = 2
Me.cmdSentRequest.Text = "Odeslat požadavek  "
Me.cmdSentRequest.UseVisualStyleBackColor = false
'
'cmdMoveDown
'
Me.cmdMoveDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer))
Me.cmdMoveDown.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdMoveDown.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(80,Byte),Integer))
Me.cmdMoveDown.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188,Byte),Integer), CType(CType(122,Byte),Integer), CType(CType(122,Byte),Integer))
Me.cmdMoveDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
Me.cmdMoveDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdMoveDown.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.cmdMoveDown.Image = My.Resources.Resources.arrowDown16
Me.cmdMoveDown.Location = New System.Drawing.Point(372, 304)
Me.cmdMoveDown.Name = "cmdMoveDown"
Me.cmdMoveDown.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdMoveDown.Size = New System.Drawing.Size(33, 30)
Me.cmdMoveDown.TabIndex = 19
Me.cmdMoveDown.TabStop = false
Me.cmdMoveDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.cmdMoveDown.UseVisualStyleBackColor = false
'
'cmdOne
'
Me.cmdOne.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer))
Me.cmdOne.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdOne.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(80,Byte),Integer))
Me.cmdOne.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188,Byte),Integer), CType(CType(122,Byte),Integer), CType(CType(122,Byte),Integer))
Me.cmdOne.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
Me.cmdOne.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdOne.Font = New System.Drawing.Font("Arial Black", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238,Byte))
Me.cmdOne.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.cmdOne.Image = My.Resources.Resources.noOne16
Me.cmdOne.Location = New System.Drawing.Point(408, 304)
Me.cmdOne.Name = "cmdOne"
Me.cmdOne.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdOne.Size = New System.Drawing.Size(33, 30)
Me.cmdOne.TabIndex = 18
Me.cmdOne.TabStop = false
Me.cmdOne.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.cmdOne.UseVisualStyleBackColor = false
'
'cmdTlSaveRes
'
Me.cmdTlSaveRes.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer))
Me.cmdTlSaveRes.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTlSaveRes.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(80,Byte),Integer))
Me.cmdTlSaveRes.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188,Byte),Integer), CType(CType(122,Byte),Integer), CType(CType(122,Byte),Integer))
Me.cmdTlSaveRes.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
Me.cmdTlSaveRes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdTlSaveRes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.cmdTlSaveRes.Image = My.Resources.Resources.save16
Me.cmdTlSaveRes.Location = New System.Drawing.Point(614, 304)
Me.cmdTlSaveRes.Name = "cmdTlSaveRes"
Me.cmdTlSaveRes.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTlSaveRes.Size = New System.Drawing.Size(33, 30)
Me.cmdTlSaveRes.TabIndex = 16
Me.cmdTlSaveRes.TabStop = false
Me.cmdTlSaveRes.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.cmdTlSaveRes.UseVisualStyleBackColor = false
'
'cmdTlSave
'
Me.cmdTlSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer))
Me.cmdTlSave.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTlSave.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(80,Byte),Integer))
Me.cmdTlSave.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188,Byte),Integer), CType(CType(122,Byte),Integer), CType(CType(122,Byte),Integer))
Me.cmdTlSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
Me.cmdTlSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdTlSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.cmdTlSave.Image = My.Resources.Resources.save16
Me.cmdTlSave.Location = New System.Drawing.Point(512, 4)
Me.cmdTlSave.Name = "cmdTlSave"
Me.cmdTlSave.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTlSave.Size = New System.Drawing.Size(33, 30)
Me.cmdTlSave.TabIndex = 15
Me.cmdTlSave.TabStop = false
Me.cmdTlSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.cmdTlSave.UseVisualStyleBackColor = false
'
'cmdTlOpen
'
Me.cmdTlOpen.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer))
Me.cmdTlOpen.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTlOpen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(80,Byte),Integer))
Me.cmdTlOpen.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188,Byte),Integer), CType(CType(122,Byte),Integer), CType(CType(122,Byte),Integer))
Me.cmdTlOpen.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
Me.cmdTlOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdTlOpen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.cmdTlOpen.Image = My.Resources.Resources.fldOpen16
Me.cmdTlOpen.Location = New System.Drawing.Point(476, 4)
Me.cmdTlOpen.Name = "cmdTlOpen"
Me.cmdTlOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTlOpen.Size = New System.Drawing.Size(33, 30)
Me.cmdTlOpen.TabIndex = 14
Me.cmdTlOpen.TabStop = false
Me.cmdTlOpen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.cmdTlOpen.UseVisualStyleBackColor = false
'
'cmdTlNew
'
Me.cmdTlNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer), CType(CType(244,Byte),Integer))
Me.cmdTlNew.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdTlNew.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160,Byte),Integer), CType(CType(80,Byte),Integer), CType(CType(80,Byte),Integer))
Me.cmdTlNew.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188,Byte),Integer), CType(CType(122,Byte),Integer), CType(CType(122,Byte),Integer))
Me.cmdTlNew.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
Me.cmdTlNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdTlNew.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
Me.cmdTlNew.Image = My.Resources.Resources.newDoc16
Me.cmdTlNew.Location = New System.Drawing.Point(440, 4)
Me.cmdTlNew.Name = "cmdTlNew"
Me.cmdTlNew.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdTlNew.Size = New System.Drawing.Size(33, 30)
Me.cmdTlNew.TabIndex = 13
Me.cmdTlNew.TabStop = false
Me.cmdTlNew.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.cmdTlNew.UseVisualStyleBackColor = false
'
'frmRequestResponse
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.Color.White
Me.CancelButton = Me.cmdClose
Me.ClientSize = New System.Drawing.Size(666, 684)
Me.Controls.Add(Me.cmdBrowse)
Me.Controls.Add(Me.cmdSentRequest)
Me.Controls.Add(Me.cmdMoveDown)
Me.Controls.Add(Me.cmdOne)
Me.Controls.Add(Me.cmdSqlSelectMaker)
Me.Controls.Add(Me.cmdTlSaveRes)
Me.Controls.Add(Me.cmdTlSave)
Me.Controls.Add(Me.cmdTlOpen)
Me.Controls.Add(Me.cmdTlNew)
Me.Controls.Add(Me.cmdClose)
Me.Controls.Add(Me.chkCheckError)
Me.Controls.Add(Me.chkSendImed)
Me.Controls.Add(Me.chkOnlyOneInOrder)
Me.Controls.Add(Me.txtOrderToSend)
Me.Controls.Add(Me.txtWorkFolder)
Me.Controls.Add(Me.txtRequest)
Me.Controls.Add(Me.txtResponse)
Me.Controls.Add(Me.Label4)
Me.Controls.Add(Me.lblReqCount)
Me.Controls.Add(Me.lblWorkFolder)
Me.Controls.Add(Me.Label1)
Me.Controls.Add(Me.lblResp)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
Me.Location = New System.Drawing.Point(4, 23)
Me.Name = "frmRequestResponse"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.Text = "Požadavek a odpověď"
Me.ResumeLayout(false)
Me.PerformLayout

End Sub
#End Region 
End Class
