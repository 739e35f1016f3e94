Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class CblvCmpSpecFuns

    ''' <summary>
    ''' Returns "way:source:expression", "count::n" or "none::". It returns "not-completed" when a
    ''' takefrom expression cannot be resolved, and "" when the owner lookup fails. It also writes
    ''' xwritten-pseudo-source and xref-to-pservice on the element, and on some paths
    ''' pseudo-area-no, pseudo-subarea-no, xwritten-pcount and source.
    ''' </summary>
    Public Function CreateStrPsSource(ByRef objSegmentElm As MSXML2.IXMLDOMElement, Optional ByVal strPseudoParams As String = "") As String

        ' Provides switchboard logic for all the options under "Source".
        ' strPseudoParams will contain the pseudo-source in following format: "pseudu-source-way::source::takefrom"
        ' Records generated in strings contained in the callStck, are parsed in creator.

        Dim arrSourceSyntax() As String, strSelectWay As String, strSource As String, strTakeFrom As String, strOwnDefaultSource As String
        Dim strDefaultSource As String, strParentSource As String
        Dim strParentWay As String, strParentDefSource As String
        Dim strParentXrf As String, strParentPsCopy As String, strDefParentWay As String
        Dim strPrntOfArea As String, strPseudoSource As String, strParentDefWay As String, strPsExpression As String

        'Default value
        CreateStrPsSource = ""

        ' When both attributes exist, the raw pseudo-source attribute is returned and nothing is
        ' rewritten. This method writes xref-to-pservice itself, so after such a run a repeat call
        ' on an element that has a pseudo-source attribute returns that attribute, not the
        ' computed value.
        If Not IsDBNull(objSegmentElm.getAttribute("xref-to-pservice")) And Not IsDBNull(objSegmentElm.getAttribute("pseudo-source")) Then
            CreateStrPsSource = CStr(objSegmentElm.getAttribute("pseudo-source"))
            GoTo clsProcExit
        End If

        ' MSXML returns a missing attribute as Null, seen here as DBNull, and it is treated as an
        ' empty pseudo-source.
        If IsDBNull(objSegmentElm.getAttribute("pseudo-source")) Then
            strPseudoSource = ""
        Else
            strPseudoSource = CStr(objSegmentElm.getAttribute("pseudo-source"))
        End If

        ' A parent that is not an area gets sentinel values, so the splits and "none" tests below
        ' treat it as having no selection.
        If objSegmentElm.parentNode.nodeName <> "area" Then
            strPrntOfArea = "none::"
            strParentDefSource = "none::"
            strParentXrf = "none"
            strParentWay = "none"
        Else
            strPrntOfArea = rpU.GetAttribute(CType(objSegmentElm.parentNode, MSXML2.IXMLDOMElement), "xwritten-pseudo-source")
            strParentDefSource = rpU.GetAttribute(CType(objSegmentElm.parentNode, MSXML2.IXMLDOMElement), "pseudo-source")
            strParentXrf = rpU.GetAttribute(CType(objSegmentElm.parentNode, MSXML2.IXMLDOMElement), "xref-to-pservice")
            strParentWay = rpU.GetAttribute(CType(objSegmentElm.parentNode, MSXML2.IXMLDOMElement), "xpsource-way")
        End If
        strDefaultSource = rXdU.GetOwnerDefName(objSegmentElm, "")
        ' Callees report failures only through mobjError.Number. Each call is followed by a check
        ' like this, so a failure stops here and the return value is left as it stands.
        If Not (mobjError.Number = 0) Then
            GoTo clsProcExit
        End If
        strOwnDefaultSource = CStr(objSegmentElm.getAttribute("name"))

        ' strParentWay still holds the parent's raw xpsource-way attribute here. The splits below
        ' overwrite it with the way parsed from the parent's xwritten-pseudo-source, so this step
        ' must stay before them.
        If strParentWay = "none" Then
            strDefParentWay = strDefaultSource
        Else
            strDefParentWay = rXdU.GetDocumentNameFromXDSPath(strParentWay)
        End If

        'Pseudo-source syntax is computed in two steps for the current element
        'First step is get syntax for the current element
        'Syntax for pseudo-source is:
        ' "::" - or "pseudo-way::source::takefrom": like for XML def: "pseudo-way(select-count)::source:att(takefrom)" where
        '       takefrom is missing in case of count/select
        '       pseudo-way is e.g. "down-dependent" or "down-free" etc.
        '       source: source of service path
        'Second  step: select the element
        'Syntax is e.g. "adStDs/editor/employee"  or "" if element not selected.

        'Second step is get selection for the element if one exists
        ' - for the segment element from its owner definition, like "document;price;segment" (document;title;catalog.prc) for catalog.prc::title
        'This must be computed since the select rules may not be given for all ietms
        'Ie see if table is default one for the current document and then set the selection rest of values like price and segment above
        ' - for area: if xref-to-pservice not given but "pseudo-source" given
        '   Ie. try to find here simultaneously
        '   pseudo-source and xref-to-pservice when area is not default element only.
        '   In this situation "pseudo-source" gives the answer
        ' - for segment takefrom:
        '        - if action is copy
        '        - if action is select or count
        '        'using the Xpath-literal syntax. Items in Xpath expression are
        '        'separated with "/". Otherwise takefrom is converted from the old
        '        'to Xpath-literal syntax.
        '    - if takefrom is above the owner table then the "source" attribute has one
        '      value more than takefrom expression has items.
        '    - if takefrom is selected from the owner table then source and takefrom
        '      expressions have equal number of items and "xwritten-pseudo-source"
        '      doesn't have the "takefrom" item.
        '    - if takefrom is selected with root tag then "source" has empty string as
        '      last value.
        '    - copy actions are special case when action is select but takefrom must
        '      written to the 3rd item (after source) of "source". Copy actions are
        '      determined by "copy" attribute.
        '    Takefrom is stored to "xref-to-pservice" attribute.

        ' Pseudo-source syntax for the current segment element e.g:
        '   none::
        '   select:pp_text/pp_paragraph:pp_map_text
        '   select:-text/-paragraph/:pp_map_text
        '   deselect:pp_text/-bargraf/:

        ' Examples of "source" attribute:
        '   own::prices/price (leading double-slash is a problem)
        '   bound:base.rep:store/calc/statistics
        '   bound:base.rep:store
        '   none:::base.rep:store/calc/statistics

        CreateStrPsSource = "not-completed"

        ' ..................START OF SYNTAX SPLITS .......................................................

        'Separate the possible selection logic parts from the syntax
        '  syntax is e.g. "select:catalog/price/segment"  or "" if element not selected.

        If Not rpU.IsGeneralSyntaxValid(strPseudoSource) Then
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                ' The rejected string is appended to the localized message.
                .Description = rpLang("CblvCmpSpecFuns", 23, 4, 1, False, "", False) & strPseudoSource & "'."
                .Number = 44
                .ProcedureName = "CreateStrPsSource"
                GoTo clsProcExit
            End With
        End If
        'Separate the possible selection logic parts from the syntax
        arrSourceSyntax = SplitSourceSyntax(strPseudoSource, True)
        If Not (mobjError.Number = 0) Then
            GoTo clsProcExit
        End If

        ' Indexes 0 to 2 are read without a bound check, so the split must return at least three
        ' items even for "none::" or "".
        strSelectWay = arrSourceSyntax(0)
        strSource = arrSourceSyntax(1)
        strTakeFrom = arrSourceSyntax(2)

        arrSourceSyntax = SplitSourceSyntax(strPrntOfArea, True)
        If Not (mobjError.Number = 0) Then
            GoTo clsProcExit
        End If
        strParentWay = arrSourceSyntax(0)
        strParentSource = arrSourceSyntax(1)
        strParentPsCopy = arrSourceSyntax(2)

        ' Only the way part of the parent's own pseudo-source is used.
        arrSourceSyntax = SplitSourceSyntax(strParentDefSource, True)
        If Not (mobjError.Number = 0) Then
            GoTo clsProcExit
        End If
        strParentDefWay = arrSourceSyntax(0)

        ' With no parent way, the parent source falls back to the owner definition name.
        If strParentWay = "none" Then
            strParentSource = rXdU.GetOwnerDefName(objSegmentElm, "")
        End If

        ' ..................END OF SYNTAX SPLITS .......................................................

        If (strSelectWay = "") And (strSource <> "") And (strTakeFrom <> "") Then strSelectWay = "select"

        'Check if element is selected.
        If (strParentWay = "none") And ((strSelectWay = "") Or (strSelectWay = "none")) Then
            ' Reached when neither the element nor its parent selects. An empty way has already
            ' been promoted to "select" when both source and takefrom were given. The attributes
            ' are written before the error, so an "element" node keeps them along with error 380.
            CreateStrPsSource = "none::"
            objSegmentElm.setAttribute("xref-to-pservice", "none")
            objSegmentElm.setAttribute("xwritten-pseudo-source", "none::")
            If objSegmentElm.nodeName = "element" Then
                'Element can not be removed.
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = rpLang("CblvCmpSpecFuns", 23, 5, 1, False, "", False)
                    .Number = 380
                    .ProcedureName = "CreateStrPsSource"
                    GoTo clsProcExit
                End With
            End If
            GoTo clsProcExit
        End If

        If strSelectWay = "count" Then
            'Select by count.  Number is given in initialized strTakeFrom.
            CreateStrPsSource = "count::" & strTakeFrom
            ' A count starting with "~" skips expression preparation and the pcount and source
            ' attributes. It is returned and written exactly as given.
            If Left(strTakeFrom, 1) <> "~" Then
                'Write pcount attribute
                objSegmentElm.setAttribute("xwritten-pcount", strTakeFrom)
                'Initialize source with "own"
                objSegmentElm.setAttribute("source", "own::")
                ' When a d-type attribute exists, only its first four characters are passed, e.g.
                ' "abcdefgh" gives "abcd". Without it an empty string is passed.
                If objSegmentElm.getAttributeNode("d-type") Is Nothing Then
                    strTakeFrom = PrepareExpression(strTakeFrom, False, True, objSegmentElm _
                                                  , "pseudo-source (count::)" _
                                                  , "" _
                                                  , "" _
                                                  , strDefaultSource _
                                                  , "document" _
                                                  , False _
                                                  , "appear-infl", False _
                                                  , "", True, False, False, False, False, False, strPseudoParams, True)
                Else
                    strTakeFrom = PrepareExpression(strTakeFrom, False, True, objSegmentElm _
                                                  , "pseudo-source (count::)" _
                                                  , "" _
                                                  , "" _
                                                  , strDefaultSource _
                                                  , "document" _
                                                  , False _
                                                  , "appear-infl", False _
                                                  , Left(CStr(objSegmentElm.getAttribute("d-type")), 4), False, False, False, False, False, False, strPseudoParams, True)
                End If
                ' Error 1000 is cleared and turned into a stop-reason, and a stop-reason already
                ' on the element is kept. xwritten-pcount and source have already been written
                ' when this exits. Any other error stays set for the caller.
                If mobjError.Number = 1000 Then
                    'Note. This error probably not exists in
                    'the compiling phase. If it exists the design is something
                    ' like "count::" & PP-function(something).
                    CreateStrPsSource = "not-completed"
                    mobjError.Number = 0
                    If objSegmentElm.getAttributeNode("stop-reason") Is Nothing Then
                        rXdU.SetStopReason(objSegmentElm, rpLang("CblvCmpSpecFuns", 23, 6, 1, False, "", False), False, False, False)
                    End If
                    GoTo clsProcExit
                ElseIf mobjError.Number <> 0 Then
                    'Error processed on higher level.
                    GoTo clsProcExit
                End If
                CreateStrPsSource = "count::" & strTakeFrom
            End If
            'For the current element write the xref-to-pservice attribute
            objSegmentElm.setAttribute("xref-to-pservice", "none")
            ' For a normal count this is the prepared expression, while xwritten-pcount keeps the
            ' raw count.
            objSegmentElm.setAttribute("xwritten-pseudo-source", CreateStrPsSource)
        Else
            ' An element without its own way inherits the way from the parent's written
            ' pseudo-source.
            If strSelectWay = "" Then strSelectWay = strParentWay

            'Initialize return parameter
            CreateStrPsSource = "not-completed"
            If strParentWay = "none" Then
                'If element is segment that is included in some other table, then
                'it is copy action and the father table/cpypage is the part of
                'the source. For area we haven't unambiguous decision how we have to
                'do. Here we decide that source is "own".
                'Examples of final values of strSource field in these cases:
                '    "own::" for areas and
                '    "own::store/order" for segments.
                objSegmentElm.setAttribute("xwritten-pseudo-source", strSelectWay & ":" & strSource & ":" & strTakeFrom)
                ' A new area and subarea number is drawn on every pass through here, even if a
                ' later step fails, so the counters in rpCompleting advance regardless.
                objSegmentElm.setAttribute("pseudo-area-no", CStr(rpCompleting.GetNewPseudoAreaNo()))
                objSegmentElm.setAttribute("pseudo-subarea-no", CStr(rpCompleting.GetNewPseudoSubAreaNo()))

                'At the moment the segment is always selectable
                If strTakeFrom = "" Then
                    'If the default select way is bound and strTakeFrom is empty, then
                    'all rows are selected. Select option all is same thing as no select way.
                    strPsExpression = ""
                    ' An empty takefrom means all rows, so the return becomes "none::".
                    ' xwritten-pseudo-source keeps the way and source written above, and
                    ' xref-to-pservice is set to "".
                    strSelectWay = "none"
                    strSource = ""
                Else
                    strPsExpression = GetTakeFromForSource(objSegmentElm, strSource, strTakeFrom, True, strSelectWay = "bound", False)
                    'Error has occured in the called function.
                    If mobjError.Number <> 0 Then GoTo clsProcExit
                    ' Error 384 is recorded without leaving. The return value and xref-to-pservice
                    ' are therefore still written, with "#special" as the expression.
                    If strPsExpression = "#special" Then
                        With mobjError
                            .ClassName = "CblvCmpSpecFuns"
                            .Description = rpLang("CblvCmpSpecFuns", 23, 7, 1, False, "", False)
                            .Number = 384
                            .ProcedureName = "CreateStrPsSource"
                        End With
                    ElseIf strPsExpression = "" Then
                        'execution excluded
                        CreateStrPsSource = "not-completed"
                        GoTo clsProcExit
                    End If
                End If
                CreateStrPsSource = strSelectWay & ":" & strSource & ":" & strPsExpression
                'For the current element write the xref-to-pservice attribute
                objSegmentElm.setAttribute("xref-to-pservice", strTakeFrom)
            Else
                'Add also the syntax. In areas there are logic to solve
                '  is there all needed or only some of needed fields given at the
                '  moment...
                If strSource = "" Then
                    objSegmentElm.setAttribute("xwritten-pseudo-source", strSelectWay & ":" & strParentSource & ":" & strTakeFrom)
                    ' The area number is copied from the parent area and no subarea number is
                    ' written. All segments under one area share it.
                    objSegmentElm.setAttribute("pseudo-area-no", rpU.GetAttribute(CType(objSegmentElm.parentNode, MSXML2.IXMLDOMElement), "pseudo-area-no"))
                    'At the moment the segment is always selectable
                    If strTakeFrom = "" Then
                        'The element is selected so here we need still to solve the
                        '    source part of pseudo source syntax:
                        If strParentXrf = "none" Then
                            With mobjError
                                .ClassName = "CblvCmpSpecFuns"
                                .Description = rpLang("CblvCmpSpecFuns", 23, 8, 1, False, "", False) & strOwnDefaultSource & rpLang("CblvCmpSpecFuns", 23, 8, 2, False, "", False)
                                .Number = 460
                                .ProcedureName = "CreateStrPsSource"
                                GoTo clsProcExit
                            End With
                        Else
                            'Here we have decide is the current element in the main
                            'doc.pp-table, copy page or included table?
                            strTakeFrom = strParentXrf & "/" & strOwnDefaultSource

                            ' Example: a parent xref of "store/order" and a name of "line" give
                            ' "store/order/line".
                            strPsExpression = GetTakeFromForSource(objSegmentElm, strParentSource, strTakeFrom, True, strSelectWay = "bound", False)
                            'Error has occured in the called function.
                            If mobjError.Number <> 0 Then GoTo clsProcExit
                            If strPsExpression = "#special" Then
                                With mobjError
                                    .ClassName = "CblvCmpSpecFuns"
                                    .Description = rpLang("CblvCmpSpecFuns", 23, 9, 1, False, "", False)
                                    .Number = 384
                                    .ProcedureName = "CreateStrPsSource"
                                End With
                            ElseIf strPsExpression = "" Then
                                'execution excluded
                                CreateStrPsSource = "not-completed"
                                GoTo clsProcExit
                            End If
                            ' strSource is always empty in this branch and the parent way is never
                            ' "none" here, so only the way of the parent's own pseudo-source
                            ' decides. The source then becomes the document named by the parent's
                            ' xpsource-way, or the owner definition name when that attribute was
                            ' "none".
                            If strParentDefWay = "none" And strParentWay <> "none" And strSource = "" Then
                                strSource = strDefParentWay
                            End If
                            'All source information is present.
                        End If
                        CreateStrPsSource = strSelectWay & ":" & strSource & ":" & strPsExpression

                        objSegmentElm.setAttribute("xref-to-pservice", strParentXrf & "/" & strOwnDefaultSource)
                    Else
                        'If element is segment that is included in some other table, then
                        'if copy action is already initialized here, or if the strParentPsCopy
                        ' - variable (copy:source) given then copy action is to be done.
                        If Left(strTakeFrom, 2) = "/-" Then
                            ' A takefrom starting with "/-" is discarded and replaced by a path
                            ' under the parent's xref, so a parent xref is required. When it is
                            ' "none" or empty, error 469 is recorded.
                            If strParentXrf = "none" Or strParentXrf = "" Then
                                'Copy from main table, application author error...
                                With mobjError
                                    .ClassName = "CblvCmpSpecFuns"
                                    .Description = rpLang("CblvCmpSpecFuns", 23, 10, 1, False, "", False) & strOwnDefaultSource & rpLang("CblvCmpSpecFuns", 23, 10, 2, False, "", False)
                                    .Number = 469
                                    .ProcedureName = "CreateStrPsSource"
                                    GoTo clsProcExit
                                End With
                            End If
                            strTakeFrom = strParentXrf & "/" & strOwnDefaultSource
                            ' Unlike the sibling branches, "#special" is not tested here. An error
                            ' or an empty expression leaves with the "not-completed" set before
                            ' the branch, and xref-to-pservice is not written.
                            strPsExpression = GetTakeFromForSource(objSegmentElm, strParentSource, strTakeFrom, True, strSelectWay = "bound", False)
                            'Error has occured in the called function.
                            If mobjError.Number <> 0 Or strPsExpression = "" Then
                                'If here is error then code may be incorrect. It is possible that
                                'there is not pp-table in the documents that are copied.
                                Exit Function
                            End If
                            If strParentDefWay = "none" And strParentWay <> "none" And strSource = "" Then
                                strSource = strDefParentWay
                            End If
                            'All source information is present.
                            CreateStrPsSource = strSelectWay & ":" & strSource & ":" & strPsExpression

                            objSegmentElm.setAttribute("xref-to-pservice", strParentXrf & "/" & strOwnDefaultSource)
                        Else
                            'Bind and copy with select should always give a value,
                            'otherwise it's a component error.
                            strPsExpression = GetTakeFromForSource(objSegmentElm, strParentSource, strTakeFrom, True, strSelectWay = "bound", False)
                            'Error has occured in the called function.
                            If mobjError.Number <> 0 Then GoTo clsProcExit
                            If strPsExpression = "#special" Then
                                With mobjError
                                    .ClassName = "CblvCmpSpecFuns"
                                    .Description = rpLang("CblvCmpSpecFuns", 23, 11, 1, False, "", False)
                                    .Number = 384
                                    .ProcedureName = "CreateStrPsSource"
                                End With
                            ElseIf strPsExpression = "" Then
                                'execution excluded
                                CreateStrPsSource = "not-completed"
                                GoTo clsProcExit
                            End If
                            If strParentDefWay = "none" And strParentWay <> "none" And strSource = "" Then
                                strSource = strDefParentWay
                            End If
                            CreateStrPsSource = strSelectWay & ":" & strSource & ":" & strPsExpression
                            'All source information is present.
                            objSegmentElm.setAttribute("xref-to-pservice", strTakeFrom)
                        End If
                    End If
                Else
                    ' If strSource attribute is given and it is area then
                    objSegmentElm.setAttribute("xwritten-pseudo-source", strSelectWay & ":" & strSource & ":" & strTakeFrom)
                    objSegmentElm.setAttribute("pseudo-area-no", CStr(rpCompleting.GetNewPseudoAreaNo()))
                    objSegmentElm.setAttribute("pseudo-subarea-no", CStr(rpCompleting.GetNewPseudoSubAreaNo()))

                    'At the moment the segment is always selectable
                    If strTakeFrom = "" Then
                        strPsExpression = ""
                        strSelectWay = "none"
                        strSource = ""
                    Else
                        strPsExpression = GetTakeFromForSource(objSegmentElm, strSource, strTakeFrom, True, strSelectWay = "bound", False)
                        'Error has occured in the called function.
                        If mobjError.Number <> 0 Then GoTo clsProcExit
                        If strPsExpression = "#special" Then
                            With mobjError
                                .ClassName = "CblvCmpSpecFuns"
                                .Description = rpLang("CblvCmpSpecFuns", 24, 1, 1, False, "", False)
                                .Number = 384
                                .ProcedureName = "CreateStrPsSource"
                            End With
                        ElseIf strPsExpression = "" Then
                            'execution excluded
                            CreateStrPsSource = "not-completed"
                            GoTo clsProcExit
                        End If
                    End If
                    CreateStrPsSource = strSelectWay & ":" & strSource & ":" & strPsExpression
                    'All source information is present.
                    objSegmentElm.setAttribute("xref-to-pservice", strTakeFrom)
                End If
                ' Only the branch for a parent that has a way reaches this check. The return value
                ' is still composed, so error 381 comes with a result string.
                If strSelectWay = "none" And objSegmentElm.nodeName = "element" Then
                    'Element can not be removed.
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = rpLang("CblvCmpSpecFuns", 24, 2, 1, False, "", False)
                        .Number = 381
                        .ProcedureName = "CreateStrPsSource"
                    End With
                End If
            End If
        End If
' This is the single exit. Callers must check mobjError as well as the return value, because
' errors 380, 381 and 384 still come back with a result string.
clsProcExit:
        Exit Function
    End Function

End Class
