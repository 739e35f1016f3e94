#Region "Imports"

Imports System.IO
Imports System.Xml

#End Region

Partial Friend Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form

#Region "Form events"

    ''' <summary>
    ''' Handles the form's Load event. It writes every caption, tooltip and drop-down entry through
    ''' rpLang, then reads the stored settings while mblnStopWriteChange is True. After that it
    ''' clears the flag, shows the customer picture and sets the section caption. The lists are
    ''' filled before the settings are read, and the flag is cleared only once reading has ended.
    ''' </summary>
    Private Sub frmAppSettsDetail_Load _
    (ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
    Handles MyBase.Load

        ' Block event firing during form load:
        ' ====================================
        mblnStopWriteChange = True


        ' Set captions to button in the button zone:
        ' ==========================================
        cmdSettViewer.Text = rpLang("frmAppSettsDetail", 51, 1, 1, False, "", False)
        ' Texts here come from group 52 as well as group 51. Where one entry serves a control as
        ' both caption and tooltip, sub-index 1 is the caption and sub-index 2 is the tooltip, as
        ' with the two language buttons.
        cmdCusAddOtherLang.Text = rpLang("frmAppSettsDetail", 52, 3, 1, False, "", False)
        ' Every rpLang call in this handler passes the form name first and the same three trailing
        ' arguments (False, "", False), so only group, entry and sub-index differ between them.
        ' Entry 4 of group 52 follows entry 3 of the add button. Entries 1 and 2 of that group
        ' label and describe the default-language box and the other-languages list in the Customer
        ' block, so group 52 holds the language texts plus entry 8 for lblCmpNmsXsdRecsLevel.
        cmdCusRemoveOtherLang.Text = rpLang("frmAppSettsDetail", 52, 4, 1, False, "", False)
        ' Entry 127 is also the caption of lblCrpSenderAddrMapping further down, so editing that
        ' text changes both controls.
        cmdActionAreas.Text = rpLang("frmAppSettsDetail", 51, 127, 1, False, "", False)

        ' ToolTip1 keeps one text per control, so these tooltip calls can run before or after the
        ' caption assignments without effect. Only two calls on the same control compete, and then
        ' the later one wins.
        ToolTip1.SetToolTip(cmdCusAddOtherLang, rpLang("frmAppSettsDetail", 52, 3, 2, False, "", False))
        ToolTip1.SetToolTip(cmdCusRemoveOtherLang, rpLang("frmAppSettsDetail", 52, 4, 2, False, "", False))
        ' cmdSettViewer does not follow the pattern of the language buttons. Its tooltip comes
        ' from a separate entry, 2, with sub-index 1, and not from sub-index 2 of its caption
        ' entry 1.
        ToolTip1.SetToolTip(cmdSettViewer, rpLang("frmAppSettsDetail", 51, 2, 1, False, "", False))


        ' Translate the control tip texts:
        ' ================================

        ' Company
        ToolTip1.SetToolTip(txtCmpOthStartXdsId, rpLang("frmAppSettsDetail", 51, 3, 1, False, "", False))

        ' General XML file processing
        ToolTip1.SetToolTip(txtCmpNmsXsdRecsLevel, rpLang("frmAppSettsDetail", 52, 8, 2, False, "", False))

        ' Create Replicator process
        ToolTip1.SetToolTip(txtCrpNumberOfLevels, rpLang("frmAppSettsDetail", 51, 4, 1, False, "", False))
        ' The replicator tooltips use entries 4 to 23 in the order the boxes are listed. Their
        ' label captions, set further down, come from entries 123 to 150 with gaps, so no fixed
        ' offset links the two. txtCrpNumberOfLevels pairs tooltip 4 with caption 123, while
        ' txtCrpNumberLength pairs tooltip 10 with caption 133. Retranslating one field means
        ' finding both numbers.
        ToolTip1.SetToolTip(txtCrpOtherInitXItmShId, rpLang("frmAppSettsDetail", 51, 5, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpSenderAddrMapping, rpLang("frmAppSettsDetail", 51, 6, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpThousandSeparator, rpLang("frmAppSettsDetail", 51, 7, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpCurrencyString, rpLang("frmAppSettsDetail", 51, 8, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpStandCurrencyDecimLen, rpLang("frmAppSettsDetail", 51, 9, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpNumberLength, rpLang("frmAppSettsDetail", 51, 10, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpMaxVisibleRepeats, rpLang("frmAppSettsDetail", 51, 11, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpInputDigitLength, rpLang("frmAppSettsDetail", 51, 12, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpStandFieldLength, rpLang("frmAppSettsDetail", 51, 13, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpStandImgSize, rpLang("frmAppSettsDetail", 51, 14, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpLabelCharLength, rpLang("frmAppSettsDetail", 51, 15, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpStandTextAreaLength, rpLang("frmAppSettsDetail", 51, 16, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpStandTextAreaHeight, rpLang("frmAppSettsDetail", 51, 17, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpMaxLabelRows, rpLang("frmAppSettsDetail", 51, 18, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpFirstLabelLength, rpLang("frmAppSettsDetail", 51, 19, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpMaxSelOptLength, rpLang("frmAppSettsDetail", 51, 20, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpFormsWidth, rpLang("frmAppSettsDetail", 51, 21, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpAutoTxaCharLen, rpLang("frmAppSettsDetail", 51, 22, 1, False, "", False))
        ToolTip1.SetToolTip(txtCrpInputCharLength, rpLang("frmAppSettsDetail", 51, 23, 1, False, "", False))

        ' Create Database process
        ToolTip1.SetToolTip(txtDadMaxDbNameLen, rpLang("frmAppSettsDetail", 51, 24, 1, False, "", False))
        ' The database tooltips continue the numbering at 24 to 30. Their captions sit at 154 to
        ' 160, so txtDadStartNumber pairs tooltip 25 with caption 154, txtDadMaxCharLength pairs
        ' 26 with 155, and txtDadInserBefTabName pairs 29 with 160.
        ToolTip1.SetToolTip(txtDadStartNumber, rpLang("frmAppSettsDetail", 51, 25, 1, False, "", False))
        ToolTip1.SetToolTip(txtDadMaxCharLength, rpLang("frmAppSettsDetail", 51, 26, 1, False, "", False))
        ToolTip1.SetToolTip(txtDadMaxVarcLength, rpLang("frmAppSettsDetail", 51, 27, 1, False, "", False))
        ToolTip1.SetToolTip(txtDadMaxTextLength, rpLang("frmAppSettsDetail", 51, 28, 1, False, "", False))
        ToolTip1.SetToolTip(txtDadInserBefTabName, rpLang("frmAppSettsDetail", 51, 29, 1, False, "", False))
        ToolTip1.SetToolTip(txtDadInserAftTabName, rpLang("frmAppSettsDetail", 51, 30, 1, False, "", False))

        ' Importer rules
        Label5.Text = rpLang("frmAppSettsDetail", 51, 31, 1, False, "", False)
        ' Label5 gets a tooltip as well as its text, so the hint also appears when hovering over
        ' the label itself.
        ToolTip1.SetToolTip(Label5, rpLang("frmAppSettsDetail", 51, 32, 1, False, "", False))
        ' Check boxes in the importer and setup blocks take their caption from one entry and their
        ' tooltip from the next. This box uses caption 33 and tooltip 34, and chkInvDcGappy uses
        ' 36 and 37.
        chkCmpOthIconsBySource.Text = rpLang("frmAppSettsDetail", 51, 33, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpOthIconsBySource, rpLang("frmAppSettsDetail", 51, 34, 1, False, "", False))
        ' Tooltip 35 belongs to txtInvArRepBhv. Its label, lblInvArRepBhv, is set much later from
        ' entry 162.
        ToolTip1.SetToolTip(txtInvArRepBhv, rpLang("frmAppSettsDetail", 51, 35, 1, False, "", False))

        ' New import
        chkInvDcGappy.Text = rpLang("frmAppSettsDetail", 51, 36, 1, False, "", False)
        ToolTip1.SetToolTip(chkInvDcGappy, rpLang("frmAppSettsDetail", 51, 37, 1, False, "", False))

        ' Import Setup
        chkCmpStpRepBehOnNoneRep.Text = rpLang("frmAppSettsDetail", 51, 38, 1, False, "", False)
        ' The setup boxes run in caption/tooltip pairs from 38 upward. Counting boxes from zero,
        ' box k uses caption 38 + 2×k and tooltip one higher. chkCmpStpRepBehOnNoneRep is box 0,
        ' with 38 and 39. chkCmpStpNonTextOperator is box 7, with 38 + 14 = 52 and 53.
        ToolTip1.SetToolTip(chkCmpStpRepBehOnNoneRep, rpLang("frmAppSettsDetail", 51, 39, 1, False, "", False))
        chkCmpStpEmptyBasedOn.Text = rpLang("frmAppSettsDetail", 51, 40, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpStpEmptyBasedOn, rpLang("frmAppSettsDetail", 51, 41, 1, False, "", False))
        chkCmpStpDuplicateSecCode.Text = rpLang("frmAppSettsDetail", 51, 42, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpStpDuplicateSecCode, rpLang("frmAppSettsDetail", 51, 43, 1, False, "", False))
        chkCmpStpDuplicateShort.Text = rpLang("frmAppSettsDetail", 51, 44, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpStpDuplicateShort, rpLang("frmAppSettsDetail", 51, 45, 1, False, "", False))
        chkCmpStpUnvalidOrder.Text = rpLang("frmAppSettsDetail", 51, 46, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpStpUnvalidOrder, rpLang("frmAppSettsDetail", 51, 47, 1, False, "", False))
        chkCmpStpUnvalidAttSelect.Text = rpLang("frmAppSettsDetail", 51, 48, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpStpUnvalidAttSelect, rpLang("frmAppSettsDetail", 51, 49, 1, False, "", False))
        chkCmpStpSpecialService.Text = rpLang("frmAppSettsDetail", 51, 50, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpStpSpecialService, rpLang("frmAppSettsDetail", 51, 51, 1, False, "", False))
        chkCmpStpNonTextOperator.Text = rpLang("frmAppSettsDetail", 51, 52, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpStpNonTextOperator, rpLang("frmAppSettsDetail", 51, 53, 1, False, "", False))

        ' Customer
        ToolTip1.SetToolTip(txtCusDefaultLang, rpLang("frmAppSettsDetail", 52, 1, 2, False, "", False))
        ' lstCusOtherLangs takes sub-index 2 of entry 2 in group 52 as its tooltip. Sub-index 1 of
        ' the same entry is the caption of lblCusOtherLangs, set in the Company block below.
        ToolTip1.SetToolTip(lstCusOtherLangs, rpLang("frmAppSettsDetail", 52, 2, 2, False, "", False))
        ' The customer name and address tooltips are entries 54 and 55. The caption of lblCusName
        ' comes from entry 184 further down.
        ToolTip1.SetToolTip(txtCusName, rpLang("frmAppSettsDetail", 51, 54, 1, False, "", False))
        ToolTip1.SetToolTip(txtCusAddress, rpLang("frmAppSettsDetail", 51, 55, 1, False, "", False))

        ' Invoice export control
        ToolTip1.SetToolTip(txtInvElRepBhv, rpLang("frmAppSettsDetail", 51, 56, 1, False, "", False))
        ' The export-control tooltips run from 56 to 58. The matching captions come from 190
        ' (lblInvElRepBhv), 192 (lblInvElConcept) and 199 (lblInvElStandLen).
        ToolTip1.SetToolTip(txtInvElConcept, rpLang("frmAppSettsDetail", 51, 57, 1, False, "", False))
        ToolTip1.SetToolTip(txtInvElStandLen, rpLang("frmAppSettsDetail", 51, 58, 1, False, "", False))
        ' AddRange appends to whatever the list already holds, in the order given. Sub-index 1
        ' becomes position 0 and sub-index 5 becomes position 4. Running this on the same instance
        ' a second time would list every entry twice. The server-type and icon lists filled
        ' further down work the same way, with three and ten entries. CStr on the literal gives
        ' the same string the other calls pass directly.
        cmbInvElStandLen.Items.AddRange(New Object() {rpLang("frmAppSettsDetail", 51, 59, 1, False, "", False), rpLang("frmAppSettsDetail", 51, 59, 2, False, "", False),
             rpLang("frmAppSettsDetail", 51, 59, 3, False, "", False), rpLang("frmAppSettsDetail", 51, 59, 4, False, "", False),
             rpLang("frmAppSettsDetail", 51, 59, 5, False, "", False)})
        ' AddRange does not choose an item, and this handler never sets SelectedIndex on any of
        ' the three lists it fills. The tooltip is attached to the combo box as a whole, not to
        ' any entry.
        ToolTip1.SetToolTip(cmbInvElStandLen, rpLang("frmAppSettsDetail", 51, 60, 1, False, "", False))

        ' Customer's Customization
        ToolTip1.SetToolTip(txtFldSrvDatabase, rpLang("frmAppSettsDetail", 51, 61, 1, False, "", False))
        ' Entry 81 serves two controls. Sub-index 2 is this tooltip, and sub-index 1 is the
        ' caption of lblFldSrvPrg, set in the later customization block.
        ToolTip1.SetToolTip(txtFldSrvPrg, rpLang("frmAppSettsDetail", 51, 81, 2, False, "", False))
        ToolTip1.SetToolTip(txtFldSrvWebRoot, rpLang("frmAppSettsDetail", 51, 62, 1, False, "", False))
        ' The pair 63/64 follows the same caption-then-tooltip numbering as the check boxes above.
        chkFldSrvOnLine.Text = rpLang("frmAppSettsDetail", 51, 63, 1, False, "", False)
        ToolTip1.SetToolTip(chkFldSrvOnLine, rpLang("frmAppSettsDetail", 51, 64, 1, False, "", False))
        ' The tooltip uses sub-index 2 of entry 65. The caption of lblFldSrvInstanceName comes
        ' from sub-index 2 of entry 207 instead, and sub-index 1 of 207 captions lblFldSrvName.
        ToolTip1.SetToolTip(txtFldSrvInstanceName, rpLang("frmAppSettsDetail", 51, 65, 2, False, "", False))
        ' The caption is entry 66. Its tooltip, entry 67, is assigned a few statements later,
        ' after the update check boxes. That gap makes no difference, because tooltips are stored
        ' per control.
        chkFldAskForCloseVer.Text = rpLang("frmAppSettsDetail", 51, 66, 1, False, "", False)
        ' chkFldActuOff and chkCustUpdOff share entry 82, sub-index 2. The two beta check boxes
        ' share sub-index 3 of the same entry. Changing one of these texts relabels both controls.
        ' Sub-index 1 of entry 82 is also the caption of both styles buttons further down.
        chkFldActuOff.Text = rpLang("frmAppSettsDetail", 51, 82, 2, False, "", False)
        chkCustUpdOff.Text = rpLang("frmAppSettsDetail", 51, 82, 2, False, "", False)
        chkFldActuBetaV.Text = rpLang("frmAppSettsDetail", 51, 82, 3, False, "", False)
        chkCustUpdBetaV.Text = rpLang("frmAppSettsDetail", 51, 82, 3, False, "", False)
        ToolTip1.SetToolTip(chkFldAskForCloseVer, rpLang("frmAppSettsDetail", 51, 67, 1, False, "", False))

        ' Invoice actions
        ToolTip1.SetToolTip(txtInvAcConcept, rpLang("frmAppSettsDetail", 51, 68, 1, False, "", False))
        ' The invoice-action tooltips are 68 and 69. Their label captions come from 216 and 217 in
        ' the Invoice actions block.
        ToolTip1.SetToolTip(txtInvAcTrigger, rpLang("frmAppSettsDetail", 51, 69, 1, False, "", False))

        ' Customer's application element
        ToolTip1.SetToolTip(txtFldAppVersions, rpLang("frmAppSettsDetail", 51, 70, 1, False, "", False))
        ' txtFldAppSyst and txtFldSystem take tooltips 71 and 72. The caption of lblFldSystem is
        ' entry 226, and the caption of the cmdFldSystem button is 221.
        ToolTip1.SetToolTip(txtFldAppSyst, rpLang("frmAppSettsDetail", 51, 71, 1, False, "", False))
        ToolTip1.SetToolTip(txtFldSystem, rpLang("frmAppSettsDetail", 51, 72, 1, False, "", False))
        ' The "» " marker is added in code. The translated text should hold only the words, or the
        ' marker would appear twice.
        lblFldXdsDesignSubfolder.Text = "» " & rpLang("frmAppSettsDetail", 51, 73, 1, False, "", False)
        ' The caption comes from entry 74. Only one of the two tooltip calls that follow survives,
        ' as the note below explains.
        chkCmpOthDynamicIcons.Text = rpLang("frmAppSettsDetail", 51, 74, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpOthDynamicIcons, rpLang("frmAppSettsDetail", 51, 75, 1, False, "", False))
        ' SetToolTip on a control that already has a tooltip replaces its text. So entry 196 is
        ' what the user sees, and entry 75 from the line above is never shown.
        ToolTip1.SetToolTip(chkCmpOthDynamicIcons, rpLang("frmAppSettsDetail", 51, 196, 1, False, "", False))
        ' The tooltip of txtCusWebURI is entry 76, and the caption of lblCusWebURI is 186.
        ToolTip1.SetToolTip(txtCusWebURI, rpLang("frmAppSettsDetail", 51, 76, 1, False, "", False))
        ' All five remove buttons show tooltip entry 77, so one edit of that text changes every
        ' one of them.
        ToolTip1.SetToolTip(cmdFldAppAppsRemove, rpLang("frmAppSettsDetail", 51, 77, 1, False, "", False))
        ToolTip1.SetToolTip(cmdFldAppServicesRemove, rpLang("frmAppSettsDetail", 51, 77, 1, False, "", False))
        ToolTip1.SetToolTip(cmdFldAppSchemasRemove, rpLang("frmAppSettsDetail", 51, 77, 1, False, "", False))
        ToolTip1.SetToolTip(cmdFldAppTypesRemove, rpLang("frmAppSettsDetail", 51, 77, 1, False, "", False))
        ToolTip1.SetToolTip(cmdFldAppProtcsRemove, rpLang("frmAppSettsDetail", 51, 77, 1, False, "", False))
        ' From here each list section uses one entry for two controls. Sub-index 1 is the section
        ' label, and sub-index 2 is the tooltip of that section's add button. Services use 79,
        ' schemas 80, protocols 78 and types 230, so the numbers do not follow screen order.
        lblFldAppServices.Text = rpLang("frmAppSettsDetail", 51, 79, 1, False, "", False)
        ToolTip1.SetToolTip(cmdFldAppServicesAddWsdl, rpLang("frmAppSettsDetail", 51, 79, 2, False, "", False))
        lblFldAppSchemas.Text = rpLang("frmAppSettsDetail", 51, 80, 1, False, "", False)
        ToolTip1.SetToolTip(cmdFldAppSchemasAdd, rpLang("frmAppSettsDetail", 51, 80, 2, False, "", False))
        lblFldAppProtcs.Text = rpLang("frmAppSettsDetail", 51, 78, 1, False, "", False)
        ToolTip1.SetToolTip(cmdFldAppProtcsAdd, rpLang("frmAppSettsDetail", 51, 78, 2, False, "", False))
        lblFldAppTypes.Text = rpLang("frmAppSettsDetail", 51, 230, 1, False, "", False)
        ToolTip1.SetToolTip(cmdFldAppTypesAdd, rpLang("frmAppSettsDetail", 51, 230, 2, False, "", False))
        cmdInvArStyles.Text = rpLang("frmAppSettsDetail", 51, 82, 1, False, "", False)
        cmdInvElStyles.Text = rpLang("frmAppSettsDetail", 51, 82, 1, False, "", False)
        ' lblFldAppApps takes entry 231 and lblFldAppHelp takes 229. Both lie outside the 70-to-82
        ' run used by the rest of this section.
        lblFldAppApps.Text = rpLang("frmAppSettsDetail", 51, 231, 1, False, "", False)
        lblFldAppHelp.Text = rpLang("frmAppSettsDetail", 51, 229, 1, False, "", False)


        ' Create Replicator process
        ToolTip1.SetToolTip(txtCrpChdYesLabel, rpLang("frmAppSettsDetail", 51, 84, 1, False, "", False))
        ' The yes/no label boxes take tooltips 84 and 85. Their captions, lblCrpChdYesLabel and
        ' lblCrpChdNoLabel, come from 135 and 136.
        ToolTip1.SetToolTip(txtCrpChdNoLabel, rpLang("frmAppSettsDetail", 51, 85, 1, False, "", False))
        ' chkCmpStpInheritMissing keeps the caption-then-tooltip pairing, with 86 and 87.
        chkCmpStpInheritMissing.Text = rpLang("frmAppSettsDetail", 51, 86, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpStpInheritMissing, rpLang("frmAppSettsDetail", 51, 87, 1, False, "", False))
        ' chkCmpStpOnIdOverwriting differs from its neighbours. It puts caption and tooltip in one
        ' entry, 83, as sub-indexes 1 and 2, while entry 84 belongs to txtCrpChdYesLabel above.
        chkCmpStpOnIdOverwriting.Text = rpLang("frmAppSettsDetail", 51, 83, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpStpOnIdOverwriting, rpLang("frmAppSettsDetail", 51, 83, 2, False, "", False))
        ' This box pairs caption 88 with tooltip 89, the same scheme as the setup boxes.
        chkCmpStpErrorCumulation.Text = rpLang("frmAppSettsDetail", 51, 88, 1, False, "", False)
        ToolTip1.SetToolTip(chkCmpStpErrorCumulation, rpLang("frmAppSettsDetail", 51, 89, 1, False, "", False))
        ' Only captions are set for chkCmpStpNonSandwichSrc (90) and chkCmpStpDtwChange (91). This
        ' handler gives neither of them a tooltip.
        chkCmpStpNonSandwichSrc.Text = rpLang("frmAppSettsDetail", 51, 90, 1, False, "", False)
        chkCmpStpDtwChange.Text = rpLang("frmAppSettsDetail", 51, 91, 1, False, "", False)


        ' cmdCancel uses entry 92. cmdOk, set near the end of the handler, uses 228.
        cmdCancel.Text = rpLang("frmAppSettsDetail", 51, 92, 1, False, "", False)

        ' This caption does not stay. The last statement of the handler sets lblPartCaption again
        ' from group 3, and that is the text left on screen.
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 51, 93, 1, False, "", False)
        ' The section captions run backwards through the alphabet as the entry number rises:
        ' lblCaptionF3 is 94 and lblCaptionA is 114. lblCaptionB3 breaks the order at 100, between
        ' the E and D captions. lblCaptionB1 (112) comes after lblCaptionB (111).
        lblCaptionF3.Text = rpLang("frmAppSettsDetail", 51, 94, 1, False, "", False)
        lblCaptionF2.Text = rpLang("frmAppSettsDetail", 51, 95, 1, False, "", False)
        lblCaptionF1.Text = rpLang("frmAppSettsDetail", 51, 96, 1, False, "", False)
        lblCaptionF.Text = rpLang("frmAppSettsDetail", 51, 97, 1, False, "", False)
        lblCaptionE1.Text = rpLang("frmAppSettsDetail", 51, 98, 1, False, "", False)
        ' lblCaptionE1 and lblCaptionE2 share entry 98 as sub-indexes 1 and 2. The E group
        ' therefore fits three captions into two entries, 98 and 99.
        lblCaptionE2.Text = rpLang("frmAppSettsDetail", 51, 98, 2, False, "", False)
        lblCaptionE.Text = rpLang("frmAppSettsDetail", 51, 99, 1, False, "", False)
        lblCaptionB3.Text = rpLang("frmAppSettsDetail", 51, 100, 1, False, "", False)
        lblCaptionD2.Text = rpLang("frmAppSettsDetail", 51, 101, 1, False, "", False)
        lblCaptionD1.Text = rpLang("frmAppSettsDetail", 51, 102, 1, False, "", False)
        lblCaptionD.Text = rpLang("frmAppSettsDetail", 51, 103, 1, False, "", False)
        ' The C group takes one entry each, from lblCaptionC5 at 104 down to lblCaptionC at 109.
        lblCaptionC5.Text = rpLang("frmAppSettsDetail", 51, 104, 1, False, "", False)
        lblCaptionC4.Text = rpLang("frmAppSettsDetail", 51, 105, 1, False, "", False)
        lblCaptionC3.Text = rpLang("frmAppSettsDetail", 51, 106, 1, False, "", False)
        lblCaptionC2.Text = rpLang("frmAppSettsDetail", 51, 107, 1, False, "", False)
        lblCaptionC1.Text = rpLang("frmAppSettsDetail", 51, 108, 1, False, "", False)
        lblCaptionC.Text = rpLang("frmAppSettsDetail", 51, 109, 1, False, "", False)
        lblCaptionB2.Text = rpLang("frmAppSettsDetail", 51, 110, 1, False, "", False)
        lblCaptionB.Text = rpLang("frmAppSettsDetail", 51, 111, 1, False, "", False)
        lblCaptionB1.Text = rpLang("frmAppSettsDetail", 51, 112, 1, False, "", False)
        lblCaptionA1.Text = rpLang("frmAppSettsDetail", 51, 113, 1, False, "", False)
        lblCaptionA.Text = rpLang("frmAppSettsDetail", 51, 114, 1, False, "", False)


        ' The name-rule texts, 115 to 119, cover the two check boxes, the help label and the
        ' minimum and maximum length labels.
        chkCmpNmsCapitalLetters.Text = rpLang("frmAppSettsDetail", 51, 115, 1, False, "", False)
        chkCmpNmsUnderscoreValid.Text = rpLang("frmAppSettsDetail", 51, 116, 1, False, "", False)
        lblCmpNmsHelp.Text = rpLang("frmAppSettsDetail", 51, 117, 1, False, "", False)
        lblCmpNmsMinLength.Text = rpLang("frmAppSettsDetail", 51, 118, 1, False, "", False)
        lblCmpNmsMaxLength.Text = rpLang("frmAppSettsDetail", 51, 119, 1, False, "", False)
        ' Sub-index 1 of entry 8 in group 52 is this label's caption. Sub-index 2 of the same
        ' entry is the tooltip of txtCmpNmsXsdRecsLevel set earlier, so both change together.
        lblCmpNmsXsdRecsLevel.Text = rpLang("frmAppSettsDetail", 52, 8, 1, False, "", False)
        ' Label3 and Label4 take entries 120 and 121. lblCmpHelpSyntax follows at 122.
        Label3.Text = rpLang("frmAppSettsDetail", 51, 120, 1, False, "", False)
        Label4.Text = rpLang("frmAppSettsDetail", 51, 121, 1, False, "", False)
        lblCmpHelpSyntax.Text = rpLang("frmAppSettsDetail", 51, 122, 1, False, "", False)
        ' The replicator captions start at 123 and run to 151. The unnamed Label2, Label7, Label1,
        ' Label10, Label6 and Label9 take numbers inside that run: 124, 125, 128, 134, 148 and
        ' 151.
        lblCrpNumberOfLevels.Text = rpLang("frmAppSettsDetail", 51, 123, 1, False, "", False)
        Label2.Text = rpLang("frmAppSettsDetail", 51, 124, 1, False, "", False)
        Label7.Text = rpLang("frmAppSettsDetail", 51, 125, 1, False, "", False)
        lblCrpOtherInitXItmShId.Text = rpLang("frmAppSettsDetail", 51, 126, 1, False, "", False)
        lblCrpSenderAddrMapping.Text = rpLang("frmAppSettsDetail", 51, 127, 1, False, "", False)
        Label1.Text = rpLang("frmAppSettsDetail", 51, 128, 1, False, "", False)
        lblCrpNumHelp.Text = rpLang("frmAppSettsDetail", 51, 129, 1, False, "", False)
        lblCrpThousandSeparator.Text = rpLang("frmAppSettsDetail", 51, 130, 1, False, "", False)
        lblCrpCurrencyString.Text = rpLang("frmAppSettsDetail", 51, 131, 1, False, "", False)
        lblCrpStandCurrencyDecimLen.Text = rpLang("frmAppSettsDetail", 51, 132, 1, False, "", False)
        lblCrpNumberLength.Text = rpLang("frmAppSettsDetail", 51, 133, 1, False, "", False)
        Label10.Text = rpLang("frmAppSettsDetail", 51, 134, 1, False, "", False)
        lblCrpChdYesLabel.Text = rpLang("frmAppSettsDetail", 51, 135, 1, False, "", False)
        lblCrpChdNoLabel.Text = rpLang("frmAppSettsDetail", 51, 136, 1, False, "", False)
        lblCrpMaxVisibleRepeats.Text = rpLang("frmAppSettsDetail", 51, 137, 1, False, "", False)
        lblCrpInputDigitLength.Text = rpLang("frmAppSettsDetail", 51, 138, 1, False, "", False)
        lblCrpStandFieldLength.Text = rpLang("frmAppSettsDetail", 51, 139, 1, False, "", False)
        lblCrpStandImgSize.Text = rpLang("frmAppSettsDetail", 51, 140, 1, False, "", False)
        lblCrpLabelCharLength.Text = rpLang("frmAppSettsDetail", 51, 141, 1, False, "", False)
        lblCrpFrmHelp.Text = rpLang("frmAppSettsDetail", 51, 142, 1, False, "", False)
        lblCrpStandTextAreaLength.Text = rpLang("frmAppSettsDetail", 51, 143, 1, False, "", False)
        lblCrpStandTextAreaHeight.Text = rpLang("frmAppSettsDetail", 51, 144, 1, False, "", False)
        lblCrpMaxLabelRows.Text = rpLang("frmAppSettsDetail", 51, 145, 1, False, "", False)
        lblCrpFirstLabelLength.Text = rpLang("frmAppSettsDetail", 51, 146, 1, False, "", False)
        lblCrpMaxSelOptLength.Text = rpLang("frmAppSettsDetail", 51, 147, 1, False, "", False)
        Label6.Text = rpLang("frmAppSettsDetail", 51, 148, 1, False, "", False)
        lblCrpAutoTxaCharLen.Text = rpLang("frmAppSettsDetail", 51, 149, 1, False, "", False)
        lblCrpInputCharLength.Text = rpLang("frmAppSettsDetail", 51, 150, 1, False, "", False)
        Label9.Text = rpLang("frmAppSettsDetail", 51, 151, 1, False, "", False)

        ' Create Database process
        cmbFxnSrvType.Items.AddRange(New Object() {rpLang("frmAppSettsDetail", 51, 152, 1, False, "", False),
             rpLang("frmAppSettsDetail", 51, 152, 2, False, "", False), rpLang("frmAppSettsDetail", 51, 152, 3, False, "", False)})
        ' Entry 153 comes straight after entry 152, which supplies the three items of the
        ' server-type list above.
        lblCmpNmsMaxLng.Text = rpLang("frmAppSettsDetail", 51, 153, 1, False, "", False)
        lblDadStartNumber.Text = rpLang("frmAppSettsDetail", 51, 154, 1, False, "", False)
        lblDadMaxCharLength.Text = rpLang("frmAppSettsDetail", 51, 155, 1, False, "", False)
        ' This block has two help labels. lblDadHelp takes 156 and lblDbcHelp takes 161.
        lblDadHelp.Text = rpLang("frmAppSettsDetail", 51, 156, 1, False, "", False)
        ' lblFxnSrvType, entry 157, captions the list filled from sub-indexes 1 to 3 of entry 152.
        lblFxnSrvType.Text = rpLang("frmAppSettsDetail", 51, 157, 1, False, "", False)
        lblDadMaxVarcLength.Text = rpLang("frmAppSettsDetail", 51, 158, 1, False, "", False)
        lblDadMaxTextLength.Text = rpLang("frmAppSettsDetail", 51, 159, 1, False, "", False)
        lblDadInserBefTabName.Text = rpLang("frmAppSettsDetail", 51, 160, 1, False, "", False)
        lblDbcHelp.Text = rpLang("frmAppSettsDetail", 51, 161, 1, False, "", False)

        ' Importer rules
        lblInvArRepBhv.Text = rpLang("frmAppSettsDetail", 51, 162, 1, False, "", False)
        ' lblInvHelpArea takes entry 163, right after the repeat-behaviour caption at 162.
        lblInvHelpArea.Text = rpLang("frmAppSettsDetail", 51, 163, 1, False, "", False)

        ' Invoice area
        lblInvArConcept.Text = rpLang("frmAppSettsDetail", 51, 164, 1, False, "", False)
        ' The invoice-area labels run 164 to 168 in the order listed, with the concept label
        ' first.
        lblInvArIcon.Text = rpLang("frmAppSettsDetail", 51, 165, 1, False, "", False)
        lblInvArStyle.Text = rpLang("frmAppSettsDetail", 51, 166, 1, False, "", False)
        lblInvArStyleOfLabel.Text = rpLang("frmAppSettsDetail", 51, 167, 1, False, "", False)
        lblInvArDesc.Text = rpLang("frmAppSettsDetail", 51, 168, 1, False, "", False)

        ' Invoice document
        chkInvDcHdm.Text = rpLang("frmAppSettsDetail", 51, 169, 1, False, "", False)
        ' The invoice-document captions run from 169 to 181. chkInvDcHdm gets only a caption here
        ' and no tooltip.
        lblInvDcAppType.Text = rpLang("frmAppSettsDetail", 51, 170, 1, False, "", False)
        lblInvDcConcept.Text = rpLang("frmAppSettsDetail", 51, 171, 1, False, "", False)
        lblInvDcColor.Text = rpLang("frmAppSettsDetail", 51, 172, 1, False, "", False)
        lblInvDcGroup.Text = rpLang("frmAppSettsDetail", 51, 173, 1, False, "", False)
        lblInvDcSecrecyLev.Text = rpLang("frmAppSettsDetail", 51, 174, 1, False, "", False)
        lblInvDcSection.Text = rpLang("frmAppSettsDetail", 51, 175, 1, False, "", False)
        lblInvDcStyle.Text = rpLang("frmAppSettsDetail", 51, 176, 1, False, "", False)
        lblInvDcStyleOfLabel.Text = rpLang("frmAppSettsDetail", 51, 177, 1, False, "", False)
        lblInvDcIcon.Text = rpLang("frmAppSettsDetail", 51, 178, 1, False, "", False)
        lblInvDcToolLevel.Text = rpLang("frmAppSettsDetail", 51, 179, 1, False, "", False)
        lblInvDcDesc.Text = rpLang("frmAppSettsDetail", 51, 180, 1, False, "", False)
        lblInvHelpDocument.Text = rpLang("frmAppSettsDetail", 51, 181, 1, False, "", False)

        ' Import setup
        lblCmpStpHelp.Text = rpLang("frmAppSettsDetail", 51, 182, 1, False, "", False)

        ' Company
        lblCmpHelp.Text = rpLang("frmAppSettsDetail", 51, 183, 1, False, "", False)
        ' lblCusName takes 184, while its text box took tooltip 54 earlier. lblCusHelp follows at
        ' 185.
        lblCusName.Text = rpLang("frmAppSettsDetail", 51, 184, 1, False, "", False)
        lblCusHelp.Text = rpLang("frmAppSettsDetail", 51, 185, 1, False, "", False)
        ' This is sub-index 1 of entry 1 in group 52. Sub-index 2 of the same entry is the tooltip
        ' of txtCusDefaultLang, set earlier.
        lblCusDefaultLang.Text = rpLang("frmAppSettsDetail", 52, 1, 1, False, "", False)
        lblCusOtherLangs.Text = rpLang("frmAppSettsDetail", 52, 2, 1, False, "", False)
        ' The web address, street and division labels are consecutive, at 186 to 188.
        lblCusWebURI.Text = rpLang("frmAppSettsDetail", 51, 186, 1, False, "", False)
        lblCusStreet.Text = rpLang("frmAppSettsDetail", 51, 187, 1, False, "", False)
        lblCusDivision.Text = rpLang("frmAppSettsDetail", 51, 188, 1, False, "", False)

        ' Invoice export control
        cmbInvElIcon.Items.AddRange(New Object() {rpLang("frmAppSettsDetail", 51, 189, 1, False, "", False),
             rpLang("frmAppSettsDetail", 51, 189, 2, False, "", False), rpLang("frmAppSettsDetail", 51, 189, 3, False, "", False),
             rpLang("frmAppSettsDetail", 51, 189, 4, False, "", False), rpLang("frmAppSettsDetail", 51, 189, 5, False, "", False),
             rpLang("frmAppSettsDetail", 51, 189, 6, False, "", False), rpLang("frmAppSettsDetail", 51, 189, 7, False, "", False),
             rpLang("frmAppSettsDetail", 51, 189, 8, False, "", False), rpLang("frmAppSettsDetail", 51, 189, 9, False, "", False),
             rpLang("frmAppSettsDetail", 51, 189, 10, False, "", False)})
        ' The export-control captions run from 190 to 202, but entry 196 is the tooltip of
        ' chkCmpOthDynamicIcons. So lblInvElStyleOfLabel is 195 and lblInvElDType jumps to 197.
        lblInvElRepBhv.Text = rpLang("frmAppSettsDetail", 51, 190, 1, False, "", False)
        lblInvHelpElement.Text = rpLang("frmAppSettsDetail", 51, 191, 1, False, "", False)
        lblInvElConcept.Text = rpLang("frmAppSettsDetail", 51, 192, 1, False, "", False)
        lblInvElIcon.Text = rpLang("frmAppSettsDetail", 51, 193, 1, False, "", False)
        lblInvElStyle.Text = rpLang("frmAppSettsDetail", 51, 194, 1, False, "", False)
        lblInvElStyleOfLabel.Text = rpLang("frmAppSettsDetail", 51, 195, 1, False, "", False)
        lblInvElDType.Text = rpLang("frmAppSettsDetail", 51, 197, 1, False, "", False)
        lblInvElFType.Text = rpLang("frmAppSettsDetail", 51, 198, 1, False, "", False)
        lblInvElStandLen.Text = rpLang("frmAppSettsDetail", 51, 199, 1, False, "", False)
        lblInvElStandLen2.Text = rpLang("frmAppSettsDetail", 51, 200, 1, False, "", False)
        ' lblInitElStndHelp takes 201. It sits between the two standard-length labels (199, 200)
        ' and the description label (202).
        lblInitElStndHelp.Text = rpLang("frmAppSettsDetail", 51, 201, 1, False, "", False)
        lblInvElDesc.Text = rpLang("frmAppSettsDetail", 51, 202, 1, False, "", False)

        ' Customer's custumization
        cmdFldSrvDataFiles.Text = rpLang("frmAppSettsDetail", 51, 203, 1, False, "", False)
        ' cmdFldSrvDataFiles and this button share entry 203, so they always carry the same
        ' caption.
        cmdFldSrvPrg.Text = rpLang("frmAppSettsDetail", 51, 203, 1, False, "", False)
        ' cmdFldSrvSystem uses 204. The next numbers, 205 to 208, caption the labels of this
        ' block.
        cmdFldSrvSystem.Text = rpLang("frmAppSettsDetail", 51, 204, 1, False, "", False)
        lblFldSrvDatabase.Text = rpLang("frmAppSettsDetail", 51, 205, 1, False, "", False)
        lblFldSrvDatabase.Text = rpLang("frmAppSettsDetail", 51, 205, 1, False, "", False)
        ' This is sub-index 1 of entry 81, paired with the tooltip of txtFldSrvPrg, which used
        ' sub-index 2.
        lblFldSrvPrg.Text = rpLang("frmAppSettsDetail", 51, 81, 1, False, "", False)
        lblFldSrvSystem.Text = rpLang("frmAppSettsDetail", 51, 206, 1, False, "", False)
        ' The server name and instance name labels share entry 207, as sub-indexes 1 and 2.
        lblFldSrvName.Text = rpLang("frmAppSettsDetail", 51, 207, 1, False, "", False)
        lblFldSrvInstanceName.Text = rpLang("frmAppSettsDetail", 51, 207, 2, False, "", False)
        ' Label12 takes entry 208, the last number of the customization block.
        Label12.Text = rpLang("frmAppSettsDetail", 51, 208, 1, False, "", False)

        ' Invoice actions
        lblInvHelpText.Text = rpLang("frmAppSettsDetail", 51, 209, 1, False, "", False)
        ' The text and action captions share one run, from 209 to 217. The help label takes 209,
        ' the four Tx labels take 210 to 213, and the four Ac labels take 214 to 217.
        lblInvTxConcept.Text = rpLang("frmAppSettsDetail", 51, 210, 1, False, "", False)
        lblInvTxIcon.Text = rpLang("frmAppSettsDetail", 51, 211, 1, False, "", False)
        lblInvTxStyle.Text = rpLang("frmAppSettsDetail", 51, 212, 1, False, "", False)
        lblInvTxDesc.Text = rpLang("frmAppSettsDetail", 51, 213, 1, False, "", False)
        lblInvAcIcon.Text = rpLang("frmAppSettsDetail", 51, 214, 1, False, "", False)
        lblInvAcDesc.Text = rpLang("frmAppSettsDetail", 51, 215, 1, False, "", False)
        lblInvAcConcept.Text = rpLang("frmAppSettsDetail", 51, 216, 1, False, "", False)
        lblInvAcTrigger.Text = rpLang("frmAppSettsDetail", 51, 217, 1, False, "", False)

        ' Customer's application element
        lblInvHelpAction.Text = rpLang("frmAppSettsDetail", 51, 218, 1, False, "", False)
        ' Buttons and labels in this block sit a fixed 5 entries apart. cmdFldVersions is 219 and
        ' lblFldVersions 224. cmdFldInput is 220 and lblFldInput 225. cmdFldSystem is 221 and
        ' lblFldSystem 226.
        cmdFldVersions.Text = rpLang("frmAppSettsDetail", 51, 219, 1, False, "", False)
        cmdFldInput.Text = rpLang("frmAppSettsDetail", 51, 220, 1, False, "", False)
        cmdFldSystem.Text = rpLang("frmAppSettsDetail", 51, 221, 1, False, "", False)
        ' The caption of chkFldUseDocsForXdsDesing is entry 222. Its tooltip, entry 227, is set at
        ' the end of this block.
        chkFldUseDocsForXdsDesing.Text = rpLang("frmAppSettsDetail", 51, 222, 1, False, "", False)
        Label11.Text = rpLang("frmAppSettsDetail", 51, 223, 1, False, "", False)
        lblFldVersions.Text = rpLang("frmAppSettsDetail", 51, 224, 1, False, "", False)
        lblFldInput.Text = rpLang("frmAppSettsDetail", 51, 225, 1, False, "", False)
        lblFldSystem.Text = rpLang("frmAppSettsDetail", 51, 226, 1, False, "", False)
        ToolTip1.SetToolTip(chkFldUseDocsForXdsDesing, rpLang("frmAppSettsDetail", 51, 227, 1, False, "", False))

        ' lblSrvCfgHelp takes entry 240, after the run of section captions and buttons that ends
        ' at 233.
        lblSrvCfgHelp.Text = rpLang("frmAppSettsDetail", 51, 240, 1, False, "", False)
        ' Sub-index 2 of entry 40 is used here, while sub-index 1 of the same entry is the caption
        ' of chkCmpStpEmptyBasedOn. Editing that entry touches both.
        lblIntrCfgHelp.Text = rpLang("frmAppSettsDetail", 51, 40, 2, False, "", False)

        ' The two version labels share entry 241, as sub-indexes 1 and 2. The two drop-downs
        ' beside them then share tooltip entry 242.
        lblFldSrvIntraVer.Text = rpLang("frmAppSettsDetail", 51, 241, 1, False, "", False)
        lblFldSrvBrimeriaVer.Text = rpLang("frmAppSettsDetail", 51, 241, 2, False, "", False)

        ' Both version drop-downs share tooltip entry 242.
        ToolTip1.SetToolTip(cmbFldSrvIntraVer, rpLang("frmAppSettsDetail", 51, 242, 1, False, "", False))
        ToolTip1.SetToolTip(cmbFldSrvBrimeriaVer, rpLang("frmAppSettsDetail", 51, 242, 1, False, "", False))

        ' cmdOk takes entry 228, which lies between the block texts at 227 and the list-section
        ' entries 229 to 231.
        cmdOk.Text = rpLang("frmAppSettsDetail", 51, 228, 1, False, "", False)
        ' The window title comes from entry 233. It is the last text assigned before the stored
        ' settings are read, so every control already carries its translated text when ReadAppSets
        ' runs.
        Me.Text = rpLang("frmAppSettsDetail", 51, 233, 1, False, "", False)

        ' Runs while mblnStopWriteChange is still True, so change handlers that check the flag do
        ' not write back the values loading puts into the controls. The three drop-down lists are
        ' already filled here, so a stored value can match an existing entry. If this call throws,
        ' the statements below it do not run and the flag stays True.
        ReadAppSets()

        ' Allow event firing:
        '====================
        mblnStopWriteChange = False

        ' Shows the picture box depending on the company selected:
        ' --------------------------------------------------------
        ShowPictBox(pctCustomer)

        ' Load captions:
        ' --------------
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 3, 1, False, "", False)

    End Sub

#End Region


End Class
