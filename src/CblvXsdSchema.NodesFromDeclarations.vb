' Turns XSD element, attribute and mixed-content declarations into definition nodes, which are
' either protocol nodes or segment nodes depending on mblnForProtocol. AddDefNodeByElement
' resolves a ref, parses the type and sorts the result into "element" or "area". It then creates
' the node through AddDefNodeBySpecification and adds occurrence attributes. For an area it
' recurses through AddDefNodesByArrays, and for an extended base type through
' AddDefNodesByExtensionBase. Failures are written to mobjError and reported as Nothing or False,
' and a failed element branch is detached from its parent. Option Compare Text makes string tests
' such as baseName = "any" or prefix matching case-insensitive.
Option Compare Text
Imports MSXML2

Partial Friend Class CblvXsdSchema

    ''' <summary>
    ''' Returns the created node, or the context node when recursion is restricted, or Nothing on
    ''' failure. The mapping path is built from strParentPath, so parent "/order" with name "item"
    ''' gives "/order/item".
    ''' </summary>
    Private Function AddDefNodeByElement(ByRef objXsdElementNd As MSXML2.IXMLDOMElement,
                                         ByRef objContextSegmElm As MSXML2.IXMLDOMElement,
                                         Optional ByRef strParentPath As String = "") As MSXML2.IXMLDOMElement

        Dim objXsdElmRefNd As MSXML2.IXMLDOMElement

        'xsd:element-related
        Dim objCpxChildElm As MSXML2.IXMLDOMElement
        Dim objChFctCh As fasetsAndChildren
        Dim objChSpecif As segmentProps
        Dim objAuxElm As MSXML2.IXMLDOMElement

        Dim strTmp As String

        '----

        Dim strStrtTag As String
        Dim strTargNs As String
        Dim strAreaAlias As String

        'xsd:complexType-related 

        Dim objTypeDefElm As MSXML2.IXMLDOMElement

        Dim strArrAux() As String

        Dim lngCnt As Long

        objChFctCh = New fasetsAndChildren
        objChSpecif = New segmentProps
        strStrtTag = ""
        strAreaAlias = ""
        strTmp = ""
        strTargNs = ""

        AddDefNodeByElement = Nothing

        On Error GoTo GoError

        ' Raising here, instead of returning, sends a missing declaration through GoError, so it
        ' is recorded in mobjError.
        If objXsdElementNd Is Nothing Then

            Err.Raise(165, "", RpTransfer.rpLang("CblvXsdSchema", 1, 2, 1, False, "", False))

        End If

        ' A missing attribute reads as DBNull. A ref is resolved to its global declaration, but
        ' objXsdElementNd itself is still used later for occurrence, namespaces and the "any"
        ' test, because those live on the referencing node.
        If Not IsDBNull(objXsdElementNd.getAttribute("ref")) Then

            objXsdElmRefNd = GetRootDefByXdsCaller("element", "ref", objXsdElementNd, "", "")
            If objXsdElmRefNd Is Nothing Then
                'Invalid element or problem with _structure_ file update by user
                '
                Err.Raise(193, "", RpTransfer.rpLang("CblvXsdSchema", 1, 3, 1, False, "", False) + objXsdElementNd.getAttribute("ref") + RpTransfer.rpLang("CblvXsdSchema", 1, 3, 2, False, "", False))
            End If

        Else

            objXsdElmRefNd = objXsdElementNd

        End If

        ' The name read from the declaration is required; without it no path or node can be made.
        ReadIdentification(objXsdElmRefNd, objChSpecif)

        If objChSpecif.Name = "" Then
            'Name not determinted for element
            '
            Err.Raise(167, "", RpTransfer.rpLang("CblvXsdSchema", 1, 4, 1, False, "", False))

        End If

        ' Matches an anonymous complexType whose complexContent is only an extension of a
        ' non-empty base, apart from annotation. The element is rewritten in the schema DOM to
        ' type="base", and that complexType is removed. The change persists, so later visits of
        ' the same declaration take the typed path directly.
        objCpxChildElm = objXsdElmRefNd.selectSingleNode("xsd:complexType/xsd:complexContent/xsd:extension[@base[.!=''] and not(*[local-name()!='annotation'])]")
        'Extension in complex content: shortcut?
        '
        If Not objCpxChildElm Is Nothing Then

            objXsdElmRefNd.setAttribute("type", objCpxChildElm.getAttribute("base"))

            objXsdElmRefNd.removeChild(objCpxChildElm.parentNode.parentNode)

            objCpxChildElm = Nothing

        End If

        ' mappToRef keeps this path for error reports and passes it as the parent path to child
        ' declarations in AddDefNodesByArrays and AddDefNodesByExtensionBase.
        mstrLastRef = strParentPath + "/" + objChSpecif.Name

        objChSpecif.mappToRef = mstrLastRef

        'Does definition have local type?
        '
        objAuxElm = SelectXsdChild(objXsdElmRefNd, "*", "[local-name()='complexType' or local-name()='simpleType']")
        ' A type attribute and a local complexType or simpleType together are rejected with 168,
        ' because the two definitions would conflict.
        If Not IsDBNull(objXsdElmRefNd.getAttribute("type")) Then
            'Yes
            '
            If Not objAuxElm Is Nothing Then
                'Was ref defined by two different ways (local & typed)?
                '
                Err.Raise(168, "", RpTransfer.rpLang("CblvXsdSchema", 1, 5, 1, False, "", False))

            End If

            'Determination of level for processing in definition of segment
            '
            objChFctCh.xsdTypeEqivElm = GetPredefinedEquivElm(objXsdElmRefNd, "")
            ' If the type has a predefined equivalent, its facets come from the element's own
            ' children. Otherwise the named type must be found and parsed.
            If Not objChFctCh.xsdTypeEqivElm Is Nothing Then
                ''constrained elm type

                If Not ParseXsdChildren(objXsdElementNd, objChFctCh, objChSpecif) Then
                    Exit Function
                End If

            Else

                If Not ParseXsdAnnotChild(objXsdElmRefNd, objChFctCh, objChSpecif) Then
                    Exit Function
                End If

                ' Takes the prefix of the type name, so "tns:Addr" gives "tns". That prefix is
                ' looked up among the "prefix:namespace" entries in scope to find the namespace to
                ' search. Without a prefix, strTargNs stays "".
                strStrtTag = rpU.SubstrBefore(objXsdElmRefNd.getAttribute("type"), ":")

                If strStrtTag <> "" Then
                    strArrAux = rpU.GetNsList(objXsdElementNd, Nothing)
                    For lngCnt = 0 To UBound(strArrAux)

                        If rpU.SubstrBefore(strArrAux(lngCnt), ":") = strStrtTag Then
                            strTargNs = rpU.SubstrAfter(strArrAux(lngCnt), ":")
                            Exit For
                        End If

                    Next

                End If

                'Search simple/complex 
                '  
                objTypeDefElm = GetRootDefByXdsCaller("simpleType", "type",
                                                       objXsdElmRefNd, "", strTargNs)

                ' A simpleType is tried first and then a complexType. If neither exists, 169 is
                ' raised with the type name.
                If objTypeDefElm Is Nothing Then

                    objTypeDefElm = GetRootDefByXdsCaller("complexType", "type",
                                                            objXsdElmRefNd, "", strTargNs)

                    If objTypeDefElm Is Nothing Then
                        'Type of item is not simple type or complexType
                        '
                        Err.Raise(169, "", RpTransfer.rpLang("CblvXsdSchema", 1, 6, 1, False, "", False) + objXsdElmRefNd.getAttribute("type") + RpTransfer.rpLang("CblvXsdSchema", 1, 6, 2, False, "", False))
                    End If

                    ' The root type is resolved before the complex type's content is parsed into
                    ' objChFctCh.
                    SolveUsingRootTypeNd(objTypeDefElm, objXsdElmRefNd, objChSpecif)

                    If Not ParseComplexTypeNd(objTypeDefElm, objChFctCh, objChSpecif) Then
                        Exit Function
                    End If

                Else

                    If Not ParseSimpleTypeNd(objTypeDefElm, objChFctCh, objChSpecif) Then
                        Exit Function
                    End If

                End If

            End If
            '
        Else
            'No - any, sequence or local type def
            '
            If objXsdElmRefNd.baseName = "any" Then

                ' A wildcard is always treated as an area; its children are never expanded, by the
                ' test at the block that calls AddDefNodesByArrays.
                objChSpecif.type = "area"

            Else

                If objAuxElm Is Nothing Then
                    'Element is not *fully* defined (type or all def)
                    '
                    Err.Raise(170, "", RpTransfer.rpLang("CblvXsdSchema", 1, 7, 1, False, "", False) + objChSpecif.Name + RpTransfer.rpLang("CblvXsdSchema", 1, 7, 2, False, "", False))

                Else

                    ' A local type definition is parsed from the declaration's children.
                    If Not ParseXsdChildren(objXsdElmRefNd, objChFctCh, objChSpecif) Then
                        Exit Function
                    End If

                End If

            End If

        End If

        ' Namespace data is set before classification because the spec is handed to the node
        ' builder next.
        SetNodeNsSpecif(objXsdElmRefNd, objChSpecif)

        On Error GoTo GoError

        ' Classification: a predefined type with no attributes or elements gives "element". No
        ' predefined type but attributes, elements or wildcards gives "area". A predefined type
        ' plus attributes but no elements is simple content with attributes, handled per mode
        ' below. An area named "___" is created at once. Anything else raises 171 or 189.
        If Not objChFctCh.xsdTypeEqivElm Is Nothing And Not objChFctCh.attributesSet And Not objChFctCh.elementsSet Then
            objChSpecif.type = "element"

        ElseIf objChFctCh.xsdTypeEqivElm Is Nothing And (objChFctCh.elementsSet Or objChFctCh.attributesSet Or objChFctCh.hasChildAny Or objChFctCh.hasChdAnyAtt) Then

            objChSpecif.type = "area"

        ElseIf Not objChFctCh.xsdTypeEqivElm Is Nothing And objChFctCh.attributesSet And Not objChFctCh.elementsSet Then

            'Attribute as element
            '
            If mblnForProtocol Then

                ' In protocol mode one element node is created. The spec is then switched to an
                ' area with the type equivalent cleared, so the later array step adds the
                ' attributes beneath that node.
                objChSpecif.type = "element"

                AddDefNodeByElement = AddDefNodeBySpecification(objChSpecif, objContextSegmElm, objChFctCh)

                objChSpecif.type = "area"

                objChFctCh.xsdTypeEqivElm = Nothing
                objChSpecif.Node = ""

            Else

                ' In segment mode an area is created under the context, and a child element named
                ' "content" with Node "parent" holds the text value. The name is then restored so
                ' later messages and the path still use the element's name.
                strAreaAlias = objChSpecif.Name

                objChSpecif.type = "area"

                AddDefNodeByElement = AddDefNodeBySpecification(objChSpecif, objContextSegmElm, objChFctCh)

                objChSpecif.type = "element"

                objChSpecif.Name = "content"

                objChSpecif.Node = "parent"

                AddDefNodeBySpecification(objChSpecif, AddDefNodeByElement, objChFctCh)

                objChSpecif.type = "area"

                objChFctCh.xsdTypeEqivElm = Nothing
                objChSpecif.Name = strAreaAlias
                objChSpecif.Node = ""

            End If

        ElseIf objChSpecif.type = "area" And objChSpecif.Name = "___" Then
            'missed name of area

            objChSpecif.Node = ""

            ' Creating the node here leaves the creation step below idle, because the result is no
            ' longer Nothing.
            AddDefNodeByElement = AddDefNodeBySpecification(objChSpecif, objContextSegmElm, objChFctCh)

        Else
            If objChFctCh.xsdTypeEqivElm Is Nothing Then
                'Attr/elements not defined
                '
                Err.Raise(171, "", RpTransfer.rpLang("CblvXsdSchema", 1, 8, 1, False, "", False))
            Else
                'What is this in def of element?
                '
                Err.Raise(189, "", RpTransfer.rpLang("CblvXsdSchema", 1, 9, 1, False, "", False))

            End If

        End If

        ' Occurrence is read from the referencing node, where minOccurs, maxOccurs and choice
        ' membership are written.
        ClassifyRepeatability(objXsdElementNd, objChSpecif)

        ' Under recursion restriction the context node is returned, so the caller sees success,
        ' and no children are expanded.
        If objChSpecif.recursRestrt Then
            AddDefNodeByElement = objContextSegmElm
            On Error GoTo 0
            Exit Function
        End If

        If AddDefNodeByElement Is Nothing Then
            ' Only the plain cases reach here without a node; the simple-content-with-attributes
            ' and "___" branches already created theirs.
            AddDefNodeByElement = AddDefNodeBySpecification(objChSpecif, objContextSegmElm, objChFctCh)
        End If

        objAuxElm = AddDefNodeByElement

        ' When type parsing supplied a type reference element, occurrence attributes go on it
        ' instead of on the new node.
        If Not objChFctCh.typeRefElm Is Nothing Then
            objAuxElm = objChFctCh.typeRefElm
        End If

        ' Repeated when maxOccurs is unbounded or above 1. For example, min 1 and max 5 give
        ' "type:user;init-count:1;min-count:1;max-count:5;", while unbounded with min 0 gives just
        ' "type:user;".
        If (objChSpecif.maxOccursSet And (objChSpecif.maxOccursUnb Or objChSpecif.maxOccursLng > 1)) Then

            If mblnForProtocol Then
                objAuxElm.setAttribute("multiple", "true")
            Else

                If objChSpecif.minOccursSet And objChSpecif.minOccurs > 0 Then

                    strTmp = "init-count:" & objChSpecif.minOccurs & ";" &
                              "min-count:" & objChSpecif.minOccurs & ";"

                End If

                If objChSpecif.maxOccursLng > 1 And Not objChSpecif.maxOccursUnb Then
                    strTmp = strTmp & "max-count:" & objChSpecif.maxOccursLng & ";"

                End If

                objAuxElm.setAttribute("repetition", "type:user;" + strTmp)
            End If

        End If

        If mblnForProtocol Then

            ' Required unless minOccurs is explicitly 0, so an absent minOccurs counts as
            ' required. A member of a choice group gets required="choice" with its group number
            ' instead of init.
            If Not (objChSpecif.minOccursSet And objChSpecif.minOccurs = 0) Then
                'Literal required/init="true"
                '
                If objChSpecif.choiceGrLng > 0 Then
                    objAuxElm.setAttribute("required", "choice")
                    objAuxElm.setAttribute("choice", CStr(objChSpecif.choiceGrLng))
                Else
                    objAuxElm.setAttribute("required", "true")
                    objAuxElm.setAttribute("init", "true")
                End If

            ElseIf objChSpecif.choiceGrLng > 0 Then

                objAuxElm.setAttribute("choice", CStr(objChSpecif.choiceGrLng))

            End If

            ' For example, min 2 and max 4 give multiple="true", multiple-min="2" and
            ' multiple-max="4". multiple-min is left out when minOccurs is 0 or absent.
            If objChSpecif.maxOccursSet And (objChSpecif.maxOccursLng > 1 Or objChSpecif.maxOccursUnb) Then
                objAuxElm.setAttribute("multiple", "true")

                If (objChSpecif.minOccursSet And objChSpecif.minOccurs > 0) Then
                    objAuxElm.setAttribute("multiple-min", CStr(objChSpecif.minOccurs))
                End If

                If objChSpecif.maxOccursSet And objChSpecif.maxOccursLng > 0 Then
                    objAuxElm.setAttribute("multiple-max", CStr(objChSpecif.maxOccursLng))
                End If

            End If

        End If

        ' The "any" test uses the original node, because the ref target's name can differ.
        If objChSpecif.type = "area" And
                         objXsdElementNd.baseName <> "any" And
                         Not objChFctCh.skipContent Then

            ' A child failure removes this node too. Since each level does the same, the whole
            ' chain up to the top caller is removed, and mobjError keeps the innermost error.
            If Not AddDefNodesByArrays(objChFctCh, AddDefNodeByElement, objChSpecif.mappToRef) Then
                GoTo GoRemove
            End If

        End If

        If objChSpecif.extdType <> "" And
           Not objChSpecif.extdType Is Nothing Then

            ' Members of the extended base type are added after the element's own children.
            If Not AddDefNodesByExtensionBase(objXsdElementNd, objChFctCh, objChSpecif, AddDefNodeByElement) Then

                GoTo GoRemove

            End If

        End If

        On Error GoTo 0

        Exit Function

' The handler records the element name and error, then Resume clears the error state before
' cleanup runs.
GoError:

        With mobjError
            .ClassName = "CblvXsdSchema"
            .Description = RpTransfer.rpLang("CblvXsdSchema", 1, 10, 1, False, "", False) + objChSpecif.Name + vbCrLf + Err.Description + ". "
            .Number = Err.Number
            .ProcedureName = "AddDefNodeByElement"
            .Reference = objChSpecif.mappToRef
        End With

        Resume GoRemove

GoRemove:
        'Insert node cannot be added and insertion must
        '... skip entire branch
        '
        If AddDefNodeByElement IsNot Nothing Then
            If AddDefNodeByElement.parentNode IsNot Nothing Then
                AddDefNodeByElement.parentNode.removeChild(AddDefNodeByElement)
            End If
        End If
        AddDefNodeByElement = Nothing

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Adds nodes for parsed attributes first and then child elements, in array order, skipping
    ''' Nothing entries. Returns True only when every child succeeds. A failed child returns False
    ''' without touching mobjError, so the child's own error stands.
    ''' </summary>
    Private Function AddDefNodesByArrays(ByRef pckFasetsACh As fasetsAndChildren,
                                         ByRef objContextSegmElm As MSXML2.IXMLDOMElement,
                                         Optional ByRef strParentPath As String = "") As Boolean

        Dim objAddDefElm As MSXML2.IXMLDOMElement
        Dim objChildXsdNd As MSXML2.IXMLDOMElement
        Dim strErrDesc As String
        Dim intAuxIx As Short
        Dim intEndAt As Short


        ' The set flags guard UBound, which cannot be applied to an array that was never filled.
        If pckFasetsACh.attributesSet Then

            intEndAt = UBound(pckFasetsACh.attributes)

            intAuxIx = 0
            Do While intAuxIx <= intEndAt

                'NOTE: attribute contains name and attrType "attribute" if pri 2/857 
                '      else attrType with name "" and "simpleType"
                '
                objChildXsdNd = pckFasetsACh.attributes(intAuxIx)

                If objChildXsdNd Is Nothing Then
                    intAuxIx = intAuxIx + 1
                    Continue Do
                End If

                ' Only xsd:attribute entries are accepted here; any other kind sets error 192 with
                ' the node name.
                If objChildXsdNd.baseName = "attribute" Then
                    objAddDefElm = AddDefNodeByAttribute(objChildXsdNd, objContextSegmElm, strParentPath)

                    If objAddDefElm Is Nothing Then GoTo GoExit
                Else
                    strErrDesc = RpTransfer.rpLang("CblvXsdSchema", 1, 11, 1, False, "", False) + objChildXsdNd.nodeName + ")."
                    GoTo GoError
                End If

                intAuxIx = intAuxIx + 1
            Loop

        End If

        If pckFasetsACh.elementsSet Then

            intEndAt = UBound(pckFasetsACh.elements)

            intAuxIx = 0
            Do While intAuxIx <= intEndAt

                objChildXsdNd = pckFasetsACh.elements(intAuxIx)

                If objChildXsdNd Is Nothing Then
                    intAuxIx = intAuxIx + 1
                    Continue Do
                End If

                ' Both a named element and a wildcard go through AddDefNodeByElement, which treats
                ' the wildcard as an area.
                If objChildXsdNd.baseName = "element" Then

                    objAddDefElm = AddDefNodeByElement(objChildXsdNd, objContextSegmElm, strParentPath)

                    If objAddDefElm Is Nothing Then GoTo GoExit

                ElseIf objChildXsdNd.baseName = "any" Then

                    objAddDefElm = AddDefNodeByElement(objChildXsdNd, objContextSegmElm, strParentPath)

                    If objAddDefElm Is Nothing Then GoTo GoExit

                ElseIf (objChildXsdNd.baseName = "complexType" Or objChildXsdNd.baseName = "complexContent") Then
                    'complexType under all due to mix=true

                    objAddDefElm = AddDefNodeByComplexMix(objChildXsdNd, objContextSegmElm)

                    If objAddDefElm Is Nothing Then GoTo GoExit

                Else

                    strErrDesc = RpTransfer.rpLang("CblvXsdSchema", 2, 1, 1, False, "", False) + objChildXsdNd.nodeName + ")."
                    GoTo GoError
                End If

                intAuxIx = intAuxIx + 1
            Loop

        End If


        ' Reached only when no child failed.
        Return True


