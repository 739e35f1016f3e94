' Merges and validates secrecy-level codes for document sections and tools, and splits a
' source-syntax string into three normalized parts. SelectSections pairs each section of one list
' with the same-named section of another, or with a fallback level, and merges the two codes
' through SelectLevels. SelectLevels parses each code with ReadSecrecyCodeCMP into r, s and plain
' levels, fills in missing levels and keeps mostly the higher value of each. CheckToolLevels
' rewrites a list of level-plus-tool entries into a fixed one-letter form. No routine here throws
' on bad input: each records a number and message on the shared mobjError, and SelectLevels checks
' that object after every parse.
Option Compare Text

Imports sellaVan.RpTransfer

Partial Class CblvCmpSpecFuns

	''' <summary>
	''' Both lists hold ';'-separated 'section:levels' entries, and spaces are removed. Entries of
	''' strSegSecs without a colon are dropped, the output keeps strSegSecs' order, and sections
	''' found only in strOtherSecs are not output. A section missing from strOtherSecs is merged
	''' with strOtherSecLev instead.
	''' </summary>
	Public Function SelectSections(ByRef strSegSecs As String, ByVal strOtherSecs As String, _
			ByRef strOtherSecLev As String, ByRef blnUseSlcbA As Boolean, ByRef blnReadOnBEnablesA As Boolean) _
			As String
		Dim i As Short
		Dim j As Short
		Dim strSelectedSecs As String
		Dim strArSectSecLev() As String
		Dim strArSegSecLev() As String

		strSelectedSecs = ""
		' If either list is blank the result is empty, even when strOtherSecLev is set.
		If Trim(strSegSecs) = "" Or Trim(strOtherSecs) = "" Then Return ""

		strArSegSecLev = Split(Replace(Trim(strSegSecs), " ", ""), ";")
		' Wrapping the list in ';' lets every section be found as ';name:' and makes every level,
		' the last one included, end at a ';'.
		strOtherSecs = ";" & Replace(Trim(strOtherSecs), " ", "") & ";"
		For j = 0 To UBound(strArSegSecLev, 1)
			' Limit 2 keeps any further colons inside the level part.
			strArSectSecLev = Split(strArSegSecLev(j), ":", 2)
			If UBound(strArSectSecLev, 1) = 1 Then
				i = InStr(1, strOtherSecs, ";" & strArSectSecLev(0) & ":")
				If i > 0 Then
					' Skips the ';', the name and the ':' to reach the level's first character.
					' For ';A:1s;B:4;' and section A, i goes from 1 to 4, and the level read up to
					' the next ';' at 6 is '1s'.
					i = i + Len(strArSectSecLev(0)) + 2
					strSelectedSecs &= ";" & strArSectSecLev(0) & ":" _
						 & SelectLevels(strArSectSecLev(1), Mid(strOtherSecs, i, _
						 InStr(i, strOtherSecs, ";") - i), blnUseSlcbA, blnReadOnBEnablesA)
				Else
					strSelectedSecs &= ";" & strArSectSecLev(0) & ":" _
					 & SelectLevels(strArSectSecLev(1), strOtherSecLev, blnUseSlcbA, blnReadOnBEnablesA)
				End If
			End If
		Next j

		' Drops the ';' that was added before the first entry.
		Return Mid(strSelectedSecs, 2)
	End Function

	Public Function SplitSourceSyntax(ByRef strSyntaxText As String, _
			Optional ByRef blnPseudo As Boolean = False) As String()

		Dim strSource() As String

		' Appending '::' guarantees three elements even when there is no colon, and limit 3 leaves
		' any later colons in the third part. For example, 'own:abc' splits into 'own', 'abc',
		' ':', and the loop below trims the third part to an empty string.
		strSource = Split(strSyntaxText & "::", ":", 3)
		' Removes only trailing colons, so 'a:b:c' keeps 'c' and 'a:b:c:d' keeps 'c:d'.
		Do While Right(strSource(2), 1) = ":"
			strSource(2) = Left(strSource(2), Len(strSource(2)) - 1)
		Loop
		strSource(0) = rpU.RemoveAllSpaces(strSource(0))
		strSource(1) = rpU.RemoveAllSpaces(strSource(1))
		' Only the text after "count" or "cnt" keeps its inner spaces.
		If strSource(0) <> "count" And strSource(0) <> "cnt" Then
			strSource(2) = rpU.RemoveAllSpaces(strSource(2))
		End If
		' own, foreign and initial (or the abbreviations for and ini) are accepted only when
		' blnPseudo is False; none, bound and select only when it is True; count or cnt in both
		' cases. Abbreviations are rewritten to their full form, and Option Compare Text makes
		' these tests case-insensitive.
		If strSource(0) = "" Then
			'return default settings
		ElseIf strSource(0) = "own" And Not blnPseudo Then
			'do nothing
		ElseIf strSource(0) = "for" And Not blnPseudo Then
			strSource(0) = "foreign"
		ElseIf strSource(0) = "ini" And Not blnPseudo Then
			strSource(0) = "initial"
		ElseIf strSource(0) = "foreign" And Not blnPseudo Then
			'do nothing
		ElseIf strSource(0) = "initial" And Not blnPseudo Then
			'do nothing
		ElseIf strSource(0) = "none" And blnPseudo Then
			'do nothing
		ElseIf strSource(0) = "bound" And blnPseudo Then
			'do nothing
		ElseIf strSource(0) = "select" And blnPseudo Then
			'do nothing
		ElseIf strSource(0) = "count" Then
			'do nothing
		ElseIf strSource(0) = "cnt" Then
			strSource(0) = "count"
		Else
			' An unknown keyword only records error 43 on mobjError; the split array is still
			' returned, so callers must check mobjError.
			mobjError.ClassName = "CblvCmpSpecFuns"
			mobjError.Description = rpLang("CblvCmpSpecFuns", 29, 4, 1, False, "", False) _
					 & IIf(blnPseudo, "pseudo-", "") _
					 & rpLang("CblvCmpSpecFuns", 29, 4, 2, False, "", False) & strSyntaxText _
					 & rpLang("CblvCmpSpecFuns", 29, 4, 3, False, "", False)
			mobjError.Number = 43
			mobjError.ProcedureName = "SplitSourceSyntax"
		End If
		Return strSource.Clone
	End Function

	''' <summary>
	''' Merges two secrecy codes into one. Example: A '3s,5' and B '2r,4s,6' give '3r,4s,6', but
	''' '3s,6' when blnUseSlcbA is True.
	''' </summary>
	Public Function SelectLevels(ByVal strSecLevA As String, ByVal strSecLevB As String, Optional ByRef blnUseSlcbA As Boolean = False, Optional ByRef blnReadOnBEnablesA As Boolean = False, Optional ByRef intEditableValueIfMissing As Short = 0) As String
		Dim intLevRO As Short
		Dim intLevSL As Short
		Dim intLevED As Short
		Dim intOutRO As Short
		Dim intOutSL As Short
		Dim intOutSLC As Short
		Dim intInRO As Short
		Dim intInSL As Short
		Dim intInSLC As Short
		Dim strOutLev As String
		Dim arLev() As Short

		strOutLev = ""
		If IsNothing(blnUseSlcbA) Then blnUseSlcbA = False
		If IsNothing(blnReadOnBEnablesA) Then blnReadOnBEnablesA = False
		If IsNothing(intEditableValueIfMissing) Then intEditableValueIfMissing = 0
		' Codes that are identical, compared case-insensitively, are returned unchanged without
		' being parsed.
		If strSecLevA = strSecLevB Then
			strOutLev = strSecLevA
			Return strOutLev
		End If
		' A single non-empty code is moved into A, so that the empty B parses to all zeros and
		' takes all its levels from the defaults below.
		If strSecLevA = "" And strSecLevB <> "" Then
			strSecLevA = strSecLevB
			strSecLevB = ""
		End If
		intLevRO = 0
		intLevSL = 0
		intLevED = 0
		intOutRO = 0
		intOutSL = 0
		intOutSLC = 0
		intInRO = 0
		intInSL = 0
		intInSLC = 0
		' Each parse yields [r, s, plain]. A parse error leaves mobjError set, and the function
		' then returns an empty string.
		arLev = ReadSecrecyCodeCMP(strSecLevA)
		If mobjError.Number <> 0 Then Return ""
		intOutSLC = arLev(2)
		intOutSL = arLev(1)
		intOutRO = arLev(0)
		arLev = ReadSecrecyCodeCMP(strSecLevB)
		If mobjError.Number <> 0 Then Return ""
		intInSLC = arLev(2)
		intInSL = arLev(1)
		intInRO = arLev(0)
		' A missing plain level defaults to s+1, else r+1, else intEditableValueIfMissing, else
		' the configured number of levels. After that, a missing s takes the plain level and a
		' missing r takes s. For example, '2r' alone becomes r 2, s 3, plain 3.
		If intOutSLC = 0 And intOutSL <> 0 Then intOutSLC = intOutSL + 1
		If intOutSLC = 0 And intOutRO <> 0 Then intOutSLC = intOutRO + 1
		If intInSLC = 0 And intInSL <> 0 Then intInSLC = intInSL + 1
		If intInSLC = 0 And intInRO <> 0 Then intInSLC = intInRO + 1
		If intEditableValueIfMissing <> 0 And intOutSLC = 0 Then intOutSLC = intEditableValueIfMissing
		If intEditableValueIfMissing <> 0 And intInSLC = 0 Then intInSLC = intEditableValueIfMissing
		If intOutSLC = 0 Then intOutSLC = rpSettings.AppSettings.AccNumberOfLevels
		If intInSLC = 0 Then intInSLC = rpSettings.AppSettings.AccNumberOfLevels
		If intOutSL = 0 Then intOutSL = intOutSLC
		If intInSL = 0 Then intInSL = intInSLC
		If intOutRO = 0 Then intOutRO = intOutSL
		If intInRO = 0 Then intInRO = intInSL
		' The merged plain and r levels are the larger of the two. The s level is A's unless B's
		' is larger; in that case it is B's s, or, when blnUseSlcbA is True, the larger of B's r
		' and A's s.
		If intOutSLC < intInSLC Then intLevED = intInSLC Else intLevED = intOutSLC
		If intOutSL < intInSL Then
			If blnUseSlcbA Then
				If intInRO > intOutSL Then intLevSL = intInRO Else intLevSL = intOutSL
			Else
				intLevSL = intInSL
			End If
		Else
			intLevSL = intOutSL
		End If
		If intOutRO < intInRO Then intLevRO = intInRO Else intLevRO = intOutRO
		strOutLev = ""
		' Levels made redundant are zeroed and so omitted: s when plain is not above it, r when s
		' is set and not above it, and r when it equals plain.
		If intLevED <= intLevSL Then intLevSL = 0
		If intLevSL <= intLevRO And intLevSL <> 0 Then intLevRO = 0
		If intLevED = intLevRO Then intLevRO = 0
		If intLevRO <> 0 Then strOutLev = CStr(intLevRO) & "r"
		If intLevSL <> 0 Then rpU.AppendTxt(strOutLev, CStr(intLevSL) & "s", ",")
		' Str pads a positive number with a leading space, and the joined text then goes through
		' RemoveAllSpaces.
		If intLevED <> 0 Then rpU.AppendTxt(strOutLev, Str(intLevED), ",")
		strOutLev = rpU.RemoveAllSpaces(strOutLev)
		Return strOutLev
	End Function

	''' <summary>
	''' Parses a comma list such as '2r,3s,5' into [2, 3, 5] (r, s, plain); 'e4' counts as plain and
	''' gives [0, 0, 4]. Tokens are trimmed and lower-cased, blanks are skipped, and a later token
	''' for the same slot overwrites an earlier one. A token that is not numeric and has no r, s or
	''' e at either end is ignored.
	''' </summary>
	Private Function ReadSecrecyCodeCMP(ByRef strSecLevel As String) As Short()

		Dim strArValue() As String
		Dim arLevelAttribute(2) As Short
		Dim shtValue As Short
		Dim strWork As String
		Dim shtCount As Short

		' On a format error the function exits with this empty array and the error recorded on
		' mobjError, so callers check mobjError before indexing.
		ReDim ReadSecrecyCodeCMP(-1)
		arLevelAttribute(0) = 0
		arLevelAttribute(1) = 0
		arLevelAttribute(2) = 0
		shtValue = 0
		strArValue = Split(strSecLevel, ",")
		For shtCount = 0 To UBound(strArValue, 1)
			strWork = LCase(Trim(strArValue(shtCount)))
			' A three-character token must have a digit in the middle, as in '12r' or 'r12'; any
			' token longer than three characters records error 38.
			If Len(strWork) = 3 Then
				If Not IsNumeric(Mid(strWork, 2, 1)) Then
					mobjError.ClassName = "CblvCmpSpecFuns"
					mobjError.Description = rpLang("CblvCmpSpecFuns", 29, 5, 1, False, "", False) & strWork _
					 & rpLang("CblvCmpSpecFuns", 29, 5, 2, False, "", False)
					mobjError.Number = 38
					mobjError.ProcedureName = "ReadSecrecyCodeCMP"
					Exit Function
				End If
			ElseIf strWork = "" Then
				GoTo nexti
			ElseIf Len(strWork) > 3 Then
				mobjError.ClassName = "CblvCmpSpecFuns"
				mobjError.Description = rpLang("CblvCmpSpecFuns", 29, 6, 1, False, "", False) & strWork _
				 & rpLang("CblvCmpSpecFuns", 29, 6, 2, False, "", False)
				mobjError.Number = 38
				mobjError.ProcedureName = "ReadSecrecyCodeCMP"
				Exit Function
			End If
			If IsNumeric(strWork) Then
				shtValue = CShort(strWork)
				If arLevelAttribute(2) <> 0 And False Then GoTo ErrorFound
				arLevelAttribute(2) = shtValue
			ElseIf Right(strWork, 1) = "r" Or Left(strWork, 1) = "r" Then
				shtValue = CShort(rpU.SelectOnlyDigits(strWork, False, False, False))
				If arLevelAttribute(0) <> 0 And False Then GoTo ErrorFound
				arLevelAttribute(0) = shtValue
			ElseIf Right(strWork, 1) = "s" Or Left(strWork, 1) = "s" Then
				shtValue = CShort(rpU.SelectOnlyDigits(strWork, False, False, False))
				If arLevelAttribute(1) <> 0 And False Then GoTo ErrorFound
				arLevelAttribute(1) = shtValue
			ElseIf Right(strWork, 1) = "e" Or Left(strWork, 1) = "e" Then
				shtValue = CShort(rpU.SelectOnlyDigits(strWork, False, False, False))
				If arLevelAttribute(2) <> 0 And False Then GoTo ErrorFound
				arLevelAttribute(2) = shtValue
			End If
			GoTo lastiNext
