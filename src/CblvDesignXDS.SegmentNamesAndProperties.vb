' Builds display names, slash-separated references, property nodes and values, and list captions
' for elements of a designed XDS DOM tree, and classifies colons inside expression text. Most
' methods accept an optional element and otherwise use mobjDisplElm. Because these parameters are
' ByRef, that default is written back into the caller's variable. GetSegmentName is the shared
' naming step used by the reference, caption and parent-comment builders, and GetPropertyNode
' underlies HasProperty and GetPropertyValue. Option Compare Text makes every = and InStr
' comparison here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvDesignXDS

	'DATA

	'**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**A**

	Public Function GetColonPurpose(ByRef strExpress As String, ByVal intPos As Short, Optional ByRef strPartName As String = "") As String
		'18.06.2004 - empty segment name (strPartName)
		'Arguments: strExpress - text of the expression
		'                 intPos - position of the cursor inside the Value text
		'               strPartName - segment name             
		'Return values: "instr1" - in name part
		'                    "instr1-desc" - colon preceded with the name
		'                    "instr2" - in namespace part
		'                    "start" - segment name forgotten
		'                    "ns-prefix" - namespace prefix
		'                    "none" - none of these cases

		GetColonPurpose = "none"

		' A cursor at or before the first character cannot sit on a colon, so the result stays
		' "none".
		If intPos <= 0 Then
			Exit Function
		End If

		Dim strSituation As String

		' The namespace-prefix test runs before any other case, so a colon that separates a
		' namespace prefix is never reported as a name or namespace part.
		If RpTransfer.rpU.IsItNmspMeaningColon(strExpress, intPos, True) Then  '08.02.2010
			GetColonPurpose = "ns-prefix"
			Exit Function
		End If

		' Only a colon under the cursor is classified; any other character leaves "none". intPos
		' is ByVal, so moving it below does not affect the caller.
		If Mid(strExpress, intPos, 1) = ":" Then
			intPos = intPos - 1
			intPos = RpTransfer.rpU.SkipSpacesBack(strExpress, intPos)
			' Only spaces, or nothing, stand before the colon, so it belongs to the name part.
			If intPos <= 0 Then
				GetColonPurpose = "instr1"
			ElseIf strPartName <> "" And strPartName = RpTransfer.rpU.GetActualQName(strExpress, intPos, False, True, False) Then
				GetColonPurpose = "start"
			Else
				' Scans backwards until GetCursorSituation reports "start", "none" or "instr1".
				' The position is decremented after each query, so the first loop pass repeats the
				' query made here.
				strSituation = GetCursorSituation(strExpress, intPos, strPartName, False, False)(0)
				While strSituation <> "start" And strSituation <> "none" And strSituation <> "instr1"
					strSituation = GetCursorSituation(strExpress, intPos, strPartName, False, False)(0)
					intPos = intPos - 1
				End While
				' An "instr1" found further back means this colon is the second one, in the
				' namespace part.
				If strSituation = "instr1" Then
					GetColonPurpose = "instr2"
				Else
					GetColonPurpose = "instr1"
					' Otherwise the colon is in the name part. It becomes "instr1-desc" when the
					' nearest non-space character before the stop position is "{".
					intPos = RpTransfer.rpU.SkipSpacesBack(strExpress, intPos)
					If intPos > 0 Then
						If Mid(strExpress, intPos, 1) = "{" Then GetColonPurpose = "instr1-desc"
					End If
				End If
			End If
		End If
	End Function

	Public Function GetSegmentName(Optional ByRef objElm As MSXML2.IXMLDOMElement = Nothing, Optional ByRef blnTagNameAtNone As Boolean = False, Optional ByRef blnNameInCommas As Boolean = False, Optional ByRef blnUseTexts As Boolean = False, Optional ByRef blnLeaveTheOrigName As Boolean = False) As String
		'07.04.2004
		'Arguments: objElement - segment element
		'               blnTagNameAtNone - if name unknown and element without name, 
		'                    result is enclosed in angle brackets
		'               blnNameInCommas - good mainly for option values with spaces..
		'               blnUseTexts - for elements than may be without name (e.g. interface children)
		'               blnLeaveTheOrigName - if true, even the original name will be returned (e.g. for text)
		GetSegmentName = ""

		Dim strName As String
		Dim strNmsPrfx As String
		Dim strUri As String
		Dim strPrefAppin As String

		' Without an element the displayed element is used and written back to the caller. The
		' result is "" when CheckDisplNd fails.
		If objElm Is Nothing Then
			If Not CheckDisplNd() Then Exit Function
			objElm = mobjDisplElm
		End If

		GetSegmentName = RpTransfer.rpU.GetAttribute(objElm, "name")
		' The raw name attribute survives only when blnLeaveTheOrigName is set and the attribute
		' is non-empty; otherwise the PrepareName result replaces it.
		If blnLeaveTheOrigName = False Or GetSegmentName = "" Then GetSegmentName = mobjSpecFuns.PrepareName(objElm, True, True, False, 3) '12.11.2003

		strNmsPrfx = RpTransfer.rpU.GetAttribute(objElm, "nsp")

		If GetSegmentName = "" And blnUseTexts Then GetSegmentName = objElm.text

		' Quoting takes precedence, so a quoted name never receives a namespace prefix.
		If GetSegmentName <> "" And blnNameInCommas Then
			GetSegmentName = """" & GetSegmentName & """"
		ElseIf GetSegmentName <> "" And strNmsPrfx <> "" Then

			' The nsp prefix is resolved in two lookups: prefix to uri in the owner definition
			' node, then uri to the prefix name in the mapping element of the displayed element.
			' For example, nsp "a", with a child name='a' uri='U' and a mapping child uri='U'
			' name='b', gives "b:Name". If either lookup is empty, the name stays unprefixed.
			strUri = RpTransfer.rpU.GetChildNdAttr(
				RpTransfer.rXdU.GetOwnerDefNode(objElm, False), "*[@uri and @name='" & strNmsPrfx & "']", "uri")
			If strUri <> "" Then
				strPrefAppin = RpTransfer.rpU.GetChildNdAttr(
					RpTransfer.rXdU.GetMappToAppElem(mobjDisplElm, "", "", "", Nothing), "*[@uri='" & strUri & "']", "name")
				If strPrefAppin <> "" Then GetSegmentName = strPrefAppin & ":" & GetSegmentName
			End If

		End If

		' Last fallback, e.g. "<option>" for an unnamed option element.
		If GetSegmentName = "" And blnTagNameAtNone Then GetSegmentName = "<" & objElm.nodeName & ">" '20.03.2007
	End Function

	Public Function GetSegmRefInNoneComplDoc(ByRef objSegmentElm As MSXML2.IXMLDOMElement) As String
		'Arguments: obj. segment element 
		'Return value: substring of the reference starting with node name or nothing

		GetSegmRefInNoneComplDoc = ""
		If objSegmentElm Is Nothing Then Exit Function

		Dim objSgmElm As MSXML2.IXMLDOMElement
		Dim objProcNode As MSXML2.IXMLDOMNode
		Dim strName As String
		' A substructure element adds no step of its own, so its reference is its parent's.
		If SchmGetType(objSegmentElm.nodeName, False) = "substructure" Then
			GetSegmRefInNoneComplDoc = GetSegmRefInNoneComplDoc(objSegmentElm.parentNode)
			Exit Function
		End If
		' Top-level containers and any *Def element have no reference and yield "".
		If objSegmentElm.nodeName = "content" Or objSegmentElm.nodeName = "interface" Or objSegmentElm.nodeName = "services" Then Exit Function
		If Right(objSegmentElm.nodeName, 3) = "Def" Then Exit Function

		' Each step uses the name attribute, then GetSegmentName, then "*" as a wildcard for
		' unnamed elements.
		strName = RpTransfer.rpU.GetAttribute(objSegmentElm, "name")        '14.09.2012
		If strName = "" Then strName = GetSegmentName(objSegmentElm)   '20.03.2007
		If strName = "" Then strName = "*"  '24.06.2005

		GetSegmRefInNoneComplDoc = "/" & strName

		' Prepends one "/name" per ancestor until a content, interface, services or XDS node is
		' reached. For example, item under group "g" under content gives "/g/item".
		objProcNode = objSegmentElm.parentNode     '12.09.2012
		objSgmElm = objProcNode
		Do While objProcNode.nodeName <> "content" And objProcNode.nodeName <> "interface" And objProcNode.nodeName <> "services" And objProcNode.nodeName <> "XDS"
			strName = RpTransfer.rpU.GetAttribute(objSgmElm, "name")
			If strName = "" Then strName = GetSegmentName(objSgmElm)
			If strName = "" Then strName = "*"
			GetSegmRefInNoneComplDoc = "/" & strName & GetSegmRefInNoneComplDoc            '14.04.2004
			objProcNode = objProcNode.parentNode
			objSgmElm = objProcNode
		Loop

	End Function

	Public Function GetNewPropertyNdLst(Optional ByRef objElm As MSXML2.IXMLDOMElement = Nothing) As MSXML2.IXMLDOMNodeList
		'14.07.2004 - originály jsou v CNewProperty a CChangeProperty
		'Argument: objElm - element of designed XDS
		'Return value: node list of properties having property child with the "likeelement" attribute 
		'                        missing in the XDSDesigner schema
		Dim objPropDefNdLst As MSXML2.IXMLDOMNodeList
		Dim objPropDefElm As MSXML2.IXMLDOMElement
		Dim objChldNd As MSXML2.IXMLDOMNode
		Dim objLikeElmNds As MSXML2.IXMLDOMNodeList
		Dim strLikeElmNames As String = ""
		Dim strDivider As String = ""

		' The selection of "/xxx" is what every early exit returns, so callers receive a node list
		' rather than Nothing.
		GetNewPropertyNdLst = mobjDat.DOM.selectNodes("/xxx")
		If objElm Is Nothing Then objElm = mobjDisplElm
		If objElm Is Nothing Then Exit Function

		objPropDefElm = mobjDat.GetSchemaElm(objElm.nodeName)
		If objPropDefElm Is Nothing Then Exit Function

		' An element whose schema definition sits under "properties" is itself a property and is
		' offered no new ones.
		If objPropDefElm.parentNode.nodeName = "properties" Then Exit Function

		With objElm
			' With properties-like="element" the existing child elements count as present
			' properties; otherwise the existing attributes ("@*") do.
			objLikeElmNds = .selectNodes(IIf(RpTransfer.rpU.GetAttribute(objPropDefElm, "properties-like") <> "element", "@", "") + "*")
		End With
		' Builds an exclusion predicate from the names already present. Children a and b give
		' "[name()!='a' and name()!='b']".
		For Each objChldNd In objLikeElmNds
			strLikeElmNames = strLikeElmNames & strDivider & objChldNd.nodeName
			strDivider = "' and name()!='"
		Next
		If objLikeElmNds.length > 0 Then
			strLikeElmNames = "[name()!='" & strLikeElmNames & "']"
		End If

		' Absolute path in the schema document: property definitions whose child-of names this
		' element's schema definition, minus those already present.
		GetNewPropertyNdLst = objPropDefElm.selectNodes("/*/properties/*[child-of[.='" & objPropDefElm.nodeName & "']]" & strLikeElmNames)

	End Function

	Public Function HasProperty(ByRef strName As String, Optional ByVal strType As String = "", Optional ByRef objSgmElm As MSXML2.IXMLDOMElement = Nothing) As Boolean
		' True whenever GetPropertyNode finds a node, including "[text]", which returns the
		' element itself.
		HasProperty = GetPropertyNode(strName, strType, objSgmElm) IsNot Nothing
	End Function

	Public Function GetPropertyValue(ByRef strName As String, Optional ByVal strType As String = "", Optional ByRef objSgmElm As MSXML2.IXMLDOMElement = Nothing) As String
		'08.04.2004 - část původní funkce GetPropertyValue v CChangeProperty

		'Return value: It cares for differences in substructure and property values and escapes xml symbols 
		'                    back to escape sequences.

		GetPropertyValue = ""

		Dim objNode As MSXML2.IXMLDOMNode
		' GetPropertyNode may write the displayed element back into objSgmElm, and the attribute
		' branch below relies on that.
		objNode = GetPropertyNode(strName, strType, objSgmElm)
		If objNode Is Nothing Then Exit Function
		Select Case objNode.nodeType
			Case MSXML2.DOMNodeType.NODE_ELEMENT
				' Takes the text between the first ">" and the next "<" of the serialized element,
				' so only leading text before any child markup counts. For example,
				' "<p>abc<x/></p>" gives "abc".
				GetPropertyValue = RpTransfer.rpU.EscapeXmlSequences(
					RpTransfer.rpU.SubstrBefore(RpTransfer.rpU.SubstrAfter(objNode.xml, ">"), "<"))
			Case MSXML2.DOMNodeType.NODE_ATTRIBUTE
				GetPropertyValue = RpTransfer.rpU.GetAttribute(objSgmElm, strName)  '06.01.2009
		End Select

	End Function

	Public Function GetPropertyNode(ByRef strName As String, Optional ByVal strType As String = "", Optional ByRef objSgmElm As MSXML2.IXMLDOMElement = Nothing) As MSXML2.IXMLDOMNode
		'15.07.2004 - evolved from CDeclareProperty.txtPropertyValue_MouseDown & GetPropertyValue of the CChangeProperty
		'Arguments: strName of a attribute or child element of objSgmElm deklared as a property in XDSDesigner schema
		'                strType - not obligatory
		'                objSgmElm - parent element of the property
		'Return values: (1) property node - getAttributeNode or selectSingleNode result
		'                       (2) If the property is element, whose name is equal to objSgmElm name - nothing 
		'                       (3) objSgmElm when the property name is "[text]"
		GetPropertyNode = Nothing
		' The name is trimmed and lower-cased, and being ByRef the caller's string changes too.
		strName = LCase(Trim(strName))
		If strName = "" Then Exit Function

		If objSgmElm Is Nothing Then
			If CheckDisplNd() Then
				objSgmElm = mobjDisplElm
			Else
				Exit Function
			End If
		End If
		If strName = "[text]" Then Return objSgmElm
		' The type comes from the schema when not given; any type other than "element" or
		' "attribute" yields Nothing.
		If strType = "" Then strType = SchmHasPropertyLike(objSgmElm, strName)

		Select Case strType
			Case "element"
				GetPropertyNode = objSgmElm.selectSingleNode("./*[name()='" & strName & "']")
			Case "attribute"
				GetPropertyNode = objSgmElm.getAttributeNode(strName)
		End Select

	End Function

	Public Function GetListItemText(ByRef objSegmElem As MSXML2.IXMLDOMElement, ByRef intCharCnt As Short,
		Optional ByRef blnNameFirst As Boolean = False, Optional ByRef blnSetBookChar As Boolean = False) As String

		GetListItemText = ""
		If objSegmElem Is Nothing Then Exit Function

		Dim strName As String
		Dim strDiscarted As String
		Dim strOnlyForCustomer As String
		Dim strNmsPfx As String
		Dim blnSubstructure As Boolean
		Dim blnChange As Boolean

		' The presence of x-chngs marks a changed segment with "*" in the caption.
		blnChange = Not IsDBNull(objSegmElem.getAttribute("x-chngs"))

		'001
		If objSegmElem.nodeName = "XDS" Then
			' XDS shows the file part of its destination, or a localized text when that part is
			' empty.
			strName = RpTransfer.rpU.RemoveFileName(RpTransfer.rpU.GetAttribute(objSegmElem, "destination"), False)(1)
			strName = IIf(strName = "", RpTransfer.rpLang("CblvDesignXDS", 4, 7, 1, False, "", False), strName)  '01.02.2008
		ElseIf objSegmElem.nodeName = "option" Then '06.11.2012
			strName = RpTransfer.rpU.GetAttribute(objSegmElem, "value")
		ElseIf objSegmElem.nodeName = "lang" Then '07.11.2012
			strName = RpTransfer.rpU.GetAttribute(objSegmElem, "code")
		Else
			strName = GetSegmentName(objSegmElem)  '20.03.2007
		End If
		'002
		blnSubstructure = (mobjDat.GetSubstrctureElm(objSegmElem.nodeName) IsNot Nothing)
		'003
		strNmsPfx = RpTransfer.rpU.GetAttribute(objSegmElem, "nsp")
		'004
		If blnNameFirst Then
			If strName = "" Then
				GetListItemText = objSegmElem.nodeName & " " & IIf(blnChange, "*", "") & ""
			ElseIf objSegmElem.nodeName = "XDS" Then '01.02.2008
				GetListItemText = objSegmElem.nodeName & " (" & strName & ")"
			Else    '19.12.2011 + -1
				' Name-first captions are padded or truncated to intCharCnt. With 10, "ab" gets
				' eight trailing spaces and "VeryLongName" becomes "VeryLong..".
				If Len(strName) < intCharCnt Then
					strName = strName & RpTransfer.rpU.GetSpaces(intCharCnt - Len(strName))
				Else
					If Len(strName) > intCharCnt Then strName = Left(strName, Math.Max(0, intCharCnt - 2)) & ".."  '21.03.2008
				End If
				GetListItemText = strName & "<" & objSegmElem.nodeName & ">" & IIf(blnChange, " *", "")
			End If
		Else '005
			'006
			GetListItemText = IIf(blnSubstructure, " > ", "") & objSegmElem.nodeName & " " & IIf(blnChange, "*", "")
			'007
			If strName <> "" Then GetListItemText = GetListItemText & "(" &
				IIf(strNmsPfx = "", "", strNmsPfx & ":") & strName & ")" '08.02.2010 - strNmsPfx & ":"
		End If

		'008
		If InStr(objSegmElem.nodeName, "Def") Then
			strDiscarted = RpTransfer.rpU.GetChildNdText(objSegmElem, "discarted")     '15.12.2011
			strOnlyForCustomer = RpTransfer.rpU.GetChildNdText(objSegmElem, "only-for") '19.02.2004
		Else
			strDiscarted = RpTransfer.rpU.GetAttribute(objSegmElem, "discarted")     '15.12.2011
			strOnlyForCustomer = RpTransfer.rpU.GetAttribute(objSegmElem, "only-for") '19.02.2004
		End If
		'009
		If strDiscarted = "true" Or RpTransfer.rpSettings.AppSettings.BasicCustomerInstanceOnlyToDisable(strOnlyForCustomer) Then
			GetListItemText = " <!-- " & GetListItemText & " -->"
		End If

		'006
		If Not objSegmElem.getAttributeNode("x-bookmark") Is Nothing Then
			Select Case objSegmElem.getAttribute("x-bookmark")
				Case ""
					GetListItemText = GetListItemText + " « «"
				Case "copy"
					GetListItemText = GetListItemText + " « C »"
				Case "cut"
					GetListItemText = GetListItemText + " « X »"
			End Select
		End If

	End Function

	Public Function GetLstItmCharCnt(ByRef intListWidth As Short) As Short
		' Converts the list width to a character count. A width of 300 gives 300/9.666 ≈ 31.04,
		' rounded to 31, minus 5, which is 26.
		GetLstItmCharCnt = CShort(Math.Round(intListWidth / 9.666, 0)) - 5
	End Function

	Public Function GetSegmentRefParent(ByRef strDsgRef As String,
		Optional ByRef objElm As MSXML2.IXMLDOMElement = Nothing) As String
		'07.11.2003
		'Arguments: strDsgRef - designer level reference of a segment
		'                objElm - designed element        
		'Return value: text of comment of the parent designer level segment and 
		'                    line with the designer level reference and the owner designed xds file name 

		GetSegmentRefParent = ""
		' strDsgRef is an output parameter and is cleared before any early exit.
		strDsgRef = ""

		If objElm Is Nothing Then objElm = mobjDisplElm
		If objElm Is Nothing Then Exit Function

		Dim ndlParentNode As MSXML2.IXMLDOMNodeList
		' Selects *Def ancestors that themselves have more than three ancestors, in document
		' order, so the last one is the nearest.
		ndlParentNode = objElm.selectNodes("ancestor::*[contains(name(), 'Def') and count(ancestor::*) > 3]")
		Dim objParentNode As MSXML2.IXMLDOMElement
		Dim strName As String
		Dim objChildNode As MSXML2.IXMLDOMElement

		' Without such an ancestor, designer-set gets fixed text and other elements get their
		' parent's schema comment. Top-level definition elements report their own index reference.
		If ndlParentNode.length = 0 Then
			If objElm.nodeName = "designer-set" Then
				GetSegmentRefParent = "XML soubor sestavy ve složce verze."
			Else
				GetSegmentRefParent = SchmComment(objElm.parentNode)
			End If
			Select Case objElm.nodeName
				Case "DocumentDef", "ElementDef", "AreaDef", "InterfaceDef"
					strDsgRef = RpTransfer.rpU.GetNodeIndexRef(objElm) '23.06.2005
			End Select
		Else
			' The nearest qualifying ancestor supplies the reference, its schema comment and its
			' quoted name or a placeholder.
			objParentNode = ndlParentNode(ndlParentNode.length - 1)
			strDsgRef = RpTransfer.rpU.GetNodeIndexRef(ndlParentNode(ndlParentNode.length - 1)) '18.12.2003,
			strName = GetSegmentName(objParentNode) '28.01.2004
			If strName = "" Then strName = "[jméno neuvedeno]" Else strName = "'" & strName & "'"     ' 18.06.2004

			GetSegmentRefParent = SchmComment(objParentNode) & "  " & strName       '18.12.2003, pridano strName
		End If
		' Except for designer-set and XDS, appends a localized text, the owner file name and a
		' closing ")".
		If objElm.nodeName <> "designer-set" And objElm.nodeName <> "XDS" Then GetSegmentRefParent = GetSegmentRefParent & RpTransfer.rpLang("CblvDesignXDS", 4, 8, 1, False, "", False) &
			GetOwnerXdsFileName(objElm) & ")"   '01.11.2004

	End Function

	Public Function GetOwnerXdsDestination(Optional ByRef objElm As MSXML2.IXMLDOMElement = Nothing) As String
		GetOwnerXdsDestination = ""
		If objElm Is Nothing Then objElm = mobjDisplElm
		If objElm Is Nothing Then Exit Function

		' Reads destination from the nearest XDS at or above the element; designer-set has no
		' owner and gives "".
		If objElm.nodeName <> "designer-set" Then GetOwnerXdsDestination = RpTransfer.rpU.GetAttribute(objElm.selectSingleNode("ancestor-or-self::XDS"), "destination")
	End Function

	Public Function GetOwnerXdsFileName(Optional ByRef objElm As MSXML2.IXMLDOMElement = Nothing) As String
		'08.04.2005 - not empty anymore
		GetOwnerXdsFileName = GetOwnerXdsDestination(objElm)
		If GetOwnerXdsFileName = "" Then
			GetOwnerXdsFileName = RpTransfer.rpLang("CblvDesignXDS", 4, 9, 1, False, "", False)             '18.06.2004
		Else
			GetOwnerXdsFileName = RpTransfer.rpU.RemoveFileName(GetOwnerXdsFileName, False)(1)

			If GetOwnerXdsFileName = "" Then GetOwnerXdsFileName = RpTransfer.rpLang("CblvDesignXDS", 4, 9, 1, False, "", False) '01.02.2008
		End If

	End Function

End Class
