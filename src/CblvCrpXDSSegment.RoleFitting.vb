' Fits an XML segment tree and its linked DAD document to one role's access rights. AcurateToRole
' works out the role's access for a segment through IdentifyAccesFor and writes it to the segment
' and to the matching DAD field. It then wraps each qualifying child node in a new
' CblvCrpXDSSegment and recurses. Segments with no access, and containers left with no children,
' are detached from both documents. The Remove* helpers delete DAD arrays recursively by following
' their join, previous and key-prev links, and option and mapping nodes are judged one by one from
' their own secrecy attributes.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvCrpXDSSegment
	
	Public Sub AcurateToRole(ByRef objRole As CblvCrpSingleRole, ByRef blnForInterfase As Boolean, Optional ByRef objDADs As CdatDAD = Nothing, Optional ByRef blnRootOnly As Boolean = False, Optional ByRef blnJustOneLevelInfo As Boolean = False)
		Dim objNewSegm As CblvCrpXDSSegment
		Dim objSubNodes As IXMLDOMNodeList
		Dim objSubNSourceNode As IXMLDOMNodeList
		Dim objControl As IXMLDOMElement
		Dim lngControlIndx As Short
		Dim strAccess As String
		Dim strCtrlSecrLvl As String
		Dim strCtrlScetion As String
		
		' Role Id 1 gets full access without evaluation, but only while ViewOf is empty; in any
		' view it goes through the normal secrecy check.
		If CInt(objRole.Id) = 1 And ViewOf = "" Then
			strAccess = "editable"
		Else
			strAccess = IdentifyAccesFor(objRole)
		End If
		
		If strAccess = "none" Then
			If blnJustOneLevelInfo Then
				mblnWillBeRemoved = True
			Else
				' DAD entries are removed only when the result is not for an interface, so objDADs
				' must be set in that case.
				If Not blnForInterfase Then
					RemoveSegmentFromDAD(objDADs.DOM)
				End If
				
				mobjSegmElm.parentNode.removeChild(mobjSegmElm)
				mblnRemovedFromRole = True
			End If
			Exit Sub
		End If
		
		' In one-level mode only the flag is cleared; no access is written and no children are
		' visited.
		If blnJustOneLevelInfo Then
			mblnWillBeRemoved = False
		Else
			' For element segments SetDadAccess rewrites strAccess through ByRef ("editable" or
			' "selectable" become "full"); the read-only tests below still hold because
			' "read-only" maps to itself.
			SetAccess(strAccess)
			SetDadAccess(strAccess, objDADs)
			
			If Right(mobjSegmElm.tagName, 3) = "Def" Then
				objSubNodes = mobjSegmElm.selectNodes("./*[name()='content' or name()='cba']/*[name()='area' or name()='action']")
			ElseIf mobjSegmElm.tagName = "area" Then 
				' A read-only area gets an empty edit-if attribute.
				If strAccess = "read-only" Then
					mobjSegmElm.setAttribute("edit-if", "")
				End If
				SelectOnChangeConnection()
				objSubNodes = mobjSegmElm.selectNodes("./*[name()='area' or name()='element' or name()='text']")
			ElseIf mobjSegmElm.tagName = "element" Then 
				
				If strAccess = "read-only" Then
					mobjSegmElm.setAttribute("edit-if", "")
				End If
				SelectOnChangeConnection()
				objSubNSourceNode = mobjSegmElm.selectNodes("select/option")
				If CInt(objRole.Id) = 1 Then
					For Each objControl In objSubNSourceNode
						objControl.setAttribute("access", "editable")
					Next objControl
				Else
					' Each option is judged from its own secrecy-lev and section; blnArgsOK True
					' keeps empty attributes empty instead of falling back to the segment's
					' values. Options with no access are removed.
					For Each objControl In objSubNSourceNode
						strCtrlSecrLvl = rpTransfer.rpU.GetAttribute(objControl, "secrecy-lev")
						strCtrlScetion = rpTransfer.rpU.GetAttribute(objControl, "section")
						strAccess = IdentifyAccesFor(objRole, strCtrlSecrLvl, strCtrlScetion, True)
						If strAccess = "none" Then
							objControl.parentNode.removeChild(objControl)
						Else
							objControl.setAttribute("access", strAccess)
						End If
					Next objControl
				End If
				' Elements are leaves: after their mapping nodes are resolved the method ends, so
				' the empty-container check below never removes an element.
				SolveMappTos(objRole)
				
				Exit Sub
			Else
				' Any other tag keeps the access just written and is not descended into.
				Exit Sub
			End If
			If blnRootOnly And RemovedFromRole Then blnRootOnly = blnRootOnly
			' Root-only mode stops after the segment's own access, before mappings and children.
			If blnRootOnly Then Exit Sub
			
			SolveMappTos(objRole)
			
			' The first child that reports an error has it copied into mobjError; the remaining
			' children are skipped and the empty-container check does not run.
			For lngControlIndx = 0 To objSubNodes.length - 1
				objNewSegm = New CblvCrpXDSSegment
				objNewSegm.SetContent(objSubNodes(lngControlIndx))
				objNewSegm.AcurateToRole(objRole, blnForInterfase, objDADs, False, False)
				If objNewSegm.RpError.Number <> 0 Then
					mobjError.AdoptContent(objNewSegm.RpError)
					Exit Sub
				End If
			Next lngControlIndx
			
			' The same query runs again because children with no access have detached themselves;
			' for example, an area whose two elements both got "none" now has no children and is
			' removed.
			If Right(mobjSegmElm.tagName, 3) = "Def" Then
				objSubNodes = mobjSegmElm.selectNodes("./*[name()='content' or name()='cba']/*[name()='area' or name()='action']")
			ElseIf mobjSegmElm.tagName = "area" Then 
				objSubNodes = mobjSegmElm.selectNodes("./*[name()='area' or name()='element' or name()='text']")
			End If
			
			If objSubNodes.length = 0 Then
				mobjSegmElm.parentNode.removeChild(mobjSegmElm)
				mblnRemovedFromRole = True
				If Not blnForInterfase Then
					RemoveSegmentFromDAD(objDADs.DOM)
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' For a select segment, marks the elements in the owning Def that its select-on-change list
	''' points at with an xsel-on-chng reference back to this segment.
	''' </summary>
	Private Sub SelectOnChangeConnection()
		Dim strSelOnChngCtrlAreaID As String
		Dim lngSelOnChngCtrlIndx As Short
		Dim objSelOnChngCtrl As IXMLDOMElement
		Dim strSelOnChngCtrlS As String
		Dim strSourceControlReference As String
		Dim strSelectOnChangeControlSecrecy As String
		Dim arrSousceControls() As String
		
		If Not IsSegmSelectNode(mobjSegmElm, False) Then Exit Sub
		
		strSourceControlReference = rpTransfer.rpU.SubstrBetween(Source, ":")
		strSelectOnChangeControlSecrecy = rpTransfer.rpU.GetWordValue(SourceBehaviour, "select-on-change", False)
		
		' Both the source reference and the select-on-change list must be non-empty, otherwise
		' nothing is linked.
		If strSelectOnChangeControlSecrecy = "" Or strSourceControlReference = "" Then Exit Sub
		arrSousceControls = Split(strSelectOnChangeControlSecrecy, ",")
		
		For lngSelOnChngCtrlIndx = 0 To UBound(arrSousceControls)
			' Each comma-separated entry goes through SubstrAfter on "~" twice, and Mid(..., 3)
			' then drops the first two characters of what remains.
			strSelOnChngCtrlAreaID = Mid(rpTransfer.rpU.SubstrAfter(rpTransfer.rpU.SubstrAfter(arrSousceControls(lngSelOnChngCtrlIndx), "~"), "~"), 3)
			' The control is looked up under the content of the source document in the final XDS
			' document.
			objSelOnChngCtrl = mobjSegmElm.selectSingleNode(rpTransfer.rXdU.XdsFinalDocRef & "[name='" & strSourceControlReference & "']/content" & rpTransfer.rXdU.ConvertReferenceToXDSPath(strSelOnChngCtrlAreaID, False, False))
			If Not objSelOnChngCtrl Is Nothing Then
				strSelOnChngCtrlS = rpTransfer.rXdU.GetSegmentWayInXDS(objSelOnChngCtrl)
				' The target is the element in the owner Def that shares this segment's select-num
				' and whose xsource-way equals the found control's way; if there is no match, the
				' entry is skipped.
				objSelOnChngCtrl = rpTransfer.rXdU.GetOwnerDefNode(mobjSegmElm, False).selectSingleNode(".//element[@select-num='" & SelectNumStr & "' and @xsource-way=""" & strSelOnChngCtrlS & """]")
				If Not objSelOnChngCtrl Is Nothing Then
					SetNonEmptyAtt(objSelOnChngCtrl, "xsel-on-chng", rpTransfer.rXdU.GetRelRefBetween(objSelOnChngCtrl, mobjSegmElm, "", ""), False, False, False)
				End If
			End If
		Next lngSelOnChngCtrlIndx
	End Sub
	Private Sub SolveMappTos(ByRef objRole As CblvCrpSingleRole)
		Dim colMappToS As IXMLDOMNodeList
		Dim objMappToS As IXMLDOMElement
		Dim strAccess As String
		Dim strCtrlSecrLvl As String
		Dim strCtrlScetion As String
		
		' A mapping the role is released for (release access other than "none") is removed. The
		' others stay and are judged from secrecy-lev and section as options are, and role Id 1
		' marks them all editable.
		colMappToS = mobjSegmElm.selectNodes("*[name()='mapp-to' or name()='mapp-to-app']")
		For Each objMappToS In colMappToS
			strAccess = IdentifyAccesFor(objRole, rpTransfer.rpU.GetAttribute(objMappToS, "release-level"), rpTransfer.rpU.GetAttribute(objMappToS, "release-section"), True)
			If strAccess = "none" Then
				If CInt(objRole.Id) = 1 Then
					objMappToS.setAttribute("access", "editable")
				Else
					strCtrlSecrLvl = rpTransfer.rpU.GetAttribute(objMappToS, "secrecy-lev")
					strCtrlScetion = rpTransfer.rpU.GetAttribute(objMappToS, "section")
					strAccess = IdentifyAccesFor(objRole, strCtrlSecrLvl, strCtrlScetion, True)
					If strAccess = "none" Then
						objMappToS.parentNode.removeChild(objMappToS)
					Else
						objMappToS.setAttribute("access", strAccess)
					End If
				End If
			Else
				objMappToS.parentNode.removeChild(objMappToS)
			End If
		Next objMappToS
	End Sub

	Public Sub SolveSelNodeForSgm(ByRef objDAD As DOMDocument60)
		' Only sources starting with "foreign" or "initial" are handled, and Option Compare Text
		' makes the match case-insensitive; any other source is left alone.
		Select Case Left(Source, 7)
			Case "foreign"
				mobjSegmElm.parentNode.removeChild(mobjSegmElm)
				RemoveSegmentFromDAD(objDAD)
			Case "initial"
				
				' Errors in these removals are ignored so that the reset below always runs.
				On Error Resume Next
				mobjSegmElm.removeAttribute("select-node")
				mobjSegmElm.removeAttribute("select-num")
				mobjSegmElm.removeAttribute("specific-num")
				mobjSegmElm.removeAttribute("multi-specific")
				mobjSegmElm.removeAttribute("xsource-way")
				mobjSegmElm.removeAttribute("foreign-dad-path")
				On Error GoTo 0
				mobjSegmElm.setAttribute("xsource-way", "none")
				mobjSegmElm.setAttribute("source", "own::")
				mobjSegmElm.setAttribute("source-key", "")
				mobjSegmElm.setAttribute("source-behaviour", "")
				RemoveSelNodeFromDAD(objDAD)
		End Select
	End Sub
	
	Private Sub RemoveSelNodeFromDAD(ByRef objDAD As DOMDocument60)
		Dim objSelNodeList As IXMLDOMNodeList
		Dim objSelNode As IXMLDOMElement
		Dim strOwnerDef As String
		
		If mobjSegmElm.nodeName <> "element" And mobjSegmElm.nodeName <> "area" Then
			Exit Sub
		End If
		strOwnerDef = rpTransfer.rXdU.GetOwnerDefName(mobjSegmElm, "")
		' Without an owner Def name no name predicate is added, so the query is not narrowed to
		' one DAD document.
		If strOwnerDef <> "" Then strOwnerDef = "[@name='" & strOwnerDef & "']"
		
		' Selects fields whose xjoin equals this Id, with join above 0 and a name starting with
		' "f"; each field's join value names the first array to delete.
		objSelNodeList = objDAD.selectNodes(rpTransfer.rDdU.DadDocRef & strOwnerDef & "/array/field[@xjoin=" & Id & " and @join > 0 and starts-with(@name, 'f')]")
		For Each objSelNode In objSelNodeList
			RemoveDescendArrays(objDAD, objSelNode.getAttribute("join"), strOwnerDef)
			objSelNode.parentNode.removeChild(objSelNode)
		Next objSelNode
	End Sub
	''' <summary>
	''' strDocName is the name predicate built by the caller, not a bare name. If the array is
	''' missing, basic or a select array, nothing is removed and its descendants are not visited.
	''' </summary>
	Private Sub RemoveDescendArrays(ByRef objDAD As DOMDocument60, ByRef strForArrayId As String, ByRef strDocName As Object)
		Dim objArrayNodes As IXMLDOMNodeList
		Dim objArrayNode_Object As IXMLDOMElement
		
		objArrayNode_Object = objDAD.selectSingleNode(rpTransfer.rDdU.DadDocRef & strDocName & "/array[@id=" & strForArrayId & " and @basic='False' and @select='False']")
		If objArrayNode_Object Is Nothing Then
			Exit Sub
		End If
		objArrayNode_Object.parentNode.removeChild(objArrayNode_Object)
		
		' Follows the previous chain: for array 5 with array 7 (previous=5) and array 9
		' (previous=7), all three are removed.
		objArrayNodes = objDAD.selectNodes(rpTransfer.rDdU.DadDocRef & strDocName & "/array[@id and @previous=" & strForArrayId & " and @basic='False' and @select='False']")
		For Each objArrayNode_Object In objArrayNodes
			RemoveDescendArrays(objDAD, objArrayNode_Object.getAttribute("id"), strDocName)
		Next objArrayNode_Object
	End Sub
	
	Private Sub RemoveSegmentFromDAD(ByRef objDAD As DOMDocument60)
		Dim objNode As IXMLDOMElement
		Dim objParent As IXMLDOMElement
		
		Dim objChList As IXMLDOMNodeList
		Dim objChListELm As IXMLDOMElement
		Dim strElmId As String
		
		Dim objElm As IXMLDOMElement
		
		' The parent of a removed document node is removed as well when no child element carrying
		' any attribute remains under it.
		If mobjSegmElm.tagName = "DocumentDef" Then
			objNode = objDAD.selectSingleNode(rpTransfer.rDdU.DadDocRef & "[@name='" & Name & "']")
			If objNode Is Nothing Then
				Exit Sub
			End If
			objParent = objNode.parentNode
			With objParent
				.removeChild(objNode)
				If .selectNodes("*[@*]").length = 0 Then
					.parentNode.removeChild(objParent)
				End If
			End With
		ElseIf mobjSegmElm.tagName = "area" Then 
			RemoveKeyArraysFromDAD(objDAD)
			
			' When no field matches, selectSingleNode gives Nothing and the error from removeChild
			' is skipped. The query is not narrowed to a document name, so only the first match in
			' the DAD is removed.
			On Error Resume Next
			objChList = mobjSegmElm.selectNodes(".//element")
			For Each objChListELm In objChList
				strElmId = objChListELm.getAttribute("id")
				objElm = objDAD.selectSingleNode(rpTransfer.rDdU.DadDocRef & "/array/field[@xds-id='" & strElmId & "']")
				objElm.parentNode.removeChild(objElm)
				objElm = objDAD.selectSingleNode(rpTransfer.rDdU.DadDocRef & "/array/field[@xjoin='" & strElmId & "']")
				objElm.parentNode.removeChild(objElm)
			Next objChListELm
			On Error GoTo 0
		ElseIf mobjSegmElm.tagName = "element" Then 
			RemoveKeyArraysFromDAD(objDAD)
			
			On Error Resume Next
			objElm = objDAD.selectSingleNode(rpTransfer.rDdU.DadDocRef & "/array/field[@xds-id='" & Id & "']")
			objElm.parentNode.removeChild(objElm)
			objElm = objDAD.selectSingleNode(rpTransfer.rDdU.DadDocRef & "/array/field[@xjoin='" & Id & "']")
			objElm.parentNode.removeChild(objElm)
			On Error GoTo 0
		End If
	End Sub
	
	Private Sub RemoveKeyArraysFromDAD(ByRef objDAD As DOMDocument60)
		Dim objDocElem As IXMLDOMElement
		
		Dim objArrayNode As IXMLDOMElement
		Dim objArraysList As IXMLDOMNodeList
		Dim objHostElm As IXMLDOMElement
		
		' Does nothing when the segment's own document is not in the DAD.
		objDocElem = objDAD.selectSingleNode(rpTransfer.rDdU.DadDocRef & "[@name='" & OwnDocName & "']")
		If objDocElem Is Nothing Then
			Exit Sub
		End If
		
		' Three passes: select-node "specify" matches an fsk field and "select" or "both" an fdk
		' field, and in both cases the join gives the array to delete. For example, element id 12
		' with select-node "both" looks for an fdk field with xjoin='12'.
		objArraysList = mobjSegmElm.selectNodes("descendant-or-self::*[@select-node='specify']")
		For Each objHostElm In objArraysList
			objArrayNode = objDocElem.selectSingleNode("array/field[starts-with(@name,'fsk') and @xjoin='" & objHostElm.getAttribute("id") & "' and @xds-id = 0 and @join > 0][1]")
			If Not objArrayNode Is Nothing Then
				RemoveAnArrayLineFromDAD(objDocElem, objArrayNode.getAttribute("join"))
				objArrayNode.parentNode.removeChild(objArrayNode)
			End If
		Next objHostElm
		
		objArraysList = mobjSegmElm.selectNodes("descendant-or-self::*[@select-node[.='select' or .='both']]")
		For Each objHostElm In objArraysList
			objArrayNode = objDocElem.selectSingleNode("array/field[starts-with(@name,'fdk') and @xjoin='" & objHostElm.getAttribute("id") & "' and @xds-id = 0 and @join > 0][1]")
			If Not objArrayNode Is Nothing Then
				RemoveAnArrayLineFromDAD(objDocElem, objArrayNode.getAttribute("join"))
				objArrayNode.parentNode.removeChild(objArrayNode)
			End If
		Next objHostElm
		
		' A repeating segment's psk field sits in a basic array with join 0, so the id of the
		' field's own parent array is passed and that array is deleted along with its chain.
		objArraysList = mobjSegmElm.selectNodes("descendant-or-self::*[@repeat[.!='none']]")
		For Each objHostElm In objArraysList
			objArrayNode = objDocElem.selectSingleNode("array[@basic='True']/field[@name='psk' and @xjoin='" & objHostElm.getAttribute("id") & "' and @xds-id = 0 and @join = 0][1]")
			If Not objArrayNode Is Nothing Then
				RemoveAnArrayLineFromDAD(objDocElem, rpTransfer.rpU.GetAttribute(objArrayNode.parentNode, "id"))
				objArrayNode.parentNode.removeChild(objArrayNode)
			End If
		Next objHostElm
	End Sub
	
	Private Sub RemoveAnArrayLineFromDAD(ByRef objDocElem As IXMLDOMElement, ByVal strArrayId As String)
		Dim objChildArraysList As IXMLDOMNodeList
		Dim objChildArrayNode As IXMLDOMElement
		Dim strChildArrayId As String
		
		' Removes the array with this id, then every array whose previous or key-prev equals it,
		' depth first.
		objChildArrayNode = objDocElem.selectSingleNode("array[@id='" & strArrayId & "']")
		If Not objChildArrayNode Is Nothing Then
			objDocElem.removeChild(objChildArrayNode)
		End If
		
		' Arrays with an empty id or id 0 are never followed.
		objChildArraysList = objDocElem.selectNodes("./array[@id[.!='' and .!=0] and (@previous='" & strArrayId & "' or @key-prev='" & strArrayId & "')]")
		For Each objChildArrayNode In objChildArraysList
			strChildArrayId = objChildArrayNode.getAttribute("id")
			
			Try
				objDocElem.removeChild(objChildArrayNode)
				RemoveAnArrayLineFromDAD(objDocElem, strChildArrayId)
			Catch ex As Exception
				objChildArrayNode = Nothing
			End Try
		Next objChildArrayNode
	End Sub
	
	Private Function IdentifyAccesFor(ByRef objRole As CblvCrpSingleRole, Optional ByRef strLevel As String = "", Optional ByRef strSection As String = "", Optional ByRef blnArgsOK As Boolean = False) As String
		Dim lngReadArr(2) As Boolean
		Dim arrSections() As String
		Dim arrSect_Secr() As String
		Dim lngEnumer As Short
		Dim tlngSecrArray() As Short
		Dim lngRoleSecrLev As Short
		
		' Returns "" when the segment was never set; callers only test for "none", so "" is not
		' treated as no access.
		IdentifyAccesFor = ""
		If Not mblnWasSet Then Exit Function
		
		' Empty level and section fall back to the segment's SecrecyLev and Section; they are
		' ByRef, so the caller's variables change too.
		If Not blnArgsOK Then
			If strLevel = "" Then strLevel = SecrecyLev
			If strSection = "" Then strSection = Section
		End If
		
		lngRoleSecrLev = objRole.SecrecyLev
		' The result is indexed 0 to 2 and holds one threshold per tier, which the result below
		' maps to read-only, selectable and editable.
		tlngSecrArray = rpTransfer.rXdU.ReadSecrecyCode(strLevel)
		
		' A tier is granted when the role's level reaches its threshold and that threshold is
		' above 0, so a zero threshold never grants. For example, role level 3 with thresholds
		' (2,4,0) grants only tier 0, giving "read-only".
		If lngRoleSecrLev >= tlngSecrArray(0) And tlngSecrArray(0) > 0 Then lngReadArr(0) = True
		If lngRoleSecrLev >= tlngSecrArray(1) And tlngSecrArray(1) > 0 Then lngReadArr(1) = True
		If lngRoleSecrLev >= tlngSecrArray(2) And tlngSecrArray(2) > 0 Then lngReadArr(2) = True
		' Section strings of four characters or fewer are ignored; others hold "name:code" pairs
		' separated by ";". A section can only add tiers: in the example above, a section level of
		' 5 against thresholds (0,5,0) adds tier 1, giving "selectable".
		If Len(strSection) > 4 Then
			arrSections = Split(strSection, ";")
			For lngEnumer = 0 To UBound(arrSections)
				arrSect_Secr = Split(arrSections(lngEnumer), ":")
				If objRole.AreYouInSection(arrSect_Secr(0)) Then
					lngRoleSecrLev = objRole.SecrecyLevBySection(arrSect_Secr(0))
					tlngSecrArray = rpTransfer.rXdU.ReadSecrecyCode(arrSect_Secr(1))
					If lngRoleSecrLev >= tlngSecrArray(0) And tlngSecrArray(0) > 0 Then lngReadArr(0) = True
					If lngRoleSecrLev >= tlngSecrArray(1) And tlngSecrArray(1) > 0 Then lngReadArr(1) = True
					If lngRoleSecrLev >= tlngSecrArray(2) And tlngSecrArray(2) > 0 Then lngReadArr(2) = True
				End If
			Next 
		End If
		' The highest granted tier decides the result.
		If lngReadArr(2) Then
			IdentifyAccesFor = "editable"
		ElseIf lngReadArr(1) Then 
			IdentifyAccesFor = "selectable"
		ElseIf lngReadArr(0) Then 
			IdentifyAccesFor = "read-only"
		Else
			IdentifyAccesFor = "none"
		End If
	End Function
	
	Private Sub SetAccess(ByRef strAccessString As String)
		If Not mblnWasSet Then Exit Sub
		' Def segments store access as the text of a child element; other segments store it
		' through SetNonTextSegmAttr.
		If Right(mobjSegmElm.tagName, 3) = "Def" Then
			rpTransfer.rpU.InsertElm(mobjSegmElm, "access", False, Nothing, "", False).text = strAccessString
		Else
			rpTransfer.rXdU.SetNonTextSegmAttr(mobjSegmElm, "access", strAccessString)
		End If
	End Sub
	
	
	Private Sub SetDadAccess(ByRef strAccessString As String, ByRef objDAD As CdatDAD)
		' Only runs for element segments. The rewrite happens before the Nothing test, so the
		' caller's variable changes even when there is no DAD.
		If Not mblnWasSet Or SegmentType <> "element" Then Exit Sub
		If Left(strAccessString, 4) = "read" Then
			strAccessString = "read-only"
		ElseIf Left(strAccessString, 4) = "none" Then 
			strAccessString = "none"
		Else
			strAccessString = "full"
		End If
		
		If objDAD Is Nothing Then Exit Sub
		' The DAD field is matched by xds-id equal to this segment's Id.
		rpTransfer.rpU.SetAttrib(objDAD.SelectSingleNode(rpTransfer.rDdU.DadDocRef & "/array/field[@xds-id='" & Id & "']"), "access", strAccessString)
	End Sub
End Class
