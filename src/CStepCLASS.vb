''' <summary>
''' Implements the _CStepCLASS step contract with no behaviour of its own. DoStep does nothing.
''' GoBack and PrepareStepFace return the default False. Status always reports "wait". NoOfSubSteps
''' reads as 0. FirstSubStepAbsNo discards any assigned value and reads as 0.
''' </summary>
Friend Class CStepCLASS
    Implements _CStepCLASS

    Public Sub New()
    End Sub

    Public Sub DoStep(ByRef pNoOfStep As Short) Implements _CStepCLASS.DoStep
    End Sub

    Public Function GoBack(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.GoBack
    End Function

    Public Function PrepareStepFace(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.PrepareStepFace
    End Function

    Public ReadOnly Property Status As String Implements _CStepCLASS.Status
        Get
            Return "wait"
        End Get
    End Property

    Public ReadOnly Property NoOfSubSteps As Short Implements _CStepCLASS.NoOfSubSteps
        Get

        End Get
    End Property

    Public Property FirstSubStepAbsNo As Short Implements _CStepCLASS.FirstSubStepAbsNo
        Get

        End Get
        Set(value As Short)

        End Set
    End Property


End Class
