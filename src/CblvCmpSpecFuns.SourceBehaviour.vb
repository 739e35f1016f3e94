' Validates and normalises a segment's source-behaviour attribute, a semicolon-separated list of
' name:value settings, into the specification string kept for the segment.
' CreateStrSourceBehaviour splits the list and checks each setting against its own rule: a fixed
' keyword list, a yes/no boolean, a positive integer, a source or group looked up from
' objSegmentElm, or path expressions compiled through PrepareExpression. It then rebuilds each
' entry as the trimmed name, a colon and the normalised value. Failures go into the class's shared
' mobjError object rather than being raised, so an empty return alone does not tell a blank input
' from a rejected one. Option Compare Text makes every name match and string comparison below
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvCmpSpecFuns

    ''
    ' Object containing error information.
    '=================================================================================

    '
    ' Create Specifications string from full source syntax stored in Segment attribute
    '>=>>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>=>
    Public Function CreateStrSourceBehaviour(ByVal strSegmentAttribute As String, _
        ByRef objSegmentElm As IXMLDOMElement) As String

        ' Holds one entry per setting; each entry is overwritten in place with its normalised form
        ' so that a single Join can rebuild the whole list at the end.
        Dim strLines() As String
        Dim objTmpSelElement As IXMLDOMElement      ' temp select Element
        ' Set only when the attribute ends with a separator, so the empty slot that Join leaves
        ' can be trimmed off afterwards.
        Dim blnSpecifReq As Boolean
        Dim strTmp As String
        Dim fldNum As Short
        Dim flds() As String, fldName As String, fldValue As String
        Dim flds3() As String
        Dim iColNum As Integer
        Dim k2 As Short
        Dim strErrMsg As String

        ' Return Specifications string from full source syntax stored in Segment attribute
        CreateStrSourceBehaviour = vbNullString

        ' skip if attribute is empty
        If Trim(strSegmentAttribute) = vbNullString Then
            ' A blank or whitespace-only attribute returns an empty string without touching
            ' mobjError, while the error path further down also returns an empty string but sets
            ' error 121.
            CreateStrSourceBehaviour = ""
            Exit Function
        End If

        ' A trailing ";" produces a final empty element, and ";;" in the middle produces an empty
        ' element that fails the colon check below.
        strLines = Split(strSegmentAttribute, ";")
        For fldNum = 0 To UBound(strLines)
            ' manage ending separator
            If fldNum = UBound(strLines) Then
                ' Only the last element may be empty. For "new-source:always;" the split gives two
                ' elements, the second is blank, and the loop stops before that blank element is
                ' parsed as a setting.
                If Trim(strLines(fldNum)) = vbNullString Then
                    blnSpecifReq = True
                    strLines(fldNum) = vbNullString
                    Exit For
                End If
            End If
            ' Splitting into at most two parts keeps any later colons in the value, so
            ' "next-col-list: ::/a" gives the name "next-col-list" and the value " ::/a" intact.
            flds = Split(strLines(fldNum), ":", 2)
            ' An entry with no colon at all, including a blank middle entry, has no value part and
            ' is rejected.
            If UBound(flds) < 1 Then
                strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 24, 10, 1, False, "", False)
                GoTo ExitProcedure
            End If
            ' The name is trimmed but keeps its original case in the output, because the Select
            ' Case match is case-insensitive anyway; "New-Source : ALWAYS" becomes
            ' "New-Source:always".
            fldName = Trim(flds(0))
            If fldName = vbNullString Then
                strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 24, 11, 1, False, "", False)
                GoTo ExitProcedure
            End If
            ' The value may be empty. Settings with a fixed value list then fail their check,
            ' while "brimeria-add-by" and "brimeria-open-by" accept it.
            fldValue = Trim(flds(1))

            ' check the fld value according to the name
            Select Case fldName
                ' For the keyword settings, the comparison is case-insensitive and LCase only
                ' normalises what is written back. An empty value fails because it matches no
                ' keyword.
                Case "new-source"
                    fldValue = LCase(fldValue)
                    If fldValue <> "never" And fldValue <> "possible" And fldValue <> "always" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 24, 12, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 24, 12, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                Case "select-button"
                    fldValue = LCase(fldValue)
                    If fldValue <> "hide" And fldValue <> "show" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 1, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 1, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                Case "open-button"
                    fldValue = LCase(fldValue)
                    If fldValue <> "hide" And fldValue <> "show" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 2, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 2, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                Case "brimeria-add"
                    fldValue = LCase(fldValue)
                    If fldValue <> "hide" And fldValue <> "show" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 13, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 13, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                ' The value must name an element reachable from objSegmentElm whose "view-of" or
                ' "name" child text equals it. An empty value skips the test entirely and is
                ' written back empty.
                Case "brimeria-add-by", "brimeria-open-by"
                    fldValue = LCase(fldValue)
                    objTmpSelElement = _
                        RpTransfer.rXdU.GetDocElemByName(fldValue, objSegmentElm, False, "")
                    ' Test if specified xSource exists
                    If fldValue <> vbNullString And _
                        RpTransfer.rpU.GetChildNdText(objTmpSelElement, "view-of") <> fldValue And _
                        RpTransfer.rpU.GetChildNdText(objTmpSelElement, "name") <> fldValue Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 9, 1, False, "", False) & fldName & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 14, 1, False, "", False) & fldValue
                        GoTo ExitProcedure
                    End If
                Case "brimeria-clear"
                    fldValue = LCase(fldValue)
                    If fldValue <> "hide" And fldValue <> "show" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 13, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 13, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                Case "brimeria-open"
                    fldValue = LCase(fldValue)
                    If fldValue <> "hide" And fldValue <> "show" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 13, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 13, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                Case "specify-button"
                    fldValue = LCase(fldValue)
                    If fldValue <> "hide" And fldValue <> "show" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 3, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 3, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                Case "show-repeats-on-select"
                    fldValue = LCase(fldValue)
                    ' Boolean settings accept true, false, yes or no, and yes/no are rewritten so
                    ' the stored value is always "true" or "false".
                    If fldValue <> "true" And fldValue <> "false" And _
                        fldValue <> "yes" And fldValue <> "no" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 4, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 4, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                    If fldValue = "yes" Then
                        fldValue = "true"
                    ElseIf fldValue = "no" Then
                        fldValue = "false"
                    End If
                Case "brimeria-hide-recounter"
                    fldValue = LCase(fldValue)
                    If fldValue <> "true" And fldValue <> "false" And _
                        fldValue <> "yes" And fldValue <> "no" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 24, 14, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 24, 14, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                    If fldValue = "yes" Then
                        fldValue = "true"
                    ElseIf fldValue = "no" Then
                        fldValue = "false"
                    End If
                Case "group"
                    ' Each comma-separated group name is trimmed, lower-cased and checked with
                    ' CheckOrAddGroupDef before the list is joined back with plain commas.
                    flds3 = Split(fldValue, ",")
                    For k2 = 0 To UBound(flds3)

                        ' If CheckOrAddGroupDef returns Nothing, the function exits at once with
                        ' the empty result assigned at the start, without going through
                        ' ExitProcedure.
                        flds3(k2) = LCase(Trim(flds3(k2)))

                        ' MOD START MAR 28, 2008
                        ' Test if the group is defined or not
                        If CheckOrAddGroupDef(flds3(k2), objSegmentElm) Is Nothing Then Exit Function
                        ' MOD END MAR 28, 2008

                    Next k2
                    fldValue = Join(flds3, ",")
                ' A value that already contains "~" is kept as it stands and is not compiled
                ' again, so the stored form can be fed back through this function.
                Case "next-col-list"
                    ' skip if expression already contains a '~'
                    If InStr(1, fldValue, "~") <> 0 Then
                        Exit Select
                    End If
                    ' check syntax for each expression
                    flds3 = Split(fldValue, ",")
                    ' The value is rebuilt from the compiled expressions, each with a leading
                    ' comma that is stripped after the loop.
                    fldValue = ""
                    For k2 = 0 To UBound(flds3)
                        flds3(k2) = Trim(flds3(k2))
                        ' MOD START MAR 28, 2008
                        If Left(flds3(k2), 3) <> "::/" Then
                            ' Each expression must start with "::/" before it is handed to
                            ' PrepareExpression.
                            strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 5, 1, False, "", False) & flds3(k2) & _
                                RpTransfer.rpLang("CblvCmpSpecFuns", 25, 5, 2, False, "", False)
                            GoTo ExitProcedure
                        End If
                        ' MOD END MAR 28, 2008
                        strTmp = PrepareExpression(flds3(k2), True, False, _
                            objSegmentElm, "next-col-list", RpTransfer.rXdU.GetDocumentNameFromXDSPath(CStr(objSegmentElm.getAttribute("xsource-way"))), _
                            "", "", "document", False, "", False, "", False, False, False, False, False, False, "", False)
                        ' return error ?
                        If mobjError.Number Then
                            ' When PrepareExpression reports an error through mobjError, the
                            ' untouched input attribute is returned and mobjError is not
                            ' overwritten here.
                            CreateStrSourceBehaviour = strSegmentAttribute
                            Exit Function
                        End If
                        ' MOD BEGIN 20040311 Bug Fix
                        ' a field test result can only return one field
                        If UBound(Split(strTmp, "~")) <> 2 OrElse Left(strTmp, 3) <> "~in" OrElse Mid(strTmp, InStr(2, strTmp, "~"), 2) <> "~a" Then
                            ' The compiled text must have exactly two "~" separators, start with
                            ' "~in", and have its second "~" followed by "a", so that it yields a
                            ' single field. Any other shape is rejected with the original
                            ' expression in the message.
                            strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 6, 1, False, "", False) & flds3(k2) & _
                                RpTransfer.rpLang("CblvCmpSpecFuns", 25, 6, 2, False, "", False)
                            GoTo ExitProcedure
                        End If
                        ' MOD END 20040311 Bug Fix
                        fldValue = fldValue & "," & strTmp
                    Next k2
                    ' Removes the leading comma added before the first expression; "~inX~aY" from
                    ' one expression arrives here as ",~inX~aY".
                    fldValue = Mid(fldValue, 2) ' remove extra comma
                ' Follows the same skip, prefix, compile and shape rules as next-col-list, but
                ' reports with its own message numbers.
                Case "next-specif-col-list"
                    ' skip if expression already contains a '~'
                    If InStr(1, fldValue, "~") <> 0 Then
                        Exit Select
                    End If
                    ' check syntax for each expression
                    flds3 = Split(fldValue, ",")
                    fldValue = ""
                    For k2 = 0 To UBound(flds3)
                        flds3(k2) = Trim(flds3(k2))
                        ' MOD START MAR 28, 2008
                        If Left(flds3(k2), 3) <> "::/" Then
                            strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 7, 1, False, "", False) & flds3(k2) & _
                                RpTransfer.rpLang("CblvCmpSpecFuns", 25, 7, 2, False, "", False)
                            GoTo ExitProcedure
                        End If
                        ' MOD END MAR 28, 2008
                        strTmp = PrepareExpression(flds3(k2), True, False, _
                            objSegmentElm, "next-col-list", RpTransfer.rXdU.GetDocumentNameFromXDSPath(CStr(objSegmentElm.getAttribute("xsource-way"))), _
                            "", "", "document", False, "", False, "", False, False, False, False, False, False, "", False)
                        ' return error ?
                        If mobjError.Number Then
                            CreateStrSourceBehaviour = strSegmentAttribute
                            Exit Function
                        End If
                        ' MOD BEGIN 20040311 Bug Fix
                        ' a field test result can only return one field
                        If UBound(Split(strTmp, "~")) <> 2 OrElse Left(strTmp, 3) <> "~in" OrElse Mid(strTmp, InStr(2, strTmp, "~"), 2) <> "~a" Then
                            strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 8, 1, False, "", False) & flds3(k2) & _
                                RpTransfer.rpLang("CblvCmpSpecFuns", 25, 8, 2, False, "", False)
                            GoTo ExitProcedure
                        End If
                        ' MOD END 20040311 Bug Fix
                        fldValue = fldValue & "," & strTmp
                    Next k2
                    fldValue = Mid(fldValue, 2) ' remove extra comma
                Case "start-fdk"
                    ' The message is set before the conversion so that a non-numeric value, caught
                    ' by the error handler, and a value below 1 both report the same text.
                    strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 10, 1, False, "", False)
                    On Error GoTo ExitProcedure
                    ' CInt rounds fractional text, so "3.7" becomes 4, and padded text such as
                    ' "07" is written back as "7".
                    iColNum = CInt(fldValue)
                    If iColNum < 1 Then GoTo ExitProcedure
                    ' Restores default error handling so later failures in the loop are not routed
                    ' to ExitProcedure as start-fdk errors.
                    On Error GoTo 0
                    fldValue = CStr(iColNum)
                Case "disable-bookmarks"
                    fldValue = LCase(fldValue)
                    If fldValue <> "true" And fldValue <> "false" And _
                        fldValue <> "yes" And fldValue <> "no" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 11, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 11, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                    If fldValue = "yes" Then
                        fldValue = "true"
                    ElseIf fldValue = "no" Then
                        fldValue = "false"
                    End If
                Case "save-on-open", "save-draft-on-open"
                    fldValue = LCase(fldValue)
                    If fldValue <> "true" And fldValue <> "false" And _
                        fldValue <> "yes" And fldValue <> "no" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 15, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 15, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                    If fldValue = "yes" Then
                        fldValue = "true"
                    ElseIf fldValue = "no" Then
                        fldValue = "false"
                    End If
                Case "count-at"
                    fldValue = LCase(fldValue)
                    ' Only new, exist and all are accepted, compared case-insensitively and stored
                    ' in lower case.
                    If fldValue <> "new" And fldValue <> "exist" And fldValue <> "all" Then
                        strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 25, 12, 1, False, "", False) & fldValue & _
                            RpTransfer.rpLang("CblvCmpSpecFuns", 25, 12, 2, False, "", False)
                        GoTo ExitProcedure
                    End If
                ' Uses the same skip, prefix, compile and shape rules as the column lists, with
                ' "select-on-change" passed to PrepareExpression as the setting name.
                Case "select-on-change"
                    ' skip if expression already contains a '~'
                    If InStr(1, fldValue, "~") <> 0 Then
                        Exit Select
                    End If
                    ' check syntax for each expression
                    flds3 = Split(fldValue, ",")
                    fldValue = ""
                    For k2 = 0 To UBound(flds3)
                        flds3(k2) = Trim(flds3(k2))
                        ' MOD START MAR 28, 2008
                        If Left(flds3(k2), 3) <> "::/" Then
                            strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 1, 1, False, "", False) & flds3(k2) & _
                                RpTransfer.rpLang("CblvCmpSpecFuns", 26, 1, 2, False, "", False)
                            GoTo ExitProcedure
                        End If
                        ' MOD END MAR 28, 2008
                        strTmp = PrepareExpression(flds3(k2), True, False, _
                            objSegmentElm, "select-on-change", RpTransfer.rXdU.GetDocumentNameFromXDSPath(CStr(objSegmentElm.getAttribute("xsource-way"))), _
                            "", "", "document", False, "", False, "", False, False, False, False, False, False, "", False)
                        ' return error ?
                        If mobjError.Number Then
                            CreateStrSourceBehaviour = strSegmentAttribute
                            Exit Function
                        End If
                        ' MOD BEGIN 20040311 Bug Fix
                        ' a field test result can only return one field
                        If UBound(Split(strTmp, "~")) <> 2 OrElse Left(strTmp, 3) <> "~in" OrElse Mid(strTmp, InStr(2, strTmp, "~"), 2) <> "~a" Then
                            strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 2, 1, False, "", False) & flds3(k2) & _
                                RpTransfer.rpLang("CblvCmpSpecFuns", 26, 2, 2, False, "", False)
                            GoTo ExitProcedure
                        End If
                        ' MOD END 20040311 Bug Fix
                        fldValue = fldValue & "," & strTmp
                    Next k2
                    fldValue = Mid(fldValue, 2) ' remove extra comma
                Case Else
                    ' Any name not matched above is rejected, so every stored setting is one of
                    ' the names this Select Case handles.
                    strErrMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 3, 1, False, "", False) & fldName & _
                        RpTransfer.rpLang("CblvCmpSpecFuns", 26, 3, 2, False, "", False)
                    GoTo ExitProcedure
            End Select
            ' Duplicate names are not detected; each copy is validated and kept in its original
            ' position.
            strLines(fldNum) = fldName & ":" & fldValue
        Next fldNum
        ' If the loop stopped at a trailing blank element, Join leaves a final ";" there, which
        ' the step below removes.
        CreateStrSourceBehaviour = Join(strLines, ";")
        ' manage if empty
        If blnSpecifReq Then
            ' For "a:x;" the join gives "a:x;" and dropping the last character yields "a:x";
            ' without this the stored string would keep a dangling separator.
            CreateStrSourceBehaviour = Left(CreateStrSourceBehaviour, Len(CreateStrSourceBehaviour) - 1)
        End If

        Exit Function
' Every validation failure reaches this point with strErrMsg already built, and the common prefix
' is added to it.
ExitProcedure:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 4, 1, False, "", False) & strErrMsg
            ' Error 121 marks a rejected source-behaviour setting, and ProcedureName identifies
            ' this function as the source for whoever reads mobjError.
            .Number = 121
            .ProcedureName = "CreateStrSourceBehaviour"
        End With
        ' A rejected attribute always returns an empty string, so callers must check mobjError to
        ' tell it apart from a blank input.
        CreateStrSourceBehaviour = ""
    End Function

End Class
