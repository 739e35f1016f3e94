' Navigates a designer XML document held in mobjDat and answers schema questions about its nodes.
' The element on display lives in mobjDisplElm. Each move to a new element passes through
' NvgSetNewStep, which appends a code such as "(n)" to that element's nvg-ids attribute and
' advances NvgActualCode and NvgLastCode. NvgBackward and NvgForward later find an element again
' by its code through NvgActualDefElm. ListConditions builds the XPath predicate naming the
' navigable element kinds once, and the child, sibling and branch queries reuse it. Search
' settings are kept as fnd-cache-* attributes on the document element.
Option Compare Text

Partial Friend Class CblvDesignXDS

#Region "  AUXILIARY PROPERTIES"
    Public ReadOnly Property NvgActualCode() As Integer
        Get
            NvgActualCode = mobjDat.NvgActualCode
        End Get
    End Property

    Public ReadOnly Property NvgLastCode() As Integer
        Get
            NvgLastCode = mobjDat.NvgLastCode
        End Get
    End Property

    Public ReadOnly Property NvgActualDefElm() As MSXML2.IXMLDOMElement
        Get
            ' The search runs in three tiers: the root element, then the top-level XDS/action
            ' elements, then anything below them. The first tier that matches wins, and Nothing is
            ' returned if none does. The parentheses make the match exact, so code 12 is searched
            ' as "(12)" and does not match inside "(112)".
            NvgActualDefElm = mobjDat.SelectSingleNode("/*[contains(@nvg-ids, '(" & mobjDat.NvgActualCode & ")')]", False)
            If NvgActualDefElm IsNot Nothing Then Exit Property
            NvgActualDefElm = mobjDat.SelectSingleNode("/*/*[(name()='XDS' or name()='action') and contains(@nvg-ids, '(" & _
            mobjDat.NvgActualCode & ")')]", False)
            If NvgActualDefElm IsNot Nothing Then Exit Property
            NvgActualDefElm = mobjDat.SelectSingleNode("/*/*[name()='XDS' or name()='action']//*[contains(@nvg-ids, '(" & _
            mobjDat.NvgActualCode & ")')]", False)
        End Get
    End Property

    Public ReadOnly Property EdtAnyChangedXDS() As Boolean
        Get
            ' True only when at least one top-level XDS or action element has changed='true'.
            ' Otherwise the default False is returned. The XPath literal comparison is
            ' case-sensitive, unlike the Option Compare Text string comparisons.
            If mobjDat.DOM.selectNodes("/*/*[name()='XDS' or name()='action'][@changed='true']").length > 0 Then EdtAnyChangedXDS = True
        End Get
    End Property

    Public ReadOnly Property InDocSegmRef(Optional ByVal blnRefreshIt As Boolean = False) As String
        Get
            ' Without blnRefreshIt, the stored mstrInDocSegmRef is returned as is, and
            ' GetElementNameRef is not called.
            If blnRefreshIt Then GetElementNameRef(mobjDisplElm, False)
            InDocSegmRef = mstrInDocSegmRef
        End Get
    End Property

    Public ReadOnly Property ListConditions() As String
        Get
            ' The predicate is built on the first call and cached in mstrConds. An empty cache
            ' causes a rebuild on the next read.
            ListConditions = mstrConds
            If mstrConds <> "" Then Exit Property
            Dim objList As MSXML2.IXMLDOMNodeList = mobjDat.GetSchemaNdLst("not(contains(name(), 'Template') or contains(name(), 'Def')) and not(@navig-denied[.='true'])")
            Dim objElem As MSXML2.IXMLDOMElement
            ' Starts from mstrListConds and appends " or name()='X'" for each schema element whose
            ' name contains neither Template nor Def and that is not navig-denied='true'. For
            ' example, "name()='A'" plus schema elements B and C gives "name()='A' or name()='B'
            ' or name()='C'".
            mstrConds = mstrListConds
            For Each objElem In objList
                mstrConds = mstrConds & " or name()='" & objElem.nodeName & "'"
            Next
            ListConditions = mstrConds
        End Get
    End Property

    Public ReadOnly Property FndXPath() As String 'Then this strings is used for XPath expression and there is no need to completing it (for ex. by '/'... at the beginning)
        Get
            FndXPath = mstrFndXPath
        End Get
    End Property

    Public ReadOnly Property FndValue() As String
        Get
            FndValue = mstrFndValue
        End Get
    End Property

    Public ReadOnly Property FndPrpNm() As String
        Get
            FndPrpNm = mstrFndPrpNm
        End Get
    End Property

    Public ReadOnly Property FndInDef() As Boolean
        Get
            FndInDef = mblnFndInDef
        End Get
    End Property

    Public Property FndCacheXPath() As String
        Get
            ' The cached search values live on the document element, so they travel with the
            ' document rather than with this object.
            FndCacheXPath = RpTransfer.rpU.GetAttribute(mobjDat.DocumentElement, "fnd-cache-xpath")
        End Get
        Set(ByVal strValue As String)
            ' With no document element there is nowhere to store the value, so it is dropped
            ' without error. The other fnd-cache setters behave the same way.
            If mobjDat.DocumentElement Is Nothing Then Exit Property
            mobjDat.DocumentElement.setAttribute("fnd-cache-xpath", strValue)
        End Set
    End Property

    Public Property FndCacheValue() As String
        Get
            FndCacheValue = RpTransfer.rpU.GetAttribute(mobjDat.DocumentElement, "fnd-cache-value")
        End Get
        Set(ByVal strValue As String)
            If mobjDat.DocumentElement Is Nothing Then Exit Property
            mobjDat.DocumentElement.setAttribute("fnd-cache-value", strValue)
        End Set
    End Property

    Public Property FndCachePrpNm() As String
        Get
            FndCachePrpNm = RpTransfer.rpU.GetAttribute(mobjDat.DocumentElement, "fnd-cache-prop")
        End Get
        Set(ByVal strValue As String)
            If mobjDat.DocumentElement Is Nothing Then Exit Property
            mobjDat.DocumentElement.setAttribute("fnd-cache-prop", strValue)
        End Set
    End Property

    Public Property FndCacheReplc() As String
        Get
            FndCacheReplc = RpTransfer.rpU.GetAttribute(mobjDat.DocumentElement, "fnd-cache-replc")
        End Get
        Set(ByVal strValue As String)
            If mobjDat.DocumentElement Is Nothing Then Exit Property
            mobjDat.DocumentElement.setAttribute("fnd-cache-replc", strValue)
        End Set
    End Property

    Public Property FndCacheInDef() As Boolean
        Get
            ' Read back through ConvAttrToBln from the "true"/"false" text that the setter writes.
            FndCacheInDef = RpTransfer.rpU.ConvAttrToBln(mobjDat.DocumentElement, "fnd-cache-indef")
        End Get
        Set(ByVal blnValue As Boolean)
            If mobjDat.DocumentElement Is Nothing Then Exit Property
            mobjDat.DocumentElement.setAttribute("fnd-cache-indef", IIf(blnValue = True, "true", "false"))
        End Set
    End Property

    Public Property FndCacheXpMode() As Boolean
        Get
            FndCacheXpMode = RpTransfer.rpU.ConvAttrToBln(mobjDat.DocumentElement, "fnd-cache-xpmode")
        End Get
        Set(ByVal blnValue As Boolean)
            If mobjDat.DocumentElement Is Nothing Then Exit Property
            mobjDat.DocumentElement.setAttribute("fnd-cache-xpmode", IIf(blnValue = True, "true", "false"))
        End Set
    End Property


    Public ReadOnly Property SettsElm() As MSXML2.IXMLDOMElement
        Get
            SettsElm = mobjDat.SettsElm
        End Get
    End Property

    Public ReadOnly Property DisplElm() As MSXML2.IXMLDOMElement
        Get
            ' Returns Nothing when CheckDisplNd fails. ChdNdLst, SblNdLst and the bookmark lists
            ' follow the same gate.
            If Not CheckDisplNd() Then Exit Property
            DisplElm = mobjDisplElm
        End Get
    End Property

    Public ReadOnly Property ChdNdLst() As MSXML2.IXMLDOMNodeList
        Get
            If Not CheckDisplNd() Then Exit Property
            ' Only the direct children that match the navigable-kind predicate are returned.
            ChdNdLst = mobjDisplElm.selectNodes("./*[" & ListConditions & "]")
        End Get
    End Property

    Public ReadOnly Property SblNdLst() As MSXML2.IXMLDOMNodeList
        Get
            If Not CheckDisplNd() Then Exit Property
            ' The root designer-set has no parent whose children could be listed, so the root
            ' alone is returned as its own sibling list. As a side effect of reading the property,
            ' mobjDisplElm is reset to the document element.
            If mobjDisplElm.nodeName = "designer-set" Then
                SblNdLst = mobjDat.SelectNodes("/designer-set", False)
                mobjDisplElm = mobjDat.DocumentElement
                Exit Property
            End If
            SblNdLst = mobjDisplElm.selectNodes("../*[" & ListConditions & "]")
        End Get
    End Property

    Public ReadOnly Property BkmNdLst() As MSXML2.IXMLDOMNodeList
        Get
            If Not CheckDisplNd() Then Exit Property
            ' Every element under a top-level XDS/action that carries x-bookmark is returned, even
            ' when the value is empty. BkmSpecNdLst below keeps only non-empty values. The query
            ' does not depend on the displayed element, but it is still gated by CheckDisplNd.
            BkmNdLst = mobjDat.SelectNodes("/*/*[name()='XDS' or name()='action']//*[@x-bookmark]", False)
        End Get
    End Property

    Public ReadOnly Property BkmSpecNdLst() As MSXML2.IXMLDOMNodeList
        Get
            If Not CheckDisplNd() Then Exit Property
            BkmSpecNdLst = mobjDat.SelectNodes("/*/*[name()='XDS' or name()='action']//*[@x-bookmark[.!='']]", False)
        End Get
    End Property
