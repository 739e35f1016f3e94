Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Imports Microsoft.VisualBasic

Partial Friend Class CblvCmpDocumentDefs

#Region "Private procedures"

	'********************************************************************************
	'Description:   Checks correctness of 'users-register'
	'               Normalizes the value to 'true' or 'false'
	'
	'Parameters:    objDocumentDef - Document definition element
	'
	'Returns:       True   -   Check was successful
	'				False  -   There is an error in document definition
	'
	'********************************************************************************
	Private Function CheckUsersRegister(ByRef objDocumentDef As IXMLDOMElement) As Boolean

		Dim strUsersRegister As String
		Dim strErrDescr As String

		' Empty text is accepted and leaves the element unchanged. Matching ignores case and
		' surrounding spaces.
		strUsersRegister = LCase(Trim(rpU.GetChildNdText(objDocumentDef, "users-register")))
		If strUsersRegister = vbNullString Then
			CheckUsersRegister = True
			Exit Function
		ElseIf strUsersRegister = "yes" Or strUsersRegister = "true" Then 
			'UPGRADE_WARNING: Couldn't resolve default property of object objDocumentDef.selectSingleNode().text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			objDocumentDef.selectSingleNode("users-register").text = "true"
			' The text is already normalized to "true" before this test, so it stays rewritten
			' even when an error is reported.
			If Not rXdU.IsItDbDocDefElem(objDocumentDef) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				strErrDescr = rpLang("CblvCmpDocumentDefs", 9, 4)
			Else
				CheckUsersRegister = True
				Exit Function
			End If
		ElseIf strUsersRegister = "no" Or strUsersRegister = "false" Then 
			'UPGRADE_WARNING: Couldn't resolve default property of object objDocumentDef.selectSingleNode().text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			objDocumentDef.selectSingleNode("users-register").text = "false"
			CheckUsersRegister = True
			Exit Function
		Else
			'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			strErrDescr = rpLang("CblvCmpDocumentDefs", 9, 5) & rpU.GetChildNdText(objDocumentDef, "users-register") & rpLang("CblvCmpDocumentDefs", 9, 5, 2)
		End If

		' Only error paths reach this block. The result is never set here, so the function returns
		' False with error 153.
		With mobjError
			.ClassName = "CblvCmpDocumentDefs"
			'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			.Description = strErrDescr & vbCrLf & rpLang("CblvCmpDocumentDefs", 9, 6) & rpU.GetChildNdText(objDocumentDef, "label") & "."
			.Number = 153
			.ProcedureName = "CheckUsersRegister"
			.Reference = rXdU.GetSegmentWayInXDS(objDocumentDef)
		End With

	End Function

	'********************************************************************************
	'Description:   Checks correctness of info about application (DAD definition)
	'
	'
	'Parameters:    objDocumentDef - Document definition element
	'
	'Returns:       True   -   Check was successful
	'				False  -   There is an error in document definition
	'
	'Attributes:    O    objDocumentDef
	'
	'********************************************************************************
	Public Function CheckDadInfo(ByRef objDocumentDef As IXMLDOMElement) As Boolean

		Dim strErrDescr As String
		Dim strDadDefinition As String
		Dim strAppType As String

		strDadDefinition = rpU.GetChildNdText(objDocumentDef, "dad-info")
		' A missing app-type is accepted without further checks, and EMAIL needs no folder.
		strAppType = UCase(Trim(rpU.GetWordValue(strDadDefinition, "app-type")))

		If Not (strAppType = vbNullString) Then

			Select Case strAppType
				
				Case "EMAIL"
					CheckDadInfo = True
					Exit Function
					
				Case "CALENDAR", "CONTACT", "JOURNAL", "NOTES", "TASK"
					
					strAppType = Trim(rpU.GetWordValue(strDadDefinition, "app-folder"))
					' The folder must contain "PUBLIC" and a ":" at position 5 or later.
					' "PUBLIC:Contacts" passes, while "PUBLIC" or ":PUBLIC" fails. strAppType now
					' holds the folder, so the message shows the folder, not the type.
					If (strAppType = vbNullString Or InStr(1, strAppType, "PUBLIC", vbTextCompare) = 0 Or InStr(5, strAppType, ":", vbTextCompare) = 0) Then
						'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						strErrDescr = rpLang("CblvCmpDocumentDefs", 9, 7)
					Else
						CheckDadInfo = True
						Exit Function
					End If
					
				' For an unknown type, strAppType still holds the upper-cased type, and it goes
				' into the message.
				Case Else
					'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					strErrDescr = rpLang("CblvCmpDocumentDefs", 9, 8)
					
			End Select
			
		Else
			CheckDadInfo = True
			Exit Function
		End If

		' Only error paths reach here; the function returns False with error 142.
		With mobjError
			.ClassName = "CblvCmpDocumentDefs"
			'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object rpU.GetChildNdText(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			.Description = rpLang("CblvCmpDocumentDefs", 9, 9) & rpU.GetChildNdText(objDocumentDef, "name") & rpLang("CblvCmpDocumentDefs", 9, 9, 2) & strAppType & "'" & strErrDescr
			.Number = 142
			.ProcedureName = "CheckDadInfo"
			.Reference = rXdU.GetSegmentWayInXDS(objDocumentDef)
		End With

	End Function

	'********************************************************************************
	'Description:   Checks correctness of 'pseudo'
	'
	'Parameters:    objDocumentDef - Document definition element
	'
	'Returns:       True   -   Check was successful
	'				False  -   There is an error in document definition
	'
	'Attributes:   O   objDocumentDef
	'
	'********************************************************************************
	Private Function CheckPseudoParam(ByRef objDocumentDef As IXMLDOMElement) As Boolean
		' Every Err.Raise below jumps to HandleError, which records error 201 and appends the
		' raised text to the description, so the function returns False on any bad item.
		On Error GoTo HandleError

		Dim intPsarNum As Short
		Dim strPseudo As String
		Dim strParamName As String
		Dim strParamValue As String
		Dim arrAttributes() As String
		Dim bolViewOf As Boolean
		Dim strType As String

		strPseudo = Trim(rpU.GetChildNdText(objDocumentDef, "pseudo"))
		If strPseudo <> vbNullString Then
			arrAttributes = Split(strPseudo, ";")
			For intPsarNum = 0 To UBound(arrAttributes)
				' A trailing ";" leaves an empty last item, which is skipped here and still keeps
				' its empty slot in the array.
				If intPsarNum = UBound(arrAttributes) And Trim(arrAttributes(intPsarNum)) = vbNullString Then
					Exit For
				End If
				strParamName = Trim(rpU.SubstrBefore(arrAttributes(intPsarNum), ":"))
				strParamValue = Trim(rpU.SubstrAfter(arrAttributes(intPsarNum), ":"))
				If strParamName = vbNullString Or strParamValue = vbNullString Then
					'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Err.Raise(1, "", rpLang("CblvCmpDocumentDefs", 9, 10))
				End If
				' This is reset for every item so an earlier "of" item doesn't let a later value
				' skip the QName check.
				bolViewOf = False
				' The type is chosen by the first four characters of the name, compared
				' case-insensitively under Option Compare Text. So "string", "Varchar" and
				' "numbers" all match, and "of" only matches a name of up to four characters
				' starting with "of".
				strType = Left(strParamName, 4)
				Select Case strType
					
					' An "of" value must name a database document definition; it is stored
					' lowercased and skips the QName check.
					Case "of"
						'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						If Not rXdU.IsItDbDocDefElem(rXdU.GetDocElemByName(LCase(strParamValue), objDocumentDef)) Then Err.Raise(1, "", rpLang("CblvCmpDocumentDefs", 9, 11) & strParamValue & rpLang("CblvCmpDocumentDefs", 9, 11, 2))
						strParamValue = LCase(strParamValue)
						strParamName = "of"
						bolViewOf = True
					
					Case "str", "stri", "char", "varc", "text", "img", "imag", "vid", "vide"
						strParamName = "string"
					
					Case "numb", "curr", "nkey"
						strParamName = "number"
						
					Case "bool"
						strParamName = "boolean"
						
					Case "date"
						strParamName = "date"
						
					Case "time"
						strParamName = "time"
						
					Case "dttm"
						strParamName = "date-time"
						
					Case Else
						'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						Err.Raise(1, "", rpLang("CblvCmpDocumentDefs", 9, 12) & strParamName & rpLang("CblvCmpDocumentDefs", 9, 12, 2))
						
				End Select
				If Not bolViewOf Then
					'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					If Not rpU.IsItValidQName(strParamValue) Then Err.Raise(1, "", rpLang("CblvCmpDocumentDefs", 10, 1) & strParamValue & rpLang("CblvCmpDocumentDefs", 10, 1, 2))
				End If
				' Each item is rewritten in canonical form, e.g. "numb : Amount" becomes
				' "number:Amount".
				arrAttributes(intPsarNum) = strParamName & ":" & strParamValue
			Next intPsarNum
			strPseudo = Join(arrAttributes, ";")
			' This drops the ";" that Join adds before that empty last slot. For example, "a:b;"
			' becomes "string:b;" and then "string:b".
			If Right(strPseudo, 1) = ";" Then strPseudo = Mid(strPseudo, 1, Len(strPseudo) - 1)

			'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object rpU.GetChildNdText(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Trim(rpU.GetChildNdText(objDocumentDef, "view-of")) <> vbNullString Then Err.Raise(1, "", rpLang("CblvCmpDocumentDefs", 10, 2))
		End If
		rpU.SetChildNdText(objDocumentDef, "pseudo", strPseudo)
		' An empty pseudo text removes the element instead of keeping it empty.
		If strPseudo = "" Then objDocumentDef.removeChild(objDocumentDef.selectSingleNode("pseudo"))

		CheckPseudoParam = True

		On Error GoTo 0
		Exit Function

