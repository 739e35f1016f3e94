Partial Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    Public WithEvents imgSblUp As System.Windows.Forms.PictureBox
    Public WithEvents imgSblDown As System.Windows.Forms.PictureBox
    Public WithEvents lblSblCaption As System.Windows.Forms.Label
    Public WithEvents pctSiblings As System.Windows.Forms.Panel
    Public WithEvents chkChgDefsOnly As System.Windows.Forms.CheckBox
    Public WithEvents lstChgList As System.Windows.Forms.ListBox
    Public WithEvents imgChgDown As System.Windows.Forms.PictureBox
    Public WithEvents imgChgUp As System.Windows.Forms.PictureBox
    Public WithEvents lblChgCaption As System.Windows.Forms.Label
    Public WithEvents pctChanged As System.Windows.Forms.Panel
    Public WithEvents chkFndInDef As System.Windows.Forms.CheckBox
    Public WithEvents lblFnd3 As System.Windows.Forms.Label
    Public WithEvents imgFndExtend As System.Windows.Forms.PictureBox
    Public WithEvents imgFndReplace As System.Windows.Forms.PictureBox
    Public WithEvents lblFnd2 As System.Windows.Forms.Label
    Public WithEvents imgFndGo As System.Windows.Forms.PictureBox
    Public WithEvents pctFndTools As System.Windows.Forms.Panel
    Public WithEvents lstFndList As System.Windows.Forms.ListBox
    Public WithEvents imgFndUp As System.Windows.Forms.PictureBox
    Public WithEvents imgFndDown As System.Windows.Forms.PictureBox
    Public WithEvents lblFndCaption As System.Windows.Forms.Label
    Public WithEvents pctFound As System.Windows.Forms.Panel
    Public WithEvents lstBkmList As System.Windows.Forms.ListBox
    Public WithEvents imgBkmDown As System.Windows.Forms.PictureBox
    Public WithEvents imgBkmUp As System.Windows.Forms.PictureBox
    Public WithEvents lblBkmCaption As System.Windows.Forms.Label
    Public WithEvents pctBookmarks As System.Windows.Forms.Panel
    Public WithEvents lblParentCaption As System.Windows.Forms.Label
    Public WithEvents lblActDefRef As System.Windows.Forms.Label
    Public WithEvents lblDsgSetRef As System.Windows.Forms.Label
End Class