#End Region

#Region "AUXILIARY METHODS"

#Region "Schema"
    ''' <summary>
    ''' The first array entry is the mode ("element", "attribute" or ""). It is followed by the
    ''' names of the schema property definitions whose child-of entry names the element. An empty
    ''' strElemName means the displayed element.
    ''' </summary>
    Public Function SchmPotencialPropNamesArray(Optional ByVal strElemName As String = "") As String()
        Dim astrRes(-1) As String
        SchmPotencialPropNamesArray = astrRes
        Dim objSchmNdLst As MSXML2.IXMLDOMNodeList
        Dim objElem As MSXML2.IXMLDOMElement
        objElem = SchmGetElem(strElemName)
        ' The schema element's own name replaces the argument, so an empty argument becomes the
        ' displayed element's name before it is used in the XPath.
        If objElem IsNot Nothing Then strElemName = objElem.nodeName
        Select Case RpTransfer.rpU.GetAttribute(objElem, "properties-like")
            Case "element"
                objSchmNdLst = mobjDat.SchemaDoc.selectNodes("/*/properties/*[child-of[.='" & strElemName & "' and @as='element']]")
                RpTransfer.rpU.AddStringToArray(SchmPotencialPropNamesArray, "element", False, False, False)
            Case "attribute"
                ' In attribute mode, a child-of entry without an @as attribute also counts as an
                ' attribute.
                objSchmNdLst = mobjDat.SchemaDoc.selectNodes("/*/properties/*[child-of[.='" & strElemName & "' and (@as='attribute' or not(@as))]]")
                RpTransfer.rpU.AddStringToArray(SchmPotencialPropNamesArray, "attribute", False, False, False)
            Case Else
                objSchmNdLst = mobjDat.SchemaDoc.selectNodes("/*/xxx")
                RpTransfer.rpU.AddStringToArray(SchmPotencialPropNamesArray, "", False, False, False)
        End Select
        For Each objElem In objSchmNdLst
            RpTransfer.rpU.AddStringToArray(SchmPotencialPropNamesArray, objElem.nodeName, False, False, False)
        Next
    End Function

    ''' <summary>
    ''' The kind comes from the name of the schema element's parent (definitions, segments,
    ''' properties or other). The text comes from rpLang or a literal. blnNotInflect switches
    ''' between the two grammatical forms of each text.
    ''' </summary>
    Public Function SchmGetTypeLng(ByRef strName As String, Optional ByRef blnNotInflect As Boolean = False) As String
        Dim strType As String = ""
        SchmGetTypeLng = ""
        Dim objElm As MSXML2.IXMLDOMElement = SchmGetElem(strName)
        If objElm IsNot Nothing Then strType = objElm.parentNode.nodeName
        Select Case strType
            Case "definitions"
                If Not blnNotInflect Then SchmGetTypeLng = "definici"
                If blnNotInflect Then SchmGetTypeLng = "definice"
            Case "segments"
                If Not blnNotInflect Then SchmGetTypeLng = RpTransfer.rpLang("CblvDesignXDS", 1, 6, 1, False, "", False)
                If blnNotInflect Then SchmGetTypeLng = "segment"
            Case "properties"
                If Not blnNotInflect Then SchmGetTypeLng = RpTransfer.rpLang("CblvDesignXDS", 1, 7, 1, False, "", False)
                If blnNotInflect Then SchmGetTypeLng = RpTransfer.rpLang("CblvDesignXDS", 1, 8, 1, False, "", False)
            Case Else
                If Not blnNotInflect Then SchmGetTypeLng = RpTransfer.rpLang("CblvDesignXDS", 1, 9, 1, False, "", False)
                If blnNotInflect Then SchmGetTypeLng = RpTransfer.rpLang("CblvDesignXDS", 1, 10, 1, False, "", False)
        End Select
    End Function

    Public Function SchmGetType(ByRef strName As String, Optional ByRef blnUseLikeSegment As Boolean = False) As String
        SchmGetType = ""
        Dim objElm As MSXML2.IXMLDOMElement = SchmGetElem(strName)
        ' Plural schema container names map to a singular kind; for example, a schema element
        ' under "segments" gives "segment". Any other parent, or no schema element, gives
        ' "undefined".
        If objElm IsNot Nothing Then SchmGetType = objElm.parentNode.nodeName
        ' Option Compare Text makes this comparison case-insensitive, so "TRUE" also counts.
        ' With blnUseLikeSegment, like-segment overrides the kind taken from the parent node.
        If blnUseLikeSegment And RpTransfer.rpU.GetAttribute(objElm, "like-segment") = "true" Then
            SchmGetType = "segment"
        Else
            Select Case SchmGetType
                Case "definitions"
                    SchmGetType = "definition"
                Case "segments"
                    SchmGetType = "segment"
                Case "properties"
                    SchmGetType = "property"
                Case "structures"
                    SchmGetType = "structure"
                Case "substructures"
                    SchmGetType = "substructure"
                Case Else
                    SchmGetType = "undefined"
            End Select
        End If
    End Function

    Public Function SchmGetTypeByNd(ByRef objNode As MSXML2.IXMLDOMNode, Optional ByRef blnUseLikeSegment As Boolean = False) As String
        SchmGetTypeByNd = ""
        ' A missing node gives an empty string rather than "undefined".
        If objNode Is Nothing Then Exit Function
        SchmGetTypeByNd = SchmGetType(objNode.nodeName, blnUseLikeSegment)
    End Function

    Public Function SchmIsItPropNd(ByRef objPropNd As MSXML2.IXMLDOMNode) As Boolean
        ' A node counts as a property exactly when SchmGetPropElem finds a schema property element
        ' for it.
        Dim objPropElm As MSXML2.IXMLDOMElement = SchmGetPropElem(objPropNd, "")
        If objPropElm Is Nothing Then Exit Function
        SchmIsItPropNd = True
    End Function

    Private Function SchmGetElem(Optional ByVal strName As String = "") As MSXML2.IXMLDOMElement
        SchmGetElem = Nothing
        ' An empty name resolves to the displayed element's name. If the display check fails,
        ' Nothing is returned.
        If strName = "" Then
            If Not CheckDisplNd() Then Exit Function
            strName = mobjDisplElm.nodeName
        End If
        SchmGetElem = mobjDat.GetSchemaElm(strName)
    End Function

    Public Function SchmGetPropRegardingParType(ByRef strSchmAttrName As String, Optional ByRef objPropNd As MSXML2.IXMLDOMNode = Nothing _
    , Optional ByRef strPartName As String = "") As String
        Dim objAuxElem As MSXML2.IXMLDOMElement = Nothing
        If objAuxElem Is Nothing Then objAuxElem = RpTransfer.rpU.GetParentElement(objPropNd)
        Dim objPropElem As MSXML2.IXMLDOMElement = SchmGetPropElem(objPropNd, strPartName)
        SchmGetPropRegardingParType = RpTransfer.rpU.GetAttribute(objPropElem, strSchmAttrName)
        ' If the property's schema element lacks the attribute, the lookup falls back to the
        ' child-of entry that matches both the node kind and the parent's name. For example, an
        ' attribute node on a Column element reads strSchmAttrName from child-of[@as='attribute'
        ' and .='Column'].
        If SchmGetPropRegardingParType = "" And objPropNd.nodeType = MSXML2.DOMNodeType.NODE_ELEMENT Then
            SchmGetPropRegardingParType = RpTransfer.rpU.GetChildAttrText(objPropElem, "child-of[@as='element' and .='" & objAuxElem.nodeName & "']" _
            , strSchmAttrName)
        Else
            If SchmGetPropRegardingParType = "" And objPropNd.nodeType = MSXML2.DOMNodeType.NODE_ATTRIBUTE Then
                SchmGetPropRegardingParType = RpTransfer.rpU.GetChildAttrText(objPropElem, "child-of[@as='attribute' and .='" & objAuxElem.nodeName & "']" _
                , strSchmAttrName)
            End If
        End If
    End Function
