' Turns a parsed XSD segment specification into nodes of two XML trees: segment elements under a
' context element (through AddSegmentBySpecification and InsertSegmentBy) and protocol nodes
' (through AddProtNodeBySpecification, AddProtNodeRedirection and InsertProtNodeBy). When a
' specification names a root type, the protocol side adds a reference element under the context
' and a single shared "by-type" definition under mobjProtElemsElm, which later references find and
' reuse. Namespace URIs are resolved to names through GetNameSpaceName, then the import list, then
' the user-supplied target name kept by EnsureTargetNsName. Option Compare Text makes every string
' test here case-insensitive, so "Element" matches the "element" case too.
Option Compare Text

Imports sellaVan.RpTransfer

Partial Friend Class CblvXsdSchema
	'==============================================================================================
    'CblvXsdSchema.cls - part 3 (XSL Properties; supporting procedures)
	'==============================================================================================

    'For XSL:
	
	
	
	'--receive segment properties as arguments by pack
	'--add base 'element' to the protocol
	'--manage the protocol referencing on the offspring segment, managing the secondary segment if necessary
	'--directly add nodes like 'elment or primitive attributes to the protocol
	'--do namespace management, 'node' property validation
    Private Function AddSegmentBySpecification(ByRef pckSpecif As segmentProps, ByRef objContextSgmElm As MSXML2.IXMLDOMElement, ByRef pckFctCh As fasetsAndChildren) As MSXML2.IXMLDOMElement
        Dim arrStack(-1) As String
        Dim strStackItem As String

        AddSegmentBySpecification = Nothing
        strStackItem = rpLang("CblvXsdSchema", 6, 2, 1, False, "", False)
        ' Each processing step pushes a localized label onto arrStack; if the step fails, the
        ' labels are joined with " >> " into the error description to show the path taken.
        rpU.AddStringToArray(arrStack, strStackItem, False, True, True)

        ' Types other than "element", "", or "area" fall through with no node and no error, so the
        ' function returns Nothing.
        Select Case pckSpecif.type
            Case "element", ""
                strStackItem = rpLang("CblvXsdSchema", 6, 3, 1, False, "", False)
                rpU.AddStringToArray(arrStack, strStackItem, False, False, False)

                ' Without an equivalent XSD type element the segment cannot be typed, so it is not
                ' inserted and the error is recorded in mobjError instead of being raised; the
                ' caller receives Nothing.
                If Not pckFctCh.xsdTypeEqivElm Is Nothing Then
                    strStackItem = rpLang("CblvXsdSchema", 6, 4, 1, False, "", False)
                    rpU.AddStringToArray(arrStack, strStackItem, False, False, False)

                    AddSegmentBySpecification = InsertSegmentBy(pckSpecif, objContextSgmElm)
                    If Not AddSegmentBySpecification Is Nothing Then
                        'This should treat the rest of the properties:
                        UseEquivalentAndFacets(pckFctCh, AddSegmentBySpecification, pckSpecif, "")
                        ' Mixed content gets a free-text data rule of up to 4000 characters and a
                        ' flexible textarea input, so text between child elements can still be
                        ' entered.
                        If pckSpecif.mixed Then
                            'Notify the user: Alter the protocol node to enable input.
                            AddSegmentBySpecification.setAttribute("data", "type:text;max-length:4000;")
                            AddSegmentBySpecification.setAttribute("input", "type:textarea;length:70;lines:flexible;")
                        End If
                    End If
                Else
                    With mobjError
                        .ClassName = "CblvXsdSchema"
                        ' The name is added in parentheses only when present, e.g. type "element"
                        ' and name "city" give "...element (city)...".
                        .Description = rpLang("CblvXsdSchema", 6, 6, 1, False, "", False) & pckSpecif.type & IIf(pckSpecif.Name = "", "", " (" & pckSpecif.Name & ")") & rpLang("CblvXsdSchema", 6, 6, 2, False, "", False)
                        .Number = 139
                        .ProcedureName = "AddSegmentBySpecification"
                        ' The path is added only when the stack has more than one entry.
                        If UBound(arrStack) > 0 Then _
                            .Description = .Description & vbNewLine & Join(arrStack, " >> ")
                    End With
                End If

            Case "area" 'Not tested
                strStackItem = rpLang("CblvXsdSchema", 6, 5, 1, False, "", False)
                rpU.AddStringToArray(arrStack, strStackItem, False, False, False)

                ' Area segments skip the equivalent-type check and facet handling, getting only
                ' the basic attributes from InsertSegmentBy.
                AddSegmentBySpecification = InsertSegmentBy(pckSpecif, objContextSgmElm)
        End Select
    End Function

	'--receive segment properties as arguments
	'--if 'by-type', work accordingly and return
	'(the following processes occur only if base type element, boolean or equal to: @type=""):
	'--directly add nodes like 'elment or primitive attributes to the protocol
	'--rightaway set protocol node properties
	'--also do namespace management; validate 'node' property
    Private Function AddProtNodeBySpecification(ByRef pckSpecif As segmentProps, ByRef objContextSgmElm As MSXML2.IXMLDOMElement, ByRef pckFctCh As fasetsAndChildren) As MSXML2.IXMLDOMElement
        Dim arrStack(-1) As String
        Dim strStackItem As String

        AddProtNodeBySpecification = Nothing
        strStackItem = rpLang("CblvXsdSchema", 6, 2, 1, False, "", False)
        rpU.AddStringToArray(arrStack, strStackItem, False, True, True)

        Select Case pckSpecif.type
            Case "element", ""
                strStackItem = rpLang("CblvXsdSchema", 6, 3, 1, False, "", False)
                rpU.AddStringToArray(arrStack, strStackItem, False, False, False)

                If Not pckFctCh.xsdTypeEqivElm Is Nothing Then
                    ' A redirection result means a by-type definition already exists for this root
                    ' type, so it is returned as is and no new node or facets are added.
                    AddProtNodeBySpecification = AddProtNodeRedirection(pckSpecif, objContextSgmElm, pckFctCh)
                    If AddProtNodeBySpecification Is Nothing Then
                        strStackItem = rpLang("CblvXsdSchema", 6, 4, 1, False, "", False)
                        rpU.AddStringToArray(arrStack, strStackItem, False, False, False)

                        AddProtNodeBySpecification = InsertProtNodeBy(pckSpecif, objContextSgmElm)
                        If Not AddProtNodeBySpecification Is Nothing Then
                            'This should treat the rest of the properties:
                            UseEquivalentAndFacetsOnProtNd(pckFctCh, AddProtNodeBySpecification, pckSpecif, "")
                            If pckSpecif.mixed Then
                                'Notify the user: Alter the protocol node to enable input.
                                AddProtNodeBySpecification.setAttribute("data", "type:text;max-length:4000;")
                                AddProtNodeBySpecification.setAttribute("input", "type:textarea;length:70;lines:flexible;")
                            End If
                        End If
                    End If
                Else
                    With mobjError
                        .ClassName = "CblvXsdSchema"
                        .Description = rpLang("CblvXsdSchema", 6, 6, 1, False, "", False) & pckSpecif.type & IIf(pckSpecif.Name = "", "", " (" & pckSpecif.Name & ")") & rpLang("CblvXsdSchema", 6, 6, 2, False, "", False)
                        .Number = 139
                        .ProcedureName = "AddProtNodeBySpecification"
                        If UBound(arrStack) > 0 Then _
                            .Description = .Description & vbNewLine & Join(arrStack, " >> ")
                    End With
                End If

            Case "area"
                ' An area named "___" maps to one pd:any-element child per context; an existing
                ' one is reused, and only its label and descr are overwritten.
                If pckSpecif.Name = "___" Then
                    AddProtNodeBySpecification = objContextSgmElm.selectSingleNode("pd:any-element")
                    ' A freshly created any-element gets no name or namespace attributes, only
                    ' label and descr below.
                    If AddProtNodeBySpecification Is Nothing Then AddProtNodeBySpecification = InsApdElm(objContextSgmElm, "any-element")
                    'Properties on ___
                    If pckSpecif.Label <> "" Then AddProtNodeBySpecification.setAttribute("label", pckSpecif.Label)
                    If pckSpecif.Descr <> "" Then AddProtNodeBySpecification.setAttribute("descr", pckSpecif.Descr)
                Else
                    ' Other areas follow the same redirect-then-insert order as elements, but
                    ' without the equivalent-type check or facets.
                    AddProtNodeBySpecification = AddProtNodeRedirection(pckSpecif, objContextSgmElm, pckFctCh)
                    If AddProtNodeBySpecification Is Nothing Then
                        strStackItem = rpLang("CblvXsdSchema", 6, 5, 1, False, "", False)
                        rpU.AddStringToArray(arrStack, strStackItem, False, False, False)

                        AddProtNodeBySpecification = InsertProtNodeBy(pckSpecif, objContextSgmElm)
                    End If
                End If
        End Select
    End Function

    Private Function AddProtNodeRedirection(ByRef pckSpecif As segmentProps, ByRef objContextSgmElm As MSXML2.IXMLDOMElement, ByRef pckFctCh As fasetsAndChildren) As MSXML2.IXMLDOMElement
        'By definition (at this stage) @type="element" or ""

        AddProtNodeRedirection = Nothing
        ' typeRefElm is cleared first so the caller never sees a reference element left over from
        ' an earlier specification.
        pckFctCh.typeRefElm = Nothing
        If pckSpecif.rootType <> "" Then
            ' The reference element is always appended under the context when a root type exists,
            ' even if the shared definition is found below, so each use of the type keeps its own
            ' name.
            pckFctCh.typeRefElm = InsApdElm(objContextSgmElm, "element")
            pckFctCh.typeRefElm.setAttribute("name", pckSpecif.Name)
            pckFctCh.typeRefElm.setAttribute("type-of", pckSpecif.rootType)

            ' Must run after InsApdElm, because SetNsProps searches the ancestor axis of the new
            ' element for an inherited prefix.
            SetNsProps(pckSpecif, pckFctCh.typeRefElm)

            'Do not create a node that already exists
            AddProtNodeRedirection = mobjProtElemsElm.selectSingleNode("pd:element[@name='" & pckSpecif.rootType & "' and @by-type='true']")
            ' skipContent is passed back through the ByRef package so the caller does not rebuild
            ' the type's content a second time.
            If Not AddProtNodeRedirection Is Nothing Then _
                pckFctCh.skipContent = True
        End If
    End Function

    '--receives the node to be inserted at,
    '--and the segment's specification
    'Insert a segment.
    '--set in the protocol the attributes type, name, node, label and descr
    Private Function InsertSegmentBy(ByRef pckSpecif As segmentProps, ByRef objContextSgmElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        'type: mandatorily element, area or attribute
        'name: may have no value

        InsertSegmentBy = Nothing
        If objContextSgmElm Is Nothing Then Exit Function
        ' pckSpecif is passed ByRef, so defaulting the type and name here also changes the
        ' caller's package.
        If pckSpecif.type = "" Then pckSpecif.type = "element"

        ' The new element is named after the segment type, so it is "element" or "area".
        InsertSegmentBy = rpU.InsertElm(objContextSgmElm, pckSpecif.type, False, Nothing, "", False)
        If InsertSegmentBy Is Nothing Then Exit Function
        If pckSpecif.Name = "" Then pckSpecif.Name = pckSpecif.type
        If pckSpecif.Descr <> "" Then
            ' When a CRLF is present, each pair becomes two spaces, which keeps the text length;
            ' lone LFs become one space only when there is no CRLF at all.
            If InStr(1, pckSpecif.Descr, vbNewLine, vbTextCompare) > 0 Then
                pckSpecif.Descr = Replace(pckSpecif.Descr, vbNewLine, "  ", , , vbTextCompare)
            ElseIf InStr(1, pckSpecif.Descr, vbLf, vbTextCompare) > 0 Then
                pckSpecif.Descr = Replace(pckSpecif.Descr, vbLf, " ", , , vbTextCompare)
            End If
        End If
        InsertSegmentBy.setAttribute("name", pckSpecif.Name)
        If pckSpecif.nsUri <> "" Then
            Dim objAppNsNode As MSXML2.IXMLDOMElement
            Dim nsName As String
            Dim i As Short
            Dim iAppNsNode As MSXML2.IXMLDOMElement
            Dim objPrimD As MSXML2.IXMLDOMElement

            'First check whether all the required ns are available:
            objAppNsNode = mobjDocDefElm.selectSingleNode("*[@uri='" & pckSpecif.nsUri & "' and @name]")
            If objAppNsNode Is Nothing Then
                nsName = GetNameSpaceName(pckSpecif.nsUri, Nothing, False, False)
                ' The XSL alias is swapped for its replacement name before it is stored as a
                ' declared namespace.
                If nsName = XSL_ALS Then nsName = XSLREPL
                ' "[none]" means the main schema could not name the URI; each imported schema is
                ' then tried in order, and the first match wins.
                If nsName = "[none]" And mblnWasAnyI Then
                    For i = 0 To mobjXsdImptNdL.length - 1
                        nsName = GetNameSpaceName(pckSpecif.nsUri, mobjXsdImptNdL(i), False, False)
                        If nsName <> "[none]" Then Exit For
                    Next
                End If
                ' Error 242 stops the insertion with the segment element already appended but
                ' without its remaining attributes.
                If nsName = "[none]" Then Err.Raise(242, "", rpLang("CblvXsdSchema", 6, 7, 1, False, "", False) & pckSpecif.nsUri & rpLang("CblvXsdSchema", 6, 7, 2, False, "", False))

                'Insert the NS in all primary and secondary doc declarations:
                objAppNsNode = rpU.InsertElm(mobjDocDefElm, "xml-ns", False, Nothing, "", False)
                objAppNsNode.setAttribute("name", nsName)
                objAppNsNode.setAttribute("uri", pckSpecif.nsUri)

                ' The same declaration is copied into the mapp-to-app child with purpose "app",
                ' when one exists, so both declaration lists agree.
                iAppNsNode = mobjDocDefElm.selectSingleNode("mapp-to-app[@purpose='app']")
                If Not iAppNsNode Is Nothing Then
                    objPrimD = rpU.InsertElm(iAppNsNode, "xml-ns", False, Nothing, "", False)
                    objPrimD.setAttribute("name", nsName)
                    objPrimD.setAttribute("uri", pckSpecif.nsUri)
                End If

            Else
                nsName = objAppNsNode.getAttribute("name")
            End If
            InsertSegmentBy.setAttribute("nsp", nsName)
        End If
        If pckSpecif.Node <> "" Then InsertSegmentBy.setAttribute("node", pckSpecif.Node)
        If pckSpecif.Label <> "" Then InsertSegmentBy.setAttribute("label", pckSpecif.Label)
        If pckSpecif.Descr <> "" Then InsertSegmentBy.setAttribute("descr", pckSpecif.Descr)
        If pckSpecif.schemaInfo <> "" Then InsertSegmentBy.setAttribute("schema-info", pckSpecif.schemaInfo)
        If pckSpecif.type = "element" Then
            If pckSpecif.defaultValue <> "" Then InsertSegmentBy.setAttribute("initial", pckSpecif.defaultValue)
            If pckSpecif.dadInfo <> "" Then InsertSegmentBy.setAttribute("dad-info", pckSpecif.dadInfo)
            ' CStr of a True Boolean writes the text "True".
            If pckSpecif.union Then InsertSegmentBy.setAttribute("union", CStr(pckSpecif.union))
        End If
        '<mapp-to ref=".../xsl:template/xsl:attribute/@match"/>
        Dim objMapTo As MSXML2.IXMLDOMElement
        ' The search starts at position 2, so a leading slash is ignored;
        ' "/xsl:template/xsl:attribute/@match" finds the slash at 14 and gives ref
        ' ":app:/xsl:attribute/@match". A path with no slash after the first character adds no
        ' mapp-to.
        If InStr(2, pckSpecif.mappToRef, "/") > 0 Then
            objMapTo = rpU.InsertElm(InsertSegmentBy, "mapp-to", False, Nothing, "", False)
            objMapTo.setAttribute("ref", ":app:" & Mid(pckSpecif.mappToRef, InStr(2, pckSpecif.mappToRef, "/")))
        End If

    End Function

    Private Function InsertProtNodeBy(ByRef pckSpecif As segmentProps, ByRef objContextProtElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        'root @type --> element/area/attr --> 1 root element node: outside any protocol structure
        'Normal
        Dim objInsAtElmOrG As MSXML2.IXMLDOMElement

        InsertProtNodeBy = Nothing
        ' A typed node's definition lives once under mobjProtElemsElm, apart from the context, and
        ' the reference to it is added by AddProtNodeRedirection.
        If pckSpecif.rootType = "" Then
            objInsAtElmOrG = objContextProtElm
        Else
            'If we're adding a node of a type, its conceptual node is added under the protocol
            objInsAtElmOrG = mobjProtElemsElm
        End If
        If objInsAtElmOrG Is Nothing Then Exit Function

        If pckSpecif.type = "" Then pckSpecif.type = "element"
        If pckSpecif.Node = "" Then pckSpecif.Node = "element"

        Select Case pckSpecif.Node
            Case "parent"
                ' "parent" adds no node: the attributes below are written onto the context element
                ' itself, even when a root type is set.
                InsertProtNodeBy = objContextProtElm

            Case "attribute", "element"
                InsertProtNodeBy = InsApdElm(objInsAtElmOrG, pckSpecif.Node)

            Case Else
                ' Any Node value besides parent, attribute or element raises error 1 instead of
                ' guessing a node kind.
                Err.Raise(1, , "Status unexpected: value: " & pckSpecif.Node & "; property: pack.Node")
        End Select
        If InsertProtNodeBy Is Nothing Then Exit Function

        If pckSpecif.Descr <> "" Then
            If InStr(1, pckSpecif.Descr, vbNewLine, vbTextCompare) > 0 Then
                pckSpecif.Descr = Replace(pckSpecif.Descr, vbNewLine, "  ", , , vbTextCompare)
            ElseIf InStr(1, pckSpecif.Descr, vbLf, vbTextCompare) > 0 Then
                pckSpecif.Descr = Replace(pckSpecif.Descr, vbLf, " ", , , vbTextCompare)
            End If
        End If
        ' "[skip]" leaves the node without a name or namespace attributes, but label, descr and
        ' defaults are still set.
        If pckSpecif.Name <> "[skip]" Then
            If pckSpecif.rootType = "" Then
                InsertProtNodeBy.setAttribute("name", pckSpecif.Name)
            Else
                InsertProtNodeBy.setAttribute("name", pckSpecif.rootType)
                ' The by-type="true" marker together with name = root type is what
                ' AddProtNodeRedirection looks up to avoid duplicate definitions.
                InsertProtNodeBy.setAttribute("by-type", "true")
            End If

            SetNsProps(pckSpecif, InsertProtNodeBy)
        End If
        If pckSpecif.Label <> "" Then InsertProtNodeBy.setAttribute("label", pckSpecif.Label)
        If pckSpecif.Descr <> "" Then InsertProtNodeBy.setAttribute("descr", pckSpecif.Descr)
        If pckSpecif.type = "element" Then
            ' Protocol nodes store the default value as "default", whereas segments store it as
            ' "initial".
            If pckSpecif.defaultValue <> "" Then InsertProtNodeBy.setAttribute("default", pckSpecif.defaultValue)
            If pckSpecif.union Then InsertProtNodeBy.setAttribute("union", CStr(pckSpecif.union))
        End If

    End Function

    Private Sub EnsureTargetNsName()
        ' A target namespace name that is missing or equal to "xmlns" cannot serve as a prefix, so
        ' the user is asked for one, with the previous custom answer offered as the default.
        If mstrMainTgtNsNm = "" Or mstrMainTgtNsNm = "xmlns" Then
            mstrMainTgtNsNmCustm = Trim(InputBox(rpLang("CblvXsdSchema", 8, 2, 1, False, "", False) & " '" & mstrMainTgtNS & "' " & rpLang("CblvXsdSchema", 8, 2, 2, False, "", False) & vbNewLine & vbNewLine & rpLang("CblvXsdSchema", 8, 3, 1, False, "", False) & vbNewLine & vbNewLine & rpLang("CblvXsdSchema", 8, 3, 2, False, "", False), rpData.Caption, mstrMainTgtNsNmCustm))
            'Validate the namespace name:
            If mstrMainTgtNsNmCustm = "" Then
            ElseIf Not rpU.IsItValidQName(mstrMainTgtNsNmCustm, False, False, True) Then
                MsgBox(rpLang("CblvXsdSchema", 8, 4, 1, False, "", False) & " '" & mstrMainTgtNsNmCustm & "' " & rpLang("CblvXsdSchema", 8, 4, 2, False, "", False), , rpData.Caption)
                ' Each invalid QName shows a message and prompts again by recursion, until a valid
                ' name or an empty answer ends it.
                EnsureTargetNsName()
            Else
                'O.K.
                'the property 'mstrMainTgtNsNmCustm' is set
            End If
        Else
            'O.K.
            'the property 'mstrMainTgtNsNm' is set
        End If
    End Sub

    Private Sub SetNsProps(ByRef pckSpecif As segmentProps, ByRef objOnElm As MSXML2.IXMLDOMElement)
        ' An empty URI leaves the element without ns or ns-prefix, so it has no namespace of its
        ' own.
        If pckSpecif.nsUri <> "" Then
            'The URI may have its corresponding prefix already present in the protocol on elements met before
            Dim objDadElmOfElmWNS As MSXML2.IXMLDOMElement
            ' In the reverse ancestor axis, [1] is the nearest ancestor declaring this URI, so its
            ' prefix is reused and no new ns attribute is written.
            objDadElmOfElmWNS = objOnElm.selectSingleNode("ancestor::pd:*[@ns='" & pckSpecif.nsUri & "'][1]")
            If objDadElmOfElmWNS Is Nothing Then
                'Look up the namespace in typ:settings--seek amongst all possible prefixes
                Dim nsName As String 'May be looked up in all typ:setting/@ns-prefix
                Dim i As Short

                nsName = GetNameSpaceName(pckSpecif.nsUri, Nothing, False, False)
                If nsName = "[none]" And mblnWasAnyI Then
                    For i = 0 To mobjXsdImptNdL.length - 1
                        nsName = GetNameSpaceName(pckSpecif.nsUri, mobjXsdImptNdL(i), False, False)
                        If nsName <> "[none]" Then Exit For
                    Next
                End If
                If nsName = "[none]" Then Err.Raise(242, "", rpLang("CblvXsdSchema", 6, 7, 1, False, "", False) & pckSpecif.nsUri & rpLang("CblvXsdSchema", 6, 7, 2, False, "", False))
                ' An empty name marks the default namespace; for the main target namespace, the
                ' custom name from EnsureTargetNsName is used instead when one was given.
                If nsName = "" Then
                    If pckSpecif.nsUri = mstrMainTgtNS And mstrMainTgtNsNmCustm <> "" Then
                        nsName = mstrMainTgtNsNmCustm
                    End If
                End If
                objOnElm.setAttribute("ns", pckSpecif.nsUri)
                ' GetNsPrefix turns the URI and resolved name into the stored prefix; the ns
                ' attribute written with it lets descendant nodes reuse the prefix through the
                ' ancestor lookup above.
                objOnElm.setAttribute("ns-prefix", rpSettings.AppSettings.GetNsPrefix(pckSpecif.nsUri, nsName, False))
            Else
                objOnElm.setAttribute("ns-prefix", objDadElmOfElmWNS.getAttribute("ns-prefix"))
            End If
        End If
    End Sub

End Class
