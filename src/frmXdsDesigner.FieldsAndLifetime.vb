' Holds the designer form's control fields and per-instance state, along with its construction and
' teardown. The constructor builds the controls through InitializeComponent, and Dispose runs
' Form_Terminate_Renamed once per instance before releasing the designer components and the base
' form.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Partial Friend Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Public WithEvents tmrSaving As System.Windows.Forms.Timer
    Public WithEvents webDefinitions As System.Windows.Forms.WebBrowser
    Public WithEvents pctDefinitions As System.Windows.Forms.Panel
    Public WithEvents imgPropGoToRef As System.Windows.Forms.PictureBox
    Public WithEvents pctPropGoToRef As System.Windows.Forms.Panel
    Public WithEvents txtDebug As System.Windows.Forms.TextBox
    Public WithEvents imgItemHelp As System.Windows.Forms.PictureBox
    Public WithEvents pctPropHelpRef As System.Windows.Forms.Panel
    Public WithEvents txtPropSyntaxHelp As System.Windows.Forms.TextBox
    Public WithEvents _txtPropValue_17 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_17 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropValue_16 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_16 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropValue_15 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_15 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropValue_14 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_14 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropValue_13 As System.Windows.Forms.TextBox
    Public WithEvents _txtPropName_13 As System.Windows.Forms.TextBox

    Private mobjDsg As New CblvDesignXDS
    Private mblnSkipFileCheck As Boolean = False
    Private mblnWaitForXLoad As Boolean = False
    ''' <summary>
    ''' Bound 7 gives eight items, indexes 0 through 7; the next array has the same size.
    ''' </summary>
    Private mmniMainFileOpenXds(7) As ToolStripMenuItem
    Private mstmMainOpenXds(7) As ToolStripMenuItem
    Private mblnOpenArrayReady As Boolean = False
    Private mstrLastDefTyp As String = "none"
    Private mstrLastPageDefNm As String = ""
    Private mstrLastHlpNdNm As String = ""
    Private mblnQkoVsble As Boolean = False
    Private mblnLoading As Boolean = True
    Private mlngLastRfr As Long = 0
    Private mblnDrivs As Boolean = False
    ''' <summary>
    ''' Field initializers like this run after MyBase.New and before InitializeComponent, so
    ''' W10x(18) is evaluated before any controls are built.
    ''' </summary>
    Private mlngPropHgh As Int64 = W10x(18)
    Private mintLastDefWdth As Short = 0
    ''' <summary>
    ''' Nine slots, indexes 0 through 8, all starting at -1; mintPrpIndx below has the same
    ''' nine-slot shape.
    ''' </summary>
    Private mintTimeout() As Short = {-1, -1, -1, _
                                      -1, -1, -1, _
                                      -1, -1, -1}
    Private mintPrpIndx() As Short = {-1, -1, -1, _
                                      -1, -1, -1, _
                                      -1, -1, -1}

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            ' A Static local in an instance method keeps one value per form instance, so only the
            ' first Dispose(True) call on a form reaches Form_Terminate_Renamed.
            Static fTerminateCalled As Boolean
            If Not fTerminateCalled Then
                Form_Terminate_Renamed()
                fTerminateCalled = True
            End If
            ' The guard skips disposal when components was never assigned.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs whether Disposing is True or False, so the base form's cleanup is never skipped.
        MyBase.Dispose(Disposing)
    End Sub

End Class
