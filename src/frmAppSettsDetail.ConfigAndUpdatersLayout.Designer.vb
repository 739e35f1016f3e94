Partial Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAppSettsDetail))
        Me.cmdFldAppSchemasRemove.BackgroundImage = My.Resources.Resources.Cancel
        Me.cmdFldAppSchemasRemove.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.cmdFldAppSchemasRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppSchemasRemove.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppSchemasRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppSchemasRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppSchemasRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppSchemasRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppSchemasRemove.Location = New System.Drawing.Point(360, 184)
        Me.cmdFldAppSchemasRemove.Name = "cmdFldAppSchemasRemove"
        Me.cmdFldAppSchemasRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppSchemasRemove.Size = New System.Drawing.Size(23, 23)
        Me.cmdFldAppSchemasRemove.TabIndex = 168
        Me.cmdFldAppSchemasRemove.UseVisualStyleBackColor = False
        '
        'cmdFldAppSchemasAdd
        '
        Me.cmdFldAppSchemasAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFldAppSchemasAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFldAppSchemasAdd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdFldAppSchemasAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdFldAppSchemasAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdFldAppSchemasAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFldAppSchemasAdd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFldAppSchemasAdd.Location = New System.Drawing.Point(256, 214)
        Me.cmdFldAppSchemasAdd.Name = "cmdFldAppSchemasAdd"
        Me.cmdFldAppSchemasAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFldAppSchemasAdd.Size = New System.Drawing.Size(104, 25)
        Me.cmdFldAppSchemasAdd.TabIndex = 163
        Me.cmdFldAppSchemasAdd.Text = "+ schema ..."
        Me.cmdFldAppSchemasAdd.UseVisualStyleBackColor = False
        '
        'pctServerConfig
        '
        Me.pctServerConfig.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctServerConfig.Controls.Add(Me.lblSrvCfgDefLbl)
        Me.pctServerConfig.Controls.Add(Me.lblSrvCfgDefVal)
        Me.pctServerConfig.Controls.Add(Me.lblSrvCfgDescr)
        Me.pctServerConfig.Controls.Add(Me.cmdSrvCfgGenerate)
        Me.pctServerConfig.Controls.Add(Me.cmdSrvCfgWrite)
        Me.pctServerConfig.Controls.Add(Me.lstSrvCfgList)
        Me.pctServerConfig.Controls.Add(Me.txtSrvCfgValue)
        Me.pctServerConfig.Controls.Add(Me.lblSrvCfgName)
        Me.pctServerConfig.Controls.Add(Me.lblSrvCfgHelp)
        Me.pctServerConfig.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctServerConfig.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctServerConfig.Location = New System.Drawing.Point(35, 598)
        Me.pctServerConfig.Name = "pctServerConfig"
        Me.pctServerConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctServerConfig.Size = New System.Drawing.Size(521, 318)
        Me.pctServerConfig.TabIndex = 261
        Me.pctServerConfig.TabStop = True
        Me.pctServerConfig.Visible = False
        '
        'lblSrvCfgDefLbl
        '
        Me.lblSrvCfgDefLbl.AutoSize = True
        Me.lblSrvCfgDefLbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSrvCfgDefLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSrvCfgDefLbl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSrvCfgDefLbl.Location = New System.Drawing.Point(256, 214)
        Me.lblSrvCfgDefLbl.Name = "lblSrvCfgDefLbl"
        Me.lblSrvCfgDefLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSrvCfgDefLbl.Size = New System.Drawing.Size(44, 13)
        Me.lblSrvCfgDefLbl.TabIndex = 217
        Me.lblSrvCfgDefLbl.Text = "Default:"
        '
        'lblSrvCfgDefVal
        '
        Me.lblSrvCfgDefVal.AutoSize = True
        Me.lblSrvCfgDefVal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSrvCfgDefVal.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSrvCfgDefVal.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblSrvCfgDefVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSrvCfgDefVal.Location = New System.Drawing.Point(302, 214)
        Me.lblSrvCfgDefVal.Name = "lblSrvCfgDefVal"
        Me.lblSrvCfgDefVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSrvCfgDefVal.Size = New System.Drawing.Size(56, 14)
        Me.lblSrvCfgDefVal.TabIndex = 216
        Me.lblSrvCfgDefVal.Text = "LBDDIR:"
        '
        'lblSrvCfgDescr
        '
        Me.lblSrvCfgDescr.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSrvCfgDescr.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSrvCfgDescr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblSrvCfgDescr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSrvCfgDescr.Location = New System.Drawing.Point(46, 264)
        Me.lblSrvCfgDescr.Name = "lblSrvCfgDescr"
        Me.lblSrvCfgDescr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSrvCfgDescr.Size = New System.Drawing.Size(450, 44)
        Me.lblSrvCfgDescr.TabIndex = 215
        Me.lblSrvCfgDescr.Text = "Sestavení konfiguračního souboru serveru alvaro.cfg"
        '
        'cmdSrvCfgGenerate
        '
        Me.cmdSrvCfgGenerate.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdSrvCfgGenerate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSrvCfgGenerate.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdSrvCfgGenerate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdSrvCfgGenerate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdSrvCfgGenerate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSrvCfgGenerate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdSrvCfgGenerate.Location = New System.Drawing.Point(417, 15)
        Me.cmdSrvCfgGenerate.Name = "cmdSrvCfgGenerate"
        Me.cmdSrvCfgGenerate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSrvCfgGenerate.Size = New System.Drawing.Size(80, 25)
        Me.cmdSrvCfgGenerate.TabIndex = 214
        Me.cmdSrvCfgGenerate.Text = "Generovat"
        Me.cmdSrvCfgGenerate.UseVisualStyleBackColor = False
        '
        'cmdSrvCfgWrite
        '
        Me.cmdSrvCfgWrite.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdSrvCfgWrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSrvCfgWrite.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdSrvCfgWrite.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdSrvCfgWrite.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdSrvCfgWrite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSrvCfgWrite.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdSrvCfgWrite.Location = New System.Drawing.Point(414, 229)
        Me.cmdSrvCfgWrite.Name = "cmdSrvCfgWrite"
        Me.cmdSrvCfgWrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSrvCfgWrite.Size = New System.Drawing.Size(80, 25)
        Me.cmdSrvCfgWrite.TabIndex = 214
        Me.cmdSrvCfgWrite.Text = "Zapsat"
        Me.cmdSrvCfgWrite.UseVisualStyleBackColor = False
        '
        'lstSrvCfgList
        '
        Me.lstSrvCfgList.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lstSrvCfgList.FormattingEnabled = True
        Me.lstSrvCfgList.Location = New System.Drawing.Point(24, 46)
        Me.lstSrvCfgList.Name = "lstSrvCfgList"
        Me.lstSrvCfgList.Size = New System.Drawing.Size(473, 139)
        Me.lstSrvCfgList.TabIndex = 213
        '
        'txtSrvCfgValue
        '
        Me.txtSrvCfgValue.AcceptsReturn = True
        Me.txtSrvCfgValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtSrvCfgValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSrvCfgValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSrvCfgValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSrvCfgValue.Location = New System.Drawing.Point(46, 231)
        Me.txtSrvCfgValue.MaxLength = 0
        Me.txtSrvCfgValue.Name = "txtSrvCfgValue"
        Me.txtSrvCfgValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSrvCfgValue.Size = New System.Drawing.Size(353, 20)
        Me.txtSrvCfgValue.TabIndex = 206
        '
        'lblSrvCfgName
        '
        Me.lblSrvCfgName.AutoSize = True
        Me.lblSrvCfgName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSrvCfgName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSrvCfgName.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblSrvCfgName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSrvCfgName.Location = New System.Drawing.Point(43, 214)
        Me.lblSrvCfgName.Name = "lblSrvCfgName"
        Me.lblSrvCfgName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSrvCfgName.Size = New System.Drawing.Size(56, 14)
        Me.lblSrvCfgName.TabIndex = 212
        Me.lblSrvCfgName.Text = "LBDDIR:"
        '
        'lblSrvCfgHelp
        '
        Me.lblSrvCfgHelp.AutoSize = True
        Me.lblSrvCfgHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSrvCfgHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSrvCfgHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSrvCfgHelp.Location = New System.Drawing.Point(16, 24)
        Me.lblSrvCfgHelp.Name = "lblSrvCfgHelp"
        Me.lblSrvCfgHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSrvCfgHelp.Size = New System.Drawing.Size(267, 13)
        Me.lblSrvCfgHelp.TabIndex = 203
        Me.lblSrvCfgHelp.Text = "Sestavení konfiguračního souboru serveru alvaro.cfg"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCancel.Location = New System.Drawing.Point(690, 395)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(118, 37)
        Me.cmdCancel.TabIndex = 228
        Me.cmdCancel.Text = "Storno"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdOk.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOk.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOk.Location = New System.Drawing.Point(566, 396)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(118, 37)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "Uložit a zavřít"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'pctIntraConfig
        '
        Me.pctIntraConfig.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctIntraConfig.Controls.Add(Me.lstIntrCfgList)
        Me.pctIntraConfig.Controls.Add(Me.lblIntrCfgDescr)
        Me.pctIntraConfig.Controls.Add(Me.cmdIntrCfgGenerate)
        Me.pctIntraConfig.Controls.Add(Me.cmdIntrCfgWrite)
        Me.pctIntraConfig.Controls.Add(Me.txtIntrCfgValue)
        Me.pctIntraConfig.Controls.Add(Me.lblIntrCfgName)
        Me.pctIntraConfig.Controls.Add(Me.lblIntrCfgHelp)
        Me.pctIntraConfig.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctIntraConfig.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctIntraConfig.Location = New System.Drawing.Point(21, 610)
        Me.pctIntraConfig.Name = "pctIntraConfig"
        Me.pctIntraConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctIntraConfig.Size = New System.Drawing.Size(521, 318)
        Me.pctIntraConfig.TabIndex = 263
        Me.pctIntraConfig.TabStop = True
        Me.pctIntraConfig.Visible = False
        '
        'lstIntrCfgList
        '
        Me.lstIntrCfgList.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lstIntrCfgList.FormattingEnabled = True
        Me.lstIntrCfgList.ItemHeight = 15
        Me.lstIntrCfgList.Location = New System.Drawing.Point(20, 47)
        Me.lstIntrCfgList.Name = "lstIntrCfgList"
        Me.lstIntrCfgList.Size = New System.Drawing.Size(475, 184)
        Me.lstIntrCfgList.TabIndex = 264
        '
        'lblIntrCfgDescr
        '
        Me.lblIntrCfgDescr.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblIntrCfgDescr.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIntrCfgDescr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblIntrCfgDescr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblIntrCfgDescr.Location = New System.Drawing.Point(46, 289)
        Me.lblIntrCfgDescr.Name = "lblIntrCfgDescr"
        Me.lblIntrCfgDescr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIntrCfgDescr.Size = New System.Drawing.Size(450, 19)
        Me.lblIntrCfgDescr.TabIndex = 215
        Me.lblIntrCfgDescr.Text = "Soubor je vedle generování na přání též dodáván s každou verzí"
        '
        'cmdIntrCfgGenerate
        '
        Me.cmdIntrCfgGenerate.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdIntrCfgGenerate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIntrCfgGenerate.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdIntrCfgGenerate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdIntrCfgGenerate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdIntrCfgGenerate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdIntrCfgGenerate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdIntrCfgGenerate.Location = New System.Drawing.Point(417, 15)
        Me.cmdIntrCfgGenerate.Name = "cmdIntrCfgGenerate"
        Me.cmdIntrCfgGenerate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIntrCfgGenerate.Size = New System.Drawing.Size(80, 25)
        Me.cmdIntrCfgGenerate.TabIndex = 214
        Me.cmdIntrCfgGenerate.Text = "Generovat"
        Me.cmdIntrCfgGenerate.UseVisualStyleBackColor = False
        '
        'cmdIntrCfgWrite
        '
        Me.cmdIntrCfgWrite.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdIntrCfgWrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIntrCfgWrite.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdIntrCfgWrite.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdIntrCfgWrite.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdIntrCfgWrite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdIntrCfgWrite.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdIntrCfgWrite.Location = New System.Drawing.Point(415, 255)
        Me.cmdIntrCfgWrite.Name = "cmdIntrCfgWrite"
        Me.cmdIntrCfgWrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIntrCfgWrite.Size = New System.Drawing.Size(80, 25)
        Me.cmdIntrCfgWrite.TabIndex = 214
        Me.cmdIntrCfgWrite.Text = "Zapsat"
        Me.cmdIntrCfgWrite.UseVisualStyleBackColor = False
        '
        'txtIntrCfgValue
        '
        Me.txtIntrCfgValue.AcceptsReturn = True
        Me.txtIntrCfgValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtIntrCfgValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIntrCfgValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIntrCfgValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIntrCfgValue.Location = New System.Drawing.Point(47, 257)
        Me.txtIntrCfgValue.MaxLength = 0
        Me.txtIntrCfgValue.Name = "txtIntrCfgValue"
        Me.txtIntrCfgValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIntrCfgValue.Size = New System.Drawing.Size(353, 20)
        Me.txtIntrCfgValue.TabIndex = 206
        '
        'lblIntrCfgName
        '
        Me.lblIntrCfgName.AutoSize = True
        Me.lblIntrCfgName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblIntrCfgName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIntrCfgName.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblIntrCfgName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIntrCfgName.Location = New System.Drawing.Point(44, 240)
        Me.lblIntrCfgName.Name = "lblIntrCfgName"
        Me.lblIntrCfgName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIntrCfgName.Size = New System.Drawing.Size(56, 14)
        Me.lblIntrCfgName.TabIndex = 212
        Me.lblIntrCfgName.Text = "LBDDIR:"
        '
        'lblIntrCfgHelp
        '
        Me.lblIntrCfgHelp.AutoSize = True
        Me.lblIntrCfgHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblIntrCfgHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIntrCfgHelp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblIntrCfgHelp.Location = New System.Drawing.Point(16, 24)
        Me.lblIntrCfgHelp.Name = "lblIntrCfgHelp"
        Me.lblIntrCfgHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIntrCfgHelp.Size = New System.Drawing.Size(248, 13)
        Me.lblIntrCfgHelp.TabIndex = 203
        Me.lblIntrCfgHelp.Text = "Sestavení souboru základních nastavení intranetu"
        '
        'pctCustUpdater
        '
        Me.pctCustUpdater.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pctCustUpdater.Controls.Add(Me.chkCustUpdBetaV)
        Me.pctCustUpdater.Controls.Add(Me.chkCustUpdAsTrBrArea)
        Me.pctCustUpdater.Controls.Add(Me.chkCustUpdOff)
        Me.pctCustUpdater.Controls.Add(Me.cmdCustUpdAddArea)
        Me.pctCustUpdater.Controls.Add(Me.lblCustUpdVersion)
        Me.pctCustUpdater.Controls.Add(Me.txtCustUpdVersion)
        Me.pctCustUpdater.Controls.Add(Me.lblCustUpdParamValue)
        Me.pctCustUpdater.Controls.Add(Me.txtCustUpdParamValue)
        Me.pctCustUpdater.Controls.Add(Me.cmdCustUpdRemoveParam)
        Me.pctCustUpdater.Controls.Add(Me.cmdCustUpdAddParam)
        Me.pctCustUpdater.Controls.Add(Me.lblCustUpdParam)
        Me.pctCustUpdater.Controls.Add(Me.cmbCustUpdParams)
        Me.pctCustUpdater.Controls.Add(Me.cmdCustUpdRemoveArea)
        Me.pctCustUpdater.Controls.Add(Me.lblCustUpdName)
        Me.pctCustUpdater.Controls.Add(Me.txtCustUpdName)
        Me.pctCustUpdater.Controls.Add(Me.lblCustUpdArea)
        Me.pctCustUpdater.Controls.Add(Me.txtCustUpdArea)
        Me.pctCustUpdater.Controls.Add(Me.txtCustUpdDownUrl)
        Me.pctCustUpdater.Controls.Add(Me.lblCustUpdTargets)
        Me.pctCustUpdater.Controls.Add(Me.lstCustUpdList)
        Me.pctCustUpdater.Controls.Add(Me.lblCustUpdDescr)
        Me.pctCustUpdater.Controls.Add(Me.txtCustUpdTarget)
        Me.pctCustUpdater.Controls.Add(Me.lblCustUpdDownUrl)
        Me.pctCustUpdater.Controls.Add(Me.lblCustUpdHelp)
        Me.pctCustUpdater.Cursor = System.Windows.Forms.Cursors.Default
        Me.pctCustUpdater.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pctCustUpdater.Location = New System.Drawing.Point(8, 622)
        Me.pctCustUpdater.Name = "pctCustUpdater"
        Me.pctCustUpdater.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pctCustUpdater.Size = New System.Drawing.Size(521, 334)
        Me.pctCustUpdater.TabIndex = 267
        Me.pctCustUpdater.TabStop = True
        Me.pctCustUpdater.Visible = False
        '
        'chkCustUpdBetaV
        '
        Me.chkCustUpdBetaV.AutoSize = True
        Me.chkCustUpdBetaV.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkCustUpdBetaV.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCustUpdBetaV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCustUpdBetaV.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkCustUpdBetaV.Location = New System.Drawing.Point(22, 305)
        Me.chkCustUpdBetaV.Name = "chkCustUpdBetaV"
        Me.chkCustUpdBetaV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCustUpdBetaV.Size = New System.Drawing.Size(121, 17)
        Me.chkCustUpdBetaV.TabIndex = 299
        Me.chkCustUpdBetaV.Text = "instalovat beta verze"
        Me.chkCustUpdBetaV.UseVisualStyleBackColor = False
        '
        'chkCustUpdAsTrBrArea
        '
        Me.chkCustUpdAsTrBrArea.AutoSize = True
        Me.chkCustUpdAsTrBrArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkCustUpdAsTrBrArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCustUpdAsTrBrArea.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCustUpdAsTrBrArea.Font = New System.Drawing.Font("Courier New", 8.139131!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.chkCustUpdAsTrBrArea.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkCustUpdAsTrBrArea.Location = New System.Drawing.Point(370, 79)
        Me.chkCustUpdAsTrBrArea.Name = "chkCustUpdAsTrBrArea"
        Me.chkCustUpdAsTrBrArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCustUpdAsTrBrArea.Size = New System.Drawing.Size(149, 18)
        Me.chkCustUpdAsTrBrArea.TabIndex = 283
        Me.chkCustUpdAsTrBrArea.Text = "as branch transfer"
        Me.chkCustUpdAsTrBrArea.UseVisualStyleBackColor = False
        '
        'chkCustUpdOff
        '
        Me.chkCustUpdOff.AutoSize = True
        Me.chkCustUpdOff.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkCustUpdOff.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCustUpdOff.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCustUpdOff.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkCustUpdOff.Location = New System.Drawing.Point(22, 281)
        Me.chkCustUpdOff.Name = "chkCustUpdOff"
        Me.chkCustUpdOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCustUpdOff.Size = New System.Drawing.Size(138, 17)
        Me.chkCustUpdOff.TabIndex = 282
        Me.chkCustUpdOff.Text = "vypnout tyto aktualizace"
        Me.chkCustUpdOff.UseVisualStyleBackColor = False
        '
        'cmdCustUpdAddArea
        '
        Me.cmdCustUpdAddArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCustUpdAddArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCustUpdAddArea.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCustUpdAddArea.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCustUpdAddArea.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCustUpdAddArea.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCustUpdAddArea.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCustUpdAddArea.Image = My.Resources.Resources.Plus1
        Me.cmdCustUpdAddArea.Location = New System.Drawing.Point(146, 245)
        Me.cmdCustUpdAddArea.Name = "cmdCustUpdAddArea"
        Me.cmdCustUpdAddArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCustUpdAddArea.Size = New System.Drawing.Size(27, 29)
        Me.cmdCustUpdAddArea.TabIndex = 214
        Me.cmdCustUpdAddArea.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCustUpdAddArea.UseVisualStyleBackColor = False
        '
        'lblCustUpdVersion
        '
        Me.lblCustUpdVersion.AutoSize = True
        Me.lblCustUpdVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCustUpdVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustUpdVersion.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCustUpdVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCustUpdVersion.Location = New System.Drawing.Point(235, 156)
        Me.lblCustUpdVersion.Name = "lblCustUpdVersion"
        Me.lblCustUpdVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustUpdVersion.Size = New System.Drawing.Size(91, 14)
        Me.lblCustUpdVersion.TabIndex = 281
        Me.lblCustUpdVersion.Text = "Last version"
        '
        'txtCustUpdVersion
        '
        Me.txtCustUpdVersion.AcceptsReturn = True
        Me.txtCustUpdVersion.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustUpdVersion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustUpdVersion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCustUpdVersion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustUpdVersion.Location = New System.Drawing.Point(332, 154)
        Me.txtCustUpdVersion.MaxLength = 0
        Me.txtCustUpdVersion.Name = "txtCustUpdVersion"
        Me.txtCustUpdVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustUpdVersion.Size = New System.Drawing.Size(75, 20)
        Me.txtCustUpdVersion.TabIndex = 280
        Me.txtCustUpdVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCustUpdParamValue
        '
        Me.lblCustUpdParamValue.AutoSize = True
        Me.lblCustUpdParamValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCustUpdParamValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustUpdParamValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCustUpdParamValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCustUpdParamValue.Location = New System.Drawing.Point(219, 232)
        Me.lblCustUpdParamValue.Name = "lblCustUpdParamValue"
        Me.lblCustUpdParamValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustUpdParamValue.Size = New System.Drawing.Size(42, 14)
        Me.lblCustUpdParamValue.TabIndex = 279
        Me.lblCustUpdParamValue.Text = "Value"
        '
        'txtCustUpdParamValue
        '
        Me.txtCustUpdParamValue.AcceptsReturn = True
        Me.txtCustUpdParamValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustUpdParamValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustUpdParamValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCustUpdParamValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustUpdParamValue.Location = New System.Drawing.Point(269, 232)
        Me.txtCustUpdParamValue.MaxLength = 0
        Me.txtCustUpdParamValue.Name = "txtCustUpdParamValue"
        Me.txtCustUpdParamValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustUpdParamValue.Size = New System.Drawing.Size(230, 20)
        Me.txtCustUpdParamValue.TabIndex = 278
        '
        'cmdCustUpdRemoveParam
        '
        Me.cmdCustUpdRemoveParam.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCustUpdRemoveParam.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCustUpdRemoveParam.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCustUpdRemoveParam.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCustUpdRemoveParam.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCustUpdRemoveParam.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCustUpdRemoveParam.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCustUpdRemoveParam.Image = My.Resources.Resources.Cancel
        Me.cmdCustUpdRemoveParam.Location = New System.Drawing.Point(471, 175)
        Me.cmdCustUpdRemoveParam.Name = "cmdCustUpdRemoveParam"
        Me.cmdCustUpdRemoveParam.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCustUpdRemoveParam.Size = New System.Drawing.Size(29, 27)
        Me.cmdCustUpdRemoveParam.TabIndex = 275
        Me.cmdCustUpdRemoveParam.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCustUpdRemoveParam.UseVisualStyleBackColor = False
        '
        'cmdCustUpdAddParam
        '
        Me.cmdCustUpdAddParam.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCustUpdAddParam.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCustUpdAddParam.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCustUpdAddParam.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCustUpdAddParam.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCustUpdAddParam.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCustUpdAddParam.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCustUpdAddParam.Image = My.Resources.Resources.Plus1
        Me.cmdCustUpdAddParam.Location = New System.Drawing.Point(442, 175)
        Me.cmdCustUpdAddParam.Name = "cmdCustUpdAddParam"
        Me.cmdCustUpdAddParam.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCustUpdAddParam.Size = New System.Drawing.Size(29, 27)
        Me.cmdCustUpdAddParam.TabIndex = 274
        Me.cmdCustUpdAddParam.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCustUpdAddParam.UseVisualStyleBackColor = False
        '
        'lblCustUpdParam
        '
        Me.lblCustUpdParam.AutoSize = True
        Me.lblCustUpdParam.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCustUpdParam.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustUpdParam.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCustUpdParam.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCustUpdParam.Location = New System.Drawing.Point(216, 188)
        Me.lblCustUpdParam.Name = "lblCustUpdParam"
        Me.lblCustUpdParam.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustUpdParam.Size = New System.Drawing.Size(98, 14)
        Me.lblCustUpdParam.TabIndex = 273
        Me.lblCustUpdParam.Text = "Request param"
        '
        'cmbCustUpdParams
        '
        Me.cmbCustUpdParams.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCustUpdParams.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbCustUpdParams.FormattingEnabled = True
        Me.cmbCustUpdParams.Location = New System.Drawing.Point(220, 205)
        Me.cmbCustUpdParams.Name = "cmbCustUpdParams"
        Me.cmbCustUpdParams.Size = New System.Drawing.Size(280, 21)
        Me.cmbCustUpdParams.TabIndex = 272
        '
        'cmdCustUpdRemoveArea
        '
        Me.cmdCustUpdRemoveArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdCustUpdRemoveArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCustUpdRemoveArea.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmdCustUpdRemoveArea.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.cmdCustUpdRemoveArea.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdCustUpdRemoveArea.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCustUpdRemoveArea.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCustUpdRemoveArea.Image = My.Resources.Resources.Cancel
        Me.cmdCustUpdRemoveArea.Location = New System.Drawing.Point(174, 245)
        Me.cmdCustUpdRemoveArea.Name = "cmdCustUpdRemoveArea"
        Me.cmdCustUpdRemoveArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCustUpdRemoveArea.Size = New System.Drawing.Size(27, 29)
        Me.cmdCustUpdRemoveArea.TabIndex = 271
        Me.cmdCustUpdRemoveArea.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCustUpdRemoveArea.UseVisualStyleBackColor = False
        '
        'lblCustUpdName
        '
        Me.lblCustUpdName.AutoSize = True
        Me.lblCustUpdName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCustUpdName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustUpdName.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCustUpdName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCustUpdName.Location = New System.Drawing.Point(214, 38)
        Me.lblCustUpdName.Name = "lblCustUpdName"
        Me.lblCustUpdName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustUpdName.Size = New System.Drawing.Size(35, 14)
        Me.lblCustUpdName.TabIndex = 270
        Me.lblCustUpdName.Text = "Name"
        '
        'txtCustUpdName
        '
        Me.txtCustUpdName.AcceptsReturn = True
        Me.txtCustUpdName.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustUpdName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustUpdName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCustUpdName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustUpdName.Location = New System.Drawing.Point(216, 55)
        Me.txtCustUpdName.MaxLength = 0
        Me.txtCustUpdName.Name = "txtCustUpdName"
        Me.txtCustUpdName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustUpdName.Size = New System.Drawing.Size(137, 20)
        Me.txtCustUpdName.TabIndex = 269
        '
        'lblCustUpdArea
        '
        Me.lblCustUpdArea.AutoSize = True
        Me.lblCustUpdArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCustUpdArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustUpdArea.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCustUpdArea.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCustUpdArea.Location = New System.Drawing.Point(363, 38)
        Me.lblCustUpdArea.Name = "lblCustUpdArea"
        Me.lblCustUpdArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustUpdArea.Size = New System.Drawing.Size(35, 14)
        Me.lblCustUpdArea.TabIndex = 268
        Me.lblCustUpdArea.Text = "Area"
        '
        'txtCustUpdArea
        '
        Me.txtCustUpdArea.AcceptsReturn = True
        Me.txtCustUpdArea.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustUpdArea.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustUpdArea.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCustUpdArea.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustUpdArea.Location = New System.Drawing.Point(365, 55)
        Me.txtCustUpdArea.MaxLength = 0
        Me.txtCustUpdArea.Name = "txtCustUpdArea"
        Me.txtCustUpdArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustUpdArea.Size = New System.Drawing.Size(134, 20)
        Me.txtCustUpdArea.TabIndex = 267
        '
        'txtCustUpdDownUrl
        '
        Me.txtCustUpdDownUrl.AcceptsReturn = True
        Me.txtCustUpdDownUrl.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustUpdDownUrl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustUpdDownUrl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCustUpdDownUrl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustUpdDownUrl.Location = New System.Drawing.Point(217, 102)
        Me.txtCustUpdDownUrl.MaxLength = 0
        Me.txtCustUpdDownUrl.Name = "txtCustUpdDownUrl"
        Me.txtCustUpdDownUrl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustUpdDownUrl.Size = New System.Drawing.Size(282, 20)
        Me.txtCustUpdDownUrl.TabIndex = 266
        '
        'lblCustUpdTargets
        '
        Me.lblCustUpdTargets.AutoSize = True
        Me.lblCustUpdTargets.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCustUpdTargets.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustUpdTargets.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCustUpdTargets.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCustUpdTargets.Location = New System.Drawing.Point(214, 130)
        Me.lblCustUpdTargets.Name = "lblCustUpdTargets"
        Me.lblCustUpdTargets.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustUpdTargets.Size = New System.Drawing.Size(112, 14)
        Me.lblCustUpdTargets.TabIndex = 265
        Me.lblCustUpdTargets.Text = "Intranet target"
        '
        'lstCustUpdList
        '
        Me.lstCustUpdList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCustUpdList.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lstCustUpdList.FormattingEnabled = True
        Me.lstCustUpdList.ItemHeight = 15
        Me.lstCustUpdList.Location = New System.Drawing.Point(20, 47)
        Me.lstCustUpdList.Name = "lstCustUpdList"
        Me.lstCustUpdList.Size = New System.Drawing.Size(183, 182)
        Me.lstCustUpdList.TabIndex = 264
        '
        'lblCustUpdDescr
        '
        Me.lblCustUpdDescr.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCustUpdDescr.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustUpdDescr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCustUpdDescr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblCustUpdDescr.Location = New System.Drawing.Point(199, 276)
        Me.lblCustUpdDescr.Name = "lblCustUpdDescr"
        Me.lblCustUpdDescr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustUpdDescr.Size = New System.Drawing.Size(294, 27)
        Me.lblCustUpdDescr.TabIndex = 215
        Me.lblCustUpdDescr.Text = "Aplikaci a její web je možné aktualizovat tímto seznamem volitelných aktualizátorů" & _
    "."
        '
        'txtCustUpdTarget
        '
        Me.txtCustUpdTarget.AcceptsReturn = True
        Me.txtCustUpdTarget.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustUpdTarget.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustUpdTarget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCustUpdTarget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustUpdTarget.Location = New System.Drawing.Point(332, 128)
        Me.txtCustUpdTarget.MaxLength = 0
        Me.txtCustUpdTarget.Name = "txtCustUpdTarget"
        Me.txtCustUpdTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustUpdTarget.Size = New System.Drawing.Size(167, 20)
        Me.txtCustUpdTarget.TabIndex = 206
        '
        'lblCustUpdDownUrl
        '
        Me.lblCustUpdDownUrl.AutoSize = True
        Me.lblCustUpdDownUrl.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCustUpdDownUrl.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustUpdDownUrl.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCustUpdDownUrl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCustUpdDownUrl.Location = New System.Drawing.Point(214, 85)
        Me.lblCustUpdDownUrl.Name = "lblCustUpdDownUrl"
        Me.lblCustUpdDownUrl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustUpdDownUrl.Size = New System.Drawing.Size(112, 14)
        Me.lblCustUpdDownUrl.TabIndex = 212
        Me.lblCustUpdDownUrl.Text = "Download server"
        '
        'lblCustUpdHelp
        '
        Me.lblCustUpdHelp.AutoSize = True
        Me.lblCustUpdHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCustUpdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustUpdHelp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblCustUpdHelp.Location = New System.Drawing.Point(16, 24)
        Me.lblCustUpdHelp.Name = "lblCustUpdHelp"
        Me.lblCustUpdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustUpdHelp.Size = New System.Drawing.Size(112, 13)
        Me.lblCustUpdHelp.TabIndex = 203
        Me.lblCustUpdHelp.Text = "Volitelné aktualizátory:"
        '
        'frmAppSettsDetail
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightCyan
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(854, 456)
        Me.Controls.Add(Me.pctCustUpdater)
        Me.Controls.Add(Me.pctIntraConfig)
        Me.Controls.Add(Me.pctServerConfig)
        Me.Controls.Add(Me.pctFoldersOtherApps)
        Me.Controls.Add(Me.pctFoldersReplicator)
        Me.Controls.Add(Me.pctInitsAction)
        Me.Controls.Add(Me.pctInitsText)
        Me.Controls.Add(Me.pctFoldersServer)
        Me.Controls.Add(Me.pctInitsElement)
        Me.Controls.Add(Me.pctCustomer)
        Me.Controls.Add(Me.pctCompletStop)
        Me.Controls.Add(Me.pctInitsDocument)
        Me.Controls.Add(Me.pctInitsArea)
        Me.Controls.Add(Me.pctDatabase)
        Me.Controls.Add(Me.pctPagesForms)
        Me.Controls.Add(Me.pctPagesNumbers)
        Me.Controls.Add(Me.pctPagesOther)
        Me.Controls.Add(Me.pctCompletSyntax)
        Me.Controls.Add(Me.pnlLinks)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdSettViewer)
        Me.Controls.Add(Me.lblPartCaption)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAppSettsDetail"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Detail aplikačních nastavení"
        Me.pnlLinks.ResumeLayout(False)
        Me.pnlLinks.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pctCompletSyntax.ResumeLayout(False)
        Me.pctCompletSyntax.PerformLayout()
        Me.pctPagesOther.ResumeLayout(False)
        Me.pctPagesOther.PerformLayout()
        Me.pctPagesNumbers.ResumeLayout(False)
        Me.pctPagesNumbers.PerformLayout()
        Me.pctPagesForms.ResumeLayout(False)
        Me.pctPagesForms.PerformLayout()
        Me.pctDatabase.ResumeLayout(False)
        Me.pctDatabase.PerformLayout()
        Me.pctInitsArea.ResumeLayout(False)
        Me.pctInitsArea.PerformLayout()
        Me.pctInitsDocument.ResumeLayout(False)
        Me.pctInitsDocument.PerformLayout()
        Me.pctCompletStop.ResumeLayout(False)
        Me.pctCompletStop.PerformLayout()
        Me.pctCustomer.ResumeLayout(False)
        Me.pctCustomer.PerformLayout()
        Me.pctInitsElement.ResumeLayout(False)
        Me.pctInitsElement.PerformLayout()
        Me.pctFoldersServer.ResumeLayout(False)
        Me.pctFoldersServer.PerformLayout()
        Me.pctInitsText.ResumeLayout(False)
        Me.pctInitsText.PerformLayout()
        Me.pctInitsAction.ResumeLayout(False)
        Me.pctInitsAction.PerformLayout()
        Me.pctFoldersReplicator.ResumeLayout(False)
        Me.pctFoldersReplicator.PerformLayout()
        Me.pctFoldersOtherApps.ResumeLayout(False)
        Me.pctFoldersOtherApps.PerformLayout()
        Me.pctServerConfig.ResumeLayout(False)
        Me.pctServerConfig.PerformLayout()
        Me.pctIntraConfig.ResumeLayout(False)
        Me.pctIntraConfig.PerformLayout()
        Me.pctCustUpdater.ResumeLayout(False)
        Me.pctCustUpdater.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
