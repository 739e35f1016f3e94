' Stands in for the Scripting Runtime's FileSystemObject (scrrun.dll, COM): only GetSpecialFolder(...).Path and
' DeleteFolder, as the program calls them, over System.IO. The program's CreateObject("Scripting.FileSystemObject")
' makes it under Mono, whose CreateObject finds a loaded class by its ProgId (no COM).
Imports System.Runtime.InteropServices

Namespace Global.Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        ' 0 is the Windows folder; where there is none (Linux) the root of the file system
        Public Function GetSpecialFolder(ByVal SpecialFolder As Integer) As Folder
            Dim strPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
            If strPath = "" Then strPath = IO.Path.DirectorySeparatorChar
            Return New Folder(strPath)
        End Function

        ' the folder with all its content
        Public Sub DeleteFolder(ByVal FolderSpec As String)
            IO.Directory.Delete(FolderSpec, True)
        End Sub
    End Class

    Public Class Folder
        Public ReadOnly Path As String

        Friend Sub New(ByVal strPath As String)
            Path = strPath
        End Sub
    End Class

End Namespace
