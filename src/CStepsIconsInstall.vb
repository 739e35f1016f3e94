' Runs a one-step wizard that installs icons. StartWizard checks that updating may start, builds
' the step list with a single CStepInstallIcons, and maps each absolute sub-step number to its
' main step and its number within that step, then shows sub-step 1. DoNext and GoBack move an
' absolute counter through those tables, asking the current step to act or to show its page, and
' skip any sub-step whose page returns False. Closing either saves the settings or only closes,
' and mobjError and mblnWizCompl tell the caller how the wizard ended.
Option Compare Text

Friend Class CStepsIconsInstall
    Implements _CStepsCLASS
    Private mobjMainSteps() As _CStepCLASS
    ''' <summary>
    ''' Maps an absolute sub-step number to the index of its main step; entry 0 holds the total
    ''' sub-step count instead.
    ''' </summary>
    Private mintSubToMainConvert() As Short
    ''' <summary>
    ''' Maps an absolute sub-step number to its 1-based number within its main step; entry 0 stays
    ''' 0.
    ''' </summary>
    Private mintAbsToRelConvert() As Short

    Private mobjError As CError
    Private mblnWizCompl As Boolean

    ''' <summary>
    ''' The 1-based absolute sub-step now on screen.
    ''' </summary>
    Private mintActualSubStepAbsNo As Short

    Public Sub New()
        MyBase.New()
        mobjError = New CError
    End Sub

    Private Sub CStepsCLASS_DecrementAbsStepNo() Implements _CStepsCLASS.DecrementAbsStepNo
        mintActualSubStepAbsNo = mintActualSubStepAbsNo - 1
    End Sub

    Private Sub CStepsCLASS_IncrementAbsStepNo() Implements _CStepsCLASS.IncrementAbsStepNo
        mintActualSubStepAbsNo = mintActualSubStepAbsNo + 1
    End Sub

    Private Sub CStepsCLASS_StartWizard(Optional ByRef blnFromBegining As Boolean = False) Implements _CStepsCLASS.StartWizard
        Dim ixMainStp As Short
        Dim ixSubStp As Short
        Dim ixMainStpC As Short
        Dim ixSubStpAbsC As Short

        mobjMainSteps = Nothing
        mintSubToMainConvert = Nothing

        ' If updating cannot start, any settings error is copied into mobjError and the wizard is
        ' never built or shown.
        If rpSettings.IsPossibleToStartUpdating() = False Then
            If rpSettings.RpError.Number Then mobjError.AdoptContent((rpSettings.RpError))
            Exit Sub
        End If

        mblnWizCompl = False

        ReDim mobjMainSteps(0)
        mobjMainSteps(0) = New CStepInstallIcons


        'prepare the subAbsToRelConvert fields
        ixSubStpAbsC = 1
        ixMainStpC = 0

        ReDim mintSubToMainConvert(0)
        ReDim mintAbsToRelConvert(0)

        For ixMainStp = 0 To UBound(mobjMainSteps)
            mobjMainSteps(ixMainStpC).FirstSubStepAbsNo = ixSubStpAbsC
            For ixSubStp = 1 To mobjMainSteps(ixMainStpC).NoOfSubSteps
                ReDim Preserve mintSubToMainConvert(ixSubStpAbsC)
                ReDim Preserve mintAbsToRelConvert(ixSubStpAbsC)
                mintSubToMainConvert(ixSubStpAbsC) = ixMainStpC
                mintAbsToRelConvert(ixSubStpAbsC) = ixSubStp
                ixSubStpAbsC = ixSubStpAbsC + 1
            Next ixSubStp
            ixMainStpC = ixMainStpC + 1
        Next ixMainStp

        ' DoNext and GoBack use this total as the bound for the last sub-step.
        mintSubToMainConvert(0) = ixSubStpAbsC - 1

        mintActualSubStepAbsNo = mobjMainSteps(0).FirstSubStepAbsNo

        ' This opens the modal wizard, so the call returns only after the wizard closes.
        mobjMainSteps(0).PrepareStepFace((1))
    End Sub

    ''' <summary>
    ''' A full close saves the app settings and config and then sets Number to -1; when blnOnlyClose
    ''' is True, it only closes the form.
    ''' </summary>
    Private Sub CStepsCLASS_CloseWiz(Optional ByRef blnOnlyClose As Boolean = False) Implements _CStepsCLASS.CloseWiz

        If blnOnlyClose = False Then
            Call rpSettings.AppSettings.Save("")
            Call rpSettings.ConfigVer.Save("", "")

            mobjError.Number = -1
        End If

        rpFrmLdr.Wizard.Close()
    End Sub

    Private Sub CStepsCLASS_DoNext() Implements _CStepsCLASS.DoNext
        'do next step
        Call mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).DoStep((mintAbsToRelConvert(mintActualSubStepAbsNo)))
        ' Option Compare Text makes this comparison ignore case. A step that has not set "done"
        ' keeps the wizard on the same page.
        If mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).Status <> "done" Then
            Exit Sub
        End If
        ' Next on the last sub-step closes without saving and marks the wizard complete.
        If mintActualSubStepAbsNo >= mintSubToMainConvert(0) Then
            Call CStepsCLASS_CloseWiz((True))
            mblnWizCompl = True
            Exit Sub
        End If

        Call CStepsCLASS_IncrementAbsStepNo()

        ' Each False means the page was not shown, so the counter moves on. Going past the total
        ' closes the wizard and marks it complete.
        Do While mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).PrepareStepFace((mintAbsToRelConvert(mintActualSubStepAbsNo))) = False

            Call CStepsCLASS_IncrementAbsStepNo()

            If mintActualSubStepAbsNo > mintSubToMainConvert(0) Then
                Call CStepsCLASS_CloseWiz((True))
                mblnWizCompl = True
                Exit Sub
            End If
        Loop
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

    Private Sub CStepsCLASS_GoBack() Implements _CStepsCLASS.GoBack
        Call CStepsCLASS_DecrementAbsStepNo()

        ' Backing out of sub-step 1 closes without saving and sets Number to -1, as a full close
        ' would.
        If mintActualSubStepAbsNo < 1 Then
            Call CStepsCLASS_CloseWiz((True))
            mobjError.Number = -1
            Exit Sub
        End If

        Call mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).GoBack((mintAbsToRelConvert(mintActualSubStepAbsNo)))
        ' The step's GoBack has already shown the page once. This loop keeps stepping back over
        ' sub-steps whose page returns False.
        Do While mobjMainSteps(mintSubToMainConvert(mintActualSubStepAbsNo)).PrepareStepFace((mintAbsToRelConvert(mintActualSubStepAbsNo))) = False
            Call CStepsCLASS_DecrementAbsStepNo()
            If mintActualSubStepAbsNo < 1 Then
                Call CStepsCLASS_CloseWiz((True))
                mobjError.Number = -1
                Exit Sub
            End If
        Loop

    End Sub
End Class
