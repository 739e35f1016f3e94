' Finds a template's element by name in a merged data document, remembers the last element found,
' and checks whether a named parameter is defined for that template; the constructor builds the
' helper objects these lookups use.
Option Compare Text

Friend Class CblvCmpDocumentDefs

    Private mobjSpecFuns        As CblvCmpSpecFuns
    Private mobjNotCompleted    As CblvCmpNotCompleted
    Private mobjXCommonDoc      As MSXML2.DOMDocument60
    Private mobjXsd             As CblvXsdSchema
    Private mobjDatMergeXDS     As CdatXDS

    Private mobjError           As CError


    'cache SelectSingle for Temp document specification
    Private mobjLastBsOnElm     As MSXML2.IXMLDOMElement
    Private mstrLastBsOnNm      As String


    Public Function GetTempElm(ByRef strTempName As String) As MSXML2.IXMLDOMElement
        ' Binary comparison keeps this test case-sensitive, matching the XML lookup,
        ' so only the exact cached name returns the cached element.
        If StrComp(strTempName, mstrLastBsOnNm, CompareMethod.Binary) = 0 Then
            GetTempElm = mobjLastBsOnElm
        Else
            ' Selects the element under the final-document path whose name child equals the
            ' requested name.
            GetTempElm = mobjDatMergeXDS.SelectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strTempName & "']")
            ' Only a hit replaces the cache, so a miss keeps the previous entry and is queried
            ' again on every call.
            If GetTempElm IsNot Nothing Then
                mstrLastBsOnNm = strTempName
                mobjLastBsOnElm = GetTempElm
            End If
        End If
    End Function

    Public Function HasDefinedS(ByRef strDocument As String, ByVal strParameterName As String) As Boolean
        ' An unknown template gives Nothing here, which HasDefined reports as defined.
        Return HasDefined(GetTempElm(strDocument), strParameterName)
    End Function

    Private Function HasDefined(ByRef objDocument As MSXML2.IXMLDOMElement, ByVal strParameterName As String) As Boolean

        If objDocument Is Nothing Then
            'we got it from default so it's certainly defined
            HasDefined = True
        Else
            ' Tests only for a direct child element with the parameter's name.
            HasDefined = (objDocument.selectSingleNode("./" & strParameterName) IsNot Nothing)
        End If
    End Function

    Public ReadOnly Property NotCompleted As CblvCmpNotCompleted
        Get
            Return mobjNotCompleted
        End Get
    End Property

    Private Sub Class_Initialize_Renamed()
        mobjSpecFuns = rpCompleting.SpecFuns
        mobjNotCompleted = New CblvCmpNotCompleted
    End Sub

    Public Sub New()
        MyBase.New()

        mobjXCommonDoc = New MSXML2.DOMDocument60
        mobjXsd = New CblvXsdSchema
        mobjError = New CError

        ' Runs after the other fields are created.
        Class_Initialize_Renamed()
    End Sub

End Class
