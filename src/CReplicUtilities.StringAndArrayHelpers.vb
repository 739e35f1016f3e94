' Helpers that grow arrays of MSXML elements and DOM documents, sort strings, turn loosely written
' text into Boolean, Date and numeric values, and cut or clean strings, file paths and XPath
' expressions. GetElementArray feeds each XPath match through AddElementToArray. The numeric
' converters share one pipeline: they normalize spaces and commas, filter the text through
' SelectOnlyDigits, and reject the value when the filtered text differs from the input. Option
' Compare Text makes every string = and <> in this file case-insensitive. Several routines take
' ByRef arguments and change the caller's variables.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CReplicUtilities

#Region "LOADING DOMs"

#Region "Array's procedures"
	
	''' <summary>
	''' Starts from an empty array (upper bound -1) so that the first append creates index 0. Any
	''' exception ends the loop, and the elements gathered before it are still returned; for
	''' example, a Nothing source element or a bad XPath gives an empty array.
	''' </summary>
	Public Function GetElementArray(ByVal strByXpath As String, ByRef objFromElem As IXMLDOMElement) As IXMLDOMElement()

		Dim ObjChildrens As IXMLDOMNodeList
		Dim objAdded As IXMLDOMElement
		Dim arrElementArrayAdded() As IXMLDOMElement
		
		ReDim arrElementArrayAdded(- 1)
		Try
			
			ObjChildrens = objFromElem.selectNodes(strByXpath)
			For	Each objAdded In ObjChildrens
				AddElementToArray(arrElementArrayAdded, objAdded)
			Next objAdded
			
		Catch ExpErr As Exception
		End Try
		GetElementArray = arrElementArrayAdded
		
	End Function
	
	''' <summary>
	''' Appends objAdding, growing the array by one slot. With blnOnlyNoneNothing, Nothing items are
	''' skipped instead of stored. With blnAsFirstRedim, the existing contents are discarded and the
	''' array restarts with this single item. If the array is Nothing, UBound raises an error, and
	''' the handler creates a one-slot array holding the item.
	''' </summary>
	Public Sub AddElementToArray(ByRef objArray() As IXMLDOMElement, ByRef objAdding As IXMLDOMElement, Optional ByRef blnOnlyNoneNothing As Boolean = False, Optional ByRef blnAsFirstRedim As Boolean = False)
		If objAdding Is Nothing And blnOnlyNoneNothing Then
			Exit Sub
		End If
		On Error GoTo L0
		If blnAsFirstRedim Then
			ReDim objArray(0)
		Else
			' For example, an array with upper bound 1 is grown to upper bound 2, and the new item
			' lands at index 2. An empty array with upper bound -1 grows to index 0.
			ReDim Preserve objArray(UBound(objArray) + 1)
		End If
		objArray(UBound(objArray)) = objAdding
		Exit Sub
L0: 
		On Error GoTo 0
		ReDim objArray(0)
		objArray(0) = objAdding
	End Sub
	
	''' <summary>
	''' Before appending, each document is switched to XPath selection and synchronous loading. When
	''' a prefix is given, it is also mapped to strNsToSetSelectPrp so that later selectNodes calls
	''' can use that prefix.
	''' </summary>
	Public Sub AddDomToArray(ByRef objArray() As DOMDocument60, ByRef objAdding As DOMDocument60, Optional ByRef blnOnlyNoneNothing As Boolean = False, Optional ByRef blnAsFirstRedim As Boolean = False, Optional ByRef strNsNmToSetSelectPrp As String = "", Optional ByRef strNsToSetSelectPrp As String = "")
		If objAdding Is Nothing And blnOnlyNoneNothing Then
			Exit Sub
		End If
		On Error GoTo L0
		objAdding.setProperty("SelectionLanguage", "XPath")
		objAdding.async = False
		If strNsNmToSetSelectPrp <> "" Then
			objAdding.setProperty("SelectionNamespaces", "xmlns:" & strNsNmToSetSelectPrp & "='" & strNsToSetSelectPrp & "'")
			
		End If
		If blnAsFirstRedim Then
			ReDim objArray(0)
		Else
			ReDim Preserve objArray(UBound(objArray) + 1)
		End If
		objArray(UBound(objArray)) = objAdding
		Exit Sub
