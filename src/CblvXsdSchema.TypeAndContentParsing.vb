Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvXsdSchema

	
	
	''' <summary>
	''' Writes the facets held in pckFctCh as a restrictions child of objElemElm, then sets
	''' content-value and xsd-single-type.
	''' </summary>
	Private Sub UseEquivalentAndFacetsOnProtNd(ByRef pckFctCh As fasetsAndChildren, ByRef objElemElm As IXMLDOMElement, ByRef pckSpecif As segmentProps, Optional ByRef strDataType As String = "")
		
		Dim objRstrOnElem As IXMLDOMElement
		Dim objFasetNd As IXMLDOMElement
		Dim i As Short
		
		
		' If either element is missing, nothing is written, not even content-value.
		If Not (pckFctCh.xsdTypeEqivElm Is Nothing Or objElemElm Is Nothing) Then
			
			With pckFctCh
				
				' When no type is passed, it comes from the nearest ancestor-or-self of the
				' equivalent element that carries data-type.
				If strDataType = "" Then strDataType = rpU.GetAttribute(pckFctCh.xsdTypeEqivElm.selectSingleNode("ancestor-or-self::*[@data-type][1]"), "data-type")
				
				' These checks ignore case. strDataType is ByRef, so the caller's variable
				' receives the mapped type.
				If InStr(strDataType, "char", CompareMethod.Text) > 0 Or strDataType = "text" Or strDataType = "splt" Then strDataType = "string"
				If strDataType = "currency" Then strDataType = "number"
				
				objRstrOnElem = InsApdElm(objElemElm, "restrictions")
				
				' Exactly two enumerations, "true" and "false" in either order, turn a string into
				' boolean, ignoring case under Option Compare Text. The enumerations are still
				' written as facets below.
				If strDataType = "string" And .enumerationSet Then
					If .enumerationSet And UBound(.enumeration) = 1 Then
						If (.enumeration(0) = "true" And .enumeration(1) = "false") Or (.enumeration(0) = "false" And .enumeration(1) = "true") Then strDataType = "boolean"
					End If
				End If
				
				If .enumerationSet Then
					For i = 0 To UBound(.enumeration)
						objFasetNd = InsApdElm(objRstrOnElem, "enumeration")
						objFasetNd.setAttribute("value", .enumeration(i))
						' enumerDescr is indexed without a bound check, so it needs an entry for
						' every enumeration.
						If .enumerDescr(i) <> "" Then objFasetNd.setAttribute("descr", .enumerDescr(i))
					Next 
				End If
				
				If rpU.StartsWith(pckSpecif.xsdId, "XDS") Then
					
					objElemElm.setAttribute("by-xds-id", rpU.SubstrBefore(rpU.SubstrAfter(pckSpecif.xsdId, "XDS"), "DAD"))
					
					' fbool forces boolean and clears patternsSet before the pattern loop, so no
					' pattern facets are written. Because pckFctCh is ByRef, the flag stays
					' cleared for the caller.
					If pckSpecif.xsdDType = "fbool" Then
						strDataType = "boolean"
						.patternsSet = False
					End If
					
				End If
				
				If .patternsSet Then
					For i = 0 To UBound(.patterns)
						objFasetNd = InsApdElm(objRstrOnElem, "pattern")
						objFasetNd.setAttribute("value", .patterns(i))
						' pattsDescr may be shorter than patterns; patterns past its end get no
						' descr.
						If Not (UBound(.pattsDescr) < i) Then
							If .pattsDescr(i) <> "" Then objFasetNd.setAttribute("descr", .pattsDescr(i))
						End If
					Next 
				End If
				If .fractionDigitsSet Then InsApdElm(objRstrOnElem, "fractionDigits").setAttribute("value", .fractionDigits)
				If .lengthSet Then InsApdElm(objRstrOnElem, "length").setAttribute("value", .Length)
				If .maxExclusiveSet Then InsApdElm(objRstrOnElem, "maxExclusive").setAttribute("value", .maxExclusive)
				If .maxInclusiveSet Then InsApdElm(objRstrOnElem, "maxInclusive").setAttribute("value", .maxInclusive)
				If .maxLengthSet Then InsApdElm(objRstrOnElem, "maxLength").setAttribute("value", .maxLength)
				If .minExclusiveSet Then InsApdElm(objRstrOnElem, "minExclusive").setAttribute("value", .minExclusive)
				If .minInclusiveSet Then InsApdElm(objRstrOnElem, "minInclusive").setAttribute("value", .minInclusive)
				If .minLengthSet Then InsApdElm(objRstrOnElem, "minLength").setAttribute("value", .minLength)
				If .totalDigitsSet Then InsApdElm(objRstrOnElem, "totalDigits").setAttribute("value", .totalDigits)
				
				' restrictions is created up front so facets can be appended, and removed again
				' when no facet was written.
				If objRstrOnElem.childNodes.length = 0 Then objElemElm.removeChild(objRstrOnElem)
				objElemElm.setAttribute("content-value", strDataType)
				objElemElm.setAttribute("xsd-single-type", .xsdTypeEqivElm.baseName)
				
			End With
		End If
	End Sub
	
	
	
	Private Function ParseXsdAnnotChild(ByRef objXsdParent As IXMLDOMElement, ByRef pckFasetsACh As fasetsAndChildren, ByRef pckSpecf As segmentProps) As Boolean
		
		'Read information from Document and Appinfo child tags of annotation tag
		
		On Error GoTo ErrPrc
		
		Dim objAnnot As IXMLDOMElement
		
		If objXsdParent Is Nothing Then _
		Err.Raise(223, , rpLang("CblvXsdSchema", 2, 11))
		
		objAnnot = SelectXsdChild(objXsdParent, "annotation", "")
		
		' A missing annotation counts as success. On error, ErrPrc fills mobjError and the result
		' stays False.
		If Not (objAnnot Is Nothing) Then
			ParseXsdAnnotChild = ParseXsdChildren(objAnnot, pckFasetsACh, pckSpecf)
		Else
			ParseXsdAnnotChild = True
		End If
		
		On Error GoTo 0
		Exit Function
		
