Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class CblvCmpSpecFuns
	
	Public Function CheckFuncSyntax(ByRef strFuncExpress As String, ByRef strAttribName As String, _
	                                ByRef blnInsertBrackets As Boolean, ByRef blnForeignDenied As Boolean, _
	                                Optional ByRef blnLocalDenied As Boolean = False) As String()
		
		'Checks syntax of a function expression. If the syntax is ok, it returns a
		'two-string-array consisting of the function return type in the first element
		'and the translated function string - insert specifications have turned into
		'the approxriate for the replication process - in the following element.
		'Each element in the X2P_EXPRESSION table has at least these opening and
		'closing tildes.
		'-----------------------------------------------------
		Dim arrNoStrings(-1) As String
		' Every error path returns this zero-length array. Only success paths replace it with the
		' two-element result.
		CheckFuncSyntax = arrNoStrings
		
		Dim arrFuncSpecs() As String 'specifications in the expression separated by "~"
		Dim i As Short
		Dim intDcCount As Short
		Dim intBlCount As Short
		' Split(",", ",") yields two empty strings, so this is a two-slot buffer: slot 0 the type,
		' slot 1 the expression.
		Dim arrArguments() As String 'Split expression over argument separators (",")
		Dim strFuncName As String 'Name of the applied function
		Dim strThisChar As String 'contains a single character in a loop
		Dim strNewFuncExpression As String 'Return value
		Dim objFuncDef As MSXML2.IXMLDOMElement
		Dim objArgDef As MSXML2.IXMLDOMElement
		Dim strArgument As String = ""
		Dim strExpectedArg As String
		Dim strPassedArgType As String
		Dim strSyntaxError As String = ""
		
		'Separate the function specifications
		arrFuncSpecs = VB.Split(strFuncExpress, "~")
		
		'Separate all arguments by a comma into an array
		arrArguments = Split(",", ",")
		'Get the function name
		strFuncName = VB.Right(arrFuncSpecs(1), Len(arrFuncSpecs(1)) - 2)
		
		If (strAttribName = "admin-filter" Or strAttribName = "source-filter") And LCase(strFuncName) = "currentuser" Then
			'currentuser as admin filter
			
			Dim arrUserParam() As String
			
			arrUserParam = VB.Split(strFuncExpress, "~jd")
			' Preset so that a failed count or format check falls through into CheckFuncSyntax_err
			' with this message.
			strSyntaxError = rpLang("CblvCmpSpecFuns", 39, 7, 1, False, "", False)
			' Each "~jd" adds two specs, so the count must be 4 + 2 per join. With no join UBound
			' must be 4; with one join it must be 6, and the type letter is read from spec 5.
			If UBound(arrFuncSpecs) = 4 + UBound(arrUserParam) * 2 Then
				If VB.Left(arrFuncSpecs(3), 1) = "a" Then
					strSyntaxError = rpLang("CblvCmpSpecFuns", 39, 6, 1, False, "", False)
					arrArguments(0) = VB.Mid(arrFuncSpecs(3 + UBound(arrUserParam) * 2), 2, 1)
					Select Case arrArguments(0)
						' Dates and times are treated as numbers, as argument types are below.
						Case "n", "d", "t" : arrArguments(0) = "number"
						Case "s" : arrArguments(0) = "string"
						Case "b" : arrArguments(0) = "boolean"
						Case Else
							strSyntaxError = strSyntaxError & rpLang("CblvCmpSpecFuns", 39, 8, 1, False, "", False)
							GoTo CheckFuncSyntax_err
					End Select
					arrArguments(1) = strFuncExpress
					strSyntaxError = ""
					CheckFuncSyntax = arrArguments.Clone()
					GoTo CheckFuncSyntax_End
				End If
			End If
			
		Else
			
			If LCase(strFuncName) = "currentuser" Then
				' currentuser is valid only in admin and source filters. This falls through into
				' the error label.
				strSyntaxError = rpLang("CblvCmpSpecFuns", 39, 6, 1, False, "", False)
			Else
				'Check whether the function is defined in fns.xml
				objFuncDef = rpData.FnGetFunctionDefElem(strFuncName)
				If objFuncDef Is Nothing Then
					' Unknown functions fall through into the error label with this message.
					strSyntaxError = rpLang("CblvCmpSpecFuns", 39, 9, 1, False, "", False)
					
				Else
					' Once set, this flag is never cleared here. It is also passed into nested
					' expression checks.
					If Not blnForeignDenied Then
						'Check whether the function is applicable
						If rpU.GetAttribute(objFuncDef, "universal") <> "yes" And _
							rpU.GetAttribute(objFuncDef, "query") <> "yes" Then
							blnForeignDenied = True
						End If
					End If
					
					' The appended space guarantees a separator, so a name without a space is
					' matched as a whole.
					Select Case rpU.SubstrBefore(strAttribName & " ", " ")
						
						Case "admin-filter" 'validity check of current user functions
							' Admin filters also accept functions marked admin.
							If rpU.GetAttribute(objFuncDef, "universal") <> "yes" And rpU.GetAttribute(objFuncDef, "query") <> "yes" And rpU.GetAttribute(objFuncDef, "admin") <> "yes" Then
								strSyntaxError = strSyntaxError & rpLang("CblvCmpSpecFuns", 39, 10, 1, False, "", False) & strFuncName & rpLang("CblvCmpSpecFuns", 39, 10, 2, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 39, 10, 3, False, "", False) 'not applicable for admin-filter
								GoTo CheckFuncSyntax_err
							End If
							
						Case "pseudo-select"
							If rpU.GetAttribute(objFuncDef, "universal") <> "yes" And rpU.GetAttribute(objFuncDef, "query") <> "yes" Then
								strSyntaxError = strSyntaxError & rpLang("CblvCmpSpecFuns", 39, 11, 1, False, "", False) & strFuncName & rpLang("CblvCmpSpecFuns", 39, 11, 2, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 39, 11, 3, False, "", False) 'not applicable for pseudo-selects
								GoTo CheckFuncSyntax_err
							End If
							
						Case "pseudo-source", "appear-if", "edit-if", "starting-specification", "linked-offer", "items-filter", "xpath-count", "input-on", "output-on", "input-params", "output-params", "join-input-where", "join-output-where", "value-settings"
							
							If rpU.GetAttribute(objFuncDef, "universal") <> "yes" And rpU.GetAttribute(objFuncDef, "xpath") <> "yes" Then
								strSyntaxError = strSyntaxError & rpLang("CblvCmpSpecFuns", 39, 12, 1, False, "", False) & strFuncName & rpLang("CblvCmpSpecFuns", 39, 12, 2, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 39, 12, 3, False, "", False) 'not applicable for xpath-driven attributes
								GoTo CheckFuncSyntax_err
							End If
							
						Case "label-conversion", "source", "arguments"
							
							If rpU.GetAttribute(objFuncDef, "universal") <> "yes" And rpU.GetAttribute(objFuncDef, "script") <> "yes" Then
								strSyntaxError = strSyntaxError & rpLang("CblvCmpSpecFuns", 39, 13, 1, False, "", False) & strFuncName & rpLang("CblvCmpSpecFuns", 39, 13, 2, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 39, 13, 3, False, "", False) 'not applicable for scripting attributes
								GoTo CheckFuncSyntax_err
							End If
							
						Case "filter", "source-filter"
							If rpU.GetAttribute(objFuncDef, "universal") <> "yes" And rpU.GetAttribute(objFuncDef, "query") <> "yes" And rpU.GetAttribute(objFuncDef, "script") <> "yes" Then
								strSyntaxError = strSyntaxError & rpLang("CblvCmpSpecFuns", 39, 14, 1, False, "", False) & strFuncName & rpLang("CblvCmpSpecFuns", 39, 14, 2, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 39, 14, 3, False, "", False) 'not applicable for xhtml lists driven attributes
								GoTo CheckFuncSyntax_err
							End If
					End Select
					
					strNewFuncExpression = "~fn" & strFuncName & "~bl"
					arrArguments = Split(",", ",")
					
					Dim blnBracketFound As Boolean
					
					' Index 0 is the text before the first tilde, 1 the function name and 2 the
					' opening bracket already written as "~bl".
					For i = 3 To UBound(arrFuncSpecs)
						
						strThisChar = arrFuncSpecs(i)
						
						' Separators and closing brackets end an argument only at depth 0. Nested
						' ones are collected into strArgument below.
						If (strThisChar = "dc" Or strThisChar = "br") And intBlCount <= 0 Then
							'Not in an argument expression's childs
							
							If arrFuncSpecs(i - 1) = "bl" And strThisChar = "br" Then
								'No argument specification at all
								
								If objFuncDef.selectNodes("./fns:argument[translate(@required, 'TRUEFALS', 'truefals')='true']").length > 0 Then
									strSyntaxError = rpLang("CblvCmpSpecFuns", 39, 15, 1, False, "", False)
									GoTo CheckFuncSyntax_err
								Else
									blnBracketFound = True
									strNewFuncExpression = strNewFuncExpression & "~br"
									' Ends the scan; blnBracketFound then skips the trailing
									' required-argument check.
									Exit For
								End If
							End If
							
							'Get definition of the next expected argument
							objArgDef = objFuncDef.selectSingleNode("./fns:argument[" & intDcCount + 1 & "]")
							
							' An empty argument, such as two adjacent separators, passes unless
							' its definition says it is required.
							If strArgument = "" Then
								If Not objArgDef Is Nothing Then
									If rpU.GetAttribute(objArgDef, "required") = "true" Then
										strSyntaxError = rpLang("CblvCmpSpecFuns", 40, 1, 1, False, "", False) & intDcCount + 1 & " (" & objArgDef.getAttribute("name") & ")."
										GoTo CheckFuncSyntax_err
									End If
								End If
								
							Else
								
								'An argument is submitted
								If objArgDef Is Nothing Then
									'More arguments than defined specifications
									strSyntaxError = rpLang("CblvCmpSpecFuns", 40, 2, 1, False, "", False)
									GoTo CheckFuncSyntax_err
									
								Else
									strExpectedArg = objArgDef.getAttribute("type")
									
									If strExpectedArg = "nodeset" Then
										'xpath-driven nodeset
										If (Left(strArgument, 2) <> "~a" And Left(strArgument, 2) <> "~r") Or InStr(2, strArgument, "~") > 1 Then
											'  -- not only an attribute expression
											strSyntaxError = rpLang("CblvCmpSpecFuns", 40, 3, 1, False, "", False)
											GoTo CheckFuncSyntax_err
										End If
										' Replaces the third character with "l", so "~asName"
										' becomes "~alName".
										strNewFuncExpression = strNewFuncExpression & Left(strArgument, 2) & "l" & Mid(strArgument, 4)
										
									Else
										'other data types
										arrArguments = CheckExpressSyntax(strArgument, blnInsertBrackets, strAttribName, blnInsertBrackets, blnForeignDenied, False, True, False, blnLocalDenied)
										' Jumping to the end rather than to the error label keeps
										' the nested check's own error description.
										If mobjError.Number <> 0 Then
											GoTo CheckFuncSyntax_End
										End If
										strPassedArgType = objArgDef.getAttribute("type")
										' Date and number are made interchangeable on both sides
										' before comparing.
										If strPassedArgType = "date" Then strPassedArgType = "number"
										If arrArguments(0) = "date" Then arrArguments(0) = "number"
										If strPassedArgType <> arrArguments(0) Then
											strSyntaxError = rpLang("CblvCmpSpecFuns", 40, 4, 1, False, "", False) & intDcCount + 1 & " (" & objArgDef.getAttribute("name") & ")."
											GoTo CheckFuncSyntax_err
										End If
										strNewFuncExpression = strNewFuncExpression & arrArguments(1)
									End If
								End If
							End If
							
							
							
							strNewFuncExpression = strNewFuncExpression & "~" & strThisChar
							'argument check ok

							If strThisChar = "dc" Then
								intDcCount = intDcCount + 1
							End If
							strArgument = ""
						Else
							strArgument = strArgument & "~" & strThisChar
							
							If strThisChar = "bl" Then
								intBlCount = intBlCount + 1
							ElseIf strThisChar = "br" Then 
								intBlCount = intBlCount - 1
							End If
						End If
					Next i
					
					' Required arguments after the last one supplied are missing. For example,
					' with one argument and no separator, any required argument at position 2 or
					' later fails. An empty call already checked all of them.
					If (objFuncDef.selectNodes("./fns:argument[position() > " & intDcCount + 1 & "][translate(@required, 'TRUEFALS', 'truefals')='true']").length > 0) And Not blnBracketFound Then
						strSyntaxError = rpLang("CblvCmpSpecFuns", 40, 5, 1, False, "", False)
						GoTo CheckFuncSyntax_err
					Else
						' On success slot 0 holds the declared return type and slot 1 the
						' rewritten expression.
						arrArguments(0) = objFuncDef.getAttribute("return-type")
						arrArguments(1) = strNewFuncExpression
						CheckFuncSyntax = arrArguments.Clone()
						GoTo CheckFuncSyntax_End
					End If
				End If
			End If
		End If
		
