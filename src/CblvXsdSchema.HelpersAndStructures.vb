' Helpers for a partial class that reads XSD schemas through MSXML and records what it finds.
' Selection helpers build XPath expressions on the xsd prefix for sibling and child lookups, and
' turn any exception into Nothing. CheckSelectionNs refreshes the selection settings of the
' imported-schemas document when an element there uses a new prefix, caching the prefix in
' mstrIptXsdPfx. A type mapper folds built-in XSD type names into four categories. Option Compare
' Text makes every string comparison here, including the prefix and root-name checks,
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports sellaVan.RpTransfer

Partial Friend Class CblvXsdSchema

    Private Function SelectXsdSibling(ByRef objElement As MSXML2.IXMLDOMElement,
                                      ByRef strChdBaseName As String, Optional ByRef blnPreceding As Boolean = False,
                                      Optional ByRef strAddCondition As String = "") As MSXML2.IXMLDOMElement

        'Select preceding or following sibling based on short element basename
        Dim strPredicate As String

        ' The flag picks the axis, so "complexType" with condition "[@name='x']" and no flag
        ' becomes "following-sibling::xsd:complexType[@name='x']".
        If blnPreceding Then
            strPredicate = "preceding-sibling::"
        Else
            strPredicate = "following-sibling::"
        End If
        ' A malformed condition or an unresolvable xsd prefix makes selectSingleNode throw, so the
        ' function returns Nothing, the same result as finding no match.
        Try
            SelectXsdSibling =
                objElement.selectSingleNode(strPredicate & "xsd:" & strChdBaseName & strAddCondition)
        Catch ex As Exception

            SelectXsdSibling = Nothing
        End Try

    End Function
    Private Function SelectXsdChildNdLst(ByRef objParentElm As MSXML2.IXMLDOMElement, ByRef strChdBaseName As String, Optional ByRef strAddCondition As String = "") As MSXML2.IXMLDOMNodeList

        ' The expression uses the child axis of the parent. A bad condition or unresolved prefix
        ' yields Nothing instead of an empty list, so callers must test for Nothing before reading
        ' the list's length.
        Try
            SelectXsdChildNdLst = objParentElm.selectNodes("xsd:" & strChdBaseName & strAddCondition)
        Catch ex As Exception
            SelectXsdChildNdLst = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Acts only when every check passes: the element exists, its document root is named
    ''' imported-schemas, it has a prefix, and that prefix differs from the cached one. Repeated
    ''' calls with the same prefix therefore do nothing.
    ''' </summary>
    Private Sub CheckSelectionNs(ByRef objXsdElem As MSXML2.IXMLDOMElement)
        If objXsdElem Is Nothing Then Exit Sub

        If objXsdElem.ownerDocument.documentElement.baseName <> "imported-schemas" Then Exit Sub


        If objXsdElem.prefix = "" Then Exit Sub

        If objXsdElem.prefix = mstrIptXsdPfx Then Exit Sub

        ' Refreshes the imported-schemas document's settings before the new prefix is cached.
        Call SetXsdSelectionPrefix(mobjXsdImpt)
        mstrIptXsdPfx = objXsdElem.prefix

    End Sub
    ''' <summary>
    ''' Passes straight through, so the DOM properties it sets depend only on SetXsdDomProperties.
    ''' </summary>
    Private Sub SetXsdSelectionPrefix(ByRef objDom As MSXML2.DOMDocument60, Optional ByVal blnSkipOtherProps As Boolean = False)
        Call SetXsdDomProperties(objDom, blnSkipOtherProps)
    End Sub
    Private Function InsApdElm(ByRef objParElm As MSXML2.IXMLDOMElement, ByRef strLocalName As String) As MSXML2.IXMLDOMElement
        'insert element if its local name not empty. Return ref to inserted elm.
        If strLocalName = "" Then Exit Function
        ' Always puts the new element under the pd prefix, whatever prefix the parent has.
        InsApdElm = rpU.InsertElm(objParElm, "pd:" & strLocalName, False, Nothing, "", True)
    End Function

    Public ReadOnly Property LastCreatedRef() As String
        Get
            LastCreatedRef = mstrLastRef
        End Get
    End Property

    Public ReadOnly Property MainXsd() As CdatXML
        Get
            MainXsd = mobjXsdMain
        End Get
    End Property

    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property

    Public ReadOnly Property ApplicationName() As String
        Get
            ApplicationName = mstrAppName
        End Get
    End Property

    Public ReadOnly Property AppDocTypeName() As String
        Get
            AppDocTypeName = mstrAppDocType
        End Get
    End Property

    ''' <summary>
    ''' Matching uses the lowercased name, but date, time and boolean return the caller's own
    ''' spelling, so "Date" stays "Date". "dateTime" gives "date-time", "unsignedInt" gives
    ''' "number", and unlisted names such as "anyURI" or "gYearMonth" fall back to "string".
    ''' </summary>
    Public Function GetPrimitiveTypeByXsdSingleType(ByRef strLocalName As String) As String
        Select Case LCase(strLocalName)
            Case "datetime"
                GetPrimitiveTypeByXsdSingleType = "date-time"
            Case "date", "time", "boolean"
                GetPrimitiveTypeByXsdSingleType = strLocalName
            Case "decimal", "float", "double", "gyear", "gday", "gmonth", "integer", "nonpositiveinteger",
                 "negativeinteger", "long", "unsignedlong", "int", "unsignedint", "short", "unsignedshort",
                 "byte", "unsignedbyte", "nonnegativeinteger", "positiveinteger"
                GetPrimitiveTypeByXsdSingleType = "number"
            Case Else
                GetPrimitiveTypeByXsdSingleType = "string"
        End Select
    End Function

    ''' <summary>
    ''' Overwrites every field of the shared error object. CShort throws an overflow for numbers
    ''' outside -32768 to 32767.
    ''' </summary>
    Private Sub SetModuleError(ByVal lngNo As Long, ByVal strDescr As String, ByVal strProcNm As String)
        If strDescr = "" Then strDescr = "Schema error."
        With mobjError
            .ClassName = "CblvXsdSchema"
            .Description = strDescr
            .Number = CShort(lngNo)
            .ProcedureName = strProcNm
        End With
    End Sub


    ''' <summary>
    ''' Value-type facets default to zero or empty, which can mean a real value, so the Set flags
    ''' record which facets were actually found.
    ''' </summary>
    Private Structure fasetsAndChildren
        Dim xsdTypeEqivElm As MSXML2.IXMLDOMElement
        Dim enumeration() As String, enumerDescr() As String
        Dim maxExclusive As String, minExclusive As String, maxInclusive As String,
            minInclusive As String, fractionDigits As Integer

        Dim whiteSpace As String
        Dim patterns() As String, pattsDescr() As String, totalDigits As Integer, minLength As Integer
        Dim maxLength As Integer, Length As Integer, fractionDigitsFixed As Boolean, maxExclusiveFixed As Boolean,
            minExclusiveFixed As Boolean
        Dim maxInclusiveFixed As Boolean, minInclusiveFixed As Boolean, totalDigitsFixed As Boolean,
            whiteSpaceFixed As Boolean
        Dim minLengthFixed As Boolean, maxLengthFixed As Boolean, lengthFixed As Boolean, fractionDigitsSet As Boolean,
            maxExclusiveSet As Boolean
        Dim minExclusiveSet As Boolean, maxInclusiveSet As Boolean, minInclusiveSet As Boolean,
            enumerationSet As Boolean, totalDigitsSet As Boolean
        Dim whiteSpaceSet As Boolean, minLengthSet As Boolean, maxLengthSet As Boolean, patternsSet As Boolean,
            lengthSet As Boolean
        Dim attributes() As MSXML2.IXMLDOMElement, elements() As MSXML2.IXMLDOMElement,
            typeRefElm As MSXML2.IXMLDOMElement
        Dim elementsSet As Boolean, attributesSet As Boolean, hasChdAnyAtt As Boolean, hasChildAny As Boolean,
            skipContent As Boolean
    End Structure

    ''' <summary>
    ''' maxOccursUnb records an unbounded maximum, which maxOccursLng alone cannot hold.
    ''' </summary>
    Private Structure segmentProps
        Dim type As String
        Dim Name As String
        Dim Label As String
        Dim Descr As String
        Dim minOccursSet As Boolean
        Dim maxOccursUnb As Boolean
        Dim maxOccursSet As Boolean
        Dim maxOccursLng As Long
        Dim choiceGrLng As Long
        Dim schemaInfo As String
        Dim mappToRef As String
        Dim defaultValue As String

        Dim rootType As String
        Dim extdType As String
        Dim frpId As Long

        Dim fixed As String

        Dim minOccurs As Long
        Dim dadInfo As String
        Dim jsnInfo As String
        Dim xsdDType As String
        Dim xsdId As String
        Dim mixed As Boolean
        Dim union As Short
        Dim Node As String
        Dim nsUri As String
        Dim recursRestrt As Boolean
    End Structure

End Class
