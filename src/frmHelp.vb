''' <summary>
''' Shows a local page (.htm/.xml, with an optional ?query) or a URL and stays modal until closed.
''' A page hands its result back through its document title, which lands in frmMain.HelpRestVal;
''' the title "close" closes the window.
''' </summary>
Public Class frmHelp

    Public Sub ShowPage(ByVal strPathOrUrl As String)
        Dim strQuery As String = rpU.SubstrAfter(strPathOrUrl, "?")

        ' A result left by an earlier page must not be read as this page's result.
        frmMain.HelpRestVal = ""
        If rpU.IsItHttpPath(strPathOrUrl) Then
            webHelp.Navigate(strPathOrUrl)
        Else
            ' A local file keeps its query only when given as a file URL. Uri takes a full path
            ' in the system's own separators, so "\a\b.htm" is made one first.
            strPathOrUrl = New Uri(IO.Path.GetFullPath(rpU.SubstrBefore(strPathOrUrl, "?").Replace("\"c, IO.Path.DirectorySeparatorChar))).AbsoluteUri & IIf(strQuery = "", "", "?" & strQuery)
            webHelp.Navigate(strPathOrUrl)
        End If
        ' The page's title replaces this once it is loaded.
        Me.Text = strPathOrUrl
        Me.ShowDialog()
    End Sub

    Private Sub webHelp_DocumentTitleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles webHelp.DocumentTitleChanged
        Dim strTitle As String = webHelp.DocumentTitle

        If strTitle = "close" Then
            Me.Close()
        Else
            Me.Text = strTitle
            frmMain.HelpRestVal = strTitle
        End If
    End Sub

End Class
