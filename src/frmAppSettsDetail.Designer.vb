Partial Class frmAppSettsDetail
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAppSettsDetail))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtCmpOthStartXdsId = New System.Windows.Forms.TextBox
		Me.txtCrpNumberOfLevels = New System.Windows.Forms.TextBox
		Me.txtCrpOtherInitXItmShId = New System.Windows.Forms.TextBox
		Me.txtCrpSenderAddrMapping = New System.Windows.Forms.TextBox
		Me.txtCrpThousandSeparator = New System.Windows.Forms.TextBox
		Me.txtCrpCurrencyString = New System.Windows.Forms.TextBox
		Me.txtCrpStandCurrencyDecimLen = New System.Windows.Forms.TextBox
		Me.txtCrpNumberLength = New System.Windows.Forms.TextBox
		Me.txtCrpMaxVisibleRepeats = New System.Windows.Forms.TextBox
		Me.txtCrpInputDigitLength = New System.Windows.Forms.TextBox
		Me.txtCrpStandFieldLength = New System.Windows.Forms.TextBox
		Me.txtCrpStandImgSize = New System.Windows.Forms.TextBox
		Me.txtCrpLabelCharLength = New System.Windows.Forms.TextBox
		Me.txtCrpStandTextAreaLength = New System.Windows.Forms.TextBox
		Me.txtCrpStandTextAreaHeight = New System.Windows.Forms.TextBox
		Me.txtCrpMaxLabelRows = New System.Windows.Forms.TextBox
		Me.txtCrpFirstLabelLength = New System.Windows.Forms.TextBox
		Me.txtCrpMaxSelOptLength = New System.Windows.Forms.TextBox
		Me.txtCrpFormsWidth = New System.Windows.Forms.TextBox
		Me.txtCrpAutoTxaCharLen = New System.Windows.Forms.TextBox
		Me.txtCrpInputCharLength = New System.Windows.Forms.TextBox
		Me.txtDadMaxDbNameLen = New System.Windows.Forms.TextBox
		Me.txtDadStartNumber = New System.Windows.Forms.TextBox
		Me.txtDadMaxCharLength = New System.Windows.Forms.TextBox
		Me.txtDadMaxVarcLength = New System.Windows.Forms.TextBox
		Me.txtDadMaxTextLength = New System.Windows.Forms.TextBox
		Me.txtDadInserBefTabName = New System.Windows.Forms.TextBox
		Me.txtDadInserAftTabName = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.chkCmpOthIconsBySource = New System.Windows.Forms.CheckBox
		Me.txtInvArRepBhv = New System.Windows.Forms.TextBox
		Me.chkInvDcGappy = New System.Windows.Forms.CheckBox
		Me.chkCmpStpRepBehOnNoneRep = New System.Windows.Forms.CheckBox
		Me.chkCmpStpEmptyBasedOn = New System.Windows.Forms.CheckBox
		Me.chkCmpStpDuplicateSecCode = New System.Windows.Forms.CheckBox
		Me.chkCmpStpDuplicateShort = New System.Windows.Forms.CheckBox
		Me.chkCmpStpUnvalidOrder = New System.Windows.Forms.CheckBox
		Me.chkCmpStpUnvalidAttSelect = New System.Windows.Forms.CheckBox
		Me.chkCmpStpSpecialService = New System.Windows.Forms.CheckBox
		Me.chkCmpStpNonTextOperator = New System.Windows.Forms.CheckBox
		Me.txtCusName = New System.Windows.Forms.TextBox
		Me.txtCusAddress = New System.Windows.Forms.TextBox
		Me.txtInvElRepBhv = New System.Windows.Forms.TextBox
		Me.txtInvElConcept = New System.Windows.Forms.TextBox
		Me.txtInvElStandLen = New System.Windows.Forms.TextBox
		Me.cmbInvElStandLen = New System.Windows.Forms.ComboBox
		Me.txtFldSrvDatabase = New System.Windows.Forms.TextBox
		Me.txtFldSrvWebRoot = New System.Windows.Forms.TextBox
		Me.chkFldSrvOnLine = New System.Windows.Forms.CheckBox
		Me.txtFldSrvName = New System.Windows.Forms.TextBox
		Me.chkFldAskForCloseVer = New System.Windows.Forms.CheckBox
		Me.txtInvAcConcept = New System.Windows.Forms.TextBox
		Me.txtInvAcTrigger = New System.Windows.Forms.TextBox
		Me.txtFldAppVersions = New System.Windows.Forms.TextBox
		Me.txtFldAppSyst = New System.Windows.Forms.TextBox
		Me.txtFldSystem = New System.Windows.Forms.TextBox
		Me.chkCmpOthDynamicIcons = New System.Windows.Forms.CheckBox
		Me.txtCusWebURI = New System.Windows.Forms.TextBox
		Me.txtCrpChdYesLabel = New System.Windows.Forms.TextBox
		Me.txtCrpChdNoLabel = New System.Windows.Forms.TextBox
		Me.chkCmpStpInheritMissing = New System.Windows.Forms.CheckBox
		Me.chkCmpStpErrorCumulation = New System.Windows.Forms.CheckBox
		Me.chkCmpStpNonSandwichSrc = New System.Windows.Forms.CheckBox
		Me.chkCmpStpDtwChange = New System.Windows.Forms.CheckBox
		Me.cmdSettViewer = New System.Windows.Forms.Button
		Me.chkFldUseDocsForXdsDesing = New System.Windows.Forms.CheckBox
		Me.txtFldSrvPrg = New System.Windows.Forms.TextBox
		Me.txtFldSrvInstanceName = New System.Windows.Forms.TextBox
		Me.chkCmpStpOnIdOverwriting = New System.Windows.Forms.CheckBox
		Me.txtFldSrvWebDir = New System.Windows.Forms.TextBox
		Me.txtFldSrvDadDir = New System.Windows.Forms.TextBox
		Me.chkFldSrvCombinAuth = New System.Windows.Forms.CheckBox
		Me.cmdActionAreas = New System.Windows.Forms.Button
		Me.cmdLsvRegister = New System.Windows.Forms.Button
		Me.lblPartCaption = New System.Windows.Forms.Label
		Me.pnlLinks = New System.Windows.Forms.Panel
		Me.lblCaptionE4 = New System.Windows.Forms.Label
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.lblCaptionE3 = New System.Windows.Forms.Label
		Me.lblCaptionE2 = New System.Windows.Forms.Label
		Me.lblCaptionF3 = New System.Windows.Forms.Label
		Me.lblCaptionF2 = New System.Windows.Forms.Label
		Me.lblCaptionF1 = New System.Windows.Forms.Label
		Me.lblCaptionF = New System.Windows.Forms.Label
		Me.lblCaptionE1 = New System.Windows.Forms.Label
		Me.lblCaptionE = New System.Windows.Forms.Label
		Me.lblCaptionB3 = New System.Windows.Forms.Label
		Me.lblCaptionD2 = New System.Windows.Forms.Label
		Me.lblCaptionD1 = New System.Windows.Forms.Label
		Me.lblCaptionD = New System.Windows.Forms.Label
		Me.lblCaptionC5 = New System.Windows.Forms.Label
		Me.lblCaptionC4 = New System.Windows.Forms.Label
		Me.lblCaptionC3 = New System.Windows.Forms.Label
		Me.lblCaptionC2 = New System.Windows.Forms.Label
		Me.lblCaptionC1 = New System.Windows.Forms.Label
		Me.lblCaptionC = New System.Windows.Forms.Label
		Me.lblCaptionB2 = New System.Windows.Forms.Label
		Me.lblCaptionB = New System.Windows.Forms.Label
		Me.lblCaptionB1 = New System.Windows.Forms.Label
		Me.lblCaptionA1 = New System.Windows.Forms.Label
		Me.lblCaptionA = New System.Windows.Forms.Label
		Me.pctCompletSyntax = New System.Windows.Forms.Panel
		Me.txtCmpNmsXsdRecsLevel = New System.Windows.Forms.TextBox
		Me.lblCmpNmsXsdRecsLevel = New System.Windows.Forms.Label
		Me.chkCmpNmsCapitalLetters = New System.Windows.Forms.CheckBox
		Me.chkCmpNmsUnderscoreValid = New System.Windows.Forms.CheckBox
		Me.txtCmpNmsMinLength = New System.Windows.Forms.TextBox
		Me.txtCmpNmsMaxLength = New System.Windows.Forms.TextBox
		Me.lblCmpNmsHelp = New System.Windows.Forms.Label
		Me.lblCmpNmsMinLength = New System.Windows.Forms.Label
		Me.lblCmpNmsMaxLength = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.lblCmpHelpSyntax = New System.Windows.Forms.Label
		Me.pctPagesOther = New System.Windows.Forms.Panel
		Me.lblCrpNumberOfLevels = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.lblCrpOtherInitXItmShId = New System.Windows.Forms.Label
		Me.lblCrpSenderAddrMapping = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.pctPagesNumbers = New System.Windows.Forms.Panel
		Me.lblCrpNumHelp = New System.Windows.Forms.Label
		Me.lblCrpThousandSeparator = New System.Windows.Forms.Label
		Me.lblCrpCurrencyString = New System.Windows.Forms.Label
		Me.lblCrpStandCurrencyDecimLen = New System.Windows.Forms.Label
		Me.lblCrpNumberLength = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.pctPagesForms = New System.Windows.Forms.Panel
		Me.lblCrpChdYesLabel = New System.Windows.Forms.Label
		Me.lblCrpChdNoLabel = New System.Windows.Forms.Label
		Me.lblCrpMaxVisibleRepeats = New System.Windows.Forms.Label
		Me.lblCrpInputDigitLength = New System.Windows.Forms.Label
		Me.lblCrpStandFieldLength = New System.Windows.Forms.Label
		Me.lblCrpStandImgSize = New System.Windows.Forms.Label
		Me.lblCrpLabelCharLength = New System.Windows.Forms.Label
		Me.lblCrpFrmHelp = New System.Windows.Forms.Label
		Me.lblCrpStandTextAreaLength = New System.Windows.Forms.Label
		Me.lblCrpStandTextAreaHeight = New System.Windows.Forms.Label
		Me.lblCrpMaxLabelRows = New System.Windows.Forms.Label
		Me.lblCrpFirstLabelLength = New System.Windows.Forms.Label
		Me.lblCrpMaxSelOptLength = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.lblCrpAutoTxaCharLen = New System.Windows.Forms.Label
		Me.lblCrpInputCharLength = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.pctDatabase = New System.Windows.Forms.Panel
		Me.cmbFxnSrvType = New System.Windows.Forms.ComboBox
		Me.lblCmpNmsMaxLng = New System.Windows.Forms.Label
		Me.lblDadStartNumber = New System.Windows.Forms.Label
		Me.lblDadMaxCharLength = New System.Windows.Forms.Label
		Me.lblDadHelp = New System.Windows.Forms.Label
		Me.lblFxnSrvType = New System.Windows.Forms.Label
		Me.lblDadMaxVarcLength = New System.Windows.Forms.Label
		Me.lblDadMaxTextLength = New System.Windows.Forms.Label
		Me.lblDadInserBefTabName = New System.Windows.Forms.Label
		Me.lblDbcHelp = New System.Windows.Forms.Label
		Me.pctInitsArea = New System.Windows.Forms.Panel
		Me.cmdInvArStyles = New System.Windows.Forms.Button
		Me.txtInvArConcept = New System.Windows.Forms.TextBox
		Me.txtInvArIcon = New System.Windows.Forms.TextBox
		Me.txtInvArStyle = New System.Windows.Forms.TextBox
		Me.txtInvArStyleOfLabel = New System.Windows.Forms.TextBox
		Me.txtInvArDesc = New System.Windows.Forms.TextBox
		Me.lblInvArRepBhv = New System.Windows.Forms.Label
		Me.lblInvHelpArea = New System.Windows.Forms.Label
		Me.lblInvArConcept = New System.Windows.Forms.Label
		Me.lblInvArIcon = New System.Windows.Forms.Label
		Me.lblInvArStyle = New System.Windows.Forms.Label
		Me.lblInvArStyleOfLabel = New System.Windows.Forms.Label
		Me.lblInvArDesc = New System.Windows.Forms.Label
		Me.pctInitsDocument = New System.Windows.Forms.Panel
		Me.txtInvDcDadInfo = New System.Windows.Forms.TextBox
		Me.txtInvDcConcept = New System.Windows.Forms.TextBox
		Me.txtInvDcColor = New System.Windows.Forms.TextBox
		Me.chkInvDcHdm = New System.Windows.Forms.CheckBox
		Me.txtInvDcGroup = New System.Windows.Forms.TextBox
		Me.txtInvDcSecrecyLev = New System.Windows.Forms.TextBox
		Me.txtInvDcSection = New System.Windows.Forms.TextBox
		Me.txtInvDcStyle = New System.Windows.Forms.TextBox
		Me.txtInvDcStyleOfLabel = New System.Windows.Forms.TextBox
		Me.txtInvDcIcon = New System.Windows.Forms.TextBox
		Me.txtInvDcToolLevel = New System.Windows.Forms.TextBox
		Me.txtInvDcDesc = New System.Windows.Forms.TextBox
		Me.lblInvDcAppType = New System.Windows.Forms.Label
		Me.lblInvDcConcept = New System.Windows.Forms.Label
		Me.lblInvDcColor = New System.Windows.Forms.Label
		Me.lblInvDcGroup = New System.Windows.Forms.Label
		Me.lblInvDcSecrecyLev = New System.Windows.Forms.Label
		Me.lblInvDcSection = New System.Windows.Forms.Label
		Me.lblInvDcStyle = New System.Windows.Forms.Label
		Me.lblInvDcStyleOfLabel = New System.Windows.Forms.Label
		Me.lblInvDcIcon = New System.Windows.Forms.Label
		Me.lblInvDcToolLevel = New System.Windows.Forms.Label
		Me.lblInvDcDesc = New System.Windows.Forms.Label
		Me.lblInvHelpDocument = New System.Windows.Forms.Label
		Me.pctCompletStop = New System.Windows.Forms.Panel
		Me.lblCmpStpHelp = New System.Windows.Forms.Label
		Me.lblCmpHelp = New System.Windows.Forms.Label
		Me.pctCustomer = New System.Windows.Forms.Panel
		Me.lblCusInstance = New System.Windows.Forms.Label
		Me.cmbCusInstance = New System.Windows.Forms.ComboBox
		Me.cmdCusRemoveOtherLang = New System.Windows.Forms.Button
		Me.cmdCusAddOtherLang = New System.Windows.Forms.Button
		Me.lstCusOtherLangs = New System.Windows.Forms.ListBox
		Me.lblCusOtherLangs = New System.Windows.Forms.Label
		Me.txtCusDefaultLang = New System.Windows.Forms.TextBox
		Me.lblCusDefaultLang = New System.Windows.Forms.Label
		Me.txtCusDivision = New System.Windows.Forms.TextBox
		Me.lblCusName = New System.Windows.Forms.Label
		Me.lblCusHelp = New System.Windows.Forms.Label
		Me.lblCusWebURI = New System.Windows.Forms.Label
		Me.lblCusStreet = New System.Windows.Forms.Label
		Me.lblCusDivision = New System.Windows.Forms.Label
		Me.pctInitsElement = New System.Windows.Forms.Panel
		Me.chkInvElNullable = New System.Windows.Forms.CheckBox
		Me.cmdInvElStyles = New System.Windows.Forms.Button
		Me.txtInvElStyle = New System.Windows.Forms.TextBox
		Me.txtInvElStyleOfLabel = New System.Windows.Forms.TextBox
		Me.txtInvElDType = New System.Windows.Forms.TextBox
		Me.txtInvElFType = New System.Windows.Forms.TextBox
		Me.txtInvElIcon = New System.Windows.Forms.TextBox
		Me.cmbInvElIcon = New System.Windows.Forms.ComboBox
		Me.txtInvElDesc = New System.Windows.Forms.TextBox
		Me.lblInvElRepBhv = New System.Windows.Forms.Label
		Me.lblInvHelpElement = New System.Windows.Forms.Label
		Me.lblInvElConcept = New System.Windows.Forms.Label
		Me.lblInvElIcon = New System.Windows.Forms.Label
		Me.lblInvElStyle = New System.Windows.Forms.Label
		Me.lblInvElStyleOfLabel = New System.Windows.Forms.Label
		Me.lblInvElDType = New System.Windows.Forms.Label
		Me.lblInvElFType = New System.Windows.Forms.Label
		Me.lblInvElStandLen = New System.Windows.Forms.Label
		Me.lblInvElStandLen2 = New System.Windows.Forms.Label
		Me.lblInitElStndHelp = New System.Windows.Forms.Label
		Me.lblInvElDesc = New System.Windows.Forms.Label
		Me.pctFoldersServer = New System.Windows.Forms.Panel
		Me.chkFldActuBetaV = New System.Windows.Forms.CheckBox
		Me.chkFldSrvDadDir = New System.Windows.Forms.CheckBox
		Me.chkFldSrvWebDir = New System.Windows.Forms.CheckBox
		Me.lblFldSrvInstanceName = New System.Windows.Forms.Label
		Me.cmdFldSrvDoInstall = New System.Windows.Forms.Button
		Me.cmdFldSrvPrg = New System.Windows.Forms.Button
		Me.lblFldSrvPrg = New System.Windows.Forms.Label
		Me.chkFldActuOff = New System.Windows.Forms.CheckBox
		Me.lblFldSrvIntraVer = New System.Windows.Forms.Label
		Me.cmbFldSrvIntraVer = New System.Windows.Forms.ComboBox
		Me.lblFldSrvBrimeriaVer = New System.Windows.Forms.Label
		Me.cmbFldSrvBrimeriaVer = New System.Windows.Forms.ComboBox
		Me.cmdFldSrvDataFiles = New System.Windows.Forms.Button
		Me.cmdFldSrvSystem = New System.Windows.Forms.Button
		Me.lblFldSrvDatabase = New System.Windows.Forms.Label
		Me.lblFldSrvSystem = New System.Windows.Forms.Label
		Me.lblFldSrvName = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.pctInitsText = New System.Windows.Forms.Panel
		Me.txtInvTxStyle = New System.Windows.Forms.TextBox
		Me.txtInvTxConcept = New System.Windows.Forms.TextBox
		Me.txtInvTxIcon = New System.Windows.Forms.TextBox
		Me.txtInvTxDesc = New System.Windows.Forms.TextBox
		Me.lblInvHelpText = New System.Windows.Forms.Label
		Me.lblInvTxConcept = New System.Windows.Forms.Label
		Me.lblInvTxIcon = New System.Windows.Forms.Label
		Me.lblInvTxStyle = New System.Windows.Forms.Label
		Me.lblInvTxDesc = New System.Windows.Forms.Label
		Me.pctInitsAction = New System.Windows.Forms.Panel
		Me.txtInvAcIcon = New System.Windows.Forms.TextBox
		Me.txtInvAcDesc = New System.Windows.Forms.TextBox
		Me.lblInvAcIcon = New System.Windows.Forms.Label
		Me.lblInvAcDesc = New System.Windows.Forms.Label
		Me.lblInvAcConcept = New System.Windows.Forms.Label
		Me.lblInvAcTrigger = New System.Windows.Forms.Label
		Me.lblInvHelpAction = New System.Windows.Forms.Label
		Me.pctFoldersReplicator = New System.Windows.Forms.Panel
		Me.cmdFldVersions = New System.Windows.Forms.Button
		Me.txtFldXdsDesignSubfolder = New System.Windows.Forms.TextBox
		Me.cmdFldInput = New System.Windows.Forms.Button
		Me.cmdFldSystem = New System.Windows.Forms.Button
		Me.Label11 = New System.Windows.Forms.Label
		Me.lblFldXdsDesignSubfolder = New System.Windows.Forms.Label
		Me.lblFldVersions = New System.Windows.Forms.Label
		Me.lblFldInput = New System.Windows.Forms.Label
		Me.lblFldSystem = New System.Windows.Forms.Label
		Me.lblFldAppSchemas = New System.Windows.Forms.Label
		Me.cmdFldAppActualizeSrv = New System.Windows.Forms.Button
		Me.lblFoldersOther02 = New System.Windows.Forms.Label
		Me.lstFldAppSchemas = New System.Windows.Forms.ListBox
		Me.lblFoldersOther01 = New System.Windows.Forms.Label
		Me.lblFldAppServices = New System.Windows.Forms.Label
		Me.lstFldAppServices = New System.Windows.Forms.ListBox
		Me.lblFldAppTypes = New System.Windows.Forms.Label
		Me.lstFldAppApps = New System.Windows.Forms.ListBox
		Me.lblFldAppApps = New System.Windows.Forms.Label
		Me.lstFldAppTypes = New System.Windows.Forms.ListBox
		Me.lblFldAppHelp = New System.Windows.Forms.Label
		Me.pctFoldersOtherApps = New System.Windows.Forms.Panel
		Me.cmdFldAppSchemasRefr = New System.Windows.Forms.Button
		Me.cmdFldAppProtcsRefr = New System.Windows.Forms.Button
		Me.cmdFldAppProtcsEdit = New System.Windows.Forms.Button
		Me.cmdFldAppProtcsCreate = New System.Windows.Forms.Button
		Me.cmdFldAppTypesAdd = New System.Windows.Forms.Button
		Me.cmdFldAppProtcsRemove = New System.Windows.Forms.Button
		Me.cmdFldAppProtcsAdd = New System.Windows.Forms.Button
		Me.lstFldAppProtcs = New System.Windows.Forms.ListBox
		Me.lblFoldersOther03 = New System.Windows.Forms.Label
		Me.lblFldAppProtcs = New System.Windows.Forms.Label
		Me.cmdFldAppTypesRemove = New System.Windows.Forms.Button
		Me.cmdFldAppServicesRemove = New System.Windows.Forms.Button
		Me.cmdFldAppServicesAddWsdl = New System.Windows.Forms.Button
		Me.cmdFldAppAppsAdd = New System.Windows.Forms.Button
		Me.cmdFldAppAppsRemove = New System.Windows.Forms.Button
		Me.cmdFldAppSchemasRemove = New System.Windows.Forms.Button
		Me.cmdFldAppSchemasAdd = New System.Windows.Forms.Button
		Me.pctServerConfig = New System.Windows.Forms.Panel
		Me.lblSrvCfgDefLbl = New System.Windows.Forms.Label
		Me.lblSrvCfgDefVal = New System.Windows.Forms.Label
		Me.lblSrvCfgDescr = New System.Windows.Forms.Label
		Me.cmdSrvCfgGenerate = New System.Windows.Forms.Button
		Me.cmdSrvCfgWrite = New System.Windows.Forms.Button
		Me.lstSrvCfgList = New System.Windows.Forms.CheckedListBox
		Me.txtSrvCfgValue = New System.Windows.Forms.TextBox
		Me.lblSrvCfgName = New System.Windows.Forms.Label
		Me.lblSrvCfgHelp = New System.Windows.Forms.Label
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.pctIntraConfig = New System.Windows.Forms.Panel
		Me.lstIntrCfgList = New System.Windows.Forms.ListBox
		Me.lblIntrCfgDescr = New System.Windows.Forms.Label
		Me.cmdIntrCfgGenerate = New System.Windows.Forms.Button
		Me.cmdIntrCfgWrite = New System.Windows.Forms.Button
		Me.txtIntrCfgValue = New System.Windows.Forms.TextBox
		Me.lblIntrCfgName = New System.Windows.Forms.Label
		Me.lblIntrCfgHelp = New System.Windows.Forms.Label
		Me.pctCustUpdater = New System.Windows.Forms.Panel
		Me.chkCustUpdBetaV = New System.Windows.Forms.CheckBox
		Me.chkCustUpdAsTrBrArea = New System.Windows.Forms.CheckBox
		Me.chkCustUpdOff = New System.Windows.Forms.CheckBox
		Me.cmdCustUpdAddArea = New System.Windows.Forms.Button
		Me.lblCustUpdVersion = New System.Windows.Forms.Label
		Me.txtCustUpdVersion = New System.Windows.Forms.TextBox
		Me.lblCustUpdParamValue = New System.Windows.Forms.Label
		Me.txtCustUpdParamValue = New System.Windows.Forms.TextBox
		Me.cmdCustUpdRemoveParam = New System.Windows.Forms.Button
		Me.cmdCustUpdAddParam = New System.Windows.Forms.Button
		Me.lblCustUpdParam = New System.Windows.Forms.Label
		Me.cmbCustUpdParams = New System.Windows.Forms.ComboBox
		Me.cmdCustUpdRemoveArea = New System.Windows.Forms.Button
		Me.lblCustUpdName = New System.Windows.Forms.Label
		Me.txtCustUpdName = New System.Windows.Forms.TextBox
		Me.lblCustUpdArea = New System.Windows.Forms.Label
		Me.txtCustUpdArea = New System.Windows.Forms.TextBox
		Me.txtCustUpdDownUrl = New System.Windows.Forms.TextBox
		Me.lblCustUpdTargets = New System.Windows.Forms.Label
		Me.lstCustUpdList = New System.Windows.Forms.ListBox
		Me.lblCustUpdDescr = New System.Windows.Forms.Label
		Me.txtCustUpdTarget = New System.Windows.Forms.TextBox
		Me.lblCustUpdDownUrl = New System.Windows.Forms.Label
		Me.lblCustUpdHelp = New System.Windows.Forms.Label
		Me.pnlLinks.SuspendLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pctCompletSyntax.SuspendLayout()
		Me.pctPagesOther.SuspendLayout()
		Me.pctPagesNumbers.SuspendLayout()
		Me.pctPagesForms.SuspendLayout()
		Me.pctDatabase.SuspendLayout()
		Me.pctInitsArea.SuspendLayout()
		Me.pctInitsDocument.SuspendLayout()
		Me.pctCompletStop.SuspendLayout()
		Me.pctCustomer.SuspendLayout()
		Me.pctInitsElement.SuspendLayout()
		Me.pctFoldersServer.SuspendLayout()
		Me.pctInitsText.SuspendLayout()
		Me.pctInitsAction.SuspendLayout()
		Me.pctFoldersReplicator.SuspendLayout()
		Me.pctFoldersOtherApps.SuspendLayout()
		Me.pctServerConfig.SuspendLayout()
		Me.pctIntraConfig.SuspendLayout()
		Me.pctCustUpdater.SuspendLayout()
		Me.SuspendLayout()
		'
		'txtCmpOthStartXdsId
		'
		Me.txtCmpOthStartXdsId.AcceptsReturn = True
		Me.txtCmpOthStartXdsId.BackColor = System.Drawing.SystemColors.Window
		Me.txtCmpOthStartXdsId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCmpOthStartXdsId.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCmpOthStartXdsId.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCmpOthStartXdsId.Location = New System.Drawing.Point(264, 207)
		Me.txtCmpOthStartXdsId.MaxLength = 0
		Me.txtCmpOthStartXdsId.Name = "txtCmpOthStartXdsId"
		Me.txtCmpOthStartXdsId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCmpOthStartXdsId.Size = New System.Drawing.Size(81, 20)
		Me.txtCmpOthStartXdsId.TabIndex = 133
		Me.ToolTip1.SetToolTip(Me.txtCmpOthStartXdsId, "Jde o id, které bude v případě přidání segmentu v nové verzi použito jako první v " & _
				"řadě.")
		'
		'txtCrpNumberOfLevels
		'
		Me.txtCrpNumberOfLevels.AcceptsReturn = True
		Me.txtCrpNumberOfLevels.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpNumberOfLevels.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpNumberOfLevels.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpNumberOfLevels.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpNumberOfLevels.Location = New System.Drawing.Point(210, 99)
		Me.txtCrpNumberOfLevels.MaxLength = 0
		Me.txtCrpNumberOfLevels.Name = "txtCrpNumberOfLevels"
		Me.txtCrpNumberOfLevels.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpNumberOfLevels.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpNumberOfLevels.TabIndex = 217
		Me.ToolTip1.SetToolTip(Me.txtCrpNumberOfLevels, "Určuje maximální možný počet přístupových urovní použitých v aplikaci.")
		'
		'txtCrpOtherInitXItmShId
		'
		Me.txtCrpOtherInitXItmShId.AcceptsReturn = True
		Me.txtCrpOtherInitXItmShId.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpOtherInitXItmShId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpOtherInitXItmShId.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpOtherInitXItmShId.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpOtherInitXItmShId.Location = New System.Drawing.Point(210, 150)
		Me.txtCrpOtherInitXItmShId.MaxLength = 0
		Me.txtCrpOtherInitXItmShId.Name = "txtCrpOtherInitXItmShId"
		Me.txtCrpOtherInitXItmShId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpOtherInitXItmShId.Size = New System.Drawing.Size(117, 20)
		Me.txtCrpOtherInitXItmShId.TabIndex = 216
		Me.ToolTip1.SetToolTip(Me.txtCrpOtherInitXItmShId, "Nastavuje jméno proměnné Exchange použitou pro namapování jména odesilatele jako a" & _
				"utora přijatých e-mailů.")
		'
		'txtCrpSenderAddrMapping
		'
		Me.txtCrpSenderAddrMapping.AcceptsReturn = True
		Me.txtCrpSenderAddrMapping.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpSenderAddrMapping.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpSenderAddrMapping.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpSenderAddrMapping.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpSenderAddrMapping.Location = New System.Drawing.Point(210, 171)
		Me.txtCrpSenderAddrMapping.MaxLength = 0
		Me.txtCrpSenderAddrMapping.Name = "txtCrpSenderAddrMapping"
		Me.txtCrpSenderAddrMapping.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpSenderAddrMapping.Size = New System.Drawing.Size(169, 20)
		Me.txtCrpSenderAddrMapping.TabIndex = 215
		Me.ToolTip1.SetToolTip(Me.txtCrpSenderAddrMapping, "Nastavuje jméno proměnné Exchange použitou pro namapování adresy odesilatele jako" & _
				" autora přijatých e-mailů.")
		Me.txtCrpSenderAddrMapping.Visible = False
		'
		'txtCrpThousandSeparator
		'
		Me.txtCrpThousandSeparator.AcceptsReturn = True
		Me.txtCrpThousandSeparator.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpThousandSeparator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpThousandSeparator.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpThousandSeparator.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpThousandSeparator.Location = New System.Drawing.Point(184, 96)
		Me.txtCrpThousandSeparator.MaxLength = 0
		Me.txtCrpThousandSeparator.Name = "txtCrpThousandSeparator"
		Me.txtCrpThousandSeparator.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpThousandSeparator.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpThousandSeparator.TabIndex = 207
		Me.ToolTip1.SetToolTip(Me.txtCrpThousandSeparator, "Znak sloužící k oddělování trojic číslic v číslené hodnotě.")
		'
		'txtCrpCurrencyString
		'
		Me.txtCrpCurrencyString.AcceptsReturn = True
		Me.txtCrpCurrencyString.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpCurrencyString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpCurrencyString.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpCurrencyString.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpCurrencyString.Location = New System.Drawing.Point(184, 120)
		Me.txtCrpCurrencyString.MaxLength = 0
		Me.txtCrpCurrencyString.Name = "txtCrpCurrencyString"
		Me.txtCrpCurrencyString.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpCurrencyString.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpCurrencyString.TabIndex = 206
		Me.ToolTip1.SetToolTip(Me.txtCrpCurrencyString, "Znak nebo sekvence znaků, která se vkládá za hodnotu prvku jež má d-type currency " & _
				"(měna).")
		'
		'txtCrpStandCurrencyDecimLen
		'
		Me.txtCrpStandCurrencyDecimLen.AcceptsReturn = True
		Me.txtCrpStandCurrencyDecimLen.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpStandCurrencyDecimLen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpStandCurrencyDecimLen.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpStandCurrencyDecimLen.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpStandCurrencyDecimLen.Location = New System.Drawing.Point(432, 96)
		Me.txtCrpStandCurrencyDecimLen.MaxLength = 0
		Me.txtCrpStandCurrencyDecimLen.Name = "txtCrpStandCurrencyDecimLen"
		Me.txtCrpStandCurrencyDecimLen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpStandCurrencyDecimLen.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpStandCurrencyDecimLen.TabIndex = 205
		Me.ToolTip1.SetToolTip(Me.txtCrpStandCurrencyDecimLen, "Maximální povolený počet desetinných míst pro typ currency (měna).")
		'
		'txtCrpNumberLength
		'
		Me.txtCrpNumberLength.AcceptsReturn = True
		Me.txtCrpNumberLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpNumberLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpNumberLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpNumberLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpNumberLength.Location = New System.Drawing.Point(432, 120)
		Me.txtCrpNumberLength.MaxLength = 0
		Me.txtCrpNumberLength.Name = "txtCrpNumberLength"
		Me.txtCrpNumberLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpNumberLength.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpNumberLength.TabIndex = 204
		Me.ToolTip1.SetToolTip(Me.txtCrpNumberLength, "Maximální povolený počet celočíselných míst pro typ currency (měna).")
		'
		'txtCrpMaxVisibleRepeats
		'
		Me.txtCrpMaxVisibleRepeats.AcceptsReturn = True
		Me.txtCrpMaxVisibleRepeats.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpMaxVisibleRepeats.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpMaxVisibleRepeats.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpMaxVisibleRepeats.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpMaxVisibleRepeats.Location = New System.Drawing.Point(184, 120)
		Me.txtCrpMaxVisibleRepeats.MaxLength = 0
		Me.txtCrpMaxVisibleRepeats.Name = "txtCrpMaxVisibleRepeats"
		Me.txtCrpMaxVisibleRepeats.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpMaxVisibleRepeats.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpMaxVisibleRepeats.TabIndex = 180
		Me.ToolTip1.SetToolTip(Me.txtCrpMaxVisibleRepeats, "Výchozí hodnota při neurčení definicí, která specifikuje, kolik opakování segment" & _
				"u může být ve formuláři najednou viditelné.")
		'
		'txtCrpInputDigitLength
		'
		Me.txtCrpInputDigitLength.AcceptsReturn = True
		Me.txtCrpInputDigitLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpInputDigitLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpInputDigitLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpInputDigitLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpInputDigitLength.Location = New System.Drawing.Point(184, 168)
		Me.txtCrpInputDigitLength.MaxLength = 0
		Me.txtCrpInputDigitLength.Name = "txtCrpInputDigitLength"
		Me.txtCrpInputDigitLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpInputDigitLength.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpInputDigitLength.TabIndex = 184
		Me.ToolTip1.SetToolTip(Me.txtCrpInputDigitLength, "Udává délku jedné číslice v pixelech v kolonce čísla či měny formuláře; touto hodn" & _
				"otou se násobí počet viditelných čísel v jedné kolonce (vč. příp. znaků minus, o" & _
				"ddělovačů a měny).")
		'
		'txtCrpStandFieldLength
		'
		Me.txtCrpStandFieldLength.AcceptsReturn = True
		Me.txtCrpStandFieldLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpStandFieldLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpStandFieldLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpStandFieldLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpStandFieldLength.Location = New System.Drawing.Point(184, 192)
		Me.txtCrpStandFieldLength.MaxLength = 0
		Me.txtCrpStandFieldLength.Name = "txtCrpStandFieldLength"
		Me.txtCrpStandFieldLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpStandFieldLength.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpStandFieldLength.TabIndex = 186
		Me.ToolTip1.SetToolTip(Me.txtCrpStandFieldLength, "Udává standardní délku kolonky pokud není tato délka upřesněna (ve znacích)")
		'
		'txtCrpStandImgSize
		'
		Me.txtCrpStandImgSize.AcceptsReturn = True
		Me.txtCrpStandImgSize.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpStandImgSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpStandImgSize.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpStandImgSize.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpStandImgSize.Location = New System.Drawing.Point(432, 99)
		Me.txtCrpStandImgSize.MaxLength = 0
		Me.txtCrpStandImgSize.Name = "txtCrpStandImgSize"
		Me.txtCrpStandImgSize.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpStandImgSize.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpStandImgSize.TabIndex = 179
		Me.ToolTip1.SetToolTip(Me.txtCrpStandImgSize, "Udává standařdní velikost obrázku ve formuláři, pokud není v XDS uvedena. Tato j" & _
				"edna hodnota v případě neuvedení řídí šířku i výšku.")
		'
		'txtCrpLabelCharLength
		'
		Me.txtCrpLabelCharLength.AcceptsReturn = True
		Me.txtCrpLabelCharLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpLabelCharLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpLabelCharLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpLabelCharLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpLabelCharLength.Location = New System.Drawing.Point(184, 216)
		Me.txtCrpLabelCharLength.MaxLength = 0
		Me.txtCrpLabelCharLength.Name = "txtCrpLabelCharLength"
		Me.txtCrpLabelCharLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpLabelCharLength.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpLabelCharLength.TabIndex = 188
		Me.ToolTip1.SetToolTip(Me.txtCrpLabelCharLength, "Údaj důležitý pro výpočet délky kolonek ve formuláři - jde o převodní koeficient d" & _
				"élky jednoho znaku.")
		'
		'txtCrpStandTextAreaLength
		'
		Me.txtCrpStandTextAreaLength.AcceptsReturn = True
		Me.txtCrpStandTextAreaLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpStandTextAreaLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpStandTextAreaLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpStandTextAreaLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpStandTextAreaLength.Location = New System.Drawing.Point(184, 242)
		Me.txtCrpStandTextAreaLength.MaxLength = 0
		Me.txtCrpStandTextAreaLength.Name = "txtCrpStandTextAreaLength"
		Me.txtCrpStandTextAreaLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpStandTextAreaLength.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpStandTextAreaLength.TabIndex = 190
		Me.ToolTip1.SetToolTip(Me.txtCrpStandTextAreaLength, "Hodnota použitá při nezadání v XDS, jenž udává počet znaků na řádku textové oblas" & _
				"ti.")
		'
		'txtCrpStandTextAreaHeight
		'
		Me.txtCrpStandTextAreaHeight.AcceptsReturn = True
		Me.txtCrpStandTextAreaHeight.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpStandTextAreaHeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpStandTextAreaHeight.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpStandTextAreaHeight.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpStandTextAreaHeight.Location = New System.Drawing.Point(432, 75)
		Me.txtCrpStandTextAreaHeight.MaxLength = 0
		Me.txtCrpStandTextAreaHeight.Name = "txtCrpStandTextAreaHeight"
		Me.txtCrpStandTextAreaHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpStandTextAreaHeight.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpStandTextAreaHeight.TabIndex = 177
		Me.ToolTip1.SetToolTip(Me.txtCrpStandTextAreaHeight, "Hodnota použitá při nezadání v XDS, jenž udává počet viditelných textových řádků " & _
				"textové oblasti.")
		'
		'txtCrpMaxLabelRows
		'
		Me.txtCrpMaxLabelRows.AcceptsReturn = True
		Me.txtCrpMaxLabelRows.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpMaxLabelRows.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpMaxLabelRows.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpMaxLabelRows.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpMaxLabelRows.Location = New System.Drawing.Point(432, 123)
		Me.txtCrpMaxLabelRows.MaxLength = 0
		Me.txtCrpMaxLabelRows.Name = "txtCrpMaxLabelRows"
		Me.txtCrpMaxLabelRows.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpMaxLabelRows.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpMaxLabelRows.TabIndex = 181
		Me.ToolTip1.SetToolTip(Me.txtCrpMaxLabelRows, "Udává kolik může maximálně popisek (label) zabrat na formuláři řáků.")
		'
		'txtCrpFirstLabelLength
		'
		Me.txtCrpFirstLabelLength.AcceptsReturn = True
		Me.txtCrpFirstLabelLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpFirstLabelLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpFirstLabelLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpFirstLabelLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpFirstLabelLength.Location = New System.Drawing.Point(432, 147)
		Me.txtCrpFirstLabelLength.MaxLength = 0
		Me.txtCrpFirstLabelLength.Name = "txtCrpFirstLabelLength"
		Me.txtCrpFirstLabelLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpFirstLabelLength.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpFirstLabelLength.TabIndex = 183
		Me.ToolTip1.SetToolTip(Me.txtCrpFirstLabelLength, "Udává, jak může být max. dlouhý popisek (label) prvního prvku na řádku formuláře.")
		'
		'txtCrpMaxSelOptLength
		'
		Me.txtCrpMaxSelOptLength.AcceptsReturn = True
		Me.txtCrpMaxSelOptLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpMaxSelOptLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpMaxSelOptLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpMaxSelOptLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpMaxSelOptLength.Location = New System.Drawing.Point(432, 171)
		Me.txtCrpMaxSelOptLength.MaxLength = 0
		Me.txtCrpMaxSelOptLength.Name = "txtCrpMaxSelOptLength"
		Me.txtCrpMaxSelOptLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpMaxSelOptLength.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpMaxSelOptLength.TabIndex = 185
		Me.ToolTip1.SetToolTip(Me.txtCrpMaxSelOptLength, "Kontrolní omezení délky rozbalení u rozbalovací kolonky (údaj v počech řádků).")
		'
		'txtCrpFormsWidth
		'
		Me.txtCrpFormsWidth.AcceptsReturn = True
		Me.txtCrpFormsWidth.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpFormsWidth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpFormsWidth.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpFormsWidth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpFormsWidth.Location = New System.Drawing.Point(184, 96)
		Me.txtCrpFormsWidth.MaxLength = 0
		Me.txtCrpFormsWidth.Name = "txtCrpFormsWidth"
		Me.txtCrpFormsWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpFormsWidth.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpFormsWidth.TabIndex = 178
		Me.ToolTip1.SetToolTip(Me.txtCrpFormsWidth, "Nastavuje jednotnou šířku formulářů pro editaci dokumentů v bodech rozlišení obraz" & _
				"ovky")
		'
		'txtCrpAutoTxaCharLen
		'
		Me.txtCrpAutoTxaCharLen.AcceptsReturn = True
		Me.txtCrpAutoTxaCharLen.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpAutoTxaCharLen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpAutoTxaCharLen.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpAutoTxaCharLen.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpAutoTxaCharLen.Location = New System.Drawing.Point(432, 195)
		Me.txtCrpAutoTxaCharLen.MaxLength = 0
		Me.txtCrpAutoTxaCharLen.Name = "txtCrpAutoTxaCharLen"
		Me.txtCrpAutoTxaCharLen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpAutoTxaCharLen.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpAutoTxaCharLen.TabIndex = 187
		Me.ToolTip1.SetToolTip(Me.txtCrpAutoTxaCharLen, "Udává, kolik znaků se má odečítat z celkové délky jednoho řádku pro stanovení poče" & _
				"tu řádků v automaticky roztahované textové oblasti formuláře.")
		'
		'txtCrpInputCharLength
		'
		Me.txtCrpInputCharLength.AcceptsReturn = True
		Me.txtCrpInputCharLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtCrpInputCharLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtCrpInputCharLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCrpInputCharLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCrpInputCharLength.Location = New System.Drawing.Point(184, 144)
		Me.txtCrpInputCharLength.MaxLength = 0
		Me.txtCrpInputCharLength.Name = "txtCrpInputCharLength"
		Me.txtCrpInputCharLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCrpInputCharLength.Size = New System.Drawing.Size(65, 20)
		Me.txtCrpInputCharLength.TabIndex = 182
		Me.ToolTip1.SetToolTip(Me.txtCrpInputCharLength, "Udává délku jednoho znaku v pixelech v kolonce formuláře; touto hodnotou se násobí" & _
				" počet viditelných znaků v jedné kolonce.")
		'
		'txtDadMaxDbNameLen
		'
		Me.txtDadMaxDbNameLen.AcceptsReturn = True
		Me.txtDadMaxDbNameLen.BackColor = System.Drawing.Color.White
		Me.txtDadMaxDbNameLen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtDadMaxDbNameLen.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDadMaxDbNameLen.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDadMaxDbNameLen.Location = New System.Drawing.Point(240, 256)
		Me.txtDadMaxDbNameLen.MaxLength = 0
		Me.txtDadMaxDbNameLen.Name = "txtDadMaxDbNameLen"
		Me.txtDadMaxDbNameLen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDadMaxDbNameLen.Size = New System.Drawing.Size(65, 20)
		Me.txtDadMaxDbNameLen.TabIndex = 172
		Me.ToolTip1.SetToolTip(Me.txtDadMaxDbNameLen, "Omezení dané SQL Serverem určuje, jak mohou být názvy array a field (pro tvorbu ta" & _
				"bulek a polí) max. dlouhé.")
		'
		'txtDadStartNumber
		'
		Me.txtDadStartNumber.AcceptsReturn = True
		Me.txtDadStartNumber.BackColor = System.Drawing.SystemColors.Window
		Me.txtDadStartNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtDadStartNumber.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDadStartNumber.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDadStartNumber.Location = New System.Drawing.Point(240, 148)
		Me.txtDadStartNumber.MaxLength = 0
		Me.txtDadStartNumber.Name = "txtDadStartNumber"
		Me.txtDadStartNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDadStartNumber.Size = New System.Drawing.Size(77, 20)
		Me.txtDadStartNumber.TabIndex = 160
		Me.ToolTip1.SetToolTip(Me.txtDadStartNumber, resources.GetString("txtDadStartNumber.ToolTip"))
		'
		'txtDadMaxCharLength
		'
		Me.txtDadMaxCharLength.AcceptsReturn = True
		Me.txtDadMaxCharLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtDadMaxCharLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtDadMaxCharLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDadMaxCharLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDadMaxCharLength.Location = New System.Drawing.Point(240, 176)
		Me.txtDadMaxCharLength.MaxLength = 0
		Me.txtDadMaxCharLength.Name = "txtDadMaxCharLength"
		Me.txtDadMaxCharLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDadMaxCharLength.Size = New System.Drawing.Size(57, 20)
		Me.txtDadMaxCharLength.TabIndex = 162
		Me.ToolTip1.SetToolTip(Me.txtDadMaxCharLength, "ontrolní nastavení dané databází, které říká, jakou maximální možnou délku mohou " & _
				"mít prvky datového typu CHAR[ACTER]")
		'
		'txtDadMaxVarcLength
		'
		Me.txtDadMaxVarcLength.AcceptsReturn = True
		Me.txtDadMaxVarcLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtDadMaxVarcLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtDadMaxVarcLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDadMaxVarcLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDadMaxVarcLength.Location = New System.Drawing.Point(240, 216)
		Me.txtDadMaxVarcLength.MaxLength = 0
		Me.txtDadMaxVarcLength.Name = "txtDadMaxVarcLength"
		Me.txtDadMaxVarcLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDadMaxVarcLength.Size = New System.Drawing.Size(57, 20)
		Me.txtDadMaxVarcLength.TabIndex = 166
		Me.ToolTip1.SetToolTip(Me.txtDadMaxVarcLength, "Kontrolní nastavení dané databází, které říká, jakou maximální možnou délku mohou " & _
				"mít prvky datového typu VARC[HAR].")
		'
		'txtDadMaxTextLength
		'
		Me.txtDadMaxTextLength.AcceptsReturn = True
		Me.txtDadMaxTextLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtDadMaxTextLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtDadMaxTextLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDadMaxTextLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDadMaxTextLength.Location = New System.Drawing.Point(240, 196)
		Me.txtDadMaxTextLength.MaxLength = 0
		Me.txtDadMaxTextLength.Name = "txtDadMaxTextLength"
		Me.txtDadMaxTextLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDadMaxTextLength.Size = New System.Drawing.Size(57, 20)
		Me.txtDadMaxTextLength.TabIndex = 164
		Me.ToolTip1.SetToolTip(Me.txtDadMaxTextLength, "Kontrolní nastavení dané databází, které říká, jakou maximální možnou délku mohou " & _
				"mít prvky datového typu TEXT.")
		'
		'txtDadInserBefTabName
		'
		Me.txtDadInserBefTabName.AcceptsReturn = True
		Me.txtDadInserBefTabName.BackColor = System.Drawing.SystemColors.Window
		Me.txtDadInserBefTabName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtDadInserBefTabName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDadInserBefTabName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDadInserBefTabName.Location = New System.Drawing.Point(456, 176)
		Me.txtDadInserBefTabName.MaxLength = 0
		Me.txtDadInserBefTabName.Name = "txtDadInserBefTabName"
		Me.txtDadInserBefTabName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDadInserBefTabName.Size = New System.Drawing.Size(57, 20)
		Me.txtDadInserBefTabName.TabIndex = 168
		Me.ToolTip1.SetToolTip(Me.txtDadInserBefTabName, "Tento text bude vkládán před jména tabulek ve všech generovaných dotazech.")
		'
		'txtDadInserAftTabName
		'
		Me.txtDadInserAftTabName.AcceptsReturn = True
		Me.txtDadInserAftTabName.BackColor = System.Drawing.SystemColors.Window
		Me.txtDadInserAftTabName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtDadInserAftTabName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDadInserAftTabName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDadInserAftTabName.Location = New System.Drawing.Point(456, 196)
		Me.txtDadInserAftTabName.MaxLength = 0
		Me.txtDadInserAftTabName.Name = "txtDadInserAftTabName"
		Me.txtDadInserAftTabName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDadInserAftTabName.Size = New System.Drawing.Size(57, 20)
		Me.txtDadInserAftTabName.TabIndex = 170
		Me.ToolTip1.SetToolTip(Me.txtDadInserAftTabName, "Tento text bude vkládán před jména tabulek ve všech generovaných dotazech.")
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(410, 198)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(48, 13)
		Me.Label5.TabIndex = 169
		Me.Label5.Text = " - za tab."
		Me.ToolTip1.SetToolTip(Me.Label5, "Tento suffix je vyžadován pro správné fungování serveru a přístupu k datům. Při j" & _
				"eho neplatném nastavení budo generované dotazy nefunkční.")
		'
		'chkCmpOthIconsBySource
		'
		Me.chkCmpOthIconsBySource.AutoSize = True
		Me.chkCmpOthIconsBySource.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpOthIconsBySource.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpOthIconsBySource.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpOthIconsBySource.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpOthIconsBySource.Location = New System.Drawing.Point(271, 127)
		Me.chkCmpOthIconsBySource.Name = "chkCmpOthIconsBySource"
		Me.chkCmpOthIconsBySource.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpOthIconsBySource.Size = New System.Drawing.Size(226, 17)
		Me.chkCmpOthIconsBySource.TabIndex = 226
		Me.chkCmpOthIconsBySource.Text = "chybějící ikony oblastí dle zdrojového typu"
		Me.ToolTip1.SetToolTip(Me.chkCmpOthIconsBySource, "Pokud použijete tuto volbu, budou se u oblastí, kde není uvedena ikona, ale tyto " & _
				"oblasti jsou výběrovými uzly jiného dokumentu nastaví se ikona na odkaz ikony ce" & _
				"lého zdrojového dokumentu.")
		Me.chkCmpOthIconsBySource.UseVisualStyleBackColor = False
		'
		'txtInvArRepBhv
		'
		Me.txtInvArRepBhv.AcceptsReturn = True
		Me.txtInvArRepBhv.BackColor = System.Drawing.Color.White
		Me.txtInvArRepBhv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtInvArRepBhv.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtInvArRepBhv.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtInvArRepBhv.Location = New System.Drawing.Point(368, 58)
		Me.txtInvArRepBhv.MaxLength = 0
		Me.txtInvArRepBhv.Multiline = True
		Me.txtInvArRepBhv.Name = "txtInvArRepBhv"
		Me.txtInvArRepBhv.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtInvArRepBhv.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtInvArRepBhv.Size = New System.Drawing.Size(132, 37)
		Me.txtInvArRepBhv.TabIndex = 78
		Me.ToolTip1.SetToolTip(Me.txtInvArRepBhv, "Město či obec kde firma sídlí (nikoli dle korespondenční adresy)")
		'
		'chkInvDcGappy
		'
		Me.chkInvDcGappy.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkInvDcGappy.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkInvDcGappy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkInvDcGappy.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkInvDcGappy.Location = New System.Drawing.Point(272, 64)
		Me.chkInvDcGappy.Name = "chkInvDcGappy"
		Me.chkInvDcGappy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkInvDcGappy.Size = New System.Drawing.Size(181, 17)
		Me.chkInvDcGappy.TabIndex = 94
		Me.chkInvDcGappy.Text = "Mezery v pdk řadě (gappy)"
		Me.ToolTip1.SetToolTip(Me.chkInvDcGappy, "Při zatržení této volby budou dokumenty umožňovat mezery mezi pdk uložených dokum" & _
				"entů při potížích s uložením (není-li uvedeno jinak).")
		Me.chkInvDcGappy.UseVisualStyleBackColor = False
		'
		'chkCmpStpRepBehOnNoneRep
		'
		Me.chkCmpStpRepBehOnNoneRep.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpRepBehOnNoneRep.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpRepBehOnNoneRep.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpRepBehOnNoneRep.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpRepBehOnNoneRep.Location = New System.Drawing.Point(278, 112)
		Me.chkCmpStpRepBehOnNoneRep.Name = "chkCmpStpRepBehOnNoneRep"
		Me.chkCmpStpRepBehOnNoneRep.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpRepBehOnNoneRep.Size = New System.Drawing.Size(225, 17)
		Me.chkCmpStpRepBehOnNoneRep.TabIndex = 225
		Me.chkCmpStpRepBehOnNoneRep.Text = "při výskytu repeat-behavior u neopak. seg."
		Me.ToolTip1.SetToolTip(Me.chkCmpStpRepBehOnNoneRep, "Zastaví kompletaci v případě, že byla vyplněna vlastnost repeat behaviour u segme" & _
				"ntu, který není opakovatelný. Není-li zvolena r-b je u neopak. ignorováno.")
		Me.chkCmpStpRepBehOnNoneRep.UseVisualStyleBackColor = False
		'
		'chkCmpStpEmptyBasedOn
		'
		Me.chkCmpStpEmptyBasedOn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpEmptyBasedOn.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpEmptyBasedOn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpEmptyBasedOn.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpEmptyBasedOn.Location = New System.Drawing.Point(45, 72)
		Me.chkCmpStpEmptyBasedOn.Name = "chkCmpStpEmptyBasedOn"
		Me.chkCmpStpEmptyBasedOn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCmpStpEmptyBasedOn.Size = New System.Drawing.Size(185, 17)
		Me.chkCmpStpEmptyBasedOn.TabIndex = 129
		Me.chkCmpStpEmptyBasedOn.Text = "prázdné based-on (založeno-na)"
		Me.ToolTip1.SetToolTip(Me.chkCmpStpEmptyBasedOn, "zastavit tvorbu, pokud narazí na prázdný parametr based-on (tj. based-on="""")")
		Me.chkCmpStpEmptyBasedOn.UseVisualStyleBackColor = False
		'
		'chkCmpStpDuplicateSecCode
		'
		Me.chkCmpStpDuplicateSecCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.chkCmpStpDuplicateSecCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCmpStpDuplicateSecCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkCmpStpDuplicateSecCode.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkCmpStpDuplicateSecCode.Location = New System.Drawing.Point(45, 152)
		Me.chkCmpStpDuplicateSecCode.Name = "chkCmpStpDuplicateSecCode"
		Me.chkCmpStpDuplicateSecCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		InitializeComponentPart2()
		InitializeComponentPart3()
		InitializeComponentPart4()
		InitializeComponentPart5()
		InitializeComponentPart6()
	End Sub
#End Region 
End Class
