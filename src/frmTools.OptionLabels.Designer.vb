Partial Class frmTools
    Inherits System.Windows.Forms.Form

    Public WithEvents lblOptionTxa03 As Label
    Public WithEvents lblStartInstruction As Label
    Public WithEvents lblOptionTxt12 As Label
    Public WithEvents lblOptionTxt11 As Label
    Public WithEvents lblOptionCmb05 As Label
    Public WithEvents lblOptionCmb04 As Label
    Public WithEvents lblOptionCmb03 As Label
    Public WithEvents lblOptionCmb02 As Label
    Public WithEvents lblOptionCmb01 As Label
    Public WithEvents lblOptionLst02 As Label
    Public WithEvents lblOptionLst01 As Label
    Public WithEvents lblOptionTxt10 As Label
    Public WithEvents lblOptionTxt09 As Label
    Public WithEvents lblOptionTxt08 As Label
    Public WithEvents lblOptionTxt07 As Label
    Public WithEvents lblOptionTxt06 As Label
    Public WithEvents lblOptionTxt05 As Label
    Public WithEvents lblOptionTxt04 As Label
    Public WithEvents lblOptionTxt03 As Label
    Public WithEvents lblOptionTxt02 As Label
    Public WithEvents lblOptionTxt01 As Label
    Public WithEvents lblToolDescr As Label
    Public WithEvents pctForm As Panel
    Public WithEvents lblPrgVersion As Label
    Public WithEvents Label1 As Label
    Public WithEvents lblInfoCaption As Label
    Public WithEvents lblInfo As Label
End Class
