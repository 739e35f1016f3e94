' Scans an expression string one character at a time and rewrites it as a chain of tilde-prefixed
' token codes, such as ~bl for an opening parenthesis or ~vn followed by a number's digits.
' Literal text, variable names, XPath steps and instruction bodies are appended raw after their
' code. RecognizeExpression drives a small state machine held in strLastWordType, and it calls
' RecognizeKeyWord to turn bare words into codes, both while scanning and when the input ends on a
' word. Bracket counters, the fresh-start flag and the pending word exist only for one call.
' Errors are reported by filling mobjError and returning an empty string, and Option Compare Text
' makes every string equality test here ignore case.
Option Compare Text

Imports sellaVan.Fixeds

Partial Friend Class CblvCmpSpecFuns

#Region "Variables declaration"
#End Region

#Region "Functions"

    'Purpose: Recognize the syntactic elements from the
    '         InstructionVariable: expression string.
    Public Function RecognizeExpression(ByRef strExpression As String, ByRef strAttribName As String, Optional ByRef blnOneEqualAssignPossible As Boolean = False, Optional ByRef blnDelimCommonAsXX As Boolean = False, Optional ByRef blnExternalRef As Boolean = False) As String
        ' Positions and the length are held as Short, so only expressions whose length fits that
        ' type (up to 32767 characters) can be scanned.
        Dim intIndex, intLenExpres As Short
        Dim strThisChar, strPrevChar As String
        Dim strKeyword As String = ""
        Dim strWordType, strLastWordType As String
        Dim blnDetectNum, blnDetectSubstring, blnDetectKeyWord As Boolean
        Dim intXMLPredicDeep As Short = 0
        Dim intSquaredPredicDeep As Short = 0
        Dim intLoopLevelDeep As Short = 0
        ' blnCommonFreshStart is True when the next value starts a new operand: at the start,
        ' after an opener, a separator or an operator. It is only read when a - is followed by
        ' another character, to tell a negative number from subtraction.
        Dim blnCommonFreshStart, blnInstructionOpen As Boolean
        Dim strKeyWordCoded As String
        Dim strExpressionRecognized As String = ""
        Dim intAsc As Integer
        Dim strMessage As String

        If IsNothing(blnOneEqualAssignPossible) Then blnOneEqualAssignPossible = False
        ' Scanning starts in the common state, where each character either emits a code or
        ' switches to a state that gathers a multi-character token.
        strLastWordType = "common"
        blnCommonFreshStart = True
        intLenExpres = Len(strExpression)
        ' Several branches step intIndex back by one before Next, so the loop visits the same
        ' character again; the character that ended one token is then rescanned in the new state,
        ' normally common.
        For intIndex = 1 To intLenExpres
            strThisChar = Mid(strExpression, intIndex, 1)
            ' The character ranges below compare this code: 32 is a space, 34 a double quote, 48
            ' to 57 digits, 65 to 90 uppercase and 97 to 122 lowercase ASCII letters.
            intAsc = Asc(strThisChar)

            If intIndex > 1 Then
                strPrevChar = Mid(strExpression, intIndex - 1, 1)
            Else
                strPrevChar = ""
            End If

            ' A double quote is refused in every state but string, so literal text must use single
            ' quotes.
            If intAsc = 34 And Not strLastWordType = "string" Then
                strMessage = rpLang("CblvCmpSpecFuns", 31, 3, 1, False, "", False)
                GoTo RecognizeError
            End If
            ' A literal tilde is refused except right after an operator character, where only =~
            ' is accepted. As a result, every ~ in the output starts a code.
            If strThisChar = "~" And Not strLastWordType = "operator" Then
                strMessage = rpLang("CblvCmpSpecFuns", 31, 4, 1, False, "", False)
                GoTo RecognizeError
            End If

            If strLastWordType = "common" Then
                If intAsc = 32 Then
                    '
                    ' It's a white space. We skip it.
                    '
                ElseIf strThisChar = ":" Then
                    strExpressionRecognized = strExpressionRecognized & "~in"
                    strLastWordType = "instruction"
                ElseIf strThisChar = "," Then
                    ' Inside parentheses a comma separates arguments (~dc). At depth zero it is
                    ' accepted only when the caller passes blnDelimCommonAsXX; otherwise the error
                    ' gives the comma's 1-based position.
                    If intLoopLevelDeep >= 1 Then
                        strExpressionRecognized = strExpressionRecognized & "~dc"
                        blnCommonFreshStart = True
                    Else
                        If blnDelimCommonAsXX Then
                            strExpressionRecognized = strExpressionRecognized & "~xx"
                            blnCommonFreshStart = True
                        Else
                            strMessage = rpLang("CblvCmpSpecFuns", 31, 5, 1, False, "", False) & CStr(intIndex) & "."
                            GoTo RecognizeError
                        End If
                    End If
                ElseIf strThisChar = "*" Then
                    strExpressionRecognized = strExpressionRecognized & "~mc"
                    blnCommonFreshStart = True
                ElseIf strThisChar = "|" Then
                    strExpressionRecognized = strExpressionRecognized & "~md"
                    blnCommonFreshStart = True
                ElseIf strThisChar = "+" Or strThisChar = "-" Or strThisChar = "=" Or strThisChar = "!" Or strThisChar = "<" Or strThisChar = ">" Then
                    ' The operator character is not emitted yet; the operator state uses the next
                    ' character to decide between a one-character and a two-character operator.
                    strLastWordType = "operator"
                ElseIf strThisChar = "$" Then
                    strLastWordType = "variable"
                    strExpressionRecognized = strExpressionRecognized & "~$"
                ElseIf strThisChar = "(" Then
                    ' Each opener bumps its own depth counter. The matching closer below fails if
                    ' that counter is already zero, and any counter still above zero is reported
                    ' after the loop.
                    intLoopLevelDeep = intLoopLevelDeep + 1
                    strExpressionRecognized = strExpressionRecognized & "~bl"
                    blnCommonFreshStart = True
                ElseIf strThisChar = "[" Then
                    intSquaredPredicDeep = intSquaredPredicDeep + 1
                    strExpressionRecognized = strExpressionRecognized & "~sl"
                    blnCommonFreshStart = True
                ElseIf strThisChar = "{" Then
                    intXMLPredicDeep = intXMLPredicDeep + 1
                    strExpressionRecognized = strExpressionRecognized & "~xl"
                    blnCommonFreshStart = True
                ElseIf strThisChar = ")" Then
                    If intLoopLevelDeep <= 0 Then
                        strMessage = rpLang("CblvCmpSpecFuns", 31, 6, 1, False, "", False) & CStr(intIndex) & rpLang("CblvCmpSpecFuns", 31, 6, 2, False, "", False)
                        GoTo RecognizeError
                    End If
                    intLoopLevelDeep = intLoopLevelDeep - 1
                    strExpressionRecognized = strExpressionRecognized & "~br"
                    ' After a closer, a following - means subtraction rather than a sign, so the
                    ' fresh-start flag is cleared.
                    blnCommonFreshStart = False
                ElseIf strThisChar = "]" Then
                    If intSquaredPredicDeep <= 0 Then
                        strMessage = rpLang("CblvCmpSpecFuns", 31, 7, 1, False, "", False) & CStr(intIndex) & rpLang("CblvCmpSpecFuns", 31, 7, 2, False, "", False)
                        GoTo RecognizeError
                    End If
                    intSquaredPredicDeep = intSquaredPredicDeep - 1
                    strExpressionRecognized = strExpressionRecognized & "~sr"
                    blnCommonFreshStart = False
                ElseIf strThisChar = "}" Then
                    If intXMLPredicDeep <= 0 Then
                        strMessage = rpLang("CblvCmpSpecFuns", 31, 8, 1, False, "", False) & CStr(intIndex) & rpLang("CblvCmpSpecFuns", 31, 8, 2, False, "", False)
                        GoTo RecognizeError
                    End If
                    intXMLPredicDeep = intXMLPredicDeep - 1
                    strExpressionRecognized = strExpressionRecognized & "~xr"
                    blnCommonFreshStart = False
                ElseIf strThisChar = "/" Then
                    ' A / or . here begins an XPath step; the marker code keeps the character, and
                    ' the following name characters are copied raw in the xpath state.
                    strExpressionRecognized = strExpressionRecognized & "~a-/"
                    strLastWordType = "xpath"
                ElseIf strThisChar = "." Then
                    strExpressionRecognized = strExpressionRecognized & "~r-."
                    strLastWordType = "xpath"
                ElseIf strThisChar = "'" Then
                    ' The opening quote emits ~vs and is not itself copied; the string state
                    ' copies characters up to the closing quote.
                    strLastWordType = "string"
                    strExpressionRecognized = strExpressionRecognized & "~vs"
                ElseIf strThisChar = "&" Then
                    strExpressionRecognized = strExpressionRecognized & "~jn"
                    blnCommonFreshStart = True
                ElseIf rpU.IsCharANumber(strThisChar) Then
                    strLastWordType = "number"
                    strExpressionRecognized = strExpressionRecognized & "~vn" & strThisChar
                ElseIf rpU.IsCharacterLetter(strThisChar, False, False, False) Then
                    ' A letter starts a word, which is collected in strKeyword and only coded once
                    ' a character outside the word set arrives.
                    strLastWordType = "keyword"
                    strKeyword = strThisChar
                    ' The flag is cleared so the new word collects characters instead of waiting
                    ' for a ( after a space.
                    blnDetectKeyWord = False
                Else
                    strMessage = rpLang("CblvCmpSpecFuns", 31, 9, 1, False, "", False) & strThisChar & rpLang("CblvCmpSpecFuns", 31, 9, 2, False, "", False) & CStr(intIndex) & rpLang("CblvCmpSpecFuns", 31, 9, 3, False, "", False)
                    GoTo RecognizeError
                End If

            ElseIf strLastWordType = "operator" Then

                ' Two-character operators are decided by strPrevChar and the current character: +-
                ' gives ~ca, -+ gives ~cb, += or >= give ~cc, -= or <= give ~cd, == gives ~ce, !=
                ' gives ~cf and =~ gives ~cg. Any other pair ending in -, + or ~, such as -- or
                ' ++, is an error.
                If strThisChar = "-" Then
                    strLastWordType = "common"
                    If strPrevChar = "+" Then
                        strExpressionRecognized = strExpressionRecognized & "~ca"
                    Else
                        strMessage = rpLang("CblvCmpSpecFuns", 31, 10, 1, False, "", False) & CStr(intIndex - 1) & rpLang("CblvCmpSpecFuns", 31, 10, 2, False, "", False) & CStr(intIndex) & rpLang("CblvCmpSpecFuns", 31, 10, 3, False, "", False)
                        GoTo RecognizeError
                    End If
                    blnCommonFreshStart = True
                ElseIf strThisChar = "+" Then
                    strLastWordType = "common"
                    If strPrevChar = "-" Then
                        strExpressionRecognized = strExpressionRecognized & "~cb"
                    Else
                        strMessage = rpLang("CblvCmpSpecFuns", 31, 11, 1, False, "", False) & CStr(intIndex - 1) & rpLang("CblvCmpSpecFuns", 31, 11, 2, False, "", False) & CStr(intIndex) & rpLang("CblvCmpSpecFuns", 31, 11, 3, False, "", False)
                        GoTo RecognizeError
                    End If
                    blnCommonFreshStart = True
                ElseIf strThisChar = "=" Then
                    strLastWordType = "common"
                    ' The previous character is always one of + - = ! < >, because only those
                    ' enter the operator state, so one of these four branches always applies.
                    If strPrevChar = "+" Or strPrevChar = ">" Then
                        strExpressionRecognized = strExpressionRecognized & "~cc"
                    ElseIf strPrevChar = "-" Or strPrevChar = "<" Then
                        strExpressionRecognized = strExpressionRecognized & "~cd"
                    ElseIf strPrevChar = "=" Then
                        strExpressionRecognized = strExpressionRecognized & "~ce"
                    ElseIf strPrevChar = "!" Then
                        strExpressionRecognized = strExpressionRecognized & "~cf"
                    End If
                    blnCommonFreshStart = True
                ElseIf strThisChar = "~" Then
                    strLastWordType = "common"
                    If strPrevChar = "=" Then
                        strExpressionRecognized = strExpressionRecognized & "~cg"
                    Else
                        strMessage = rpLang("CblvCmpSpecFuns", 32, 1, 1, False, "", False) & strPrevChar & strThisChar & rpLang("CblvCmpSpecFuns", 32, 1, 2, False, "", False) & CStr(intIndex - 1) & rpLang("CblvCmpSpecFuns", 32, 1, 3, False, "", False)
                        GoTo RecognizeError
                    End If
                    blnCommonFreshStart = True
                Else
                    ' Any other character means the operator was a single character. It is coded
                    ' from strPrevChar, and, except for a negative number, the current character
                    ' is rescanned in the common state. > and < reuse ~ca and ~cb, the same codes
                    ' as +- and -+.
                    strLastWordType = "common"
                    If strPrevChar = "+" Then
                        strExpressionRecognized = strExpressionRecognized & "~mp"
                        intIndex = intIndex - 1
                        blnCommonFreshStart = True
                    ElseIf strPrevChar = "-" Then
                        ' A - after the start, an opener, a separator or another operator,
                        ' followed by a digit, becomes a signed number. For example, (-5 gives
                        ' ~bl~vn-5, while $a-5, where the variable clears the flag, gives
                        ' ~$-a~mm~vn5.
                        If blnCommonFreshStart And rpU.IsCharANumber(strThisChar) Then
                            strLastWordType = "number"
                            strExpressionRecognized = strExpressionRecognized & "~vn-" & strThisChar
                            blnCommonFreshStart = False
                        Else
                            strExpressionRecognized = strExpressionRecognized & "~mm"
                            intIndex = intIndex - 1
                            blnCommonFreshStart = True
                        End If
                    ElseIf strPrevChar = ">" Then
                        strExpressionRecognized = strExpressionRecognized & "~ca"
                        intIndex = intIndex - 1
                        blnCommonFreshStart = True
                    ElseIf strPrevChar = "<" Then
                        strExpressionRecognized = strExpressionRecognized & "~cb"
                        intIndex = intIndex - 1
                        blnCommonFreshStart = True
                    ElseIf strPrevChar = "=" Then
                        ' A lone = is an assignment (~eq) only when the caller allows it;
                        ' otherwise it is coded as ~ce, the same as ==.
                        If blnOneEqualAssignPossible Then
                            strExpressionRecognized = strExpressionRecognized & "~eq"
                        Else
                            strExpressionRecognized = strExpressionRecognized & "~ce"
                        End If
                        intIndex = intIndex - 1
                        blnCommonFreshStart = True
                    Else
                        ' Reached for ! followed by anything but =, since ! has no
                        ' single-character meaning.
                        strMessage = rpLang("CblvCmpSpecFuns", 32, 2, 1, False, "", False) & strPrevChar & rpLang("CblvCmpSpecFuns", 32, 2, 2, False, "", False) & CStr(intIndex - 1) & rpLang("CblvCmpSpecFuns", 32, 2, 3, False, "", False)
                        GoTo RecognizeError
                    End If
                End If

            ElseIf strLastWordType = "keyword" Then

                ' blnDetectKeyWord is set once an unknown word has been followed by a space. From
                ' then on, only further spaces, an opening parenthesis, or a colon after bound may
                ' follow.
                If blnDetectKeyWord Then
                    If intAsc = 32 Then
                    ElseIf strThisChar = "(" Then
                        blnDetectKeyWord = False
                        ' The word is coded through CheckPredicFn, and the call's parenthesis is
                        ' counted like any other ~bl.
                        strExpressionRecognized = strExpressionRecognized & CheckPredicFn(strKeyword) & "~bl"
                        intLoopLevelDeep = intLoopLevelDeep + 1
                        strLastWordType = "common"
                        blnCommonFreshStart = True
                    ElseIf strThisChar = ":" And strKeyword = "bound" Then
                        blnDetectKeyWord = False
                        strExpressionRecognized = strExpressionRecognized & "~kwbound~in"
                        strLastWordType = "instruction"
                        blnCommonFreshStart = True
                    Else
                        strMessage = rpLang("CblvCmpSpecFuns", 32, 3, 1, False, "", False) & strKeyword & rpLang("CblvCmpSpecFuns", 32, 3, 2, False, "", False) & CStr(intIndex - Len(strKeyword)) & rpLang("CblvCmpSpecFuns", 32, 3, 3, False, "", False)
                        GoTo RecognizeError
                    End If
                Else
                    ' Word characters are ASCII letters, digits, underscore and dash, so x-5
                    ' written without spaces is read as the single word x-5.
                    If (intAsc > 96 And intAsc < 123) Or (intAsc > 47 And intAsc < 58) Or (intAsc > 64 And intAsc < 91) Or strThisChar = "_" Or strThisChar = "-" Then
                        strKeyword = strKeyword & strThisChar
                    Else
                        ' The first character outside the word set ends the word, and the word is
                        ' coded before that character is handled.
                        strKeyWordCoded = RecognizeKeyWord(strKeyword)
                        ' not followed directly by ( is treated as a function name instead of ~nt.
                        ' So not(x) and not (x) tokenize differently: the spaced form emits ~nt
                        ' and then ~bl.
                        If strKeyWordCoded = "~nt" And strThisChar = "(" Then
                            strKeyWordCoded = ""
                            strKeyword = LCase(strKeyword)
                        End If
                        If Not strKeyWordCoded = "" Then
                            '
                            ' It has recognized a well known word
                            '
                            strExpressionRecognized = strExpressionRecognized & strKeyWordCoded
                            strLastWordType = "common"
                            ' The known word's code is emitted, and the terminating character is
                            ' rescanned in the common state.
                            intIndex = intIndex - 1
                            blnCommonFreshStart = True
                        ElseIf strThisChar = "(" Then
                            '
                            ' It has recognized a well known Function
                            '
                            strExpressionRecognized = strExpressionRecognized & CheckPredicFn(strKeyword) & "~bl"
                            intLoopLevelDeep = intLoopLevelDeep + 1
                            strLastWordType = "common"
                            blnCommonFreshStart = True
                        ElseIf strThisChar = ":" And strKeyword = "bound" Then
                            strExpressionRecognized = strExpressionRecognized & "~kwbound~in"
                            strLastWordType = "instruction"
                            blnCommonFreshStart = True
                        ElseIf intAsc = 32 Then
                            '
                            ' It's a white space. We skip it.
                            '
                            blnDetectKeyWord = True
                        Else
                            ' An unknown word that is followed by none of (, a colon after bound,
                            ' or a space cannot be coded. The reported position, intIndex minus
                            ' the word length, is the word's first character.
                            strMessage = rpLang("CblvCmpSpecFuns", 32, 4, 1, False, "", False) & strKeyword & rpLang("CblvCmpSpecFuns", 32, 4, 2, False, "", False) & CStr(intIndex - Len(strKeyword)) & rpLang("CblvCmpSpecFuns", 32, 4, 3, False, "", False)
                            GoTo RecognizeError
                        End If
                    End If
                End If

            ElseIf strLastWordType = "xpath" Then

                ' Inside square brackets the xpath state copies every character raw and stops at
                ' the first ], which is also copied instead of being coded as ~sr. The counter is
                ' shared with the common state, so a step started while a common-state [ is open
                ' is copied raw up to the ] that closes it.
                If intSquaredPredicDeep > 0 Then
                    If strThisChar = "]" Then intSquaredPredicDeep = intSquaredPredicDeep - 1
                    strExpressionRecognized = strExpressionRecognized & strThisChar
                Else
                    ' A space ends the step and is consumed; the flag is cleared so that a
                    ' following - is read as subtraction.
                    If intAsc = 32 Then
                        strLastWordType = "common"
                        blnCommonFreshStart = False
                    ElseIf strThisChar = "[" Then
                        intSquaredPredicDeep = intSquaredPredicDeep + 1
                        strExpressionRecognized = strExpressionRecognized & strThisChar
                    ElseIf strThisChar = "@" Or strThisChar = "." Or strThisChar = "/" Or (intAsc > 96 And intAsc < 123) Or (intAsc > 47 And intAsc < 58) Then
                        strExpressionRecognized = strExpressionRecognized & strThisChar
                    ElseIf (intAsc > 64 And intAsc < 91) And (rpSettings.AppSettings.SyntaxNamesCapitalLetters Or blnExternalRef) Then
                        strExpressionRecognized = strExpressionRecognized & strThisChar
                    ElseIf strThisChar = "-" And (rpSettings.AppSettings.SyntaxNamesDashValid Or blnExternalRef) Then
                        strExpressionRecognized = strExpressionRecognized & strThisChar
                    ElseIf strThisChar = "_" And (rpSettings.AppSettings.SyntaxNamesUnderscoreValid Or blnExternalRef) Then
                        strExpressionRecognized = strExpressionRecognized & strThisChar
                    ElseIf strThisChar = ":" And blnExternalRef Then
                        strExpressionRecognized = strExpressionRecognized & strThisChar
                    Else
                        ' Any other character ends the step and is rescanned in the common state.
                        intIndex = intIndex - 1
                        strLastWordType = "common"
                        blnCommonFreshStart = False
                    End If
                End If
            ElseIf strLastWordType = "variable" Then
                ' The character right after $ is taken whatever it is, with a dash inserted unless
                ' it already is one, so $abc and $-abc both give ~$-abc.
                If strPrevChar = "$" Then
                    If Not strThisChar = "-" Then
                        strExpressionRecognized = strExpressionRecognized & "-" & strThisChar
                    Else
                        strExpressionRecognized = strExpressionRecognized & strThisChar
                    End If
                ElseIf intAsc = 32 Then
                    strLastWordType = "common"
                    blnCommonFreshStart = False
                ElseIf (intAsc > 96 And intAsc < 123) Or (intAsc > 47 And intAsc < 58) Or (intAsc > 64 And intAsc < 91) Or strThisChar = "_" Then
                    strExpressionRecognized = strExpressionRecognized & strThisChar
                Else
                    intIndex = intIndex - 1
                    strLastWordType = "common"
                    blnCommonFreshStart = False
                End If
            ElseIf strLastWordType = "string" Then

                ' A quote cannot be escaped inside a string; the first ' ends it and is not
                ' copied.
                If strThisChar = "'" Then
                    strLastWordType = "common"
                    blnCommonFreshStart = False
                Else
                    strExpressionRecognized = strExpressionRecognized & strThisChar
                End If

            ElseIf strLastWordType = "number" Then

                ' Digits and dots extend the number; anything else ends it and is rescanned in the
                ' common state.
                If strThisChar = "." Or (intAsc > 47 And intAsc < 58) Then
                    strExpressionRecognized = strExpressionRecognized & strThisChar
                Else
                    strLastWordType = "common"
                    intIndex = intIndex - 1
                    blnCommonFreshStart = False
                End If

            ElseIf strLastWordType = "instruction" Then

                ' An instruction body is copied raw up to the next colon, which is dropped.
                If strThisChar = ":" Then
                    strLastWordType = "common"
                    blnCommonFreshStart = True
                Else
                    strExpressionRecognized = strExpressionRecognized & strThisChar
                End If
            End If
        Next intIndex

        ' These three branches set strMessage but do not jump. Control falls past the Return into
        ' RecognizeError.
        If intLoopLevelDeep > 0 Then
            ' Only the first open counter is reported, checked in the order parentheses, square
            ' brackets, braces.
            strMessage = rpLang("CblvCmpSpecFuns", 32, 5, 1, False, "", False) & CStr(intLoopLevelDeep) & "."
        ElseIf intSquaredPredicDeep > 0 Then
            strMessage = rpLang("CblvCmpSpecFuns", 32, 6, 1, False, "", False) & CStr(intSquaredPredicDeep) & "."
        ElseIf intXMLPredicDeep > 0 Then
            strMessage = rpLang("CblvCmpSpecFuns", 32, 6, 1, False, "", False) & CStr(intXMLPredicDeep) & "."
        Else
            ' With every bracket balanced, the input still may not end on an operator character,
            ' because that operator is only coded when a following character arrives.
            If strLastWordType = "operator" Then
                strMessage = rpLang("CblvCmpSpecFuns", 32, 7, 1, False, "", False)
                GoTo RecognizeError
            End If
            ' A word at the very end has not been coded yet. It is accepted only if
            ' RecognizeKeyWord codes it to something other than the and, or, like, is or in codes;
            ' of the codes shown this leaves ~vt, ~vf, ~vl, ~nt, ~jd and ~ve.
            If strLastWordType = "keyword" Then
                strKeyWordCoded = RecognizeKeyWord(strKeyword)
                If Not strKeyWordCoded = "" And Not Left(strKeyWordCoded, 2) = "~l" And Not Left(strKeyWordCoded, 2) = "~c" And _
                        Not strKeyWordCoded = "~kn" Then
                    strExpressionRecognized = strExpressionRecognized & strKeyWordCoded
                Else
                    strMessage = rpLang("CblvCmpSpecFuns", 32, 7, 1, False, "", False)
                    GoTo RecognizeError
                End If
            End If
            ' Any other final state simply ends its token at the end of input. An empty expression
            ' returns an empty string without touching mobjError, so an empty result alone does
            ' not mean failure.
            Return strExpressionRecognized
        End If

