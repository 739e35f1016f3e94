' Validates a brace expression that names a document definition and then alternates reference
' steps and join steps, following each reference to its target element and checking that the final
' element's source document type matches the expected type. A valid expression returns in a
' normalized "~in" form. Each rule failure records error 154 on mobjError with a localized reason.
' GetDocDefForXPathChk finds a document definition either in the script's own segment or in an
' external application's definitions.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvCmpSpecFuns

	'Returns the document definition that corresponds to the Doc Def
	'in strDocDefName. strDocDefName has one of two formats:
	'1) DocDefName
	'   in this case, DocDef is searched in the matching segment declared in the XDelScript
	'2) ApplName:DocDefName
	'   in this case DocDef is searched in the external definition of Application ApplName.
	Private Function GetDocDefForXPathChk(ByRef objMatchElm As MSXML2.IXMLDOMElement, ByRef strDocDefName As String, Optional ByRef strAddRef As String = "") As MSXML2.IXMLDOMElement
		
		' A colon selects the external-application form. The text before it is the application and
		' the text after it is the definition name.
		If InStr(1, strDocDefName, ":", CompareMethod.Text) > 0 Then
            ' call is in the form ApplName:DocDefName
            GetDocDefForXPathChk = objMatchElm.selectSingleNode("/XDS/External_Definitions/External_Application[@name='" & rpU.SubstrBefore(strDocDefName, ":") & "']/DocumentDef[name='" & rpU.SubstrAfter(strDocDefName, ":") & "']")
            ' strAddRef is ByRef, so the caller also sees the rewritten path.
            If Not GetDocDefForXPathChk Is Nothing And Not strAddRef = "" Then
                ' Turns area and element steps into bare names and drops the first step. For
                ' example, "/area[@name='A']/element[@name='B']" becomes "/A/B", then "A/B", and
                ' finally "/B".
                strAddRef = "/" & rpU.SubstrAfter(Mid(Replace(Replace(Replace(Replace(strAddRef, "/area", "/*"), "/element", "/*"), "*[@name='", ""), "']", ""), 2), "/")
                GetDocDefForXPathChk = rXdU.SelectExternalSegment(strAddRef, GetDocDefForXPathChk, objMatchElm, Nothing)
            End If
		Else
            ' call is in the form DocDefName
            GetDocDefForXPathChk = objMatchElm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strDocDefName & "']" & strAddRef)
		End If
		
	End Function
	
	Private Function CheckBraceExpress(ByRef strBraceExpress As String, ByRef objMatchSegm As MSXML2.IXMLDOMElement, ByRef strMatchDocType As String, ByRef strAttribName As String, ByRef strContext As String, ByRef blnIntf As Boolean, ByRef blnAllCompl As Boolean, ByRef strInfluenceAttrNm As String, ByRef blnMakeLblList As Boolean) As String
		
		Dim arrBraceSteps() As String
		Dim strAbsRefWithSource As String
		Dim objTargetElm As MSXML2.IXMLDOMElement
		Dim strDocDefName As String
		Dim strClassText As String
        Dim i As Short
        Dim blnStepOver As Boolean
		
		strAbsRefWithSource = ""
		CheckBraceExpress = ""
		strClassText = rpLang("CblvCmpSpecFuns", 35, 7)
		
		If strBraceExpress = "" Then GoTo ExitCheckBraceExpress
		If Not Left(strBraceExpress, 1) = "~" Then GoTo ExitCheckBraceExpress
		
		' The expression starts with "~", so element 0 is empty and element 1 is the document
		' step. The document step's first two characters are a prefix that is skipped.
		arrBraceSteps = Split(strBraceExpress, "~")
		strDocDefName = Mid(arrBraceSteps(1), 3)
		If strDocDefName = "" Then GoTo ExitCheckBraceExpress
		' Definitions that are views or pseudo documents cannot start a brace expression.
		objTargetElm = objMatchSegm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strDocDefName & "' and not(view-of[.!='']) and not(pseudo[.!='none' and .!=''])]")
		If objTargetElm Is Nothing Then GoTo ExitCheckBraceExpress
		
		' Steps must alternate: an "a" reference step, then a "jd" join step. blnStepOver starts
		' False, so a reference step is expected first.
		For i = 2 To UBound(arrBraceSteps)
			If Not blnStepOver Then
				If Not Left(arrBraceSteps(i), 1) = "a" Then
					strClassText = rpLang("CblvCmpSpecFuns", 35, 8)
					GoTo ExitCheckBraceExpress
				End If
				CheckBraceExpress = CheckOneAbsRef(Mid(arrBraceSteps(i), 3), strAbsRefWithSource, objTargetElm, strDocDefName, strAttribName, blnIntf, True, blnAllCompl, strContext, strInfluenceAttrNm, True, blnMakeLblList, Nothing)
				' An error raised by CheckOneAbsRef is kept as it is, not replaced by error 154.
				If Not mobjError.Number = 0 Then GoTo TerminateCheckBraceExpress
				' The resolved reference becomes the new target element and document for the next
				' step.
				objTargetElm = objMatchSegm.selectSingleNode(CheckBraceExpress)
				strDocDefName = rXdU.GetDocumentNameFromXDSPath(CheckBraceExpress)
				blnStepOver = True
			Else
				If Not Left(arrBraceSteps(i), 2) = "jd" Then
					strClassText = rpLang("CblvCmpSpecFuns", 35, 9)
					GoTo ExitCheckBraceExpress
				End If
				blnStepOver = False
			End If
		Next i
		
		' If no reference step was read, or the last step was a join, the expression is
		' incomplete.
		If Not blnStepOver Then
			strClassText = rpLang("CblvCmpSpecFuns", 35, 10)
		ElseIf Not (strMatchDocType = rpU.SubstrBetween(rpU.GetAttribute(objTargetElm, "source"), ":")) Then 
			strClassText = rpLang("CblvCmpSpecFuns", 35, 11) & strMatchDocType & rpLang("CblvCmpSpecFuns", 35, 11, 2) & rpU.SubstrBetween(rpU.GetAttribute(objTargetElm, "source"), ":")
		Else
			CheckBraceExpress = "~in" & strDocDefName & strAbsRefWithSource
			GoTo TerminateCheckBraceExpress
		End If
		
' All rule failures end here with error 154, the reason text and the translated expression.
ExitCheckBraceExpress: 
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = rpLang("CblvCmpSpecFuns", 35, 12) & strClassText & vbCrLf & rpLang("CblvCmpSpecFuns", 35, 12, 2) & rpU.TranslateExpress(strBraceExpress, True, False)
			.ProcedureName = "CheckBraceExpress"
			.Number = 154
		End With
TerminateCheckBraceExpress: 
		
	End Function
End Class
