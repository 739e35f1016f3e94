' Checks one child segment of an interface (an "area" or "element" XML node) against the
' same-named segment under a service parent node, filling in the child's missing or combinable
' attributes from the service definition along the way. SetEl must be called first: it captures
' the node, its type and name, and runs the shared name completion, which decides whether IsSameAs
' does any work. IsSameAs then calls CompleteIntSegAttribute once per attribute and, for areas,
' recurses into sub-segments with a fresh instance. Every failure is recorded in the CError
' exposed by RpError rather than raised.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Friend Class CblvCmpInterfaceChild
	
	''' <summary>
	''' Collects the failure details; callers read it through RpError, and a nested child's error is
	''' copied in with AdoptContent.
	''' </summary>
	Private mobjError As CError
	Private mobjChildNode As IXMLDOMNode
	Private mobjChildElement As IXMLDOMElement
	
	''' <summary>
	''' True only when CompleteName succeeded in SetEl; when False, IsSameAs returns True without
	''' any comparison.
	''' </summary>
	Private mblnWasSet As Boolean
	Private mstrChildType As String
	Private mstrChildName As String
	''' <summary>
	''' Holds the service segment's "secrecy-lev" value as read before the child's own value is
	''' completed.
	''' </summary>
	Private mstrOldSecLevDef As String
	
	Public Sub New()
		mobjError = New CError
	End Sub
	
	
	''' <summary>
	''' For non-element nodes the type becomes "no segment", which later makes IsSameAs skip the
	''' node.
	''' </summary>
	Public Sub SetEl(ByRef objChildNode As Object)
		mobjChildNode = objChildNode
		
		If mobjChildNode.nodeType = DOMNodeType.NODE_ELEMENT Then
			
			mobjChildElement = objChildNode
			
			mstrChildType = mobjChildNode.nodeName
			mstrChildName = GetChildAttribute("name")
			
		Else
			mstrChildType = "no segment"
			mstrChildName = ""
		End If
		
		With RpTransfer.rpCompleting.SpecFuns
			
			If Not .CompleteName(mobjChildElement) Then
				mobjError.AdoptContent(.RpError)
				mblnWasSet = False
				
			Else
				
				' The name is read again because CompleteName may have changed the element's
				' "name" attribute.
				mstrChildName = GetChildAttribute("name")
				
				mblnWasSet = True
			End If
		End With
		
	End Sub
	
	
	Public Function IsSameAs(ByRef objServiceParentNode As IXMLDOMNode, ByRef strDocName As String) As Boolean
		
				Dim objServiceBlkElement As IXMLDOMElement
				Dim objChildList As IXMLDOMNodeList
				Dim objChild As IXMLDOMNode
				Dim objInterfaceChild As CblvCmpInterfaceChild
				
				' Segments that were not set, are not elements, or are neither "area" nor
				' "element" count as matching, so callers can pass any child node.
				If Not mblnWasSet Or mstrChildType = "no segment" Or Not (mstrChildType = "area" Or mstrChildType = "element") Then
					
					IsSameAs = True
					
					Exit Function
				End If
				
				' The service parent must contain a child with the same tag and a "name" attribute
				' equal to this name; none found gives error 87.
				If objServiceParentNode.selectNodes(mstrChildType & "[@name='" & mstrChildName & "']").length < 1 Then
					
					With RpTransfer.rpCompleting.SpecFuns
						
						With mobjError
							.ClassName = "CblvCmpInterfaceChild"
							.Description = RpTransfer.rpLang("CblvCmpInterfaceChild", 1, 1, 1) & RpTransfer.rXdU.GetSegmentWayInXDS(mobjChildNode) & RpTransfer.rpLang("CblvCmpInterfaceChild", 1, 1, 2) & vbNewLine & RpTransfer.rXdU.GetSegmentWayInXDS(objServiceParentNode)
							.Number = 87
							.ProcedureName = "IsSameAs"
							.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(mobjChildNode)
						End With
					End With
					
					IsSameAs = False
					Exit Function
				End If
				
				objServiceBlkElement = objServiceParentNode.selectSingleNode(mstrChildType & "[@name='" & mstrChildName & "']")
				
				' On any failed completion the function exits without assigning a result, so it
				' returns the Boolean default False, with the details already in mobjError.
				If Not CompleteIntSegAttribute("label", objServiceBlkElement, strDocName) Then
					Exit Function
				End If
				
				If Not CompleteIntSegAttribute("short", objServiceBlkElement, strDocName) Then
					Exit Function
				End If
				
				If Not CompleteIntSegAttribute("icon", objServiceBlkElement, strDocName) Then
					Exit Function
				End If
				
				mstrOldSecLevDef = RpTransfer.rpU.GetAttribute(objServiceBlkElement, "secrecy-lev")
				' "secrecy-lev" is completed before "section" because the section merge reads the
				' child's already completed "secrecy-lev".
				If Not CompleteIntSegAttribute("secrecy-lev", objServiceBlkElement, strDocName) Then
					Exit Function
				End If
				
				If Not CompleteIntSegAttribute("section", objServiceBlkElement, strDocName) Then
					Exit Function
				End If
				
				If Not CompleteIntSegAttribute("repeat", objServiceBlkElement, strDocName) Then
					Exit Function
				End If
				
				If mstrChildType = "element" Then
					
					If Not CompleteIntSegAttribute("d-type", objServiceBlkElement, strDocName) Then
						Exit Function
					End If
					
					If Not CompleteIntSegAttribute("f-type", objServiceBlkElement, strDocName) Then
						Exit Function
					End If
					
					If Not CompleteIntSegAttribute("custom-temp", objServiceBlkElement, strDocName) Then
						Exit Function
					End If
					
					If Not CompleteIntSegAttribute("xslt", objServiceBlkElement, strDocName) Then
						Exit Function
					End If
					
				End If
				
				' Each sub-node carrying at least one attribute is compared against the matching
				' service segment found here; the first mismatch stops the loop.
				If mstrChildType = "area" Then
					
					'local Change
					objChildList = mobjChildNode.selectNodes("./*[@*]")
					
					' A single instance is reused, with SetEl resetting its type, name and set
					' flag for each sub-node.
					objInterfaceChild = New CblvCmpInterfaceChild
					
					For	Each objChild In objChildList
						objInterfaceChild.SetEl(objChild)
						
						If Not objInterfaceChild.IsSameAs(objServiceParentNode.selectSingleNode(mstrChildType & "[@name='" & mstrChildName & "']"), strDocName) Then
							
							mobjError.AdoptContent(objInterfaceChild.RpError)
							
							IsSameAs = False
							Exit Function
						End If
					Next objChild
					
				End If
				
				IsSameAs = True
		
	End Function
	
	''' <summary>
	''' When the child's attribute is blank, it is filled from a default or from the service side;
	''' when it is present, only "secrecy-lev", "section" and "repetition" are recombined, and any
	''' other present value is left as it is.
	''' </summary>
	Private Function CompleteIntSegAttribute(ByRef strAttrName As String, ByRef objServiceSegElement As IXMLDOMElement, ByRef strDocName As String) As Boolean
		
		Dim objCustomSegment As IXMLDOMElement
		
		If Trim(RpTransfer.rpU.GetAttribute(mobjChildElement, strAttrName)) = "" Then
			
			' For example, an empty "label" on a child named "Total_Sum" becomes the name passed
			' through ReplaceUnderscores, and an empty "repeat" becomes "none".
			If strAttrName = "short" Then
				mobjChildElement.setAttribute("short", RpTransfer.rXdU.ShortDownText(mobjChildElement.getAttribute("name")))
				
			ElseIf strAttrName = "label" Then
				
				mobjChildElement.setAttribute("label", RpTransfer.rpU.ReplaceUnderscores(mobjChildElement.getAttribute("name")))
				
			ElseIf strAttrName = "repeat" Then
				
				mobjChildElement.setAttribute("repeat", "none")
				
			ElseIf objServiceSegElement.getAttributeNode(strAttrName) Is Nothing Then
				
				' When the service segment lacks the attribute too, it is looked up in the segment
				' reached through the service element's "xtake-from-way" path inside the document
				' content whose "name" child equals strDocName.
				objCustomSegment = objServiceSegElement.selectSingleNode(RpTransfer.rXdU.XdsFinalDocRef & "[name='" & strDocName & "']/content" & objServiceSegElement.getAttribute("xtake-from-way"))
				
				
				If objCustomSegment Is Nothing Then
					With mobjError
						.ClassName = "CblvCmpInterfaceChild"
						.Description = RpTransfer.rpLang("CblvCmpInterfaceChild", 1, 2, 1) & vbNewLine & RpTransfer.rpLang("CblvCmpInterfaceChild", 1, 2, 2) & vbNewLine & RpTransfer.rXdU.GetSegmentWayInXDS(objServiceSegElement)
						.Number = 123
						.ProcedureName = "CompleteIntSegAttribute"
						.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objServiceSegElement)
					End With
					CompleteIntSegAttribute = False
					Exit Function
				End If
				
				mobjChildElement.setAttribute(strAttrName, RpTransfer.rpU.GetAttribute(objCustomSegment, strAttrName))
				
			Else
				
				mobjChildElement.setAttribute(strAttrName, RpTransfer.rpU.GetAttribute(objServiceSegElement, strAttrName))
				
			End If
		Else
			
			' A present secrecy level or section is merged with the value from that referenced
			' document segment, not replaced; a missing segment gives error 124.
			If strAttrName = "secrecy-lev" Or strAttrName = "section" Then
				
				objCustomSegment = objServiceSegElement.selectSingleNode(RpTransfer.rXdU.XdsFinalDocRef & "[name='" & strDocName & "']/content" & objServiceSegElement.getAttribute("xtake-from-way"))
				
				If objCustomSegment Is Nothing Then
					With mobjError
						.ClassName = "CblvCmpInterfaceChild"
						.Description = RpTransfer.rpLang("CblvCmpInterfaceChild", 1, 3, 1) & vbNewLine & RpTransfer.rpLang("CblvCmpInterfaceChild", 1, 3, 2) & vbNewLine & RpTransfer.rXdU.GetSegmentWayInXDS(objServiceSegElement)
						.Number = 124
						.ProcedureName = "CompleteIntSegAttribute"
						.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objServiceSegElement)
					End With
					CompleteIntSegAttribute = False
					Exit Function
				End If
				
				If strAttrName = "secrecy-lev" Then
					
					mobjChildElement.setAttribute("secrecy-lev", RpTransfer.rpCompleting.SpecFuns.CreateStrSecrecyLev(RpTransfer.rpU.GetAttribute(objCustomSegment, "secrecy-lev"), RpTransfer.rpU.GetAttribute(mobjChildElement, "secrecy-lev"), ""))
				Else
					
					mobjChildElement.setAttribute("section", RpTransfer.rpCompleting.SpecFuns.CreateStrSection(RpTransfer.rpU.GetAttribute(objCustomSegment, "section"), RpTransfer.rpU.GetAttribute(mobjChildElement, "section"), "", RpTransfer.rpU.GetAttribute(mobjChildElement, "secrecy-lev"), "", "", "", False, "", "", "", ""))
				End If
				
			ElseIf strAttrName = "repetition" Then
				
				mobjChildElement.setAttribute("repetition", RpTransfer.rpCompleting.SpecFuns.CreateStrRepetition(mobjChildElement, False))
			End If
			
		End If
		
		CompleteIntSegAttribute = True
		
	End Function
	
	
	Private Function GetChildAttribute(ByRef strAttributeName As String) As String
		
		' getAttribute yields a database null for an absent attribute, which is turned into an
		' empty string here so callers can compare with "".
		If IsDBNull(mobjChildElement.getAttribute(strAttributeName)) Then
			GetChildAttribute = ""
		Else
			GetChildAttribute = mobjChildElement.getAttribute(strAttributeName)
		End If
		
	End Function
	
	Public ReadOnly Property RpError() As CError
		Get
			RpError = mobjError
		End Get
	End Property
End Class
