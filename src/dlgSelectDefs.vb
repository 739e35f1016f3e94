''' <summary>
''' Load sets the title, two labels and both button captions from rpLang entries under index 52, and
''' callers read DialogResult, which becomes OK only through the OK button and Cancel through the
''' Cancel button.
''' </summary>
Public Class dlgSelectDefs
    ' simple dialog, which presents checklist, letting user choose from list of definitions

    Private Sub dlgSelectDefs_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Me.Text = rpLang("dlgXdsCompare", 52, 2)
        lbl01Caption.Text = rpLang("dlgXdsCompare", 52, 1)
        lbl03Text2.Text = rpLang("dlgXdsCompare", 52, 3)
        OK_Button.Text = rpLang("dlgXdsCompare", 52, 4)
        Cancel_Button.Text = rpLang("dlgXdsCompare", 52, 4, 2)
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' An empty selection shows a warning and leaves the dialog open, so a caller that sees OK
        ' always has at least one checked item.
        If Me.lstCheckDefList.CheckedItems.Count = 0 Then
            ' warn the user here 
            MsgBox(rpLang("dlgXdsCompare", 52, 5), vbOKOnly, rpData.Caption)
        Else
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
