Option Compare Text

''' <summary>
''' Runs the four main steps in a fixed order through one absolute substep numbering that starts
''' at 1.
''' </summary>
Friend Class CStepsCreateVersion
    Implements _CStepsCLASS

#Region "MEMBER VARIABLES"
    'local copy
    Private mobjMainSteps() As _CStepCLASS
    ''' <summary>
    ''' The index is the absolute substep number and the value is the main-step index. Element 0
    ''' holds the total number of substeps, used as the last position.
    ''' </summary>
    Private mintSubToMainConvert() As Short
    ''' <summary>
    ''' Same index; the value is the substep number within its main step, starting at 1.
    ''' Example: if step 0 had 2 substeps and step 1 had 3, absolute 4 maps to step 1, relative
    ''' 2.
    ''' </summary>
    Private mintAbsToRelConvert() As Short

    Private mobjError As CError
    Private mblnWizCompl As Boolean

    Private mintActualSubStepAbsNo As Short

#End Region

#Region "INTERFACE CLASS METHODS"

    Public Sub New()
        MyBase.New()
        mobjError = New CError()
    End Sub

    Private Sub CStepsCLASS_DecrementAbsStepNo() Implements _CStepsCLASS.DecrementAbsStepNo
        mintActualSubStepAbsNo = mintActualSubStepAbsNo - 1
    End Sub

    Private Sub CStepsCLASS_IncrementAbsStepNo() Implements _CStepsCLASS.IncrementAbsStepNo
        mintActualSubStepAbsNo = mintActualSubStepAbsNo + 1
    End Sub

    Private Sub CStepsCLASS_StartWizard(Optional ByRef blnFromBegining As Boolean = False) Implements _CStepsCLASS.StartWizard
        'alocate main steps depending on creation type
        ' and equalize them to their place in creation
        ' if it is necesary

        'Main steps All_In_One
        Dim intOrig As Integer
        Dim sngRows As Short
        Dim intSubStep As Short, intSubStepAbs As Short
        Dim objStep As _CStepCLASS

        'empty
        mobjMainSteps = Nothing
        mintSubToMainConvert = Nothing

        'starts only if conditions are satisfied
        If Not (rpSettings.IsPossibleToStartCreation(blnFromBegining)) Then
            ' When start is refused the step list stays Nothing, and only a nonzero settings
            ' error is copied.
            If rpSettings.RpError.Number <> 0 Then
                'Report Error
                mobjError.AdoptContent(rpSettings.RpError)
            End If

            Exit Sub
        End If

        mblnWizCompl = False

        ' FORM CREATION IS IN PROGRESS
        ReDim mobjMainSteps(0)
        mobjMainSteps(0) = New CStepCompleteXDS

        ReDim Preserve mobjMainSteps(UBound(mobjMainSteps) + 1)
        mobjMainSteps(1) = New CStepCreateDAD

        ReDim Preserve mobjMainSteps(UBound(mobjMainSteps) + 1)
        mobjMainSteps(2) = New CStepCreatePages

        ReDim Preserve mobjMainSteps(UBound(mobjMainSteps) + 1)
        mobjMainSteps(3) = New CStepInstallVersion


        ' needed for conversion what number of main step belongs 
        ' to absolute main step number
        intSubStepAbs = 1
        sngRows = 0
        ReDim mintSubToMainConvert(0)
        ReDim mintAbsToRelConvert(0)
        ' intOrig only counts the passes; sngRows is the index and advances in step with it.
        For intOrig = 0 To UBound(mobjMainSteps)

            mobjMainSteps(sngRows).FirstSubStepAbsNo = intSubStepAbs

            For intSubStep = 1 To mobjMainSteps(sngRows).NoOfSubSteps

                ReDim Preserve mintSubToMainConvert(intSubStepAbs)
                ReDim Preserve mintAbsToRelConvert(intSubStepAbs)

                mintSubToMainConvert(intSubStepAbs) = sngRows
                mintAbsToRelConvert(intSubStepAbs) = intSubStep

                intSubStepAbs = intSubStepAbs + 1

            Next

            sngRows = sngRows + 1
        Next
        ' Slot 0 is free because substep numbering starts at 1.
        mintSubToMainConvert(0) = intSubStepAbs - 1


        ' Resumes at the main step saved in CreationStatusForSteps, which must be 0 to 3.
        objStep = mobjMainSteps(rpSettings.ConfigVer.CreationStatusForSteps)


        mintActualSubStepAbsNo = objStep.FirstSubStepAbsNo


        ' The resumed step always opens at its first substep face.
        objStep.PrepareStepFace(1)
    End Sub

    ''' <summary>
    ''' Passing False saves both settings and sets the error to -1; passing True only closes.
    ''' </summary>
    Private Sub CStepsCLASS_CloseWiz(Optional ByRef blnOnlyClose As Boolean = False) Implements _CStepsCLASS.CloseWiz
        'close wizard
        If blnOnlyClose = False Then

            'save settings
            rpSettings.AppSettings.Save("")

            rpSettings.ConfigVer.Save("", "")

            mobjError.Number = -1
        End If

        rpTransfer.rpFrmLdr.Wizard.Close()

    End Sub

    Private Sub CStepsCLASS_DoNext() Implements _CStepsCLASS.DoNext

        '1. make the work
        mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).DoStep(mintAbsToRelConvert(mintActualSubStepAbsNo))

        '2. if the work is done - find who is next
        ' if it is last - close wizard, else last substep
        If mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).Status = "done" Then

            ' After the last substep the wizard closes without saving.
            If mintActualSubStepAbsNo >= mintSubToMainConvert(0) Then

                CStepsCLASS_CloseWiz(True)

                mblnWizCompl = True

            Else

                CStepsCLASS_IncrementAbsStepNo()

                ' A False face means the substep does not apply. The loop keeps moving forward
                ' until a face draws, or past the last substep, where the wizard closes and is
                ' marked complete.
                While mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).PrepareStepFace(mintAbsToRelConvert(mintActualSubStepAbsNo)) = False

                    CStepsCLASS_IncrementAbsStepNo()

                    If mintActualSubStepAbsNo > mintSubToMainConvert(0) Then

                        CStepsCLASS_CloseWiz(True)

                        mblnWizCompl = True

                        Exit Sub

                    End If

                End While

            End If

        End If


    End Sub

    Private ReadOnly Property CStepsCLASS_RpError() As CError Implements _CStepsCLASS.RpError
        Get
            CStepsCLASS_RpError = mobjError
        End Get
    End Property

    Private ReadOnly Property CStepsCLASS_WizCompl() As Boolean Implements _CStepsCLASS.WizCompl
        Get
            CStepsCLASS_WizCompl = mblnWizCompl
        End Get
    End Property

    ''' <summary>
    ''' Faces returning False are skipped backwards as well. For example, when online, going
    ''' back from install substep 3 skips 2 and lands on 1.
    ''' </summary>
    Private Sub CStepsCLASS_GoBack() Implements _CStepsCLASS.GoBack
        'decrement subStepNo
        CStepsCLASS_DecrementAbsStepNo()

        'if it is before first substep - end go back and go at first screen
        If mintActualSubStepAbsNo < 1 Then

            CStepsCLASS_CloseWiz(True)

            ' Sets the same -1 that CloseWiz(False) sets.
            mobjError.Number = -1

        Else

            'else go back in actual substep
            mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).GoBack(mintAbsToRelConvert(mintActualSubStepAbsNo))

            'find first step that is possible to go back on
            While mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).PrepareStepFace(mintAbsToRelConvert(mintActualSubStepAbsNo)) = False


                'cant show face cause it is first doing substep - go back more
                CStepsCLASS_DecrementAbsStepNo()

                If mintActualSubStepAbsNo < 1 Then

                    CStepsCLASS_CloseWiz(True)

                    mobjError.Number = -1

                    Exit Sub
                End If

            End While

        End If


    End Sub
#End Region

End Class
