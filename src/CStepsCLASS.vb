''' <summary>
''' Implements the step-sequencer contract with no behaviour: every navigation and counter method
''' has an empty body, and WizCompl returns its default False. Only RpError holds state, returning
''' the one CError the constructor creates, so every caller sees the same error object.
''' </summary>
Friend Class CStepsCLASS
    Implements _CStepsCLASS

    Private mobjError As CError

    Public Sub New()
        MyBase.New()
        mobjError = New CError()
    End Sub

    Public Sub StartWizard(Optional ByRef blnFromBegining As Boolean = False) Implements _CStepsCLASS.StartWizard
    End Sub

    Public Sub DoNext() Implements _CStepsCLASS.DoNext
    End Sub

    Public Sub GoBack() Implements _CStepsCLASS.GoBack
    End Sub

    Public Sub CloseWiz(Optional ByRef blnOnlyClose As Boolean = False) Implements _CStepsCLASS.CloseWiz
    End Sub

    Public ReadOnly Property RpError() As CError Implements _CStepsCLASS.RpError
        Get
            RpError = mobjError
        End Get
    End Property

    Public ReadOnly Property WizCompl() As Boolean Implements _CStepsCLASS.WizCompl
        Get
        End Get
    End Property

    Public Sub IncrementAbsStepNo() Implements _CStepsCLASS.IncrementAbsStepNo
    End Sub

    Public Sub DecrementAbsStepNo() Implements _CStepsCLASS.DecrementAbsStepNo
    End Sub

End Class