#End Region

#Region "Document"
    Public Function NvgOpenElem(ByRef objElem As MSXML2.IXMLDOMElement, Optional ByRef strSgmRef As String = "") As Boolean
        ' mstrErr is preset to the failure text and cleared only on success, so every early exit
        ' leaves an explanation behind.
        mstrErr = RpTransfer.rpLang("CblvDesignXDS", 1, 11, 1, False, "", False)
        If objElem Is Nothing And strSgmRef = "" Then Exit Function
        If objElem Is Nothing Then
            ' When no element is given, strSgmRef is evaluated as XPath. Because objElem is ByRef,
            ' the caller's variable receives the resolved element.
            objElem = mobjDat.SelectSingleNode(strSgmRef, False)
            If objElem Is Nothing Then Exit Function
        End If
        ' Schema kinds marked navig-denied='true' cannot be displayed.
        If RpTransfer.rpU.GetAttribute(SchmGetElem(objElem.nodeName), "navig-denied") = "true" Then Exit Function
        mobjDisplElm = objElem
        ' Records the move in the navigation history so that Backward and Forward can return to
        ' it.
        NvgSetNewStep(mobjDisplElm)
        NvgOpenElem = True
        mstrErr = ""
    End Function

    Public Function NvgGetElemByRef(ByRef strSgmRef As String) As MSXML2.IXMLDOMElement
        NvgGetElemByRef = mobjDat.SelectSingleNode(strSgmRef, False)
    End Function

    Public Function NvgOpenRefered() As Boolean
        If mstrSrcRef = "" And DefReference = "" Then Exit Function
        Dim strXPath As String = ""
        If DefReference = "" Then
            NvgOpenRefered = NvgOpenElem(Nothing, mstrSrcRef)
        Else
            Select Case RpTransfer.rpU.SubstrBefore(DefReference, ":")
                Case "no-view-doc"
                    strXPath = "*/*/DocumentDef[name='" & RpTransfer.rpU.SubstrAfter(DefReference, ":") & "']"
                Case "doc-groups"
                    strXPath = "Group_Definitions//DocGroup[@name='" & RpTransfer.rpU.SubstrAfter(DefReference, ":") & "']"
                Case Else
                    strXPath = "*/*/" & RpTransfer.rpU.SubstrAfter(RpTransfer.rpU.SubstrBefore(DefReference, ":"), "-") & "[name='" & RpTransfer.rpU.SubstrAfter(DefReference, ":") & "']"
            End Select
            NvgOpenRefered = NvgOpenElem(Nothing, "/*/*[name()='XDS' or name()='action']/" & strXPath)
        End If
    End Function

    Public Function NvgOpenFirstElemOf(ByRef objElem As MSXML2.IXMLDOMElement) As Boolean
        mstrErr = RpTransfer.rpLang("CblvDesignXDS", 2, 1, 1, False, "", False)
        If objElem Is Nothing Then Exit Function
        ' Only the first navigable child is opened.
        Dim objChldElem As MSXML2.IXMLDOMElement = objElem.selectSingleNode("*[" & ListConditions & "]")
        If objChldElem Is Nothing Then
            ' With no navigable child, the user is asked to add one. The function still returns
            ' False, but with no error text.
            frmXdsDesigner.AskToChildAdding()
            mstrErr = ""
            Exit Function
        End If
        If Not NvgOpenElem(objChldElem) Then Exit Function
        mstrErr = ""
        NvgOpenFirstElemOf = True
    End Function

    Public Function NvgGoToParent() As Boolean
        mstrErr = RpTransfer.rpLang("CblvDesignXDS", 2, 2, 1, False, "", False)
        ' The root designer-set has no parent to move to, so the preset error text remains.
        If mobjDisplElm.nodeName = "designer-set" Then Exit Function
        mstrErr = ""
        mobjDisplElm = mobjDisplElm.parentNode
        NvgSetNewStep(mobjDisplElm)
        NvgGoToParent = True
    End Function

    Public Function NvgGoToRoot() As Boolean
        ' ancestor:: excludes the element itself, so from an XDS element this moves to an outer
        ' XDS or, failing that, to the document element.
        mobjDisplElm = mobjDisplElm.selectSingleNode("ancestor::XDS")
        If mobjDisplElm Is Nothing Then mobjDisplElm = mobjDat.DocumentElement
        NvgSetNewStep(mobjDisplElm)
        NvgGoToRoot = True
    End Function

    Public Function NvgBackward() As Boolean
        With mobjDat
            ' Steps back one code at a time but never below 1000000. Unlike NvgOpenElem, it does
            ' not call NvgSetNewStep, so the history stays intact.
            If Not .NvgActualCode > 1000000 Then Exit Function
            .NvgActualCode = .NvgActualCode - 1
            If NvgActualDefElm Is Nothing Then
                ' A code whose element no longer carries it is skipped recursively. For example,
                ' from 1000005, if 1000004 is gone the search tries 1000003. If nothing is found,
                ' False is returned, but the code has already been lowered.
                NvgBackward = NvgBackward()
                Exit Function
            End If
            mobjDisplElm = NvgActualDefElm
        End With
        NvgBackward = True
    End Function

    Public Function NvgForward() As Boolean
        With mobjDat
            ' Mirrors NvgBackward upward and is bounded by NvgLastCode. Missing codes are skipped,
            ' and the code stays advanced even when nothing is found.
            If Not .NvgActualCode < .NvgLastCode Then Exit Function
            .NvgActualCode = .NvgActualCode + 1
            If NvgActualDefElm Is Nothing Then
                NvgForward = NvgForward()
                Exit Function
            End If
            mobjDisplElm = NvgActualDefElm
        End With
        NvgForward = True
    End Function


    Public Function NvgShowPrevBranch() As Boolean
        If mobjDisplElm Is Nothing Then Exit Function
        ' The parent's nearest preceding navigable sibling that itself has navigable children is
        ' chosen ([1] on the reverse axis), and then its first navigable child is opened. The
        ' children test keeps [1] from landing on an empty sibling. ListConditions is wrapped in
        ' parentheses because its "or" terms are combined with "and".
        Dim objPrevElm As MSXML2.IXMLDOMElement = mobjDisplElm.selectSingleNode("../preceding-sibling::node()[(" & ListConditions & _
        ") and *[" & ListConditions & "]][1]/*[" & ListConditions & "]")
        If objPrevElm Is Nothing Then Exit Function
        NvgShowPrevBranch = NvgOpenElem(objPrevElm)
    End Function

    Public Function NvgShowNextBranch() As Boolean
        If mobjDisplElm Is Nothing Then Exit Function
        ' selectSingleNode returns the first match in document order, which is the first navigable
        ' child of the nearest following navigable sibling of the parent that has any. Empty
        ' siblings are therefore passed over.
        Dim objNextElm As MSXML2.IXMLDOMElement = mobjDisplElm.selectSingleNode("../following-sibling::node()[" & ListConditions & _
        "]/*[" & ListConditions & "]")
        If objNextElm Is Nothing Then Exit Function
        NvgShowNextBranch = NvgOpenElem(objNextElm)
    End Function

    Public Function NvgGetSiblingIndex(Optional ByRef objElm As MSXML2.IXMLDOMElement = Nothing) As Short
        NvgGetSiblingIndex = -1
        If objElm Is Nothing Then objElm = mobjDisplElm
        If objElm Is Nothing Then Exit Function
        ' The index is zero-based and counts only navigable preceding siblings. For example, the
        ' third navigable sibling gives 2. The result is -1 when there is neither an argument nor
        ' a displayed element.
        NvgGetSiblingIndex = objElm.selectNodes("preceding-sibling::node()[" & ListConditions & "]").length
    End Function

    Public Sub NvgSetNewStep(ByRef objElem As MSXML2.IXMLDOMElement)
        If objElem Is Nothing Then Exit Sub
        Dim strCurIds As String = RpTransfer.rpU.GetAttribute(objElem, "nvg-ids")
        With mobjDat
            ' An element already tagged with the current code is the current step, so reopening it
            ' adds no new step.
            If InStr(1, strCurIds, "(" & .NvgActualCode & ")", vbTextCompare) > 0 Then Exit Sub
            ' Moving somewhere new discards the forward history. For example, with actual 5 and
            ' last 8, codes 6 to 8 are removed from the elements; last then becomes 9 and actual
            ' 9. NvgBackward from 9 skips 8, 7 and 6 and lands on 5.
            NvgClearBackSteps()
            .NvgLastCode = .NvgLastCode + 1
            .NvgActualCode = .NvgLastCode
            ' The nvg-ids attribute is part of the document, so recording a step marks the draft
            ' set as changed.
            mobjDat.AnyChangeInDraftSet = True
            objElem.setAttribute("nvg-ids", strCurIds & "(" & .NvgActualCode & ")")
        End With
    End Sub

    Public Sub NvgClearBackSteps()
        Dim objElem As MSXML2.IXMLDOMElement
        Dim astrAuxIds() As String
        Dim strAuxIds As String
        With mobjDat
            ' Nothing lies ahead when the actual code is already the last one. NvgLastCode itself
            ' is not lowered here.
            If Not .NvgActualCode < .NvgLastCode Then Exit Sub
            Dim nActCode As Integer
            For nActCode = .NvgActualCode + 1 To .NvgLastCode
                objElem = .DOM.selectSingleNode("//*[contains(@nvg-ids, '(" & nActCode & ")')]")
                If objElem Is Nothing Then GoTo NewNActCode
                ' Cuts the code out of the attribute text. For example, "(3)(7)" with code 7
                ' splits into "(3)" and "", which rejoin as "(3)". An attribute left empty is
                ' removed entirely. Only the first element carrying each code is edited.
                astrAuxIds = Split(objElem.getAttribute("nvg-ids"), "(" & nActCode & ")")
                strAuxIds = Join(astrAuxIds, "")
                If strAuxIds = "" Then objElem.removeAttribute("nvg-ids") : GoTo NewNActCode
                objElem.setAttribute("nvg-ids", strAuxIds)
