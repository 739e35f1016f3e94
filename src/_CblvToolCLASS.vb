''' <summary>
''' Contract for a tool driver with paired open, ready and close calls for the tool and for tasks,
''' input routing, requests to add, duplicate and remove tasks, and setting lookups.
''' </summary>
Friend Interface _CblvToolCLASS
    Function OpenToolDriver() As Boolean
    Function OpenTaskDriver() As Boolean
    Sub ReadyToolDriver()
    Sub ReadyTaskDriver()
    Function RunToolMainDriver() As Boolean
    ''' <summary>
    ''' The Boolean result follows the other driver calls, and an omitted strInputValue arrives as
    ''' an empty string.
    ''' </summary>
    Function InputDriver(ByRef strInputType As String,
                         ByRef strInputName As String,
                         ByRef strEventName As String,
                         Optional ByRef strInputValue As String = "") As Boolean
    Function CloseToolDriver() As Boolean
    Function CloseTaskDriver() As Boolean
    Function AddTaskDriver(ByRef strName As String,
                           ByRef strLabel As String) As Boolean
    Function DuplicateTaskRequest(ByRef strName As String,
                                  ByRef strLabel As String) As Boolean
    Function RemoveTaskDriver() As Boolean
    ReadOnly Property Error_Renamed As CError
    ReadOnly Property Settings As CdatTlsXML
    Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String
End Interface