' Reached by every GoTo here and by the branches above that set strSyntaxError and fall through.
CheckFuncSyntax_err: 
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = rpLang("CblvCmpSpecFuns", 40, 6, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 40, 6, 2, False, "", False) & strFuncName & rpLang("CblvCmpSpecFuns", 40, 6, 3, False, "", False) & strSyntaxError
			.Number = 128
			.ProcedureName = "CheckFuncSyntax"
		End With
		
CheckFuncSyntax_End: 
	End Function
	
	Public Function CheckSolitairsSyntax(ByRef strExpress As String, ByRef strAttribName As String) As String
		'Checks expressions so when they contain two or more attributes the
		'expression is connected with operators like > or <>.
		
		'Returns string containing something of the following:
		'the expression if its syntax is ok.
		'"" if the syntax is not ok.
		
		CheckSolitairsSyntax = ""
		Dim arrSpecs() As String
		Dim i As Short
		Dim blnAttribFound As Boolean
		Dim intBracketCount As Short
		Dim strSyntaxErr As String
		Dim strThisBehav As String
		Dim strThisPart As String
		
		arrSpecs = VB.Split(strExpress, "~")
		' Starts at 1 because index 0 is the text before the first tilde.
		For i = 1 To UBound(arrSpecs)
			strThisBehav = arrSpecs(i)
			strThisPart = VB.Left(strThisBehav, 2)
			
			Select Case VB.Left(strThisPart, 1) 'delete ending l or r of a -> al or r
				Case "l"
					If blnAttribFound Then
						blnAttribFound = False
					Else
						GoTo CheckSolitairsSyntax_err
					End If
				' Two attributes in a row without an operator between them are rejected.
				Case "a", "r"
					If blnAttribFound Then
						GoTo CheckSolitairsSyntax_err
					Else
						blnAttribFound = True
					End If
				Case "b"
					Select Case Right(strThisPart, 1)
						Case "l"
							intBracketCount = intBracketCount + 1
							' An opening bracket may not directly follow an attribute.
							If blnAttribFound Then
								GoTo CheckSolitairsSyntax_err
							End If
						Case Else
							intBracketCount = intBracketCount - 1
							If Not blnAttribFound Then
								GoTo CheckSolitairsSyntax_err
							End If
					End Select
				Case "n" 'solitair allowed only after a bracket
					If blnAttribFound Then GoTo CheckSolitairsSyntax_err
				Case Else
					' An unknown spec skips the generic message and is reported directly.
					strSyntaxErr = rpLang("CblvCmpSpecFuns", 40, 7, 1, False, "", False) & strThisBehav & rpLang("CblvCmpSpecFuns", 40, 7, 2, False, "", False)
					GoTo CheckSolitairsSyntax_report
			End Select
		Next i
		
		' Success needs balanced brackets and an attribute last. An empty Then and every other
		' case fall through into the error label.
		If intBracketCount <> 0 Then
		ElseIf blnAttribFound Then 
			CheckSolitairsSyntax = strExpress
			Exit Function
		End If
CheckSolitairsSyntax_err: 
		strSyntaxErr = rpLang("CblvCmpSpecFuns", 40, 8, 1, False, "", False) & IIf(blnAttribFound, rpLang("CblvCmpSpecFuns", 40, 8, 2, False, "", False), "") & rpLang("CblvCmpSpecFuns", 40, 8, 3, False, "", False)
CheckSolitairsSyntax_report: 
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = rpLang("CblvCmpSpecFuns", 40, 9, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 40, 9, 2, False, "", False) & strSyntaxErr
			.Number = 239
			.ProcedureName = "CheckSolitairsSyntax"
		End With
	End Function
End Class