RecognizeError:
        ' Every failure arrives here with strMessage set. The error object receives the attribute
        ' name, the message and the whole expression, with number 78, and the function returns an
        ' empty string.
        mobjError.ClassName = "CblvCmpSpecFuns"
        mobjError.Description = rpLang("CblvCmpSpecFuns", 32, 8, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 32, 8, 2, False, "", False) & vbNewLine & strMessage & vbNewLine & rpLang("CblvCmpSpecFuns", 32, 8, 3, False, "", False) & vbNewLine & strExpression
        mobjError.Number = 78
        mobjError.ProcedureName = "RecognizeExpression"

        Return ""
    End Function

    ''' <summary>
    ''' Maps a bare word, compared in lowercase, to its token code, or to an empty string when the
    ''' word is not known. RecognizeExpression relies on the empty result to fall back to a function
    ''' call or to bound followed by a colon.
    ''' </summary>
    Public Function RecognizeKeyWord(ByRef strWordContent As String) As String
        Select Case LCase(strWordContent)
            Case "and"
                Return "~la"
            Case "or"
                Return "~lo"
            Case "true"
                Return "~vt"
            Case "false"
                Return "~vf"
            Case "null"
                Return "~vl"
            Case "like"
                ' like shares ~cg with the =~ operator, so both forms reach the same token.
                Return "~cg"
            Case "is"
                Return "~ci"
            Case "in"
                Return "~cs"
            Case "not"
                Return "~nt"
            Case "join"
                Return "~jd"
            Case "emptyvalue"
                Return "~ve"
            Case Else
                Return ""
        End Select
    End Function

#End Region

End Class
