' Sets up the dialog form: the constructor builds its controls, Dispose frees the component
' container, and the fields hold the control references and the form's private state with starting
' values.
Imports System.Math
Imports System.IO.Path
Imports System.Reflection	'21.04.15

Partial Friend Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are freed only on an explicit Dispose(True) call, while the base Dispose
        ' always runs.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdSettViewer As System.Windows.Forms.Button
    Public WithEvents lblPartCaption As System.Windows.Forms.Label
#End Region

	Private mblnStopWriteChange As Boolean = True	'06.04.13
	Private mlngIntrCfgListNameLen As Global.System.Int64 = 15	'06.04.13
	Private mlngSrvCfgListNameLen As Global.System.Int64 = 15	'06.04.13
	Private mblnDrivsOff As Boolean = False	'30.09.14
	Private mblnCloseQry As Boolean = False	'29.06.15
	''' <summary>
	''' Starting at -1 puts this value outside any zero-based index.
	''' </summary>
	Private mlngSrvCfgLastIndex As Global.System.Int64 = -1	'09.06.16
	Private mlngIntrCfgLastIndex As Global.System.Int64 = -1	'12.06.16
	''' <summary>
	''' Bounds of (-1) give an empty array rather than Nothing, so Length is 0 and UBound is -1
	''' before any fill.
	''' </summary>
	Private mstrIntrCfgNmRefs(-1) As String	'11.06.16
	Private mstrIntrCfgXPRefs(-1) As String	'12.06.16

End Class