' Falls through to GoExit, so the function returns the default False.
GoError:
        With mobjError
            .ClassName = "CblvXsdSchema"
            .Description = strErrDesc
            .Number = 192
            .ProcedureName = "AddDefNodesByArrays"
        End With

GoExit:

    End Function

    ''' <summary>
    ''' Adds the members of the complexType named by extdType beneath a node. In segment mode that
    ''' node is the target itself. In protocol mode it is a shared element under mobjProtElemsElm,
    ''' which the target names in type-of. A base type that cannot be found is skipped and still
    ''' counts as success.
    ''' </summary>
    Private Function AddDefNodesByExtensionBase(ByRef objXsdElement As MSXML2.IXMLDOMElement,
                                                ByRef pckOrigFctCh As fasetsAndChildren,
                                                ByRef pckOrigSpecif As segmentProps,
                                                ByRef objTargetDefElm As MSXML2.IXMLDOMElement) As Boolean

        Dim objTypeRootDefNd As MSXML2.IXMLDOMElement

        Dim objDescRootNd As MSXML2.IXMLDOMElement
        Dim objXsdElmChFctCh As fasetsAndChildren
        Dim objXsdElmSpecif As segmentProps

        Dim blnNewElm As Boolean

        objXsdElmChFctCh = New fasetsAndChildren
        objXsdElmSpecif = New segmentProps

        objDescRootNd = Nothing

        blnNewElm = False

        AddDefNodesByExtensionBase = False

        objTypeRootDefNd = GetRootDefByXdsCaller("complexType", "name",
                                                 objXsdElement, pckOrigSpecif.extdType, "")
        If objTypeRootDefNd Is Nothing Then

            'Extension complexType not found
            '
            AddDefNodesByExtensionBase = True

        Else

            If mblnForProtocol Then

                ' A new shared element is made only when the type declaration has no frp-id.
                ' Otherwise objDescRootNd stays Nothing and only type-of is set below.
                If objTypeRootDefNd.getAttributeNode("frp-id") Is Nothing Then
                    objDescRootNd = InsApdElm(mobjProtElemsElm, "element")
                    blnNewElm = True
                End If

            Else
                objDescRootNd = objTargetDefElm
            End If

            ' Fills rootType, which names the shared element and the target's type-of.
            SolveUsingRootTypeNd(objTypeRootDefNd, objDescRootNd, objXsdElmSpecif)

            If Not objDescRootNd Is Nothing Then

                If mblnForProtocol Then

                    objDescRootNd.setAttribute("name", objXsdElmSpecif.rootType)
                    objDescRootNd.setAttribute("by-type", "true")

                    If blnNewElm Then
                        ' Namespace properties are copied from the extending element only onto a
                        ' newly made element.
                        SetNsProps(pckOrigSpecif, objDescRootNd)
                    End If

                    objTargetDefElm.setAttribute("type-of", objXsdElmSpecif.rootType)

                End If

                ' Parse failure and child failure both leave the result False; the base members
                ' reuse the extending element's mapping path.
                If Not ParseComplexTypeNd(objTypeRootDefNd, objXsdElmChFctCh, objXsdElmSpecif) Then
                    Exit Function

                Else

                    If Not AddDefNodesByArrays(objXsdElmChFctCh, objDescRootNd, pckOrigSpecif.mappToRef) Then

                        Exit Function

                    End If

                End If
            Else
                ' An existing type-of is kept rather than overwritten.
                If mblnForProtocol And Not objTargetDefElm Is Nothing Then
                    If objTargetDefElm.getAttributeNode("type-of") Is Nothing Then
                        objTargetDefElm.setAttribute("type-of", objXsdElmSpecif.rootType)
                    End If
                End If
            End If

            AddDefNodesByExtensionBase = True

        End If
        '

