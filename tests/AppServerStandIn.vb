''' <summary>
''' The application-server stand-in (stubs/AppServer, built by tests/run) started for a test: the
''' process listens on a port of this machine and works on a copy of a data folder (by default the
''' shipped stubs/AppServer/data). Address is http://127.0.1:port, an address the new-application
''' wizard accepts. Given a database prefix, it works on a MariaDB database of its own, named by
''' the prefix and a random part (its db-connection.txt). Dispose stops the process, drops that
''' database and removes the copy.
''' </summary>
Friend Class AppServerStandIn
    Implements IDisposable

    Private mobjProcess As Diagnostics.Process
    Private ReadOnly mobjLog As New Text.StringBuilder

    Friend ReadOnly Port As Integer
    Friend ReadOnly DataFolder As String
    Friend ReadOnly Database As String = ""

    ''' <summary>Starts the stand-in; objRoleDad, if given, stands where an install puts a role's DAD.</summary>
    Friend Sub New(ByVal intPort As Integer, Optional ByVal strDataFrom As String = "", Optional ByVal strDbPrefix As String = "", Optional ByVal objRoleDad As Xml.Linq.XElement = Nothing)
        If strDataFrom = "" Then strDataFrom = Path.Combine(RepoFolder(), "stubs", "AppServer", "data")
        Port = intPort
        DataFolder = Path.Combine(Path.GetTempPath(), "sv-srv-" & Guid.NewGuid().ToString("N"))
        For Each strFile As String In Directory.GetFiles(strDataFrom, "*", SearchOption.AllDirectories)
            Dim strTo As String = DataFolder & strFile.Substring(strDataFrom.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(strTo))
            File.Copy(strFile, strTo)
        Next
        If strDbPrefix <> "" Then
            Database = strDbPrefix & Guid.NewGuid().ToString("N").Substring(0, 12)
            File.WriteAllText(DataFolder & "/db-connection.txt", "Server=/run/mysqld/mysqld.sock;Protocol=Unix;User ID=root;Database=" & Database)
        End If
        If objRoleDad IsNot Nothing Then RoleDad(objRoleDad)
        Start()
    End Sub

    ''' <summary>Puts objDad where an install puts the DAD of the role R0000001.</summary>
    Friend Sub RoleDad(ByVal objDad As Xml.Linq.XElement)
        Directory.CreateDirectory(DataFolder & "/database/roles/R0000001")
        objDad.Save(DataFolder & "/database/roles/R0000001/dad.xml")
    End Sub

    Friend ReadOnly Property Address As String
        Get
            Return "http://127.0.1:" & Port
        End Get
    End Property

    ''' <summary>What the stand-in wrote: one line per HTTP request it got.</summary>
    Friend ReadOnly Property Log As String
        Get
            SyncLock mobjLog
                Return mobjLog.ToString()
            End SyncLock
        End Get
    End Property

    ''' <summary>Starts the process (again after Stop, on the same data) and waits until it takes connections.</summary>
    Friend Sub Start()
        Dim strExe As String = Path.Combine(RepoFolder(), "stubs", "AppServer", "bin", "Debug", "net48", "AppServer.exe")
        Dim objInfo As New Diagnostics.ProcessStartInfo("mono", """" & strExe & """ " & Port & " """ & DataFolder & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        mobjProcess = Diagnostics.Process.Start(objInfo)
        AddHandler mobjProcess.OutputDataReceived, AddressOf AddToLog
        AddHandler mobjProcess.ErrorDataReceived, AddressOf AddToLog
        mobjProcess.BeginOutputReadLine()
        mobjProcess.BeginErrorReadLine()
        Dim datUntil As Date = Now.AddSeconds(30)
        Do Until Now > datUntil
            If mobjProcess.HasExited Then Exit Do
            Try
                Using objTcp As New Net.Sockets.TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Loop
        Throw New InvalidOperationException("The stand-in server did not start on port " & Port & ": " & Log)
    End Sub

    Friend Sub [Stop]()
        If mobjProcess Is Nothing Then Exit Sub
        If Not mobjProcess.HasExited Then mobjProcess.Kill()
        mobjProcess.WaitForExit()
        mobjProcess = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
        If Database <> "" Then
            Try
                Diagnostics.Process.Start("mysql", "-e ""DROP DATABASE IF EXISTS " & Database & """").WaitForExit()
            Catch ex As ComponentModel.Win32Exception
            End Try
        End If
        Directory.Delete(DataFolder, True)
    End Sub

    Private Sub AddToLog(ByVal sender As Object, ByVal e As Diagnostics.DataReceivedEventArgs)
        If e.Data Is Nothing Then Exit Sub
        SyncLock mobjLog
            mobjLog.AppendLine(e.Data)
        End SyncLock
    End Sub

    Private Shared Function RepoFolder() As String
        Return Path.GetDirectoryName(ShippedWorkFolder())
    End Function

End Class
