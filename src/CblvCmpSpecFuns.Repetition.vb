' Validates a segment element's "repetition" attribute and turns it into the element's "repeat"
' and "repeat-behaviour" attributes. CreateStrRepetition parses the text into a
' CblvCompositeProperty, settles the repetition type, and then runs one of two passes over the
' parts. The non-final pass checks syntax and normalises values. The final pass resolves
' referenced child elements and prepares expressions. A caller can run both passes in one call by
' setting blnInFinalRecursion, which makes the method call itself with blnFinal True on the
' composed text. SplitInitValues serves the final pass, and Option Compare Text makes every "=",
' "<>" and Select Case string test case-insensitive.
Option Compare Text

Partial Class CblvCmpSpecFuns

    ''' <summary>
    ''' Returns the normalised repetition text, or the raw attribute text when it stops on an error.
    ''' It writes "repeat", "rep-meta", "rep-view", "repeat-behaviour" and sometimes "concept" on
    ''' objSegmElm, and can also write "appear-if" on a referenced element. Errors are reported
    ''' through mobjError, so callers must check mobjError.Number rather than the return value.
    ''' Passing strSegmentAttribute lets a caller, or the recursive call at the end, supply text to
    ''' parse instead of reading the "repetition" attribute again.
    ''' </summary>
    Public Function CreateStrRepetition(ByRef objSegmElm As MSXML2.IXMLDOMElement, ByVal blnInViewDoc As Boolean, _
           Optional ByRef blnFinal As Boolean = False, _
           Optional ByRef strSegmSrcAttribute As String = "", Optional ByVal blnInPseudoArea As Boolean = False, _
           Optional ByVal blnInFinalRecursion As Boolean = False, _
           Optional ByRef strSegmentAttribute As String = Nothing) As String

        Dim objPRopertyDescr As CblvCompositeProperty
        Dim strSource As String
        Dim arrParts() As String
        Dim strError As String, strRepPseudoAssignment As String
        Dim strSEgmTyp As String = ""
        Dim strRepMeta As String = ""
        Dim blnRepMeta As Boolean = False
        Dim blnRepView As Boolean = False
        Dim strRepType As String


        Dim objPseudoAreaElm As MSXML2.IXMLDOMElement = Nothing

        Dim strInitValue As String, strInitElement As String
        Dim intInitElm As Short, intInitPart As Short
        Dim lonCount As Short

        ' The attribute is read only when no text was passed in. An empty string passed by the
        ' caller is not replaced and ends the method on the next test.
        If strSegmentAttribute Is Nothing Then _
                strSegmentAttribute = Trim(rpU.GetAttribute(objSegmElm, "repetition"))
        ' Presetting the result means every early Exit Function and the error exit return the
        ' unparsed input text.
        CreateStrRepetition = strSegmentAttribute
        ' With no repetition text the element is marked as not repeating and no parsing is done.
        If strSegmentAttribute = "" Then
            objSegmElm.setAttribute("repeat", "none")
            Exit Function
        End If

        objPRopertyDescr = New CblvCompositeProperty
        With objPRopertyDescr

            'Composing content of attribute "repeat" (IXML_segment_Attributes.doc):
            If Not .ReadContent("repetition", strSegmentAttribute, False) Then
                ' A parse failure takes over the parser's error and leaves without going through
                ' Err_, so mobjError keeps the parser's class and number.
                mobjError.AdoptContent(.RpError)
                Exit Function
            End If
            strRepType = .GetPartValue("type")

            ' Only the text before the first colon of the source attribute is used, for example
            ' "foreign" from "foreign:x:y".
            strSource = rpU.SubstrBefore(strSegmSrcAttribute, ":")
            ' A plain "user" type becomes "meta" or "view" when the element already carries that
            ' flag. If both flags are set, "meta" wins, because the second test no longer sees
            ' "user".
            If strRepType = "user" And rpU.GetAttribute(objSegmElm, "rep-meta") = "true" Then strRepType = "meta" ' downgrading from "meta" to "user"
            If strRepType = "user" And rpU.GetAttribute(objSegmElm, "rep-view") = "true" Then strRepType = "view" ' downgrading from "view" to "user"
            ' An empty type means "none". "depend" becomes "user" outside a pseudo area unless the
            ' source is foreign, and inside a pseudo area "user" becomes "depend".
            If strRepType = "" Then
                strRepType = "none"
            ElseIf strSource <> "foreign" And strRepType = "depend" And Not blnInPseudoArea Then
                strRepType = "user"
            ElseIf blnInPseudoArea And strRepType = "user" Then
                strRepType = "depend"
            End If
            ' A "depend" repetition outside a pseudo area is refused when the source attribute has
            ' a second colon-separated part.
            If strRepType = "depend" And rpU.SubstrBetween(strSegmSrcAttribute, ":") <> "" And Not blnInPseudoArea Then
                strError = rpLang("CblvCmpSpecFuns", 15, 2, 1, False, "", False) & vbCrLf & rpLang("CblvCmpSpecFuns", 15, 2, 2, False, "", False)
                GoTo Err_
            End If
            Select Case strRepType
                Case "none" 'removing repetition
                    ' "none" is accepted only when "type" is the only part present. Otherwise the
                    ' error text is followed by strSEgmTyp.
                    If Not .ExistOnlyPartsIn("type", strSEgmTyp) Then _
                            strError = rpLang("CblvCmpSpecFuns", 15, 5, 1, False, "", False) & strSEgmTyp : GoTo Err_
                    objSegmElm.setAttribute("repeat", "none")
                    CreateStrRepetition = ""
                    Exit Function

                Case "user", "depend"
                    ' The visible count must come out between 1 and 100. For example, visible:25
                    ' gives repeat="user(25)", and 0 or 101 is rejected.
                    .SetPartValue("visible", "10", True)
                    lonCount = .GetPartNumberVal("visible")
                    If lonCount <= 0 Or lonCount > 100 Then
                        strError = rpLang("CblvCmpSpecFuns", 15, 2, 3, False, "", False) : GoTo Err_
                    End If
                    objSegmElm.setAttribute("repeat", strRepType & "(" & CStr(lonCount) & ")")

                Case "meta"
                    ' Meta repetition is allowed only for an own or unspecified source, outside
                    ' view documents and outside pseudo areas.
                    If (strSource <> "own" And strSource <> "") Or blnInViewDoc Or blnInPseudoArea Then
                        strError = rpLang("CblvCmpSpecFuns", 15, 6, 1, False, "", False) : GoTo Err_
                    End If
                    objSegmElm.setAttribute("rep-meta", "true")
                    blnRepMeta = True
                    strRepType = "user"
                    ' The type is stored back as "user", so later composed content says "user" and
                    ' the meta state is kept only in the rep-meta attribute and blnRepMeta.
                    .SetPartValue("type", strRepType, False)
                    objSegmElm.setAttribute("repeat", strRepType & "(10)")

                Case "view"
                    ' View repetition has the same placement rules as meta, and it is likewise
                    ' stored as "user" plus a flag.
                    If (strSource <> "own" And strSource <> "") Or blnInViewDoc Or blnInPseudoArea Then
                        strError = rpLang("CblvCmpSpecFuns", 15, 6, 1, False, "", False) : GoTo Err_
                    End If
                    objSegmElm.setAttribute("rep-view", "true")
                    blnRepView = True
                    strRepType = "user"
                    .SetPartValue("type", strRepType, False)
                    objSegmElm.setAttribute("repeat", strRepType & "(10)")

                ' Any other type leaves "repeat" untouched and carries on to the part checks
                ' below.
                Case Else

            End Select


            'Remaining part of composing attribute content "repeat" (IXML_segment_Attributes.doc):
            'calculating of subpart's values, ansisting attribute content "repeat":
            ' a) "pseudo-assignment":
            If blnFinal Then
                ' In the final pass, a pseudo-assignment not starting with "~" is compiled as a
                ' boolean expression in the owner definition's context, using its pseudo parameter
                ' list.
                If .ExistPart("pseudo-assignment") Then
                    strRepPseudoAssignment = .GetPartValue("pseudo-assignment")
                    If Left(strRepPseudoAssignment, 1) <> "~" Then
                        strRepPseudoAssignment = PrepareExpression(strRepPseudoAssignment, False, True, objSegmElm, "repetition", "", "", _
                                rXdU.GetOwnerDefName(objSegmElm, ""), "document", False, "", False, "boolean", _
                                False, False, False, False, False, False, _
                                rXdU.ConvertPseudoToParamList(rXdU.GetOwnerDefParametr(objSegmElm, "pseudo", "")), False)
                        ' A failed expression leaves mobjError as PrepareExpression set it and
                        ' returns the raw input without going through Err_.
                        If mobjError.Number <> 0 Then Exit Function
                        ' Absolute references in the prepared expression are rewritten relative to
                        ' this segment's place in the document.
                        strRepPseudoAssignment = rpU.ConvertAbsRefsInExpress(strRepPseudoAssignment, rXdU.GetSegmentReferenceInDocument(objSegmElm))
                        .SetPartValue("pseudo-assignment", strRepPseudoAssignment, False)
                    End If
                End If

                ' The filter is prepared the same way but under the "repeat-behaviour" context,
                ' without a parameter list and without converting absolute references.
                If .ExistPart("filter") Then
                    strRepPseudoAssignment = .GetPartValue("filter")
                    If Left(strRepPseudoAssignment, 1) <> "~" Then
                        .SetPartValue("filter", PrepareExpression(strRepPseudoAssignment, False, True, objSegmElm, "repeat-behaviour", "", "", _
                                rXdU.GetOwnerDefName(objSegmElm, ""), "document", False, "", False, "boolean", _
                                False, False, False, False, False, False, "", False), False)
                        If mobjError.Number <> 0 Then Exit Function
                    End If
                End If

                If .ExistPart("area-label-by") Then
                    ' Errors are suppressed around the lookup, so a path the converter or
                    ' selectSingleNode cannot handle ends up as Nothing and is reported as "not
                    ' found".
                    On Error Resume Next
                    objPseudoAreaElm = objSegmElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(.GetPartValue("area-label-by"), False, False))
                    On Error GoTo 0
                    If objPseudoAreaElm Is Nothing Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 6, 1, False, "", False) & .GetPartValue("area-label-by") & _
                                rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'area-label-by'" & _
                                rpLang("CblvCmpSpecFuns", 16, 9, 2, False, "", False)
                        GoTo Err_
                    End If
                    ' The referenced node must be an "element" node, and the error names the node
                    ' type actually found.
                    If objPseudoAreaElm.nodeName <> "element" Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("area-label-by") & _
                                rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'area-label-by'" & _
                                rpLang("CblvCmpSpecFuns", 16, 10, 2, False, "", False) & objPseudoAreaElm.nodeName & "."
                        GoTo Err_
                    End If
                    ' Only the first three characters of f-type count. "drd" fields need at least
                    ' one select/option child, and "txf" fields need a foreign or initial source
                    ' with a non-empty second part and no source-key.
                    Select Case Left(rpU.GetAttribute(objPseudoAreaElm, "f-type"), 3)
                        Case "drd"
                            If objPseudoAreaElm.selectNodes("select/option").length = 0 Then
                                strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("area-label-by") & _
                                        rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'area-label-by'" & _
                                        rpLang("CblvCmpSpecFuns", 16, 11, 2, False, "", False)
                                GoTo Err_
                            End If
                        Case "txf"
                            ' Appending "::" makes sure index 1 exists even when the source has no
                            ' colon. For example, an empty source gives {"", "", ""} and fails on
                            ' both tests.
                            arrParts = Split(rpU.GetAttribute(objPseudoAreaElm, "source") & "::", ":")
                            ' And binds tighter than Or, so the test reads (neither foreign nor
                            ' initial) Or empty second part Or a source-key is present.
                            If arrParts(0) <> "foreign" And arrParts(0) <> "initial" Or arrParts(1) = "" Or _
                                    rpU.GetAttribute(objPseudoAreaElm, "source-key") <> "" Then
                                strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("area-label-by") & _
                                        rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'area-label-by'" & _
                                        rpLang("CblvCmpSpecFuns", 16, 12, 2, False, "", False)
                                GoTo Err_
                            End If
                        Case Else
                            strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("area-label-by") & _
                                    rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'area-label-by'" & _
                                    rpLang("CblvCmpSpecFuns", 16, 13, 2, False, "", False)
                            GoTo Err_
                    End Select
                    ' A valid label element is forced to be hidden by setting appear-if to
                    ' "~kwnone", unless it already has that value.
                    If rpU.GetAttribute(objPseudoAreaElm, "appear-if") <> "~kwnone" Then
                        objPseudoAreaElm.setAttribute("appear-if", "~kwnone")
                    End If
                End If

                If .ExistPart("unique-elements") Then
                    ' The variable is reset because, with errors suppressed, a failing lookup
                    ' would otherwise leave the element found for area-label-by in place.
                    objPseudoAreaElm = Nothing
                    On Error Resume Next
                    objPseudoAreaElm = objSegmElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(.GetPartValue("unique-elements"), False, False))
                    On Error GoTo 0
                    If objPseudoAreaElm Is Nothing Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 6, 1, False, "", False) & .GetPartValue("unique-elements") & _
                                rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'unique-elements'" & _
                                rpLang("CblvCmpSpecFuns", 16, 9, 2, False, "", False)
                        GoTo Err_
                    End If
                    If objPseudoAreaElm.nodeName <> "element" Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("unique-elements") & _
                                rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'unique-elements'" & _
                                rpLang("CblvCmpSpecFuns", 16, 10, 2, False, "", False) & objPseudoAreaElm.nodeName & "."
                        GoTo Err_
                    End If
                    Select Case Left(rpU.GetAttribute(objPseudoAreaElm, "f-type"), 3)
                        Case "drd"
                            If objPseudoAreaElm.selectNodes("select/option").length = 0 Then
                                strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("unique-elements") & _
                                        rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'unique-elements'" & _
                                        rpLang("CblvCmpSpecFuns", 16, 11, 2, False, "", False)
                                GoTo Err_
                            End If
                        Case "txf"
                            arrParts = Split(rpU.GetAttribute(objPseudoAreaElm, "source") & "::", ":")
                            If arrParts(0) <> "foreign" And arrParts(0) <> "initial" Or arrParts(1) = "" Or _
                                    rpU.GetAttribute(objPseudoAreaElm, "source-key") <> "" Then
                                strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("unique-elements") & _
                                        rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'unique-elements'" & _
                                        rpLang("CblvCmpSpecFuns", 16, 12, 2, False, "", False)
                                GoTo Err_
                            End If
                        Case Else
                            strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("unique-elements") & _
                                    rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'unique-elements'" & _
                                    rpLang("CblvCmpSpecFuns", 16, 13, 2, False, "", False)
                            GoTo Err_
                    End Select
                End If

                If .ExistPart("questionnaire-by") Then
                    objPseudoAreaElm = Nothing
                    On Error Resume Next
                    objPseudoAreaElm = objSegmElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(.GetPartValue("questionnaire-by"), False, False))
                    On Error GoTo 0
                    ' questionnaire-by belongs only on "area" segments, and this is checked before
                    ' the lookup result is examined.
                    If objSegmElm.nodeName <> "area" Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 5, 1, False, "", False)
                        GoTo Err_
                    End If
                    If objPseudoAreaElm Is Nothing Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 6, 1, False, "", False) & .GetPartValue("questionnaire-by") & _
                                rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'questionnaire-by'" & _
                                rpLang("CblvCmpSpecFuns", 16, 9, 2, False, "", False)
                        GoTo Err_
                    End If
                    If objPseudoAreaElm.nodeName <> "element" Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("questionnaire-by") & _
                                rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'questionnaire-by'" & _
                                rpLang("CblvCmpSpecFuns", 16, 10, 2, False, "", False) & objPseudoAreaElm.nodeName & "."
                        GoTo Err_
                    End If
                    ' Only the first four characters of d-type are compared, so "varchar" matches
                    ' "varc". Character fields need length of at least 20, and varchar or text
                    ' fields need max-length of at least 20.
                    Select Case Left(rpU.GetAttribute(objPseudoAreaElm, "d-type"), 4)
                        Case "char"
                            If rpU.ConvStrToLng(rpU.GetWordValue(rpU.GetAttribute(objPseudoAreaElm, "data"), "length", False)) < 20 Then
                                strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("questionnaire-by") & _
                                        rpLang("CblvCmpSpecFuns", 16, 6, 1, False, "", False)
                                GoTo Err_
                            End If
                        Case "varc", "text"
                            If rpU.ConvStrToLng(rpU.GetWordValue(rpU.GetAttribute(objPseudoAreaElm, "data"), "max-length", False)) < 20 Then
                                strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("questionnaire-by") & _
                                        rpLang("CblvCmpSpecFuns", 16, 6, 1, False, "", False)
                                GoTo Err_
                            End If
                        Case Else
                            strError = rpLang("CblvCmpSpecFuns", 16, 9, 1, False, "", False) & .GetPartValue("questionnaire-by") & _
                                    rpLang("CblvCmpSpecFuns", 16, 6, 2, False, "", False) & "'questionnaire-by'" & _
                                    rpLang("CblvCmpSpecFuns", 16, 13, 1, False, "", False)
                            GoTo Err_
                    End Select
                End If

                If .ExistPart("init-value") Then
                    ' Splitting respects quotes, so a value such as "[1]/a='x,y'" stays one entry.
                    arrParts = SplitInitValues(.GetPartValue("init-value"))
                    strRepPseudoAssignment = ""
                    For intInitElm = 0 To UBound(arrParts)
                        strInitElement = arrParts(intInitElm)
                        strInitValue = ""
                        objPseudoAreaElm = Nothing
                        On Error Resume Next
                        ' Each entry has the form "[n]/path=value". The path between "]" and "="
                        ' is converted and looked up relative to the segment with a leading ".".
                        objPseudoAreaElm = objSegmElm.selectSingleNode("." & rXdU.ConvertReferenceToXDSPath(Trim(rpU.SubstrBefore(rpU.SubstrAfter(strInitElement, "]"), "=")), False, True))
                        On Error GoTo 0
                        ' The entry is rejected when the text after "]" does not start with "/" or
                        ' when no node was found.
                        If Mid(rpU.SubstrAfter(strInitElement, "]"), 1, 1) <> "/" Or objPseudoAreaElm Is Nothing Then
                            strError = rpLang("CblvCmpSpecFuns", 17, 6, 1, False, "", False) & strInitElement & _
                                    rpLang("CblvCmpSpecFuns", 17, 6, 2, False, "", False)
                            GoTo Err_
                        End If
                        If objPseudoAreaElm.nodeName <> "element" Then
                            strError = rpLang("CblvCmpSpecFuns", 17, 7, 1, False, "", False) & Trim(rpU.SubstrBefore(strInitElement, "=")) & _
                                    rpLang("CblvCmpSpecFuns", 17, 7, 2, False, "", False)
                            GoTo Err_
                        End If
                        ' The value is checked against the target element's data description and
                        ' the segment's source kind, then rewritten as "path=value" before the
                        ' error test. This way the error message shows the rebuilt entry.
                        strInitValue = CheckInitValueByDType(Trim(rpU.SubstrAfter(strInitElement, "=")), rpU.GetAttribute(objPseudoAreaElm, "data"), True, _
                                rpU.SubstrBefore(rpU.GetAttribute(objSegmElm, "source"), ":"))
                        strInitElement = Trim(rpU.SubstrBefore(strInitElement, "=")) & "=" & strInitValue
                        If mobjError.Number <> 0 Then
                            strError = rpLang("CblvCmpSpecFuns", 17, 8, 1, False, "", False) & strInitElement & _
                                    rpLang("CblvCmpSpecFuns", 17, 8, 2, False, "", False) & mobjError.Description
                            GoTo Err_
                        End If
                        ' Entries whose checked value is empty are dropped. If every entry is
                        ' dropped, the init-value part keeps its original text.
                        If strInitValue <> "" Then
                            strRepPseudoAssignment = strRepPseudoAssignment & IIf(strRepPseudoAssignment = "", "", ",") & strInitElement
                        End If
                    Next
                    If strRepPseudoAssignment <> "" Then
                        .SetPartValue("init-value", strRepPseudoAssignment, False)
                    End If
                End If

                ' The final pass always leaves a gappy part, passing True as this method does when
                ' it sets visible to 10.
                .SetPartValue("gappy", "true", True)

            Else
                ' The non-final pass checks syntax and normalises values. questionnaire-off is
                ' allowed only in view documents and on "area" segments.
                If .ExistPart("questionnaire-off") Then
                    If Not blnInViewDoc Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 1, 1, False, "", False) : GoTo Err_
                    End If
                    If objSegmElm.nodeName <> "area" Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 5, 1, False, "", False) : GoTo Err_
                    End If
                    ' The yes/no spellings are normalised to "true" or "false", and any other
                    ' value is an error.
                    Select Case Trim(LCase(.GetPartValue("questionnaire-off")))
                        Case "true", "yes"
                            .SetPartValue("questionnaire-off", "true", False)
                        Case "false", "no"
                            .SetPartValue("questionnaire-off", "false", False)
                        Case Else
                            strError = rpLang("CblvCmpSpecFuns", 9, 7, 1, False, "", False) & " questionnaire-off:»" & _
                                    .GetPartValue("questionnaire-off") & "«" & rpLang("CblvCmpSpecFuns", 9, 7, 3, False, "", False)
                            GoTo Err_
                    End Select
                End If

                If .ExistPart("init-count") Then
                    If .GetPartNumberVal("init-count") < 0 Then
                        strError = rpLang("CblvCmpSpecFuns", 15, 8, 1, False, "", False) : GoTo Err_
                    End If
                    ' A zero init-count cannot be combined with preserve-empty, and a negative
                    ' count is always rejected.
                    If (.GetPartNumberVal("init-count") = 0) And .GetPartBooleanVal("preserve-empty") Then
                        strError = rpLang("CblvCmpSpecFuns", 17, 13, 1, False, "", False) : GoTo Err_
                    End If
                End If

                ' table-face takes priority over slim-face. When table-face is true the area's
                ' concept becomes "inline", and any slim-face part is forced to "false".
                If .ExistPart("table-face") Then
                    If objSegmElm.nodeName <> "area" Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 2, 1, False, "", False) & objSegmElm.nodeName & "." : GoTo Err_
                    End If
                    If .GetPartBooleanVal("table-face") Then
                        objSegmElm.setAttribute("xwritten-concept", "inline")
                        objSegmElm.setAttribute("concept", "inline")
                    End If
                    If .ExistPart("slim-face") Then
                        .SetPartValue("slim-face", "false", False)
                    End If
                ' slim-face alone, when true, switches the area's concept to "block".
                ElseIf .ExistPart("slim-face") Then
                    If objSegmElm.nodeName <> "area" Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 2, 1, False, "", False) & objSegmElm.nodeName & "." : GoTo Err_
                    End If
                    If .GetPartBooleanVal("slim-face") Then
                        objSegmElm.setAttribute("xwritten-concept", "block")
                        objSegmElm.setAttribute("concept", "block")
                    End If
                ElseIf objSegmElm.nodeName = "area" And rpU.GetAttribute(objSegmElm, "concept") = "inline" Then
                    .SetPartValue("table-face", "true", False)
                End If

                If .ExistPart("table-face-caption") Then
                    strRepPseudoAssignment = .GetPartValue("table-face-caption")
                    If InStr(1, strRepPseudoAssignment, "'") > 0 Then
                        ' If the caption starts with an apostrophe, all apostrophes are removed
                        ' ("'Name'" becomes "Name"). Otherwise each one becomes "´" ("it's"
                        ' becomes "it´s").
                        .SetPartValue("table-face-caption", Replace(strRepPseudoAssignment, "'", IIf(Left(strRepPseudoAssignment, 1) = "'", "", "´")), False)
                    End If
                End If

                If .ExistPart("max-count") Then
                    ' The counts must convert to a positive integer, so "0", negative values and
                    ' text that converts to 0 are rejected.
                    If Not (rpU.ConvertToInt(.GetPartValue("max-count")) > 0) Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 3, 1, False, "", False) : GoTo Err_
                    End If
                End If

                If .ExistPart("min-count") Then
                    If Not (rpU.ConvertToInt(.GetPartValue("min-count")) > 0) Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 4, 1, False, "", False) : GoTo Err_
                    End If
                End If

                ' The three element-reference parts apply only to "area" segments.
                If .ExistPart("area-label-by") Or .ExistPart("unique-elements") Or .ExistPart("questionnaire-by") Then
                    If objSegmElm.nodeName <> "area" Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 6, 1, False, "", False) & "'area-label-by|unique-elements|questionnaire-by'" & _
                                rpLang("CblvCmpSpecFuns", 16, 7, 1, False, "", False) & objSegmElm.nodeName & _
                                rpLang("CblvCmpSpecFuns", 16, 7, 2, False, "", False)
                        GoTo Err_
                    End If
                End If

                If .ExistPart("area-label-by") Then
                    strRepPseudoAssignment = .GetPartValue("area-label-by")
                    ' References must be relative and stay inside the segment: "./title" passes,
                    ' while "", "/title" and "./a/../b" are rejected.
                    If strRepPseudoAssignment = "" Or Left(strRepPseudoAssignment, 1) <> "." Or InStr(1, strRepPseudoAssignment, "..") > 0 Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 6, 1, False, "", False) & "'area-label-by'" & _
                                rpLang("CblvCmpSpecFuns", 16, 8, 1, False, "", False)
                        GoTo Err_
                    End If
                End If

                If .ExistPart("unique-elements") Then
                    strRepPseudoAssignment = .GetPartValue("unique-elements")
                    If strRepPseudoAssignment = "" Or Left(strRepPseudoAssignment, 1) <> "." Or InStr(1, strRepPseudoAssignment, "..") > 0 Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 6, 1, False, "", False) & "'unique-elements'" & _
                                rpLang("CblvCmpSpecFuns", 16, 8, 1, False, "", False)
                        GoTo Err_
                    End If
                End If

                If .ExistPart("questionnaire-by") Then
                    strRepPseudoAssignment = .GetPartValue("questionnaire-by")
                    If strRepPseudoAssignment = "" Or Left(strRepPseudoAssignment, 1) <> "." Or InStr(1, strRepPseudoAssignment, "..") > 0 Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 6, 1, False, "", False) & "'questionnaire-by'" & _
                                rpLang("CblvCmpSpecFuns", 16, 8, 1, False, "", False)
                        GoTo Err_
                    End If
                End If

                If .ExistPart("init-value") Then
                    ' Initial values need an init-count. Here the value is split at every comma,
                    ' and quoted values broken apart by the split are rejoined below, with
                    ' strRepMeta holding the open fragment.
                    If Not .ExistPart("init-count") Then
                        strError = rpLang("CblvCmpSpecFuns", 16, 14, 1, False, "", False) : GoTo Err_
                    End If
                    arrParts = Split(.GetPartValue("init-value"), ",")
                    strRepPseudoAssignment = ""
                    For intInitElm = 0 To UBound(arrParts)
                        strInitElement = arrParts(intInitElm)
                        strInitValue = ""
                        ' While a quoted value is open, pieces without an apostrophe are added to
                        ' it. The piece holding the closing apostrophe completes it, and any text
                        ' after that apostrophe is an error.
                        If strRepMeta <> "" Then
                            If InStr(1, strInitElement, "'") = 0 Then
                                strRepMeta = strRepMeta & "," & strInitElement
                            Else
                                strRepPseudoAssignment = strRepPseudoAssignment & "," & strRepMeta & "," & Split(strInitElement, "'")(0) & "'"
                                If Trim(Split(strInitElement, "'")(1)) <> "" Then
                                    strError = rpLang("CblvCmpSpecFuns", 17, 2, 1, False, "", False) : GoTo Err_
                                End If
                                strRepMeta = ""
                            End If
                        Else
                            ' A new entry needs an index in brackets. Text before "[" must be
                            ' empty or equal to the segment's node name.
                            If InStr(1, strInitElement, "[") = 0 Or InStr(1, strInitElement, "]") = 0 Then
                                strError = rpLang("CblvCmpSpecFuns", 17, 3, 1, False, "", False) : GoTo Err_
                            End If
                            If Trim(rpU.SubstrBefore(strInitElement, "[")) <> "" And Trim(rpU.SubstrBefore(strInitElement, "[")) <> objSegmElm.nodeName Then
                                strError = rpLang("CblvCmpSpecFuns", 17, 4, 1, False, "", False) : GoTo Err_
                            End If
                            ' The index is normalised to an integer and inner spaces are trimmed.
                            ' For example, "area[ 2 ] /name='a'" on an area becomes
                            ' "[2]/name='a'".
                            strInitElement = "[" & CStr(rpU.ConvertToInt(rpU.SubstrBefore(rpU.SubstrAfter(strInitElement, "["), "]"))) & "]" & _
                                    Trim(rpU.SubstrAfter(strInitElement, "]"))
                            ' Index 0 and negative indexes are rejected, which leaves 1-based
                            ' positions.
                            If Left(strInitElement, 3) = "[0]" Or Left(strInitElement, 2) = "[-" Then
                                strError = rpLang("CblvCmpSpecFuns", 17, 5, 1, False, "", False) : GoTo Err_
                            End If
                            If objSegmElm.nodeName <> "area" Then
                                objPseudoAreaElm = objSegmElm
                            End If
                            intInitPart = InStr(1, strInitElement, "'")
                            If intInitPart > 0 Then
                                ' A single apostrophe opens a value that continues into the next
                                ' piece. A closed quote must end the entry: "[1]/a='x'" passes,
                                ' while "[1]/a='x'y" fails.
                                If InStr(intInitPart + 1, strInitElement, "'") = 0 Then
                                    strRepMeta = strInitElement
                                Else
                                    If UBound(Split(strInitElement, "'")) > 2 Or Trim(Split(strInitElement, "'")(2)) <> "" Then
                                        strError = rpLang("CblvCmpSpecFuns", 17, 9, 1, False, "", False) & strInitElement & _
                                                rpLang("CblvCmpSpecFuns", 17, 9, 2, False, "", False)
                                        GoTo Err_
                                    End If
                                    strInitValue = strInitElement
                                End If
                            Else
                                strInitValue = strInitElement
                            End If
                            If strInitValue <> "" Then
                                strRepPseudoAssignment = strRepPseudoAssignment & "," & strInitValue
                            End If
                        End If
                    Next
                    ' Removes the leading comma. For example, "[1]/a='x,y',[2]/b=3" is rebuilt
                    ' unchanged as "[1]/a='x,y',[2]/b=3".
                    strRepPseudoAssignment = Mid(strRepPseudoAssignment, 2)
                    ' A quote still open after the last piece is an error.
                    If strRepMeta <> "" Then
                        strError = rpLang("CblvCmpSpecFuns", 17, 10, 1, False, "", False) : GoTo Err_
                    End If
                    .SetPartValue("init-value", strRepPseudoAssignment, False)
                End If
            End If

            ' The final pass is run on the just-composed content. That recursive call has
            ' blnInFinalRecursion False, so it is the call that returns the result and writes
            ' repeat-behaviour, and its blnInViewDoc is taken from whether view-of is set.
            If blnInFinalRecursion And Not blnFinal Then
                CreateStrRepetition = CreateStrRepetition(objSegmElm, rpU.GetAttribute(objSegmElm, "view-of") <> "", True, _
                        strSegmSrcAttribute, blnInPseudoArea, False, .ComposeContent())
            ElseIf Not blnInFinalRecursion Then
                ' The return value still includes type and visible, but those two parts are
                ' removed before repeat-behaviour is written, since "repeat" already carries them.
                CreateStrRepetition = .ComposeContent()
                .RemovePart("type")
                .RemovePart("visible")
                If .ExistAnyValue() Then
                    ' The meta and view flags are appended after the remaining parts, for example
                    ' "...;meta:true;view:true".
                    objSegmElm.setAttribute("repeat-behaviour", .ComposeContent() & IIf(blnRepMeta, ";meta:true", "") & IIf(blnRepView, ";view:true", ""))
                ElseIf blnRepMeta Or blnRepView Then
                    ' With no other parts, only the flags are written, such as "view:true". With
                    ' neither parts nor flags, the existing repeat-behaviour is left alone.
                    objSegmElm.setAttribute("repeat-behaviour", IIf(blnRepMeta, "meta:true", "") & IIf(blnRepMeta And blnRepView, ";", "") & IIf(blnRepView, "view:true", ""))
                End If
            End If

        End With 'objPropertyDescr

        Exit Function

