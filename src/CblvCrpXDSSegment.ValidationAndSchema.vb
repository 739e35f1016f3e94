' Turns one segment into two generated artifacts: an XSL fragment that copies the segment's data
' into a validation document, and an XML Schema declaration for the data document.
' ReflectInAsValdtDr adds the output element, inside an xsl:for-each when the segment repeats,
' then copies the source attributes and value and can supply an initial value. It relies on
' MakeValidtDefAtts for flag attributes and on GetAsCopyValRef for the relative select path.
' ReflectInDocSchema declares the xs:element with its occurrence bounds, adds restriction facets,
' and builds a suffixed type name that it passes to ProvideRootTypeDefByName. Option Compare Text
' makes the = and <> string comparisons here case-insensitive.
Option Compare Text
Imports MSXML2
Partial Friend Class CblvCrpXDSSegment
	
	''' <summary>
	''' Returns the element added for this segment. The local objAsPrElm is reassigned, so the
	''' caller's parent variable keeps pointing at the original parent.
	''' </summary>
	Private Function ReflectInAsValdtDr(ByRef objVldTempParElem As IXMLDOMElement) As IXMLDOMElement 
		Dim objAsPrElm As IXMLDOMElement = objVldTempParElem
		Dim strCntxPath As String
		If Repeatable Then
			' The for-each selects the parent's path plus Name, so each repeated source node
			' becomes the context. That is why the later copies use "." and why skey can take the
			' 1-based position through an attribute value template.
			objAsPrElm = rpU.InsertXSLForEach(objAsPrElm, GetAsCopyValRef(objAsPrElm, True), False)
			ReflectInAsValdtDr = rpU.InsertElm(objAsPrElm, Name, False, Nothing, "", False)
			ReflectInAsValdtDr.setAttribute("skey", "#{position()}")
			MakeValidtDefAtts(ReflectInAsValdtDr)
			rpU.InsertElm(ReflectInAsValdtDr, "xsl:copy-of", False, Nothing, "", False).setAttribute("select", "@*")
			strCntxPath = "."
		Else
			ReflectInAsValdtDr = rpU.InsertElm(objAsPrElm, Name, False, Nothing, "", False)
			' The path is taken from the new element itself, which already carries Name, so no
			' name is appended.
			strCntxPath = GetAsCopyValRef(ReflectInAsValdtDr, False)
			MakeValidtDefAtts(ReflectInAsValdtDr)
			rpU.InsertElm(ReflectInAsValdtDr, "xsl:copy-of", False, Nothing, "", False).setAttribute("select", strCntxPath & "/@*")
		End If
		If IsSegmentElement() Then 
			rpU.InsertXSLValueOf(ReflectInAsValdtDr, strCntxPath, False)
			' The initial value is written only when the source node is neither flagged changed
			' nor non-empty. An Initial of "system" is skipped for types whose first four
			' characters are date, time, dttm or nkey.
			If Initial <> "" And ((Initial <> "system") Or (Left(DType, 4) <> "date" And Left(DType, 4) <> "time" And Left(DType, 4) <> "dttm" And Left(DType, 4) <> "nkey")) Then rpU.InsertXSLIf(ReflectInAsValdtDr, "not(" & strCntxPath & "[@changed or .!=''])", False, Nothing).text = Initial
		End If
	End Function
	
	Private Sub MakeValidtDefAtts(ByRef objSegmTempElm As IXMLDOMElement)
		' These flags carry empty values; only their presence is set.
		If IsSegmSelectNode(Nothing, False) Then objSegmTempElm.setAttribute("fdk", "")
		If IsSegmSpecifNode(Nothing) Then objSegmTempElm.setAttribute("fsk", "")
		If rpU.StartsWith(Trim(Source), "count") = True Then objSegmTempElm.setAttribute("manual", "false")
	End Sub
	
	''' <summary>
	''' Builds the path from objNode up to, but excluding, the element directly under the nearest
	''' xsl: ancestor. For xsl:template &gt; root &gt; M_1 &gt; D_1, starting at D_1 gives
	''' "M_1/D_1". With blnAddName, "/" and Name are appended, or only Name when the loop never ran.
	''' </summary>
	Private Function GetAsCopyValRef(ByRef objNode As IXMLDOMNode, ByRef blnAddName As Boolean) As String
		Dim strVarPath, strSl As String
		Dim objNodeTemp As IXMLDOMNode
		strVarPath = ""
		strSl = ""
		objNodeTemp = objNode
		' objNode needs an xsl:-prefixed ancestor. Otherwise the walk reaches a node with no
		' parent and the loop fails.
		Do Until Left(objNodeTemp.parentNode.nodeName, 4) = "xsl:"
			strVarPath = objNodeTemp.nodeName & strSl & strVarPath
			objNodeTemp = objNodeTemp.parentNode
			strSl = "/"
			' example of result: M_1_select/P_1_3_2_select/D_1_5
		Loop 
		If blnAddName Then strVarPath = strVarPath & strSl & Name
		GetAsCopyValRef = strVarPath
	End Function
	
	Private Function ReflectInDocSchema(ByRef objSchemaParElem As IXMLDOMElement) As IXMLDOMElement
		Dim objSchSelectParElem As IXMLDOMElement = Nothing
		Dim objTemp As IXMLDOMNodeList = Nothing
		Dim lngOpt As Long
		Dim strBaseAttNm As String = "type"
		Dim strAreaType As String = ""
		Dim strCreatType As String
		Dim blnDescOutmod As Boolean = False
		Dim blnGotComplType As Boolean = False
		Dim blnIsRdonlDta As Boolean = False
		Dim blnHstLofValFrbd As Boolean = False
		Dim blnThisElmIsRfrns As Boolean = False
		Dim blnHasLstOfVls As Boolean = False
		ReflectInDocSchema = Nothing
		' Other segment kinds, or a missing parent, return Nothing.
		If mobjSegmElm.nodeName = "area" Or mobjSegmElm.nodeName = "element" Then 
			If objSchemaParElem Is Nothing = False Then 
				strCreatType = rpU.GetAttribute(objSchemaParElem.ownerDocument.documentElement, "creation-type")
				Dim strBaseAttVal, Reptn, cnt As String
				If Repeatable Then 
					Reptn = rpU.GetWordValue(RepeatBehaviour, "max-count", False)
					If Reptn = "" Then Reptn = "unbounded"
					cnt = rpU.GetWordValue(RepeatBehaviour, "min-count", False)
					If cnt = "" Then cnt = "0"
					If cnt = "0" Then
						If mobjSegmElm.nodeName = "element" Then 
							' An optional repeat becomes mandatory when the element itself is
							' required, or for an area when any descendant element is required.
							' For example, min-count absent with a required descendant gives
							' minOccurs "1" and maxOccurs "unbounded".
							If cnt = "0" And Required = "true" Then cnt = "1"
						Else 
							If cnt = "0" And mobjSegmElm.selectSingleNode(".//element[@required='true']") IsNot Nothing Then cnt = "1"
						End If
					End If
					ReflectInDocSchema = rpU.InsertXSDElement(objSchemaParElem, Name, "", "", cnt, Reptn, False)
				Else 
					ReflectInDocSchema = rpU.InsertXSDElement(objSchemaParElem, Name, "", "", "0", "1", False)
				End If
				If ReflectInDocSchema Is Nothing = False Then 
					' Descr is written only when it differs from the default description for its
					' kind.
					blnDescOutmod = (Descr <> IIf(mobjSegmElm.nodeName = "element", rpSettings.AppSettings.InitElemDesc, rpSettings.AppSettings.InitAreaDesc))
					' .NET 3.x does not like it having a null parameter
					If Name <> rpU.ConvertToQName(Label, False, False, False, False, 0, False) Or blnDescOutmod Then rpU.InsertXSDAnnotWithDocumentation(ReflectInDocSchema, Label, False, IIf(blnDescOutmod, Descr, ""))
				End If
				blnIsRdonlDta = Access = "read-only"
				' read-only access elements are displayed but are not flagged
				If mobjSegmElm.nodeName = "area" Then 
					strBaseAttVal = "area"
					objSchSelectParElem = Nothing
				Else 
					strBaseAttVal = DTypePart0
					objSchSelectParElem = ReflectInDocSchema
					If FTypePart0 = "drd" And SelectOptionNode Is Nothing = False Then 
						objTemp = SelectOptionNode.selectNodes("option")
						blnHasLstOfVls = (objTemp.length > 0)
					End If
					' The type name grows from the data type. For example, char with size 50 gives
					' "char_50", and numb with 10 and 2 gives "numb_10_2". Sizes are dropped when
					' a list of values supplies the enumeration. strAreaType keeps this unsuffixed
					' base.
					Select Case DTypePart0
						Case "char", "varc", "text"
							strBaseAttVal = strBaseAttVal & IIf(blnHasLstOfVls, "", "_" & DTypePart1)
						Case "numb", "curr"
							strBaseAttVal = strBaseAttVal & IIf(blnHasLstOfVls, "", "_" & DTypePart1 & "_" & DTypePart2)
					End Select
					strAreaType = strBaseAttVal
					If Not blnIsRdonlDta And strCreatType = "complete" Then 
						strBaseAttVal = strBaseAttVal & "_chg"
						blnGotComplType = True
					End If
					If rpU.SubstrBefore(Source, ":") = "count" And strCreatType = "complete" Then 
						strBaseAttVal = strBaseAttVal & "_man"
						blnGotComplType = True
					End If
					' "writable reference element"
					If Name = "reference" Then blnThisElmIsRfrns = rXdU.GetSegmentReferenceInDocument(mobjSegmElm) = "/x_common/addition/reference"
					If Not blnIsRdonlDta And (DTypePart0 = "file" Or DTypePart0 = "video" Or blnThisElmIsRfrns) And strCreatType = "complete" Then 
						strBaseAttVal = strBaseAttVal & "_src"
						blnGotComplType = True
					End If
					If (FTypePart0 = "drd" And SelectOptionNode Is Nothing = False) Or Pattern <> "" Then 
						' The restriction is built before the _rep and select-node suffixes are
						' added, so repetition and select-node are checked here directly to decide
						' whether simple content inside a complex type is needed.
						If Not blnGotComplType Then blnHstLofValFrbd = Repeatable Or IsDBNull(mobjSegmElm.getAttribute("select-node")) = False
						If blnHstLofValFrbd Or blnGotComplType Then 
							objSchSelectParElem = rpU.InsertXSDRestriction(rpU.InsertXSDSimpleContent(rpU.InsertXSDComplexType(objSchSelectParElem, "", False, False), False), "", False)
						Else 
							objSchSelectParElem = rpU.InsertXSDRestriction(rpU.InsertXSDSimpleType(objSchSelectParElem, "", False, False), "", False)
						End If
						strBaseAttNm = "base"
					End If
					If FTypePart0 = "drd" And SelectOptionNode Is Nothing = False Then 
						For lngOpt = 0 To objTemp.length - 1
							' Each option becomes one enumeration facet, annotated with that
							' option's content.
							rpU.InsertXSDAnnotWithDocumentation(rpU.InsertXSDFasset(objSchSelectParElem, "enumeration", rpU.GetAttribute(objTemp(lngOpt), "value"), False), rpU.GetAttribute(objTemp(lngOpt), "content"), False, "")
						Next lngOpt
					End If
					If Pattern <> "" Then rpU.InsertXSDFasset(objSchSelectParElem, "pattern", Pattern, False)
				End If
				' The id combines this segment's Id with the DAD id of the segment element.
				ReflectInDocSchema.setAttribute("id", "XDS" & Id & "DAD" & rXdU.GetDADId(mobjSegmElm))
				If Repeatable And strCreatType <> "no-meta" Then 
					strBaseAttVal = strBaseAttVal & "_rep"
					blnGotComplType = True
				End If
				If IsDBNull(mobjSegmElm.getAttribute("select-node")) = False And strCreatType <> "no-meta" Then 
					Select Case mobjSegmElm.getAttribute("select-node")
						Case "select"
							strBaseAttVal = strBaseAttVal & "_fdk" & IIf(blnIsRdonlDta Or strCreatType <> "complete", "", "_kch")
							blnGotComplType = True
						Case "specify"
							strBaseAttVal = strBaseAttVal & "_fsk" & IIf(blnIsRdonlDta Or strCreatType <> "complete", "", "_kch")
							blnGotComplType = True
						Case "both"
							strBaseAttVal = strBaseAttVal & "_key" & IIf(blnIsRdonlDta Or strCreatType <> "complete", "", "_kch")
							blnGotComplType = True
					End Select
				End If
				' constructing a new root type definition of the same name
				' a root type def must have an attribute value changed:='true'
				If mobjSegmElm.nodeName = "area" Then 
					' Without suffixes an area gets an anonymous complex type, and its sequence is
					' returned at once. This return also matters because objSchSelectParElem is
					' still Nothing for areas and would fail at the type lookup below.
					If Not blnGotComplType Then 
						Return rpU.InsertXSDSequence(rpU.InsertXSDComplexType(ReflectInDocSchema, "", False, False), "", "", False)
					ElseIf blnGotComplType Then 
						' With suffixes, the area's sequence sits in an extension whose base is
						' set below. The sequence is returned so that children are added there.
						objSchSelectParElem = rpU.InsertXSDExtension(rpU.InsertXSDComplexContent(rpU.InsertXSDComplexType(ReflectInDocSchema, "", False, False), "", False), "", False)
						ReflectInDocSchema = rpU.InsertXSDSequence(objSchSelectParElem, "", "", False)
						strBaseAttNm = "base"
					End If
				End If
				' The final name goes into the type or base attribute, depending on whether a
				' restriction or extension was inserted. For elements the xs:element itself is
				' returned.
				strBaseAttVal = ProvideRootTypeDefByName(objSchSelectParElem.ownerDocument.documentElement, strBaseAttVal, strAreaType, blnGotComplType, blnHasLstOfVls)
				objSchSelectParElem.setAttribute(strBaseAttNm, strBaseAttVal)
			End If
		End If
	End Function
	
End Class
