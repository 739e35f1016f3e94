' Builds and checks the attribute strings written for segment elements of an XDS XML document: the
' group definition, source-key, source-filter, view-of-filter, pseudo-select, style, form-tab,
' custom-elements and style-of-label. Problems do not throw; the methods fill ClassName,
' Description, Number and ProcedureName on the shared mobjError and still return a value. Callers
' read mobjError.Number afterwards. The three filter-like methods hand their expression to
' PrepareExpression. When it reports error 1000 they return "Source Not Completed" and reset the
' number to 0. Option Compare Text makes every VB string comparison and Select Case in the file
' case-insensitive.
Option Compare Text

Imports MSXML2

Partial Friend Class CblvCmpSpecFuns

    ''' <summary>
    ''' Returns the group definition element for strGroupName, creating it when absent. Only two
    ''' names can be created: the one read from text entry 10,8 and the literal "system". Any other
    ''' unknown name records error 45 and returns Nothing, so callers must test the result.
    ''' </summary>
    Public Function CheckOrAddGroupDef(ByRef strGroupName As String, ByRef objAnySegmentElm As MSXML2.IXMLDOMElement) As IXMLDOMElement
        Dim myGroupDefElmList As MSXML2.IXMLDOMNodeList
        Dim myGroupDefElm As MSXML2.IXMLDOMElement
        ' The XPath is absolute, so any element of the document works as the context node, and [1]
        ' keeps the first match. XPath compares the name case-sensitively, unlike the Select Case
        ' below, which Option Compare Text makes case-insensitive.
        myGroupDefElm = objAnySegmentElm.selectSingleNode("/XDS/Group_Definitions//DocGroup[@name='" & strGroupName & "'][1]")
        If myGroupDefElm Is Nothing Then
            Select Case strGroupName
                Case RpTransfer.rpLang("CblvCmpDocumentDefs", 10, 8, 1, False, "", False)
                    ' The new DocGroup goes under /XDS/Group_Definitions. Its name attribute comes
                    ' from text entry 10,9 rather than from strGroupName, so a later lookup with
                    ' strGroupName finds it only when both entries hold the same text.
                    myGroupDefElm = RpTransfer.rpU.InsertElm _
                        (
                         objAnySegmentElm.selectSingleNode("/XDS/Group_Definitions"),
                         "DocGroup",
                         False,
                         Nothing,
                         "",
                         False
                         )
                    myGroupDefElm.setAttribute("name", RpTransfer.rpLang("CblvCmpDocumentDefs", 10, 9, 1, False, "", False))
                    myGroupDefElm.setAttribute("label", RpTransfer.rpLang("CblvCmpDocumentDefs", 10, 10, 1, False, "", False))
                    myGroupDefElm.setAttribute("descr", RpTransfer.rpLang("CblvCmpDocumentDefs", 10, 11, 1, False, "", False))
                Case "system"
                    myGroupDefElm = RpTransfer.rpU.InsertElm _
                        (objAnySegmentElm.selectSingleNode("/XDS/Group_Definitions"),
                         "DocGroup",
                         False,
                         Nothing,
                         "",
                         False
                        )
                    myGroupDefElm.setAttribute("name", "system")
                    myGroupDefElm.setAttribute("label", RpTransfer.rpLang("CblvCmpDocumentDefs", 10, 12, 1, False, "", False))
                    myGroupDefElm.setAttribute("descr", RpTransfer.rpLang("CblvCmpDocumentDefs", 10, 13, 1, False, "", False))
                Case Else
                    With mobjError
                        .ClassName = "CblvCmpDocumentDefs"
                        ' IIf evaluates both branches, so GetChildNdText and GetAttribute are both
                        ' called. The message names a DocumentDef by its child <name> text and any
                        ' other segment by its name attribute.
                        .Description = RpTransfer.rpLang("CblvCmpDocumentDefs", 10, 14, 1, False, "", False) + IIf(objAnySegmentElm.nodeName = "DocumentDef", RpTransfer.rpU.GetChildNdText(objAnySegmentElm, "name"), RpTransfer.rpU.GetAttribute(objAnySegmentElm, "name")) _
                                        + RpTransfer.rpLang("CblvCmpDocumentDefs", 10, 14, 2, False, "", False) + strGroupName _
                                        + RpTransfer.rpLang("CblvCmpDocumentDefs", 10, 14, 3, False, "", False)
                        .Number = 45
                        .ProcedureName = "CheckGroupParam"
                        ' Reference stores where the segment sits in the XDS, so the error can be
                        ' located.
                        .Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objAnySegmentElm)
                    End With
            End Select
        Else
        End If
        ' Holds the existing group, the newly inserted one, or Nothing after the error branch.
        Return myGroupDefElm
    End Function


#Region "Set general Atributes"

    'CreateStrSourceKey
    ''' <summary>
    ''' Create string source-key attribute
    ''' </summary>
    ''' <returns>string source-key attribute</returns>
    ''' <remarks>Function checks validation of source-key 
    ''' attr and return it as string</remarks>
    Public Function CreateStrSourceKey(ByRef objSegmentNode As IXMLDOMNode) As String
        ' Validates the segment's source-key and returns it trimmed. On a validation failure it
        ' returns the key as it stands, with the error recorded. Only after validation does it
        ' look at the parent and grandparent. A segment whose grandparent is <services> and whose
        ' parent has take-from="#special" may get its key replaced by a reference to the parent's
        ' first child segment.
        Dim strSegmentType As String
        Dim strSegmentSource As String
        Dim strSourceKey As String
        Dim booInAncestorCoCont As Boolean
        Dim booInAncestorCoSvc As Boolean
        Dim strDefSegment As String
        Dim objCoParentElm As MSXML2.IXMLDOMElement
        Dim objDefElm As MSXML2.IXMLDOMElement
        Dim objCoSegmentElm As MSXML2.IXMLDOMElement

        strSegmentType = ""
        ' Implicit narrowing from node to element; a non-element node would fail here at run time.
        objDefElm = objSegmentNode
        'source-key
        strSourceKey = Trim(RpTransfer.rpU.GetAttribute(objDefElm, "source-key"))
        ' An empty or whitespace-only key skips all validation and reaches the services handling
        ' with "".
        If strSourceKey <> "" Then
            strSourceKey = Trim(RpTransfer.rpU.GetAttribute(objDefElm, "source-key"))
            'Find type of element for segment node
            If objSegmentNode.selectSingleNode("ancestor::content") IsNot Nothing Then
                strSegmentType = "content"
            Else
                If objSegmentNode.selectSingleNode("ancestor::services") IsNot Nothing Then
                    strSegmentType = "services"
                Else
                    strSegmentType = "other"
                End If
            End If
            'check correctness of form of source-key
            If Left(strSourceKey, 1) <> "." And strSourceKey <> "" Then
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 5, 1, False, "", False) & strSourceKey _
                        & RpTransfer.rpLang("CblvCmpSpecFuns", 26, 5, 2, False, "", False)
                    .Number = 37
                    .ProcedureName = "CreateStrSourceKey"
                End With
                CreateStrSourceKey = strSourceKey
                Exit Function
            Else
                'check correctness of source-key attribute
                On Error Resume Next
                objCoSegmentElm = objDefElm.selectSingleNode _
                           (RpTransfer.rXdU.ConvertReferenceToXDSPath(strSourceKey, False, False))
                On Error GoTo 0
                If objCoSegmentElm Is Nothing Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 6, 1, False, "", False) & strSourceKey _
                            & RpTransfer.rpLang("CblvCmpSpecFuns", 26, 6, 2, False, "", False) & "source-key" _
                            & RpTransfer.rpLang("CblvCmpSpecFuns", 26, 6, 3, False, "", False)
                        .Number = 1000
                        .ProcedureName = "CreateStrSourceKey"
                    End With
                    CreateStrSourceKey = strSourceKey
                    Exit Function
                Else
                    'get segment type of Cosource-key seg
                    booInAncestorCoCont = strSegmentType = "content"
                    If booInAncestorCoCont And _
                       LCase(Trim(RpTransfer.rpU.SubstrBefore(RpTransfer.rpU.GetAttribute _
                                             (objCoSegmentElm, "source"), ":"))) _
                                <> LCase(Trim(RpTransfer.rpU.SubstrBefore _
                                    (RpTransfer.rpU.GetAttribute(objDefElm, "source"), ":"))) Then
                        With mobjError
                            .ClassName = "CblvCmpSpecFuns"
                            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 7, 1, False, "", False) & strSourceKey _
                                    & RpTransfer.rpLang("CblvCmpSpecFuns", 26, 7, 2, False, "", False)
                            .Number = 444
                            .ProcedureName = "CreateStrSourceKey"
                        End With
                        CreateStrSourceKey = strSourceKey
                        Exit Function
                    End If
                End If
            End If
        End If
        'sourceKey check end
        objCoParentElm = objSegmentNode.parentNode
        If objCoParentElm.parentNode.nodeName <> "services" Then
            'strSourceKey added in Pass 3
            CreateStrSourceKey = Trim(strSourceKey)
            Exit Function
        End If
        ' MSXML returns DBNull for a missing attribute, so a parent without take-from keeps the
        ' validated key.
        If IsDBNull(objCoParentElm.getAttribute("take-from")) Then
            CreateStrSourceKey = Trim(strSourceKey)
            Exit Function
        Else
            '#Special available only for services segments
            If objCoParentElm.getAttribute("take-from") = "#special" Then
                booInAncestorCoSvc = True
            Else
                booInAncestorCoSvc = False
            End If
            ' With "#special", the first child segment of the parent wins. No child segment keeps
            ' the key, and this segment being the first child keeps its own key. Otherwise the
            ' result becomes "../" plus that child's name and the key is discarded. For example, a
            ' first child "Header" and this segment "Line" give "../Header".
            If booInAncestorCoSvc Then
                '#take-special   CoParent=<services>
                strDefSegment = RpTransfer.rXdU.GetNameOfFirstChildSegment(objCoParentElm, False)
                Select Case strDefSegment
                    Case ""
                        CreateStrSourceKey = Trim(strSourceKey)
                    Case objDefElm.getAttribute("name")
                        CreateStrSourceKey = strSourceKey
                    Case Else
                        CreateStrSourceKey = "../" & strDefSegment
                End Select
            Else
                CreateStrSourceKey = Trim(strSourceKey)
                Exit Function
            End If
        End If
    End Function

    ' CreateStrSourceFilter
    ''' <summary>
    ''' Create string source-filter attribute
    ''' </summary>
    ''' <param name="objSegmentElm"> Segment node</param>
    ''' <returns>string source-filter attribute</returns>
    ''' <remarks>Function checks validation of source-filter 
    ''' attr and return it as string</remarks>
    Public Function CreateStrSourceFilter(ByRef objSegmentElm As MSXML2.IXMLDOMElement, Optional ByRef blnInViewDoc As Boolean = False) As String

        ' Returns the source-filter ready for output. A missing attribute, or an xwritten-source
        ' whose part before ":" is "own", gives "". An empty or "~"-prefixed filter passes through
        ' as it stands. Anything else is compiled by PrepareExpression as a boolean against the
        ' source taken from xwritten-source.
        Dim strSource As String
        Dim strSourceFilter As String

        If IsDBNull(objSegmentElm.getAttribute("source-filter")) Then
            CreateStrSourceFilter = ""
            Exit Function
        End If

        If RpTransfer.rpU.SubstrBefore _
            (objSegmentElm.getAttribute("xwritten-source"), ":") = "own" Then
            CreateStrSourceFilter = ""
            Exit Function
        End If

        strSourceFilter = RpTransfer.rpU.GetAttribute(objSegmentElm, "source-filter")
        ' "~"-prefixed filters are not compiled. In view-doc mode LocalRefsCheck must accept them,
        ' else the result is "Source Not Completed".
        If strSourceFilter = "" Or Left(strSourceFilter, 1) = "~" Then
            If blnInViewDoc Then
                If LocalRefsCheck(strSourceFilter, objSegmentElm, "source-filter") = False Then
                    CreateStrSourceFilter = "Source Not Completed"
                    Exit Function
                End If
                CreateStrSourceFilter = strSourceFilter
            Else
                CreateStrSourceFilter = strSourceFilter
            End If
        Else
            strSource = RpTransfer.rpU.SubstrBetween _
                        (objSegmentElm.getAttribute("xwritten-source"), ":")
            ' An empty source records error 80. The "" set here is then overwritten by
            ' PrepareExpression's result.
            If strSource = "" Then
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 8, 1, False, "", False)
                    .Number = 80
                    .ProcedureName = "CreateStrSourceFilter"
                End With
                CreateStrSourceFilter = ""
            End If
            'pass 2 - in view-doc
            CreateStrSourceFilter = PrepareExpression _
                                        (strSourceFilter, True, True, objSegmentElm, "source-filter", strSource, "", "",
                                         "document", False, "", False, "boolean", False, False, False, True, False, False, "", False)
            ' Error 1000 is turned into the "Source Not Completed" marker and cleared so later
            ' processing continues. Any other error returns the raw attribute and leaves mobjError
            ' set for the caller.
            If mobjError.Number = 1000 Then
                CreateStrSourceFilter = "Source Not Completed"
                mobjError.Number = 0
            Else
                If mobjError.Number <> 0 Then
                    CreateStrSourceFilter = RpTransfer.rpU.GetAttribute(objSegmentElm, "source-filter")
                ElseIf RpTransfer.rpU.GetAttribute(objSegmentElm, "redirect-ref") <> _
                    "" Then
                    'if element has redirect-ref - it is save to this attr
                    strSourceFilter = PrepareExpression _
                                            (strSourceFilter, True, True, objSegmentElm, _
                                             "source-filter", strSource, "", "", "document", False, "", False, "boolean", False, _
                                              False, True, True, False, False, "", False)
                    If mobjError.Number = 1000 Then
                        CreateStrSourceFilter = "Source Not Completed"
                        mobjError.Number = 0
                    ElseIf mobjError.Number <> 0 Then
                        CreateStrSourceFilter = RpTransfer.rpU.GetAttribute(objSegmentElm, "source-filter")
                    Else
                        'for redirect-to segments strSourceFilter saved to
                        'Interface elm and to real elm - create xsl procedures
                        'for filtation redirected segments
                        objSegmentElm.setAttribute("source-filter-intf", strSourceFilter)
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Create string view-of-filter attribute
    ''' </summary>
    ''' <param name="objSegmentElm"> Segment node</param>
    ''' <remarks>Function checks validation of view-of-filter 
    ''' attr and return it as string</remarks>
    Public Function CreateStrViewOfFilter _
                (ByRef objSegmentElm As MSXML2.IXMLDOMElement, strDbDocNm As String) As String

        ' Works like CreateStrSourceFilter, except that the source is the database document name
        ' passed in rather than one read from xwritten-source. A missing attribute or an empty
        ' strDbDocNm gives "".
        Dim strViewOfFilter As String

        If IsDBNull(objSegmentElm.getAttribute("view-of-filter")) _
           Or strDbDocNm = "" Then
            CreateStrViewOfFilter = ""
            Exit Function
        End If

        strViewOfFilter = RpTransfer.rpU.GetAttribute(objSegmentElm, "view-of-filter")
        If strViewOfFilter = "" Or Left(strViewOfFilter, 1) = "~" Then
            CreateStrViewOfFilter = strViewOfFilter
        Else
            'else expression prepared and checked in CheckAllViewOf
            'pass2
            CreateStrViewOfFilter = PrepareExpression _
                                    (strViewOfFilter, True, True, objSegmentElm, _
                                     "view-of-filter", strDbDocNm, "", "", "document", False, "", False, "boolean", False, False, False, True, False, False, "", False)
            ' Same error mapping as the source-filter: 1000 becomes the cleared "Source Not
            ' Completed" marker, and other errors fall back to the raw attribute.
            If mobjError.Number = 1000 Then
                CreateStrViewOfFilter = "Source Not Completed"
                mobjError.Number = 0
            ElseIf mobjError.Number <> 0 Then
                CreateStrViewOfFilter = RpTransfer.rpU.GetAttribute(objSegmentElm, "view-of-filter")
            End If
        End If

    End Function

    ''' <summary>
    ''' Create string pseudo-select attribute
    ''' </summary>
    ''' <param name="objSegmentElm"> Segment node</param>
    ''' <returns>string pseudo-select attribute</returns>
    ''' <remarks>Function checks validation of pseudo-select 
    ''' attr and return it as string</remarks>
    Public Function CreateStrPseudoSelect _
                    (ByRef objSegmentElm As MSXML2.IXMLDOMElement, ByRef strPseudoParams As String) As String
        ' Prepares pseudo-select against the source taken from xwritten-pseudo-source. The skip
        ' prefix here is "none", and strPseudoParams is passed to PrepareExpression as its
        ' twentieth argument. An empty or "~"-prefixed value passes through uncompiled.
        Dim strSource As String
        Dim strPseudoSelect As String

        If IsDBNull(objSegmentElm.getAttribute("pseudo-select")) Then
            CreateStrPseudoSelect = ""
            Exit Function
        End If

        If RpTransfer.rpU.SubstrBefore _
            (objSegmentElm.getAttribute("xwritten-pseudo-source"), ":") = "none" Then
            CreateStrPseudoSelect = ""
            Exit Function
        End If

        strPseudoSelect = RpTransfer.rpU.GetAttribute(objSegmentElm, "pseudo-select")
        If strPseudoSelect = "" Or Left(strPseudoSelect, 1) = "~" Then
            CreateStrPseudoSelect = strPseudoSelect
        Else
            strSource = RpTransfer.rpU.SubstrBetween _
                        (objSegmentElm.getAttribute("xwritten-pseudo-source"), ":")
            ' An empty source records error 383. The "" set here is then overwritten by the
            ' PrepareExpression result below.
            If strSource = "" Then
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 9, 1, False, "", False)
                    .Number = 383
                    .ProcedureName = "CreateStrPseudoSelect"
                End With
                CreateStrPseudoSelect = ""
            End If
            'pass 2 - in view-doc
            CreateStrPseudoSelect = PrepareExpression _
                                    (strPseudoSelect, True, True, objSegmentElm, "pseudo-select", strSource, "", "", _
                            "document", False, "", False, "boolean", False, False, False, True, False, False, strPseudoParams, False)
            If mobjError.Number = 1000 Then
                CreateStrPseudoSelect = "Source Not Completed"
                mobjError.Number = 0
            ElseIf mobjError.Number <> 0 Then
                CreateStrPseudoSelect = RpTransfer.rpU.GetAttribute(objSegmentElm, "pseudo-select")
            End If
        End If

    End Function


    ''' <summary>
    ''' Create string style attribute
    ''' </summary>
    ''' <param name="strSegmentAttribute">string segment attribute</param>
    ''' <param name="strSourceAttribute">string source attribute</param>
    ''' <returns>string-type style attribute</returns>
    ''' <remarks>Function checks validation of "style"
    ''' attribute - </remarks>
    Public Function CreateStrStyle _
            (ByRef strSegmentAttribute As String,
             Optional ByRef strSourceAttribute As String = "") As String
        ' The segment's own value wins over the source value. For example ("", "bold") gives
        ' "bold", ("italic", "bold") gives "italic", and both empty give "".
        Dim strReturn As String

        strReturn = ""
        ' Being ByRef, a Nothing argument is replaced by "" in the caller's variable as well.
        If IsNothing(strSourceAttribute) Then
            strSourceAttribute = ""
        End If
        If strSegmentAttribute <> "" Then
            strReturn = strSegmentAttribute
        ElseIf strSourceAttribute <> "" Then
            strReturn = strSourceAttribute
        Else
        End If
        CreateStrStyle = strReturn
    End Function

    ''' <summary>
    ''' Create string-type form-tab attribute
    ''' </summary>
    ''' <param name="strSegmentAttribute"> segment attribute</param>
    ''' <returns>string-type form-tab attribute</returns>
    ''' <remarks>Function checks validation of "form-tab"
    ''' attribute - enumeration (header, footer)</remarks>
    Public Function CreateStrFormTab _
            (ByRef strSegmentAttribute As String) As String

        ' The returned value is trimmed and lowercased. The Select below tests that same
        ' trimmed value.
        CreateStrFormTab = Trim(LCase(strSegmentAttribute))
        If CreateStrFormTab = "" Then
            Exit Function
        Else
            ' Allowed values are header, footer and any value equal to its own round trip through
            ' ConvStrToLng and CStr. Anything else records error 725, yet the lowered value is
            ' still returned.
            Select Case CreateStrFormTab
                Case "footer", "header"
                Case CStr(RpTransfer.rpU.ConvStrToLng(CreateStrFormTab))
                Case Else
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 44, 2, 1, False, "", False)
                        .Number = 725
                        .ProcedureName = "CreateStrFormTab"
                    End With
            End Select
        End If

    End Function

    ''' <summary>
    ''' Create string-type custom-elements attribute
    ''' </summary>
    ''' <param name="strSegmentAttribute"> segment attribute</param>
    ''' <returns>string-type custo-elements attribute</returns>
    ''' <remarks>Function checks validation of "custom-elements"
    ''' attribute - boolean </remarks>
    Public Function CreateStrCustomElems _
            (ByRef strSegmentAttribute As String) As String

        ' Normalizes a boolean-like value. For example " Yes " gives "true", "no" or "FALSE" gives
        ' "", and "true" stays.
        CreateStrCustomElems = Trim(LCase(strSegmentAttribute))
        If CreateStrCustomElems = "" Then
            Exit Function
        Else
            Select Case CreateStrCustomElems
                Case "true"
                Case "yes"
                    CreateStrCustomElems = "true"
                Case "no", "false"
                    CreateStrCustomElems = ""
                Case Else
                    ' Other values are checked on the original, untrimmed argument against its
                    ' ConvStrToLng round trip. A mismatch records error 726, but the trimmed,
                    ' lowered text is still returned.
                    If strSegmentAttribute <> _
                        CStr(RpTransfer.rpU.ConvStrToLng(strSegmentAttribute)) Then
                        With mobjError
                            .ClassName = "CblvCmpSpecFuns"
                            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 44, 5, 1, False, "", False) & strSegmentAttribute _
                                & RpTransfer.rpLang("CblvCmpSpecFuns", 44, 5, 2, False, "", False)
                            .Number = 726
                            .ProcedureName = "CreateStrCustomElems"
                        End With
                    End If
            End Select
        End If
    End Function


    ''' <summary>
    ''' Create string style-of-label attribute
    ''' </summary>
    ''' <param name="strSegmentAttribute">string segment attribute</param>
    ''' <param name="strSourceAttribute">string source attribute</param>
    ''' <returns>string-type style-of-label  attribute</returns>
    ''' <remarks>Function checks validation of "style-of-label"
    ''' attribute - strings </remarks>
    Public Function CreateStrStyleOfLabel _
            (ByRef strSegmentAttribute As String,
             Optional ByRef strSourceAttribute As String = "") As String
        ' Unlike CreateStrStyle, the result is the segment's value alone, or "" when that is
        ' empty.
        Dim strReturn As String

        strReturn = ""
        If IsNothing(strSourceAttribute) Then
            strSourceAttribute = ""
        End If
        If strSegmentAttribute <> "" Then
            strReturn = strSegmentAttribute
        Else
        End If
        CreateStrStyleOfLabel = strReturn
    End Function

    ' --------------------------------------------------------------------
#End Region

End Class
