' Helper routines that test single characters, turn free text into identifier-style names, build
' repeated padding strings and translate a tilde-separated token encoding into an expression
' string. ConvertToQName maps each character through a fixed table or IsItQNameChar, then pads
' short results with GetUnders, which like GetNulls builds its text through GetChars.
' TranslateExpress reads tokens strictly left to right and carries two flags from one token to the
' next, so a function name followed by an opening bracket gets injected leading arguments and the
' matching closing bracket can drop a trailing comma. Option Compare Text makes every string
' comparison here, including Select Case, ignore case.
Option Compare Text

Partial Friend Class CReplicUtilities

    ''' <summary>
    ''' Only the first character's code is examined: 97–122 counts as a small letter and 65–90 as a
    ''' capital, so accented or other non-ASCII letters return False. An empty string returns False
    ''' before any flag is read.
    ''' </summary>
    Public Function IsCharacterLetter(ByRef strChar As String, Optional ByRef blnConfirmOnlySmallLetter As Boolean = False, Optional ByRef blnConfirmAlsoBigLetterAccordingAppSets As Boolean = False, Optional ByRef blnAppSettCapitalLeters As Boolean = False) As Boolean
        '========================================================================================
        'IM TESTING IF PROVIDED CHARACTER IS A SMALL OR BIG LETTER/ OR IS NOT LETTER
        '========================================================================================
        If strChar = "" Then Return False
        If IsNothing(blnConfirmOnlySmallLetter) Then blnConfirmOnlySmallLetter = False
        If IsNothing(blnConfirmAlsoBigLetterAccordingAppSets) Then blnConfirmAlsoBigLetterAccordingAppSets = False
        ' Longer input is not rejected; "ab" is judged only by "a".
        Dim intTestChar As Int16 = Asc(Left(strChar, 1))

        ' Small-only mode overrides both other flags, so "Q" is rejected here whatever else is
        ' passed.
        If blnConfirmOnlySmallLetter Then
            If intTestChar >= 97 And intTestChar <= 122 Then
                IsCharacterLetter = True
            Else
                IsCharacterLetter = False
            End If
            Exit Function
        End If
        ' With the app-settings mode on, capitals count only when blnAppSettCapitalLeters is True;
        ' for example "Q" with (False, True, False) returns False, while "q" returns True.
        If blnConfirmAlsoBigLetterAccordingAppSets Then
            If blnAppSettCapitalLeters Then
                If intTestChar >= 97 And intTestChar <= 122 Then
                    IsCharacterLetter = True
                ElseIf intTestChar >= 65 And intTestChar <= 90 Then
                    IsCharacterLetter = True
                Else
                    IsCharacterLetter = False
                End If
            Else
                If intTestChar >= 97 And intTestChar <= 122 Then
                    IsCharacterLetter = True
                Else
                    IsCharacterLetter = False
                End If
            End If
        Else
            ' Default path with no flags set accepts both small and capital ASCII letters.
            If intTestChar >= 97 And intTestChar <= 122 Then
                IsCharacterLetter = True
            ElseIf intTestChar >= 65 And intTestChar <= 90 Then
                IsCharacterLetter = True
            Else
                IsCharacterLetter = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Asc reads only the first character, so "7x" returns True; codes 48–57 are the digits 0–9.
    ''' For an empty string, Exit Function leaves the Boolean default of False.
    ''' </summary>
    Public Function IsCharANumber(ByVal strChar As String) As Boolean
        '========================================================================================
        'IM TESTING IF PROVIDED CHARACTER IS A DIGIT/ OR IS NOT DIGIT
        '========================================================================================
        If strChar = "" Then Exit Function
        If Asc(strChar) > 47 And Asc(strChar) < 58 Then
            IsCharANumber = True
        Else
            IsCharANumber = False
        End If
    End Function

    ''' <summary>
    ''' Builds the result one character at a time: known accented letters map to their base letter,
    ''' dots and commas map to an underscore or vanish, and dashes and other characters
    ''' IsItQNameChar rejects become underscores. Afterwards a leading digit gets an "n" prefix and
    ''' short results are padded to intMinLength.
    ''' </summary>
    Public Function ConvertToQName(ByVal strExpression As String, Optional ByRef blnPreserveUCase As Boolean = False, Optional ByRef blnDashValid As Boolean = False, Optional ByRef blnReduseUnderscs As Boolean = False, Optional ByRef blnDotsAsUndescrores As Boolean = False, Optional ByRef intMinLength As Int16 = 0, Optional ByRef blnDoNotAddFirstUnderscore As Boolean = False) As String
        '==========================================================================================================================================================================================
        'I USE THIS TO CONVERT EXPRESSION INTO FORM SUITABLE FOR DATABASES / NODENAMES / VARIABLES / RECORD IDENTIFIERS
        '==========================================================================================================================================================================================
        'PURPOSE OF PARAMETERS
        'blnDotsAsUndescrores - If False, upon dot -> its removed, oherwise its converted into underscore
        '==========================================================================================================================================================================================

        Dim strResult As String = ""
        Dim strChar As String
        Dim strLowerChar As String
        strResult = ""
        ' Trimming first means surrounding spaces never become underscores, and input made only of
        ' spaces returns an empty string.
        strExpression = Trim(strExpression)
        If strExpression = "" Then Return strResult
        Dim strDotReplacement As String

        ' One replacement serves both dots and commas, so "a.b" and "a,b" convert alike.
        strDotReplacement = (IIf(blnDotsAsUndescrores, "_", ""))

        ' When case is preserved the text keeps its capitals here, but each character is still
        ' lowercased below so that it matches the lowercase mapping table.
        If blnPreserveUCase = False Then strExpression = LCase(strExpression)

        Dim intActChar As Int16
        ' Length is held in an Int16, so input longer than 32,767 characters raises an overflow at
        ' this assignment.
        Dim intStrLen As Int16 = Len(strExpression)
        For intActChar = 1 To intStrLen
            'CONVERT STRING INTO LOVERCASE LETTERS FIRST
            strLowerChar = LCase(Mid(strExpression, intActChar, 1))
            Select Case strLowerChar
                Case "ě", "ë", "é" 'DIACRITICS ELIMINATION
                    strChar = "e"
                Case "š" 'DIACRITICS ELIMINATION
                    strChar = "s"
                Case "č" 'DIACRITICS ELIMINATION
                    strChar = "c"
                Case "ř" 'DIACRITICS ELIMINATION
                    strChar = "r"
                Case "ž" 'DIACRITICS ELIMINATION
                    strChar = "z"
                Case "ý" 'DIACRITICS ELIMINATION
                    strChar = "y"
                Case "á", "ä" 'DIACRITICS ELIMINATION
                    strChar = "a"
                Case "í", "i" 'DIACRITICS ELIMINATION
                    strChar = "i"
                Case "ú", "ů", "ü" 'DIACRITICS ELIMINATION
                    strChar = "u"
                Case "ď" 'DIACRITICS ELIMINATION
                    strChar = "d"
                Case "ť" 'DIACRITICS ELIMINATION
                    strChar = "t"
                Case "ň" 'DIACRITICS ELIMINATION
                    strChar = "n"
                Case "ľ" 'DIACRITICS ELIMINATION
                    strChar = "l"
                Case "ó", "ö" 'DIACRITICS ELIMINATION
                    strChar = "o"
                Case "."
                    strChar = strDotReplacement
                Case ","
                    strChar = strDotReplacement
                ' A dollar sign is kept as is, without the IsItQNameChar check.
                Case "$"
                    strChar = "$"
                Case "-"
                    If blnReduseUnderscs Then
                        ' An allowed dash is kept; otherwise it becomes an underscore, and with
                        ' reduction on it is dropped when the result already ends in "_", so "--"
                        ' yields a single "_".
                        strChar = IIf(blnDashValid, "-", IIf(Right(strResult, 1) = "_", "", "_"))
                    Else
                        strChar = IIf(blnDashValid, "-", "_")
                    End If
                Case Else
                    ' Anything not in the table is tested with position 0 and the caller's dash
                    ' setting; accepted characters pass through in lowercase.
                    If IsItQNameChar(strLowerChar, 0, blnDashValid, False, False) Then
                        'QNAME CHARACTERS DO NOT REQUIRE SPECIAL ACTIONS
                        strChar = strLowerChar
                    Else
                        'HERE WE CONVERT CHARS I DONT WANNA IN FIELD NAMES, LIKE -, *, @, . %, /, ]]]/(&++ etc... into undercores
                        If blnReduseUnderscs Then
                            ' Underscore reduction looks only at the last character already built,
                            ' so a run of rejected characters such as "@%/" collapses to one "_".
                            strChar = IIf(Right(strResult, 1) = "_", "", "_")
                        Else
                            strChar = "_"
                        End If
                    End If
            End Select


            'IF CONVERTED STRUNG IS EQUAL WITH PROVIDED TO CONVERTTION,
            '   ADD RESULTING CHAR AS IT IS, OTHERWISE, ADD CAPITALIZED VERSION OF CONVERTED STRING CHAR, IF CAPITALS WERE PRESERVED
            If blnPreserveUCase = True Then
                ' A differing code means the original character was a capital, so the mapped
                ' character is raised again; for example "Č" maps to "c" and is emitted as "C". A
                ' removed dot stays empty because UCase of "" is "".
                If Asc(strLowerChar) <> Asc(Mid(strExpression, intActChar, 1)) Then
                    strChar = UCase(strChar)
                End If
            End If
            strResult = strResult & strChar
        Next
        ' Returns empty when every character was removed, for example "..." with dots not turned
        ' into underscores.
        If strResult = "" Then Return strResult
        intActChar = Asc(Left(strResult, 1))
        ' Codes 48–57 are digits; a result such as "3d" becomes "n3d" unless
        ' blnDoNotAddFirstUnderscore is set.
        If intActChar >= 48 And intActChar <= 57 And Not blnDoNotAddFirstUnderscore Then strResult = "n" & strResult
        ' Padding only lengthens a result; for example "ab" with intMinLength 5 becomes "ab___".
        ' Results already longer than the minimum are never cut.
        If Len(strResult) < intMinLength And intMinLength > 0 Then strResult = Left(strResult & GetUnders(intMinLength, False), intMinLength)
        Return strResult
    End Function

    ''' <summary>
    ''' Returns intNoOfNulls zero characters, or an empty string for zero or a negative count.
    ''' </summary>
    Public Function GetNulls(ByRef intNoOfNulls As Int16) As String
        '===============================================================================================================================
        'BEST USED FOR GROUPIG. INSTEAD OF WRITING "AS STRING * 3" WE CAN SAVE SOME SPACE WRITING J$=GETNULLS(3) / RETURNS ZEROS
        '===============================================================================================================================
        Dim strResult As String = ""
        If intNoOfNulls <= 0 Then Return strResult

        ' Builds whole "00000" blocks and cuts them to length. CShort rounds 1 + n/5, which always
        ' gives at least n zeros; for n = 7, 2.4 rounds to 2 blocks (10 zeros), cut to 7.
        strResult = Left(GetChars("00000", CShort(1 + (intNoOfNulls / 5))), intNoOfNulls)
        GetNulls = strResult
    End Function

    ''' <summary>
    ''' Returns intNoOfUnders characters taken from the right end of a repeated "___" or " ___"
    ''' pattern, so the grouped form can begin with underscores.
    ''' </summary>
    Public Function GetUnders(ByRef intNoOfUnders As Int16, Optional ByRef blnWithGroupingSpace As Boolean = False) As String
        '===============================================================================================================================
        'WILL RETURN NUMBER OF GROUPGIN UNDERSCORS WITHOR WITHOUT GROUPING SPACE
        'PURPOSE: FASTER SNYTAX INSTEAD OF MENTION UNSCORE IN RECORD NAME
        '         FASTER INSTEAD OF WRITE FOR EXAMPLE STRUST$="_" iN E.G. 4 LINES
        '===============================================================================================================================
        Dim strResult As String = ""
        If intNoOfUnders <= 0 Then Return strResult
        If blnWithGroupingSpace Then
            ' The rounded block count always covers the request; for n = 6, CShort(2.5) rounds to
            ' even, giving 2, so " ___ ___" is built and its right 6 characters are "__ ___".
            strResult = Right(GetChars(" ___", CShort(1 + (intNoOfUnders / 4))), intNoOfUnders)
        Else
            ' For n = 4, CShort(1 + 1.33) is 2, giving "______", whose right 4 characters are
            ' "____".
            strResult = Right(GetChars("___", CShort(1 + (intNoOfUnders / 3))), intNoOfUnders)
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Returns the node typed as an element only when its nodeType is NODE_ELEMENT; Nothing and
    ''' every other node type fall through to the default return value, Nothing.
    ''' </summary>
    Public Function GetIElem(ByRef objNode As MSXML2.IXMLDOMNode) As MSXML2.IXMLDOMElement
        If objNode Is Nothing Then
            Exit Function
        ElseIf objNode.nodeType = MSXML2.DOMNodeType.NODE_ELEMENT Then
            Return CType(objNode, MSXML2.IXMLDOMElement)
        End If
    End Function

    ''' <summary>
    ''' Returns strChar repeated intNoOfChars times by collecting the copies through
    ''' AddStringToArray and joining them with no separator. The fifth argument is True only on the
    ''' first pass.
    ''' </summary>
    Public Function GetChars(ByVal strChar As String, ByVal intNoOfChars As Int16) As String
        '===============================================================================================================================
        'PURPOSE: FASTER SNTXT. INSTEAD OF DECLARE 3 STRINGS WITH "A" I CAN DO IT IN ONE - J$=GETCHARS("A",3)
        '===============================================================================================================================
        Dim strarrResult() As String = {}
        Dim strResult As String = ""
        ' A zero or negative count, or an empty strChar, yields an empty string.
        If intNoOfChars <= 0 Or strChar = "" Then Return strResult
        Dim intI As Int16
        For intI = 1 To intNoOfChars
            AddStringToArray(strarrResult, strChar, False, False, intI = 1)
        Next
        strResult = Join(strarrResult, "")
        Return strResult
    End Function

    Public Function TranslateExpress(ByRef strExpress As String, Optional ByRef blnCommonFns As Boolean = False, Optional ByRef blnBackToXds As Boolean = False) As String
        '===========================================================================================================================================================================
        'PURPOSE:
        '       USING STANDARD TABLES FROM WHICH I BUILD NEW-> ACTIONS, DATA EXPRESSES AND EXPRESS MODELS, THIS FNS HELPS TO CONVERT THEM AS THEY ARE SAVED
        '           FROM EXPRESS BUILDER INTO XML/XSLT FORMAT. ONE CHAR IS STORED FOR ONE OPERATION/ VARIABLE PREFIX, ETC


        Dim strETranslated As String = ""
        Dim blnLastActionWasCalcDepRefs As Boolean 'IF FUNCTION ADDED ITS OWN BRACKETS, IT DOES NOT NEED ANOTHER CLOSING BRACKET
        Dim blnLastActionWasAddedFunctName As Boolean 'IF FUNCTION IS CURRENTLY AFTER FLAG 'f', THEN NO MATH OPERATOR IS EXPECTED, BUT BRACKETS
        Dim strarrEScompNoFlagOnly() As String = Split(strExpress, "~")
        Dim strCurrentOperandUnit As String

        ' The loop starts at index 1, so any text before the first tilde is ignored, and input
        ' with no tilde returns an empty string.
        For intECompCount As Int16 = 1 To UBound(strarrEScompNoFlagOnly)
            strCurrentOperandUnit = strarrEScompNoFlagOnly(intECompCount)
            Select Case Left(strCurrentOperandUnit, 1)

                Case "c" 'CONDITIONS
                    Select Case Mid(strCurrentOperandUnit, 2, 1)
                        Case "a" : strETranslated = strETranslated & " > "
                        Case "b" : strETranslated = strETranslated & " < "
                        Case "c" : strETranslated = strETranslated & " >= "
                        Case "d" : strETranslated = strETranslated & " <= "
                        Case "e" : strETranslated = strETranslated & " == "
                        Case "f" : strETranslated = strETranslated & " != "
                        Case "g" : strETranslated = strETranslated & " LIKE "
                        Case "i" : strETranslated = strETranslated & " IS "
                        ' A second letter outside these cases appends nothing, but both flags are
                        ' still reset.
                        Case "n" : strETranslated = strETranslated & " IS NOT "
                    End Select
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = False
                Case "m" 'SPECIAL OPERATORS
                    Select Case Mid(strCurrentOperandUnit, 2, 1)
                        Case "p" : strETranslated = strETranslated & " + "
                        Case "m" : strETranslated = strETranslated & " - "
                        Case "c" : strETranslated = strETranslated & " * "
                        Case "d" : strETranslated = strETranslated & " | "
                    End Select
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = False
                Case "l" 'SPECIAL OPERATORS
                    Select Case Mid(strCurrentOperandUnit, 2, 1)
                        Case "a" : strETranslated = strETranslated & " and "
                        Case "o" : strETranslated = strETranslated & " or "
                    End Select
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = False
                Case "$" ' SYTAX
                    ' A "$" token is copied whole, including its leading "$".
                    strETranslated = strETranslated & strCurrentOperandUnit
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = False
                Case "a", "r" 'ATTRIBUTES AND ELEMENTS REFERENCES
                    ' The second letter is skipped unread; "ra@x" and "aa@x" both yield "@x".
                    strETranslated = strETranslated & Mid(strCurrentOperandUnit, 3)
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = False
                Case "v" 'STATIC EXP VALUES
                    Dim strCurrentOperandUnitActualValue As String = Mid(strCurrentOperandUnit, 3)
                    Select Case Mid(strCurrentOperandUnit, 2, 1)
                        ' String values go through XPathLiteral, while numeric values are copied
                        ' raw; for example "vn5" yields "5".
                        Case "s" : strETranslated = strETranslated & XPathLiteral(strCurrentOperandUnitActualValue)
                        Case "n" : strETranslated = strETranslated & strCurrentOperandUnitActualValue
                        Case "t" : strETranslated = strETranslated & ("true")
                        Case "f" : strETranslated = strETranslated & ("false")
                        Case "l" : strETranslated = strETranslated & ("NULL")
                        ' An empty value is written as "emptyValue" when translating back, and as
                        ' "''" otherwise.
                        Case "e" : strETranslated = strETranslated & IIf(blnBackToXds, "emptyValue", "''")
                    End Select
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = False

                Case "b" 'BRACKETS
                    Select Case Mid(strCurrentOperandUnit, 2, 1)
                        Case "l"
                            strETranslated = strETranslated & "("
                            ' An opening bracket right after a function name injects
                            ' "null,this,null," unless blnCommonFns is set, and it marks that a
                            ' closing bracket may have to remove the trailing comma.
                            If blnLastActionWasAddedFunctName Then
                                strETranslated = strETranslated & IIf(blnCommonFns, "", "null,this,null,")
                                blnLastActionWasCalcDepRefs = Not blnCommonFns
                            End If
                        Case "r"
                            ' Drops the last character when nothing followed the injected
                            ' arguments; "~fcsum~bl~br" gives "actFuns.sum(null,this,null)", while
                            ' "~fcsum~bl~vn1~br" resets the flag and gives
                            ' "actFuns.sum(null,this,null,1)".
                            If blnLastActionWasCalcDepRefs Then strETranslated = Left(strETranslated, Len(strETranslated) - 1)
                            strETranslated = strETranslated & ")"
                            blnLastActionWasCalcDepRefs = False
                    End Select
                    ' Any bracket token ends the just-after-function-name state, so only a bracket
                    ' directly after "f" gets the injected arguments.
                    blnLastActionWasAddedFunctName = False

                Case "s" 'ELEMENT/ATTRIBUTE SELECTONS
                    Select Case Mid(strCurrentOperandUnit, 2, 1)
                        Case "l"
                            strETranslated = strETranslated & "["
                        Case "r"
                            strETranslated = strETranslated & "]"
                    End Select
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = False
                Case "j" 'JOIN OR
                    ' The whole token is compared, so only "jd" gives " join " and every other "j"
                    ' token gives " + ".
                    If strarrEScompNoFlagOnly(intECompCount) = "jd" Then
                        strETranslated = strETranslated & " join "
                    Else
                        strETranslated = strETranslated & " + "
                    End If
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = False

                Case "f"
                    ' The name starts at the third character, so "fcsum" yields "sum", prefixed
                    ' with "actFuns." unless common functions are requested.
                    strETranslated = strETranslated & IIf(blnCommonFns, "", "actFuns.") & Mid(strCurrentOperandUnit, 3, Len(strCurrentOperandUnit))
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = True
                Case "d" 'COMMA
                    strETranslated = strETranslated & ", "
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = False
                Case "i" 'COMMON FUNS PARAMS
                    '5 BYTE xsl PARAM entry, i.e.: :p@1: to be connected together like :p@1::p@2::p@3::p@4::p@5: and then deconected somewhere in apps class
                    strETranslated = strETranslated & ":" & Mid(strCurrentOperandUnit, 3, Len(strCurrentOperandUnit)) & ":"
                    blnLastActionWasCalcDepRefs = False
                    blnLastActionWasAddedFunctName = False
                ' Brace tokens clear only the function-name flag and leave
                ' blnLastActionWasCalcDepRefs as it was.
                Case "x" 'BRACESSSS {}
                    Select Case Mid(strCurrentOperandUnit, 2, 1)
                        Case "l" : strETranslated = strETranslated & "{"
                        Case "r" : strETranslated = strETranslated & "}"
                    End Select
                    blnLastActionWasAddedFunctName = False
            End Select
        Next
        Return strETranslated
    End Function

End Class
