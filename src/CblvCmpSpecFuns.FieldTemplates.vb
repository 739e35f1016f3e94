' Validates and normalizes a semicolon-separated list of "name:template" field-template pairs,
' returning them in a fixed canonical order. Entries are checked for blank halves, for template
' names missing from the input, print or column template sets on rpCompleting, and for forbidden
' combinations. Any failure jumps to one shared error block that fills mobjError and returns the
' text as it was passed in. Option Compare Text makes the name matching below case-insensitive.
Option Compare Text

Partial Friend Class CblvCmpSpecFuns
	
	
	Public Function CreateStrFieldTemp(ByRef strSegmentAttribute As String, Optional ByRef strSourceAttribute As String = "", Optional ByRef blnAreaMode As Boolean = False) As String
		Dim strCmpFieldTemp As String = ""
		Dim strErrorlist As String
		Dim strTempFieldTemp As String
		Dim strSegmentSplit() As String
		Dim intCnt1 As Short
		Dim strInput As String
		Dim strInputLabel As String
		Dim strWholeInput As String
		Dim strPrint As String
		Dim strPrintLabel As String
		Dim strWholePrint As String
		Dim strColumn As String
		Dim strAttName As String
		Dim strAttParam As String
		
		' Kept because the ByRef argument is rewritten next, and the error path returns this
		' unmodified text.
		strTempFieldTemp = strSegmentAttribute
		' Removing every space also changes the caller's variable, even when validation later
		' fails.
		strSegmentAttribute = Replace(Trim(strSegmentAttribute), " ", "")
		If strSegmentAttribute = "" Then strSegmentAttribute = strSourceAttribute
		If strSegmentAttribute = "" Then
			Return strCmpFieldTemp
		End If
		strSegmentSplit = Split(strSegmentAttribute, ";")
		For intCnt1 = 0 To UBound(strSegmentSplit)
			
			If strSegmentSplit(intCnt1) <> Trim(strSegmentSplit(intCnt1)) Then strSegmentSplit(intCnt1) = Trim(strSegmentSplit(intCnt1))
			
			' Appending a colon guarantees that index 1 exists after the split. Any text after a
			' second colon is ignored.
			If InStr(1, strSegmentSplit(intCnt1), ":") = 0 Then strSegmentSplit(intCnt1) = strSegmentSplit(intCnt1) & ":"
			
			strAttName = Trim(Split(strSegmentSplit(intCnt1), ":")(0))
			strAttParam = Trim(Split(strSegmentSplit(intCnt1), ":")(1))
			
			' An empty segment, such as the one after a trailing ";", has both halves blank and
			' passes here; Case "" below then skips it.
			If (strAttName = "" And strAttParam <> "") Or (strAttName <> "" And strAttParam = "") Then
				strErrorlist = rpLang("CblvCmpSpecFuns", 8, 4, 1, False, "", False)
				GoTo Errorlist
			End If
			
			
			Select Case strAttName
				Case "input", "whole-input", "input-label"
					' Requires a template element whose name attribute equals the parameter among
					' the top-level children of the input template set.
					If rpCompleting.OwnInputTemps.selectNodes("/*/*[local-name() = 'template' and @name='" & strAttParam & "']").length = 0 Then
						strErrorlist = rpLang("CblvCmpSpecFuns", 8, 5, 1, False, "", False) & strAttParam & rpLang("CblvCmpSpecFuns", 8, 5, 2, False, "", False)
						GoTo Errorlist
					End If
					
				Case "print", "whole-print", "print-label"
					If rpCompleting.OwnPrintTemps.selectNodes("/*/*[local-name() = 'template' and @name='" & strAttParam & "']").length = 0 Then
						strErrorlist = rpLang("CblvCmpSpecFuns", 8, 6, 1, False, "", False) & strAttParam & rpLang("CblvCmpSpecFuns", 8, 6, 2, False, "", False)
						GoTo Errorlist
					End If
					
				Case "column"
					If rpCompleting.OwnColTemps.selectNodes("/*/*[local-name() = 'template' and @name='" & strAttParam & "']").length = 0 Then
						strErrorlist = rpLang("CblvCmpSpecFuns", 8, 7, 1, False, "", False) & strAttParam & rpLang("CblvCmpSpecFuns", 8, 7, 2, False, "", False)
						GoTo Errorlist
					End If
					
			End Select
			
			' A repeated name overwrites its earlier value, so the last one wins. The whole form
			' and the split forms exclude each other in either order.
			Select Case strAttName
				Case "input"
					If strWholeInput <> "" Then
						strErrorlist = rpLang("CblvCmpSpecFuns", 8, 8, 1, False, "", False)
						GoTo Errorlist
					Else
						strInput = "input:" & strAttParam & ";"
					End If
				Case "input-label"
					If strWholeInput <> "" Then
						strErrorlist = rpLang("CblvCmpSpecFuns", 8, 9, 1, False, "", False)
						GoTo Errorlist
					Else
						strInputLabel = "input-label:" & strAttParam & ";"
					End If
				Case "whole-input"
					If strInputLabel <> "" Or strInput <> "" Then
						strErrorlist = rpLang("CblvCmpSpecFuns", 8, 10, 1, False, "", False)
						GoTo Errorlist
					Else
						strWholeInput = "whole-input:" & strAttParam & ";"
					End If
				Case "print"
					If strWholePrint <> "" Then
						strErrorlist = rpLang("CblvCmpSpecFuns", 8, 11, 1, False, "", False)
						GoTo Errorlist
					Else
						strPrint = "print:" & strAttParam & ";"
					End If
				Case "print-label"
					If strWholePrint <> "" Then
						strErrorlist = rpLang("CblvCmpSpecFuns", 8, 12, 1, False, "", False)
						GoTo Errorlist
					Else
						strPrintLabel = "print-label:" & strAttParam & ";"
					End If
				Case "whole-print"
					If strPrintLabel <> "" Or strPrint <> "" Then
						strErrorlist = rpLang("CblvCmpSpecFuns", 8, 13, 1, False, "", False)
						GoTo Errorlist
					Else
						strWholePrint = "whole-print:" & strAttParam & ";"
					End If
				Case "column"
					' Column templates are rejected when the caller asks for area mode.
					If blnAreaMode = True Then
						strErrorlist = rpLang("CblvCmpSpecFuns", 8, 14, 1, False, "", False)
						GoTo Errorlist
					Else
						strColumn = "column:" & strAttParam & ";"
					End If
				Case ""
				Case Else
					strErrorlist = rpLang("CblvCmpSpecFuns", 8, 15, 1, False, "", False) & strAttName & rpLang("CblvCmpSpecFuns", 8, 15, 2, False, "", False) & rpLang("CblvCmpSpecFuns", 8, 15, 3, False, "", False)
					GoTo Errorlist
			End Select
		Next 
		
		' The output order is fixed whatever the input order: "print:p;input:i" becomes
		' "input:i;print:p", after the final separator is dropped.
		strCmpFieldTemp = strInput & strInputLabel & strWholeInput & strPrint & strPrintLabel & strWholePrint & strColumn
		If strCmpFieldTemp <> "" Then strCmpFieldTemp = Mid(strCmpFieldTemp, 1, Len(strCmpFieldTemp) - 1)
		
		Return strCmpFieldTemp
		
' Reached only by GoTo. The message is a prefix plus the specific text, with error number 185.
Errorlist: 
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = rpLang("CblvCmpSpecFuns", 8, 16, 1, False, "", False) & strErrorlist
			.Number = 185
			.ProcedureName = "CreateStrFieldTemp"
		End With
		' Returns the original text, not the normalized form, so the caller keeps what it
		' supplied.
		CreateStrFieldTemp = strTempFieldTemp
	End Function
End Class
