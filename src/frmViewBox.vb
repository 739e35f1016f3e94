' Shows text in an editable box and records whether the user typed into it. Callers load the text
' through TextContent, which clears the change flag, and afterwards read Changed to see whether
' any character key reached the box. Esc hides the form rather than closing it, so the instance
' and its text stay available to the caller.
Option Strict Off
Option Explicit On
Friend Class frmViewBox

    'UPGRADE_NOTE: Jiné instance formulářů se mohou při opětovném otevření automaticky dodatečně založit. Viz http://www.vbtonet.com/ewis/ewi0005.aspx .

    Private Sub frmViewBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 27 Then
            Me.Hide()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private mblnChange As Boolean = False

    ''' <summary>
    ''' Any nonzero character sets the change flag, including Backspace (8) and Esc (27), so
    ''' pressing Esc alone still makes Changed report True.
    ''' </summary>
    Private Sub txtContent_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtContent.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 Then
            'ESC
            Me.Hide()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        Else
            If KeyAscii > 0 Then
                mblnChange = True
            End If
        End If
    End Sub

    'UPGRADE_WARNING: Událost frmViewBox.Load má nové chování. Klepněte zde pro další informace: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'

    Private Sub frmViewBox_Load(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Caption and button label both come from rpLang under the "frmViewBox" key and group 51,
        ' with items 1 and 2.
        Me.Text = rpLang("frmViewBox", 51, 1, 1, False, "", False)
        cmdClose.Text = rpLang("frmViewBox", 51, 2, 1, False, "", False)
    End Sub

    Private Sub frmViewBox_Close(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closing

        If mblnChange = False Then

        Else

        End If

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        If mblnChange = False Then

        Else

        End If
    End Sub

    Public ReadOnly Property Changed() As Boolean
        Get
            ' True once a character key has reached the text box since the last TextContent
            ' assignment.
            Changed = mblnChange
        End Get
    End Property

    Public Property TextContent() As String
        Get
            TextContent = txtContent.Text

        End Get
        Set(ByVal Value As String)
            txtContent.Text = Value
            ' Clearing the flag after assigning means programmatic loading never counts as a user
            ' change, so set this before showing the form.
            mblnChange = False
        End Set
    End Property
End Class
