' Validates a tilde-separated expression code string and rebuilds it with explicit "~bl"/"~br"
' bracket codes that encode operator precedence, returning its result type and the rebuilt text.
' CheckExpressSyntax works in two passes: the first splits the string into parts and pushes
' operands and operators onto four parallel stacks, handing bracketed, predicate, function, brace,
' join and assignment runs to a recursive call or to CheckFuncSyntax; the second walks those
' stacks as a start/math/string/logical state machine, rejecting misplaced operators and inserting
' brackets. Errors are reported only through the shared mobjError object, so every caller,
' including the recursive calls here, must test mobjError.Number before indexing the returned
' array. Option Compare Text makes every part-code comparison below case-insensitive.
Option Compare Text
Partial Friend Class CblvCmpSpecFuns

	''' <summary>
	''' analyze syntax of express string
	''' </summary>
	Public Function CheckExpressSyntax(ByRef strExpress As String, ByRef blnInsertBrackets As Boolean, ByRef strAttribName As String, Optional ByRef blnInsBrackToSingleCompare As Boolean = False, Optional ByRef blnForeignDenied As Boolean = False, Optional ByRef blnNullOperValid As Boolean = False, Optional ByRef blnInExpress As Boolean = False, Optional ByRef blnOneEqualAssignPossible As Boolean = False, Optional ByRef blnLocalDenied As Boolean = False) As String()
		' On success the result is a two-element array: element 0 is "boolean", "number" or
		' "string" and element 1 is the rebuilt code text; on any error the empty array assigned
		' below is returned. blnHasBracket is set whenever a boolean operand, compare, logical
		' operator or boolean bracketed result is pushed, and on its own it makes the result type
		' "boolean".
		Dim blnHasBracket As Boolean
		Dim blnSkipHere As Boolean
		Dim blnInString As Boolean
		' In the first pass this is the nesting depth inside a collected run; in the second pass
		' it is reused as the count of "~bl" codes inserted and not yet closed, and any left over
		' are closed at the end.
		Dim intBracketLevel As Short
		' Bracket level recorded when a string or math term opens its own bracket, so the boolean
		' operator that ends the term can close brackets back down to it.
		Dim lngBeforeOperandStackIndex As Short
		' True while a bracket opened before a high-precedence math run is still open; the next
		' low operator or compare closes it at the preceding operand.
		Dim blnNullOperandCount As Boolean
		Dim blnJustBeforeOperator As Boolean
		' True while a bracket wrapping the math or string side of a compare is open; it is closed
		' at the next compare or by the final closing loop.
		Dim blnResultHasBoth As Boolean
		' Stack index where the current term begins, used to wrap a leading high-precedence run or
		' the whole math/string side of a term.
		Dim lngNullOperandOperatorPosition As Short
		' Index of the operand just right of the last compare operator, where the bracket around
		' the compare's right side opens.
		Dim lngCompareOperandPosition As Short
		' Index of the latest operand seen in logical state, where a high-precedence logical run
		' opens its bracket.
		Dim lngOperatorPositionBeforeJust As Short
		Dim blnOperandStart As Boolean
		Dim blnHasCompare As Boolean
		' The four stacks are parallel: one index describes one entry in each. Type is "operand"
		' or "operator"; subtype is "string", "number", "boolean", "compare" or "undefined";
		' intBracketStack holds -1, 0 or 1, where 1 marks a boolean operand standing alone next to
		' logical operators rather than joined to a compare, math, join or assign operator.
		Dim strOperandStack() As String
		Dim strOperandTypeStack() As String
		Dim strOperandSubTypeStack() As String
		Dim intBracketStack() As Short
		Dim strBeforeOperandRes() As String
		Dim strCheckExpressSyntaxRet As String
		Dim strExpressParts As String = ""
		Dim strBeforeOperandType As String = ""
		Dim strOperandString As String = ""
		Dim strFuncBeforeOper() As String
		Dim strPredicateName As String = ""
		Dim intFirstParamIndex As Short
		Dim strLastPartType As String = ""
		Dim strOperatorType As String = ""
		Dim strLogicalOperatorType As String = ""
		' Result array: element 0 receives the type and element 1 the concatenated stack text.
		Dim strBeforeOperandString(1) As String
		' Set for the two filter attributes, where each standalone boolean operand gets "~ce~vt"
		' appended in the second pass.
		Dim blnIsFilter As Boolean = False
		Dim lngStart As Short
		Dim lngCountParts As Short
		Dim strArrExp() As String
		Dim strPartTextOrig As String
		Dim strPartCode As String
		Dim strPartCodeType As String
		Dim strRepliconTag As String
		Dim strPartType As String
		Dim strPartsCombined As String

		Dim strEmptyReturnArray() As String = {}
		' Assigned first so that every jump to the error label and every early Exit Function
		' returns an empty array.
		CheckExpressSyntax = strEmptyReturnArray
		
		' Index 0 of each stack is an unused placeholder, so the UBound of a stack equals its
		' entry count and "UBound - 1" is always a valid index after a push.
		Erase strOperandStack
		Erase strOperandTypeStack
		Erase strOperandSubTypeStack
		ReDim strOperandStack(0)
		ReDim strOperandTypeStack(0)
		ReDim strOperandSubTypeStack(0)
		ReDim intBracketStack(0)
		intBracketStack(0) = 0
		' Element 0 of the split holds the text before the first tilde and is skipped. Each part
		' starts with a two-letter code: the first letter picks the handling below, the second the
		' value type. Example: "~vn5~mp~vn3" gives parts "vn5", "mp", "vn3"; for "vn5" the code is
		' "vn", the tag "v" and the type "n".
		strArrExp = Split(strExpress, "~")
		For lngCountParts = 1 To UBound(strArrExp)
			strPartTextOrig = strArrExp(lngCountParts)
			strPartCode = Mid(strPartTextOrig, 3, Len(strPartTextOrig) - 2)
			strPartCodeType = Left(strPartTextOrig, 2)
			strRepliconTag = Left(strPartCodeType, 1)
			strPartType = Right(strPartCodeType, 1)
			
			' A run has been opened and its closing part has not yet arrived; strBeforeOperandType
			' says which kind of run is being collected.
			If blnInString Then
				'inside string code
				If strBeforeOperandType = "bracket" Or strBeforeOperandType = "predicate" Then
					'look for end of part
					If intBracketLevel = 1 And strPartCodeType = "br" Then
						'end of part reached
						
						blnInString = False
						
						' The collected inner parts are checked recursively with bracket insertion
						' off, because the whole run is re-wrapped in a single "~bl"…"~br" pair
						' below. blnInExpress is passed as True for nested checks.
						strBeforeOperandRes = CheckExpressSyntax(strExpressParts, False, strAttribName, blnInsBrackToSingleCompare, blnForeignDenied, blnNullOperValid, True, blnOneEqualAssignPossible, blnLocalDenied)
						
						' The inner call has already filled mobjError, and leaving here keeps the
						' empty array as the return value.
						If mobjError.Number Then Exit Function
						' The operand text and type are pushed here for both bracket and predicate
						' runs; each branch below pushes its own subtype.
						ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
						ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
						strOperandTypeStack(UBound(strOperandTypeStack)) = "operand"
						If strBeforeOperandType = "predicate" Then
							' A predicate is rebuilt as its name followed by the bracketed inner
							' text and always counts as a boolean operand.
							strOperandStack(UBound(strOperandStack)) = strPredicateName & "~bl" & strBeforeOperandRes(1) & "~br"
							ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
							strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "boolean"
							blnHasBracket = True
							
							If strExpressParts = "" Then
								'this cannot happen
								strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 1, 1, False, "", False) & strPredicateName & rpLang("CblvCmpSpecFuns", 36, 1, 2, False, "", False)
								GoTo CheckExpressSyntaxError
							End If
							
							' strExpressParts starts with "~", so element 0 of the split is empty
							' and element 1 is the first argument part. A leading part starting
							' with "in" is stepped over, and the argument after it must then start
							' with "r" or "a".
							strFuncBeforeOper = Split(strExpressParts, "~")
							intFirstParamIndex = 1
							If Left(strFuncBeforeOper(1), 2) = "in" Then
								intFirstParamIndex = 2
							End If
							
							If Left(strFuncBeforeOper(intFirstParamIndex), 1) <> "r" And Left(strFuncBeforeOper(intFirstParamIndex), 1) <> "a" Then
								'first parameter must be replicon or attribute otherwise error
								strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 2, 1, False, "", False) & strPredicateName & rpLang("CblvCmpSpecFuns", 36, 2, 2, False, "", False)
								GoTo CheckExpressSyntaxError
								
							End If
							
							' More parts after the first argument form an expression, which must
							' evaluate to boolean and must not contain parts starting with "r" or
							' "p".
							If UBound(strFuncBeforeOper) > intFirstParamIndex Then
								'is a predicate with parameter(s)
								
								If strBeforeOperandRes(0) <> "boolean" Then
									'predicate must be a boolean expression
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 3, 1, False, "", False) & strPredicateName & rpLang("CblvCmpSpecFuns", 36, 3, 2, False, "", False)
									GoTo CheckExpressSyntaxError
									
								End If
								
								For lngStart = intFirstParamIndex + 1 To UBound(strFuncBeforeOper)
									
									If Left(strFuncBeforeOper(lngStart), 1) = "r" Then
										'replicon in expression arguments
										strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 4, 1, False, "", False) & strPredicateName & rpLang("CblvCmpSpecFuns", 36, 4, 2, False, "", False)
										
										GoTo CheckExpressSyntaxError
										
									ElseIf Left(strFuncBeforeOper(lngStart), 1) = "p" Then
										'nested predicate in expression arguments
										strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 5, 1, False, "", False) & strPredicateName & rpLang("CblvCmpSpecFuns", 36, 5, 2, False, "", False) & Left(strFuncBeforeOper(lngStart), 1) & rpLang("CblvCmpSpecFuns", 36, 5, 3, False, "", False)
										GoTo CheckExpressSyntaxError
										
									End If
									
								Next 
								
							End If
						Else
							
							' A plain bracket keeps the inner result type, so "(a + b)" stays a
							' number operand.
							strOperandStack(UBound(strOperandStack)) = "~bl" & strBeforeOperandRes(1) & "~br"
							
							ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
							strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = strBeforeOperandRes(0)
							
							If strBeforeOperandRes(0) = "boolean" Then
								blnHasBracket = True
							End If
						End If
						
						' Bracketed results are marked -1, so the filter suffix is never appended
						' to them.
						ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
						intBracketStack(UBound(intBracketStack)) = -1
						
						strExpressParts = ""
						
					Else
						
						' A predicate starts at level 0, so the opening "bl" right after its name
						' is not collected but lifts the level to 1; a plain bracket starts at
						' level 1, so every inner part is collected. The closing "br" at level 1
						' is never collected because the branch above consumes it.
						If intBracketLevel Then
							strExpressParts = strExpressParts & "~" & strPartTextOrig
						End If
						
						If strPartCodeType = "bl" Then
							intBracketLevel = intBracketLevel + 1
						ElseIf strPartCodeType = "br" Then
							intBracketLevel = intBracketLevel - 1
						End If
					End If
				ElseIf strBeforeOperandType = "function" Then
					'look for end of function code
					If intBracketLevel = 1 And strPartCodeType = "br" Then
						'end of expression reached
						
						blnInString = False
						
						' Unlike a bracket run, a function run keeps its name and opening "bl",
						' and the closing "br" is appended here so CheckFuncSyntax receives the
						' complete call text.
						strExpressParts = strExpressParts & "~br"
						' CheckFuncSyntax returns the same two-element shape as this function:
						' type in element 0, rebuilt text in element 1.
						strBeforeOperandRes = CheckFuncSyntax(strExpressParts, strAttribName, blnInsertBrackets, blnForeignDenied, blnLocalDenied)
						If mobjError.Number Then Exit Function
						
						ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
						strOperandStack(UBound(strOperandStack)) = strBeforeOperandRes(1)
						ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
						strOperandTypeStack(UBound(strOperandTypeStack)) = "operand"
						
						ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
						strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = strBeforeOperandRes(0)
						If strBeforeOperandRes(0) = "boolean" Then
							blnHasBracket = True
						End If
						
						ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
						intBracketStack(UBound(intBracketStack)) = -1
						
						strExpressParts = ""
					Else
						strExpressParts = strExpressParts & "~" & strPartTextOrig
						If strPartCodeType = "bl" Then
							intBracketLevel = intBracketLevel + 1
						ElseIf strPartCodeType = "br" Then
							intBracketLevel = intBracketLevel - 1
						End If
					End If
				ElseIf strBeforeOperandType = "brace" Then
					'look for end of brace code
					If strPartCodeType = "xr" Then
						
						' A brace run ends at its "xr" part and then continues as a join, which
						' waits for "jd" and "a"-tag parts.
						strBeforeOperandType = "join"
						strExpressParts = strExpressParts & "~xr"
					Else
						
						strExpressParts = strExpressParts & "~" & strPartTextOrig
					End If
					
				ElseIf strBeforeOperandType = "join" Then
					'look for a join number or text
					If strPartCodeType = "jd" Then
						
						strExpressParts = strExpressParts & "~jd"
					ElseIf strRepliconTag = "a" Then
						
						' The join continues while the next part starts with "jd"; the first
						' "a"-tag part not followed by "jd" closes it and the whole collected text
						' becomes one operand.
						If Left(rpU.GetArrItemText(strArrExp, lngCountParts + 1), 2) = "jd" Then
							
							strExpressParts = strExpressParts & "~" & strPartTextOrig
						Else
							
							blnInString = False
							strExpressParts = strExpressParts & "~" & strPartTextOrig
							
							ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
							strOperandStack(UBound(strOperandStack)) = strExpressParts
							ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
							strOperandTypeStack(UBound(strOperandTypeStack)) = "operand"
							ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
							ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
							intBracketStack(UBound(intBracketStack)) = 0
							' The join's subtype comes from the type letter of its closing part; a
							' boolean join gets flag 1 only when the entry before it is 0.
							Select Case strPartType 
								Case "s"
									strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "string"
								Case "n", "a", "d", "t"
									strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "number"
								Case "b"
									strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "boolean"
									Select Case intBracketStack(UBound(intBracketStack) - 1)
										Case -1
											intBracketStack(UBound(intBracketStack)) = -1
										Case 0
											intBracketStack(UBound(intBracketStack)) = 1
									End Select
									blnHasBracket = True
							End Select
							
							If strPartType = "b" Then
								blnHasBracket = True
							End If
							strExpressParts = ""
						End If
					End If
					
				ElseIf strBeforeOperandType = "assign" Then
					' An assignment takes every remaining part of the string and checks them
					' recursively once the last one has been collected, so "eq" always ends the
					' first pass.
					strExpressParts = strExpressParts & "~" & strPartTextOrig
					If lngCountParts = UBound(strArrExp) Then
						strBeforeOperandRes = CheckExpressSyntax(strExpressParts, False, strAttribName, blnInsBrackToSingleCompare, blnForeignDenied, blnNullOperValid, True, blnOneEqualAssignPossible, blnLocalDenied)
						If mobjError.Number Then Exit Function
						ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
						strOperandStack(UBound(strOperandStack)) = strBeforeOperandRes(1)
						ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
						strOperandTypeStack(UBound(strOperandTypeStack)) = "operand"
						ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
						strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = strBeforeOperandRes(0)
						ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
						intBracketStack(UBound(intBracketStack)) = 0
						blnInString = False
						strExpressParts = ""
					End If
					
				End If
			Else
				
				' Outside a run, the first letter of the part decides whether it is pushed as an
				' operand or operator, opens a run, or is held as a prefix.
				Select Case strRepliconTag
					Case "m"
						
						' Every operator except the logical one marks itself and the entry before
						' it as -1, so a boolean operand left of a math, compare, join or assign
						' operator is not treated as a standalone filter term.
						ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
						ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
						ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
						ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
						intBracketStack(UBound(intBracketStack) - 1) = -1
						intBracketStack(UBound(intBracketStack)) = -1
						
						strOperandStack(UBound(strOperandStack)) = "~" & strPartTextOrig
						strOperandTypeStack(UBound(strOperandTypeStack)) = "operator"
						
						strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "number"
					Case "c"
						ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
						ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
						ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
						ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
						intBracketStack(UBound(intBracketStack) - 1) = -1
						intBracketStack(UBound(intBracketStack)) = -1
						
						strOperandStack(UBound(strOperandStack)) = "~" & strPartTextOrig
						strOperandTypeStack(UBound(strOperandTypeStack)) = "operator"
						strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "compare"
						blnHasBracket = True
						
						' "ci" followed directly by "nt" is stored as one "~cn" entry, and the
						' loop counter is advanced past "nt", so the lookahead below checks the
						' part after it. Example: parts "ci", "nt", "vl" push "~cn" and then
						' accept "vl".
						If strPartTextOrig = "ci" And rpU.GetArrItemText(strArrExp, lngCountParts + 1) = "nt" Then
							strOperandStack(UBound(strOperandStack)) = "~cn"
							lngCountParts = lngCountParts + 1
						End If
						
						' Null compares are allowed only when the caller passes blnNullOperValid,
						' and the next part must be exactly "vl", the null value handled in the
						' "v" case.
						If strPartTextOrig = "ci" Or strPartTextOrig = "cn" Then
							If Not blnNullOperValid Then
								'this operator is not valid  -compare with null must be done with value fn
								strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 6, 1, False, "", False)
								GoTo CheckExpressSyntaxError
							End If
							
							If rpU.GetArrItemText(strArrExp, lngCountParts + 1) <> "vl" Then
								
								'operator compare with null must be followed by value function
								strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 7, 1, False, "", False)
								GoTo CheckExpressSyntaxError
							End If
						End If
						
						' A "cs" compare must be followed by a function part whose text starts
						' with "fngetListOf".
						If strPartTextOrig = "cs" Then
							If Not rpU.StartsWith(rpU.GetArrItemText(strArrExp, lngCountParts + 1), "fngetListOf") Then
								'operator 'compare with list' must be followed by 'getListOf' extended function
								strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 7, 2, False, "", False)
								GoTo CheckExpressSyntaxError
							End If
						End If
					Case "e"
						' Of the "e" tag, only "eq" is accepted outside an assignment run, and
						' only when the caller passes blnOneEqualAssignPossible.
						If strPartCodeType <> "eq" Then
							'operator ~xx is operator assignment only allowed in 'assign operator' brace
							strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 8, 1, False, "", False) & strPartTextOrig & rpLang("CblvCmpSpecFuns", 36, 8, 2, False, "", False)
							GoTo CheckExpressSyntaxError
						End If
						
						If Not blnOneEqualAssignPossible Then
							'if not assign dialog - operator 'one equal assign' is not allowed
							strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 9, 1, False, "", False)
							GoTo CheckExpressSyntaxError
						End If
						
						ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
						ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
						ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
						ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
						intBracketStack(UBound(intBracketStack) - 1) = -1
						intBracketStack(UBound(intBracketStack)) = -1
						
						strOperandStack(UBound(strOperandStack)) = "~eq"
						strOperandTypeStack(UBound(strOperandTypeStack)) = "operator"
						' "eq" takes the subtype of the entry before it, so the second pass checks
						' it as an operator of the left operand's kind; with no earlier entry it
						' becomes "undefined".
						If UBound(strOperandSubTypeStack) > 1 Then
							strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = strOperandSubTypeStack(UBound(strOperandSubTypeStack) - 1)
						Else
							strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "undefined"
						End If
						
						blnInString = True
						strBeforeOperandType = "assign"
						
					Case "l"
						ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
						ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
						ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
						ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
						' A logical operator leaves its own flag at 0 and turns a 0 flag on the
						' entry before it into 1. It also sets blnSkipHere, so a leading string or
						' number term gets its own bracket in the second pass.
						intBracketStack(UBound(intBracketStack)) = 0
						
						If intBracketStack(UBound(intBracketStack) - 1) = 0 Then intBracketStack(UBound(intBracketStack) - 1) = 1
						strOperandStack(UBound(strOperandStack)) = "~" & strPartTextOrig
						strOperandTypeStack(UBound(strOperandTypeStack)) = "operator"
						strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "boolean"
						blnHasBracket = True
						blnSkipHere = True
					Case "j"
						ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
						ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
						ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
						ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
						intBracketStack(UBound(intBracketStack) - 1) = -1
						intBracketStack(UBound(intBracketStack)) = -1
						
						strOperandStack(UBound(strOperandStack)) = "~" & strPartTextOrig
						strOperandTypeStack(UBound(strOperandTypeStack)) = "operator"
						strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "string"
					Case "a", "r", "$"
						' An operand followed by a "jd" part starts a join instead of being
						' pushed, and any pending "i" reference text is carried into the join.
						If rpU.GetArrItemText(strArrExp, lngCountParts + 1) = "jd" Then
							
							blnInString = True
							strBeforeOperandType = "join"
							strExpressParts = strOperandString & "~" & strPartTextOrig
							
							strOperandString = ""
						Else
							' When blnLocalDenied is set, "a" and "r" operands are rejected and
							' only "$" operands pass.
							If blnLocalDenied And strRepliconTag <> "$" Then
								'local get 
								strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 10, 1, False, "", False)
								GoTo CheckExpressSyntaxError
							End If

							ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
							ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
							ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
							ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
							intBracketStack(UBound(intBracketStack)) = 0
							' A pending "i" reference from the part before is prefixed to the
							' operand text and then cleared.
							strOperandStack(UBound(strOperandStack)) = strOperandString & "~" & strPartTextOrig
							strOperandString = ""
							strOperandTypeStack(UBound(strOperandTypeStack)) = "operand"
							Select Case strPartType 
								Case "s"
									strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "string"
									intBracketStack(UBound(intBracketStack)) = -1
								Case "n", "a", "d", "t"
									strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "number"
									intBracketStack(UBound(intBracketStack)) = -1
								Case "b"
									strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "boolean"
									' Net effect: this entry becomes 1 after a 0 entry and -1 after
									' a -1 entry. A following compare, math, join or assign operator
									' resets it to -1.
									If intBracketStack(UBound(intBracketStack) - 1) = 0 Then
										intBracketStack(UBound(intBracketStack)) = 1
									End If
									Select Case intBracketStack(UBound(intBracketStack) - 1)
										Case -1
											intBracketStack(UBound(intBracketStack)) = -1
										Case 0
											intBracketStack(UBound(intBracketStack)) = 1
									End Select
									blnHasBracket = True
							End Select
						End If
					Case "v"
						
						' Value literals: types "s" is string, "n" and "e" number, "t" and "f"
						' boolean, and "l" null.
						ReDim Preserve strOperandStack(UBound(strOperandStack) + 1)
						ReDim Preserve strOperandTypeStack(UBound(strOperandTypeStack) + 1)
						ReDim Preserve strOperandSubTypeStack(UBound(strOperandSubTypeStack) + 1)
						ReDim Preserve intBracketStack(UBound(intBracketStack) + 1)
						intBracketStack(UBound(intBracketStack)) = 0
						
						strOperandStack(UBound(strOperandStack)) = "~" & strPartTextOrig
						strOperandTypeStack(UBound(strOperandTypeStack)) = "operand"
						Select Case strPartType 
							Case "s"
								strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "string"
								intBracketStack(UBound(intBracketStack)) = -1
							Case "n", "e"
								strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "number"
								intBracketStack(UBound(intBracketStack)) = -1
							Case "t", "f"
								strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = "boolean"
								Select Case intBracketStack(UBound(intBracketStack) - 1)
									Case -1
										intBracketStack(UBound(intBracketStack)) = -1
									Case 0
										intBracketStack(UBound(intBracketStack)) = 1
								End Select
								blnHasBracket = True
							Case "l"
								If Not blnNullOperValid Then
									'operand null value only allowed in condition with ci or cn
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 36, 11, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								' The null value takes the subtype of the entry two back, the
								' operand left of the ci/cn operator. Example: entries [1] number
								' operand, [2] "~ci", [3] null value gives [3] subtype "number".
								' If the null value is the first entry, it is rejected.
								If UBound(strOperandSubTypeStack) > 1 Then
									strOperandSubTypeStack(UBound(strOperandSubTypeStack)) = strOperandSubTypeStack(UBound(strOperandSubTypeStack) - 2)
									'only "ci"or "cn" operator is allowed before
									If strOperandStack(UBound(strOperandStack) - 1) <> "~ci" And strOperandStack(UBound(strOperandStack) - 1) <> "~cn" Then
										'operator before null operand must be ci / cn operator
										strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 1, 1, False, "", False)
										GoTo CheckExpressSyntaxError
									End If
								Else
									'null operand must follow ci / cn operator
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 2, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								intBracketStack(UBound(intBracketStack)) = -1
						End Select
						
					Case "b"
						blnInString = True
						' The "b" part itself opens the bracket and is not collected, so the level
						' starts at 1.
						intBracketLevel = 1
						strBeforeOperandType = "bracket"
					Case "i"
						' A reference part is not pushed; it is held until the next "a", "r" or
						' "$" operand and prefixed to it.
						strOperandString = "~" & strPartTextOrig
						If blnForeignDenied Then
							'operator reference not allowed here
							strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 3, 1, False, "", False)
							GoTo CheckExpressSyntaxError
						End If
					Case "f"
						blnInString = True
						strBeforeOperandType = "function"
						strExpressParts = "~" & strPartTextOrig
						intBracketLevel = 0
					Case "p"
						blnInString = True
						strBeforeOperandType = "predicate"
						strPredicateName = "~" & strPartTextOrig
						intBracketLevel = 0
					Case "n"
						' An "n" part is only checked against blnNullOperValid and is not pushed,
						' so it does not appear in the rebuilt text.
						If Not blnNullOperValid Then
							'operator null not allowed here
							strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 4, 1, False, "", False)
							GoTo CheckExpressSyntaxError
						End If
					Case "x"
						blnInString = True
						strBeforeOperandType = "brace"
						strExpressParts = "~" & strPartTextOrig
					Case Else
						'incorrect expression code start  -reserved letter cannot be taken as beginning of OperString
						strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 5, 1, False, "", False) & strPartTextOrig & rpLang("CblvCmpSpecFuns", 37, 5, 2, False, "", False)
						GoTo CheckExpressSyntaxError
				End Select
			End If
		Next 
		
		' An expression that ends inside a bracket, predicate, function, brace or join is
		' incomplete. A trailing assignment is reported below as ending with an operator.
		If blnInString And strBeforeOperandType <> "assign" Then
			strCheckExpressSyntaxRet = "expression ends before its bracket, predicate, function, brace or join is closed"
			GoTo CheckExpressSyntaxError
		End If
		
		' Filter attributes get "~ce~vt" appended to standalone boolean operands so that each such
		' operand becomes an explicit equal compare.
		If strAttribName = "admin-filter" Or strAttribName = "source-filter" Then
			blnIsFilter = True
		End If
		
		' blnSkipHere can also have been set by any logical operator in the first pass; when set,
		' a leading string or number term is opened with "~bl".
		If blnInsBrackToSingleCompare Then
			blnSkipHere = True
		End If
		
		' Second pass: strBeforeOperandType now holds the state ("start", "math", "string" or
		' "logical") of the term being read, and intBracketLevel counts inserted brackets.
		strBeforeOperandType = "start"
		intBracketLevel = 0
		For lngCountParts = 1 To UBound(strOperandStack)
			
			Select Case strBeforeOperandType
				Case "start"
					' An expression must start with an operand.
					If strOperandTypeStack(lngCountParts) = "operator" Then
						
						strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 6, 1, False, "", False)
						GoTo CheckExpressSyntaxError
						
					End If
					Select Case strOperandSubTypeStack(lngCountParts)
						Case "string"
							' The level before the opening bracket is recorded so the boolean
							' operator that ends this term can close back down to it.
							If blnHasBracket And blnSkipHere And blnInsertBrackets Then
								'math done after string functions (bracket level + 1)
								lngBeforeOperandStackIndex = intBracketLevel
								
								strOperandStack(lngCountParts) = "~bl" & strOperandStack(lngCountParts)
								intBracketLevel = intBracketLevel + 1
								
							End If
							strBeforeOperandType = "string"
						Case "number"
							If blnHasBracket And blnSkipHere And blnInsertBrackets Then
								'math done after string functions (bracket level + 1)
								lngBeforeOperandStackIndex = intBracketLevel
								
								strOperandStack(lngCountParts) = "~bl" & strOperandStack(lngCountParts)
								intBracketLevel = intBracketLevel + 1
								
							End If
							strBeforeOperandType = "math"
							strOperatorType = ""
							blnNullOperandCount = False
							
						Case "boolean"
							strBeforeOperandType = "logical"
							If blnIsFilter And intBracketStack(lngCountParts) = 1 Then
								'operand must be the start of a path 
								
								strOperandStack(lngCountParts) = strOperandStack(lngCountParts) & "~ce~vt"
								intBracketStack(lngCountParts) = -1
								
							End If
					End Select
					
					' The first entry starts the current term, and no compare-side bracket is open
					' yet.
					lngNullOperandOperatorPosition = lngCountParts
					blnResultHasBoth = False
					
				Case "math"
					' Two operands or two operators in a row mean a missing operator or operand.
					If strLastPartType = strOperandTypeStack(lngCountParts) Then
						'must have operator
						
						strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 7, 1, False, "", False)
						GoTo CheckExpressSyntaxError
					End If
					If strOperandTypeStack(lngCountParts) = "operand" Then
						If strOperandSubTypeStack(lngCountParts) <> "number" Then
							'operand must be a number
							
							strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 8, 1, False, "", False)
							GoTo CheckExpressSyntaxError
						End If
					Else
						
						Select Case strOperandSubTypeStack(lngCountParts)
							Case "number"
								' Math precedence uses the same scheme: operator codes ending in
								' "p" or "m" are low and all others are high. Example: a low b
								' high c low d becomes a low (b high c) low d. A leading high run,
								' as in a high b low c, becomes (a high b) low c. intBracketLevel
								' does not change there because both brackets are added at once.
								If Right(strOperandStack(lngCountParts), 1) = "p" Or Right(strOperandStack(lngCountParts), 1) = "m" Then
									If strOperatorType = "high" Then
										' A bracket opened before a high run in the middle of the
										' term is closed at the operand before this low operator;
										' for a leading high run both brackets are inserted here
										' at once, so the level stays unchanged.
										If blnNullOperandCount Then
											strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
											intBracketLevel = intBracketLevel - 1
										Else
											If blnInsertBrackets Then
												strOperandStack(lngNullOperandOperatorPosition) = "~bl" & strOperandStack(lngNullOperandOperatorPosition)
												strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
											End If
										End If
										blnNullOperandCount = False
									End If
									strOperatorType = "low"
								Else
									If strOperatorType = "low" And blnInsertBrackets Then
										strOperandStack(lngCountParts - 1) = "~bl" & strOperandStack(lngCountParts - 1)
										
										intBracketLevel = intBracketLevel + 1
										blnNullOperandCount = True
									End If
									strOperatorType = "high"
								End If
								' The first math operator of a term inside a boolean expression
								' opens a bracket at the compare's right operand, or at the term
								' start when no compare has been seen, so the whole math side
								' becomes one operand of the compare.
								If Not blnResultHasBoth And blnHasBracket And blnInsertBrackets Then
									If blnHasCompare Then
										
										strOperandStack(lngCompareOperandPosition) = "~bl" & strOperandStack(lngCompareOperandPosition)
									Else
										
										strOperandStack(lngNullOperandOperatorPosition) = "~bl" & strOperandStack(lngNullOperandOperatorPosition)
									End If
									intBracketLevel = intBracketLevel + 1
									blnResultHasBoth = True
								End If
							Case "string"
								'no numbers should be in string expression
								strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 9, 1, False, "", False)
								
								GoTo CheckExpressSyntaxError
							Case "compare"
								If strLastPartType = "operator" Then
									
									'cannot do comparison after operator
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 10, 1, False, "", False)
									GoTo CheckExpressSyntaxError
									
								End If
								' Compare codes ending in "g" are rejected after a number term.
								If Right(strOperandStack(lngCountParts), 1) = "g" Then
									'cannot use less than operator |&g~ in math
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 11, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								If blnHasCompare Then
									'brackets not allowed inside compare function
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 12, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								' Before a compare, any open high-run bracket and the math-side
								' bracket are closed so the left side of the compare is complete.
								If blnNullOperandCount Then
									strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
									intBracketLevel = intBracketLevel - 1
									blnNullOperandCount = False
								End If
								If blnResultHasBoth Then
									strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
									intBracketLevel = intBracketLevel - 1
									blnResultHasBoth = False
								End If
								blnHasCompare = True
								' The compare's right operand is the next entry, where a later
								' math-side bracket will open.
								lngCompareOperandPosition = lngCountParts + 1
							Case "boolean"
								If strOperandTypeStack(lngCountParts) = "operand" Then
									'boolean operand is not allowed in math expression
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 37, 13, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								If strLastPartType = "operator" Then
									'math and boolean cannot both be used as operators before or after 1 operand (if math and boolean are combined, an operand has to be added to boolean expression)
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 1, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								' A boolean operator after a math term is valid only if a compare
								' has turned the term into a boolean.
								If Not blnHasCompare Then
									'function must be math function
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 2, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								If blnNullOperandCount Then
									
									strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
									intBracketLevel = intBracketLevel - 1
									blnNullOperandCount = False
								End If
								' With insertion on, the bracket that opened the term is closed,
								' then any bracket still above the level recorded at the term's
								' start.
								If blnInsertBrackets Then
									strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
									intBracketLevel = intBracketLevel - 1
								End If
								While intBracketLevel > lngBeforeOperandStackIndex
									strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
									intBracketLevel = intBracketLevel - 1
								End While
								' The boolean operator is passed on to the logical precedence step
								' after the Select, and the next term starts at this index.
								blnOperandStart = True
								blnHasCompare = False
								strBeforeOperandType = "logical"
								lngNullOperandOperatorPosition = lngCountParts
						End Select
					End If
					
				Case "string"
					If strLastPartType = strOperandTypeStack(lngCountParts) Then
						
						'cannot be only operators
						strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 3, 1, False, "", False)
						
						GoTo CheckExpressSyntaxError
					End If
					If strOperandTypeStack(lngCountParts) = "operand" Then
						' A non-string operand in a string term is rejected only when the
						' StopOnNonTextOperator app setting is on; otherwise it is accepted as is.
						If strOperandSubTypeStack(lngCountParts) <> "string" And rpSettings.AppSettings.StopOnNonTextOperator Then
							
							'operator must be a text operator
							strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 4, 1, False, "", False)
							
							GoTo CheckExpressSyntaxError
						End If
					Else
						
						Select Case strOperandSubTypeStack(lngCountParts)
							Case "string"
								' A string operator wraps the string side of a compare in the same
								' way as a math operator does.
								If Not blnResultHasBoth And blnHasBracket And blnInsertBrackets Then
									'math in string operand must be after string operand (first math part: bracket level + 1)
									If blnHasCompare Then
										
										strOperandStack(lngCompareOperandPosition) = "~bl" & strOperandStack(lngCompareOperandPosition)
									Else
										
										strOperandStack(lngNullOperandOperatorPosition) = "~bl" & strOperandStack(lngNullOperandOperatorPosition)
									End If
									intBracketLevel = intBracketLevel + 1
									blnResultHasBoth = True
								End If
							Case "number"
								'combination of string and math operand not allowed
								strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 5, 1, False, "", False)
								GoTo CheckExpressSyntaxError
							Case "compare"
								If strLastPartType = "operator" Then
									
									'cannot do comparison after operator
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 6, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								
								' Only compare codes ending in "e", "f" or "g" may follow a string
								' term.
								If Right(strOperandStack(lngCountParts), 1) <> "e" And Right(strOperandStack(lngCountParts), 1) <> "f" And Right(strOperandStack(lngCountParts), 1) <> "g" Then
									'Cannot combine string string with math comparison! This operator is not allowed here!
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 7, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								If blnHasCompare Then
									'brackets not allowed inside compare function
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 8, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								If blnResultHasBoth Then
									strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
									intBracketLevel = intBracketLevel - 1
									blnResultHasBoth = False
								End If
								blnHasCompare = True
								lngCompareOperandPosition = lngCountParts + 1
							Case "boolean"
								If strOperandTypeStack(lngCountParts) = "operand" Then
									'boolean operand is not allowed in string expression
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 9, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								If strLastPartType = "operator" Then
									
									'cannot do boolean after operator
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 10, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								If Not blnHasCompare Then
									
									'function must be boolean function
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 11, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								' As in the math case, the term's own bracket and any brackets
								' above its starting level are closed before switching to logical
								' state.
								If blnInsertBrackets Then
									strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
									intBracketLevel = intBracketLevel - 1
								End If
								While intBracketLevel > lngBeforeOperandStackIndex
									strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
									intBracketLevel = intBracketLevel - 1
								End While
								blnOperandStart = True
								blnHasCompare = False
								strBeforeOperandType = "logical"
								lngNullOperandOperatorPosition = lngCountParts
						End Select
						
					End If
					
				Case "logical"
					If strLastPartType = strOperandTypeStack(lngCountParts) Then
						
						'cannot be only operators
						strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 38, 12, 1, False, "", False)
						GoTo CheckExpressSyntaxError
					End If
					
					' In logical state, a string or number operand starts a new term with its own
					' bracket, while a boolean operand stays in logical state.
					If strOperandTypeStack(lngCountParts) = "operand" Then
						Select Case strOperandSubTypeStack(lngCountParts)
							Case "boolean"
								If blnIsFilter And intBracketStack(lngCountParts) = 1 Then
									'operand must be the start of a path 
									
									strOperandStack(lngCountParts) = strOperandStack(lngCountParts) & "~ce~vt"
									intBracketStack(lngCountParts) = -1
								End If
							Case "number"
								'math term is only allowed if bracket follows, otherwise: math operator is missing
								If strOperandStack(lngCountParts) <> "~ve" Then
									If blnInsertBrackets Then
										lngBeforeOperandStackIndex = intBracketLevel
										strOperandStack(lngCountParts) = "~bl" & strOperandStack(lngCountParts)
										intBracketLevel = intBracketLevel + 1
									End If
									strBeforeOperandType = "math"
									lngNullOperandOperatorPosition = lngCountParts
									strOperatorType = ""
									blnNullOperandCount = False
								End If
							Case "string"
								
								'string term is only allowed if bracket follows, otherwise: string operator is missing
								If blnInsertBrackets Then
									lngBeforeOperandStackIndex = intBracketLevel
									strOperandStack(lngCountParts) = "~bl" & strOperandStack(lngCountParts)
									intBracketLevel = intBracketLevel + 1
								End If
								strBeforeOperandType = "string"
								lngNullOperandOperatorPosition = lngCountParts
						End Select
						blnResultHasBoth = False
						' This operand is where a following high-precedence logical run would open
						' its bracket.
						lngOperatorPositionBeforeJust = lngCountParts
					Else
						
						Select Case strOperandSubTypeStack(lngCountParts)
							Case "compare"
								' In a boolean context only compare codes ending in "e" or "f" are
								' accepted.
								If Right(strOperandStack(lngCountParts), 1) <> "e" And Right(strOperandStack(lngCountParts), 1) <> "f" Then
									'cannot do math comparison in boolean expression (only equal(e) and not equal(f) allowed)
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 39, 1, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								
								If blnHasCompare Then
									'brackets not allowed inside compare function
									strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 39, 2, 1, False, "", False)
									GoTo CheckExpressSyntaxError
								End If
								If blnResultHasBoth Then
									strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
									intBracketLevel = intBracketLevel - 1
									blnResultHasBoth = False
								End If
								blnHasCompare = True
								lngCompareOperandPosition = lngCountParts + 1
							' A boolean operator ends the scope of the previous compare, so a new
							' compare is allowed after it.
							Case "boolean"
								blnHasCompare = False
							Case Else
								'operator only allowed: ~eq/~ne/~le/~lt/~ge/~gt
								strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 39, 3, 1, False, "", False)
								GoTo CheckExpressSyntaxError
						End Select
						' Compare and boolean operators both go through the logical precedence
						' step below.
						blnOperandStart = True
					End If
			End Select
			' Operators ending in "o" are low and all others are high, including compares.
			' Example: a high b low c becomes (a high b) low c, wrapped from entry 1; a low b high
			' c opens a bracket before b, which is closed at the next low operator or by the final
			' closing loop.
			If blnOperandStart Then
				If Right(strOperandStack(lngCountParts), 1) = "o" Then
					If strLogicalOperatorType = "high" Then
						If blnJustBeforeOperator Then
							strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
							intBracketLevel = intBracketLevel - 1
						Else
							If blnInsertBrackets Then
								strOperandStack(1) = "~bl" & strOperandStack(1)
								strOperandStack(lngCountParts - 1) = strOperandStack(lngCountParts - 1) & "~br"
							End If
						End If
						blnJustBeforeOperator = False
					End If
					strLogicalOperatorType = "low"
				Else
					If strLogicalOperatorType = "low" And blnInsertBrackets Then
						strOperandStack(lngOperatorPositionBeforeJust) = "~bl" & strOperandStack(lngOperatorPositionBeforeJust)
						intBracketLevel = intBracketLevel + 1
						blnJustBeforeOperator = True
					End If
					strLogicalOperatorType = "high"
				End If
				blnOperandStart = False
			End If
			' Stored for the "two of the same type in a row" check on the next entry.
			strLastPartType = strOperandTypeStack(lngCountParts)
		Next 
		
		' An expression must not end with an operator.
		If strLastPartType = "operator" Then
			
			'must not end with operator
			strCheckExpressSyntaxRet = rpLang("CblvCmpSpecFuns", 39, 4, 1, False, "", False)
			GoTo CheckExpressSyntaxError
			
		End If
		
		' The entries are joined in stack order from index 1, with the inserted bracket codes
		' already part of their text.
		For lngCountParts = 1 To UBound(strOperandStack)
			strBeforeOperandString(1) = strBeforeOperandString(1) & strOperandStack(lngCountParts)
		Next 
		
		strPartsCombined = ""
		For lngCountParts = 1 To UBound(intBracketStack)
			strPartsCombined += IIf(lngCountParts > 1, ", ", "") & CStr(intBracketStack(lngCountParts))
		Next 
		
		' Any boolean part makes the whole result boolean; otherwise the final state decides
		' between number and string.
		If blnHasBracket Then
			strBeforeOperandString(0) = "boolean"
		ElseIf strBeforeOperandType = "math" Then
			strBeforeOperandString(0) = "number"
		Else
			strBeforeOperandString(0) = "string"
		End If
		
		' Brackets still open, such as a trailing high logical run or the math side of the last
		' compare, are closed here. Example: one open math-side bracket and one high-run bracket
		' give two "~br" codes.
		For lngCountParts = 1 To intBracketLevel
			strBeforeOperandString(1) = strBeforeOperandString(1) & "~br"
		Next 
		' Returns a copy of the two-element result array.
		CheckExpressSyntax = strBeforeOperandString.Clone
		Exit Function
		
' Fills the shared error object with the class, a message that names the attribute and the
' specific reason, and number 127; the return value stays the empty array set at the start.
CheckExpressSyntaxError: 
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = rpLang("CblvCmpSpecFuns", 39, 5, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 39, 5, 2, False, "", False) & strCheckExpressSyntaxRet
			.Number = 127
			.ProcedureName = "CheckExpressSyntax"
		End With
		
	End Function
	
End Class
