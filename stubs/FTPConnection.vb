' Stands in for edtFTPnet's FTPConnection (namespace EnterpriseDT.Net.Ftp), which no registry here serves.
' Only the members clsftpgate.vb uses; the FTP work is handed on to the FluentFTP package (FtpClient).
' As in edtFTPnet, a command the server refuses raises an exception.
Imports FluentFTP

Namespace Global.EnterpriseDT.Net.Ftp

    Public Class FTPConnection
        Public ServerAddress As String = ""
        Public UserName As String = ""
        Public Password As String = ""
        Private mobjClient As FtpClient

        ' the server's working directory
        Public ReadOnly Property ServerDirectory() As String
            Get
                Return mobjClient.GetWorkingDirectory()
            End Get
        End Property

        Public ReadOnly Property IsConnected() As Boolean
            Get
                Return mobjClient IsNot Nothing AndAlso mobjClient.IsConnected
            End Get
        End Property

        Public Sub Connect()
            mobjClient = New FtpClient(ServerAddress, UserName, Password)
            mobjClient.Connect()
        End Sub

        Public Sub Close()
            mobjClient.Disconnect()
        End Sub

        Public Function ChangeWorkingDirectory(ByVal strDirectory As String) As Boolean
            mobjClient.SetWorkingDirectory(strDirectory)
            Return True
        End Function

        Public Function ChangeWorkingDirectoryUp() As Boolean
            ' to the parent of the working directory (FluentFTP refuses "..")
            Dim strDirectory As String = mobjClient.GetWorkingDirectory().TrimEnd("/"c)
            mobjClient.SetWorkingDirectory(If(strDirectory.LastIndexOf("/"c) > 0, strDirectory.Substring(0, strDirectory.LastIndexOf("/"c)), "/"))
            Return True
        End Function

        Public Function DirectoryExists(ByVal strDirectory As String) As Boolean
            Return mobjClient.DirectoryExists(strDirectory)
        End Function

        ' the names in the working directory
        Public Function GetFiles() As String()
            Return mobjClient.GetNameListing()
        End Function

        Public Sub CreateDirectory(ByVal strDirectory As String)
            mobjClient.CreateDirectory(strDirectory)
        End Sub

        ' a local file into the working directory, replacing a file of that name
        Public Sub UploadFile(ByVal strLocalPath As String, ByVal strRemoteFile As String)
            If mobjClient.UploadFile(strLocalPath.Replace("\"c, IO.Path.DirectorySeparatorChar), strRemoteFile, FtpRemoteExists.Overwrite) = FtpStatus.Failed Then
                Throw New IO.IOException("Upload failed: " & strLocalPath)
            End If
        End Sub
    End Class

End Namespace
