Partial Class frmAppSettsDetail
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart3()
        Me.pctCompletSyntax.Controls.Add(Label3)
        Me.pctCompletSyntax.Controls.Add(Label4)
        Me.pctCompletSyntax.Controls.Add(lblCmpHelpSyntax)
        Me.pctCompletSyntax.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctCompletSyntax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctCompletSyntax.Location = New System.Drawing.Point(308, 476)
        Me.pctCompletSyntax.Name = "pctCompletSyntax"
        Me.pctCompletSyntax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctCompletSyntax.Size = New System.Drawing.Size(532, 249)
        Me.pctCompletSyntax.TabIndex = 244
        Me.pctCompletSyntax.TabStop = True
        Me.pctCompletSyntax.Visible = False
        Me.txtCmpNmsXsdRecsLevel.AcceptsReturn = True
        Me.txtCmpNmsXsdRecsLevel.BackColor = System.Drawing.SystemColors.Window
        Me.txtCmpNmsXsdRecsLevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCmpNmsXsdRecsLevel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCmpNmsXsdRecsLevel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCmpNmsXsdRecsLevel.Location = New System.Drawing.Point(176, 141)
        Me.txtCmpNmsXsdRecsLevel.MaxLength = 0
        Me.txtCmpNmsXsdRecsLevel.Name = "txtCmpNmsXsdRecsLevel"
        Me.txtCmpNmsXsdRecsLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCmpNmsXsdRecsLevel.Size = New System.Drawing.Size(43, 20)
        Me.txtCmpNmsXsdRecsLevel.TabIndex = 144
        Me.lblCmpNmsXsdRecsLevel.AutoSize = True
        Me.lblCmpNmsXsdRecsLevel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCmpNmsXsdRecsLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCmpNmsXsdRecsLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmpNmsXsdRecsLevel.Location = New System.Drawing.Point(17, 143)
        Me.lblCmpNmsXsdRecsLevel.Name = "lblCmpNmsXsdRecsLevel"
        Me.lblCmpNmsXsdRecsLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCmpNmsXsdRecsLevel.Size = New System.Drawing.Size(125, 13)
        Me.lblCmpNmsXsdRecsLevel.TabIndex = 145
        Me.lblCmpNmsXsdRecsLevel.Text = "Xsd - max. počet rekurzí "
        Me.chkCmpNmsCapitalLetters.AutoSize = True
        Me.chkCmpNmsCapitalLetters.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkCmpNmsCapitalLetters.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCmpNmsCapitalLetters.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCmpNmsCapitalLetters.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkCmpNmsCapitalLetters.Location = New System.Drawing.Point(40, 80)
        Me.chkCmpNmsCapitalLetters.Name = "chkCmpNmsCapitalLetters"
        Me.chkCmpNmsCapitalLetters.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCmpNmsCapitalLetters.Size = New System.Drawing.Size(130, 17)
        Me.chkCmpNmsCapitalLetters.TabIndex = 137
        Me.chkCmpNmsCapitalLetters.Text = "povolit velká písmena "
        Me.chkCmpNmsCapitalLetters.UseVisualStyleBackColor = False
        Me.chkCmpNmsUnderscoreValid.AutoSize = True
        Me.chkCmpNmsUnderscoreValid.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkCmpNmsUnderscoreValid.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCmpNmsUnderscoreValid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCmpNmsUnderscoreValid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkCmpNmsUnderscoreValid.Location = New System.Drawing.Point(40, 100)
        Me.chkCmpNmsUnderscoreValid.Name = "chkCmpNmsUnderscoreValid"
        Me.chkCmpNmsUnderscoreValid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCmpNmsUnderscoreValid.Size = New System.Drawing.Size(105, 17)
        Me.chkCmpNmsUnderscoreValid.TabIndex = 136
        Me.chkCmpNmsUnderscoreValid.Text = "povolit podtržítka"
        Me.chkCmpNmsUnderscoreValid.UseVisualStyleBackColor = False
        Me.txtCmpNmsMinLength.AcceptsReturn = True
        Me.txtCmpNmsMinLength.BackColor = System.Drawing.SystemColors.Window
        Me.txtCmpNmsMinLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCmpNmsMinLength.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCmpNmsMinLength.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCmpNmsMinLength.Location = New System.Drawing.Point(332, 96)
        Me.txtCmpNmsMinLength.MaxLength = 0
        Me.txtCmpNmsMinLength.Name = "txtCmpNmsMinLength"
        Me.txtCmpNmsMinLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCmpNmsMinLength.Size = New System.Drawing.Size(49, 20)
        Me.txtCmpNmsMinLength.TabIndex = 135
        Me.txtCmpNmsMaxLength.AcceptsReturn = True
        Me.txtCmpNmsMaxLength.BackColor = System.Drawing.SystemColors.Window
        Me.txtCmpNmsMaxLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCmpNmsMaxLength.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCmpNmsMaxLength.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCmpNmsMaxLength.Location = New System.Drawing.Point(332, 136)
        Me.txtCmpNmsMaxLength.MaxLength = 0
        Me.txtCmpNmsMaxLength.Name = "txtCmpNmsMaxLength"
        Me.txtCmpNmsMaxLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCmpNmsMaxLength.Size = New System.Drawing.Size(49, 20)
        Me.txtCmpNmsMaxLength.TabIndex = 134
        Me.lblCmpNmsHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCmpNmsHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCmpNmsHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmpNmsHelp.Location = New System.Drawing.Point(16, 56)
        Me.lblCmpNmsHelp.Name = "lblCmpNmsHelp"
        Me.lblCmpNmsHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCmpNmsHelp.Size = New System.Drawing.Size(465, 17)
        Me.lblCmpNmsHelp.TabIndex = 142
        Me.lblCmpNmsHelp.Text = "Nastavení podmínek pro tvorbu jmen segmentů (atribut / parametr name)."
        Me.lblCmpNmsMinLength.AutoSize = True
        Me.lblCmpNmsMinLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCmpNmsMinLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCmpNmsMinLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmpNmsMinLength.Location = New System.Drawing.Point(224, 80)
        Me.lblCmpNmsMinLength.Name = "lblCmpNmsMinLength"
        Me.lblCmpNmsMinLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCmpNmsMinLength.Size = New System.Drawing.Size(152, 13)
        Me.lblCmpNmsMinLength.TabIndex = 141
        Me.lblCmpNmsMinLength.Text = "Minimální délka jména (znaky):"
        Me.lblCmpNmsMaxLength.AutoSize = True
        Me.lblCmpNmsMaxLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCmpNmsMaxLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCmpNmsMaxLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmpNmsMaxLength.Location = New System.Drawing.Point(224, 120)
        Me.lblCmpNmsMaxLength.Name = "lblCmpNmsMaxLength"
        Me.lblCmpNmsMaxLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCmpNmsMaxLength.Size = New System.Drawing.Size(155, 13)
        Me.lblCmpNmsMaxLength.TabIndex = 140
        Me.lblCmpNmsMaxLength.Text = "Maximální délka jména (znaky):"
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(16, 191)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(89, 17)
        Me.Label3.TabIndex = 139
        Me.Label3.Text = "Další nastavení:"
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(117, 209)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(147, 13)
        Me.Label4.TabIndex = 138
        Me.Label4.Text = "Další nové id segmentu XDS:"
        Me.lblCmpHelpSyntax.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCmpHelpSyntax.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCmpHelpSyntax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmpHelpSyntax.Location = New System.Drawing.Point(16, 16)
        Me.lblCmpHelpSyntax.Name = "lblCmpHelpSyntax"
        Me.lblCmpHelpSyntax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCmpHelpSyntax.Size = New System.Drawing.Size(489, 25)
        Me.lblCmpHelpSyntax.TabIndex = 132
        Me.lblCmpHelpSyntax.Text = "Nastavení podmínek a syntaxe tvorby kompletní definice informačního systému (compl" & _
        "ete XDS)"
        Me.pctPagesOther.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctPagesOther.Controls.Add(cmdLsvRegister)
        Me.pctPagesOther.Controls.Add(cmdActionAreas)
        Me.pctPagesOther.Controls.Add(txtCrpNumberOfLevels)
        Me.pctPagesOther.Controls.Add(txtCrpOtherInitXItmShId)
        Me.pctPagesOther.Controls.Add(txtCrpSenderAddrMapping)
        Me.pctPagesOther.Controls.Add(lblCrpNumberOfLevels)
        Me.pctPagesOther.Controls.Add(Label2)
        Me.pctPagesOther.Controls.Add(Label7)
        Me.pctPagesOther.Controls.Add(lblCrpOtherInitXItmShId)
        Me.pctPagesOther.Controls.Add(lblCrpSenderAddrMapping)
        Me.pctPagesOther.Controls.Add(Label1)
        Me.pctPagesOther.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctPagesOther.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctPagesOther.Location = New System.Drawing.Point(295, 483)
        Me.pctPagesOther.Name = "pctPagesOther"
        Me.pctPagesOther.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctPagesOther.Size = New System.Drawing.Size(521, 285)
        Me.pctPagesOther.TabIndex = 246
        Me.pctPagesOther.TabStop = True
        Me.pctPagesOther.Visible = False
        Me.lblCrpNumberOfLevels.AutoSize = True
        Me.lblCrpNumberOfLevels.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpNumberOfLevels.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpNumberOfLevels.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpNumberOfLevels.Location = New System.Drawing.Point(42, 101)
        Me.lblCrpNumberOfLevels.Name = "lblCrpNumberOfLevels"
        Me.lblCrpNumberOfLevels.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpNumberOfLevels.Size = New System.Drawing.Size(138, 13)
        Me.lblCrpNumberOfLevels.TabIndex = 222
        Me.lblCrpNumberOfLevels.Text = "Počet přístupových úrovní:"
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(21, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(473, 17)
        Me.Label2.TabIndex = 221
        Me.Label2.Text = "Nastavení bezpečnostních principů:"
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(21, 130)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(473, 17)
        Me.Label7.TabIndex = 220
        Me.Label7.Text = "Další nastavení tvorby aplikace:"
        Me.lblCrpOtherInitXItmShId.AutoSize = True
        Me.lblCrpOtherInitXItmShId.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpOtherInitXItmShId.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpOtherInitXItmShId.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpOtherInitXItmShId.Location = New System.Drawing.Point(42, 152)
        Me.lblCrpOtherInitXItmShId.Name = "lblCrpOtherInitXItmShId"
        Me.lblCrpOtherInitXItmShId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpOtherInitXItmShId.Size = New System.Drawing.Size(143, 13)
        Me.lblCrpOtherInitXItmShId.TabIndex = 219
        Me.lblCrpOtherInitXItmShId.Text = "Mapování jména odesilatele:"
        Me.lblCrpSenderAddrMapping.AutoSize = True
        Me.lblCrpSenderAddrMapping.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpSenderAddrMapping.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpSenderAddrMapping.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpSenderAddrMapping.Location = New System.Drawing.Point(42, 173)
        Me.lblCrpSenderAddrMapping.Name = "lblCrpSenderAddrMapping"
        Me.lblCrpSenderAddrMapping.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpSenderAddrMapping.Size = New System.Drawing.Size(146, 13)
        Me.lblCrpSenderAddrMapping.TabIndex = 218
        Me.lblCrpSenderAddrMapping.Text = "Mapování adresy odesilatele:"
        Me.lblCrpSenderAddrMapping.Visible = False
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(481, 33)
        Me.Label1.TabIndex = 214
        Me.Label1.Text = "Nastavení podmínek pro tvorbu HTML stránek pro editaci dokumentů a tvorbu přehled" & _
        "ů těchto dokumentů."
        Me.pctPagesNumbers.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctPagesNumbers.Controls.Add(txtCrpThousandSeparator)
        Me.pctPagesNumbers.Controls.Add(txtCrpCurrencyString)
        Me.pctPagesNumbers.Controls.Add(txtCrpStandCurrencyDecimLen)
        Me.pctPagesNumbers.Controls.Add(txtCrpNumberLength)
        Me.pctPagesNumbers.Controls.Add(lblCrpNumHelp)
        Me.pctPagesNumbers.Controls.Add(lblCrpThousandSeparator)
        Me.pctPagesNumbers.Controls.Add(lblCrpCurrencyString)
        Me.pctPagesNumbers.Controls.Add(lblCrpStandCurrencyDecimLen)
        Me.pctPagesNumbers.Controls.Add(lblCrpNumberLength)
        Me.pctPagesNumbers.Controls.Add(Label10)
        Me.pctPagesNumbers.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctPagesNumbers.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctPagesNumbers.Location = New System.Drawing.Point(280, 489)
        Me.pctPagesNumbers.Name = "pctPagesNumbers"
        Me.pctPagesNumbers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctPagesNumbers.Size = New System.Drawing.Size(521, 249)
        Me.pctPagesNumbers.TabIndex = 247
        Me.pctPagesNumbers.TabStop = True
        Me.pctPagesNumbers.Visible = False
        Me.lblCrpNumHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpNumHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpNumHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpNumHelp.Location = New System.Drawing.Point(21, 60)
        Me.lblCrpNumHelp.Name = "lblCrpNumHelp"
        Me.lblCrpNumHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpNumHelp.Size = New System.Drawing.Size(481, 17)
        Me.lblCrpNumHelp.TabIndex = 212
        Me.lblCrpNumHelp.Text = "Obecné vlastnosti čísel, pokud nejsou definicí v konkrétních případech stanoveny j" & _
        "inak."
        Me.lblCrpThousandSeparator.AutoSize = True
        Me.lblCrpThousandSeparator.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpThousandSeparator.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpThousandSeparator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpThousandSeparator.Location = New System.Drawing.Point(32, 98)
        Me.lblCrpThousandSeparator.Name = "lblCrpThousandSeparator"
        Me.lblCrpThousandSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpThousandSeparator.Size = New System.Drawing.Size(91, 13)
        Me.lblCrpThousandSeparator.TabIndex = 211
        Me.lblCrpThousandSeparator.Text = "Oddělovač tisíců:"
        Me.lblCrpCurrencyString.AutoSize = True
        Me.lblCrpCurrencyString.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpCurrencyString.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpCurrencyString.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpCurrencyString.Location = New System.Drawing.Point(32, 123)
        Me.lblCrpCurrencyString.Name = "lblCrpCurrencyString"
        Me.lblCrpCurrencyString.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpCurrencyString.Size = New System.Drawing.Size(119, 13)
        Me.lblCrpCurrencyString.TabIndex = 210
        Me.lblCrpCurrencyString.Text = "Znakový řetězec měny:"
        Me.lblCrpStandCurrencyDecimLen.AutoSize = True
        Me.lblCrpStandCurrencyDecimLen.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpStandCurrencyDecimLen.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpStandCurrencyDecimLen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpStandCurrencyDecimLen.Location = New System.Drawing.Point(276, 98)
        Me.lblCrpStandCurrencyDecimLen.Name = "lblCrpStandCurrencyDecimLen"
        Me.lblCrpStandCurrencyDecimLen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpStandCurrencyDecimLen.Size = New System.Drawing.Size(143, 13)
        Me.lblCrpStandCurrencyDecimLen.TabIndex = 209
        Me.lblCrpStandCurrencyDecimLen.Text = "Délka desetiných míst měny:"
        Me.lblCrpNumberLength.AutoSize = True
        Me.lblCrpNumberLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpNumberLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpNumberLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpNumberLength.Location = New System.Drawing.Point(276, 123)
        Me.lblCrpNumberLength.Name = "lblCrpNumberLength"
        Me.lblCrpNumberLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpNumberLength.Size = New System.Drawing.Size(159, 13)
        Me.lblCrpNumberLength.TabIndex = 208
        Me.lblCrpNumberLength.Text = "Délka čísla měny (před čárkou):"
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(16, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(481, 33)
        Me.Label10.TabIndex = 203
        Me.Label10.Text = "Specifické vlastnosti čísel pro jejich editaci a zobrazení."
        Me.pctPagesForms.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctPagesForms.Controls.Add(txtCrpChdYesLabel)
        Me.pctPagesForms.Controls.Add(txtCrpChdNoLabel)
        Me.pctPagesForms.Controls.Add(lblCrpChdYesLabel)
        Me.pctPagesForms.Controls.Add(lblCrpChdNoLabel)
        Me.pctPagesForms.Controls.Add(txtCrpMaxVisibleRepeats)
        Me.pctPagesForms.Controls.Add(txtCrpInputDigitLength)
        Me.pctPagesForms.Controls.Add(txtCrpStandFieldLength)
        Me.pctPagesForms.Controls.Add(txtCrpStandImgSize)
        Me.pctPagesForms.Controls.Add(txtCrpLabelCharLength)
        Me.pctPagesForms.Controls.Add(txtCrpStandTextAreaLength)
        Me.pctPagesForms.Controls.Add(txtCrpStandTextAreaHeight)
        Me.pctPagesForms.Controls.Add(txtCrpMaxLabelRows)
        Me.pctPagesForms.Controls.Add(txtCrpFirstLabelLength)
        Me.pctPagesForms.Controls.Add(txtCrpMaxSelOptLength)
        Me.pctPagesForms.Controls.Add(txtCrpFormsWidth)
        Me.pctPagesForms.Controls.Add(txtCrpAutoTxaCharLen)
        Me.pctPagesForms.Controls.Add(txtCrpInputCharLength)
        Me.pctPagesForms.Controls.Add(lblCrpMaxVisibleRepeats)
        Me.pctPagesForms.Controls.Add(lblCrpInputDigitLength)
        Me.pctPagesForms.Controls.Add(lblCrpStandFieldLength)
        Me.pctPagesForms.Controls.Add(lblCrpStandImgSize)
        Me.pctPagesForms.Controls.Add(lblCrpLabelCharLength)
        Me.pctPagesForms.Controls.Add(lblCrpFrmHelp)
        Me.pctPagesForms.Controls.Add(lblCrpStandTextAreaLength)
        Me.pctPagesForms.Controls.Add(lblCrpStandTextAreaHeight)
        Me.pctPagesForms.Controls.Add(lblCrpMaxLabelRows)
        Me.pctPagesForms.Controls.Add(lblCrpFirstLabelLength)
        Me.pctPagesForms.Controls.Add(lblCrpMaxSelOptLength)
        Me.pctPagesForms.Controls.Add(Label6)
        Me.pctPagesForms.Controls.Add(lblCrpAutoTxaCharLen)
        Me.pctPagesForms.Controls.Add(lblCrpInputCharLength)
        Me.pctPagesForms.Controls.Add(Label9)
        Me.pctPagesForms.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctPagesForms.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctPagesForms.Location = New System.Drawing.Point(262, 497)
        Me.pctPagesForms.Name = "pctPagesForms"
        Me.pctPagesForms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctPagesForms.Size = New System.Drawing.Size(521, 273)
        Me.pctPagesForms.TabIndex = 248
        Me.pctPagesForms.TabStop = True
        Me.pctPagesForms.Visible = False
        Me.lblCrpChdYesLabel.AutoSize = True
        Me.lblCrpChdYesLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpChdYesLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpChdYesLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpChdYesLabel.Location = New System.Drawing.Point(272, 222)
        Me.lblCrpChdYesLabel.Name = "lblCrpChdYesLabel"
        Me.lblCrpChdYesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpChdYesLabel.Size = New System.Drawing.Size(135, 13)
        Me.lblCrpChdYesLabel.TabIndex = 205
        Me.lblCrpChdYesLabel.Text = "Text »ano« v checkdouble"
        Me.lblCrpChdNoLabel.AutoSize = True
        Me.lblCrpChdNoLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpChdNoLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpChdNoLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpChdNoLabel.Location = New System.Drawing.Point(272, 246)
        Me.lblCrpChdNoLabel.Name = "lblCrpChdNoLabel"
        Me.lblCrpChdNoLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpChdNoLabel.Size = New System.Drawing.Size(129, 13)
        Me.lblCrpChdNoLabel.TabIndex = 204
        Me.lblCrpChdNoLabel.Text = "Text »ne« v checkdouble"
        Me.lblCrpMaxVisibleRepeats.AutoSize = True
        Me.lblCrpMaxVisibleRepeats.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpMaxVisibleRepeats.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpMaxVisibleRepeats.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpMaxVisibleRepeats.Location = New System.Drawing.Point(24, 122)
        Me.lblCrpMaxVisibleRepeats.Name = "lblCrpMaxVisibleRepeats"
        Me.lblCrpMaxVisibleRepeats.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpMaxVisibleRepeats.Size = New System.Drawing.Size(141, 13)
        Me.lblCrpMaxVisibleRepeats.TabIndex = 201
        Me.lblCrpMaxVisibleRepeats.Text = "Max. viditelných opakování:"
        Me.lblCrpInputDigitLength.AutoSize = True
        Me.lblCrpInputDigitLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpInputDigitLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpInputDigitLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpInputDigitLength.Location = New System.Drawing.Point(24, 170)
        Me.lblCrpInputDigitLength.Name = "lblCrpInputDigitLength"
        Me.lblCrpInputDigitLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpInputDigitLength.Size = New System.Drawing.Size(123, 13)
        Me.lblCrpInputDigitLength.TabIndex = 200
        Me.lblCrpInputDigitLength.Text = "Délka číslice v pixelech:"
        Me.lblCrpStandFieldLength.AutoSize = True
        Me.lblCrpStandFieldLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpStandFieldLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpStandFieldLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpStandFieldLength.Location = New System.Drawing.Point(24, 194)
        Me.lblCrpStandFieldLength.Name = "lblCrpStandFieldLength"
        Me.lblCrpStandFieldLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpStandFieldLength.Size = New System.Drawing.Size(132, 13)
        Me.lblCrpStandFieldLength.TabIndex = 199
        Me.lblCrpStandFieldLength.Text = "Standardní délka kolonky:"
        Me.lblCrpStandImgSize.AutoSize = True
        Me.lblCrpStandImgSize.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpStandImgSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpStandImgSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpStandImgSize.Location = New System.Drawing.Point(272, 101)
        Me.lblCrpStandImgSize.Name = "lblCrpStandImgSize"
        Me.lblCrpStandImgSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpStandImgSize.Size = New System.Drawing.Size(143, 13)
        Me.lblCrpStandImgSize.TabIndex = 198
        Me.lblCrpStandImgSize.Text = "Standardní velikost obrázku:"
        Me.lblCrpLabelCharLength.AutoSize = True
        Me.lblCrpLabelCharLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpLabelCharLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpLabelCharLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpLabelCharLength.Location = New System.Drawing.Point(24, 218)
        Me.lblCrpLabelCharLength.Name = "lblCrpLabelCharLength"
        Me.lblCrpLabelCharLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpLabelCharLength.Size = New System.Drawing.Size(133, 13)
        Me.lblCrpLabelCharLength.TabIndex = 197
        Me.lblCrpLabelCharLength.Text = "Délka znaku popisku v px:"
        Me.lblCrpFrmHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpFrmHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpFrmHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpFrmHelp.Location = New System.Drawing.Point(16, 60)
        Me.lblCrpFrmHelp.Name = "lblCrpFrmHelp"
        Me.lblCrpFrmHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpFrmHelp.Size = New System.Drawing.Size(252, 30)
        Me.lblCrpFrmHelp.TabIndex = 196
        Me.lblCrpFrmHelp.Text = "Nastavení pro tvorbu HTML formulářů dokumentů."
        Me.lblCrpStandTextAreaLength.AutoSize = True
        Me.lblCrpStandTextAreaLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpStandTextAreaLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpStandTextAreaLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpStandTextAreaLength.Location = New System.Drawing.Point(23, 244)
        Me.lblCrpStandTextAreaLength.Name = "lblCrpStandTextAreaLength"
        Me.lblCrpStandTextAreaLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpStandTextAreaLength.Size = New System.Drawing.Size(151, 13)
        Me.lblCrpStandTextAreaLength.TabIndex = 195
        Me.lblCrpStandTextAreaLength.Text = "Standardní délka oblasti textu:"
        Me.lblCrpStandTextAreaHeight.AutoSize = True
        Me.lblCrpStandTextAreaHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpStandTextAreaHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpStandTextAreaHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpStandTextAreaHeight.Location = New System.Drawing.Point(272, 77)
        Me.lblCrpStandTextAreaHeight.Name = "lblCrpStandTextAreaHeight"
        Me.lblCrpStandTextAreaHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpStandTextAreaHeight.Size = New System.Drawing.Size(153, 13)
        Me.lblCrpStandTextAreaHeight.TabIndex = 194
        Me.lblCrpStandTextAreaHeight.Text = "Standardní výška oblasti textu:"
        Me.lblCrpMaxLabelRows.AutoSize = True
        Me.lblCrpMaxLabelRows.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpMaxLabelRows.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpMaxLabelRows.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpMaxLabelRows.Location = New System.Drawing.Point(272, 125)
        Me.lblCrpMaxLabelRows.Name = "lblCrpMaxLabelRows"
        Me.lblCrpMaxLabelRows.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpMaxLabelRows.Size = New System.Drawing.Size(125, 13)
        Me.lblCrpMaxLabelRows.TabIndex = 193
        Me.lblCrpMaxLabelRows.Text = "Maximum řádků popisku:"
        Me.lblCrpFirstLabelLength.AutoSize = True
        Me.lblCrpFirstLabelLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpFirstLabelLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpFirstLabelLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpFirstLabelLength.Location = New System.Drawing.Point(272, 149)
        Me.lblCrpFirstLabelLength.Name = "lblCrpFirstLabelLength"
        Me.lblCrpFirstLabelLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpFirstLabelLength.Size = New System.Drawing.Size(143, 13)
        Me.lblCrpFirstLabelLength.TabIndex = 192
        Me.lblCrpFirstLabelLength.Text = "Délka prvního popisku na ř.:"
        Me.lblCrpMaxSelOptLength.AutoSize = True
        Me.lblCrpMaxSelOptLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpMaxSelOptLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpMaxSelOptLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpMaxSelOptLength.Location = New System.Drawing.Point(272, 173)
        Me.lblCrpMaxSelOptLength.Name = "lblCrpMaxSelOptLength"
        Me.lblCrpMaxSelOptLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpMaxSelOptLength.Size = New System.Drawing.Size(139, 13)
        Me.lblCrpMaxSelOptLength.TabIndex = 191
        Me.lblCrpMaxSelOptLength.Text = "Max. délka výběr. seznamu:"
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(24, 98)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(114, 13)
        Me.Label6.TabIndex = 190
        Me.Label6.Text = "Šířka HTML formulářů"
        Me.lblCrpAutoTxaCharLen.AutoSize = True
        Me.lblCrpAutoTxaCharLen.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpAutoTxaCharLen.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpAutoTxaCharLen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpAutoTxaCharLen.Location = New System.Drawing.Point(271, 197)
        Me.lblCrpAutoTxaCharLen.Name = "lblCrpAutoTxaCharLen"
        Me.lblCrpAutoTxaCharLen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpAutoTxaCharLen.Size = New System.Drawing.Size(137, 13)
        Me.lblCrpAutoTxaCharLen.TabIndex = 189
        Me.lblCrpAutoTxaCharLen.Text = "Počet zn. pro aut. text. obl.:"
        Me.lblCrpInputCharLength.AutoSize = True
        Me.lblCrpInputCharLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCrpInputCharLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrpInputCharLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrpInputCharLength.Location = New System.Drawing.Point(24, 146)
        Me.lblCrpInputCharLength.Name = "lblCrpInputCharLength"
        Me.lblCrpInputCharLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrpInputCharLength.Size = New System.Drawing.Size(121, 13)
        Me.lblCrpInputCharLength.TabIndex = 188
        Me.lblCrpInputCharLength.Text = "Délka znaku v pixelech:"
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(16, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(481, 33)
        Me.Label9.TabIndex = 174
        Me.Label9.Text = "Nastavení podmínek pro tvorbu HTML stránek pro editaci dokumentů a tvorbu přehled" & _
        "ů těchto dokumentů."
        Me.pctDatabase.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctDatabase.Controls.Add(txtDadMaxDbNameLen)
        Me.pctDatabase.Controls.Add(txtDadStartNumber)
        Me.pctDatabase.Controls.Add(txtDadMaxCharLength)
        Me.pctDatabase.Controls.Add(cmbFxnSrvType)
        Me.pctDatabase.Controls.Add(txtDadMaxVarcLength)
        Me.pctDatabase.Controls.Add(txtDadMaxTextLength)
        Me.pctDatabase.Controls.Add(txtDadInserBefTabName)
        Me.pctDatabase.Controls.Add(txtDadInserAftTabName)
        Me.pctDatabase.Controls.Add(lblCmpNmsMaxLng)
        Me.pctDatabase.Controls.Add(lblDadStartNumber)
        Me.pctDatabase.Controls.Add(lblDadMaxCharLength)
        Me.pctDatabase.Controls.Add(chkFldAskForCloseVer)
        Me.pctDatabase.Controls.Add(lblDadHelp)
        Me.pctDatabase.Controls.Add(lblFxnSrvType)
        Me.pctDatabase.Controls.Add(lblDadMaxVarcLength)
        Me.pctDatabase.Controls.Add(lblDadMaxTextLength)
        Me.pctDatabase.Controls.Add(lblDadInserBefTabName)
        Me.pctDatabase.Controls.Add(Label5)
        Me.pctDatabase.Controls.Add(lblDbcHelp)
        Me.pctDatabase.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctDatabase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctDatabase.Location = New System.Drawing.Point(248, 505)
        Me.pctDatabase.Name = "pctDatabase"
        Me.pctDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctDatabase.Size = New System.Drawing.Size(521, 305)
        Me.pctDatabase.TabIndex = 249
        Me.pctDatabase.TabStop = True
        Me.pctDatabase.Visible = False
        Me.cmbFxnSrvType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFxnSrvType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFxnSrvType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFxnSrvType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbFxnSrvType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFxnSrvType.Location = New System.Drawing.Point(260, 69)
        Me.cmbFxnSrvType.Name = "cmbFxnSrvType"
        Me.cmbFxnSrvType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFxnSrvType.Size = New System.Drawing.Size(193, 21)
        Me.cmbFxnSrvType.TabIndex = 157
        Me.lblCmpNmsMaxLng.AutoSize = True
        Me.lblCmpNmsMaxLng.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCmpNmsMaxLng.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCmpNmsMaxLng.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmpNmsMaxLng.Location = New System.Drawing.Point(80, 258)
        Me.lblCmpNmsMaxLng.Name = "lblCmpNmsMaxLng"
        Me.lblCmpNmsMaxLng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCmpNmsMaxLng.Size = New System.Drawing.Size(148, 13)
        Me.lblCmpNmsMaxLng.TabIndex = 171
        Me.lblCmpNmsMaxLng.Text = "Max. délka db. jména (znaky):"
        Me.lblDadStartNumber.AutoSize = True
        Me.lblDadStartNumber.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblDadStartNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDadStartNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDadStartNumber.Location = New System.Drawing.Point(80, 150)
        Me.lblDadStartNumber.Name = "lblDadStartNumber"
        Me.lblDadStartNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDadStartNumber.Size = New System.Drawing.Size(133, 13)
        Me.lblDadStartNumber.TabIndex = 159
        Me.lblDadStartNumber.Text = "Číslo pro první nové DAD:"
        Me.lblDadMaxCharLength.AutoSize = True
        Me.lblDadMaxCharLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblDadMaxCharLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDadMaxCharLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDadMaxCharLength.Location = New System.Drawing.Point(80, 178)
        Me.lblDadMaxCharLength.Name = "lblDadMaxCharLength"
        Me.lblDadMaxCharLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDadMaxCharLength.Size = New System.Drawing.Size(137, 13)
        Me.lblDadMaxCharLength.TabIndex = 161
        Me.lblDadMaxCharLength.Text = "Max. počet znaků pro char:"
        Me.lblDadHelp.AutoSize = True
        Me.lblDadHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblDadHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDadHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDadHelp.Location = New System.Drawing.Point(34, 120)
        Me.lblDadHelp.Name = "lblDadHelp"
        Me.lblDadHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDadHelp.Size = New System.Drawing.Size(208, 13)
        Me.lblDadHelp.TabIndex = 158
        Me.lblDadHelp.Text = "Nastavení pro tvorbu datových polí (DAD)"
        Me.lblFxnSrvType.AutoSize = True
        Me.lblFxnSrvType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFxnSrvType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFxnSrvType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFxnSrvType.Location = New System.Drawing.Point(34, 74)
        Me.lblFxnSrvType.Name = "lblFxnSrvType"
        Me.lblFxnSrvType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFxnSrvType.Size = New System.Drawing.Size(200, 13)
        Me.lblFxnSrvType.TabIndex = 156
        Me.lblFxnSrvType.Text = "Zvolte typ používaného serveru alvaro:"
        Me.lblDadMaxVarcLength.AutoSize = True
        Me.lblDadMaxVarcLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblDadMaxVarcLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDadMaxVarcLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDadMaxVarcLength.Location = New System.Drawing.Point(80, 218)
        Me.lblDadMaxVarcLength.Name = "lblDadMaxVarcLength"
        Me.lblDadMaxVarcLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDadMaxVarcLength.Size = New System.Drawing.Size(143, 13)
        Me.lblDadMaxVarcLength.TabIndex = 165
        Me.lblDadMaxVarcLength.Text = "Max. počet znaků pro varch:"
        Me.lblDadMaxTextLength.AutoSize = True
        Me.lblDadMaxTextLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblDadMaxTextLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDadMaxTextLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDadMaxTextLength.Location = New System.Drawing.Point(80, 198)
        Me.lblDadMaxTextLength.Name = "lblDadMaxTextLength"
        Me.lblDadMaxTextLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDadMaxTextLength.Size = New System.Drawing.Size(133, 13)
        Me.lblDadMaxTextLength.TabIndex = 163
        Me.lblDadMaxTextLength.Text = "Max. počet znaků pro text:"
        Me.lblDadInserBefTabName.AutoSize = True
        Me.lblDadInserBefTabName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblDadInserBefTabName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDadInserBefTabName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDadInserBefTabName.Location = New System.Drawing.Point(314, 178)
        Me.lblDadInserBefTabName.Name = "lblDadInserBefTabName"
        Me.lblDadInserBefTabName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDadInserBefTabName.Size = New System.Drawing.Size(146, 13)
        Me.lblDadInserBefTabName.TabIndex = 167
        Me.lblDadInserBefTabName.Text = "Do dotazů vkládat - před tab."
        Me.lblDbcHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblDbcHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDbcHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDbcHelp.Location = New System.Drawing.Point(24, 24)
        Me.lblDbcHelp.Name = "lblDbcHelp"
        Me.lblDbcHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDbcHelp.Size = New System.Drawing.Size(494, 25)
        Me.lblDbcHelp.TabIndex = 155
        Me.lblDbcHelp.Text = "Nastavení pro tvorbu databáze (systémové a propojovací úložiště, způsob tvorby pol" & _
        "í, atd.)"
        Me.pctInitsArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctInitsArea.Controls.Add(cmdInvArStyles)
        Me.pctInitsArea.Controls.Add(chkCmpOthDynamicIcons)
        Me.pctInitsArea.Controls.Add(chkCmpOthIconsBySource)
        Me.pctInitsArea.Controls.Add(txtInvArRepBhv)
        Me.pctInitsArea.Controls.Add(txtInvArConcept)
        Me.pctInitsArea.Controls.Add(txtInvArIcon)
        Me.pctInitsArea.Controls.Add(txtInvArStyle)
        Me.pctInitsArea.Controls.Add(txtInvArStyleOfLabel)
        Me.pctInitsArea.Controls.Add(txtInvArDesc)
        Me.pctInitsArea.Controls.Add(lblInvArRepBhv)
        Me.pctInitsArea.Controls.Add(lblInvHelpArea)
        Me.pctInitsArea.Controls.Add(lblInvArConcept)
        Me.pctInitsArea.Controls.Add(lblInvArIcon)
        Me.pctInitsArea.Controls.Add(lblInvArStyle)
        Me.pctInitsArea.Controls.Add(lblInvArStyleOfLabel)
        Me.pctInitsArea.Controls.Add(lblInvArDesc)
        Me.pctInitsArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctInitsArea.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctInitsArea.Location = New System.Drawing.Point(232, 515)
        Me.pctInitsArea.Name = "pctInitsArea"
        Me.pctInitsArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctInitsArea.Size = New System.Drawing.Size(521, 249)
        Me.pctInitsArea.TabIndex = 250
        Me.pctInitsArea.TabStop = True
        Me.pctInitsArea.Visible = False
        Me.cmdInvArStyles.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdInvArStyles.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInvArStyles.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdInvArStyles.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdInvArStyles.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdInvArStyles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdInvArStyles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdInvArStyles.Location = New System.Drawing.Point(368, 153)
        Me.cmdInvArStyles.Name = "cmdInvArStyles"
        Me.cmdInvArStyles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInvArStyles.Size = New System.Drawing.Size(66, 47)
        Me.cmdInvArStyles.TabIndex = 228
        Me.cmdInvArStyles.Text = "Definice stylů..."
        Me.cmdInvArStyles.UseVisualStyleBackColor = False
        Me.txtInvArConcept.AcceptsReturn = True
        Me.txtInvArConcept.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvArConcept.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvArConcept.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvArConcept.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvArConcept.Location = New System.Drawing.Point(136, 64)
        Me.txtInvArConcept.MaxLength = 0
        Me.txtInvArConcept.Name = "txtInvArConcept"
        Me.txtInvArConcept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvArConcept.Size = New System.Drawing.Size(114, 20)
        Me.txtInvArConcept.TabIndex = 74
        Me.txtInvArIcon.AcceptsReturn = True
        Me.txtInvArIcon.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvArIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvArIcon.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvArIcon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvArIcon.Location = New System.Drawing.Point(136, 113)
        Me.txtInvArIcon.MaxLength = 0
        Me.txtInvArIcon.Name = "txtInvArIcon"
        Me.txtInvArIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvArIcon.Size = New System.Drawing.Size(114, 20)
        Me.txtInvArIcon.TabIndex = 76
        Me.txtInvArStyle.AcceptsReturn = True
        Me.txtInvArStyle.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvArStyle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvArStyle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvArStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvArStyle.Location = New System.Drawing.Point(136, 154)
        Me.txtInvArStyle.MaxLength = 0
        Me.txtInvArStyle.Name = "txtInvArStyle"
        Me.txtInvArStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvArStyle.Size = New System.Drawing.Size(226, 20)
        Me.txtInvArStyle.TabIndex = 80
        Me.txtInvArStyleOfLabel.AcceptsReturn = True
        Me.txtInvArStyleOfLabel.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvArStyleOfLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvArStyleOfLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvArStyleOfLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvArStyleOfLabel.Location = New System.Drawing.Point(137, 180)
        Me.txtInvArStyleOfLabel.MaxLength = 0
        Me.txtInvArStyleOfLabel.Name = "txtInvArStyleOfLabel"
        Me.txtInvArStyleOfLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvArStyleOfLabel.Size = New System.Drawing.Size(226, 20)
        Me.txtInvArStyleOfLabel.TabIndex = 82
        Me.txtInvArDesc.AcceptsReturn = True
        Me.txtInvArDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtInvArDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvArDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInvArDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInvArDesc.Location = New System.Drawing.Point(137, 206)
        Me.txtInvArDesc.MaxLength = 0
        Me.txtInvArDesc.Name = "txtInvArDesc"
        Me.txtInvArDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInvArDesc.Size = New System.Drawing.Size(225, 20)
        Me.txtInvArDesc.TabIndex = 84
        Me.lblInvArRepBhv.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvArRepBhv.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvArRepBhv.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblInvArRepBhv.Location = New System.Drawing.Point(268, 60)
        Me.lblInvArRepBhv.Name = "lblInvArRepBhv"
        Me.lblInvArRepBhv.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvArRepBhv.Size = New System.Drawing.Size(97, 37)
        Me.lblInvArRepBhv.TabIndex = 77
        Me.lblInvArRepBhv.Text = "Chování opakov. (repeat-behaviour)"
        Me.lblInvHelpArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvHelpArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvHelpArea.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvHelpArea.Location = New System.Drawing.Point(24, 16)
        Me.lblInvHelpArea.Name = "lblInvHelpArea"
        Me.lblInvHelpArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvHelpArea.Size = New System.Drawing.Size(433, 25)
        Me.lblInvHelpArea.TabIndex = 72
        Me.lblInvHelpArea.Text = "Výchozí hodnoty vlastností jednotlivých segmentů při jejich neuvedení v XDS - obl" & _
        "ast"
        Me.lblInvArConcept.AutoSize = True
        Me.lblInvArConcept.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvArConcept.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvArConcept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvArConcept.Location = New System.Drawing.Point(16, 66)
        Me.lblInvArConcept.Name = "lblInvArConcept"
        Me.lblInvArConcept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvArConcept.Size = New System.Drawing.Size(98, 13)
        Me.lblInvArConcept.TabIndex = 73
        Me.lblInvArConcept.Text = "Koncept (concept):"
        Me.lblInvArIcon.AutoSize = True
        Me.lblInvArIcon.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvArIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvArIcon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvArIcon.Location = New System.Drawing.Point(16, 115)
        Me.lblInvArIcon.Name = "lblInvArIcon"
        Me.lblInvArIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvArIcon.Size = New System.Drawing.Size(66, 13)
        Me.lblInvArIcon.TabIndex = 75
        Me.lblInvArIcon.Text = "Ikona (icon):"
        Me.lblInvArStyle.AutoSize = True
        Me.lblInvArStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvArStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvArStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvArStyle.Location = New System.Drawing.Point(17, 153)
        Me.lblInvArStyle.Name = "lblInvArStyle"
        Me.lblInvArStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvArStyle.Size = New System.Drawing.Size(57, 13)
        Me.lblInvArStyle.TabIndex = 79
        Me.lblInvArStyle.Text = "Styl (style):"
        Me.lblInvArStyleOfLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvArStyleOfLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvArStyleOfLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvArStyleOfLabel.Location = New System.Drawing.Point(17, 177)
        Me.lblInvArStyleOfLabel.Name = "lblInvArStyleOfLabel"
        Me.lblInvArStyleOfLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvArStyleOfLabel.Size = New System.Drawing.Size(119, 35)
        Me.lblInvArStyleOfLabel.TabIndex = 81
        Me.lblInvArStyleOfLabel.Text = "Styl popisku (style-of-label):"
        Me.lblInvArDesc.AutoSize = True
        Me.lblInvArDesc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInvArDesc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInvArDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvArDesc.Location = New System.Drawing.Point(17, 208)
        Me.lblInvArDesc.Name = "lblInvArDesc"
        Me.lblInvArDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInvArDesc.Size = New System.Drawing.Size(68, 13)
        Me.lblInvArDesc.TabIndex = 83
        Me.lblInvArDesc.Text = "Popis (desc):"
        Me.pctInitsDocument.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctInitsDocument.Controls.Add(txtInvDcDadInfo)
        Me.pctInitsDocument.Controls.Add(txtInvDcConcept)
        Me.pctInitsDocument.Controls.Add(txtInvDcColor)
        Me.pctInitsDocument.Controls.Add(chkInvDcHdm)
        Me.pctInitsDocument.Controls.Add(txtInvDcGroup)
        Me.pctInitsDocument.Controls.Add(chkInvDcGappy)
        Me.pctInitsDocument.Controls.Add(txtInvDcSecrecyLev)
        Me.pctInitsDocument.Controls.Add(txtInvDcSection)
        Me.pctInitsDocument.Controls.Add(txtInvDcStyle)
        Me.pctInitsDocument.Controls.Add(txtInvDcStyleOfLabel)
        Me.pctInitsDocument.Controls.Add(txtInvDcIcon)
        Me.pctInitsDocument.Controls.Add(txtInvDcToolLevel)
        Me.pctInitsDocument.Controls.Add(txtInvDcDesc)
        Me.pctInitsDocument.Controls.Add(lblInvDcAppType)
        Me.pctInitsDocument.Controls.Add(lblInvDcConcept)
        Me.pctInitsDocument.Controls.Add(lblInvDcColor)
        Me.pctInitsDocument.Controls.Add(lblInvDcGroup)
        Me.pctInitsDocument.Controls.Add(lblInvDcSecrecyLev)
        Me.pctInitsDocument.Controls.Add(lblInvDcSection)
        Me.pctInitsDocument.Controls.Add(lblInvDcStyle)
        Me.pctInitsDocument.Controls.Add(lblInvDcStyleOfLabel)
        Me.pctInitsDocument.Controls.Add(lblInvDcIcon)
    End Sub
#End Region
End Class
