''' <summary>
''' Contract for a form that is created, destroyed and receives driver commands.
''' </summary>
Friend Interface _CfrmCLASS
    Sub DriverOn(ByVal strCommandName As String, ByVal strEventName As String)
    Sub Create()
    Sub Destroy()
End Interface
