' Works out and checks the initial value for a segment described by an MSXML element.
' CreateStrInitial takes the raw value from the caller or from the element's "initial" attribute.
' Failing those, it uses a source value, the first select option or a default for the data type.
' It strips surrounding quotes, handles the "system" and "null" keywords, and passes every other
' value to CheckInitValueByDType. CheckInitValueByDType parses the segment's "data" word list
' through CblvCompositeProperty and tests the value against its type, with or without apostrophe
' quoting. Both functions report problems by filling the shared mobjError object and still return
' a value. Option Compare Text makes plain string comparisons here, including Select Case,
' case-insensitive.
Option Compare Text

Imports MSXML2


Partial Friend Class CblvCmpSpecFuns

#Region " Creating and check of data values"
    '--------------------------------------------------------------------------------
    Public Function CreateStrInitial(ByRef objSegmentElm As IXMLDOMElement,
                                                ByRef blnExistSourceSegment As Boolean,
                                                Optional ByRef strSourceAttribute As String = "",
                                                Optional ByRef strSegmAttribute As String = "") As String
        Const cstThisSub As String = "CreateStrInitial"
        Dim blnNeedSourceValue As Boolean
        Dim strValue As String
        Dim objValueElm As IXMLDOMElement
        ' Set only for the "system" and "null" keywords, which must bypass the type check because
        ' they are not literal values of the data type.
        Dim blnInvalidInitial As Boolean = False

        '[14b006]
        Dim strData, strDataTyp As String

        ' The optional ByRef arguments can still arrive as Nothing when a caller passes it
        ' explicitly, so they are normalised to empty strings before any comparison.
        If IsNothing(strSegmAttribute) Then strSegmAttribute = ""
        If IsNothing(strSourceAttribute) Then strSourceAttribute = ""
        strData = CStr(objSegmentElm.getAttribute("data"))

        ' A non-empty value from the caller takes precedence, and the element's "initial"
        ' attribute is then ignored. When the attribute is read, it is written back to the
        ' caller's variable because the parameter is ByRef.
        If strSegmAttribute = "" Then
            ' Testing for the attribute node separates an absent attribute from initial="". An
            ' empty attribute still counts as an explicit initial value and goes through the quote
            ' and type handling below.
            If IsNothing(objSegmentElm.getAttributeNode("initial")) Then
                blnNeedSourceValue = True
            Else
                strSegmAttribute = CStr(objSegmentElm.getAttribute("initial"))
            End If
        End If

        ' The data type is read once from the "data" word list and drives both the defaults and
        ' the "system" keyword check.
        strDataTyp = rpU.GetWordValue(strData, "type", False)

        '--14b006
        If blnNeedSourceValue Then
            '-- get the value from source foreign key instance or get from source.
            If blnExistSourceSegment Then
                ' When a source segment exists, its attribute value is taken unchanged, without
                ' quote stripping or type checking.
                strValue = strSourceAttribute
            Else
                ' Otherwise the value of the first option under select is used, so a list-backed
                ' segment starts on its first choice.
                objValueElm = objSegmentElm.selectSingleNode("select/option")
                If Not objValueElm Is Nothing Then
                    strValue = CStr(objValueElm.getAttribute("value"))
                Else
                    ' Fallback defaults by type, for example "0" for a key and "null" for a date;
                    ' a "null" result later makes the data nullable.
                    Select Case strDataTyp
                        Case "number", "currency", "key"
                            strValue = "0"
                        Case "date", "time", "date-time"
                            strValue = "null"
                        Case "boolean"
                            strValue = "false"
                        Case Else
                            strValue = ""
                    End Select
                End If
            End If
            '--14b006
        Else
            strValue = strSegmAttribute
            ' Outer single quotes are removed only when the value is at least two characters long,
            ' so a lone apostrophe is left alone. For example, 'abc' becomes abc.
            If Left(strValue, 1) = "'" And
               Right(strValue, 1) = "'" And
                Len(strValue) > 1 Then
                '[8a014] delete apostrophs around string value
                strValue = Mid$(strValue, 2, Len(strValue) - 2)
            End If
            ' The double-quote strip runs after the single-quote strip. A value such as "'x'"
            ' therefore keeps its inner apostrophes, which are converted further down.
            If Left(strValue, 1) = """" And
               Right(strValue, 1) = """" And
               Len(strValue) > 1 Then
                strValue = Mid$(strValue, 2, Len(strValue) - 2)
                '--14b006
            End If
            '--14b006
            Select Case LCase(Trim(strSegmAttribute))
                ' The keyword test uses the original attribute text, trimmed and lower-cased, not
                ' the quote-stripped value.
                Case "system"
                    '--special value
                    Select Case strDataTyp
                        ' "system" is accepted only for key and date/time types. In that case the
                        ' data is forced to nullable=false and written back to the element's
                        ' "data" attribute.
                        Case "key", "date", "time", "date-time"
                            strValue = "system"
                            blnInvalidInitial = True

                            rpU.SetWordValue(strData, "nullable", "false", False)
                            objSegmentElm.setAttribute("data", strData) '--this should be enough
                        Case Else '[8b006]
                            ' Any other type cannot take "system", so the incompatibility message
                            ' is stored in the function result and picked up by the failure block.
                            CreateStrInitial = rpLang("CblvCmpSpecFuns", 11, 10, 1, False, "", False) '--incompatible
                            GoTo EndFailure
                    End Select
                ' An explicit null initial skips type checking here; nullability is settled after
                ' the branch.
                Case "null"
                    strValue = "null"
                    blnInvalidInitial = True
            End Select

            If Not blnInvalidInitial Then
                ' Inner apostrophes are replaced with a typographic right quote. This is needed
                ' because CheckInitValueByDType is called without apostrophe mode and would reject
                ' any plain apostrophe.
                strValue = Replace(strValue, "'", "’")

                ' The source mechanism is the part of the element's "source" attribute before the
                ' colon. A "foreign" mechanism lets a null pass even when the data is marked
                ' non-nullable.
                strValue = CheckInitValueByDType(strValue,
                                                    strData,
                                                    False, '--already done
                                                    rpU.SubstrBefore(rpU.GetAttribute(objSegmentElm, "source"), ":"))
            End If
        End If

        ' Any null outcome, whether a default, a keyword or a null returned by the type check,
        ' marks the data as nullable=true. This happens only when no nullable word is set yet, so
        ' an explicit nullable=false is not overwritten.
        If LCase(strValue) = "null" Then
            If rpU.GetWordValue(strData, "nullable", False) = "" Then
                If rpU.SetWordValue(strData, "nullable", "true", False) Then
                    objSegmentElm.setAttribute("data", strData)
                End If
            End If
        End If
        CreateStrInitial = strValue

        Exit Function
