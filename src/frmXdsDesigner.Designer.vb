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
End Class
