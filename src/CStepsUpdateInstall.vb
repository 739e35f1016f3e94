' Runs a wizard over the substeps of a single CStepInstallUpdate step. StartWizard gates on
' IsPossibleToStartUpdating, which takes no argument, so blnFromBegining is unused. It then lays
' the step's substeps out as absolute numbers from 1 in two parallel tables. DoNext runs the
' current substep and, once the step reports done, moves forward. GoBack undoes and moves
' backward. Both skip substeps whose PrepareStepFace returns False, and both close the wizard form
' when they run off an end. Callers read WizCompl and RpError afterwards, and must call
' StartWizard before navigating.
Option Compare Text

Friend Class CStepsUpdateInstall
    Implements _CStepsCLASS

    ''' <summary>
    ''' StartWizard fills only index 0 with the install step.
    ''' </summary>
    Private mobjMainSteps() As _CStepCLASS
    ''' <summary>
    ''' Per absolute substep number, the index of its step; entry 0 carries the substep count.
    ''' </summary>
    Private mintSubToMainConvert() As Short
    'index = AbsNo of Substep, value = relative number of substep inside of the step
    Private mintAbsToRelConvert() As Short
    Private mobjError As New CError
    Private mblnWizCompl As Boolean
    ''' <summary>
    ''' Current absolute substep, kept between 1 and the count in mintSubToMainConvert(0) while the
    ''' wizard is open.
    ''' </summary>
    Private mintActualSubStepAbsNo As Short

    Private Sub _CStepsCLASS_DecrementAbsStepNo() Implements _CStepsCLASS.DecrementAbsStepNo

        mintActualSubStepAbsNo -= 1

    End Sub

    Private Sub _CStepsCLASS_IncrementAbsStepNo() Implements _CStepsCLASS.IncrementAbsStepNo

        mintActualSubStepAbsNo += 1

    End Sub

    Private Sub _CStepsCLASS_StartWizard(Optional ByRef blnFromBegining As Boolean = False) Implements _CStepsCLASS.StartWizard

        Dim indMainSteps As Short
        Dim intAbsStep As Short
        Dim indExtMainSteps As Short
        Dim indExtSubSteps As Short
        Dim objEx As _CStepCLASS

        Erase mobjMainSteps
        Erase mintSubToMainConvert

        ' A refusal leaves the wizard unbuilt; the settings error is taken over only if its Number
        ' is nonzero.
        If Not rpTransfer.rpSettings.IsPossibleToStartUpdating() Then
            If rpTransfer.rpSettings.RpError.Number Then
                mobjError.AdoptContent(rpTransfer.rpSettings.RpError)
            End If
            Exit Sub
        End If

        mblnWizCompl = False

        ReDim mobjMainSteps(0)
        mobjMainSteps(0) = New CStepInstallUpdate
        intAbsStep = 1

        indMainSteps = 0
        ReDim mintSubToMainConvert(0)
        ReDim mintAbsToRelConvert(0)

        ' With 4 substeps, absolute numbers 1 to 4 map to step 0 and to relative numbers 1 to 4;
        ' the tables grow one slot per substep.
        For indExtMainSteps = 0 To UBound(mobjMainSteps)
            mobjMainSteps(indMainSteps).FirstSubStepAbsNo = intAbsStep
            For indExtSubSteps = 1 To mobjMainSteps(indMainSteps).NoOfSubSteps
                ReDim Preserve mintSubToMainConvert(intAbsStep)
                ReDim Preserve mintAbsToRelConvert(intAbsStep)

                mintSubToMainConvert(intAbsStep) = indMainSteps
                mintAbsToRelConvert(intAbsStep) = indExtSubSteps
                intAbsStep += 1
            Next indExtSubSteps
            indMainSteps += 1
        Next indExtMainSteps

        ' intAbsStep is one past the last substep, so 4 substeps store 4.
        mintSubToMainConvert(0) = intAbsStep - 1

        objEx = mobjMainSteps(0)
        mintActualSubStepAbsNo = objEx.FirstSubStepAbsNo
        ' The return value is ignored here, so the first substep is never skipped.
        objEx.PrepareStepFace(1)

    End Sub

    Private Sub _CStepsCLASS_CloseWiz(Optional ByRef blnOnlyClose As Boolean = False) Implements _CStepsCLASS.CloseWiz

        ' Saving and error -1 happen only on a full close; navigation in this class requests only
        ' the form close.
        If Not blnOnlyClose Then
            rpTransfer.rpSettings.AppSettings.Save("")
            rpTransfer.rpSettings.ConfigVer.Save("", "")
            mobjError.Number = -1
        End If
        rpTransfer.rpFrmLdr.Wizard.Close()

    End Sub

    Private Sub _CStepsCLASS_DoNext() Implements _CStepsCLASS.DoNext

        Dim objEx As _CStepCLASS

        objEx = mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo))
        objEx.DoStep(mintAbsToRelConvert(mintActualSubStepAbsNo))

        ' The case-insensitive comparison comes from Option Compare Text; until the status is
        ' done, DoNext stays on the same substep.
        If mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).Status = "done" Then
            If mintActualSubStepAbsNo >= mintSubToMainConvert(0) Then
                'wizard done
                _CStepsCLASS_CloseWiz(True)
                mblnWizCompl = True
            Else
                _CStepsCLASS_IncrementAbsStepNo()
                ' Skips substeps that decline to show; passing the last substep marks the wizard
                ' complete.
                Do Until mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).PrepareStepFace(mintAbsToRelConvert(mintActualSubStepAbsNo))
                    _CStepsCLASS_IncrementAbsStepNo()
                    If mintActualSubStepAbsNo > mintSubToMainConvert(0) Then
                        _CStepsCLASS_CloseWiz(True)
                        mblnWizCompl = True
                        Exit Sub
                    End If
                Loop
            End If
        End If

    End Sub

    Private ReadOnly Property _CStepsCLASS_RpError() As CError Implements _CStepsCLASS.RpError
        Get
            _CStepsCLASS_RpError = mobjError
        End Get
    End Property

    Private ReadOnly Property _CStepsCLASS_WizCompl() As Boolean Implements _CStepsCLASS.WizCompl
        Get

            _CStepsCLASS_WizCompl = mblnWizCompl
        End Get
    End Property

    Private Sub _CStepsCLASS_GoBack() Implements _CStepsCLASS.GoBack

        _CStepsCLASS_DecrementAbsStepNo()
        ' Retreating below substep 1 closes the form with error -1 and leaves WizCompl as it was.
        If mintActualSubStepAbsNo < 1 Then
            _CStepsCLASS_CloseWiz(True)
            mobjError.Number = -1
        Else
            mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).GoBack(mintAbsToRelConvert(mintActualSubStepAbsNo))
            ' Moves further back while the substep returned to declines to show.
            Do Until mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).PrepareStepFace(mintAbsToRelConvert(mintActualSubStepAbsNo))
                _CStepsCLASS_DecrementAbsStepNo()
                If mintActualSubStepAbsNo < 1 Then
                    _CStepsCLASS_CloseWiz(True)
                    mobjError.Number = -1
                    Exit Sub
                End If
            Loop
        End If

    End Sub

End Class
