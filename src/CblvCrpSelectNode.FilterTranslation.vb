' Translates a tilde-delimited filter expression into a SQL-style condition string, reading one
' coded token at a time and appending each token's SQL text to an accumulating result. Simple
' expressions are passed whole to InsertVarNd, and the rest are split on "~" and dispatched on
' each token's first letter. References to other documents are collected and resolved to data
' paths through GetDadPathFor, ConvertRefsToDP, CheckKeyRef and ParseItem. Bracketed groups
' recurse into this method, and function groups go to TranslateFunctnToWhere. Option Compare Text
' makes the token tests below case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Data.Odbc
Imports excel = Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic


Imports sellaVan.CReplicUIutilities
Imports sellaVan.CReplicXdsUtilities
Imports sellaVan.CReplicUtilities


'*************************************************************************************
'ReplicXDS.vb contains class definitions supporting Replicator  relating to XML Data Sets.
'*************************************************************************************

Partial Class CblvCrpSelectNode

	''' <summary>
	''' Returns the condition text, or "" when a reference cannot be resolved. blnSingleForeignRef
	''' is an output: it is set True on entry and cleared by any operator, value, bracket, function,
	''' delimiter or local-reference token.
	''' </summary>
	Private Function TranslateFilterToWhere(ByRef strRcgExpress As String, ByRef blnOwnAsForeign As Boolean, _
												  ByRef blnByCompare As Boolean, _
												  ByRef strIntfDocNm As String, _
												  Optional ByRef blnSingleForeignRef As Boolean = False) As String

		Dim intItems() As String
		Dim strItem As String
		Dim strFieldNm As String
		Dim strPrevItm As String
		Dim intBrcount As Short
		Dim intBrStart As Short

		Dim strWfr As String
		Dim strForeignRefs As String
		Dim strValue As String

		Dim strCurrentSel As String
		Dim strDPath As String
		Dim strRelDPath As String
		Dim strJoin As String
		Dim strCondDbCol As String
		Dim strOpType As String
		Dim strNextItem As String
		Dim strLookAhead As String
		Dim intTildePos As Short
		Dim intItmNbr As Short
		Dim intUB As Short
		Dim strBwOpType As String
		Dim blnIsEvalExps As Boolean
		Dim blnForJoinEval As Boolean

		strWfr = ""
		strForeignRefs = ""
		strCurrentSel = ""
		strDPath = ""
		strRelDPath = ""
		strCondDbCol = ""
		strJoin = ""

		TranslateFilterToWhere = ""

		' A lone value token such as "~vn5" has no further tilde, so it is treated as an
		' evaluation expression and never takes the whole-expression shortcut below.
		If InStr(2, strRcgExpress, "~", CompareMethod.Text) = 0 And VB.Left(strRcgExpress, 2) = "~v" Then '2023-07-09 HACK--NEED A WAY TO IDENTIFY EXPRESS EVAL
			blnIsEvalExps = True
		End If

		blnSingleForeignRef = True

		' And binds tighter than Or, so "~a" only counts when blnOwnAsForeign is also set. Without
		' any of these markers, the whole expression becomes a single InsertVarNd call.
		If Not blnIsEvalExps And Not (InStr(1, strRcgExpress, "~fnsourceDKey~", CompareMethod.Text) > 0 Or InStr(1, strRcgExpress, "~fnCurrentUser~", CompareMethod.Text) > 0 _
									  Or InStr(1, strRcgExpress, "~fnmaxSourceDKey~", CompareMethod.Text) > 0 _
									  Or InStr(1, strRcgExpress, "~in", CompareMethod.Text) > 0 _
									  Or InStr(1, strRcgExpress, "~a", CompareMethod.Text) > 0 And blnOwnAsForeign _
									  Or InStr(1, strRcgExpress, "~xl", CompareMethod.Text) > 0 _
									  Or InStr(1, strRcgExpress, "~jd", CompareMethod.Text) > 0) Then     '2021-07-07
			'single function filter

			TranslateFilterToWhere = InsertVarNd(strRcgExpress, blnByCompare, "", "", "")
			Exit Function
		End If


		' The expression starts with "~", so element 0 is empty and the loop starts at 1.
		intItems = Split(strRcgExpress, "~", , CompareMethod.Text)
		strPrevItm = ""
		intUB = UBound(intItems)
		For intItmNbr = 1 To intUB
			' The look-ahead token lets "ce" and "cf" choose IS / IS NOT before a null value. For
			' example, "~ce~vl" gives " IS NULL" instead of " = NULL".
			If intItmNbr < UBound(intItems) Then
				strLookAhead = intItems(intItmNbr + 1)
			Else
				strLookAhead = ""
			End If
			strItem = intItems(intItmNbr)

			'=========================
			Select Case VB.Left(strItem, 1)
				Case "c"
					Select Case Mid(strItem, 2, 1)
						Case "a"
							strCurrentSel = strCurrentSel & " > "
						Case "b"
							strCurrentSel = strCurrentSel & " < "
						Case "c"
							strCurrentSel = strCurrentSel & " >= "
						Case "d"
							strCurrentSel = strCurrentSel & " <= "
						Case "e"
							strCurrentSel = strCurrentSel & IIf(strLookAhead = "ve" Or strLookAhead = "vl", " IS ", " = ")
						Case "f"
							strCurrentSel = strCurrentSel & IIf(strLookAhead = "ve" Or strLookAhead = "vl", " IS NOT ", " <> ")
						Case "g"
							strCurrentSel = strCurrentSel & " LIKE "

						Case "i"    ' IS
							strCurrentSel = strCurrentSel & " IS "

						Case "n"
							strCurrentSel = strCurrentSel & " IS NOT "

						Case "s"
							strCurrentSel = strCurrentSel & " IN "
					End Select
					blnSingleForeignRef = False

				Case "m"
					Select Case Mid(strItem, 2, 1)
						Case "p"
							strCurrentSel = strCurrentSel & " + "
						Case "m"
							strCurrentSel = strCurrentSel & " - "
						Case "c"
							strCurrentSel = strCurrentSel & " * "
						Case "d"
							strCurrentSel = strCurrentSel & " / "
					End Select
					blnSingleForeignRef = False

				Case "l"
					Select Case Mid(strItem, 2, 1)
						Case "a"
							strCurrentSel = strCurrentSel & " AND "
						Case "o"
							strCurrentSel = strCurrentSel & " OR "
					End Select
					blnSingleForeignRef = False

				Case "$"
					' Wraps the name in ## markers, so "~$abc" appends " ##abc##".
					strCurrentSel = strCurrentSel & " ##" & Mid(strItem, 2) & "##"
					blnSingleForeignRef = False

				Case "a", "r"   'ref or attrib
					Dim objFromNd As MSXML2.IXMLDOMElement

					' Splits a trailing "/@field" off the reference. A reference with no "/@"
					' keeps its full text, and strFieldNm stays empty.
					strFieldNm = rpU.SubstrAfterLast(strItem, "/@")
					strNextItem = rpU.GetArrItemText(intItems, intItmNbr + 1)
					If strFieldNm <> "" Then
						strItem = rpU.SubstrBeforeLast(strItem, "/@")
					End If
					' Takes the foreign-reference path after an "in" token or an exists group
					' ("xr"), when the owner counts as foreign, while references are being
					' gathered, or just before a join token. Otherwise the reference is local and
					' goes to InsertVarNd below.
					If VB.Left(strPrevItm, 2) = "in" Or blnOwnAsForeign Or strForeignRefs <> "" Or strPrevItm = "xr" Or strNextItem = "jd" Then
						If strIntfDocNm <> "" Then
							' With an interface document, the path is resolved through that
							' interface's take-from-way text. Exit Function returns "" because the
							' result was set to "" at the start.
							strDPath = GetDadPathFor(rpU.GetChildAttrText(mobjSrcDocDefElm, "interfaces/interface[@name='" & mstrSrcIntfName & _
								  "']" & rXdU.ConvertReferenceToXDSPath(Mid(strItem, 3), False, False), "take-from-way"), strFieldNm, Nothing)
							If strDPath = "" Then
								Exit Function
							End If
							strDPath = ParseItem("/dp" & strDPath, False, "", "", "", False)
						Else

							If strPrevItm = "xr" Then
								If strNextItem = "jd" Then
									' Gathers the reference with its join token and skips the "jd"
									' item, so the next reference completes the chain.
									strForeignRefs = strForeignRefs & "~" & strItem & "~jd"
									intItmNbr = intItmNbr + 1
									blnForJoinEval = True
								Else 'check whether current expr precedes a jd (join)

									' strWfr holds the exists group, beginning "~x". The op type
									' is the text from its fourth character up to its second
									' tilde, so "~xabc~r..." gives "bc".
									intTildePos = InStr(2, strWfr, "~")
									strOpType = Mid(strWfr, 4, intTildePos - 4)
									strDPath = ConvertRefsToDP(Mid(strWfr, intTildePos), strJoin, True, strOpType, "")
									' Builds "{join:existsPath}" followed by this reference's
									' path, and ParseItem turns it into subquery SQL.
									strDPath = "{" & strJoin & ":" & strDPath & "}" & ConvertRefsToDP("~" & strItem, strJoin, IIf(strFieldNm = "", False, True), strOpType, "")
									strDPath = ParseItem(strDPath, False, "", "", "", False)   'get SQL for subquery

								End If
							Else  'if not part of xr set
								If (blnOwnAsForeign Or VB.Left(strPrevItm, 2) = "in") And strForeignRefs = "" Then

									If strNextItem = "jd" Then
										strForeignRefs = strForeignRefs & "~" & strItem & "~jd"
										intItmNbr = intItmNbr + 1
										blnForJoinEval = True

									ElseIf strPrevItm = "in[bound]" Then
										' The source node is looked up only while objFromNd is
										' still unset. If it cannot be found, the method returns
										' "".
										If objFromNd Is Nothing Then
											objFromNd = mobjSelNdElm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & rpU.GetWordValue(rpU.GetChildNdText(mobjOwnerDocDefElm, "pseudo"), "of", False) & "']")
											If objFromNd Is Nothing Then Exit Function
										End If

										strDPath = GetDadPathFor(Mid(strItem, 3), strFieldNm, objFromNd)
										If strDPath = "" Then
											Exit Function
										End If
										' The final True asks ParseItem for the joined-row form.
										' The other branches pass False.
										strDPath = ParseItem("/dp" & strDPath, False, "", "", "", True)   'joined row

									Else    'get src dp
										strDPath = GetDadPathFor(Mid(strItem, 3), strFieldNm, Nothing)
										If strDPath = "" Then
											Exit Function
										End If
										strDPath = ParseItem("/dp" & strDPath, False, "", "", "", False)
									End If
								Else

									If strNextItem = "jd" Then
										strForeignRefs = strForeignRefs & "~" & strItem & "~jd"
										intItmNbr = intItmNbr + 1
										blnForJoinEval = False
									Else
										' Reaching here without gathered references and without a
										' following "jd" leaves strDPath empty, so nothing is
										' appended.
										If strForeignRefs <> "" Then
											strForeignRefs = strForeignRefs & "~" & strItem

											If strWfr <> "" Then

												intTildePos = InStr(2, strWfr, "~")
												strOpType = Mid(strWfr, 4, intTildePos - 4)


												strDPath = ConvertRefsToDP(Mid(strWfr, intTildePos), strJoin,
																		   True,
																		   strOpType, "")
												If strDPath = "" Then
													TranslateFilterToWhere = ""
													Exit Function
												End If
												' The gathered reference chain becomes the relative
												' path that is appended after the braced exists
												' path.
												strRelDPath = ConvertRefsToDP(strForeignRefs,
																		   strJoin, IIf(strFieldNm = "", False, True),
																		   strOpType, "")
												If strRelDPath = "" Then
													TranslateFilterToWhere = ""
													Exit Function
												End If
												strDPath = "{" & strJoin & ":" & strDPath & "}" & strRelDPath

											Else
												strDPath = ConvertRefsToDP(strForeignRefs, strJoin,
																		   IIf(strFieldNm = "", False, True),
																		   IIf(blnForJoinEval, "", rXdU.GetOwnerDefName(mobjSelNdElm, "")), "")   'rel dp
												If strDPath = "" Then
													TranslateFilterToWhere = ""
													Exit Function
												End If

												If Not blnForJoinEval And Not blnOwnAsForeign Then
													' strForeignRefs begins with "~", so searching from
													' position 3 finds the end of the first "~item"
													' segment. That first reference supplies the column
													' used in the condition test.
													intTildePos = InStr(3, strForeignRefs, "~")
													strCondDbCol = InsertVarNd(VB.Left(strForeignRefs, intTildePos - 1), True, "nkey", "fdk", "") 'need col for condition test
												End If
											End If

											strDPath = ParseItem(CheckKeyRef(strDPath, strFieldNm, Nothing), False, "", "", strCondDbCol, False)
											strCondDbCol = ""
											' Clears the gathered chain and the condition column
											' so the next foreign reference starts fresh.
											strForeignRefs = ""
										End If
									End If
								End If
							End If

						End If

						strCurrentSel = strCurrentSel & strDPath
						' Cleared so a later reference token cannot append this path a second
						' time.
						strDPath = ""

					Else

						strNextItem = ""
						If intItmNbr < UBound(intItems) Then strNextItem = intItems(intItmNbr + 1)

						' A local reference next to a comparison operator is inserted in compare
						' form (True). Otherwise the non-compare form is used.
						If VB.Left(strPrevItm, 1) = "c" Or VB.Left(strNextItem, 1) = "c" Then
							strCurrentSel = strCurrentSel & InsertVarNd("~" & strItem & rpU.GetInDocKeyAttribName(strFieldNm, "/@"), True, "", "", "")
						Else
							strCurrentSel = strCurrentSel & InsertVarNd("~" & strItem & rpU.GetInDocKeyAttribName(strFieldNm, "/@"), False, "", "", "")
						End If
						blnSingleForeignRef = False
					End If


				Case "v"    'value
					'can be more complex e.g > VO ~cb or VL ~cc. Most common is VS or VL
					strValue = Mid(strItem, 3)
					Select Case Mid(strItem, 2, 1)
						Case "s"
							' Doubles embedded apostrophes, so "~vsit's" yields 'it''s'.
							strCurrentSel = strCurrentSel & "'" & Replace(strValue, "'", "''") & "'"
						Case "n"
							strCurrentSel = strCurrentSel & strValue
						Case "t"
							' Boolean values become 1 and 0.
							strCurrentSel = strCurrentSel & "1"
						Case "f"
							strCurrentSel = strCurrentSel & "0"
						Case "l", "e"
							strCurrentSel = strCurrentSel & "NULL"
					End Select
					blnSingleForeignRef = False


				Case "b"
					intBrcount = 1
					intBrStart = 0
					blnSingleForeignRef = False
					strBwOpType = ""
					' Counts nesting: any "b" token other than "br" opens a level, and "br" closes
					' one. The collected text ends with the matching "~br".
					Do While intBrcount > 0
						intItmNbr = intItmNbr + 1
						strItem = intItems(intItmNbr)
						strBwOpType = strBwOpType & "~" & strItem

						Select Case VB.Left(strItem, 1)
							Case "b"
								If VB.Left(strItem, 2) = "br" Then
									intBrcount = intBrcount - 1
									If intBrcount = intBrStart Then
										intBrStart = 0
									End If
								Else
									intBrcount = intBrcount + 1
								End If

							Case "f"
								If intBrStart = 0 Then
									' intBrStart records the depth at which a function group
									' starts. It is reset when the count drops back to that depth,
									' and it does not affect when the loop ends.
									intBrStart = intBrcount + 1
								End If

						End Select
					Loop
					' Drops the closing "~br", so "~bl~ra~ce~vn5~br" recurses on "~ra~ce~vn5" and
					' is wrapped in parentheses. The recursive call passes False for blnByCompare.
					strBwOpType = VB.Left(strBwOpType, Len(strBwOpType) - 3)
					strCurrentSel = strCurrentSel & "(" & TranslateFilterToWhere(strBwOpType, blnOwnAsForeign, False, strIntfDocNm, False) & ")"


				Case "x"    'exists
					' Collects the exists group up to, but not including, the next token starting
					' with "xr". The index is left on that token, so strPrevItm becomes it and the
					' following reference sees the exists context.
					strWfr = "~" & strItem
					intItmNbr = intItmNbr + 1
					Do While VB.Left(intItems(intItmNbr), 2) <> "xr"
						strItem = intItems(intItmNbr)
						strWfr = strWfr & "~" & strItem
						intItmNbr = intItmNbr + 1
					Loop
				Case "s"
					Select Case Mid(strItem, 2, 1)
						Case "l"
							strCurrentSel = strCurrentSel & "["
						Case "r"
							strCurrentSel = strCurrentSel & "]"
					End Select
					blnSingleForeignRef = False
				Case "j" 'join
					strCurrentSel = strCurrentSel & " & "

				Case "f" ' translate a function
					intBrcount = 1
					intBrStart = 1
					strBwOpType = "~" & strItem & "~bl"
					' Skips the two tokens after the function code and replaces them with "~bl",
					' so the collected text holds one opening bracket before the arguments.
					intItmNbr = intItmNbr + 2   'skip past expression code (e.g. ~nl~bl) from parsItm
					Do While intBrcount > 0
						strItem = intItems(intItmNbr)
						strBwOpType = strBwOpType & "~" & strItem

						If VB.Left(strItem, 2) = "br" Then
							intBrcount = intBrcount - 1
						ElseIf VB.Left(strItem, 2) = "bl" Then
							intBrcount = intBrcount + 1
						End If


						intItmNbr = intItmNbr + 1
					Loop
					strCurrentSel = strCurrentSel & TranslateFunctnToWhere(strBwOpType, blnOwnAsForeign, strIntfDocNm)
					' The loop ends one past the closing "br". Stepping back lets Next resume
					' right after it and makes strPrevItm that closing token.
					intItmNbr = intItmNbr - 1
					blnSingleForeignRef = False

				Case "d"    'delimiter  (becomes ',')
					strCurrentSel = strCurrentSel & ", "
					blnSingleForeignRef = False

				' Emits nothing, but the token still becomes strPrevItm, which is how "in" and
				' "in[bound]" steer the next reference.
				Case "i"    'internally inserted code
					' nothing

			End Select

			' Read after any skipping above, so it is the last token this item consumed.
			strPrevItm = intItems(intItmNbr)
		Next intItmNbr

		' Early exits return "" instead of a partial result.
		Return strCurrentSel

	End Function
End Class