ErrPrc: 
		With mobjError
			.ClassName = "CblvXsdSchema"
			.Description = Err.Description
			.Number = Err.Number
			.ProcedureName = "ParseXsdAnnotChild"
		End With
	End Function
	
	
	
	
	Private Function ParseXsdChildren(ByRef objXsdParent As IXMLDOMElement, ByRef pckFasetsACh As fasetsAndChildren, ByRef pckSpecf As segmentProps) As Boolean
		
		'Parse all the children of the node
		
		On Error GoTo ErrPrc
		
		Dim objXsdNodes As IXMLDOMNodeList
		Dim objNd As IXMLDOMElement
		
		If objXsdParent Is Nothing Then _
		Err.Raise(223, , rpLang("CblvXsdSchema", 3, 1))
		
		objXsdNodes = SelectXsdChildNdLst(objXsdParent, "*", "")
		' A node without schema children, such as an element of a built-in type, has nothing to
		' parse and counts as parsed.
		ParseXsdChildren = True
		
		For	Each objNd In objXsdNodes
			On Error GoTo ErrPrc
			Select Case objNd.baseName
				Case "element"
					' Element and attribute children are only collected here, not parsed.
					rpU.AddElementToArray(pckFasetsACh.elements, objNd, False, False)
					pckFasetsACh.elementsSet = True
					ParseXsdChildren = True
				Case "attribute"
					rpU.AddElementToArray(pckFasetsACh.attributes, objNd, False, False)
					pckFasetsACh.attributesSet = True
					ParseXsdChildren = True
				Case "any"
					ParseXsdChildren = ParseAnyNd(objNd, pckFasetsACh, pckSpecf)
				Case "simpleType"
					ParseXsdChildren = ParseSimpleTypeNd(objNd, pckFasetsACh, pckSpecf)
				Case "complexType"
					ParseXsdChildren = ParseComplexTypeNd(objNd, pckFasetsACh, pckSpecf)
				Case "simpleContent"
					ParseXsdChildren = ParseSimpleContentNd(objNd, pckFasetsACh, pckSpecf)
				Case "complexContent"
					ParseXsdChildren = ParseComplexContentNd(objNd, pckFasetsACh, pckSpecf)
				Case "restriction"
					ParseXsdChildren = ParseRestrictionNd(objNd, pckFasetsACh, pckSpecf)
				Case "extension"
					ParseXsdChildren = ParseExtensionNd(objNd, pckFasetsACh, pckSpecf)
				Case "group"
					ParseXsdChildren = ParseGroupNd(objNd, pckFasetsACh, pckSpecf)
				Case "attributeGroup"
					ParseXsdChildren = ParseAttribGroupNd(objNd, pckFasetsACh, pckSpecf)
				Case "all"
					ParseXsdChildren = ParseAllNd(objNd, pckFasetsACh, pckSpecf)
				Case "choice"
					ParseXsdChildren = ParseChoiceNd(objNd, pckFasetsACh, pckSpecf)
				Case "sequence"
					ParseXsdChildren = ParseSequenceNd(objNd, pckFasetsACh, pckSpecf)
				Case "anyAttribute"
					ParseXsdChildren = ParseAnyAttribNd(objNd, pckFasetsACh, pckSpecf)
				Case "list"
					ParseXsdChildren = ParseListNd(objNd, pckFasetsACh, pckSpecf)
				Case "union"
					ParseXsdChildren = ParseUnionNd(objNd, pckFasetsACh, pckSpecf)
				Case "unique"
					ParseXsdChildren = ParseUniqueNd(objNd, pckFasetsACh, pckSpecf)
				Case "key"
					ParseXsdChildren = ParseKeyNd(objNd, pckFasetsACh, pckSpecf)
				Case "keyref"
					ParseXsdChildren = ParseKeyrefNd(objNd, pckFasetsACh, pckSpecf)
				Case "minInclusive", "minExclusive", "maxInclusive", "maxExclusive", "totalDigits", "fractionDigits", "pattern", "enumeration", "whiteSpace", "length", "minLength", "maxLength"
					ParseXsdChildren = ParseFasets(objNd, pckFasetsACh, pckSpecf)
				Case "annotation"
					' Annotation children go through the same dispatch: documentation is accepted
					' and ignored, and appinfo goes to ParseAppinfoNd.
					ParseXsdChildren = ParseXsdChildren(objNd, pckFasetsACh, pckSpecf)
				Case "appinfo"
					ParseXsdChildren = ParseAppinfoNd(objNd, pckFasetsACh, pckSpecf)
				Case "documentation"
					ParseXsdChildren = True
				Case Else
					ParseXsdChildren = False
					' Unknown node names raise 235 with the node name, which ErrPrc records.
					Err.Raise(235, , rpLang("CblvXsdSchema", 3, 2) & objNd.nodeName & ").")
			End Select
			' If a sub-parser already filled mobjError, the node name is prefixed to its
			' description, so the message builds the path outward. Otherwise this level's Err
			' values are recorded. The result stays False either way.
			If Not ParseXsdChildren Then
				With mobjError
					If .Number > 0 Then
						.Description = "Chyba v uzlu " & objNd.baseName & .Description
					Else
						.ClassName = "CblvXsdSchema"
						.Description = Err.Description
						.Number = Err.Number
						.ProcedureName = "ParseXsdChildren"
					End If
					.Reference = pckSpecf.mappToRef
				End With
				Exit Function
			End If
		Next objNd
		
		Exit Function
		
