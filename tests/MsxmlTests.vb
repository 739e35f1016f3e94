Imports Xunit

''' <summary>
''' The program's XML, FTP and FileSystemObject work, through the program's own calls: a broken system file,
''' a style sheet applied with a parameter and document(), an upload to an ftp: destination and the removal of
''' a folder. The FTP test starts a local server (Debian package python3-pyftpdlib, port 21).
''' </summary>
Public Class MsxmlTests

    ''' <summary>A fresh folder under the temp folder.</summary>
    Private Shared Function NewFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "sv-msxml-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    <Fact>
    Public Sub BrokenSystemFileFailsTheLoadWithTheParsersReasonAndLine()
        Dim strFolder As String = NewFolder()
        File.WriteAllText(strFolder & "/system.xcf", "<system_settings>" & vbLf & "<files></system_settings>")
        Dim objNames As New CdatRpSystemNames
        Assert.False(objNames.Load(strFolder))
        Assert.Contains("<files></system_settings>", objNames.LoadErrStr)
    End Sub

    <Fact>
    Public Sub StyleSheetIsAppliedWithItsParameterAndDocumentFunction()
        Dim strFolder As String = NewFolder()
        File.WriteAllText(strFolder & "/names.xml", "<names><n>x</n><n>y</n></names>")
        File.WriteAllText(strFolder & "/sheet.xsl", "<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>" &
            "<xsl:param name='who' select='0'/>" &
            "<xsl:template match='/*'><out who='{$who}' names='{count(document(""names.xml"")//n)}'><xsl:value-of select='name()'/></out></xsl:template></xsl:stylesheet>")
        Dim objDom As New MSXML2.DOMDocument60
        Assert.True(objDom.loadXML("<source/>"))
        Dim objOut As MSXML2.DOMDocument60 = RpTransfer.rpU.ApplyTemplate(objDom.documentElement, strFolder & "\sheet.xsl", "who:anna")
        Assert.Equal("<out who=""anna"" names=""2"">source</out>", objOut.xml)
    End Sub

    <Fact>
    Public Sub CopyToAnFtpDestinationPutsTheFileOnTheServer()
        Dim strRoot As String = NewFolder()
        Dim strSrc As String = NewFolder()
        File.WriteAllText(strSrc & "/report.txt", "on the server")
        Dim objServer As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -p 21 -w -u tester -P secret -d " & strRoot) With {.UseShellExecute = False, .RedirectStandardError = True})
        ' the gate asks for the login as the program does; asked again (a failed login), the user cancels
        Dim intAsked As Integer = 0
        Dim tmr As New Timer With {.Interval = 300}
        Try
            Threading.Thread.Sleep(1500)
            AddHandler tmr.Tick, Sub(s, e)
                                     For Each frm As Form In Application.OpenForms
                                         If TypeOf frm Is dlgLogin AndAlso frm.Visible AndAlso CType(frm, dlgLogin).SrvAdddress = "localhost" Then
                                             intAsked += 1
                                             CType(frm, dlgLogin).txtLogName.Text = "tester"
                                             CType(frm, dlgLogin).txtLogPassword.Text = "secret"
                                             If intAsked = 1 Then CType(frm, dlgLogin).OK_Button.PerformClick() Else CType(frm, dlgLogin).Cancel_Button.PerformClick()
                                             Exit For
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            Assert.True(RpTransfer.rpU.CopyFile(strSrc & "\report.txt", "ftp://localhost/inbox/day1/report.txt"))
            Assert.Equal("on the server", File.ReadAllText(strRoot & "/inbox/day1/report.txt"))
        Finally
            tmr.Stop()
            If Not objServer.HasExited Then objServer.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub FileSystemObjectRemovesAFolderWithItsContentAndGivesTheWindowsFolder()
        Dim strFolder As String = NewFolder()
        Directory.CreateDirectory(strFolder & "/sub")
        File.WriteAllText(strFolder & "/sub/a.txt", "a")
        Assert.True(RpTransfer.rpU.RemoveFolder(strFolder.Replace("/", "\")))
        Assert.False(Directory.Exists(strFolder))
        ' a folder no longer there is an error the caller gets as False
        Assert.False(RpTransfer.rpU.RemoveFolder(strFolder))
        Assert.True(Directory.Exists(RpTransfer.rpU.GetWindowsWayStr()))
    End Sub

End Class
