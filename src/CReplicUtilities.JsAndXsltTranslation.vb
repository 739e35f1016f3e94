' Converts a tilde-separated token string into either a JavaScript expression or an XPath
' expression for XSLT, where each token's first character picks a category and its second picks a
' subtype. Both functions split on "~", skip element zero, and append text token by token to one
' growing string. Boolean flags remember what the previous tokens opened. The JavaScript output
' calls this.getValue and actFuns members, while the XSLT output builds paths, predicates and
' XPath functions. Option Compare Text makes the Select Case and = string tests here
' case-insensitive, so "Ce" matches "ce".
Option Compare Text

Partial Friend Class CReplicUtilities

	''' <summary>
	''' Builds JavaScript from the token string, where strContext ("filter", "call", "instr",
	''' "check", "segment") decides how references are read and which implicit arguments a function
	''' call receives. bWasFunction and bOpenParentFound carry state only from one token to the
	''' next, because each token resets them unless it sets them.
	''' </summary>
	Function TranslateExprToJS(ByRef strExpress As String, ByRef strContext As String, Optional ByRef strWantedFilterDTypeCh As String = "") As String
		Dim i As Short
		Dim arrExpressParts() As String
		Dim strJSTranslExpress As String = ""
		Dim bWasFunction As Boolean
		Dim strPart As String
		Dim strTemp As String
		Dim bOpenParentFound As Boolean

		If IsNothing(strContext) Then
			strContext = ""
		End If

		' Element 0, the text before the first "~", is never read, so a usable input starts with
		' "~".
		arrExpressParts = Split(strExpress, "~")
		For i = 1 To UBound(arrExpressParts)
			strPart = arrExpressParts(i)
			Select Case Left(strPart, 1)
				Case "c"
					Select Case Mid(strPart, 2, 1)
						Case "a"
							strJSTranslExpress = strJSTranslExpress & " > "
						Case "b"
							strJSTranslExpress = strJSTranslExpress & " < "
						Case "c"
							strJSTranslExpress = strJSTranslExpress & " >= "
						Case "d"
							strJSTranslExpress = strJSTranslExpress & " <= "
						Case "e"
							strJSTranslExpress = strJSTranslExpress & " == "
						Case "f"
							strJSTranslExpress = strJSTranslExpress & " != "
						Case "g"
							strJSTranslExpress = strJSTranslExpress & " LIKE "
						Case "i"
							strJSTranslExpress = strJSTranslExpress & " IS "
						Case "n"
							strJSTranslExpress = strJSTranslExpress & " IS NOT "
					End Select

					bWasFunction = False
					bOpenParentFound = False

				Case "m"
					Select Case Mid(strPart, 2, 1)
						Case "p"
							strJSTranslExpress = strJSTranslExpress & " + "
						Case "m"
							strJSTranslExpress = strJSTranslExpress & " - "
						Case "c"
							strJSTranslExpress = strJSTranslExpress & " * "
						Case "d"
							strJSTranslExpress = strJSTranslExpress & " / "
					End Select

					bWasFunction = False
					bOpenParentFound = False

				Case "l"
					Select Case Mid(strPart, 2, 1)
						Case "a"
							strJSTranslExpress = strJSTranslExpress & " && "
						Case "o"
							strJSTranslExpress = strJSTranslExpress & " || "
					End Select

					bWasFunction = False
					bOpenParentFound = False

				Case "a", "r", "$"

					If Mid(strPart, 2, 1) = "l" Then
						strJSTranslExpress = strJSTranslExpress & "'" & Mid(strPart, 3) & "'"
					Else

						Select Case strContext

							Case "filter", "call"

								' The second getValue argument is true whenever the expression has
								' more than one token. For example, "~aex" gives false, but
								' "~aex~ce~vn1" gives true.
								strJSTranslExpress = strJSTranslExpress & "this.getValue('" & strPart & "' ," & IIf(UBound(arrExpressParts) > 1, "true", "false") & ", 'SQL')"

							' There is a very awkward case where the function is called for a leveled attribute where all but the last level
							' are solved with only 1 element in them blessed. The fix is to test if the next element which indicates the
							' next sibling on the leveled attribute gives empty, if it does, call the gs function and bless them
							Case "instr", "check", "segment"
								' The bound check keeps i+2 inside the array. When the pattern
								' matches, the reference's second character becomes "s", so
								' "~abx~ce~ve" reads "asx" instead of "abx".
								If UBound(arrExpressParts) >= (i + 2) Then
									If arrExpressParts(i + 2) = "ve" And (arrExpressParts(i + 1) = "ce" Or arrExpressParts(i + 1) = "cf") Then
										strPart = Left(strPart, 1) & "s" & Mid(strPart, 3)
									End If
								End If
								strJSTranslExpress = strJSTranslExpress & "this.getValue('" & strPart & "' , true, '')"
						End Select
					End If

					bWasFunction = False
					bOpenParentFound = False

				Case "v"
					strTemp = Mid(strPart, 3)
					Select Case Mid(strPart, 2, 1)
						Case "s"
							strJSTranslExpress = strJSTranslExpress & "'" & strTemp & "'"
						Case "n"
							strJSTranslExpress = strJSTranslExpress & strTemp
						Case "t"
							' In filter context, booleans become 1 and 0 rather than true and
							' false.
							If strContext = "filter" Then
								strJSTranslExpress = strJSTranslExpress & "1"
							Else
								strJSTranslExpress = strJSTranslExpress & "true"
							End If
						Case "f"
							If strContext = "filter" Then
								strJSTranslExpress = strJSTranslExpress & "0"
							Else
								strJSTranslExpress = strJSTranslExpress & "false"
							End If
						Case "e"
							strJSTranslExpress = strJSTranslExpress & "''"
						Case "l"
							strJSTranslExpress = strJSTranslExpress & "NULL"
					End Select

					bWasFunction = False
					bOpenParentFound = False

				Case "b"
					Select Case Mid(strPart, 2, 1)
						Case "l"
							strJSTranslExpress = strJSTranslExpress & "("

							' Only an opening bracket directly after an "f" token gets implicit
							' leading arguments, and the pair depends on the context.
							If bWasFunction Then
								Select Case strContext

									Case "segment", "filter"
										strJSTranslExpress = strJSTranslExpress & "this.source,this.docNode,"
									Case "call", "instr", "check"
										strJSTranslExpress = strJSTranslExpress & "this.context,this.docNode,"
										bOpenParentFound = True

								End Select
								' This overrides the True set above. The flag is true exactly when
								' one of the listed contexts matched and left a trailing comma.
								bOpenParentFound = (Right(strJSTranslExpress, 1) = ",")
							End If

						Case "r"
							' The flag survives only when ")" comes straight after an injected
							' "(", so the dangling comma is trimmed. With context "call",
							' "~fnnow~bl~br" yields "actFuns.now(this.context,this.docNode)".
							If bOpenParentFound Then
								strJSTranslExpress = Left(strJSTranslExpress, Len(strJSTranslExpress) - 1)
							End If

							' A trailing ", " left by a separator means the last argument was
							' empty, so "null" fills it before the ")".
							strJSTranslExpress = strJSTranslExpress & IIf(Right(strJSTranslExpress, 2) = ", ", "null", "") & ")"
							bOpenParentFound = False

					End Select

					bWasFunction = False

				Case "s"
					Select Case Mid(strPart, 2, 1)
						Case "l"
							strJSTranslExpress = strJSTranslExpress & "["
						Case "r"
							strJSTranslExpress = strJSTranslExpress & "]"
					End Select

					bWasFunction = False
					bOpenParentFound = False

				Case "j"
					strJSTranslExpress = strJSTranslExpress & " + "

					bWasFunction = False
					bOpenParentFound = False


				Case "f"
					' The first two characters are dropped, so "fnnow" becomes "actFuns.now".
					strJSTranslExpress = strJSTranslExpress & "actFuns." & Mid(strPart, 3, Len(strPart))

					bWasFunction = True
					bOpenParentFound = False

				Case "d"
					' This follows the same empty-argument rule as ")", so two separators in a row
					' give "a, null, " rather than "a, , ".
					strJSTranslExpress = strJSTranslExpress & IIf(Right(strJSTranslExpress, 2) = ", ", "null", "") & ", "

					bWasFunction = False
					bOpenParentFound = False

			End Select
		Next i

		TranslateExprToJS = strJSTranslExpress

	End Function


	''' <summary>
	''' Builds an XPath expression from the same token format. Relative references get
	''' strRelNamePrefix and absolute ones get strTempArrRef, which is computed first. A "p" token
	''' followed by "(" opens predicate mode, tracked as a bracket depth in iBoolFuncFound, while
	''' bFuncHasArgs and bExistFuncFound track the argument list of sum, count or existNode.
	''' </summary>
	Function TranslateExpressForXSLT(ByRef strExpress As String, Optional ByRef strOwnerDocName As String = "", Optional ByRef strRelNamePrefix As String = "", Optional ByRef strAbsRefPrefix As String = "", Optional ByRef strAbsRefToRelInContext As String = "", Optional ByRef strContextToConvertAbsRefs As String = "") As String
		Dim sNodeCond As String = ""
		Dim bFuncHasArgs As Boolean = False
		Dim bExistFuncFound As Boolean = False
		Dim iBoolFuncFound As Short
		Dim strSegmentCode() As String
		Dim strTempArrRef As String = ""
		Dim bNodeWrapped As Boolean
		Dim strTemp As String
		Dim strPart As String
		Dim strXsltTranslExpress As String = ""
		Dim i As Short
		Dim iStart As Short

		' A context path such as "/a/b" splits into "", "a" and "b", so UBound 2 gives "../.." and
		' absolute references climb back out of that context.
		If strAbsRefToRelInContext <> "" And Left(strAbsRefToRelInContext, 1) = "/" Then
			strSegmentCode = Split(strAbsRefToRelInContext, "/")
			For iStart = 1 To UBound(strSegmentCode)
				strTempArrRef = strTempArrRef & IIf(strTempArrRef = "", "", "/") & ".."
			Next iStart
		Else
			strTempArrRef = strAbsRefPrefix
			If strTempArrRef = "" Then
				' The default absolute prefix selects the owner document under /document-set by
				' the $dkey variable.
				strTempArrRef = "/document-set/" & strOwnerDocName & "[@dkey=$dkey]"
			End If
		End If

		strSegmentCode = Split(strExpress, "~")

		For i = 1 To UBound(strSegmentCode)
			strPart = strSegmentCode(i)

			Select Case Left(strPart, 1)

				Case "c"
					' The first operator inside a predicate opens "[." so the collected path is
					' filtered on its own value, and a preceding boolean reference is tested as
					' "(. = 'true')" instead. With empty prefixes, "~rsa/b~pn~bl~ce~vs1~br" gives
					' "a/b[. = '1']".
					If iBoolFuncFound > 0 And (Not bNodeWrapped) Then
						bNodeWrapped = True
						If Left(strSegmentCode(i - 1), 2) = "ab" Or Left(strSegmentCode(i - 1), 2) = "rb" Then
							strXsltTranslExpress = strXsltTranslExpress & "[(. = 'true')"
						Else
							strXsltTranslExpress = strXsltTranslExpress & "[."
						End If
					End If

					Select Case Left(strPart, 2)
						Case "ca"
							strXsltTranslExpress = strXsltTranslExpress & " > "
						Case "cb"
							strXsltTranslExpress = strXsltTranslExpress & " < "
						Case "cc"
							strXsltTranslExpress = strXsltTranslExpress & " >= "
						Case "cd"
							strXsltTranslExpress = strXsltTranslExpress & " <= "
						Case "ce"
							strXsltTranslExpress = strXsltTranslExpress & " = "
						Case "cf"
							strXsltTranslExpress = strXsltTranslExpress & " != "
					End Select

				Case "l"
					If iBoolFuncFound > 0 And (Not bNodeWrapped) Then
						bNodeWrapped = True
						strXsltTranslExpress = strXsltTranslExpress & "[."
					End If

					Select Case Left(strPart, 2)
						Case "la"
							strXsltTranslExpress = strXsltTranslExpress & " and "
						Case "lo"
							strXsltTranslExpress = strXsltTranslExpress & " or "
					End Select

				Case "m"
					If iBoolFuncFound > 0 And (Not bNodeWrapped) Then
						bNodeWrapped = True
						strXsltTranslExpress = strXsltTranslExpress & "[."
					End If
					Select Case Mid(strPart, 2, 1)
						Case "p"
							strXsltTranslExpress = strXsltTranslExpress & " + "
						Case "m"
							strXsltTranslExpress = strXsltTranslExpress & " - "
						Case "c"
							strXsltTranslExpress = strXsltTranslExpress & " * "
						Case "d"
							strXsltTranslExpress = strXsltTranslExpress & " div "
					End Select

				Case "r"
					strTemp = Mid(strPart, 3, Len(strPart) - 2)
					' Under a non-empty prefix, a "../" path loses its first character and becomes
					' "./". Otherwise the prefix is prepended.
					If Left(strTemp, 3) = "../" And strRelNamePrefix <> "" Then
						strTemp = Mid(strTemp, 2)
					Else
						strTemp = strRelNamePrefix & strTemp
					End If
					' The attribute @fdkey is written as @fdk in the output path.
					If InStr(strTemp, "@fdkey", CompareMethod.Text) > 0 Then
						strTemp = Replace(strTemp, "@fdkey", "@fdk")
					End If

					' Boolean references outside predicates and function arguments are passed to
					' SolveBooleanEmpty along with the token array and position.
					If Left(strPart, 2) = "rb" And iBoolFuncFound = 0 And Not bFuncHasArgs Then
						strXsltTranslExpress = strXsltTranslExpress & SolveBooleanEmpty(i, strSegmentCode, strTemp)
					Else
						strXsltTranslExpress = strXsltTranslExpress & strTemp
					End If

				Case "a"
					strTemp = Mid(strPart, 3, Len(strPart) - 2)
					If InStr(strTemp, "@fdkey", CompareMethod.Text) > 0 Then
						strTemp = Replace(strTemp, "@fdkey", "@fdk")
					End If

					' When converting absolute references, the token is rewritten in place as an
					' "r" token holding the relative path. Then i is stepped back so the next pass
					' handles it through the "r" branch.
					If StartsWith(strContextToConvertAbsRefs, "/") Then
						strSegmentCode(i) = "r" & Mid(strPart, 2, 1) & GetRelRefBetweenGnrl(strContextToConvertAbsRefs, strTemp)
						i = i - 1
					ElseIf Left(strPart, 2) = "ab" And iBoolFuncFound = 0 And Not bFuncHasArgs Then
						strXsltTranslExpress = strXsltTranslExpress & SolveBooleanEmpty(i, strSegmentCode, strTempArrRef & strTemp)
					Else
						strXsltTranslExpress = strXsltTranslExpress & strTempArrRef & strTemp
					End If

				Case "v"
					Select Case Left(strPart, 2)
						Case "vs"
							' Inside sum, count or existNode arguments, a string value becomes a
							' predicate on the preceding path with double quotes turned into
							' single quotes. An empty "vs" adds nothing.
							If bFuncHasArgs Then
								If Len(strPart) > 2 Then
									strXsltTranslExpress = strXsltTranslExpress & "[" & Replace(Mid(strPart, 3, Len(strPart) - 2), ControlChars.Quote, "'") & "]"
								End If
							Else
								strXsltTranslExpress = strXsltTranslExpress & "'" & Mid(strPart, 3, Len(strPart) - 2) & "'"
							End If
						Case "vn"
							strXsltTranslExpress = strXsltTranslExpress & Mid(strPart, 3, Len(strPart) - 2)
						Case "vt"
							strXsltTranslExpress = strXsltTranslExpress & "true()"
						Case "vf"
							strXsltTranslExpress = strXsltTranslExpress & "false()"
						Case "ve"
							strXsltTranslExpress = strXsltTranslExpress & "''"
					End Select

				Case "$"
					strXsltTranslExpress = strXsltTranslExpress & strPart
				Case "@"
					Select Case strPart
						Case "@fdkey" _
							, "@fskey"
							' Left 4 shortens @fdkey and @fskey to @fdk and @fsk.
							strXsltTranslExpress = strXsltTranslExpress & Left(strPart, 4)
						Case Else
							strXsltTranslExpress = strXsltTranslExpress & strPart
					End Select

				Case "b"
					Select Case Left(strPart, 2)
						Case "bl"
							' A "(" right after a "p" token starts predicate mode at depth 1 and
							' writes no bracket. Nested brackets raise the depth, so only the
							' matching ")" ends it.
							If Left(strSegmentCode(i - 1), 1) = "p" Then
								iBoolFuncFound = 1
							Else
								strXsltTranslExpress = strXsltTranslExpress & "("
								If iBoolFuncFound > 0 Then
									iBoolFuncFound = iBoolFuncFound + 1
								End If
							End If
						Case "br"
							' Closing the predicate appends "]" if an operator opened one, and
							' then the "py" condition "[.='']" if it is set.
							If iBoolFuncFound = 1 Then
								iBoolFuncFound = 0
								If bNodeWrapped Then
									strXsltTranslExpress = strXsltTranslExpress & "]"
									bNodeWrapped = False
								End If
								If sNodeCond <> "" Then
									strXsltTranslExpress = strXsltTranslExpress & sNodeCond
								End If
							Else
								If bFuncHasArgs Then
									' existNode writes no call, so its path stands alone and needs
									' no ")".
									If Not bExistFuncFound Then
										strXsltTranslExpress = strXsltTranslExpress & ")"
									End If
									bFuncHasArgs = False
									bExistFuncFound = False
								Else
									strXsltTranslExpress = strXsltTranslExpress & ")"
									If iBoolFuncFound > 0 Then
										iBoolFuncFound = iBoolFuncFound - 1
									End If
								End If
							End If
					End Select

				Case "p"
					' Resets the predicate depth. A "py" token arranges an empty-value test after
					' the predicate, while other "p" tokens clear it.
					iBoolFuncFound = 0
					If Left(strPart, 2) = "py" Then
						sNodeCond = "[.='']"
					Else
						sNodeCond = ""
					End If

				Case "i" ' jump one

				Case "f"
					Select Case strPart
						' Built-in values map to XSLT variables and skip the next two tokens.
						Case "fnuserId"
							strXsltTranslExpress = strXsltTranslExpress & "$userId"
							i = i + 2
						Case "fnroleId"
							strXsltTranslExpress = strXsltTranslExpress & "$roleId"
							i = i + 2
						Case "fndKey"
							strXsltTranslExpress = strXsltTranslExpress & "$dKeyNo"
							i = i + 2
						Case "fnexistNode"
							bFuncHasArgs = True
							bExistFuncFound = True
							i = i + 1
						' These skip the following token so their "(" is not written twice. With
						' empty prefixes, "~fnsum~bl~rsitems~dc~vs@a=\"1\"~br" gives
						' "sum(items[@a='1'])".
						Case "fnsum", "fncount"
							bFuncHasArgs = True
							bExistFuncFound = False
							strXsltTranslExpress = strXsltTranslExpress & Mid(strPart, 3) & "("
							i = i + 1
						Case "fnhasFunction"
							bFuncHasArgs = False
							bExistFuncFound = False
							' bFuncHasArgs stays false, so the closing ")" comes from the plain
							' branch of "br".
							strXsltTranslExpress = strXsltTranslExpress & "contains($userFns,"
							i = i + 1
						Case Else
							' Other functions write their name without the two-character prefix,
							' and their "(" is then written by the "bl" branch.
							strXsltTranslExpress = strXsltTranslExpress & Mid(strPart, 3, Len(strPart) - 2)
					End Select

				Case Else
					Select Case Left(strPart, 2)
						Case "dc"
							' Separators are dropped inside sum, count or existNode arguments,
							' where values attach as predicates instead.
							If Not bFuncHasArgs Then
								strXsltTranslExpress = strXsltTranslExpress & ", "
							End If
						Case "kw"
							' Only "kwnone" produces output (false()), and other keywords add
							' nothing.
							If Mid(strPart, 3) = "none" Then
								strXsltTranslExpress = strXsltTranslExpress & "false()"
							End If
					End Select

			End Select
		Next i

		TranslateExpressForXSLT = strXsltTranslExpress
	End Function

End Class
