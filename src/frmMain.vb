<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, Handles clauses bind to this field; assigning another control to it moves
    ''' those handlers to the new one.
    ''' </summary>
    Public WithEvents cmdAppFunsViewer As Button
    Public WithEvents cmdAppAbout As Button
    Public WithEvents cmdAppXdsDesigner As Button
    Public WithEvents cmdAppSettings As Button
    Public WithEvents cmdAppCreate As Button
    Public WithEvents cmdAppClose As Button
    Public WithEvents cmdAppRoleList As Button
    Public WithEvents cmdAppReplicWizard As Button
    Public WithEvents cmbAppVersions As ComboBox
    Public WithEvents cmdAppVersAdd As Button
    Public WithEvents cmdAppVersEdit As Button
    Public WithEvents cmdAppVersRemove As Button
    Public WithEvents cmdAppVersClose As Button

    ''' <summary>
    ''' Created with the form, so the MSXML COM object exists before any load code runs.
    ''' </summary>
    Dim mobjMainXSL As New MSXML2.DOMDocument60
    Dim mblnLoaded As Boolean = False 'Wenn das Formular bereits geladen wurde
    Dim mobjError As New CError 'Error
    Dim mblnServeVOLEvent As Boolean 'If the Volume-Event should be served
    Dim mstrPath As String 'Path of this app
    Dim mblnAutoCheck As Boolean 'boolpre UpdateCheck
    'App
    Dim mblnInitDrivOff As Boolean 'boolPre DriveOffer
    Dim mblnStartReplic As Boolean 'booPre Replic
    Dim mblnDeciding As Boolean = False  'gibt an ob derzeit eine Entscheidung getroffen werden kann
    Dim mstrHelpRestVal As String = ""  'RestrainmentValue zu Hilfe
    Dim mstrSelectedIconPack As String = "" 'Key für das Selectionde Icon Pack für den Download
    ''' <summary>
    ''' Stays Nothing until first needed; afterwards the same form instance is reused.
    ''' </summary>
    Dim mfrmIntraForm As frmIntranet = Nothing 'Form WebBrowser für das Intranet, wird nur einmalig geladen
    Dim mstrIntraAddress As String = ""  'Address für Intra
    Dim mstrToolsAddress As String = ""  'Address für Tools
    Dim mblnXdsDsgOpened As Boolean = False 'is it said that Xds Designer is open (not even if he lies)
    Dim mstrLastOperTime As String 'The time of last oper time of disk
    Dim mstrRefToShow As String 'ref to something

    'Elementsdsize
    Dim mintPositionY As Integer
    Dim mintMarginLeft As Integer
    Dim mintArrowWidth As Integer
    Dim mintButtonWidth As Integer
    Dim mintDescrLblWidth As Integer
    Dim mintElementHeight As Integer
    Dim mintPartsPadding As Integer

    'Werte
    Dim mstrValueChoose As String
    Dim mstrValueChooseInfo As String
    Dim mlngUpdDispVal As Long = 0 'for UpdateDisp

    Const W10WIDTH As Long = 888

    ''' <summary>
    ''' The debugger steps over this designer constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call; from the finalizer, other managed
        ' objects may already be gone and must not be touched.
        If Disposing Then
            ' components stays Nothing when the designer placed nothing that needs the container,
            ' so it is checked before use.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both paths so the form's window handle and base resources are
        ' still released.
        MyBase.Dispose(Disposing)
    End Sub
End Class