ErrPrc: 
		With mobjError
			.ClassName = "CblvXsdSchema"
			.Description = Err.Description
			.Number = Err.Number
			.ProcedureName = "ParseXsdChildren"
			.Reference = pckSpecf.mappToRef
		End With
	End Function
	
	
	
	
	Private Function ParseSimpleTypeNd(ByRef objXsdSimpleType As IXMLDOMElement, ByRef pckFasetsACh As fasetsAndChildren, ByRef pckSpecf As segmentProps) As Boolean
		
		'The simpleType element is a data type definition.
		'The use of simpleType is to set this type of data in the restriction, list and union elements,
		'which must contain own simpleType sub-element or name of type referred to his target namespace.
		
		If objXsdSimpleType Is Nothing Then _
		Err.Raise(200, , rpLang("CblvXsdSchema", 3, 3, 1, False, "", False))
		
		ReadAnnotDocums(objXsdSimpleType, pckSpecf)
		ParseSimpleTypeNd = ParseXsdChildren(objXsdSimpleType, pckFasetsACh, pckSpecf)
	End Function
	
	
	
	Private Function ParseComplexTypeNd(ByRef objXsdComplexType As IXMLDOMElement, ByRef pckFasetsACh As fasetsAndChildren, ByRef pckSpecf As segmentProps) As Boolean
		
		'The complexType element is the most crucial, it defines trees and leaves.
		'Trees can be both complexType and simpleType, depending on the setupand use of tag complexContent,
		'in which or simpleContent sub-element can be used for any element or attribute to define whether the leaves.
		'Thus defined tree (complexType), if it lacks simpleContent tag, hence the leaf node is not a strain, where are
		'simpleType elements (restriction, list and union) may have only leaves - then by their types.
		'Tag complexType can contain between its children (elements) some constant elements used in multiple
		'definitions, which does not differ from other elements and may have the structure of leaves, sheets or trees.
		'In XSD it is a common construction, but the KROK is more clear to treat this group of elements instead of the attribute group.
		
		If objXsdComplexType Is Nothing Then _
		Err.Raise(201, , rpLang("CblvXsdSchema", 3, 4, 1, False, "", False))
		
		ReadAnnotDocums(objXsdComplexType, pckSpecf)
		
		' With mixed="true", the complexType itself is added as an element entry. The comparison
		' ignores case.
		If rpU.GetAttribute(objXsdComplexType, "mixed") = "true" Then
			rpU.AddElementToArray(pckFasetsACh.elements, objXsdComplexType, False, False)
			pckFasetsACh.elementsSet = True
		End If
		
		ParseComplexTypeNd = ParseXsdChildren(objXsdComplexType, pckFasetsACh, pckSpecf)
	End Function
	
	
	
	Private Function ParseSimpleContentNd(ByRef objXsdSimpleContent As IXMLDOMElement, ByRef pckFasetsACh As fasetsAndChildren, ByRef pckSpecf As segmentProps) As Boolean
		
		If objXsdSimpleContent Is Nothing Then _
		Err.Raise(202, , rpLang("CblvXsdSchema", 3, 5, 1, False, "", False))
		
		ReadAnnotDocums(objXsdSimpleContent, pckSpecf)
		ParseSimpleContentNd = ParseXsdChildren(objXsdSimpleContent, pckFasetsACh, pckSpecf)
	End Function
	
	Private Function ParseComplexContentNd(ByRef objXsdComplexContent As IXMLDOMElement, ByRef pckFasetsACh As fasetsAndChildren, ByRef pckSpecf As segmentProps) As Boolean
		
		If objXsdComplexContent Is Nothing Then _
		Err.Raise(203, , rpLang("CblvXsdSchema", 3, 6, 1, False, "", False))
		
		ReadAnnotDocums(objXsdComplexContent, pckSpecf)
		ParseComplexContentNd = ParseXsdChildren(objXsdComplexContent, pckFasetsACh, pckSpecf)
	End Function
	
	
	
	''' <summary>
	''' There is no local error handler, so raised errors pass to the calling ParseXsdChildren,
	''' whose ErrPrc records them. The result is True only when every step succeeds.
	''' </summary>
	Private Function ParseRestrictionNd(ByRef objXsdRestriction As IXMLDOMElement, ByRef pckFasetsACh As fasetsAndChildren, ByRef pckSpecf As segmentProps) As Boolean
		
		'Restriction is the most complex element. It restricts a simpleType used as the root
		'of a leaf, complexContent as the root of a subtree, simpleContent.
		
		If objXsdRestriction Is Nothing Then _
		Err.Raise(204, , rpLang("CblvXsdSchema", 3, 7, 1, False, "", False))
		
		Dim objXsdSimpleType As IXMLDOMElement
		Dim objRestrOnComplx, ignFndTypeDef As Boolean
		Dim xsdElemsCnt, xsdAttrsCnt As Integer
		
		objRestrOnComplx = (objXsdRestriction.parentNode.baseName = "complexContent" Or objXsdRestriction.parentNode.baseName = "simpleContent")
		objXsdSimpleType = SelectXsdChild(objXsdRestriction, "simpleType", "")
		
		If IsDBNull(objXsdRestriction.getAttribute("base")) Then
			If objXsdSimpleType Is Nothing Then _
			Err.Raise(205, , rpLang("CblvXsdSchema", 3, 8, 1, False, "", False))
			objRestrOnComplx = False
		Else
			If Not (objXsdSimpleType Is Nothing) Then _
			Err.Raise(206, , rpLang("CblvXsdSchema", 3, 9, 1, False, "", False))
			
			pckFasetsACh.xsdTypeEqivElm = GetPredefinedEquivElm(objXsdRestriction, "base")
			
			If pckFasetsACh.xsdTypeEqivElm Is Nothing Then
				'When element restricts the simpleType is excluded from possible date, which will be defined as
				'complexType. Therefore:
				'1. It is the leaf, do not expect the children of complexType, such as attributes.
				'2. This should be taken into account with respect to the conditions contained in the restriction,
				'for example, that the requaired maxOccurs = 1 will differ from that for complexType.
				'It follows, therefore, tags that define the condition, it would not be possible to repeat!
				
				objXsdSimpleType = GetRootDefByXdsCaller(IIf(objRestrOnComplx, "complexType", "simpleType"), "base", objXsdRestriction, "", "")
				If objXsdSimpleType Is Nothing Then
					' simpleContent may also restrict a simple type, so a failed complexType
					' lookup is retried as simpleType before error 222 is raised with the base
					' name.
					If objXsdRestriction.parentNode.baseName = "simpleContent" Then
						objXsdSimpleType = GetRootDefByXdsCaller("simpleType", "base", objXsdRestriction, "", "")
					End If
					If objXsdSimpleType Is Nothing Then _
					Err.Raise(222, , rpLang("CblvXsdSchema", 3, 10, 1, False, "", False) & objXsdRestriction.getAttribute("base"))
				End If
				' The base definition is parsed into the same fasetsAndChildren before the
				' restriction's own children below, so inherited facets and children are collected
				' first. A False result leaves this function False.
				If Not ParseSimpleTypeNd(objXsdSimpleType, pckFasetsACh, pckSpecf) Then Exit Function
			Else
				' A built-in base has no definition to parse, so only the restriction's annotation
				' is read.
				If Not ParseXsdAnnotChild(objXsdRestriction, pckFasetsACh, pckSpecf) Then Exit Function
				ignFndTypeDef = pckFasetsACh.xsdTypeEqivElm.baseName = "anyType"
			End If
		End If
		
		' The counts are taken before the restriction's own children are parsed, so they cover
		' only entries collected so far from the base definition. Moving them after
		' ParseXsdChildren would also count the new entries.
		If objXsdRestriction.parentNode.baseName = "complexContent" Then
			' The count is UBound plus one, e.g. UBound 2 gives 3 entries. With the flag unset the
			' count stays 0.
			If pckFasetsACh.attributesSet Then xsdAttrsCnt = 1 + UBound(pckFasetsACh.attributes)
			If pckFasetsACh.elementsSet Then xsdElemsCnt = 1 + UBound(pckFasetsACh.elements)
			If Not ParseXsdChildren(objXsdRestriction, pckFasetsACh, pckSpecf) Then Exit Function
			' An anyType base has no definition parsed for it, so RestrictNodeArray is skipped.
			If Not ignFndTypeDef Then
				If pckFasetsACh.attributesSet Then If Not RestrictNodeArray(pckFasetsACh.attributes, xsdAttrsCnt) Then Exit Function
				If pckFasetsACh.elementsSet Then If Not RestrictNodeArray(pckFasetsACh.elements, xsdElemsCnt) Then Exit Function
			End If
			ParseRestrictionNd = True
		Else
			ParseRestrictionNd = ParseXsdChildren(objXsdRestriction, pckFasetsACh, pckSpecf)
		End If
	End Function
	
End Class
