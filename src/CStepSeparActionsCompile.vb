' Shows four wizard pages for a separate-actions compile run: a folder picker bound to a system
' folder setting, an info page whose choice sets whether server folders are online, a second
' folder picker shown only when they are offline, and a last page that gives a compile master
' object to the wizard's doing form. The step driver calls PrepareStepFace to show a sub-step and
' DoStep when Next is pressed. DoStep only marks the status "done", and PrepareStepFace sets it
' back to "wait", so the driver moves on only after a DoStep for the page now on screen. Sub-step
' 3 can return False, or jump straight to the sub-step 4 page.
Option Compare Text

Friend Class CStepSeparActionsCompile
    Implements _CStepCLASS

    Private mstrStatus As String
    ''' <summary>
    ''' The absolute number of this step's first sub-step, set by the driver through
    ''' FirstSubStepAbsNo.
    ''' </summary>
    Private mintFirstSubStepAbsNo As Short

    'proved this step
    Private Const NO_OF_SUBSTEPS As Short = 4

    Private Sub Class_Initialize_Renamed()
        mstrStatus = "wait"
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' The result tells the driver whether a page was shown; False makes it skip this sub-step. A
    ''' number outside 1 to 4 matches no case and returns False.
    ''' </summary>
    Private Function CStepCLASS_PrepareStepFace(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.PrepareStepFace
        Dim blnImRef As Boolean

        blnImRef = False

        rpFrmLdr.Wizard.LangPreLoad()

        rpFrmLdr.Wizard.lblMainCaption.Text = rpLang("CStepSeparActionsCompile", 1, 1, 1)
        rpFrmLdr.Wizard.Text = rpLang("CStepSeparActionsCompile", 1, 2, 1) & rpFrmLdr.Wizard.lblMainCaption.Text

        Select Case pNoOfStep
            Case 1
                blnImRef = FaceSubStep01()

            Case 2
                blnImRef = FaceSubStep02()

            Case 3
                blnImRef = FaceSubStep03()

            Case 4
                blnImRef = FaceSubStep04()
        End Select

        ' Setting "wait" here means that the driver's check after DoStep can only see a "done" set
        ' for the page now shown.
        mstrStatus = "wait"

        ' ShowDialog is modal: the first call opens the wizard and blocks until it closes, and
        ' later calls made while it is open only refresh the caption.
        If rpFrmLdr.Wizard.Visible = False Then
            rpFrmLdr.Wizard.ShowDialog()
        Else
            rpFrmLdr.Wizard.lblMainCaption.Refresh()
        End If

        CStepCLASS_PrepareStepFace = blnImRef
    End Function

    Private Function FaceSubStep01() As Boolean
        With rpFrmLdr.Wizard
            .RemoveLinks()
            With .FormFindFolder
                .Create()
                .Preface = rpLang("CStepSeparActionsCompile", 1, 3, 1)
                .FolderWayCaption = rpLang("CStepSeparActionsCompile", 1, 4, 1)
                .FolderType = rpLang("CStepSeparActionsCompile", 1, 5, 1)
                ' The folder path field is bound to this settings node, so the folder the user
                ' picks lands in the settings.
                .SetFolderWayRef(rpSettings.AppSettings.BasicReplicFoldersSystemNd)
                .EndNotice = rpLang("CStepSeparActionsCompile", 1, 6, 1)
                .ChoiceACaption = ""
                .ChoiceBCaption = ""
            End With
            .cmdPrevious.Visible = False
            .cmdNext.Visible = True
        End With

        FaceSubStep01 = True
    End Function

    Private Function FaceSubStep02() As Boolean
        With rpFrmLdr.Wizard
            .RemoveLinks()
            With .FormInfo
                .Create()
                .Text1 = rpLang("CStepSeparActionsCompile", 1, 7, 1)
                .Text2 = rpLang("CStepSeparActionsCompile", 1, 8, 1)
                .ChoiceACaption = rpLang("CStepSeparActionsCompile", 1, 9, 1)
                .Text3 = ""
                ' Choice A is bound to the online flag that FaceSubStep03 reads on the next page.
                .SetChoiceARef(rpSettings.ConfigVer.FoldersServerOnLineNode)
            End With

            .cmdPrevious.Visible = True
            .cmdNext.Visible = True
        End With

        FaceSubStep02 = True
    End Function

    ''' <summary>
    ''' If server folders are online and CreationAutoFinish returns True, the folder page is
    ''' replaced by the action page. If they are online but it returns False, the result stays
    ''' False, and the driver's loop moves on to sub-step 4 going forward, or to sub-step 2 going
    ''' back.
    ''' </summary>
    Private Function FaceSubStep03() As Boolean
        With rpFrmLdr.Wizard
            If rpSettings.ConfigVer.FoldersServerOnLine Then
                If rpSettings.ConfigVer.CreationAutoFinish() Then
                    ' Moves the absolute counter held by the wizard's Steps object on to sub-step
                    ' 4, so the next Next press runs DoStep for the page actually shown.
                    .Steps.IncrementAbsStepNo()
                    If FaceSubStep04() Then
                        FaceSubStep03 = True
                    End If
                End If
            Else
                .RemoveLinks()
                With .FormFindFolder
                    .Create()
                    .Preface = rpLang("CStepSeparActionsCompile", 1, 10, 1)
                    .FolderWayCaption = rpLang("CStepSeparActionsCompile", 1, 11, 1)
                    .FolderType = rpLang("CStepSeparActionsCompile", 1, 12, 1)
                    .SetFolderWayRef(rpSettings.ConfigVer.FoldersInstallPrepareNode)
                    .EndNotice = rpLang("CStepSeparActionsCompile", 1, 13, 1)
                    .ChoiceACaption = ""
                    .ChoiceBCaption = ""
                End With

                .cmdPrevious.Visible = True
                .cmdNext.Visible = True
                FaceSubStep03 = True
                Exit Function
            End If
        End With
    End Function

    'Action
    Private Function FaceSubStep04() As Boolean
        Dim objDoingConnection As _CMainCLASS

        'action
        objDoingConnection = New CblvCmpMaster
        objDoingConnection.Parameters = "separ-actions-compile"

        'face
        With rpFrmLdr.Wizard
            .RemoveLinks()
            With .FormDoing
                .Create()
                .BlockWayBackOnStartDoing = True
                ' The heading is three language pieces with the input-actions suffix and the
                ' output-actions suffix placed between them.
                .HeadText = rpLang("CStepSeparActionsCompile", 1, 14, 1) & rpSettings.System_Renamed.FlInputActionsSuffix & rpLang("CStepSeparActionsCompile", 1, 14, 2) & rpSettings.System_Renamed.FlOutputOtherActionsSuffix & rpLang("CStepSeparActionsCompile", 1, 14, 3)
                .FootText = rpLang("CStepSeparActionsCompile", 2, 1, 1)
                .StartButtonLabel = rpLang("CStepSeparActionsCompile", 2, 2, 1)
                ' The extra parentheses pass the object as an expression, so a ByRef parameter
                ' cannot replace this local variable.
                .SetDoingConnection((objDoingConnection))
            End With
            .cmdNext.Visible = False
        End With

        FaceSubStep04 = True
    End Function

    ''' <summary>
    ''' Only the branch matching 1 to 4 runs; any other number leaves the status as it was, so the
    ''' driver stays on the page.
    ''' </summary>
    Private Sub CStepCLASS_DoStep(ByRef pNoOfStep As Short) Implements _CStepCLASS.DoStep
        If pNoOfStep = 1 Then Call DoSubStep01()
        If pNoOfStep = 2 Then Call DoSubStep02()
        If pNoOfStep = 3 Then Call DoSubStep03()
        If pNoOfStep = 4 Then Call DoSubStep04()
    End Sub

    ''' <summary>
    ''' Going back only shows the requested sub-step's page again; its flag tells the driver whether
    ''' anything was shown.
    ''' </summary>
    Private Function CStepCLASS_GoBack(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.GoBack
        CStepCLASS_GoBack = CStepCLASS_PrepareStepFace(pNoOfStep)
    End Function

    Private Sub DoSubStep01()
        mstrStatus = "done"
    End Sub

    Private Sub GoBackStep01()

    End Sub

    Private Sub DoSubStep02()
        mstrStatus = "done"
    End Sub

    Private Sub GoBackStep02()

    End Sub

    Private Sub DoSubStep03()
        mstrStatus = "done"
    End Sub

    Private Sub GoBackStep03()

    End Sub

    Private Sub DoSubStep04()
        mstrStatus = "done"
    End Sub

    Private Sub GoBackStep04()

    End Sub

    ''' <summary>
    ''' A negative number is reset to 0 and nothing is shown. Any other non-zero number is saved,
    ''' shown in the error view with its class, procedure and reference, and copied into a new
    ''' CError. WizardStopEvent is cleared in every case.
    ''' </summary>
    Private Sub ReadPossibleError(ByRef objError As CError)
        Dim objErrorForSave As CError

        If objError.Number < 0 Then
            objError.Number = 0
        ElseIf objError.Number Then
            objError.Save(False)

            With rpFrmLdr.ErrorView
                .Text = rpData.Caption & rpLang("CStepSeparActionsCompile", 2, 3, 1)
                .Descr = objError.Description
                .Class_Renamed = objError.ClassName
                .Procd = objError.ProcedureName
                .Numb = objError.Number
                .Ref = objError.Reference
                .lblStopReasonAtt.Visible = Not rpSettings.AppSettings.StopOnErrCumulation

                If .Visible = False Then
                    ' The view is modal, so the reference check below runs after the user closes
                    ' it.
                    .ShowDialog()
                End If

                ' If the error view left a reference to show, the main form opens it.
                If .RefToShow <> "" Then
                    Call frmMain.ShowXdsDsgRef((.RefToShow))
                End If
            End With

            objErrorForSave = New CError
            objErrorForSave.AdoptContent(objError)
        End If

        rpFrmLdr.WizardStopEvent = False
    End Sub

    Private ReadOnly Property CStepCLASS_NoOfSubSteps() As Short Implements _CStepCLASS.NoOfSubSteps
        Get
            CStepCLASS_NoOfSubSteps = NO_OF_SUBSTEPS
        End Get
    End Property

    Private ReadOnly Property CStepCLASS_Status() As String Implements _CStepCLASS.Status
        Get
            CStepCLASS_Status = mstrStatus
        End Get
    End Property

    Private Property CStepCLASS_FirstSubStepAbsNo() As Short Implements _CStepCLASS.FirstSubStepAbsNo
        Get
            CStepCLASS_FirstSubStepAbsNo = mintFirstSubStepAbsNo
        End Get
        Set(ByVal Value As Short)
            mintFirstSubStepAbsNo = Value
        End Set
    End Property

End Class