' Reached only from the "system" branch for an unsupported type, with the incompatibility message
' already held in CreateStrInitial.
EndFailure:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            ' The description wraps the offending attribute text in two language strings, then
            ' adds the specific reason on a new line.
            .Description = rpLang("CblvCmpSpecFuns", 11, 9, 1, False, "", False) & strSegmAttribute &
                                    rpLang("CblvCmpSpecFuns", 11, 9, 2, False, "", False) & vbCrLf & CreateStrInitial
            .Number = 499
            .ProcedureName = cstThisSub
        End With
        On Error GoTo 0
        ' Instead of an error message, the raw initial attribute text is returned; callers learn
        ' of the failure from mobjError.
        CreateStrInitial = strSegmAttribute
    End Function
    '--------------------------------------------------------------------------------
    Public Function CheckInitValueByDType(ByVal strValue As String,
                                            ByRef strData As String,
                                            Optional ByRef blnUsingApostrophes As Boolean = False,
                                            Optional ByVal strSrcMech As String = "") As String
        Const cstThisSub As String = "CheckInitValueByDType"
        Dim objThisDataType As CblvCompositeProperty
        Dim strType, strTemp As String
        Dim shtMaxLgth As Integer

        ' Stays empty if reading the data definition fails, so that early exit returns "".
        CheckInitValueByDType = ""

        '[13a068] add "null" for any datatype
        If LCase(Trim(strValue)) = "null" Then

            ' A null value is rejected only when the data is explicitly nullable=false and the
            ' source mechanism is not "foreign"; otherwise "null" is returned at once without
            ' parsing the data.
            If rpU.GetWordValue(strData, "nullable", False) = "false" And
                strSrcMech <> "foreign" Then
                CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 11, 8, 2, False, "", False) 'attribute cannot be null
                GoTo EndFailure
            Else
                CheckInitValueByDType = "null"
            End If
            Exit Function
        End If

        '[13a068]end
        objThisDataType = New CblvCompositeProperty
        ' The "data" word list is parsed into a composite property so the type and its length and
        ' digit limits can be read as parts.
        If Not objThisDataType.ReadContent("data", strData, False) Then


            ' The parser's error is copied into mobjError and the function returns "" without
            ' passing through the failure block.
            mobjError.AdoptContent(objThisDataType.RpError)
            Exit Function
        End If

        strType = objThisDataType.GetPartValue("type")

        Select Case strType
            Case "text", "varchar", "char",
                    "date", "time", "date-time"
                '8a028 - 27   
                If blnUsingApostrophes Then
                    ' In apostrophe mode the value must contain exactly two apostrophes, one at
                    ' each end. For example, 'abc' plus the appended apostrophe splits into four
                    ' pieces (upper bound 3), while 'a'b' gives five pieces and fails.
                    If Left(strValue, 1) <> "'" Or       '--- must start with apostrophe
                        Right(strValue, 1) <> "'" Or      '--- must end with apostrophe
                        UBound(Split(strValue & "'", "'")) <> 3 Then

                        '-- i.e. cannot be separated string, e.g. '(abc')(def)' 
                        CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 9, 11, 1, False, "", False) & strValue &
                                                        rpLang("CblvCmpSpecFuns", 9, 11, 2, False, "", False)
                        GoTo EndFailure
                    End If
                End If

            Case "imag", "file", "vide"
                '--unidentified procedure for image, file, and vide
                '[8b028] not to report error if only subfolder passed
                If CheckInitValueByDType <> "" And CheckInitValueByDType <> "''" Then
                    CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 1, 1, False, "", False)
                    GoTo EndFailure
                End If
                '-- only subfolder is passed, or empty file name
                '-- no check for double apostrophs allowed
        End Select

        ' Outside apostrophe mode any apostrophe is an error. In apostrophe mode quoted values
        ' pass here because their format was checked above.
        If InStr(1, strValue, "'") > 0 And Not blnUsingApostrophes Then
            CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 2, 1, False, "", False) & strValue &
                                        rpLang("CblvCmpSpecFuns", 10, 2, 2, False, "", False)
            GoTo EndFailure
        End If

