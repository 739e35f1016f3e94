''' <summary>
''' Contract for a wizard step whose methods take the caller's step counter by reference.
''' </summary>
Friend Interface _CStepCLASS
    Sub DoStep(ByRef pNoOfStep As Short)
    Function GoBack(ByRef pNoOfStep As Short) As Boolean
    Function PrepareStepFace(ByRef pNoOfStep As Short) As Boolean
    ReadOnly Property Status As String
    ReadOnly Property NoOfSubSteps As Short
    Property FirstSubStepAbsNo As Short
End Interface
