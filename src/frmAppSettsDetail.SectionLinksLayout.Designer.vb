Partial Class frmAppSettsDetail
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAppSettsDetail))
		Me.chkCmpStpDuplicateSecCode.Size = New System.Drawing.Size(217, 30)
		Me.chkCmpStpDuplicateSecCode.TabIndex = 128
		Me.chkCmpStpDuplicateSecCode.Text = "zdvojení specifikace zabezpečovací úrovně (secrecy-lev a section)"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpDuplicateSecCode, resources.GetString("chkCmpStpDuplicateSecCode.ToolTip"))
		Me.chkCmpStpDuplicateSecCode.UseVisualStyleBackColor = False
		Me.chkCmpStpDuplicateShort.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpDuplicateShort.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpDuplicateShort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpDuplicateShort.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpDuplicateShort.Location = New System.Drawing.Point(45, 92)
		Me.chkCmpStpDuplicateShort.Name = "chkCmpStpDuplicateShort"
		Me.chkCmpStpDuplicateShort.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpDuplicateShort.Size = New System.Drawing.Size(209, 17)
		Me.chkCmpStpDuplicateShort.TabIndex = 127
		Me.chkCmpStpDuplicateShort.Text = "duplicita atributu short na jedné větvi"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpDuplicateShort, "zastavit tvorbu, pokud narazí na duplicitu atributu short na jedné větvi; pokud je" & _
        " nastaveno false, pak se provede oprava short tak, aby jedinečné bylo")
		Me.chkCmpStpDuplicateShort.UseVisualStyleBackColor = False
		Me.chkCmpStpUnvalidOrder.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpUnvalidOrder.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpUnvalidOrder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpUnvalidOrder.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpUnvalidOrder.Location = New System.Drawing.Point(278, 72)
		Me.chkCmpStpUnvalidOrder.Name = "chkCmpStpUnvalidOrder"
		Me.chkCmpStpUnvalidOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpUnvalidOrder.Size = New System.Drawing.Size(209, 17)
		Me.chkCmpStpUnvalidOrder.TabIndex = 126
		Me.chkCmpStpUnvalidOrder.Text = "neplatný obsah atributu pořadí (order)"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpUnvalidOrder, resources.GetString("chkCmpStpUnvalidOrder.ToolTip"))
		Me.chkCmpStpUnvalidOrder.UseVisualStyleBackColor = False
		Me.chkCmpStpUnvalidAttSelect.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpUnvalidAttSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpUnvalidAttSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpUnvalidAttSelect.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpUnvalidAttSelect.Location = New System.Drawing.Point(45, 112)
		Me.chkCmpStpUnvalidAttSelect.Name = "chkCmpStpUnvalidAttSelect"
		Me.chkCmpStpUnvalidAttSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpUnvalidAttSelect.Size = New System.Drawing.Size(225, 17)
		Me.chkCmpStpUnvalidAttSelect.TabIndex = 125
		Me.chkCmpStpUnvalidAttSelect.Text = "neplatný select v instrukci akce"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpUnvalidAttSelect, "Zastaví kompletaci v případě, že select v akci není v XDS platný (nebere v úvahu " & _
        "hranaté závorky a ignoruje selecty s proměnnými mimo hranatých závorek)")
		Me.chkCmpStpUnvalidAttSelect.UseVisualStyleBackColor = False
		Me.chkCmpStpSpecialService.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpSpecialService.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpSpecialService.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpSpecialService.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpSpecialService.Location = New System.Drawing.Point(278, 92)
		Me.chkCmpStpSpecialService.Name = "chkCmpStpSpecialService"
		Me.chkCmpStpSpecialService.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpSpecialService.Size = New System.Drawing.Size(225, 17)
		Me.chkCmpStpSpecialService.TabIndex = 124
		Me.chkCmpStpSpecialService.Text = "při tvorbě tzv. speciální služby"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpSpecialService, "Zastaví kompletaci v případě, že kmen služby nemá platný odkaz do dokumentu a ani " & _
        "jeho jméno neodpovídá žádné kmenové oblasti dokumentu (při vypnutí se tvoří tzv." & _
        " speciální služba bez odkazu).")
		Me.chkCmpStpSpecialService.UseVisualStyleBackColor = False
		Me.chkCmpStpNonTextOperator.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpNonTextOperator.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpNonTextOperator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpNonTextOperator.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpNonTextOperator.Location = New System.Drawing.Point(45, 132)
		Me.chkCmpStpNonTextOperator.Name = "chkCmpStpNonTextOperator"
		Me.chkCmpStpNonTextOperator.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpNonTextOperator.Size = New System.Drawing.Size(225, 17)
		Me.chkCmpStpNonTextOperator.TabIndex = 123
		Me.chkCmpStpNonTextOperator.Text = "neřetězcový operand v řetězc. výrazu"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpNonTextOperator, "Zastaví kompletaci v případě, že ve výrazu skládání řetězce narazí na neřetězcový " & _
        "operand. Většinou to nepůsobí problém - není-li tedy vyžadována důslednost, může" & _
        " být ponecháno nezatrhlé.")
		Me.chkCmpStpNonTextOperator.UseVisualStyleBackColor = False
		Me.txtCusName.AcceptsReturn = True
		Me.txtCusName.BackColor = System.Drawing.Color.White
		Me.txtCusName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCusName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCusName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCusName.Location = New System.Drawing.Point(78, 62)
		Me.txtCusName.MaxLength = 0
		Me.txtCusName.Name = "txtCusName"
		Me.txtCusName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCusName.Size = New System.Drawing.Size(219, 20)
		Me.txtCusName.TabIndex = 4
		Me.ToolTip1.SetToolTip(Me.txtCusName, "Uveďte oficiální jméno klienta podle živnostenského listu (u fyzických osob) nebo" & _
        " dle výpisu z obchodního rejstříku (u právnických osob)")
		Me.txtCusAddress.AcceptsReturn = True
		Me.txtCusAddress.BackColor = System.Drawing.Color.White
		Me.txtCusAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCusAddress.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCusAddress.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCusAddress.Location = New System.Drawing.Point(78, 124)
		Me.txtCusAddress.MaxLength = 0
		Me.txtCusAddress.Multiline = True
		Me.txtCusAddress.Name = "txtCusAddress"
		Me.txtCusAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCusAddress.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtCusAddress.Size = New System.Drawing.Size(219, 80)
		Me.txtCusAddress.TabIndex = 3
		Me.ToolTip1.SetToolTip(Me.txtCusAddress, "Ulice sídla firmy (nikoli dle korespondenční adresy)")
		Me.txtInvElRepBhv.AcceptsReturn = True
		Me.txtInvElRepBhv.BackColor = System.Drawing.Color.White
		Me.txtInvElRepBhv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtInvElRepBhv.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtInvElRepBhv.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtInvElRepBhv.Location = New System.Drawing.Point(384, 70)
		Me.txtInvElRepBhv.MaxLength = 0
		Me.txtInvElRepBhv.Multiline = True
		Me.txtInvElRepBhv.Name = "txtInvElRepBhv"
		Me.txtInvElRepBhv.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtInvElRepBhv.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtInvElRepBhv.Size = New System.Drawing.Size(129, 35)
		Me.txtInvElRepBhv.TabIndex = 56
		Me.ToolTip1.SetToolTip(Me.txtInvElRepBhv, "Město či obec kde firma sídlí (nikoli dle korespondenční adresy)")
		Me.txtInvElConcept.AcceptsReturn = True
		Me.txtInvElConcept.BackColor = System.Drawing.SystemColors.Window
		Me.txtInvElConcept.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtInvElConcept.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtInvElConcept.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtInvElConcept.Location = New System.Drawing.Point(150, 49)
		Me.txtInvElConcept.MaxLength = 0
		Me.txtInvElConcept.Name = "txtInvElConcept"
		Me.txtInvElConcept.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtInvElConcept.Size = New System.Drawing.Size(113, 20)
		Me.txtInvElConcept.TabIndex = 48
		Me.ToolTip1.SetToolTip(Me.txtInvElConcept, "block, inline, lefbreak či rightbreak")
		Me.txtInvElStandLen.AcceptsReturn = True
		Me.txtInvElStandLen.BackColor = System.Drawing.SystemColors.Window
		Me.txtInvElStandLen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtInvElStandLen.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtInvElStandLen.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtInvElStandLen.Location = New System.Drawing.Point(380, 211)
		Me.txtInvElStandLen.MaxLength = 0
		Me.txtInvElStandLen.Name = "txtInvElStandLen"
		Me.txtInvElStandLen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtInvElStandLen.Size = New System.Drawing.Size(53, 20)
		Me.txtInvElStandLen.TabIndex = 67
		Me.ToolTip1.SetToolTip(Me.txtInvElStandLen, "Pokud je v definici uveden u prvku datový typ char/varchar/text/number/currency a" & _
        " není uveden maximální možný počet znaků/číslic, použije se při kompletaci stand" & _
        "ardní hodnota nastavená zde.")
		Me.cmbInvElStandLen.BackColor = System.Drawing.SystemColors.Window
		Me.cmbInvElStandLen.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbInvElStandLen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbInvElStandLen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmbInvElStandLen.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbInvElStandLen.Location = New System.Drawing.Point(182, 210)
		Me.cmbInvElStandLen.Name = "cmbInvElStandLen"
		Me.cmbInvElStandLen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbInvElStandLen.Size = New System.Drawing.Size(173, 21)
		Me.cmbInvElStandLen.Sorted = True
		Me.cmbInvElStandLen.TabIndex = 65
		Me.ToolTip1.SetToolTip(Me.cmbInvElStandLen, "Nabídka datových typů, kde počet znaků nebo číselných pozic hraje roli")
		Me.txtFldSrvDatabase.AcceptsReturn = True
		Me.txtFldSrvDatabase.BackColor = System.Drawing.SystemColors.Window
		Me.txtFldSrvDatabase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFldSrvDatabase.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFldSrvDatabase.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFldSrvDatabase.Location = New System.Drawing.Point(25, 135)
		Me.txtFldSrvDatabase.MaxLength = 0
		Me.txtFldSrvDatabase.Name = "txtFldSrvDatabase"
		Me.txtFldSrvDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFldSrvDatabase.Size = New System.Drawing.Size(473, 20)
		Me.txtFldSrvDatabase.TabIndex = 28
		Me.ToolTip1.SetToolTip(Me.txtFldSrvDatabase, "Složka, kam replikátor připravuje soubory DAD nové verze pro načtení serverem.")
		Me.txtFldSrvWebRoot.AcceptsReturn = True
		Me.txtFldSrvWebRoot.BackColor = System.Drawing.SystemColors.Window
		Me.txtFldSrvWebRoot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFldSrvWebRoot.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFldSrvWebRoot.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFldSrvWebRoot.Location = New System.Drawing.Point(25, 72)
		Me.txtFldSrvWebRoot.MaxLength = 0
		Me.txtFldSrvWebRoot.Name = "txtFldSrvWebRoot"
		Me.txtFldSrvWebRoot.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFldSrvWebRoot.Size = New System.Drawing.Size(473, 20)
		Me.txtFldSrvWebRoot.TabIndex = 25
		Me.ToolTip1.SetToolTip(Me.txtFldSrvWebRoot, "File-path k disku či složce, která reprezentuje kmen webového sídla systému jako i" & _
        "ntranetu a podsložky extranetů.")
		Me.chkFldSrvOnLine.AutoSize = True
		Me.chkFldSrvOnLine.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkFldSrvOnLine.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFldSrvOnLine.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkFldSrvOnLine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkFldSrvOnLine.Location = New System.Drawing.Point(350, 43)
		Me.chkFldSrvOnLine.Name = "chkFldSrvOnLine"
		Me.chkFldSrvOnLine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFldSrvOnLine.Size = New System.Drawing.Size(156, 17)
		Me.chkFldSrvOnLine.TabIndex = 32
		Me.chkFldSrvOnLine.Text = "složky jsou přístupny on-line"
		Me.ToolTip1.SetToolTip(Me.chkFldSrvOnLine, "Volba říká, že složky jsou uvedeny a pro práci replikátoru jsou přístupné. Jde zej" & _
        "m. o složku webu a aktualizace db.")
		Me.chkFldSrvOnLine.UseVisualStyleBackColor = False
		Me.txtFldSrvName.AcceptsReturn = True
		Me.txtFldSrvName.BackColor = System.Drawing.SystemColors.Window
		Me.txtFldSrvName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFldSrvName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFldSrvName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFldSrvName.Location = New System.Drawing.Point(274, 262)
		Me.txtFldSrvName.MaxLength = 0
		Me.txtFldSrvName.Name = "txtFldSrvName"
		Me.txtFldSrvName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFldSrvName.Size = New System.Drawing.Size(224, 20)
		Me.txtFldSrvName.TabIndex = 31
		Me.ToolTip1.SetToolTip(Me.txtFldSrvName, "Adresa začínající určením protokolu http[s]://... a udávající adresu pro http pří" & _
        "stup replikátoru k serveru (pro účely pomocných nástrojů).")
		Me.chkFldAskForCloseVer.AutoSize = True
		Me.chkFldAskForCloseVer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkFldAskForCloseVer.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFldAskForCloseVer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkFldAskForCloseVer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkFldAskForCloseVer.Location = New System.Drawing.Point(316, 114)
		Me.chkFldAskForCloseVer.Name = "chkFldAskForCloseVer"
		Me.chkFldAskForCloseVer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFldAskForCloseVer.Size = New System.Drawing.Size(142, 17)
		Me.chkFldAskForCloseVer.TabIndex = 33
		Me.chkFldAskForCloseVer.Text = "dotaz na ukončení verze"
		Me.ToolTip1.SetToolTip(Me.chkFldAskForCloseVer, "Volba přednastavuje volbu při aktualizaci, která říká, zda má replikátor před nevr" & _
        "atným finálním uzavřením verze požádat uživatele o potvrzení uzavření.")
		Me.chkFldAskForCloseVer.UseVisualStyleBackColor = False
		Me.txtInvAcConcept.AcceptsReturn = True
		Me.txtInvAcConcept.BackColor = System.Drawing.SystemColors.Window
		Me.txtInvAcConcept.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtInvAcConcept.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtInvAcConcept.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtInvAcConcept.Location = New System.Drawing.Point(168, 59)
		Me.txtInvAcConcept.MaxLength = 0
		Me.txtInvAcConcept.Name = "txtInvAcConcept"
		Me.txtInvAcConcept.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtInvAcConcept.Size = New System.Drawing.Size(113, 20)
		Me.txtInvAcConcept.TabIndex = 114
		Me.ToolTip1.SetToolTip(Me.txtInvAcConcept, "block, inline, lefbreak či rightbreak")
		Me.txtInvAcTrigger.AcceptsReturn = True
		Me.txtInvAcTrigger.BackColor = System.Drawing.SystemColors.Window
		Me.txtInvAcTrigger.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtInvAcTrigger.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtInvAcTrigger.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtInvAcTrigger.Location = New System.Drawing.Point(168, 145)
		Me.txtInvAcTrigger.MaxLength = 0
		Me.txtInvAcTrigger.Name = "txtInvAcTrigger"
		Me.txtInvAcTrigger.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtInvAcTrigger.Size = New System.Drawing.Size(113, 20)
		Me.txtInvAcTrigger.TabIndex = 113
		Me.ToolTip1.SetToolTip(Me.txtInvAcTrigger, "Možnosti button, menu-item nebo onchange")
		Me.txtFldAppVersions.AcceptsReturn = True
		Me.txtFldAppVersions.BackColor = System.Drawing.SystemColors.Window
		Me.txtFldAppVersions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFldAppVersions.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFldAppVersions.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFldAppVersions.Location = New System.Drawing.Point(24, 160)
		Me.txtFldAppVersions.MaxLength = 0
		Me.txtFldAppVersions.Name = "txtFldAppVersions"
		Me.txtFldAppVersions.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFldAppVersions.Size = New System.Drawing.Size(475, 20)
		Me.txtFldAppVersions.TabIndex = 16
		Me.ToolTip1.SetToolTip(Me.txtFldAppVersions, "Nejlépe místní složka s rychlým přístupem, kam se budou ukládat soubory verze a př" & _
        "ipravovat programové soubory verze pro fungování verze na serveru. Většina soubo" & _
        "rů je ve složce verze pouze dočasně.")
		Me.txtFldAppSyst.AcceptsReturn = True
		Me.txtFldAppSyst.BackColor = System.Drawing.SystemColors.Window
		Me.txtFldAppSyst.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFldAppSyst.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFldAppSyst.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFldAppSyst.Location = New System.Drawing.Point(24, 116)
		Me.txtFldAppSyst.MaxLength = 0
		Me.txtFldAppSyst.Name = "txtFldAppSyst"
		Me.txtFldAppSyst.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFldAppSyst.Size = New System.Drawing.Size(475, 20)
		Me.txtFldAppSyst.TabIndex = 14
		Me.ToolTip1.SetToolTip(Me.txtFldAppSyst, "Složka, kde je uložen soubor aplikačních nastavení a zejména soubor(y) XDS definic" & _
        ".")
		Me.txtFldSystem.AcceptsReturn = True
		Me.txtFldSystem.BackColor = System.Drawing.SystemColors.Window
		Me.txtFldSystem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFldSystem.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFldSystem.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFldSystem.Location = New System.Drawing.Point(24, 72)
		Me.txtFldSystem.MaxLength = 0
		Me.txtFldSystem.Name = "txtFldSystem"
		Me.txtFldSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFldSystem.Size = New System.Drawing.Size(475, 20)
		Me.txtFldSystem.TabIndex = 12
		Me.ToolTip1.SetToolTip(Me.txtFldSystem, "Tato složka může být společná pro více aplikací (a většinou tomu tak i je)")
		Me.chkCmpOthDynamicIcons.AutoSize = True
		Me.chkCmpOthDynamicIcons.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpOthDynamicIcons.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpOthDynamicIcons.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpOthDynamicIcons.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpOthDynamicIcons.Location = New System.Drawing.Point(271, 111)
		Me.chkCmpOthDynamicIcons.Name = "chkCmpOthDynamicIcons"
		Me.chkCmpOthDynamicIcons.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpOthDynamicIcons.Size = New System.Drawing.Size(173, 17)
		Me.chkCmpOthDynamicIcons.TabIndex = 227
		Me.chkCmpOthDynamicIcons.Text = "dynamické varianty ikon  + | - | x"
		Me.ToolTip1.SetToolTip(Me.chkCmpOthDynamicIcons, "Pokud použijete tuto volbu, budou se u oblastí, kde není uvedena ikona, ale tyto " & _
        "oblasti jsou výběrovými uzly jiného dokumentu nastaví se ikona na odkaz ikony ce" & _
        "lého zdrojového dokumentu.")
		Me.chkCmpOthDynamicIcons.UseVisualStyleBackColor = False
		Me.txtCusWebURI.AcceptsReturn = True
		Me.txtCusWebURI.BackColor = System.Drawing.Color.White
		Me.txtCusWebURI.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCusWebURI.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCusWebURI.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCusWebURI.Location = New System.Drawing.Point(78, 226)
		Me.txtCusWebURI.MaxLength = 0
		Me.txtCusWebURI.Name = "txtCusWebURI"
		Me.txtCusWebURI.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCusWebURI.Size = New System.Drawing.Size(266, 20)
		Me.txtCusWebURI.TabIndex = 2
		Me.ToolTip1.SetToolTip(Me.txtCusWebURI, "Zadejte webovou stránku provozovatele aplikace pro definování jmenného prostoru XM" & _
        "L dokumentů.")
		Me.txtCrpChdYesLabel.AcceptsReturn = True
		Me.txtCrpChdYesLabel.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpChdYesLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpChdYesLabel.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpChdYesLabel.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpChdYesLabel.Location = New System.Drawing.Point(432, 220)
		Me.txtCrpChdYesLabel.MaxLength = 0
		Me.txtCrpChdYesLabel.Name = "txtCrpChdYesLabel"
		Me.txtCrpChdYesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpChdYesLabel.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpChdYesLabel.TabIndex = 189
		Me.ToolTip1.SetToolTip(Me.txtCrpChdYesLabel, "Kontrolní omezení délky rozbalení u rozbalovací kolonky (údaj v počech řádků).")
		Me.txtCrpChdNoLabel.AcceptsReturn = True
		Me.txtCrpChdNoLabel.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpChdNoLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpChdNoLabel.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpChdNoLabel.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpChdNoLabel.Location = New System.Drawing.Point(432, 244)
		Me.txtCrpChdNoLabel.MaxLength = 0
		Me.txtCrpChdNoLabel.Name = "txtCrpChdNoLabel"
		Me.txtCrpChdNoLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpChdNoLabel.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpChdNoLabel.TabIndex = 191
		Me.ToolTip1.SetToolTip(Me.txtCrpChdNoLabel, "Udává, kolik znaků se má odečítat z celkové délky jednoho řádku pro stanovení poče" & _
        "tu řádků v automaticky roztahované textové oblasti formuláře.")
		Me.chkCmpStpInheritMissing.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpInheritMissing.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpInheritMissing.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpInheritMissing.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpInheritMissing.Location = New System.Drawing.Point(278, 132)
		Me.chkCmpStpInheritMissing.Name = "chkCmpStpInheritMissing"
		Me.chkCmpStpInheritMissing.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpInheritMissing.Size = New System.Drawing.Size(225, 17)
		Me.chkCmpStpInheritMissing.TabIndex = 230
		Me.chkCmpStpInheritMissing.Text = "chybějící zdroj při dědění struktury"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpInheritMissing, "Zastavovat v okamžiku, kdy je požadováno inherit-structure=true, ale služba neodk" & _
        "azuje na segment s výběrovým uzlem, jehož strukturu je možné převzít.")
		Me.chkCmpStpInheritMissing.UseVisualStyleBackColor = False
		Me.chkCmpStpErrorCumulation.AutoSize = True
		Me.chkCmpStpErrorCumulation.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpErrorCumulation.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpErrorCumulation.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpErrorCumulation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.chkCmpStpErrorCumulation.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpErrorCumulation.Location = New System.Drawing.Point(168, 212)
		Me.chkCmpStpErrorCumulation.Name = "chkCmpStpErrorCumulation"
		Me.chkCmpStpErrorCumulation.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpErrorCumulation.Size = New System.Drawing.Size(223, 17)
		Me.chkCmpStpErrorCumulation.TabIndex = 231
		Me.chkCmpStpErrorCumulation.Text = "kumulovat chyby do stop-reason a analýzy"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpErrorCumulation, "Nezastavovat při každé fatální chybě kompletace prvků a oblastí, chybu zapsat do s" & _
        "top-reason dostupných v analýze a zachytit tak co možná nejvíce chyb jedním proc" & _
        "esem kompletace.")
		Me.chkCmpStpErrorCumulation.UseVisualStyleBackColor = False
		Me.chkCmpStpNonSandwichSrc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpNonSandwichSrc.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpNonSandwichSrc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpNonSandwichSrc.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpNonSandwichSrc.Location = New System.Drawing.Point(278, 152)
		Me.chkCmpStpNonSandwichSrc.Name = "chkCmpStpNonSandwichSrc"
		Me.chkCmpStpNonSandwichSrc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpNonSandwichSrc.Size = New System.Drawing.Size(225, 17)
		Me.chkCmpStpNonSandwichSrc.TabIndex = 232
		Me.chkCmpStpNonSandwichSrc.Text = "nedodržení sendvič. zdroje (2x foreign)"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpNonSandwichSrc, resources.GetString("chkCmpStpNonSandwichSrc.ToolTip"))
		Me.chkCmpStpNonSandwichSrc.UseVisualStyleBackColor = False
		Me.chkCmpStpDtwChange.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpDtwChange.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpDtwChange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpDtwChange.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpDtwChange.Location = New System.Drawing.Point(278, 172)
		Me.chkCmpStpDtwChange.Name = "chkCmpStpDtwChange"
		Me.chkCmpStpDtwChange.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpDtwChange.Size = New System.Drawing.Size(225, 17)
		Me.chkCmpStpDtwChange.TabIndex = 234
		Me.chkCmpStpDtwChange.Text = "zásadní změnu v d-type"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpDtwChange, resources.GetString("chkCmpStpDtwChange.ToolTip"))
		Me.chkCmpStpDtwChange.UseVisualStyleBackColor = False
		Me.cmdSettViewer.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdSettViewer.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSettViewer.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdSettViewer.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdSettViewer.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdSettViewer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdSettViewer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdSettViewer.Location = New System.Drawing.Point(323, 396)
		Me.cmdSettViewer.Name = "cmdSettViewer"
		Me.cmdSettViewer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSettViewer.Size = New System.Drawing.Size(129, 37)
		Me.cmdSettViewer.TabIndex = 100
		Me.cmdSettViewer.Text = "Kompletní náhled ..."
		Me.ToolTip1.SetToolTip(Me.cmdSettViewer, "Náhled na uložená aplikační nastavení s možností tisku přes pravé tlačítko myši.")
		Me.cmdSettViewer.UseVisualStyleBackColor = False
		Me.chkFldUseDocsForXdsDesing.AutoSize = True
		Me.chkFldUseDocsForXdsDesing.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkFldUseDocsForXdsDesing.Location = New System.Drawing.Point(26, 193)
		Me.chkFldUseDocsForXdsDesing.Name = "chkFldUseDocsForXdsDesing"
		Me.chkFldUseDocsForXdsDesing.Size = New System.Drawing.Size(216, 17)
		Me.chkFldUseDocsForXdsDesing.TabIndex = 23
		Me.chkFldUseDocsForXdsDesing.Text = "používat pro návrh XDS složku uživatele"
		Me.ToolTip1.SetToolTip(Me.chkFldUseDocsForXdsDesing, "Pro tvorbu XDS pomocí XDS designeru používat složku dokumentů s případnou podsložk" & _
        "ou")
		Me.chkFldUseDocsForXdsDesing.UseVisualStyleBackColor = True
		Me.txtFldSrvPrg.AcceptsReturn = True
		Me.txtFldSrvPrg.BackColor = System.Drawing.SystemColors.Window
		Me.txtFldSrvPrg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFldSrvPrg.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFldSrvPrg.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFldSrvPrg.Location = New System.Drawing.Point(25, 203)
		Me.txtFldSrvPrg.MaxLength = 0
		Me.txtFldSrvPrg.Name = "txtFldSrvPrg"
		Me.txtFldSrvPrg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFldSrvPrg.Size = New System.Drawing.Size(473, 20)
		Me.txtFldSrvPrg.TabIndex = 286
		Me.ToolTip1.SetToolTip(Me.txtFldSrvPrg, "Složka, kam replikátor připravuje soubory DAD nové verze pro načtení serverem.")
		Me.txtFldSrvInstanceName.AcceptsReturn = True
		Me.txtFldSrvInstanceName.BackColor = System.Drawing.SystemColors.Window
		Me.txtFldSrvInstanceName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFldSrvInstanceName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFldSrvInstanceName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFldSrvInstanceName.Location = New System.Drawing.Point(374, 294)
		Me.txtFldSrvInstanceName.MaxLength = 0
		Me.txtFldSrvInstanceName.Name = "txtFldSrvInstanceName"
		Me.txtFldSrvInstanceName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFldSrvInstanceName.Size = New System.Drawing.Size(124, 20)
		Me.txtFldSrvInstanceName.TabIndex = 290
		Me.ToolTip1.SetToolTip(Me.txtFldSrvInstanceName, "Adresa začínající určením protokolu http[s]://... a udávající adresu pro http pří" & _
        "stup replikátoru k serveru (pro účely pomocných nástrojů).")
		Me.chkCmpStpOnIdOverwriting.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpOnIdOverwriting.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpOnIdOverwriting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpOnIdOverwriting.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpOnIdOverwriting.Location = New System.Drawing.Point(45, 188)
		Me.chkCmpStpOnIdOverwriting.Name = "chkCmpStpOnIdOverwriting"
		Me.chkCmpStpOnIdOverwriting.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpOnIdOverwriting.Size = New System.Drawing.Size(225, 17)
		Me.chkCmpStpOnIdOverwriting.TabIndex = 235
		Me.chkCmpStpOnIdOverwriting.Text = "zastavit při vyšších XDS a DAD číslech ID"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpOnIdOverwriting, "Zastaví v případě, že v XDS nebo DAD najde vyšší čísla ID, než která jsou v nasta" & _
        "veních aplikace připravena pro další nové položky.")
		Me.chkCmpStpOnIdOverwriting.UseVisualStyleBackColor = False
		Me.txtFldSrvWebDir.AcceptsReturn = True
		Me.txtFldSrvWebDir.BackColor = System.Drawing.SystemColors.Window
		Me.txtFldSrvWebDir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFldSrvWebDir.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFldSrvWebDir.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFldSrvWebDir.Location = New System.Drawing.Point(84, 93)
		Me.txtFldSrvWebDir.MaxLength = 0
		Me.txtFldSrvWebDir.Name = "txtFldSrvWebDir"
		Me.txtFldSrvWebDir.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFldSrvWebDir.Size = New System.Drawing.Size(321, 20)
		Me.txtFldSrvWebDir.TabIndex = 294
		Me.ToolTip1.SetToolTip(Me.txtFldSrvWebDir, "File-path k disku či složce, která reprezentuje kmen webového sídla systému jako i" & _
        "ntranetu a podsložky extranetů.")
		Me.txtFldSrvDadDir.AcceptsReturn = True
		Me.txtFldSrvDadDir.BackColor = System.Drawing.SystemColors.Window
		Me.txtFldSrvDadDir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFldSrvDadDir.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFldSrvDadDir.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFldSrvDadDir.Location = New System.Drawing.Point(84, 159)
		Me.txtFldSrvDadDir.MaxLength = 0
		Me.txtFldSrvDadDir.Name = "txtFldSrvDadDir"
		Me.txtFldSrvDadDir.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFldSrvDadDir.Size = New System.Drawing.Size(321, 20)
		Me.txtFldSrvDadDir.TabIndex = 295
		Me.ToolTip1.SetToolTip(Me.txtFldSrvDadDir, "File-path k disku či složce, která reprezentuje kmen webového sídla systému jako i" & _
        "ntranetu a podsložky extranetů.")
		Me.chkFldSrvCombinAuth.AutoSize = True
		Me.chkFldSrvCombinAuth.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkFldSrvCombinAuth.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFldSrvCombinAuth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkFldSrvCombinAuth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkFldSrvCombinAuth.Location = New System.Drawing.Point(238, 43)
		Me.chkFldSrvCombinAuth.Name = "chkFldSrvCombinAuth"
		Me.chkFldSrvCombinAuth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFldSrvCombinAuth.Size = New System.Drawing.Size(87, 17)
		Me.chkFldSrvCombinAuth.TabIndex = 296
		Me.chkFldSrvCombinAuth.Text = "combin. auth."
		Me.ToolTip1.SetToolTip(Me.chkFldSrvCombinAuth, "Volba říká, že složky jsou uvedeny a pro práci replikátoru jsou přístupné. Jde zej" & _
        "m. o složku webu a aktualizace db.")
		Me.chkFldSrvCombinAuth.UseVisualStyleBackColor = False
		Me.cmdActionAreas.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdActionAreas.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdActionAreas.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdActionAreas.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdActionAreas.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdActionAreas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdActionAreas.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdActionAreas.Location = New System.Drawing.Point(24, 231)
		Me.cmdActionAreas.Name = "cmdActionAreas"
		Me.cmdActionAreas.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdActionAreas.Size = New System.Drawing.Size(149, 30)
		Me.cmdActionAreas.TabIndex = 223
		Me.cmdActionAreas.Text = "Oblasti a operace akcí..."
		Me.ToolTip1.SetToolTip(Me.cmdActionAreas, "Náhled na uložená aplikační nastavení s možností tisku přes pravé tlačítko myši.")
		Me.cmdActionAreas.UseVisualStyleBackColor = False
		Me.cmdLsvRegister.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
		Me.cmdLsvRegister.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLsvRegister.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
		Me.cmdLsvRegister.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
		Me.cmdLsvRegister.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdLsvRegister.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdLsvRegister.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.cmdLsvRegister.Location = New System.Drawing.Point(185, 231)
		Me.cmdLsvRegister.Name = "cmdLsvRegister"
		Me.cmdLsvRegister.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLsvRegister.Size = New System.Drawing.Size(149, 30)
		Me.cmdLsvRegister.TabIndex = 224
		Me.cmdLsvRegister.Text = "BRIMERIA LSV Register"
		Me.ToolTip1.SetToolTip(Me.cmdLsvRegister, "Náhled na uložená aplikační nastavení s možností tisku přes pravé tlačítko myši.")
		Me.cmdLsvRegister.UseVisualStyleBackColor = False
		Me.lblPartCaption.BackColor = System.Drawing.Color.LightCyan
		Me.lblPartCaption.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPartCaption.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblPartCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblPartCaption.Location = New System.Drawing.Point(313, 8)
		Me.lblPartCaption.Name = "lblPartCaption"
		Me.lblPartCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPartCaption.Size = New System.Drawing.Size(498, 25)
		Me.lblPartCaption.TabIndex = 223
		Me.lblPartCaption.Text = "Aplikační nastavení"
		Me.pnlLinks.BackColor = System.Drawing.Color.White
		Me.pnlLinks.Controls.Add(Me.lblCaptionE4)
		Me.pnlLinks.Controls.Add(Me.PictureBox1)
		Me.pnlLinks.Controls.Add(Me.lblCaptionE3)
		Me.pnlLinks.Controls.Add(Me.lblCaptionE2)
		Me.pnlLinks.Controls.Add(Me.lblCaptionF3)
		Me.pnlLinks.Controls.Add(Me.lblCaptionF2)
		Me.pnlLinks.Controls.Add(Me.lblCaptionF1)
		Me.pnlLinks.Controls.Add(Me.lblCaptionF)
		Me.pnlLinks.Controls.Add(Me.lblCaptionE1)
		Me.pnlLinks.Controls.Add(Me.lblCaptionE)
		Me.pnlLinks.Controls.Add(Me.lblCaptionB3)
		Me.pnlLinks.Controls.Add(Me.lblCaptionD2)
		Me.pnlLinks.Controls.Add(Me.lblCaptionD1)
		Me.pnlLinks.Controls.Add(Me.lblCaptionD)
		Me.pnlLinks.Controls.Add(Me.lblCaptionC5)
		Me.pnlLinks.Controls.Add(Me.lblCaptionC4)
		Me.pnlLinks.Controls.Add(Me.lblCaptionC3)
		Me.pnlLinks.Controls.Add(Me.lblCaptionC2)
		Me.pnlLinks.Controls.Add(Me.lblCaptionC1)
		Me.pnlLinks.Controls.Add(Me.lblCaptionC)
		Me.pnlLinks.Controls.Add(Me.lblCaptionB2)
		Me.pnlLinks.Controls.Add(Me.lblCaptionB)
		Me.pnlLinks.Controls.Add(Me.lblCaptionB1)
		Me.pnlLinks.Controls.Add(Me.lblCaptionA1)
		Me.pnlLinks.Controls.Add(Me.lblCaptionA)
		Me.pnlLinks.Location = New System.Drawing.Point(8, 8)
		Me.pnlLinks.Name = "pnlLinks"
		Me.pnlLinks.Size = New System.Drawing.Size(293, 431)
		Me.pnlLinks.TabIndex = 229
		Me.lblCaptionE4.AutoSize = True
		Me.lblCaptionE4.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionE4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionE4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionE4.Location = New System.Drawing.Point(31, 329)
		Me.lblCaptionE4.Name = "lblCaptionE4"
		Me.lblCaptionE4.Size = New System.Drawing.Size(119, 15)
		Me.lblCaptionE4.TabIndex = 266
		Me.lblCaptionE4.Text = "E-4 Volitelný updater"
		Me.PictureBox1.Image = Global.sellaVan.My.Resources.Resources.replication_quavarel_64
		Me.PictureBox1.Location = New System.Drawing.Point(192, 364)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
		Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox1.TabIndex = 265
		Me.PictureBox1.TabStop = False
		Me.lblCaptionE3.AutoSize = True
		Me.lblCaptionE3.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionE3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionE3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionE3.Location = New System.Drawing.Point(31, 314)
		Me.lblCaptionE3.Name = "lblCaptionE3"
		Me.lblCaptionE3.Size = New System.Drawing.Size(134, 15)
		Me.lblCaptionE3.TabIndex = 264
		Me.lblCaptionE3.Text = "E-3 Nastavení intranetu"
		Me.lblCaptionE2.AutoSize = True
		Me.lblCaptionE2.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionE2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionE2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionE2.Location = New System.Drawing.Point(31, 299)
		Me.lblCaptionE2.Name = "lblCaptionE2"
		Me.lblCaptionE2.Size = New System.Drawing.Size(138, 15)
		Me.lblCaptionE2.TabIndex = 21
		Me.lblCaptionE2.Text = "E-2 Konfigurace serveru"
		Me.lblCaptionF3.AutoSize = True
		Me.lblCaptionF3.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionF3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionF3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionF3.Location = New System.Drawing.Point(33, 403)
		Me.lblCaptionF3.Name = "lblCaptionF3"
		Me.lblCaptionF3.Size = New System.Drawing.Size(66, 15)
		Me.lblCaptionF3.TabIndex = 20
		Me.lblCaptionF3.Text = "F-3 Ostatní"
		Me.lblCaptionF2.AutoSize = True
		Me.lblCaptionF2.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionF2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionF2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionF2.Location = New System.Drawing.Point(33, 388)
		Me.lblCaptionF2.Name = "lblCaptionF2"
		Me.lblCaptionF2.Size = New System.Drawing.Size(93, 15)
		Me.lblCaptionF2.TabIndex = 19
		Me.lblCaptionF2.Text = "F-2 Detaily čísla"
		Me.lblCaptionF1.AutoSize = True
		Me.lblCaptionF1.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionF1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionF1.Location = New System.Drawing.Point(33, 373)
		Me.lblCaptionF1.Name = "lblCaptionF1"
		Me.lblCaptionF1.Size = New System.Drawing.Size(121, 15)
		Me.lblCaptionF1.TabIndex = 18
		Me.lblCaptionF1.Text = "F-1 Detaily formuláře"
		Me.lblCaptionF.AutoSize = True
		Me.lblCaptionF.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionF.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionF.Location = New System.Drawing.Point(10, 355)
		Me.lblCaptionF.Name = "lblCaptionF"
		Me.lblCaptionF.Size = New System.Drawing.Size(138, 17)
		Me.lblCaptionF.TabIndex = 17
		Me.lblCaptionF.Text = "F) Tvorba stránek"
		Me.lblCaptionE1.AutoSize = True
		Me.lblCaptionE1.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionE1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionE1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionE1.Location = New System.Drawing.Point(31, 284)
		Me.lblCaptionE1.Name = "lblCaptionE1"
		Me.lblCaptionE1.Size = New System.Drawing.Size(171, 15)
		Me.lblCaptionE1.TabIndex = 16
		Me.lblCaptionE1.Text = "E-1 Nastavení tvorby databáze"
		Me.lblCaptionE.AutoSize = True
		Me.lblCaptionE.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionE.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionE.Location = New System.Drawing.Point(8, 267)
		Me.lblCaptionE.Name = "lblCaptionE"
		Me.lblCaptionE.Size = New System.Drawing.Size(140, 17)
		Me.lblCaptionE.TabIndex = 15
		Me.lblCaptionE.Text = "E) Tvorba serveru"
		Me.lblCaptionB3.AutoSize = True
		Me.lblCaptionB3.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionB3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionB3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionB3.Location = New System.Drawing.Point(31, 98)
		Me.lblCaptionB3.Name = "lblCaptionB3"
		Me.lblCaptionB3.Size = New System.Drawing.Size(211, 15)
		Me.lblCaptionB3.TabIndex = 14
		Me.lblCaptionB3.Text = "B-3 Propojení (aplikace, schemata,...)"
		Me.lblCaptionD2.AutoSize = True
		Me.lblCaptionD2.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionD2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionD2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionD2.Location = New System.Drawing.Point(33, 243)
		Me.lblCaptionD2.Name = "lblCaptionD2"
		Me.lblCaptionD2.Size = New System.Drawing.Size(198, 15)
		Me.lblCaptionD2.TabIndex = 13
		Me.lblCaptionD2.Text = "D-2 Podmínky syntaxe jmen a další"
		Me.lblCaptionD1.AutoSize = True
		Me.lblCaptionD1.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionD1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionD1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionD1.Location = New System.Drawing.Point(33, 228)
		Me.lblCaptionD1.Name = "lblCaptionD1"
		Me.lblCaptionD1.Size = New System.Drawing.Size(138, 15)
		Me.lblCaptionD1.TabIndex = 12
		Me.lblCaptionD1.Text = "D-1 Podmínky zastavení"
		Me.lblCaptionD.AutoSize = True
		Me.lblCaptionD.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionD.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionD.Location = New System.Drawing.Point(8, 211)
		Me.lblCaptionD.Name = "lblCaptionD"
		Me.lblCaptionD.Size = New System.Drawing.Size(150, 17)
		Me.lblCaptionD.TabIndex = 11
		Me.lblCaptionD.Text = "D) Kompletace XDS"
		Me.lblCaptionC5.AutoSize = True
		Me.lblCaptionC5.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionC5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionC5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.lblCaptionC5.Location = New System.Drawing.Point(31, 201)
		Me.lblCaptionC5.Name = "lblCaptionC5"
		Me.lblCaptionC5.Size = New System.Drawing.Size(55, 15)
		Me.lblCaptionC5.TabIndex = 10
		Me.lblCaptionC5.Text = "C-5 Akce"
		Me.lblCaptionC5.Visible = False
		Me.lblCaptionC4.AutoSize = True
		Me.lblCaptionC4.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionC4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionC4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionC4.Location = New System.Drawing.Point(31, 186)
		Me.lblCaptionC4.Name = "lblCaptionC4"
		Me.lblCaptionC4.Size = New System.Drawing.Size(86, 15)
		Me.lblCaptionC4.TabIndex = 9
		Me.lblCaptionC4.Text = "C-4 Dokument"
		Me.lblCaptionC3.AutoSize = True
		Me.lblCaptionC3.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionC3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionC3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionC3.Location = New System.Drawing.Point(31, 171)
		Me.lblCaptionC3.Name = "lblCaptionC3"
		Me.lblCaptionC3.Size = New System.Drawing.Size(64, 15)
		Me.lblCaptionC3.TabIndex = 8
		Me.lblCaptionC3.Text = "C-3 Oblast"
		Me.lblCaptionC2.AutoSize = True
		Me.lblCaptionC2.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionC2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionC2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionC2.Location = New System.Drawing.Point(31, 156)
		Me.lblCaptionC2.Name = "lblCaptionC2"
		Me.lblCaptionC2.Size = New System.Drawing.Size(59, 15)
		Me.lblCaptionC2.TabIndex = 7
		Me.lblCaptionC2.Text = "C-2 Prvek"
		Me.lblCaptionC1.AutoSize = True
		Me.lblCaptionC1.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionC1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionC1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionC1.Location = New System.Drawing.Point(31, 141)
		Me.lblCaptionC1.Name = "lblCaptionC1"
		Me.lblCaptionC1.Size = New System.Drawing.Size(52, 15)
		Me.lblCaptionC1.TabIndex = 6
		Me.lblCaptionC1.Text = "C-1 Text"
		Me.lblCaptionC.AutoSize = True
		Me.lblCaptionC.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionC.Location = New System.Drawing.Point(8, 124)
		Me.lblCaptionC.Name = "lblCaptionC"
		Me.lblCaptionC.Size = New System.Drawing.Size(159, 17)
		Me.lblCaptionC.TabIndex = 5
		Me.lblCaptionC.Text = "C) Výchozí vlastnosti"
		Me.lblCaptionB2.AutoSize = True
		Me.lblCaptionB2.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionB2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionB2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionB2.Location = New System.Drawing.Point(31, 83)
		Me.lblCaptionB2.Name = "lblCaptionB2"
		Me.lblCaptionB2.Size = New System.Drawing.Size(124, 15)
		Me.lblCaptionB2.TabIndex = 4
		Me.lblCaptionB2.Text = "B-2 Složky na serveru"
		Me.lblCaptionB.AutoSize = True
		Me.lblCaptionB.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionB.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionB.Location = New System.Drawing.Point(8, 51)
		Me.lblCaptionB.Name = "lblCaptionB"
		Me.lblCaptionB.Size = New System.Drawing.Size(142, 17)
		Me.lblCaptionB.TabIndex = 3
		Me.lblCaptionB.Text = "B) Pracovní složky"
		Me.lblCaptionB1.AutoSize = True
		Me.lblCaptionB1.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionB1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionB1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionB1.Location = New System.Drawing.Point(31, 68)
		Me.lblCaptionB1.Name = "lblCaptionB1"
		Me.lblCaptionB1.Size = New System.Drawing.Size(125, 15)
		Me.lblCaptionB1.TabIndex = 2
		Me.lblCaptionB1.Text = "B-1 Složky replikátoru"
		Me.lblCaptionA1.AutoSize = True
		Me.lblCaptionA1.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lblCaptionA1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionA1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionA1.Location = New System.Drawing.Point(31, 27)
		Me.lblCaptionA1.Name = "lblCaptionA1"
		Me.lblCaptionA1.Size = New System.Drawing.Size(173, 15)
		Me.lblCaptionA1.TabIndex = 1
		Me.lblCaptionA1.Text = "A-1 Nastavení údajů o uživateli"
		Me.lblCaptionA.AutoSize = True
		Me.lblCaptionA.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		Me.lblCaptionA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCaptionA.Location = New System.Drawing.Point(8, 10)
		Me.lblCaptionA.Name = "lblCaptionA"
		Me.lblCaptionA.Size = New System.Drawing.Size(214, 17)
		Me.lblCaptionA.TabIndex = 0
		Me.lblCaptionA.Text = "A) Iniciály uživatele aplikace"
		Me.pctCompletSyntax.AutoSize = True
		Me.pctCompletSyntax.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.pctCompletSyntax.Controls.Add(Me.txtCmpNmsXsdRecsLevel)
		Me.pctCompletSyntax.Controls.Add(Me.lblCmpNmsXsdRecsLevel)
		Me.pctCompletSyntax.Controls.Add(Me.chkCmpNmsCapitalLetters)
		Me.pctCompletSyntax.Controls.Add(Me.chkCmpNmsUnderscoreValid)
		Me.pctCompletSyntax.Controls.Add(Me.txtCmpNmsMinLength)
		Me.pctCompletSyntax.Controls.Add(Me.txtCmpNmsMaxLength)
		Me.pctCompletSyntax.Controls.Add(Me.txtCmpOthStartXdsId)
		Me.pctCompletSyntax.Controls.Add(Me.lblCmpNmsHelp)
		Me.pctCompletSyntax.Controls.Add(Me.lblCmpNmsMinLength)
		Me.pctCompletSyntax.Controls.Add(Me.lblCmpNmsMaxLength)
	End Sub
#End Region
End Class
