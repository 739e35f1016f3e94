' Shows a pick list built from frmMain.ValueChoose, a "|"-separated string of entries split on
' ":", and hands the chosen entry's stored value back through the same property when the form
' closes. frmMain.ValueChooseInfo supplies the caption. Clicking an item or OK confirms the
' selection and closes the form, while Cancel closes it with an empty result. The mblnDrivs flag
' keeps every handler idle until loading has finished.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmChooseValue
	Inherits System.Windows.Forms.Form
    'requires code in frmMain Of form:
    '.ValueChoose
    '.ValueChooseInfo
	
	Private mblnDrivs As Boolean = False
	''' <summary>
	''' Stored values, index-aligned with the items in lstOptions.
	''' </summary>
	Private mstrSelectedValue As String = ""
	Private mstrValues() As String = New String() {}
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Clearing the selection makes the closing handler write "" back.
        If Not mblnDrivs Then Exit Sub

        mstrSelectedValue = ""

        Me.Close()
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Not mblnDrivs Then Exit Sub

        If Not ConfirmTheSelect() Then Exit Sub

        Me.Close()
		
	End Sub

    ''' <summary>
    ''' Picking an item confirms and closes at once, as OK does.
    ''' </summary>
    Private Sub lstOptions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstOptions.SelectedIndexChanged
        If Not mblnDrivs Then Exit Sub

        If Not ConfirmTheSelect() Then Exit Sub

        Me.Close()
    End Sub
	
	Private Function ConfirmTheSelect() As Boolean
        ConfirmTheSelect = False

        If Not mblnDrivs Then Exit Function

        ' With nothing selected, a localized message is shown and the form stays open.
        If lstOptions.SelectedIndex < 0 Then
            MsgBox(rpLang("frmChooseValue", 1, 1, 1, False, "", False))
            Exit Function
        End If

        mstrSelectedValue = mstrValues(lstOptions.SelectedIndex)
        ConfirmTheSelect = True
		
	End Function
	
    Private Sub frmChooseValue_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing is refused when the reason is None; otherwise the result is handed back.
        If e.CloseReason = System.Windows.Forms.CloseReason.None Then
            e.Cancel = True
        Else
            frmMain.ValueChoose = mstrSelectedValue
        End If
    End Sub

    Private Sub frmChooseValue_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Long

        cmdCancel.Text = rpLang("frmChooseValue", 51, 1, 1, False, "", False)
        cmdOK.Text = rpLang("frmChooseValue", 51, 2, 1, False, "", False)
        Text = rpLang("frmChooseValue", 51, 3, 1, False, "", False)

        mstrSelectedValue = ""

        lblCaption.Text = frmMain.ValueChooseInfo

        ' Empty input closes the form immediately, so the result is "".
        If frmMain.ValueChoose = "" Then
            Me.Close()
            Exit Sub
        End If

        mblnDrivs = False

        mstrValues = VB.Split(frmMain.ValueChoose, "|")
        ' The input is cleared so that frmMain.ValueChoose is set again only on close.
        frmMain.ValueChoose = ""
        lstOptions.Items.Clear()

        For i = 0 To VB.UBound(mstrValues)
            ' The same entry gives both the displayed item and the value stored at its index.
            lstOptions.Items.Add(RpTransfer.rpU.SubstrAfter(mstrValues(i), ":"))
            mstrValues(i) = RpTransfer.rpU.SubstrBefore(mstrValues(i), ":")
        Next i

        mblnDrivs = True

    End Sub
End Class