HandleError: 
		With mobjError
			.ClassName = "CblvCmpDocumentDefs"
			'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			.Description = rpLang("CblvCmpDocumentDefs", 10, 3) & strPseudo & rpLang("CblvCmpDocumentDefs", 10, 3, 2) & rpU.GetChildNdText(objDocumentDef, "name") & "." & vbCrLf & Err.Description
			.Number = 201
			.ProcedureName = "CheckPseudoParam"
			.Reference = rXdU.GetSegmentWayInXDS(objDocumentDef)
		End With
		On Error GoTo 0

	End Function

	'********************************************************************************
	'Description:   Checks correctness of 'view-of'
	'
	'Parameters:    objDocumentDef - Document definition element
	'
	'Returns:       True   -   Check was successful
	'				False  -   There is an error in document definition
	'
	'********************************************************************************
	Private Function CheckViewOfParam(ByRef objDocumentDef As IXMLDOMElement) As Boolean

		Dim objViewOfDocumentDef As IXMLDOMElement
		Dim strErrDescr As String

		'UPGRADE_WARNING: Couldn't resolve default property of object rpU.GetChildNdText(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If rpU.GetChildNdText(objDocumentDef, "view-of") = vbNullString Then
			CheckViewOfParam = True
			Exit Function
		End If

		'UPGRADE_WARNING: Couldn't resolve default property of object rpU.GetChildNdText(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If rpU.GetChildNdText(objDocumentDef, "view-of") = rpU.GetChildNdText(objDocumentDef, "name") Then
			'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			strErrDescr = rpLang("CblvCmpDocumentDefs", 10, 4)
		Else
			'UPGRADE_WARNING: Couldn't resolve default property of object rpU.GetChildNdText(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			objViewOfDocumentDef = rXdU.GetDocElemByName(rpU.GetChildNdText(objDocumentDef, "view-of"), objDocumentDef)
			If objViewOfDocumentDef Is Nothing Then
				'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				strErrDescr = rpLang("CblvCmpDocumentDefs", 10, 5)
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object rpU.GetChildNdText(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				If rpU.GetChildNdText(objViewOfDocumentDef, "view-of") <> vbNullString Then
					'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					strErrDescr = rpLang("CblvCmpDocumentDefs", 10, 6)
				Else
					CheckViewOfParam = True
					Exit Function
				End If
			End If
		End If

		' Only error paths reach here; the function returns False with error 105.
		With mobjError
			.ClassName = "CblvCmpDocumentDefs"
			.Description = strErrDescr & rpLang("CblvCmpDocumentDefs", 10, 7, 1) & vbCrLf & rpLang("CblvCmpDocumentDefs", 10, 7, 2) & rpU.GetChildNdText(objDocumentDef, "name") & "."
			.Number = 105
			.ProcedureName = "CheckViewOfParam"
			.Reference = rXdU.GetSegmentWayInXDS(objDocumentDef)
		End With

	End Function

	'********************************************************************************
	'Description:   Checks correctness of 'group' parameter
	'
	'Parameters:    objDocumentDef - Document definition element
	'
	'Returns:       True   -   Check was successful
	'				False  -   There is an error in document definition
	'
	'Attributes:   O    objDocumentDef
	'
	'********************************************************************************
	Private Function CheckGroupParam(ByRef objDocumentDef As IXMLDOMElement) As Boolean

		Dim strGroups() As String
		Dim intGroup As Short
				
		' Split of an empty string yields one empty item, so a missing group still makes one
		' CheckOrAddGroupDef call with "".
		strGroups = Split(rpU.GetChildNdText(objDocumentDef, "group"), ",")
		For intGroup = 0 To UBound(strGroups)
			' Each name is trimmed and lowercased for the check. The first group that fails adopts
			' the SpecFuns error and returns False.
			If mobjSpecFuns.CheckOrAddGroupDef(LCase(Trim(strGroups(intGroup))), objDocumentDef) Is Nothing Then
				mobjError.AdoptContent(mobjSpecFuns.RpError)
				Exit Function
			End If
		Next intGroup
		rpU.SetChildNdText(objDocumentDef, "group", Join(strGroups, ","))

		CheckGroupParam = True

	End Function

	'********************************************************************************
	'Description:   VYTVARA DOCASNO NOVU VERZIU
	'
	'Parameters:    objDocumentDef - Document definition element
	'
	'Returns:       True   -   Check was successful
	'				False  -   There is an error in document definition
	'
	'Attributes:    O    objDocumentDef
	'
	'********************************************************************************
	Private Function CompleteDocAdminFilters(ByRef objDocumentDef As IXMLDOMNode) As Boolean

		Dim colFilters As IXMLDOMNodeList
		Dim objFilter As IXMLDOMElement
		Dim strDocDefName As String
		Dim strFilter As String
		Dim strStopReason As String

		'UPGRADE_WARNING: Couldn't resolve default property of object GetChildNdText(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		strDocDefName = rpU.GetChildNdText(CType(objDocumentDef, IXMLDOMElement), "name") 'ziskame nazov spracovavaneho typu d

		' Only admin filters with a non-empty filter-express attribute are processed.
		colFilters = objDocumentDef.selectNodes("admin-filter[@filter-express[.!='']]")
		For	Each objFilter In colFilters

			' Filters whose expression starts with "~" are left untouched and are not prepared or
			' given release attributes.
			If Left(rpU.GetAttribute(objFilter, "filter-express"), 1) <> "~" Then
				'UPGRADE_WARNING: Couldn't resolve default property of object GetAttribute(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				strStopReason = rpU.GetAttribute(CType(objDocumentDef.selectSingleNode("./content/area"), IXMLDOMElement), "stop-reason")
				strFilter = mobjSpecFuns.PrepareExpression(rpU.GetAttribute(objFilter, "filter-express"), True, True, CType(objDocumentDef.selectSingleNode("./content/area"), IXMLDOMElement), "admin-filter", , , strDocDefName, "document", False, , False, "boolean", False, False, False, False, False, False)
				If mobjSpecFuns.RpError.Number <> 0 Then
					If mobjSpecFuns.RpError.Number <> eErrors.EmptyRequiredResult Then
						mobjError.AdoptContent(mobjSpecFuns.RpError)
						' The adopted error keeps its own reference, and the filter's path is used
						' only when it has none.
						If mobjError.Reference = vbNullString Then mobjError.Reference = rXdU.GetSegmentWayInXDS(objFilter)
					Else
						' On error 1000 the stop-reason PrepareExpression left on the area is
						' moved to the document definition, and the saved value is restored on the
						' area.
						rXdU.SetStopReason(CType(objDocumentDef, IXMLDOMElement), rpU.GetAttribute(CType(objDocumentDef.selectSingleNode("./content/area"), IXMLDOMElement), "stop-reason"))
						rpU.SetChildNdAttr(CType(objDocumentDef, IXMLDOMElement), "./content/area", "stop-reason", strStopReason)
						
						With mobjError
							.Number = 165
							'UPGRADE_WARNING: Couldn't resolve default property of object rpU.GetAttribute(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							.Description = rpU.GetAttribute(CType(objDocumentDef, IXMLDOMElement), "stop-reason")
							.ClassName = "CblvCmpSpecFuns"
							.ProcedureName = "PrepareExpression"
							.Reference = rXdU.GetSegmentWayInXDS(objFilter)
						End With
					End If
					' Resetting the number keeps a later PrepareExpression call from seeing this
					' error as its own.
					mobjSpecFuns.RpError.Number = 0
					
					With mobjError
						'UPGRADE_WARNING: Couldn't resolve default property of object rpLang(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						'UPGRADE_WARNING: Couldn't resolve default property of object rpU.GetChildNdText(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						.Description = .Description & vbCrLf & rpLang("CblvCmpDocumentDefs", 10, 15, 1) & rpU.GetChildNdText(CType(objDocumentDef, IXMLDOMElement), "label") & "'."
					End With
					' The first failing filter stops the loop with False, but filters before it
					' have already been rewritten.
					Exit Function

				Else
					
					objFilter.setAttribute("filter-express", strFilter)
					'UPGRADE_WARNING: Couldn't resolve default property of object CreateStrSecrecyLev(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					objFilter.setAttribute("release-level", mobjSpecFuns.CreateStrSecrecyLev("", rpU.GetAttribute(objFilter, "release-level"), CInt(rpSettings.AppSettings.AccNumberOfLevels), "", ""))
					'UPGRADE_WARNING: Couldn't resolve default property of object CreateStrSection(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					objFilter.setAttribute("release-section", mobjSpecFuns.CreateStrSection("", rpU.GetAttribute(objFilter, "release-section"), "", rpU.GetAttribute(objFilter, "release-level")))

				End If
			End If
		Next objFilter

		Return True
	
	End Function

#End Region

End Class