' Any failure lands here, including a Nothing document, whose setProperty call fails. The item is
' still appended, just without the properties being set. An empty array with upper bound -1 is not
' Nothing, so it is grown rather than reset.
L0: 
		On Error GoTo 0
		If objArray Is Nothing Or blnAsFirstRedim Then
			ReDim objArray(0)
		Else
			ReDim Preserve objArray(UBound(objArray) + 1)
		End If
		objArray(UBound(objArray)) = objAdding
	End Sub
	
	
	''' <summary>
	''' Builds a sorted, case-insensitive copy by insertion. Each pass copies the current sorted
	''' array into a new array one slot longer, placing the incoming string before the first entry
	''' that compares greater. Equal strings keep their input order. The Short counters limit the
	''' input to 32767 entries.
	''' </summary>
	Public Function SortStringArray(ByRef strArray() As String) As String()

		Dim arrSortedArray(-1) As String
		SortStringArray = arrSortedArray
		
		Dim shtIndex As Short
		Dim shtIndex2 As Short
		Dim arrSortingStringArray() As String
		Dim arrNewArray() As String
		
		' The working array always ends in one spare slot that is never compared; the final ReDim
		' removes it. For an empty input, this slot alone is trimmed away, leaving an empty array.
		ReDim arrSortingStringArray(0)
		ReDim arrNewArray(0)
		arrSortingStringArray(0) = ""
		arrNewArray(0) = ""
		
		Dim blnAdded As Boolean
		Dim shtCompare As Short
		
		For shtIndex = 0 To UBound(strArray)
			blnAdded = False
			For shtIndex2 = 0 To UBound(arrSortingStringArray)
				If shtIndex2 = UBound(arrSortingStringArray) Then
					If Not blnAdded Then
						arrNewArray(shtIndex2) = strArray(shtIndex)
						ReDim Preserve arrNewArray(shtIndex2 + 1)
						blnAdded = True
					End If
				Else
					' Once the new string has been placed, every later entry shifts one index to
					' the right.
					If blnAdded Then
						arrNewArray(shtIndex2 + 1) = arrSortingStringArray(shtIndex2)
					Else
						arrNewArray(shtIndex2) = arrSortingStringArray(shtIndex2)
						shtCompare = StrComp(arrSortingStringArray(shtIndex2), strArray(shtIndex), CompareMethod.Text)
						If shtCompare > 0 Then
							arrNewArray(shtIndex2) = strArray(shtIndex)
							arrNewArray(shtIndex2 + 1) = arrSortingStringArray(shtIndex2)
							blnAdded = True
						ElseIf shtCompare < 0 Then
						End If
					End If
				End If
			Next shtIndex2
			arrSortingStringArray = CType(arrNewArray.Clone(), String())
			ReDim arrNewArray(UBound(arrSortingStringArray) + 1)
		Next shtIndex
		' For example, ["b","A","c"] becomes [b,_], then [A,b,_], then [A,b,c,_], and is returned
		' as [A,b,c].
		ReDim Preserve arrSortingStringArray(UBound(arrSortingStringArray) - 1)
		SortStringArray = arrSortingStringArray
		
	End Function
#End Region 'Array's procedures
	
