Partial Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    Public WithEvents _txtPropValue_1 As TextBox
    Friend WithEvents tmrTimeouting As Timer
    Public WithEvents txtFndXPath As TextBox
    Friend WithEvents txtFndValue As ComboBox
    Friend WithEvents txtFndPropName As ComboBox
    Friend WithEvents txtFndReplaceVal As ComboBox
    Public WithEvents pctBottomInfo As Panel
    Public WithEvents txtSegmentDescr As TextBox
    Public WithEvents imgViewInCompl As PictureBox
    Public WithEvents lblDescrCapt As Label
    Public WithEvents lblRefCapt As Label
    Public WithEvents txtSegmentRef As TextBox
    Public WithEvents pctChildren As Panel
    Public WithEvents lstChdList As ListBox
    Public WithEvents imgChdUp As PictureBox
    Public WithEvents imgChdDown As PictureBox
    Public WithEvents lblChdCaption As Label
    Public WithEvents pctItemArrows As PictureBox
    Public WithEvents txtQkoItemDescr As TextBox
    Public WithEvents lstQuickOffer As ListBox
    Public WithEvents pctAlert As Panel
    Public WithEvents lblAlert As Label
    Public WithEvents imgAlert As PictureBox
    Friend WithEvents pctMainMenu As Panel
    Friend WithEvents mnuMain As MenuStrip
    Friend WithEvents mnuMainFile As ToolStripMenuItem
    Friend WithEvents mniMainFileNew As ToolStripMenuItem
    Friend WithEvents mniMainFileNewSet As ToolStripMenuItem
    Friend WithEvents mniMainFileNewXds As ToolStripMenuItem
    Friend WithEvents mniMainFileOpen As ToolStripMenuItem
    Friend WithEvents mniMainFileSave As ToolStripMenuItem
    Friend WithEvents mniMainFileSaveSet As ToolStripMenuItem
    Friend WithEvents mniMainFileOpenRestore As ToolStripMenuItem
    Friend WithEvents mniMainFileOpenAction As ToolStripMenuItem
    Friend WithEvents mniMainFileNewAction As ToolStripMenuItem
    Friend WithEvents mniMainFileOpenWizard As ToolStripMenuItem
    Friend WithEvents mniMainFileOpenXds As ToolStripMenuItem
    Friend WithEvents mniMainFileSaveXds As ToolStripMenuItem
    Friend WithEvents mniMainClose As ToolStripMenuItem
    Friend WithEvents mniMainFileSaveAllXds As ToolStripMenuItem
    Friend WithEvents mniMainFileCancel As ToolStripMenuItem
End Class
