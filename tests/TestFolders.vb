Imports System.Linq
Imports System.Reflection

''' <summary>
''' What several test classes set up alike: the shipped work folder and a new application in a copy of it, a first
''' version ready for its completion, acting in a modal window, clicking as a user clicks, and reading and
''' answering Mono's message boxes.
''' </summary>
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

    ''' <summary>
    ''' A new application in a copy of the shipped work folder, its system folder that copy and its server
    ''' strServer (where given), with nothing unsaved; gives the copy's folder.
    ''' </summary>
    Friend Function NewAppInCopy(Optional ByVal strServer As String = "") As String
        Dim strWf As String = CopyOfWorkFolder()
        RpTransfer.rpData.WorkFolder = strWf
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage())
        Assert.True(RpTransfer.rpSettings.NewClientApp(True))
        With RpTransfer.rpSettings.AppSettings
            .BasicReplicFoldersSystem = strWf
            If strServer <> "" Then .BasicServerFoldersSrvName = strServer
            .Changed = False
        End With
        Return strWf
    End Function

    ''' <summary>
    ''' The open application, in strApp, gets a first version (ver01-00-00 in its vers folder) and is saved as strXcf;
    ''' the version is set up for the create-version wizard's first step on the main XDS strXds alone.
    ''' </summary>
    Friend Sub FirstVersionToComplete(ByVal strApp As String, ByVal strXcf As String, ByVal strXds As String)
        With RpTransfer.rpSettings
            .AppSettings.BasicReplicFoldersAppSyst = strApp
            .AppSettings.BasicReplicFoldersVersions = strApp & "\vers"
            .AppSettings.BasicCustomerDefaultLang = "cs"
            .AppSettings.VersionsAddVersion("first", "01", "00", "00", "", "0", "ver01-00-00")
            .AppSettings.Save(strXcf)
            .ConfigVer.SetAsNew()
            Assert.True(.IsPossibleToStartCreation(False), .RpError.Description)
            .ConfigVer.CreationInputsXDSMain = strXds
            .ConfigVer.CreationInputsXDSOnlyMain = True
        End With
        RpTransfer.rpFrmLdr.Wizard.FormDoing.Create()
    End Sub

    ''' <summary>Runs objAct in the message loop of the next modal window.</summary>
    Friend Sub WhenShown(ByVal objAct As Action)
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub(s, e)
                                 tmr.Stop()
                                 objAct()
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>Clicks a control as the user does: its Click event runs its handler, shown or not.</summary>
    Friend Sub Click(ByVal ctl As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {EventArgs.Empty})
    End Sub

    ''' <summary>Raises a window's Activated event, as a window manager does when it shows the window (the tests' display has none).</summary>
    Friend Sub RaiseActivated(ByVal frm As Form)
        GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {EventArgs.Empty})
    End Sub

    ''' <summary>The text of a message box: Mono's draws its text itself and keeps it in a private field (else the window's caption).</summary>
    Friend Function MessageBoxText(ByVal frm As Form) As String
        Dim objField As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(objField Is Nothing, frm.Text, CStr(objField.GetValue(frm)))
    End Function

    ''' <summary>Presses the window's button named first in astrNames that it has (its text without the '&amp;'), else its first button.</summary>
    Friend Sub Press(ByVal frm As Form, ByVal ParamArray astrNames() As String)
        Dim lstButtons As List(Of Button) = frm.Controls.OfType(Of Button)().ToList()
        Dim btn As Button = astrNames.Select(Function(n) lstButtons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = n)).FirstOrDefault(Function(b) b IsNot Nothing)
        If btn Is Nothing Then btn = lstButtons.First()
        btn.PerformClick()
    End Sub

End Module
