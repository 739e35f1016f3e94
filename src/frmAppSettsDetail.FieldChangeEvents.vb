' Writes each edit on the settings form straight into rpSettings.AppSettings as it happens, with
' one event handler per control and no separate save step here. Every handler first checks the
' shared mblnStopWriteChange flag and returns at once while it is True, so code that fills the
' controls can set the flag to keep those changes from being written back. Text boxes store their
' text as is or pass it through an rpU conversion helper, while check boxes store a Boolean and
' some also enable or disable a related control. A few boxes serve several settings and pick the
' target by a combo box's SelectedIndex. The instance-name box validates and rewrites its own text
' while holding the flag. Option Compare Text makes the = string comparisons in this file ignore
' case.
Option Compare Text

Partial Friend Class frmAppSettsDetail
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Stores the check box state as a Boolean. The custom updater list stays usable only while
	''' this setting is False, so checking the box disables the list.
	''' </summary>
	Private Sub chkCustUpdBetaV_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCustUpdBetaV.CheckedChanged
		
		' While the flag is True the handler stores nothing. The same guard opens every handler
		' below; without it, code that updates the controls would overwrite settings with whatever
		' it writes into them.
		If mblnStopWriteChange Then Exit Sub
		
		' IIf returns Object, which is converted to Boolean on assignment. Only Checked yields
		' True, so an Indeterminate state is stored as False.
		rpSettings.AppSettings.CustUpdatersBetaV = IIf(chkCustUpdBetaV.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
		lstCustUpdList.Enabled = Not rpSettings.AppSettings.CustUpdatersBetaV
		
	End Sub
	
	''' <summary>
	''' Sets the as-br-transf property of the updater chosen in lstCustUpdList to the strings true
	''' or false, not to a Boolean.
	''' </summary>
	Private Sub chkCustUpdAsTrBrArea_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCustUpdAsTrBrArea.CheckedChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		With rpSettings.AppSettings
			' SelectedIndex is -1 when no list entry is selected, and that value is passed on
			' unchanged.
			.CustUpdaterSetProperty(lstCustUpdList.SelectedIndex, "as-br-transf", IIf(chkCustUpdAsTrBrArea.Checked, "true", "false"))
		End With
		
	End Sub
	
	''' <summary>
	''' Uses the same Checked-to-Boolean pattern as above, with no dependent control to enable.
	''' </summary>
	Private Sub chkInvDcHdm_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkInvDcHdm.CheckedChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentHDM = IIf(chkInvDcHdm.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
		
	End Sub
	
	Private Sub chkInvDcGappy_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkInvDcGappy.CheckedChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentGappy = IIf(chkInvDcGappy.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
		
	End Sub
	
	Private Sub chkInvElNullable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInvElNullable.CheckedChanged

		If mblnStopWriteChange Then Exit Sub

		rpSettings.AppSettings.InitElemDatNullable = IIf(chkInvElNullable.CheckState = System.Windows.Forms.CheckState.Checked, True, False)

	End Sub
	
	''' <summary>
	''' Plain text settings are stored verbatim on each keystroke, including spaces and empty text.
	''' None of these handlers trims or validates the text.
	''' </summary>
	Private Sub txtCrpCurrencyString_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpCurrencyString.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesCurrencyString = txtCrpCurrencyString.Text
		
	End Sub
	
	''' <summary>
	''' Numeric boxes convert on every keystroke, so partial input is stored along the way: typing
	''' 120 stores 1, then 12, then 120. What is stored for empty or non-numeric text depends on
	''' rpU.ConvStrToInt.
	''' </summary>
	Private Sub txtCrpFirstLabelLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpFirstLabelLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesFirstLabelLength = rpU.ConvStrToInt(txtCrpFirstLabelLength.Text)
		
	End Sub
	
	Private Sub txtCrpMaxSelOptLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpMaxSelOptLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesMaxDropdownSize = rpU.ConvStrToInt(txtCrpMaxSelOptLength.Text)
		
	End Sub
	
	Private Sub txtCrpAutoTxaCharLen_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpAutoTxaCharLen.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesAutoTxaCharLen = rpU.ConvStrToInt(txtCrpAutoTxaCharLen.Text)
		
	End Sub
	
	Private Sub txtCrpChdYesLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpChdYesLabel.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesStandCheckDoubleYes = txtCrpChdYesLabel.Text
		
	End Sub
	
	Private Sub txtCrpChdNoLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpChdNoLabel.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesStandCheckDoubleNo = txtCrpChdNoLabel.Text
		
	End Sub
	
	Private Sub txtCrpInputCharLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpInputCharLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesInputChatLength = rpU.ConvStrToInt(txtCrpInputCharLength.Text)
		
	End Sub
	
	Private Sub txtCrpInputDigitLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpInputDigitLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesInputDigitLength = rpU.ConvStrToInt(txtCrpInputDigitLength.Text)
		
	End Sub
	
	Private Sub txtCrpLabelCharLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpLabelCharLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		' Uses a Single conversion, so this length is not limited to whole numbers as the Integer
		' settings around it are.
		rpSettings.AppSettings.PagesLabelCharLength = rpU.ConvStrToSng(txtCrpLabelCharLength.Text)
		
	End Sub
	
	Private Sub txtCrpMaxLabelRows_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpMaxLabelRows.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesMaxLabelRows = rpU.ConvStrToInt(txtCrpMaxLabelRows.Text)
		
	End Sub
	
	Private Sub txtCrpFormsWidth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpFormsWidth.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesFormsWidth = rpU.ConvStrToInt(txtCrpFormsWidth.Text)
		
	End Sub
	
	Private Sub txtCrpMaxVisibleRepeats_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpMaxVisibleRepeats.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesMaxVisibleRepeats = rpU.ConvStrToInt(txtCrpMaxVisibleRepeats.Text)
		
	End Sub
	
	Private Sub txtCrpNumberLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpNumberLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		rpSettings.AppSettings.PagesNumberLength = rpU.ConvStrToInt(txtCrpNumberLength.Text)
		
	End Sub
	
	Private Sub txtCrpNumberOfLevels_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpNumberOfLevels.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.AccNumberOfLevels = rpU.ConvStrToInt(txtCrpNumberOfLevels.Text)
		
	End Sub
	
	Private Sub txtCrpSenderAddrMapping_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpSenderAddrMapping.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
	End Sub
	
	Private Sub txtCrpOtherInitXItmShId_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpOtherInitXItmShId.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		' Parsed with the 64-bit helper ConvStrToLngLng, so the conversion accepts identifiers
		' beyond Integer range.
		rpSettings.AppSettings.PagesOtherInitXItmShId = rpU.ConvStrToLngLng(txtCrpOtherInitXItmShId.Text)
		
	End Sub
	
	Private Sub txtCrpStandCurrencyDecimLen_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpStandCurrencyDecimLen.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesStandCurrDecimLen = rpU.ConvStrToInt(txtCrpStandCurrencyDecimLen.Text)
		
	End Sub
	
	Private Sub txtCrpStandFieldLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpStandFieldLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesStandFieldLength = rpU.ConvStrToInt(txtCrpStandFieldLength.Text)
		
	End Sub
	
	Private Sub txtCrpStandImgSize_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpStandImgSize.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesStandImgSize = rpU.ConvStrToInt(txtCrpStandImgSize.Text)
		
	End Sub
	
	Private Sub txtCrpStandTextAreaHeight_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpStandTextAreaHeight.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesStandTextareaHeight = rpU.ConvStrToInt(txtCrpStandTextAreaHeight.Text)
		
	End Sub
	
	Private Sub txtCrpStandTextAreaLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpStandTextAreaLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesStandTextareaLength = rpU.ConvStrToInt(txtCrpStandTextAreaLength.Text)
		
	End Sub
	
	Private Sub txtCrpThousandSeparator_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCrpThousandSeparator.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.PagesThousandSeparator = txtCrpThousandSeparator.Text
		
	End Sub
	
	Private Sub txtCusAddress_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCusAddress.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicCustomerAddress = txtCusAddress.Text
		
	End Sub
	
	Private Sub txtCusWebURI_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCusWebURI.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicCustomerWebURI = txtCusWebURI.Text
		
	End Sub
	
	Private Sub txtCusDivision_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCusDivision.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicCustomerDivision = txtCusDivision.Text
		
	End Sub
	
	''' <summary>
	''' The customer name is written twice on each keystroke, so both copies change together.
	''' </summary>
	Private Sub txtCusName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCusName.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicCustomerName = txtCusName.Text
		' This second copy is the name attribute of the company child node under IntrCfgDataElem.
		rpU.SetChildNdAttr(rpSettings.AppSettings.IntrCfgDataElem, "company", "name", txtCusName.Text)
		
	End Sub
	
	''' <summary>
	''' Fires only when the selection changes, not while text is typed.
	''' </summary>
	Private Sub cmbCusInstance_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCusInstance.SelectedIndexChanged
		
		If mblnStopWriteChange Then Exit Sub

		' Stores the displayed text of the chosen item rather than its index.
		rpSettings.AppSettings.BasicCustomerInstanceType = cmbCusInstance.Text

	End Sub
	
	Private Sub txtCusDefaultLang_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCusDefaultLang.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicCustomerDefaultLang = txtCusDefaultLang.Text
		
	End Sub
	
	''' <summary>
	''' The DAD numbers go through the Long helper ConvStrToLng, with two exceptions. The maximum
	''' text length uses ConvStrToInt, and the database-name length uses rpU.ConvertToLng.
	''' </summary>
	Private Sub txtDadStartNumber_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDadStartNumber.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.CreatingDADStartNumber = rpU.ConvStrToLng(txtDadStartNumber.Text)
		
	End Sub
	
	Private Sub txtDadMaxCharLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDadMaxCharLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.CreatingDADMaxCharLength = rpU.ConvStrToLng(txtDadMaxCharLength.Text)
		
	End Sub
	
	Private Sub txtDadMaxVarcLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDadMaxVarcLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.CreatingDADMaxVarcLength = rpU.ConvStrToLng(txtDadMaxVarcLength.Text)
		
	End Sub
	
	Private Sub txtDadMaxDbNameLen_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDadMaxDbNameLen.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.CreatingDADMaxDbNameLen = rpU.ConvertToLng(txtDadMaxDbNameLen.Text)
		
	End Sub
	
	Private Sub txtDadMaxTextLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDadMaxTextLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.CreatingDADMaxTextLength = rpU.ConvStrToInt(txtDadMaxTextLength.Text)
		
	End Sub
	
	Private Sub txtDadInserBefTabName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDadInserBefTabName.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.CreatingDADInsBefTabName = txtDadInserBefTabName.Text
		
	End Sub
	
	Private Sub txtDadInserAftTabName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDadInserAftTabName.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.CreatingDADInsAftTabName = txtDadInserAftTabName.Text
		
	End Sub
	
	''' <summary>
	''' Server folder fields are stored as typed. Only the instance name below is checked before it
	''' is stored.
	''' </summary>
	Private Sub txtFldSrvName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldSrvName.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicServerFoldersSrvName = txtFldSrvName.Text
		
	End Sub
	
	''' <summary>
	''' Validates the instance name on every change and either stores it, rewrites the box, or
	''' restores the last stored value.
	''' </summary>
	Private Sub txtFldSrvInstanceName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldSrvInstanceName.TextChanged
		If mblnStopWriteChange Then Exit Sub
		
		' Raising the flag before rewriting the box stops the assignments below from re-entering
		' this handler or any other guarded handler. It must be cleared at the end, or no further
		' edit on the form would be stored.
		mblnStopWriteChange = True
		
		' Input made only of spaces is cleared to an empty box, and the stored name keeps its
		' previous value. For example, three spaces become an empty string and nothing is written.
		If Trim(txtFldSrvInstanceName.Text) = "" Then
			txtFldSrvInstanceName.Text = ""
		ElseIf Trim(LCase(txtFldSrvInstanceName.Text)) = "flexideo" Then 
			txtFldSrvInstanceName.Text = "flexideo_no_"
			' 12 is the length of the new text, so the caret lands at its end and typing continues
			' after the suffix.
			txtFldSrvInstanceName.SelectionStart = 12
			txtFldSrvInstanceName.SelectionLength = 1
		ElseIf rpU.IsItValidQName(txtFldSrvInstanceName.Text) Then 
			rpSettings.AppSettings.BasicServerFoldersSrvInstcName = txtFldSrvInstanceName.Text
		Else
			' Any other text is rejected by restoring the last stored name, so a keystroke the
			' check refuses simply disappears. For example, with srv1 stored, adding a character
			' the check rejects returns the box to srv1.
			txtFldSrvInstanceName.Text = rpSettings.AppSettings.BasicServerFoldersSrvInstcName
			' Moves the caret to the end of the restored text so the user can keep typing from
			' there.
			txtFldSrvInstanceName.SelectionStart = Len(txtFldSrvInstanceName.Text)
			txtFldSrvInstanceName.SelectionLength = 1
		End If
		
		' Reached on every path, including the cleared and rejected cases, so the flag never stays
		' raised after this handler returns normally.
		mblnStopWriteChange = False
		
	End Sub
	
	Private Sub txtFldSrvWebRoot_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldSrvWebRoot.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicServerFoldersWebRoot = txtFldSrvWebRoot.Text
		
	End Sub
	
	Private Sub txtFldSrvDatabase_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldSrvDatabase.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicServerFoldersDatabase = txtFldSrvDatabase.Text
		
	End Sub
	
	Private Sub txtFldSrvWebDir_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldSrvWebDir.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicServerFoldersWebDirVal = txtFldSrvWebDir.Text
		
	End Sub
	
	''' <summary>
	''' Checking the box enables the web directory text box, and unchecking disables it. Neither
	''' action touches the stored directory text value.
	''' </summary>
	Private Sub chkFldSrvWebDir_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFldSrvWebDir.CheckedChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicServerFoldersWebDirBln = IIf(chkFldSrvWebDir.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
		txtFldSrvWebDir.Enabled = rpSettings.AppSettings.BasicServerFoldersWebDirBln
		
	End Sub
	
	Private Sub txtFldSrvDadDir_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldSrvDadDir.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicServerFoldersDadDirVal = txtFldSrvDadDir.Text
		
	End Sub
	
	''' <summary>
	''' Pairs the check box and the DAD directory box in the same way as the web directory pair
	''' above.
	''' </summary>
	Private Sub chkFldSrvDadDir_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFldSrvDadDir.CheckedChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicServerFoldersDadDirBln = IIf(chkFldSrvDadDir.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
		txtFldSrvDadDir.Enabled = rpSettings.AppSettings.BasicServerFoldersDadDirBln
		
	End Sub
	
	Private Sub txtFldSrvPrg_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldSrvPrg.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicServerFoldersProgram = txtFldSrvPrg.Text
		
	End Sub
	
	Private Sub txtFldAppSyst_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldAppSyst.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicReplicFoldersAppSyst = txtFldAppSyst.Text
		
	End Sub
	
	Private Sub txtFldSystem_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldSystem.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicReplicFoldersSystem = txtFldSystem.Text
		
	End Sub
	
	Private Sub txtFldXdsDesignSubfolder_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldXdsDesignSubfolder.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicReplicFoldersXdsDsgDocSubfolder = txtFldXdsDesignSubfolder.Text
		
	End Sub
	
	Private Sub txtFldAppVersions_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFldAppVersions.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.BasicReplicFoldersVersions = txtFldAppVersions.Text
		
	End Sub
	
	Private Sub txtInvAcIcon_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvAcIcon.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitActionIcon = txtInvAcIcon.Text
		
	End Sub
	
	Private Sub txtInvAcConcept_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvAcConcept.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitActionConcept = txtInvAcConcept.Text
		
	End Sub
	
	Private Sub txtInvAcTrigger_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvAcTrigger.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitActionTrigger = txtInvAcTrigger.Text
		
	End Sub
	
	Private Sub txtInvArConcept_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvArConcept.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitAreaConcept = txtInvArConcept.Text
		
	End Sub
	
	Private Sub txtInvArIcon_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvArIcon.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitAreaIcon = txtInvArIcon.Text
		
	End Sub
	
	Private Sub txtInvArStyle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvArStyle.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitAreaStyle = txtInvArStyle.Text
		
	End Sub
	
	Private Sub txtInvArRepBhv_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvArRepBhv.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitAreaRepBeh = txtInvArRepBhv.Text
		
	End Sub
	
	Private Sub txtInvElRepBhv_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvElRepBhv.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitElemRepBeh = txtInvElRepBhv.Text
		
	End Sub
	
	Private Sub txtInvArStyleOfLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvArStyleOfLabel.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitAreaStyleOfLabel = txtInvArStyleOfLabel.Text
		
	End Sub
	
	Private Sub txtInvDcDadInfo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcDadInfo.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentDadInfo = txtInvDcDadInfo.Text
		
	End Sub
	
	Private Sub txtInvDcColor_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcColor.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentColor = txtInvDcColor.Text
		
	End Sub
	
	Private Sub txtInvDcConcept_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcConcept.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentConcept = txtInvDcConcept.Text
		
	End Sub
	
	Private Sub txtInvDcGroup_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcGroup.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentGroup = txtInvDcGroup.Text
		
	End Sub
	
	Private Sub txtInvDcIcon_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcIcon.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentIcon = txtInvDcIcon.Text
		
	End Sub
	
	Private Sub txtInvDcSecrecyLev_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcSecrecyLev.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentSecrecyLev = txtInvDcSecrecyLev.Text
		
	End Sub
	
	Private Sub txtInvDcSection_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcSection.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentSection = txtInvDcSection.Text
		
	End Sub
	
	Private Sub txtInvDcStyle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcStyle.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentStyle = txtInvDcStyle.Text
		
	End Sub
	
	Private Sub txtInvDcStyleOfLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcStyleOfLabel.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentStyleOfLabel = txtInvDcStyleOfLabel.Text
		
	End Sub
	
	Private Sub txtInvDcToolLevel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcToolLevel.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentToolLevel = txtInvDcToolLevel.Text
		
	End Sub
	
	
	Private Sub txtInvElConcept_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvElConcept.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitElemConcept = txtInvElConcept.Text
		
	End Sub
	
	Private Sub txtInvElDType_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvElDType.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitElemDType = txtInvElDType.Text
		
	End Sub
	
	Private Sub txtInvElFType_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvElFType.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitElemFType = txtInvElFType.Text
		
	End Sub
	
	''' <summary>
	''' One text box edits ten icon settings, and cmbInvElIcon.SelectedIndex picks the target: 0 for
	''' InitElemIconVarc through 9 for InitElemIconChar. An index of -1 or above 9 stores nothing.
	''' For example, with index 3 selected, typing writes InitElemIconDate.
	''' </summary>
	Private Sub txtInvElIcon_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvElIcon.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		With rpSettings.AppSettings
			Select Case cmbInvElIcon.SelectedIndex
				Case 0
					.InitElemIconVarc = txtInvElIcon.Text
				Case 1
					.InitElemIconTime = txtInvElIcon.Text
				Case 2
					.InitElemIconNum = txtInvElIcon.Text
				Case 3
					.InitElemIconDate = txtInvElIcon.Text
				Case 4
					.InitElemIconOpt = txtInvElIcon.Text
				Case 5
					.InitElemIconCurr = txtInvElIcon.Text
				Case 6
					.InitElemIconImg = txtInvElIcon.Text
				Case 7
					.InitElemIconDrd = txtInvElIcon.Text
				Case 8
					.InitElemIconText = txtInvElIcon.Text
				Case 9
					.InitElemIconChar = txtInvElIcon.Text
			End Select
		End With
		
	End Sub
	
	''' <summary>
	''' One text box edits several length settings, chosen by cmbInvElStandLen, in the order
	''' cmbInvElStandLen_SelectedIndexChanged shows them. Only indexes 0, 1, 3 and 4 store a value.
	''' Index 2 (the page number length) and any other index store nothing here.
	''' </summary>
	Private Sub txtInvElStandLen_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvElStandLen.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		' Any runtime error in the helpers or the assignment is ignored until On Error GoTo 0. The
		' failing statement is skipped, so the chosen setting keeps its previous value.
		On Error Resume Next
		With rpSettings.AppSettings
			Select Case cmbInvElStandLen.SelectedIndex
				Case 0
					' On each of the four storing branches, the text passes through
					' rpU.SelectOnlyDigits before ConvStrToInt.
					.InitElemStdVarcLen = rpU.ConvStrToInt(rpU.SelectOnlyDigits(txtInvElStandLen.Text))
				Case 1
					.InitElemStdNumbLen = rpU.ConvStrToInt(rpU.SelectOnlyDigits(txtInvElStandLen.Text))
				Case 3
					.InitElemStdTextLen = rpU.ConvStrToInt(rpU.SelectOnlyDigits(txtInvElStandLen.Text))
				Case 4
					.InitElemStdCharLen = rpU.ConvStrToInt(rpU.SelectOnlyDigits(txtInvElStandLen.Text))
			End Select
		End With
		On Error GoTo 0
		' The combo box's selection handler is called directly after every edit, even when nothing
		' was stored. It receives the combo box as sender and empty event arguments.
		cmbInvElStandLen_SelectedIndexChanged(cmbInvElStandLen, New System.EventArgs())
		
	End Sub
	
	Private Sub txtInvElStyle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvElStyle.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitElemStyle = txtInvElStyle.Text
		
	End Sub
	
	Private Sub txtInvElStyleOfLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvElStyleOfLabel.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitElemStyleOfLabel = txtInvElStyleOfLabel.Text
		
	End Sub
	
	Private Sub txtInvTxConcept_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvTxConcept.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitTextConcept = txtInvTxConcept.Text
		
	End Sub
	
	Private Sub txtInvTxIcon_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvTxIcon.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitTextIcon = txtInvTxIcon.Text
		
	End Sub
	
	Private Sub txtInvTxStyle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvTxStyle.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitTextStyle = txtInvTxStyle.Text
		
	End Sub
	
	Private Sub txtInvTxDesc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvTxDesc.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitTextDesc = txtInvTxDesc.Text
		
	End Sub
	
	Private Sub txtInvElDesc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvElDesc.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitElemDesc = txtInvElDesc.Text
		
	End Sub
	
	Private Sub txtInvArDesc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvArDesc.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitAreaDesc = txtInvArDesc.Text
		
	End Sub
	
	Private Sub txtInvDcDesc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvDcDesc.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitDocumentDesc = txtInvDcDesc.Text
		
	End Sub
	
	Private Sub txtInvAcDesc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInvAcDesc.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		rpSettings.AppSettings.InitActionDesc = txtInvAcDesc.Text
		
	End Sub
	
	Private Sub txtCmpNmsMaxLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCmpNmsMaxLength.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		' Naming limits go through the 64-bit helper. Values outside Short range are not stored,
		' since the Short setting would raise OverflowException for them.
		Dim lngMaxLength As Long = rpU.ConvStrToLngLng(txtCmpNmsMaxLength.Text)
		' Or evaluates both comparisons. With input 40000 the upper test is True, so the handler
		' exits and the old value stays. The assignment below narrows Long to Short implicitly.
		If lngMaxLength < Short.MinValue Or lngMaxLength > Short.MaxValue Then Exit Sub
		rpSettings.AppSettings.SyntaxNamesMaxLength = lngMaxLength
		
	End Sub
	
	Private Sub txtCmpNmsXsdRecsLevel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCmpNmsXsdRecsLevel.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		' Uses the same Short range guard for the recursion level. A negative entry such as -5
		' passes the check and is stored.
		Dim lngRecsLevel As Long = rpU.ConvStrToLngLng(txtCmpNmsXsdRecsLevel.Text)
		If lngRecsLevel < Short.MinValue Or lngRecsLevel > Short.MaxValue Then Exit Sub
		rpSettings.AppSettings.SyntaxNamesXsdRecsLevel = lngRecsLevel
		
	End Sub
	
	Private Sub txtCmpOthStartXdsId_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCmpOthStartXdsId.TextChanged
		
		If mblnStopWriteChange Then Exit Sub
		
		' CInt narrows the 64-bit result to Integer. Values outside Integer range are not stored,
		' since CInt would raise OverflowException for them.
		Dim lngStartXdsId = rpU.ConvStrToLngLng(txtCmpOthStartXdsId.Text)
		' For example, 3000000000 exceeds Integer.MaxValue (2147483647), so it is dropped, while
		' 42 is stored as 42.
		If lngStartXdsId >= Integer.MinValue AndAlso lngStartXdsId <= Integer.MaxValue Then
			rpSettings.AppSettings.SyntaxOtherStartXdsId = CInt(lngStartXdsId)
		End If
		
	End Sub
	
End Class