GoExit:


    End Function


    ''' <summary>
    ''' Builds one element node with Node "attribute" from an attribute declaration, or returns
    ''' Nothing. Unlike elements, a Nothing input returns quietly without recording an error.
    ''' </summary>
    Private Function AddDefNodeByAttribute(ByRef objXsdAttributeNd As MSXML2.IXMLDOMElement,
                                           ByRef objContextSegmElm As MSXML2.IXMLDOMElement,
                                           Optional ByRef strParentPath As String = "") As MSXML2.IXMLDOMElement


        Dim objXsdAtttRefNd As MSXML2.IXMLDOMElement

        'xsd:element-related
        Dim objSimpleTypeElm As MSXML2.IXMLDOMElement
        Dim objChFctCh As fasetsAndChildren
        Dim objChSpecif As segmentProps

        objChFctCh = New fasetsAndChildren
        objChSpecif = New segmentProps

        AddDefNodeByAttribute = Nothing

        On Error GoTo GoError

        If objXsdAttributeNd Is Nothing Then

            Exit Function

        End If

        If Not IsDBNull(objXsdAttributeNd.getAttribute("ref")) Then

            objXsdAtttRefNd = GetRootDefByXdsCaller("attribute", "ref", objXsdAttributeNd, "", "")
            If objXsdAtttRefNd Is Nothing Then
                'Invalid attribute or problem with _structure_ file update by user
                '
                Err.Raise(193, "",
                          RpTransfer.rpLang("CblvXsdSchema", 2, 2, 1, False, "", False) +
                            objXsdAttributeNd.getAttribute("ref") +
                            RpTransfer.rpLang("CblvXsdSchema", 2, 2, 2, False, "", False)
                          )
            End If

        Else

            objXsdAtttRefNd = objXsdAttributeNd

        End If

        ReadIdentification(objXsdAtttRefNd, objChSpecif)

        If objChSpecif.Name = "" Then
            'Name not determinted for attribute
            '
            Err.Raise(167, "", RpTransfer.rpLang("CblvXsdSchema", 2, 3, 1, False, "", False))

        End If

        ' The two paths differ, so parent "/order" and attribute "id" give mappToRef "/order/id"
        ' but mstrLastRef "/order/@id".
        objChSpecif.mappToRef = strParentPath + "/" + objChSpecif.Name
        mstrLastRef = strParentPath + "/@" + objChSpecif.Name


        'Attributes are mapped as elements
        objChSpecif.type = "element"
        objChSpecif.Node = "attribute"

        objSimpleTypeElm = SelectXsdChild(objXsdAtttRefNd, "simpleType", "")

        ' Annotation is parsed before the local-type conflict check, so a conflicting attribute is
        ' rejected only after that parse.
        If Not IsDBNull(objXsdAtttRefNd.getAttribute("type")) Then
            'Type referred by type attribute

            If Not ParseXsdAnnotChild(objXsdAtttRefNd, objChFctCh, objChSpecif) Then
                Exit Function
            End If

            If Not objSimpleTypeElm Is Nothing Then
                'Was type defined by two different ways (local & typed)?
                '
                Err.Raise(168, "", RpTransfer.rpLang("CblvXsdSchema", 2, 4, 1, False, "", False))

            End If

            'Determination of level for processing in definition of atttach
            '
            objChFctCh.xsdTypeEqivElm = GetPredefinedEquivElm(objXsdAtttRefNd, "")
            ' A predefined equivalent takes its facets from the attribute's own children.
            ' Otherwise the named simpleType is resolved, because attributes cannot have complex
            ' types.
            If Not objChFctCh.xsdTypeEqivElm Is Nothing Then
                'constrained att type
                '
                If Not ParseXsdChildren(objXsdAttributeNd, objChFctCh, objChSpecif) Then
                    Exit Function
                End If

            Else
                'simpleType ! - symple att type def
                '
                objSimpleTypeElm = GetRootDefByXdsCaller("simpleType", "type",
                                                        objXsdAtttRefNd, "", "")

                ' Only simpleType is searched, and a miss raises 182 with the type name.
                If objSimpleTypeElm Is Nothing Then
                    'Type of attribute is not simple type or complexType
                    '
                    Err.Raise(182, "",
                       RpTransfer.rpLang("CblvXsdSchema", 2, 5, 1, False, "", False) +
                       objXsdAtttRefNd.getAttribute("type") +
                       RpTransfer.rpLang("CblvXsdSchema", 2, 5, 2, False, "", False)
                       )
                End If

                If Not ParseSimpleTypeNd(objSimpleTypeElm, objChFctCh, objChSpecif) Then
                    Exit Function
                End If
            End If
        Else
            'Element does have local typed def or *is subst group head*
            '
            If objSimpleTypeElm Is Nothing Then
                'Element is not *fully* defined (type or local def)
                '
                Err.Raise(170, "", RpTransfer.rpLang("CblvXsdSchema", 2, 6, 1, False, "", False) + objChSpecif.Name + RpTransfer.rpLang("CblvXsdSchema", 2, 6, 2, False, "", False))

            Else

                ' A local simpleType is parsed from the declaration's children.
                If Not ParseXsdChildren(objXsdAtttRefNd, objChFctCh, objChSpecif) Then
                    Exit Function
                End If

            End If
        End If

        SetNodeNsSpecif(objXsdAtttRefNd, objChSpecif)

        On Error GoTo GoError

        ' Accepted only as a simple value with a predefined equivalent; any nested attributes or
        ' elements raise 189.
        If Not objChFctCh.xsdTypeEqivElm Is Nothing And Not objChFctCh.attributesSet And Not objChFctCh.elementsSet Then
            'element is just attribute with pattern values definitions
            '
            objChSpecif.type = "element"
        Else
            Err.Raise(189, "", RpTransfer.rpLang("CblvXsdSchema", 2, 7, 1, False, "", False))
        End If

        AddDefNodeByAttribute = AddDefNodeBySpecification(objChSpecif, objContextSegmElm, objChFctCh)
        ' In protocol mode use="required", read from schemaInfo, becomes required and init,
        ' matching how required elements are marked.
        If mblnForProtocol Then
            If rpU.GetWordValue(objChSpecif.schemaInfo, "use", False) = "required" Then
                AddDefNodeByAttribute.setAttribute("required", "true")
                AddDefNodeByAttribute.setAttribute("init", "true")
            End If
        End If

        On Error GoTo 0

        Exit Function

