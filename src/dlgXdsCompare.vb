''' <summary>
''' Three-button dialog that returns the user's choice only through DialogResult, closing itself
''' after each click: OK, Cancel, or Yes for the compare button, with Load setting the captions from
''' rpLang entries under index 51.
''' </summary>
Public Class dlgXdsCompare
    Private Sub dlgXdsCompare_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        Me.Text = rpLang("dlgXdsCompare", 51, 2, 2)

        lbl01Caption.Text = rpLang("dlgXdsCompare", 51, 1)
        lbl02Text1.Text = rpLang("dlgXdsCompare", 51, 2)
        lbl03Text2.Text = rpLang("dlgXdsCompare", 51, 3)

        OK_Button.Text = rpLang("dlgXdsCompare", 51, 4)
        Cancel_Button.Text = rpLang("dlgXdsCompare", 51, 4, 2)
        btnCompare.Text = rpLang("dlgXdsCompare", 51, 4, 3)

    End Sub
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Yes is what sets the compare choice apart from OK, so the caller must test for it
    ''' explicitly.
    ''' </summary>
    Private Sub btnCompare_Click(sender As Object, e As EventArgs) Handles btnCompare.Click
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub
End Class
