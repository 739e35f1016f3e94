Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' The download server stand-in, stubs/download, served by python3's http.server on a free port of
''' this machine for the test class and stopped after it.
''' </summary>
Public Class DownloadServer
    Implements IDisposable

    Public ReadOnly Url As String
    Private ReadOnly mprcServer As Process

    Public Sub New()
        Me.New(Path.Combine(Path.GetDirectoryName(ShippedWorkFolder()), "stubs", "download"))
    End Sub

    ''' <summary>Serves the tree strTree instead.</summary>
    Friend Sub New(ByVal strTree As String)
        Dim intPort As Integer = DownloadTests.FreePort()
        mprcServer = Process.Start(New ProcessStartInfo("python3", "-m http.server " & intPort & " --bind 127.0.0.1 --directory """ & strTree & """") With {
                                   .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        ' its request log is read and dropped, so a full pipe never stops it
        AddHandler mprcServer.ErrorDataReceived, Sub(s, e)
                                                 End Sub
        mprcServer.BeginErrorReadLine()
        Url = "http://localhost:" & intPort
        For intTry As Integer = 1 To 100
            Try
                Using objClient As New TcpClient("127.0.0.1", intPort)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mprcServer.HasExited Then mprcServer.Kill()
        mprcServer.WaitForExit()
        mprcServer.Dispose()
    End Sub
End Class

''' <summary>
''' The updates, installs and downloads that come from the download server, run through the
''' program's own classes against the served stand-in. Each test is a new start: the download
''' address (My.Settings.DownloadServerRef) names the stand-in when the start's updater is made, and
''' nothing has been installed in this run. While a test runs, one timer answers message boxes (Yes,
''' else OK) and keeps their texts; another raises the downloading window's Activated event, which a
''' window manager raises when it is shown (the tests' display has none).
''' </summary>
Public Class DownloadTests
    Implements IClassFixture(Of DownloadServer), IDisposable

    Private Const SHIPPED_FUS As Long = 1213121
    Private Const UPDATED_FUS As Long = 1213122

    Private ReadOnly mobjSrv As DownloadServer
    Private ReadOnly mobjOldData As CBlvData = RpTransfer.rpData
    Private ReadOnly mobjOldUpdater As CdatUpdater = RpTransfer.rpUpdater
    Private ReadOnly mstrOldRef As String = MySettings.Default.DownloadServerRef
    Private ReadOnly mlstMessages As New List(Of String)
    Private ReadOnly mtmrAnswer As New Timer With {.Interval = 150}
    Private ReadOnly mtmrActivate As New Timer With {.Interval = 150}
    Private ReadOnly mlstActivated As New List(Of Form)
    Private ReadOnly mlstHooked As New List(Of Form)

    Public Sub New(ByVal objSrv As DownloadServer)
        mobjSrv = objSrv
        MySettings.Default.DownloadServerRef = objSrv.Url
        RpTransfer.rpUpdater = New CdatUpdater
        RpTransfer.rpData = New CBlvData
        AddHandler mtmrAnswer.Tick, Sub(s, e) AnswerMessageBox()
        AddHandler mtmrActivate.Tick, Sub(s, e) ActivateDownloading()
        mtmrAnswer.Start()
        mtmrActivate.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mtmrAnswer.Stop()
        mtmrActivate.Stop()
        For Each frm As Form In Application.OpenForms.OfType(Of frmMain)().ToList()
            frm.Visible = False
        Next
        RpTransfer.rpSettings.AppSettings.Changed = False
        RpTransfer.rpData = mobjOldData
        RpTransfer.rpUpdater = mobjOldUpdater
        MySettings.Default.DownloadServerRef = mstrOldRef
        RpTransfer.rpSettings.FusInfoReload()
    End Sub

    Private Sub AnswerMessageBox()
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf frm Is frmErrorView AndAlso frm.Visible Then
                mlstMessages.Add(CType(frm, frmErrorView).txtError.Text)
                frm.Close()
                Exit Sub
            End If
            If frm.GetType().Name = "MessageBoxForm" AndAlso frm.Visible Then
                mlstMessages.Add(MessageBoxText(frm))
                Press(frm, "Yes", "OK")
                Exit Sub
            End If
        Next
    End Sub

    Private Sub ActivateDownloading()
        For Each frm As frmDownloading In Application.OpenForms.OfType(Of frmDownloading)().ToList()
            If frm.Visible AndAlso Not mlstActivated.Contains(frm) Then
                ' shown again at once for the next list: activated again
                If Not mlstHooked.Contains(frm) Then AddHandler frm.VisibleChanged, Sub(s, e) If Not frm.Visible Then mlstActivated.Remove(frm)
                mlstHooked.Add(frm)
                mlstActivated.Add(frm)
                RaiseActivated(frm)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Starts on the work folder strWork as frmMain's first activation does. A start that asks
    ''' again to install the folder loops until the folder holds system.xcf: the shipped one is put
    ''' there then, so that the start ends and the test fails on its checks.
    ''' </summary>
    Private Sub StartOn(ByVal strWork As String)
        AddHandler mtmrAnswer.Tick, Sub(s, e)
                                        If mlstMessages.Count > 1 AndAlso Not File.Exists(strWork & "/system.xcf") Then File.Copy(ShippedWorkFolder() & "/system.xcf", strWork & "/system.xcf")
                                    End Sub
        RpTransfer.rpSettings.AppSettings.Loaded = False   ' as at a start: no application open (other tests open one)
        RpTransfer.rpData.WorkFolder = strWork
        RpTransfer.rpSettings.FusInfoReload()
        RpTransfer.rpData.InitOpenFile()
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage(), RpTransfer.rpSettings.RpError.Description)
    End Sub

    Friend Shared Function FreePort() As Integer
        Dim lsnFree As New TcpListener(IPAddress.Loopback, 0)
        lsnFree.Start()
        FreePort = CType(lsnFree.LocalEndpoint, IPEndPoint).Port
        lsnFree.Stop()
    End Function

    Private Shared Function Served(ByVal strArea As String, ByVal strPath As String) As String
        Return File.ReadAllText(Path.Combine(Path.GetDirectoryName(ShippedWorkFolder()), "stubs", "download", strArea, strPath))
    End Function

    ''' <summary>
    ''' The start's update check with the stand-in reachable asks nothing; the replicator update
    ''' newer than the folder's fus.xcf brings its language file, general files are fetched again,
    ''' a file the user's work writes (establish) is kept, and fus.xcf records the new version.
    ''' </summary>
    <Fact>
    Public Sub StartUpdateCheckBringsTheNewerReplicatorUpdateIntoTheWorkFolder()
        Dim strWork As String = CopyOfWorkFolder()
        File.WriteAllText(strWork & "/temps/x-common.xml", "<area name='changed here'/>")
        File.WriteAllText(strWork & "/xds-designer/xds-design-setts.xml", "<xds-design-setts mine='true'/>")
        StartOn(strWork)
        Assert.Empty(mlstMessages)
        Assert.Equal(Served("replicator", "updates/U1213122/lang/cs-repl.xml"), File.ReadAllText(strWork & "/lang/cs-repl.xml"))
        Assert.Equal(File.ReadAllText(ShippedWorkFolder() & "/temps/x-common.xml"), File.ReadAllText(strWork & "/temps/x-common.xml"))
        Assert.Equal("<xds-design-setts mine='true'/>", File.ReadAllText(strWork & "/xds-designer/xds-design-setts.xml"))
        RpTransfer.rpSettings.FusInfoReload()
        Assert.Equal(UPDATED_FUS, RpTransfer.rpSettings.FusReplicatorVersion)
    End Sub

    ''' <summary>An offered update that fails (a file it brings can't be written) keeps the work folder for the start.</summary>
    <Fact>
    Public Sub StartWhoseUpdateFailsKeepsTheWorkFolder()
        Dim strWork As String = CopyOfWorkFolder()
        File.Delete(strWork & "/temps/x-common.xml")
        Directory.CreateDirectory(strWork & "/temps/x-common.xml")
        StartOn(strWork)
        Assert.Contains("Download error", mlstMessages(0))
        Assert.Equal(strWork, RpTransfer.rpData.WorkFolder)
    End Sub

    ''' <summary>A folder whose fus.xcf already records the newest version is not updated.</summary>
    <Fact>
    Public Sub StartUpdateCheckLeavesAFolderAtTheNewestVersion()
        Dim strWork As String = CopyOfWorkFolder()
        File.WriteAllText(strWork & "/fus.xcf", File.ReadAllText(strWork & "/fus.xcf").Replace("'" & SHIPPED_FUS & "'", "'" & UPDATED_FUS & "'"))
        File.WriteAllText(strWork & "/temps/x-common.xml", "<area name='changed here'/>")
        StartOn(strWork)
        Assert.Empty(mlstMessages)
        Assert.Equal("<area name='changed here'/>", File.ReadAllText(strWork & "/temps/x-common.xml"))
        Assert.Equal(UPDATED_FUS, RpTransfer.rpSettings.FusReplicatorVersion)
    End Sub

    ''' <summary>
    ''' The first start on an empty folder asks whether to install it; Yes installs every shipped
    ''' file (the language file at its updated version) and the main window shows the folder.
    ''' </summary>
    <Fact>
    Public Sub FirstStartOnAnEmptyFolderInstallsTheWorkFolder()
        Dim strWork As String = Path.Combine(Path.GetTempPath(), "sv-wf-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strWork)
        StartOn(strWork)
        Assert.Single(mlstMessages)
        Assert.Contains("install it", mlstMessages(0))
        Dim strShipped As String = ShippedWorkFolder()
        For Each strFile As String In Directory.GetFiles(strShipped, "*", SearchOption.AllDirectories)
            Dim strRel As String = strFile.Substring(strShipped.Length + 1)
            If strRel = "app-meta-info.xml" OrElse strRel = "fus.xcf" Then Continue For
            Dim strExpected As String = If(strRel = "lang/cs-repl.xml", Served("replicator", "updates/U1213122/lang/cs-repl.xml"), File.ReadAllText(strFile))
            Assert.True(File.Exists(Path.Combine(strWork, strRel)), strRel & " not installed")
            Assert.Equal(strExpected, File.ReadAllText(Path.Combine(strWork, strRel)))
        Next
        Assert.Equal(UPDATED_FUS, RpTransfer.rpSettings.FusReplicatorVersion)
        Using frm As New frmMain
            frm.RefreshView()
            Assert.Contains(strWork, frm.lblIntQuavarelFolder.Text)
            Assert.Contains("[fus: " & UPDATED_FUS & "]", frm.lblIntQuavarelFolder.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Opens an application on a copy of the work folder: its intranet and brimeria at version 1 and
    ''' the custom updater "extras" of the area shop-extras at version 1 on strCustomServer, which
    ''' installs into the web folder's \extras. Offline, updates go to its replicate update folder;
    ''' with objServer it is online on that server: updates go to its web root, the folder upload,
    ''' which the server is asked to take up (web-dir). strAdminRef goes into the work folder's
    ''' system.xcf as the admin server's address.
    ''' </summary>
    Private Shared Function OpenUpdatingApp(ByVal strCustomServer As String, Optional ByVal blnBasicOff As Boolean = False,
                                            Optional ByVal objServer As AppServerStandIn = Nothing, Optional ByVal strAdminRef As String = "") As String
        Dim strWork As String = CopyOfWorkFolder()
        If strAdminRef <> "" Then File.WriteAllText(strWork & "/system.xcf", Text.RegularExpressions.Regex.Replace(File.ReadAllText(strWork & "/system.xcf"), "<admin-app-ref>[^<]*</admin-app-ref>", "<admin-app-ref>" & strAdminRef & "</admin-app-ref>"))
        RpTransfer.rpData.WorkFolder = strWork
        RpTransfer.rpSettings.FusInfoReload()
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage(), RpTransfer.rpSettings.RpError.Description)
        Dim strApp As String = Path.Combine(Path.GetTempPath(), "sv-upd-" & Guid.NewGuid().ToString("N"))
        For Each strSub As String In {"app", "vers", "update", "upload"}
            Directory.CreateDirectory(strApp & "/" & strSub)
        Next
        File.WriteAllText(strApp & "/vers/updates-list.xml", "<updates-list><versions/></updates-list>")
        Dim strServer As String = "<server-folders on-line='false'><srv-name/></server-folders>"
        If objServer IsNot Nothing Then strServer = "<server-folders on-line='true'><srv-name>" & objServer.Address & "</srv-name><web-root web-dir-bln='true' web-dir-val='" & strApp & "\upload'>" & strApp & "\upload</web-root></server-folders>"
        File.WriteAllText(strApp & "/shop.xcf", "<application_settings><basic version-of-intranet='1' version-of-brimeria='1'>" &
                          "<actualize-off>" & blnBasicOff.ToString().ToLower() & "</actualize-off><replicator-folders><app-syst>" & strApp & "\app</app-syst><versions>" & strApp & "\vers</versions>" &
                          "<system>" & strWork & "</system><updates>" & strApp & "\update</updates></replicator-folders>" & strServer & "</basic>" &
                          "<custom-updaters><updater name='extras' area='shop-extras' server='" & strCustomServer & "' target='\extras' version='1'/></custom-updaters></application_settings>")
        RpTransfer.rpSettings.AppSettings.Changed = False
        Assert.True(RpTransfer.rpSettings.OpenClientApp(strApp & "\shop.xcf"), RpTransfer.rpSettings.RpError.Description)
        Return strApp
    End Function

    ''' <summary>
    ''' Runs the install-updates wizard as cmdAppUpdate does for updates of the "normal" range
    ''' (frmMain.UpdateWeb). Returns the pages' types.
    ''' </summary>
    Private Shared Function RunUpdateWizard() As List(Of String)
        Dim objUpdate As _CStepsCLASS = New CStepsUpdateInstall
        RunUpdateWizard = RunWizard(Sub()
                                        RpTransfer.rpFrmLdr.Wizard.SetStepReference(objUpdate)
                                        objUpdate.StartWizard(False)
                                    End Sub)
        Assert.Equal(-1, objUpdate.RpError.Number)   ' closed by the user after the job, as its Close button does
    End Function

    ''' <summary>
    ''' While objStart runs, acts in the wizard it shows: Next on each page, Start on the last one,
    ''' then Close. Returns the pages' types.
    ''' </summary>
    Private Shared Function RunWizard(ByVal objStart As Action) As List(Of String)
        Dim lstPages As New List(Of String)
        Dim tmrAct As New Timer With {.Interval = 150}
        AddHandler tmrAct.Tick,
            Sub(s, e)
                Dim frmWiz As frmWizard = RpTransfer.rpFrmLdr.Wizard
                If Not frmWiz.Visible Then Exit Sub
                lstPages.Add(frmWiz.TypeOfForm)
                If frmWiz.TypeOfForm = "doing" Then
                    tmrAct.Stop()
                    frmWiz.cmdStartDoing.PerformClick()
                    frmWiz.cmdClose.PerformClick()
                ElseIf lstPages.Count > 10 Then
                    frmWiz.Close()
                Else
                    frmWiz.cmdNext.PerformClick()
                End If
            End Sub
        tmrAct.Start()
        objStart()
        tmrAct.Stop()
        RpTransfer.rpFrmLdr.WizardStopEvent = False
        Return lstPages
    End Function

    ''' <summary>
    ''' Install updates, online: the application logs in to its server; intranet and brimeria come
    ''' from the download address into the work folder's updater folder and on into the web root,
    ''' the custom updater's area comes from its own server into the application's updater folder
    ''' and on into web root\extras, where the application's own settings.xml (establish) is kept;
    ''' the server takes the web root up into its site. The new versions are recorded.
    ''' </summary>
    <Fact>
    Public Sub InstallUpdatesBringsTheBasicAndCustomAreasThroughTheServer()
        Using objServer As New AppServerStandIn(FreePort())
            Dim strApp As String = OpenUpdatingApp(mobjSrv.Url, objServer:=objServer)
            Directory.CreateDirectory(strApp & "/upload/extras")
            File.WriteAllText(strApp & "/upload/extras/settings.xml", "<extras-settings mine='true'/>")
            Assert.Equal("normal", RpTransfer.rpSettings.UpdateStatus)
            Assert.Equal({"info", "findfolder", "doing"}, RunUpdateWizard())
            Assert.Empty(mlstMessages)
            Assert.Contains("POST /solve", objServer.Log)
            Dim strWork As String = RpTransfer.rpData.WorkFolder
            Dim strSite As String = objServer.DataFolder & "/site"
            Assert.Equal(Served("intranet", "updates/U0000002/index.htm"), File.ReadAllText(strWork & "/updater/intranet/index.htm"))
            Assert.Equal(Served("intranet", "updates/U0000002/index.htm"), File.ReadAllText(strSite & "/index.htm"))
            Assert.Equal(Served("brimeria", "updates/U0000002/index.htm"), File.ReadAllText(strSite & "/brimeria/index.htm"))
            Assert.Equal(Served("shop-extras", "updates/U0000002/extras.js"), File.ReadAllText(strApp & "/app/updater/extras/extras.js"))
            Assert.Equal(Served("shop-extras", "updates/U0000002/extras.js"), File.ReadAllText(strSite & "/extras/extras.js"))
            Assert.Equal("<extras-settings mine='true'/>", File.ReadAllText(strSite & "/extras/settings.xml"))
            With RpTransfer.rpSettings
                Assert.Equal(2, .GetFusAreaVersion("intranet"))
                Assert.Equal(2, .GetFusAreaVersion("brimeria"))
                Assert.Equal(2, .AppSettings.BasicVersionOfIntranet)
                Assert.Equal(2, .AppSettings.BasicVersionOfBrimeria)
                Assert.Equal("2", .AppSettings.CustUpdaterGetProperty(0, "version"))
                Assert.Equal("none", .UpdateStatus)
            End With
        End Using
    End Sub

    ''' <summary>
    ''' A custom updater on a server of its own: the version its area is installed at is recorded in
    ''' the target's fus.xcf from that server, not from the download address (which here has no
    ''' update list).
    ''' </summary>
    <Fact>
    Public Sub CustomUpdaterRecordsTheVersionOfItsOwnServer()
        MySettings.Default.DownloadServerRef = mobjSrv.Url & "/no-list-here"
        RpTransfer.rpUpdater = New CdatUpdater
        Dim strApp As String = OpenUpdatingApp(mobjSrv.Url, blnBasicOff:=True)
        RunUpdateWizard()
        Assert.Empty(mlstMessages)
        Dim objFus As New MSXML2.DOMDocument60
        Assert.True(objFus.load(strApp & "\update\web\extras\fus.xcf"))
        Assert.Equal("2", objFus.documentElement.selectSingleNode("*[@name='shop-extras']/@version").text)
    End Sub

    ''' <summary>
    ''' A custom updater on a server of its own (a copy of the stand-in's shop-extras whose update 2 has notes and a
    ''' request for the server): the install wizard's details show that server's notes, not the download address's,
    ''' and the offline install keeps the request in the replicate update folder's requests folder.
    ''' </summary>
    <Fact>
    Public Sub CustomUpdaterShowsTheNotesOfItsOwnServerAndKeepsItsRequestOffline()
        Dim strTree As String = ShopExtrasTree()
        File.WriteAllText(strTree & "/shop-extras/!!map/U0000002.xml", Served("shop-extras", "!!map/U0000002.xml").Replace("</fu:file-map>",
                          "<fu:file name='take-up.xml' update-type='request'/><fu:update-comments><fu:update number='2'><fu:note><fu:text>Extras 2 notes</fu:text></fu:note></fu:update></fu:update-comments></fu:file-map>"))
        File.WriteAllText(strTree & "/shop-extras/updates/U0000002/take-up.xml", "<request/>")
        Using objCustom As New DownloadServer(strTree)
            Dim strApp As String = OpenUpdatingApp(objCustom.Url, blnBasicOff:=True)
            ' the details button of the wizard's first page; the notes window is closed as soon as it shows
            Dim tmrPage As New Timer With {.Interval = 150}
            AddHandler tmrPage.Tick, Sub(s, e) Application.OpenForms.OfType(Of frmHelp)().FirstOrDefault(Function(f) f.Visible)?.Close()
            tmrPage.Start()
            Dim objUpdate As _CMainCLASS = New CblvInsMaster With {.Parameters = "update"}
            objUpdate.ShowDetails()
            tmrPage.Stop()
            Dim strNotes As String = RpTransfer.rpData.WorkFolder & "/" & RpTransfer.rpSettings.System_Renamed.SfViewer & "/update-comments.xml"
            Assert.Contains("Extras 2 notes", File.ReadAllText(strNotes))
            RunUpdateWizard()
            Assert.Empty(mlstMessages)
            Dim strRequest As String = strApp & "/update/" & RpTransfer.rpSettings.System_Renamed.SfRequests & "/extras-take-up.xml"
            Assert.True(File.Exists(strRequest), strRequest)
        End Using
    End Sub

    ''' <summary>
    ''' Install an icon pack: frmMain's icon download logs in to the admin server that system.xcf's
    ''' admin-app-ref names (the application-server stand-in on stubs/admin-app) and opens its pack
    ''' selector there. The page is blank under Mono; here it hands back the pack "basic" as its
    ''' choice does (the window's result, then closing). The icon wizard fetches the pack's icons,
    ''' named by the admin server's register, into the system folder's updater\icons\basic, writes
    ''' the custom register and copies png and svg into the web folder.
    ''' </summary>
    <Fact>
    Public Sub IconPackComesFromTheAdminServerIntoTheWebFolder()
        Using objAdmin As New AppServerStandIn(FreePort(), Path.Combine(Path.GetDirectoryName(ShippedWorkFolder()), "stubs", "admin-app"))
            Dim strApp As String = OpenUpdatingApp(mobjSrv.Url, strAdminRef:=objAdmin.Address)
            Dim strWork As String = RpTransfer.rpData.WorkFolder
            Dim strWeb As String = strApp & "/update/web"
            Directory.CreateDirectory(strWeb & "/icons/g-01")   ' the site's icon folder, which its install made
            Dim frmMainWnd As frmMain = sellaVan.My.MyProject.Forms.frmMain
            Dim strPage As String = ""
            Dim tmrPage As New Timer With {.Interval = 150}
            AddHandler tmrPage.Tick, Sub(s, e)
                                         Dim frmPage As frmHelp = Application.OpenForms.OfType(Of frmHelp)().FirstOrDefault(Function(f) f.Visible)
                                         If frmPage Is Nothing Then Exit Sub
                                         tmrPage.Stop()
                                         strPage = frmPage.Text
                                         frmMainWnd.HelpRestVal = "icons|basic-g-88"
                                         frmPage.Close()
                                     End Sub
            tmrPage.Start()
            Dim lstPages As List(Of String) = RunWizard(Sub() Click(frmMainWnd.cmdAppIconDownload))
            tmrPage.Stop()
            Assert.Equal(objAdmin.Address & "/icon-selector-g-88.htm", strPage)
            Assert.Equal("doing", lstPages.Last())
            Assert.Empty(mlstMessages)
            Assert.Contains("POST /solve", objAdmin.Log)
            Dim strIcon As String = File.ReadAllText(objAdmin.DataFolder & "/site/icons-down/basic/png/save.png")
            Assert.Equal(strIcon, File.ReadAllText(strWork & "/updater/icons/basic/png/save.png"))
            Assert.True(File.Exists(strWork & "/updater/icons/basic/svg/save.svg"))
            Assert.True(File.Exists(strWork & "/updater/icons/basic/png/print.png"))
            Assert.Equal(strIcon, File.ReadAllText(strWeb & "/icons/g-01/save.png"))
            Assert.True(File.Exists(strWeb & "/icons/g-01/print.png"))
            Assert.True(File.Exists(strWeb & "/brimeria/images/ico/svg/save.svg"))
            Dim objReg As New MSXML2.DOMDocument60
            Assert.True(objReg.load(strWeb & "/icons/g-01/icons-custom-register.xml"))
            Assert.Equal(2, objReg.selectNodes("/icons-register/group[@name='basic']/icon").length)
        End Using
    End Sub

    ''' <summary>A custom updater whose own server lacks the map of its update: the install shows that server's error.</summary>
    <Fact>
    Public Sub CustomUpdaterWhoseServerLacksItsUpdateMapShowsThatServersError()
        Dim strTree As String = ShopExtrasTree()
        File.Delete(strTree & "/shop-extras/!!map/U0000002.xml")
        Using objCustom As New DownloadServer(strTree)
            OpenUpdatingApp(objCustom.Url, blnBasicOff:=True)
            RunUpdateWizard()
            Assert.Single(mlstMessages)
            Assert.Contains(objCustom.Url & "/shop-extras/!!map/U0000002.xml", mlstMessages(0))
        End Using
    End Sub

    ''' <summary>A copy of the stand-in's update list and its area shop-extras, in a new folder.</summary>
    Private Shared Function ShopExtrasTree() As String
        Dim strFrom As String = Path.Combine(Path.GetDirectoryName(ShippedWorkFolder()), "stubs", "download")
        ShopExtrasTree = Path.Combine(Path.GetTempPath(), "sv-dl-" & Guid.NewGuid().ToString("N"))
        For Each strFile As String In Directory.GetFiles(strFrom & "/shop-extras", "*", SearchOption.AllDirectories).Append(strFrom & "/!!map/updates.xml")
            Directory.CreateDirectory(Path.GetDirectoryName(ShopExtrasTree & strFile.Substring(strFrom.Length)))
            File.Copy(strFile, ShopExtrasTree & strFile.Substring(strFrom.Length))
        Next
    End Function

    ''' <summary>
    ''' An icon pack whose register the admin server can't give: the icon wizard's install stops and shows the
    ''' register's load error, and fetches nothing.
    ''' </summary>
    <Fact>
    Public Sub IconPackWithoutTheAdminServersRegisterShowsItsLoadError()
        Using objAdmin As New AppServerStandIn(FreePort(), Path.Combine(Path.GetDirectoryName(ShippedWorkFolder()), "stubs", "admin-app"))
            File.Delete(objAdmin.DataFolder & "/site/icons/icons-reg/icons-register.xml")
            OpenUpdatingApp(mobjSrv.Url, strAdminRef:=objAdmin.Address)
            Dim frmMainWnd As frmMain = sellaVan.My.MyProject.Forms.frmMain
            Dim tmrPage As New Timer With {.Interval = 150}
            AddHandler tmrPage.Tick, Sub(s, e)
                                         Dim frmPage As frmHelp = Application.OpenForms.OfType(Of frmHelp)().FirstOrDefault(Function(f) f.Visible)
                                         If frmPage Is Nothing Then Exit Sub
                                         tmrPage.Stop()
                                         frmMainWnd.HelpRestVal = "icons|basic-g-88"
                                         frmPage.Close()
                                     End Sub
            tmrPage.Start()
            Assert.Equal("doing", RunWizard(Sub() Click(frmMainWnd.cmdAppIconDownload)).Last())
            tmrPage.Stop()
            Assert.Single(mlstMessages)
            Assert.Contains("icons-register.xml", mlstMessages(0))
            Assert.False(Directory.Exists(RpTransfer.rpData.WorkFolder & "/updater/icons/basic"))
        End Using
    End Sub

    ''' <summary>One file downloaded well is no error (the count of files, not UBound, is compared).</summary>
    <Fact>
    Public Sub OneGoodDownloadShowsNoError()
        Dim strTo As String = Path.Combine(Path.GetTempPath(), "sv-dl-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strTo)
        With sellaVan.My.MyProject.Forms.frmDownloading
            .FileList = New String() {mobjSrv.Url & "/intranet/default/index.htm|" & strTo & "\web\index.htm|general"}
            .FileRemoveList = New String() {}
            .FolderRemoveList = New String() {}
            .ShowDialog()
            Assert.True(.DownloadedAll, String.Join("; ", mlstMessages))
        End With
        Assert.Empty(mlstMessages)
        Assert.Equal(Served("intranet", "default/index.htm"), File.ReadAllText(strTo & "/web/index.htm"))
    End Sub

    ''' <summary>A file an update removes (remove-in) is deleted from the folder it was installed in.</summary>
    <Fact>
    Public Sub UpdateDeletesTheFileItRemoves()
        Dim strTo As String = Path.Combine(Path.GetTempPath(), "sv-dl-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strTo)
        File.WriteAllText(strTo & "/old.js", Served("shop-extras", "default/old.js"))
        Dim objUpd As New CdatUpdater With {.DownloadUrl = mobjSrv.Url}
        Assert.True(objUpd.UpdateFolder("shop-extras", strTo, 2, True, "no"), objUpd.sError)
        Assert.False(File.Exists(strTo & "/old.js"))
        Assert.Equal(Served("shop-extras", "updates/U0000002/extras.js"), File.ReadAllText(strTo & "/extras.js"))
        Assert.Empty(mlstMessages)
    End Sub

End Class