Err_:
        ' Every GoTo Err_ path reports error number 122 and combines the collected message with
        ' any pending runtime error text.
        mobjError.ClassName = "CblvCmpSpecFuns"
        mobjError.Description = rpLang("CblvCmpSpecFuns", 18, 1, 1, False, "", False) & _
                               strError & Err.Description
        mobjError.Number = 122
        mobjError.ProcedureName = "CreateStrRepetition"
        ' On error the caller gets back the text that was being parsed, not a partly normalised
        ' version.
        CreateStrRepetition = strSegmentAttribute
    End Function

    ''' <summary>
    ''' Splits init-value content at commas, keeping commas inside quoted values.
    ''' </summary>
    Friend Shared Function SplitInitValues(ByVal strValue As String) As String()
        ' Comma-separated pieces are collected into strPending until the pending text holds an
        ' even number of apostrophes, so commas inside quotes stay in the value.
        Dim colParts As New System.Collections.Generic.List(Of String)
        Dim strPending As String = Nothing
        For Each strPiece As String In Split(strValue, ",")
            If strPending Is Nothing Then
                strPending = strPiece
            Else
                strPending = strPending & "," & strPiece
            End If
            ' The apostrophe count is the drop in length after removing all apostrophes. For
            ' example, "[1]/a='x" has one and waits for ",y'", after which it has two.
            If (Len(strPending) - Len(Replace(strPending, "'", ""))) Mod 2 = 0 Then
                colParts.Add(strPending)
                strPending = Nothing
            End If
        Next
        ' A last piece with an unbalanced quote is still returned, so the caller sees it and
        ' rejects it.
        If strPending IsNot Nothing Then colParts.Add(strPending)
        Return colParts.ToArray()
    End Function

End Class
