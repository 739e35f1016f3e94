Option Compare Text

Partial Friend Class CblvCrpDocEnclosure
		
#Region " creates the html-read template"

	Private Sub CreateColsXSLT(ByRef objChooseElm As MSXML2.IXMLDOMElement, ByRef objRowElm As MSXML2.IXMLDOMElement, 
		ByRef objHeadTABLEElement As MSXML2.IXMLDOMElement, ByRef strSelectNum As String, ByRef blnShowRepts As Boolean,
		ByRef strNextColList As String, ByRef blnIntfSrc As Boolean)
		
		' ,TABLE (a) & a...classed sheet-tr!!!...
		
		Dim objChildElement, objChildSrcElement, objTemplElement, objTDElement, objHeadTRElement As MSXML2.IXMLDOMElement
		Dim objChildNodeElements As MSXML2.IXMLDOMNodeList
		Dim blnIsVaried, blnIsInRept, blnHasUserLevel As Boolean
		Dim bytHdSpace As Short
		Dim strAlignment As String
		Dim dblWdIdx As Double
		Dim bytColWidth As Short
		Dim bytPos, bytObjSpanId As Short
		Dim intColScan As Integer
		Dim varColLists() As String
		
		strAlignment = ""
		objHeadTRElement = objHeadTABLEElement.appendChild(objHeadTABLEElement.ownerDocument.createElement("TR"))
		blnHasUserLevel = False
		bytPos = 1
		
		If blnShowRepts Then
			objChildNodeElements = mobjDocDefElement.selectNodes("./content//element[@select-num='" & strSelectNum & "']")
		Else
			'...here (and only here in this class...) I consider the real situation,
			'i.e. that the particularly numbered R-elements in reality MAY BE non-repeatable...
			objChildNodeElements = mobjDocDefElement.selectNodes("./content//element[@select-num='" & strSelectNum & "' and not(@specific-num)]")
		End If
		
		'If no columns and intf should be shown..when empty list or if Intf should be shown but no ColsToBeShown left...create it...:
		If (blnIntfSrc Or ((strNextColList = "") And (objChildNodeElements.length = 0))) Then
			'get from label/F-type:
			bytColWidth = rXdU.GetColWidthByFType(rpU.GetAttribute(CType(mobjDocDefElement.selectSingleNode("content/area[@name='x_common']/element[@name='label']"), MSXML2.IXMLDOMElement), "f-type"))
		End If
		
		'calculate the dtl-width:
		For Each objChildElement In objChildNodeElements
			bytColWidth += rXdU.GetColWidthByFType(CStr(objChildElement.getAttribute("f-type")))
		Next objChildElement
		
		'...make a HtmlReadCol element for each of them (see makeOneXSLTCol)
		If Not strNextColList = "" Then
			' First pass over the extra column list only adds widths. The loop further down must
			' parse the entries the same way, or the scale factor no longer matches the columns
			' actually built.
			varColLists = Split(strNextColList, ",")
			For intColScan = 0 To UBound(varColLists)
				' Each entry is split on "~" and needs at least three parts. Parts 1 and 2 are
				' read from their third character on, naming the document and the reference inside
				' it.
				objChildSrcElement = mobjDocDefElement.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & Mid(Split(varColLists(intColScan), "~")(1), 3) & "']/content" &
					rXdU.ConvertReferenceToXDSPath(Mid(Split(varColLists(intColScan), "~")(2), 3), False, False))
				If (Not objChildSrcElement Is Nothing) Then
					bytColWidth += rXdU.GetColWidthByFType(CStr(objChildSrcElement.getAttribute("f-type")))
				End If
			Next
		End If
		
		' A zero total would divide by zero below. The label width is used instead, and 850 as the
		' last resort, which gives a factor of 1.
		If bytColWidth = 0 Then
			blnIsVaried = True
			bytColWidth = rXdU.GetColWidthByFType(rpU.GetAttribute(CType(mobjDocDefElement.selectSingleNode("content/area[@name='x_common']/element[@name='label']"), MSXML2.IXMLDOMElement), "f-type"))
			If bytColWidth = 0 Then bytColWidth = 850
		End If
		' Scale factor that stretches the columns to fill 850. A total width of 425 gives 2, so
		' each column is doubled. A total of 1000 gives 0.85, which the next line lifts to 1, so
		' columns are never shrunk.
		dblWdIdx = 850 / bytColWidth
		
		If dblWdIdx < 1 Then dblWdIdx = 1
		
		'...if the intf may be shown, should and just now is...
		If (blnIntfSrc Or ((objChildNodeElements.length = 0) And (strNextColList = "")) Or blnIsVaried) Then
			'2.1.8...    'Make a virtual element...:
			objChildElement = mobjDocDefElement.selectSingleNode("content/area[@name='x_common']/element[@name='label']")
			objChildSrcElement = mobjDocDefElement.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & rXdU.GetDocumentNameFromXDSPath(rpU.GetAttribute(CType(objChildNodeElements(0), MSXML2.IXMLDOMElement), "xsource-way")) &
				"']/content/area[@name='x_common']/element[@name='label']")
			Call MakeOneXSLTCol(objChildElement, objChildSrcElement, objRowElm, objChooseElm, objHeadTRElement, strAlignment, bytPos, bytHdSpace, False, dblWdIdx)
		End If
		
		For Each objChildElement In objChildNodeElements
			objChildSrcElement = objChildElement.selectSingleNode(CStr(objChildElement.getAttribute("xsource-way")))
			' Here a column counts as repeating when its source element carries a specific-num
			' attribute.
			blnIsInRept = IIf(rpU.GetAttribute(objChildSrcElement, "specific-num") = "", False, True)
			' ''129 If the objChildElement is in a superior invisible cycle...I don't know about that...yet (so hopefully the source element will be soon displayed!)
			If Not objChildSrcElement Is Nothing Then Call MakeOneXSLTCol(objChildElement, objChildSrcElement, objRowElm, objChooseElm, objHeadTRElement, strAlignment, bytPos, bytHdSpace, blnIsInRept, dblWdIdx)
			If blnIsInRept Then blnHasUserLevel = True
		Next
		
		If Not strNextColList = "" Then
			varColLists = Split(strNextColList, ",")
			For intColScan = 0 To UBound(varColLists)
				objChildSrcElement = mobjDocDefElement.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & Mid(Split(varColLists(intColScan), "~")(1), 3) & "']/content" &
					rXdU.ConvertReferenceToXDSPath(Mid(Split(varColLists(intColScan), "~")(2), 3), False, False))
				If (Not objChildSrcElement Is Nothing) Then
					' A column counts as repeating when it or any ancestor has a repeat attribute
					' starting with "user" or "depend".
					blnIsInRept = IIf(objChildSrcElement.selectNodes("ancestor-or-self::*[@repeat and (starts-with(@repeat, 'user') or starts-with(@repeat, 'depend'))]").length > 0, True, False)
					Call MakeOneXSLTCol(Nothing, objChildSrcElement, objRowElm, objChooseElm, objHeadTRElement, strAlignment, bytPos, bytHdSpace, blnIsInRept, dblWdIdx)
					If blnIsInRept Then blnHasUserLevel = True
				End If
			Next
		End If
		
		' MakeOneXSLTCol builds this list as ",name1,name2", so element 0 is always empty and the
		' loop starts at 1. One empty named xsl:template is appended for each name collected.
		Dim varSplit() As String : varSplit = Split(strAlignment, ",")
		For bytObjSpanId = 1 To UBound(varSplit)
			objTemplElement = objChooseElm.ownerDocument.documentElement.appendChild(objChooseElm.ownerDocument.createElement("xsl:template"))
			objTemplElement.setAttribute("name", varSplit(bytObjSpanId))
		Next
		
		'The append ghost table column element for the scrollable table (IE will overwrite ghost element with the first real column...)
		objTDElement = objHeadTRElement.appendChild(objHeadTRElement.ownerDocument.createElement("TD"))
		objTDElement.setAttribute("width", "15px")
		' Table width is the sum of the scaled column widths plus the 15px ghost column.
		objHeadTABLEElement.setAttribute("width", CStr(bytHdSpace + 15))
		
		
		objChildElement = mobjDocDefElement.selectSingleNode("./content//*[@select-num='" & strSelectNum & "']/select-node")
		If (objChildElement IsNot Nothing) Then  '1.8.6
			' Set to true when at least one column comes from a repeating source.
			objChildElement.setAttribute("grp-by-pdk", IIf(blnHasUserLevel, "true", "false"))
		End If
		
	End Sub
	
	Private Sub MakeOneXSLTCol(ByRef objChildElement As MSXML2.IXMLDOMElement, ByRef objChildSrcElement As MSXML2.IXMLDOMElement, ByRef objRowElement As MSXML2.IXMLDOMElement,
		ByRef objChooseElement As MSXML2.IXMLDOMElement, ByRef objHeadTRElement As MSXML2.IXMLDOMElement, ByRef strUsedTemps As String, ByRef intPos As Short, ByRef intTotalWidth As Short,
		ByRef blnRptbl As Boolean, ByRef dblWdIdx As Double)
		
		Dim objSrcElement, objSpanElement, objWhenElement, objXslElement, objTheDTDElement As MSXML2.IXMLDOMElement
		Dim strTemplateName, strDtlColOfRowId, strAlign As String
		Dim bytColWidth As Short
		Dim strLabel As String = ""
		
		' Either element may be Nothing and the other is then used for both. At least one must be
		' given.
		If objChildElement Is Nothing Then objChildElement = objChildSrcElement
		If objChildSrcElement Is Nothing Then objChildSrcElement = objChildElement
		
		'get calcs:
		bytColWidth = System.Math.Round(rXdU.GetColWidthByFType(CStr(objChildElement.getAttribute("f-type"))) * dblWdIdx, 0)
		
		strAlign = rXdU.GetAlignByDType(CStr(objChildElement.getAttribute("d-type")))
		' The same "E"+id name is used for the row template attribute and for the header's sort
		' key.
		strDtlColOfRowId = "E" & objChildElement.getAttribute("id")
		
		'Add the correlating col in the created ROWtempl:
		objRowElement.setAttribute(strDtlColOfRowId, "{@" & strDtlColOfRowId & "}")
		
		objWhenElement = objChooseElement.appendChild(objChooseElement.ownerDocument.createElement("xsl:when"))
		' Branches are numbered by intPos, which rises by one per column. Cell branches and header
		' cells are therefore created in the same order.
		objWhenElement.setAttribute("test", "position()=" & intPos)
		objTheDTDElement = objWhenElement.appendChild(objWhenElement.ownerDocument.createElement("TD"))
		objSpanElement = objTheDTDElement.appendChild(objWhenElement.ownerDocument.createElement("SPAN"))
		objTheDTDElement.setAttribute("align", strAlign)
		' The span takes 97% of the column width, e.g. 170 gives 165px.
		objSpanElement.setAttribute("style", "width:" & System.Math.Round(bytColWidth * 0.97) & "px")
		objSpanElement.setAttribute("class", "prevVal")
		
		strTemplateName = objChildElement.getAttribute("xslt")
		If strTemplateName = "_varc" Or strTemplateName = "_text" Then
			objTheDTDElement.setAttribute("title", "{.}")
		End If
		
		If blnRptbl Then
			If Left(strTemplateName, 1) = "_" Then
				' Repeating columns call the "_tops" variant. Names starting with "_" keep their
				' first five characters, so "_text" gives "_text_tops". Any other name falls back
				' to "_varc_tops".
				strTemplateName = Left(strTemplateName, 5) & "_tops"
			Else
				strTemplateName = "_varc_tops"
			End If
		End If
		
		objXslElement = objSpanElement.appendChild(objWhenElement.ownerDocument.createElement("xsl:call-template"))
		' The list starts with a comma and gains each template name once.
		If InStr(1, strUsedTemps & ",", "," & strTemplateName & ",", CompareMethod.Text) = 0 Then
			strUsedTemps = strUsedTemps & "," & strTemplateName
		End If
		objXslElement.setAttribute("name", strTemplateName)
		
		intPos = intPos + 1
		
		objTheDTDElement = objHeadTRElement.appendChild(objHeadTRElement.ownerDocument.createElement("TD"))
		objTheDTDElement.setAttribute("onclick", "parent.sortBy('" & strDtlColOfRowId & "')")
		objTheDTDElement.setAttribute("width", CStr(bytColWidth))
		objTheDTDElement.setAttribute("align", "center")
		objTheDTDElement.setAttribute("class", "tableHead")
		objTheDTDElement.text = rpU.GetAttribute(objChildElement, "label")
		If objTheDTDElement.text = "" Then
			' Without a label the header shows the name with underscores turned into spaces, e.g.
			' "due_date" becomes "due date".
			objTheDTDElement.text = Replace(rpU.GetAttribute(objChildElement, "name"), "_", " ")
		End If
		objSrcElement = objChildSrcElement.parentNode
		objTheDTDElement.setAttribute("title", rpLang("CblvCrpDocEnclosure", 1, 5, 1, True, "", False) & objChildSrcElement.getAttribute("label") &
			rpLang("CblvCrpDocEnclosure", 1, 5, 2, True, "", False) & objSrcElement.getAttribute("label") & rpLang("CblvCrpDocEnclosure", 1, 5, 3, True, "", False))
		
		' Running total through ByRef. The caller sizes the header table from it.
		intTotalWidth = intTotalWidth + bytColWidth
		
	End Sub
	
	Public Function EstablishHTMLReadTempMainNd() As MSXML2.IXMLDOMElement
		Dim objHRTContainerNd, objSignElRead As MSXML2.IXMLDOMElement
		Dim objNodeAttrs As MSXML2.IXMLDOMNodeList
		Dim objNodeAttr As MSXML2.IXMLDOMNode
		Dim strLngs() As String
		Dim intLngScan As Long
		
		strLngs = LangsOfDoc
		ReDim mobjDatHRLngTemps(UBound(strLngs))
		For intLngScan = 0 To UBound(strLngs)
			mobjDatHRLngTemps(intLngScan) = New CdatXML
			' Any language that fails stops the build and returns Nothing after copying its error.
			' Entries already created stay in the array.
			If Not mobjDatHRLngTemps(intLngScan).SetAsNew("doc-hr-lang", RoleSubFolder, Name, 0, strLngs(intLngScan), False) Then
				mobjError.AdoptContent(mobjDatHRLngTemps(intLngScan).RpError)
				Return Nothing
			End If
		Next
		
		' If the main template cannot be set up, the container stays Nothing and Nothing is
		' returned with the error adopted.
		If mobjDatHReadTemp.SetAsNew("doc-h-read", RoleSubFolder, Name, 0, "", False) Then
			'find the node containing the content of one read...:
			objHRTContainerNd = mobjDatHReadTemp.DocumentElement.lastChild
			
			' Every attribute holding the ~~DcName~~ placeholder gets the document name.
			objNodeAttrs = mobjDatHReadTemp.SelectNodes("//@*[contains(.,'~~DcName~~')]")
			For Each objNodeAttr In objNodeAttrs
				objNodeAttr.text = Replace(objNodeAttr.text, "~~DcName~~", Name)
			Next
			objSignElRead = CType(mobjDatHReadTemp.SelectSingleNode("/*/*[(local-name()='variable' or local-name()='param') and @name='signDescr']"), MSXML2.IXMLDOMElement)
			rpU.SetAttribute(objSignElRead, "select", "'" & rpU.GetWordValue(rpU.GetChildNdText(mobjDocDefElement, "form-properties"), "sign-descr", False) & "'", "")
		Else
			mobjError.AdoptContent(mobjDatHReadTemp.RpError)
		End If
		Return objHRTContainerNd
	End Function
	
