' Checks and normalizes the input or output method attribute of a mapping element, and returns it
' as a single ';'-joined string of key:value parts. A first pass fixes both relation parts, which
' default to auto, and records whether operation or aggregation was chosen. A second pass then
' validates every part: it rejects duplicate keys and empty values, and reformats values through
' PrepareMappMethodStringValue or PrepareExpression. Errors go to mobjError rather than being
' thrown to the caller, so callers must check mobjError.Number after each call.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Class CblvCmpSpecFuns

    ''' <summary>
    ''' blnOutput selects the output-method attribute instead of input-method. objMappToAppElm
    ''' supplies the application and document names that input expressions need.
    ''' </summary>
    Public Function CreateStrMappMethod(ByRef objMappToElem As IXMLDOMElement, ByRef objMappToAppElm As IXMLDOMElement, Optional ByRef blnOutput As Boolean = False) As String

        ' The Found flags link parts to each other. An aggregation part needs
        ' relation-of-repeats:aggregation, and an operation part needs relation-of-maps:operation;
        ' both are checked after the second loop.
        Dim blnFoundOperation As Boolean
        Dim blnFoundAggregation As Boolean
        Dim blnFoundMultivalAttr As Boolean
        Dim blnFromMapping As Boolean
        Dim blnTooLong As Boolean
        Dim blnFoundSeparator As Boolean

        Dim intTmp As Short
        Dim varTmp As String

        Dim strMappAppDoc As String
        Dim strAppDoc1 As String

        Dim varTmp1 As String
        Dim strTransl As String
        Dim strMethodAttr As String

        Dim varTmp2 As String = ""

        Dim varTmp3() As String
        Dim lngPos As Integer

        Dim strMappType As String

        Dim intTmp1 As Short, intTmp2 As Short

        Dim strSubsidVarName As String
        Dim strErMessInsert As String = ""

        Dim aRgMeth() As String

        ' The result stays empty until the final Join, so every error exit returns an empty string
        ' unless it sets the result itself.
        CreateStrMappMethod = ""
        strTransl = ""
        strMappAppDoc = ""

        strMappType = CStr(IIf(blnOutput, "output", "input") + "-method")
        strMethodAttr = rpU.GetAttribute(objMappToElem, strMappType)
        ' A missing or empty attribute is not an error; the empty result simply means there is no
        ' method.
        If strMethodAttr = "" Then Exit Function  '---->

        ' Arming the handler only after this point lets the early exit above leave mobjError
        ' untouched.
        On Error GoTo ErrOnGetMapMethod

        ' An element under an area node forbids most keys. strErMessInsert is appended to those
        ' error messages to say why. With Option Compare Text, this and every other string
        ' comparison here ignores case.
        If objMappToElem.parentNode.nodeName = "area" Then
            blnFromMapping = True
            strErMessInsert = rpLang("CblvCmpSpecFuns", 19, 4, 1)
        End If
        varTmp1 = ""
        ' After validation the parts are rejoined with ';', so each array element holds one
        ' key:value part.
        varTmp3 = rXdU.ApposSenseSplitingParts(strMethodAttr, "", "")
        For intTmp1 = 0 To UBound(varTmp3)
            lngPos = InStr(1, varTmp3(intTmp1), ":", vbTextCompare)
            ' A part whose colon is missing or comes first is skipped here. The second loop
            ' rejects it or treats it as the trailing blank.
            If lngPos > 1 Then
                If Trim(Left(varTmp3(intTmp1), lngPos - 1)) = "relation-of-maps" Then
                    strSubsidVarName = LCase(Trim(rpU.SubstrAfter(varTmp3(intTmp1), ":")))

                    ' An empty value becomes auto. Any value outside the listed set raises at once
                    ' and names the bad value.
                    Select Case strSubsidVarName
                        Case ""
                            varTmp1 = "auto"
                        Case "auto", "stock", "alternate"
                            varTmp1 = strSubsidVarName
                        Case "operation"
                            If blnFromMapping Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 5, 1))
                            varTmp1 = strSubsidVarName
                            blnFoundOperation = True
                        Case Else
                            Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 6, 1) & strSubsidVarName & rpLang("CblvCmpSpecFuns", 19, 6, 2))
                    End Select
                    ' The part is rewritten as its lower-cased value, for example
                    ' "Relation-of-maps: Stock" becomes "relation-of-maps:stock".
                    varTmp3(intTmp1) = "relation-of-maps:" & varTmp1
                End If
                If Trim(Left(varTmp3(intTmp1), lngPos - 1)) = "relation-of-repeats" Then
                    strSubsidVarName = LCase(Trim(rpU.SubstrAfter(varTmp3(intTmp1), ":")))

                    Select Case strSubsidVarName
                        Case ""
                            varTmp2 = "auto"
                        Case "auto", "stock", "alternate"
                            varTmp2 = strSubsidVarName
                        Case "aggregation"
                            If blnFromMapping Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 7, 1))
                            varTmp2 = strSubsidVarName
                            blnFoundAggregation = True
                        Case Else
                            Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 8, 1) & strSubsidVarName & rpLang("CblvCmpSpecFuns", 19, 8, 2))
                    End Select
                    varTmp3(intTmp1) = "relation-of-repeats:" & varTmp2
                End If
            End If
        Next
        ' A missing relation part is appended as "auto" (before a trailing blank part), so the
        ' result always holds both relation parts and the loop below checks them like the others.
        If varTmp1 = "" Then
            rpU.AddStringToArray(varTmp3, "relation-of-maps:auto")
            If Trim(varTmp3(UBound(varTmp3) - 1)) = "" Then varTmp3(UBound(varTmp3)) = varTmp3(UBound(varTmp3) - 1) : varTmp3(UBound(varTmp3) - 1) = "relation-of-maps:auto"
            varTmp1 = "auto"
        End If
        If varTmp2 = "" Then
            rpU.AddStringToArray(varTmp3, "relation-of-repeats:auto")
            If Trim(varTmp3(UBound(varTmp3) - 1)) = "" Then varTmp3(UBound(varTmp3)) = varTmp3(UBound(varTmp3) - 1) : varTmp3(UBound(varTmp3) - 1) = "relation-of-repeats:auto"
            varTmp2 = "auto"
        End If

        ' The second pass rewrites each part in place. The duplicate check at the inner loop
        ' depends on this, because it reads the normalized keys of the parts already handled.
        For intTmp1 = 0 To UBound(varTmp3)
            On Error GoTo ErrOnGetMapMethod
            lngPos = InStr(1, varTmp3(intTmp1), ":", vbTextCompare)
            ' A part with no colon is accepted only when it is the last one and blank, which is
            ' what a trailing ';' leaves. blnTooLong then trims the result.
            If lngPos < 1 Then
                If intTmp1 = UBound(varTmp3) And Trim(varTmp3(intTmp1)) = "" Then
                    blnTooLong = True
                    Exit For
                End If
                Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 9, 1))
            End If
            strSubsidVarName = Trim(rpU.SubstrAfter(varTmp3(intTmp1), ":"))
            varTmp = LCase(Trim(Left(varTmp3(intTmp1), lngPos - 1)))
            If varTmp = "value-temp" Then varTmp = "value-template"
            If varTmp = "node-temp" Then varTmp = "node-template"
            ' Earlier parts all passed the colon check, so Left up to their first colon is their
            ' normalized key. A second "value-temp:x" after "value-template:y" is therefore caught
            ' as a duplicate.
            For intTmp2 = 0 To intTmp1 - 1
                If varTmp = Left(varTmp3(intTmp2), InStr(1, varTmp3(intTmp2), ":", vbTextCompare) - 1) Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 10, 1) & varTmp & rpLang("CblvCmpSpecFuns", 19, 10, 2))
            Next
            ' An empty value is rejected for every key. As a result, the empty case of the
            ' relative-to check further down is never reached.
            If strSubsidVarName = "" Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 11, 1) & varTmp & rpLang("CblvCmpSpecFuns", 19, 11, 2))
            Select Case varTmp
                Case "relation-of-maps", "relation-of-repeats"
                    'not checked in this method variable parsing
                Case "translate"
                    If blnFromMapping Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 12, 1) & varTmp & strErMessInsert)
                    aRgMeth = rXdU.ApposSenseSplitingParts(strSubsidVarName, ",", "")
                    ' A single translate argument gets "space" as its second one. For example,
                    ' "translate:a" is treated as "a,space", and anything other than exactly two
                    ' arguments raises.
                    If UBound(aRgMeth) = 0 Then rpU.AddStringToArray(aRgMeth, "space")
                    If UBound(aRgMeth) <> 1 Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 13, 1))
                    aRgMeth(0) = PrepareMappMethodStringValue(aRgMeth(0))
                    If aRgMeth(0) = "" Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 14, 1))
                    aRgMeth(1) = PrepareMappMethodStringValue(aRgMeth(1))
                    If aRgMeth(1) = "" Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 15, 1))
                    strSubsidVarName = Join(aRgMeth, ",") 'join new element with the separation sign
                Case "prefix", "postfix", "separator-operation", "separator-aggregation", "only-part-before", "only-part-after", "only-part-between"
                    If blnFromMapping Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 16, 1) & varTmp & strErMessInsert)
                    strSubsidVarName = PrepareMappMethodStringValue(strSubsidVarName)
                    If (strSubsidVarName = "") Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 17, 1) & varTmp & rpLang("CblvCmpSpecFuns", 19, 17, 2))
                Case "xpath-count"
                    If blnFromMapping Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 18, 1) & varTmp & strErMessInsert)
                    ' A value starting with '~' is taken to be already prepared and is kept as
                    ' written.
                    If Left(strSubsidVarName, 1) <> "~" Then
                        If blnOutput Then
                            strAppDoc1 = "document"
                        Else
                            strMappAppDoc = CStr(objMappToAppElm.getAttribute("application") + ":" + objMappToAppElm.getAttribute("document"))
                            ' The input document name is the ref attribute after two SubstrAfter
                            ' steps on ':'.
                            strAppDoc1 = rpU.SubstrAfter(rpU.SubstrAfter(CStr(objMappToElem.getAttribute("ref")), ":"), ":")
                        End If
                        strSubsidVarName = PrepareExpression(strSubsidVarName, Not blnOutput, True, objMappToElem.parentNode, strMappType, strMappAppDoc, "", strTransl, strAppDoc1, False, "", False, "", False, False, False, False, False, False, "", False)
                        ' PrepareExpression reports problems through mobjError instead of raising.
                        ' Here the untouched attribute is returned, while the relative-to exits
                        ' below return an empty string.
                        If mobjError.Number <> 0 Then CreateStrMappMethod = strMethodAttr : Exit Function  '---->
                    End If
                Case "round"
                    If blnFromMapping Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 19, 19, 1) & varTmp & strErMessInsert)
                    ' Only whole places from -9 to 9 are accepted. "3" passes and "12" raises.
                    intTmp = rpU.ConvStrToInt(strSubsidVarName)
                    If intTmp < -9 Or intTmp > 9 Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 1, 1))
                    'there is no harm to erase possible leading zeroes
                    strSubsidVarName = CStr(intTmp)
                Case "aggregation"
                    If blnFromMapping Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 2, 1) & varTmp & strErMessInsert)
                    Select Case LCase(strSubsidVarName)
                        Case "sum", "count", "avg", "min", "max", "list"
                            strSubsidVarName = LCase(strSubsidVarName)
                        Case Else
                            Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 3, 1) & strSubsidVarName & rpLang("CblvCmpSpecFuns", 20, 3, 2))
                    End Select
                    ' This marks a multivalued attribute, which the check after the loop requires
                    ' to be paired with relation-of-repeats:aggregation.
                    blnFoundMultivalAttr = True
                Case "operation"
                    If blnFromMapping Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 4, 1) & varTmp & strErMessInsert)
                    Select Case LCase(strSubsidVarName)
                        Case "join", "plus", "minus", "multiply", "div"
                            strSubsidVarName = LCase(strSubsidVarName)
                        Case Else
                            Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 5, 1) & strSubsidVarName & rpLang("CblvCmpSpecFuns", 20, 5, 2))
                    End Select
                    ' This marks an operation part, which the check after the loop requires to be
                    ' paired with relation-of-maps:operation.
                    blnFoundSeparator = True
                Case Else
                    If varTmp = "value-template" Or varTmp = "value-temp" Then
                        varTmp = "value-template"
                        If blnFromMapping Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 6, 1) & varTmp & strErMessInsert)
                        ' The named template must exist as a child element called template, with a
                        ' matching name, under the root of rpCompleting.OwnMappTemps.
                        If (rpCompleting.OwnMappTemps.selectNodes("/*/*[local-name() = '" & "template" & "' and @name='" & strSubsidVarName & "']").length = 0) Then
                            Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 7, 1) & strSubsidVarName & rpLang("CblvCmpSpecFuns", 20, 7, 2))
                        End If
                    ElseIf varTmp = "node-template" Or varTmp = "node-temp" Then
                        varTmp = "node-template"
                        ' Node templates are looked up the same way, but unlike value templates
                        ' they are allowed under an area.
                        If (rpCompleting.OwnMappTemps.selectNodes("/*/*[local-name() = '" & "template" & "' and @name='" & strSubsidVarName & "']").length = 0) Then
                            Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 8, 1) & strSubsidVarName & rpLang("CblvCmpSpecFuns", 20, 8, 2))
                        End If
                    ElseIf varTmp = "relative-to" Then
                        ' A '~' value is kept as it is.
                        If (strSubsidVarName = "" Or Left(strSubsidVarName, 1) = "~") Then 'then no changes to expression
                        Else
                            If strMappType = "input-method" Then
                                strSubsidVarName = PrepareExpression(strSubsidVarName, True, False, objMappToElem.parentNode,
                                  "input-method/relative-to",
                                  rpU.GetAttribute(objMappToAppElm, "application") & ":" & rpU.GetAttribute(objMappToAppElm, "document"), "", rpU.GetChildNdText(objMappToAppElm.parentNode, "name"), "document",
                                  True, "", False, "", False, False, False, False, False, False, "", False)        'for an error message only
                                If mobjError.Number <> 0 Then Exit Function  '---->
                                ' A prepared input expression must have exactly two '~' markers,
                                ' starting with "~in", and the second marker must begin "~aa".
                                ' "~inX~aaY" passes, while "~inX" or "~aaY" raises.
                                If Left(strSubsidVarName, 3) <> "~in" OrElse UBound(Split(strSubsidVarName, "~")) <> 2 OrElse Mid(strSubsidVarName, InStr(2, strSubsidVarName, "~", vbTextCompare), 3) <> "~aa" Then
                                    Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 9, 1))
                                End If
                            Else
                                strSubsidVarName = PrepareExpression(strSubsidVarName, False, False, objMappToElem.parentNode, "output-method/relative-to", "", "", rpU.GetChildNdText(objMappToAppElm.parentNode, "name"), "document",
                                  True, "", False, "", False, False, False, False, False, False, "", False)           'for an error message only
                                If mobjError.Number <> 0 Then Exit Function  '---->
                                ' A prepared output expression must have exactly one '~' marker,
                                ' which is "~aa" at the start.
                                If Left(strSubsidVarName, 3) <> "~aa" Or UBound(Split(strSubsidVarName, "~")) <> 1 Then
                                    Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 10, 1))
                                End If
                            End If
                        End If
                    Else
                        Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 11, 1))
                    End If
            End Select
            ' Every validated part is stored with its canonical key, so aliases such as node-temp
            ' come out as node-template.
            varTmp3(intTmp1) = varTmp & ":" & strSubsidVarName
        Next
        If blnFoundMultivalAttr And Not blnFoundAggregation Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 12, 1))
        If blnFoundSeparator And Not blnFoundOperation Then Err.Raise(1, , rpLang("CblvCmpSpecFuns", 20, 13, 1))
        ' The parts are joined in their stored order, so a relation part that was appended stays
        ' before the trailing blank part, if there is one.
        CreateStrMappMethod = Join(varTmp3, ";")
        ' When the blank last part is empty, the join ends in ';'. Dropping one character removes
        ' it.
        If blnTooLong Then CreateStrMappMethod = Left(CreateStrMappMethod, Len(CreateStrMappMethod) - 1)
        On Error GoTo 0
        Exit Function

' Every raised error lands here. Its message is wrapped with the method type, and the fixed number
' 219 is recorded. There is no Resume, so the function ends with its current result, which is
' normally empty.
ErrOnGetMapMethod:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 20, 14, 1) & strMappType & rpLang("CblvCmpSpecFuns", 20, 14, 2) & Err.Description
            .Number = 219
            .ProcedureName = "CreateStrMappMethod"
        End With
        ' The handler is disarmed so that later errors in the caller are not routed back into this
        ' label.
        On Error GoTo 0

    End Function
End Class
