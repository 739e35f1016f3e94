' Preview dialog that shows a reference in a web browser control and reports the user's choice
' through Result as "run" or "cancel". Setting XmlRefToPreview navigates and clears the choice;
' Run and Stop hide the form rather than close it, so the caller can still read Result; closing
' without choosing yields "cancel".
Option Compare Text

Public Class frmAstPreview
    Private mstrResult As String = ""
    Private mstrXmlRefToPreview As String = ""

    Public Property XmlRefToPreview() As String
        Get
            XmlRefToPreview = mstrXmlRefToPreview
        End Get
        Set(ByVal value As String)
            mstrXmlRefToPreview = value

            webPreview.Navigate(value)
            ' Cleared so a choice from an earlier showing of the form does not carry over to this
            ' preview.
            mstrResult = ""
        End Set
    End Property

    Public Property Caption() As String
        Get
            Caption = lblCaption.Text
        End Get
        Set(ByVal value As String)
            lblCaption.Text = value
        End Set
    End Property

    Public ReadOnly Property Result() As String
        Get
            Result = mstrResult
        End Get
    End Property

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
        mstrResult = "cancel"
        Me.Hide()
    End Sub

    Private Sub btnRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRun.Click
        mstrResult = "run"
        Me.Hide()
    End Sub

    Private Sub frmPreview_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing without pressing a button counts as cancel, while an earlier "run" is kept.
        If mstrResult = "" Then mstrResult = "cancel"
    End Sub

    Private Sub frmPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load also clears the result, so each first showing starts without a choice.
        mstrResult = ""
    End Sub
End Class