' Records the attribute name and error; the function result stays Nothing.
GoError:

        With mobjError
            .ClassName = "CblvXsdSchema"
            .Description =
              RpTransfer.rpLang("CblvXsdSchema", 2, 8, 1, False, "", False) + objChSpecif.Name + vbCrLf + Err.Description
            .Number = Err.Number
            .ProcedureName = "AddDefNodeByAttribute"
            .Reference = objChSpecif.mappToRef
        End With

    End Function

    ''' <summary>
    ''' Builds one element node named "_text_node_mix", marked mixed, for the text of mixed content.
    ''' The complexType itself serves as the type equivalent, and occurrence is read from that node.
    ''' </summary>
    Private Function AddDefNodeByComplexMix(ByRef objXsdComplexNd As MSXML2.IXMLDOMElement,
                                            ByRef objContextSegmElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement


        'xsd:element-related
        Dim objChldFctCh As New fasetsAndChildren
        Dim objChldSpecif As New segmentProps

        AddDefNodeByComplexMix = Nothing

        On Error GoTo GoError

        If objXsdComplexNd Is Nothing Then

            Err.Raise(197, "", RpTransfer.rpLang("CblvXsdSchema", 2, 9, 1, False, "", False))

        End If

        ' Each call increments mintCpxCnt, including calls that fail afterwards.
        mintCpxCnt = mintCpxCnt + 1

        ReadIdentification(objXsdComplexNd, objChldSpecif)
        objChldSpecif.Name = "_text_node_mix"
        objChldSpecif.type = "element"
        objChldSpecif.mixed = True

        objChldFctCh.xsdTypeEqivElm = objXsdComplexNd

        ClassifyRepeatability(objXsdComplexNd, objChldSpecif)

        AddDefNodeByComplexMix = AddDefNodeBySpecification(objChldSpecif, objContextSegmElm, objChldFctCh)

        On Error GoTo 0

        Exit Function

GoError:
        With mobjError
            .ClassName = "CblvXsdSchema"
            .Description = RpTransfer.rpLang("CblvXsdSchema", 2, 10, 1, False, "", False) + Err.Description
            .Number = Err.Number
            .ProcedureName = "AddDefNodeByComplexMix"
        End With

    End Function

    ''' <summary>
    ''' The one place where mblnForProtocol chooses between protocol nodes and segment nodes; each
    ''' caller passes the same spec and facet data to either builder.
    ''' </summary>
    Private Function AddDefNodeBySpecification(ByRef pckSpecif As segmentProps,
                                               ByRef objContextSgmElm As MSXML2.IXMLDOMElement,
                                               ByRef pckFctCh As fasetsAndChildren) As MSXML2.IXMLDOMElement

        If mblnForProtocol Then
            Return AddProtNodeBySpecification(pckSpecif, objContextSgmElm, pckFctCh)
        Else
            Return AddSegmentBySpecification(pckSpecif, objContextSgmElm, pckFctCh)
        End If

    End Function

End Class
