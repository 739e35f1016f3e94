' Resolves the source reference written on a segment element of an XDS document into a
' "segment:document:path" string, and records intermediate forms on the element as attributes such
' as xwritten-source and xref-to-service. CreateStrSource reads the element's own source attribute
' and, when the parent is an area, the parent's written source, source, service and source-way
' attributes. It splits each with SplitSourceSyntax and then takes the own, count or
' document/service branch. Path lookups go through GetTakeFromForSource and PrepareExpression, and
' failures are reported in the shared mobjError before jumping to ERR_LABEL. Option Compare Text
' makes literal comparisons such as "own" and "count" case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvCmpSpecFuns

    ''' <summary>
    ''' Returns "" only when an error occurs before the source syntax is checked, "not-completed" on
    ''' any later failure, and otherwise the resolved source; error details are left in mobjError.
    ''' </summary>
    Public Function CreateStrSource(ByRef objSegmentElm As IXMLDOMElement) As String
        Dim arrWrittenSourceSplit() As String
        Dim stTokenSegment, stTokenOwnerSWD, stTokenOwnerDoc, stTokenRestSrc As String
        Dim stDocument, stElement, stTokenIntRefDoc As String
        Dim stTakeFromRest As String
        Dim elmIntDef As IXMLDOMElement
        Dim stOwnSrcWayForParentArea, stOwnDocForParentArea, stOwnSrv4Area, stOwnSWofArea As String
        Dim stSrcOfAreaForSvc, stDocOfVig As String
        Dim bTr As Boolean
        Dim stTxt As String

        CreateStrSource = ""

        ' An element that already has both xref-to-service and source has been resolved before, so
        ' its stored source is returned unchanged.
        If Not IsDBNull(objSegmentElm.getAttribute("xref-to-service")) And Not IsDBNull(objSegmentElm.getAttribute("source")) Then
            CreateStrSource = objSegmentElm.getAttribute("source")
            Exit Function
        End If
        ' Get the source way of the source to create

        If IsDBNull(objSegmentElm.getAttribute("source")) Then
            stTxt = ""
        Else
            stTxt = objSegmentElm.getAttribute("source")
        End If
        ' Get other source info
        If objSegmentElm.parentNode.nodeName <> "area" Then
            ' Outside an area there is no parent source way, so own:: and "none" act as neutral
            ' defaults for the split and branch tests below.
            stOwnSrcWayForParentArea = "own::"
            stOwnDocForParentArea = "own::"
            stOwnSrv4Area = "none"
            stOwnSWofArea = "none"
        Else
            stOwnSrcWayForParentArea = rpU.GetAttribute(objSegmentElm.parentNode, "xwritten-source")
            stOwnDocForParentArea = rpU.GetAttribute(objSegmentElm.parentNode, "source")
            stOwnSrv4Area = rpU.GetAttribute(objSegmentElm.parentNode, "xref-to-service")
            stOwnSWofArea = rpU.GetAttribute(objSegmentElm.parentNode, "xsource-way")
        End If
        stDocOfVig = rXdU.GetOwnerDefName(objSegmentElm, "")
        ' Exiting here returns "", because the not-completed marker has not been set yet.
        If mobjError.Number <> 0 Then GoTo ERR_LABEL
        ' Initialize source to create name
        stElement = objSegmentElm.getAttribute("name")

        ' The owner document token is only used later, when the parent's source token is own but
        ' the parent's source way is not, to fill in an empty document part.
        If stOwnSWofArea = "none" Then
            stTokenOwnerDoc = rpU.SubstrBetween(stOwnSrcWayForParentArea, ":")
            If stTokenOwnerDoc = "" Then stTokenOwnerDoc = stDocOfVig
        Else
            stTokenOwnerDoc = rXdU.GetDocumentNameFromXDSPath(stOwnSWofArea)
        End If
        ' Initialize data source

        CreateStrSource = "not-completed"
        ' Check syntax of reference to create
        If Not rpU.IsGeneralSyntaxValid(stTxt) Then
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = rpLang("CblvCmpSpecFuns", 24, 3, 1, False, "", False) & stTxt & "'."
                .Number = 41
                .ProcedureName = "CreateStrSource"
            End With
            GoTo ERR_LABEL
        End If
        ' Extract source info
        arrWrittenSourceSplit = SplitSourceSyntax(stTxt, False)
        If mobjError.Number <> 0 Then GoTo ERR_LABEL
        stTokenSegment = arrWrittenSourceSplit(0)
        stDocument = arrWrittenSourceSplit(1)
        stTokenRestSrc = arrWrittenSourceSplit(2)
        arrWrittenSourceSplit = SplitSourceSyntax(stOwnSrcWayForParentArea, False)
        If mobjError.Number <> 0 Then GoTo ERR_LABEL
        ' From here stOwnSWofArea holds the segment token of the parent's written source, no
        ' longer the xsource-way value tested above.
        stOwnSWofArea = arrWrittenSourceSplit(0)
        stTokenIntRefDoc = arrWrittenSourceSplit(1)
        stSrcOfAreaForSvc = arrWrittenSourceSplit(2)
        arrWrittenSourceSplit = SplitSourceSyntax(stOwnDocForParentArea, False)
        If mobjError.Number <> 0 Then GoTo ERR_LABEL
        stTokenOwnerSWD = arrWrittenSourceSplit(0)
        ' When the parent reads from its own document, the internal reference document becomes the
        ' element's owner definition name.
        If stOwnSWofArea = "own" Then stTokenIntRefDoc = rXdU.GetOwnerDefName(objSegmentElm, "")
        ' Check source way and suffix for own::
        If stOwnSWofArea = "own" And stTokenSegment = "" Then
            CreateStrSource = "own::"
            objSegmentElm.setAttribute("xref-to-service", "none")
            objSegmentElm.setAttribute("xwritten-source", "own::")
        ElseIf stTokenSegment = "own" Then
            CreateStrSource = "own::"
            objSegmentElm.setAttribute("xref-to-service", "none")
            objSegmentElm.setAttribute("xwritten-source", "own::")
        ElseIf stTokenSegment = "count" Then
            ' count:: sources are accepted only on element nodes.
            If objSegmentElm.nodeName <> "element" Then
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = rpLang("CblvCmpSpecFuns", 24, 7, 1, False, "", False)
                    .Number = 609
                    .ProcedureName = "CreateStrSource"
                End With
                GoTo ERR_LABEL
            End If
            CreateStrSource = "count::" & stTokenRestSrc
            ' A rest that starts with "~" is kept literally as count::rest; any other rest is
            ' compiled as an expression.
            If Left(stTokenRestSrc, 1) <> "~" Then
                objSegmentElm.setAttribute("xwritten-count", stTokenRestSrc)
                If objSegmentElm.getAttributeNode("d-type") Is Nothing Then
                    ' Without a d-type attribute, the first four characters of the prepared result
                    ' are taken as the type code and the remainder as the expression. For example,
                    ' "ABCDx+1" stores xcnt-d-type "ABCD" and keeps "x+1"; an empty result stores
                    ' an empty type and becomes "reference-missing".
                    stTokenRestSrc = PrepareExpression(stTokenRestSrc, False, True, objSegmentElm, "source (count::)", "", "", stDocOfVig, "document", False, "count-infl", False, "", True, False, False, False, False, False, "", False)
                    If mobjError.Number = 0 Then
                        objSegmentElm.setAttribute("xcnt-d-type", Left(stTokenRestSrc, 4))
                        If stTokenRestSrc <> "" Then
                            stTokenRestSrc = Right(stTokenRestSrc, Len(stTokenRestSrc) - 4)
                        Else
                            stTokenRestSrc = "reference-missing"
                        End If
                    End If
                Else
                    stTokenRestSrc = PrepareExpression(stTokenRestSrc, False, True, objSegmentElm, "source (count::)", "", "", stDocOfVig, "document", False, "count-infl", False, Left(objSegmentElm.getAttribute("d-type"), 4), False, False, False, False, False, False, "", False)
                End If
                ' Error 1000 is treated as an incomplete reference rather than a failure: the
                ' error is cleared, a stop reason is set unless one exists, and the result stays
                ' not-completed.
                If mobjError.Number = 1000 Then
                    CreateStrSource = "not-completed"
                    mobjError.Number = 0
                    If objSegmentElm.getAttributeNode("stop-reason") Is Nothing Then
                        rXdU.SetStopReason(objSegmentElm, rpLang("CblvCmpSpecFuns", 24, 4, 1, False, "", False), False, False, False)
                    End If
                    GoTo ERR_LABEL
                ElseIf mobjError.Number <> 0 Then
                    GoTo ERR_LABEL
                End If
                CreateStrSource = "count::" & stTokenRestSrc
            End If
            objSegmentElm.setAttribute("xref-to-service", "none")
            objSegmentElm.setAttribute("xwritten-source", CreateStrSource)
        Else
            ' In parent area / own_document, search the written source way at area level, select it and save it in element
            If stTokenSegment = "" Then stTokenSegment = stOwnSWofArea

            ' Build the path to interface def
            CreateStrSource = "not-completed"
            ' The lookup runs even when stDocument is empty; the check below only uses its result
            ' when a document name was written and an interface definition with that name exists.
            elmIntDef = objSegmentElm.selectSingleNode("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name='" & stDocument & "']")
            If stDocument <> "" And Not elmIntDef Is Nothing Then
                objSegmentElm.setAttribute("src-intf-ref", stDocument & ":" & stTokenRestSrc)
                ' redirect-ref is "/" plus the document name plus the take-from attribute of the
                ' service node found by converting the rest to an XDS path; an empty value means
                ' the service was not found.
                rpU.SetFullAttribute(objSegmentElm, "redirect-ref", "/" & stDocument & rpU.GetAttribute(elmIntDef.selectSingleNode("services" & rXdU.ConvertSimpRefToXDSPath(stTokenRestSrc, False)), "take-from"), False, False, 0)
                If (rpU.GetAttribute(objSegmentElm, "redirect-ref") = "") Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = rpLang("CblvCmpSpecFuns", 24, 5, 1, False, "", False) & stElement & rpLang("CblvCmpSpecFuns", 24, 5, 2, False, "", False)
                        .Number = 86
                        .ProcedureName = "CreateStrSource"
                    End With
                    GoTo ERR_LABEL
                Else
                    ' Look for area of service (xref-to-service) to create the source
                    stDocument = rpU.GetChildNdText(objSegmentElm.selectSingleNode(rXdU.XdsFinalDocRef & "[services/area[@name='" & stDocument & "' and translate(@interface,'TRUE ','true') = 'true']]"), "name")
                    objSegmentElm.setAttribute("source", stTokenSegment & ":" & stDocument & ":" & stTokenRestSrc)
                End If
            End If
            ' Parent reads from its own document: the element's own document and rest are resolved
            ' directly.
            If stOwnSWofArea = "own" Then
                ' Get the path in own document
                objSegmentElm.setAttribute("xwritten-source", stTokenSegment & ":" & stDocument & ":" & stTokenRestSrc)
                If stTokenRestSrc = "" Then
                    stTakeFromRest = ""
                    stTokenSegment = "own"
                    stDocument = ""
                Else
                    ' "#special" from GetTakeFromForSource collapses the result to own::, while an
                    ' empty take-from leaves the source not-completed.
                    stTakeFromRest = GetTakeFromForSource(objSegmentElm, stDocument, stTokenRestSrc, True, False, False)
                    If mobjError.Number <> 0 Then GoTo ERR_LABEL
                    If stTakeFromRest = "#special" Then
                        stTakeFromRest = ""
                        stTokenSegment = "own"
                        stDocument = ""
                    ElseIf stTakeFromRest = "" Then
                        CreateStrSource = "not-completed"
                        GoTo ERR_LABEL
                    End If
                End If
                CreateStrSource = stTokenSegment & ":" & stDocument & ":" & stTakeFromRest
                objSegmentElm.setAttribute("xref-to-service", stTokenRestSrc)
            Else
                ' Case not something::
                If stDocument = "" Then
                    objSegmentElm.setAttribute("xwritten-source", stTokenSegment & ":" & stTokenIntRefDoc & ":" & stTokenRestSrc)
                    If stTokenRestSrc = "" Then
                        ' An empty rest needs the parent area's service, because the path is built
                        ' from it; without one the reference is an error.
                        If stOwnSrv4Area = "none" Then
                            With mobjError
                                .ClassName = "CblvCmpSpecFuns"
                                .Description = rpLang("CblvCmpSpecFuns", 24, 6, 1, False, "", False) & stElement & rpLang("CblvCmpSpecFuns", 24, 6, 2, False, "", False)
                                .Number = 60
                                .ProcedureName = "CreateStrSource"
                            End With
                            GoTo ERR_LABEL
                        Else
                            ' The path is the parent service followed by the element name, e.g.
                            ' service "svc" and element "amount" give "svc/amount".
                            stTokenRestSrc = stOwnSrv4Area & "/" & stElement
                            stTakeFromRest = GetTakeFromForSource(objSegmentElm, stTokenIntRefDoc, stTokenRestSrc, False, False, False)
                            If mobjError.Number <> 0 Then GoTo ERR_LABEL
                            ' Unlike the other branches, "#special" is an error here instead of a
                            ' fallback to own::.
                            If stTakeFromRest = "#special" Then
                                With mobjError
                                    .ClassName = "CblvCmpSpecFuns"
                                    .Description = rpLang("CblvCmpSpecFuns", 24, 6, 1, False, "", False) & stElement & rpLang("CblvCmpSpecFuns", 24, 6, 2, False, "", False)
                                    .Number = 73
                                    .ProcedureName = "CreateStrSource"
                                End With
                                GoTo ERR_LABEL
                            ElseIf stTakeFromRest = "" Then
                                CreateStrSource = "not-completed"
                                GoTo ERR_LABEL
                            End If
                            ' Overwrites token if save in par_area exterior_doc
                            If stTokenOwnerSWD = "own" And stOwnSWofArea <> "own" And stDocument = "" Then
                                stDocument = stTokenOwnerDoc
                            End If
                            CreateStrSource = stTokenSegment & ":" & stDocument & ":" & stTakeFromRest
                            objSegmentElm.setAttribute("xref-to-service", stOwnSrv4Area & "/" & stElement)
                        End If
                    ElseIf Left(stTokenRestSrc, 2) = "/-" Then ' Interclause: special case, we must replace /- by the same path found in the parent source way
                        If stOwnSrv4Area = "none" Or stOwnSrv4Area = "" Then
                            With mobjError
                                .ClassName = "CblvCmpSpecFuns"
                                .Description = rpLang("CblvCmpSpecFuns", 24, 6, 1, False, "", False) & stElement & rpLang("CblvCmpSpecFuns", 24, 6, 2, False, "", False)
                                .Number = 69
                                .ProcedureName = "CreateStrSource"
                            End With
                            GoTo ERR_LABEL
                        End If
                        stTokenRestSrc = ReplaceDashesByNamesFromParentSourceWay(stTokenRestSrc, rXdU.ConvertSimpRefToXDSPath(stOwnSrv4Area, False), rpLang("CblvCmpSpecFuns", 24, 9, 1, False, "", False) & objSegmentElm.nodeName & ", name='" & rpU.GetAttribute(objSegmentElm, "name") & "' ")
                        stTakeFromRest = GetTakeFromForSource(objSegmentElm, stTokenIntRefDoc, stTokenRestSrc, False, False, False)
                        ' Both an error and an empty take-from exit with the not-completed result
                        ' set earlier.
                        If mobjError.Number <> 0 Or stTakeFromRest = "" Then GoTo ERR_LABEL
                        ' Overwrites token if save in par_area exterior_doc
                        If stTokenOwnerSWD = "own" And stOwnSWofArea <> "own" And stDocument = "" Then
                            stDocument = stTokenOwnerDoc
                        End If
                        CreateStrSource = stTokenSegment & ":" & stDocument & ":" & stTakeFromRest
                        objSegmentElm.setAttribute("xref-to-service", stTokenRestSrc)
                    Else
                        ' General case: the written rest is resolved in the internal reference
                        ' document, with "#special" collapsing to own::.
                        stTakeFromRest = GetTakeFromForSource(objSegmentElm, stTokenIntRefDoc, stTokenRestSrc, True, False, False)
                        If mobjError.Number <> 0 Then GoTo ERR_LABEL
                        If stTakeFromRest = "#special" Then
                            stTakeFromRest = ""
                            stTokenSegment = "own"
                            stDocument = ""
                        ElseIf stTokenRestSrc = "" Or stTakeFromRest = "" Then
                            CreateStrSource = "not-completed"
                            GoTo ERR_LABEL
                        End If
                        ' Overwrites token if save in par_area exterior_doc
                        If stTokenOwnerSWD = "own" And stOwnSWofArea <> "own" And stDocument = "" Then
                            stDocument = stTokenOwnerDoc
                        End If
                        CreateStrSource = stTokenSegment & ":" & stDocument & ":" & stTakeFromRest
                        objSegmentElm.setAttribute("xref-to-service", stTokenRestSrc)
                    End If
                Else
                    ' A document was written explicitly, so the rest is resolved against that
                    ' document.
                    objSegmentElm.setAttribute("xwritten-source", stTokenSegment & ":" & stDocument & ":" & stTokenRestSrc)
                    If stTokenRestSrc = "" Then
                        stTakeFromRest = ""
                        stTokenSegment = "own"
                        stDocument = ""
                    Else
                        ' bTr is passed to GetTakeFromForSource and tested afterwards; when it is
                        ' True the source stays not-completed.
                        stTakeFromRest = GetTakeFromForSource(objSegmentElm, stDocument, stTokenRestSrc, True, False, bTr)
                        If mobjError.Number <> 0 Then GoTo ERR_LABEL
                        If stTakeFromRest = "#special" Then
                            stTakeFromRest = ""
                            stTokenSegment = "own"
                            stDocument = ""
                        ElseIf stTokenRestSrc = "" Or bTr = True Then
                            CreateStrSource = "not-completed"
                            GoTo ERR_LABEL
                        End If
                    End If
                    ' xref-to-service keeps the unresolved rest path, while the returned string
                    ' carries the resolved take-from path.
                    CreateStrSource = stTokenSegment & ":" & stDocument & ":" & stTakeFromRest
                    objSegmentElm.setAttribute("xref-to-service", stTokenRestSrc)
                End If
            End If
        End If

' Every exit path lands here; the result is whatever CreateStrSource held at the jump, and
' mobjError tells errors apart from incomplete references.
ERR_LABEL:

    End Function

End Class
