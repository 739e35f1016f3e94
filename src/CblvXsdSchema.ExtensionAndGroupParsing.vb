' Parses single XSD schema nodes into two ByRef packages, fasetsAndChildren and segmentProps,
' which each Parse…Nd method fills for its caller. Extension, group and attributeGroup nodes first
' resolve their referenced definition through GetRootDefByXdsCaller. They then pass either that
' definition or the node itself to ParseXsdChildren, as the all, choice and sequence nodes also
' do. Choice nodes draw numbers from the class counter mlngGrCounter, list and union map to the
' string equivalent in mobjXsEquiv, and any and anyAttribute only set flags. Option Compare Text
' makes the string comparisons here ignore case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvXsdSchema


#Region " Parsing RestrictNodeArray method"
    ''' <summary>
    ''' Treats objItems as a head, indices 0 to lngOrigCount-1, and a tail, lngOrigCount to the
    ''' upper bound. A head entry survives only if some tail entry carries the same name or ref.
    ''' Otherwise it is set to Nothing, and the whole tail is cleared at the end. For example, head
    ''' {a, b} and tail {b} leave {Nothing, b, Nothing}. An item with neither a name nor a ref
    ''' raises error 228 or 229. Always returns True.
    ''' </summary>
    Private Function RestrictNodeArray(ByRef objItems() As IXMLDOMElement,
                                       ByRef lngOrigCount As Integer) As Boolean
        Dim objItem As IXMLDOMElement
        Dim objCurrItem As IXMLDOMElement
        Dim lngItemCount As Integer
        Dim lngCurrItemCount As Integer
        Dim strItemName As String = ""
        Dim bolFound As Boolean

        ' lngOrigCount is ByRef, so the caller sees the lowered value. For example, UBound 2 with
        ' lngOrigCount 5 becomes 3.
        If UBound(objItems) < lngOrigCount Then lngOrigCount = UBound(objItems) + 1

        For i As Integer = 0 To lngOrigCount - 1
            lngItemCount = i

            objItem = objItems(lngItemCount)

            ' Head entries that are already Nothing are skipped and stay Nothing.
            If objItem IsNot Nothing Then
                ' The name attribute wins over ref, so an item carrying both is matched by its
                ' name only.
                If Not IsDBNull(objItem.getAttribute("name")) Then
                    strItemName = CStr(objItem.getAttribute("name"))
                ElseIf Not IsDBNull(objItem.getAttribute("ref")) Then
                    strItemName = CStr(objItem.getAttribute("ref"))
                Else
                    Err.Raise(228, "", RpTransfer.rpLang("CblvXsdSchema", 3, 11, 1, False, "", False))
                End If

                ' If the clamp above leaves the tail empty, this loop never runs and bolFound
                ' stays False, so every non-empty head entry is cleared.
                For j As Integer = lngOrigCount To UBound(objItems)
                    lngCurrItemCount = j

                    objCurrItem = objItems(lngCurrItemCount)

                    bolFound = False

                    If objCurrItem IsNot Nothing Then
                        ' The tail side also checks name first, so a tail item whose name differs
                        ' is never compared by its ref, even when that ref would match.
                        If Not IsDBNull(objCurrItem.getAttribute("name")) Then
                            ' getAttribute returns Object, so with Option Strict Off the
                            ' comparison is late bound and, under Option Compare Text, ignores
                            ' case: "Item" matches "item".
                            If strItemName = objCurrItem.getAttribute("name") Then
                                bolFound = True
                                Exit For
                            End If
                        ElseIf Not IsDBNull(objCurrItem.getAttribute("ref")) Then
                            If strItemName = objCurrItem.getAttribute("ref") Then
                                bolFound = True
                                Exit For
                            End If
                        Else
                            Err.Raise(229, "", RpTransfer.rpLang("CblvXsdSchema", 4, 1, 1, False, "", False))
                        End If
                    End If

                Next

                If Not bolFound Then
                    objItems(lngItemCount) = Nothing
                End If
            End If

        Next


        'Com3M.06
        For k As Integer = lngOrigCount To UBound(objItems)

            ' Clearing must come after the matching loop, because head items are compared against
            ' these tail entries; clearing first would drop every head item.
            objItems(k) = Nothing

        Next
        'end

        Return True

    End Function
#End Region

    ''' <summary>
    ''' Resolves the base of an xs:extension, then parses the extension's own children into the same
    ''' packages. A base that GetPredefinedEquivElm maps is stored in xsdTypeEqivElm, and no
    ''' definition is looked up. Otherwise the named definition is fetched: a complexType base is
    ''' only recorded by name in extdType. A simpleType base is parsed in place, so its facets land
    ''' in pckFasetsACh. A False from ParseSimpleTypeNd returns False without parsing the children.
    ''' </summary>
    Private Function ParseExtensionNd(ByRef objXsdExtension As IXMLDOMElement,
                                    ByRef pckFasetsACh As fasetsAndChildren,
                                    ByRef pckSpecf As segmentProps) As Boolean


        Dim objRootDef As IXMLDOMElement
        Dim bolIsComplexType As Boolean

        If objXsdExtension Is Nothing Then
            Err.Raise(230, "", RpTransfer.rpLang("CblvXsdSchema", 4, 2, 1, False, "", False))
        End If

        ' The parent decides which kind of definition is looked up: under complexContent the base
        ' is sought as a complexType, otherwise (simpleContent) as a simpleType.
        bolIsComplexType = objXsdExtension.parentNode.baseName = "complexContent"

        If IsDBNull(objXsdExtension.getAttribute("base")) Then
            Err.Raise(231, "", RpTransfer.rpLang("CblvXsdSchema", 4, 3, 1, False, "", False))
        End If

        pckFasetsACh.xsdTypeEqivElm = GetPredefinedEquivElm(objXsdExtension, "base")

        If pckFasetsACh.xsdTypeEqivElm Is Nothing Then

            objRootDef = GetRootDefByXdsCaller(IIf(bolIsComplexType, "complexType", "simpleType"),
                                                        "base",
                                                        objXsdExtension,
                                                        "",
                                                        "")

            If objRootDef Is Nothing Then
                ' The base name is appended to the message so the unresolved reference is named.
                Err.Raise(232, "", RpTransfer.rpLang("CblvXsdSchema", 4, 4, 1, False, "", False) + objXsdExtension.getAttribute("base"))
            End If

            If objRootDef.baseName = "complexType" Then
                pckSpecf.extdType = CStr(objXsdExtension.getAttribute("base"))
            Else
                If Not _
                ParseSimpleTypeNd(objRootDef, pckFasetsACh, pckSpecf) Then
                    Exit Function
                End If
            End If

        End If

        ' Runs for every resolved base, so attributes and particles declared inside the extension
        ' itself are added to the packages.
        ParseExtensionNd = ParseXsdChildren(objXsdExtension,
                                                    pckFasetsACh,
                                                    pckSpecf)

    End Function


    ''' <summary>
    ''' The ref attribute is required. The named group definition is resolved, and the definition's
    ''' children, not those of the referencing element, are parsed into the caller's packages, as if
    ''' the group content were written inline.
    ''' </summary>
    Private Function ParseGroupNd(ByRef objXsdGroup As IXMLDOMElement,
                                    ByRef pckFasetsACh As fasetsAndChildren,
                                    ByRef pckSpecf As segmentProps) As Boolean


        Dim objRootDef As IXMLDOMElement

        If objXsdGroup Is Nothing Then
            Err.Raise(207, "", RpTransfer.rpLang("CblvXsdSchema", 4, 5, 1, False, "", False))
        End If

        If IsDBNull(objXsdGroup.getAttribute("ref")) Then
            Err.Raise(208, "", RpTransfer.rpLang("CblvXsdSchema", 4, 6, 1, False, "", False))
        End If

        objRootDef = GetRootDefByXdsCaller("group",
                                        "ref",
                                        objXsdGroup,
                                        "",
                                        "")

        If objRootDef Is Nothing Then
            Err.Raise(209, "", RpTransfer.rpLang("CblvXsdSchema", 4, 7, 1, False, "", False))
        End If

        ParseGroupNd = ParseXsdChildren(objRootDef,
                                        pckFasetsACh,
                                        pckSpecf)

    End Function


    ''' <summary>
    ''' Follows the same pattern as ParseGroupNd for attributeGroup references: the referenced
    ''' definition's children supply the attributes.
    ''' </summary>
    Private Function ParseAttribGroupNd(ByRef objXsdAttribGroup As IXMLDOMElement,
                                        ByRef pckFasetsACh As fasetsAndChildren,
                                        ByRef pckSpecf As segmentProps) As Boolean


        Dim objRootDef As IXMLDOMElement

        If objXsdAttribGroup Is Nothing Then
            Err.Raise(210, "", RpTransfer.rpLang("CblvXsdSchema", 4, 8, 1, False, "", False))
        End If

        If IsDBNull(objXsdAttribGroup.getAttribute("ref")) Then
            Err.Raise(207, "", RpTransfer.rpLang("CblvXsdSchema", 4, 9, 1, False, "", False))
        End If

        objRootDef = GetRootDefByXdsCaller("attributeGroup",
                                            "ref",
                                            objXsdAttribGroup,
                                            "",
                                            "")

        If objRootDef Is Nothing Then
            Err.Raise(211, "", RpTransfer.rpLang("CblvXsdSchema", 4, 10, 1, False, "", False))
        End If

        ParseAttribGroupNd = ParseXsdChildren(objRootDef,
                                                pckFasetsACh,
                                                pckSpecf)

    End Function


    ''' <summary>
    ''' xs:all only wraps its particles, so its children are parsed straight into the current
    ''' packages.
    ''' </summary>
    Private Function ParseAllNd(ByRef objXsdAll As IXMLDOMElement,
                                ByRef pckFasetsACh As fasetsAndChildren,
                                ByRef pckSpecf As segmentProps) As Boolean

        If objXsdAll Is Nothing Then
            Err.Raise(212, "", RpTransfer.rpLang("CblvXsdSchema", 4, 11, 1, False, "", False))
        End If

        ParseAllNd = ParseXsdChildren(objXsdAll,
                                        pckFasetsACh,
                                        pckSpecf)

    End Function


    ''' <summary>
    ''' Numbers each choice from the class-wide counter mlngGrCounter before its children are
    ''' parsed. For example, a choice met when the counter is 3 gets gr="4", and the next choice
    ''' parsed gets gr="5".
    ''' </summary>
    Private Function ParseChoiceNd(ByRef objXsdChoice As IXMLDOMElement,
                                ByRef pckFasetsACh As fasetsAndChildren,
                                ByRef pckSpecf As segmentProps) As Boolean


        If objXsdChoice Is Nothing Then
            Err.Raise(213, "", RpTransfer.rpLang("CblvXsdSchema", 5, 1, 1, False, "", False))
        End If

        'assign a group No for all the child elements
        mlngGrCounter += 1

        ' The number is written into the schema DOM itself, so it stays on the node, and parsing
        ' the same node again overwrites it with a new number.
        objXsdChoice.setAttribute("gr", CStr(mlngGrCounter))

        ParseChoiceNd = ParseXsdChildren(objXsdChoice,
                                                pckFasetsACh,
                                                pckSpecf)

    End Function


    ''' <summary>
    ''' A sequence adds nothing of its own; its children are parsed into the current packages.
    ''' </summary>
    Private Function ParseSequenceNd(ByRef objXsdSequence As IXMLDOMElement,
                                        ByRef pckFasetsACh As fasetsAndChildren,
                                        ByRef pckSpecf As segmentProps) As Boolean


        If objXsdSequence Is Nothing Then
            Err.Raise(214, "", RpTransfer.rpLang("CblvXsdSchema", 5, 2, 1, False, "", False))
        End If

        ParseSequenceNd = ParseXsdChildren(objXsdSequence,
                                                pckFasetsACh,
                                                pckSpecf)

    End Function


    ''' <summary>
    ''' Unlike the compositors, xs:any is not expanded. The any element itself is appended to the
    ''' elements array, and elementsSet and hasChildAny record that the content includes it.
    ''' </summary>
    Private Function ParseAnyNd(ByRef objXsdAny As IXMLDOMElement,
                                ByRef pckFasetsACh As fasetsAndChildren,
                                ByRef pckSpecf As segmentProps) As Boolean

        If objXsdAny Is Nothing Then
            Err.Raise(217, "", RpTransfer.rpLang("CblvXsdSchema", 5, 3, 1, False, "", False))
        End If

        RpTransfer.rpU.AddElementToArray(pckFasetsACh.elements, objXsdAny, False, False)

        pckFasetsACh.elementsSet = True

        pckFasetsACh.hasChildAny = True

        Return True

    End Function


    ''' <summary>
    ''' anyAttribute adds nothing to the arrays; it only sets hasChdAnyAtt.
    ''' </summary>
    Private Function ParseAnyAttribNd(ByRef objXsdAnyAttr As IXMLDOMElement,
                                ByRef pckFasetsACh As fasetsAndChildren,
                                ByRef pckSpecf As segmentProps) As Boolean

        If objXsdAnyAttr Is Nothing Then
            Err.Raise(217, "", RpTransfer.rpLang("CblvXsdSchema", 5, 4, 1, False, "", False))
        End If

        pckFasetsACh.hasChdAnyAtt = True

        Return True

    End Function


    ''' <summary>
    ''' Resolves, on the appinfo node, the prefixes bound to the configured namespaces, then matches
    ''' each direct child element by its prefix:local name. A mapp-to value goes into dadInfo and an
    ''' orig-name value into jsnInfo; other children are ignored.
    ''' </summary>
    Private Function ParseAppinfoNd(ByRef objXsdAppinfo As IXMLDOMElement,
                                    ByRef pckFasetsACh As fasetsAndChildren,
                                    ByRef pckSpecf As segmentProps) As Boolean

        Dim objDadInfoElm As IXMLDOMElement
        Dim strNodeValue As String
        Dim strNsDad As String, strNsXds As String, strNsActJson As String

        If objXsdAppinfo Is Nothing Then
            Err.Raise(233, "", RpTransfer.rpLang("CblvXsdSchema", 5, 5, 1, False, "", False))
        End If

        ParseAppinfoNd = False
        'check node namespace
        strNsActJson = GetNameSpaceName(RpTransfer.rpData.NsActJson, objXsdAppinfo, False, False)
        strNsXds = GetNameSpaceName(RpTransfer.rpData.NsXds, objXsdAppinfo, False, False)
        strNsDad = GetNameSpaceName(RpTransfer.rpData.NsDad, objXsdAppinfo, False, False)


        ' selectNodes("*") returns only direct child elements, so text and comment nodes are
        ' skipped.
        For Each objDadInfoElm In objXsdAppinfo.selectNodes("*")

            ' Matching compares the qualified name as text, and under Option Compare Text it
            ' ignores case.
            Select Case objDadInfoElm.nodeName

                Case strNsDad & ":mapp-to"
                    strNodeValue = Trim(objDadInfoElm.text)
                    ' Values that are empty after trimming are not stored, so whatever dadInfo
                    ' already holds for mapp-to is left unchanged.
                    If strNodeValue <> "" Then
                        RpTransfer.rpU.SetWordValue(pckSpecf.dadInfo, "mapp-to", strNodeValue, False)
                    End If

                Case strNsActJson & ":orig-name"
                    strNodeValue = Trim(objDadInfoElm.text)
                    If strNodeValue <> "" Then
                        RpTransfer.rpU.SetWordValue(pckSpecf.jsnInfo, "orig-name", strNodeValue, False)
                    End If

            End Select

        Next

        ParseAppinfoNd = True

    End Function


    ''' <summary>
    ''' A list maps to the string equivalent in mobjXsEquiv without examining its item type. Error
    ''' 194 is raised when the equivalence document has no string entry.
    ''' </summary>
    Private Function ParseListNd(ByRef objXsdList As IXMLDOMElement,
                                ByRef pckFasetsACh As fasetsAndChildren,
                                ByRef pckSpecf As segmentProps) As Boolean

        pckFasetsACh.xsdTypeEqivElm = mobjXsEquiv.SelectSingleNode("//xse:string")

        If pckFasetsACh.xsdTypeEqivElm Is Nothing Then
            Err.Raise(194, "", RpTransfer.rpLang("CblvXsdSchema", 6, 10, 1, False, "", False))
        End If

        ParseListNd = True

    End Function


    ''' <summary>
    ''' Uses the same mapping as ParseListNd: the union's member types are not examined, and the
    ''' value is treated as a string.
    ''' </summary>
    Private Function ParseUnionNd(ByRef objXsdUnion As IXMLDOMElement,
                                    ByRef pckFasetsACh As fasetsAndChildren,
                                    ByRef pckSpecf As segmentProps) As Boolean

        pckFasetsACh.xsdTypeEqivElm = mobjXsEquiv.SelectSingleNode("//xse:string")

        If pckFasetsACh.xsdTypeEqivElm Is Nothing Then
            Err.Raise(194, "", RpTransfer.rpLang("CblvXsdSchema", 6, 10, 1, False, "", False))
        End If

        ParseUnionNd = True

    End Function


    ''' <summary>
    ''' Identity constraints leave both packages untouched, and returning True lets the caller carry
    ''' on.
    ''' </summary>
    Private Function ParseUniqueNd(ByRef objXsdUnique As IXMLDOMElement,
                                    ByRef pckFasetsACh As fasetsAndChildren,
                                    ByRef pckSpecf As segmentProps) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Like unique, a key constraint changes nothing and returns True.
    ''' </summary>
    Private Function ParseKeyNd(ByRef objXsdKey As IXMLDOMElement,
                                    ByRef pckFasetsACh As fasetsAndChildren,
                                    ByRef pckSpecf As segmentProps) As Boolean
        Return True
    End Function

    Private Function ParseKeyrefNd(ByRef objXsdKeyref As IXMLDOMElement,
                                    ByRef pckFasetsACh As fasetsAndChildren,
                                    ByRef pckSpecf As segmentProps) As Boolean
        Return True
    End Function

End Class
