' Designer-generated partial form class declaring a tooltip, a checkbox and a combo box for the
' form, plus one private Boolean flag.
Option Explicit On
Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive this control's events.
    ''' </summary>
    Friend WithEvents chkInvElNullable As System.Windows.Forms.CheckBox
    Friend WithEvents cmbCusInstance As ComboBox
    Private mblnSkipCloseAlert As Boolean
End Class
