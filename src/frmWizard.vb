''' <summary>
''' The shared wizard window (rpFrmLdr.Wizard). The page objects (CfrmInfo, CfrmDoing, ...) borrow
''' its controls and lay them out; TypeOfForm names the page built last, and every control event
''' goes to that page's DriverOn. The navigation buttons go to the steps object set by
''' SetStepReference.
''' </summary>
Friend Class frmWizard
    Inherits System.Windows.Forms.Form

    Private mstrTypeOfForm As String = ""
    Private mobjSteps As _CStepsCLASS

    Private mobjFormInfo As CfrmInfo
    Private mobjFormDoing As CfrmDoing
    Private mobjFormCheckList As CfrmCheckList
    Private mobjFormFindFile As CfrmFindFile
    Private mobjFormFindFileList As CfrmFindFileList
    Private mobjFormFindFolder As CfrmFindFolder

    ''' <summary>
    ''' Above 0 while a wizard button hands work to the steps or a page (they may nest through
    ''' DoEvents). A close of the window in that time comes from the steps themselves (CloseWiz
    ''' calls Close); any other close is the user's.
    ''' </summary>
    Private mintStepsAtWork As Integer

    ''' <summary>
    ''' Called by rpFrmLdr.Wizard right after the form is made. The page constructors read
    ''' rpFrmLdr.Wizard, so they cannot run inside New.
    ''' </summary>
    Public Sub InitializeWizard()
        mobjFormInfo = New CfrmInfo
        mobjFormDoing = New CfrmDoing
        mobjFormCheckList = New CfrmCheckList
        mobjFormFindFile = New CfrmFindFile
        mobjFormFindFileList = New CfrmFindFileList
        mobjFormFindFolder = New CfrmFindFolder
        ClearUpControls()
    End Sub

    Public Sub SetStepReference(ByVal objSteps As _CStepsCLASS)
        mobjSteps = objSteps
    End Sub

    Public ReadOnly Property Steps() As _CStepsCLASS
        Get
            Steps = mobjSteps
        End Get
    End Property

    Public Property TypeOfForm() As String
        Get
            TypeOfForm = mstrTypeOfForm
        End Get
        Set(ByVal Value As String)
            mstrTypeOfForm = Value
        End Set
    End Property

    Public ReadOnly Property FormInfo() As CfrmInfo
        Get
            FormInfo = mobjFormInfo
        End Get
    End Property
    Public ReadOnly Property FormDoing() As CfrmDoing
        Get
            FormDoing = mobjFormDoing
        End Get
    End Property
    Public ReadOnly Property FormCheckList() As CfrmCheckList
        Get
            FormCheckList = mobjFormCheckList
        End Get
    End Property
    Public ReadOnly Property FormFindFile() As CfrmFindFile
        Get
            FormFindFile = mobjFormFindFile
        End Get
    End Property
    Public ReadOnly Property FormFindFileList() As CfrmFindFileList
        Get
            FormFindFileList = mobjFormFindFileList
        End Get
    End Property
    Public ReadOnly Property FormFindFolder() As CfrmFindFolder
        Get
            FormFindFolder = mobjFormFindFolder
        End Get
    End Property

    ''' <summary>
    ''' Texts of the wizard's own buttons; the steps call it before each page.
    ''' </summary>
    Public Sub LangPreLoad()
        cmdPrevious.Text = rpLang("frmWizard", 1, 1, 1, False, "", False)
        cmdNext.Text = rpLang("frmWizard", 1, 2, 1, False, "", False)
        cmdClose.Text = rpLang("frmWizard", 1, 3, 1, False, "", False)
        cmdBrowse.Text = rpLang("frmWizard", 1, 4, 1, False, "", False)
        cmdAdd.Text = rpLang("frmWizard", 1, 5, 1, False, "", False)
        cmdRemove.Text = rpLang("frmWizard", 1, 6, 1, False, "", False)
        cmdInterupt.Text = rpLang("frmWizard", 1, 7, 1, False, "", False)
        cmdDetail.Text = rpLang("frmWizard", 1, 8, 1, False, "", False)
    End Sub

    ''' <summary>
    ''' Unbinds every page from its XML nodes, so edits on the next page cannot reach them.
    ''' </summary>
    Public Sub RemoveLinks()
        mobjFormInfo.RemoveLinks()
        mobjFormFindFile.RemoveLinks()
        mobjFormFindFileList.RemoveLinks()
        mobjFormFindFolder.RemoveLinks()
    End Sub

    ''' <summary>
    ''' Hides every page control; the page being built shows the ones it uses. The caption and
    ''' the navigation buttons stay.
    ''' </summary>
    Public Sub ClearUpControls()
        Label1.Visible = False
        Label2.Visible = False
        Label3.Visible = False
        Label4.Visible = False
        Check1.Visible = False
        Check2.Visible = False
        Check3.Visible = False
        Text1.Visible = False
        Combo1.Visible = False
        List1.Visible = False
        List3.Visible = False
        List4Courier.Visible = False
        lblList4Caption.Visible = False
        CheckList1.Visible = False
        Image2.Visible = False
        cmdDetail.Visible = False
        cmdBrowse.Visible = False
        cmdAdd.Visible = False
        cmdRemove.Visible = False
        cmdStartDoing.Visible = False
        cmdInterupt.Visible = False
    End Sub

    ''' <summary>
    ''' Called by the long jobs when they start: shows the interrupt button and lets it paint.
    ''' </summary>
    Public Sub AllowInterupt()
        cmdInterupt.Visible = True
        cmdInterupt.Enabled = True
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The page built last, chosen by TypeOfForm; Nothing for a page without events.
    ''' </summary>
    Private Function ActualPage() As _CfrmCLASS
        Select Case mstrTypeOfForm
            Case "info"
                ActualPage = mobjFormInfo
            Case "doing"
                ActualPage = mobjFormDoing
            Case "findfile"
                ActualPage = mobjFormFindFile
            Case "findfilelist"
                ActualPage = mobjFormFindFileList
            Case "findfolder"
                ActualPage = mobjFormFindFolder
            Case Else
                ActualPage = Nothing
        End Select
    End Function

    Private Sub DriverOn(ByVal strCommandName As String, ByVal strEventName As String)
        Dim objPage As _CfrmCLASS = ActualPage()
        If objPage Is Nothing Then Exit Sub
        mintStepsAtWork += 1
        Try
            objPage.DriverOn(strCommandName, strEventName)
        Finally
            mintStepsAtWork -= 1
        End Try
    End Sub

    Private Sub Check1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckedChanged
        DriverOn("Check1", "Click")
    End Sub
    Private Sub Check2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckedChanged
        DriverOn("Check2", "Click")
    End Sub
    Private Sub Check3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.CheckedChanged
        DriverOn("Check3", "Click")
    End Sub
    Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
        DriverOn("Text1", "Change")
    End Sub
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        DriverOn("Combo1", "Change")
    End Sub
    Private Sub List1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.SelectedIndexChanged
        DriverOn("List1", "Click")
    End Sub
    Private Sub CheckList1_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles CheckList1.ItemCheck
        DriverOn("CheckList1", "Changed")
    End Sub
    Private Sub CheckList1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckList1.Click
        DriverOn("CheckList1", "Click")
    End Sub
    Private Sub cmdDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDetail.Click
        DriverOn("DetailButton", "Click")
    End Sub
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        DriverOn("BrowseButton", "Click")
    End Sub
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        DriverOn("AddButton", "Click")
    End Sub
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        DriverOn("DeleteButton", "Click")
    End Sub
    Private Sub cmdStartDoing_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStartDoing.Click
        ' A doing page may forbid the way back once its job has started.
        If mstrTypeOfForm = "doing" AndAlso mobjFormDoing.BlockWayBackOnStartDoing Then cmdPrevious.Visible = False
        DriverOn("StartButton", "Click")
    End Sub
    Private Sub cmdInterupt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInterupt.Click
        ' The long jobs poll this flag.
        rpFrmLdr.WizardStopEvent = True
        DriverOn("InteruptButton", "Click")
    End Sub

    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        DoStepWork(Sub() mobjSteps.DoNext())
    End Sub
    Private Sub cmdPrevious_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrevious.Click
        DoStepWork(Sub() mobjSteps.GoBack())
    End Sub
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        DoStepWork(Sub() mobjSteps.CloseWiz(False))
    End Sub

    ''' <summary>
    ''' The user closing the window ends the wizard as the Close button does.
    ''' </summary>
    Private Sub frmWizard_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mintStepsAtWork > 0 Then Exit Sub
        DoStepWork(Sub() mobjSteps.CloseWiz(False))
    End Sub

    ''' <summary>
    ''' Runs a piece of the steps' work; while it runs, closing the window leaves the ending to the steps.
    ''' </summary>
    Private Sub DoStepWork(ByVal objWork As Action)
        mintStepsAtWork += 1
        Try
            objWork()
        Finally
            mintStepsAtWork -= 1
        End Try
    End Sub
End Class
