' Stands in for one member of the VB run-time, Microsoft.VisualBasic.FileSystem.Dir, where Mono's fails here:
' Mono's Dir("\tmp", vbDirectory) gives "" for a folder right under the root, where Windows' Dir names the folder.
' All else is handed on to the run-time's Dir.
Friend Module VbDir

    Friend Function Dir() As String
        Return FileSystem.Dir()
    End Function

    Friend Function Dir(ByVal PathName As String, Optional ByVal Attributes As FileAttribute = FileAttribute.Normal) As String
        Dir = FileSystem.Dir(PathName, Attributes)
        If Dir = "" And (Attributes And FileAttribute.Directory) <> 0 Then
            If IO.Directory.Exists(PathName) Then Dir = IO.Path.GetFileName(Replace(PathName, "\", "/").TrimEnd("/"c))
        End If
    End Function

End Module
