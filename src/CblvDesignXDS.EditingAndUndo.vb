' Edits the designer XML document: setting properties, moving or copying elements, removing
' elements and properties, and creating service nodes, plus undo and redo through mobjDat. Each
' edit first passes the Schm* permission checks. It then stamps the enclosing definition through
' EdtSetDefVersChg, marks the owner with changed="true" through SetOwnerXdsAttribute, and records
' a step with ChngAddAStepElm so the edit can be undone. mobjDisplElm is the shared current
' element: it is the default edit target and is moved after removals, undo and redo. On an early
' exit a function returns False, and mstrErr holds the message when one was set.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Friend Class CblvDesignXDS
	
	
	
	''' <summary>
	''' Writes property strName on the target, as a child element or an attribute depending on the
	''' schema; when objIntoElm is omitted, mobjDisplElm is used and is written back through the
	''' ByRef parameter. Returns True only after the undo steps are recorded.
	''' </summary>
	Public Function EdtRecordProperty(ByRef strName As String, ByVal strValue As String, Optional ByRef objIntoElm As MSXML2.IXMLDOMElement = Nothing) As Boolean
		Dim blnDone As Boolean
		Dim objNewAttr As MSXML2.IXMLDOMNode
		Dim strOldText As String = ""
		Dim strSegmentName As String = ""
		Dim blnNew As Boolean
		Dim strOldAttrVal As String
		
		If objIntoElm Is Nothing Then
			objIntoElm = mobjDisplElm
		End If
		
		If objIntoElm Is Nothing Then
			mstrErr = rpLang("CblvDesignXDS", 3, 2, 1)
			Exit Function
		End If
		
		
		If Trim(strName) = "" Then
			mstrErr = rpLang("CblvDesignXDS", 3, 3, 1)
			Exit Function
		End If
		
		If Me.SchmNotExternalDefinition(objIntoElm, True) = False Then
			Exit Function
		End If
		
		' An empty "name" fetches the segment name so that a newly created name property gets that
		' text instead of staying blank; an existing property is still set to empty.
		If strName = "name" And strValue = "" Then
			strSegmentName = Me.GetSegmentName(objIntoElm, False, False, False, False)
		End If
		
		' Same as above for "short", using the shortened segment name.
		If strName = "short" And strValue = "" Then
			strOldText = rXdU.ShortDownText(Me.GetSegmentName(objIntoElm, False, False, False, False))
		End If
		
		' Line breaks are removed so the value stays on one line, e.g. "a" & vbNewLine & "b" is
		' stored as "ab".
		If InStr(1, strValue, vbNewLine) > 0 Then
			strValue = Replace(strValue, vbNewLine, "")
		End If
		
		' The schema decides where the property lives; any answer other than "element" or
		' "attribute" is rejected with a message naming the element and the property.
		Select Case Me.SchmHasPropertyLike(objIntoElm, strName)
			Case "element"
				blnNew = Not rpU.HasReferedNode(objIntoElm, strName)
				If blnNew And strSegmentName <> "" Then
					strValue = strSegmentName
				End If
				
				If blnNew And strOldText <> "" Then
					strValue = strOldText
				End If
				
				' The old text is read before writing so that the "text" step can restore it.
				strOldAttrVal = rpU.GetChildNdText(objIntoElm, strName)
				
				rpU.SetChildNdText(objIntoElm, strName, strValue)
				blnDone = True
				
				' Only a newly created child element triggers CheckParametersOrder on its owner.
				If blnNew Then mobjSpecFuns.CheckParametersOrder(objIntoElm)
				
				objNewAttr = objIntoElm.selectSingleNode(strName)
				
				
			Case "attribute"
				blnNew = Not rpU.HasReferedNode(objIntoElm, "@" & strName)
				If blnNew And strSegmentName <> "" Then
					strValue = strSegmentName
				End If
				
				If blnNew And strOldText <> "" Then
					strValue = strOldText
				End If
				
				
				strOldAttrVal = rpU.GetAttribute(objIntoElm, strName)
				
				objIntoElm.setAttribute(strName, strValue)
				blnDone = True
				
				objNewAttr = objIntoElm.getAttributeNode(strName)
				
			Case Else
				mstrErr = rpLang("CblvDesignXDS", 3, 4, 1) & objIntoElm.nodeName & rpLang("CblvDesignXDS", 3, 4, 2) & strName & rpLang("CblvDesignXDS", 3, 4, 3)
				Exit Function
		End Select
		
		Me.EdtSetDefVersChg(objIntoElm, False)
		
		If blnDone Then mobjDat.SetOwnerXdsAttribute(objIntoElm, "changed", "true")
		
		' A new property gets an "add" step before the "text" step, which always carries the
		' previous value.
		If blnNew Then If Not Me.mobjDat.ChngAddAStepElm("add", objNewAttr) Then Exit Function
		
		If Not Me.mobjDat.ChngAddAStepElm("text", objNewAttr, strOldAttrVal, "") Then Exit Function
		
		EdtRecordProperty = True
		
	End Function
	
	''' <summary>
	''' Moves objElem under objToParentElm, before objRefElem or at the end when it is Nothing; with
	''' blnOnlyClone a deep copy is inserted and the original stays. intStartPos is passed into the
	''' step, and intEndPos receives the new 1-based position.
	''' </summary>
	Public Function EdtMoveElem(ByRef objElem As MSXML2.IXMLDOMElement, ByRef objToParentElm As MSXML2.IXMLDOMElement, ByRef objRefElem As MSXML2.IXMLDOMElement, Optional ByRef blnOnlyClone As Boolean = False, Optional ByRef intStartPos As Short = 0, Optional ByRef intEndPos As Short = 0) As Boolean
		Dim objNewElem As MSXML2.IXMLDOMElement
		Dim strOldIdx As String
		
		If objElem Is Nothing Then
			mstrErr = rpLang("CblvDesignXDS", 3, 5, 1)
			Exit Function
		End If
		
		If objToParentElm Is Nothing Then
			mstrErr = rpLang("CblvDesignXDS", 3, 6, 1)
			Exit Function
		End If
		
		' mstrErr is preset before each schema check so that a failing check leaves the matching
		' message; it is cleared once both checks pass.
		mstrErr = rpLang("CblvDesignXDS", 3, 7, 1)
		
		If Me.SchmIsRemovable(objElem) = False Then
			Exit Function
		End If
		
		mstrErr = rpLang("CblvDesignXDS", 3, 8, 1)
		
		If Me.SchmPossibleAsParent(objToParentElm, objElem, True) = False Then
			Exit Function
		End If
		
		mstrErr = ""
		
		' The source must lie outside an external definition only when it really leaves its place;
		' a copy only needs the target checked.
		If blnOnlyClone = False Then
			If Me.SchmNotExternalDefinition(objElem, True) = False Then
				Exit Function
			End If
		End If
		
		If Me.SchmNotExternalDefinition(objToParentElm, True) = False Then
			Exit Function
		End If
		
		
		Call mobjDat.SetOwnerXdsAttribute(objElem, "changed", "true")
		
		' The index reference of the old place must be taken before the node is moved.
		strOldIdx = rpU.GetNodeIndexRef(objElem)
		
		
		objNewElem = objElem
		
		' A move stamps the source definition before the element leaves it; a clone leaves the
		' source untouched.
		If blnOnlyClone Then
			objNewElem = CType(objNewElem.cloneNode(True), MSXML2.IXMLDOMElement)
		Else
			Me.EdtSetDefVersChg(objNewElem, False)
		End If
		
		If Not objRefElem Is Nothing Then
			objNewElem = objToParentElm.insertBefore(objNewElem, objRefElem)
		Else
			objNewElem = objToParentElm.appendChild(objNewElem)
		End If
		
		Me.EdtSetDefVersChg(objToParentElm, False)
		
		' Parameter definitions are reordered inside their new parent; other elements may be
		' repositioned, and the returned node is used from then on.
		If Me.SchmIsParentNodeDefinition(objNewElem) Then
			Me.mobjSpecFuns.CheckParametersOrder(objNewElem.parentNode)
		Else
			objNewElem = Me.EdtCheckSgmSubstructPosition(objNewElem)
		End If
		
		' 1-based position among element siblings: with three preceding element siblings,
		' intEndPos is 4.
		intEndPos = objNewElem.selectNodes("preceding-sibling::*").length + 1
		
		Call mobjDat.SetOwnerXdsAttribute(objNewElem, "changed", "true")
		Call mobjDat.ChngAddAStepElm((IIf(blnOnlyClone, "copy", "move")), objNewElem, "", strOldIdx, intStartPos, intEndPos)
		
		Call Me.BkmUnbookElm(objNewElem)
		
		EdtMoveElem = True
		
	End Function
	
	Public Function EdtRemoveElem(ByRef objRemvElm As MSXML2.IXMLDOMElement) As Boolean
		
		Dim objNewDisplElm As MSXML2.IXMLDOMElement = Nothing
		Dim strOldIdx As String
		Dim intOldPos As Short
		
		mstrErr = rpLang("CblvDesignXDS", 3, 9, 1)
		
		If objRemvElm Is Nothing Then
			Exit Function
		End If
		
		If (objRemvElm.parentNode Is Nothing) Then Exit Function
		
		mstrErr = ""
		
		If Me.SchmIsRemovable(objRemvElm) = False Then
			mstrErr = rpLang("CblvDesignXDS", 3, 10, 1) & objRemvElm.nodeName & rpLang("CblvDesignXDS", 3, 10, 2) & Me.SchmComment(objRemvElm) & rpLang("CblvDesignXDS", 3, 10, 3)
			Exit Function
		End If
		
		' An element inside an external definition can be removed only if it is a DocumentDef or
		' an External_Application element.
		If Not Me.SchmNotExternalDefinition(objRemvElm, True) Then If objRemvElm.nodeName <> "DocumentDef" And objRemvElm.nodeName <> "External_Application" Then Exit Function
		
		strOldIdx = rpU.GetNodeIndexRef(objRemvElm)
		
		' When the displayed element is the one being removed (compared by index reference), the
		' next sibling matching mstrConds is chosen, else the previous one, else the parent; the
		' parent is also used when navigation to the chosen node is not possible.
		If strOldIdx = rpU.GetNodeIndexRef(mobjDisplElm) Then
			objNewDisplElm = mobjDisplElm.selectSingleNode("following-sibling::*[" & mstrConds & "][1]")
			If objNewDisplElm Is Nothing Then
				objNewDisplElm = mobjDisplElm.selectSingleNode("preceding-sibling::*[" & mstrConds & "][1]")
			End If
			If objNewDisplElm Is Nothing Then
				objNewDisplElm = rpU.GetParentElement(mobjDisplElm)
			End If
			If Not SchmNavigationPossible(objNewDisplElm) Then
				objNewDisplElm = rpU.GetParentElement(mobjDisplElm)
			End If
		End If
		
		' The position is taken before removal, because afterwards the node has no siblings.
		intOldPos = objRemvElm.selectNodes("preceding-sibling::*").length + 1
		
		' XDS elements, and action elements directly under designer-set, go through
		' XdsRemoveFromSet and show the document element; a replacement chosen above still
		' overrides that at the end.
		If objRemvElm.nodeName = "XDS" Then
			EdtRemoveElem = XdsRemoveFromSet(objRemvElm)
			If Not EdtRemoveElem Then Exit Function
			mobjDisplElm = mobjDat.DocumentElement
		ElseIf objRemvElm.nodeName = "action" And objRemvElm.parentNode.nodeName = "designer-set" Then 
			EdtRemoveElem = XdsRemoveFromSet(objRemvElm)
			If Not EdtRemoveElem Then Exit Function
			mobjDisplElm = mobjDat.DocumentElement
		Else
			Call Me.EdtSetDefVersChg(objRemvElm, False)
			Call mobjDat.SetOwnerXdsAttribute(objRemvElm, "changed", "true")
			objRemvElm.parentNode.removeChild(objRemvElm)
		End If
		
		' The remove step keeps the old index reference and position so undo can reinsert the node
		' at the same place.
		Call mobjDat.ChngAddAStepElm("remove", objRemvElm, "", strOldIdx, intOldPos)
		
		If Not objNewDisplElm Is Nothing Then
			mobjDisplElm = objNewDisplElm
		End If
		
		EdtRemoveElem = True
		
	End Function
	
	''' <summary>
	''' Removes an attribute or child-element property from its owner. The step is recorded first,
	''' while the node is still attached and its index reference can be computed.
	''' </summary>
	Public Function EdtRemoveProperty(ByRef objPropNd As MSXML2.IXMLDOMNode) As Boolean
		Dim objOwnerElem As MSXML2.IXMLDOMElement
		
		mstrErr = rpLang("CblvDesignXDS", 3, 11, 1)
		
		If objPropNd Is Nothing Then Exit Function
		
		If Not (Me.SchmIsItPropNd(objPropNd)) Then
			Exit Function
		End If
		
		If Not (Me.SchmNotExternalDefinition(rpU.GetParentElement(objPropNd), True)) Then
			Exit Function
		End If
		
		
		Call mobjDat.ChngAddAStepElm("remove", objPropNd, "", rpU.GetNodeIndexRef(objPropNd))
		
		' ".." on an attribute selects its owning element, so this works for both node types.
		Call EdtSetDefVersChg(objPropNd.selectSingleNode(".."), False)
		
		Select Case objPropNd.nodeType
			Case MSXML2.DOMNodeType.NODE_ATTRIBUTE
				objOwnerElem = objPropNd.selectSingleNode("..")
				If objOwnerElem Is Nothing Then Exit Function
				
				Call objOwnerElem.removeAttributeNode(CType(objPropNd, MSXML2.IXMLDOMAttribute))
				
			Case MSXML2.DOMNodeType.NODE_ELEMENT
				If objPropNd.parentNode Is Nothing Then Exit Function
				
				objOwnerElem = objPropNd.parentNode
				
				objOwnerElem.removeChild(objPropNd)
				
			Case Else
				Exit Function
		End Select
		
		mstrErr = ""
		
		Call mobjDat.SetOwnerXdsAttribute(objOwnerElem, "changed", "true")
		
		EdtRemoveProperty = True
		
	End Function
	
	''' <summary>
	''' Removes every node of the list through EdtRemoveElem, stopping at the first failure with the
	''' earlier removals kept; only the first node is checked against external definitions. An empty
	''' list fails at once.
	''' </summary>
	Public Function EdtRemoveNdLst(ByRef objRemvdNdLst As MSXML2.IXMLDOMNodeList) As Boolean
		
		Dim objOneElem As MSXML2.IXMLDOMElement
		
		If objRemvdNdLst.length = 0 Then
			mstrErr = rpLang("CblvDesignXDS", 4, 1, 1)
			Exit Function
		End If
		
		If Me.SchmNotExternalDefinition(objRemvdNdLst(0), True) = False Then
			Exit Function
		End If
		
		
		For Each objOneElem In objRemvdNdLst
			
			If Me.EdtRemoveElem(objOneElem) = False Then
				Exit Function
			End If
			
		Next objOneElem
		
		EdtRemoveNdLst = True
		
	End Function
	
	Public Sub EdtSetNewEvent()
		
		' mlngActChngCode gets a random whole number from 0 to 1000000.
		mlngActChngCode = CLng(Rnd() * 1000000)
		
		If mlngActChngCode > 10000000 Then
			mlngActChngCode = mlngActChngCode / 10
		End If
		
	End Sub
	
	''' <summary>
	''' Redoes the next stored step and then repositions the displayed element; returns False when
	''' mobjDat reports no redo.
	''' </summary>
	Public Function EdtRedoNextStep() As Boolean
		
		If mobjDat.ChngRedoNextStep Then
			EdtRedoNextStep = EdtSetDispElmAfterDoing()
		End If
		
	End Function
	
	''' <summary>
	''' Undo counterpart of EdtRedoNextStep.
	''' </summary>
	Public Function EdtUndoPrevStep() As Boolean
		If mobjDat.ChngUndoPrevStep = True Then EdtUndoPrevStep = EdtSetDispElmAfterDoing
	End Function
	
	Public Function EdtSetDispElmAfterDoing() As Boolean
		Dim objElem As MSXML2.IXMLDOMElement
		Dim objNL As MSXML2.IXMLDOMNodeList
		Dim strNewRefX As String
		Dim intNewStep As Short
		
		' The sibling given by mobjDat is preferred; otherwise the changed segment is looked up by
		' its reference.
		If Not mobjDat.DoingSibling Is Nothing Then
			objElem = mobjDat.DoingSibling
		Else
			objElem = mobjDat.SelectSingleNode((mobjDat.ChangedSegmentRef), False)
		End If
		
		' When the changed segment no longer exists, the last step is cut from its reference and a
		' child of that parent path is chosen instead.
		If objElem Is Nothing Then
			strNewRefX = rpU.RemoveLastStep(mobjDat.ChangedSegmentRef)
			
			objNL = mobjDat.SelectNodes(strNewRefX & "/*[" & mstrConds & "]", False)
			
			If objNL.length > 0 Then
				
				' The index is read from the last five characters of the reference: "/b[3]" gives
				' 3 - 1 = 2, the third matching child. An index outside the list selects the last
				' child.
				intNewStep = rpU.ConvertToInt(rpU.SubstrBefore(rpU.SubstrAfter(Right(mobjDat.ChangedSegmentRef, 5), "["), "]")) - 1
				
				If (intNewStep < objNL.length) And (intNewStep >= 0) Then
					objElem = objNL(intNewStep)
					
				Else
					objElem = objNL(objNL.length - 1)
				End If
				
			Else
				objElem = mobjDat.SelectSingleNode(strNewRefX, False)
			End If
			
		End If
		
		If objElem Is Nothing Then Exit Function
		
		' Elements marked navig-denied="true" in the schema are replaced by their parent.
		If rpU.GetAttribute(Me.SchmGetElem(objElem.nodeName), "navig-denied") = "true" Then
			objElem = objElem.parentNode
		End If
		
		If Me.SchmHasPropertyLike(objElem, "") = "element" Then
			mobjSpecFuns.CheckParametersOrder(objElem)
		End If
		
		mobjDisplElm = objElem
		
		NvgSetNewStep(mobjDisplElm)
		
		Call mobjDat.SetOwnerXdsAttribute(mobjDisplElm, "changed", "true")
		
		EdtSetDispElmAfterDoing = True
		
	End Function
	
	''' <summary>
	''' Stamps the nearest ancestor-or-self DocGroup, ElementDef, AreaDef, DocumentDef or
	''' InterfaceDef with the configuration version in "changed-in". An area or element start node
	''' is also stamped unless blnSkipLocalMark is set. Returns False when there is no start node or
	''' no such ancestor.
	''' </summary>
	Public Function EdtSetDefVersChg(Optional ByRef objDefChildElm As MSXML2.IXMLDOMElement = Nothing, Optional ByRef blnSkipLocalMark As Boolean = False) As Boolean
		Dim objDocDef, objStartElem As MSXML2.IXMLDOMElement
		
		
		
		If objDefChildElm Is Nothing Then
			objStartElem = mobjDisplElm
		Else
			objStartElem = objDefChildElm
		End If
		
		If objStartElem Is Nothing Then Exit Function
		
		objDocDef = objStartElem.selectSingleNode("ancestor-or-self::*[name()='DocGroup' or name()='ElementDef' or name()='AreaDef' or name()='DocumentDef' or name()='InterfaceDef']")
		
		If objDocDef Is Nothing Then Exit Function
		
		objDocDef.setAttribute("changed-in", rpSettings.ConfigVer.WholeVersCode)
		
		If blnSkipLocalMark = False And (objStartElem.nodeName = "area" Or objStartElem.nodeName = "element") Then objStartElem.setAttribute("changed-in", rpSettings.ConfigVer.WholeVersCode)
		EdtSetDefVersChg = True
	End Function
	
	Public Function EdtSetMappRefsToNodes(ByRef objParentElm As MSXML2.IXMLDOMElement) As Boolean
		
		Select Case objParentElm.nodeName
			Case "content"
				rXdU.GetMappToAppParentElem(objParentElm)
		End Select
		
		Dim objMappLnkLst As MSXML2.IXMLDOMNodeList
		objMappLnkLst = objParentElm.selectNodes("mapp-to")
		
	End Function
	
	''' <summary>
	''' Creates a service node for the area or DocumentDef at or above objByElem, or above
	''' mobjDisplElm when objByElem is omitted. On failure it shows a message box and returns
	''' Nothing. Unless blnSkipShow is set, the new node becomes the displayed element.
	''' </summary>
	Public Function EdtCreateService(ByRef strName As String, Optional ByRef blnSkipShow As Boolean = False, Optional ByRef objByElem As MSXML2.IXMLDOMElement = Nothing) As MSXML2.IXMLDOMElement
		
		Dim objContent As MSXML2.IXMLDOMElement
		Dim objSubSvcs As MSXML2.IXMLDOMElement
		
		If (objByElem Is Nothing) Then
			objByElem = mobjDisplElm
		End If
		
		If objByElem Is Nothing Then MsgBox(rpLang("CblvDesignXDS", 6, 1, 1), MsgBoxStyle.OkOnly, rpData.Caption) : Exit Function
		
		objByElem = objByElem.selectSingleNode("ancestor-or-self::*[name()='area' or name()='DocumentDef'][1]")
		
		If objByElem Is Nothing Then MsgBox(rpLang("CblvDesignXDS", 6, 1, 1), MsgBoxStyle.OkOnly, rpData.Caption) : Exit Function
		
		
		If objByElem.nodeName = "area" Then
			' From an area, the owning DocumentDef is the parent of the nearest content ancestor
			' that sits in a DocumentDef and holds areas; from a DocumentDef, its first content
			' with an area becomes the reference.
			objContent = objByElem.selectSingleNode("ancestor::content[name(..)='DocumentDef' and area][1]/..")
		Else
			objContent = objByElem
			objByElem = objContent.selectSingleNode("content[area][1]")
		End If
		If objByElem Is Nothing Or objContent Is Nothing Then MsgBox(rpLang("CblvDesignXDS", 6, 1, 1), MsgBoxStyle.OkOnly, rpData.Caption) : Exit Function
		
		' A name that is not a valid XML qualified name is replaced by an empty string.
		If Not rpU.IsItValidQName(strName) Then strName = ""
		
		objSubSvcs = objContent.selectSingleNode("services[1]")
		
		If objSubSvcs Is Nothing Then
			' A missing services container is created first; it gets no separate undo step here.
			objSubSvcs = EdtInsertTag("services", True, objContent, 0, False, Nothing, False)
			If objSubSvcs Is Nothing Then MsgBox(rpLang("CblvDesignXDS", 6, 1, 1), MsgBoxStyle.OkOnly, rpData.Caption) : Exit Function
		End If
		
		EdtCreateService = EdtCreateOneServiceNode(objByElem, objSubSvcs, strName, False)
		
		If EdtCreateService Is Nothing Then MsgBox(rpLang("CblvDesignXDS", 6, 2, 1), MsgBoxStyle.OkOnly, rpData.Caption) : Exit Function
		
		Call mobjDat.ChngAddAStepElm("add", EdtCreateService)
		
		If Not blnSkipShow Then mobjDisplElm = EdtCreateService
		
	End Function
	
End Class
