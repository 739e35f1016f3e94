' Holds one error's number, description, class name, procedure name and reference, and writes it
' to the "devl-errors" XML log. SaveErr captures the current Err object and Save writes an entry
' for it. AdoptContent copies the fields of another instance and then empties that source through
' SetAdopted, which also marks it as adopted. A caller that has shown an error can therefore hand
' it to a new instance, and the original then reads as number 0.
Option Compare Text
Class CError
 Private mintErrorNumber As Short
 Private mstrErrorDescription As String
 Private mstrErrorProcedureName As String
 Private mstrErrorXdsReference As String
 Private mstrErrorClassName As String
 ''' <summary>
 ''' Cleared by the Number setter and set only by SetAdopted; Clear leaves it as it is.
 ''' </summary>
 Private mblnAdopted As Boolean
 Private mblnWasSetUnsaveErNumber As Boolean
 Private mblnWasSetUnsaveErDescription As Boolean
 Private mblnWasSetUnsaveErProcedureName As Boolean
 Private mblnWasSetUnsaveErClassName As Boolean
 ''' <summary>
 ''' Copies the fields directly instead of through the setters, so this instance's adopted flag is
 ''' not changed. The copy must come first, because SetAdopted clears the source.
 ''' </summary>
 Public Sub AdoptContent(ByRef objError As CError)
  mstrErrorClassName = objError.ClassName
  mstrErrorDescription = objError.Description
  mstrErrorXdsReference = objError.Reference
  mintErrorNumber = objError.Number
  mstrErrorProcedureName = objError.ProcedureName
  objError.SetAdopted()
 End Sub
 Private Sub Clear()
  mintErrorNumber = 0
  mstrErrorDescription = ""
  mstrErrorProcedureName = ""
  mstrErrorClassName = ""
  mstrErrorXdsReference = ""
  mblnWasSetUnsaveErClassName = False
  mblnWasSetUnsaveErDescription = False
  mblnWasSetUnsaveErNumber = False
  mblnWasSetUnsaveErProcedureName = False
 End Sub
 Private Function WasSetAllUnsaved() As Boolean
  If mblnWasSetUnsaveErClassName And _
          mblnWasSetUnsaveErDescription And _
          mblnWasSetUnsaveErNumber And _
          mblnWasSetUnsaveErProcedureName Then WasSetAllUnsaved = True
 End Function
 Public Property Number() As Short
  Get
   Number = mintErrorNumber
  End Get
  Set(ByVal Value As Short)
   mblnAdopted = False
   mintErrorNumber = Value
  End Set
 End Property
 Public Property Description() As String
  Get
   Description = mstrErrorDescription
  End Get
  Set(ByVal Value As String)
   mstrErrorDescription = Value
  End Set
 End Property
 Public Property ProcedureName() As String
  Get
   ProcedureName = mstrErrorProcedureName
  End Get
  Set(ByVal Value As String)
   mstrErrorProcedureName = Value
  End Set
 End Property
 Public Property ClassName() As String
  Get
   ClassName = mstrErrorClassName
  End Get
  Set(ByVal Value As String)
   mstrErrorClassName = Value
  End Set
 End Property
 Public Property Reference() As String
  Get
   Reference = mstrErrorXdsReference
  End Get
  Set(ByVal Value As String)
   mstrErrorXdsReference = Value
  End Set
 End Property
 ''' <summary>
 ''' Takes over the error being handled (Err) for the given procedure.
 ''' </summary>
 Public Sub SaveErr(ByVal strProcedureName As String)
  ' Goes through the Number setter, which also clears the adopted flag. Err.Source is stored as
  ' the class name, and Reference keeps whatever it held before.
  Number = Err.Number
  Description = Err.Description
  ClassName = Err.Source
  ProcedureName = strProcedureName
 End Sub
 Public Sub SetAdopted()
  Clear()
  mblnAdopted = True
 End Sub
 ''' <summary>
 ''' With blnOnlyRef, the last logged entry is reused when its number attribute equals this number,
 ''' and only its reference attribute is rewritten. Otherwise a complete new error element is
 ''' appended. For example, if the last entry has number "5" and this error is 5, only the reference
 ''' changes.
 ''' </summary>
 Public Sub Save(Optional ByRef blnOnlyRef As Boolean = False)
  Dim objXDSE As New CdatXML
  Dim objDesErr As MSXML2.IXMLDOMElement
  With objXDSE
   ' A log that is missing or fails to load is started again with an "error-list" root before
   ' anything is appended.
   If Not .Load("devl-errors", "", "", 0, "", False, False) Then
    .SetAsNew("devl-errors", "", "", 0, "", False)
    .InsertDocumentElement("error-list", "")
   End If
   If blnOnlyRef Then
    objDesErr = .DocumentElement().lastChild
    If Not objDesErr Is Nothing Then
     If objDesErr.getAttribute("number") <> CStr(mintErrorNumber) Then objDesErr = Nothing
    End If
   End If
   If objDesErr Is Nothing Then
    objDesErr = .AppendNewElement("error")
    objDesErr.setAttribute("date", Format(Today, "yyyy-MM-dd"))
    objDesErr.setAttribute("time", Format(TimeOfDay, "hh-mm-ss"))
    objDesErr.setAttribute("time-stamp", Format(Now(), "yyyy-MM-ddTHH:mm:ss"))
    objDesErr.setAttribute("creator", rpData.CreatorName())
    objDesErr.setAttribute("class-name", mstrErrorClassName)
    objDesErr.setAttribute("reference", mstrErrorXdsReference)
    objDesErr.setAttribute("description", mstrErrorDescription)
    objDesErr.setAttribute("number", CStr(mintErrorNumber))
    objDesErr.setAttribute("procedure-name", mstrErrorProcedureName)
   Else
    objDesErr.setAttribute("reference", mstrErrorXdsReference)
   End If
   .Save("", "", "", 0, "", False)
  End With
  mblnWasSetUnsaveErNumber = False
  mblnWasSetUnsaveErClassName = False
  mblnWasSetUnsaveErDescription = False
  mblnWasSetUnsaveErProcedureName = False
 End Sub
 #Region "Class Object"
 Private Sub Class_Initialize_Renamed()
  Clear()
 End Sub
 Public Sub New()
  MyBase.New()
  Class_Initialize_Renamed()
 End Sub
 #End Region
End Class
