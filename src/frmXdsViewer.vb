' Sets the error-log and analysis tab captions from language resources when the form loads, and
' can fill the error grid with two fixed sample rows.
Imports sellaVan.RpTransfer
Public Class frmXdsViewer
    Private Sub TestObsluhyGridu(sender As Object, e As EventArgs)
        ' The later writes to rows 0 and 1 assume the grid was empty, because each Rows.Add
        ' appends one row at the end.
        grdErrors.Rows.Add()
        grdErrors.Rows(0).Cells(0).Value = "10.10.2014 9:28"
        grdErrors.Rows(0).Cells(1).Value = "test.pokus"
        grdErrors.Rows(0).Cells(2).Value = "To je jen taková malá zkouška."
        grdErrors.Rows.Add()
        grdErrors.Rows(1).Cells(0).Value = "11.10.2014 9:20"
        grdErrors.Rows(1).Cells(1).Value = "test.zkouska"
        grdErrors.Rows(1).Cells(2).Value = "To je také malinkatá zkouška."
    End Sub

    Private Sub frmXdsViewer_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Both captions come from group 51 of the frmXdsViewer resource, as items 1 and 2.
        tpgErrorLog.Text = rpLang("frmXdsViewer", 51, 1, 1, False, "", False)
        tpgAnalyse.Text = rpLang("frmXdsViewer", 51, 2, 1, False, "", False)
    End Sub
End Class
