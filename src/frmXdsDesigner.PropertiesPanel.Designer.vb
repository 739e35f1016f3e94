Partial Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    Public WithEvents _txtPropValue_5 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_5 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropValue_4 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_4 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropValue_3 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_3 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropValue_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropValue_0 As System.Windows.Forms.TextBox
    Public WithEvents imgAddSibling As PictureBox
    Public WithEvents lblAddSibling As Label
    Public WithEvents imgAddChild As PictureBox
    Public WithEvents lblAddChild As Label
    Public WithEvents lblTop As Label
    Public WithEvents lblAddItem As Label
    Public WithEvents imgAddItem As PictureBox
    Public WithEvents lblRemoveItem As Label
    Public WithEvents imgRemovItem As PictureBox
    Public WithEvents pctProperts As Panel
    Public WithEvents lstSblList As ListBox
End Class
