Partial Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Me.lblFldSrvPrg.Size = New System.Drawing.Size(146, 13)
        Me.lblFldSrvPrg.TabIndex = 285
        Me.lblFldSrvPrg.Text = "Složka aktualizace databáze:"
        '
        'chkFldActuOff
        '
        Me.chkFldActuOff.AutoSize = True
        Me.chkFldActuOff.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkFldActuOff.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFldActuOff.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkFldActuOff.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkFldActuOff.Location = New System.Drawing.Point(88, 294)
        Me.chkFldActuOff.Name = "chkFldActuOff"
        Me.chkFldActuOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFldActuOff.Size = New System.Drawing.Size(138, 17)
        Me.chkFldActuOff.TabIndex = 284
        Me.chkFldActuOff.Text = "vypnout tyto aktualizace"
        Me.chkFldActuOff.UseVisualStyleBackColor = False
        '
        'lblFldSrvIntraVer
        '
        Me.lblFldSrvIntraVer.AutoSize = True
        Me.lblFldSrvIntraVer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldSrvIntraVer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldSrvIntraVer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldSrvIntraVer.Location = New System.Drawing.Point(25, 244)
        Me.lblFldSrvIntraVer.Name = "lblFldSrvIntraVer"
        Me.lblFldSrvIntraVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldSrvIntraVer.Size = New System.Drawing.Size(72, 13)
        Me.lblFldSrvIntraVer.TabIndex = 163
        Me.lblFldSrvIntraVer.Text = "Verze intranet"
        '
        'cmbFldSrvIntraVer
        '
        Me.cmbFldSrvIntraVer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFldSrvIntraVer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFldSrvIntraVer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFldSrvIntraVer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbFldSrvIntraVer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFldSrvIntraVer.Location = New System.Drawing.Point(28, 262)
        Me.cmbFldSrvIntraVer.Name = "cmbFldSrvIntraVer"
        Me.cmbFldSrvIntraVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFldSrvIntraVer.Size = New System.Drawing.Size(120, 21)
        Me.cmbFldSrvIntraVer.TabIndex = 162
        '
        'lblFldSrvBrimeriaVer
        '
        Me.lblFldSrvBrimeriaVer.AutoSize = True
        Me.lblFldSrvBrimeriaVer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldSrvBrimeriaVer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldSrvBrimeriaVer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldSrvBrimeriaVer.Location = New System.Drawing.Point(147, 245)
        Me.lblFldSrvBrimeriaVer.Name = "lblFldSrvBrimeriaVer"
        Me.lblFldSrvBrimeriaVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldSrvBrimeriaVer.Size = New System.Drawing.Size(75, 13)
        Me.lblFldSrvBrimeriaVer.TabIndex = 161
        Me.lblFldSrvBrimeriaVer.Text = "Verze BRIMERIA"
        '
        'cmbFldSrvBrimeriaVer
        '
        Me.cmbFldSrvBrimeriaVer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFldSrvBrimeriaVer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFldSrvBrimeriaVer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFldSrvBrimeriaVer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbFldSrvBrimeriaVer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFldSrvBrimeriaVer.Location = New System.Drawing.Point(150, 262)
        Me.cmbFldSrvBrimeriaVer.Name = "cmbFldSrvBrimeriaVer"
        Me.cmbFldSrvBrimeriaVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFldSrvBrimeriaVer.Size = New System.Drawing.Size(120, 21)
        Me.cmbFldSrvBrimeriaVer.TabIndex = 160
        '
        'cmdFldSrvDataFiles
        '
        Me.cmdFldSrvDataFiles.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldSrvDataFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldSrvDataFiles.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldSrvDataFiles.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldSrvDataFiles.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldSrvDataFiles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldSrvDataFiles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldSrvDataFiles.Location = New System.Drawing.Point(418, 154)
        Me.cmdFldSrvDataFiles.Name = "cmdFldSrvDataFiles"
        Me.cmdFldSrvDataFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldSrvDataFiles.Size = New System.Drawing.Size(80, 22)
        Me.cmdFldSrvDataFiles.TabIndex = 29
        Me.cmdFldSrvDataFiles.Text = "Najít ..."
        Me.cmdFldSrvDataFiles.UseVisualStyleBackColor = False
        '
        'cmdFldSrvSystem
        '
        Me.cmdFldSrvSystem.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldSrvSystem.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldSrvSystem.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldSrvSystem.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldSrvSystem.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldSrvSystem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldSrvSystem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldSrvSystem.Location = New System.Drawing.Point(418, 91)
        Me.cmdFldSrvSystem.Name = "cmdFldSrvSystem"
        Me.cmdFldSrvSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldSrvSystem.Size = New System.Drawing.Size(80, 22)
        Me.cmdFldSrvSystem.TabIndex = 26
        Me.cmdFldSrvSystem.Text = "Najít ..."
        Me.cmdFldSrvSystem.UseVisualStyleBackColor = False
        '
        'lblFldSrvDatabase
        '
        Me.lblFldSrvDatabase.AutoSize = True
        Me.lblFldSrvDatabase.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldSrvDatabase.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldSrvDatabase.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldSrvDatabase.Location = New System.Drawing.Point(25, 119)
        Me.lblFldSrvDatabase.Name = "lblFldSrvDatabase"
        Me.lblFldSrvDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldSrvDatabase.Size = New System.Drawing.Size(146, 13)
        Me.lblFldSrvDatabase.TabIndex = 27
        Me.lblFldSrvDatabase.Text = "Složka aktualizace databáze:"
        '
        'lblFldSrvSystem
        '
        Me.lblFldSrvSystem.AutoSize = True
        Me.lblFldSrvSystem.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldSrvSystem.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldSrvSystem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldSrvSystem.Location = New System.Drawing.Point(25, 56)
        Me.lblFldSrvSystem.Name = "lblFldSrvSystem"
        Me.lblFldSrvSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldSrvSystem.Size = New System.Drawing.Size(117, 13)
        Me.lblFldSrvSystem.TabIndex = 34
        Me.lblFldSrvSystem.Text = "Kmenová složka webu:"
        '
        'lblFldSrvName
        '
        Me.lblFldSrvName.AutoSize = True
        Me.lblFldSrvName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldSrvName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldSrvName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldSrvName.Location = New System.Drawing.Point(272, 245)
        Me.lblFldSrvName.Name = "lblFldSrvName"
        Me.lblFldSrvName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldSrvName.Size = New System.Drawing.Size(120, 13)
        Me.lblFldSrvName.TabIndex = 30
        Me.lblFldSrvName.Text = "Název serveru (adresa):"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label12.Location = New System.Drawing.Point(16, 6)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(481, 44)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "Složka webového sídla, jeho http odkaz a aktualizační složka databáze + doplňková" &
    " nastavení. Složky nemusí být zadány (pak musí být vypnuta volba ""on-line"")."
        '
        'pctInitsText
        '
        Me.pctInitsText.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctInitsText.Controls.Add(Me.txtInvTxStyle)
        Me.pctInitsText.Controls.Add(Me.txtInvTxConcept)
        Me.pctInitsText.Controls.Add(Me.txtInvTxIcon)
        Me.pctInitsText.Controls.Add(Me.txtInvTxDesc)
        Me.pctInitsText.Controls.Add(Me.lblInvHelpText)
        Me.pctInitsText.Controls.Add(Me.lblInvTxConcept)
        Me.pctInitsText.Controls.Add(Me.lblInvTxIcon)
        Me.pctInitsText.Controls.Add(Me.lblInvTxStyle)
        Me.pctInitsText.Controls.Add(Me.lblInvTxDesc)
        Me.pctInitsText.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctInitsText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctInitsText.Location = New System.Drawing.Point(112, 566)
        Me.pctInitsText.Name = "pctInitsText"
        Me.pctInitsText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctInitsText.Size = New System.Drawing.Size(521, 249)
        Me.pctInitsText.TabIndex = 257
        Me.pctInitsText.TabStop = True
        Me.pctInitsText.Visible = False
        '
        'txtInvTxStyle
        '
        Me.txtInvTxStyle.AcceptsReturn = True
        Me.txtInvTxStyle.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvTxStyle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvTxStyle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvTxStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvTxStyle.Location = New System.Drawing.Point(348, 124)
        Me.txtInvTxStyle.MaxLength = 0
        Me.txtInvTxStyle.Name = "txtInvTxStyle"
        Me.txtInvTxStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvTxStyle.Size = New System.Drawing.Size(121, 20)
        Me.txtInvTxStyle.TabIndex = 39
        '
        'txtInvTxConcept
        '
        Me.txtInvTxConcept.AcceptsReturn = True
        Me.txtInvTxConcept.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvTxConcept.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvTxConcept.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvTxConcept.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvTxConcept.Location = New System.Drawing.Point(136, 88)
        Me.txtInvTxConcept.MaxLength = 0
        Me.txtInvTxConcept.Name = "txtInvTxConcept"
        Me.txtInvTxConcept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvTxConcept.Size = New System.Drawing.Size(113, 20)
        Me.txtInvTxConcept.TabIndex = 38
        '
        'txtInvTxIcon
        '
        Me.txtInvTxIcon.AcceptsReturn = True
        Me.txtInvTxIcon.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvTxIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvTxIcon.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvTxIcon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvTxIcon.Location = New System.Drawing.Point(136, 120)
        Me.txtInvTxIcon.MaxLength = 0
        Me.txtInvTxIcon.Name = "txtInvTxIcon"
        Me.txtInvTxIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvTxIcon.Size = New System.Drawing.Size(113, 20)
        Me.txtInvTxIcon.TabIndex = 37
        '
        'txtInvTxDesc
        '
        Me.txtInvTxDesc.AcceptsReturn = True
        Me.txtInvTxDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvTxDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvTxDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvTxDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvTxDesc.Location = New System.Drawing.Point(136, 168)
        Me.txtInvTxDesc.MaxLength = 0
        Me.txtInvTxDesc.Name = "txtInvTxDesc"
        Me.txtInvTxDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvTxDesc.Size = New System.Drawing.Size(333, 20)
        Me.txtInvTxDesc.TabIndex = 36
        '
        'lblInvHelpText
        '
        Me.lblInvHelpText.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvHelpText.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvHelpText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvHelpText.Location = New System.Drawing.Point(16, 24)
        Me.lblInvHelpText.Name = "lblInvHelpText"
        Me.lblInvHelpText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvHelpText.Size = New System.Drawing.Size(433, 25)
        Me.lblInvHelpText.TabIndex = 44
        Me.lblInvHelpText.Text = "Výchozí hodnoty vlastností jednotlivých segmentů při jejich neuvedení v XDS - tex" &
    "t"
        '
        'lblInvTxConcept
        '
        Me.lblInvTxConcept.AutoSize = True
        Me.lblInvTxConcept.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvTxConcept.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvTxConcept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvTxConcept.Location = New System.Drawing.Point(16, 90)
        Me.lblInvTxConcept.Name = "lblInvTxConcept"
        Me.lblInvTxConcept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvTxConcept.Size = New System.Drawing.Size(98, 13)
        Me.lblInvTxConcept.TabIndex = 43
        Me.lblInvTxConcept.Text = "Koncept (concept):"
        '
        'lblInvTxIcon
        '
        Me.lblInvTxIcon.AutoSize = True
        Me.lblInvTxIcon.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvTxIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvTxIcon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvTxIcon.Location = New System.Drawing.Point(18, 122)
        Me.lblInvTxIcon.Name = "lblInvTxIcon"
        Me.lblInvTxIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvTxIcon.Size = New System.Drawing.Size(66, 13)
        Me.lblInvTxIcon.TabIndex = 42
        Me.lblInvTxIcon.Text = "Ikona (icon):"
        '
        'lblInvTxStyle
        '
        Me.lblInvTxStyle.AutoSize = True
        Me.lblInvTxStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvTxStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvTxStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvTxStyle.Location = New System.Drawing.Point(268, 127)
        Me.lblInvTxStyle.Name = "lblInvTxStyle"
        Me.lblInvTxStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvTxStyle.Size = New System.Drawing.Size(57, 13)
        Me.lblInvTxStyle.TabIndex = 41
        Me.lblInvTxStyle.Text = "Styl (style):"
        '
        'lblInvTxDesc
        '
        Me.lblInvTxDesc.AutoSize = True
        Me.lblInvTxDesc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvTxDesc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvTxDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvTxDesc.Location = New System.Drawing.Point(18, 170)
        Me.lblInvTxDesc.Name = "lblInvTxDesc"
        Me.lblInvTxDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvTxDesc.Size = New System.Drawing.Size(68, 13)
        Me.lblInvTxDesc.TabIndex = 40
        Me.lblInvTxDesc.Text = "Popis (desc):"
        '
        'pctInitsAction
        '
        Me.pctInitsAction.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctInitsAction.Controls.Add(Me.txtInvAcIcon)
        Me.pctInitsAction.Controls.Add(Me.txtInvAcDesc)
        Me.pctInitsAction.Controls.Add(Me.txtInvAcConcept)
        Me.pctInitsAction.Controls.Add(Me.txtInvAcTrigger)
        Me.pctInitsAction.Controls.Add(Me.lblInvAcIcon)
        Me.pctInitsAction.Controls.Add(Me.lblInvAcDesc)
        Me.pctInitsAction.Controls.Add(Me.lblInvAcConcept)
        Me.pctInitsAction.Controls.Add(Me.lblInvAcTrigger)
        Me.pctInitsAction.Controls.Add(Me.lblInvHelpAction)
        Me.pctInitsAction.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctInitsAction.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctInitsAction.Location = New System.Drawing.Point(93, 574)
        Me.pctInitsAction.Name = "pctInitsAction"
        Me.pctInitsAction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctInitsAction.Size = New System.Drawing.Size(521, 249)
        Me.pctInitsAction.TabIndex = 258
        Me.pctInitsAction.TabStop = True
        Me.pctInitsAction.Visible = False
        '
        'txtInvAcIcon
        '
        Me.txtInvAcIcon.AcceptsReturn = True
        Me.txtInvAcIcon.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvAcIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvAcIcon.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvAcIcon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvAcIcon.Location = New System.Drawing.Point(168, 89)
        Me.txtInvAcIcon.MaxLength = 0
        Me.txtInvAcIcon.Name = "txtInvAcIcon"
        Me.txtInvAcIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvAcIcon.Size = New System.Drawing.Size(121, 20)
        Me.txtInvAcIcon.TabIndex = 116
        '
        'txtInvAcDesc
        '
        Me.txtInvAcDesc.AcceptsReturn = True
        Me.txtInvAcDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvAcDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvAcDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvAcDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvAcDesc.Location = New System.Drawing.Point(168, 117)
        Me.txtInvAcDesc.MaxLength = 0
        Me.txtInvAcDesc.Name = "txtInvAcDesc"
        Me.txtInvAcDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvAcDesc.Size = New System.Drawing.Size(289, 20)
        Me.txtInvAcDesc.TabIndex = 115
        '
        'lblInvAcIcon
        '
        Me.lblInvAcIcon.AutoSize = True
        Me.lblInvAcIcon.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvAcIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvAcIcon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvAcIcon.Location = New System.Drawing.Point(24, 92)
        Me.lblInvAcIcon.Name = "lblInvAcIcon"
        Me.lblInvAcIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvAcIcon.Size = New System.Drawing.Size(66, 13)
        Me.lblInvAcIcon.TabIndex = 120
        Me.lblInvAcIcon.Text = "Ikona (icon):"
        '
        'lblInvAcDesc
        '
        Me.lblInvAcDesc.AutoSize = True
        Me.lblInvAcDesc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvAcDesc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvAcDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvAcDesc.Location = New System.Drawing.Point(24, 120)
        Me.lblInvAcDesc.Name = "lblInvAcDesc"
        Me.lblInvAcDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvAcDesc.Size = New System.Drawing.Size(68, 13)
        Me.lblInvAcDesc.TabIndex = 119
        Me.lblInvAcDesc.Text = "Popis (desc):"
        '
        'lblInvAcConcept
        '
        Me.lblInvAcConcept.AutoSize = True
        Me.lblInvAcConcept.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvAcConcept.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvAcConcept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvAcConcept.Location = New System.Drawing.Point(24, 64)
        Me.lblInvAcConcept.Name = "lblInvAcConcept"
        Me.lblInvAcConcept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvAcConcept.Size = New System.Drawing.Size(98, 13)
        Me.lblInvAcConcept.TabIndex = 118
        Me.lblInvAcConcept.Text = "Koncept (concept):"
        '
        'lblInvAcTrigger
        '
        Me.lblInvAcTrigger.AutoSize = True
        Me.lblInvAcTrigger.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvAcTrigger.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvAcTrigger.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvAcTrigger.Location = New System.Drawing.Point(24, 148)
        Me.lblInvAcTrigger.Name = "lblInvAcTrigger"
        Me.lblInvAcTrigger.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvAcTrigger.Size = New System.Drawing.Size(93, 13)
        Me.lblInvAcTrigger.TabIndex = 117
        Me.lblInvAcTrigger.Text = "Spouštěč (trigger):"
        '
        'lblInvHelpAction
        '
        Me.lblInvHelpAction.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvHelpAction.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvHelpAction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvHelpAction.Location = New System.Drawing.Point(24, 16)
        Me.lblInvHelpAction.Name = "lblInvHelpAction"
        Me.lblInvHelpAction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvHelpAction.Size = New System.Drawing.Size(433, 25)
        Me.lblInvHelpAction.TabIndex = 112
        Me.lblInvHelpAction.Text = "Výchozí hodnoty vlastností jednotlivých segmentů při jejich neuvedení v XDS - ak" &
    "ce"
        '
        'pctFoldersReplicator
        '
        Me.pctFoldersReplicator.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctFoldersReplicator.Controls.Add(Me.chkFldUseDocsForXdsDesing)
        Me.pctFoldersReplicator.Controls.Add(Me.cmdFldVersions)
        Me.pctFoldersReplicator.Controls.Add(Me.txtFldXdsDesignSubfolder)
        Me.pctFoldersReplicator.Controls.Add(Me.txtFldAppVersions)
        Me.pctFoldersReplicator.Controls.Add(Me.cmdFldInput)
        Me.pctFoldersReplicator.Controls.Add(Me.txtFldAppSyst)
        Me.pctFoldersReplicator.Controls.Add(Me.cmdFldSystem)
        Me.pctFoldersReplicator.Controls.Add(Me.txtFldSystem)
        Me.pctFoldersReplicator.Controls.Add(Me.Label11)
        Me.pctFoldersReplicator.Controls.Add(Me.lblFldXdsDesignSubfolder)
        Me.pctFoldersReplicator.Controls.Add(Me.lblFldVersions)
        Me.pctFoldersReplicator.Controls.Add(Me.lblFldInput)
        Me.pctFoldersReplicator.Controls.Add(Me.lblFldSystem)
        Me.pctFoldersReplicator.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctFoldersReplicator.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctFoldersReplicator.Location = New System.Drawing.Point(75, 582)
        Me.pctFoldersReplicator.Name = "pctFoldersReplicator"
        Me.pctFoldersReplicator.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctFoldersReplicator.Size = New System.Drawing.Size(521, 249)
        Me.pctFoldersReplicator.TabIndex = 259
        Me.pctFoldersReplicator.TabStop = True
        Me.pctFoldersReplicator.Visible = False
        '
        'cmdFldVersions
        '
        Me.cmdFldVersions.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldVersions.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldVersions.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldVersions.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldVersions.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldVersions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldVersions.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldVersions.Location = New System.Drawing.Point(419, 179)
        Me.cmdFldVersions.Name = "cmdFldVersions"
        Me.cmdFldVersions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldVersions.Size = New System.Drawing.Size(80, 21)
        Me.cmdFldVersions.TabIndex = 17
        Me.cmdFldVersions.Text = "Najít ..."
        Me.cmdFldVersions.UseVisualStyleBackColor = False
        '
        'txtFldXdsDesignSubfolder
        '
        Me.txtFldXdsDesignSubfolder.AcceptsReturn = True
        Me.txtFldXdsDesignSubfolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtFldXdsDesignSubfolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFldXdsDesignSubfolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFldXdsDesignSubfolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFldXdsDesignSubfolder.Location = New System.Drawing.Point(218, 216)
        Me.txtFldXdsDesignSubfolder.MaxLength = 0
        Me.txtFldXdsDesignSubfolder.Name = "txtFldXdsDesignSubfolder"
        Me.txtFldXdsDesignSubfolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFldXdsDesignSubfolder.Size = New System.Drawing.Size(281, 20)
        Me.txtFldXdsDesignSubfolder.TabIndex = 16
        '
        'cmdFldInput
        '
        Me.cmdFldInput.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldInput.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldInput.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldInput.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldInput.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldInput.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldInput.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldInput.Location = New System.Drawing.Point(419, 135)
        Me.cmdFldInput.Name = "cmdFldInput"
        Me.cmdFldInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldInput.Size = New System.Drawing.Size(80, 21)
        Me.cmdFldInput.TabIndex = 15
        Me.cmdFldInput.Text = "Najít ..."
        Me.cmdFldInput.UseVisualStyleBackColor = False
        '
        'cmdFldSystem
        '
        Me.cmdFldSystem.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldSystem.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldSystem.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldSystem.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldSystem.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldSystem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldSystem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldSystem.Location = New System.Drawing.Point(419, 91)
        Me.cmdFldSystem.Name = "cmdFldSystem"
        Me.cmdFldSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldSystem.Size = New System.Drawing.Size(80, 21)
        Me.cmdFldSystem.TabIndex = 13
        Me.cmdFldSystem.Text = "Najít ..."
        Me.cmdFldSystem.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label11.Location = New System.Drawing.Point(16, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(481, 33)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Pracovní složky replikátoru a tvořeného serveru pro tuto aplikaci. Vstupní a výstu" &
    "pní složky tvorby + systémové složky pro tuto aplikaci."
        '
        'lblFldXdsDesignSubfolder
        '
        Me.lblFldXdsDesignSubfolder.AutoSize = True
        Me.lblFldXdsDesignSubfolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldXdsDesignSubfolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldXdsDesignSubfolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldXdsDesignSubfolder.Location = New System.Drawing.Point(77, 218)
        Me.lblFldXdsDesignSubfolder.Name = "lblFldXdsDesignSubfolder"
        Me.lblFldXdsDesignSubfolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldXdsDesignSubfolder.Size = New System.Drawing.Size(109, 13)
        Me.lblFldXdsDesignSubfolder.TabIndex = 21
        Me.lblFldXdsDesignSubfolder.Text = "» volitelná podsložka:"
        '
        'lblFldVersions
        '
        Me.lblFldVersions.AutoSize = True
        Me.lblFldVersions.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldVersions.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldVersions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldVersions.Location = New System.Drawing.Point(24, 144)
        Me.lblFldVersions.Name = "lblFldVersions"
        Me.lblFldVersions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldVersions.Size = New System.Drawing.Size(252, 13)
        Me.lblFldVersions.TabIndex = 21
        Me.lblFldVersions.Text = "Složka pro tvorbu verzí aplikace (výstup replikátoru)"
        '
        'lblFldInput
        '
        Me.lblFldInput.AutoSize = True
        Me.lblFldInput.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldInput.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldInput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldInput.Location = New System.Drawing.Point(24, 100)
        Me.lblFldInput.Name = "lblFldInput"
        Me.lblFldInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldInput.Size = New System.Drawing.Size(228, 13)
        Me.lblFldInput.TabIndex = 20
        Me.lblFldInput.Text = "Složka aplikace (XDS, DAD, role, šablony atd.)"
        '
        'lblFldSystem
        '
        Me.lblFldSystem.AutoSize = True
        Me.lblFldSystem.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldSystem.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldSystem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldSystem.Location = New System.Drawing.Point(24, 56)
        Me.lblFldSystem.Name = "lblFldSystem"
        Me.lblFldSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldSystem.Size = New System.Drawing.Size(147, 13)
        Me.lblFldSystem.TabIndex = 19
        Me.lblFldSystem.Text = "Systémová složka replikátoru:"
        '
        'lblFldAppSchemas
        '
        Me.lblFldAppSchemas.AutoSize = True
        Me.lblFldAppSchemas.Location = New System.Drawing.Point(257, 46)
        Me.lblFldAppSchemas.Name = "lblFldAppSchemas"
        Me.lblFldAppSchemas.Size = New System.Drawing.Size(55, 13)
        Me.lblFldAppSchemas.TabIndex = 25
        Me.lblFldAppSchemas.Text = "Schemata"
        '
        'cmdFldAppActualizeSrv
        '
        Me.cmdFldAppActualizeSrv.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppActualizeSrv.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppActualizeSrv.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppActualizeSrv.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppActualizeSrv.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppActualizeSrv.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppActualizeSrv.Location = New System.Drawing.Point(191, 258)
        Me.cmdFldAppActualizeSrv.Name = "cmdFldAppActualizeSrv"
        Me.cmdFldAppActualizeSrv.Size = New System.Drawing.Size(114, 25)
        Me.cmdFldAppActualizeSrv.TabIndex = 26
        Me.cmdFldAppActualizeSrv.Text = "» na server"
        Me.cmdFldAppActualizeSrv.UseVisualStyleBackColor = False
        '
        'lblFoldersOther02
        '
        Me.lblFoldersOther02.BackColor = System.Drawing.Color.Transparent
        Me.lblFoldersOther02.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFoldersOther02.Location = New System.Drawing.Point(236, 147)
        Me.lblFoldersOther02.Name = "lblFoldersOther02"
        Me.lblFoldersOther02.Size = New System.Drawing.Size(15, 24)
        Me.lblFoldersOther02.TabIndex = 21
        Me.lblFoldersOther02.Text = "»"
        Me.lblFoldersOther02.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstFldAppSchemas
        '
        Me.lstFldAppSchemas.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstFldAppSchemas.FormattingEnabled = True
        Me.lstFldAppSchemas.Location = New System.Drawing.Point(256, 63)
        Me.lstFldAppSchemas.Name = "lstFldAppSchemas"
        Me.lstFldAppSchemas.Size = New System.Drawing.Size(105, 145)
        Me.lstFldAppSchemas.Sorted = True
        Me.lstFldAppSchemas.TabIndex = 19
        '
        'lblFoldersOther01
        '
        Me.lblFoldersOther01.BackColor = System.Drawing.Color.Transparent
        Me.lblFoldersOther01.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFoldersOther01.Location = New System.Drawing.Point(108, 147)
        Me.lblFoldersOther01.Name = "lblFoldersOther01"
        Me.lblFoldersOther01.Size = New System.Drawing.Size(15, 24)
        Me.lblFoldersOther01.TabIndex = 18
        Me.lblFoldersOther01.Text = "»"
        Me.lblFoldersOther01.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFldAppServices
        '
        Me.lblFldAppServices.AutoSize = True
        Me.lblFldAppServices.Location = New System.Drawing.Point(124, 46)
        Me.lblFldAppServices.Name = "lblFldAppServices"
        Me.lblFldAppServices.Size = New System.Drawing.Size(38, 13)
        Me.lblFldAppServices.TabIndex = 17
        Me.lblFldAppServices.Text = "Služby"
        '
        'lstFldAppServices
        '
        Me.lstFldAppServices.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstFldAppServices.FormattingEnabled = True
        Me.lstFldAppServices.Location = New System.Drawing.Point(126, 63)
        Me.lstFldAppServices.Name = "lstFldAppServices"
        Me.lstFldAppServices.Size = New System.Drawing.Size(105, 145)
        Me.lstFldAppServices.Sorted = True
        Me.lstFldAppServices.TabIndex = 16
        '
        'lblFldAppTypes
        '
        Me.lblFldAppTypes.AutoSize = True
        Me.lblFldAppTypes.Location = New System.Drawing.Point(386, 165)
        Me.lblFldAppTypes.Name = "lblFldAppTypes"
        Me.lblFldAppTypes.Size = New System.Drawing.Size(73, 13)
        Me.lblFldAppTypes.TabIndex = 13
        Me.lblFldAppTypes.Text = "Typy pro XDS"
        '
        'lstFldAppApps
        '
        Me.lstFldAppApps.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstFldAppApps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lstFldAppApps.FormattingEnabled = True
        Me.lstFldAppApps.Location = New System.Drawing.Point(18, 63)
        Me.lstFldAppApps.Name = "lstFldAppApps"
        Me.lstFldAppApps.Size = New System.Drawing.Size(91, 223)
        Me.lstFldAppApps.Sorted = True
        Me.lstFldAppApps.TabIndex = 1
        '
        'lblFldAppApps
        '
        Me.lblFldAppApps.AutoSize = True
        Me.lblFldAppApps.Location = New System.Drawing.Point(15, 46)
        Me.lblFldAppApps.Name = "lblFldAppApps"
        Me.lblFldAppApps.Size = New System.Drawing.Size(48, 13)
        Me.lblFldAppApps.TabIndex = 0
        Me.lblFldAppApps.Text = "Aplikace"
        '
        'lstFldAppTypes
        '
        Me.lstFldAppTypes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstFldAppTypes.FormattingEnabled = True
        Me.lstFldAppTypes.Location = New System.Drawing.Point(388, 182)
        Me.lstFldAppTypes.Name = "lstFldAppTypes"
        Me.lstFldAppTypes.Size = New System.Drawing.Size(105, 93)
        Me.lstFldAppTypes.Sorted = True
        Me.lstFldAppTypes.TabIndex = 22
        '
        'lblFldAppHelp
        '
        Me.lblFldAppHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldAppHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldAppHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldAppHelp.Location = New System.Drawing.Point(13, 16)
        Me.lblFldAppHelp.Name = "lblFldAppHelp"
        Me.lblFldAppHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldAppHelp.Size = New System.Drawing.Size(465, 15)
        Me.lblFldAppHelp.TabIndex = 172
        Me.lblFldAppHelp.Text = "Aplikační typy - nastavení schemat pro mapování a nastavení pro webové služby"
        '
        'pctFoldersOtherApps
        '
        Me.pctFoldersOtherApps.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppSchemasRefr)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppProtcsRefr)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppProtcsEdit)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppProtcsCreate)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppTypesAdd)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppProtcsRemove)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppProtcsAdd)
        Me.pctFoldersOtherApps.Controls.Add(Me.lstFldAppProtcs)
        Me.pctFoldersOtherApps.Controls.Add(Me.lblFoldersOther03)
        Me.pctFoldersOtherApps.Controls.Add(Me.lblFldAppProtcs)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppTypesRemove)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppServicesRemove)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppServicesAddWsdl)
        Me.pctFoldersOtherApps.Controls.Add(Me.lblFldAppHelp)
        Me.pctFoldersOtherApps.Controls.Add(Me.lstFldAppTypes)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppAppsAdd)
        Me.pctFoldersOtherApps.Controls.Add(Me.lblFldAppApps)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppAppsRemove)
        Me.pctFoldersOtherApps.Controls.Add(Me.lstFldAppApps)
        Me.pctFoldersOtherApps.Controls.Add(Me.lblFldAppTypes)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppSchemasRemove)
        Me.pctFoldersOtherApps.Controls.Add(Me.lstFldAppServices)
        Me.pctFoldersOtherApps.Controls.Add(Me.lblFldAppServices)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppSchemasAdd)
        Me.pctFoldersOtherApps.Controls.Add(Me.lblFoldersOther01)
        Me.pctFoldersOtherApps.Controls.Add(Me.lstFldAppSchemas)
        Me.pctFoldersOtherApps.Controls.Add(Me.lblFoldersOther02)
        Me.pctFoldersOtherApps.Controls.Add(Me.cmdFldAppActualizeSrv)
        Me.pctFoldersOtherApps.Controls.Add(Me.lblFldAppSchemas)
        Me.pctFoldersOtherApps.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctFoldersOtherApps.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctFoldersOtherApps.Location = New System.Drawing.Point(52, 591)
        Me.pctFoldersOtherApps.Name = "pctFoldersOtherApps"
        Me.pctFoldersOtherApps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctFoldersOtherApps.Size = New System.Drawing.Size(521, 314)
        Me.pctFoldersOtherApps.TabIndex = 260
        Me.pctFoldersOtherApps.TabStop = True
        Me.pctFoldersOtherApps.Visible = False
        '
        'cmdFldAppSchemasRefr
        '
        Me.cmdFldAppSchemasRefr.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppSchemasRefr.BackgroundImage = My.Resources.Resources.refresh_32
        Me.cmdFldAppSchemasRefr.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmdFldAppSchemasRefr.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppSchemasRefr.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppSchemasRefr.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppSchemasRefr.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppSchemasRefr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppSchemasRefr.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdFldAppSchemasRefr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppSchemasRefr.Location = New System.Drawing.Point(360, 63)
        Me.cmdFldAppSchemasRefr.Name = "cmdFldAppSchemasRefr"
        Me.cmdFldAppSchemasRefr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppSchemasRefr.Size = New System.Drawing.Size(22, 20)
        Me.cmdFldAppSchemasRefr.TabIndex = 185
        Me.cmdFldAppSchemasRefr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdFldAppSchemasRefr.UseVisualStyleBackColor = False
        '
        'cmdFldAppProtcsRefr
        '
        Me.cmdFldAppProtcsRefr.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppProtcsRefr.BackgroundImage = My.Resources.Resources.refresh_32
        Me.cmdFldAppProtcsRefr.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmdFldAppProtcsRefr.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppProtcsRefr.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppProtcsRefr.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppProtcsRefr.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppProtcsRefr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppProtcsRefr.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdFldAppProtcsRefr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppProtcsRefr.Location = New System.Drawing.Point(230, 84)
        Me.cmdFldAppProtcsRefr.Name = "cmdFldAppProtcsRefr"
        Me.cmdFldAppProtcsRefr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppProtcsRefr.Size = New System.Drawing.Size(22, 20)
        Me.cmdFldAppProtcsRefr.TabIndex = 184
        Me.cmdFldAppProtcsRefr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdFldAppProtcsRefr.UseVisualStyleBackColor = False
        '
        'cmdFldAppProtcsEdit
        '
        Me.cmdFldAppProtcsEdit.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppProtcsEdit.BackgroundImage = My.Resources.Resources.Write3
        Me.cmdFldAppProtcsEdit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmdFldAppProtcsEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppProtcsEdit.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppProtcsEdit.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppProtcsEdit.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppProtcsEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppProtcsEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdFldAppProtcsEdit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppProtcsEdit.Location = New System.Drawing.Point(230, 63)
        Me.cmdFldAppProtcsEdit.Name = "cmdFldAppProtcsEdit"
        Me.cmdFldAppProtcsEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppProtcsEdit.Size = New System.Drawing.Size(22, 20)
        Me.cmdFldAppProtcsEdit.TabIndex = 183
        Me.cmdFldAppProtcsEdit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdFldAppProtcsEdit.UseVisualStyleBackColor = False
        '
        'cmdFldAppProtcsCreate
        '
        Me.cmdFldAppProtcsCreate.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppProtcsCreate.BackgroundImage = My.Resources.Resources.Plus
        Me.cmdFldAppProtcsCreate.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdFldAppProtcsCreate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppProtcsCreate.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppProtcsCreate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppProtcsCreate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppProtcsCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppProtcsCreate.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdFldAppProtcsCreate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppProtcsCreate.Location = New System.Drawing.Point(229, 214)
        Me.cmdFldAppProtcsCreate.Name = "cmdFldAppProtcsCreate"
        Me.cmdFldAppProtcsCreate.Padding = New System.Windows.Forms.Padding(3)
        Me.cmdFldAppProtcsCreate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppProtcsCreate.Size = New System.Drawing.Size(24, 25)
        Me.cmdFldAppProtcsCreate.TabIndex = 182
        Me.cmdFldAppProtcsCreate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdFldAppProtcsCreate.UseVisualStyleBackColor = False
        '
        'cmdFldAppTypesAdd
        '
        Me.cmdFldAppTypesAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppTypesAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppTypesAdd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppTypesAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppTypesAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppTypesAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppTypesAdd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppTypesAdd.Location = New System.Drawing.Point(446, 280)
        Me.cmdFldAppTypesAdd.Name = "cmdFldAppTypesAdd"
        Me.cmdFldAppTypesAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppTypesAdd.Size = New System.Drawing.Size(48, 25)
        Me.cmdFldAppTypesAdd.TabIndex = 181
        Me.cmdFldAppTypesAdd.Text = "+ typ"
        Me.cmdFldAppTypesAdd.UseVisualStyleBackColor = False
        '
        'cmdFldAppProtcsRemove
        '
        Me.cmdFldAppProtcsRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppProtcsRemove.BackgroundImage = My.Resources.Resources.Cancel
        Me.cmdFldAppProtcsRemove.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmdFldAppProtcsRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppProtcsRemove.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppProtcsRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppProtcsRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppProtcsRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppProtcsRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppProtcsRemove.Location = New System.Drawing.Point(491, 133)
        Me.cmdFldAppProtcsRemove.Name = "cmdFldAppProtcsRemove"
        Me.cmdFldAppProtcsRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppProtcsRemove.Size = New System.Drawing.Size(23, 23)
        Me.cmdFldAppProtcsRemove.TabIndex = 180
        Me.cmdFldAppProtcsRemove.UseVisualStyleBackColor = False
        '
        'cmdFldAppProtcsAdd
        '
        Me.cmdFldAppProtcsAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppProtcsAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppProtcsAdd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppProtcsAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppProtcsAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppProtcsAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppProtcsAdd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppProtcsAdd.Location = New System.Drawing.Point(388, 280)
        Me.cmdFldAppProtcsAdd.Name = "cmdFldAppProtcsAdd"
        Me.cmdFldAppProtcsAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppProtcsAdd.Size = New System.Drawing.Size(57, 25)
        Me.cmdFldAppProtcsAdd.TabIndex = 179
        Me.cmdFldAppProtcsAdd.Text = "+ prot."
        Me.cmdFldAppProtcsAdd.UseVisualStyleBackColor = False
        '
        'lstFldAppProtcs
        '
        Me.lstFldAppProtcs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstFldAppProtcs.FormattingEnabled = True
        Me.lstFldAppProtcs.Location = New System.Drawing.Point(388, 63)
        Me.lstFldAppProtcs.Name = "lstFldAppProtcs"
        Me.lstFldAppProtcs.Size = New System.Drawing.Size(105, 93)
        Me.lstFldAppProtcs.Sorted = True
        Me.lstFldAppProtcs.TabIndex = 176
        '
        'lblFoldersOther03
        '
        Me.lblFoldersOther03.BackColor = System.Drawing.Color.Transparent
        Me.lblFoldersOther03.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFoldersOther03.Location = New System.Drawing.Point(367, 147)
        Me.lblFoldersOther03.Name = "lblFoldersOther03"
        Me.lblFoldersOther03.Size = New System.Drawing.Size(15, 24)
        Me.lblFoldersOther03.TabIndex = 177
        Me.lblFoldersOther03.Text = "»"
        Me.lblFoldersOther03.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFldAppProtcs
        '
        Me.lblFldAppProtcs.AutoSize = True
        Me.lblFldAppProtcs.Location = New System.Drawing.Point(386, 46)
        Me.lblFldAppProtcs.Name = "lblFldAppProtcs"
        Me.lblFldAppProtcs.Size = New System.Drawing.Size(51, 13)
        Me.lblFldAppProtcs.TabIndex = 178
        Me.lblFldAppProtcs.Text = "Protokoly"
        '
        'cmdFldAppTypesRemove
        '
        Me.cmdFldAppTypesRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppTypesRemove.BackgroundImage = My.Resources.Resources.Cancel
        Me.cmdFldAppTypesRemove.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmdFldAppTypesRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppTypesRemove.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppTypesRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppTypesRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppTypesRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppTypesRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppTypesRemove.Location = New System.Drawing.Point(491, 253)
        Me.cmdFldAppTypesRemove.Name = "cmdFldAppTypesRemove"
        Me.cmdFldAppTypesRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppTypesRemove.Size = New System.Drawing.Size(23, 22)
        Me.cmdFldAppTypesRemove.TabIndex = 175
        Me.cmdFldAppTypesRemove.UseVisualStyleBackColor = False
        '
        'cmdFldAppServicesRemove
        '
        Me.cmdFldAppServicesRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppServicesRemove.BackgroundImage = My.Resources.Resources.Cancel
        Me.cmdFldAppServicesRemove.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmdFldAppServicesRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppServicesRemove.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppServicesRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppServicesRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppServicesRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppServicesRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppServicesRemove.Location = New System.Drawing.Point(230, 185)
        Me.cmdFldAppServicesRemove.Name = "cmdFldAppServicesRemove"
        Me.cmdFldAppServicesRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppServicesRemove.Size = New System.Drawing.Size(23, 23)
        Me.cmdFldAppServicesRemove.TabIndex = 174
        Me.cmdFldAppServicesRemove.UseVisualStyleBackColor = False
        '
        'cmdFldAppServicesAddWsdl
        '
        Me.cmdFldAppServicesAddWsdl.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppServicesAddWsdl.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppServicesAddWsdl.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppServicesAddWsdl.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppServicesAddWsdl.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppServicesAddWsdl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppServicesAddWsdl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppServicesAddWsdl.Location = New System.Drawing.Point(126, 214)
        Me.cmdFldAppServicesAddWsdl.Name = "cmdFldAppServicesAddWsdl"
        Me.cmdFldAppServicesAddWsdl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppServicesAddWsdl.Size = New System.Drawing.Size(104, 25)
        Me.cmdFldAppServicesAddWsdl.TabIndex = 173
        Me.cmdFldAppServicesAddWsdl.Text = "+ WPS/WSDL..."
        Me.cmdFldAppServicesAddWsdl.UseVisualStyleBackColor = False
        '
        'cmdFldAppAppsAdd
        '
        Me.cmdFldAppAppsAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppAppsAdd.BackgroundImage = My.Resources.Resources.Plus
        Me.cmdFldAppAppsAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmdFldAppAppsAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppAppsAdd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppAppsAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppAppsAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppAppsAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppAppsAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdFldAppAppsAdd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppAppsAdd.Location = New System.Drawing.Point(86, 44)
        Me.cmdFldAppAppsAdd.Name = "cmdFldAppAppsAdd"
        Me.cmdFldAppAppsAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppAppsAdd.Size = New System.Drawing.Size(22, 20)
        Me.cmdFldAppAppsAdd.TabIndex = 171
        Me.cmdFldAppAppsAdd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdFldAppAppsAdd.UseVisualStyleBackColor = False
        '
        'cmdFldAppAppsRemove
        '
        Me.cmdFldAppAppsRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppAppsRemove.BackgroundImage = My.Resources.Resources.Cancel
        Me.cmdFldAppAppsRemove.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmdFldAppAppsRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppAppsRemove.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppAppsRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppAppsRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppAppsRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppAppsRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppAppsRemove.Location = New System.Drawing.Point(108, 263)
        Me.cmdFldAppAppsRemove.Name = "cmdFldAppAppsRemove"
        Me.cmdFldAppAppsRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppAppsRemove.Size = New System.Drawing.Size(23, 23)
        Me.cmdFldAppAppsRemove.TabIndex = 170
        Me.cmdFldAppAppsRemove.UseVisualStyleBackColor = False
        '
        'cmdFldAppSchemasRemove
        '
        Me.cmdFldAppSchemasRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
    End Sub
End Class
