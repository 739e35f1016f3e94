Imports System.Linq
Imports System.Reflection

''' <summary>
''' The jobs that log in to the application server, run through the program's own forms and
''' classes against the stand-in (stubs/AppServer) that each test starts, and the client rules
''' they rest on: login, sessions, errors.
''' </summary>
Public Class AppServerTests

    Private Const PORT As Integer = 18100

    ''' <summary>A new application whose server is the stand-in, its web root and database the stand-in's folders.</summary>
    Private Shared Function OpenApp(ByVal srv As AppServerStandIn) As String
        Dim strWf As String = CopyOfWorkFolder()
        RpTransfer.rpData.WorkFolder = strWf
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage())
        Assert.True(RpTransfer.rpSettings.NewClientApp(True))
        With RpTransfer.rpSettings.AppSettings
            .BasicReplicFoldersSystem = strWf
            .BasicReplicFoldersAppSyst = strWf & "/app"
            .BasicServerFoldersSrvName = srv.Address
            .BasicServerFoldersWebRoot = srv.DataFolder & "/site"
            .BasicServerFoldersDatabase = srv.DataFolder & "/database"
            .BasicServerFoldersIsOnLine = True
            .Changed = False
        End With
        Return strWf
    End Function

    ''' <summary>Clicks a control as the user does: its Click event runs its handler, shown or not.</summary>
    Private Shared Sub Click(ByVal ctl As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {EventArgs.Empty})
    End Sub

    ''' <summary>Opens the server client window as frmMain's button does; it logs in on loading.</summary>
    Private Shared Function OpenClient() As frmFxnClient
        Using frm As New frmMain
            Click(frm.cmdAppClient)
        End Using
        Return RpTransfer.rpFrmLdr.FxnClient
    End Function

    ''' <summary>
    ''' While it lives, answers each message box the program shows (Yes, else OK) and keeps its
    ''' text, and fills each input box with the next of the given values.
    ''' </summary>
    Private NotInheritable Class Answerer
        Implements IDisposable
        Private ReadOnly mtmr As New Timer With {.Interval = 200}
        Private ReadOnly mobjInputs As New Queue(Of String)
        Friend ReadOnly Texts As New List(Of String)

        Friend Sub New(ByVal ParamArray astrInputs() As String)
            For Each strInput As String In astrInputs
                mobjInputs.Enqueue(strInput)
            Next
            AddHandler mtmr.Tick, AddressOf Answer
            mtmr.Start()
        End Sub

        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
            For Each frm As Form In Application.OpenForms.Cast(Of Form)().Reverse()
                If Not frm.Visible Then Continue For
                Dim lstButtons As List(Of Button) = AllControls(frm).OfType(Of Button)().ToList()
                If frm.GetType().Name = "MessageBoxForm" Then
                    Texts.Add(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                    Dim btn As Button = If(lstButtons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes"), lstButtons.First(Function(b) b.Text.Replace("&", "") = "OK"))
                    btn.PerformClick()
                    Exit Sub
                ElseIf frm.GetType() Is GetType(Form) AndAlso mobjInputs.Count > 0 Then
                    AllControls(frm).OfType(Of TextBox)().First().Text = mobjInputs.Dequeue()
                    lstButtons.First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                    Exit Sub
                End If
            Next
        End Sub

        Private Shared Function AllControls(ByVal ctl As Control) As IEnumerable(Of Control)
            Return ctl.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mtmr.Stop()
        End Sub
    End Class

    ' ---- the jobs

    <Fact>
    Public Sub IntranetLogsInGetsTheUserAndOpensTheIntranetWindow()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            Using frm As New frmMain
                Click(frm.cmdAppIntranet)
                Dim frmIntra As frmIntranet = Application.OpenForms.OfType(Of frmIntranet)().Single()
                Assert.Equal(srv.Address, frmIntra.lblAdress.Text)
                frmIntra.Close()
            End Using
            Assert.Equal(2, Text.RegularExpressions.Regex.Matches(srv.Log, "POST /solve").Count)   ' login, get-user
        End Using
    End Sub

    <Fact>
    Public Sub ClientWindowLogsInShowsTheServerVersionsAndItsButtons()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            Dim frm As frmFxnClient = OpenClient()
            ' opening asks the server to refresh: the master version goes up by one
            Assert.Equal("server ver.: 816081 / 1", frm.lblServerVer.Text)
            Assert.True(frm.cmdReqRespWind.Visible)
            Assert.True(frm.Client.OnLine)
            Assert.Equal("1", frm.Client.UserNo)
            Assert.True(frm.Client.UserIsAdmin)
            Assert.Equal("R0000001", frm.Client.UserRoleSFolder)
            Click(frm.cmdClose)
        End Using
    End Sub

    <Fact>
    Public Sub RequestTesterSendsTheRequestAndShowsTheAnswer()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            Dim frm As frmFxnClient = OpenClient()
            Dim strResponse As String = ""
            WhenShown(Sub()
                          Dim frmReq As frmRequestResponse = RpTransfer.rpFrmLdr.RequestResponse
                          frmReq.txtRequest.Text = "<request><get-user/><get-versions/></request>"
                          Click(frmReq.cmdSentRequest)
                          strResponse = frmReq.txtResponse.Text
                          ' closing asks whether to keep the changed request: no
                          WhenShown(Sub() Application.OpenForms.OfType(Of Form)().Last(Function(f) f.Visible).Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "No").PerformClick())
                          frmReq.Close()
                      End Sub)
            Click(frm.cmdReqRespWind)
            RpTransfer.rpFrmLdr.RequestResponse.Dispose()
            RpTransfer.rpFrmLdr.RequestResponseLoaded = False
            Assert.Matches("^<response><user-details type=""ok"" id=""1"" userid=""admin"" name=""Administrator"" .*/><get-versions master=""816081"" build=""1"" /></response>$", strResponse)
            Click(frm.cmdClose)
        End Using
    End Sub

    ' ---- the client rules the jobs rest on

    <Fact>
    Public Sub WrongPasswordIsRefusedAndAskedAgainTheRightOneLogsIn()
        Using srv As New AppServerStandIn(PORT)
            ' no user is taken without a name and password
            File.WriteAllText(srv.DataFolder & "/users.xml", File.ReadAllText(srv.DataFolder & "/users.xml").Replace("integrated=""true""", ""))
            Dim objClient As New CDatClient With {.FxnServerAddress = srv.Address, .EnforcePassword = True}
            Dim lstWarnings As New List(Of String)
            Dim objFill As Action(Of String) = Sub(strPassword)
                                                   Dim dlg As dlgLogin = Application.OpenForms.OfType(Of dlgLogin)().Single()
                                                   lstWarnings.Add(dlg.lblVarning.Text)
                                                   dlg.txtLogName.Text = "admin"
                                                   dlg.txtLogPassword.Text = strPassword
                                                   dlg.OK_Button.PerformClick()
                                                   ' asked again: cancel
                                                   WhenShown(Sub() Application.OpenForms.OfType(Of dlgLogin)().Single().Cancel_Button.PerformClick())
                                               End Sub
            WhenShown(Sub() objFill("wrong"))
            Assert.False(objClient.LoginToServer(True))
            Assert.Equal({""}, lstWarnings.Take(1))
            Assert.Contains("401", objClient.sError)

            WhenShown(Sub()
                          Dim dlg As dlgLogin = Application.OpenForms.OfType(Of dlgLogin)().Single()
                          dlg.txtLogPassword.Text = "admin"
                          dlg.OK_Button.PerformClick()
                      End Sub)
            Assert.True(objClient.LoginToServer(True))
            Assert.Equal("1", objClient.UserNo)
        End Using
    End Sub

    <Fact>
    Public Sub TerminatedSessionLogsInAgainAndTheRequestGoesThrough()
        Using srv As New AppServerStandIn(PORT)
            Dim objClient As New CDatClient With {.FxnServerAddress = srv.Address}
            Assert.True(objClient.LoginToServer(True))
            srv.Stop()
            srv.Start()   ' the server has forgotten the session
            Assert.Equal("816081", objClient.GetServerVers("master", True, True))
            Assert.Equal("", objClient.sError)
            ' login and get-user; after the restart the request, login and get-user again, the request again
            Assert.Equal(6, Text.RegularExpressions.Regex.Matches(srv.Log, "POST /solve").Count)
        End Using
    End Sub

    <Fact>
    Public Sub ServerErrorReachesTheCallerAsItsNumberAndDetail()
        Using srv As New AppServerStandIn(PORT)
            Dim objClient As New CDatClient With {.FxnServerAddress = srv.Address}
            Assert.True(objClient.LoginToServer(True))
            Assert.False(objClient.CallSoapAction("no-such-action", "table", "", True))
            Assert.Contains("404", objClient.sError)
            Assert.Contains("no action 'no-such-action'", objClient.sError)
        End Using
    End Sub

End Class
