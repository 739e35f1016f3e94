Imports System.Linq
Imports Xunit

''' <summary>
''' The wizard window (frmWizard) as the step classes drive it, and the splash screen's scale.
''' Each test starts a wizard the way frmMain does and acts in it from a timer while it is shown.
''' </summary>
Public Class WizardTests

    ''' <summary>
    ''' Starts the new-application wizard as frmMain.StartNewAppWizard does. While it is open, one
    ''' timer answers message boxes (Yes, else OK) and closes the settings window shown at the
    ''' end; another runs the next of aobjActs on the wizard, one per tick, and with nothing left to
    ''' do closes the window as a user would. (Mono does not re-enter a timer busy in its tick.)
    ''' </summary>
    Private Shared Function RunNewAppWizard(ByVal ParamArray aobjActs() As Action(Of frmWizard)) As _CStepsCLASS
        Dim objNewApp As _CStepsCLASS = New CStepsInitNewApplication
        Dim intNext As Integer = 0
        Dim tmrAnswer As New Timer With {.Interval = 150}
        AddHandler tmrAnswer.Tick,
            Sub(s, e)
                For Each frm As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                    If frm.GetType().Name = "MessageBoxForm" AndAlso frm.Visible Then
                        Press(frm, "Yes", "OK")
                        Exit Sub
                    End If
                Next
                If RpTransfer.rpFrmLdr.AppSettsDetailLoaded AndAlso RpTransfer.rpFrmLdr.AppSettsDetail.Visible Then RpTransfer.rpFrmLdr.AppSettsDetail.Close()
            End Sub
        Dim tmrAct As New Timer With {.Interval = 150}
        AddHandler tmrAct.Tick,
            Sub(s, e)
                If Not RpTransfer.rpFrmLdr.Wizard.Visible Then Exit Sub
                intNext += 1
                If intNext <= aobjActs.Length Then
                    aobjActs(intNext - 1)(RpTransfer.rpFrmLdr.Wizard)
                ElseIf intNext > aobjActs.Length + 20 Then
                    RpTransfer.rpFrmLdr.Wizard.Close()
                End If
            End Sub
        Assert.True(RpTransfer.rpSettings.NewClientApp(True))
        tmrAnswer.Start()
        tmrAct.Start()
        RpTransfer.rpFrmLdr.Wizard.SetStepReference(objNewApp)
        objNewApp.StartWizard(False)
        tmrAct.Stop()
        tmrAnswer.Stop()
        ' leaves no unsaved application (opening one later would ask to save it) and no stop flag
        ' (a later job would stop at once) to the next test
        RpTransfer.rpSettings.AppSettings.Changed = False
        RpTransfer.rpFrmLdr.WizardStopEvent = False
        Return objNewApp
    End Function

    Private Shared Sub LoadWorkFolder(ByVal strWf As String)
        RpTransfer.rpData.WorkFolder = strWf
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage())
    End Sub

    <Fact>
    Public Sub NewApplicationWizardRunsPageByPageToItsEndAndWritesTheXcf()
        Dim strWf As String = CopyOfWorkFolder()
        LoadWorkFolder(strWf)
        Dim lstPages As New List(Of String)
        Dim objNext As Action(Of frmWizard) = Sub(w)
                                                  lstPages.Add(w.TypeOfForm)
                                                  w.cmdNext.PerformClick()
                                              End Sub
        Dim objNewApp As _CStepsCLASS = RunNewAppWizard(
            Sub(w) w.Text1.Text = "TestApp",
            objNext,
            Sub(w) w.Text1.Text = strWf & "\new app",
            objNext, objNext, objNext,
            Sub(w) w.Text1.Text = "https://www.testapp.com",
            objNext, objNext, objNext,
            Sub(w)
                lstPages.Add(w.TypeOfForm)
                Assert.False(w.cmdNext.Visible)
                w.cmdStartDoing.PerformClick()
            End Sub)
        Assert.Equal({"info", "findfolder", "findfolder", "findfolder", "info", "findfolder", "findfolder", "doing"}, lstPages)
        Assert.False(RpTransfer.rpFrmLdr.Wizard.Visible)
        ' closed by the job itself, not as by the user (CloseWiz(False) would give -1)
        Assert.Equal(0, objNewApp.RpError.Number)
        Assert.True(File.Exists(strWf & "/new app/testapp.xcf"))
        Assert.Equal("TestApp", RpTransfer.rpSettings.AppSettings.BasicCustomerName)
        Assert.Equal(strWf & "\new app", RpTransfer.rpSettings.AppSettings.BasicReplicFoldersAppSyst)
    End Sub

    <Fact>
    Public Sub ChoiceOnAPageDecidesTheNextPageAndPreviousGoesBack()
        LoadWorkFolder(CopyOfWorkFolder())
        Dim lstPages As New List(Of String)
        RunNewAppWizard(
            Sub(w)
                w.Check1.Checked = True
                w.cmdNext.PerformClick()
            End Sub,
            Sub(w)
                lstPages.Add(w.TypeOfForm)
                w.cmdPrevious.PerformClick()
            End Sub,
            Sub(w) lstPages.Add(w.TypeOfForm & "/" & w.Check1.Checked & "/" & w.cmdPrevious.Visible))
        Assert.Equal({"findfile", "info/True/False"}, lstPages)
        Assert.Equal("true", RpTransfer.rpSettings.AppInitTemp.SelectSingleNode("/*/clone/@done").text)
    End Sub

    <Fact>
    Public Sub InterruptRaisesTheStopFlagAndClosingTheWindowEndsTheWizardAsCloseDoes()
        LoadWorkFolder(CopyOfWorkFolder())
        RpTransfer.rpFrmLdr.WizardStopEvent = False
        Dim blnStop As Boolean
        Dim objNewApp As _CStepsCLASS = RunNewAppWizard(
            Sub(w)
                w.FormDoing.Create()
                w.AllowInterupt()
                w.cmdInterupt.PerformClick()
                blnStop = RpTransfer.rpFrmLdr.WizardStopEvent
            End Sub)
        Assert.True(blnStop)
        Assert.False(RpTransfer.rpFrmLdr.Wizard.Visible)
        Assert.Equal(-1, objNewApp.RpError.Number)
    End Sub

    <Fact>
    Public Sub SplashScaleIsTheDisplayScaleAlsoWhenNeverShownAndFitsTheWizardPage()
        Using frmSplash As New frmSplashScreen, frmWiz As New frmWizard
            Dim dblIdx As Double = frmSplash.PanelIndexW10
            ' designed at a font of 6 x 13 pixels
            Assert.Equal(frmSplash.CurrentAutoScaleDimensions.Width / 6.0, dblIdx, 2)
            ' the widest page control ends at 658 base units
            Assert.InRange(CInt(658 * dblIdx), 1, frmWiz.ClientSize.Width)
        End Using
    End Sub
End Class