#End Region
	
#Region " establishes restrictive levels for action handling "
	
	Public Function GetToolRestrict(Optional ByRef objRole As CblvCrpSingleRole = Nothing) As String
		Dim strToolRestrict() As String
		Dim bytListItem As Short
		Dim strUbdateEntr As String = ""
		
		'get the effective restrictions values for this document
		If ToolLevel <> "" Then
			' A stored tool-restrs attribute is returned as is. Once written, later calls return
			' it whatever role is passed.
			If Not IsDBNull(mobjDocDefElement.getAttribute("tool-restrs")) Then
				strUbdateEntr = CStr(mobjDocDefElement.getAttribute("tool-restrs"))
			Else
				'if alg...not included in doc-dad
				If objRole Is Nothing Then Return strUbdateEntr
				'take it from the controller file (satisfying, of course, the min level)
				SetToolRestrictions(ToolLevel, objRole.SecrecyLev, True)
				
				'go up to comp-sect-dad...and adapt mstrToolLevRestr() containing one value for each level (entry place = level code)
				'...for all of the comp-sect-dad compartments of which the owner role can be considered as an OpenMember
				If ToolSection <> "" Then
					strToolRestrict = Split(ToolSection, ";")
					For bytListItem = 0 To UBound(strToolRestrict)
						If objRole.AreYouInSection(rXdU.GetSectionName(strToolRestrict(bytListItem))) Then
							SetToolRestrictions(rXdU.GetSectionLevels(strToolRestrict(bytListItem)), objRole.SecrecyLevBySection(rXdU.GetSectionName(strToolRestrict(bytListItem))), False)
						End If
					Next
				End If
				
				'make it short
				'int doc-dad is XML-coded:
				strUbdateEntr = "(" & Join(mstrToolLevRestr, ")(") & ")"
				strUbdateEntr = Replace(strUbdateEntr, "()", "")
				'Update the doc-dad from memory:
				mobjDocDefElement.setAttribute("tool-restrs", strUbdateEntr)
			End If
		End If
		
		GetToolRestrict = strUbdateEntr
		
	End Function
	
	Private Sub SetToolRestrictions(ByRef strToolLevels As String, ByRef intRoleLevel As Short, Optional ByRef blnInitLevels As Boolean = False)
		' 1.3.4...:
		Dim varToolLvls() As String
		Dim blnMinIsNumb As Boolean
		Dim intMinLev As Short
		Dim strCurrCdChar, strLevCode As String
		Dim intLevScan, intCodeScan As Short
		Dim blnLevelPossible As Boolean
		
		If strToolLevels = "" Then Exit Sub
		If IsNothing(blnInitLevels) Then blnInitLevels = False
		Dim strLevCodes() As String = Split("x-a-b-c-d-e-f-i-j-k-l-m-n-o-p-r-s-t-u-w-z", "-")
		varToolLvls = Split(strToolLevels, ",")
		' according to actual change here, which anticipates the new allowance
		'...to indicate a required minimal level for the utilization, the SecrecyLev in maintainer.xml (Ver. 1.4.3 or higher)
		'...the last char of the !tool-levels if it contains one, represents the minimal level
		'...for the tool to be operational...:
		'...Enhancement (1.3.4 following additions 8.6.12!!!):
		'...Since the sect-dad controls provide the possibility to enter different levels
		'...to different functionalities of the tool, for the tool-levels in the list,
		'...the point is not only what is the max level needed for the tool,
		'...but also what level needed for which functionality!!!
		'...Indeed, the level code attributing ALL the functionality with one
		'...general level...was a generalisation pure and simple, and it has been
		'...modified in 1.3.x -> the level-codes still apply for the functionalities,
		'...but the functionalities have a the number of levels for them enclosed
		'...between commas, i.e. the level-codes like before and unchanged
		'...(in a string like "acd,acef,aj") as in the following example:
		'...strToolLevels = "A,C,D,E,F" AND roleSecrecyLev = B
		'...then D (the first level code in segnomeni.xsd above the A which
		'...represents the minimum level needed for the tool to operate)
		'...will become the 'x-' code in the result string, i.e. "x-cd,x-ef"
		'  ^ this assumes the tool cannot be used at all if the role has MORE RESTRICTIONS
		'...than enabled...
		
		'Check the existence and contents of the minimal level indicator...:
		'(in 1.3.4, the MinLevel indicator precedes the level-codes in the string,
		'it is NOT REPRESENTED any more in the containing values...!)
		'set values for min if demanded and can be computed:
		If rpU.IsCharANumber(Right(varToolLvls(0), 1)) Then
			' Only the first comma item is read as the minimum level, and only when it ends in a
			' digit, e.g. "3" in "3,12c,5d".
			blnMinIsNumb = True
			intMinLev = CShort(varToolLvls(0))
		End If
		
		'if in the event of InitLevels, I successfully may set MinLevels
		' ...take it as a base value for the result string...
		'the entry corresponding with the minimN code...:
		If blnInitLevels Then
			' Splitting 20 dashes gives 21 empty entries, one per index of strLevCodes, so index 0
			' lines up with "x".
			mstrToolLevRestr = Split("--------------------", "-")
		End If
		
		'if the role-secrecy-level is lower than the minimum needed for the tool to operate
		'...take nothing from this line...!!!
		If ((blnMinIsNumb) And (intMinLev > intRoleLevel)) Then
			If (blnInitLevels) Then
				' When the role is below the tool's minimum on the first pass, every code starts
				' out restricted, including "x".
				mstrToolLevRestr = Split("x-a-b-c-d-e-f-i-j-k-l-m-n-o-p-r-s-t-u-w-z", "-")
			End If
		End If
		
		'int the second case this will not set anything, in the first trouhouh...
		For intLevScan = 1 To 20
			
			' InStr uses Option Compare Text here, so the match ignores case and finds only the
			' first occurrence of each code letter anywhere in the string.
			intCodeScan = InStr(1, strToolLevels, strLevCodes(intLevScan))
			' If identifiable
			If intCodeScan > 0 Then
				strLevCode = ""
				strCurrCdChar = Mid(strToolLevels, intCodeScan - 1, 1)
				Do While ((rpU.IsCharANumber(strCurrCdChar)) And (intCodeScan > 1))
					strLevCode = strCurrCdChar & strLevCode
					intCodeScan -= 1
					' The "x" prefix shifts positions by one, so this reads the character just
					' before the digit already taken. At the string start it yields "x", which
					' ends the loop. For example, in "2,12c" the letter c collects "12".
					strCurrCdChar = Mid("x" & strToolLevels, intCodeScan, 1)
				Loop
				'2nd:
				If CShort(strLevCode) > intRoleLevel Then
					If (blnInitLevels) Then
						blnLevelPossible = True
					ElseIf mstrToolLevRestr(intLevScan) <> "" Then
						blnLevelPossible = True
					Else
						blnLevelPossible = False
					End If
				Else
					blnLevelPossible = False
				End If
			Else
				'...if a minLevel exists AND WAS set before, and the instance has NOT just to be initiated!!!
				If blnMinIsNumb Then
					If (intMinLev > intRoleLevel) Then
						If (blnInitLevels) Then
							blnLevelPossible = True
						ElseIf mstrToolLevRestr(intLevScan) <> "" Then
							blnLevelPossible = True
						Else
							blnLevelPossible = False
						End If
					Else
						blnLevelPossible = False
					End If
				Else 'no indications -> 1.3.4 - It only makes sense
					' With no code and no minimum, an entry keeps whatever an earlier pass left in
					' it.
					If mstrToolLevRestr(intLevScan) <> "" Then
						blnLevelPossible = True
					Else
						blnLevelPossible = False
					End If
				End If
			End If
			' A code is kept only when its required level exceeds the role's level and it is
			' either being initialised or was already set by an earlier pass. Section passes can
			' therefore lift restrictions but never add new ones. Clearing any code also clears
			' entry 0, the "x" marker.
			If blnLevelPossible Then
				mstrToolLevRestr(intLevScan) = strLevCodes(intLevScan)
			Else
				mstrToolLevRestr(intLevScan) = ""
				mstrToolLevRestr(0) = ""
			End If
			
		Next 'level
		
	End Sub
	
