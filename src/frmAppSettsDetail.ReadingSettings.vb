' Copies the stored application settings into the detail form's controls and rebuilds the lists
' that depend on them: customer updaters, their parameters, and the intranet and brimeria version
' combos. It also holds the handlers that add or re-import an application schema. While controls
' are filled in code, the form-level flag mblnStopWriteChange is set True. The list helpers save
' the flag's previous value and restore it, so when ReadAppSets calls them the flag stays True
' until ReadAppSets itself ends. Schema handlers first require a selected application, then ask
' for a schema type and dispatch to the matching Add routine.
Option Compare Text

Partial Friend Class frmAppSettsDetail
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Fills every settings tab from rpSettings.AppSettings in a single pass, in the order of the
	''' tabs (basic, inventory, DAD files, pages). Boolean settings become check states, and numeric
	''' settings are written to text boxes through CStr.
	''' </summary>
	Sub ReadAppSets()
		Dim appsett As sellaVan.CdatAppSets
		
		' Set before the first control is touched and kept True for the whole method, including
		' the helper calls inside the With block.
		mblnStopWriteChange = True
		
		appsett = rpSettings.AppSettings
		
		With appsett
			
			'1################################################ Basic ##############################################
			
			'1.1 Customer
			txtCusName.Text = .BasicCustomerName
			txtCusDivision.Text = .BasicCustomerDivision
			cmbCusInstance.Text = .BasicCustomerInstanceType
			' A multiline TextBox shows a line break only for CR+LF. Replacing bare LF turns a
			' stored "Street 1" LF "Town" into two visible lines.
			txtCusAddress.Text = Replace(.BasicCustomerAddress, vbLf, vbCrLf) 'Keep any EOL delimited in ini files as one line!
			txtCusDefaultLang.Text = .BasicCustomerDefaultLang
			txtCusWebURI.Text = .BasicCustomerWebURI
			RefreshCusOtherLangsList()
			
			'1.2 Folders
			txtFldAppSyst.Text = .BasicReplicFoldersAppSyst
			txtFldSystem.Text = .BasicReplicFoldersSystem
			txtFldAppVersions.Text = .BasicReplicFoldersVersions
			
			'programmers specialities
			chkFldUseDocsForXdsDesing.Checked = .BasicReplicFoldersUseDocFolderForXdsDsg
			' The subfolder label and text box are usable only while the stored flag is True,
			' matching the check box state.
			lblFldXdsDesignSubfolder.Enabled = .BasicReplicFoldersUseDocFolderForXdsDsg
			txtFldXdsDesignSubfolder.Enabled = .BasicReplicFoldersUseDocFolderForXdsDsg
			txtFldXdsDesignSubfolder.Text = .BasicReplicFoldersXdsDsgDocSubfolder
			
			' Application oriented ones
			chkFldSrvOnLine.CheckState = IIf(.BasicServerFoldersIsOnLine, CheckState.Checked, CheckState.Unchecked)
			chkFldSrvCombinAuth.CheckState = IIf(.BasicServerFoldersSrvCombAuth, CheckState.Checked, CheckState.Unchecked)
			chkFldAskForCloseVer.CheckState = IIf(.BasicAskBeforeCloseVer, CheckState.Checked, CheckState.Unchecked)
			
			'1.3 Doku connection
			chkFldActuBetaV.CheckState = IIf(.BasicActuBetaV, CheckState.Checked, CheckState.Unchecked)
			chkFldActuOff.CheckState = IIf(.BasicActuOff, CheckState.Checked, CheckState.Unchecked)
			
			'server folders
			txtFldSrvWebRoot.Text = .BasicServerFoldersWebRoot
			txtFldSrvDatabase.Text = .BasicServerFoldersDatabase
			txtFldSrvInstanceName.Text = .BasicServerFoldersSrvInstcName
			txtFldSrvName.Text = .BasicServerFoldersSrvName
			txtFldSrvPrg.Text = .BasicServerFoldersProgram
			chkFldSrvWebDir.CheckState = IIf(.BasicServerFoldersWebDirBln, CheckState.Checked, CheckState.Unchecked)
			txtFldSrvWebDir.Text = .BasicServerFoldersWebDirVal
			' Each web and DAD folder text box is enabled only when its paired Boolean setting is
			' True.
			txtFldSrvWebDir.Enabled = .BasicServerFoldersWebDirBln
			chkFldSrvDadDir.CheckState = IIf(.BasicServerFoldersDadDirBln, CheckState.Checked, CheckState.Unchecked)
			txtFldSrvDadDir.Text = .BasicServerFoldersDadDirVal
			txtFldSrvDadDir.Enabled = .BasicServerFoldersDadDirBln
			
			SetTechnoVersionsList()
			
			'Automatic update stuff
			chkCustUpdOff.CheckState = IIf(.CustUpdatersOff, CheckState.Checked, CheckState.Unchecked)
			chkCustUpdBetaV.CheckState = IIf(.CustUpdatersBetaV, CheckState.Checked, CheckState.Unchecked)
			
			RefreshCustUpdList()
			
			'2################################################ Inventory ##########################################
			
			'2.1 Initial values in new items
			txtInvTxDesc.Text = .InitTextDesc
			txtInvTxIcon.Text = .InitTextIcon
			txtInvTxStyle.Text = .InitTextStyle
			txtInvTxConcept.Text = .InitTextConcept
			
			txtInvElDesc.Text = .InitElemDesc
			txtInvElConcept.Text = .InitElemConcept
			txtInvElDType.Text = .InitElemDType
			txtInvElFType.Text = .InitElemFType
			
			' The icon and standard-length combos always start at their first entry, whatever the
			' stored values are. Only the text boxes next to them carry the stored data.
			cmbInvElIcon.SelectedIndex = 0
			
			txtInvElIcon.Text = .InitElemIconVarc
			cmbInvElStandLen.SelectedIndex = 0
			
			txtInvElStandLen.Text = CStr(.InitElemStdVarcLen)
			lblInitElStndHelp.Visible = False
			
			txtInvElRepBhv.Text = .InitElemRepBeh
			
			chkInvElNullable.CheckState = IIf(.InitElemDatNullable, CheckState.Checked, CheckState.Unchecked)
			
			txtInvElStyle.Text = .InitElemStyle
			txtInvElStyleOfLabel.Text = .InitElemStyleOfLabel
			
			txtInvArDesc.Text = .InitAreaDesc
			txtInvArIcon.Text = .InitAreaIcon
			txtInvArRepBhv.Text = .InitAreaRepBeh
			
			txtInvArStyle.Text = .InitAreaStyle
			txtInvArStyleOfLabel.Text = .InitAreaStyleOfLabel
			txtInvArConcept.Text = .InitAreaConcept
			
			txtInvDcDadInfo.Text = .InitDocumentDadInfo
			txtInvDcColor.Text = .InitDocumentColor
			txtInvDcConcept.Text = .InitDocumentConcept
			txtInvDcDesc.Text = .InitDocumentDesc
			
			chkInvDcHdm.CheckState = IIf(.InitDocumentHDM, CheckState.Checked, CheckState.Unchecked)
			chkInvDcGappy.CheckState = IIf(.InitDocumentGappy, CheckState.Checked, CheckState.Unchecked)
			
			txtInvDcIcon.Text = .InitDocumentIcon
			txtInvDcGroup.Text = .InitDocumentGroup
			txtInvDcStyle.Text = .InitDocumentStyle
			txtInvDcStyleOfLabel.Text = .InitDocumentStyleOfLabel
			txtInvDcSecrecyLev.Text = .InitDocumentSecrecyLev
			txtInvDcSection.Text = .InitDocumentSection
			txtInvDcToolLevel.Text = .InitDocumentToolLevel
			
			txtInvAcDesc.Text = .InitActionDesc
			txtInvAcConcept.Text = .InitActionConcept
			txtInvAcIcon.Text = .InitActionIcon
			txtInvAcTrigger.Text = .InitActionTrigger
			
			'2.2 Checking options
			chkCmpStpEmptyBasedOn.CheckState = IIf(.StopOnEmptyBasedon, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpOnIdOverwriting.CheckState = IIf(.StopOnIdOverwriting, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpDuplicateShort.CheckState = IIf(.StopOnDuplicateShort, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpDuplicateSecCode.CheckState = IIf(.StopOnDuplicateSecCode, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpUnvalidOrder.CheckState = IIf(.StopOnUnvalidOrder, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpUnvalidAttSelect.CheckState = IIf(.StopOnUnvalidAttSelect, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpSpecialService.CheckState = IIf(.StopOnSpecialService, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpNonTextOperator.CheckState = IIf(.StopOnNonTextOperator, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpRepBehOnNoneRep.CheckState = IIf(.StopOnRepBehOnNoneRep, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpInheritMissing.CheckState = IIf(.StopOnInheritMissing, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpNonSandwichSrc.CheckState = IIf(.StopNonSandwichSrc, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpDtwChange.CheckState = IIf(.StopDtwChange, CheckState.Checked, CheckState.Unchecked)
			chkCmpStpErrorCumulation.CheckState = IIf(.StopOnErrCumulation, CheckState.Checked, CheckState.Unchecked)
			
			'2.3 Syntactic filtering
			chkCmpNmsCapitalLetters.CheckState = IIf(.SyntaxNamesCapitalLetters, CheckState.Checked, CheckState.Unchecked)
			chkCmpNmsUnderscoreValid.CheckState = IIf(.SyntaxNamesUnderscoreValid, CheckState.Checked, CheckState.Unchecked)
			txtCmpNmsMinLength.Text = CStr(.SyntaxNamesMinLength)
			txtCmpNmsMaxLength.Text = CStr(.SyntaxNamesMaxLength)
			txtCmpNmsXsdRecsLevel.Text = CStr(.SyntaxNamesXsdRecsLevel)
			
			'2.4 Other settings
			txtCmpOthStartXdsId.Text = .SyntaxOtherStartXdsId
			chkCmpOthIconsBySource.CheckState = IIf(.SyntaxOtherIconsBySource, CheckState.Checked, CheckState.Unchecked)
			' Checked is Boolean, so the CheckState returned by IIf is converted: Checked (1)
			' becomes True and Unchecked (0) becomes False.
			chkCmpOthDynamicIcons.Checked = IIf(.SyntaxOtherDynamicIcons, CheckState.Checked, CheckState.Unchecked)
			
			RefreshApplications(True, "", False)
			
			'3################################################ Creating DAD Files ################################
			txtDadStartNumber.Text = CStr(.CreatingDADStartNumber)
			txtDadMaxCharLength.Text = CStr(.CreatingDADMaxCharLength)
			txtDadMaxVarcLength.Text = CStr(.CreatingDADMaxVarcLength)
			txtDadMaxTextLength.Text = CStr(.CreatingDADMaxTextLength)
			txtDadInserBefTabName.Text = .CreatingDADInsBefTabName
			txtDadInserAftTabName.Text = .CreatingDADInsAftTabName
			txtDadMaxDbNameLen.Text = CStr(.CreatingDADMaxDbNameLen)
			' The stored server type is one-based and the combo index is zero-based. A stored 1
			' selects the first item and a stored 2 the second. A stored 0 gives -1, which clears
			' the selection.
			cmbFxnSrvType.SelectedIndex = .CreatingDADFxnSrvType - 1

			'4################################################ General Pages #####################################
			txtCrpNumberOfLevels.Text = CStr(.AccNumberOfLevels)
			txtCrpOtherInitXItmShId.Text = CStr(.PagesOtherInitXItmShId)
			txtCrpCurrencyString.Text = .PagesCurrencyString
			txtCrpFirstLabelLength.Text = CStr(.PagesFirstLabelLength)
			txtCrpInputCharLength.Text = CStr(.PagesInputChatLength)
			txtCrpInputDigitLength.Text = CStr(.PagesInputDigitLength)
			txtCrpLabelCharLength.Text = CStr(.PagesLabelCharLength)
			txtCrpMaxLabelRows.Text = CStr(.PagesMaxLabelRows)
			txtCrpFormsWidth.Text = CStr(.PagesFormsWidth)
			txtCrpMaxVisibleRepeats.Text = CStr(.PagesMaxVisibleRepeats)
			txtCrpNumberLength.Text = CStr(.PagesNumberLength)
			txtCrpStandCurrencyDecimLen.Text = CStr(.PagesStandCurrDecimLen)
			txtCrpStandFieldLength.Text = CStr(.PagesStandFieldLength)
			txtCrpStandImgSize.Text = CStr(.PagesStandImgSize)
			txtCrpStandTextAreaHeight.Text = CStr(.PagesStandTextareaHeight)
			txtCrpStandTextAreaLength.Text = CStr(.PagesStandTextareaLength)
			txtCrpThousandSeparator.Text = .PagesThousandSeparator
			txtCrpMaxSelOptLength.Text = CStr(.PagesMaxDropdownSize)
			txtCrpAutoTxaCharLen.Text = CStr(.PagesAutoTxaCharLen)
			txtCrpChdYesLabel.Text = .PagesStandCheckDoubleYes
			txtCrpChdNoLabel.Text = .PagesStandCheckDoubleNo
			
		End With
		
		' Reset to False outright rather than to a saved value, so any earlier suppression ends
		' here.
		mblnStopWriteChange = False
		
	End Sub
	
	''' <summary>
	''' Fills the intranet and brimeria version combos, each preselecting its stored version.
	''' </summary>
	Private Sub SetTechnoVersionsList()
		Dim datAppSets As CdatAppSets
		
		datAppSets = rpSettings.AppSettings
		With datAppSets
			' The combos are enabled and refilled only while automatic updating is not switched
			' off. Otherwise they are disabled and keep whatever items they already had.
			If .BasicActuOff = False Then
				
				cmbFldSrvBrimeriaVer.Enabled = True
				cmbFldSrvIntraVer.Enabled = True
				
				InsertVersList("intranet", cmbFldSrvIntraVer, .BasicVersionOfIntranet)
				InsertVersList("brimeria", cmbFldSrvBrimeriaVer, .BasicVersionOfBrimeria)
				
			Else
				
				cmbFldSrvBrimeriaVer.Enabled = False
				cmbFldSrvIntraVer.Enabled = False
				
			End If
		End With
		' Only clears this local reference to the settings object.
		datAppSets = Nothing
	End Sub
	
	''' <summary>
	''' Rebuilds the updater list box from the name attribute of each updater node. When
	''' blnKeepOrigIndex is True, the earlier selection is restored if that position still exists.
	''' </summary>
	Private Sub RefreshCustUpdList(Optional ByVal blnKeepOrigIndex As Boolean = False)
		Dim xnlUpdList As MSXML2.IXMLDOMNodeList
		Dim xelUpdater As MSXML2.IXMLDOMElement
		Dim lngSelectedIndex As Long
		Dim blnOrigPrevent As Boolean
		
		' The caller's flag and the current selection are captured before the list is cleared,
		' because Clear resets SelectedIndex to -1.
		blnOrigPrevent = mblnStopWriteChange
		lngSelectedIndex = lstCustUpdList.SelectedIndex
		
		xnlUpdList = rpSettings.AppSettings.CustUpdaterGetNodeList
		
		' Returns before the flag is changed, so a missing node list leaves both the list box and
		' the flag untouched.
		If xnlUpdList Is Nothing Then Exit Sub
		
		mblnStopWriteChange = True
		
		lstCustUpdList.Items.Clear()
		For	Each xelUpdater In xnlUpdList
			
			lstCustUpdList.Items.Add(rpU.GetAttribute(xelUpdater, "name"))
			
			
		Next 
		
		' VB's And does not short-circuit, but each operand is safe to evaluate. Example: a
		' previous index of 3 with 3 new items is not restored, because 3 > 3 is False.
		If blnKeepOrigIndex And lngSelectedIndex >= 0 And lstCustUpdList.Items.Count > lngSelectedIndex Then lstCustUpdList.SelectedIndex = lngSelectedIndex
		
		mblnStopWriteChange = blnOrigPrevent
		
	End Sub
	
	''' <summary>
	''' Lists the parameters of the updater currently selected in lstCustUpdList, one combo item per
	''' parameter, shown as "temp / name".
	''' </summary>
	Private Sub RefreshCustUpdParamList(Optional ByVal blnKeepOrigIndex As Boolean = False)
		Dim xnlUpdList As MSXML2.IXMLDOMNodeList
		Dim xelUpdater As MSXML2.IXMLDOMElement
		Dim lngSelectedIndex As Long
		Dim blnOrigPrevent As Boolean
		
		blnOrigPrevent = mblnStopWriteChange
		lngSelectedIndex = cmbCustUpdParams.SelectedIndex
		
		' Passes the list box's SelectedIndex as it stands, which is -1 when no updater is
		' selected.
		xnlUpdList = rpSettings.AppSettings.CustUpdaterGetParamList(lstCustUpdList.SelectedIndex)
		
		mblnStopWriteChange = True
		
		cmbCustUpdParams.Items.Clear()
		' The value box is emptied together with the items, so it never shows a value from the
		' previous updater.
		txtCustUpdParamValue.Text = ""
		
		' An early exit must restore the caller's flag here, because it was already set True
		' above. The combo stays empty.
		If xnlUpdList Is Nothing Then
			mblnStopWriteChange = blnOrigPrevent
			Exit Sub
		End If
		
		For	Each xelUpdater In xnlUpdList
			
			cmbCustUpdParams.Items.Add(rpU.GetAttribute(xelUpdater, "temp") & " / " & rpU.GetAttribute(xelUpdater, "name"))
			
		Next 
		
		' The flag is False while the selection is set below, then the caller's value is put back
		' afterwards.
		mblnStopWriteChange = False
		
		If blnKeepOrigIndex And lngSelectedIndex >= 0 And cmbCustUpdParams.Items.Count > lngSelectedIndex Then cmbCustUpdParams.SelectedIndex = lngSelectedIndex
		' Without blnKeepOrigIndex the first parameter is always selected when any exist. For
		' example, with 2 parameters the index becomes 0.
		If blnKeepOrigIndex = False And cmbCustUpdParams.Items.Count > 0 Then cmbCustUpdParams.SelectedIndex = 0
		
		mblnStopWriteChange = blnOrigPrevent
		
		
	End Sub
	
	''' <summary>
	''' Fills a combo with "version (date)" entries for one area and appends the area's default
	''' version. An entry is selected when its number equals lngSelectedVersion. Because a later
	''' match overrides an earlier one, the default entry wins when both match.
	''' </summary>
	Private Sub InsertVersList(ByVal strForArea As String, ByRef objIntoCombo As System.Windows.Forms.ComboBox, Optional ByVal lngSelectedVersion As Long = 0, Optional ByVal lngUpToVersion As Long = 0)
		
		Dim nodVersionList As MSXML2.IXMLDOMNodeList
		Dim elmVersionNode As MSXML2.IXMLDOMElement
		
		Dim blnSetPreventEvents As Boolean
		
		' The list is fetched before the argument check, so an empty area name still reaches
		' GetVersionListByArea.
		nodVersionList = rpUpdater.GetVersionListByArea(strForArea, lngUpToVersion)
		
		blnSetPreventEvents = mblnStopWriteChange
		' When the area is empty or no list comes back, the combo keeps its old items and the flag
		' is not touched.
		If strForArea = "" Or nodVersionList Is Nothing Then Exit Sub
		
		mblnStopWriteChange = True
		
		objIntoCombo.Items.Clear()
		For	Each elmVersionNode In nodVersionList
			' The date is taken from the grandparent node's published attribute, cut before "T".
			' For example, "YYYY-MM-DDThh:mm" becomes "YYYY-MM-DD".
			objIntoCombo.Items.Add(elmVersionNode.getAttribute("version") & " (" & rpU.SubstrBefore(rpU.GetAttribute(CType(elmVersionNode.parentNode.parentNode, MSXML2.IXMLDOMElement), "published"), "T") & ")")
			If rpU.ConvAttrToLngLng(elmVersionNode, "version") = lngSelectedVersion Then objIntoCombo.SelectedIndex = objIntoCombo.Items.Count - 1
		Next 
		
		objIntoCombo.Items.Add(rpUpdater.GetAreaDefaultVersionNo(strForArea) & " (default)")
		' The default version number is fetched a second time for this comparison.
		If rpUpdater.GetAreaDefaultVersionNo(strForArea) = lngSelectedVersion Then objIntoCombo.SelectedIndex = objIntoCombo.Items.Count - 1
		
		mblnStopWriteChange = blnSetPreventEvents
		
	End Sub
	
	
	
	''' <summary>
	''' Requires an application. ChooseValue takes "key:label" pairs separated by "|", and its
	''' result is compared by key. Option Compare Text makes "json" equal "JSON". Any other result,
	''' including an empty one, does nothing. Empty arguments ask the Add routines for a new schema.
	''' </summary>
	Private Sub cmdFldAppSchemasAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFldAppSchemasAdd.Click
		Dim strSchemaType As String
		
		If ApplicationName = "" Then
			MsgBox(rpLang("frmAppSettsDetail", 1, 1, 1, False, "", False), , rpData.Caption) 'no application selected
			Exit Sub
		End If
		
		strSchemaType = frmMain.ChooseValue("JSON:JSON - sample data|XSD:XSD - XML Schema|FXS:FXS - alvaro structure.xml", "")
		If strSchemaType = "JSON" Then
			AddJsonSchema("", "")
		ElseIf strSchemaType = "XSD" Then 
			AddXSD("", "")
		ElseIf strSchemaType = "FXS" Then 
			AddStructureSchema("", "")
		End If
		
		
	End Sub
	
	''' <summary>
	''' Re-imports the selected schema file. It looks up the schema's type name by file and passes
	''' both, so AddXSD reuses the existing file name instead of deriving one.
	''' </summary>
	Private Sub cmdFldAppSchemasRefr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFldAppSchemasRefr.Click
		Dim strSchemaType As String
		Dim strSchemaNaby As String
		
		If ApplicationName = "" Then
			MsgBox(rpLang("frmAppSettsDetail", 1, 1, 1, False, "", False), , rpData.Caption) 'no application selected
			Exit Sub
		End If
		
		If ApplicSchemaFile = "" Then
			MsgBox(rpLang("frmAppSettsDetail", 1, 3, 2, False, "", False), , rpData.Caption) 'no schema selected
			Exit Sub
		End If
		
		strSchemaNaby = rpSettings.AppSettings.GetAppSchemaNabyByFile(ApplicationName, ApplicSchemaFile)
		
		With frmMain
			' Only the key before each colon is compared, so the labels here can differ from those
			' in the Add handler without changing the dispatch.
			strSchemaType = .ChooseValue("JSON:JSON - vzorek dat|XSD:XSD - XML Schema|FXS:FXS - alvaro structure.xml", "")
			If strSchemaType = "JSON" Then
				AddJsonSchema(strSchemaNaby, ApplicSchemaFile)
			ElseIf strSchemaType = "XSD" Then 
				AddXSD(strSchemaNaby, ApplicSchemaFile)
			ElseIf strSchemaType = "FXS" Then 
				AddStructureSchema(strSchemaNaby, ApplicSchemaFile)
			End If
		End With
		
	End Sub
	
	''' <summary>
	''' Asks for an .xsd file, starting in the application folder, and loads it into a CdatXML DOM.
	''' It then registers the schema under strFileName, deriving that name when none is given, and
	''' refreshes the schema list.
	''' </summary>
	Private Sub AddXSD(Optional ByVal strTypeName As String = "", Optional ByVal strFileName As String = "")
		
		Dim datXsd As New CdatXML
		Dim strSource As String
		
		If ApplicationName = "" Then
			MsgBox(rpLang("frmAppSettsDetail", 1, 1, 1, False, "", False), , rpData.Caption) 'no application selected
			Exit Sub
		End If
		
		With frmMain
			strSource = .ChooseFile(rpLang("frmAppSettsDetail", 1, 3, 1, False, "", False), ApplicationFolder, "", "XML schema|*.xsd", False)
		End With
		
		' An empty path from the file dialog means nothing was chosen.
		If strSource = "" Then Exit Sub
		
		' On a load failure the loader's error description is shown and nothing is stored.
		If datXsd.LoadDom(strSource) = False Then
			MsgBox(datXsd.RpError.Description, , rpData.Caption)
			Exit Sub
		End If
		
		If strFileName = "" Then
			' A derived name is needed only for a new schema. An empty result aborts before
			' SetAppSchema, so no settings change.
			strFileName = SolveXsdFileName(datXsd, False, "")
			If strFileName = "" Then Exit Sub
		End If
		
		rpSettings.AppSettings.SetAppSchema(ApplicationName, strFileName, False, False, False, "", strTypeName)
		' Redraws the schema list, passing the file name that was just stored.
		RefreshAppSchemas(strFileName, False)
		
	End Sub
	
End Class
