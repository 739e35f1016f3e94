' Reads the properties of one XSD declaration node (facets, occurrence limits, namespace
' qualification, name, type, id and annotation text) from an MSXML DOM into a segmentProps or
' fasetsAndChildren record passed by reference. Each routine fills some fields and, for
' occurrences and attribute usage, adds words to schemaInfo through SetWordValue.
' ReadIdentification calls ReadAnnotDocums only after xsdId is stored, because the annotation
' reader branches on that id. SetNodeNsSpecif relies on SelectSchemaNodeFromXsdElem to find the
' owning xsd:schema element. Option Compare Text makes every string comparison, Select Case and
' InStr here case-insensitive.
Option Compare Text

Imports System.Text.RegularExpressions
Imports MSXML2

Partial Class CblvXsdSchema

    ''' <summary>
    ''' Stores one facet element into pckFasetsACh and returns True, or raises an error. For bound,
    ''' digit and length facets an earlier value marked fixed="true" keeps the field from being
    ''' overwritten. For length, only the first value is kept. whiteSpace is always overwritten, so
    ''' the last one wins. enumeration and pattern values accumulate in arrays.
    ''' </summary>
    Private Function ParseFasets(ByRef objXsdFacetElm As IXMLDOMElement, ByRef pckFasetsACh As fasetsAndChildren, _
                                 ByRef pckSpecf As segmentProps) As Boolean
        Dim strFacetValue As String
        Dim boolFaFixed As Boolean

        ' Error 220 is raised when no facet element is given.
        If objXsdFacetElm Is Nothing Then Err.Raise(220, "", RpTransfer.rpLang("CblvXsdSchema", 5, 9, 1, False, "", False))

        If RpTransfer.rpU.GetAttribute(objXsdFacetElm, "fixed") = "true" Then boolFaFixed = True
        strFacetValue = Trim(RpTransfer.rpU.GetAttribute(objXsdFacetElm, "value"))
        ' An empty value is accepted only when the value attribute exists, as in value="". A
        ' missing attribute raises 221.
        If strFacetValue = "" Then
            If objXsdFacetElm.getAttributeNode("value") Is Nothing Then _
                Err.Raise(221, "", RpTransfer.rpLang("CblvXsdSchema", 5, 10, 1, False, "", False) & objXsdFacetElm.baseName _
                    & RpTransfer.rpLang("CblvXsdSchema", 5, 10, 2, False, "", False))
        End If
        ' Under Option Compare Text the facet names match case-insensitively.
        Select Case objXsdFacetElm.baseName
            Case "minInclusive"
                If pckFasetsACh.minInclusiveFixed = False Then
                    pckFasetsACh.minInclusive = strFacetValue
                    pckFasetsACh.minInclusiveFixed = boolFaFixed
                    pckFasetsACh.minInclusiveSet = True
                End If
            Case "minExclusive"
                If pckFasetsACh.minExclusiveFixed = False Then
                    pckFasetsACh.minExclusive = strFacetValue
                    pckFasetsACh.minExclusiveFixed = boolFaFixed
                    pckFasetsACh.minExclusiveSet = True
                End If

            Case "maxInclusive"
                If pckFasetsACh.maxInclusiveFixed = False Then
                    pckFasetsACh.maxInclusive = strFacetValue
                    pckFasetsACh.maxInclusiveFixed = boolFaFixed
                    pckFasetsACh.maxInclusiveSet = True
                End If
            Case "maxExclusive"
                If pckFasetsACh.maxExclusiveFixed = False Then
                    pckFasetsACh.maxExclusive = strFacetValue
                    pckFasetsACh.maxExclusiveFixed = boolFaFixed
                    pckFasetsACh.maxExclusiveSet = True
                End If
            Case "totalDigits"
                If pckFasetsACh.totalDigitsFixed = False Then
                    ' CInt rounds a decimal string and throws on non-numeric text, so these facets
                    ' need numeric values.
                    pckFasetsACh.totalDigits = CInt(strFacetValue)
                    pckFasetsACh.totalDigitsFixed = boolFaFixed
                    pckFasetsACh.totalDigitsSet = True
                End If
            Case "fractionDigits"
                If pckFasetsACh.fractionDigitsFixed = False Then
                    pckFasetsACh.fractionDigits = CInt(strFacetValue)
                    pckFasetsACh.fractionDigitsFixed = boolFaFixed
                    pckFasetsACh.fractionDigitsSet = True
                End If
            Case "minLength"
                If pckFasetsACh.minLengthFixed = False Then
                    pckFasetsACh.minLength = CInt(strFacetValue)
                    pckFasetsACh.minLengthFixed = boolFaFixed
                    pckFasetsACh.minLengthSet = True
                End If
            Case "maxLength"
                If pckFasetsACh.maxLengthFixed = False Then
                    pckFasetsACh.maxLength = CInt(strFacetValue)
                    pckFasetsACh.maxLengthFixed = boolFaFixed
                    pckFasetsACh.maxLengthSet = True
                End If
            Case "enumeration"
                ' And does not short-circuit, so SelectXsdSibling runs for every enumeration. The
                ' final AddStringToArray flag becomes True only when an enumeration was already
                ' collected and no further enumeration sibling is found.
                If pckFasetsACh.enumerationSet _
                    And SelectXsdSibling(objXsdFacetElm, "enumeration", True, "") Is Nothing _
                    Then
                    RpTransfer.rpU.AddStringToArray(pckFasetsACh.enumeration, strFacetValue, False, False, True)
                    ' The documentation text of each enumeration value is cut to 500 characters
                    ' and stored at the same position as its value in enumerDescr.
                    RpTransfer.rpU.AddStringToArray(pckFasetsACh.enumerDescr, _
                        Left(RpTransfer.rpU.GetChildNdText(objXsdFacetElm, ".//*[local-name()='documentation']"), 500), _
                        False, False, True)
                Else
                    RpTransfer.rpU.AddStringToArray(pckFasetsACh.enumeration, strFacetValue, False, False, False)
                    RpTransfer.rpU.AddStringToArray(pckFasetsACh.enumerDescr, _
                        Left(RpTransfer.rpU.GetChildNdText(objXsdFacetElm, ".//*[local-name()='documentation']"), 500), _
                        False, False, False)
                End If
                pckFasetsACh.enumerationSet = True
            Case "length"
                If pckFasetsACh.lengthSet = False Then
                    pckFasetsACh.Length = CInt(strFacetValue)
                    pckFasetsACh.lengthFixed = boolFaFixed
                    pckFasetsACh.lengthSet = True
                End If
            Case "whiteSpace"
                pckFasetsACh.whiteSpace = strFacetValue
                pckFasetsACh.whiteSpaceSet = True
            Case "pattern"
                ' Pattern descriptions are cut to 50 characters, unlike the 500 used for
                ' enumerations.
                RpTransfer.rpU.AddStringToArray(pckFasetsACh.patterns, strFacetValue, _
                    True, True, False)
                RpTransfer.rpU.AddStringToArray(pckFasetsACh.pattsDescr, Left(RpTransfer.rpU.GetChildNdText(objXsdFacetElm, ".//*[local-name()='documentation']"), 50), _
                    False, False, True)
                pckFasetsACh.patternsSet = True
            Case Else
                ' Any other facet name raises 221 with the facet name embedded in the message.
                Err.Raise(221, "", RpTransfer.rpLang("CblvXsdSchema", 5, 11, 1, False, "", False) & objXsdFacetElm.baseName & RpTransfer.rpLang("CblvXsdSchema", 5, 11, 2, False, "", False))
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Merges minOccurs and maxOccurs into pckSpecif. Values are only raised, never lowered, except
    ''' under all and mixed content. The result is written to schemaInfo as words, and minOccurs is
    ''' written only when it differs from 1.
    ''' </summary>
    Private Sub ClassifyRepeatability(ByRef objXsdElem As IXMLDOMElement, ByRef pckSpecif As segmentProps)
        Dim strMinOccurs As String
        Dim strMaxOccurs As String
        Dim objSibling As IXMLDOMElement
        Dim intMinOccurs As Integer
        Dim intMaxOccurs As Integer

        If objXsdElem Is Nothing Then Exit Sub
        Select Case objXsdElem.baseName
            ' Inside xsd:all occurrences are capped at 1. The early Exit Sub skips the schemaInfo
            ' update for this case.
            Case "all"
                If pckSpecif.maxOccursSet _
                   And (pckSpecif.maxOccursLng > 1 Or pckSpecif.maxOccursUnb) Then
                    pckSpecif.maxOccursLng = 1
                    pckSpecif.maxOccursUnb = False
                End If
                If pckSpecif.minOccursSet And pckSpecif.minOccurs > 1 Then _
                    pckSpecif.minOccurs = 1
                Exit Sub
            Case "element", "group", "sequence", "choice", "any"
                strMinOccurs = Trim(RpTransfer.rpU.GetAttribute(objXsdElem, "minOccurs"))
                strMaxOccurs = Trim(RpTransfer.rpU.GetAttribute(objXsdElem, "maxOccurs"))
                ' For an element, the enclosing sequence and choice ancestors are walked upward
                ' until the first other parent, such as complexType. A choice ancestor, or any one
                ' with minOccurs="0", makes the element optional. An unbounded ancestor makes it
                ' unbounded. A larger numeric ancestor maxOccurs replaces the element's own value.
                ' Example: maxOccurs="2" inside a sequence with maxOccurs="5" becomes "5".
                If objXsdElem.baseName = "element" Then
                    objSibling = objXsdElem.parentNode
                    While objSibling.baseName = "sequence" Or objSibling.baseName = "choice"
                        If Trim(RpTransfer.rpU.GetAttribute(objSibling, "minOccurs")) = "0" Or objSibling.baseName = "choice" Then strMinOccurs = "0"
                        If RpTransfer.rpU.GetAttribute(objSibling, "maxOccurs") = "unbounded" Then
                            strMaxOccurs = "unbounded"
                        ElseIf RpTransfer.rpU.ConvAttrToLngLng(objSibling, "maxOccurs") > 1 And strMaxOccurs <> "unbounded" _
                            AndAlso RpTransfer.rpU.ConvAttrToLngLng(objSibling, "maxOccurs") > RpTransfer.rpU.ConvStrToLng(strMaxOccurs) Then
                            strMaxOccurs = RpTransfer.rpU.GetAttribute(objSibling, "maxOccurs")
                        End If
                        ' Only the nearest choice ancestor's gr attribute is recorded, because
                        ' later choices see a non-zero choiceGrLng.
                        If pckSpecif.choiceGrLng = 0 And objSibling.baseName = "choice" Then pckSpecif.choiceGrLng = RpTransfer.rpU.ConvAttrToLngLng(objSibling, "gr")

                        objSibling = objSibling.parentNode
                    End While
                End If
                If strMinOccurs <> "" Then pckSpecif.minOccursSet = True
                If strMaxOccurs <> "" Then pckSpecif.maxOccursSet = True
                ' With no occurrence attributes anywhere, the routine leaves without touching
                ' schemaInfo.
                If pckSpecif.maxOccursSet = False And pckSpecif.minOccursSet = False Then Exit Sub
                If pckSpecif.maxOccursSet Then
                    If strMaxOccurs = "unbounded" Then
                        pckSpecif.maxOccursUnb = True
                    Else
                        intMaxOccurs = RpTransfer.rpU.ConvStrToLng(strMaxOccurs)
                        If intMaxOccurs > pckSpecif.maxOccursLng Then pckSpecif.maxOccursLng = intMaxOccurs
                    End If
                End If
                If pckSpecif.minOccursSet Then
                    intMinOccurs = RpTransfer.rpU.ConvStrToLng(strMinOccurs)
                    If intMinOccurs > pckSpecif.minOccurs Then pckSpecif.minOccurs = intMinOccurs
                End If
            ' Mixed content is treated as optional and unbounded.
            Case "complexType", "complexContent"
                ' mixed = true -> minOccurs=0 + maxOccurs=unbounded
                If pckSpecif.mixed Then
                    pckSpecif.minOccurs = 0
                    pckSpecif.minOccursSet = True
                    pckSpecif.maxOccursUnb = True
                    pckSpecif.maxOccursSet = True
                End If
        End Select

        ' insert repeat info into pckSpecif.schemaInfo
        ' minOccurs
        If pckSpecif.minOccursSet And pckSpecif.minOccurs <> 1 Then _
            RpTransfer.rpU.SetWordValue(pckSpecif.schemaInfo, "minOccurs", CStr(pckSpecif.minOccurs), False)
        ' maxOccurs
        If pckSpecif.maxOccursSet Then _
            RpTransfer.rpU.SetWordValue(pckSpecif.schemaInfo, "maxOccurs", IIf(pckSpecif.maxOccursUnb, "unbounded", CStr(pckSpecif.maxOccursLng)), False)

    End Sub

    ''' <summary>
    ''' Sets nsUri to the schema's targetNamespace when the element or attribute is
    ''' namespace-qualified. An explicit form attribute decides first, then a schema parent, then
    ''' the schema's elementFormDefault or attributeFormDefault. When unqualified, nsUri is left as
    ''' it was.
    ''' </summary>
    Private Sub SetNodeNsSpecif(ByRef objXsdElem As IXMLDOMElement, _
                                ByRef pckSpecific As segmentProps)
        Dim objNsSpecifNode As IXMLDOMElement
        Dim boolQU As Boolean

        ' Nothing is done when no schema node can be found.
        If objXsdElem Is Nothing Then Exit Sub
        objNsSpecifNode = SelectSchemaNodeFromXsdElem(objXsdElem)
        If objNsSpecifNode Is Nothing Then Exit Sub
        If RpTransfer.rpU.GetAttribute(objXsdElem, "form") = "qualified" Then
            ' has form property
            boolQU = True
        ElseIf RpTransfer.rpU.GetAttribute(objXsdElem, "form") = "unqualified" Then
            ' has form property
            boolQU = False
        ElseIf objXsdElem.parentNode.baseName = "schema" Then
            ' local element or attribute - parent is schema, not form property -> qualified
            boolQU = True
        Else
            Select Case objXsdElem.baseName
                Case "element"
                    ' local element - parent not schema, not form property set on element
                    'so refer to its parent node (xsd:schema)
                    boolQU = IIf(RpTransfer.rpU.GetAttribute(objNsSpecifNode, "elementFormDefault") = "qualified", True, False)
                Case "attribute"
                    ' local attribute - parent not schema, not form property set on attribute
                    'so refer to its parent node (xsd:schema)
                    boolQU = IIf(RpTransfer.rpU.GetAttribute(objNsSpecifNode, "attributeFormDefault") = "qualified", True, False)
                ' A wildcard any is always treated as unqualified.
                Case "any"
                    ' namespace taxon of "any" must not be inherited
                    boolQU = False
                ' Any other node kind raises error 243.
                Case Else
                    Err.Raise(243, "", RpTransfer.rpLang("CblvXsdSchema", 6, 1, 1, False, "", False) & objXsdElem.baseName & RpTransfer.rpLang("CblvXsdSchema", 6, 1, 2, False, "", False))
            End Select
        End If
        If boolQU Then
            pckSpecific.nsUri = RpTransfer.rpU.GetAttribute(objNsSpecifNode, "targetNamespace")
        End If
    End Sub

    ''' <summary>
    ''' Returns the schema element governing objXsdElem, or Nothing for Nothing. In an
    ''' imported-schemas document this is the nearest xsd:schema ancestor-or-self. Otherwise it is
    ''' the document's root element.
    ''' </summary>
    Private Function SelectSchemaNodeFromXsdElem(ByRef objXsdElem As IXMLDOMElement) _
        As IXMLDOMElement

        SelectSchemaNodeFromXsdElem = Nothing
        If objXsdElem Is Nothing Then
        ElseIf objXsdElem.ownerDocument.documentElement.baseName = "imported-schemas" Then
            ' CheckSelectionNs runs first because the XPath below uses the xsd prefix.
            CheckSelectionNs(objXsdElem)
            SelectSchemaNodeFromXsdElem _
                = objXsdElem.selectSingleNode("ancestor-or-self::xsd:schema")
        Else
            SelectSchemaNodeFromXsdElem = objXsdElem.ownerDocument.documentElement
        End If
    End Function

    'name, type, id + Annotations
    Private Sub ReadIdentification(ByRef objXsdElem As IXMLDOMElement, ByRef pckSpecific As segmentProps)

        ' A reference declaration has no name, so its ref value is used as the name instead.
        pckSpecific.Name = RpTransfer.rpU.GetAttribute(objXsdElem, "name")
        If pckSpecific.Name = "" Then
            pckSpecific.Name = RpTransfer.rpU.GetAttribute(objXsdElem, "ref")
        End If
        pckSpecific.xsdDType = RpTransfer.rpU.GetAttribute(objXsdElem, "type")
        pckSpecific.xsdId = RpTransfer.rpU.GetAttribute(objXsdElem, "id")
        ' This must follow the xsdId assignment, since ReadAnnotDocums chooses its branch from
        ' that id.
        ReadAnnotDocums(objXsdElem, pckSpecific)

        If objXsdElem.baseName = "attribute" Then
            RpTransfer.rpU.SetWordValue(pckSpecific.schemaInfo, "type", " attribute ", False)
            ' Only the three recognised use values are copied, so any other use value adds no use
            ' word.
            Select Case RpTransfer.rpU.GetAttribute(objXsdElem, "use")
                Case "optional", "prohibited", "required"
                    RpTransfer.rpU.SetWordValue(pckSpecific.schemaInfo, "use", objXsdElem.getAttribute("use"), False)
            End Select
            ' MSXML returns a null variant, seen here as DBNull, for a missing attribute. A
            ' default value takes precedence, so fixed is read only when default is absent.
            If Not IsDBNull(objXsdElem.getAttribute("default")) Then
                pckSpecific.defaultValue = objXsdElem.getAttribute("default")
            ElseIf Not IsDBNull(objXsdElem.getAttribute("fixed")) Then
                pckSpecific.fixed = objXsdElem.getAttribute("fixed")
            End If
        ElseIf objXsdElem.baseName = "any" Then
            pckSpecific.Name = "___"
        End If
    End Sub


    ''' <summary>
    ''' Reads the non-empty documentation children of the node's annotation into Label and Descr.
    ''' Nothing happens when there is no annotation.
    ''' </summary>
    Private Sub ReadAnnotDocums(ByRef objXsdElem As IXMLDOMElement, ByRef pckSpecific As segmentProps)
        Dim objAnnotation As IXMLDOMElement
        Dim objDocumentation As MSXML2.IXMLDOMNodeList
        Dim strDocumTx As String
        objAnnotation = SelectXsdChild(objXsdElem, "annotation", "")
        If objAnnotation Is Nothing Then Exit Sub
        objDocumentation = SelectXsdChildNdLst(objAnnotation, "documentation", _
                                               "[.!='']")

        'annotation -> XDS specific: Label, Description
        If RpTransfer.rpU.StartsWith(pckSpecific.xsdId, "XDS") Then
            ' For ids starting with XDS, the first documentation is the label and the second the
            ' description, replacing any earlier Descr. Further entries are ignored.
            If objDocumentation.length > 0 Then pckSpecific.Label = objDocumentation(0).text
            If objDocumentation.length > 1 Then pckSpecific.Descr = objDocumentation(1).text
        Else
            'annotation -> general: Description
            For Each objAnnotation In objDocumentation
                ' Normalises each text. Tabs become spaces and CRLF becomes "; ". Doubled spaces
                ' are collapsed once, and empty "; ;" or ";;" segments are removed. Example:
                ' "Line1" CRLF "Line2" becomes "Line1; Line2".
                strDocumTx = Replace(Replace(Replace(Replace(Replace(Trim(objAnnotation.text), _
                        vbTab, " "), vbCrLf, "; "), "  ", " "), "; ;", ";"), ";;", ";")
                ' Text already contained in Descr, compared case-insensitively, is not appended
                ' again. This avoids duplicate documentation, and new text is joined with "; ".
                If InStr(1, pckSpecific.Descr, strDocumTx) = 0 Then
                    pckSpecific.Descr = pckSpecific.Descr _
                        & IIf(pckSpecific.Descr = "", "", "; ") & strDocumTx
                End If
            Next
        End If
    End Sub

End Class
