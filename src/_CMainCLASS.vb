''' <summary>
''' Implementers expose one entry point for the whole run plus a details view.
''' </summary>
Friend Interface _CMainCLASS
    '**
    ' Does the whole work
    '**
    Sub StartDoing()

    '**
    ' Displayes the Detiails Face
    '**
    Sub ShowDetails()
    ReadOnly Property RpError As CError
    Property Parameters As String
End Interface