NewNActCode:
            Next
        End With
    End Sub

#Region "Completing of XdsRef"
    Public Function NvgSelectViewByCompletingXdsRef(ByRef strXdsRef As String, Optional ByRef blnToFinalNode As Boolean = False) As Boolean
        If strXdsRef = "" Then Exit Function

        Dim objElm As MSXML2.IXMLDOMElement
        Dim nInd As Integer = InStr(1, strXdsRef, "[name='", vbTextCompare)
        If Not nInd > 0 Then Exit Function
        nInd = InStr(nInd + 5, strXdsRef, "]", vbTextCompare)
        If Not nInd > 0 Then Exit Function
        Dim strStart As String = Left(strXdsRef, nInd)
        ' The +2 skips both the "]" and the "/" that follows it.
        Dim strFinl As String = Mid(strXdsRef, nInd + 2)

        ' mobjDisplElm is overwritten even if the head is not found, in which case it becomes
        ' Nothing.
        mobjDisplElm = mobjDat.SelectSingleNode("/*" & strStart, True)
        If mobjDisplElm Is Nothing Then Exit Function

        ' A reference with no tail succeeds here without recording a navigation step.
        If strFinl = "" Then NvgSelectViewByCompletingXdsRef = True : Exit Function

        Dim astrAuxElmNms() As String = Split(strFinl, "/")
        Dim ntrA As Short
        Dim blnAuxElmExist As Boolean
        Dim strAuxElmNm As String
        For ntrA = 0 To UBound(astrAuxElmNms)
            blnAuxElmExist = False
            ' A plain step is evaluated as XPath from the current element. A bracketed step is
            ' looked up by its quoted name through GetChildItem.
            If InStr(1, astrAuxElmNms(ntrA), "[", vbTextCompare) = 0 Then
                objElm = mobjDisplElm.selectSingleNode(astrAuxElmNms(ntrA))
                ' The walk stops at the first step that is missing, leaving mobjDisplElm on the
                ' deepest element that was found.
                If objElm Is Nothing Then Exit For
            Else
                strAuxElmNm = RpTransfer.rpU.PickUpFromApostrophes(astrAuxElmNms(ntrA))
                If strAuxElmNm = "" Then Exit For
                objElm = GetChildItem(mobjDisplElm, strAuxElmNm, Nothing) 'if its 'text()' then error
                If objElm Is Nothing Then Exit For
            End If
            mobjDisplElm = objElm
            blnAuxElmExist = True
        Next
On Error GoTo 0
        If mobjDisplElm Is Nothing Then Exit Function
        ' blnAuxElmExist reflects only the last step attempted. With blnToFinalNode, a walk that
        ' stopped short clears the display and returns False; without it, the partial path is
        ' accepted.
        If Not blnAuxElmExist And blnToFinalNode Then mobjDisplElm = Nothing : Exit Function
        NvgSetNewStep(mobjDisplElm)
        Return True
    End Function
#End Region

#End Region

#End Region

End Class