nexti:
lastiNext:
		Next shtCount
		ReadSecrecyCodeCMP = arLevelAttribute.Clone
		Exit Function
ErrorFound:
		mobjError.ClassName = "CblvCmpSpecFuns"
		mobjError.Description = rpLang("CblvCmpSpecFuns", 29, 7, 1, False, "", False) & strSecLevel _
		 & rpLang("CblvCmpSpecFuns", 29, 7, 2, False, "", False)
		mobjError.Number = 38
		mobjError.ProcedureName = "ReadSecrecyCodeCMP"

	End Function

	''' <summary>
	''' Validates a comma list whose entries are a level from 1 to the configured number of levels
	''' followed by an optional tool name or letter, and returns them as level plus one letter in
	''' fixed tool order. Example: '2print, 3' gives '3,2p'. A blank entry, a missing or
	''' out-of-range level, an unknown tool or a repeated tool records error 160 naming strDocName
	''' and the entry, and the function returns an empty string.
	''' </summary>
	Private Function CheckToolLevels(ByRef strValue As String, ByRef strDocName As String) As String
		Dim intArNum(20) As Short
		Dim intB as Short
		Dim intC as Short
		Dim intD as Short
		Dim strArValue() As String
		Dim strWrk As String
		Dim strLatest As String

		CheckToolLevels = ""
		CheckToolLevels = ""
		If Trim(strValue) = "" Then
			Exit Function
		End If
		strArValue = Split(strValue, ",")
		' The leading '-' makes index 0 empty, so the 21 entries line up with intArNum slots 0 to
		' 20, and slot 0 holds a level given with no tool.
		Dim arToolLevels() As String = Split("-a-b-c-d-e-f-i-j-k-l-m-n-o-p-r-s-t-u-w-z", "-")
		For intB = 0 To UBound(strArValue, 1)
			strArValue(intB) = Trim(strArValue(intB))
			If strArValue(intB) = "" Then
				strLatest = rpLang("CblvCmpSpecFuns", 29, 8, 1, False, "", False)
				GoTo ErrorFound
			End If
			intC = 0
			strWrk = Left(strArValue(intB), 1)
			' Counts leading digits. Only the first four are converted, so any further digits are
			' left in the tool part and fail as an unknown tool.
			Do While rpU.IsCharANumber(strWrk)
				intC = intC + 1
				strWrk = Mid(strArValue(intB), intC + 1, 1)
			Loop
			If intC = 0 Then
				strLatest = rpLang("CblvCmpSpecFuns", 29, 9, 1, False, "", False)
				GoTo ErrorFound
			End If
			If intC > 4 Then
				intC = 4
			End If
			intD = CShort(Left(strArValue(intB), intC))
			If intD < 1 Or intD > rpSettings.AppSettings.AccNumberOfLevels Then
				strLatest = rpLang("CblvCmpSpecFuns", 29, 10, 1, False, "", False)
				GoTo ErrorFound
			End If
			strWrk = Trim(Mid(strArValue(intB), intC + 1))
			If strWrk = "" Then
				' Each slot may be filled only once, and since every accepted level is at least 1,
				' a non-zero slot means a duplicate. A full name and its letter share a slot, so
				' '2p,3print' is a duplicate.
				If intArNum(0) > 0 Then GoTo ErrorDuplicate
				intArNum(0) = intD
			ElseIf strWrk = "archive" Or strWrk = "a" Then
				If intArNum(1) > 0 Then GoTo ErrorDuplicate
				intArNum(1) = intD
			ElseIf strWrk = "bin" Or strWrk = "b" Then
				If intArNum(2) > 0 Then GoTo ErrorDuplicate
				intArNum(2) = intD
			ElseIf strWrk = "copy" Or strWrk = "c" Then
				If intArNum(3) > 0 Then GoTo ErrorDuplicate
				intArNum(3) = intD
			ElseIf strWrk = "deleteadd" Or strWrk = "d" Then
				If intArNum(4) > 0 Then GoTo ErrorDuplicate
				intArNum(4) = intD
			ElseIf strWrk = "export" Or strWrk = "e" Then
				If intArNum(5) > 0 Then GoTo ErrorDuplicate
				intArNum(5) = intD
			ElseIf strWrk = "form" Or strWrk = "f" Then
				If intArNum(6) > 0 Then GoTo ErrorDuplicate
				intArNum(6) = intD
			ElseIf strWrk = "import" Or strWrk = "i" Then
				If intArNum(7) > 0 Then GoTo ErrorDuplicate
				intArNum(7) = intD
			ElseIf strWrk = "joinadd" Or strWrk = "j" Or strWrk = "join" Then
				If intArNum(8) > 0 Then GoTo ErrorDuplicate
				intArNum(8) = intD
			ElseIf strWrk = "keyref" Or strWrk = "k" Then
				If intArNum(9) > 0 Then GoTo ErrorDuplicate
				intArNum(9) = intD
			ElseIf strWrk = "l" Then
				If intArNum(10) > 0 Then GoTo ErrorDuplicate
				intArNum(10) = intD
			ElseIf strWrk = "macro" Or strWrk = "m" Then
				If intArNum(11) > 0 Then GoTo ErrorDuplicate
				intArNum(11) = intD
			ElseIf strWrk = "new" Or strWrk = "n" Then
				If intArNum(12) > 0 Then GoTo ErrorDuplicate
				intArNum(12) = intD
			ElseIf strWrk = "open" Or strWrk = "o" Then
				If intArNum(13) > 0 Then GoTo ErrorDuplicate
				intArNum(13) = intD
			ElseIf strWrk = "print" Or strWrk = "p" Then
				If intArNum(14) > 0 Then GoTo ErrorDuplicate
				intArNum(14) = intD
			ElseIf strWrk = "recount" Or strWrk = "r" Then
				If intArNum(15) > 0 Then GoTo ErrorDuplicate
				intArNum(15) = intD
			ElseIf strWrk = "subfolder" Or strWrk = "s" Then
				If intArNum(16) > 0 Then GoTo ErrorDuplicate
				intArNum(16) = intD
			ElseIf strWrk = "query" Or strWrk = "t" Then
				If intArNum(17) > 0 Then GoTo ErrorDuplicate
				intArNum(17) = intD
			ElseIf strWrk = "updateadd" Or strWrk = "u" Then
				If intArNum(18) > 0 Then GoTo ErrorDuplicate
				intArNum(18) = intD
			ElseIf strWrk = "wholeedit" Or strWrk = "w" Then
				If intArNum(19) > 0 Then GoTo ErrorDuplicate
				intArNum(19) = intD
			ElseIf strWrk = "z_sign" Or strWrk = "zsign" Or strWrk = "sign" Or strWrk = "z" Then
				If intArNum(20) > 0 Then GoTo ErrorDuplicate
				intArNum(20) = intD
			Else
				strLatest = rpLang("CblvCmpSpecFuns", 29, 11, 1, False, "", False)
				GoTo ErrorFound
			End If
		Next intB
		intB = 0
		' Rebuilds the result in slot order rather than input order, joining entries with commas.
		Do
			If intArNum(intB) > 0 Then
				If CheckToolLevels <> "" Then CheckToolLevels = CheckToolLevels & ","
				CheckToolLevels = CheckToolLevels & CStr(intArNum(intB)) & arToolLevels(intB)
			End If
			intB = intB + 1
		Loop While intB <= 20
		Exit Function
' Falls through to ErrorFound with the duplicate reason; intB still indexes the offending entry.
ErrorDuplicate:
		strLatest = rpLang("CblvCmpSpecFuns", 30, 1, 1, False, "", False)
ErrorFound:
		mobjError.ClassName = "CblvCmpSpecFuns"
		mobjError.Description = rpLang("CblvCmpSpecFuns", 30, 2, 1, False, "", False) & strDocName _
		 & rpLang("CblvCmpSpecFuns", 30, 2, 2, False, "", False) & strArValue(intB) _
		 & rpLang("CblvCmpSpecFuns", 30, 2, 3, False, "", False) & strLatest
		mobjError.Number = 160
		mobjError.ProcedureName = "CheckToolLevels"
	End Function

End Class
