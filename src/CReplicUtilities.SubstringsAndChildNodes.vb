Option Compare Text

Imports VB = Microsoft.VisualBasic

Partial Friend Class CReplicUtilities
	
	'local variable(s) to hold property value(s)
	''' <summary>
	''' Picks a style sheet, sets its params and transforms objOnNode into a new DOMDocument60. A
	''' passed objStyleDom takes precedence. Next, a "type:" prefix loads through CdatTlsXML by the
	''' name after the first colon. Otherwise strStyleDestinOrType is loaded as a file or URL. On a
	''' failure mstrError holds the text, and no method here clears it.
	''' </summary>
	Public Function ApplyTemplate(ByRef objOnNode As MSXML2.IXMLDOMElement, ByRef strStyleDestinOrType As String, Optional ByRef strVars As String = "", Optional ByRef blnTreatException As Boolean = False, Optional ByRef strRoleSF As String = "", Optional ByRef strDcName As String = "", Optional ByRef lngNumber As Integer = 0, Optional ByRef strSpecName As String = "", Optional ByRef blnDoNotInsertApposs As Boolean = False, Optional ByRef objStyleDom As MSXML2.DOMDocument60 = Nothing) As MSXML2.DOMDocument60
		Dim arrPar() As String 
		Dim sglCntr As Short
		Dim clsTmplt As CdatTlsXML
		Dim arrAns() As String

		If strVars Is Nothing Then strVars = ""
		If VB.IsNothing(objStyleDom) Then objStyleDom = Nothing
		If Not objStyleDom Is Nothing Then
		ElseIf VB.Left(strStyleDestinOrType, 5) = "type:" Then 
			clsTmplt = New CdatTlsXML
			If Not clsTmplt.Load(RpTransfer.rpU.SubstrAfter(strStyleDestinOrType, ":"), strRoleSF, strDcName, lngNumber, strSpecName, False) Then
				If blnTreatException = False Then
					' This error is raised only when blnTreatException is False. Either way the
					' function then returns Nothing.
					Err.Raise(258, ftTransfer.ftLang("CUtils", 2, 5, 1, False) & clsTmplt.Error_Renamed.Description, "ApplyTemplate")
				End If
				Exit Function
			End If
			objStyleDom = clsTmplt.DOM
		Else
			objStyleDom = New MSXML2.DOMDocument60
			If objStyleDom.load(strStyleDestinOrType) = False Then
				mstrError = ftTransfer.ftLang("CUtils", 2, 6, 1, False) & strStyleDestinOrType & "." & vbCrLf & objStyleDom.parseError.reason & ftTransfer.ftLang("CUtils", 2, 6, 2, False) & CStr(objStyleDom.parseError.line) & ftTransfer.ftLang("CUtils", 2, 6, 3, False) & CStr(objStyleDom.parseError.linepos) & ")" & vbCrLf & objStyleDom.parseError.srcText
				Exit Function
			End If
		End If
		
		' A passed objStyleDom is edited in place, so these values stay in the caller's document
		' after the call.
		If strVars <> "" Then
			arrPar = VB.Split(strVars, ";")
			For sglCntr = 0 To UBound(arrPar)
				arrAns = VB.Split(arrPar(sglCntr), ":")
				' strVars has the form "name:value;name2:value2". Each name must match a top-level
				' element of the style sheet, or selectSingleNode returns Nothing and setting
				' .text raises. Anything after a second colon in a pair is dropped. The value is
				' wrapped in apostrophes so XSLT reads it as a string literal.
				' blnDoNotInsertApposs leaves it as an XPath expression.
				objStyleDom.selectSingleNode("/*/*[@name='" & arrAns(0) & "']/@select").text = VB.IIf(blnDoNotInsertApposs, "", "'") & arrAns(1) & VB.IIf(blnDoNotInsertApposs, "", "'")
			Next 
		End If
		
		ApplyTemplate = New MSXML2.DOMDocument60
		
		' These properties must be set before transformNodeToObject. The sheet may call document()
		' and run script, but it does not resolve external entities.
		SetDomExternalsPoprs(objStyleDom)
		' The handler is armed only around the transform, so with blnTreatException a transform
		' failure ends up in mstrError instead of propagating.
		If blnTreatException Then On Error GoTo err_done
		objOnNode.transformNodeToObject(objStyleDom, ApplyTemplate)
		If blnTreatException Then On Error GoTo 0
		' The load succeeded and the output document is still returned; only mstrError reports the
		' parse problem.
		If ApplyTemplate.parseError.errorCode Then
			mstrError = ftTransfer.ftLang("CUtils", 2, 7, 1, False) & ApplyTemplate.parseError.reason & "." & vbCrLf & ftTransfer.ftLang("CUtils", 2, 7, 2, False) & CStr(ApplyTemplate.parseError.line) & ftTransfer.ftLang("CUtils", 2, 7, 3, False) & CStr(ApplyTemplate.parseError.linepos) & vbCrLf & ApplyTemplate.parseError.srcText
		End If
		'showing result
		
		Exit Function
