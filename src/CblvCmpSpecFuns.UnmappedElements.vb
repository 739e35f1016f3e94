' Checks and normalizes the "unmapped" child elements of a mapping element in an XML definition
' document, and rewrites their attributes in place. CheckUnmappedElements first resolves each
' child's ref to a definition node. A ref that starts with a colon is looked up in the external
' application document definition, and any other ref is looked up under the "content" of the
' mapping element's parent. Errors raised in the loop go to a shared handler that fills mobjError,
' and after several helper calls the loop also checks mobjError.Number; either way the function
' returns False. PrepareMappMethodStringValue separately reduces a mapping-method value to an
' allowed keyword or a quoted literal, and Option Compare Text makes the string comparisons here
' case-insensitive.
Option Compare Text

Imports MSXML2

Partial Friend Class CblvCmpSpecFuns
	
	' Declaration of variables for the local actualization of this object
	
	' ************************************************************************************************************
	'   PUBLIC FUNCTIONS
	' ************************************************************************************************************
	Private Function PrepareMappMethodStringValue(ByRef strValue As String) As String
		' Returns the keyword in lower case, a quoted literal unchanged, or an empty string for
		' anything else; e.g. "Space" gives "space", "'abc'" gives "'abc'", and "'a'b'" gives ""
		' because InStr from position 2 finds the inner apostrophe at 3, not at 5.
		Dim strResult As String = ""
		Select Case LCase(strValue)
			Case "space", "tab", "line-end", "apostrophe"
				' The String value "space", "tab","line-end" and "apostrophe" can be worked out by the normal reading process
				strResult = LCase(strValue)
			Case Else
				' I.e. "'Producion only'"
				' Sentece (output-method:'Produce only') indicates an apostophe in the language to be translated
				' This version of RpTransfer releases only apostroph or [space,tab,line-end]
				If Left(strValue, 1) = "'" And Right(strValue, 1) = "'" And Len(strValue) >= 2 Then
					' Apostrofes needs to be located to the first and last character position:
					If InStr(2, strValue, "'", CompareMethod.Text) = Len(strValue) Then
						' StrValue meets the requirement (The first and last character position is an apostroph)
						strResult = strValue
					End If
				End If
		End Select
		PrepareMappMethodStringValue = strResult
	End Function

	Public Function CheckUnmappedElements(ByRef objMappToAppElm As IXMLDOMElement) As Boolean
		Dim strUnmappedElmRef As String
		Dim objMapToDocDefElm As IXMLDOMElement
		Dim objDocumentAppNodeList As IXMLDOMNodeList
		Dim objMapToAppElm As IXMLDOMElement
		Dim objUnmappedElm As IXMLDOMElement
		Dim objDocumentAppDef As IXMLDOMElement
		Dim strExternalDocType As String
		Dim strExternalDocSection As String
		Dim arrTmp() As String
		Dim blnExternalStatement As Boolean
		Dim strTmpStrInitial As String
		Dim strTmpStrSecrecyLev As String
		Dim strTmpStr As String

		' A Nothing argument leaves the function returning its default False without touching
		' mobjError.
		If objMappToAppElm Is Nothing Then Exit Function
		' Reference holds this element's path during the check and is cleared only on success, so
		' an error report still carries it.
		mobjError.Reference = rXdU.GetSegmentWayInXDS(objMappToAppElm)
		On Error GoTo ErrorHandler
		
		strExternalDocType = objMappToAppElm.getAttribute("application")
		strExternalDocSection = objMappToAppElm.getAttribute("document")
		
		objMapToDocDefElm = Me.GetExternalAppDocDefNode(strExternalDocType, strExternalDocSection, "", Nothing, Nothing, False)
		
		' The parent is the base for local refs below; the unmapped children themselves are taken
		' from the argument element, not from the parent.
		objMapToAppElm = objMappToAppElm.parentNode
		
		objDocumentAppNodeList = objMappToAppElm.selectNodes("unmapped")
		
		For Each objUnmappedElm In objDocumentAppNodeList
			strUnmappedElmRef = Trim(rpU.GetAttribute(objUnmappedElm, "ref"))
			On Error GoTo ErrorHandler
			If strUnmappedElmRef = "" Then
				Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 21, 1, 1, False, "", False))
			End If
			' An external ref must split into exactly three parts, with the first two empty and
			' the third a path: "::/a/b" gives ("", "", "/a/b"), while ":/a" yields only two parts
			' and ":x:/a" has a non-empty middle part, so both of those raise.
			blnExternalStatement = (Left(strUnmappedElmRef, 1) = ":")
			If blnExternalStatement Then
				arrTmp = Split(strUnmappedElmRef, ":", 3, CompareMethod.Text)
				If UBound(arrTmp) = 2 Then
					If arrTmp(0) <> "" Or arrTmp(1) <> "" Or Left(arrTmp(2), 1) <> "/" Then
						blnExternalStatement = False
					End If
				Else
					blnExternalStatement = False
				End If
				If Not blnExternalStatement Then
					Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 21, 2, 1, False, "", False) & strUnmappedElmRef & rpLang("CblvCmpSpecFuns", 21, 2, 2, False, "", False))
				End If
				objDocumentAppDef = rXdU.SelectExternalSegment(arrTmp(2), objMapToDocDefElm, objMappToAppElm, Nothing)
			Else
				' Local refs are converted to a path and looked up under the parent's content
				' element.
				objDocumentAppDef = objMapToAppElm.selectSingleNode("content" & rXdU.ConvertSimpRefToXDSPath(strUnmappedElmRef, False))
			End If
			If objDocumentAppDef Is Nothing Then
				Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 21, 3, 1, False, "", False) & strUnmappedElmRef & rpLang("CblvCmpSpecFuns", 21, 3, 2, False, "", False))
			End If
			
			strTmpStrInitial = CreateStrInitial(objDocumentAppDef, False, "", rpU.GetAttribute(objUnmappedElm, "initial"))
			rpU.SetFullAttribute(objUnmappedElm, "initial", strTmpStrInitial, False, False, 0L)
			If mobjError.Number <> 0 Then Exit Function
			
			' The secrecy level comes from the mapping element's value, the element's own value
			' and the application default, and it must be stored before the section step, which
			' reads it back from the attribute.
			strTmpStrSecrecyLev = CreateStrSecrecyLev(rpU.GetAttribute(objMappToAppElm, "secrecy-lev"), rpU.GetAttribute(objUnmappedElm, "secrecy-lev"), rpSettings.AppSettings.InitDocumentSecrecyLev, "", "", "")
			rpU.SetFullAttribute(objUnmappedElm, "secrecy-lev", strTmpStrSecrecyLev, False, False, 0L)
			
			strTmpStr = CreateStrSection(rpU.GetAttribute(objMappToAppElm, "section"), rpU.GetAttribute(objUnmappedElm, "section"), rpSettings.AppSettings.InitDocumentSection, rpU.GetAttribute(objUnmappedElm, "secrecy-lev"), "", "", "", False, "", "", "", "")
			rpU.SetFullAttribute(objUnmappedElm, "section", strTmpStr, False, False, 0L)
			If mobjError.Number <> 0 Then Exit Function
			
			strTmpStrSecrecyLev = CreateStrSecrecyLev("", rpU.GetAttribute(objUnmappedElm, "release-level"), "", "", "", "")
			rpU.SetFullAttribute(objUnmappedElm, "release-level", strTmpStrSecrecyLev, False, False, 0L)
			
			' The same dependency applies here: release-section reads the release-level stored
			' just above.
			strTmpStr = CreateStrSection("", rpU.GetAttribute(objUnmappedElm, "release-section"), "", rpU.GetAttribute(objUnmappedElm, "release-level"), "", "", "", False, "", "", "", "")
			rpU.SetFullAttribute(objUnmappedElm, "release-section", strTmpStr, False, False, 0L)
			If mobjError.Number <> 0 Then Exit Function
			
			' Local refs get input-on and input-method, and external refs get output-on and
			' output-method; CreateStrMappMethod's third argument is True only in the external
			' case.
			If Not blnExternalStatement Then
				strTmpStr = CreateStrInputOn(objUnmappedElm, objUnmappedElm.parentNode)
				rpU.SetFullAttribute(objUnmappedElm, "input-on", strTmpStr, False, False, 0L)
				If mobjError.Number <> 0 Then Exit Function
			End If
			If blnExternalStatement Then
				strTmpStr = CreateStrOutputOn(objUnmappedElm)
				rpU.SetFullAttribute(objUnmappedElm, "output-on", strTmpStr, False, False, 0L)
				If mobjError.Number <> 0 Then Exit Function
			End If
			If Not blnExternalStatement Then
				strTmpStr = CreateStrMappMethod(objUnmappedElm, objMappToAppElm, False)
				rpU.SetFullAttribute(objUnmappedElm, "input-method", strTmpStr, False, False, 0L)
				If mobjError.Number <> 0 Then Exit Function
			End If
			If blnExternalStatement Then
				strTmpStr = CreateStrMappMethod(objUnmappedElm, objMappToAppElm, True)
				rpU.SetFullAttribute(objUnmappedElm, "output-method", strTmpStr, False, False, 0L)
				If mobjError.Number <> 0 Then Exit Function
			End If
			strTmpStr = CreateStrMappMode(rpU.GetAttribute(objUnmappedElm, "mode"), objUnmappedElm)
			rpU.SetFullAttribute(objUnmappedElm, "mode", strTmpStr, False, False, 0L)
			If mobjError.Number <> 0 Then Exit Function
			
		Next objUnmappedElm
		
		' This is reached only when every child has passed, and an empty list of unmapped elements
		' also returns True.
		CheckUnmappedElements = True
		mobjError.Reference = ""
		Exit Function
		
' Errors raised above, including the ref checks, land here; mobjError gets number 247 and a
' prefixed description, and the function returns False.
ErrorHandler: 
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = rpLang("CblvCmpSpecFuns", 21, 4, 1, False, "", False) & Err.Description
			.Number = 247
			.ProcedureName = "CheckUnmappedElements"
		End With
		On Error GoTo 0
	End Function

End Class