#End Region
	
	Public ReadOnly Property FormOutputProcessNodeList() As MSXML2.IXMLDOMNodeList
		Get
			Return mobjDocDefElement.selectNodes("form-output-process/node[@value]")
		End Get
	End Property
	
	Public ReadOnly Property RoleSubFolder() As String
		Get
			RoleSubFolder = ""
			If mstrRoleFolder = "" Then Exit Property
			' Cached after the first call. The second item of RemoveFileName's result is taken as
			' the subfolder.
			If mstrRoleSubFld = "" Then mstrRoleSubFld = rpU.RemoveFileName(mstrRoleFolder, False)(1)
			RoleSubFolder = mstrRoleSubFld
		End Get
	End Property
	
	Public ReadOnly Property FormMainAreaNodeList() As MSXML2.IXMLDOMNodeList
		Get
			If mblnWasSet Then
				' Returns Nothing until the class has been set.
				FormMainAreaNodeList = mobjDocDefElement.selectNodes("content/area[not(@rep-meta[.='true']) and not(@rep-view[.='true'])]")
			End If
		End Get
	End Property
	
	Public ReadOnly Property DocFolder() As String
		Get
			DocFolder = ""
			If mblnWasSet Then DocFolder = mstrRoleFolder & "\" & Name
		End Get
	End Property
	
	Public ReadOnly Property DocRoleSubFolder() As String
		Get
			DocRoleSubFolder = ""
			If mblnWasSet Then
				If mstrRoleSubFld = "" Then mstrRoleSubFld = rpU.RemoveFileName(mstrRoleFolder, False)(1)
				DocRoleSubFolder = mstrRoleSubFld
			End If
		End Get
	End Property
	
	Public ReadOnly Property Actions() As CblvCrpActions
		Get
			Actions = mobjActions
		End Get
	End Property
	
	Public Property MaxDeep() As Short
		Get
			MaxDeep = mintMaxDeep
		End Get
		Set(ByVal Value As Short)
			mintMaxDeep = Value
		End Set
	End Property
	
	Public ReadOnly Property Label() As String
		Get
			Label = ""
			If mblnWasSet Then Label = rpU.GetChildNdText(mobjDocDefElement, "label")
		End Get
	End Property
	
	Public ReadOnly Property LabelOverload() As String
		Get
			LabelOverload = ""
			If mblnWasSet Then LabelOverload = rpU.GetChildNdText(mobjDocDefElement, "label-overload")
		End Get
	End Property
	
	Public Function LabelForLang(ByVal strLangCode As String) As String
		'this should check if their is any label in the right lang in case "strLangCode"
		'does not correspond with the actual one
		LabelForLang = rXdU.GetLangProperty(mobjDocDefElement, "label", strLangCode, True)
	End Function
	
	Public Function DescrForLang(ByVal strLangCode As String) As String
		'this shoe check if their is any label in the right lang in case "strLangCode"
		'does not correspond with the actual one
		DescrForLang = rXdU.GetLangProperty(mobjDocDefElement, "descr", strLangCode, True)
	End Function
	
	Public ReadOnly Property Access() As String
		Get
			Access = ""
			If mblnWasSet Then Access = rpU.GetChildNdText(mobjDocDefElement, "access")
		End Get
	End Property
	
	Public ReadOnly Property SecrecyLev() As String
		Get
			SecrecyLev = ""
			If mblnWasSet Then SecrecyLev = rpU.GetChildNdText(mobjDocDefElement, "secrecy-lev")
		End Get
	End Property
	
	Public ReadOnly Property Name() As String
		Get
			Name = ""
			If mblnWasSet Then Name = rpU.GetChildNdText(mobjDocDefElement, "name")
		End Get
	End Property
	
	Public ReadOnly Property Id() As Integer
		Get
			If mblnWasSet Then Id = rpU.ConvertToLng(rpU.GetChildNdText(mobjDocDefElement, "id"))
		End Get
	End Property
	
	Public ReadOnly Property HrLangTemps() As CdatXML()
		Get
			HrLangTemps = mobjDatHRLngTemps
		End Get
	End Property
	
	Public ReadOnly Property TypeId() As Integer
		Get
			' Numeric part after "/p" in pdk-dad-path, e.g. ".../p42" gives 42. Returns 0 until
			' set.
			If mblnWasSet Then TypeId = rpU.ConvertToLng(rpU.SubstrAfter(rpU.GetAttribute(mobjDocDefElement, "pdk-dad-path"), "/p"))
		End Get
	End Property
	
	Public ReadOnly Property AppName() As String
		Get
			AppName = ""
			If mblnWasSet Then
				' Only mapp-to-app entries whose custom-x-common is "true" or "yes" are read.
				AppName = Trim(rpU.GetChildNdAttr(mobjDocDefElement, "mapp-to-app[@custom-x-common[.='true' or .='yes']]", "application"))
			End If
		End Get
	End Property
	
	Public ReadOnly Property AppType() As String
		Get
			AppType = ""
			If mblnWasSet Then
				AppType = Trim(rpU.GetChildNdAttr(mobjDocDefElement, "mapp-to-app[@custom-x-common[.='true' or .='yes']]", "document"))
			End If
		End Get
	End Property
	
End Class
