Partial Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
        Me.pctInitsDocument.Controls.Add(lblInvDcToolLevel)
        Me.pctInitsDocument.Controls.Add(lblInvDcDesc)
        Me.pctInitsDocument.Controls.Add(lblInvHelpDocument)
        Me.pctInitsDocument.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctInitsDocument.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctInitsDocument.Location = New System.Drawing.Point(208, 525)
        Me.pctInitsDocument.Name = "pctInitsDocument"
        Me.pctInitsDocument.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctInitsDocument.Size = New System.Drawing.Size(521, 249)
        Me.pctInitsDocument.TabIndex = 251
        Me.pctInitsDocument.TabStop = True
        Me.pctInitsDocument.Visible = False
        Me.txtInvDcDadInfo.AcceptsReturn = True
        Me.txtInvDcDadInfo.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcDadInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcDadInfo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcDadInfo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcDadInfo.Location = New System.Drawing.Point(203, 132)
        Me.txtInvDcDadInfo.MaxLength = 0
        Me.txtInvDcDadInfo.Name = "txtInvDcDadInfo"
        Me.txtInvDcDadInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcDadInfo.Size = New System.Drawing.Size(306, 20)
        Me.txtInvDcDadInfo.TabIndex = 99
        Me.txtInvDcConcept.AcceptsReturn = True
        Me.txtInvDcConcept.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcConcept.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcConcept.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcConcept.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcConcept.Location = New System.Drawing.Point(136, 44)
        Me.txtInvDcConcept.MaxLength = 0
        Me.txtInvDcConcept.Name = "txtInvDcConcept"
        Me.txtInvDcConcept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcConcept.Size = New System.Drawing.Size(113, 20)
        Me.txtInvDcConcept.TabIndex = 98
        Me.txtInvDcColor.AcceptsReturn = True
        Me.txtInvDcColor.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcColor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcColor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcColor.Location = New System.Drawing.Point(136, 64)
        Me.txtInvDcColor.MaxLength = 0
        Me.txtInvDcColor.Name = "txtInvDcColor"
        Me.txtInvDcColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcColor.Size = New System.Drawing.Size(113, 20)
        Me.txtInvDcColor.TabIndex = 97
        Me.chkInvDcHdm.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkInvDcHdm.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkInvDcHdm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkInvDcHdm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkInvDcHdm.Location = New System.Drawing.Point(272, 45)
        Me.chkInvDcHdm.Name = "chkInvDcHdm"
        Me.chkInvDcHdm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkInvDcHdm.Size = New System.Drawing.Size(217, 17)
        Me.chkInvDcHdm.TabIndex = 96
        Me.chkInvDcHdm.Text = "Evidence historie změn dokumentů (hdm)"
        Me.chkInvDcHdm.UseVisualStyleBackColor = False
        Me.txtInvDcGroup.AcceptsReturn = True
        Me.txtInvDcGroup.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcGroup.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcGroup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcGroup.Location = New System.Drawing.Point(136, 84)
        Me.txtInvDcGroup.MaxLength = 0
        Me.txtInvDcGroup.Name = "txtInvDcGroup"
        Me.txtInvDcGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcGroup.Size = New System.Drawing.Size(113, 20)
        Me.txtInvDcGroup.TabIndex = 95
        Me.txtInvDcSecrecyLev.AcceptsReturn = True
        Me.txtInvDcSecrecyLev.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcSecrecyLev.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcSecrecyLev.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcSecrecyLev.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcSecrecyLev.Location = New System.Drawing.Point(440, 88)
        Me.txtInvDcSecrecyLev.MaxLength = 0
        Me.txtInvDcSecrecyLev.Name = "txtInvDcSecrecyLev"
        Me.txtInvDcSecrecyLev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcSecrecyLev.Size = New System.Drawing.Size(33, 20)
        Me.txtInvDcSecrecyLev.TabIndex = 93
        Me.txtInvDcSection.AcceptsReturn = True
        Me.txtInvDcSection.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcSection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcSection.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcSection.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcSection.Location = New System.Drawing.Point(116, 160)
        Me.txtInvDcSection.MaxLength = 0
        Me.txtInvDcSection.Name = "txtInvDcSection"
        Me.txtInvDcSection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcSection.Size = New System.Drawing.Size(393, 20)
        Me.txtInvDcSection.TabIndex = 92
        Me.txtInvDcStyle.AcceptsReturn = True
        Me.txtInvDcStyle.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcStyle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcStyle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcStyle.Location = New System.Drawing.Point(84, 184)
        Me.txtInvDcStyle.MaxLength = 0
        Me.txtInvDcStyle.Name = "txtInvDcStyle"
        Me.txtInvDcStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcStyle.Size = New System.Drawing.Size(121, 20)
        Me.txtInvDcStyle.TabIndex = 91
        Me.txtInvDcStyleOfLabel.AcceptsReturn = True
        Me.txtInvDcStyleOfLabel.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcStyleOfLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcStyleOfLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcStyleOfLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcStyleOfLabel.Location = New System.Drawing.Point(372, 184)
        Me.txtInvDcStyleOfLabel.MaxLength = 0
        Me.txtInvDcStyleOfLabel.Name = "txtInvDcStyleOfLabel"
        Me.txtInvDcStyleOfLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcStyleOfLabel.Size = New System.Drawing.Size(137, 20)
        Me.txtInvDcStyleOfLabel.TabIndex = 90
        Me.txtInvDcIcon.AcceptsReturn = True
        Me.txtInvDcIcon.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcIcon.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcIcon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcIcon.Location = New System.Drawing.Point(136, 104)
        Me.txtInvDcIcon.MaxLength = 0
        Me.txtInvDcIcon.Name = "txtInvDcIcon"
        Me.txtInvDcIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcIcon.Size = New System.Drawing.Size(113, 20)
        Me.txtInvDcIcon.TabIndex = 89
        Me.txtInvDcToolLevel.AcceptsReturn = True
        Me.txtInvDcToolLevel.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcToolLevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcToolLevel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcToolLevel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcToolLevel.Location = New System.Drawing.Point(440, 108)
        Me.txtInvDcToolLevel.MaxLength = 0
        Me.txtInvDcToolLevel.Name = "txtInvDcToolLevel"
        Me.txtInvDcToolLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcToolLevel.Size = New System.Drawing.Size(69, 20)
        Me.txtInvDcToolLevel.TabIndex = 88
        Me.txtInvDcDesc.AcceptsReturn = True
        Me.txtInvDcDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvDcDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvDcDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvDcDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvDcDesc.Location = New System.Drawing.Point(84, 213)
        Me.txtInvDcDesc.MaxLength = 0
        Me.txtInvDcDesc.Name = "txtInvDcDesc"
        Me.txtInvDcDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvDcDesc.Size = New System.Drawing.Size(289, 20)
        Me.txtInvDcDesc.TabIndex = 87
        Me.lblInvDcAppType.AutoSize = True
        Me.lblInvDcAppType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcAppType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcAppType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcAppType.Location = New System.Drawing.Point(16, 134)
        Me.lblInvDcAppType.Name = "lblInvDcAppType"
        Me.lblInvDcAppType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcAppType.Size = New System.Drawing.Size(174, 13)
        Me.lblInvDcAppType.TabIndex = 110
        Me.lblInvDcAppType.Text = "Pomocné atributy v DAD (dad-info):"
        Me.lblInvDcConcept.AutoSize = True
        Me.lblInvDcConcept.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcConcept.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcConcept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcConcept.Location = New System.Drawing.Point(16, 47)
        Me.lblInvDcConcept.Name = "lblInvDcConcept"
        Me.lblInvDcConcept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcConcept.Size = New System.Drawing.Size(98, 13)
        Me.lblInvDcConcept.TabIndex = 109
        Me.lblInvDcConcept.Text = "Koncept (concept):"
        Me.lblInvDcColor.AutoSize = True
        Me.lblInvDcColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcColor.Location = New System.Drawing.Point(16, 66)
        Me.lblInvDcColor.Name = "lblInvDcColor"
        Me.lblInvDcColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcColor.Size = New System.Drawing.Size(70, 13)
        Me.lblInvDcColor.TabIndex = 108
        Me.lblInvDcColor.Text = "Barva (color):"
        Me.lblInvDcGroup.AutoSize = True
        Me.lblInvDcGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcGroup.Location = New System.Drawing.Point(16, 86)
        Me.lblInvDcGroup.Name = "lblInvDcGroup"
        Me.lblInvDcGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcGroup.Size = New System.Drawing.Size(85, 13)
        Me.lblInvDcGroup.TabIndex = 107
        Me.lblInvDcGroup.Text = "Skupina (group):"
        Me.lblInvDcSecrecyLev.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcSecrecyLev.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcSecrecyLev.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcSecrecyLev.Location = New System.Drawing.Point(276, 88)
        Me.lblInvDcSecrecyLev.Name = "lblInvDcSecrecyLev"
        Me.lblInvDcSecrecyLev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcSecrecyLev.Size = New System.Drawing.Size(161, 17)
        Me.lblInvDcSecrecyLev.TabIndex = 106
        Me.lblInvDcSecrecyLev.Text = "Přístupová úroveň (secrecy-lev):"
        Me.lblInvDcSection.AutoSize = True
        Me.lblInvDcSection.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcSection.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcSection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcSection.Location = New System.Drawing.Point(16, 162)
        Me.lblInvDcSection.Name = "lblInvDcSection"
        Me.lblInvDcSection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcSection.Size = New System.Drawing.Size(97, 13)
        Me.lblInvDcSection.TabIndex = 105
        Me.lblInvDcSection.Text = "Oddělení (section):"
        Me.lblInvDcStyle.AutoSize = True
        Me.lblInvDcStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcStyle.Location = New System.Drawing.Point(16, 186)
        Me.lblInvDcStyle.Name = "lblInvDcStyle"
        Me.lblInvDcStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcStyle.Size = New System.Drawing.Size(57, 13)
        Me.lblInvDcStyle.TabIndex = 104
        Me.lblInvDcStyle.Text = "Styl (style):"
        Me.lblInvDcStyleOfLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcStyleOfLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcStyleOfLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcStyleOfLabel.Location = New System.Drawing.Point(232, 183)
        Me.lblInvDcStyleOfLabel.Name = "lblInvDcStyleOfLabel"
        Me.lblInvDcStyleOfLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcStyleOfLabel.Size = New System.Drawing.Size(129, 17)
        Me.lblInvDcStyleOfLabel.TabIndex = 103
        Me.lblInvDcStyleOfLabel.Text = "Styl popisku (style-of-label):"
        Me.lblInvDcIcon.AutoSize = True
        Me.lblInvDcIcon.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcIcon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcIcon.Location = New System.Drawing.Point(16, 106)
        Me.lblInvDcIcon.Name = "lblInvDcIcon"
        Me.lblInvDcIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcIcon.Size = New System.Drawing.Size(66, 13)
        Me.lblInvDcIcon.TabIndex = 102
        Me.lblInvDcIcon.Text = "Ikona (icon):"
        Me.lblInvDcToolLevel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcToolLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcToolLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcToolLevel.Location = New System.Drawing.Point(276, 108)
        Me.lblInvDcToolLevel.Name = "lblInvDcToolLevel"
        Me.lblInvDcToolLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcToolLevel.Size = New System.Drawing.Size(149, 17)
        Me.lblInvDcToolLevel.TabIndex = 101
        Me.lblInvDcToolLevel.Text = "Přístup k nástrojům (tool-level):"
        Me.lblInvDcDesc.AutoSize = True
        Me.lblInvDcDesc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvDcDesc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvDcDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvDcDesc.Location = New System.Drawing.Point(16, 215)
        Me.lblInvDcDesc.Name = "lblInvDcDesc"
        Me.lblInvDcDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvDcDesc.Size = New System.Drawing.Size(68, 13)
        Me.lblInvDcDesc.TabIndex = 100
        Me.lblInvDcDesc.Text = "Popis (desc):"
        Me.lblInvHelpDocument.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvHelpDocument.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvHelpDocument.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvHelpDocument.Location = New System.Drawing.Point(24, 16)
        Me.lblInvHelpDocument.Name = "lblInvHelpDocument"
        Me.lblInvHelpDocument.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvHelpDocument.Size = New System.Drawing.Size(433, 25)
        Me.lblInvHelpDocument.TabIndex = 86
        Me.lblInvHelpDocument.Text = "Výchozí hodnoty vlastností jednotlivých segmentů při jejich neuvedení v XDS - doku" &
    "ment"
        Me.pctCompletStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctCompletStop.Controls.Add(chkCmpStpOnIdOverwriting)
        Me.pctCompletStop.Controls.Add(chkCmpStpDtwChange)
        Me.pctCompletStop.Controls.Add(chkCmpStpNonSandwichSrc)
        Me.pctCompletStop.Controls.Add(chkCmpStpErrorCumulation)
        Me.pctCompletStop.Controls.Add(chkCmpStpInheritMissing)
        Me.pctCompletStop.Controls.Add(chkCmpStpRepBehOnNoneRep)
        Me.pctCompletStop.Controls.Add(chkCmpStpEmptyBasedOn)
        Me.pctCompletStop.Controls.Add(chkCmpStpDuplicateSecCode)
        Me.pctCompletStop.Controls.Add(chkCmpStpDuplicateShort)
        Me.pctCompletStop.Controls.Add(chkCmpStpUnvalidOrder)
        Me.pctCompletStop.Controls.Add(chkCmpStpUnvalidAttSelect)
        Me.pctCompletStop.Controls.Add(chkCmpStpSpecialService)
        Me.pctCompletStop.Controls.Add(chkCmpStpNonTextOperator)
        Me.pctCompletStop.Controls.Add(lblCmpStpHelp)
        Me.pctCompletStop.Controls.Add(lblCmpHelp)
        Me.pctCompletStop.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctCompletStop.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctCompletStop.Location = New System.Drawing.Point(190, 535)
        Me.pctCompletStop.Name = "pctCompletStop"
        Me.pctCompletStop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctCompletStop.Size = New System.Drawing.Size(521, 249)
        Me.pctCompletStop.TabIndex = 252
        Me.pctCompletStop.TabStop = True
        Me.pctCompletStop.Visible = False
        Me.lblCmpStpHelp.AutoSize = True
        Me.lblCmpStpHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCmpStpHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCmpStpHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmpStpHelp.Location = New System.Drawing.Point(22, 50)
        Me.lblCmpStpHelp.Name = "lblCmpStpHelp"
        Me.lblCmpStpHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCmpStpHelp.Size = New System.Drawing.Size(241, 13)
        Me.lblCmpStpHelp.TabIndex = 130
        Me.lblCmpStpHelp.Text = "Zastavit kompletaci XDS pokud program nalezne:"
        Me.lblCmpHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCmpHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCmpHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmpHelp.Location = New System.Drawing.Point(16, 16)
        Me.lblCmpHelp.Name = "lblCmpHelp"
        Me.lblCmpHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCmpHelp.Size = New System.Drawing.Size(502, 25)
        Me.lblCmpHelp.TabIndex = 122
        Me.lblCmpHelp.Text = "Nastavení podmínek a syntaxe tvorby kompletní definice informačního systému (compl" &
    "ete XDS)"
        Me.pctCustomer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctCustomer.Controls.Add(lblCusInstance)
        Me.pctCustomer.Controls.Add(cmbCusInstance)
        Me.pctCustomer.Controls.Add(cmdCusRemoveOtherLang)
        Me.pctCustomer.Controls.Add(cmdCusAddOtherLang)
        Me.pctCustomer.Controls.Add(lstCusOtherLangs)
        Me.pctCustomer.Controls.Add(lblCusOtherLangs)
        Me.pctCustomer.Controls.Add(txtCusDefaultLang)
        Me.pctCustomer.Controls.Add(lblCusDefaultLang)
        Me.pctCustomer.Controls.Add(txtCusName)
        Me.pctCustomer.Controls.Add(txtCusAddress)
        Me.pctCustomer.Controls.Add(txtCusWebURI)
        Me.pctCustomer.Controls.Add(txtCusDivision)
        Me.pctCustomer.Controls.Add(lblCusName)
        Me.pctCustomer.Controls.Add(lblCusHelp)
        Me.pctCustomer.Controls.Add(lblCusWebURI)
        Me.pctCustomer.Controls.Add(lblCusStreet)
        Me.pctCustomer.Controls.Add(lblCusDivision)
        Me.pctCustomer.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctCustomer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctCustomer.Location = New System.Drawing.Point(172, 541)
        Me.pctCustomer.Name = "pctCustomer"
        Me.pctCustomer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctCustomer.Size = New System.Drawing.Size(521, 271)
        Me.pctCustomer.TabIndex = 253
        Me.pctCustomer.TabStop = True
        Me.pctCustomer.Visible = False
        Me.lblCusInstance.AutoSize = True
        Me.lblCusInstance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCusInstance.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCusInstance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCusInstance.Location = New System.Drawing.Point(313, 64)
        Me.lblCusInstance.Name = "lblCusInstance"
        Me.lblCusInstance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCusInstance.Size = New System.Drawing.Size(51, 13)
        Me.lblCusInstance.TabIndex = 22
        Me.lblCusInstance.Text = "Instance:"
        Me.lblCusInstance.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.cmbCusInstance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCusInstance.FormattingEnabled = True
        Me.cmbCusInstance.Items.AddRange(New Object() {"DEV", "CODE", "TEST", "PRE", "PROD", "SPEC", "OTHER"})
        Me.cmbCusInstance.Location = New System.Drawing.Point(369, 61)
        Me.cmbCusInstance.Name = "cmbCusInstance"
        Me.cmbCusInstance.Size = New System.Drawing.Size(76, 21)
        Me.cmbCusInstance.TabIndex = 21
        Me.cmdCusRemoveOtherLang.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCusRemoveOtherLang.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCusRemoveOtherLang.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCusRemoveOtherLang.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCusRemoveOtherLang.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCusRemoveOtherLang.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCusRemoveOtherLang.Location = New System.Drawing.Point(435, 181)
        Me.cmdCusRemoveOtherLang.Name = "cmdCusRemoveOtherLang"
        Me.cmdCusRemoveOtherLang.Size = New System.Drawing.Size(64, 23)
        Me.cmdCusRemoveOtherLang.TabIndex = 20
        Me.cmdCusRemoveOtherLang.Text = "Odstranit"
        Me.cmdCusRemoveOtherLang.UseVisualStyleBackColor = False
        Me.cmdCusAddOtherLang.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCusAddOtherLang.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCusAddOtherLang.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCusAddOtherLang.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCusAddOtherLang.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCusAddOtherLang.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCusAddOtherLang.Location = New System.Drawing.Point(435, 157)
        Me.cmdCusAddOtherLang.Name = "cmdCusAddOtherLang"
        Me.cmdCusAddOtherLang.Size = New System.Drawing.Size(65, 22)
        Me.cmdCusAddOtherLang.TabIndex = 19
        Me.cmdCusAddOtherLang.Text = "Přidat..."
        Me.cmdCusAddOtherLang.UseVisualStyleBackColor = False
        Me.lstCusOtherLangs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCusOtherLangs.FormattingEnabled = True
        Me.lstCusOtherLangs.Location = New System.Drawing.Point(369, 124)
        Me.lstCusOtherLangs.Name = "lstCusOtherLangs"
        Me.lstCusOtherLangs.Size = New System.Drawing.Size(60, 80)
        Me.lstCusOtherLangs.TabIndex = 18
        Me.lblCusOtherLangs.AutoSize = True
        Me.lblCusOtherLangs.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCusOtherLangs.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCusOtherLangs.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCusOtherLangs.Location = New System.Drawing.Point(303, 124)
        Me.lblCusOtherLangs.Name = "lblCusOtherLangs"
        Me.lblCusOtherLangs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCusOtherLangs.Size = New System.Drawing.Size(67, 13)
        Me.lblCusOtherLangs.TabIndex = 17
        Me.lblCusOtherLangs.Text = "Další jazyky:"
        Me.lblCusOtherLangs.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.txtCusDefaultLang.AcceptsReturn = True
        Me.txtCusDefaultLang.BackColor = System.Drawing.Color.White
        Me.txtCusDefaultLang.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCusDefaultLang.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCusDefaultLang.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCusDefaultLang.Location = New System.Drawing.Point(369, 92)
        Me.txtCusDefaultLang.MaxLength = 0
        Me.txtCusDefaultLang.Name = "txtCusDefaultLang"
        Me.txtCusDefaultLang.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCusDefaultLang.Size = New System.Drawing.Size(60, 20)
        Me.txtCusDefaultLang.TabIndex = 16
        Me.txtCusDefaultLang.Text = "cs"
        Me.txtCusDefaultLang.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lblCusDefaultLang.AutoSize = True
        Me.lblCusDefaultLang.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCusDefaultLang.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCusDefaultLang.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCusDefaultLang.Location = New System.Drawing.Point(294, 95)
        Me.lblCusDefaultLang.Name = "lblCusDefaultLang"
        Me.lblCusDefaultLang.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCusDefaultLang.Size = New System.Drawing.Size(76, 13)
        Me.lblCusDefaultLang.TabIndex = 15
        Me.lblCusDefaultLang.Text = "Výchozí jazyk:"
        Me.lblCusDefaultLang.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.txtCusDivision.AcceptsReturn = True
        Me.txtCusDivision.BackColor = System.Drawing.Color.White
        Me.txtCusDivision.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCusDivision.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCusDivision.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCusDivision.Location = New System.Drawing.Point(78, 92)
        Me.txtCusDivision.MaxLength = 0
        Me.txtCusDivision.Name = "txtCusDivision"
        Me.txtCusDivision.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCusDivision.Size = New System.Drawing.Size(201, 20)
        Me.txtCusDivision.TabIndex = 2
        Me.lblCusName.AutoSize = True
        Me.lblCusName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCusName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCusName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCusName.Location = New System.Drawing.Point(16, 64)
        Me.lblCusName.Name = "lblCusName"
        Me.lblCusName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCusName.Size = New System.Drawing.Size(41, 13)
        Me.lblCusName.TabIndex = 8
        Me.lblCusName.Text = "Název:"
        Me.lblCusHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCusHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCusHelp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCusHelp.Location = New System.Drawing.Point(16, 24)
        Me.lblCusHelp.Name = "lblCusHelp"
        Me.lblCusHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCusHelp.Size = New System.Drawing.Size(449, 25)
        Me.lblCusHelp.TabIndex = 7
        Me.lblCusHelp.Text = "Obecné informace o klientovi, který aplikaci používá nebo bude používat. Tyto úda" &
    "je jsou především orientační."
        Me.lblCusWebURI.AutoSize = True
        Me.lblCusWebURI.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCusWebURI.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCusWebURI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCusWebURI.Location = New System.Drawing.Point(16, 226)
        Me.lblCusWebURI.Name = "lblCusWebURI"
        Me.lblCusWebURI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCusWebURI.Size = New System.Drawing.Size(61, 13)
        Me.lblCusWebURI.TabIndex = 6
        Me.lblCusWebURI.Text = "Web (URI):"
        Me.lblCusStreet.AutoSize = True
        Me.lblCusStreet.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCusStreet.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCusStreet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCusStreet.Location = New System.Drawing.Point(16, 124)
        Me.lblCusStreet.Name = "lblCusStreet"
        Me.lblCusStreet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCusStreet.Size = New System.Drawing.Size(43, 13)
        Me.lblCusStreet.TabIndex = 6
        Me.lblCusStreet.Text = "Adresa:"
        Me.lblCusDivision.AutoSize = True
        Me.lblCusDivision.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCusDivision.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCusDivision.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCusDivision.Location = New System.Drawing.Point(15, 93)
        Me.lblCusDivision.Name = "lblCusDivision"
        Me.lblCusDivision.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCusDivision.Size = New System.Drawing.Size(39, 13)
        Me.lblCusDivision.TabIndex = 5
        Me.lblCusDivision.Text = "Divize:"
        Me.pctInitsElement.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctInitsElement.Controls.Add(chkInvElNullable)
        Me.pctInitsElement.Controls.Add(cmdInvElStyles)
        Me.pctInitsElement.Controls.Add(txtInvElRepBhv)
        Me.pctInitsElement.Controls.Add(txtInvElConcept)
        Me.pctInitsElement.Controls.Add(txtInvElStyle)
        Me.pctInitsElement.Controls.Add(txtInvElStyleOfLabel)
        Me.pctInitsElement.Controls.Add(txtInvElDType)
        Me.pctInitsElement.Controls.Add(txtInvElFType)
        Me.pctInitsElement.Controls.Add(txtInvElIcon)
        Me.pctInitsElement.Controls.Add(cmbInvElIcon)
        Me.pctInitsElement.Controls.Add(txtInvElStandLen)
        Me.pctInitsElement.Controls.Add(cmbInvElStandLen)
        Me.pctInitsElement.Controls.Add(txtInvElDesc)
        Me.pctInitsElement.Controls.Add(lblInvElRepBhv)
        Me.pctInitsElement.Controls.Add(lblInvHelpElement)
        Me.pctInitsElement.Controls.Add(lblInvElConcept)
        Me.pctInitsElement.Controls.Add(lblInvElIcon)
        Me.pctInitsElement.Controls.Add(lblInvElStyle)
        Me.pctInitsElement.Controls.Add(lblInvElStyleOfLabel)
        Me.pctInitsElement.Controls.Add(lblInvElDType)
        Me.pctInitsElement.Controls.Add(lblInvElFType)
        Me.pctInitsElement.Controls.Add(lblInvElStandLen)
        Me.pctInitsElement.Controls.Add(lblInvElStandLen2)
        Me.pctInitsElement.Controls.Add(lblInitElStndHelp)
        Me.pctInitsElement.Controls.Add(lblInvElDesc)
        Me.pctInitsElement.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctInitsElement.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctInitsElement.Location = New System.Drawing.Point(150, 549)
        Me.pctInitsElement.Name = "pctInitsElement"
        Me.pctInitsElement.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctInitsElement.Size = New System.Drawing.Size(529, 292)
        Me.pctInitsElement.TabIndex = 254
        Me.pctInitsElement.TabStop = True
        Me.pctInitsElement.Visible = False
        Me.chkInvElNullable.AutoSize = True
        Me.chkInvElNullable.Location = New System.Drawing.Point(449, 214)
        Me.chkInvElNullable.Margin = New System.Windows.Forms.Padding(2)
        Me.chkInvElNullable.Name = "chkInvElNullable"
        Me.chkInvElNullable.Size = New System.Drawing.Size(68, 17)
        Me.chkInvElNullable.TabIndex = 231
        Me.chkInvElNullable.Text = "nullable?"
        Me.chkInvElNullable.UseVisualStyleBackColor = True
        Me.cmdInvElStyles.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdInvElStyles.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInvElStyles.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdInvElStyles.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdInvElStyles.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdInvElStyles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdInvElStyles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdInvElStyles.Location = New System.Drawing.Point(360, 155)
        Me.cmdInvElStyles.Name = "cmdInvElStyles"
        Me.cmdInvElStyles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInvElStyles.Size = New System.Drawing.Size(72, 45)
        Me.cmdInvElStyles.TabIndex = 230
        Me.cmdInvElStyles.Text = "Definice stylů..."
        Me.cmdInvElStyles.UseVisualStyleBackColor = False
        Me.txtInvElStyle.AcceptsReturn = True
        Me.txtInvElStyle.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvElStyle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvElStyle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvElStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvElStyle.Location = New System.Drawing.Point(150, 155)
        Me.txtInvElStyle.MaxLength = 0
        Me.txtInvElStyle.Name = "txtInvElStyle"
        Me.txtInvElStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvElStyle.Size = New System.Drawing.Size(204, 20)
        Me.txtInvElStyle.TabIndex = 61
        Me.txtInvElStyleOfLabel.AcceptsReturn = True
        Me.txtInvElStyleOfLabel.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvElStyleOfLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvElStyleOfLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvElStyleOfLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvElStyleOfLabel.Location = New System.Drawing.Point(150, 182)
        Me.txtInvElStyleOfLabel.MaxLength = 0
        Me.txtInvElStyleOfLabel.Name = "txtInvElStyleOfLabel"
        Me.txtInvElStyleOfLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvElStyleOfLabel.Size = New System.Drawing.Size(204, 20)
        Me.txtInvElStyleOfLabel.TabIndex = 63
        Me.txtInvElDType.AcceptsReturn = True
        Me.txtInvElDType.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvElDType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvElDType.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvElDType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvElDType.Location = New System.Drawing.Point(150, 70)
        Me.txtInvElDType.MaxLength = 0
        Me.txtInvElDType.Name = "txtInvElDType"
        Me.txtInvElDType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvElDType.Size = New System.Drawing.Size(113, 20)
        Me.txtInvElDType.TabIndex = 50
        Me.txtInvElFType.AcceptsReturn = True
        Me.txtInvElFType.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvElFType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvElFType.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvElFType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvElFType.Location = New System.Drawing.Point(150, 91)
        Me.txtInvElFType.MaxLength = 0
        Me.txtInvElFType.Name = "txtInvElFType"
        Me.txtInvElFType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvElFType.Size = New System.Drawing.Size(113, 20)
        Me.txtInvElFType.TabIndex = 52
        Me.txtInvElIcon.AcceptsReturn = True
        Me.txtInvElIcon.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvElIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvElIcon.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvElIcon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvElIcon.Location = New System.Drawing.Point(360, 120)
        Me.txtInvElIcon.MaxLength = 0
        Me.txtInvElIcon.Name = "txtInvElIcon"
        Me.txtInvElIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvElIcon.Size = New System.Drawing.Size(121, 20)
        Me.txtInvElIcon.TabIndex = 59
        Me.cmbInvElIcon.BackColor = System.Drawing.SystemColors.Window
        Me.cmbInvElIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbInvElIcon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInvElIcon.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbInvElIcon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbInvElIcon.Location = New System.Drawing.Point(150, 120)
        Me.cmbInvElIcon.Name = "cmbInvElIcon"
        Me.cmbInvElIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbInvElIcon.Size = New System.Drawing.Size(204, 21)
        Me.cmbInvElIcon.Sorted = True
        Me.cmbInvElIcon.TabIndex = 58
        Me.txtInvElDesc.AcceptsReturn = True
        Me.txtInvElDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvElDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvElDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvElDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvElDesc.Location = New System.Drawing.Point(28, 259)
        Me.txtInvElDesc.MaxLength = 0
        Me.txtInvElDesc.Name = "txtInvElDesc"
        Me.txtInvElDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvElDesc.Size = New System.Drawing.Size(485, 20)
        Me.txtInvElDesc.TabIndex = 71
        Me.lblInvElRepBhv.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvElRepBhv.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvElRepBhv.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblInvElRepBhv.Location = New System.Drawing.Point(272, 72)
        Me.lblInvElRepBhv.Name = "lblInvElRepBhv"
        Me.lblInvElRepBhv.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvElRepBhv.Size = New System.Drawing.Size(112, 39)
        Me.lblInvElRepBhv.TabIndex = 55
        Me.lblInvElRepBhv.Text = "Chování opakov. (repeat-behaviour)"
        Me.lblInvHelpElement.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvHelpElement.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvHelpElement.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvHelpElement.Location = New System.Drawing.Point(24, 16)
        Me.lblInvHelpElement.Name = "lblInvHelpElement"
        Me.lblInvHelpElement.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvHelpElement.Size = New System.Drawing.Size(433, 25)
        Me.lblInvHelpElement.TabIndex = 46
        Me.lblInvHelpElement.Text = "Výchozí hodnoty vlastností jednotlivých segmentů při jejich neuvedení v XDS - prvek"
        Me.lblInvElConcept.AutoSize = True
        Me.lblInvElConcept.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvElConcept.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvElConcept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvElConcept.Location = New System.Drawing.Point(24, 52)
        Me.lblInvElConcept.Name = "lblInvElConcept"
        Me.lblInvElConcept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvElConcept.Size = New System.Drawing.Size(98, 13)
        Me.lblInvElConcept.TabIndex = 47
        Me.lblInvElConcept.Text = "Koncept (concept):"
        Me.lblInvElIcon.AutoSize = True
        Me.lblInvElIcon.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvElIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvElIcon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvElIcon.Location = New System.Drawing.Point(24, 120)
        Me.lblInvElIcon.Name = "lblInvElIcon"
        Me.lblInvElIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvElIcon.Size = New System.Drawing.Size(84, 13)
        Me.lblInvElIcon.TabIndex = 57
        Me.lblInvElIcon.Text = "Ikona (icon) pro:"
        Me.lblInvElStyle.AutoSize = True
        Me.lblInvElStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvElStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvElStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvElStyle.Location = New System.Drawing.Point(87, 157)
        Me.lblInvElStyle.Name = "lblInvElStyle"
        Me.lblInvElStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvElStyle.Size = New System.Drawing.Size(57, 13)
        Me.lblInvElStyle.TabIndex = 60
        Me.lblInvElStyle.Text = "Styl (style):"
        Me.lblInvElStyleOfLabel.AutoSize = True
        Me.lblInvElStyleOfLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvElStyleOfLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvElStyleOfLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvElStyleOfLabel.Location = New System.Drawing.Point(10, 184)
        Me.lblInvElStyleOfLabel.Name = "lblInvElStyleOfLabel"
        Me.lblInvElStyleOfLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvElStyleOfLabel.Size = New System.Drawing.Size(134, 13)
        Me.lblInvElStyleOfLabel.TabIndex = 62
        Me.lblInvElStyleOfLabel.Text = "Styl popisku (style-of-label):"
        Me.lblInvElDType.AutoSize = True
        Me.lblInvElDType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvElDType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvElDType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvElDType.Location = New System.Drawing.Point(24, 73)
        Me.lblInvElDType.Name = "lblInvElDType"
        Me.lblInvElDType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvElDType.Size = New System.Drawing.Size(99, 13)
        Me.lblInvElDType.TabIndex = 49
        Me.lblInvElDType.Text = "Datový typ (d-type):"
        Me.lblInvElFType.AutoSize = True
        Me.lblInvElFType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvElFType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvElFType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvElFType.Location = New System.Drawing.Point(24, 93)
        Me.lblInvElFType.Name = "lblInvElFType"
        Me.lblInvElFType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvElFType.Size = New System.Drawing.Size(120, 13)
        Me.lblInvElFType.TabIndex = 51
        Me.lblInvElFType.Text = "Formulářový typ (f-type):"
        Me.lblInvElStandLen.AutoSize = True
        Me.lblInvElStandLen.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvElStandLen.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvElStandLen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvElStandLen.Location = New System.Drawing.Point(8, 211)
        Me.lblInvElStandLen.Name = "lblInvElStandLen"
        Me.lblInvElStandLen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvElStandLen.Size = New System.Drawing.Size(141, 13)
        Me.lblInvElStandLen.TabIndex = 64
        Me.lblInvElStandLen.Text = "Max. počet pozic pro d-type:"
        Me.lblInvElStandLen2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvElStandLen2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvElStandLen2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvElStandLen2.Location = New System.Drawing.Point(360, 215)
        Me.lblInvElStandLen2.Name = "lblInvElStandLen2"
        Me.lblInvElStandLen2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvElStandLen2.Size = New System.Drawing.Size(17, 17)
        Me.lblInvElStandLen2.TabIndex = 66
        Me.lblInvElStandLen2.Text = "je:"
        Me.lblInitElStndHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInitElStndHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInitElStndHelp.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.lblInitElStndHelp.Location = New System.Drawing.Point(140, 232)
        Me.lblInitElStndHelp.Name = "lblInitElStndHelp"
        Me.lblInitElStndHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInitElStndHelp.Size = New System.Drawing.Size(305, 21)
        Me.lblInitElStndHelp.TabIndex = 68
        Me.lblInitElStndHelp.Text = "(bližší nast. měny viz. ""Tvorba stránek/Detail čísla"")"
        Me.lblInitElStndHelp.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblInitElStndHelp.Visible = False
        Me.lblInvElDesc.AutoSize = True
        Me.lblInvElDesc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvElDesc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvElDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvElDesc.Location = New System.Drawing.Point(25, 241)
        Me.lblInvElDesc.Name = "lblInvElDesc"
        Me.lblInvElDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvElDesc.Size = New System.Drawing.Size(68, 13)
        Me.lblInvElDesc.TabIndex = 69
        Me.lblInvElDesc.Text = "Popis (desc):"
        Me.pctFoldersServer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctFoldersServer.Controls.Add(chkFldActuBetaV)
        Me.pctFoldersServer.Controls.Add(chkFldSrvCombinAuth)
        Me.pctFoldersServer.Controls.Add(txtFldSrvDadDir)
        Me.pctFoldersServer.Controls.Add(txtFldSrvWebDir)
        Me.pctFoldersServer.Controls.Add(chkFldSrvDadDir)
        Me.pctFoldersServer.Controls.Add(chkFldSrvWebDir)
        Me.pctFoldersServer.Controls.Add(lblFldSrvInstanceName)
        Me.pctFoldersServer.Controls.Add(txtFldSrvInstanceName)
        Me.pctFoldersServer.Controls.Add(cmdFldSrvDoInstall)
        Me.pctFoldersServer.Controls.Add(txtFldSrvPrg)
        Me.pctFoldersServer.Controls.Add(cmdFldSrvPrg)
        Me.pctFoldersServer.Controls.Add(lblFldSrvPrg)
        Me.pctFoldersServer.Controls.Add(chkFldActuOff)
        Me.pctFoldersServer.Controls.Add(lblFldSrvIntraVer)
        Me.pctFoldersServer.Controls.Add(cmbFldSrvIntraVer)
        Me.pctFoldersServer.Controls.Add(lblFldSrvBrimeriaVer)
        Me.pctFoldersServer.Controls.Add(cmbFldSrvBrimeriaVer)
        Me.pctFoldersServer.Controls.Add(txtFldSrvDatabase)
        Me.pctFoldersServer.Controls.Add(cmdFldSrvDataFiles)
        Me.pctFoldersServer.Controls.Add(cmdFldSrvSystem)
        Me.pctFoldersServer.Controls.Add(txtFldSrvWebRoot)
        Me.pctFoldersServer.Controls.Add(chkFldSrvOnLine)
        Me.pctFoldersServer.Controls.Add(txtFldSrvName)
        Me.pctFoldersServer.Controls.Add(lblFldSrvDatabase)
        Me.pctFoldersServer.Controls.Add(lblFldSrvSystem)
        Me.pctFoldersServer.Controls.Add(lblFldSrvName)
        Me.pctFoldersServer.Controls.Add(Label12)
        Me.pctFoldersServer.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctFoldersServer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctFoldersServer.Location = New System.Drawing.Point(130, 557)
        Me.pctFoldersServer.Name = "pctFoldersServer"
        Me.pctFoldersServer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctFoldersServer.Size = New System.Drawing.Size(521, 340)
        Me.pctFoldersServer.TabIndex = 256
        Me.pctFoldersServer.TabStop = True
        Me.pctFoldersServer.Visible = False
        Me.chkFldActuBetaV.AutoSize = True
        Me.chkFldActuBetaV.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkFldActuBetaV.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFldActuBetaV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkFldActuBetaV.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkFldActuBetaV.Location = New System.Drawing.Point(88, 313)
        Me.chkFldActuBetaV.Name = "chkFldActuBetaV"
        Me.chkFldActuBetaV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFldActuBetaV.Size = New System.Drawing.Size(121, 17)
        Me.chkFldActuBetaV.TabIndex = 297
        Me.chkFldActuBetaV.Text = "instalovat beta verze"
        Me.chkFldActuBetaV.UseVisualStyleBackColor = False
        Me.chkFldSrvDadDir.AutoSize = True
        Me.chkFldSrvDadDir.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkFldSrvDadDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFldSrvDadDir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkFldSrvDadDir.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkFldSrvDadDir.Location = New System.Drawing.Point(25, 159)
        Me.chkFldSrvDadDir.Name = "chkFldSrvDadDir"
        Me.chkFldSrvDadDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFldSrvDadDir.Size = New System.Drawing.Size(58, 17)
        Me.chkFldSrvDadDir.TabIndex = 293
        Me.chkFldSrvDadDir.Text = "dad-dir:"
        Me.chkFldSrvDadDir.UseVisualStyleBackColor = False
        Me.chkFldSrvWebDir.AutoSize = True
        Me.chkFldSrvWebDir.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkFldSrvWebDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFldSrvWebDir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkFldSrvWebDir.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkFldSrvWebDir.Location = New System.Drawing.Point(25, 93)
        Me.chkFldSrvWebDir.Name = "chkFldSrvWebDir"
        Me.chkFldSrvWebDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFldSrvWebDir.Size = New System.Drawing.Size(60, 17)
        Me.chkFldSrvWebDir.TabIndex = 292
        Me.chkFldSrvWebDir.Text = "web-dir:"
        Me.chkFldSrvWebDir.UseVisualStyleBackColor = False
        Me.lblFldSrvInstanceName.AutoSize = True
        Me.lblFldSrvInstanceName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldSrvInstanceName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldSrvInstanceName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldSrvInstanceName.Location = New System.Drawing.Point(371, 280)
        Me.lblFldSrvInstanceName.Name = "lblFldSrvInstanceName"
        Me.lblFldSrvInstanceName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldSrvInstanceName.Size = New System.Drawing.Size(104, 13)
        Me.lblFldSrvInstanceName.TabIndex = 291
        Me.lblFldSrvInstanceName.Text = "Jako další s názvem"
        Me.cmdFldSrvDoInstall.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldSrvDoInstall.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldSrvDoInstall.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldSrvDoInstall.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldSrvDoInstall.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldSrvDoInstall.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldSrvDoInstall.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdFldSrvDoInstall.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldSrvDoInstall.Location = New System.Drawing.Point(275, 284)
        Me.cmdFldSrvDoInstall.Name = "cmdFldSrvDoInstall"
        Me.cmdFldSrvDoInstall.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldSrvDoInstall.Size = New System.Drawing.Size(80, 30)
        Me.cmdFldSrvDoInstall.TabIndex = 289
        Me.cmdFldSrvDoInstall.Text = "Instalovat!"
        Me.cmdFldSrvDoInstall.UseVisualStyleBackColor = False
        Me.cmdFldSrvPrg.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldSrvPrg.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldSrvPrg.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldSrvPrg.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldSrvPrg.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldSrvPrg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldSrvPrg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldSrvPrg.Location = New System.Drawing.Point(418, 223)
        Me.cmdFldSrvPrg.Name = "cmdFldSrvPrg"
        Me.cmdFldSrvPrg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldSrvPrg.Size = New System.Drawing.Size(80, 22)
        Me.cmdFldSrvPrg.TabIndex = 287
        Me.cmdFldSrvPrg.Text = "Najít ..."
        Me.cmdFldSrvPrg.UseVisualStyleBackColor = False
        Me.lblFldSrvPrg.AutoSize = True
        Me.lblFldSrvPrg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFldSrvPrg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldSrvPrg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFldSrvPrg.Location = New System.Drawing.Point(25, 188)
        Me.lblFldSrvPrg.Name = "lblFldSrvPrg"
        Me.lblFldSrvPrg.RightToLeft = System.Windows.Forms.RightToLeft.No
    End Sub
#End Region
End Class
