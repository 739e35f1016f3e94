' Builds Brimeria definition XML from the document definition in mobjDocDefElement: one
' language-neutral form document and one document per language, each with a header, an optional
' actions section, a checking section and an empty content section. EstablishBrimeriaDocFormDef
' fills the form's features, checks and actions, and returns its content element.
' EstablishBrimeriaDocLangDefs fills labels per language in LangsOfDoc order and returns the
' content elements in that order. The form pass writes "id" attributes onto the source check
' elements, and the language pass uses "id" as the segment attribute for checks. The remaining
' members add an output-process section, wrap a mapped node in an XSL condition, and read recount
' references and trigger flags.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvCrpDocEnclosure
	
	
	''' <summary>
	''' Fills objXml with one new CdatXML per language and returns the matching content elements in
	''' the same order. If SetAsNew or loadXML fails, the function exits before assigning its
	''' result, so it returns Nothing while objXml keeps the entries built so far.
	''' </summary>
	Private Function EstablishBrimeriaDocLangDefs(ByRef objXml() As CdatXML) As MSXML2.IXMLDOMElement()
		Dim objStrucTempElem As MSXML2.IXMLDOMElement
		Dim i As Short
		Dim objCxdActionsListNL As MSXML2.IXMLDOMNodeList
		'UPGRADE_WARNING: Array has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		Dim objLangsList() As String
		Dim objCxdCheckingElm As MSXML2.IXMLDOMElement
		Dim objCxdActionsElm As MSXML2.IXMLDOMElement
		Dim objCxdActionElm As MSXML2.IXMLDOMElement
		Dim objCheckListNL As MSXML2.IXMLDOMNodeList
		Dim objActionsListNL As MSXML2.IXMLDOMNodeList
		Dim objCxdParamElm As MSXML2.IXMLDOMElement
		Dim objParamsListNL As MSXML2.IXMLDOMNodeList
		Dim objCheckElm As MSXML2.IXMLDOMElement
		Dim objActionElem As MSXML2.IXMLDOMElement
		Dim objParamElm As MSXML2.IXMLDOMElement
		Dim objNewLangCxdContentElm() As MSXML2.IXMLDOMElement
		
		
		' Starts as an empty array so that AddElementToArray can grow it by one content element
		' per language.
		ReDim objNewLangCxdContentElm(-1)
		
		
		' Content-area actions are only counted, to decide whether an actions section is emitted.
		' If only they exist, the section is created but stays empty. If neither list has entries,
		' no section exists and the loop over objActionsListNL never runs.
		objCxdActionsListNL = mobjDocDefElement.selectNodes("content/area//action[@name[.!='']]")
		objActionsListNL = mobjDocDefElement.selectNodes("cba/action[@name[.!='']]")
		
		objLangsList = LangsOfDoc()
		
		' Sized so that each entry lines up with LangsOfDoc: entry 0 is the default language, and
		' the others follow the document's lang elements.
		ReDim objXml(UBound(objLangsList))
		For i = 0 To UBound(objLangsList)
			
			objXml(i) = New CdatXML
			If Not objXml(i).SetAsNew("doc-brimeria-lang", mstrRoleSubFld, Name, 0, objLangsList(i)) Then Exit Function
			
			
			' langs='only' marks a per-language document, whose header carries a lang element
			' instead of the form's document-features.
			If Not objXml(i).DOM.loadXML("<?xml version='1.0' encoding='utf-8'?><cxd:definition xmlns:cxd='" & rpData.NsBrimeriaDef & "'><cxd:document langs='only'><cxd:header><cxd:lang/><cxd:general/></cxd:header><cxd:form>" & IIf(objCxdActionsListNL.length > 0 Or objActionsListNL.length > 0, "<cxd:actions/>", "") & "<cxd:checking/><cxd:content/></cxd:form></cxd:document></cxd:definition>") Then Exit Function
			
			rpU.SetAttribute(objXml(i).SelectSingleNode("/*/*[local-name()='document']"), "name", Name)
			rpU.AddElementToArray(objNewLangCxdContentElm, objXml(i).SelectSingleNode("//*[local-name()='form']/*[local-name()='content']"))
			
			objStrucTempElem = rpU.GetIElem(objXml(i).SelectSingleNode("//*[local-name()='header']/*[local-name()='lang']"))
			With objStrucTempElem
				.setAttribute("code", objLangsList(i))
				.setAttribute("label", Label)
				.setAttribute("descr", Descr)
				' A non-empty LabelOverload replaces the label written just above.
				If LabelOverload <> "" Then .setAttribute("label", LabelOverload)
				If Comment <> "" Then .setAttribute("comment", Comment)
			End With
			
			objStrucTempElem = Nothing
			
			
			' Every check with a test attribute gets a language entry, matched on its "id"
			' attribute.
			objCheckListNL = mobjDocDefElement.selectNodes("cba/check[@test]")
			objCxdCheckingElm = rpU.GetIElem(objXml(i).SelectSingleNode("//*[local-name()='form']/*[local-name()='checking']"))
			
			For Each objCheckElm In objCheckListNL
				rXdU.InsertCxdLangBySegment(objCheckElm, objCxdCheckingElm, "id", objLangsList(i), True)
			Next objCheckElm
			
			
			objCxdActionsElm = rpU.GetIElem(objXml(i).SelectSingleNode("//*[local-name()='form']/*[local-name()='actions']"))
			
			For Each objActionElem In objActionsListNL
				' Each parameter with a non-empty name becomes a cxd:lang child of the action's
				' language entry and carries that parameter's name, label and descr.
				objCxdActionElm = rXdU.InsertCxdLangBySegment(objActionElem, objCxdActionsElm, "name", objLangsList(i), True)
				objParamsListNL = objActionElem.selectNodes("param[@name[.!='']]")
				For Each objParamElm In objParamsListNL
					objCxdParamElm = rpU.InsertElm(objCxdActionElm, "cxd:lang")
					objCxdParamElm.setAttribute("name", objParamElm.getAttribute("name"))
					
					objCxdParamElm.setAttribute("label", rpU.GetAttribute(objParamElm, "label"))
					objCxdParamElm.setAttribute("descr", rpU.GetAttribute(objParamElm, "descr"))
				Next objParamElm
			Next objActionElem
			
			
		Next i
		
		EstablishBrimeriaDocLangDefs = objNewLangCxdContentElm
		
	End Function
	
	''' <summary>
	''' Loads a fresh language-neutral form document into objXml and returns its content element. If
	''' SetAsNew or loadXML fails, it returns Nothing.
	''' </summary>
	Private Function EstablishBrimeriaDocFormDef(ByVal objXml As CdatXML) As MSXML2.IXMLDOMElement
		' 1. Create Rp form
		
		Dim objCxdActionsListNL As MSXML2.IXMLDOMNodeList
		Dim objActionsListNL As MSXML2.IXMLDOMNodeList
		Dim objCxdCheckingElm As MSXML2.IXMLDOMElement
		Dim objCheckListNL As MSXML2.IXMLDOMNodeList
		Dim objCxdCheckElm As MSXML2.IXMLDOMElement
		Dim objCxdActionsElm As MSXML2.IXMLDOMElement
		Dim objCxdActionElm As MSXML2.IXMLDOMElement
		Dim objCxdConditionElm As MSXML2.IXMLDOMElement
		Dim objCxdParamElm As MSXML2.IXMLDOMElement
		Dim objParamsListNL As MSXML2.IXMLDOMNodeList
		Dim objCheckElm As MSXML2.IXMLDOMElement
		Dim objActionElem As MSXML2.IXMLDOMElement
		Dim objParamElm As MSXML2.IXMLDOMElement
		Dim strIdList As String
		Dim strActionCondText As String
		Dim objContElm As MSXML2.IXMLDOMElement
		Dim i As Short
		
		strIdList = ""
		
		objCxdActionsListNL = mobjDocDefElement.selectNodes("content/area//action[@name[.!='']]")
		objActionsListNL = mobjDocDefElement.selectNodes("cba/action[@name[.!='']]")
		
		If Not objXml.SetAsNew("doc-brimeria-form", mstrRoleSubFld, Name, 0, "") Then Exit Function
		If Not objXml.DOM.loadXML("<?xml version='1.0' encoding='utf-8'?><cxd:definition xmlns:cxd='" & rpData.NsBrimeriaDef & "'><cxd:document langs='omitted'><cxd:header><cxd:general/><cxd:document-features/></cxd:header><cxd:form>" & IIf(objCxdActionsListNL.length > 0 Or objActionsListNL.length > 0, "<cxd:actions/>", "") & "<cxd:checking/><cxd:content/></cxd:form></cxd:document></cxd:definition>") Then Exit Function
		
		rpU.SetAttribute(objXml.SelectSingleNode("/*/*[local-name()='document']"), "name", Name)
		
		' The document-features element holds identity and display values. The optional color,
		' view-of and pseudo attributes are written only when they are non-empty.
		With rpU.GetIElem(objXml.SelectSingleNode("//*[local-name()='document-features']"))
			.setAttribute("short", Short_Renamed)
			.setAttribute("xds-id", CStr(Id))
			.setAttribute("dad-id", CStr(DadId))
			.setAttribute("key-xds-id", CStr(TypeId))
			
			If Color <> "" Then .setAttribute("color", Color)
			If ViewOf <> "" Then .setAttribute("view-of", ViewOf)
			If Pseudo <> "" Then .setAttribute("pseudo", Pseudo)
		End With
		
		
		With rpU.GetIElem(objXml.SelectSingleNode("//*[local-name()='general']"))
			.setAttribute("icon", IconNameColorable)
			If IconColorable Then .setAttribute("colorable", "true")
		End With
		
		
		objCheckListNL = mobjDocDefElement.selectNodes("cba/check[@test]")
		objCxdCheckingElm = rpU.GetIElem(objXml.SelectSingleNode("//*[local-name()='form']/*[local-name()='checking']"))
		
		objContElm = mobjDocDefElement.selectSingleNode("content")
		
		' i starts at 0, so the checks get ids 1000, 1001, 1002 and so on in list order. The same
		' id is written onto the source check and onto its cxd:check, which links the two.
		For Each objCheckElm In objCheckListNL
			With objCheckElm
				.setAttribute("id", CStr(1000 + i))
				objCxdCheckElm = rpU.InsertElm(objCxdCheckingElm, "cxd:check")
				objCxdCheckElm.setAttribute("id", CStr(1000 + i))
				
				objCxdCheckElm.setAttribute("on-save", .getAttribute("on-save"))
				objCxdCheckElm.setAttribute("on-change", .getAttribute("on-change"))
				' The test expression is translated into child nodes of the cxd:check, resolved
				' against the content element. strIdList is then written as id-list and cleared,
				' so each check's list stands alone.
				rpU.TranslateExpressToCxdNodes(objCheckElm.getAttribute("test"), objCxdCheckElm, "", "", ".", "", False, objContElm, strIdList)
				'UPGRADE_WARNING: Couldn't resolve default property of object  rpU.GetAttribute(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				If rpU.GetAttribute(objCxdCheckElm, "data-type") = "" Then objCxdCheckElm.setAttribute("data-type", "boolean")
				objCxdCheckElm.setAttribute("id-list", strIdList)
				strIdList = ""
			End With
			i = i + 1
		Next objCheckElm
		
		
		objCxdActionsElm = rpU.GetIElem(objXml.SelectSingleNode("//*[local-name()='form']/*[local-name()='actions']"))
		
		For Each objActionElem In objActionsListNL
			With objActionElem
				objCxdActionElm = rpU.InsertElm(objCxdActionsElm, "cxd:action")
				objCxdActionElm.setAttribute("name", .getAttribute("name"))
				rpU.SetNoneEmptyAttribute(objCxdActionElm, "main", rpU.GetAttribute(objActionElem, "main"))
				rpU.SetNoneEmptyAttribute(objCxdActionElm, "validation", rpU.GetAttribute(objActionElem, "validation"))
				rpU.SetNoneEmptyAttribute(objCxdActionElm, "trigger", .getAttribute("trigger"))
				
				rpU.SetNoneEmptyAttribute(objCxdActionElm, "icon", .getAttribute("icon"))
				
				strActionCondText = Trim(rpU.GetAttribute(objActionElem, "appear-if"))
				' An empty condition or "~kwinput" emits no appear-if, so the action always
				' appears. The keywords "~kwoutput", "~kwnone" and "~vf" become a constant false.
				' Anything else is translated as an expression.
				If strActionCondText <> "" And strActionCondText <> "~kwinput" Then
					objCxdConditionElm = rpU.InsertElm(objCxdActionElm, "cxd:appear-if")
					
					Select Case strActionCondText
						Case "~kwoutput", "~kwnone", "~vf"
							objCxdConditionElm.setAttribute("content", "false")
							
						Case Else
							rpU.TranslateExpressToCxdNodes(strActionCondText, objCxdConditionElm)
					End Select
				End If
				
				
				objParamsListNL = objActionElem.selectNodes("param[@name[.!='']]")
				For Each objParamElm In objParamsListNL
					objCxdParamElm = rpU.InsertElm(objCxdActionElm, "cxd:param")
					objCxdParamElm.setAttribute("name", objParamElm.getAttribute("name"))
					objCxdParamElm.setAttribute("value", rpU.GetAttribute(objParamElm, "value"))
					' The type is trimmed and, under Option Compare Text, compared without regard
					' to case. For example, "N" or "numb" gives "number", "Bool" gives "boolean",
					' "text" gives "string", and an empty type writes no attribute.
					Select Case Trim(rpU.GetAttribute(objParamElm, "type"))
						Case ""
						Case "number", "numb", "n"
							objCxdParamElm.setAttribute("type", "number")
						Case "boolean", "bool", "b"
							objCxdParamElm.setAttribute("type", "boolean")
						Case Else
							objCxdParamElm.setAttribute("type", "string")
					End Select
					If Trim(rpU.GetAttribute(objParamElm, "key")) <> "" Then
						objCxdParamElm.setAttribute("key", Trim(rpU.GetAttribute(objParamElm, "key")))
					End If
				Next objParamElm
				
			End With
			
		Next objActionElem
		
		
		' Returns the empty content element so the caller can fill it.
		EstablishBrimeriaDocFormDef = objXml.SelectSingleNode("//*[local-name()='form']/*[local-name()='content']")
		
	End Function
	
	
	Private Function AppendFormOutputProcess(ByRef objStrucTempElem As MSXML2.IXMLDOMElement, ByRef objCxdContentElm As MSXML2.IXMLDOMElement) As Boolean
		Dim objOutputProcessElm As MSXML2.IXMLDOMElement
		Dim objNodeTempElm As MSXML2.IXMLDOMElement
		Dim objCxdNodeElm As MSXML2.IXMLDOMElement
		Dim objCxdCondElm As MSXML2.IXMLDOMElement
		Dim strCondText As String
		
		
		AppendFormOutputProcess = True
		
		If FormOutputProcessNodeList.length = 0 Then Exit Function
		
		If objStrucTempElem Is Nothing Or objCxdContentElm Is Nothing Then Exit Function
		
		If objStrucTempElem.selectSingleNode("/*/*/x_common/to_process_nd") Is Nothing Then Exit Function
		
		objOutputProcessElm = rpU.InsertElm(objCxdContentElm.parentNode, "cxd:output-process", False, objCxdContentElm)
		
		For Each objNodeTempElm In FormOutputProcessNodeList
			objCxdNodeElm = rpU.InsertElm(objOutputProcessElm, "cxd:node")
			objCxdNodeElm.setAttribute("value", objNodeTempElm.getAttribute("value"))
			' Both flags are always written explicitly as "true" or "false", whether or not the
			' source attribute exists.
			objCxdNodeElm.setAttribute("on-insert", IIf(rpU.GetBoolAttr(objNodeTempElm, "on-insert"), "true", "false"))
			objCxdNodeElm.setAttribute("on-update", IIf(rpU.GetBoolAttr(objNodeTempElm, "on-update"), "true", "false"))
			
			'UPGRADE_WARNING: Couldn't resolve default property of object strCondText. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			strCondText = objNodeTempElm.getAttribute("test")
			' A condition element is added only when the node has a non-empty test.
			If strCondText <> "" Then
				objCxdCondElm = rpU.InsertElm(objCxdNodeElm, "cxd:condition")
				rpU.TranslateExpressToCxdNodes(strCondText, objCxdCondElm, "", "", ".")
			End If
			
		Next objNodeTempElm
	End Function
	
	
	''' <summary>
	''' Computed once and cached in mstrDocLangs. Index 0 is the customer default language, followed
	''' by each lang element with a non-empty code. For example, two lang elements give three
	''' entries. A code equal to the default still appears a second time.
	''' </summary>
	Public ReadOnly Property LangsOfDoc() As String()
		Get
			
			Dim objDocLangsList As MSXML2.IXMLDOMNodeList
			Dim i As Long
			If mstrDocLangs Is Nothing Then
				objDocLangsList = mobjDocDefElement.selectNodes("lang[@code!='']")
				ReDim mstrDocLangs(objDocLangsList.length)
				mstrDocLangs(0) = rpSettings.AppSettings.BasicCustomerDefaultLang
				For i = 1 To objDocLangsList.length
					mstrDocLangs(i) = rpU.GetAttribute(objDocLangsList(i - 1), "code")
				Next 
			End If
			LangsOfDoc = mstrDocLangs
		End Get
	End Property
	
	''' <summary>
	''' Adds an XSL if under objRootTempElm and returns a prefixed node for the target document
	''' inside it.
	''' </summary>
	Private Function InsertMappToAppMainElm(ByRef objRootTempElm As MSXML2.IXMLDOMElement, ByRef objMappToAppElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
		Dim objCondElm As MSXML2.IXMLDOMElement
		Dim strOutputOn As String
		Dim strTargNsp As String
		Dim strTargDoc As String
		
		strTargDoc = objMappToAppElm.getAttribute("document")
		strOutputOn = rpU.GetAttribute(objMappToAppElm, "output-on")
		If strOutputOn <> "" Then
			strOutputOn = "(" & rpU.TranslateExpressForXSLT(strOutputOn, Name, "", ".", "", "") & ")"
		End If
		
		' For a document "inv" with no output-on, the test is "($outputType='inv' or
		' $outputType='')". With output-on, that translated expression is wrapped in parentheses
		' and joined to the test with "and".
		strOutputOn = strOutputOn & IIf(strOutputOn = "", "", " and ") & "($outputType='" & strTargDoc & "' or $outputType='')"
		
		objCondElm = rpU.InsertXSLIf(objRootTempElm, strOutputOn)
		
		strTargNsp = rpU.GetAttribute(objMappToAppElm, "nsp")
		Return rpU.InsertPrefixedNode(objCondElm, strTargDoc, rXdU.GetUriByNspInExtDef(Nothing, strTargNsp), strTargNsp, True, 0)
	End Function
	
	
	''' <summary>
	''' Returns the segment references of content elements whose source contains both "count::" and
	''' "~fntoday~", joined by ";". For example, three matches give "a;b;c", and no matches give an
	''' empty string.
	''' </summary>
	Public Function GetTimeRecountRefs() As String
		Dim objContElementsList As MSXML2.IXMLDOMNodeList
		Dim objContElem As MSXML2.IXMLDOMElement
		Dim strSepar As String
		
		strSepar = ""
		GetTimeRecountRefs = ""
		
		GetTimeRecountRefs = ""
		objContElementsList = mobjDocDefElement.selectNodes("content//element[contains(@source, 'count::') and contains(@source, '~fntoday~')]")
		
		For Each objContElem In objContElementsList
			GetTimeRecountRefs = GetTimeRecountRefs & strSepar & rXdU.GetSegmentReferenceInDocument(objContElem)
			' The separator becomes ";" after the first reference, so the result has no leading
			' separator.
			strSepar = ";"
		Next objContElem
	End Function
	
	
	
	''' <summary>
	''' For each action with a non-empty trigger, sets "&lt;trigger&gt;-trigger"="true" on
	''' objStrElm. Repeated triggers set the same attribute again.
	''' </summary>
	Private Sub SetStructActTriggers(ByRef objStrElm As MSXML2.IXMLDOMElement)
		Dim objActionsListNL As MSXML2.IXMLDOMNodeList
		
		
		If objStrElm Is Nothing Then Exit Sub
		
		objActionsListNL = mobjDocDefElement.selectNodes("cba/action[@trigger!='']")
		
		' Errors from setAttribute, such as a trigger that does not form a valid attribute name,
		' are skipped so that the remaining triggers are still applied. The next statement turns
		' error handling off again.
		On Error Resume Next
		Dim objActionElem As MSXML2.IXMLDOMElement
		For Each objActionElem In objActionsListNL
			objStrElm.setAttribute(Trim(objActionElem.getAttribute("trigger")) & "-trigger", "true")
		Next objActionElem
		On Error GoTo 0
	End Sub
End Class
