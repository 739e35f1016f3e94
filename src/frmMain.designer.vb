Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents cmdAppVersDetail As Button
    Public WithEvents cmdAppTransforms As Button
    Public WithEvents cmdAppIconDownload As Button
    Public WithEvents cmdAppErrors As Button
    Public WithEvents cmdAppAnalyseCompl As Button
    Public WithEvents cmdAppComplViewer As Button
    Public WithEvents cmdAppDevBranches As Button
    Public WithEvents cmdAppClient As Button
    Public WithEvents cmdAppSQL As Button
    Public WithEvents cmdAppDadViewer As Button
    Public WithEvents cmdAppXdsViewer As Button
    Public WithEvents cmdAppXdsCompare As Button
    Public WithEvents cmdAppFormsViewer As Button
    Public WithEvents cmdAppSettingsViewer As Button
    Public WithEvents lblAppCaptCreateVer As Label
    Public WithEvents lblAppCaptChange As Label
    Public WithEvents lblAppVersCount As Label
    Public WithEvents lblAppCaptProblems As Label
    Public WithEvents lblAppCaptTools As Label
    Public WithEvents pctAppView As Panel
End Class
