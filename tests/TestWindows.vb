Imports System.Linq

''' <summary>
''' Every window seen while it lives, disposed with it (left to the finalizer, an owned dialog would
''' reach for its owner's layout after the test run has shut the drawing down).
''' </summary>
Friend NotInheritable Class WindowsSeen
    Implements IDisposable

    Private Shared mobjLive As WindowsSeen
    Private ReadOnly mobjSeen As New HashSet(Of Form)
    Private ReadOnly mtmrSee As New Timer With {.Interval = 100}

    Friend Sub New()
        mobjLive = Me
        AddHandler mtmrSee.Tick, Sub(s, e) SeeOpen()
        mtmrSee.Start()
    End Sub

    ''' <summary>Keeps frm as well, while windows are kept: a window that may be closed before the next look.</summary>
    Friend Shared Sub See(ByVal frm As Form)
        If mobjLive IsNot Nothing Then mobjLive.mobjSeen.Add(frm)
    End Sub

    Private Sub SeeOpen()
        For Each frm As Form In Application.OpenForms
            mobjSeen.Add(frm)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mtmrSee.Stop()
        SeeOpen()
        For Each frm As Form In mobjSeen
            If Not frm.IsDisposed Then frm.Dispose()
        Next
        mobjSeen.Clear()
        If mobjLive Is Me Then mobjLive = Nothing
    End Sub

End Class

''' <summary>
''' While it lives, answers each message box the program shows with the first of Buttons it has
''' (Yes, else OK) and keeps its text, closes each error window and keeps its number and text, and
''' fills each input box with the next of the given values.
''' </summary>
Friend NotInheritable Class Answerer
    Implements IDisposable

    Private ReadOnly mtmr As New Timer With {.Interval = 200}
    Private ReadOnly mobjInputs As New Queue(Of String)
    Friend ReadOnly Texts As New List(Of String)
    Friend Buttons As String() = {"Yes", "OK"}

    Friend Sub New(ByVal ParamArray astrInputs() As String)
        For Each strInput As String In astrInputs
            mobjInputs.Enqueue(strInput)
        Next
        AddHandler mtmr.Tick, AddressOf Answer
        mtmr.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().Reverse()
            If Not frm.Visible Then Continue For
            WindowsSeen.See(frm)
            If frm.GetType().Name = "MessageBoxForm" Then
                Texts.Add(MessageBoxText(frm))
                Press(frm, Buttons.Concat({"OK"}).ToArray())
                Exit Sub
            ElseIf TypeOf frm Is frmErrorView Then
                Texts.Add("error " & DirectCast(frm, frmErrorView).lblNumber.Text & ": " & DirectCast(frm, frmErrorView).txtError.Text)
                frm.Close()
                Exit Sub
            ElseIf frm.GetType() Is GetType(Form) AndAlso mobjInputs.Count > 0 Then
                AllControls(frm).OfType(Of TextBox)().First().Text = mobjInputs.Dequeue()
                AllControls(frm).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                Exit Sub
            End If
        Next
    End Sub

    Private Shared Function AllControls(ByVal ctl As Control) As IEnumerable(Of Control)
        Return ctl.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mtmr.Stop()
    End Sub

End Class
