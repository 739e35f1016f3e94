''' <summary>
''' Implements _CfrmCLASS with empty DriverOn, Create and Destroy, so each call does nothing.
''' </summary>
Friend Class CfrmCLASS
 Implements _CfrmCLASS
 Sub DriverOn(ByVal strCommandName As String, ByVal strEventName As String) Implements _CfrmCLASS.DriverOn
 End Sub
 Sub Create() Implements _CfrmCLASS.Create
 End Sub
 Sub Destroy() Implements _CfrmCLASS.Destroy
 End Sub
End Class