err_done: 
		mstrError = ftTransfer.ftLang("CUtils", 2, 8, 1, False) & strStyleDestinOrType & ". " & Err.Description
		
	End Function

	Public Sub SetDomExternalsPoprs(ByRef objDom As MSXML2.DOMDocument60)
		If objDom Is Nothing Then objDom = New MSXML2.DOMDocument60
		objDom.resolveExternals = False
		objDom.setProperty("AllowDocumentFunction", True)
		objDom.setProperty("ResolveExternals", False)
		objDom.setProperty("AllowXsltScript", True)
		
	End Sub
	
	Public Sub AppendTxtNd(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strText As String)
		' Empty text adds no node, so no empty text child is created.
		If strText = "" Then Exit Sub
		objParNd.appendChild(objParNd.ownerDocument.createTextNode(strText))
	End Sub
	
	
	''' <summary>
	''' MakeRelPathFromAToB builds a path that leads from absolute ref A to absolute ref B. Example:
	''' A="/a/b/c", B="/a/d". Step "a" matches; "b" differs, so "b" and "c" each add "/..", giving
	''' sglPathDeep=2. Copying of B then starts at index 3-2+1=2, which gives "./../../d". If A
	''' equals B, the result is "." (or "self::*" when blnUseSelfPatern is set).
	''' </summary>
	Public Function MakeRelPathFromAToB(ByRef strAbsRefA As String, ByRef strAbsRefB As String, Optional ByVal blnSkipTheDot As Boolean = False, Optional ByVal blnUseSelfPatern As Boolean = False) As String
		
        Dim arrParsA() As String
        Dim arrParsB() As String
        Dim strAns As String = ""
        Dim sglCntr As Short
        Dim sglPathDeep As Short
        Dim blnTailFound As Boolean
        Dim strTmp As String
        Dim ssn As Short
        Dim lngInd As Integer

        If strAbsRefA = "" Or strAbsRefB = "" Then Return strAns

        ' If either ref lacks a leading "/", strAns is still "" and that is what is returned.
        If VB.Left(strAbsRefA, 1) <> "/" Or VB.Left(strAbsRefB, 1) <> "/" Then

            'supposed to be relative links which obviously should be left as they are
        Else
            arrParsA = VB.Split(strAbsRefA, "/")
            arrParsB = VB.Split(strAbsRefB, "/")
            strTmp = "."
            For sglCntr = 1 To UBound(arrParsA)
                lngInd = sglCntr
                ' Under Option Compare Text this comparison ignores case. A step missing from B
                ' reads as empty, so a B shorter than A counts as diverging.
                If GetArrItemText(arrParsB, lngInd) <> arrParsA(sglCntr) Then
                    ' Once set, the flag stays True, so every step of A from the first difference
                    ' onward adds a "..".
                    blnTailFound = True
                End If
                If blnTailFound Then
                    strTmp = strTmp & "/.."
                    sglPathDeep = sglPathDeep + 1
                End If
            Next sglCntr
            ssn = UBound(arrParsA) - sglPathDeep + 1

            For sglCntr = ssn To UBound(arrParsB)
                strTmp = strTmp & "/" & arrParsB(sglCntr)
            Next sglCntr

            ' With blnSkipTheDot, "./../d" becomes "../d".
            If blnSkipTheDot And StartsWith(strTmp, "./") Then
                strAns = strTmp.Substring(2)
            Else
                strAns = strTmp
            End If
            If strAns = "." And blnUseSelfPatern Then strAns = "self::*"

        End If
        Return strAns
	End Function
	
	Public Function GetNodeIndexRef(ByRef objNd As MSXML2.IXMLDOMNode) As String
        Dim objPar As MSXML2.IXMLDOMElement
        Dim objCurEl As MSXML2.IXMLDOMNode
        Dim strAttrP As String = ""
        GetNodeIndexRef = ""
        If objNd Is Nothing Then Exit Function
        objCurEl = objNd
        objPar = GetParentElement(objCurEl)
        If objNd.nodeType = MSXML2.DOMNodeType.NODE_ATTRIBUTE Then strAttrP = "@"
        Do While Not objPar Is Nothing
            GetNodeIndexRef = "/" & strAttrP & objCurEl.nodeName & VB.IIf(strAttrP = "", "[" & CStr(objCurEl.selectNodes("preceding-sibling::" & objCurEl.nodeName).length + 1) & "]", "") & GetNodeIndexRef
            strAttrP = ""
            objCurEl = objPar
            objPar = GetParentElement(objCurEl)
        Loop
        GetNodeIndexRef = "/" & objCurEl.nodeName & GetNodeIndexRef

	End Function
	
	Public Function GetParentElement(ByRef objNd As MSXML2.IXMLDOMNode) As MSXML2.IXMLDOMElement
		Dim objOutp As MSXML2.IXMLDOMElement
		
		GetParentElement = Nothing
		If objNd Is Nothing Then Exit Function
		If objNd.nodeType = MSXML2.DOMNodeType.NODE_DOCUMENT Then Exit Function
		If objNd.nodeType = MSXML2.DOMNodeType.NODE_ATTRIBUTE Then
			On Error Resume Next
			' In the DOM an attribute's parentNode is Nothing, so the owning element is found
			' through the parent axis.
			objOutp = objNd.selectSingleNode("parent::*")
			On Error GoTo 0
		Else
			On Error Resume Next
			objOutp = objNd.parentNode
			On Error GoTo 0
			If objOutp Is Nothing Then Exit Function
			' The document node is not an element, so a top-level element reports no parent.
			' GetNodeIndexRef stops there.
			If objOutp.nodeType = MSXML2.DOMNodeType.NODE_DOCUMENT Then objOutp = Nothing
		End If
		GetParentElement = objOutp
		
	End Function
	
	''' <summary>
	''' Copies one attribute from objFromElm to objToElm, under the name strLike when that is given.
	''' </summary>
	Public Sub AdoptAttribute(ByRef strAttrName As String, ByRef objFromElm As MSXML2.IXMLDOMElement, ByRef objToElm As MSXML2.IXMLDOMElement, Optional ByRef blnOnlyIfMissing As Boolean = False, Optional ByRef strLike As String = "", Optional ByRef blnSetOrigAppart As Boolean = False)
		
		If objFromElm Is Nothing Then Exit Sub
		' Elements named "text" (in any case) are never copied from.
		If objFromElm.nodeName = "text" Then Exit Sub
		If blnOnlyIfMissing Then If Not objToElm.getAttributeNode(strAttrName) Is Nothing Then Exit Sub
		If objFromElm.getAttributeNode(strAttrName) Is Nothing Then Exit Sub
		
		' "xorig-" is written only while it is absent, so repeated calls keep the earliest copied
		' value.
		If blnSetOrigAppart Then If objToElm.getAttributeNode("xorig-" & strAttrName) Is Nothing Then objToElm.setAttribute("xorig-" & strAttrName, GetAttribute(objFromElm, strAttrName))
		
		objToElm.setAttribute(VB.IIf(strLike <> "", strLike, strAttrName), GetAttribute(objFromElm, strAttrName))
		
	End Sub
	
	''' <summary>
	''' An out-of-range index returns Nothing instead of raising; string comparisons treat Nothing
	''' as "".
	''' </summary>
	Public Function GetArrItemText(ByRef strArr() As String, ByRef lngIndex As Integer) As String
		
		On Error Resume Next 
		GetArrItemText = strArr(lngIndex)
		On Error GoTo 0
		
	End Function
	
	''' <summary>
	''' Example: "a/b/c" becomes "a/b/" after the join, then "a/b". Text with no delimiter gives "".
	''' The split ignores case.
	''' </summary>
	Public Function RemoveLastStep(ByRef strRef As String, Optional ByVal strDelimiter As String = "/") As String
		
		' UPGRADE_WARNING: Couldn't resolve default property of object arrItems(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim arrItems() As String
		Dim strTemp As String
		RemoveLastStep = ""
		If InStr(1, strRef, strDelimiter, CompareMethod.Text) = 0 Then Exit Function
		' UPGRADE_WARNING: Couldn't resolve default property of object arrItems. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		arrItems = VB.Split(strRef, strDelimiter, , CompareMethod.Text)
		'UPGRADE_WARNING: Couldn't resolve default property of object arrItems. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		arrItems(UBound(arrItems)) = ""
		strTemp = Microsoft.VisualBasic.Join(arrItems, strDelimiter)
		RemoveLastStep = VB.Left(strTemp, Len(strTemp) - 1)
		
	End Function
	
	Public Function RemoveLastPart(ByRef strRef As String) As String
		' UPGRADE_WARNING: Couldn't resolve default property of object arrItems(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim arrItems() As String
		Dim strTemp As String

		RemoveLastPart = ""
		' Example: "ab_cd_ef" gives "ab_cd"; text without "_" gives "".
		If InStr(1, strRef, "_", CompareMethod.Text) = 0 Then Exit Function
		' UPGRADE_WARNING: Couldn't resolve default property of object arrItems. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		arrItems = VB.Split(strRef, "_", , CompareMethod.Text)
		'UPGRADE_WARNING: Couldn't resolve default property of object arrItems. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		arrItems(UBound(arrItems)) = ""
		strTemp = Microsoft.VisualBasic.Join(arrItems, "_")
		RemoveLastPart = VB.Left(strTemp, Len(strTemp) - 1)
		
	End Function
	
	Public Function GetLastPart(ByRef strText As String, ByRef strSepar As String, Optional ByVal blnNoneEmptyPart As Boolean = False) As String
		' UPGRADE_WARNING: Couldn't resolve default property of object arrParts(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim arrParts() As String
		
		GetLastPart = ""
		If InStr(1, strText, strSepar, CompareMethod.Text) <= 0 Then Exit Function
		' UPGRADE_WARNING: Couldn't resolve default property of object arrParts. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		arrParts = VB.Split(strText, strSepar, , CompareMethod.Text)
		'UPGRADE_WARNING: Couldn't resolve default property of object arrParts. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		GetLastPart = arrParts(UBound(arrParts))
		' Example: "a/b/" with blnNoneEmptyPart gives "b" instead of "".
		If blnNoneEmptyPart And GetLastPart = "" And UBound(arrParts) > 0 Then
			'UPGRADE_WARNING: Couldn't resolve default property of object arrParts(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			GetLastPart = arrParts(UBound(arrParts) - 1)
		End If
		
	End Function
	
	Public Function StrongSubstraction(ByRef strText As String, ByRef strSubstring As String, Optional ByRef lngPosition As Integer = 0, Optional ByRef blnRight As Boolean = False) As String
		StrongSubstraction = ""
		' blnRight cuts Len(strSubstring) characters off the end without checking them:
		' ("file.xml", ".xml") gives "file". The substring must not be longer than the text, since
		' Left raises on a negative length.
		If blnRight = True Then
			StrongSubstraction = Left(strText, Len(strText) - Len(strSubstring))
		Else
			If lngPosition > 1 Then
				StrongSubstraction = Mid(strText, lngPosition, Len(strSubstring))
			ElseIf Len(strText) > Len(strSubstring) Then 
				StrongSubstraction = Right(strText, Len(strText) - Len(strSubstring))
			End If
		End If
	End Function
	
	Public Function StartsWith(ByRef strText As String, ByRef strStartPart As String) As Boolean
		
		' Empty text or an empty prefix always gives False. Matching ignores case under Option
		' Compare Text.
		If strText = "" Or strStartPart = "" Then Exit Function
        If Mid(strText, 1, Len(strStartPart)) = strStartPart Then StartsWith = True
	End Function
	
	Public Function SubstrBefore(ByRef strText As String, ByRef strDelimter As String) As String
		Dim sngWhere As Integer
		
		SubstrBefore = ""
		If strText = "" Then Exit Function
		If strDelimter = "" Then
			SubstrBefore = strText
			Exit Function
		End If
		sngWhere = InStr(1, strText, strDelimter)
		' With no delimiter, SubstrBefore returns the whole text, whereas SubstrAfter returns "".
		If sngWhere = 0 Then
			SubstrBefore = strText
		Else
			SubstrBefore = VB.Left(strText, sngWhere - 1)
		End If
		
	End Function
	
	Public Function SubstrBetween(ByRef strText As String, ByRef strDelimter As String) As String
		
		SubstrBetween = ""
		If strText = "" Or strDelimter = "" Then Exit Function

        'UPGRADE_WARNING: Couldn't resolve default property of object txtPart(1). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Dim txtPart() As String = Split(strText, strDelimter)
        ' Example: "x|y|z" with "|" gives "y". Text with no delimiter gives "".
        If UBound(txtPart) < 1 Then Exit Function
        SubstrBetween = txtPart(1)
		
	End Function
	
	Public Function SubstrAfter(ByRef strText As String, ByRef strDelimter As String) As String
		Dim sngWhere As Integer
		
		SubstrAfter = ""
		If strText = "" Then Exit Function
		If strDelimter = "" Then SubstrAfter = strText
		sngWhere = InStr(1, strText, strDelimter)
		If sngWhere = 0 Then
			SubstrAfter = ""
		Else
			SubstrAfter = Mid(strText, sngWhere + Len(strDelimter))
		End If
		
	End Function
	
	Public Function SubstrAfterLast(ByRef strText As String, ByRef strDelimter As String) As String
		' UPGRADE_WARNING: Couldn't resolve default property of object txtPart(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim txtPart() As String
		
		SubstrAfterLast = ""
		If strText = "" Or strDelimter = "" Then Exit Function
		' UPGRADE_WARNING: Couldn't resolve default property of object txtPart. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		txtPart = VB.Split(strText, strDelimter)
		' With no delimiter found, the result is "" and not the whole text.
		If UBound(txtPart) = 0 Then Exit Function
		SubstrAfterLast = txtPart(UBound(txtPart))
		
	End Function
	
	Public Function SubstrBeforeLast(ByRef strText As String, ByRef strDelimter As String) As String
		' UPGRADE_WARNING: Couldn't resolve default property of object txtPart(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim txtPart() As String
		Dim txtTmp1 As String
		
		SubstrBeforeLast = ""
		If strText = "" Or strDelimter = "" Then Exit Function
		' UPGRADE_WARNING: Couldn't resolve default property of object txtPart. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		txtPart = VB.Split(strText, strDelimter)
		If UBound(txtPart) = 0 Then Exit Function
		'UPGRADE_WARNING: Couldn't resolve default property of object txtPart(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		txtPart(UBound(txtPart)) = ""
		txtTmp1 = Microsoft.VisualBasic.Join(txtPart, strDelimter)
		' Example: "a.b.c" with "." joins to "a.b." and the trailing delimiter is cut off, giving
		' "a.b".
		SubstrBeforeLast = VB.Left(txtTmp1, Len(txtTmp1) - Len(strDelimter))
		
	End Function
	
	
	''' <summary>
	''' Despite its name, this function replaces the five predefined entity references with their
	''' characters. Example: "a&amp;lt;b" splits into "a" and "lt;b", which gives "a&lt;b".
	''' </summary>
	Public Function EscapeXmlSequences(ByRef strXml As String) As String
		' UPGRADE_WARNING: Couldn't resolve default property of object arrParts(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim arrParts() As String
		Dim sglCntr As Short
		Dim strSymb As String
		
		EscapeXmlSequences = ""
		If strXml = "" Then Exit Function
		' UPGRADE_WARNING: Couldn't resolve default property of object arrParts. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		arrParts = VB.Split(strXml, "&")
		If InStr(1, strXml, "&") = 0 Then
			EscapeXmlSequences = strXml
			Exit Function
		End If
		
		'UPGRADE_WARNING: Couldn't resolve default property of object arrParts. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		For sglCntr = 1 To UBound(arrParts)
			'UPGRADE_WARNING: Couldn't resolve default property of object arrParts(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Select Case SubstrBefore(arrParts(sglCntr), ";")
				Case "amp"
					strSymb = "&"
				Case "apos"
					strSymb = "'"
				Case "quot"
					strSymb = """"
				Case "gt"
					strSymb = ">"
				Case "lt"
					strSymb = "<"
				Case Else
					strSymb = "&" & SubstrBefore(arrParts(sglCntr), ";") & If(InStr(1, arrParts(sglCntr), ";") > 0, ";", "")
			End Select
			' UPGRADE_WARNING: Couldn't resolve default property of object arrParts(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			arrParts(sglCntr) = strSymb & SubstrAfter(arrParts(sglCntr), ";")
		Next 
		EscapeXmlSequences = Join(arrParts, "")

	End Function
	
	Public Function GetChildNdText(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strChdRef As String) As String
		' UPGRADE_NOTE: objChld was upgraded to objChld_Renamed.
		Dim objChld_Renamed As MSXML2.IXMLDOMNode
		
		GetChildNdText = ""
		If objParNd Is Nothing Then Exit Function
		' As in SetChildNdAttr, refs without a leading "/" are read relative to objParNd.
		objChld_Renamed = objParNd.selectSingleNode(VB.IIf(VB.Left(strChdRef, 1) = "/", "", "./") & strChdRef)
		If objChld_Renamed Is Nothing Then
		Else
			GetChildNdText = objChld_Renamed.text
		End If
		
	End Function
	
	
	Public Function GetRootChildNdText(ByRef objParDoc As MSXML2.DOMDocument60, ByRef strChdRef As String) As String
		' UPGRADE_NOTE: objChld was upgraded to objChld_Renamed.
		Dim objChld_Renamed As MSXML2.IXMLDOMNode
		
		GetRootChildNdText = ""
		If objParDoc Is Nothing Then Exit Function
		If objParDoc.documentElement Is Nothing Then Exit Function
		' strChdRef is evaluated from the document element, not from the document node.
		objChld_Renamed = objParDoc.documentElement.selectSingleNode(strChdRef)
		If objChld_Renamed Is Nothing Then
		Else
			GetRootChildNdText = objChld_Renamed.text
		End If
		
	End Function
	
	
	''' <summary>
	''' Walks strSimpleRef one "/" step at a time. Each step is looked up as XPath under the current
	''' element, and InsertElm is called for a missing one. It returns the deepest element.
	''' </summary>
	Public Function SetChildren(ByRef objParNd As MSXML2.IXMLDOMElement, ByVal strSimpleRef As String) As MSXML2.IXMLDOMElement
        ' UPGRADE_WARNING: Couldn't resolve default property of object arrParsed(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Dim arrParsed() As String
        Dim sglCntr As Long
        Dim objOutp As MSXML2.IXMLDOMElement
        Dim objTemp As MSXML2.IXMLDOMElement
        objTemp = objParNd
        ' UPGRADE_NOTE: On Error GoTo was upgraded to Try-Catch. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="725EB958-8D53-4707-9F0A-1F620CB03922"'
        Try
            arrParsed = VB.Split(strSimpleRef, "/")
            'UPGRADE_WARNING: Couldn't resolve default property of object arrParsed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            For sglCntr = 0 To UBound(arrParsed)
                'UPGRADE_WARNING: Couldn't resolve default property of object arrParsed(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objOutp = objTemp.selectSingleNode(arrParsed(sglCntr))
                If objOutp Is Nothing Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object arrParsed(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    objOutp = RpTransfer.rpU.InsertElm(objTemp, arrParsed(sglCntr), False, Nothing, "", False)
                End If
                objTemp = objOutp
            Next sglCntr
        Catch objErr As Exception
            Return Nothing
        End Try
        SetChildren = objTemp
    End Function
	
	Public Sub SetChildAndAttr(ByRef objParNd As MSXML2.IXMLDOMElement, ByVal strChdName As String, ByRef strAttribName As String, ByRef strText As String)
		' UPGRADE_NOTE: objChld was upgraded to objChld_Renamed.
		Dim objChld_Renamed As MSXML2.IXMLDOMElement
		Try
			objChld_Renamed = objParNd.selectSingleNode(strChdName)
			If objChld_Renamed Is Nothing Then
				objChld_Renamed = RpTransfer.rpU.InsertElm(objParNd, strChdName, False, Nothing, "", False)
			End If
			objChld_Renamed.setAttribute(strAttribName, strText)
		Catch objErr As Exception
		End Try
		
	End Sub
	Public Sub SetChildNdAttr(ByRef objParNd As MSXML2.IXMLDOMElement, ByVal strChdPath As String, ByRef strAttribName As String, ByRef strText As String, Optional ByRef blnOnlyIfExist As Boolean = False)
		Dim objChld As MSXML2.IXMLDOMElement
		If objParNd Is Nothing Then Exit Sub
        ' A relative path is prefixed with "./" so it is evaluated from objParNd; a path starting
        ' with "/" is evaluated from the document root.
        If Left(strChdPath, 1) <> "/" Then strChdPath = "./" & strChdPath
        Try
            objChld = objParNd.selectSingleNode(strChdPath)
        Catch objErr As Exception
            ' An invalid XPath leaves the document unchanged.
            Exit Sub
        End Try
        If objChld Is Nothing Then Exit Sub
        'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If blnOnlyIfExist = True Then If IsDBNull(objChld.getAttribute(strAttribName)) Then Exit Sub
        objChld.setAttribute(strAttribName, strText)

	End Sub
	
	Public Sub SetChildNdText(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strChdName As String, ByRef strText As String)
		Dim objChld As MSXML2.IXMLDOMElement
		
		If objParNd Is Nothing Then Exit Sub
		'UPGRADE_WARNING: Couldn't resolve default property of object objChld. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		objChld = objParNd.selectSingleNode("./" & strChdName)
		If objChld Is Nothing Then
			'UPGRADE_WARNING: Couldn't resolve default property of object objChld. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			objChld = InsertElm(objParNd, strChdName, False, Nothing, "", False)
		End If
		' UPGRADE_WARNING: Couldn't resolve default property of object objChld.text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		objChld.text = strText
		
	End Sub
	
	Public Function GetChildNdAttr(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strChldXRef As String, ByRef strAttrNm As String) As String
		Dim objChld As MSXML2.IXMLDOMElement
		GetChildNdAttr = ""
		If strChldXRef = "" Then Exit Function
		If objParNd Is Nothing Then Exit Function
		objChld = objParNd.selectSingleNode(strChldXRef)
		GetChildNdAttr = GetAttribute(objChld, strAttrNm)
		
	End Function
	
	Public Function GetChildAttrText(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strChdName As String, ByRef strAttrName As String) As String
		Try
			' A missing child or attribute makes .text raise, and the Catch turns that into "".
			GetChildAttrText = objParNd.selectSingleNode("./" & strChdName & "/@" & strAttrName).text
		Catch objErr As Exception
			GetChildAttrText = ""
		End Try
	End Function
	
	''' <summary>
	''' Zero-based, unlike the 1-based positions of GetNodeIndexRef. It returns -1 for Nothing, and
	''' with blnOnlyTheSame it counts only same-named siblings.
	''' </summary>
	Public Function GetElementIndex(ByRef objElm As MSXML2.IXMLDOMElement, Optional ByRef blnOnlyTheSame As Boolean = False) As Integer
		GetElementIndex = -1
		If objElm Is Nothing Then Exit Function
		GetElementIndex = objElm.selectNodes("preceding-sibling::" & IIf(blnOnlyTheSame, objElm.nodeName, "*")).length
		
	End Function
	
End Class
