' Keeps an XML record, rooted at NotCompleted, of the step paths leading to segments, grouped
' under one DocumentDef per document definition. InsertNewSegment derives a segment's path, finds
' or creates the matching DocumentDef, then walks the path and adds any missing steps as nested
' elements. Load or SetAsNew prepares the document, and Save writes it back. Load and Save
' failures are copied into the shared error object that RpError exposes. Option Compare Text makes
' the prefix tests case-insensitive.
Option Compare Text

Friend Class CblvCmpNotCompleted

  Private mobjCdatXML As CdatXML
  Private mblnLoaded As Boolean
  Private mobjError As CError
  Private mobjSpecFuns As CblvCmpSpecFuns

  Public Sub InsertNewSegment(ByRef objSegment As _CblvCmpChild)
    Dim strXDSPath As String = rXdU.GetSegmentWayInXDS(objSegment.Node)
    ' Path steps below index 6 are not mirrored in the record; the loop starts at index 6, so a
    ' path with fewer steps adds only the DocumentDef.
    Dim astrPath() As String = Split(strXDSPath, "/")
    Dim strStepType As String
    Dim strFound As String
    Dim strStep As String
    Dim objNewNode As MSXML2.IXMLDOMNode
    Dim objElement As MSXML2.IXMLDOMElement
    Dim objResult As MSXML2.IXMLDOMNode
    Dim objNode As MSXML2.IXMLDOMNode
    Dim lngStep As Short
    Dim strDocumentDefName As String

    strDocumentDefName = rXdU.GetDocumentNameFromXDSPath(strXDSPath)
    ' A DocumentDef is matched by its name child; if none exists, one is created, and a
    ' NotCompleted root is appended first when the document has none.
    If mobjCdatXML.SelectNodes("/NotCompleted/DocumentDef[name='" & strDocumentDefName & "']").length = 0 Then
      objNewNode = mobjCdatXML.CreateElement("DocumentDef")
      If mobjCdatXML.DocumentElement Is Nothing Then
        mobjCdatXML.AppendNewDocElement("NotCompleted")
      End If
      objResult = mobjCdatXML.DocumentElement.appendChild(objNewNode)
      objNewNode = mobjCdatXML.CreateElement("name")
      objNewNode = objResult.appendChild(objNewNode)
      objNewNode.text =  strDocumentDefName
    Else
      objResult = mobjCdatXML.SelectSingleNode("/NotCompleted/DocumentDef[name='" & strDocumentDefName & "']")
    End If

    strFound = ""
    objNode = objResult
    ' strFound builds the path relative to the DocumentDef; for steps "area…/element…", a missing
    ' area is appended there and the element inside it, since objNode becomes the parent for the
    ' next step.
    For lngStep = 6 To UBound(astrPath)
      strStep = rXdU.GetNameFromXDSStep(astrPath(lngStep))
      If Left(astrPath(lngStep), 4) = "text" Then
        strStepType = "text"
      ElseIf Left(astrPath(lngStep), 7) = "element" Then
        strStepType = "element"
      ElseIf Left(astrPath(lngStep), 4) = "area" Then
        strStepType = "area"
      ElseIf Left(astrPath(lngStep), 6) = "action" Then
        strStepType = "action"
      Else
        ' A step with none of the four prefixes falls back to "*".
        strStepType = "*"
      End If
      strFound = strFound & "/" & astrPath(lngStep)

      If objResult.selectNodes("." & strFound).length = 0 Then
        objElement = mobjCdatXML.CreateElement(strStepType)
        objElement.setAttribute("name", strStep)
        objNode = objNode.appendChild(objElement)
      Else
        objNode = objResult.selectSingleNode("." & strFound)
      End If
    Next lngStep

  End Sub

  Public Sub Load()
    ' mblnLoaded reflects only the latest Load result.
    If Not mobjCdatXML.Load("devl-not-compl", "", "", 0, "", False, False) Then
      mobjError.AdoptContent(mobjCdatXML.RpError)
      mblnLoaded = False
    Else 
      mblnLoaded = True
    End If
  End Sub

  Public Sub Save()
    ' A failed Save only copies the error; nothing else changes.
    If Not mobjCdatXML.Save("", "", "", 0, "", False) Then
      mobjError.AdoptContent(mobjCdatXML.RpError)
    End If
  End Sub

  Public ReadOnly Property Folder() As String
    Get
      Folder = mobjCdatXML.Folder
    End Get
  End Property

  Public ReadOnly Property FileName() As String
    Get
      FileName = mobjCdatXML.FileName
    End Get
  End Property

  Public ReadOnly Property RpError() As CError
    Get
      RpError = mobjError
    End Get
  End Property

  Public Sub SetAsNew()
    mobjCdatXML.SetAsNew("devl-not-compl", "", "", 0, "", False)
    mobjCdatXML.InsertDocumentElement("NotCompleted", "")
  End Sub

  Private Sub Class_Initialize_Renamed()
    ' SpecFuns is taken from rpCompleting during construction.
    mobjSpecFuns = rpCompleting.SpecFuns
  End Sub

  Public Sub New()
    MyBase.New()
    ' The XML holder and error object must exist before any other member is used.
    mobjCdatXML = New CdatXML
    mobjError = New CError
    Class_Initialize_Renamed()
  End Sub

End Class