#Region "converting"
	
	''' <summary>
	''' Quoted runs are skipped. A run opened by " or ' is closed only by the same character, so
	''' "it's" inside double quotes stays inside. Outside quotes, each character must pass
	''' IsCharacterValid. An invalid character makes the result False, but the scan does not stop.
	''' Empty text and an unclosed quote do not by themselves make the result False.
	''' </summary>
	Public Function IsGeneralSyntaxValid(ByRef strSyntaxText As String) As Boolean

		Dim strSelectedTransferChar As String
		Dim blnBetweenQuates As Boolean
		Dim shtIndex As Short
		Dim shtLen As Short
		Dim strOpenedQuate As String = ""
		
		IsGeneralSyntaxValid = True
		If strSyntaxText = "" Then Exit Function
		
		shtLen = Len(strSyntaxText)
		
		For shtIndex = 1 To shtLen
			
			strSelectedTransferChar = Mid(strSyntaxText, shtIndex, 1)
			
			If strSelectedTransferChar = """" Or strSelectedTransferChar = "'" Then
				If blnBetweenQuates Then
					'this character is closing quate
					If strSelectedTransferChar = strOpenedQuate Then
						
						blnBetweenQuates = False
						strOpenedQuate = ""
					End If
				Else
					'this character is opening quate
					blnBetweenQuates = True
					strOpenedQuate = strSelectedTransferChar
				End If
			Else
				If Not blnBetweenQuates Then
					If Not IsCharacterValid(strSelectedTransferChar) Then
						'invalid simplex character syntax error
						IsGeneralSyntaxValid = False
					End If
				End If
			End If
		Next shtIndex
		
		
	End Function
	
	''' <summary>
	''' Only "true", "1" and "yes" are true, in any case and with surrounding spaces ignored; for
	''' example, " YES " gives True. Anything else, including empty text, gives False. A Nothing
	''' argument is replaced by "" in the caller's variable.
	''' </summary>
	Public Function ConvertToBoolean(Optional ByRef strValue As String = "") As Boolean
		If IsNothing(strValue) Then
			strValue = ""
		End If
		
		If Trim(strValue) = "" Then
			ConvertToBoolean = False
		ElseIf Trim(LCase(strValue)) = "true" Then 
			ConvertToBoolean = True
		ElseIf Trim(strValue) = "1" Then 
			ConvertToBoolean = True
		ElseIf Trim(LCase(strValue)) = "yes" Then 
			ConvertToBoolean = True
		Else
			ConvertToBoolean = False
		End If
	End Function

	''' <summary>
	''' Trims the caller's string in place. Empty or unparsable text returns DateTime.MinValue, so
	''' callers can test for that value. CDate follows the current culture's date format.
	''' </summary>
	Public Function ConvertToDate(ByRef strDate As String) As Date
		Dim dtCanConvert As Date
		dtCanConvert = System.DateTime.MinValue
		strDate = Trim(strDate)
		If strDate = "" Then
			ConvertToDate = dtCanConvert
			Exit Function
		End If
		On Error Resume Next
		dtCanConvert = CDate(strDate)
		On Error GoTo 0
		ConvertToDate = dtCanConvert
	End Function
	
	''' <summary>
	''' Text containing ":" is treated as a date or time and returned as its OLE Automation date
	''' number. An unparsable value in that branch is not caught and raises an error.
	''' </summary>
	Public Function ConvertToDouble(ByRef strValue As String) As Double
		
		Dim strSrcVal As String
		
		
		ConvertToDouble = 0
		
		If strValue = "" Then
			Exit Function
		End If
		
		If InStr(1, strValue, ":", CompareMethod.Text) > 0 Then
			ConvertToDouble = CDate(strValue).ToOADate
			Exit Function
		End If
		
		' Removes spaces and accepts a comma as the decimal mark; for example, " 1 234,5 " becomes
		' "1234.5". The caller's variable is changed because the argument is ByRef.
		strValue = Replace(Replace(Trim(strValue), " ", "", 1, - 1, CompareMethod.Text), ",", ".", 1, - 1, CompareMethod.Text)
		
		' Keeps a leading minus, the first dot and the digits. Text with letters, a second dot, an
		' exponent or a misplaced minus no longer matches, so it returns 0; for example, "1.2.3"
		' filters to "1.23".
		strSrcVal = SelectOnlyDigits(strValue, True, True)
		If strValue <> strSrcVal Then
			Exit Function
		End If
		
		' Leaves the caller's variable with a comma as its decimal mark. The parse below turns the
		' comma back into a dot and parses with the invariant culture, so the result does not
		' depend on the machine's locale.
		strValue = Replace(strValue, ".", ",", 1, - 1, CompareMethod.Text)
		
		
		Try
			ConvertToDouble = Double.Parse(Replace(strValue, ",", ".", 1, - 1, CompareMethod.Text), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
		Catch ExpErr As Exception
			ConvertToDouble = 0
		End Try
		
	End Function
	
	''' <summary>
	''' The fraction is truncated, not rounded: "12,7" gives 12 and "-3.9" gives -3. Text such as
	''' ".5" leaves nothing before the dot and returns 0. Values outside the Short range fail CShort
	''' and return 0.
	''' </summary>
	Public Function ConvertToInt(ByVal strValue As String) As Short
		Dim strSrcVal As String
		ConvertToInt = 0
		
		If strValue = "" Then
			Exit Function
		End If
		
		strValue = Replace(Trim(strValue), " ", "", 1, - 1, CompareMethod.Text)
		strValue = Replace(strValue, ",", ".", 1, - 1, CompareMethod.Text)
		
		If strValue = "" Then
			Exit Function
		End If
		
		' Split with a limit of 2 keeps everything before the first dot; after the comma
		' replacement, this is also the first comma.
		strValue = Split(strValue, ".", 2, CompareMethod.Text) (0)
		
		If strValue = "" Then
			Exit Function
		End If
		
		strSrcVal = SelectOnlyDigits(strValue, True)
		
		If strValue <> strSrcVal Then
			Exit Function
		End If
		
		Try
			ConvertToInt = CShort(strValue)
		Catch ExpErr As Exception
			ConvertToInt = 0
		End Try
		
	End Function
	
	''' <summary>
	''' Follows the same steps as ConvertToInt, but returns an Integer.
	''' </summary>
	Public Function ConvertToLng(ByVal strValue As String) As Integer
	
		Dim strSrcVal As String
		
		ConvertToLng = 0
		If strValue = "" Then
			Exit Function
		End If

		strValue = Replace(Trim(strValue), " ", "", 1, - 1, CompareMethod.Text)
		strValue = Replace(strValue, ",", ".", 1, - 1, CompareMethod.Text)

		If strValue = "" Then
			Exit Function
		End If
		
		strValue = Split(strValue, ".", 2, CompareMethod.Text) (0)
		
		If strValue = "" Then
			Exit Function
		End If

		strSrcVal = SelectOnlyDigits(strValue, True)

		If strValue <> strSrcVal Then
			Exit Function	'this is not only digits string
		End If

		' The length limit counts the minus sign and matches the longest Integer text. Values
		' outside the Integer range fail the conversion and return 0.
		If Len(strValue) > Len(CStr(Integer.MinValue)) Then
			Exit Function
			'this number is too large for ieee 4-bytes long integer storing - may cause overflow errors
		End If

		Try
			ConvertToLng = CInt(strValue)
		Catch ExpErr As Exception
			ConvertToLng = 0
		End Try
		
		
	End Function
	
	''' <summary>
	''' Follows the same steps as ConvertToInt, but returns a Long.
	''' </summary>
	Public Function ConvertToLngLng(ByVal strValue As String) As Long
		
		Dim strSrcVal As String
		
		ConvertToLngLng = 0
		If strValue = "" Then
			Exit Function
		End If

		strValue = Replace(Trim(strValue), " ", "", 1, - 1, CompareMethod.Text)
		strValue = Replace(strValue, ",", ".", 1, - 1, CompareMethod.Text)

		If strValue = "" Then
			Exit Function
		End If
		
		strValue = Split(strValue, ".", 2, CompareMethod.Text) (0)
		
		If strValue = "" Then
			Exit Function
		End If

		strSrcVal = SelectOnlyDigits(strValue, True)

		If strValue <> strSrcVal Then
			Exit Function	'this is not only digits string
		End If

		' The length limit here matches the longest Long text.
		If Len(strValue) > Len(CStr(Long.MinValue)) Then
			Exit Function
		End If

		Try
			ConvertToLngLng = CLng(strValue)
		Catch ExpErr As Exception
			ConvertToLngLng = 0
		End Try
		
	End Function
	
#End Region 'converting
	
	''' <summary>
	''' Words are separated only by single space characters. Runs of spaces produce empty words of
	''' length 0, and tabs count as part of a word. Empty text gives 0.
	''' </summary>
	Public Function LengthOfTheLongestWord(ByVal strText As String) As Short
		
		Dim arrWords() As String
		Dim shtIndex As Short
		
		arrWords = Split(strText, " ", - 1, CompareMethod.Text)
		LengthOfTheLongestWord = 0
		For shtIndex = 0 To UBound(arrWords)
			If LengthOfTheLongestWord < Len(arrWords(shtIndex)) Then
				LengthOfTheLongestWord = Len(arrWords(shtIndex))
			End If
		Next shtIndex
		
	End Function
	
	''' <summary>
	''' Produces the lowercase text that ConvertToBoolean reads back as True or False.
	''' </summary>
	Public Function ConvertFromBoolean(ByRef blnValue As Boolean) As String
		
		If blnValue = True Then
			ConvertFromBoolean = "true"
		Else
			ConvertFromBoolean = "false"
		End If
		
	End Function
	
	''' <summary>
	''' Returns the text between the first apostrophe and the next one; for example, "a 'bc' d"
	''' gives "bc". With fewer than two apostrophes, the result is "".
	''' </summary>
	Public Function PickUpFromApostrophes(ByVal strValue As String) As String
		
		Dim shtOpeningChar, shtClosingChar As Integer
		
		PickUpFromApostrophes = ""
		shtOpeningChar = InStr(1, strValue, "'", CompareMethod.Text)
		If shtOpeningChar = 0 Then
			Exit Function
		End If
		
		shtClosingChar = InStr(shtOpeningChar + 1, strValue, "'", CompareMethod.Text)
		If shtClosingChar = 0 Then
			Exit Function
		End If
		
		PickUpFromApostrophes = Mid(strValue, shtOpeningChar + 1, (shtClosingChar - shtOpeningChar) - 1)
	End Function
	
	''' <summary>
	''' Not nesting-aware: the first closing bracket after the first opening one ends the result, so
	''' "f(a(b)c)" gives "a(b". blnUseBraces switches the search from parentheses to braces.
	''' </summary>
	Public Function PickUpFromBackets(ByVal strValue As String, Optional ByVal blnUseBraces As Boolean = False) As String
		
		Dim shtOpeningBrack, shtClosingBrack As Integer
		
		PickUpFromBackets = ""
		shtOpeningBrack = InStr(1, strValue, IIf(blnUseBraces, "{", "("), CompareMethod.Text)
		If shtOpeningBrack = 0 Then
			Exit Function
		End If
		
		shtClosingBrack = InStr(shtOpeningBrack + 1, strValue, IIf(blnUseBraces, "}", ")"), CompareMethod.Text)
		If shtClosingBrack = 0 Then
			Exit Function
		End If
		
		PickUpFromBackets = Mid(strValue, shtOpeningBrack + 1, (shtClosingBrack - shtOpeningBrack) - 1)
	End Function
	
	''' <summary>
	''' Trims the text, then keeps the ASCII digits 0 to 9. A leading minus is kept only when
	''' something follows it. Only the first dot and the first comma are kept, each only when its
	''' flag is set. Those flags are ByRef and are cleared after use, so a caller that passes its
	''' own variable finds it False. For example, "-12.3.4" with the minus and dot flags gives
	''' "-12.34".
	''' </summary>
	Public Function SelectOnlyDigits(ByVal strText As String, Optional ByRef blnLeaveMinus As Boolean = False, Optional ByRef blnLeaveDot As Boolean = False, Optional ByRef blnLeaveCommon As Boolean = False) As String
		
		Dim shtIndex As Short
		Dim strChar As String
		Dim shtCharAsc As Short
		Dim shtNumStartIndex As Short
		SelectOnlyDigits = ""
		strText = Trim(strText)
		
		shtNumStartIndex = 1
		If Left(strText, 1) = "-" And blnLeaveMinus And Len(strText) > 1 Then
			shtNumStartIndex = 2
			SelectOnlyDigits = "-"
		End If
		
		
		For shtIndex = shtNumStartIndex To Len(strText)
			strChar = Mid(strText, shtIndex, 1)
			shtCharAsc = Asc(strChar)
			If shtCharAsc = 46 And blnLeaveDot Then
				SelectOnlyDigits = SelectOnlyDigits & strChar
				blnLeaveDot = False
			ElseIf shtCharAsc = 44 And blnLeaveCommon Then 
				SelectOnlyDigits = SelectOnlyDigits & strChar
				blnLeaveCommon = False
			ElseIf shtCharAsc >= 48 And shtCharAsc <= 57 Then 
				SelectOnlyDigits = SelectOnlyDigits & strChar
			End If
		Next shtIndex
	End Function
	''' <summary>
	''' Skips empty and "none" operands; under Option Compare Text, "NONE" is skipped as well. With
	''' operator "and", ["a","none","b","c"] gives "(a) and (b) and (c)". A single operand is
	''' returned without parentheses. When no operand is kept, the result is "none" if
	''' blnWorkWithNONE is set, and "" otherwise.
	''' </summary>
	Public Function JoinLogical(ByRef strLogicalOperator As String, ByRef strOperands() As String, Optional ByRef blnWorkWithNONE As Boolean = False) As String
		
		Dim shtIndex As Integer
		Dim shtOutputCount As Short
		
		If IsNothing(blnWorkWithNONE) Then
			blnWorkWithNONE = True
		End If
		
		shtOutputCount = 0
		JoinLogical = ""
		
		For shtIndex = 0 To UBound(strOperands)
			If strOperands(shtIndex) <> "" And strOperands(shtIndex) <> "none" Then
				If shtOutputCount = 0 Then
					JoinLogical = strOperands(shtIndex)
				ElseIf shtOutputCount = 1 Then 
					JoinLogical = "(" & JoinLogical & ") " & strLogicalOperator & " (" & strOperands(shtIndex) & ")"
				Else
					JoinLogical = JoinLogical & " " & strLogicalOperator & " (" & strOperands(shtIndex) & ")"
				End If
				shtOutputCount = shtOutputCount + 1
			End If
		Next shtIndex
		
		If blnWorkWithNONE And JoinLogical = "" Then
			JoinLogical = "none"
		End If
		
	End Function
	
	''' <summary>
	''' The trim happens before replacement, so "_a_b " gives " a b": leading underscores turn into
	''' spaces that are kept.
	''' </summary>
	Public Function ReplaceUnderscores(ByVal strText As String) As String
		Dim shtIndex As Short
		Dim strSelectedChar As String
		ReplaceUnderscores = ""
		strText = Trim(strText)
		
		
		For shtIndex = 1 To Len(strText)
			
			strSelectedChar = Mid(strText, shtIndex, 1)
			If Asc(strSelectedChar) = 95 Then
				ReplaceUnderscores = ReplaceUnderscores & " "
			Else
				ReplaceUnderscores = ReplaceUnderscores & strSelectedChar
			End If
		Next shtIndex
		
	End Function
	
	Public Function ReplaceSlashes(ByVal strText As String) As String
		Dim shtIndex As Short
		Dim strSelectedChar As String
		ReplaceSlashes = ""
		
		For shtIndex = 1 To Len(strText)
			
			strSelectedChar = Mid(strText, shtIndex, 1)
			If strSelectedChar = "/" Then
				ReplaceSlashes = ReplaceSlashes & "_"
			Else
				ReplaceSlashes = ReplaceSlashes & strSelectedChar
			End If
		Next shtIndex
		
	End Function
	
	''' <summary>
	''' Applies the same per-character test as IsGeneralSyntaxValid, with no exemption for quoted
	''' text. Each failing character is replaced by strAlternate, which by default removes it.
	''' </summary>
	Public Function RemoveUnvalidCharacters(ByVal strText As String, Optional ByVal strAlternate As String = "") As String
		
		Dim shtIndex As Short
		Dim strSelectedChar As String
		
		If IsNothing(strAlternate) Then
			strAlternate = ""
		End If
		
		RemoveUnvalidCharacters = ""
		strText = Trim(strText)
		
		
		For shtIndex = 1 To Len(strText)
			
			strSelectedChar = Mid(strText, shtIndex, 1)
			If IsCharacterValid(strSelectedChar) Then
				RemoveUnvalidCharacters = RemoveUnvalidCharacters & strSelectedChar
			Else
				RemoveUnvalidCharacters = RemoveUnvalidCharacters & strAlternate
			End If
		Next shtIndex
		
	End Function
	
	''' <summary>
	''' Removes only the space character; tabs and line breaks stay. The text before the first space
	''' is copied as a whole, and only the remainder is scanned character by character.
	''' </summary>
	Public Function RemoveAllSpaces(ByVal strText As String) As String
		Dim shtIndex As Short
		Dim shtInStr As Short
		Dim strLetter As String
		RemoveAllSpaces = ""
		strText = Trim(strText)
		
		shtInStr = InStr(strText, " ", CompareMethod.Text)
		If shtInStr = 0 Then
			RemoveAllSpaces = strText
			Exit Function
		End If
		
		RemoveAllSpaces = Left(strText, shtInStr - 1)
		For shtIndex = shtInStr To Len(strText)
			strLetter = Mid(strText, shtIndex, 1)
			If strLetter <> " " Then
				RemoveAllSpaces = RemoveAllSpaces & strLetter
			End If
		Next shtIndex
		
	End Function
	
	''' <summary>
	''' Returns True only when the attribute existed and was removed. A Nothing element or a missing
	''' attribute returns False without touching the element.
	''' </summary>
	Public Function RemoveAttribute(ByRef objElem As IXMLDOMElement, ByRef strAttrName As String) As Boolean
		RemoveAttribute = False
		If objElem Is Nothing Then
			Exit Function
		End If
		If objElem.getAttributeNode(strAttrName) Is Nothing Then
			Exit Function
		End If
		objElem.removeAttribute(strAttrName)
		RemoveAttribute = True
	End Function
	
	''' <summary>
	''' Returns the folder as element 0 and the file name as element 1. Paths not recognised by
	''' IsItHttpPath and not starting with "ftp:" are treated as local, and their separators are
	''' turned into backslashes. Other paths get forward slashes.
	''' </summary>
	Public Function GetFileNmAndWay(ByRef strCompleteFileWay As String) As String()

		
		Dim arrFileNmAndWayDNS(1) As String
		
		Dim blnLocal As Boolean
		Dim blnTooLong As Boolean
		
		Dim strFileWay As String
		
		arrFileNmAndWayDNS(0) = ""
		arrFileNmAndWayDNS(1) = ""
		
		If strCompleteFileWay = "" Then
			GetFileNmAndWay = arrFileNmAndWayDNS
			Exit Function
		End If
		
		blnLocal = Not RpTransfer.rpU.IsItHttpPath(strCompleteFileWay) And LCase(Left(strCompleteFileWay, 4)) <> "ftp:"
		If blnLocal Then
			If InStr(strCompleteFileWay, "/", CompareMethod.Text) > 0 Then
				arrFileNmAndWayDNS(0) = strCompleteFileWay.Replace("/", "\")
			Else
				arrFileNmAndWayDNS(0) = strCompleteFileWay
			End If
		Else
			If InStr(strCompleteFileWay, "\", CompareMethod.Text) > 0 Then
				arrFileNmAndWayDNS(0) = strCompleteFileWay.Replace("\", "/")
			Else
				arrFileNmAndWayDNS(0) = strCompleteFileWay
			End If
		End If
		
		arrFileNmAndWayDNS(1) = SubstrAfterLast(arrFileNmAndWayDNS(0), IIf(blnLocal, "\", "/"))
		
		' The last segment counts as a file name only if it contains a dot. Otherwise element 0
		' keeps the whole normalized path and element 1 is "".
		If InStr(arrFileNmAndWayDNS(1), ".", CompareMethod.Text) > 0 Then
			arrFileNmAndWayDNS(0) = SubstrBeforeLast(arrFileNmAndWayDNS(0), IIf(blnLocal, "\", "/"))
		Else
			arrFileNmAndWayDNS(1) = ""
		End If
		
		GetFileNmAndWay = arrFileNmAndWayDNS
	End Function
	
	''' <summary>
	''' Scans backwards to the last "\" or "/" and splits there; for example, "a\b\c.txt" gives
	''' ["a\b", "c.txt"]. Without any separator, the whole text becomes element 0. Blank input gives
	''' two empty strings, which the Split of "," produces.
	''' </summary>
	Public Function RemoveFileName(ByRef strWay As String, Optional ByRef blnCheckDot As Boolean = False) As String()
		
		Dim shtStrIndex As Short
		Dim shtStrIndex2 As Short
		Dim strSelectedChar As String
		
		Dim strWayPart(1) As String
		
		If IsNothing(blnCheckDot) Then
			blnCheckDot = False
		End If
		
		If Trim(strWay) = "" Then
			RemoveFileName = Split(",", ",", - 1, CompareMethod.Text)
			Exit Function
		Else
			
			shtStrIndex2 = 0
			
			For shtStrIndex = 0 To Len(strWay) - 1
				strSelectedChar = Mid(strWay, Len(strWay) - shtStrIndex, 1)
				' A dot seen in the last segment clears blnCheckDot, which is a ByRef parameter,
				' so the caller's variable changes as well. If the flag is still set when the
				' separator is reached, the segment has no dot and is not split off.
				If strSelectedChar = "." Then
					blnCheckDot = False
				ElseIf strSelectedChar = "\" Or strSelectedChar = "/" Then 
					If blnCheckDot Then
						shtStrIndex2 = 0
					Else
						shtStrIndex2 = Len(strWay) - shtStrIndex
					End If
					Exit For
				End If
			Next shtStrIndex
			
			If shtStrIndex2 > 0 Then
				strWayPart(0) = Left(strWay, shtStrIndex2 - 1)
				strWayPart(1) = Right(strWay, Len(strWay) - shtStrIndex2)
			Else
				strWayPart(0) = strWay
				strWayPart(1) = ""
			End If
		End If
		
		RemoveFileName = CType(strWayPart.Clone(), String())
		
	End Function
	
	
	''' <summary>
	''' Collapses each run of strCharacter to one occurrence. Only the first character of
	''' strCharacter is used, and an empty value means space. Matching is case-insensitive under
	''' Option Compare Text. With blnRemoveOuters, one leading and one trailing occurrence are
	''' dropped; for example, "--a---b-" with "-" gives "a-b".
	''' </summary>
	Public Function RemoveRedundantCharacters(ByVal strText As String, ByVal strCharacter As String, Optional ByRef blnRemoveOuters As Boolean = False) As String

	
		Dim shtStrIndex As Short
		Dim strSelectedChar As String
		Dim blnClearAfterSpace As Boolean
		
		If IsNothing(blnRemoveOuters) Then
			blnRemoveOuters = False
		End If
		
		
		If strCharacter = "" Then
			strCharacter = " "
		ElseIf Len(strCharacter) > 1 Then 
			strCharacter = Left(strCharacter, 1)
		End If
		
		RemoveRedundantCharacters = ""
		
		For shtStrIndex = 1 To Len(strText)
			
			strSelectedChar = Mid(strText, shtStrIndex, 1)
			
			If blnClearAfterSpace And strSelectedChar = strCharacter Then
			Else
				RemoveRedundantCharacters = RemoveRedundantCharacters & strSelectedChar
			End If
			
			If strSelectedChar = strCharacter Then
				blnClearAfterSpace = True
			Else
				blnClearAfterSpace = False
			End If
		Next shtStrIndex
		
		If blnRemoveOuters And Len(RemoveRedundantCharacters) > 0 Then
			If Left(RemoveRedundantCharacters, 1) = strCharacter Then
				RemoveRedundantCharacters = Right(RemoveRedundantCharacters, Len(RemoveRedundantCharacters) - 1)
			End If
			If Right(RemoveRedundantCharacters, 1) = strCharacter Then
				RemoveRedundantCharacters = Left(RemoveRedundantCharacters, Len(RemoveRedundantCharacters) - 1)
			End If
		End If
	End Function
	
	''' <summary>
	''' Trims the text, then collapses runs of spaces to one. Tabs are left alone.
	''' </summary>
	Public Function RemoveRedundantSpaces(ByVal strText As String) As String
		
		Dim shtStrIndex As Short
		Dim strSelectedChar As String
		Dim blnClearAfterSpace As Boolean
		RemoveRedundantSpaces = ""
		strText = Trim(strText)
		
		For shtStrIndex = 1 To Len(strText)
			
			strSelectedChar = Mid(strText, shtStrIndex, 1)
			
			If blnClearAfterSpace And Asc(strSelectedChar) = 32 Then
			Else
				RemoveRedundantSpaces = RemoveRedundantSpaces & strSelectedChar
			End If
			
			If Asc(strSelectedChar) = 32 Then
				blnClearAfterSpace = True
			Else
				blnClearAfterSpace = False
			End If
		Next shtStrIndex
		
	End Function
	
	
	''' <summary>
	''' CR+LF pairs are removed before lone LFs, so a lone CR remains.
	''' </summary>
	Public Function RemoveAllWhiteChars(ByRef strText As String) As String
		RemoveAllWhiteChars = Replace(Replace(Replace(Replace(strText, " ", "", 1, - 1, CompareMethod.Text), vbNewLine, "", 1, - 1, CompareMethod.Text), vbLf, "", 1, - 1, CompareMethod.Text), vbTab, "", 1, - 1, CompareMethod.Text)
	End Function
	
	''' <summary>
	''' Split with a limit of 3 leaves everything after the second slash in part 2; for example,
	''' "/root/a/b" gives "/a/b". For "/root" there is no part 2, so the error is skipped and the
	''' result stays Nothing. A relative "a/b/c" loses two steps and gives "/c".
	''' </summary>
	Public Function RemoveFirstAbsXPathStep(ByRef strXPath As String) As String

		Dim strParts() As String
		strParts = Split(strXPath, "/", 3, CompareMethod.Text)
		On Error Resume Next
		RemoveFirstAbsXPathStep = "/" & strParts(2)
		On Error GoTo 0
		
	End Function
	
	''' <summary>
	''' A count of zero or less returns "".
	''' </summary>
	Public Function RepeatString(ByRef strString As String, ByRef intNumber As Short) As String

		Dim shtIndex As Short
		RepeatString = ""
		
		For shtIndex = 1 To intNumber
			RepeatString = RepeatString & strString
		Next shtIndex
	End Function
#End Region 'LOADING DOMs
End Class
