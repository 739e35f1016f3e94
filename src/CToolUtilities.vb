' Gathers general helpers for an XML-driven tool. They build and query MSXML DOM elements and
' attributes, parse text into numbers, dates and booleans, compute the next date of a recurring
' schedule, apply XSLT stylesheets, handle files and folders, and send save-document requests to a
' server in batches. Most methods are independent, but the converters feed one another: attribute
' readers go through GetAttribute, numeric parsers filter through SelectOnlyDigits, and the
' recurrence functions use GetWeekDayNoByDayName, IsBetween and ConvArrItmToInt. The only shared
' state is mobjError, which failing methods fill instead of raising and callers read through
' Error_Renamed. Option Compare Text makes every string = and Select Case match in the class
' ignore case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports MSXML2

Friend Class CToolUtilities
	
	''' <summary>
	''' Holds the details of the last failure recorded by SetElement, SaveDOM, MakeFolderWay,
	''' ApplyTemplate or MakeError. Nothing here clears it, so after a later success it still holds
	''' the older details.
	''' </summary>
	Private mobjError As CError
	
	Public Sub New()
		MyBase.New()
		mobjError = New CError
	End Sub
	
	''' <summary>
	''' Walks an absolute slash path from the document root and creates each missing step, then
	''' optionally sets the element's text and one attribute. For "/root/a/b" it makes a root named
	''' root if the document is empty, then finds or appends child a and then b, and returns b. On
	''' failure it returns Nothing and records error 85.
	''' </summary>
	Public Function SetElement(ByRef objDom As DOMDocument60, ByRef strPath As String, Optional ByRef strValue As String = "", Optional ByRef strAttribute As String = "", Optional ByRef strAttValue As String = "") As IXMLDOMElement
		
		Dim objElm As IXMLDOMElement
		Dim objUsElm As IXMLDOMElement
		Dim strToks() As String
		Dim strDescr As String
		Dim intStp As Short
		Dim intC As Short
		Dim blnAdd As Boolean
		
		If strPath = "" Then Exit Function
		
		On Error GoTo ErrHand
		
		' The leading slash makes token 0 empty, so token 1 names the root and the child steps
		' start at index 2. A path without a slash gives a single token and the function returns
		' Nothing.
		strToks = Split(strPath, "/")
		If UBound(strToks) < 1 Then Exit Function
		' The root is created only for an empty document. An existing root is used whatever its
		' name, so token 1 is never compared with it.
		If objDom.documentElement Is Nothing Then
			objDom.appendChild(objDom.createElement(strToks(1)))
		End If
		objElm = objDom.documentElement
		
		For intStp = 2 To UBound(strToks)
			' Each step is evaluated as an XPath expression relative to the current element, so a
			' step such as item[2] selects by position. blnAdd keeps its default False, so
			' InsertElm reuses a matching child before appending a new one.
			objUsElm = objElm.selectSingleNode(strToks(intStp))
			If objUsElm Is Nothing Then
				objUsElm = InsertElm(objElm, strToks(intStp), blnAdd)
			End If
			objElm = objUsElm
		Next intStp
		
		' An empty strValue leaves any existing text untouched, so this method cannot clear an
		' element's text.
		If strValue <> "" Then
			objElm.text = strValue
		End If
		If strAttribute <> "" Then
			Call objElm.setAttribute(strAttribute, strAttValue)
		End If
		
		SetElement = objElm
		On Error GoTo 0
		Exit Function
		
' Any DOM or XPath error lands here; the function then returns Nothing. strDescr gets the fallback
' text only when the raised error carries no description of its own.
ErrHand: 
		If Err.Description = "" Then strDescr = ftLang("CUtils", 1, 4, 1)
		With mobjError
			.ClassName = "CToolUtilities"
			.Description = ftLang("CUtils", 1, 5, 1) & strPath & ftLang("CUtils", 1, 5, 2) & Err.Description & strDescr
			.ProcedureName = "SetElement"
			.Number = 85
		End With
		On Error GoTo 0
		
	End Function
	
	''' <summary>
	''' Converts "h:m:s" text into total seconds. For "01:02:03" the result is 1*3600 + 2*60 + 3 =
	''' 3723. Empty input returns 0; input with fewer than three colon-separated parts fails on the
	''' missing index.
	''' </summary>
	Public Function CToSec(ByRef strTime As String) As Integer
		
		Dim strToks() As String
		
		If strTime = "" Then Exit Function
		
		strToks = Split(strTime, ":")
		
		' Prefixing "0" lets an empty or blank part count as zero, because CInt("0") is 0 and
		' CInt("0" & "5") is 5.
		CToSec = CInt("0" & Trim(strToks(0))) * 3600
		CToSec = CToSec + CInt("0" & Trim(strToks(1))) * 60
		CToSec = CToSec + CInt("0" & Trim(strToks(2)))
		
	End Function
	
	''' <summary>
	''' Builds an SQL-style BETWEEN fragment covering the whole month of dteOf, quoted as
	''' 'yyyy-MM-01' AND 'yyyy-MM-dd'. For any day in a 30-day month the second date ends in -30.
	''' </summary>
	Public Function GetMonthRange(ByRef dteOf As Date) As String
		
		Dim strE As String
		Dim strSt As String
		
		strSt = CStr(Year(DateAdd(Microsoft.VisualBasic.DateInterval.Month, 1, dteOf))) & "-" & CStr(Month(DateAdd(Microsoft.VisualBasic.DateInterval.Month, 1, dteOf))) & "-01"
		' The last day is derived by building the first day of the following month, subtracting
		' one OLE day and keeping its day number padded to two digits, so 9 would become "09".
		' This depends on ConvStrToDte parsing the "yyyy-M-01" text.
		strE = VB.Right("00" & CStr(DateAndTime.Day(System.DateTime.FromOADate(ConvStrToDte(strSt).ToOADate - 1))), 2)
		GetMonthRange = "'" & Format(dteOf, "yyyy-MM") & "-01' AND '" & Format(dteOf, "yyyy-MM") & "-" & strE & "'"
		
	End Function
	
	''' <summary>
	''' Dispatches to the unit-specific calculators. strUnit is matched case-insensitively, and a
	''' period of zero or less becomes 1. Because intPeriod is ByRef, the caller's variable is
	''' changed to 1 as well.
	''' </summary>
	Public Function GetNextDate(ByRef strUnit As String, ByRef dteLastDate As Date, Optional ByRef intPeriod As Short = 0, Optional ByRef strWeekDays As String = "", Optional ByRef strMonthDays As String = "", Optional ByRef strYearMonths As String = "") As Date
		
		If intPeriod <= 0 Then intPeriod = 1
		
		Select Case strUnit
			Case "day"
				GetNextDate = GetNextUnitDay(dteLastDate, intPeriod)
			Case "week"
				GetNextDate = GetNextUnitWeek(dteLastDate, intPeriod, strWeekDays)
			Case "month"
				GetNextDate = GetNextUnitMonth(dteLastDate, intPeriod, strMonthDays)
			Case "year"
				GetNextDate = GetNextUnitYear(dteLastDate, intPeriod, strYearMonths)
			' Any unrecognised unit is treated as a plain step of intPeriod days.
			Case Else
				GetNextDate = System.DateTime.FromOADate(dteLastDate.ToOADate + intPeriod)
		End Select
		
	End Function
	
	''' <summary>
	''' Appends an element under the root of objJoinDoc, which must already have a root element.
	''' Without cloning, DOM appendChild moves the node out of its current parent; with blnCloneNd a
	''' deep copy is appended and the source stays intact.
	''' </summary>
	Public Sub AppendPart(ByRef objPartElm As IXMLDOMElement, ByRef objJoinDoc As DOMDocument60, Optional ByRef blnCloneNd As Boolean = False)
		
		If objPartElm Is Nothing Then Exit Sub
		If objJoinDoc Is Nothing Then Exit Sub
		
		If blnCloneNd Then
			objJoinDoc.documentElement.appendChild(objPartElm.cloneNode(True))
		Else
			objJoinDoc.documentElement.appendChild(objPartElm)
		End If
		
	End Sub
	
	''' <summary>
	''' Adds intPeriod whole days through the OLE date number, which keeps the time of day.
	''' </summary>
	Public Function GetNextUnitDay(ByRef dteLastDate As Date, ByRef intPeriod As Short) As Date
		
		GetNextUnitDay = System.DateTime.FromOADate(dteLastDate.ToOADate + intPeriod)
		
	End Function
	
	''' <summary>
	''' Returns the next scheduled weekday after dteLastDate. strWeekDays is a comma list of day
	''' names in ascending Monday-based order, e.g. "mo,we,fr". From a Tuesday it returns the
	''' Wednesday of the same week. From a Friday it jumps intPeriod weeks ahead and steps back to
	''' that week's Monday.
	''' </summary>
	Public Function GetNextUnitWeek(ByRef dteLastDate As Date, ByRef intPeriod As Short, ByRef strWeekDays As String) As Date
		
		Dim strToks() As String
		Dim intD As Short
		
		' The appended space makes Split return at least one token even for an empty list. The
		' extra space only pads the last token, and GetWeekDayNoByDayName trims it away.
		strToks = Split(strWeekDays & " ", ",")
		
		' An empty list, or one whose first name is not recognised (number 0), falls back to
		' adding 7 * intPeriod days.
		If GetWeekDayNoByDayName(strToks(0)) = 0 Then
			GetNextUnitWeek = System.DateTime.FromOADate(dteLastDate.ToOADate + 7 * intPeriod)
		Else
			' The first listed day later in the week than the last date wins, so the list must be
			' in ascending order. Unrecognised names give 0 and are never later. Monday is 1 and
			' Sunday is 7.
			For intD = 0 To UBound(strToks)
				If Weekday(dteLastDate, Microsoft.VisualBasic.FirstDayOfWeek.Monday) < GetWeekDayNoByDayName(strToks(intD)) Then
					GetNextUnitWeek = System.DateTime.FromOADate(dteLastDate.ToOADate + GetWeekDayNoByDayName(strToks(intD)) - Weekday(dteLastDate, Microsoft.VisualBasic.FirstDayOfWeek.Monday))
					Exit Function
				End If
			Next intD
			
			' No later day remains this week. After jumping intPeriod weeks, the date is moved
			' back to the first listed day when that day is earlier in the week. Example: from a
			' Friday (5) with first day mo (1), it moves back 4 days.
			GetNextUnitWeek = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, intPeriod, dteLastDate)
			If Weekday(GetNextUnitWeek, Microsoft.VisualBasic.FirstDayOfWeek.Monday) > GetWeekDayNoByDayName(strToks(0)) Then
				GetNextUnitWeek = System.DateTime.FromOADate(GetNextUnitWeek.ToOADate + (GetWeekDayNoByDayName(strToks(0)) - Weekday(GetNextUnitWeek, Microsoft.VisualBasic.FirstDayOfWeek.Monday)))
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Returns the next listed day of the month after dteLastDate. strMonthDays is an ascending
	''' comma list such as "10,25". From day 12 it adds 13 days to reach day 25. From day 28 it
	''' moves one period of months forward and then back to day 10.
	''' </summary>
	Public Function GetNextUnitMonth(ByRef dteLastDate As Date, ByRef intPeriod As Short, ByRef strMonthDays As String) As Date
		
		Dim strToks() As String
		Dim intD As Short
		
		strToks = Split(strMonthDays & " ", ",")
		
		' If the first token is not a day number between 1 and 31, the schedule ignores day lists
		' and simply adds intPeriod months.
		If IsBetween(ConvStrToLng(strToks(0)), 1, 31) = False Then
			GetNextUnitMonth = DateAdd(Microsoft.VisualBasic.DateInterval.Month, intPeriod, dteLastDate)
		Else
			
			For intD = 0 To UBound(strToks)
				' A candidate is accepted only if it stays in the same month. A listed day the
				' month lacks (31 in a 30-day month) rolls into the next month and is skipped.
				' Non-numeric tokens convert to 0 and never qualify.
				If DateAndTime.Day(dteLastDate) < ConvArrItmToInt(strToks, intD) Then
					GetNextUnitMonth = System.DateTime.FromOADate(dteLastDate.ToOADate + ConvArrItmToInt(strToks, intD) - DateAndTime.Day(dteLastDate))
					If Month(GetNextUnitMonth) = Month(dteLastDate) Then Exit Function
				End If
			Next intD
			
			' DateAdd clamps to the target month's length. Only a resulting day greater than the
			' first listed day is pulled back to it; a smaller day is left unchanged.
			GetNextUnitMonth = DateAdd(Microsoft.VisualBasic.DateInterval.Month, intPeriod, dteLastDate)
			If DateAndTime.Day(GetNextUnitMonth) > ConvArrItmToInt(strToks, 0) Then
				GetNextUnitMonth = System.DateTime.FromOADate(GetNextUnitMonth.ToOADate + (ConvArrItmToInt(strToks, 0) - DateAndTime.Day(GetNextUnitMonth)))
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Same scheme as GetNextUnitMonth, for months of the year. With "3,9" and last month 5, the
	''' date moves 4 months to month 9. From month 11 it moves intPeriod years ahead and then back 8
	''' months to month 3. The day of month is kept, subject to DateAdd clamping.
	''' </summary>
	Public Function GetNextUnitYear(ByRef dteLastDate As Date, ByRef intPeriod As Short, ByRef strYearMonths As String) As Date
		
		Dim strToks() As String
		Dim intD As Short
		
		strToks = Split(strYearMonths & " ", ",")
		
		If IsBetween(ConvStrToLng(strToks(0)), 1, 12) = False Then
			GetNextUnitYear = DateAdd(Microsoft.VisualBasic.DateInterval.Year, intPeriod, dteLastDate)
		Else
			
			For intD = 0 To UBound(strToks)
				If Month(dteLastDate) < ConvArrItmToInt(strToks, intD) Then
					GetNextUnitYear = DateAdd(Microsoft.VisualBasic.DateInterval.Month, ConvArrItmToInt(strToks, intD) - Month(dteLastDate), dteLastDate)
					' Adding months can cross into the next year only through an odd token order,
					' and such a candidate is rejected here.
					If Year(GetNextUnitYear) = Year(dteLastDate) Then Exit Function
				End If
			Next intD
			
			GetNextUnitYear = DateAdd(Microsoft.VisualBasic.DateInterval.Year, intPeriod, dteLastDate)
			If Month(GetNextUnitYear) > ConvArrItmToInt(strToks, 0) Then
				GetNextUnitYear = DateAdd(DateInterval.Month, ConvArrItmToInt(strToks, 0) - Month(GetNextUnitYear), GetNextUnitYear)
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Maps a day name to a Monday-based number from 1 to 7 using only its first two letters after
	''' trimming. English abbreviations are accepted alongside the localized texts from ftLang. Any
	''' unmatched name returns 0, which callers treat as no valid day.
	''' </summary>
	Public Function GetWeekDayNoByDayName(ByRef strName As String) As Short
		
		Dim strLCName As String
		
		strLCName = LCase(VB.Left(Trim(strName), 2))
		
		Select Case strLCName
			Case ftLang("CUtils", 1, 6, 1), "mo"
				GetWeekDayNoByDayName = 1
			Case ftLang("CUtils", 1, 7, 1), ftLang("CUtils", 1, 7, 2), "tu"
				GetWeekDayNoByDayName = 2
			Case ftLang("CUtils", 1, 8, 1), "we"
				GetWeekDayNoByDayName = 3
			Case ftLang("CUtils", 1, 9, 1), ftLang("CUtils", 1, 9, 2), "th"
				GetWeekDayNoByDayName = 4
			Case ftLang("CUtils", 2, 1, 1), ftLang("CUtils", 2, 1, 2), "fr"
				GetWeekDayNoByDayName = 5
			Case ftLang("CUtils", 2, 2, 1), "sa"
				GetWeekDayNoByDayName = 6
			Case ftLang("CUtils", 2, 3, 1), "su"
				GetWeekDayNoByDayName = 7
		End Select
		
	End Function
	
	''' <summary>
	''' Inclusive range test: 1 and 31 both count as inside 1..31.
	''' </summary>
	Public Function IsBetween(ByRef lngWhat As Integer, ByRef lngFrom As Integer, ByRef lngTo As Integer) As Boolean
		
		If lngWhat >= lngFrom And lngWhat <= lngTo Then IsBetween = True
		
	End Function
	
	''' <summary>
	''' Returns the text after the last slash, e.g. "a/b/c" gives "c". A trailing slash gives "",
	''' and text without a slash is returned whole.
	''' </summary>
	Public Function GetLastStep(ByRef strRef As String) As String
		
		Dim strToks() As String
		
		GetLastStep = ""
		If strRef = "" Then Exit Function
		strToks = Split(strRef, "/")
		
		GetLastStep = strToks(UBound(strToks))
		
	End Function
	
	''' <summary>
	''' Always appends a new child and never reuses an existing one. The child is marked
	''' changed="true". change-key="true" is added when either the fdk or the fsk value is
	''' non-empty.
	''' </summary>
	Public Function InsertChangedElem(ByRef objAreaElm As IXMLDOMElement, ByRef strName As String, ByRef strValue As String, Optional ByRef strFdk As String = "", Optional ByRef strFsk As String = "") As IXMLDOMElement
		
		InsertChangedElem = CType(objAreaElm.appendChild(objAreaElm.ownerDocument.createElement(strName)), IXMLDOMElement)
		InsertChangedElem.text = strValue
		Call InsertChangedElem.setAttribute("changed", "true")
		If Len(strFdk) > 0 Then
			Call InsertChangedElem.setAttribute("fdk", strFdk)
			Call InsertChangedElem.setAttribute("change-key", "true")
		End If
		If Len(strFsk) > 0 Then
			Call InsertChangedElem.setAttribute("fsk", strFsk)
			Call InsertChangedElem.setAttribute("change-key", "true")
		End If
		
	End Function
	
	''' <summary>
	''' Returns a child element of objToElm with the given name, creating it when needed. Nothing,
	''' DBNull or non-element parents give Nothing.
	''' </summary>
	Public Function InsertElm(ByRef objToElm As IXMLDOMElement, ByRef strChildElmName As String, Optional ByRef blnDuplicity As Boolean = False) As IXMLDOMElement
		
		InsertElm = Nothing
		If objToElm Is Nothing Then Exit Function
		If IsDbNull(objToElm) Then Exit Function
		If objToElm.nodeType <> DOMNodeType.NODE_ELEMENT Then Exit Function
		
		' Without blnDuplicity the name is first tried as a relative XPath and the first match is
		' reused. With blnDuplicity a new element is always appended, even when one already
		' exists.
		If Not blnDuplicity Then InsertElm = CType(objToElm.selectSingleNode(strChildElmName), IXMLDOMElement)
		If InsertElm Is Nothing Then
			InsertElm = CType(objToElm.appendChild(objToElm.ownerDocument.createElement(strChildElmName)), IXMLDOMElement)
		End If
		
	End Function
	
	''' <summary>
	''' True only for a real element that carries a non-blank attribute name with an attribute node
	''' present. An attribute with an empty value still counts as present.
	''' </summary>
	Public Function HasAttribute(ByRef objNode As IXMLDOMElement, ByRef strAttrName As String) As Boolean
		
		Dim objAt As IXMLDOMNode
		
		If objNode Is Nothing Then Exit Function
		If IsDbNull(objNode) Then Exit Function
		If objNode.nodeType <> DOMNodeType.NODE_ELEMENT Then Exit Function
		If Trim(strAttrName) = "" Then Exit Function
		
		objAt = objNode.getAttributeNode(strAttrName)
		If objAt Is Nothing Then Exit Function
		If IsDbNull(objAt) Then Exit Function
		
		HasAttribute = True
		
	End Function
	
	''' <summary>
	''' Turns free text into a lowercase name made of ASCII letters, digits and underscores, as far
	''' as the replaced characters go. "Price (net)" becomes "price__net_", or "price_net_" when
	''' double underscores are collapsed.
	''' </summary>
	Public Function ConvertToQName(ByRef strExpression As String, Optional ByRef blnRemoveDoubleUndscrs As Boolean = False) As String
		
		Dim strNameDescr As String
		
		strNameDescr = Trim(strExpression)
		ConvertToQName = RemoveDiacritic(strNameDescr)
		
		ConvertToQName = Replace(ConvertToQName, ".", "_")
		ConvertToQName = Replace(ConvertToQName, ",", "_")
		ConvertToQName = Replace(ConvertToQName, "-", "_")
		ConvertToQName = Replace(ConvertToQName, "/", "_")
		ConvertToQName = Replace(ConvertToQName, "(", "_")
		ConvertToQName = Replace(ConvertToQName, ")", "_")
		
		' Each pass shortens a run of n underscores to ceil(n/2). Three passes reduce runs of up
		' to 8 to one underscore, while a run of 9 ends as 2.
		If blnRemoveDoubleUndscrs Then
			ConvertToQName = Replace(ConvertToQName, "__", "_")
			ConvertToQName = Replace(ConvertToQName, "__", "_")
			ConvertToQName = Replace(ConvertToQName, "__", "_")
		End If
		
	End Function
	
	''' <summary>
	''' Lowercases first, so only the lowercase accented letters need mapping. Spaces and hyphens
	''' become underscores, while dots and commas are dropped.
	''' </summary>
	Public Function RemoveDiacritic(ByRef strExpression As String) As String
		
		RemoveDiacritic = LCase(strExpression)
		RemoveDiacritic = Replace(RemoveDiacritic, "ě", "e")
		RemoveDiacritic = Replace(RemoveDiacritic, "š", "s")
		RemoveDiacritic = Replace(RemoveDiacritic, "č", "c")
		RemoveDiacritic = Replace(RemoveDiacritic, "ř", "r")
		RemoveDiacritic = Replace(RemoveDiacritic, "ž", "z")
		RemoveDiacritic = Replace(RemoveDiacritic, "ý", "y")
		RemoveDiacritic = Replace(RemoveDiacritic, "á", "a")
		RemoveDiacritic = Replace(RemoveDiacritic, "í", "i")
		RemoveDiacritic = Replace(RemoveDiacritic, "é", "e")
		RemoveDiacritic = Replace(RemoveDiacritic, "ú", "u")
		RemoveDiacritic = Replace(RemoveDiacritic, "ů", "u")
		RemoveDiacritic = Replace(RemoveDiacritic, "ď", "d")
		RemoveDiacritic = Replace(RemoveDiacritic, "ť", "t")
		RemoveDiacritic = Replace(RemoveDiacritic, "ň", "n")
		RemoveDiacritic = Replace(RemoveDiacritic, "ľ", "l")
		RemoveDiacritic = Replace(RemoveDiacritic, "ó", "o")
		RemoveDiacritic = Replace(RemoveDiacritic, " ", "_")
		RemoveDiacritic = Replace(RemoveDiacritic, "-", "_")
		RemoveDiacritic = Replace(RemoveDiacritic, ".", "")
		RemoveDiacritic = Replace(RemoveDiacritic, ",", "")
		
	End Function
	
	''' <summary>
	''' Sets the attribute only on a real element and silently ignores Nothing, DBNull or other node
	''' types.
	''' </summary>
	Public Sub SetAttribute(ByRef objNode As MSXML2.IXMLDOMElement, ByRef strAttrName As String, ByRef strAttrValue As String)
		
		If objNode Is Nothing Then Exit Sub
		If IsDbNull(objNode) Then Exit Sub
		If objNode.nodeType <> MSXML2.DOMNodeType.NODE_ELEMENT Then Exit Sub
		
		objNode.setAttribute(strAttrName, strAttrValue)
		
	End Sub
	
	''' <summary>
	''' Returns the attribute text, or "" when the element or attribute is missing. Callers cannot
	''' tell a missing attribute from an empty one.
	''' </summary>
	Public Function GetAttribute(ByRef objNode As MSXML2.IXMLDOMElement, ByRef strAttrName As String) As String
		
		Dim objAt As MSXML2.IXMLDOMNode
		
		GetAttribute = ""
		
		If objNode Is Nothing Then Exit Function
		If IsDbNull(objNode) Then Exit Function
		If objNode.nodeType <> MSXML2.DOMNodeType.NODE_ELEMENT Then Exit Function
		
		objAt = objNode.getAttributeNode(strAttrName)
		If objAt Is Nothing Then Exit Function
		If IsDbNull(objAt) Then Exit Function
		
		GetAttribute = objAt.text
		
	End Function
	
	''' <summary>
	''' Normalises a loose boolean attribute into the strings "true" or "false". A missing attribute
	''' reads as "" and so gives "false".
	''' </summary>
	Public Function GetBoolAttr(ByRef objElm As MSXML2.IXMLDOMElement, ByRef strAttrName As String) As String
		
		Dim strValue As String
		
		strValue = GetAttribute(objElm, strAttrName)
		
		Select Case LCase(strValue)
			Case "true", "1", "yes", ftLang("CUtils", 2, 4, 1), ftLang("CUtils", 2, 4, 2)
				GetBoolAttr = "true"
			Case Else
				GetBoolAttr = "false"
		End Select
		
		
	End Function
	
	''' <summary>
	''' strChdName is a relative XPath, so it can reach deeper nodes or attributes as well as direct
	''' children. No match gives "".
	''' </summary>
	Public Function GetChildNdText(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strChdName As String) As String
		
		Dim objND As MSXML2.IXMLDOMNode
		
		GetChildNdText = ""
		
		If objParNd Is Nothing Then Exit Function
		If IsDbNull(objParNd) Then Exit Function
		If objParNd.nodeType <> MSXML2.DOMNodeType.NODE_ELEMENT Then Exit Function
		
		objND = objParNd.selectSingleNode(strChdName)
		If objND Is Nothing Then Exit Function
		If IsDbNull(objND) Then Exit Function
		
		GetChildNdText = objND.text
		
	End Function
	
	''' <summary>
	''' Writes the attribute, or removes it when the value is empty, or "false" with blnIgnoreFalse
	''' set. This keeps documents free of attributes that only repeat a default.
	''' </summary>
	Public Sub SetFullAttribute(ByRef objElem As IXMLDOMElement, ByRef strName As String, ByRef strValue As String, Optional ByRef blnIgnoreFalse As Boolean = False, Optional ByRef blnNotRemoveEmpty As Boolean = False)
		
		If objElem Is Nothing Then Exit Sub
		If strValue = "" Or ((LCase(strValue) = "false") And blnIgnoreFalse = True) Then
			' MSXML getAttribute returns null for a missing attribute, so removal is attempted
			' only when one exists. blnNotRemoveEmpty keeps an existing attribute unchanged
			' instead of deleting it.
			If Not IsDbNull(objElem.getAttribute(strName)) And Not blnNotRemoveEmpty Then Call objElem.removeAttribute(strName)
		Else
			Call objElem.setAttribute(strName, strValue)
		End If
		
	End Sub
	
	''' <summary>
	''' The "./" prefix limits the search to the current element's context. A missing child is
	''' appended under that name before its text is replaced.
	''' </summary>
	Public Sub SetChildNdText(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strChdName As String, ByRef strText As String)
		
		Dim objND As MSXML2.IXMLDOMElement
		
		If objParNd Is Nothing Then Exit Sub
		
		objND = CType(objParNd.selectSingleNode("./" & strChdName), MSXML2.IXMLDOMElement)
		If objND Is Nothing Then objND = CType(objParNd.appendChild(objParNd.ownerDocument.createElement(strChdName)), MSXML2.IXMLDOMElement)
		objND.text = strText
		
	End Sub
	
	''' <summary>
	''' Reads an attribute of the node that strChdRef selects relative to the parent, returning ""
	''' whenever the parent, the node or the attribute is missing.
	''' </summary>
	Public Function GetChildAttribute(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strChdRef As String, ByRef strAttrName As String) As String
		
		Dim objChNd As MSXML2.IXMLDOMElement
		
		GetChildAttribute = ""
		If objParNd Is Nothing Then Exit Function
		If IsDbNull(objParNd) Then Exit Function
		If objParNd.nodeType <> MSXML2.DOMNodeType.NODE_ELEMENT Then Exit Function
		
		objChNd = CType(objParNd.selectSingleNode(strChdRef), MSXML2.IXMLDOMElement)
		If objChNd Is Nothing Then Exit Function
		If IsDbNull(objChNd) Then Exit Function
		
		GetChildAttribute = GetAttribute(objChNd, strAttrName)
		
	End Function
	
	''' <summary>
	''' Sets an attribute on an existing selected child only; unlike SetChildNdText it never creates
	''' the child.
	''' </summary>
	Public Sub SetChildAttribute(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strChdRef As String, ByRef strAttrName As String, ByRef strAttrValue As String)
		
		Dim objChNd As MSXML2.IXMLDOMElement
		
		If objParNd Is Nothing Then Exit Sub
		If IsDbNull(objParNd) Then Exit Sub
		If objParNd.nodeType <> MSXML2.DOMNodeType.NODE_ELEMENT Then Exit Sub
		
		objChNd = CType(objParNd.selectSingleNode(strChdRef), MSXML2.IXMLDOMElement)
		If objChNd Is Nothing Then Exit Sub
		If IsDbNull(objChNd) Then Exit Sub
		
		objChNd.setAttribute(strAttrName, strAttrValue)
		
	End Sub
	
	''' <summary>
	''' Overrides a top-level xsl:variable or xsl:param of a stylesheet. It can optionally create
	''' the variable when it is missing.
	''' </summary>
	Public Sub SetXsltVar(ByRef objStyleDom As DOMDocument60, ByRef strVarName As String, ByRef strValue As String, Optional ByRef blnSkipAppostrofes As Boolean = False, Optional ByRef blnAddIfMissing As Boolean = False)
		
		Dim objVarElm As IXMLDOMElement
		
		If strVarName = "" Then Exit Sub
		If objStyleDom Is Nothing Then Exit Sub
		If objStyleDom.documentElement Is Nothing Then Exit Sub
		
		objVarElm = CType(objStyleDom.selectSingleNode("/*/*[(local-name()='variable' or local-name()='param') and @name='" & strVarName & "']"), IXMLDOMElement)
		If objVarElm Is Nothing Then
			If Not blnAddIfMissing Then Exit Sub
			objVarElm = rpU.InsertElm((objStyleDom.documentElement), "xsl:variable", False, Nothing, "", False)
			Call objVarElm.setAttribute("name", strVarName)
		End If
		
		' By default the value is wrapped in apostrophes so select holds an XPath string literal:
		' abc becomes 'abc'. With blnSkipAppostrofes the value is an XPath expression, so 5 stays
		' a number.
		Call objVarElm.setAttribute("select", VB.IIf(blnSkipAppostrofes, "", "'") + strValue + VB.IIf(blnSkipAppostrofes, "", "'"))
		
	End Sub
	
	''' <summary>
	''' Lists the names in a folder that match strMask, or all names when the mask is "*.*". The
	''' names are joined with "/" and split again into an array, which works because "/" cannot
	''' occur in a file name.
	''' </summary>
	Public Function MakeFolderContList(ByRef strFolder As String, Optional ByRef blnDirectoriesOnly As Boolean = False, Optional ByRef strMask As String = "") As String()
		
		Dim strActItm As String
		Dim strDelim As String
		Dim strList As String
		
		strDelim = ""
		strList = ""
		If strMask = "" Then strMask = "*.*"
		
		strActItm = Dir(strFolder & "\" & strMask, VB.IIf(blnDirectoriesOnly, FileAttribute.Directory, FileAttribute.Normal))
		
		If blnDirectoriesOnly Then
			' Only the leading "." and ".." entries are skipped, as Dir returns them first.
			Do While strActItm = "." Or strActItm = ".."
				strActItm = Dir()
			Loop 
		End If
		
		Do While strActItm <> ""
			' With the directory attribute Dir also returns plain files, so each name is checked.
			' The check needs attributes exactly equal to Directory, so a folder with any extra
			' flag, such as hidden, is left out.
			If (blnDirectoriesOnly And GetAttr(strFolder & "\" & strActItm) = FileAttribute.Directory) Or blnDirectoriesOnly = False Then
				strList = strList & strDelim & strActItm
				strDelim = "/"
			End If
			strActItm = Dir()
		Loop 
		
		MakeFolderContList = Split(strList, "/")
		
	End Function
	
	''' <summary>
	''' Transforms objOnNode with a stylesheet and returns the result as a new DOM. The stylesheet
	''' comes from objStyleDom when given, from CdatTlsXML for a "type:&lt;name&gt;" reference, or
	''' else from a file path or URL. strVars overrides top-level variables as
	''' "name:value;name2:value2".
	''' </summary>
	Public Function ApplyTemplate(ByRef objOnNode As IXMLDOMElement, ByRef strStyleDestinOrType As String, Optional ByRef strVars As String = "", Optional ByRef blnTreatException As Boolean = False, Optional ByRef strRoleSF As String = "", Optional ByRef strDcName As String = "", Optional ByRef lngNumber As Integer = 0, Optional ByRef strSpecName As String = "", Optional ByRef blnDoNotInsertApposs As Boolean = False, Optional ByRef objStyleDom As DOMDocument60 = Nothing) As DOMDocument60
		
		Dim strVariables() As String
		Dim strTempl As String
		Dim intD As Short
		Dim intV As Short
		Dim objBuilder As CdatTlsXML
		Dim strErruMsg As String
		Dim blnDo1 As Boolean
		
		If strVars Is Nothing Then strVars = ""
		If IsNothing(objStyleDom) Then objStyleDom = Nothing
		
		' A supplied stylesheet DOM is used as it is, so the two loading branches below are
		' skipped.
		If Not objStyleDom Is Nothing Then
		ElseIf Left(strStyleDestinOrType, 5) = "type:" Then
			objBuilder = New CdatTlsXML
			strTempl = rpU.SubstrAfter(strStyleDestinOrType, ":")
			' On a load failure the builder's error is copied into mobjError. Without
			' blnTreatException it is raised as error 258; in both cases the function returns
			' Nothing.
			If Not objBuilder.Load(strTempl, strRoleSF, strDcName, lngNumber, strSpecName, False) Then
				Call mobjError.AdoptContent(objBuilder.Error_Renamed)
				mobjError.Description = ftLang("CUtils", 2, 5, 1) & mobjError.Description
				If Not blnTreatException Then
					Err.Raise(258, "ApplyTemplate", mobjError.Description)
				End If
				Exit Function
			End If
			objStyleDom = objBuilder.DOM
		Else
			objStyleDom = New DOMDocument60
			' A stylesheet that fails to parse is reported with the parser's reason, line, column
			' and source text. MakeError raises it unless blnTreatException is set, and the
			' function returns Nothing.
			If Not objStyleDom.load(strStyleDestinOrType) Then
				Call MakeError(ftLang("CUtils", 2, 6, 1) & strStyleDestinOrType & "." & vbCrLf & objStyleDom.parseError.reason & ftLang("CUtils", 2, 6, 2) & CStr(objStyleDom.parseError.line) & ftLang("CUtils", 2, 6, 3) & CStr(objStyleDom.parseError.linepos) & ")" & vbCrLf & objStyleDom.parseError.srcText, "ApplyTemplate", , Not blnTreatException)
				Exit Function
			End If
		End If
		
		' Each pair sets the select attribute of the top-level element whose @name matches. Only
		' the text between the first and second colon is used, so "t:10:30" sets '10'. An unknown
		' name fails because selectSingleNode returns Nothing.
		If strVars <> "" Then
			strVariables = Split(strVars, ";")
			For intD = 0 To UBound(strVariables)
				objStyleDom.selectSingleNode("/*/*[@name='" & Split(strVariables(intD), ":")(0) & "']/@select").text = VB.IIf(blnDoNotInsertApposs, "", "'") & Split(strVariables(intD), ":")(1) & VB.IIf(blnDoNotInsertApposs, "", "'")
			Next intD
		End If
		
		ApplyTemplate = New DOMDocument60
		
		' Externals, document() and script must be enabled on the stylesheet before the transform,
		' or stylesheets that depend on them fail.
		SetDomExternalsPoprs(objStyleDom)
		
		' With blnTreatException a failing transform jumps to ErrHand_2 and is recorded. Otherwise
		' the exception goes straight to the caller.
		If blnTreatException Then
			On Error GoTo ErrHand_2
		End If
		Call objOnNode.transformNodeToObject(objStyleDom, ApplyTemplate)
		If blnTreatException Then
			On Error GoTo 0
		End If
		
		' A transform that runs but yields an unparsable result is reported here, and the result
		' DOM is still returned.
		If ApplyTemplate.parseError.errorCode <> 0 Then
			Call MakeError(ftLang("CUtils", 2, 7, 1) & ApplyTemplate.parseError.reason & "." & vbCrLf & ftLang("CUtils", 2, 7, 2) & CStr(ApplyTemplate.parseError.line) & ftLang("CUtils", 2, 7, 3) & CStr(ApplyTemplate.parseError.linepos) & vbNewLine & ApplyTemplate.parseError.srcText, "ApplyTemplate", , Not blnTreatException)
		End If
		Exit Function
' Reached only when blnTreatException is set. MakeError gets False, so it records the error
' instead of raising it, and the caller receives the empty result DOM.
ErrHand_2: 
		
		strErruMsg = ftLang("CUtils", 2, 8, 1) & strStyleDestinOrType & ". " & Err.Description
		blnDo1 = Not blnTreatException
		Call MakeError(strErruMsg, "ApplyTemplate", , blnDo1)
		
	End Function
	
	''' <summary>
	''' Enables external resolution, the XSLT document() function and script blocks on a DOM. A
	''' Nothing argument is replaced with a new DOM, which is passed back through ByRef.
	''' </summary>
	Public Sub SetDomExternalsPoprs(ByRef objDom As DOMDocument60)
		
		If objDom Is Nothing Then objDom = New DOMDocument60
		objDom.resolveExternals = True
		objDom.setProperty("AllowDocumentFunction", True)
		objDom.setProperty("ResolveExternals", True)
		objDom.setProperty("AllowXsltScript", True)
		
	End Sub
	
	''' <summary>
	''' Prepares a DOM for synchronous loading and XPath queries. It also enables externals unless
	''' blnSkipExternals is set.
	''' </summary>
	Public Sub SetDomPoprs(ByRef objDom As DOMDocument60, Optional ByVal blnSkipExternals As Boolean = False)
		
		If objDom Is Nothing Then objDom = New DOMDocument60
		objDom.async = False
		objDom.setProperty("SelectionLanguage", "XPath")
		If Not blnSkipExternals Then
			Call SetDomExternalsPoprs(objDom)
		End If
		
	End Sub
	
	''' <summary>
	''' Like ApplyTemplate but loads the stylesheet only from a path and returns the transform
	''' output as a string. Load failures always raise error 1, and variables are always quoted as
	''' string literals.
	''' </summary>
	Public Function ApplyTemplateForText(ByRef objOnNode As IXMLDOMElement, ByRef strStyleDestin As String, Optional ByRef strVars As String = "") As String
		
		Dim strVariables() As String
		Dim objStyleDom As DOMDocument60
		Dim intD As Short
		
		objStyleDom = New DOMDocument60
		
		If IsNothing(strVars) Then strVars = ""
		
		If Not objStyleDom.load(strStyleDestin) Then
			Err.Raise(1, "ApplyTemplateForText", ftLang("CUtils", 2, 9, 1) & strStyleDestin & "." & vbCrLf & objStyleDom.parseError.reason & ftLang("CUtils", 2, 9, 2) & CStr(objStyleDom.parseError.line) & ftLang("CUtils", 2, 9, 3) & CStr(objStyleDom.parseError.linepos) & ")" & vbCrLf & objStyleDom.parseError.srcText)
		End If
		
		If strVars <> "" Then
			strVariables = Split(strVars, ";")
			For intD = 0 To UBound(strVariables)
				objStyleDom.selectSingleNode("/*/*[@name='" & Split(strVariables(intD), ":")(0) & "']/@select").text = "'" & Split(strVariables(intD), ":")(1) & "'"
			Next intD
		End If
		
		ApplyTemplateForText = objOnNode.transformNode(objStyleDom)
		' transformNode returns a UTF-16 string, so a generated meta tag declares that charset.
		' Removing it keeps the text from announcing an encoding it will not have once saved
		' elsewhere.
		ApplyTemplateForText = Replace(ApplyTemplateForText, "; charset=UTF-16"">", ">")
		
	End Function
	
	''' <summary>
	''' Keeps digits only and accepts 8 to 10 of them, inserting a slash after the sixth.
	''' "1234567890" becomes "123456/7890". An 8-digit value not starting with 0 gets a leading
	''' zero: "12345678" becomes "012345/678". Any other length returns "".
	''' </summary>
	Public Function MatchPersNo(ByVal strPersNo As String) As String
		
		MatchPersNo = ""
		strPersNo = SelectOnlyDigits(strPersNo)
		
		If Len(strPersNo) < 8 Or Len(strPersNo) > 10 Then Exit Function
		If Len(strPersNo) = 8 And Left(strPersNo, 1) <> "0" Then strPersNo = "0" & strPersNo
		MatchPersNo = Left(strPersNo, 6) & "/" & Mid(strPersNo, 7)
		
		
	End Function
	
	''' <summary>
	''' Joins condition texts with AND and skips the connector when nothing is collected yet. No
	''' parentheses are added, so callers must bracket conditions containing OR.
	''' </summary>
	Public Function AddCondition(ByRef strCurrentConds As String, ByRef strNewCond As String) As String
		
		If strCurrentConds = "" Then
			AddCondition = strNewCond
		Else
			AddCondition = strCurrentConds & " AND " & strNewCond
		End If
		
	End Function
	
	''' <summary>
	''' Uses the late-bound Scripting.FileSystemObject; special folder 0 is the Windows folder.
	''' </summary>
	Public Function GetWindowsWayStr() As String
		
		Dim objTmp As Object
		
		objTmp = VB.CreateObject("Scripting.FileSystemObject")
		GetWindowsWayStr = objTmp.GetSpecialFolder(0).Path
		objTmp = Nothing
		
	End Function
	
	''' <summary>
	''' Saves the DOM to a path or URL and returns True on success. Only with blnTreatException is a
	''' failure caught: it is recorded as error 6 and the function returns False. Otherwise the save
	''' error reaches the caller.
	''' </summary>
	Public Function SaveDOM(ByRef objDom As DOMDocument60, ByRef strDestination As String, Optional ByRef blnTreatException As Boolean = False) As Boolean
		
		If blnTreatException Then
			On Error GoTo ErrHand
		End If
		
		Call objDom.save(strDestination)
		
		If blnTreatException Then
			On Error GoTo 0
		End If
		
		SaveDOM = True
		Exit Function
ErrHand: 
		With mobjError
			.ClassName = "CToolUtilities"
			.Description = ftLang("CUtils", 3, 1, 1) & strDestination & "'. " & objDom.parseError.reason
			.ProcedureName = "SaveDOM"
			.Number = 6
		End With
		
	End Function
	
	''' <summary>
	''' Creates every missing folder along a path and returns True when all levels exist. "C:\a\b\"
	''' is trimmed to "C:\a\b", the drive C: must exist, and then C:\a and C:\a\b are created in
	''' order. A failing MkDir records error 8 and returns False.
	''' </summary>
	Public Function MakeFolderWay(ByVal strFolderWay As String) As Boolean
		
		Dim intFoStp As Short
		Dim strToks() As String
		Dim strActFolder As String
		Dim intS As Short
		
		strFolderWay = Trim(strFolderWay)
		If Right(strFolderWay, 1) = "\" Then strFolderWay = Mid(strFolderWay, 1, Len(strFolderWay) - 1)
		
		strToks = Split(strFolderWay, "\")
		' A UNC path splits as "", "", server, share, ... The share \\server\share must already
		' exist; building starts at \\server, so the share is re-checked but never created.
		If Left(strFolderWay, 2) = "\\" Then
			' if given entirely from \\ folder
			intS = 3
			If Dir("\\" & strToks(2) & "\" & strToks(3), FileAttribute.Directory) = "" Then
				Exit Function
			End If
			strActFolder = "\\" & strToks(2)
		Else
			intS = 1
			If Dir(strToks(0), FileAttribute.Directory) = "" Then
				Exit Function
			End If
			strActFolder = strToks(0)
		End If
		
		' Levels are created top-down, because MkDir cannot create a folder whose parent is
		' missing.
		For intFoStp = intS To UBound(strToks)
			
			strActFolder = strActFolder & "\" & strToks(intFoStp)
			If Dir(strActFolder, FileAttribute.Directory) = "" Then
				On Error GoTo ErrHand
				MkDir(strActFolder)
				On Error GoTo 0
			End If
			
		Next intFoStp
		
		MakeFolderWay = True
		Exit Function
ErrHand: 
		With mobjError
			.ClassName = "CToolUtilities"
			.Description = ftLang("CUtils", 3, 2, 1) & strActFolder & ftLang("CUtils", 3, 2, 2) & strFolderWay & ")." & vbCrLf & ftLang("CUtils", 3, 2, 3) & Err.Description
			.Number = 8
			.ProcedureName = "MakeFolderWay"
		End With
		
	End Function
	
	''' <summary>
	''' Delegates to rpU.PrepareDateStr, which normalises the text that PrepareDate then hands to
	''' CDate.
	''' </summary>
	Public Function PrepareDateStr(ByVal strInValue As String, Optional ByVal blnAddTime As Boolean = False) As String
		Return rpU.PrepareDateStr(strInValue, blnAddTime)
	End Function

	''' <summary>
	''' Returns Nothing, which is the default Date value, when the prepared text is empty. Otherwise
	''' CDate parses it, and a text CDate rejects raises an error.
	''' </summary>
	Public Function PrepareDate(ByVal strInValue As String, Optional ByVal blnAddTime As Boolean = False) As Date
        PrepareDate = Nothing
        strInValue = PrepareDateStr(strInValue, blnAddTime)
        If strInValue = "" Then Exit Function

        PrepareDate = CDate(strInValue)
	End Function
	
	Public Function ConvAttrToInt(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As Short
		
		ConvAttrToInt = ConvStrToInt(GetAttribute(objElm, strAttrName))
		
	End Function
	
	Public Function ConvArrItmToInt(ByRef strArray() As String, ByRef intIndex As Short) As Short
		
		ConvArrItmToInt = ConvStrToInt(strArray(intIndex))
		
	End Function
	
	''' <summary>
	''' Parses lenient integer text into a Short and returns 0 for anything invalid. "1 234,56"
	''' loses its spaces, has its comma turned into a dot, and is cut at the first dot, giving 1234.
	''' </summary>
	Public Function ConvStrToInt(ByVal strValue As String) As Short
		
		Dim strT As String
		Dim intP As Short
		
		ConvStrToInt = 0
		If strValue = "" Then Exit Function
		strValue = Replace(Trim(strValue), " ", "")
		strValue = Replace(strValue, ",", ".")
		
		If strValue = "" Then Exit Function
		
		' Only the part before the first dot survives, so fractions are truncated, not rounded,
		' and ".5" becomes empty and returns 0.
		strValue = Split(strValue, ".", 2)(0)
		
		If strValue = "" Then Exit Function
		
		' Any character dropped by the digit filter, apart from one leading minus, makes the
		' strings differ, so "12a" and "1-2" both return 0.
		strT = SelectOnlyDigits(strValue, True)
		If strValue <> strT Then Exit Function
		
		' Values outside the Short range, such as 40000, make CShort throw, and the function
		' returns 0.
		Try 
			ConvStrToInt = CShort(strValue)
		Catch exErr As Exception
			ConvStrToInt = 0
			Exit Function
		End Try
		
	End Function
	
	Public Function ConvAttrToLng(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As Integer
		
		ConvAttrToLng = ConvStrToLng(GetAttribute(objElm, strAttrName))
		
	End Function
	
	''' <summary>
	''' Same steps as ConvStrToInt but into a 32-bit Integer, so 40000 converts while values past
	''' about 2.1 billion return 0.
	''' </summary>
	Public Function ConvStrToLng(ByVal strValue As String) As Integer
		
		Dim strT As String
		Dim intP As Short
		
		ConvStrToLng = 0
		If strValue = "" Then Exit Function
		strValue = Replace(Trim(strValue), " ", "")
		strValue = Replace(strValue, ",", ".")
		
		If strValue = "" Then Exit Function
		
		strValue = Split(strValue, ".", 2)(0)
		
		If strValue = "" Then Exit Function
		
		strT = SelectOnlyDigits(strValue, True)
		If strValue <> strT Then Exit Function
		
		
		Try 
			ConvStrToLng = CInt(strValue)
		Catch exErr As Exception
			ConvStrToLng = 0
			Exit Function
		End Try
		
	End Function
	
	''' <summary>
	''' Same steps again into a 64-bit Long. Key values too large for ConvStrToLng still convert
	''' here.
	''' </summary>
	Public Function ConvStrToLngLng(ByVal strValue As String) As Long
		
		Dim strT As String
		Dim intP As Short
		
		ConvStrToLngLng = 0
		If strValue = "" Then Exit Function
		strValue = Replace(Trim(strValue), " ", "")
		strValue = Replace(strValue, ",", ".")
		
		If strValue = "" Then Exit Function
		
		strValue = Split(strValue, ".", 2)(0)
		
		If strValue = "" Then Exit Function
		
		strT = SelectOnlyDigits(strValue, True)
		If strValue <> strT Then Exit Function
		
		Try 
			ConvStrToLngLng = CLng(strValue)
		Catch exErr As Exception
			ConvStrToLngLng = 0
			Exit Function
		End Try
		
	End Function
	
	Public Function ConvAttrToDbl(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As Double
		
		Dim strVal As String
		
		strVal = GetAttribute(objElm, strAttrName)
		
		ConvAttrToDbl = ConvStrToDbl(strVal)
		
	End Function
	
	''' <summary>
	''' Parses a lenient decimal. Text with a colon is read as a date or time and returned as its
	''' OLE number. strValue is ByRef and rewritten, so the caller's variable ends up trimmed,
	''' without spaces and with commas.
	''' </summary>
	Public Function ConvStrToDbl(ByRef strValue As String) As Double
		
		Dim strT As String
		Dim intP As Short
		
		ConvStrToDbl = 0
		If strValue = "" Then Exit Function
		If InStr(1, strValue, ":") > 0 Then
			ConvStrToDbl = CDate(strValue).ToOADate
			Exit Function
		End If
		
		' Dots become commas because CDbl uses the current culture's decimal separator, which this
		' code expects to be a comma.
		strValue = Replace(Replace(Trim(strValue), " ", ""), ".", ",")
		
		' Only a leading minus and the first comma survive the filter. "1.234.5" becomes
		' "1,234,5", which differs from the filtered "1,2345", so it returns 0 instead of
		' guessing.
		strT = SelectOnlyDigits(strValue, True, False, True)
		
		If strValue <> strT Then Exit Function
		If strValue = "" Then Exit Function
		
		
		Try 
			ConvStrToDbl = CDbl(strValue)
		Catch exErr As Exception
			ConvStrToDbl = 0
			Exit Function
		End Try
		
	End Function
	
	Public Function ConvAttrToDte(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String, Optional ByVal blnAddTime As Boolean = False) As Date
		
		ConvAttrToDte = PrepareDate(GetAttribute(objElm, strAttrName), blnAddTime)
		
	End Function
	
	Public Function ConvStrToDte(ByRef strValue As String, Optional ByVal blnAddTime As Boolean = False) As Date
		
		ConvStrToDte = PrepareDate(strValue, blnAddTime)
		
	End Function
	
	Public Function ConvAttrToBln(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As Boolean
		
		ConvAttrToBln = ConvStrToBln(GetAttribute(objElm, strAttrName))
		
	End Function
	
	''' <summary>
	''' "1", "yes", "true" and the localized yes text give True, after spaces are removed and the
	''' text is lowercased. Anything else, including empty text, gives False.
	''' </summary>
	Public Function ConvStrToBln(ByVal strValue As String) As Boolean
		
		strValue = Replace(Trim(strValue), " ", "")
		strValue = LCase(strValue)
		Select Case strValue
			Case ftLang("CUtils", 3, 3, 1), "yes", "true"
				ConvStrToBln = True
			Case "1"
				ConvStrToBln = True
			Case Else
				ConvStrToBln = False
		End Select
		
	End Function
	
	''' <summary>
	''' Picks one of three localized word forms for counts: one form for 1, another for 2 to 4, and
	''' a third for every other number including 0.
	''' </summary>
	Public Function GetItemWordByNumber(ByRef lngNumb As Integer) As String
		
		Select Case lngNumb
			Case 1
				GetItemWordByNumber = ftLang("CUtils", 3, 4, 1)
			Case 2, 3, 4
				GetItemWordByNumber = ftLang("CUtils", 3, 5, 1)
			Case Else
				GetItemWordByNumber = ftLang("CUtils", 3, 6, 1)
		End Select
		
	End Function
	
	''' <summary>
	''' Splits a path into folder and file name at the last backslash. "C:\dir\file.txt" gives
	''' "C:\dir" and "file.txt". Without a backslash the whole text is returned as the folder, with
	''' an empty name.
	''' </summary>
	Public Function RemoveFileName(ByRef strWay As String, Optional ByRef blnCheckDot As Boolean = False) As String()
		
		Dim intS As Short
		Dim intI As Short
		Dim strEnlisT() As String
		Dim strChr As String
		
		ReDim strEnlisT(1)
		If IsNothing(blnCheckDot) Then blnCheckDot = False
		
		intI = 0
		
		' The path is scanned from its end. Meeting a dot first clears blnCheckDot; if the flag is
		' still set at the backslash, the last part has no extension, so it is treated as a folder
		' and nothing is split off. blnCheckDot is ByRef, so the caller's flag may be cleared.
		For intS = 0 To Len(strWay) - 1
			strChr = Mid(strWay, Len(strWay) - intS, 1)
			If strChr = "." Then
				blnCheckDot = False
			ElseIf strChr = "\" Then 
				If blnCheckDot Then intI = 0 Else intI = Len(strWay) - intS
				Exit For
			End If
		Next intS
		
		If intI > 0 Then
			strEnlisT(0) = Left(strWay, intI - 1)
			strEnlisT(1) = Right(strWay, Len(strWay) - intI)
		Else
			strEnlisT(0) = strWay
			strEnlisT(1) = ""
		End If
		
		RemoveFileName = strEnlisT.Clone()
		
	End Function
	
	''' <summary>
	''' ASCII only: accented letters are not counted, and with blnConfirmOnlySmallLetter only a to z
	''' pass. Only the first character of strChar is tested.
	''' </summary>
	Public Function IsCharacterLetter(ByRef strChar As String, Optional ByRef blnConfirmOnlySmallLetter As Boolean = False) As Boolean
		
		Dim intAsc As Short
		
		If strChar = "" Then Exit Function
		If IsNothing(blnConfirmOnlySmallLetter) Then blnConfirmOnlySmallLetter = False
		intAsc = Asc(Left(strChar, 1))
		If blnConfirmOnlySmallLetter Then
			If intAsc >= 97 And intAsc <= 122 Then
				IsCharacterLetter = True
			End If
		Else
			If intAsc >= 97 And intAsc <= 122 Then
				IsCharacterLetter = True
			ElseIf intAsc >= 65 And intAsc <= 90 Then 
				IsCharacterLetter = True
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Overwrites the file with the text plus a trailing line break added by PrintLine. Errors
	''' close the handle and return False, and they are raised again as error 2 only when
	''' blnRaiseErr is set.
	''' </summary>
	Public Function SavePlainText(ByVal strFolderAndFileName As String, ByRef strTextToSave As String, Optional ByRef blnRaiseErr As Boolean = False) As Boolean
		
		Dim intF As Short
		Dim strEr As String
		
		On Error GoTo ErrHand
		intF = FreeFile
		FileOpen(intF, strFolderAndFileName, OpenMode.Output)
		PrintLine(intF, strTextToSave)
		FileClose(intF)
		
		SavePlainText = True
		Exit Function
		
ErrHand: 
		strEr = Err.Description
		On Error Resume Next
		FileClose(intF)
		On Error GoTo 0
		SavePlainText = False
		If blnRaiseErr Then
			Err.Raise(2, "SavePlainText", strEr & ftLang("CUtils", 3, 7, 1))
		End If
		
	End Function
	
	''' <summary>
	''' Reads the whole file as one string sized by FileLen, in binary mode so line breaks are kept.
	''' Any error closes the handle and returns "".
	''' </summary>
	Public Function LoadPlainText(ByRef strFolderAndFileName As String) As String
		
		Dim intF As Short
		Dim strB As String
		
		intF = FreeFile
		On Error GoTo ErrHand
		FileOpen(intF, strFolderAndFileName, OpenMode.Binary)
		strB = Space(FileLen(strFolderAndFileName))
		FileGet(intF, strB)
		On Error GoTo 0
		FileClose(intF)
		
		LoadPlainText = strB
		Exit Function
		
ErrHand: 
		On Error Resume Next
		FileClose(intF)
		On Error GoTo 0
		LoadPlainText = ""
		
	End Function
	
	''' <summary>
	''' True only if every character is an ASCII digit. Empty text also returns True because the
	''' loop never runs.
	''' </summary>
	Public Function IsItOnlyNumbersWord(ByRef strWord As String) As Boolean
		
		Dim intC As Short
		
		For intC = 1 To Len(strWord)
			If Not IsCharANumber(Mid(strWord, intC, 1)) Then GoTo AfterLoop
		Next intC
		IsItOnlyNumbersWord = True
AfterLoop: 
		
	End Function
	
	''' <summary>
	''' Tests the character codes 48 to 57, i.e. '0' to '9'; empty input makes Asc throw.
	''' </summary>
	Public Function IsCharANumber(ByVal strChar As String) As Boolean
		
		If Asc(strChar) > 47 And Asc(strChar) < 58 Then
			IsCharANumber = True
		End If
		
	End Function
	
	''' <summary>
	''' Keeps the ASCII digits of the trimmed text and can also keep a leading minus, the first dot
	''' and the first comma. "-1.2.3" with minus and dot allowed gives "-1.23". The dot and comma
	''' flags are ByRef and are cleared once used, so the caller's variables change.
	''' </summary>
	Public Function SelectOnlyDigits(ByVal strText As String, Optional ByRef blnLeaveMinus As Boolean = False, Optional ByRef blnLeaveDot As Boolean = False, Optional ByRef blnLeaveCommon As Boolean = False) As String
		
		Dim intPo As Short
		Dim strChar As String
		Dim intCode As Short
		
		SelectOnlyDigits = ""
		strText = Trim(strText)
		intPo = 1
		' A minus alone is not kept, so "-" yields "" and never a lone sign.
		If Left(strText, 1) = "-" And blnLeaveMinus And Len(strText) > 1 Then
			intPo = 2
			SelectOnlyDigits = "-"
		End If
		
		For intPo = intPo To Len(strText)
			strChar = Mid(strText, intPo, 1)
			intCode = Asc(strChar)
			If intCode = 46 And blnLeaveDot Then
				SelectOnlyDigits = SelectOnlyDigits & strChar
				blnLeaveDot = False
			ElseIf intCode = 44 And blnLeaveCommon Then 
				SelectOnlyDigits = SelectOnlyDigits & strChar
				blnLeaveCommon = False
			ElseIf intCode >= 48 And intCode <= 57 Then 
				SelectOnlyDigits = SelectOnlyDigits & strChar
			End If
		Next intPo
		
	End Function
	
	''' <summary>
	''' Returns the text between the first pair of apostrophes, e.g. "x 'abc' y" gives "abc".
	''' Without two apostrophes it returns "".
	''' </summary>
	Public Function PickUpFromApostrophes(ByVal strValue As String) As String
		
		Dim intSt As Integer
		Dim intE As Integer
		
		PickUpFromApostrophes = ""
		intSt = InStr(1, strValue, "'")
		If intSt = 0 Then Exit Function
		intE = InStr(intSt + 1, strValue, "'")
		If intE = 0 Then Exit Function
		PickUpFromApostrophes = Mid(strValue, intSt + 1, intE - intSt - 1)
		
	End Function
	
	''' <summary>
	''' Drops the last slash step: "a/b/c" gives "a/b". Blanking the last token and joining leaves
	''' "a/b/", which is why one character is cut. Text without a slash returns "".
	''' </summary>
	Public Function RemoveLastStep(ByRef strRef As String) As String
		
		Dim strToks() As String
		
		RemoveLastStep = ""
		If InStr(1, strRef, "/") = 0 Then Exit Function
		
		strToks = Split(strRef, "/")
		strToks(UBound(strToks)) = ""
		RemoveLastStep = Join(strToks, "/")
		RemoveLastStep = Left(RemoveLastStep, Len(RemoveLastStep) - 1)
		
	End Function
	
	''' <summary>
	''' Same as RemoveLastStep with "_" as separator: "a_b_c" gives "a_b", and text without "_"
	''' returns "".
	''' </summary>
	Public Function RemoveLastPart(ByRef strRef As String) As String
		
		Dim strToks() As String
		
		RemoveLastPart = ""
		If InStr(1, strRef, "_") = 0 Then Exit Function
		
		strToks = Split(strRef, "_")
		strToks(UBound(strToks)) = ""
		RemoveLastPart = Join(strToks, "_")
		RemoveLastPart = Left(RemoveLastPart, Len(RemoveLastPart) - 1)
		
	End Function
	
	''' <summary>
	''' Returns the text after the last separator, or "" when the separator is absent. With
	''' blnNoneEmptyPart a trailing separator is skipped, so "a/b/" gives "b".
	''' </summary>
	Public Function GetLastPart(ByRef strText As String, ByRef strSepar As String, Optional ByVal blnNoneEmptyPart As Boolean = False) As String
		
		Dim strToks() As String
		
		GetLastPart = ""
		If InStr(1, strText, strSepar) <= 0 Then Exit Function
		strToks = Split(strText, strSepar)
		GetLastPart = strToks(UBound(strToks))
		If blnNoneEmptyPart And GetLastPart = "" And UBound(strToks) > 0 Then
			GetLastPart = strToks(UBound(strToks) - 1)
		End If
	End Function
	
	
	''' <summary>
	''' Wraps Dir so that a bad path or device error does not raise. On error the result is left
	''' unset, and the caller sees no name.
	''' </summary>
	Public Function MyDir(ByRef strPath As String, Optional ByRef vbFileAtt As FileAttribute = FileAttribute.Normal) As String
		
		On Error Resume Next
		MyDir = Dir(strPath, vbFileAtt)
		On Error GoTo 0
		
	End Function
	
	''' <summary>
	''' Pads strExpress with copies of strChar up to intToLength, on the left by default. "7" with
	''' "0" to length 3 gives "007". Input already long enough is returned unchanged unless
	''' blnCutResult trims it.
	''' </summary>
	Public Function FillInChars(ByRef strExpress As String, ByRef strChar As String, ByRef intToLength As Short, Optional ByRef blnCutResult As Boolean = False, Optional ByRef blnAtTheRightSide As Boolean = False) As String
		
		Dim strAdd As String
		Dim intI As Short
		Dim intZ As Short
		
		strAdd = ""
		' The loop steps by the pad's length, so a multi-character pad is added in whole copies.
		' Padding "x" with "ab" to 5 runs twice and gives "ababx".
		For intI = 1 To intToLength - Len(strExpress) Step Len(strChar)
			strAdd = strAdd & strChar
		Next intI
		
		If blnAtTheRightSide Then
			FillInChars = strExpress & strAdd
		Else
			FillInChars = strAdd & strExpress
		End If
		
		' Trimming keeps the original text's side: left padding keeps the rightmost characters,
		' right padding keeps the leftmost ones.
		If blnCutResult Then
			If Len(FillInChars) > intToLength Then
				If blnAtTheRightSide Then
					FillInChars = Left(FillInChars, intToLength)
				Else
					FillInChars = Right(FillInChars, intToLength)
				End If
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Cuts the requested number of spaces from a fixed literal, so the result is never longer than
	''' that literal.
	''' </summary>
	Public Function GetSpaces(ByRef intNoOfSpaces As Short) As String
		
		GetSpaces = Right("                                                                                                    ", intNoOfSpaces)
		
	End Function
	
	''' <summary>
	''' Rebuilds an expression from "~"-separated codes. The first letter of each token picks the
	''' kind and the second its variant, and payload text starts at the third character. Token 0,
	''' before the first "~", is ignored. "~f:sum~bl~vn5~br" becomes
	''' "actFuns.sum(null,this,null,5)".
	''' </summary>
	Public Function TranslateExpress(ByRef strExpress As String, Optional ByRef blnCommonFns As Boolean = False) As String
		
		Dim strToks() As String
		Dim strTok As String
		Dim strRet As String
		Dim strCode As String
		Dim blnLE As Boolean
		Dim blnRE As Boolean
		Dim intT As Short
		
		TranslateExpress = ""
		strRet = ""
		strToks = Split(strExpress, "~")
		' blnLE is set only after a function name, so that the next left bracket inserts the
		' leading arguments. blnRE stays set until an argument follows.
		For intT = 1 To UBound(strToks)
			strTok = strToks(intT)
			Select Case Left(strTok, 1)
				Case "c"
					Select Case Mid(strTok, 2, 1)
						Case "a"
							strRet = strRet & " > "
						Case "b"
							strRet = strRet & " < "
						Case "c"
							strRet = strRet & " >= "
						Case "d"
							strRet = strRet & " <= "
						Case "e"
							strRet = strRet & " == "
						Case "f"
							strRet = strRet & " != "
						Case "g"
							strRet = strRet & " LIKE "
						Case "i"
							strRet = strRet & " IS "
						Case "n"
							strRet = strRet & " IS NOT "
					End Select
					blnLE = False
					blnRE = False
				Case "m"
					Select Case Mid(strTok, 2, 1)
						Case "p"
							strRet = strRet & " + "
						Case "m"
							strRet = strRet & " - "
						Case "c"
							strRet = strRet & " * "
						Case "d"
							strRet = strRet & " | "
					End Select
					blnLE = False
					blnRE = False
					
				Case "l"
					Select Case Mid(strTok, 2, 1)
						Case "a"
							strRet = strRet & " and "
						Case "o"
							strRet = strRet & " or "
					End Select
					blnLE = False
					blnRE = False
					
				Case "$" ' column name; syntax ... ~$<column name>~
					strRet = strRet & strTok
					blnLE = False
					blnRE = False
				Case "a", "r"
					strRet = strRet & Mid(strTok, 3)
					blnLE = False
					blnRE = False
				Case "v"
					strCode = Mid(strTok, 3)
					Select Case Mid(strTok, 2, 1)
						Case "s"
							strRet = strRet & "'" & strCode & "'"
						Case "n"
							strRet = strRet & strCode
						Case "t"
							strRet = strRet & "true"
						Case "f"
							strRet = strRet & "false"
						Case "l"
							strRet = strRet & "NULL"
					End Select
					blnLE = False
					blnRE = False
				Case "b"
					Select Case Mid(strTok, 2, 1)
						Case "l"
							strRet = strRet & "("
							' Without blnCommonFns, function calls get the fixed leading arguments
							' "null,this,null,". blnRE records that the last character is a comma.
							If blnLE Then
								strRet = strRet & VB.IIf(blnCommonFns, "", "null,this,null,")
								blnRE = Not blnCommonFns
							End If
						Case "r"
							' When a call has no arguments ("~f:sum~bl~br"), the dangling comma is
							' removed, giving "actFuns.sum(null,this,null)".
							If blnRE Then
								strRet = Left(strRet, Len(strRet) - 1)
							End If
							strRet = strRet & ")"
							blnRE = False
					End Select
					blnLE = False
				Case "s"
					Select Case Mid(strTok, 2, 1)
						Case "l"
							strRet = strRet & "["
						Case "r"
							strRet = strRet & "]"
					End Select
					blnLE = False
					blnRE = False
				Case "j"
					If strToks(intT) = "jd" Then
						strRet = strRet & " join "
					Else
						strRet = strRet & " + "
					End If
					blnLE = False
					blnRE = False
				' The name starts at the third character, so "f:sum" yields sum. actFuns. is
				' prefixed only when blnCommonFns is False.
				Case "f"
					strRet = strRet & VB.IIf(blnCommonFns, "", "actFuns.") & Mid(strTok, 3, Len(strTok))
					blnLE = True
					blnRE = False
				Case "d"
					strRet = strRet & ", "
					blnLE = False
					blnRE = False
				Case "i"
					strRet = strRet & ":" & Mid(strTok, 3, Len(strTok)) & ":"
					blnLE = False
					blnRE = False
				Case "x"
					Select Case Mid(strTok, 2, 1)
						Case "l"
							strRet = strRet & "{"
						Case "r"
							strRet = strRet & "}"
					End Select
					blnLE = False
			End Select
		Next intT
		
		TranslateExpress = strRet
		
	End Function

	''' <summary>
	''' Removes the named attribute from every element in the document that has it. The name is
	''' inserted into an XPath, so it must be a valid attribute name.
	''' </summary>
	Public Sub WashAttributes(ByRef objDom As DOMDocument60, ByRef strAttName As String)
		
		Dim objNList As MSXML2.IXMLDOMNodeList
		Dim objElm As MSXML2.IXMLDOMElement
		
		If strAttName = "" Then Exit Sub
		If objDom Is Nothing Then Exit Sub
		
		objNList = objDom.selectNodes("//*[@" & strAttName & "]")
		For	Each objElm In  objNList
			Call objElm.removeAttribute(strAttName)
		Next 
		
	End Sub
	
	''' <summary>
	''' Returns False without writing anything.
	''' </summary>
	Public Function SaveUTF8Text(ByVal strFolderAndFileName As String, ByRef strTextToSave As String) As Boolean
		
		SaveUTF8Text = False
		
	End Function
	
	''' <summary>
	''' Loads a whole file into arrData, sized from LOF. Errors are not caught here and reach the
	''' caller.
	''' </summary>
	Public Sub ReadByteArray(ByVal strPath As String, ByRef arrData As Byte())
		
		Dim iFn As Integer

		iFn = FreeFile()

		FileOpen(iFn, strPath, OpenMode.Binary, OpenAccess.Read)
		ReDim arrData(LOF(iFn) - 1)
		FileGet(iFn, arrData)

		FileClose(iFn)

	End Sub
	
	''' <summary>
	''' Writes the bytes in binary mode and returns True. Errors close the handle and return False.
	''' </summary>
	Private Function WriteByteArray(ByVal strPath As String, ByRef arrData As Byte()) As Boolean
		
		Dim iFn As Integer

		On Error GoTo ErrH
		iFn = FreeFile()

		FileOpen(iFn, strPath, OpenMode.Binary, OpenAccess.Write)
		FilePut(iFn, arrData)
		FileClose(iFn)
		On Error GoTo 0

		WriteByteArray = True
		Exit Function
ErrH: 
		On Error Resume Next
		FileClose(iFn)
		On Error GoTo 0

		Exit Function
	End Function
	
	''' <summary>
	''' Prompts the user for a value of the type given by the first four characters of strType. It
	''' returns True and fills strResult on success, or False when the user cancels or leaves the
	''' input empty. Invalid numbers, dates or times show a message and ask again, passing blnAgain
	''' so the rejected text is shown unreformatted.
	''' </summary>
	Public Function AskValue(ByVal strType As String, ByVal strLabel As String, ByRef strResult As String, Optional ByVal blnAgain As Boolean = False, Optional ByVal strInitVal As String = "") As Boolean

		Dim strTitle As String
		Dim strQstn As String
		Dim dblNew As Double
		Dim dteDat As Date

		strTitle = ftLang("CUtils", 3, 8, 1)
		If Trim(strLabel) = "" Then strLabel = ftLang("CUtils", 3, 9, 1)

		strQstn = strLabel & vbNewLine & "___________________________________________" & vbNewLine & vbNewLine & ftLang("CUtils", 4, 1, 1) & vbNewLine & "___________________________________________" & vbNewLine & vbNewLine

		' Only four characters are compared, so longer type names such as "numeric" or "datetime"
		' select the same branch.
		Select Case Left(strType, 4)
			Case "bool"
				Select Case MyMsgBox(strQstn, MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1, strTitle)
					Case MsgBoxResult.Cancel
						Exit Function
					Case MsgBoxResult.Yes
						strResult = "true"
					Case Else
						strResult = "false"
				End Select
			Case "curr", "numb"
				If strInitVal = "" Then
					strInitVal = "0"
				ElseIf Not blnAgain Then
					strInitVal = Replace(Format(rpU.ConvertToDouble(strInitVal), "# #00,00"), ",00", "")
				End If

				strInitVal = InputBox(strQstn & ftLang("CUtils", 4, 2, 1), strTitle, strInitVal)
				If strInitVal = "" Then Exit Function
				dblNew = rpU.ConvertToDouble(strInitVal)
				' Any input other than "0" that converts to 0 is taken as unparsable.
				If Trim(strInitVal) <> "0" And dblNew = 0 Then
					MyMsgBox(ftLang("CUtils", 4, 3, 1), MsgBoxStyle.OkOnly, strTitle)
					AskValue = AskValue(strType, strLabel, strResult, True, strInitVal)
					Exit Function
				End If
				strResult = CStr(dblNew)
			Case "date"
				If strInitVal = "" Then
					strInitVal = Format(Today, "dd.MM.yyyy")
				ElseIf Not blnAgain Then
					strInitVal = Format(rpU.ConvertToDate(strInitVal), "dd.MM.yyyy")
				End If
				strInitVal = InputBox(strQstn & ftLang("CUtils", 4, 4, 1), strTitle, strInitVal)
				If strInitVal = "" Then Exit Function
				' The date check relies on rpU.ConvertToDate returning DBNull for text it cannot
				' read.
				If IsDbNull(rpU.ConvertToDate(strInitVal)) Then
					MyMsgBox(ftLang("CUtils", 4, 5, 1), MsgBoxStyle.OkOnly, strTitle)
					AskValue = AskValue(strType, strLabel, strResult, True, strInitVal)
					Exit Function
				End If
				dteDat = rpU.ConvertToDate(strInitVal)
				strResult = Format(dteDat, "yyyy-MM-dd")
			Case "time"
				If strInitVal = "" Then
					strInitVal = Format(Today, "HH:mm:ss")
				ElseIf Not blnAgain Then
					strInitVal = Format(rpU.ConvertToDate(strInitVal), "HH:mm:ss")
				End If
				strInitVal = InputBox(strQstn & ftLang("CUtils", 4, 6, 1), strTitle, strInitVal)
				If strInitVal = "" Then Exit Function
				If IsDbNull(rpU.ConvertToDate(strInitVal)) Then
					MyMsgBox(ftLang("CUtils", 4, 7, 1), MsgBoxStyle.OkOnly, strTitle)
					AskValue = AskValue(strType, strLabel, strResult, True, strInitVal)
					Exit Function
				End If
				dteDat = rpU.ConvertToDate(strInitVal)
				strResult = Format(dteDat, "HH:mm:ss")
				
			Case Else
				strResult = InputBox(strQstn & ftLang("CUtils", 4, 8, 1), strTitle, strInitVal)
				If strResult = "" Then Exit Function
		End Select

		AskValue = True

	End Function
	
	''' <summary>
	''' Normalises raw input to the storage form described by objStcElm. The dtw attribute gives the
	''' type, dcl the text length, dpl the integer digits and dsl the decimals. Without a descriptor
	''' the value is treated as a numeric key. Values that do not fit return "".
	''' </summary>
	Public Function GetOkValue(ByVal strValue As String, ByRef objStcElm As IXMLDOMElement, Optional ByRef strPrevVal As String = "", Optional ByVal strToRemove As String = "", Optional ByVal strBiFormat As String = "", Optional ByVal blnLongTextToRepeat As Boolean = False) As String

		Dim strType As String
		Dim dblA As Double
		Dim lngLen As Long
		Dim dteA As Date
		Dim blnDateTime As Boolean
		Dim blnIsLongText As Boolean
		Dim blnRichText As Boolean
		Dim strAttr As String

		If objStcElm Is Nothing Then
			strType = "nkey"
		Else
			strType = objStcElm.getAttribute("dtw")
			blnIsLongText = rpU.ConvAttrToLngLng(objStcElm, "rptbl") > 0 And blnLongTextToRepeat
			blnRichText = rpU.GetAttribute(objStcElm, "ntr") = "richtext"
			lngLen = ConvAttrToLng(objStcElm, "dcl")
		End If

		GetOkValue = ""

		' A "keyList" or "keyValue" format cleans key text before the type rules below run.
		Select Case strBiFormat
			Case "keyList"
				strValue = FormatKeyList(strValue)
			Case "keyValue"
				strValue = FormatKeyValue(strValue)
		End Select

		Select Case strType
			Case "char", "varc", "text"
				If Trim(strPrevVal) <> "" Then
					strValue = strPrevVal & " " & strValue
				End If
				If blnIsLongText Then
					' Long text skips truncation only for varc or text columns wider than 10; char
					' columns and short columns are always cut to dcl characters.
					If lngLen <= 10 Or strType = "char" Then blnIsLongText = False
				End If
				If blnRichText Then
					strValue = strValue.Replace(vbLf, "<br/>")
				End If
				If Not blnIsLongText Then
					GetOkValue = Left(strValue, lngLen)
				Else
					GetOkValue = strValue
				End If
				If strToRemove <> "" Then
					GetOkValue = Replace(GetOkValue, strToRemove, "")
				End If
			Case "curr", "numb"
				dblA = rpU.ConvStrToDbl(rpU.SelectOnlyDigits(Replace(strValue, ",", "."), True, True, False))
				' The value must be below 10^dpl: with dpl 3 and dsl 2, "12,5" gives "12.50",
				' while 1000 gives "". Digits are not grouped, and the output comma becomes a dot.
				If dblA < (10 ^ ConvAttrToLng(objStcElm, "dpl")) Then
					GetOkValue = Replace(FormatNumber(dblA, ConvAttrToLng(objStcElm, "dsl"), , , TriState.False), ",", ".")
				End If
			Case "nkey"
				GetOkValue = CStr(rpU.ConvStrToLngLng(strValue))
			Case "bool"
				' A previous value of "true" wins over the new input, so a flag once set stays
				' set.
				If strPrevVal = "true" Then strValue = "true"
				Select Case LCase(Trim(strValue))
					Case "yes", ftLang("CUtils", 4, 9, 1), "y", "t", "true", "x", "1"
						GetOkValue = "true"
					Case Else
						GetOkValue = "false"
				End Select
			Case "date"
				' dttm="y" keeps the time and uses the ISO format with a T separator. Dates at or
				' before OLE day 0, including an unparsed input, return "".
				blnDateTime = IIf(rpU.GetAttribute(objStcElm, "dttm") = "y", True, False)
				dteA = ConvStrToDte(strValue, blnDateTime)
				If dteA > System.DateTime.FromOADate(0) Then
					GetOkValue = Format(dteA, IIf(blnDateTime, "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd"))
				End If
			Case "time"
				dteA = ConvStrToDte(strValue, True)
				If dteA > System.DateTime.FromOADate(0) Then
					GetOkValue = Format(dteA, "HH:mm:ss")
				End If
			Case Else
				GetOkValue = strValue
		End Select

	End Function
	
	''' <summary>
	''' Normalises a comma list of integer keys: "01, 2" becomes "1,2". If any item is not a whole
	''' number, the invalid items are dropped and the rest are rejoined, so "1, x, 3" gives "1,3".
	''' </summary>
	Public Function FormatKeyList(ByRef strValue As String) As String

		Dim intF As Long
		Dim blnSignal As Boolean

		Dim arrT As String()

		blnSignal = False
		FormatKeyList = ""
		If Trim(strValue) = "" Then Exit Function
		arrT = strValue.Split(","c)

		For intF = 0 To UBound(arrT)
			Try
				arrT(intF) = CStr(CLng(Trim(arrT(intF))))
			Catch ex As Exception
				arrT(intF) = ""
				blnSignal = True
			End Try
		Next

		If blnSignal Then
			For intF = 0 To UBound(arrT)
				If arrT(intF) <> "" Then
					FormatKeyList = FormatKeyList + IIf(FormatKeyList = "", "", ",") + arrT(intF)
				End If
			Next
		Else
			FormatKeyList = Join(arrT, ",")
		End If

	End Function
	
	''' <summary>
	''' Returns the key as a plain integer string. On invalid input it returns "" and also sets the
	''' caller's strValue to "0", since the argument is ByRef.
	''' </summary>
	Public Function FormatKeyValue(ByRef strValue As String) As String

		Try
			FormatKeyValue = CStr(CLng(Trim(strValue)))
		Catch ex As Exception
			FormatKeyValue = ""
			strValue = "0"
		End Try

	End Function
	
	''' <summary>
	''' Deletes every node the XPath selects. Attributes have no parentNode in the DOM, so they are
	''' removed through their owner element, reached with "..".
	''' </summary>
	Public Sub RemoveNodeSelect(ByVal objElem As IXMLDOMElement, ByVal strXPath As String)

		Dim objNodeList As IXMLDOMNodeList
		Dim objNode As IXMLDOMNode
		Dim objParent As IXMLDOMElement

		If strXPath = "" Then Exit Sub

		objNodeList = objElem.selectNodes(strXPath)

		For Each objNode In objNodeList
			If objNode.nodeType = DOMNodeType.NODE_ATTRIBUTE Then
				objParent = objNode.selectSingleNode("..")
				objParent.removeAttributeNode(objNode)
			Else
				objNode.parentNode.removeChild(objNode)
			End If
		Next

	End Sub
	
	''' <summary>
	''' Sends the save-document items of a request to the server in batches. Batches have
	''' ShdBatchSize items, or one item with blnIndividualDispens, and there is a ShdBatchInterval
	''' pause between them. It returns True when all batches are handled, and False when the user
	''' cancels or stops, or after an unhandled failure.
	''' </summary>
	Public Function SaveDocReqDispenser(Optional ByRef objReqElem As IXMLDOMElement = Nothing, Optional ByRef objSvNdLst As IXMLDOMNodeList = Nothing, Optional ByVal blnIndividualDispens As Boolean = False, Optional ByVal strInTaskFileId As String = "", Optional ByVal strErrorRefFileToContinue As String = "", Optional ByVal lngFile As Long = 0) As Boolean

		Dim lngC As Long
		Dim objErrorElm As IXMLDOMElement = Nothing
		Dim docPartReq As DOMDocument60
		Dim lngL As Long
		Dim lngBS As Long = IIf(blnIndividualDispens, 1, fTools.data.Settings.ShdBatchSize)
		Dim objInTaskElm As IXMLDOMElement = Nothing
		Dim objRetDom As CdatTlsXML = Nothing
		Dim strErrFile As String = ""
		Dim strReqPartFile As String = ""
		Dim lngPosStart As Long = 0

		' With neither input the function returns False. An explicit but empty node list falls
		' back to querying the request element.
		If objReqElem Is Nothing And objSvNdLst Is Nothing Then Exit Function
		If objSvNdLst Is Nothing Then
			objSvNdLst = objReqElem.selectNodes("/request/save-document/*[@dkey]")
		ElseIf objSvNdLst.length = 0 And Not objReqElem Is Nothing Then
			objSvNdLst = objReqElem.selectNodes("/request/save-document/*[@dkey]")
		End If
		If objSvNdLst.length = 0 Then
			SaveDocReqDispenser = True
			Exit Function
		End If

		Call fTools.AddFormInfo(ftLang("CUtils", 5, 1, 1) & CStr(objSvNdLst.length) & ftLang("CUtils", 5, 1, 2), False)

		' Progress logging for resuming is kept only for a task id with multi-item batches. The
		' log is a tool-data document holding one tool-task element per task id, with from-item
		' holding the index of the batch being sent.
		If strInTaskFileId <> "" And lngBS > 1 Then

			objRetDom = New CdatTlsXML
			If Not objRetDom.Load("tool-data", "", "", 0, fTools.data.Settings.ActualToolTaskSubfolder & "-err-log.mxl", False) Then
				Call objRetDom.InsertDocumentElement("dispenser-err-log")
				objRetDom.DocumentElement.setAttribute("tool-task-id", fTools.data.ActualSrvToolTaskIdString)
			Else
				objInTaskElm = CType(objRetDom.SelectSingleNode("/*/tool-task[@id='" & strInTaskFileId & "']"), IXMLDOMElement)
				' A stored start of "0" carries nothing to resume, so the entry is dropped and a
				' fresh one is created below.
				If rpU.GetAttribute(objInTaskElm, "from-item") = "0" Then
					Call objInTaskElm.parentNode.removeChild(objInTaskElm)
					Call objRetDom.Save("", "", "", 0, "", False, False)
					objInTaskElm = Nothing
				End If

				If Not objInTaskElm Is Nothing Then
					Call fTools.AddFormInfo(ftLang("CUtils", 5, 2, 1) & strInTaskFileId & ftLang("CUtils", 5, 2, 2) & CStr(objInTaskElm.getAttribute("from-item")) & ftLang("CUtils", 5, 2, 3), False)
					' Yes resumes from the stored item index. No discards the stored progress and
					' returns False without sending. Cancel returns False and leaves the progress
					' in place.
					Select Case MsgBox(ftLang("CUtils", 5, 3, 1) & strInTaskFileId & ftLang("CUtils", 5, 3, 2) & CStr(objInTaskElm.getAttribute("from-item")) & ftLang("CUtils", 5, 3, 3), MsgBoxStyle.YesNoCancel, fTools.data.Caption)
						Case MsgBoxResult.Cancel
							SaveDocReqDispenser = False
							Call fTools.AddFormInfo(ftLang("CUtils", 5, 4, 1), True)
							Exit Function
						Case MsgBoxResult.No
							Call objInTaskElm.parentNode.removeChild(objInTaskElm)
							Call objRetDom.Save("", "", "", 0, "", False, False)
							Call fTools.AddFormInfo(ftLang("CUtils", 5, 5, 1), True)
							Exit Function
					End Select
					Call fTools.AddFormInfo(ftLang("CUtils", 5, 6, 1), False)
					lngPosStart = rpU.ConvStrToLngLng(CStr(objInTaskElm.getAttribute("from-item")))
				End If
			End If
			
			' A new log entry starts at item 0 with the current time.
			If objInTaskElm Is Nothing Then
				objInTaskElm = rpU.InsertElm(objRetDom.DocumentElement, "tool-task", False, Nothing, "", False)
				Call objInTaskElm.setAttribute("id", strInTaskFileId)
				Call objInTaskElm.setAttribute("time-stamp", Format(Now(), ""))
				Call objInTaskElm.setAttribute("from-item", "0")
				lngPosStart = 0
			End If

		End If

		' With 25 items and a batch size of 10, lngL runs 0, 10, 20, and the last batch holds 5
		' items.
		For lngL = lngPosStart To objSvNdLst.length - 1 Step lngBS

			docPartReq = New DOMDocument60
			Call docPartReq.loadXML("<?xml version='1.0' encoding='utf-8'?><request><save-document/></request>")
			' Progress is saved before each batch is sent, so an interrupted run resumes at the
			' batch that was in flight.
			If Not objInTaskElm Is Nothing Then
				Call objInTaskElm.setAttribute("from-item", CStr(lngL))
				Call objInTaskElm.setAttribute("time-stamp", Format(Now(), ""))
				Call objRetDom.Save("", "", "", 0, "", False, False)
			End If

			For lngC = 0 To lngBS - 1
				If lngC + lngL >= objSvNdLst.length Then Exit For
				' appendChild moves each item out of the original request into the part document,
				' so the source request is changed.
				Call docPartReq.documentElement.firstChild.appendChild(objSvNdLst.item(lngC + lngL))
			Next lngC

			Call fTools.AddFormInfo(ftLang("CUtils", 5, 7, 1) & IIf(blnIndividualDispens, ftLang("CUtils", 5, 7, 2), ftLang("CUtils", 5, 7, 3)) & CStr(lngL + 1) & " ...", False)

			objErrorElm = fTools.Client.GetXMLFromServer(docPartReq.documentElement, "", True, False, False, Nothing, False, "")

			' Dump names combine the reference name, lngFile and the batch start index, e.g.
			' "<ref>.error-0-10.xml" for the batch starting at item 10.
			strErrFile = strErrorRefFileToContinue & ".error-" & CStr(lngFile) & "-" & CStr(lngL) & ".xml"
			strReqPartFile = strErrorRefFileToContinue & ".req-part-" & CStr(lngFile) & "-" & CStr(lngL) & ".xml"

			' A missing response or a client error stops the run unless strErrorRefFileToContinue
			' is set. In that case the response and the request part are saved to files, the
			' problem is logged, and the next batch is sent.
			If objErrorElm Is Nothing Or fTools.Client.sError <> "" Then
				If strErrorRefFileToContinue <> "" Then
					' save error response and req-part => error is from server processing, no communication problem
					If Not objErrorElm Is Nothing AndAlso rpU.SaveDOM(objErrorElm.ownerDocument, strErrFile, False) <> "" Then
						GoTo ErrHand_1
					End If
					If rpU.SaveDOM(docPartReq, strReqPartFile, False) <> "" Then
						GoTo ErrHand_1
					End If
					' save the problem description
					Call fTools.AddFormInfo(ftLang("CUtils", 5, 9, 1) & vbNewLine & fTools.Client.sError & vbNewLine & ftLang("CUtils", 5, 9, 2) & fTools.Client.LastRespStatus & " no: " & CStr(fTools.Client.LastRespStatusNo) & vbNewLine & strReqPartFile & " » " & strErrFile & vbNewLine, False)
				Else
					GoTo ErrHand_1
				End If
			Else
				If Not objErrorElm.selectSingleNode("save-result[@type='error']") Is Nothing Then
					If strErrorRefFileToContinue <> "" Then
						' save error response and req-part => error is from server processing, no communication problem
						If rpU.SaveDOM(objErrorElm.ownerDocument, strErrFile, False) <> "" Then
							GoTo ErrHand_1
						End If
						If rpU.SaveDOM(docPartReq, strReqPartFile, False) <> "" Then
							GoTo ErrHand_1
						End If
						' save the problem description
						Call fTools.AddFormInfo(ftLang("CUtils", 5, 9, 1) & vbNewLine & fTools.Client.sError & vbNewLine & ftLang("CUtils", 5, 9, 2) & fTools.Client.LastRespStatus & " no: " & CStr(fTools.Client.LastRespStatusNo) & vbNewLine & strReqPartFile & " » " & strErrFile & vbNewLine, False)
					Else
						GoTo ErrHand_1
					End If
				Else
					Call fTools.AddFormInfo(ftLang("CUtils", 5, 8, 1), False)
				End If
			End If
			' The setting is in seconds; the pause also runs after the final batch.
			Call Threading.Thread.Sleep(1000 * fTools.data.Settings.ShdBatchInterval)

		Next lngL

		' The log entry is removed only after all batches are done. After a failure it stays, so
		' the next run can offer to resume.
		If Not objInTaskElm Is Nothing Then
			Call objInTaskElm.parentNode.removeChild(objInTaskElm)
			Call objRetDom.Save("", "", "", 0, "", False, False)
		End If

		SaveDocReqDispenser = True
		Exit Function
' The response text is limited to 1000 characters in the message. When progress is being logged, a
' note about resuming is added. The function then returns False.
ErrHand_1: 
		Call fTools.AddFormInfo(ftLang("CUtils", 5, 9, 1) & vbNewLine & fTools.Client.sError & vbNewLine & ftLang("CUtils", 5, 9, 2) & fTools.Client.LastRespStatus & " no: " & CStr(fTools.Client.LastRespStatusNo) & vbNewLine & Left(fTools.Client.ResponseText, 1000) & IIf(Len(fTools.Client.ResponseText) > 1000, "... (CHECK PROTOCOL FOR THE RESPONSE REST)" & vbNewLine, "") & IIf(strInTaskFileId <> "", vbNewLine & vbNewLine & ftLang("CUtils", 5, 9, 3), ""), True)

	End Function

	''' <summary>
	''' Fills a "way" attribute, the slash path of element names, on descriptor elements that have
	''' an xds-id, and recurses into typed children of elements with a type-id or of type "a".
	''' Without parWay the parent's stored way is used.
	''' </summary>
	Public Sub FilDocStrcWay(ByRef objStrElm As IXMLDOMElement, Optional ByVal parWay As String = "")

		Dim strWay As String = ""
		Dim lngC As Long
		Dim objNDLst As IXMLDOMNodeList

		If objStrElm Is Nothing Then Exit Sub
		If Not objStrElm.getAttributeNode("xds-id") Is Nothing Then
			If parWay = "" Then
				parWay = GetAttribute(CType(objStrElm.parentNode, IXMLDOMElement), "way")
			End If
			strWay = parWay & "/" & objStrElm.nodeName
			Call objStrElm.setAttribute("way", strWay)
		End If
		' If this element has no xds-id, strWay stays empty, so each child looks up its own
		' parent's way attribute instead.
		If Not objStrElm.getAttributeNode("type-id") Is Nothing Or GetAttribute(objStrElm, "type") = "a" Then
			objNDLst = objStrElm.selectNodes("*[@type]")
			For lngC = 0 To objNDLst.length - 1
				Call FilDocStrcWay(CType(objNDLst(lngC), IXMLDOMElement), strWay)
			Next lngC
		End If
		
	End Sub
	
	''' <summary>
	''' Returns the cached "way" attribute, or builds and stores one. The path climbs through
	''' ancestors while the parent has type="a": c under b (type a) under a gives "/b/c".
	''' </summary>
	Public Function GetWayAttrib(ByRef objStrElm As IXMLDOMElement) As String

		Dim strWay As String
        Dim objA As IXMLDOMElement

        GetWayAttrib = ""
        If objStrElm Is Nothing Then Exit Function

        strWay = rpU.GetAttribute(objStrElm, "way")
        If strWay <> "" Then
            GetWayAttrib = strWay
            Exit Function
        End If

        objA = objStrElm
        strWay = "/" & objA.nodeName
        Do While rpU.GetAttribute(CType(objA.parentNode, IXMLDOMElement), "type") = "a"
            objA = CType(objA.parentNode, IXMLDOMElement)
            strWay = "/" & objA.nodeName & strWay
        Loop
        Call objStrElm.setAttribute("way", strWay)
        GetWayAttrib = strWay

    End Function
	
	''' <summary>
	''' Exposes the last recorded error; check it after a method returns False or Nothing without
	''' raising.
	''' </summary>
	Public ReadOnly Property Error_Renamed() As CError
		Get
			Error_Renamed = mobjError
		End Get
	End Property
	
	''' <summary>
	''' Either raises the error, or records it in mobjError and posts it through fTools.AddFormInfo.
	''' A number of 0 becomes 258, and an empty procedure name is recorded as "unknown".
	''' </summary>
	Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0, Optional ByRef blnByException As Boolean = False)
		
		If blnByException Then
			Err.Raise(IIf(intNo = 0, 258, intNo), strProcedure, strDescr)
		Else
			With mobjError
				.ClassName = "CToolUtilities"
				.Description = ftLang("CUtils", 6, 1, 1) & strDescr
				.Number = IIf(intNo = 0, 258, intNo)
				.ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)
				Call fTools.AddFormInfo(.ProcedureName & ": " & .Description, False)
			End With
		End If
		
	End Sub
	
End Class
