Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvDesignXDS

	''' <summary>
	''' Returns "" when there is no extn-rel-to entry or no mapping yields a base.
	''' </summary>
	Private Function GetAbsBaseForExternalRelRef(ByRef objPropNode As IXMLDOMNode, Optional ByRef strPartName As String = "", Optional ByRef objPropSchmElem As IXMLDOMElement = Nothing) As String
	Dim objTmpNode As IXMLDOMNode
	Dim strTmpArr() As String
	Dim arrRelLocs() As String
	Dim strSchemaPart As String
	Dim strRelLocRef As String
	Dim strRelBase As String
	Dim intCounter As Short
	
		GetAbsBaseForExternalRelRef = ""
		
		If objPropNode Is Nothing Then Exit Function
		
		'ok, we have an extern link,
		'so look, whether we have to assign the link to a specific linked app or not
		'we use the refs starting with the current schema-name from extn-rel-to
		strSchemaPart = SchmGetPropRegardingParType("extn-rel-to", objPropNode, strPartName)
		
		If strSchemaPart = "" Then Exit Function
			
		arrRelLocs = Split(strSchemaPart, ";")
		
		' The loop never stops early, so the last entry of extn-rel-to that assigns a result wins.
		' An empty result from the recursion keeps a base found by an earlier entry.
		For intCounter = 0 To UBound(arrRelLocs)
				
			' Appending "::" guarantees that indexes 0 to 2 exist, e.g. "app" splits to {"app",
			' "", ""}, so the prefix built below never goes out of range.
			strTmpArr = Split(objPropNode.text & "::", ":")
			
			strRelLocRef = SelectRefTextBySchemaSpecif(RpTransfer.rpU.GetParentElement(objPropNode), arrRelLocs(intCounter), "[starts-with(@ref, '" & strTmpArr(0) & ":" & strTmpArr(1) & ":')]/@ref", False, False)
			
			If strRelLocRef = "" Then
					'this app has no mapping to the current one
			Else
					'here we have a strRef from the mapped app (starting with "schema name")
					'to find an element, which can be the base for our relations
				strTmpArr = Split(strRelLocRef, ":", 3)
				' The matched ref starts with "a:b:", so the split limited to 3 always yields
				' three parts, and the third keeps any further colons.
				If strTmpArr(2) = "" Then
						'this can't be a base for relations
				Else
					' A step starting with "." is relative to an unmapped level. The base of the
					' mapped level above is resolved recursively and these steps are appended to
					' it.
					If Left(Trim(strTmpArr(2)), 1) = "." Then
							'it's a not mapped level, we can get the base by ..
						
						objTmpNode = RpTransfer.rpU.GetParentElement(objPropNode).parentNode.parentNode.selectSingleNode("mapp-to/@ref[.='" & strRelLocRef & "']")
						
							'we must repeat, whether there was a mapping for the level above
						strRelBase = GetAbsBaseForExternalRelRef(objTmpNode)
						If strRelBase = "" Then
							'hm, perhaps another app, maps to this app => next round
						Else
							'the level above is mapped to this app
							'merge with rel-steps
							GetAbsBaseForExternalRelRef = strRelBase & "/" & strTmpArr(2)
						End If
						
					Else
							'take mapped level
						GetAbsBaseForExternalRelRef = strTmpArr(2)
					End If
				End If
			End If
		Next intCounter
	
	End Function
	
	Public Sub ClearPseudoElmList()
	Dim intCount As Short
		'removes all pseudo-elements from the design-XDS
		If Me.mblnAnyPsdSgmInArray Then
			' Index 0 is skipped, and entries are removed newest first. Each entry must still have
			' a parent here, or parentNode is Nothing and the call fails.
			For intCount = UBound(Me.mobjPsdSgmArr) To 1 Step -1
				Me.mobjPsdSgmArr(intCount).parentNode.removeChild(Me.mobjPsdSgmArr(intCount))
				Me.mobjPsdSgmArr(intCount) = Nothing
			Next intCount
			
			ReDim Me.mobjPsdSgmArr(0)
			
			Me.mblnAnyPsdSgmInArray = False
		End If
	End Sub
	
	''' <summary>
	''' Returns Nothing when the ref cannot be resolved. strRootTp, strDocName, strAppName and
	''' strTfRef are ByRef and may be rewritten, e.g. strRootTp becomes "content" for AreaDef and
	''' external roots.
	''' </summary>
	Private Function GetSegmentBySingleRef(ByVal strRef As String, ByRef strRootTp As String, ByRef strDocName As String, ByRef objMatchSegm As IXMLDOMElement, ByRef strTfRef As String, Optional ByRef blnExternal As Boolean = False, Optional ByRef strAppName As String = "") As IXMLDOMElement
    Dim objSgmBase As IXMLDOMElement 'the part of the document the individual refs are relative to
    Dim objSgmBaseX As IXMLDOMElement 'the part of the XCommon-Area
    Dim strSgmArr() As String
    Dim strTmpArr() As String
    Dim intCnt1 As Short
    Dim strTmpRef As String
    Dim objDummyNode As IXMLDOMElement
    Dim strExtnDocName As String
    
        objSgmBaseX = Nothing
        GetSegmentBySingleRef = Nothing
        
        strExtnDocName = ""
        
        If strRef = "" Or strRootTp = "" Then
            'skip it.
            Exit Function
        End If
        
        ' A relative ref is prefixed with the segment's own ref, and its "." and ".." steps are
        ' resolved in the loop below. Refs starting with neither "." nor "/" are rejected.
        If Left(strRef, 1) = "." Then
            strTmpRef = GetSegmRefInNoneComplDoc(objMatchSegm)
            If strTmpRef = "" Then
                Exit Function
            Else
                strRef = strTmpRef & "/" & strRef
            End If
        ElseIf Left(strRef, 1) = "/" Then
            'good.do nothing
        Else
            Exit Function
        End If
        
        If strRootTp = "AreaDef" Then
            objSgmBase = RpTransfer.rXdU.GetAreaTmpElmByName(strDocName, objMatchSegm, True)
            strRootTp = "content"
        Else
            'ok, first we get the base element of what is searched
            If blnExternal Then
                'cut auxilaries from strDocName
                If strAppName = "" And strDocName = "" Then
                    'Application and doc are no direct parts of strRef
                    'so we have to extract them from abs-doc-ref
                    strTmpArr = Split(RpTransfer.rpU.GetAttribute(objMatchSegm, "ref") & "::", ":")
                    ' The "::" padding keeps indexes 0 and 1 valid when the ref attribute has
                    ' fewer colons. The caller's strAppName and strDocName receive these values.
                    strExtnDocName = strTmpArr(1)
                    strAppName = strTmpArr(0)
                    strDocName = strTmpArr(1)
                ElseIf strAppName = "" Then
                    'Perhaps Application and doc can't be found by abs-doc-ref
                    'so strDocName belongs to strRef
                    strExtnDocName = strDocName
                    strDocName = ""
                End If
                objSgmBase = GetExternalAppDocDefNode(strAppName, strDocName, strExtnDocName, objMatchSegm)
                strRootTp = "content"
            Else
                objSgmBase = RpTransfer.rXdU.GetDocElemByName(strDocName, objMatchSegm, True, strAppName)
            End If
        End If
        
        If objSgmBase Is Nothing Then Exit Function
        
        'now, we separate the given segment ref to its rel-steps
        strSgmArr = Split(strRef, "/")
        
        If strRootTp = "content" And RpTransfer.rpU.GetChildNdText(objSgmBase, "based-on") <> "" Then
            'if there is a based-on at the document def, we get the ref-segm
            'in the doctemp-newstruc and use it as base for all further steps
            
            objDummyNode = objSgmBase.selectSingleNode("/*/XDS/Document_Templates/Definition_Group/DocumentDef[name='" & RpTransfer.rpU.GetChildNdText(objSgmBase, "based-on") & "']")
            
            If strSgmArr(1) = "" Then
                'if root-ref in doctemp is /content, we can use the given
                'element as it is.
                GetSegmentBySingleRef = objSgmBase.selectSingleNode("content")
                Exit Function
                
            Else
                If Not objDummyNode Is Nothing Then
                    ' If no DocumentDef matches based-on, objSgmBaseX stays Nothing and Nothing is
                    ' returned.
                    objSgmBaseX = CheckBranchByFromElm(objSgmBase, objDummyNode, strSgmArr(1))
                End If
            End If
            
        ElseIf strRootTp = "content" Then
            'if root-ref in doctemp is /content, we can use the given
            'element as it is.
            If strSgmArr(1) = "" Then
                GetSegmentBySingleRef = objSgmBase.selectSingleNode("content")
                Exit Function
            End If
            
            objSgmBaseX = GetChildItem(objSgmBase.selectSingleNode("content"), strSgmArr(1))
            
            'if the needed x_common was removed from the xc-area...
            If objSgmBaseX Is Nothing And strSgmArr(1) = "x_common" Then
                'look, if there is a corresponding area
                objSgmBaseX = Me.mobjDat.GetXCAreaElmByAType(Me.mobjSpecFuns.GetXCmmonnSuffix(objSgmBase))
                ' Without a matching XC area the ref cannot resolve.
                If objSgmBaseX Is Nothing Then
                    Exit Function
                Else
                    If objSgmBase.nodeName <> "content" Then
                        'get the content-element
                        If Not objSgmBase.selectSingleNode(".//content") Is Nothing Then
                            objSgmBaseX = objSgmBase.selectSingleNode(".//content").appendChild(objSgmBaseX)
                        Else
                            'DocDef without a content elem?
                            Exit Function
                        End If
                    Else
                        objSgmBaseX = objSgmBase.appendChild(objSgmBaseX)
                    End If
                    objSgmBaseX.setAttribute("name", "x_common")
                    objSgmBaseX.setAttribute("pseudo", "")
                    ' Recording the appended area lets ClearPseudoElmList remove it again.
                    Call RpTransfer.rpU.AddElementToArray(Me.mobjPsdSgmArr, objSgmBaseX, False, False)
                    Me.mblnAnyPsdSgmInArray = True
                End If
            End If
            
        ElseIf strRootTp = "services" Then
            'if root-ref in doctemp is /services, we must make a branch
            'for all following steps pointing to the serices...
            
            If strSgmArr(1) = "" Then
                GetSegmentBySingleRef = objSgmBase.selectSingleNode("services")
                Exit Function
            End If
            
            objSgmBaseX = GetChildItem(objSgmBase, strSgmArr(1), objSgmBase.selectNodes("services/*[name()='element' or name()='area']"))
            strTfRef = RpTransfer.rpU.GetAttribute(objSgmBaseX, "take-from")
            
            If strTfRef = "" Then
                'if the service is located in content: empty tf-ref
                strTfRef = "/" & strSgmArr(1)
            End If
            
        Else
            'Other root elements are not accepted anymore
            Exit Function
        End If
        
        If objSgmBaseX Is Nothing Then
            Exit Function
        Else
            objSgmBase = objSgmBaseX
        End If
        
        ' Steps from index 2 on are walked relative to the first-step element. An empty step ends
        ' the walk and returns the element reached so far, e.g. "/a/b/" returns b.
        For intCnt1 = 2 To UBound(strSgmArr)
            If strSgmArr(intCnt1) = "" Then
                'there is an invalid last step, maybe caused due to an unwanted "/" at the ref end
                Exit For
            ElseIf strSgmArr(intCnt1) = ".." Or strSgmArr(intCnt1) = "." Then
                'what now?
                objSgmBase = objSgmBase.selectSingleNode(strSgmArr(intCnt1))
                
                If objSgmBase Is Nothing Then
                    'odd pseudo-ref, e.g. "../xy/../.."
                    Exit For
                ElseIf strSgmArr(intCnt1) = ".." And strRootTp = "services" Then
                    ' Stepping up inside services recomputes strTfRef, either from a take-from or
                    ' by dropping its last step.
                    strTmpRef = RpTransfer.rpU.GetAttribute(objSgmBase, "take-from")
                    
                    If strTmpRef = "" Then
                        strTmpRef = RpTransfer.rpU.RemoveLastStep(strTfRef, "/")
                    Else
                        'explicit tf-ref -> tf-ref = direct parent
                    End If
                    strTfRef = strTmpRef
                End If
            Else
                'OK, now we look in all there children
                objSgmBaseX = GetChildItem(objSgmBase, strSgmArr(intCnt1))
                
                ' A missing child is built from templates, sources or inherited structure rather
                ' than failing at once.
                If objSgmBaseX Is Nothing Then
                    objSgmBaseX = CompleteBranchByPseudo(objSgmBase, strSgmArr(intCnt1), "", False)
                End If
                
                objSgmBase = objSgmBaseX
                
                ' Leaving with Nothing makes the whole function return Nothing.
                If objSgmBaseX Is Nothing Then
                    Exit For
                ElseIf strRootTp = "services" Then
                    strTmpRef = RpTransfer.rpU.GetAttribute(objSgmBaseX, "take-from")
                    If strTmpRef = "" Then
                        ' Without its own take-from, the child extends the parent's path, e.g.
                        ' "/orders" and step "items" give "/orders/items".
                        strTmpRef = strTfRef & "/" & strSgmArr(intCnt1)
                    End If
                    strTfRef = strTmpRef
                End If
                
            End If
            
        Next intCnt1
        
		GetSegmentBySingleRef = objSgmBase
	End Function
	
	Private Function CompleteBranchByPseudo(ByRef objMatchSegm As IXMLDOMElement, Optional ByRef strWantedItem As String = "", Optional ByRef strSgmTfRef As String = "", Optional ByVal blnMetaElems As Boolean = False) As IXMLDOMElement
	Dim objBranchElm As IXMLDOMElement
	Dim objXCPart As IXMLDOMElement
	Dim objTmpElem As IXMLDOMElement
	Dim objSvcSeg As IXMLDOMElement
	Dim strTmpArr() As String
	Dim strTmpVal As String = ""
	Dim strSrc As String
		
		CompleteBranchByPseudo = Nothing
		
		' A based-on template takes precedence. Only when it yields nothing are sources, x_common
		' and inheritance tried.
		objBranchElm = SetBranchByTemp(objMatchSegm, strWantedItem)
		
		If Not objBranchElm Is Nothing Then
			CompleteBranchByPseudo = objBranchElm
			Exit Function
		End If
    
		'if pseudo-source-attr exists, we must expand the
		'absent branch of source first. After copying that
		'branch into the branch of the current element, we can
		'proceed working as in the case of a based-on-attr
		
		strSrc = Trim(RpTransfer.rpU.GetAttribute(objMatchSegm, "pseudo-source"))
		
		' pseudo-source takes precedence over source.
		If strSrc = "" Then
			strSrc = Trim(RpTransfer.rpU.GetAttribute(objMatchSegm, "source"))
		End If
		
		If strSrc <> "" And objMatchSegm.nodeName = "area" Then
			strTmpArr = Split(strSrc & "::", ":")
			
			' Only a reference to another document's path qualifies, e.g. "app:Doc:/svc". "own",
			' "count", an empty document part or a path without a leading "/" is skipped.
			If Trim(strTmpArr(0)) <> "own" And Trim(strTmpArr(0)) <> "count" And Trim(strTmpArr(1)) <> "" And Left(Trim(strTmpArr(2)), 1) = "/" Then
				'good, we handle the special case of an element in a service-area
				'with a reference to an element in a document via pseudo-source
				'so the compiler algorythm doesn't be required to handle that case
				
				objSvcSeg = GetSrcServiceElm(objMatchSegm, strTmpVal)
				
				If objSvcSeg Is Nothing Then
					Exit Function
				End If
				' Order matters: the source service's own based-on branch and its inherited
				' structure are expanded first, so CheckBranchByFromElm copies a complete branch
				' into objMatchSegm.
				Call SetBranchByTemp(objSvcSeg, "")
				InheritServiceStructure(objSvcSeg, RpTransfer.rpU.GetChildElem(RpTransfer.rXdU.GetOwnerDefNode(objSvcSeg, False), "content"), strTmpVal)
				
				'position already inherited service-document and exit
				
				objBranchElm = CheckBranchByFromElm(objMatchSegm, objSvcSeg, strWantedItem)
				
			End If
        ElseIf objMatchSegm.nodeName = "content" And objMatchSegm.parentNode.nodeName = "DocumentDef" Then
            
            ' An x_common area is added only when the content has none. It is marked pseudo and
            ' recorded for ClearPseudoElmList.
            If objMatchSegm.selectSingleNode("./area[@name='x_common']") Is Nothing Then
            
                'if there is no x_common-Section in document def, we can possibly create one"
                objXCPart = Me.mobjDat.GetXCAreaElmByAType(Me.mobjSpecFuns.GetXCmmonnSuffix(objMatchSegm.parentNode))
                
                If objXCPart Is Nothing Then
                    Exit Function
                Else
                    
                    If objMatchSegm.nodeName <> "content" Then
                        If Not objMatchSegm.selectSingleNode(".//content") Is Nothing Then
                            objXCPart = objMatchSegm.selectSingleNode(".//content").appendChild(objXCPart)
                        Else
                            Exit Function
                        End If
                    Else
                        objXCPart = objMatchSegm.appendChild(objXCPart)
                    End If
                    
                    objXCPart.setAttribute("name", "x_common")
                    objXCPart.setAttribute("pseudo", "")
                    
                    Call RpTransfer.rpU.AddElementToArray(Me.mobjPsdSgmArr, objXCPart, False, False)
                    Me.mblnAnyPsdSgmInArray = True
                
                End If
            End If
            
            ' The deep meta-data clone is also recorded, so ClearPseudoElmList removes it again.
            If blnMetaElems And Not objMatchSegm.parentNode.selectSingleNode("meta-data") Is Nothing Then
                'if blnMetaElems is set, we insert a non-pseudo-version
                'of the meta-data segment.
                objTmpElem = objMatchSegm.appendChild(objMatchSegm.parentNode.selectSingleNode("meta-data").cloneNode(True))
                objTmpElem.setAttribute("name", "meta-data")
                objTmpElem.setAttribute("pseudo", "")
                    
                Call RpTransfer.rpU.AddElementToArray(Me.mobjPsdSgmArr, objTmpElem, False, False)
                Me.mblnAnyPsdSgmInArray = True
            End If
            
		ElseIf LCase(Trim(RpTransfer.rpU.GetAttribute(objMatchSegm, "inherit-structure"))) = "true" Then
			
			InheritServiceStructure(objMatchSegm, RpTransfer.rpU.GetChildElem(RpTransfer.rXdU.GetOwnerDefNode(objMatchSegm, False), "content"), strSgmTfRef)
			
		End If
			
			' The plain child search also finds an x_common or meta-data element just appended
			' above.
			If objBranchElm Is Nothing Then
				
				'if we reach this point of function, there was no based-on attribute
				'and so we now try "ordinary" search
				
				'how can it be used as a pseudo-ref-target without being an element?
				objBranchElm = GetChildItem(objMatchSegm, strWantedItem)
			End If
			
			CompleteBranchByPseudo = objBranchElm
			
		End Function
	
	Private Sub InheritServiceStructure(ByRef objSvcElm As IXMLDOMElement, ByRef objContentElm As IXMLDOMElement, ByRef strActTkFrRef As String)
	Dim strTmpArr() As String
	Dim intCounter As Short
	Dim objBranchElm As IXMLDOMElement
	Dim objSrcElem As IXMLDOMElement
	Dim strTmpVal As String = ""
		
		'has to export the structure from its tf target
		'has to copy its source structure withalte shift slash
		
		If LCase(Trim(RpTransfer.rpU.GetAttribute(objSvcElm, "inherit-structure"))) <> "true" Then
		
		ElseIf objContentElm Is Nothing Then
			
		ElseIf strActTkFrRef = "" Then
			
		Else
			
			strTmpArr = Split(strActTkFrRef, "/")
			'begin with content element of owning doc
			objBranchElm = objContentElm
			
			' Index 0 is the empty part before the leading "/", so the walk starts at index 1
			' below the content element.
			For intCounter = 1 To UBound(strTmpArr)
				
				objBranchElm = GetChildItem(objBranchElm, strTmpArr(intCounter))
				
				If objBranchElm Is Nothing Then
					Exit Sub 'should be impossible
				End If
				
			Next intCounter
			
			objSrcElem = GetSrcServiceElm(objBranchElm, strTmpVal)
			
			If objSrcElem Is Nothing Then
				Exit Sub
			End If
			
			Call CheckBranchByFromElm(objSvcElm, objSrcElem, "")
			
		End If
		
	End Sub
	
	''' <summary>
	''' Returns the service element that the source path points to and sets strTakeFrom to its
	''' take-from path. Returns Nothing when the source is not a document path or a step is not
	''' found.
	''' </summary>
	Private Function GetSrcServiceElm(ByRef objSelNdElm As IXMLDOMElement, ByRef strTakeFrom As Object) As IXMLDOMElement
	Dim strTmpArr() As String
	Dim strSrc As String
	Dim strCmmd As String
	Dim strCmmdExt() As String
	Dim intCounter As Short
	Dim strSvcAttr As String
	
		GetSrcServiceElm = Nothing
		
		strSrc = Trim(RpTransfer.rpU.GetAttribute(objSelNdElm, "pseudo-source"))
		
		If strSrc = "" Then
			strSrc = Trim(RpTransfer.rpU.GetAttribute(objSelNdElm, "source"))
		End If
		
		strTmpArr = Split(strSrc & "::", ":")
		
		If Trim(strTmpArr(0)) <> "own" And Trim(strTmpArr(0)) <> "count" And Trim(strTmpArr(1)) <> "" And Left(Trim(strTmpArr(2)), 1) = "/" Then
			strCmmdExt = Split(Trim(strTmpArr(2)), "/")
			
			'We must search for matching dataset in services...
			strCmmd = "/*/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & Trim(strTmpArr(1)) & "']/services/*[name()='element' or name()='area']"
			
			' The first path step is matched among the service entries of the named document in
			' Final_Definitions. objSelNdElm is only read for its source attributes.
			GetSrcServiceElm = GetChildItem(Nothing, strCmmdExt(1), Me.mobjDat.SelectNodes(strCmmd, False))
			
			If GetSrcServiceElm Is Nothing Then Exit Function
			
			strTakeFrom = Trim(RpTransfer.rpU.GetAttribute(GetSrcServiceElm, "take-from"))
			
			If strTakeFrom = "" Then strTakeFrom = "/" & strCmmdExt(1)
			
			For intCounter = 2 To UBound(strCmmdExt)
				
				GetSrcServiceElm = GetChildItem(GetSrcServiceElm, strCmmdExt(intCounter))
				
				If GetSrcServiceElm Is Nothing Then
				Exit For
				End If
				
				strSvcAttr = RpTransfer.rpU.GetAttribute(GetSrcServiceElm, "take-from")
				
				If strSvcAttr <> "" Then
					strTakeFrom = Me.mobjSpecFuns.ReplaceDashesByNamesFromParentSourceWay(strSvcAttr, strTakeFrom, "")
					
					' On an error the loop stops, but the element found at this step is still
					' returned.
					If Me.mobjSpecFuns.RpError.Number <> 0 Then
						'hm...
						Exit For
					End If
				Else
					strTakeFrom = strTakeFrom + "/" + strCmmdExt(intCounter)
				End If
			Next intCounter
		End If
		
	End Function
	
	Private Function GetChildItem(ByRef objBranchElm As IXMLDOMElement, ByRef strName As String, Optional ByRef objChildNdLst As IXMLDOMNodeList = Nothing) As IXMLDOMElement
	Dim objItem As IXMLDOMElement
		
		GetChildItem = Nothing
		
		' An empty name always gives Nothing, while "*" gives the first entry of the list.
		If strName = "" Then
			Exit Function
		End If
		
		' Without a list, the area and element children of objBranchElm are searched, so
		' objBranchElm may be Nothing only when a list is supplied.
		If IsNothing(objChildNdLst) Or objChildNdLst Is Nothing Then
			If objBranchElm Is Nothing Then
				'logical error
				Exit Function
			End If
			
			If objChildNdLst Is Nothing Then objChildNdLst = objBranchElm.selectNodes("./*[name()='area' or name()='element']")
			
		End If
		
		If strName = "*" Then
			'take only the first
			If objChildNdLst.length = 0 Then
				Exit Function
			Else
				GetChildItem = objChildNdLst.Item(0)
			End If
		Else
			For	Each objItem In objChildNdLst
				' Option Compare Text is on, so this name match and the other string tests here
				' ignore case. When names repeat, the first matching child wins.
				If strName = GetSegmentName(objItem, False, False, False, False) Then
					
					GetChildItem = objItem
					
					Exit Function
					
				End If
			Next objItem
		End If
		
	End Function
	
	Private Function SetBranchByTemp(ByRef objMatchSegm As IXMLDOMElement, Optional ByRef strWantedItem As String = "") As IXMLDOMElement
		SetBranchByTemp = Nothing
		'in Ref is a based-on attr defined for an area, check branch
		'against corresponding area-def and setup possible sub-branch.
		'strWantedItem describes the direct child of objMatchSegm, that should be
		'setup...
	Dim objTmpNode As IXMLDOMElement
	Dim strBasedOn As String
	
		'When we are calling this function for some pseudo-element of the destination XDS
		'this function at first has to setup the branch in the destination XDS
		'thereby, it might use any possibly based-on attr of the pseudo at the destination
		'nodes. With this function we are now expanding the destination tree according to a
		'based-on node, that was newly found at the source tree on fly during the compile.
		'at this point we have to search whether the appearing "new" element design has a based on.
		'if so we expand the dest tree according to the design of the source-areaDef, which has
		'to be expanded before.
		
		strBasedOn = Trim(RpTransfer.rpU.GetAttribute(objMatchSegm, "based-on"))
		
		' Only areas with based-on are expanded. An unknown AreaDef leaves the result Nothing.
		If strBasedOn <> "" And objMatchSegm.nodeName = "area" Then
			
			'Note concerning services:
			'Services-design in frms is realized by !one! area
			'(based on "services") in each document design.
			'Due to this, a specific service from the doc-def
			'has to be specified by the according data-set
			'-> take-from and source attributes respectively
			
			objTmpNode = mobjDat.SelectSingleNode("/*/XDS/Area_Templates/Area_Defs_Group/AreaDef[name='" & strBasedOn & "']/content", False)
			
			If objTmpNode Is Nothing Then
				
			Else
				'now go branceh wise along the needed branch and expand it (if any) if necessary
				SetBranchByTemp = CheckBranchByFromElm(objMatchSegm, objTmpNode, strWantedItem)
			End If
			
			
		End If
		
	End Function
End Class
