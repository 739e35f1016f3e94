''' <summary>What several test classes set up alike: the shipped work folder, and acting in a modal window.</summary>
Friend Module TestFolders

    ''' <summary>The repository's work-folder/, found upwards from the tests' folder.</summary>
    Friend Function ShippedWorkFolder() As String
        Dim strRoot As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(strRoot, "work-folder"))
            strRoot = Path.GetDirectoryName(strRoot.TrimEnd("/"c, "\"c))
        Loop
        Return Path.Combine(strRoot, "work-folder")
    End Function

    ''' <summary>A copy of the shipped work-folder/ in strTo, by default a new temporary folder.</summary>
    Friend Function CopyOfWorkFolder(Optional ByVal strTo As String = "") As String
        Dim strFrom As String = ShippedWorkFolder()
        If strTo = "" Then strTo = Path.Combine(Path.GetTempPath(), "sv-wf-" & Guid.NewGuid().ToString("N"))
        For Each strFile As String In Directory.GetFiles(strFrom, "*", SearchOption.AllDirectories)
            Dim strFileTo As String = strTo & strFile.Substring(strFrom.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(strFileTo))
            File.Copy(strFile, strFileTo)
        Next
        Return strTo
    End Function

    ''' <summary>Runs objAct in the message loop of the next modal window.</summary>
    Friend Sub WhenShown(ByVal objAct As Action)
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub(s, e)
                                 tmr.Stop()
                                 objAct()
                             End Sub
        tmr.Start()
    End Sub

End Module
