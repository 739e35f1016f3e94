' Runs the five sub-steps of the wizard step that installs a created version, in the order the
' caller asks for them. PrepareStepFace sets the captions, then dispatches to the FaceSubStep
' function that builds one wizard form. When CreationAutoFinish is on, each face advances the
' shared absolute counter on Wizard.Steps and calls the next face itself, so a single call can run
' through to sub-step 5 and start the install worker. FoldersServerOnLine decides which folder
' faces appear: sub-step 2 only when off-line, and sub-steps 3 and 4 only when on-line. DoStep
' only marks Status "done"; the sequencer reads Status, NoOfSubSteps and FirstSubStepAbsNo to map
' its absolute numbers onto this class.
Option Compare Text

Friend Class CStepInstallVersion
    Implements _CStepCLASS


#Region "MEMBER VARIABLES"
    'local copy
    Private mstrStatus As String

    'Defines the speciality of class
    ' - to which sub step belongs the first
    Private mintFirstSubStepAbsNo As Short
    ' - how many sub steps is it self composed
    Private Const NO_OF_SUBSTEPS As Short = 5
#End Region

#Region "INTERFACE CLASS METHODS"
    Private Sub Class_Initialize_Renamed()
        mstrStatus = "wait"

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Returns True only when a face was built. A False result, including any pNoOfStep outside 1
    ''' to 5 (no Case matches), makes the sequencer skip past this sub-step.
    ''' </summary>
    Private Function CStepCLASS_PrepareStepFace(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.PrepareStepFace
        'can be called more times step the step
        'pNoOfStep contain number of substep to drow the face
        '  it does not change as steps move
        CStepCLASS_PrepareStepFace = False

        'initiate wizard
        rpTransfer.rpFrmLdr.Wizard.LangPreLoad()

        'head
        rpTransfer.rpFrmLdr.Wizard.lblMainCaption.Text = rpLang("CStepInstallVersion", 1, 1, 1, False, "", False)
        ' The window title is a fixed prefix text followed by the main caption just set.
        rpTransfer.rpFrmLdr.Wizard.Text = rpLang("CStepInstallVersion", 1, 2, 1, False, "", False) & rpTransfer.rpFrmLdr.Wizard.lblMainCaption.Text

        'main body
        Select Case pNoOfStep
            Case 1
                CStepCLASS_PrepareStepFace = FaceSubStep01()
            Case 2
                CStepCLASS_PrepareStepFace = FaceSubStep02()
            Case 3
                CStepCLASS_PrepareStepFace = FaceSubStep03()
            Case 4
                CStepCLASS_PrepareStepFace = FaceSubStep04()
            Case 5
                CStepCLASS_PrepareStepFace = FaceSubStep05()
        End Select

        ' Status goes back to "wait" on every redraw, so the sequencer treats the sub-step as done
        ' only after DoStep runs again.
        mstrStatus = "wait"

        'shows form, unless a later step closed the running dialog
        If rpTransfer.rpFrmLdr.Wizard.Visible = False AndAlso Not rpTransfer.rpFrmLdr.Wizard.Modal Then
            ' ShowDialog is modal and blocks until the wizard closes, so only the first face shown
            ' opens the window. Calls made while it is open find it visible and just refresh the
            ' caption.
            rpTransfer.rpFrmLdr.Wizard.ShowDialog()
        Else
            rpTransfer.rpFrmLdr.Wizard.lblMainCaption.Refresh()
        End If

    End Function

    ''' <summary>
    ''' Shows the info form with three choices bound to configuration nodes. It returns True unless
    ''' the auto-finish chain started here fails.
    ''' </summary>
    Private Function FaceSubStep01() As Boolean

        rpTransfer.rpFrmLdr.Wizard.RemoveLinks()

        With rpTransfer.rpFrmLdr.Wizard.FormInfo

            'create infoform
            .Create()

            .Text1 = rpLang("CStepInstallVersion", 1, 3, 1, False, "", False)
            .Text2 = rpLang("CStepInstallVersion", 1, 4, 1, False, "", False)

            .ChoiceACaption = rpLang("CStepInstallVersion", 1, 5, 1, False, "", False)
            .ChoiceBCaption = rpLang("CStepInstallVersion", 1, 6, 2, False, "", False)
            .ChoiceCCaption = rpLang("CStepInstallVersion", 1, 7, 1, False, "", False)

            'tail
            .Text3 = rpLang("CStepInstallVersion", 1, 8, 1, False, "", False)

            'load
            .SetChoiceARef(rpSettings.ConfigVer.FoldersServerOnLineNode)
            ' Choice A is bound to the FoldersServerOnLine node, so the user's pick here decides
            ' which folder faces follow and which start-button label sub-step 5 uses.
            .SetChoiceBRef(rpSettings.ConfigVer.FoldersServerMakeVerFusXcfNode)
            .SetChoiceCRef(rpSettings.ConfigVer.CreationAskBeforeCloseVerNode)

            rpTransfer.rpFrmLdr.Wizard.cmdPrevious.Visible = True
            rpTransfer.rpFrmLdr.Wizard.cmdNext.Visible = True
        End With

        ' The counter is advanced before the next face is built so that it matches the face left
        ' on screen. If the chain fails, the function exits while its result is still False.
        If rpSettings.ConfigVer.CreationAutoFinish Then
            rpTransfer.rpFrmLdr.Wizard.Steps.IncrementAbsStepNo()
            If Not FaceSubStep02() Then
                Exit Function
            End If
        End If

        FaceSubStep01 = True
    End Function
    ''' <summary>
    ''' Example: when on-line without auto-finish, it returns False and shows nothing, so the
    ''' sequencer moves on to sub-step 3. When on-line with auto-finish, it passes sub-step 3's
    ''' result straight through.
    ''' </summary>
    Private Function FaceSubStep02() As Boolean

        If rpSettings.ConfigVer.FoldersServerOnLine Then

            If rpSettings.ConfigVer.CreationAutoFinish Then
                rpTransfer.rpFrmLdr.Wizard.Steps.IncrementAbsStepNo()
                FaceSubStep02 = FaceSubStep03()
                Exit Function
            End If

        Else

            rpTransfer.rpFrmLdr.Wizard.RemoveLinks()

            With rpTransfer.rpFrmLdr.Wizard.FormFindFolder

                'create infoform
                .Create()

                .Preface = rpLang("CStepInstallVersion", 1, 9, 1, False, "", False)
                .FolderWayCaption = rpLang("CStepInstallVersion", 1, 10, 1, False, "", False)
                .FolderType = rpLang("CStepInstallVersion", 1, 11, 1, False, "", False)
                ' The folder field edits the FoldersInstallPrepareNode setting in place through
                ' its reference.
                .SetFolderWayRef(rpSettings.ConfigVer.FoldersInstallPrepareNode)
                .EndNotice = rpLang("CStepInstallVersion", 1, 12, 1, False, "", False)

                'choices
                .ChoiceACaption = ""
                .ChoiceBCaption = ""

                rpTransfer.rpFrmLdr.Wizard.cmdPrevious.Visible = True
                rpTransfer.rpFrmLdr.Wizard.cmdNext.Visible = True

            End With

            If rpSettings.ConfigVer.CreationAutoFinish Then
                rpTransfer.rpFrmLdr.Wizard.Steps.IncrementAbsStepNo()
                If Not FaceSubStep03() Then
                    Exit Function
                End If
            End If

            FaceSubStep02 = True

        End If

    End Function
    ''' <summary>
    ''' Mirrors sub-step 2 with the condition reversed: the web-root folder form appears only when
    ''' on-line. When off-line it returns False, or with auto-finish hands over to sub-step 4.
    ''' </summary>
    Private Function FaceSubStep03() As Boolean


        If rpSettings.ConfigVer.FoldersServerOnLine = False Then

            If rpSettings.ConfigVer.CreationAutoFinish Then
                rpTransfer.rpFrmLdr.Wizard.Steps.IncrementAbsStepNo()
                FaceSubStep03 = FaceSubStep04()
                Exit Function
            End If

        Else

            rpTransfer.rpFrmLdr.Wizard.RemoveLinks()

            With rpTransfer.rpFrmLdr.Wizard.FormFindFolder

                'create infoform
                .Create()

                .Preface = rpLang("CStepInstallVersion", 1, 13, 1, False, "", False)
                .FolderWayCaption = rpLang("CStepInstallVersion", 2, 1, 1, False, "", False)
                .FolderType = rpLang("CStepInstallVersion", 2, 2, 1, False, "", False)
                ' The folder field is bound to the server web-root setting node.
                .SetFolderWayRef(rpSettings.ConfigVer.FoldersServerWebRootNode)
                .EndNotice = rpLang("CStepInstallVersion", 2, 3, 1, False, "", False)

                'choices
                .ChoiceACaption = ""
                .ChoiceBCaption = ""

                rpTransfer.rpFrmLdr.Wizard.cmdPrevious.Visible = True
                rpTransfer.rpFrmLdr.Wizard.cmdNext.Visible = True

            End With

            If rpSettings.ConfigVer.CreationAutoFinish Then
                rpTransfer.rpFrmLdr.Wizard.Steps.IncrementAbsStepNo()
                If Not FaceSubStep04() Then
                    Exit Function
                End If
            End If

            FaceSubStep03 = True

        End If

    End Function
    ''' <summary>
    ''' Same pattern as sub-step 3, for the database folder. It reuses sub-step 3's end-notice text.
    ''' </summary>
    Private Function FaceSubStep04() As Boolean

        If rpSettings.ConfigVer.FoldersServerOnLine = False Then

            If rpSettings.ConfigVer.CreationAutoFinish Then
                rpTransfer.rpFrmLdr.Wizard.Steps.IncrementAbsStepNo()
                FaceSubStep04 = FaceSubStep05()
                Exit Function
            End If

        Else

            rpTransfer.rpFrmLdr.Wizard.RemoveLinks()

            With rpTransfer.rpFrmLdr.Wizard.FormFindFolder

                'create infoform
                .Create()

                .Preface = rpLang("CStepInstallVersion", 2, 4, 1, False, "", False)
                .FolderWayCaption = rpLang("CStepInstallVersion", 2, 5, 1, False, "", False)
                .FolderType = rpLang("CStepInstallVersion", 2, 6, 1, False, "", False)
                .SetFolderWayRef(rpSettings.ConfigVer.FoldersServerDatabaseNode)
                .EndNotice = rpLang("CStepInstallVersion", 2, 3, 1, False, "", False)

                'choices
                .ChoiceACaption = ""
                .ChoiceBCaption = ""

                rpTransfer.rpFrmLdr.Wizard.cmdPrevious.Visible = True
                rpTransfer.rpFrmLdr.Wizard.cmdNext.Visible = True

            End With

            If rpSettings.ConfigVer.CreationAutoFinish Then
                rpTransfer.rpFrmLdr.Wizard.Steps.IncrementAbsStepNo()
                If Not FaceSubStep05() Then
                    Exit Function
                End If
            End If

            FaceSubStep04 = True

        End If

    End Function
    ''' <summary>
    ''' Builds the final progress form around a new CblvInsMaster created on every call, so a redraw
    ''' never reuses an earlier worker's state.
    ''' </summary>
    Private Function FaceSubStep05() As Boolean

        Dim objDoing As _CMainCLASS = New CblvInsMaster()

        rpTransfer.rpFrmLdr.Wizard.RemoveLinks()

        With rpTransfer.rpFrmLdr.Wizard.FormDoing

            'create infoform
            .Create()

            .BlockWayBackOnStartDoing = True

            .HeadText = rpLang("CStepInstallVersion", 2, 8, 1, False, "", False)
            .FootText = rpLang("CStepInstallVersion", 2, 9, 1, False, "", False)

            ' The start button's caption has an on-line variant and an off-line variant, chosen by
            ' FoldersServerOnLine.
            .StartButtonLabel = IIf(rpSettings.ConfigVer.FoldersServerOnLine, rpLang("CStepInstallVersion", 2, 10, 1, False, "", False), rpLang("CStepInstallVersion", 2, 10, 2, False, "", False))

            .SetDoingConnection(objDoing)

            rpTransfer.rpFrmLdr.Wizard.cmdPrevious.Visible = True
            ' Next is hidden on this last face.
            rpTransfer.rpFrmLdr.Wizard.cmdNext.Visible = False
        End With

        ' The done-list entry is added only when CreationStatus, converted to Short, is above 4.
        If CShort(rpSettings.ConfigVer.CreationStatus) > 4 Then
            frmMain.WizardAddDoneItem(rpLang("CStepInstallVersion", 2, 11, 1, False, "", False))
        End If


        If rpSettings.ConfigVer.CreationAutoFinish Then
            ' With auto-finish, the worker runs at once without user input. On error the error is
            ' reported, auto-finish is switched off and saved so later runs stop at each face, and
            ' the function returns False.
            objDoing.StartDoing()

            If objDoing.RpError.Number <> 0 Then
                ReadPossibleError(objDoing.RpError)

                rpSettings.ConfigVer.CreationAutoFinish = False
                rpSettings.ConfigVer.Save("", "")

                Exit Function
            End If
        End If

        FaceSubStep05 = True

    End Function


    ''' <summary>
    ''' Only the sub-step numbered 1 to 5 does its work. Any other number leaves Status at "wait",
    ''' so the sequencer does not advance.
    ''' </summary>
    Private Sub CStepCLASS_DoStep(ByRef pNoOfStep As Short) Implements _CStepCLASS.DoStep
        'can be called only once for each step

        If pNoOfStep = 1 Then DoSubStep01()
        If pNoOfStep = 2 Then DoSubStep02()
        If pNoOfStep = 3 Then DoSubStep03()
        If pNoOfStep = 4 Then DoSubStep04()
        If pNoOfStep = 5 Then DoSubStep05()

    End Sub

    ''' <summary>
    ''' Going back only rebuilds the face, so auto-finish chaining applies here exactly as on a
    ''' forward move.
    ''' </summary>
    Private Function CStepCLASS_GoBack(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.GoBack
        'can be called more times step the step
        CStepCLASS_GoBack = CStepCLASS_PrepareStepFace(pNoOfStep)
    End Function

    'PROPERTIES

    '- nothing special

#End Region

#Region "AUXILIARY METHODS"
    ''' <summary>
    ''' Each DoSubStep only sets the Status value that the sequencer checks right after calling
    ''' DoStep.
    ''' </summary>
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


    Private Sub DoSubStep05()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep05()
    End Sub

    ''' <summary>
    ''' A negative error number is reset to 0 without being shown. A positive or otherwise nonzero
    ''' number is saved and displayed in the error view. WizardStopEvent is cleared in every case.
    ''' </summary>
    Private Sub ReadPossibleError(ByRef objError As CError)

        If (objError.Number < 0) Then
            objError.Number = 0

        ElseIf (objError.Number <> 0) Then

            objError.Save(False)

            With rpTransfer.rpFrmLdr.ErrorView

                .Text = rpData.Caption & rpLang("frmMain", 2, 10, 1, False, "", False)

                .Descr = objError.Description
                .Class_Renamed = objError.ClassName
                .Procd = objError.ProcedureName
                .Numb = CStr(objError.Number)
                .Ref = objError.Reference
                ' The stop-reason label shows only when the StopOnErrCumulation setting is off.
                .lblStopReasonAtt.Visible = Not rpSettings.AppSettings.StopOnErrCumulation

                ' Checking Visible avoids calling ShowDialog on an error view that is already
                ' open, which Windows Forms rejects.
                If Not .Visible Then
                    .ShowDialog()
                End If

                ' After the dialog closes, any reference picked in it is opened in the main form.
                If .RefToShow <> "" Then
                    frmMain.ShowXdsDsgRef(.RefToShow)
                End If

            End With

            Dim Err As CError = New CError
            Err.AdoptContent(objError)

        End If

        rpTransfer.rpFrmLdr.WizardStopEvent = False
    End Sub

#End Region

#Region "PROPERTIES"

    ''' <summary>
    ''' A fixed 5. The sequencer uses it to give this step 5 consecutive absolute numbers.
    ''' </summary>
    Private ReadOnly Property NoOfSubSteps() As Short Implements _CStepCLASS.NoOfSubSteps
        Get
            NoOfSubSteps = NO_OF_SUBSTEPS
        End Get
    End Property

    Private ReadOnly Property Status() As String Implements _CStepCLASS.Status
        Get
            Status = mstrStatus
        End Get
    End Property

    ''' <summary>
    ''' Set by the sequencer when it builds its tables. For example, if the three earlier steps had
    ''' 4 sub-steps each, this gets 13 and the step covers absolute numbers 13 to 17.
    ''' </summary>
    Private Property FirstSubStepAbsNo() As Short Implements _CStepCLASS.FirstSubStepAbsNo
        Get
            FirstSubStepAbsNo = mintFirstSubStepAbsNo
        End Get
        Set(ByVal Value As Short)
            mintFirstSubStepAbsNo = Value
        End Set
    End Property


#End Region

End Class
