#Region "Imports"
Imports System.ComponentModel
Imports edtFTPnet
Imports FTPD
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmTools
    Inherits System.Windows.Forms.Form

    Public ToolTip1 As ToolTip
    Private components As System.ComponentModel.IContainer
    Friend WithEvents txtTaskListCapt As Panel
    Friend WithEvents Label2 As Label
    ''' <summary>
    ''' WithEvents lets this class handle the timer's events through Handles clauses, and assigning
    ''' a new Timer to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Panel1 As Panel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents btnMinimalize As Button
    Friend WithEvents btnClose As Button

#Region "Declaration"
    ''' <summary>
    ''' Short caps this count at 32767.
    ''' </summary>
    Private mintVisibleToolCount As Short
    ''' <summary>
    ''' Declared without bounds, so the array stays Nothing until it is assigned or given elements
    ''' with ReDim.
    ''' </summary>
    Private mstrToolSubfList() As String
    ''' <summary>
    ''' Like the list above, this array has no elements until it is assigned, so indexing it earlier
    ''' throws.
    ''' </summary>
    Private mstrToolLblList() As String

    Private mstrLastInfo As String
    ''' <summary>
    ''' A Short counter, so incrementing it past 32767 overflows under Visual Basic's default
    ''' overflow checking.
    ''' </summary>
    Private mintInfoCnt As Short
    Private mblnDrivers As Boolean
    Private mblnOpened As Boolean

    'Positions for textbox to select objects

    ' locking on w10 cause problems
    Private Const W10WIDTH As Long = 756
#End Region
End Class
