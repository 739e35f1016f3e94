Partial Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    Public WithEvents _txtPropValue_12 As TextBox
    Public WithEvents _txtPropName_12 As TextBox
    Public WithEvents _txtPropValue_11 As TextBox
    Public WithEvents _txtPropName_11 As TextBox
    Public WithEvents _txtPropValue_10 As TextBox
    Public WithEvents _txtPropName_10 As TextBox
    Public WithEvents _txtPropValue_9 As TextBox
    Public WithEvents _txtPropName_9 As TextBox
    Public WithEvents _txtPropValue_8 As TextBox
    Public WithEvents _txtPropName_8 As TextBox
    Public WithEvents _txtPropValue_7 As TextBox
    Public WithEvents _txtPropName_7 As TextBox
    Public WithEvents _txtPropValue_6 As TextBox
    Public WithEvents _txtPropName_6 As TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pctHideAll = New System.Windows.Forms.Panel()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.pctAlert = New System.Windows.Forms.Panel()
        Me.lblAlert = New System.Windows.Forms.Label()
        Me.pctAddItem = New System.Windows.Forms.Panel()
        Me.imgAddIcon = New System.Windows.Forms.PictureBox()
        Me.imgAddIcon2 = New System.Windows.Forms.PictureBox()
        Me.lblAddTitle = New System.Windows.Forms.Label()
        Me.lblAddType = New System.Windows.Forms.Label()
        Me.cmbAddType = New System.Windows.Forms.ComboBox()
        Me.lblAddDelim = New System.Windows.Forms.Label()
        Me.lblAddLabel = New System.Windows.Forms.Label()
        Me.txtAddLabel = New System.Windows.Forms.TextBox()
        Me.lblAddName = New System.Windows.Forms.Label()
        Me.txtAddName = New System.Windows.Forms.TextBox()
        Me.cmdAddInsert = New System.Windows.Forms.Button()
        Me.cmdAddAppend = New System.Windows.Forms.Button()
        Me.cmdAddCancel = New System.Windows.Forms.Button()
        Me.txtQkoItemDescr = New System.Windows.Forms.TextBox()
        Me.lstQuickOffer = New System.Windows.Forms.ListBox()
        Me.pctPropHelp = New System.Windows.Forms.Panel()
        Me.webPropHelp = New System.Windows.Forms.WebBrowser()
        Me.pctDefinitions = New System.Windows.Forms.Panel()
        Me.webDefinitions = New System.Windows.Forms.WebBrowser()
        Me.pctChildren = New System.Windows.Forms.Panel()
        Me.lblChdCaption = New System.Windows.Forms.Label()
        Me.imgChdUp = New System.Windows.Forms.PictureBox()
        Me.imgChdDown = New System.Windows.Forms.PictureBox()
        Me.lstChdList = New System.Windows.Forms.ListBox()
        Me.pctItemArrows = New System.Windows.Forms.PictureBox()
        Me.lblActDefRef = New System.Windows.Forms.Label()
        Me.lblRedTest = New System.Windows.Forms.Label()
        Me.pctMainMenu = New System.Windows.Forms.Panel()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuMainFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileNewSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileNewXds = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileNewAction = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenWizard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenXds = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenRestore = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenAction = New System.Windows.Forms.ToolStripMenuItem()
        Me.tss01 = New System.Windows.Forms.ToolStripSeparator()
        Me.mniMainFileOpenXds00 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenXds01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenXds02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenXds03 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenXds04 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenXds05 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenXds06 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileOpenXds07 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileSaveSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileSaveXds = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainFileSaveAllXds = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mniMainFileCancel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mniMainFileStandby = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMainIns = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsTemp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsTempElement = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsTempArea = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsTempDocument = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsDef = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsDefGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsDefDocument = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsDefInterface = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsServiceNd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsSibling = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainInsChild = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMainTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainToolsRun = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainToolsErrors = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainToolsTransmisMapp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainToolsAnalyse = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mniMainToolsSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMainHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMainHelpContext = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMainHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tstMainTools = New System.Windows.Forms.ToolStrip()
        Me.tsbMainTosuperior = New System.Windows.Forms.ToolStripButton()
        Me.tsbMainBackward = New System.Windows.Forms.ToolStripButton()
        Me.tsbMainForward = New System.Windows.Forms.ToolStripButton()
        Me.ttxDefName = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbMainUndo = New System.Windows.Forms.ToolStripButton()
        Me.tsbMainRedo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbMainOpen = New System.Windows.Forms.ToolStripSplitButton()
        Me.tsmMainOpenXds00 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMainOpenXds01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMainOpenXds02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMainOpenXds03 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMainOpenXds04 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMainOpenXds05 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMainOpenXds06 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMainOpenXds07 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbMainSave = New System.Windows.Forms.ToolStripSplitButton()
        Me.tsmMainSaveXds = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMainSaveAllXds = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbMainRun = New System.Windows.Forms.ToolStripButton()
        Me.tsbMainErrors = New System.Windows.Forms.ToolStripButton()
        Me.tsbMainAnalyse = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbMainGoToRef = New System.Windows.Forms.ToolStripButton()
        Me.tsbMainCloned = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbMainHelp = New System.Windows.Forms.ToolStripButton()
        Me.tsbMainStandby = New System.Windows.Forms.ToolStripButton()
        Me.pctProperts = New System.Windows.Forms.Panel()
        Me.pctPropHelpRef = New System.Windows.Forms.Panel()
        Me.imgItemHelp = New System.Windows.Forms.PictureBox()
        Me.pctPropGoToRef = New System.Windows.Forms.Panel()
        Me.imgPropGoToRef = New System.Windows.Forms.PictureBox()
        Me.txtPropSyntaxHelp = New System.Windows.Forms.TextBox()
        Me.lblTop = New System.Windows.Forms.Label()
        Me.imgAddSibling = New System.Windows.Forms.PictureBox()
        Me.lblAddSibling = New System.Windows.Forms.Label()
        Me.imgAddChild = New System.Windows.Forms.PictureBox()
        Me.lblAddChild = New System.Windows.Forms.Label()
        Me.imgAddItem = New System.Windows.Forms.PictureBox()
        Me.lblAddItem = New System.Windows.Forms.Label()
        Me.imgRemovItem = New System.Windows.Forms.PictureBox()
        Me.lblRemoveItem = New System.Windows.Forms.Label()
        Me.pnlTip = New System.Windows.Forms.Panel()
        Me.lblTip = New System.Windows.Forms.Label()
        Me.lblParentCaption = New System.Windows.Forms.Label()
        Me._txtPropName_0 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_0 = New System.Windows.Forms.TextBox()
        Me._txtPropName_1 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_1 = New System.Windows.Forms.TextBox()
        Me._txtPropName_2 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_2 = New System.Windows.Forms.TextBox()
        Me._txtPropName_3 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_3 = New System.Windows.Forms.TextBox()
        Me._txtPropName_4 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_4 = New System.Windows.Forms.TextBox()
        Me._txtPropName_5 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_5 = New System.Windows.Forms.TextBox()
        Me._txtPropName_6 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_6 = New System.Windows.Forms.TextBox()
        Me._txtPropName_7 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_7 = New System.Windows.Forms.TextBox()
        Me._txtPropName_8 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_8 = New System.Windows.Forms.TextBox()
        Me._txtPropName_9 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_9 = New System.Windows.Forms.TextBox()
        Me._txtPropName_10 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_10 = New System.Windows.Forms.TextBox()
        Me._txtPropName_11 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_11 = New System.Windows.Forms.TextBox()
        Me._txtPropName_12 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_12 = New System.Windows.Forms.TextBox()
        Me._txtPropName_13 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_13 = New System.Windows.Forms.TextBox()
        Me._txtPropName_14 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_14 = New System.Windows.Forms.TextBox()
        Me._txtPropName_15 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_15 = New System.Windows.Forms.TextBox()
        Me._txtPropName_16 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_16 = New System.Windows.Forms.TextBox()
        Me._txtPropName_17 = New System.Windows.Forms.TextBox()
        Me._txtPropValue_17 = New System.Windows.Forms.TextBox()
        Me.pctBottomInfo = New System.Windows.Forms.Panel()
        Me.lblRefCapt = New System.Windows.Forms.Label()
        Me.txtSegmentRef = New System.Windows.Forms.TextBox()
        Me.lblDescrCapt = New System.Windows.Forms.Label()
        Me.txtSegmentDescr = New System.Windows.Forms.TextBox()
        Me.imgViewInCompl = New System.Windows.Forms.PictureBox()
        Me.pctSiblings = New System.Windows.Forms.Panel()
        Me.lblSblCaption = New System.Windows.Forms.Label()
        Me.imgSblUp = New System.Windows.Forms.PictureBox()
        Me.imgSblDown = New System.Windows.Forms.PictureBox()
        Me.lstSblList = New System.Windows.Forms.ListBox()
        Me.pctChanged = New System.Windows.Forms.Panel()
        Me.lblChgCaption = New System.Windows.Forms.Label()
        Me.imgChgUp = New System.Windows.Forms.PictureBox()
        Me.imgChgDown = New System.Windows.Forms.PictureBox()
        Me.lstChgList = New System.Windows.Forms.ListBox()
        Me.chkChgDefsOnly = New System.Windows.Forms.CheckBox()
        Me.pctFound = New System.Windows.Forms.Panel()
        Me.lblFndCaption = New System.Windows.Forms.Label()
        Me.imgFndUp = New System.Windows.Forms.PictureBox()
        Me.imgFndDown = New System.Windows.Forms.PictureBox()
        Me.lstFndList = New System.Windows.Forms.ListBox()
        Me.pctFndTools = New System.Windows.Forms.Panel()
        Me.txtFndXPath = New System.Windows.Forms.TextBox()
        Me.txtFndValue = New System.Windows.Forms.ComboBox()
        Me.lblFnd2 = New System.Windows.Forms.Label()
        Me.txtFndPropName = New System.Windows.Forms.ComboBox()
        Me.chkFndInDef = New System.Windows.Forms.CheckBox()
        Me.imgFndGo = New System.Windows.Forms.PictureBox()
        Me.imgFndExtend = New System.Windows.Forms.PictureBox()
        Me.lblFnd3 = New System.Windows.Forms.Label()
        Me.txtFndReplaceVal = New System.Windows.Forms.ComboBox()
        Me.imgFndReplace = New System.Windows.Forms.PictureBox()
        Me.pctBookmarks = New System.Windows.Forms.Panel()
        Me.lblBkmCaption = New System.Windows.Forms.Label()
        Me.imgBkmUp = New System.Windows.Forms.PictureBox()
        Me.imgBkmDown = New System.Windows.Forms.PictureBox()
        Me.lstBkmList = New System.Windows.Forms.ListBox()
        Me.imgBkmRemoveAll = New System.Windows.Forms.PictureBox()
        Me.lblDsgSetRef = New System.Windows.Forms.Label()
        Me.cmnSegments = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiSegmentsInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiSegmentsBook = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSegmentsBookAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiSegmentsMoveTo = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSegmentsMoveToLabel = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSegmentsDuplicate = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSegmentsCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSegmentsCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSegmentsPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiSegmentsRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSegmentsRemoveAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnBookmarks = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiBookmarksCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiBookmarksCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiBookmarksCutAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiBookmarksCopyAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiBookmarksRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiBookmarksRemoveAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrTimeouting = New System.Windows.Forms.Timer(Me.components)
        Me.tmrSaving = New System.Windows.Forms.Timer(Me.components)
        Me.fmrFileChecker = New System.Windows.Forms.Timer(Me.components)
        Me.pctHideAll.SuspendLayout()
        Me.pctAlert.SuspendLayout()
        Me.pctAddItem.SuspendLayout()
        Me.pctPropHelp.SuspendLayout()
        Me.pctDefinitions.SuspendLayout()
        Me.pctChildren.SuspendLayout()
        Me.pctMainMenu.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.tstMainTools.SuspendLayout()
        Me.pctProperts.SuspendLayout()
        Me.pctPropHelpRef.SuspendLayout()
        Me.pctPropGoToRef.SuspendLayout()
        Me.pnlTip.SuspendLayout()
        Me.pctBottomInfo.SuspendLayout()
        Me.pctSiblings.SuspendLayout()
        Me.pctChanged.SuspendLayout()
        Me.pctFound.SuspendLayout()
        Me.pctFndTools.SuspendLayout()
        Me.pctBookmarks.SuspendLayout()
        Me.cmnSegments.SuspendLayout()
        Me.cmnBookmarks.SuspendLayout()
        CType(Me.imgAddIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgAddIcon2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgChdUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgChdDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctItemArrows, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgItemHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgPropGoToRef, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgAddSibling, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgAddChild, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgAddItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgRemovItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgViewInCompl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgSblUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgSblDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgChgUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgChgDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgFndUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgFndDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgFndGo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgFndExtend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgFndReplace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgBkmUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgBkmDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgBkmRemoveAll, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pctHideAll
        '
        Me.pctHideAll.Controls.Add(Me.lblLoading)
        Me.pctHideAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pctHideAll.Location = New System.Drawing.Point(0, 0)
        Me.pctHideAll.Name = "pctHideAll"
        Me.pctHideAll.Size = New System.Drawing.Size(1184, 761)
        Me.pctHideAll.TabIndex = 0
        '
        'lblLoading
        '
        Me.lblLoading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLoading.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblLoading.Location = New System.Drawing.Point(0, 0)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(1184, 761)
        Me.lblLoading.TabIndex = 0
        Me.lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pctAlert
        '
        Me.pctAlert.Controls.Add(Me.lblAlert)
        Me.pctAlert.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pctAlert.Location = New System.Drawing.Point(420, 300)
        Me.pctAlert.Name = "pctAlert"
        Me.pctAlert.Size = New System.Drawing.Size(341, 85)
        Me.pctAlert.TabIndex = 1
        Me.pctAlert.Visible = False
        '
        'lblAlert
        '
        Me.lblAlert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAlert.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblAlert.Location = New System.Drawing.Point(0, 0)
        Me.lblAlert.Name = "lblAlert"
        Me.lblAlert.Size = New System.Drawing.Size(339, 83)
        Me.lblAlert.TabIndex = 0
        Me.lblAlert.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pctAddItem
        '
        Me.pctAddItem.Controls.Add(Me.imgAddIcon)
        Me.pctAddItem.Controls.Add(Me.imgAddIcon2)
        Me.pctAddItem.Controls.Add(Me.lblAddTitle)
        Me.pctAddItem.Controls.Add(Me.lblAddType)
        Me.pctAddItem.Controls.Add(Me.cmbAddType)
        Me.pctAddItem.Controls.Add(Me.lblAddDelim)
        Me.pctAddItem.Controls.Add(Me.lblAddLabel)
        Me.pctAddItem.Controls.Add(Me.txtAddLabel)
        Me.pctAddItem.Controls.Add(Me.lblAddName)
        Me.pctAddItem.Controls.Add(Me.txtAddName)
        Me.pctAddItem.Controls.Add(Me.cmdAddInsert)
        Me.pctAddItem.Controls.Add(Me.cmdAddAppend)
        Me.pctAddItem.Controls.Add(Me.cmdAddCancel)
        Me.pctAddItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pctAddItem.Location = New System.Drawing.Point(400, 150)
        Me.pctAddItem.Name = "pctAddItem"
        Me.pctAddItem.Size = New System.Drawing.Size(270, 190)
        Me.pctAddItem.TabIndex = 2
        Me.pctAddItem.Visible = False
        '
        'imgAddIcon
        '
        Me.imgAddIcon.TabStop = False
        Me.imgAddIcon.Location = New System.Drawing.Point(2, 4)
        Me.imgAddIcon.Name = "imgAddIcon"
        Me.imgAddIcon.Size = New System.Drawing.Size(16, 16)
        '
        'imgAddIcon2
        '
        Me.imgAddIcon2.TabStop = False
        Me.imgAddIcon2.Location = New System.Drawing.Point(250, 4)
        Me.imgAddIcon2.Name = "imgAddIcon2"
        Me.imgAddIcon2.Size = New System.Drawing.Size(16, 16)
        Me.imgAddIcon2.Visible = False
        '
        'lblAddTitle
        '
        Me.lblAddTitle.Location = New System.Drawing.Point(22, 4)
        Me.lblAddTitle.Name = "lblAddTitle"
        Me.lblAddTitle.Size = New System.Drawing.Size(224, 16)
        Me.lblAddTitle.TabIndex = 0
        '
        'lblAddType
        '
        Me.lblAddType.Location = New System.Drawing.Point(4, 30)
        Me.lblAddType.Name = "lblAddType"
        Me.lblAddType.Size = New System.Drawing.Size(80, 15)
        Me.lblAddType.TabIndex = 1
        '
        'cmbAddType
        '
        Me.cmbAddType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAddType.FormattingEnabled = True
        Me.cmbAddType.Location = New System.Drawing.Point(88, 27)
        Me.cmbAddType.Name = "cmbAddType"
        Me.cmbAddType.Size = New System.Drawing.Size(174, 21)
        Me.cmbAddType.TabIndex = 2
        '
        'lblAddDelim
        '
        Me.lblAddDelim.Location = New System.Drawing.Point(4, 54)
        Me.lblAddDelim.Name = "lblAddDelim"
        Me.lblAddDelim.Size = New System.Drawing.Size(258, 15)
        Me.lblAddDelim.TabIndex = 3
        '
        'lblAddLabel
        '
        Me.lblAddLabel.Location = New System.Drawing.Point(4, 78)
        Me.lblAddLabel.Name = "lblAddLabel"
        Me.lblAddLabel.Size = New System.Drawing.Size(80, 15)
        Me.lblAddLabel.TabIndex = 4
        '
        'txtAddLabel
        '
        Me.txtAddLabel.Location = New System.Drawing.Point(88, 75)
        Me.txtAddLabel.Name = "txtAddLabel"
        Me.txtAddLabel.Size = New System.Drawing.Size(174, 20)
        Me.txtAddLabel.TabIndex = 5
        '
        'lblAddName
        '
        Me.lblAddName.Location = New System.Drawing.Point(4, 104)
        Me.lblAddName.Name = "lblAddName"
        Me.lblAddName.Size = New System.Drawing.Size(80, 15)
        Me.lblAddName.TabIndex = 6
        '
        'txtAddName
        '
        Me.txtAddName.Location = New System.Drawing.Point(88, 101)
        Me.txtAddName.Name = "txtAddName"
        Me.txtAddName.Size = New System.Drawing.Size(174, 20)
        Me.txtAddName.TabIndex = 7
        '
        'cmdAddInsert
        '
        Me.cmdAddInsert.Location = New System.Drawing.Point(4, 155)
        Me.cmdAddInsert.Name = "cmdAddInsert"
        Me.cmdAddInsert.Size = New System.Drawing.Size(82, 25)
        Me.cmdAddInsert.TabIndex = 8
        '
        'cmdAddAppend
        '
        Me.cmdAddAppend.Location = New System.Drawing.Point(92, 155)
        Me.cmdAddAppend.Name = "cmdAddAppend"
        Me.cmdAddAppend.Size = New System.Drawing.Size(82, 25)
        Me.cmdAddAppend.TabIndex = 9
        '
        'cmdAddCancel
        '
        Me.cmdAddCancel.Location = New System.Drawing.Point(180, 155)
        Me.cmdAddCancel.Name = "cmdAddCancel"
        Me.cmdAddCancel.Size = New System.Drawing.Size(82, 25)
        Me.cmdAddCancel.TabIndex = 10
        '
        'txtQkoItemDescr
        '
        Me.txtQkoItemDescr.Multiline = True
        Me.txtQkoItemDescr.ReadOnly = True
        Me.txtQkoItemDescr.Location = New System.Drawing.Point(300, 350)
        Me.txtQkoItemDescr.Name = "txtQkoItemDescr"
        Me.txtQkoItemDescr.Size = New System.Drawing.Size(250, 36)
        Me.txtQkoItemDescr.TabIndex = 3
        Me.txtQkoItemDescr.Visible = False
        '
        'lstQuickOffer
        '
        Me.lstQuickOffer.IntegralHeight = False
        Me.lstQuickOffer.FormattingEnabled = True
        Me.lstQuickOffer.Location = New System.Drawing.Point(300, 200)
        Me.lstQuickOffer.Name = "lstQuickOffer"
        Me.lstQuickOffer.Size = New System.Drawing.Size(250, 147)
        Me.lstQuickOffer.TabIndex = 4
        Me.lstQuickOffer.Visible = False
        '
        'pctPropHelp
        '
        Me.pctPropHelp.Controls.Add(Me.webPropHelp)
        Me.pctPropHelp.Location = New System.Drawing.Point(216, 400)
        Me.pctPropHelp.Name = "pctPropHelp"
        Me.pctPropHelp.Size = New System.Drawing.Size(750, 196)
        Me.pctPropHelp.TabIndex = 5
        Me.pctPropHelp.Visible = False
        '
        'webPropHelp
        '
        Me.webPropHelp.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webPropHelp.Location = New System.Drawing.Point(-1, -1)
        Me.webPropHelp.Name = "webPropHelp"
        Me.webPropHelp.Size = New System.Drawing.Size(752, 198)
        Me.webPropHelp.TabIndex = 0
        '
        'pctDefinitions
        '
        Me.pctDefinitions.Controls.Add(Me.webDefinitions)
        Me.pctDefinitions.Location = New System.Drawing.Point(0, 56)
        Me.pctDefinitions.Name = "pctDefinitions"
        Me.pctDefinitions.Size = New System.Drawing.Size(370, 620)
        Me.pctDefinitions.TabIndex = 6
        Me.pctDefinitions.Visible = False
        '
        'webDefinitions
        '
        Me.webDefinitions.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webDefinitions.Location = New System.Drawing.Point(0, 0)
        Me.webDefinitions.Name = "webDefinitions"
        Me.webDefinitions.Size = New System.Drawing.Size(370, 620)
        Me.webDefinitions.TabIndex = 0
        '
        'pctChildren
        '
        Me.pctChildren.Controls.Add(Me.imgChdUp)
        Me.pctChildren.Controls.Add(Me.imgChdDown)
        Me.pctChildren.Controls.Add(Me.lstChdList)
        Me.pctChildren.Controls.Add(Me.lblChdCaption)
        Me.pctChildren.Location = New System.Drawing.Point(972, 420)
        Me.pctChildren.Name = "pctChildren"
        Me.pctChildren.Size = New System.Drawing.Size(200, 256)
        Me.pctChildren.TabIndex = 7
        '
        'lblChdCaption
        '
        Me.lblChdCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblChdCaption.Name = "lblChdCaption"
        Me.lblChdCaption.Size = New System.Drawing.Size(208, 15)
        Me.lblChdCaption.TabIndex = 0
        '
        'imgChdUp
        '
        Me.imgChdUp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgChdUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgChdUp.TabStop = False
        Me.imgChdUp.Location = New System.Drawing.Point(178, 0)
        Me.imgChdUp.Name = "imgChdUp"
        Me.imgChdUp.Size = New System.Drawing.Size(22, 15)
        Me.imgChdUp.Visible = False
        '
        'imgChdDown
        '
        Me.imgChdDown.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgChdDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgChdDown.TabStop = False
        Me.imgChdDown.Location = New System.Drawing.Point(178, 0)
        Me.imgChdDown.Name = "imgChdDown"
        Me.imgChdDown.Size = New System.Drawing.Size(22, 15)
        '
        'lstChdList
        '
        Me.lstChdList.IntegralHeight = False
        Me.lstChdList.FormattingEnabled = True
        Me.lstChdList.ContextMenuStrip = Me.cmnSegments
        Me.lstChdList.Location = New System.Drawing.Point(0, 15)
        Me.lstChdList.Name = "lstChdList"
        Me.lstChdList.Size = New System.Drawing.Size(200, 237)
        Me.lstChdList.TabIndex = 1
        '
        'pctItemArrows
        '
        Me.pctItemArrows.TabStop = False
        Me.pctItemArrows.Location = New System.Drawing.Point(212, 71)
        Me.pctItemArrows.Name = "pctItemArrows"
        Me.pctItemArrows.Size = New System.Drawing.Size(16, 16)
        Me.pctItemArrows.Visible = False
        '
        'lblActDefRef
        '
        Me.lblActDefRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblActDefRef.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblActDefRef.Location = New System.Drawing.Point(1174, 56)
        Me.lblActDefRef.Name = "lblActDefRef"
        Me.lblActDefRef.Size = New System.Drawing.Size(10, 705)
        Me.lblActDefRef.TabIndex = 8
        '
        'lblRedTest
        '
        Me.lblRedTest.BackColor = System.Drawing.Color.Red
        Me.lblRedTest.Location = New System.Drawing.Point(0, 690)
        Me.lblRedTest.Name = "lblRedTest"
        Me.lblRedTest.Size = New System.Drawing.Size(10, 10)
        Me.lblRedTest.TabIndex = 9
        '
        'pctMainMenu
        '
        Me.pctMainMenu.Controls.Add(Me.mnuMain)
        Me.pctMainMenu.Location = New System.Drawing.Point(0, 0)
        Me.pctMainMenu.Name = "pctMainMenu"
        Me.pctMainMenu.Size = New System.Drawing.Size(215, 56)
        Me.pctMainMenu.TabIndex = 10
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMainFile, Me.mnuMainIns, Me.mnuMainTools, Me.mnuMainHelp})
        Me.mnuMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(215, 24)
        Me.mnuMain.TabIndex = 0
        '
        'mnuMainFile
        '
        Me.mnuMainFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniMainFileNew, Me.mniMainFileOpen, Me.mniMainFileSave, Me.ToolStripSeparator10, Me.mniMainFileCancel, Me.ToolStripSeparator11, Me.mniMainFileStandby, Me.mniMainClose})
        Me.mnuMainFile.Name = "mnuMainFile"
        '
        'mniMainFileNew
        '
        Me.mniMainFileNew.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniMainFileNewSet, Me.mniMainFileNewXds, Me.mniMainFileNewAction})
        Me.mniMainFileNew.Name = "mniMainFileNew"
        '
        'mniMainFileNewSet
        '
        Me.mniMainFileNewSet.Name = "mniMainFileNewSet"
        '
        'mniMainFileNewXds
        '
        Me.mniMainFileNewXds.Name = "mniMainFileNewXds"
        '
        'mniMainFileNewAction
        '
        Me.mniMainFileNewAction.Name = "mniMainFileNewAction"
        '
        'mniMainFileOpen
        '
        Me.mniMainFileOpen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniMainFileOpenWizard, Me.mniMainFileOpenXds, Me.mniMainFileOpenRestore, Me.mniMainFileOpenAction, Me.tss01, Me.mniMainFileOpenXds00, Me.mniMainFileOpenXds01, Me.mniMainFileOpenXds02, Me.mniMainFileOpenXds03, Me.mniMainFileOpenXds04, Me.mniMainFileOpenXds05, Me.mniMainFileOpenXds06, Me.mniMainFileOpenXds07})
        Me.mniMainFileOpen.Name = "mniMainFileOpen"
        '
        'mniMainFileOpenWizard
        '
        Me.mniMainFileOpenWizard.Name = "mniMainFileOpenWizard"
        '
        'mniMainFileOpenXds
        '
        Me.mniMainFileOpenXds.Name = "mniMainFileOpenXds"
        '
        'mniMainFileOpenRestore
        '
        Me.mniMainFileOpenRestore.Name = "mniMainFileOpenRestore"
        '
        'mniMainFileOpenAction
        '
        Me.mniMainFileOpenAction.Name = "mniMainFileOpenAction"
        '
        'tss01
        '
        Me.tss01.Name = "tss01"
        Me.tss01.Size = New System.Drawing.Size(6, 6)
        '
        'mniMainFileOpenXds00
        '
        Me.mniMainFileOpenXds00.Name = "mniMainFileOpenXds00"
        Me.mniMainFileOpenXds00.Visible = False
        '
        'mniMainFileOpenXds01
        '
        Me.mniMainFileOpenXds01.Name = "mniMainFileOpenXds01"
        Me.mniMainFileOpenXds01.Visible = False
        '
        'mniMainFileOpenXds02
        '
        Me.mniMainFileOpenXds02.Name = "mniMainFileOpenXds02"
        Me.mniMainFileOpenXds02.Visible = False
        '
        'mniMainFileOpenXds03
        '
        Me.mniMainFileOpenXds03.Name = "mniMainFileOpenXds03"
        Me.mniMainFileOpenXds03.Visible = False
        '
        'mniMainFileOpenXds04
        '
        Me.mniMainFileOpenXds04.Name = "mniMainFileOpenXds04"
        Me.mniMainFileOpenXds04.Visible = False
        '
        'mniMainFileOpenXds05
        '
        Me.mniMainFileOpenXds05.Name = "mniMainFileOpenXds05"
        Me.mniMainFileOpenXds05.Visible = False
        '
        'mniMainFileOpenXds06
        '
        Me.mniMainFileOpenXds06.Name = "mniMainFileOpenXds06"
        Me.mniMainFileOpenXds06.Visible = False
        '
        'mniMainFileOpenXds07
        '
        Me.mniMainFileOpenXds07.Name = "mniMainFileOpenXds07"
        Me.mniMainFileOpenXds07.Visible = False
        '
        'mniMainFileSave
        '
        Me.mniMainFileSave.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniMainFileSaveSet, Me.mniMainFileSaveXds, Me.mniMainFileSaveAllXds})
        Me.mniMainFileSave.Name = "mniMainFileSave"
        '
        'mniMainFileSaveSet
        '
        Me.mniMainFileSaveSet.Name = "mniMainFileSaveSet"
        '
        'mniMainFileSaveXds
        '
        Me.mniMainFileSaveXds.Name = "mniMainFileSaveXds"
        '
        'mniMainFileSaveAllXds
        '
        Me.mniMainFileSaveAllXds.Name = "mniMainFileSaveAllXds"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 6)
        '
        'mniMainFileCancel
        '
        Me.mniMainFileCancel.Name = "mniMainFileCancel"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 6)
        '
        'mniMainFileStandby
        '
        Me.mniMainFileStandby.Name = "mniMainFileStandby"
        '
        'mniMainClose
        '
        Me.mniMainClose.Name = "mniMainClose"
        '
        'mnuMainIns
        '
        Me.mnuMainIns.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniMainInsTemp, Me.mniMainInsDef, Me.mniMainInsSibling, Me.mniMainInsChild})
        Me.mnuMainIns.Name = "mnuMainIns"
        '
        'mniMainInsTemp
        '
        Me.mniMainInsTemp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniMainInsTempElement, Me.mniMainInsTempArea, Me.mniMainInsTempDocument})
        Me.mniMainInsTemp.Name = "mniMainInsTemp"
        '
        'mniMainInsTempElement
        '
        Me.mniMainInsTempElement.Name = "mniMainInsTempElement"
        '
        'mniMainInsTempArea
        '
        Me.mniMainInsTempArea.Name = "mniMainInsTempArea"
        '
        'mniMainInsTempDocument
        '
        Me.mniMainInsTempDocument.Name = "mniMainInsTempDocument"
        '
        'mniMainInsDef
        '
        Me.mniMainInsDef.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniMainInsDefGroup, Me.mniMainInsDefDocument, Me.mniMainInsDefInterface, Me.mniMainInsServiceNd})
        Me.mniMainInsDef.Name = "mniMainInsDef"
        '
        'mniMainInsDefGroup
        '
        Me.mniMainInsDefGroup.Name = "mniMainInsDefGroup"
        '
        'mniMainInsDefDocument
        '
        Me.mniMainInsDefDocument.Name = "mniMainInsDefDocument"
        '
        'mniMainInsDefInterface
        '
        Me.mniMainInsDefInterface.Name = "mniMainInsDefInterface"
        '
        'mniMainInsServiceNd
        '
        Me.mniMainInsServiceNd.Name = "mniMainInsServiceNd"
        '
        'mniMainInsSibling
        '
        Me.mniMainInsSibling.Name = "mniMainInsSibling"
        '
        'mniMainInsChild
        '
        Me.mniMainInsChild.Name = "mniMainInsChild"
        '
        'mnuMainTools
        '
        Me.mnuMainTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniMainToolsRun, Me.mniMainToolsErrors, Me.mniMainToolsTransmisMapp, Me.mniMainToolsAnalyse, Me.ToolStripSeparator12, Me.mniMainToolsSettings})
        Me.mnuMainTools.Name = "mnuMainTools"
        '
        'mniMainToolsRun
        '
        Me.mniMainToolsRun.Name = "mniMainToolsRun"
        '
        'mniMainToolsErrors
        '
        Me.mniMainToolsErrors.Name = "mniMainToolsErrors"
        '
        'mniMainToolsTransmisMapp
        '
        Me.mniMainToolsTransmisMapp.Name = "mniMainToolsTransmisMapp"
        '
        'mniMainToolsAnalyse
        '
        Me.mniMainToolsAnalyse.Name = "mniMainToolsAnalyse"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 6)
        '
        'mniMainToolsSettings
        '
        Me.mniMainToolsSettings.Name = "mniMainToolsSettings"
        '
        'mnuMainHelp
        '
        Me.mnuMainHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniMainHelpContext, Me.mnuMainHelpAbout})
        Me.mnuMainHelp.Name = "mnuMainHelp"
        '
        'mniMainHelpContext
        '
        Me.mniMainHelpContext.Name = "mniMainHelpContext"
        '
        'mnuMainHelpAbout
        '
        Me.mnuMainHelpAbout.Name = "mnuMainHelpAbout"
        '
        'tstMainTools
        '
        Me.tstMainTools.AutoSize = False
        Me.tstMainTools.Dock = System.Windows.Forms.DockStyle.None
        Me.tstMainTools.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tstMainTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbMainTosuperior, Me.tsbMainBackward, Me.tsbMainForward, Me.ttxDefName, Me.ToolStripSeparator2, Me.tsbMainUndo, Me.tsbMainRedo, Me.ToolStripSeparator3, Me.tsbMainOpen, Me.tsbMainSave, Me.ToolStripSeparator4, Me.tsbMainRun, Me.tsbMainErrors, Me.tsbMainAnalyse, Me.ToolStripSeparator5, Me.tsbMainGoToRef, Me.tsbMainCloned, Me.ToolStripSeparator6, Me.tsbMainHelp, Me.tsbMainStandby})
        Me.tstMainTools.Location = New System.Drawing.Point(215, 0)
        Me.tstMainTools.Name = "tstMainTools"
        Me.tstMainTools.Size = New System.Drawing.Size(905, 56)
        Me.tstMainTools.TabIndex = 11
        '
        'tsbMainTosuperior
        '
        Me.tsbMainTosuperior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainTosuperior.Name = "tsbMainTosuperior"
        Me.tsbMainTosuperior.Text = "Nahoru"
        '
        'tsbMainBackward
        '
        Me.tsbMainBackward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainBackward.Name = "tsbMainBackward"
        Me.tsbMainBackward.Text = "<<"
        '
        'tsbMainForward
        '
        Me.tsbMainForward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainForward.Name = "tsbMainForward"
        Me.tsbMainForward.Text = ">>"
        '
        'ttxDefName
        '
        Me.ttxDefName.Name = "ttxDefName"
        Me.ttxDefName.Size = New System.Drawing.Size(200, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 6)
        '
        'tsbMainUndo
        '
        Me.tsbMainUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainUndo.Name = "tsbMainUndo"
        Me.tsbMainUndo.Text = "Zpět"
        '
        'tsbMainRedo
        '
        Me.tsbMainRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainRedo.Name = "tsbMainRedo"
        Me.tsbMainRedo.Text = "Znovu"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 6)
        '
        'tsbMainOpen
        '
        Me.tsbMainOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainOpen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmMainOpenXds00, Me.tsmMainOpenXds01, Me.tsmMainOpenXds02, Me.tsmMainOpenXds03, Me.tsmMainOpenXds04, Me.tsmMainOpenXds05, Me.tsmMainOpenXds06, Me.tsmMainOpenXds07})
        Me.tsbMainOpen.Name = "tsbMainOpen"
        Me.tsbMainOpen.Text = "Otevřít"
        '
        'tsmMainOpenXds00
        '
        Me.tsmMainOpenXds00.Name = "tsmMainOpenXds00"
        Me.tsmMainOpenXds00.Visible = False
        '
        'tsmMainOpenXds01
        '
        Me.tsmMainOpenXds01.Name = "tsmMainOpenXds01"
        Me.tsmMainOpenXds01.Visible = False
        '
        'tsmMainOpenXds02
        '
        Me.tsmMainOpenXds02.Name = "tsmMainOpenXds02"
        Me.tsmMainOpenXds02.Visible = False
        '
        'tsmMainOpenXds03
        '
        Me.tsmMainOpenXds03.Name = "tsmMainOpenXds03"
        Me.tsmMainOpenXds03.Visible = False
        '
        'tsmMainOpenXds04
        '
        Me.tsmMainOpenXds04.Name = "tsmMainOpenXds04"
        Me.tsmMainOpenXds04.Visible = False
        '
        'tsmMainOpenXds05
        '
        Me.tsmMainOpenXds05.Name = "tsmMainOpenXds05"
        Me.tsmMainOpenXds05.Visible = False
        '
        'tsmMainOpenXds06
        '
        Me.tsmMainOpenXds06.Name = "tsmMainOpenXds06"
        Me.tsmMainOpenXds06.Visible = False
        '
        'tsmMainOpenXds07
        '
        Me.tsmMainOpenXds07.Name = "tsmMainOpenXds07"
        Me.tsmMainOpenXds07.Visible = False
        '
        'tsbMainSave
        '
        Me.tsbMainSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainSave.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmMainSaveXds, Me.tsmMainSaveAllXds})
        Me.tsbMainSave.Name = "tsbMainSave"
        Me.tsbMainSave.Text = "Uložit"
        '
        'tsmMainSaveXds
        '
        Me.tsmMainSaveXds.Name = "tsmMainSaveXds"
        '
        'tsmMainSaveAllXds
        '
        Me.tsmMainSaveAllXds.Name = "tsmMainSaveAllXds"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 6)
        '
        'tsbMainRun
        '
        Me.tsbMainRun.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainRun.Name = "tsbMainRun"
        Me.tsbMainRun.Text = "Spustit"
        '
        'tsbMainErrors
        '
        Me.tsbMainErrors.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainErrors.Name = "tsbMainErrors"
        Me.tsbMainErrors.Text = "Chyby"
        '
        'tsbMainAnalyse
        '
        Me.tsbMainAnalyse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainAnalyse.Name = "tsbMainAnalyse"
        Me.tsbMainAnalyse.Text = "Analýza"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 6)
        '
        'tsbMainGoToRef
        '
        Me.tsbMainGoToRef.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainGoToRef.Name = "tsbMainGoToRef"
        Me.tsbMainGoToRef.Text = "Odkaz"
        '
        'tsbMainCloned
        '
        Me.tsbMainCloned.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainCloned.Name = "tsbMainCloned"
        Me.tsbMainCloned.Text = "Klony"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 6)
        '
        'tsbMainHelp
        '
        Me.tsbMainHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainHelp.Name = "tsbMainHelp"
        Me.tsbMainHelp.Text = "Nápověda"
        '
        'tsbMainStandby
        '
        Me.tsbMainStandby.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMainStandby.Name = "tsbMainStandby"
        Me.tsbMainStandby.Text = "Pohotovost"
        '
        'pctProperts
        '
        Me.pctProperts.Controls.Add(Me.pctPropHelpRef)
        Me.pctProperts.Controls.Add(Me.pctPropGoToRef)
        Me.pctProperts.Controls.Add(Me.txtPropSyntaxHelp)
        Me.pctProperts.Controls.Add(Me.lblTop)
        Me.pctProperts.Controls.Add(Me.imgAddSibling)
        Me.pctProperts.Controls.Add(Me.lblAddSibling)
        Me.pctProperts.Controls.Add(Me.imgAddChild)
        Me.pctProperts.Controls.Add(Me.lblAddChild)
        Me.pctProperts.Controls.Add(Me.imgAddItem)
        Me.pctProperts.Controls.Add(Me.lblAddItem)
        Me.pctProperts.Controls.Add(Me.imgRemovItem)
        Me.pctProperts.Controls.Add(Me.lblRemoveItem)
        Me.pctProperts.Controls.Add(Me.pnlTip)
        Me.pctProperts.Controls.Add(Me.lblParentCaption)
        Me.pctProperts.Controls.Add(Me._txtPropName_0)
        Me.pctProperts.Controls.Add(Me._txtPropValue_0)
        Me.pctProperts.Controls.Add(Me._txtPropName_1)
        Me.pctProperts.Controls.Add(Me._txtPropValue_1)
        Me.pctProperts.Controls.Add(Me._txtPropName_2)
        Me.pctProperts.Controls.Add(Me._txtPropValue_2)
        Me.pctProperts.Controls.Add(Me._txtPropName_3)
        Me.pctProperts.Controls.Add(Me._txtPropValue_3)
        Me.pctProperts.Controls.Add(Me._txtPropName_4)
        Me.pctProperts.Controls.Add(Me._txtPropValue_4)
        Me.pctProperts.Controls.Add(Me._txtPropName_5)
        Me.pctProperts.Controls.Add(Me._txtPropValue_5)
        Me.pctProperts.Controls.Add(Me._txtPropName_6)
        Me.pctProperts.Controls.Add(Me._txtPropValue_6)
        Me.pctProperts.Controls.Add(Me._txtPropName_7)
        Me.pctProperts.Controls.Add(Me._txtPropValue_7)
        Me.pctProperts.Controls.Add(Me._txtPropName_8)
        Me.pctProperts.Controls.Add(Me._txtPropValue_8)
        Me.pctProperts.Controls.Add(Me._txtPropName_9)
        Me.pctProperts.Controls.Add(Me._txtPropValue_9)
        Me.pctProperts.Controls.Add(Me._txtPropName_10)
        Me.pctProperts.Controls.Add(Me._txtPropValue_10)
        Me.pctProperts.Controls.Add(Me._txtPropName_11)
        Me.pctProperts.Controls.Add(Me._txtPropValue_11)
        Me.pctProperts.Controls.Add(Me._txtPropName_12)
        Me.pctProperts.Controls.Add(Me._txtPropValue_12)
        Me.pctProperts.Controls.Add(Me._txtPropName_13)
        Me.pctProperts.Controls.Add(Me._txtPropValue_13)
        Me.pctProperts.Controls.Add(Me._txtPropName_14)
        Me.pctProperts.Controls.Add(Me._txtPropValue_14)
        Me.pctProperts.Controls.Add(Me._txtPropName_15)
        Me.pctProperts.Controls.Add(Me._txtPropValue_15)
        Me.pctProperts.Controls.Add(Me._txtPropName_16)
        Me.pctProperts.Controls.Add(Me._txtPropValue_16)
        Me.pctProperts.Controls.Add(Me._txtPropName_17)
        Me.pctProperts.Controls.Add(Me._txtPropValue_17)
        Me.pctProperts.Location = New System.Drawing.Point(216, 56)
        Me.pctProperts.Name = "pctProperts"
        Me.pctProperts.Size = New System.Drawing.Size(956, 540)
        Me.pctProperts.TabIndex = 12
        '
        'pctPropHelpRef
        '
        Me.pctPropHelpRef.Controls.Add(Me.imgItemHelp)
        Me.pctPropHelpRef.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pctPropHelpRef.Location = New System.Drawing.Point(875, 31)
        Me.pctPropHelpRef.Name = "pctPropHelpRef"
        Me.pctPropHelpRef.Size = New System.Drawing.Size(24, 24)
        Me.pctPropHelpRef.TabIndex = 0
        Me.pctPropHelpRef.Visible = False
        '
        'imgItemHelp
        '
        Me.imgItemHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgItemHelp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgItemHelp.TabStop = False
        Me.imgItemHelp.Location = New System.Drawing.Point(2, 2)
        Me.imgItemHelp.Name = "imgItemHelp"
        Me.imgItemHelp.Size = New System.Drawing.Size(20, 20)
        '
        'pctPropGoToRef
        '
        Me.pctPropGoToRef.Controls.Add(Me.imgPropGoToRef)
        Me.pctPropGoToRef.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pctPropGoToRef.Location = New System.Drawing.Point(875, 56)
        Me.pctPropGoToRef.Name = "pctPropGoToRef"
        Me.pctPropGoToRef.Size = New System.Drawing.Size(24, 24)
        Me.pctPropGoToRef.TabIndex = 1
        Me.pctPropGoToRef.Visible = False
        '
        'imgPropGoToRef
        '
        Me.imgPropGoToRef.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgPropGoToRef.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgPropGoToRef.TabStop = False
        Me.imgPropGoToRef.Location = New System.Drawing.Point(2, 2)
        Me.imgPropGoToRef.Name = "imgPropGoToRef"
        Me.imgPropGoToRef.Size = New System.Drawing.Size(20, 20)
        '
        'txtPropSyntaxHelp
        '
        Me.txtPropSyntaxHelp.Multiline = True
        Me.txtPropSyntaxHelp.ReadOnly = True
        Me.txtPropSyntaxHelp.Location = New System.Drawing.Point(148, 31)
        Me.txtPropSyntaxHelp.Name = "txtPropSyntaxHelp"
        Me.txtPropSyntaxHelp.Size = New System.Drawing.Size(726, 45)
        Me.txtPropSyntaxHelp.TabIndex = 2
        Me.txtPropSyntaxHelp.Visible = False
        '
        'lblTop
        '
        Me.lblTop.Location = New System.Drawing.Point(4, 6)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(140, 16)
        Me.lblTop.TabIndex = 3
        '
        'imgAddSibling
        '
        Me.imgAddSibling.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgAddSibling.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgAddSibling.TabStop = False
        Me.imgAddSibling.Location = New System.Drawing.Point(148, 4)
        Me.imgAddSibling.Name = "imgAddSibling"
        Me.imgAddSibling.Size = New System.Drawing.Size(20, 20)
        '
        'lblAddSibling
        '
        Me.lblAddSibling.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAddSibling.Location = New System.Drawing.Point(170, 6)
        Me.lblAddSibling.Name = "lblAddSibling"
        Me.lblAddSibling.Size = New System.Drawing.Size(90, 16)
        Me.lblAddSibling.TabIndex = 4
        '
        'imgAddChild
        '
        Me.imgAddChild.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgAddChild.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgAddChild.TabStop = False
        Me.imgAddChild.Location = New System.Drawing.Point(264, 4)
        Me.imgAddChild.Name = "imgAddChild"
        Me.imgAddChild.Size = New System.Drawing.Size(20, 20)
        '
        'lblAddChild
        '
        Me.lblAddChild.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAddChild.Location = New System.Drawing.Point(286, 6)
        Me.lblAddChild.Name = "lblAddChild"
        Me.lblAddChild.Size = New System.Drawing.Size(90, 16)
        Me.lblAddChild.TabIndex = 5
        '
        'imgAddItem
        '
        Me.imgAddItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgAddItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgAddItem.TabStop = False
        Me.imgAddItem.Location = New System.Drawing.Point(380, 4)
        Me.imgAddItem.Name = "imgAddItem"
        Me.imgAddItem.Size = New System.Drawing.Size(20, 20)
        '
        'lblAddItem
        '
        Me.lblAddItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAddItem.Location = New System.Drawing.Point(402, 6)
        Me.lblAddItem.Name = "lblAddItem"
        Me.lblAddItem.Size = New System.Drawing.Size(90, 16)
        Me.lblAddItem.TabIndex = 6
        '
        'imgRemovItem
        '
        Me.imgRemovItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgRemovItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgRemovItem.TabStop = False
        Me.imgRemovItem.Location = New System.Drawing.Point(496, 4)
        Me.imgRemovItem.Name = "imgRemovItem"
        Me.imgRemovItem.Size = New System.Drawing.Size(20, 20)
        '
        'lblRemoveItem
        '
        Me.lblRemoveItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblRemoveItem.Location = New System.Drawing.Point(518, 6)
        Me.lblRemoveItem.Name = "lblRemoveItem"
        Me.lblRemoveItem.Size = New System.Drawing.Size(90, 16)
        Me.lblRemoveItem.TabIndex = 7
        '
        'pnlTip
        '
        Me.pnlTip.Controls.Add(Me.lblTip)
        Me.pnlTip.Location = New System.Drawing.Point(4, 28)
        Me.pnlTip.Name = "pnlTip"
        Me.pnlTip.Size = New System.Drawing.Size(140, 30)
        Me.pnlTip.TabIndex = 8
        Me.pnlTip.Visible = False
        '
        'lblTip
        '
        Me.lblTip.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTip.Location = New System.Drawing.Point(0, 0)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(140, 30)
        Me.lblTip.TabIndex = 0
        '
        'lblParentCaption
        '
        Me.lblParentCaption.Location = New System.Drawing.Point(4, 60)
        Me.lblParentCaption.Name = "lblParentCaption"
        Me.lblParentCaption.Size = New System.Drawing.Size(140, 16)
        Me.lblParentCaption.TabIndex = 9
        '
        '_txtPropName_0
        '
        Me._txtPropName_0.Multiline = True
        Me._txtPropName_0.ReadOnly = True
        Me._txtPropName_0.TabStop = False
        Me._txtPropName_0.Location = New System.Drawing.Point(4, 80)
        Me._txtPropName_0.Name = "_txtPropName_0"
        Me._txtPropName_0.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_0.TabIndex = 10
        '
        '_txtPropValue_0
        '
        Me._txtPropValue_0.Multiline = True
        Me._txtPropValue_0.Location = New System.Drawing.Point(148, 80)
        Me._txtPropValue_0.Name = "_txtPropValue_0"
        Me._txtPropValue_0.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_0.TabIndex = 11
        '
        '_txtPropName_1
        '
        Me._txtPropName_1.Multiline = True
        Me._txtPropName_1.ReadOnly = True
        Me._txtPropName_1.TabStop = False
        Me._txtPropName_1.Location = New System.Drawing.Point(4, 100)
        Me._txtPropName_1.Name = "_txtPropName_1"
        Me._txtPropName_1.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_1.TabIndex = 12
        '
        '_txtPropValue_1
        '
        Me._txtPropValue_1.Multiline = True
        Me._txtPropValue_1.Location = New System.Drawing.Point(148, 100)
        Me._txtPropValue_1.Name = "_txtPropValue_1"
        Me._txtPropValue_1.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_1.TabIndex = 13
        '
        '_txtPropName_2
        '
        Me._txtPropName_2.Multiline = True
        Me._txtPropName_2.ReadOnly = True
        Me._txtPropName_2.TabStop = False
        Me._txtPropName_2.Location = New System.Drawing.Point(4, 120)
        Me._txtPropName_2.Name = "_txtPropName_2"
        Me._txtPropName_2.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_2.TabIndex = 14
        '
        '_txtPropValue_2
        '
        Me._txtPropValue_2.Multiline = True
        Me._txtPropValue_2.Location = New System.Drawing.Point(148, 120)
        Me._txtPropValue_2.Name = "_txtPropValue_2"
        Me._txtPropValue_2.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_2.TabIndex = 15
        '
        '_txtPropName_3
        '
        Me._txtPropName_3.Multiline = True
        Me._txtPropName_3.ReadOnly = True
        Me._txtPropName_3.TabStop = False
        Me._txtPropName_3.Location = New System.Drawing.Point(4, 140)
        Me._txtPropName_3.Name = "_txtPropName_3"
        Me._txtPropName_3.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_3.TabIndex = 16
        '
        '_txtPropValue_3
        '
        Me._txtPropValue_3.Multiline = True
        Me._txtPropValue_3.Location = New System.Drawing.Point(148, 140)
        Me._txtPropValue_3.Name = "_txtPropValue_3"
        Me._txtPropValue_3.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_3.TabIndex = 17
        '
        '_txtPropName_4
        '
        Me._txtPropName_4.Multiline = True
        Me._txtPropName_4.ReadOnly = True
        Me._txtPropName_4.TabStop = False
        Me._txtPropName_4.Location = New System.Drawing.Point(4, 160)
        Me._txtPropName_4.Name = "_txtPropName_4"
        Me._txtPropName_4.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_4.TabIndex = 18
        '
        '_txtPropValue_4
        '
        Me._txtPropValue_4.Multiline = True
        Me._txtPropValue_4.Location = New System.Drawing.Point(148, 160)
        Me._txtPropValue_4.Name = "_txtPropValue_4"
        Me._txtPropValue_4.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_4.TabIndex = 19
        '
        '_txtPropName_5
        '
        Me._txtPropName_5.Multiline = True
        Me._txtPropName_5.ReadOnly = True
        Me._txtPropName_5.TabStop = False
        Me._txtPropName_5.Location = New System.Drawing.Point(4, 180)
        Me._txtPropName_5.Name = "_txtPropName_5"
        Me._txtPropName_5.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_5.TabIndex = 20
        '
        '_txtPropValue_5
        '
        Me._txtPropValue_5.Multiline = True
        Me._txtPropValue_5.Location = New System.Drawing.Point(148, 180)
        Me._txtPropValue_5.Name = "_txtPropValue_5"
        Me._txtPropValue_5.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_5.TabIndex = 21
        '
        '_txtPropName_6
        '
        Me._txtPropName_6.Multiline = True
        Me._txtPropName_6.ReadOnly = True
        Me._txtPropName_6.TabStop = False
        Me._txtPropName_6.Location = New System.Drawing.Point(4, 200)
        Me._txtPropName_6.Name = "_txtPropName_6"
        Me._txtPropName_6.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_6.TabIndex = 22
        '
        '_txtPropValue_6
        '
        Me._txtPropValue_6.Multiline = True
        Me._txtPropValue_6.Location = New System.Drawing.Point(148, 200)
        Me._txtPropValue_6.Name = "_txtPropValue_6"
        Me._txtPropValue_6.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_6.TabIndex = 23
        '
        '_txtPropName_7
        '
        Me._txtPropName_7.Multiline = True
        Me._txtPropName_7.ReadOnly = True
        Me._txtPropName_7.TabStop = False
        Me._txtPropName_7.Location = New System.Drawing.Point(4, 220)
        Me._txtPropName_7.Name = "_txtPropName_7"
        Me._txtPropName_7.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_7.TabIndex = 24
        '
        '_txtPropValue_7
        '
        Me._txtPropValue_7.Multiline = True
        Me._txtPropValue_7.Location = New System.Drawing.Point(148, 220)
        Me._txtPropValue_7.Name = "_txtPropValue_7"
        Me._txtPropValue_7.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_7.TabIndex = 25
        '
        '_txtPropName_8
        '
        Me._txtPropName_8.Multiline = True
        Me._txtPropName_8.ReadOnly = True
        Me._txtPropName_8.TabStop = False
        Me._txtPropName_8.Location = New System.Drawing.Point(4, 240)
        Me._txtPropName_8.Name = "_txtPropName_8"
        Me._txtPropName_8.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_8.TabIndex = 26
        '
        '_txtPropValue_8
        '
        Me._txtPropValue_8.Multiline = True
        Me._txtPropValue_8.Location = New System.Drawing.Point(148, 240)
        Me._txtPropValue_8.Name = "_txtPropValue_8"
        Me._txtPropValue_8.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_8.TabIndex = 27
        '
        '_txtPropName_9
        '
        Me._txtPropName_9.Multiline = True
        Me._txtPropName_9.ReadOnly = True
        Me._txtPropName_9.TabStop = False
        Me._txtPropName_9.Location = New System.Drawing.Point(4, 260)
        Me._txtPropName_9.Name = "_txtPropName_9"
        Me._txtPropName_9.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_9.TabIndex = 28
        '
        '_txtPropValue_9
        '
        Me._txtPropValue_9.Multiline = True
        Me._txtPropValue_9.Location = New System.Drawing.Point(148, 260)
        Me._txtPropValue_9.Name = "_txtPropValue_9"
        Me._txtPropValue_9.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_9.TabIndex = 29
        '
        '_txtPropName_10
        '
        Me._txtPropName_10.Multiline = True
        Me._txtPropName_10.ReadOnly = True
        Me._txtPropName_10.TabStop = False
        Me._txtPropName_10.Location = New System.Drawing.Point(4, 280)
        Me._txtPropName_10.Name = "_txtPropName_10"
        Me._txtPropName_10.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_10.TabIndex = 30
        '
        '_txtPropValue_10
        '
        Me._txtPropValue_10.Multiline = True
        Me._txtPropValue_10.Location = New System.Drawing.Point(148, 280)
        Me._txtPropValue_10.Name = "_txtPropValue_10"
        Me._txtPropValue_10.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_10.TabIndex = 31
        '
        '_txtPropName_11
        '
        Me._txtPropName_11.Multiline = True
        Me._txtPropName_11.ReadOnly = True
        Me._txtPropName_11.TabStop = False
        Me._txtPropName_11.Location = New System.Drawing.Point(4, 300)
        Me._txtPropName_11.Name = "_txtPropName_11"
        Me._txtPropName_11.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_11.TabIndex = 32
        '
        '_txtPropValue_11
        '
        Me._txtPropValue_11.Multiline = True
        Me._txtPropValue_11.Location = New System.Drawing.Point(148, 300)
        Me._txtPropValue_11.Name = "_txtPropValue_11"
        Me._txtPropValue_11.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_11.TabIndex = 33
        '
        '_txtPropName_12
        '
        Me._txtPropName_12.Multiline = True
        Me._txtPropName_12.ReadOnly = True
        Me._txtPropName_12.TabStop = False
        Me._txtPropName_12.Location = New System.Drawing.Point(4, 320)
        Me._txtPropName_12.Name = "_txtPropName_12"
        Me._txtPropName_12.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_12.TabIndex = 34
        '
        '_txtPropValue_12
        '
        Me._txtPropValue_12.Multiline = True
        Me._txtPropValue_12.Location = New System.Drawing.Point(148, 320)
        Me._txtPropValue_12.Name = "_txtPropValue_12"
        Me._txtPropValue_12.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_12.TabIndex = 35
        '
        '_txtPropName_13
        '
        Me._txtPropName_13.Multiline = True
        Me._txtPropName_13.ReadOnly = True
        Me._txtPropName_13.TabStop = False
        Me._txtPropName_13.Location = New System.Drawing.Point(4, 340)
        Me._txtPropName_13.Name = "_txtPropName_13"
        Me._txtPropName_13.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_13.TabIndex = 36
        '
        '_txtPropValue_13
        '
        Me._txtPropValue_13.Multiline = True
        Me._txtPropValue_13.Location = New System.Drawing.Point(148, 340)
        Me._txtPropValue_13.Name = "_txtPropValue_13"
        Me._txtPropValue_13.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_13.TabIndex = 37
        '
        '_txtPropName_14
        '
        Me._txtPropName_14.Multiline = True
        Me._txtPropName_14.ReadOnly = True
        Me._txtPropName_14.TabStop = False
        Me._txtPropName_14.Location = New System.Drawing.Point(4, 360)
        Me._txtPropName_14.Name = "_txtPropName_14"
        Me._txtPropName_14.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_14.TabIndex = 38
        '
        '_txtPropValue_14
        '
        Me._txtPropValue_14.Multiline = True
        Me._txtPropValue_14.Location = New System.Drawing.Point(148, 360)
        Me._txtPropValue_14.Name = "_txtPropValue_14"
        Me._txtPropValue_14.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_14.TabIndex = 39
        '
        '_txtPropName_15
        '
        Me._txtPropName_15.Multiline = True
        Me._txtPropName_15.ReadOnly = True
        Me._txtPropName_15.TabStop = False
        Me._txtPropName_15.Location = New System.Drawing.Point(4, 380)
        Me._txtPropName_15.Name = "_txtPropName_15"
        Me._txtPropName_15.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_15.TabIndex = 40
        '
        '_txtPropValue_15
        '
        Me._txtPropValue_15.Multiline = True
        Me._txtPropValue_15.Location = New System.Drawing.Point(148, 380)
        Me._txtPropValue_15.Name = "_txtPropValue_15"
        Me._txtPropValue_15.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_15.TabIndex = 41
        '
        '_txtPropName_16
        '
        Me._txtPropName_16.Multiline = True
        Me._txtPropName_16.ReadOnly = True
        Me._txtPropName_16.TabStop = False
        Me._txtPropName_16.Location = New System.Drawing.Point(4, 400)
        Me._txtPropName_16.Name = "_txtPropName_16"
        Me._txtPropName_16.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_16.TabIndex = 42
        '
        '_txtPropValue_16
        '
        Me._txtPropValue_16.Multiline = True
        Me._txtPropValue_16.Location = New System.Drawing.Point(148, 400)
        Me._txtPropValue_16.Name = "_txtPropValue_16"
        Me._txtPropValue_16.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_16.TabIndex = 43
        '
        '_txtPropName_17
        '
        Me._txtPropName_17.Multiline = True
        Me._txtPropName_17.ReadOnly = True
        Me._txtPropName_17.TabStop = False
        Me._txtPropName_17.Location = New System.Drawing.Point(4, 420)
        Me._txtPropName_17.Name = "_txtPropName_17"
        Me._txtPropName_17.Size = New System.Drawing.Size(140, 18)
        Me._txtPropName_17.TabIndex = 44
        '
        '_txtPropValue_17
        '
        Me._txtPropValue_17.Multiline = True
        Me._txtPropValue_17.Location = New System.Drawing.Point(148, 420)
        Me._txtPropValue_17.Name = "_txtPropValue_17"
        Me._txtPropValue_17.Size = New System.Drawing.Size(796, 18)
        Me._txtPropValue_17.TabIndex = 45
        '
        'pctBottomInfo
        '
        Me.pctBottomInfo.Controls.Add(Me.lblRefCapt)
        Me.pctBottomInfo.Controls.Add(Me.txtSegmentRef)
        Me.pctBottomInfo.Controls.Add(Me.lblDescrCapt)
        Me.pctBottomInfo.Controls.Add(Me.txtSegmentDescr)
        Me.pctBottomInfo.Controls.Add(Me.imgViewInCompl)
        Me.pctBottomInfo.Location = New System.Drawing.Point(216, 600)
        Me.pctBottomInfo.Name = "pctBottomInfo"
        Me.pctBottomInfo.Size = New System.Drawing.Size(750, 76)
        Me.pctBottomInfo.TabIndex = 13
        '
        'lblRefCapt
        '
        Me.lblRefCapt.Location = New System.Drawing.Point(2, 5)
        Me.lblRefCapt.Name = "lblRefCapt"
        Me.lblRefCapt.Size = New System.Drawing.Size(40, 15)
        Me.lblRefCapt.TabIndex = 0
        '
        'txtSegmentRef
        '
        Me.txtSegmentRef.ReadOnly = True
        Me.txtSegmentRef.Location = New System.Drawing.Point(45, 2)
        Me.txtSegmentRef.Name = "txtSegmentRef"
        Me.txtSegmentRef.Size = New System.Drawing.Size(705, 20)
        Me.txtSegmentRef.TabIndex = 1
        '
        'lblDescrCapt
        '
        Me.lblDescrCapt.Location = New System.Drawing.Point(2, 28)
        Me.lblDescrCapt.Name = "lblDescrCapt"
        Me.lblDescrCapt.Size = New System.Drawing.Size(40, 15)
        Me.lblDescrCapt.TabIndex = 2
        '
        'txtSegmentDescr
        '
        Me.txtSegmentDescr.Multiline = True
        Me.txtSegmentDescr.ReadOnly = True
        Me.txtSegmentDescr.Location = New System.Drawing.Point(45, 26)
        Me.txtSegmentDescr.Name = "txtSegmentDescr"
        Me.txtSegmentDescr.Size = New System.Drawing.Size(705, 46)
        Me.txtSegmentDescr.TabIndex = 3
        '
        'imgViewInCompl
        '
        Me.imgViewInCompl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgViewInCompl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgViewInCompl.TabStop = False
        Me.imgViewInCompl.Location = New System.Drawing.Point(2, 50)
        Me.imgViewInCompl.Name = "imgViewInCompl"
        Me.imgViewInCompl.Size = New System.Drawing.Size(22, 22)
        '
        'pctSiblings
        '
        Me.pctSiblings.Controls.Add(Me.imgSblUp)
        Me.pctSiblings.Controls.Add(Me.imgSblDown)
        Me.pctSiblings.Controls.Add(Me.lstSblList)
        Me.pctSiblings.Controls.Add(Me.lblSblCaption)
        Me.pctSiblings.Location = New System.Drawing.Point(12, 56)
        Me.pctSiblings.Name = "pctSiblings"
        Me.pctSiblings.Size = New System.Drawing.Size(200, 150)
        Me.pctSiblings.TabIndex = 14
        '
        'lblSblCaption
        '
        Me.lblSblCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblSblCaption.Name = "lblSblCaption"
        Me.lblSblCaption.Size = New System.Drawing.Size(208, 15)
        Me.lblSblCaption.TabIndex = 0
        '
        'imgSblUp
        '
        Me.imgSblUp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgSblUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgSblUp.TabStop = False
        Me.imgSblUp.Location = New System.Drawing.Point(178, 0)
        Me.imgSblUp.Name = "imgSblUp"
        Me.imgSblUp.Size = New System.Drawing.Size(22, 15)
        Me.imgSblUp.Visible = False
        '
        'imgSblDown
        '
        Me.imgSblDown.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgSblDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgSblDown.TabStop = False
        Me.imgSblDown.Location = New System.Drawing.Point(178, 0)
        Me.imgSblDown.Name = "imgSblDown"
        Me.imgSblDown.Size = New System.Drawing.Size(22, 15)
        '
        'lstSblList
        '
        Me.lstSblList.IntegralHeight = False
        Me.lstSblList.FormattingEnabled = True
        Me.lstSblList.ContextMenuStrip = Me.cmnSegments
        Me.lstSblList.Location = New System.Drawing.Point(0, 15)
        Me.lstSblList.Name = "lstSblList"
        Me.lstSblList.Size = New System.Drawing.Size(200, 135)
        Me.lstSblList.TabIndex = 1
        '
        'pctChanged
        '
        Me.pctChanged.Controls.Add(Me.chkChgDefsOnly)
        Me.pctChanged.Controls.Add(Me.imgChgUp)
        Me.pctChanged.Controls.Add(Me.imgChgDown)
        Me.pctChanged.Controls.Add(Me.lstChgList)
        Me.pctChanged.Controls.Add(Me.lblChgCaption)
        Me.pctChanged.Location = New System.Drawing.Point(12, 210)
        Me.pctChanged.Name = "pctChanged"
        Me.pctChanged.Size = New System.Drawing.Size(200, 150)
        Me.pctChanged.TabIndex = 15
        '
        'lblChgCaption
        '
        Me.lblChgCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblChgCaption.Name = "lblChgCaption"
        Me.lblChgCaption.Size = New System.Drawing.Size(208, 15)
        Me.lblChgCaption.TabIndex = 0
        '
        'imgChgUp
        '
        Me.imgChgUp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgChgUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgChgUp.TabStop = False
        Me.imgChgUp.Location = New System.Drawing.Point(178, 0)
        Me.imgChgUp.Name = "imgChgUp"
        Me.imgChgUp.Size = New System.Drawing.Size(22, 15)
        Me.imgChgUp.Visible = False
        '
        'imgChgDown
        '
        Me.imgChgDown.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgChgDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgChgDown.TabStop = False
        Me.imgChgDown.Location = New System.Drawing.Point(178, 0)
        Me.imgChgDown.Name = "imgChgDown"
        Me.imgChgDown.Size = New System.Drawing.Size(22, 15)
        '
        'lstChgList
        '
        Me.lstChgList.IntegralHeight = False
        Me.lstChgList.FormattingEnabled = True
        Me.lstChgList.ContextMenuStrip = Me.cmnSegments
        Me.lstChgList.Location = New System.Drawing.Point(0, 15)
        Me.lstChgList.Name = "lstChgList"
        Me.lstChgList.Size = New System.Drawing.Size(200, 135)
        Me.lstChgList.TabIndex = 1
        '
        'chkChgDefsOnly
        '
        Me.chkChgDefsOnly.BackColor = System.Drawing.SystemColors.Window
        Me.chkChgDefsOnly.Location = New System.Drawing.Point(2, 16)
        Me.chkChgDefsOnly.Name = "chkChgDefsOnly"
        Me.chkChgDefsOnly.Size = New System.Drawing.Size(196, 17)
        Me.chkChgDefsOnly.TabIndex = 2
        Me.chkChgDefsOnly.Visible = False
        '
        'pctFound
        '
        Me.pctFound.Controls.Add(Me.pctFndTools)
        Me.pctFound.Controls.Add(Me.imgFndUp)
        Me.pctFound.Controls.Add(Me.imgFndDown)
        Me.pctFound.Controls.Add(Me.lstFndList)
        Me.pctFound.Controls.Add(Me.lblFndCaption)
        Me.pctFound.Location = New System.Drawing.Point(12, 364)
        Me.pctFound.Name = "pctFound"
        Me.pctFound.Size = New System.Drawing.Size(200, 200)
        Me.pctFound.TabIndex = 16
        '
        'lblFndCaption
        '
        Me.lblFndCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblFndCaption.Name = "lblFndCaption"
        Me.lblFndCaption.Size = New System.Drawing.Size(208, 15)
        Me.lblFndCaption.TabIndex = 0
        '
        'imgFndUp
        '
        Me.imgFndUp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgFndUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgFndUp.TabStop = False
        Me.imgFndUp.Location = New System.Drawing.Point(178, 0)
        Me.imgFndUp.Name = "imgFndUp"
        Me.imgFndUp.Size = New System.Drawing.Size(22, 15)
        Me.imgFndUp.Visible = False
        '
        'imgFndDown
        '
        Me.imgFndDown.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgFndDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgFndDown.TabStop = False
        Me.imgFndDown.Location = New System.Drawing.Point(178, 0)
        Me.imgFndDown.Name = "imgFndDown"
        Me.imgFndDown.Size = New System.Drawing.Size(22, 15)
        '
        'lstFndList
        '
        Me.lstFndList.IntegralHeight = False
        Me.lstFndList.FormattingEnabled = True
        Me.lstFndList.ContextMenuStrip = Me.cmnSegments
        Me.lstFndList.Location = New System.Drawing.Point(0, 15)
        Me.lstFndList.Name = "lstFndList"
        Me.lstFndList.Size = New System.Drawing.Size(200, 134)
        Me.lstFndList.TabIndex = 1
        '
        'pctFndTools
        '
        Me.pctFndTools.Controls.Add(Me.txtFndXPath)
        Me.pctFndTools.Controls.Add(Me.txtFndValue)
        Me.pctFndTools.Controls.Add(Me.lblFnd2)
        Me.pctFndTools.Controls.Add(Me.txtFndPropName)
        Me.pctFndTools.Controls.Add(Me.chkFndInDef)
        Me.pctFndTools.Controls.Add(Me.imgFndGo)
        Me.pctFndTools.Controls.Add(Me.imgFndExtend)
        Me.pctFndTools.Controls.Add(Me.lblFnd3)
        Me.pctFndTools.Controls.Add(Me.txtFndReplaceVal)
        Me.pctFndTools.Controls.Add(Me.imgFndReplace)
        Me.pctFndTools.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pctFndTools.Location = New System.Drawing.Point(0, 149)
        Me.pctFndTools.Name = "pctFndTools"
        Me.pctFndTools.Size = New System.Drawing.Size(200, 51)
        Me.pctFndTools.TabIndex = 2
        '
        'txtFndXPath
        '
        Me.txtFndXPath.Location = New System.Drawing.Point(40, 2)
        Me.txtFndXPath.Name = "txtFndXPath"
        Me.txtFndXPath.Size = New System.Drawing.Size(133, 20)
        Me.txtFndXPath.TabIndex = 0
        Me.txtFndXPath.Visible = False
        '
        'txtFndValue
        '
        Me.txtFndValue.FormattingEnabled = True
        Me.txtFndValue.Location = New System.Drawing.Point(2, 2)
        Me.txtFndValue.Name = "txtFndValue"
        Me.txtFndValue.Size = New System.Drawing.Size(68, 21)
        Me.txtFndValue.TabIndex = 1
        '
        'lblFnd2
        '
        Me.lblFnd2.Location = New System.Drawing.Point(75, 5)
        Me.lblFnd2.Name = "lblFnd2"
        Me.lblFnd2.Size = New System.Drawing.Size(28, 15)
        Me.lblFnd2.TabIndex = 2
        '
        'txtFndPropName
        '
        Me.txtFndPropName.FormattingEnabled = True
        Me.txtFndPropName.Location = New System.Drawing.Point(104, 2)
        Me.txtFndPropName.Name = "txtFndPropName"
        Me.txtFndPropName.Size = New System.Drawing.Size(47, 21)
        Me.txtFndPropName.TabIndex = 3
        '
        'chkFndInDef
        '
        Me.chkFndInDef.Location = New System.Drawing.Point(154, 5)
        Me.chkFndInDef.Name = "chkFndInDef"
        Me.chkFndInDef.Size = New System.Drawing.Size(18, 17)
        Me.chkFndInDef.TabIndex = 4
        '
        'imgFndGo
        '
        Me.imgFndGo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgFndGo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgFndGo.TabStop = False
        Me.imgFndGo.Location = New System.Drawing.Point(176, 2)
        Me.imgFndGo.Name = "imgFndGo"
        Me.imgFndGo.Size = New System.Drawing.Size(20, 20)
        '
        'imgFndExtend
        '
        Me.imgFndExtend.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgFndExtend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgFndExtend.TabStop = False
        Me.imgFndExtend.Location = New System.Drawing.Point(2, 26)
        Me.imgFndExtend.Name = "imgFndExtend"
        Me.imgFndExtend.Size = New System.Drawing.Size(20, 20)
        '
        'lblFnd3
        '
        Me.lblFnd3.Location = New System.Drawing.Point(24, 29)
        Me.lblFnd3.Name = "lblFnd3"
        Me.lblFnd3.Size = New System.Drawing.Size(44, 15)
        Me.lblFnd3.TabIndex = 5
        '
        'txtFndReplaceVal
        '
        Me.txtFndReplaceVal.FormattingEnabled = True
        Me.txtFndReplaceVal.Location = New System.Drawing.Point(70, 26)
        Me.txtFndReplaceVal.Name = "txtFndReplaceVal"
        Me.txtFndReplaceVal.Size = New System.Drawing.Size(100, 21)
        Me.txtFndReplaceVal.TabIndex = 6
        '
        'imgFndReplace
        '
        Me.imgFndReplace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgFndReplace.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgFndReplace.TabStop = False
        Me.imgFndReplace.Location = New System.Drawing.Point(175, 26)
        Me.imgFndReplace.Name = "imgFndReplace"
        Me.imgFndReplace.Size = New System.Drawing.Size(20, 20)
        '
        'pctBookmarks
        '
        Me.pctBookmarks.Controls.Add(Me.imgBkmRemoveAll)
        Me.pctBookmarks.Controls.Add(Me.imgBkmUp)
        Me.pctBookmarks.Controls.Add(Me.imgBkmDown)
        Me.pctBookmarks.Controls.Add(Me.lstBkmList)
        Me.pctBookmarks.Controls.Add(Me.lblBkmCaption)
        Me.pctBookmarks.Location = New System.Drawing.Point(12, 568)
        Me.pctBookmarks.Name = "pctBookmarks"
        Me.pctBookmarks.Size = New System.Drawing.Size(200, 150)
        Me.pctBookmarks.TabIndex = 17
        '
        'lblBkmCaption
        '
        Me.lblBkmCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblBkmCaption.Name = "lblBkmCaption"
        Me.lblBkmCaption.Size = New System.Drawing.Size(208, 15)
        Me.lblBkmCaption.TabIndex = 0
        '
        'imgBkmUp
        '
        Me.imgBkmUp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgBkmUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgBkmUp.TabStop = False
        Me.imgBkmUp.Location = New System.Drawing.Point(178, 0)
        Me.imgBkmUp.Name = "imgBkmUp"
        Me.imgBkmUp.Size = New System.Drawing.Size(22, 15)
        Me.imgBkmUp.Visible = False
        '
        'imgBkmDown
        '
        Me.imgBkmDown.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgBkmDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgBkmDown.TabStop = False
        Me.imgBkmDown.Location = New System.Drawing.Point(178, 0)
        Me.imgBkmDown.Name = "imgBkmDown"
        Me.imgBkmDown.Size = New System.Drawing.Size(22, 15)
        '
        'lstBkmList
        '
        Me.lstBkmList.IntegralHeight = False
        Me.lstBkmList.FormattingEnabled = True
        Me.lstBkmList.ContextMenuStrip = Me.cmnBookmarks
        Me.lstBkmList.Location = New System.Drawing.Point(0, 15)
        Me.lstBkmList.Name = "lstBkmList"
        Me.lstBkmList.Size = New System.Drawing.Size(200, 135)
        Me.lstBkmList.TabIndex = 1
        '
        'imgBkmRemoveAll
        '
        Me.imgBkmRemoveAll.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgBkmRemoveAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgBkmRemoveAll.TabStop = False
        Me.imgBkmRemoveAll.Location = New System.Drawing.Point(150, 0)
        Me.imgBkmRemoveAll.Name = "imgBkmRemoveAll"
        Me.imgBkmRemoveAll.Size = New System.Drawing.Size(22, 15)
        '
        'lblDsgSetRef
        '
        Me.lblDsgSetRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblDsgSetRef.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDsgSetRef.Location = New System.Drawing.Point(0, 56)
        Me.lblDsgSetRef.Name = "lblDsgSetRef"
        Me.lblDsgSetRef.Size = New System.Drawing.Size(10, 705)
        Me.lblDsgSetRef.TabIndex = 18
        '
        'cmnSegments
        '
        Me.cmnSegments.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiSegmentsInsert, Me.ToolStripSeparator1, Me.cmiSegmentsBook, Me.cmiSegmentsBookAll, Me.ToolStripSeparator13, Me.cmiSegmentsMoveTo, Me.cmiSegmentsDuplicate, Me.cmiSegmentsCopy, Me.cmiSegmentsCut, Me.cmiSegmentsPaste, Me.ToolStripSeparator7, Me.cmiSegmentsRemove, Me.cmiSegmentsRemoveAll})
        Me.cmnSegments.Name = "cmnSegments"
        Me.cmnSegments.Size = New System.Drawing.Size(181, 242)
        '
        'cmiSegmentsInsert
        '
        Me.cmiSegmentsInsert.Name = "cmiSegmentsInsert"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 6)
        '
        'cmiSegmentsBook
        '
        Me.cmiSegmentsBook.Name = "cmiSegmentsBook"
        '
        'cmiSegmentsBookAll
        '
        Me.cmiSegmentsBookAll.Name = "cmiSegmentsBookAll"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 6)
        '
        'cmiSegmentsMoveTo
        '
        Me.cmiSegmentsMoveTo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiSegmentsMoveToLabel})
        Me.cmiSegmentsMoveTo.Name = "cmiSegmentsMoveTo"
        '
        'cmiSegmentsMoveToLabel
        '
        Me.cmiSegmentsMoveToLabel.Name = "cmiSegmentsMoveToLabel"
        '
        'cmiSegmentsDuplicate
        '
        Me.cmiSegmentsDuplicate.Name = "cmiSegmentsDuplicate"
        '
        'cmiSegmentsCopy
        '
        Me.cmiSegmentsCopy.Name = "cmiSegmentsCopy"
        '
        'cmiSegmentsCut
        '
        Me.cmiSegmentsCut.Name = "cmiSegmentsCut"
        '
        'cmiSegmentsPaste
        '
        Me.cmiSegmentsPaste.Name = "cmiSegmentsPaste"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 6)
        '
        'cmiSegmentsRemove
        '
        Me.cmiSegmentsRemove.Name = "cmiSegmentsRemove"
        '
        'cmiSegmentsRemoveAll
        '
        Me.cmiSegmentsRemoveAll.Name = "cmiSegmentsRemoveAll"
        '
        'cmnBookmarks
        '
        Me.cmnBookmarks.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiBookmarksCut, Me.cmiBookmarksCopy, Me.cmiBookmarksCutAll, Me.cmiBookmarksCopyAll, Me.ToolStripSeparator8, Me.cmiBookmarksRemove, Me.cmiBookmarksRemoveAll})
        Me.cmnBookmarks.Name = "cmnBookmarks"
        Me.cmnBookmarks.Size = New System.Drawing.Size(181, 142)
        '
        'cmiBookmarksCut
        '
        Me.cmiBookmarksCut.Name = "cmiBookmarksCut"
        '
        'cmiBookmarksCopy
        '
        Me.cmiBookmarksCopy.Name = "cmiBookmarksCopy"
        '
        'cmiBookmarksCutAll
        '
        Me.cmiBookmarksCutAll.Name = "cmiBookmarksCutAll"
        '
        'cmiBookmarksCopyAll
        '
        Me.cmiBookmarksCopyAll.Name = "cmiBookmarksCopyAll"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 6)
        '
        'cmiBookmarksRemove
        '
        Me.cmiBookmarksRemove.Name = "cmiBookmarksRemove"
        '
        'cmiBookmarksRemoveAll
        '
        Me.cmiBookmarksRemoveAll.Name = "cmiBookmarksRemoveAll"
        '
        'tmrTimeouting
        '
        Me.tmrTimeouting.Interval = 100
        '
        'tmrSaving
        '
        Me.tmrSaving.Enabled = True
        Me.tmrSaving.Interval = 60000
        '
        'fmrFileChecker
        '
        Me.fmrFileChecker.Enabled = True
        Me.fmrFileChecker.Interval = 1000
        '
        'frmXdsDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 700)
        Me.Controls.Add(Me.pctHideAll)
        Me.Controls.Add(Me.pctAlert)
        Me.Controls.Add(Me.pctAddItem)
        Me.Controls.Add(Me.txtQkoItemDescr)
        Me.Controls.Add(Me.lstQuickOffer)
        Me.Controls.Add(Me.pctPropHelp)
        Me.Controls.Add(Me.pctDefinitions)
        Me.Controls.Add(Me.pctChildren)
        Me.Controls.Add(Me.pctItemArrows)
        Me.Controls.Add(Me.lblActDefRef)
        Me.Controls.Add(Me.lblRedTest)
        Me.Controls.Add(Me.pctMainMenu)
        Me.Controls.Add(Me.tstMainTools)
        Me.Controls.Add(Me.pctProperts)
        Me.Controls.Add(Me.pctBottomInfo)
        Me.Controls.Add(Me.pctSiblings)
        Me.Controls.Add(Me.pctChanged)
        Me.Controls.Add(Me.pctFound)
        Me.Controls.Add(Me.pctBookmarks)
        Me.Controls.Add(Me.lblDsgSetRef)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmXdsDesigner"
        CType(Me.imgAddIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgAddIcon2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgChdUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgChdDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctItemArrows, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgItemHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgPropGoToRef, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgAddSibling, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgAddChild, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgAddItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgRemovItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgViewInCompl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgSblUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgSblDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgChgUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgChgDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgFndUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgFndDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgFndGo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgFndExtend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgFndReplace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgBkmUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgBkmDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgBkmRemoveAll, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnBookmarks.ResumeLayout(False)
        Me.cmnSegments.ResumeLayout(False)
        Me.pctBookmarks.ResumeLayout(False)
        Me.pctFndTools.ResumeLayout(False)
        Me.pctFndTools.PerformLayout()
        Me.pctFound.ResumeLayout(False)
        Me.pctFound.PerformLayout()
        Me.pctChanged.ResumeLayout(False)
        Me.pctChanged.PerformLayout()
        Me.pctSiblings.ResumeLayout(False)
        Me.pctBottomInfo.ResumeLayout(False)
        Me.pctBottomInfo.PerformLayout()
        Me.pnlTip.ResumeLayout(False)
        Me.pctPropGoToRef.ResumeLayout(False)
        Me.pctPropHelpRef.ResumeLayout(False)
        Me.pctProperts.ResumeLayout(False)
        Me.pctProperts.PerformLayout()
        Me.tstMainTools.ResumeLayout(False)
        Me.tstMainTools.PerformLayout()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.pctMainMenu.ResumeLayout(False)
        Me.pctMainMenu.PerformLayout()
        Me.pctChildren.ResumeLayout(False)
        Me.pctDefinitions.ResumeLayout(False)
        Me.pctPropHelp.ResumeLayout(False)
        Me.pctAddItem.ResumeLayout(False)
        Me.pctAddItem.PerformLayout()
        Me.pctAlert.ResumeLayout(False)
        Me.pctHideAll.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
