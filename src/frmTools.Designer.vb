Partial Class frmTools
    Inherits System.Windows.Forms.Form

    Private mstrToolNameList(12) As String
    Private mintPosTxt(14, 5) As Short
    Private mintPosChk(14, 3) As Short
    Private mintPosTxa(3, 5) As Short
    Private mintPosCmb(5, 4) As Short
    Private mintPosCmd(5, 3) As Short
    Private mintPosLst(2, 3) As Short
    Private mintTxtForSelcA(4) As Short
    Private mintTxtForSelcB(4) As Short
    Private mobjNdLstCmb(5) As MSXML2.IXMLDOMNodeList
    Private mobjNdLstTypeCmb(5, 2) As String
    Private mobjNdLstLst(3) As MSXML2.IXMLDOMNodeList
    Private mobjNdLstTypeLst(3, 2) As String

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents cmbServerList As System.Windows.Forms.ComboBox
    Public WithEvents cmdGenSettings As System.Windows.Forms.Button
    Public WithEvents chkWriteProtocolFile As System.Windows.Forms.CheckBox
    Public WithEvents chkOption12 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption11 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption01 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption02 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption03 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption04 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption05 As System.Windows.Forms.CheckBox
    Public WithEvents cmdSaveTask As System.Windows.Forms.Button
    Public WithEvents txaOption03 As System.Windows.Forms.TextBox
    Public WithEvents txaOption02 As System.Windows.Forms.TextBox
    Public WithEvents txaOption01 As System.Windows.Forms.TextBox
    Public WithEvents chkOption10 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption09 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption08 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption07 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption06 As System.Windows.Forms.CheckBox
    Public WithEvents lstTaskList As System.Windows.Forms.ListBox
    Public WithEvents txtOption12 As System.Windows.Forms.TextBox
    Public WithEvents txtOption11 As System.Windows.Forms.TextBox
    Public WithEvents cmbOption05 As System.Windows.Forms.ComboBox
    Public WithEvents cmbOption04 As System.Windows.Forms.ComboBox
    Public WithEvents cmbOption03 As System.Windows.Forms.ComboBox
    Public WithEvents cmbOption02 As System.Windows.Forms.ComboBox
    Public WithEvents cmbOption01 As System.Windows.Forms.ComboBox
    Public WithEvents lstOption02 As System.Windows.Forms.ListBox
    Public WithEvents lstOption01 As System.Windows.Forms.ListBox
    Public WithEvents txtOption10 As System.Windows.Forms.TextBox
    Public WithEvents txtOption09 As System.Windows.Forms.TextBox
    Public WithEvents txtOption08 As System.Windows.Forms.TextBox
    Public WithEvents txtOption07 As System.Windows.Forms.TextBox
    Public WithEvents txtOption06 As System.Windows.Forms.TextBox
    Public WithEvents txtOption05 As System.Windows.Forms.TextBox
    Public WithEvents txtOption04 As System.Windows.Forms.TextBox
    Public WithEvents txtOption03 As System.Windows.Forms.TextBox
    Public WithEvents txtOption02 As System.Windows.Forms.TextBox
    Public WithEvents cmdOption05 As System.Windows.Forms.Button
    Public WithEvents cmdOption04 As System.Windows.Forms.Button
    Public WithEvents cmdOption03 As System.Windows.Forms.Button
    Public WithEvents cmdOption02 As System.Windows.Forms.Button
    Public WithEvents cmdOption01 As System.Windows.Forms.Button
    Public WithEvents txtOption01 As System.Windows.Forms.TextBox
    Public WithEvents lblOptionTxa01 As System.Windows.Forms.Label
    Public WithEvents lblOptionTxa02 As System.Windows.Forms.Label
End Class
