''' <summary>
''' Contract for a wizard controller that starts, moves forward and back, closes, and tracks an
''' absolute step number.
''' </summary>
Friend Interface _CStepsCLASS
    Sub StartWizard(Optional ByRef blnFromBegining As Boolean = False)
    Sub DoNext()
    Sub GoBack()
    Sub CloseWiz(Optional ByRef blnOnlyClose As Boolean = False)
    ReadOnly Property RpError As CError
    ReadOnly Property WizCompl As Boolean
    Sub IncrementAbsStepNo()
    Sub DecrementAbsStepNo()
End Interface
