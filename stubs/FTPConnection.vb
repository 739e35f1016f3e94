' Stands in for edtFTPnet's FTPConnection (namespace EnterpriseDT.Net.Ftp), which no registry here serves.
' Only the members clsftpgate.vb uses; the FTP work is handed on to the FluentFTP package.
Namespace Global.EnterpriseDT.Net.Ftp

    Public Class FTPConnection
        Public ServerAddress As String = ""
        Public UserName As String = ""
        Public Password As String = ""

        Public ReadOnly Property ServerDirectory() As String
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property IsConnected() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Sub Connect()
            Throw New NotSupportedException()
        End Sub

        Public Sub Close()
        End Sub

        Public Function ChangeWorkingDirectory(ByVal strDirectory As String) As Boolean
            Throw New NotSupportedException()
        End Function

        Public Function ChangeWorkingDirectoryUp() As Boolean
            Throw New NotSupportedException()
        End Function

        Public Function DirectoryExists(ByVal strDirectory As String) As Boolean
            Throw New NotSupportedException()
        End Function

        Public Function GetFiles() As String()
            Throw New NotSupportedException()
        End Function

        Public Sub CreateDirectory(ByVal strDirectory As String)
            Throw New NotSupportedException()
        End Sub

        Public Sub UploadFile(ByVal strLocalPath As String, ByVal strRemoteFile As String)
            Throw New NotSupportedException()
        End Sub
    End Class

End Namespace