Select Case strType
    Case "text", "varchar", "image", "file", "video"
        If blnUsingApostrophes Then
            ' The quotes are removed before measuring length and restored afterwards, so the limit
            ' applies to the content only.
            strValue = rpU.PickUpFromApostrophes(strValue)
        End If

        If strType = "varchar" Or
                strType = "text" Then
            ' max-length is read as a 32-bit integer, so values above 32767 are accepted.
            shtMaxLgth = CInt(objThisDataType.GetPartNumberVal("max-length"))
            If Len(strValue) > shtMaxLgth Then
                CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 3, 1, False, "", False) & strValue &
                                        rpLang("CblvCmpSpecFuns", 10, 3, 2, False, "", False)
                GoTo EndFailure
            End If
        End If
        If blnUsingApostrophes Then
            strValue = "'" & strValue & "'"
        End If

    Case "char"
        If blnUsingApostrophes Then
            strValue = rpU.PickUpFromApostrophes(strValue)
        End If

        shtMaxLgth = CShort(objThisDataType.GetPartNumberVal("length"))
        ' A char value must match the declared length exactly, but an empty value is allowed. With
        ' length 3, "ab" fails and "" passes.
        If Len(strValue) <> shtMaxLgth And strValue <> "" Then
            CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 4, 1, False, "", False) & strValue &
                                    rpLang("CblvCmpSpecFuns", 10, 4, 2, False, "", False)
            GoTo EndFailure
        End If

        If blnUsingApostrophes Then
            strValue = "'" & strValue & "'"
        End If

    Case "key"
        strValue = Trim(strValue)
        ' The trimmed key is compared with what SelectOnlyDigits keeps of it; any character it
        ' drops means the key is invalid.
        If rpU.SelectOnlyDigits(strValue, False, False, False) <> strValue Then
            '-- if any wrong character
            CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 5, 1, False, "", False) & strValue &
                                    rpLang("CblvCmpSpecFuns", 10, 5, 2, False, "", False)
            GoTo EndFailure
        End If

    Case "number", "currency"
        strValue = Trim(strValue)
        ' Same filter as for keys but with two flags switched on; any character the filter removes
        ' causes rejection.
        If rpU.SelectOnlyDigits(strValue, True, True, False) <> strValue Then
            '-- if any wrong character
            CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 6, 1, False, "", False) & strValue &
                                    rpLang("CblvCmpSpecFuns", 10, 6, 2, False, "", False)
            GoTo EndFailure
        End If

        ' -- Length of fraction digits
        shtMaxLgth = CShort(objThisDataType.GetPartNumberVal("fraction-digits"))
        ' Appending "." guarantees that index 1 exists. For example, "12.345" yields fraction
        ' "345", which fails when fraction-digits is 2, while "12" yields "" and passes.
        strTemp = Split(strValue & ".", ".")(1)
        If Len(strTemp) > shtMaxLgth Then
            CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 7, 1, False, "", False) & strValue &
                                    rpLang("CblvCmpSpecFuns", 10, 7, 2, False, "", False)
            GoTo EndFailure
        End If

        ' -- Length of integer digits
        shtMaxLgth = CShort(objThisDataType.GetPartNumberVal("total-digits") -
                            objThisDataType.GetPartNumberVal("fraction-digits"))
        ' Integer digits are limited to total-digits minus fraction-digits, with the minus sign
        ' not counted. With total 5 and fraction 2, "-1234.5" has four integer digits and fails
        ' against a limit of three.
        strTemp = Split(strValue & ".", ".")(0)
        strTemp = Replace(strTemp, "-", "")
        If Len(strTemp) > shtMaxLgth Then
            CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 8, 1, False, "", False) & strValue &
                                    rpLang("CblvCmpSpecFuns", 10, 8, 2, False, "", False)
            GoTo EndFailure
        End If

    Case "boolean"
        strValue = Trim(strValue)
        ' The match against "true" and "false" is case-insensitive because of Option Compare Text,
        ' so "TRUE" is accepted and returned as typed.
        Select Case strValue
            Case "true", "false"
            Case Else
                CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 9, 1, False, "", False) & strValue &
                                        rpLang("CblvCmpSpecFuns", 10, 9, 2, False, "", False)
                '-- if any wrong character
                GoTo EndFailure
        End Select

    Case "date", "date-time"

        If blnUsingApostrophes Then
            strValue = Trim(rpU.PickUpFromApostrophes(strValue))
        End If
        '[3a008] ConvertToDate from "" returns "00:00:00".
        If strValue = "" Then
            CheckInitValueByDType = "null" '[13a196]
            Exit Function
        End If

        ' A conversion result equal to the OLE Automation zero date is treated as "could not
        ' convert". Empty input was handled just above because it would also yield that zero
        ' value.
        If rpU.ConvertToDate(strValue) = DateTime.FromOADate(0) Then
            '--try to convert date
            CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 10, 1, False, "", False) & strValue &
                                    rpLang("CblvCmpSpecFuns", 10, 10, 2, False, "", False)
            GoTo EndFailure

        End If
        If blnUsingApostrophes Then
            strValue = "'" & strValue & "'"
        End If

    Case "time"
        If blnUsingApostrophes Then
            strValue = Trim(rpU.PickUpFromApostrophes(strValue))
        End If
        '[9c027] ConvertToDate from "" returns "00:00:00".
        If strValue = "" Then
            CheckInitValueByDType = "null"
            Exit Function
        End If
        ' Appending ":" guarantees the hour and minute pieces exist. An hour such as "12" alone
        ' therefore leaves an empty minute piece and fails below.
        strTemp = Split(strValue & ":", ":")(0)
        If Trim(strTemp) <> rpU.SelectOnlyDigits(strTemp, False, False, False) Or
            Trim(strTemp) = "" Then
            CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 10, 11, 1, False, "", False)
            GoTo EndFailure
        End If
        ' Hours must be 0 to 23; non-digit and empty parts were already rejected just above.
        If rpU.ConvertToInt(strTemp) < 0 Or rpU.ConvertToInt(strTemp) > 23 Then
            CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 11, 1, 1, False, "", False)
            GoTo EndFailure
        End If
        ' A minute piece is required and must hold only digits.
        strTemp = Split(strValue & ":", ":")(1)
            If Trim(strTemp) <> rpU.SelectOnlyDigits(strTemp, False, False, False) Or
                Trim(strTemp) = "" Then

                CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 11, 2, 1, False, "", False)
                GoTo EndFailure
            End If

            If rpU.ConvertToInt(strTemp) < 0 Or rpU.ConvertToInt(strTemp) > 59 Then
                CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 11, 3, 1, False, "", False)
                GoTo EndFailure
            End If

            ' Seconds are checked only when the value has at least two colons. For example,
            ' "12:30:15" plus ":" splits into four pieces (upper bound 3), while "12:30" gives
            ' upper bound 2 and skips this check.
            If UBound(Split(strValue & ":", ":")) > 2 Then  '-- if all seconds existing
                strTemp = Split(strValue & ":", ":")(2)
                If Trim(strTemp) <> rpU.SelectOnlyDigits(strTemp, False, False, False) Or
                    Trim(strTemp) = "" Then
                    CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 11, 4, 1, False, "", False)
                    GoTo EndFailure
                End If

                If rpU.ConvertToInt(strTemp) < 0 Or rpU.ConvertToInt(strTemp) > 59 Then
                    CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 11, 5, 1, False, "", False)
                    GoTo EndFailure
                End If
            End If
            '-- if more than HH:MM:SS
        If UBound(Split(strValue & ":", ":")) > 3 Then
            ' Upper bound 4 or more means a fourth colon-separated part, such as "12:30:15:00",
            ' which is more than hours, minutes and seconds.
            CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 11, 6, 1, False, "", False)
            GoTo EndFailure
        End If
        If blnUsingApostrophes Then
            strValue = "'" & strValue & "'"
        End If
    ' Types not listed, including the short "imag" and "vide" forms accepted by the first check,
    ' end here as unsupported, with the whole data string shown in the message.
    Case Else
        CheckInitValueByDType = rpLang("CblvCmpSpecFuns", 11, 7, 1, False, "", False) & strData &
                                rpLang("CblvCmpSpecFuns", 11, 7, 2, False, "", False)
        GoTo EndFailure
End Select

        ' On success the possibly trimmed and re-quoted value is returned; in apostrophe mode it
        ' is wrapped again.
        CheckInitValueByDType = strValue
        Exit Function
EndFailure:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"         '--3a003 was "clsRplCompSpecFB"
            ' The stored type-specific message, or the null-not-allowed message, is prefixed with
            ' a common language string.
            .Description = rpLang("CblvCmpSpecFuns", 11, 8, 1, False, "", False) & CheckInitValueByDType
            .Number = 137
            .ProcedureName = cstThisSub
        End With
        ' The result is replaced by the working value, so a caller detects failure only through
        ' mobjError, not through the returned string.
        CheckInitValueByDType = strValue '--to avoid error in module
    End Function
#End Region

End Class
