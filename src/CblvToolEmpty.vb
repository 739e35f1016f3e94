Option Compare Text
''' <summary>
''' Implements every member of _CblvToolCLASS with no work of its own. Each driver function that
''' assigns its result returns True; RunToolMainDriver and MyProcess assign nothing, so they return
''' the Boolean default False. Both Error_Renamed properties hand out the same mobjError instance,
''' so an error written by MakeError is visible through either the interface or the class.
''' </summary>
Friend Class CblvToolEmpty
    Implements _CblvToolCLASS
    '
    Private mobjError As New sellaVan.CError
    '
    Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
        '
        OpenToolDriver = True
        '
    End Function
    '
    Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
        '
        OpenTaskDriver = True
        '
    End Function
    '
    Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
        '
    End Sub
    '
    Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
        '
    End Sub
    '
    Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
        '
    End Function
    '
    Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
        '
        InputDriver = True
        '
    End Function
    '
    Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
        '
        CloseToolDriver = True
        '
    End Function
    '
    Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
        '
        CloseTaskDriver = True
        '
    End Function
    '
    Public Function AddTaskDriver(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.AddTaskDriver
        '
        AddTaskDriver = True
        '
    End Function
    '
    Public Function DuplicateTaskRequest(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.DuplicateTaskRequest
        '
        DuplicateTaskRequest = True
        '
    End Function
    '
    Public Function RemoveTaskDriver() As Boolean Implements _CblvToolCLASS.RemoveTaskDriver
        '
        RemoveTaskDriver = True
        '
    End Function
    '
    Private ReadOnly Property _Error_Renamed() As sellaVan.CError Implements _CblvToolCLASS.Error_Renamed
        Get
            ' Implements the interface property privately; callers using _CblvToolCLASS get the
            ' same object that the public Error_Renamed below returns.
            _Error_Renamed = mobjError
        End Get
    End Property
    '
    Public ReadOnly Property Settings() As sellaVan.CdatTlsXML Implements _CblvToolCLASS.Settings
        Get
            ' This tool supplies no settings document, so any caller must handle Nothing here.
            Settings = Nothing
        End Get
    End Property
    '
    Private ReadOnly Property Uts() As sellaVan.CToolUtilities
        Get
            ' Reads the utilities object from ftTransfer.fTools on every access instead of keeping
            ' a copy, so it always reflects what fTools holds at the time of the call.
            Uts = ftTransfer.fTools.Utils
        End Get
    End Property
    '
    Public ReadOnly Property Error_Renamed() As sellaVan.CError
        Get
            ' Exposes mobjError on the class itself, apart from the interface member.
            Error_Renamed = mobjError
        End Get
    End Property
    '
    '
    Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
        ' Every type and name pair returns an empty string, so callers get no stored value for any
        ' tool setting.
        GetToolSetting = ""
    End Function
    '
    Public Function MyProcess() As Boolean
        '
    End Function
    '
    '
    Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0)
        '
        With mobjError
            ' Fills the shared error object field by field before the message is echoed to the
            ' form.
            .ClassName = "CblvToolAddAttachs"
            ' Puts a fixed prefix before strDescr, so an empty strDescr still leaves a non-empty
            ' description.
            .Description = "Nastala chyba při zpracování úlohy. " & strDescr
            ' A zero number is replaced by 2000. MakeError("x") gives Number 2000, while
            ' MakeError("x", "P", 5) keeps 5.
            .Number = CShort(IIf(intNo = 0, 2000, intNo))
            ' An omitted procedure name is stored as "unknown", so the form line below never
            ' starts with an empty name.
            .ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)
            ' The form receives "ProcedureName: Description", for example "unknown: " followed by
            ' the description.
            ftTransfer.fTools.AddFormInfo(.ProcedureName & ": " & .Description, False)
        End With
        '
    End Sub
    '
    Private Function InpValue(ByRef strName As String) As String
        '
        InpValue = ftTransfer.fTools.data.GetTaskInpValue(strName)
        '
    End Function
    '
    Private mobjInCsv As New CDatCSV
    '
    Public Sub New()
    End Sub
End Class
