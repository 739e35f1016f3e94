' Evaluates a compact tilde-encoded expression language against XML elements and returns the
' result as text in a requested data type. CountExpressToString is the entry point. CountExpress
' scans the tokens from left to right: element text comes through GetDocValue, constants through
' GetVarValFromStr, and bracketed groups and function calls through recursion into itself and
' CountFunction. Each operand is folded into a running varValue using the operator read before it.
' Values travel as varValue records tagged by valType, which the CVarValTo* helpers and comparison
' routines convert between, and AdaptVarToDType formats the final result. Option Compare Text
' makes every string comparison here case-insensitive, including token codes, Select Case labels
' and Like.
Option Compare Text

''' <summary>
''' Keeps a lazily loaded shared-settings document and a cached serial for today across calls, so
''' one instance reuses both for every expression it evaluates.
''' </summary>
Friend Class CblvToolRecCalc


    ''' <summary>
    ''' Tagged value: valType names which field is meaningful ("string", "number", "double", "long",
    ''' "boolean"; readers also accept "date" and "time"). A record set to Nothing has valType
    ''' Nothing, which matches no case in any conversion helper.
    ''' </summary>
    Private Structure varValue
        Dim valType As String
        Dim stringVal As String
        Dim doubleVal As Double
        Dim numberVal As Double
        Dim boolVal As Boolean
        ''' <summary>
        ''' Kept as text; the year, month and day functions and the date and time formatting read
        ''' it.
        ''' </summary>
        Dim dateVal As String
        Dim longVal As Integer
    End Structure

    ''' <summary>
    ''' Shared settings document, loaded on first use by FnSSetting and kept loaded afterwards.
    ''' </summary>
    Private mobjShSett As CdatTlsXML
    ''' <summary>
    ''' Today's date as an OLE Automation serial; 0 means it has not been fetched yet (see FnToday).
    ''' </summary>
    Private mlngToday As Integer

    Public Sub New()
        mobjShSett = New CdatTlsXML
    End Sub

    ''' <summary>
    ''' Evaluates the whole expression without a variables element and formats the result for
    ''' strDType. For example, a type starting "numb" gives number text and one starting "date"
    ''' gives yyyy-MM-dd.
    ''' </summary>
    Public Function CountExpressToString(ByRef strExpress As String, ByRef objDocElem As MSXML2.IXMLDOMElement,
                                         ByRef objMatchElm As MSXML2.IXMLDOMElement, ByRef objXProtElm As MSXML2.IXMLDOMElement,
                                         ByRef strDType As String) As String

        Return AdaptVarToDType(CountExpress(strExpress, objDocElem, objMatchElm, , objXProtElm), strDType)

    End Function

    ''' <summary>
    ''' Every operand and operator starts with "~". Operands are "~b" (a group closed by "~br"),
    ''' "~f" (a function call), "~r" and "~a" (element text by XPath), "~v" (a constant) and "~$" (a
    ''' variable). The third character of a value token is its type letter. Operators are three
    ''' characters long and alternate with operands. Evaluation runs strictly left to right with no
    ''' precedence, so "~vn2~mp~vn3~mc~vn4" gives (2+3)*4 = 20. intLevel only indents the trace and
    ''' grows by one per nested call.
    ''' </summary>
    Private Function CountExpress(ByRef strExpress As String, ByRef objDocElem As MSXML2.IXMLDOMElement,
                                  ByRef objMatchElm As MSXML2.IXMLDOMElement,
                                  Optional ByRef objVariables As MSXML2.IXMLDOMElement = Nothing,
                                  Optional ByRef objXProtElm As MSXML2.IXMLDOMElement = Nothing,
                                  Optional ByRef intLevel As Short = 0) As varValue

        Dim varValue As varValue
        Dim objXProtChldElm As MSXML2.IXMLDOMElement
        Dim intLevel2 As Short
        Dim blnNewOper As Boolean
        Dim varPartVal As varValue
        Dim strPartInitChars As String
        Dim strExpressCopy2 As String
        Dim iP As Short
        Dim iC As Short
        Dim iE As Short
        Dim lp As Short

        If ftTransfer.recntProps.DoDetProt Then
            With ftTransfer.recntProps.CntDetailProt
                .AddLine(ftTransfer.fTools.Utils.GetSpaces((intLevel * 3)) & "CountExpress (" & intLevel & "): " & ftTransfer.fTools.Utils.TranslateExpress(strExpress, True), False, "")
            End With
        End If


        ' Start from an empty value; the first operand replaces it whole in the Else branch
        ' further down.
        varValue = Nothing

        strPartInitChars = ""

        varPartVal = Nothing

        ' Blank or whitespace-only text raises error 300, and the message carries the source
        ' element's XML.
        If Trim(strExpress) = "" Then
            Err.Raise(300, "CountExpress", ftTransfer.ftLang("CblvRcCalculator", 1, 1, 1, False) & vbCrLf & vbCrLf &
                                              ftTransfer.ftLang("CblvRcCalculator", 1, 1, 2, False) & vbCrLf & objDocElem.xml)
        End If

        iC = Len(strExpress)
        iP = 1

        ' iP points at the next token. The loop stops when no further "~" exists (iP becomes 0) or
        ' when the last value token ran to the end of the text (iE reaches Len+1). Bracket and
        ' function tokens leave iE unchanged and end the loop only through iP.
        Do Until iP <= 0 Or iE >= iC


            If blnNewOper Then 'It is a new operator after this value have been counted

                ' The operator code is held until the next operand has been read.
                strPartInitChars = Mid(strExpress, iP, 3)

                SetXProtNode(objXProtElm, "operator", , , , Mid(strExpress, iP, 3))

                iP = iP + 3

                blnNewOper = False

            Else


                Select Case Mid(strExpress, iP, 2)

                    Case "~b"

                        ' The group's content starts after the three-character opener. Trace for
                        ' "~bo~vn5~mp~vn2~br~mc~vn3": the opener is at 1 and the content starts at
                        ' 4. The matching "~br" is found at 15, so the group is "~vn5~mp~vn2",
                        ' which gives 7. iP then moves to "~mc" at 18, and the whole expression
                        ' gives 7*3 = 21.
                        intLevel2 = iP + 3
                        iP = iP + 1
                        lp = 1

                        ' Each later "~b" followed by "r" closes a level and any other "~b" opens
                        ' one. Nested groups are therefore skipped until the opener's own "~br" is
                        ' reached.
                        Do While lp > 0

                            iP = InStr(iP + 1, strExpress, "~b", CompareMethod.Text)

                            If GetPartTpCh(strExpress, iP) = "r" Then
                                lp = lp - 1
                            Else
                                lp = lp + 1
                            End If

                        Loop

                        strExpressCopy2 = Mid(strExpress, intLevel2, iP - intLevel2)
                        ' Jump to the token after the closing "~br". The result is 0 when the
                        ' group ends the text, which ends the loop.
                        iP = InStr(iP + 1, strExpress, "~", CompareMethod.Text)

                        objXProtChldElm = SetXProtNode(objXProtElm, "bracket", , , strExpressCopy2)

                        ' The group is evaluated as a full sub-expression one level deeper and
                        ' then used as a single operand.
                        varPartVal = CountExpress(strExpressCopy2, objDocElem, objMatchElm, objVariables, objXProtChldElm, intLevel + 1)

                    Case "~f"

                        ' The slice handed to CountFunction runs from "~f" up to, but not
                        ' including, the closing "~br". It therefore holds the name, the opening
                        ' bracket and the arguments separated by "~dc".
                        intLevel2 = iP
                        ' Skip to the function's own opening bracket first, so that this bracket
                        ' counts as depth 1.
                        iP = InStr(iP + 1, strExpress, "~b", CompareMethod.Text)
                        lp = 1

                        Do While lp > 0

                            iP = InStr(iP + 1, strExpress, "~b", CompareMethod.Text)

                            If GetPartTpCh(strExpress, iP) = "r" Then
                                lp = lp - 1
                            Else
                                lp = lp + 1
                            End If

                        Loop

                        strExpressCopy2 = Mid(strExpress, intLevel2, iP - intLevel2)
                        iP = InStr(iP + 1, strExpress, "~", CompareMethod.Text)

                        varPartVal = CountFunction(strExpressCopy2, objVariables, objDocElem, objMatchElm, objXProtElm, intLevel + 1)

                    Case "~r", "~a"

                        ' A value token ends at the next "~", or one past the end of the text when
                        ' there is none. GetPartVal then takes the characters after the
                        ' three-character prefix.
                        iE = InStr(iP + 1, strExpress, "~", CompareMethod.Text)
                        If iE = 0 Then iE = Len(strExpress) + 1

                        ' The XPath and the type letter both come from the token. For example,
                        ' "~rn/a/b" reads /a/b under the document element as a number.
                        varPartVal = GetDocValue(objDocElem, GetPartVal(strExpress, iE, iP), GetPartTpCh(strExpress, iP), objMatchElm, intLevel + 1)
                        SetXProtNode(objXProtElm, "element",, GetPartVal(strExpress, iE, iP))

                        iP = iE

                    Case "~v"

                        iE = InStr(iP + 1, strExpress, "~", CompareMethod.Text)
                        If iE = 0 Then iE = Len(strExpress) + 1

                        ' blnTAsTrue is True here, so a constant with type letter "t" is boolean
                        ' true rather than a millisecond count, and "f" is false. "~vn10" is the
                        ' number 10.
                        varPartVal = GetVarValFromStr(GetPartVal(strExpress, iE, iP), GetPartTpCh(strExpress, iP), True, False)

                        SetXProtNode(objXProtElm, "constant",, GetPartVal(strExpress, iE, iP))

                        iP = iE

                    Case "~$"

                        iE = InStr(iP + 1, strExpress, "~", CompareMethod.Text)
                        If iE = 0 Then iE = Len(strExpress) + 1

                        ' The variable name is everything after "~$" up to the next "~". Its value
                        ' attribute is looked up on the variable child with that name. The text
                        ' from the fourth character of the token is passed as the type selector.
                        varPartVal = GetVarValFromStr(ftTransfer.fTools.Utils.GetChildAttribute(objVariables, "./variable[@name='" & Mid(strExpress, iP + 2, iE - iP - 2) & "']", "value"),
                                                         GetPartVal(strExpress, iE, iP))

                        SetXProtNode(objXProtElm, "variable",, GetPartVal(strExpress, iE, iP))

                        iP = iE

                    Case Else

                        ' Any other prefix raises error 300 with the whole expression in the
                        ' message. This includes an operator code appearing where an operand is
                        ' expected.
                        Err.Raise(300, "CountExpress", ftTransfer.ftLang("CblvRcCalculator", 1, 2, 1, False) &
                                  strExpress & ftTransfer.ftLang("CblvRcCalculator", 1, 2, 2, False))

                End Select

                ' A pending operator combines the running value (left side) with the operand just
                ' read (right side). Without one, this operand is the first and becomes the
                ' running value.
                If strPartInitChars <> "" Then

                    Select Case Left(strPartInitChars, 2)

                        Case "~m" 'math

                            ' Both sides go through CVarValToDbl, so strings, numbers, longs and
                            ' doubles mix freely and booleans count as 0. Division by zero yields
                            ' Infinity or NaN rather than an exception.
                            Select Case Right(strPartInitChars, 1)
                                Case "p" 'plus

                                    varValue.doubleVal = CVarValToDbl(varValue) + CVarValToDbl(varPartVal)

                                Case "m" 'minus

                                    varValue.doubleVal = CVarValToDbl(varValue) - CVarValToDbl(varPartVal)

                                Case "c" 'multip

                                    varValue.doubleVal = CVarValToDbl(varValue) * CVarValToDbl(varPartVal)

                                Case "d" 'div

                                    varValue.doubleVal = CVarValToDbl(varValue) / CVarValToDbl(varPartVal)

                            End Select

                            ' Only doubleVal and valType are set; other fields keep whatever the
                            ' left operand held.
                            varValue.valType = "double"

                        Case "~c" 'comporation

                            ' Greater-than and less-than use IsAGreaterThenB, which compares only
                            ' matching types or a double side. The or-equal variants convert both
                            ' sides to doubles instead. So number 5 against long 3 is False for
                            ' "~ca" but True for "~cc".
                            Select Case Right(strPartInitChars, 1)
                                Case "a" 'greater then

                                    varValue.boolVal = IsAGreaterThenB(varValue, varPartVal)

                                Case "b" 'less then

                                    ' Less-than is greater-than with the operands swapped.
                                    varValue.boolVal = IsAGreaterThenB(varPartVal, varValue)

                                Case "c" 'g or e

                                    varValue.boolVal = IIf(CVarValToDbl(varValue) >= CVarValToDbl(varPartVal), True, False)

                                Case "d" 'l or e

                                    varValue.boolVal = IIf(CVarValToDbl(varValue) <= CVarValToDbl(varPartVal), True, False)

                                Case "e" 'equal

                                    varValue.boolVal = IsAEqualB(varValue, varPartVal)

                                Case "f" 'not equal

                                    varValue.boolVal = Not IsAEqualB(varValue, varPartVal)

                                Case "g" 'like

                                    ' Like matches the raw stringVal fields and, under Option
                                    ' Compare Text, ignores case.
                                    varValue.boolVal = IIf(varValue.stringVal Like varPartVal.stringVal, True, False)

                            End Select

                            varValue.valType = "boolean"
                        Case "~l" 'logic

                            ' Only the right operand is checked for boolean type; failure raises
                            ' error 111 quoting the expression.
                            If varPartVal.valType <> "boolean" Then
                                Err.Raise(111, "CountExpress", ftTransfer.ftLang("CblvRcCalculator", 1, 3, 1, False) & vbCrLf &
                                          ftTransfer.ftLang("CblvRcCalculator", 1, 3, 2, False) & strExpress & " )")
                            End If


                            ' Any suffix other than "a" is treated as Or.
                            If Right(strPartInitChars, 1) = "a" Then
                                varValue.boolVal = IIf(varValue.boolVal And varPartVal.boolVal, True, False)
                            Else
                                varValue.boolVal = IIf(varValue.boolVal Or varPartVal.boolVal, True, False)
                            End If

                            varValue.valType = "boolean"

                        Case "~j" 'join

                            ' Only "~jn" is handled. It appends the raw stringVal fields with no
                            ' conversion, so an operand of another type contributes whatever its
                            ' stringVal holds.
                            Select Case Left(strPartInitChars, 3)

                                Case "~jn"

                                    varValue.stringVal = varValue.stringVal & varPartVal.stringVal
                                    varValue.valType = "string"

                            End Select

                    End Select

                    ' Clear the pending operator so that the next operand is combined only with
                    ' the next operator.
                    strPartInitChars = ""

                Else

                    varValue = varPartVal

                End If


                ' After any operand, the next token is read as an operator.
                blnNewOper = True

            End If

        Loop

        SetXProtValueAtt(objXProtElm, varValue)

        ' The trace formats the result by its own type name, so a "number" prints as a number and
        ' unlisted types go through CVarValToStr.
        If ftTransfer.recntProps.DoDetProt Then
            With ftTransfer.recntProps.CntDetailProt
                .AddLine(ftTransfer.fTools.Utils.GetSpaces((intLevel * 3)) & ">> RESULT (" & intLevel & ") = " & AdaptVarToDType(varValue, varValue.valType), False, "")
            End With
        End If

        CountExpress = varValue

    End Function

    ''' <summary>
    ''' The slice holds "~f", one character, the name, a three-character opening bracket, then
    ''' arguments separated by "~dc". For "~fxround~bo~vn3.14159~dc~vn2" the name is characters 4 to
    ''' 8, "round". The arguments start at 7+5 = 12 and split into "~vn3.14159" and "~vn2", so the
    ''' result is 3.14.
    ''' </summary>
    Private Function CountFunction(ByRef strFnExpress As String, ByRef objVariables As MSXML2.IXMLDOMElement,
                                   ByRef objDocElem As MSXML2.IXMLDOMElement, ByRef objMatchElm As MSXML2.IXMLDOMElement,
                                   ByRef objParXProtElm As MSXML2.IXMLDOMElement, Optional ByRef intLevel As Short = 0) As varValue


        Dim varValue As varValue
        Dim strFnName As String
        Dim strArgument As String
        Dim lpB As Short
        Dim lpArg As Short
        Dim aArguments() As String
        Dim ipA1 As Short
        Dim objXProtArgElm As MSXML2.IXMLDOMElement
        Dim objFnXProtElm As MSXML2.IXMLDOMElement
        Dim avarArgsValue() As varValue
        Dim ipV As Short


        '~F~dcposit"~b"state~jp~a"3"~e~b"~f~dclimit~dc~r~a"position"~e~b~a"state"~jp~a"1"~dc~v"10"s~e~b

        If ftTransfer.recntProps.DoDetProt Then
            With ftTransfer.recntProps.CntDetailProt
                .AddLine(ftTransfer.fTools.Utils.GetSpaces((intLevel * 3)) & "CountFunction (" & intLevel & "): " & ftTransfer.fTools.Utils.TranslateExpress(strFnExpress, True) & ")", False, "")
            End With
        End If

        varValue = Nothing

        ' The name ends at the first "~" after the leading one, so a name cannot contain a tilde.
        strFnName = Mid(strFnExpress, 4, InStr(2, strFnExpress, "~", CompareMethod.Text) - 4)

        ' The array always keeps one spare trailing slot. After n arguments, indices 0 to n-1 hold
        ' them and index n holds an empty varValue, so a function may read one index past what was
        ' supplied.
        ReDim Preserve avarArgsValue(0)

        objFnXProtElm = SetXProtNode(objParXProtElm, "function", strFnName)

        ' Splitting on "~dc" also cuts inside nested calls; the depth counter lpB glues those
        ' pieces back together.
        aArguments = Split(Mid(strFnExpress, 7 + Len(strFnName)), "~dc", , CompareMethod.Text)

        For lpArg = 0 To UBound(aArguments)

            ' While inside a nested bracket, update the depth from this piece and append it with
            ' its separator restored.
            If lpB > 0 Then

                ipA1 = InStr(1, aArguments(lpArg), "~b", CompareMethod.Text)

                Do Until ipA1 = 0

                    If Mid(aArguments(lpArg), ipA1 + 2, 1) = "r" Then
                        lpB = lpB - 1
                    Else
                        lpB = lpB + 1
                    End If

                    ipA1 = InStr(ipA1 + 2, aArguments(lpArg), "~b", CompareMethod.Text)

                Loop

                strArgument = strArgument & "~dc" & aArguments(lpArg)

            Else

                ' Depth is zero, so the collected text is a complete argument and is evaluated
                ' before the next one starts. A " " placeholder from an empty piece reserves a
                ' slot but is not evaluated, so that slot stays empty.
                If strArgument <> "" Then

                    ipV = UBound(avarArgsValue)
                    ReDim Preserve avarArgsValue(ipV + 1)

                    If strArgument <> " " Then

                        objXProtArgElm = SetXProtNode(objFnXProtElm, "argument",, , strArgument)

                        avarArgsValue(UBound(avarArgsValue) - 1) = CountExpress(strArgument, objDocElem, objMatchElm, objVariables, objXProtArgElm, intLevel + 1)

                    End If

                    strArgument = ""

                End If

                ' Count the brackets opened and closed in the new piece; a positive depth means
                ' the following pieces belong to this argument.
                ipA1 = InStr(1, aArguments(lpArg), "~b", CompareMethod.Text)

                Do Until ipA1 = 0

                    If Mid(aArguments(lpArg), ipA1 + 2, 1) = "r" Then
                        lpB = lpB - 1
                    Else
                        lpB = lpB + 1
                    End If

                    ipA1 = InStr(ipA1 + 2, aArguments(lpArg), "~b", CompareMethod.Text)

                Loop

                strArgument = aArguments(lpArg)

                If strArgument = "" Then strArgument = " "

            End If

        Next lpArg

        ' The last argument has no following piece to trigger its evaluation, so it is flushed
        ' here.
        If strArgument <> "" Then

            ipV = UBound(avarArgsValue)
            ReDim Preserve avarArgsValue(ipV + 1)

            If strArgument <> " " Then

                objXProtArgElm = SetXProtNode(objFnXProtElm, "argument",, , strArgument)

                avarArgsValue(UBound(avarArgsValue) - 1) = CountExpress(strArgument, objDocElem, objMatchElm, objVariables, objXProtArgElm, intLevel + 1)

            End If

            strArgument = ""

        End If


        ' Built-ins read their arguments by position. A missing argument is an empty varValue,
        ' which converts to 0, empty text or False.
        Select Case strFnName

            Case "not" 'boolExpress

                NameArguments("bExpress", objFnXProtElm)

                varValue.boolVal = IIf(avarArgsValue(0).boolVal, False, True)
                varValue.valType = "boolean"

            Case "cNum" 'string

                NameArguments("string", objFnXProtElm)

                varValue.doubleVal = CVarValToDbl(avarArgsValue(0))
                varValue.valType = "double"

            Case "cStr" 'number

                NameArguments("number", objFnXProtElm)

                varValue.stringVal = CVarValToStr(avarArgsValue(0))
                varValue.valType = "string"

            Case "year" 'date

                NameArguments("date", objFnXProtElm)

                ' year, month and day read the dateVal text field of the argument.
                varValue.longVal = Year(avarArgsValue(0).dateVal)
                varValue.valType = "long"

            Case "month" 'date

                NameArguments("date", objFnXProtElm)

                varValue.longVal = Month(avarArgsValue(0).dateVal)
                varValue.valType = "long"

            Case "day" 'date

                NameArguments("date", objFnXProtElm)

                varValue.longVal = DateAndTime.Day(avarArgsValue(0).dateVal)
                varValue.valType = "long"

            Case "round" 'number,nRoundTo

                NameArguments("number,nRoundTo", objFnXProtElm)

                ' The number of decimal places is the absolute value of the second argument, so
                ' round(3.14159, -2) gives 3.14. Math.Round rounds exact halves to even.
                varValue.doubleVal = Math.Round(CVarValToDbl(avarArgsValue(0)), Math.Abs(CVarValToLng(avarArgsValue(1))))
                varValue.valType = "double"

            Case "min" 'number1,number2

                NameArguments("number1,number2", objFnXProtElm)

                varValue = FnMin(avarArgsValue(0), avarArgsValue(1))

            Case "max" 'number1,number2

                NameArguments("number1,number2", objFnXProtElm)

                varValue = FnMax(avarArgsValue(0), avarArgsValue(1))

            Case "int" 'number

                NameArguments("number", objFnXProtElm)

                ' Int rounds toward negative infinity, so -2.5 gives -3.
                varValue.longVal = Int(CVarValToDbl(avarArgsValue(0)))
                varValue.valType = "long"

            Case "abs" 'number

                NameArguments("number", objFnXProtElm)

                varValue.doubleVal = Math.Abs(CVarValToDbl(avarArgsValue(0)))
                varValue.valType = "double"

            Case "sIf" 'bTest,sTruePart,sFalsePart

                NameArguments("bTest,sTruePart,sFalsePart", objFnXProtElm)

                varValue.stringVal = IIf(avarArgsValue(0).boolVal, CVarValToStr(avarArgsValue(1)), CVarValToStr(avarArgsValue(2)))
                varValue.valType = "string"

            Case "nIf" 'bTest,nTruePart,nFalsePart

                NameArguments("bTest,nTruePart,nFalsePart", objFnXProtElm)

                varValue.numberVal = IIf(avarArgsValue(0).boolVal, CVarValToDbl(avarArgsValue(1)), CVarValToDbl(avarArgsValue(2)))
                varValue.valType = "number"

            Case "substring" 'string,nFromIndex,nLength

                NameArguments("string,nFromIndex,nLength", objFnXProtElm)

                ' Positions are 1-based as in Mid, so substring("abcdef", 2, 3) gives "bcd".
                varValue.stringVal = Mid(CVarValToStr(avarArgsValue(0)), CVarValToLng(avarArgsValue(1)), CVarValToLng(avarArgsValue(2)))
                varValue.valType = "string"

            Case "left" 'string,nLength

                NameArguments("string,nLength", objFnXProtElm)

                varValue.stringVal = Left(CVarValToStr(avarArgsValue(0)), CVarValToLng(avarArgsValue(1)))
                varValue.valType = "string"

            Case "right" 'string,nLength

                NameArguments("string,nLength", objFnXProtElm)

                varValue.stringVal = Right(CVarValToStr(avarArgsValue(0)), CVarValToLng(avarArgsValue(1)))
                varValue.valType = "string"

            Case "len" 'string

                NameArguments("string", objFnXProtElm)

                varValue.longVal = Len(CVarValToStr(avarArgsValue(0)))
                varValue.valType = "long"

            Case "limit" 'number,sLimits

                NameArguments("number,sLimits", objFnXProtElm)

                varValue = FnLimit(avarArgsValue(0), avarArgsValue(1))

            Case "convPNCtoDate" 'sPNCode

                NameArguments("sPNCode", objFnXProtElm)

                varValue = FnConvPNCtoDate(avarArgsValue(0))

            ' today takes no arguments and returns the serial cached in mlngToday.
            Case "today"

                varValue = FnToday()

            Case "serialToDate" 'nSerialNo

                NameArguments("nSerialNo", objFnXProtElm)

                varValue = FnSerialToDate(avarArgsValue(0))

            Case "dateToSerial" 'date

                NameArguments("date", objFnXProtElm)

                varValue = FnDateToSerial(avarArgsValue(0))


            Case "milisecToTime" 'nMilisec

                NameArguments("nMilisec", objFnXProtElm)

                varValue = FnMilisecToTime(avarArgsValue(0))

            Case "timeToMilisec" 'time

                NameArguments("time", objFnXProtElm)

                varValue = FnTimeToMilisec(avarArgsValue(0))

            Case "exponencial" 'number,nExp

                NameArguments("number,nExp", objFnXProtElm)

                varValue.doubleVal = Math.Pow(CVarValToDbl(avarArgsValue(0)), CVarValToDbl(avarArgsValue(1)))
                varValue.valType = "double"

            Case "sSetting" 'sRef

                NameArguments("sRef", objFnXProtElm)

                varValue = FnSSetting(avarArgsValue(0))

            Case "nSetting" 'sRef

                NameArguments("sRef", objFnXProtElm)

                varValue = FnNSetting(avarArgsValue(0))

            Case Else

                ' An unknown name leaves the result empty and only writes an error attribute to
                ' the protocol element.
                ftTransfer.fTools.Utils.SetAttribute(objFnXProtElm, "error", ftTransfer.ftLang("CblvRcCalculator", 1, 4, 1, False))

        End Select

        SetXProtValueAtt(objFnXProtElm, varValue)

        If ftTransfer.recntProps.DoDetProt Then
            With ftTransfer.recntProps.CntDetailProt
                .AddLine(ftTransfer.fTools.Utils.GetSpaces((intLevel * 3)) & ">> FN-RES " & strFnName & " (" & intLevel & ") = " & CVarValToStr(varValue), False, "")
            End With
        End If

        CountFunction = varValue

    End Function

    ''' <summary>
    ''' Returns a token's value part: the characters after its three-character prefix, up to
    ''' intNewPos. For "~vn10" at position 1 with intNewPos 6 this is Mid(..., 4, 2) = "10".
    ''' </summary>
    Private Function GetPartVal(ByRef strExpress As String, ByRef intNewPos As Short, ByRef intActPos As Short) As String

        GetPartVal = Mid(strExpress, intActPos + 3, intNewPos - intActPos - 3)

    End Function


    ''' <summary>
    ''' Returns the character after the two-character prefix. This is the type letter of a value
    ''' token, or "r" for a closing bracket.
    ''' </summary>
    Private Function GetPartTpCh(ByRef strExpress As String, ByRef intActPos As Short) As String

        GetPartTpCh = Mid(strExpress, intActPos + 2, 1)

    End Function

    ''' <summary>
    ''' Converts by valType. Strings go through ConvStrToDbl unless empty, while booleans, date and
    ''' time tags and untyped values give 0.
    ''' </summary>
    Private Function CVarValToDbl(ByRef varVal As varValue) As Double

        Select Case varVal.valType
            Case "string"

                If varVal.stringVal <> "" Then CVarValToDbl = ftTransfer.fTools.Utils.ConvStrToDbl(varVal.stringVal)

            Case "long"

                If varVal.longVal <> 0 Then CVarValToDbl = varVal.longVal

            Case "number"

                CVarValToDbl = varVal.numberVal

            Case "double"

                CVarValToDbl = varVal.doubleVal

        End Select

    End Function

    ''' <summary>
    ''' Double and number values are assigned to an Integer, which rounds halves to even (2.5 gives
    ''' 2, 3.5 gives 4) and overflows beyond the Integer range.
    ''' </summary>
    Private Function CVarValToLng(ByRef varVal As varValue) As Integer

        Select Case varVal.valType
            Case "string"

                If varVal.stringVal <> "" Then CVarValToLng = ftTransfer.fTools.Utils.ConvStrToLng(varVal.stringVal)

            Case "long"

                CVarValToLng = varVal.longVal

            Case "number"

                If varVal.numberVal <> 0 Then CVarValToLng = varVal.numberVal

            Case "double"

                If varVal.doubleVal <> 0 Then CVarValToLng = varVal.doubleVal

        End Select

    End Function

    ''' <summary>
    ''' Accepts both full type names and their one-letter codes. Types not listed, such as "long"
    ''' and "double", give an empty string.
    ''' </summary>
    Private Function CVarValToStr(ByRef varVal As varValue) As String

        CVarValToStr = ""

        Select Case varVal.valType
            Case "string", "s"

                CVarValToStr = varVal.stringVal

            Case "number", "n"

                CVarValToStr = varVal.numberVal

            Case "boolean", "b"

                CVarValToStr = IIf(varVal.boolVal, "true", "false")

            Case "date", "d"

                CVarValToStr = Format(varVal.dateVal, "yyyy-MM-dd")

            Case "time", "t"

                CVarValToStr = Format(varVal.dateVal, "HH:mm:ss")

        End Select

    End Function

    ''' <summary>
    ''' Sets a name attribute on each argument child of the function's protocol element, in document
    ''' order, taking names from a comma-separated list.
    ''' </summary>
    Private Sub NameArguments(ByRef strNames As String, ByRef objFnXProtElm As MSXML2.IXMLDOMElement)
        Dim aNames() As String
        Dim lng As Short
        Dim objArgElm As MSXML2.IXMLDOMElement

        If strNames = "" Or objFnXProtElm Is Nothing Then Exit Sub
        Dim NodeL1 As MSXML2.IXMLDOMNodeList

        NodeL1 = objFnXProtElm.selectNodes("argument")
        ' Nine extra commas supply spare empty names. Up to nine more argument elements than
        ' listed names then get an empty name instead of an index error.
        aNames = Split(strNames & ",,,,,,,,,", ",", , CompareMethod.Text)

        For Each objArgElm In NodeL1
            objArgElm.setAttribute("name", aNames(lng))
            lng = lng + 1
        Next

    End Sub

    ''' <summary>
    ''' Maps a three-character operator code to a readable label, using the same letters
    ''' CountExpress evaluates. Any other prefix becomes "unknown_" plus the code without its tilde,
    ''' so "~jn" gives "unknown_jn".
    ''' </summary>
    Private Function GetOperatorType(ByRef strPartInitChars As String) As String

        GetOperatorType = ""

        Select Case Left(strPartInitChars, 2)

            Case "~m"

                Select Case Right(strPartInitChars, 1)
                    Case "p"

                        GetOperatorType = "math-plus"

                    Case "m"

                        GetOperatorType = "math-minus"

                    Case "c"

                        GetOperatorType = "math-multip"

                    Case "d"

                        GetOperatorType = "math-div"

                End Select

            Case "~c"

                Select Case Right(strPartInitChars, 1)
                    Case "a"

                        GetOperatorType = "comparing-gt"

                    Case "b"

                        GetOperatorType = "comparing-lt"

                    Case "c"

                        GetOperatorType = "comparing-gt-or-equal"

                    Case "d"

                        GetOperatorType = "comparing-lt-or-equal"

                    Case "e"

                        GetOperatorType = "comparing-equal"

                    Case "f"

                        GetOperatorType = "comparing-not-equal"

                    Case "g"

                        GetOperatorType = "comparing-like"

                End Select

            Case "~l"

                If Right(strPartInitChars, 1) = "a" Then
                    GetOperatorType = "logic-and"
                Else
                    GetOperatorType = "logic-or"
                End If

            Case Else

                GetOperatorType = "unknown_" & Mid(strPartInitChars, 2)

        End Select

    End Function

    Private Function SetXProtNode(ByRef objToXProtElm As MSXML2.IXMLDOMElement, ByRef strType As String, Optional ByRef strAttName As String = "", Optional ByRef strAttRef As String = "",
                                Optional ByRef strAttExpr As String = "", Optional ByRef strAttType As String = "", Optional ByRef strAttValue As String = "", Optional ByRef varValueStr As String = "") As MSXML2.IXMLDOMElement


        Return Nothing

    End Function


    ''' <summary>
    ''' Records a result's type and text form on its protocol element; does nothing when there is no
    ''' element.
    ''' </summary>
    Private Sub SetXProtValueAtt(ByRef objToXProtElm As MSXML2.IXMLDOMElement, ByRef varValue As varValue)

        If objToXProtElm Is Nothing Then Exit Sub

        objToXProtElm.setAttribute("type", varValue.valType)
        objToXProtElm.setAttribute("value", CVarValToStr(varValue))

    End Sub

    ''' <summary>
    ''' Returns one of the two input records whole, which overwrites the preset type. When
    ''' IsAGreaterThenB finds neither side greater, as with equal values or number against long, the
    ''' second argument is returned.
    ''' </summary>
    Private Function FnMin(ByRef varNum1 As varValue, ByRef varNum2 As varValue) As varValue

        'number1,number2
        '~F~dcposit~b"state~jp~a"3~e~b~~f~dclimit~dc~r~a"position"~e~b~a"state"~jp~a"1"~dc~v"10"s~e~b~

        FnMin.valType = "number"

        If IsAGreaterThenB(varNum2, varNum1) Then
            FnMin = varNum1
        Else
            FnMin = varNum2
        End If

    End Function

    ''' <summary>
    ''' Ties and pairs that IsAGreaterThenB cannot order return the second argument, as in FnMin.
    ''' </summary>
    Private Function FnMax(ByRef varNum1 As varValue, ByRef varNum2 As varValue) As varValue

        'number1,number2
        '
        '~F~dcposit~b"state~jp~a"3~e~b~~f~dclimit~dc~r~a"position"~e~b~~a~

        FnMax.valType = "number"

        If IsAGreaterThenB(varNum1, varNum2) Then
            FnMax = varNum1
        Else
            FnMax = varNum2
        End If

    End Function

    ''' <summary>
    ''' Looks a number up in a threshold table "limit:result,limit:result,...". The first entry
    ''' whose limit is at least the number gives the result, and an entry with a blank limit is a
    ''' catch-all. With "10:1,20:2,:3", 15 gives 2 and 25 gives 3. Inputs not typed "number", or no
    ''' matching entry, give 0.
    ''' </summary>
    Private Function FnLimit(ByRef varValue As varValue, ByRef varLimits As varValue) As varValue

        'number,sLimits
        '~F~dcposit~b"state~jp~a"3~e~b~~f~dclimit~dc~r~a"position"~e~b~~a~~a~pos~a"state~jp~a"5~p~a1~p~b"E"~E~a1~X10~a1~x1~A

        FnLimit.valType = "number"

        If varValue.valType <> "number" Then Exit Function

        Dim aSetting() As String
        Dim lngLp As Short
        Dim dblLimit As Double

        aSetting = Split(varLimits.stringVal, ",", , CompareMethod.Text)

        For lngLp = 0 To UBound(aSetting)
            ' Every entry needs a colon, or Split(...)(1) raises an index error. Entry order
            ' matters because scanning stops at the first match.
            If Trim(Split(aSetting(lngLp), ":", , CompareMethod.Text)(0)) = "" Then
                FnLimit.numberVal = ftTransfer.fTools.Utils.ConvStrToDbl(Split(aSetting(lngLp), ":", , CompareMethod.Text)(1))
                Exit For
            End If
            dblLimit = ftTransfer.fTools.Utils.ConvStrToDbl(Split(aSetting(lngLp), ":", , CompareMethod.Text)(0))
            If dblLimit >= varValue.numberVal Then
                FnLimit.numberVal = ftTransfer.fTools.Utils.ConvStrToDbl(Split(aSetting(lngLp), ":", , CompareMethod.Text)(1))
                Exit For
            End If

        Next lngLp

    End Function

    ''' <summary>
    ''' Returns an OLE Automation date serial typed "number". Strings are parsed by ConvStrToDte and
    ''' numeric types pass through unchanged. Zero, empty text or other types give 0.
    ''' </summary>
    Private Function FnDateToSerial(ByRef varDate As varValue) As varValue

        'date
        '
        '~F~dcposit~b"state~jp~a"3~e~b~~f~dclimit~dc~r~a"position"~e~b~~a~~a~pos'E'

        FnDateToSerial.valType = "number"

        Select Case varDate.valType
            Case "string"

                If varDate.stringVal <> "" Then FnDateToSerial.numberVal = ftTransfer.fTools.Utils.ConvStrToDte(varDate.stringVal, False).ToOADate()

            Case "long"

                If varDate.longVal <> 0 Then FnDateToSerial.numberVal = varDate.longVal

            Case "number"

                If varDate.numberVal <> 0 Then FnDateToSerial.numberVal = varDate.numberVal

            Case "double"

                If varDate.doubleVal <> 0 Then FnDateToSerial.numberVal = varDate.doubleVal

        End Select

    End Function

    ''' <summary>
    ''' Turns an OLE Automation serial into "yyyy-MM-dd" text; serial 2 gives 1900-01-01. Zero,
    ''' empty text or an unknown type returns an empty, untyped value.
    ''' </summary>
    Private Function FnSerialToDate(ByRef varSerial As varValue) As varValue

        'nSerialNo
        '~F~dcserialToDate~b"date_serial_no~jp~a34000~e~b~

        Dim DateV As Date

        Select Case varSerial.valType
            Case "string"

                If varSerial.stringVal = "" Then Exit Function
                DateV = Date.FromOADate(ftTransfer.fTools.Utils.ConvStrToLng(varSerial.stringVal))

            Case "number"

                If varSerial.numberVal = 0 Then Exit Function
                DateV = Date.FromOADate(varSerial.numberVal)

            Case "double"

                If varSerial.doubleVal = 0 Then Exit Function
                DateV = Date.FromOADate(varSerial.doubleVal)

            Case "long"

                If varSerial.longVal = 0 Then Exit Function
                DateV = Date.FromOADate(varSerial.longVal)

            Case Else

                Exit Function

        End Select

        FnSerialToDate.stringVal = Format(DateV, "yyyy-MM-dd")
        FnSerialToDate.valType = "string"

    End Function

    Private Function FnTimeToMilisec(ByRef varTime As varValue) As varValue

        'time

        FnTimeToMilisec.valType = "number"

        Select Case varTime.valType
            Case "string"

            ' Numbers are rewritten as text so that every branch shares the type "t" parsing
            ' below; text without a colon is read as a whole millisecond count.
            Case "number", "long", "double"

                varTime.stringVal = CVarValToDbl(varTime)
                varTime.valType = "string"

            Case Else

                Exit Function

        End Select

        ' Text containing ":" is read as a clock time, so "01:00:00" gives 3600000.
        FnTimeToMilisec = GetVarValFromStr(varTime.stringVal, "t")

    End Function

    ''' <summary>
    ''' Scales milliseconds into a day fraction by 1/86,400,000 and formats it as "HH:mm:ss", so
    ''' 3600000 gives "01:00:00". Only the time of day survives, so 90000000 (25 hours) also gives
    ''' "01:00:00". Type "double", zero and empty text return an untyped empty value.
    ''' </summary>
    Private Function FnMilisecToTime(ByRef varMilisec As varValue) As varValue

        'nMilisec

        Dim DateV As Date

        Select Case varMilisec.valType
            Case "string"

                If varMilisec.stringVal = "" Then Exit Function
                DateV = Date.FromOADate(ftTransfer.fTools.Utils.ConvStrToLng(varMilisec.stringVal) * (1 / (24 * 60 * 60 * 1000)))

            Case "long"

                If varMilisec.longVal = 0 Then Exit Function
                DateV = Date.FromOADate(varMilisec.longVal * (1 / (24 * 60 * 60 * 1000)))

            Case "number"

                If varMilisec.numberVal = 0 Then Exit Function
                DateV = Date.FromOADate(varMilisec.numberVal * (1 / (24 * 60 * 60 * 1000)))

            Case Else

                Exit Function

        End Select

        FnMilisecToTime.stringVal = Format(DateV, "HH:mm:ss")
        FnMilisecToTime.valType = "string"

    End Function

    ''' <summary>
    ''' Fetches the client date on the first call only. Every later call made through this instance
    ''' returns the cached serial.
    ''' </summary>
    Private Function FnToday() As varValue

        'today
        '
        '~F~dctoday~b"""~p~a~s~n~s~e~b~

        If mlngToday = 0 Then
            mlngToday = CDate(ftTransfer.fTools.Client.GetFxnDate(False, True, False)).ToOADate()
        End If

        FnToday.numberVal = mlngToday
        FnToday.valType = "number"

    End Function

    ''' <summary>
    ''' Reads a value from the shared settings document and loads the document on first use; a
    ''' failed load returns empty text. Non-string or empty references also give empty text.
    ''' </summary>
    Private Function FnSSetting(ByRef varSettingRef As varValue) As varValue

        'sRef
        '
        '~F~dcsSetting~b"shSett:path~jp~a"GLOB/GEN_SETT/commonP/empyCo/code~e~b~

        FnSSetting.valType = "string"

        If Not mobjShSett.Loaded Then
            If Not mobjShSett.Load("shared-other-settings", "", "", 0, "", False) Then
                Exit Function
            End If
        End If

        If varSettingRef.valType <> "string" Then
        Else
            If varSettingRef.stringVal <> "" Then
                Dim strNodeRef As String
                ' Dots become path separators and the last segment becomes an attribute, so
                ' "GLOB.GEN_SETT.code" turns into "GLOB/GEN_SETT/@code".
                strNodeRef = Replace(varSettingRef.stringVal, ".", "/", , , CompareMethod.Text)
                strNodeRef = RpTransfer.rpU.SubstrBeforeLast(strNodeRef, "/") & "/@" & RpTransfer.rpU.SubstrAfterLast(strNodeRef, "/")
                FnSSetting.stringVal = ftTransfer.fTools.Utils.GetChildNdText(mobjShSett.DocumentElement, strNodeRef)
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads the same setting and converts its text to a double, which the string field turns back
    ''' into text. The result is typed "string" and holds the normalised number.
    ''' </summary>
    Private Function FnNSetting(ByRef varSettingRef As varValue) As varValue

        'sRef
        '
        '~F~dcsSetting~b"shSett:path~jp~a"GLOB/GEN_SETT/commonP/empyCo/code~e~b~
        '~F~dcnSetting~b"shSett:path~jp~a"GLOB/GEN_SETT/commonP/empyCo/code~e~b~

        FnNSetting.valType = "string"

        FnNSetting.stringVal = ftTransfer.fTools.Utils.ConvStrToDbl(FnSSetting(varSettingRef).stringVal)

    End Function

    ''' <summary>
    ''' Builds a date from the first six characters, read as two-digit year, month and day. "910520"
    ''' becomes "20-05-91". Non-string input or fewer than six characters gives an empty value.
    ''' </summary>
    Private Function FnConvPNCtoDate(ByRef varPersNatCode As varValue) As varValue

        'sPNCode
        '
        '~F~dcconvPNCtoDate~b"dummy_date~jp~a910520~e~b~

        Dim strAux As String
        Dim arr() As String

        If varPersNatCode.valType <> "string" Then Exit Function

        strAux = Left(varPersNatCode.stringVal, 6)
        If Len(strAux) = 6 Then
            ' When the third digit exceeds 1, 50 is subtracted from the month, so "915520" becomes
            ' "20-5-91". CShort raises if these digits are not numeric.
            If CShort(Mid(strAux, 3, 1)) > 1 Then
                strAux = Right(strAux, 2) & "-" & (CShort(Mid(strAux, 3, 2)) - 50) & "-" & Left(strAux, 2)
            Else
                strAux = (Right(strAux, 2)) & "-" & Mid(strAux, 3, 2) & "-" & Left(strAux, 2)
            End If
            arr = Split(strAux, "-", , CompareMethod.Text)
            ' The day, month and year parts are range-checked before CDate; out-of-range parts
            ' raise error 15 naming the input. CDate reads the text using the current culture's
            ' date order.
            If Not (ftTransfer.fTools.Utils.ConvStrToInt(arr(2)) > 99 Or ftTransfer.fTools.Utils.ConvStrToInt(arr(2)) < 0) AndAlso
               Not (ftTransfer.fTools.Utils.ConvStrToInt(arr(1)) > 12 Or ftTransfer.fTools.Utils.ConvStrToInt(arr(1)) < 0) AndAlso
               Not (ftTransfer.fTools.Utils.ConvStrToInt(arr(0)) > 31 Or ftTransfer.fTools.Utils.ConvStrToInt(arr(0)) < 0) Then
                FnConvPNCtoDate.valType = "number"
                FnConvPNCtoDate.numberVal = CDate(strAux).ToOADate()
                ' FnDateToSerial passes a non-zero number through, so the result is the serial
                ' itself.
                FnConvPNCtoDate = FnDateToSerial(FnConvPNCtoDate)
                Exit Function
            End If

            Err.Raise(15, "FnConvPNCtoDate", ftTransfer.ftLang("CblvRcCalculator", 1, 5, 1, False) & varPersNatCode.stringVal & ftTransfer.ftLang("CblvRcCalculator", 1, 5, 2, False))
        End If

    End Function

    ''' <summary>
    ''' Evaluates an XPath and converts the selected node's text using the token's type letter. A
    ''' leading "/" is made relative to the document element by prefixing ".", so "/a/b" becomes
    ''' "./a/b"; any other path resolves from the match element. An empty path is replaced by
    ''' "no-elem", and a missing node yields empty text before conversion.
    ''' </summary>
    Private Function GetDocValue(ByRef objDocElem As MSXML2.IXMLDOMElement, ByRef strXPath As String, ByRef strWantedDTypeChar As String, ByRef objMatchElm As MSXML2.IXMLDOMElement, Optional ByRef intLevel As Short = 0) As varValue

        Dim strValue As String
        Dim objElm As MSXML2.IXMLDOMElement

        strValue = ""

        If strXPath = "" Then strXPath = "no-elem"

        If Left(strXPath, 1) = "/" Then
            objElm = objDocElem.selectSingleNode("." & strXPath)
        Else
            objElm = objMatchElm.selectSingleNode(strXPath)
        End If

        If Not objElm Is Nothing Then strValue = objElm.text

        GetDocValue = GetVarValFromStr(strValue, strWantedDTypeChar)


        If ftTransfer.recntProps.DoDetProt Then
            With ftTransfer.recntProps.CntDetailProt
                .AddLine(ftTransfer.fTools.Utils.GetSpaces((intLevel * 3)) & ftTransfer.ftLang("CblvRcCalculator", 1, 6, 1, False) & strWantedDTypeChar & ") " & strXPath & " = " & CVarValToStr(GetDocValue), False, "")
            End With
        End If

    End Function

    ''' <summary>
    ''' Builds a typed value from text using the type letter. "s" gives text, "n" and "c" a number,
    ''' and "d" a date serial as a number (0 for empty text). "b" is true only for "true" in any
    ''' case, and "f" is false. Any other letter returns an untyped empty value.
    ''' </summary>
    Private Function GetVarValFromStr(ByRef strValue As String, ByRef strTypeChar As String, Optional ByRef blnTAsTrue As Boolean = False, Optional ByRef blnNotNull As Boolean = False) As varValue

        Select Case strTypeChar

            Case "s"

                GetVarValFromStr.stringVal = strValue
                GetVarValFromStr.valType = "string"

            Case "n", "c"

                GetVarValFromStr.numberVal = ftTransfer.fTools.Utils.ConvStrToDbl(strValue)
                GetVarValFromStr.valType = "number"

            Case "d"

                If strValue = "" Then
                    GetVarValFromStr.numberVal = 0
                Else
                    GetVarValFromStr.numberVal = CDate(strValue).ToOADate()
                End If
                GetVarValFromStr.valType = "number"

            Case "b"

                GetVarValFromStr.boolVal = IIf(LCase(strValue) = "true", True, False)
                GetVarValFromStr.valType = "boolean"

            Case "f"

                GetVarValFromStr.boolVal = False
                GetVarValFromStr.valType = "boolean"

            Case "t"

                ' With blnTAsTrue set, "t" is the boolean true; otherwise it is a millisecond
                ' count.
                If blnTAsTrue Then
                    GetVarValFromStr.boolVal = True
                    GetVarValFromStr.valType = "boolean"
                Else
                    ' The OLE day fraction of a clock time is divided by one millisecond expressed
                    ' in days (1/86,400,000) and rounded to whole milliseconds.
                    If InStr(1, strValue, ":", CompareMethod.Text) > 0 Then
                        'sera un datetime
                        GetVarValFromStr.numberVal = Math.Round((CDate(strValue).ToOADate() / 1.1574074074074074E-08), 0)
                    Else
                        GetVarValFromStr.numberVal = ftTransfer.fTools.Utils.ConvStrToLng(strValue)
                    End If
                    GetVarValFromStr.valType = "number"
                End If

            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Chooses the output format by the first four letters of strDType, ignoring case. "numb" and
    ''' "curr" give a number, "time" gives HH:mm:ss, "date" gives yyyy-MM-dd and "bool" gives true
    ''' or false; anything else goes through CVarValToStr. Zero or empty input for time and date
    ''' gives an empty string.
    ''' </summary>
    Private Function AdaptVarToDType(ByRef varValue As varValue, ByRef strDType As String) As String

        Dim DateV As Date

        AdaptVarToDType = ""

        Select Case Left(strDType, 4)

            Case "numb", "curr"

                AdaptVarToDType = CVarValToDbl(varValue)

            Case "time"

                ' A long is a millisecond count, so 3600000 gives "01:00:00".
                Select Case varValue.valType
                    Case "long"

                        If varValue.longVal <> 0 Then
                            DateV = Date.FromOADate(varValue.longVal * (1 / (24 * 60 * 60 * 1000)))
                            AdaptVarToDType = Format(DateV, "HH:mm:ss")
                        Else

                        End If

                    Case "double", "number"

                        ' A double or number is taken as an OLE day fraction or serial, so 0.5
                        ' gives "12:00:00".
                        If varValue.doubleVal <> 0 Or varValue.numberVal <> 0 Then

                            varValue.doubleVal = CVarValToDbl(varValue)
                            DateV = Date.FromOADate(varValue.doubleVal)
                            AdaptVarToDType = Format(DateV, "HH:mm:ss")
                        Else

                        End If


                    Case "string"

                        ' Text with a colon is returned as is. Text with neither colon nor dot is
                        ' treated as milliseconds, and text with a dot as a day fraction.
                        If varValue.stringVal <> "" Then
                            If InStr(1, varValue.stringVal, ":", CompareMethod.Text) = 0 Then
                                If InStr(1, varValue.stringVal, ".", CompareMethod.Text) = 0 Then
                                    'asumimos que es milisegundos
                                    DateV = Date.FromOADate(ftTransfer.fTools.Utils.ConvStrToLng(varValue.stringVal) * (1 / (24 * 60 * 60 * 1000)))
                                    AdaptVarToDType = Format(DateV, "HH:mm:ss")
                                Else
                                    'asumimos que es numero
                                    DateV = Date.FromOADate(CVarValToDbl(varValue))
                                    AdaptVarToDType = Format(DateV, "HH:mm:ss")
                                End If
                            Else
                                AdaptVarToDType = varValue.stringVal
                            End If
                        Else

                        End If


                    Case Else

                End Select

            Case "date"

                ' Numeric values are OLE serials. Text without "-" is parsed as a serial, and text
                ' with "-" is returned unchanged.
                Select Case varValue.valType
                    Case "long", "double", "number"

                        varValue.doubleVal = CVarValToDbl(varValue)
                        If varValue.doubleVal <> 0 Then
                            DateV = Date.FromOADate(varValue.doubleVal)
                            AdaptVarToDType = Format(DateV, "yyyy-MM-dd")
                        Else

                        End If


                    Case "string"

                        If varValue.stringVal <> "" Then
                            If InStr(1, varValue.stringVal, "-", CompareMethod.Text) = 0 Then
                                DateV = Date.FromOADate(ftTransfer.fTools.Utils.ConvStrToDbl(varValue.stringVal))
                                AdaptVarToDType = Format(DateV, "yyyy-MM-dd")
                            Else
                                AdaptVarToDType = varValue.stringVal
                            End If
                        Else

                        End If


                    Case Else

                End Select

            Case "bool"

                ' True when boolVal is set, when the text is "true" in any case, or when the value
                ' converts to the whole number 1.
                If varValue.boolVal Or varValue.stringVal = "true" Or CVarValToLng(varValue) = 1 Then
                    AdaptVarToDType = "true"
                Else
                    AdaptVarToDType = "false"
                End If

            Case Else

                AdaptVarToDType = CVarValToStr(varValue)

        End Select

    End Function

#Region "OperationsForVarValues"

    ''' <summary>
    ''' Inclusive range test that returns True only when all three values share the type number,
    ''' long or double; mixed types give False.
    ''' </summary>
    Private Function IsBetween(ByRef What As varValue, ByRef From As varValue, ByRef vTo As varValue) As Boolean

        '18 - 08- 08
        'class sensitive only for long integers, date and times

        If What.valType = "number" And From.valType = "number" And vTo.valType = "number" Then
            If What.numberVal >= From.numberVal And What.numberVal <= vTo.numberVal Then IsBetween = True
        End If

        If What.valType = "long" And From.valType = "long" And vTo.valType = "long" Then
            If What.longVal >= From.longVal And What.longVal <= vTo.longVal Then IsBetween = True
        End If

        If What.valType = "double" And From.valType = "double" And vTo.valType = "double" Then
            If What.doubleVal >= From.doubleVal And What.doubleVal <= vTo.doubleVal Then IsBetween = True
        End If

    End Function

    ''' <summary>
    ''' Compares same-typed number, long or double values. A double on either side is also compared
    ''' against the other side converted by CVarValToDbl, so double 5 against text "3" is True.
    ''' Strings, booleans and number-against-long pairs give False.
    ''' </summary>
    Private Function IsAGreaterThenB(ByRef valA As varValue, ByRef valB As varValue) As Boolean

        '18 - 08- 08
        'class sensitive only for long integers, date and times at the moment

        If valA.valType = "number" And valB.valType = "number" Then
            If valA.numberVal > valB.numberVal Then IsAGreaterThenB = True
        End If

        If valA.valType = "long" And valB.valType = "long" Then
            If valA.longVal > valB.longVal Then IsAGreaterThenB = True
        End If

        If valA.valType = "double" And valB.valType = "double" Then
            If valA.doubleVal > valB.doubleVal Then IsAGreaterThenB = True
        End If

        If valA.valType = "double" Then
            If valA.doubleVal > CVarValToDbl(valB) Then IsAGreaterThenB = True
        End If

        If valB.valType = "double" Then
            If valB.doubleVal < CVarValToDbl(valA) Then IsAGreaterThenB = True
        End If

    End Function

    ''' <summary>
    ''' Tests equality for same-typed pairs. Text is compared case-insensitively under Option
    ''' Compare Text, and date and time tags are compared through doubleVal. A double on either side
    ''' is compared against the other side converted by CVarValToDbl. Any other mixed pair, such as
    ''' number 1 against text "1", gives False.
    ''' </summary>
    Private Function IsAEqualB(ByRef valA As varValue, ByRef valB As varValue) As Boolean

        '18 - 08 -08
        'class sensitive only for long integers, date and times at the moment

        If valA.valType = "number" And valB.valType = "number" Then
            If valA.numberVal = valB.numberVal Then IsAEqualB = True
        End If

        If valA.valType = "long" And valB.valType = "long" Then
            If valA.longVal = valB.longVal Then IsAEqualB = True
        End If

        If valA.valType = "double" And valB.valType = "double" Then
            If valA.doubleVal = valB.doubleVal Then IsAEqualB = True
        End If

        If valA.valType = "string" And valB.valType = "string" Then
            If valA.stringVal = valB.stringVal Then IsAEqualB = True
        End If

        If valA.valType = "date" And valB.valType = "date" Then
            If valA.doubleVal = valB.doubleVal Then IsAEqualB = True
        End If

        If valA.valType = "time" And valB.valType = "time" Then
            If valA.doubleVal = valB.doubleVal Then IsAEqualB = True
        End If

        If valA.valType = "boolean" And valB.valType = "boolean" Then
            If valA.boolVal = valB.boolVal Then IsAEqualB = True
        End If

        If valA.valType = "double" Then
            If valA.doubleVal = CVarValToDbl(valB) Then IsAEqualB = True
        End If

        If valB.valType = "double" Then
            If valB.doubleVal = CVarValToDbl(valA) Then IsAEqualB = True
        End If

    End Function

#End Region


End Class
