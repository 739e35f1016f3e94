Option Compare Text
Option Strict Off
Option Explicit On
Imports MSXML2
Imports VB = Microsoft.VisualBasic

Partial Class CblvCrpXDSSegment
	
	' holds reference to previous segment which is in segment list of the same document
	
	' holds reference to corresponding xml element node
	
	' holds if segment belongs to SBE Manager (-1 = not set; 1 = true; 0 = false)
	
	' holds error object which is deployed after changes
	
	' flag which signals existence of previous segment
	
	' flag which signals if segment should be removed from screen dialog because role of segment has been changed
	
	' holds scripts which have been succesfully created based on leftoff properties for one segment
	
	' flag which signals if in area of table and thus no read after search option should be created
	
	' holds actual skey of an equal segm
	
	' flag to signal whether this segm resides on a repeatable branch
	
	' holds the name way of the parent segm
	
	' holds the (short) branch from the root on to read [this] segm
		
	' signals if this object instance has been used at one time in its life circle and initialized with data
	
	''' <summary>
	''' Gets Associated ipml select element node from xds element
	''' </summary>
	Public ReadOnly Property SelectOptionNode() As IXMLDOMNode
		Get
			SelectOptionNode = mobjSegmElm.selectSingleNode("select")
		End Get
	End Property
	
	''' <summary>
	''' Gets Associated ipml select element's name attribute's value
	''' </summary>
	Public ReadOnly Property SelectName() As String
		Get
			' The attribute's existence is checked first because reading text from a missing node
			' would fail.
			If mobjSegmElm.selectNodes("select/@name").length > 0 Then
				SelectName = mobjSegmElm.selectSingleNode("select/@name").text
			Else
				SelectName = ""
			End If
		End Get
	End Property
	
	''' <summary>
	''' Gets dad path (last part only)
	''' </summary>
	Public ReadOnly Property DADPath() As String
		Get
			
			If AppTypeMeta Then
				' The short name is padded with spaces, and Left keeps at most five characters.
				' For example, short "ab" yields ".../nxc_ab   ".
				DADPath = "/" & rpU.SubstrBetween(rpU.GetAttribute(rXdU.GetOwnerDefNode(mobjSegmElm), "pdk-dad-path"), "/") & "/nxc_" & Left(Short_Renamed & rpU.GetSpaces(5 - Len(Short_Renamed)), 5)
			Else
				DADPath = GetPropertyValue("dad-path")
			End If
			
		End Get
	End Property
	
	''' <summary>
	''' Gets value of foreign dad path property
	''' </summary>
	Public ReadOnly Property ForeignDADPath() As String
		Get
			ForeignDADPath = GetPropertyValue("foreign-dad-path")
		End Get
	End Property
	
	''' <summary>
	''' Gets if key element has been set
	''' </summary>
	Public ReadOnly Property LexKey() As Boolean
		Get
			LexKey = rpU.ConvAttrToBln(mobjSegmElm, "lex-key")
		End Get
	End Property
	
	''' <summary>
	''' Gets if segment is opened
	''' </summary>
	Public ReadOnly Property Opened() As Boolean
		Get
			Dim strOpened As String
			
			strOpened = Trim(LCase(GetPropertyValue("opened")))
			
			' True only for "new", "true", "always" or "yes". Empty or any other value leaves it
			' False.
			If Not (strOpened <> "new" And strOpened <> "true" And strOpened <> "always") Or strOpened = "yes" Then
				Opened = True
			End If
			
		End Get
	End Property
	
	''' <summary>
	''' Gets source property
	''' </summary>
	Public ReadOnly Property Source() As String
		Get
			Source = GetPropertyValue("source")
		End Get
	End Property
	
	''' <summary>
	''' Gets source mechanism of segment
	''' </summary>
	Public ReadOnly Property SourceMech() As String
		Get
			SourceMech = rpU.SubstrBefore(GetPropertyValue("source"), ":")
			' An empty source prefix defaults to "own".
			If SourceMech = "" Then SourceMech = "own"
		End Get
	End Property
	
	''' <summary>
	''' Gets pseudo-source property
	''' </summary>
	Public ReadOnly Property PseudoSource() As String
		Get
			PseudoSource = rpU.GetAttribute(mobjSegmElm, "pseudo-source")
		End Get
	End Property
	
	''' <summary>
	''' Gets redirect reference
	''' </summary>
	Public ReadOnly Property RedirectRef() As String
		Get
			RedirectRef = GetPropertyValue("redirect-ref")
		End Get
	End Property
	
	''' <summary>
	''' Gets interface name contained in redirect-ref (or of interface segment itself)
	''' </summary>
	Public ReadOnly Property InterfcName() As String
		Get
			Dim varSplitted As String()
			' The appended "/" guarantees a second array entry, so index 1 never fails. For
			' example, "/ifc/seg" gives "ifc", while "" or "ifc" gives "".
			varSplitted = Split(RedirectRef & "/", "/", , vbTextCompare)
			InterfcName = varSplitted(1)
		End Get
	End Property
	
	''' <summary>
	''' Gets xsource-way
	''' </summary>
	Public ReadOnly Property XSourceWay() As String
		Get
			XSourceWay = GetPropertyValue("xsource-way")
		End Get
	End Property
	
	''' <summary>
	''' Gets xpsource-way
	''' </summary>
	Public ReadOnly Property XPSourceWay() As String
		Get
			XPSourceWay = GetPropertyValue("xpsource-way")
		End Get
	End Property
	
	''' <summary>
	''' Gets source-filter
	''' </summary>
	Public ReadOnly Property SourceFilter() As String
		Get
			SourceFilter = GetPropertyValue("source-filter")
		End Get
	End Property
	
	''' <summary>
	''' Gets view-of-filter
	''' </summary>
	Public ReadOnly Property ViewOfFilter() As String
		Get
			ViewOfFilter = GetPropertyValue("view-of-filter")
		End Get
	End Property
	
	''' <summary>
	''' Gets source-behaviour
	''' </summary>
	Public ReadOnly Property SourceBehaviour() As String
		Get
			SourceBehaviour = GetPropertyValue("source-behaviour")
		End Get
	End Property
	
	''' <summary>
	''' Gets pseudo-behaviour
	''' </summary>
	Public ReadOnly Property PseudoBehaviour() As String
		Get
			PseudoBehaviour = GetPropertyValue("pseudo-behaviour")
		End Get
	End Property
	
	''' <summary>
	''' Gets source key
	''' </summary>
	Public ReadOnly Property SourceKey() As String
		Get
			SourceKey = rpU.GetAttribute(mobjSegmElm, "source-key")
		End Get
	End Property
	
	''' <summary>
	''' Gets view-of
	''' </summary>
	Public ReadOnly Property ViewOf() As String
		Get
			ViewOf = GetPropertyValue("view-of")
		End Get
	End Property
	
	''' <summary>
	''' Gets id attribute of view of
	''' </summary>
	Public ReadOnly Property ViewOfId() As String
		Get
			Dim objXdsViewOfElm As IXMLDOMElement
			
			' Without view-of the result is "", and no path lookup is made.
			If ViewOf = "" Then Exit Property
			
			objXdsViewOfElm = mobjSegmElm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & rpU.GetChildNdText(rXdU.GetOwnerDefNode(mobjSegmElm), "view-of") & "']/content" & rXdU.ConvertReferenceToXDSPath(ViewOf))
			ViewOfId = rpU.GetAttribute(objXdsViewOfElm, "id")
			
		End Get
	End Property
	
	''' <summary>
	''' Gets custom value contained in xsl file's style variable (st_XX)
	''' </summary>
	Public ReadOnly Property StyleCustom() As String
		Get
			StyleCustom = GetPropertyValue("style")
		End Get
	End Property
	
	''' <summary>
	''' Gets style contained in xsl file's style variable
	''' </summary>
	Public ReadOnly Property Style() As String
		Get
			Dim strStyle As String
			
			strStyle = StyleCustom
			If strStyle = "" Then
				' Segment types other than text, element and area keep an empty style.
				Select Case SegmentType
					Case "text"
						strStyle = rpSettings.AppSettings.InitTextStyle
					Case "element"
						strStyle = rpSettings.AppSettings.InitElemStyle
					Case "area"
						strStyle = rpSettings.AppSettings.InitAreaStyle
				End Select
			End If
			
			Style = strStyle
			
		End Get
	End Property
	
	''' <summary>
	''' Gets custom value contained in xsl file's style-of-label variable (st_XX_label)
	''' </summary>
	Public ReadOnly Property StyleOfLabelCustom() As String
		Get
			StyleOfLabelCustom = GetPropertyValue("style-of-label")
		End Get
	End Property
	
	''' <summary>
	''' Gets style-of-label contained in xsl file's style-of-label variable
	''' </summary>
	Public ReadOnly Property StyleOfLabel() As String
		Get
			Dim strStyle As String
			
			strStyle = StyleOfLabelCustom
			If strStyle = "" Then
				Select Case SegmentType
					Case "text"
						' Text segments have no default label style.
						strStyle = ""
					Case "element"
						strStyle = rpSettings.AppSettings.InitElemStyleOfLabel
					Case "area"
						' The area label style is the setting followed by the nesting level, so a
						' top-level area gets the setting with "1" appended.
						strStyle = rpSettings.AppSettings.InitAreaStyleOfLabel & CStr(AreaLevel)
				End Select
			End If
			
			StyleOfLabel = strStyle
			
		End Get
	End Property
	
	''' <summary>
	''' Gets area level of segment
	''' </summary>
	''' <value>1,2,3...</value>
	''' <returns>Integer</returns>
	Public ReadOnly Property AreaLevel() As Short
		Get
			' Counts enclosing area elements only, so a segment with no area ancestor is level 1.
			AreaLevel = mobjSegmElm.selectNodes("ancestor::area").length + 1
		End Get
	End Property
	
	''' <summary>
	''' Inserts style items of segment into pre-prepared xsl variables if not already exist and writes these into style attribute of template elment
	''' </summary>
	''' <param name="objTempElm">holds ip template element generated for segment</param>
	Private Sub InsertSegmentStyle(ByRef objTempElm As IXMLDOMElement, ByRef strStyle As String, Optional ByVal blnAddColors As Boolean = False)
		
		Dim strStyles() As String
		Dim objVar As IXMLDOMElement
		Dim lngLoop As Long
		
		' The extra space gives at least two entries. Empty entries, from the padding or from
		' repeated blanks, are skipped below and add nothing to the join.
		strStyles = Split(strStyle & " ", " ", , vbTextCompare)
		
		For lngLoop = 0 To UBound(strStyles)
			
			If strStyles(lngLoop) <> "" Then
				' Each st_ variable is declared only once per stylesheet, because XSLT rejects two
				' top-level variables with the same name. Segments sharing a style item reuse the
				' first declaration.
				objVar = objTempElm.ownerDocument.documentElement.selectSingleNode("*[local-name()='variable' and @name='st_" & strStyles(lngLoop) & "']")
				If objVar Is Nothing Then
					' The value is wrapped in single quotes so the variable's select evaluates to
					' a string literal.
					objVar = rpU.InsertXSLVariable(objTempElm.ownerDocument.documentElement, "st_" & strStyles(lngLoop), "'" & rpSettings.AppSettings.StylesGetValueByName(strStyles(lngLoop)) & "'", False, False)
					' Kept in front of the first template. If there is no template, insertBefore
					' with Nothing appends the variable at the end.
					objVar = objTempElm.ownerDocument.documentElement.insertBefore(objVar, objTempElm.ownerDocument.documentElement.selectSingleNode("*[local-name()='template'][1]"))
				End If
				strStyles(lngLoop) = "{$st_" & strStyles(lngLoop) & "}"
			End If
			
		Next lngLoop
		
		' Join uses no separator, so "bold red" becomes "{$st_bold}{$st_red}" and the style is the
		' plain concatenation of the variable values. The variables docColor and docInvClr are not
		' created here, so the stylesheet must already declare them.
		objTempElm.setAttribute("style", IIf(blnAddColors, "background-color: {$docColor}; color: {$docInvClr};", "") & Join(strStyles, ""))
	End Sub
	
	''' <summary>
	''' Gets input length of value input
	''' </summary>
	''' <returns>Short</returns>
	''' <remarks>returns number of digits</remarks>
	Public ReadOnly Property InputLength() As Short
		Get
			InputLength = rpU.ConvStrToInt(rpU.GetWordValue(GetPropertyValue("input"), "length", False))
		End Get
	End Property
	
	''' <summary>
	''' Gets style class of input (default: inVal)
	''' </summary>
	''' <returns>String</returns>
	Public ReadOnly Property InputStyleClass() As String
		Get
			InputStyleClass = InputStyleClassCustom
			If InputStyleClass = "" Then InputStyleClass = "inVal"
		End Get
	End Property
	
	''' <summary>
	''' Gets style class of value input
	''' </summary>
	''' <returns>String</returns>
	Public ReadOnly Property InputStyleClassCustom() As String
		Get
			InputStyleClassCustom = Trim(rpU.GetWordValue(GetPropertyValue("input"), "style-class", False))
		End Get
	End Property
	
	''' <summary>
	''' Gets style class of label of value input
	''' </summary>
	''' <returns>String</returns>
	Public ReadOnly Property InputStyleClassOfLabelCustom() As String
		Get
			InputStyleClassOfLabelCustom = Trim(rpU.GetWordValue(GetPropertyValue("input"), "style-class-of-label", False))
		End Get
	End Property
	
	''' <summary>
	''' Gets style class of value of value input
	''' </summary>
	''' <returns>String</returns>
	Public ReadOnly Property InputStyleClassOfValueCustom() As String
		Get
			InputStyleClassOfValueCustom = Trim(rpU.GetWordValue(GetPropertyValue("input"), "style-class-of-value", False))
		End Get
	End Property
	
	''' <summary>
	''' Gets error object which is deployed after changes
	''' </summary>
	Public ReadOnly Property RpError() As CError
		Get
			RpError = mobjError
		End Get
	End Property
	
	''' <summary>
	''' Gets name way of this instance
	''' </summary>
	Public ReadOnly Property NameWay() As String
		Get
			' Before initialization this returns "". The parent part is cached once it is
			' non-empty.
			If Not mblnWasSet Then Exit Property ' no intialize call
			
			If mstrParNmWay = "" Then mstrParNmWay = rXdU.GetSegmentReferenceInDocument(mobjSegmElm.parentNode)
			NameWay = mstrParNmWay & "/" & Name
		End Get
	End Property
	
	''' <summary>
	''' Gets the (short) branch from the root on to read [this] segm
	''' </summary>
	Public ReadOnly Property HReadShtBrn() As String
		Get
			If Not mblnWasSet Then Exit Property ' no intialize call
			
			If mstrHReadShtBrn = "" Then
				Dim strBrn As String
				' On a repeatable branch the prefix cannot be fixed at generation time, so it
				' points at the XSL variable segBrn for text segments and parBrn for all others.
				If mblnOnRepBrn Then
					If SegmentType = "text" Then
						strBrn = "{$segBrn}"
					Else
						strBrn = "{$parBrn}"
					End If
				Else
					strBrn = rXdU.GetSegmentShortBranch(mobjSegmElm.parentNode)
				End If
				' The underscore is added only when a branch exists. An empty branch yields the
				' short name alone.
				mstrHReadShtBrn = strBrn & IIf(strBrn = "", "", "_") & Short_Renamed
				' Repeatable segments get a per-instance suffix as an attribute value template,
				' resolved at transform time with '#' in @skey turned into '_'. For example,
				' branch "a_b" with short "c" gives "a_b_c__{translate(@skey, '#', '_')}".
				If Repeatable Then mstrHReadShtBrn = mstrHReadShtBrn & "__{translate(@skey, '#', '_')}"
			End If
			HReadShtBrn = mstrHReadShtBrn
		End Get
	End Property
	
	''' <summary>
	''' Gets the (short) branch (w/o skey) from the root on to read [this] segm fit for a cascade server select table
	''' </summary>
	Public ReadOnly Property HReadShtBrnNoSkey() As String
		Get
			If Repeatable Then
				' Cuts at the start of the skey suffix that HReadShtBrn appends for repeatable
				' segments, so both must use exactly the same suffix text.
				HReadShtBrnNoSkey = Split(HReadShtBrn, "__{translate(@skey", , vbTextCompare)(0)
			Else
				HReadShtBrnNoSkey = HReadShtBrn
			End If
		End Get
	End Property
	
	''' <summary>
	''' Gets the actual skey of an equal segm
	''' </summary>
	Public ReadOnly Property ActualSkey() As Short
		Get
			ActualSkey = mintActualSkey
		End Get
	End Property
	
	Public ReadOnly Property SelectNumStr() As String
		Get
			SelectNumStr = GetPropertyValue("select-num")
			If SelectNumStr = "" Then SelectNumStr = "0"
		End Get
	End Property
	
	Public ReadOnly Property SpecificNumStr() As String
		Get
			SpecificNumStr = GetPropertyValue("specific-num")
			If SpecificNumStr = "" Then SpecificNumStr = "0"
		End Get
	End Property
	
	''' <summary>
	''' Returns whether display mode's select button possibility should be reflected in UI
	''' </summary>
	Public ReadOnly Property HasSelectButton() As Boolean
		Get
			' "hide" suppresses the button even when selecting is possible.
			If rpU.GetWordValue(SourceBehaviour, "select-button", False) = "hide" Then
				Exit Property
			End If
			HasSelectButton = HasSelectPossibility
		End Get
	End Property
	
	''' <summary>
	''' Returns whether display mode's select possibility is permitted
	''' </summary>
	Public ReadOnly Property HasSelectPossibility() As Boolean
		Get
			If IsSegmSelectNode(mobjSegmElm, False) Then
				' Read-only access removes the possibility. The RegardlessOfAccess variant ignores
				' access.
				If rpU.GetAttribute(mobjSegmElm, "access") <> "read-only" Then
					HasSelectPossibility = True
				End If
			End If
		End Get
	End Property
	
	Public ReadOnly Property HasSelectPossbltRegardlessOfAccess() As Boolean
		Get
			HasSelectPossbltRegardlessOfAccess = IsSegmSelectNode(mobjSegmElm, False)
		End Get
	End Property
	
	''' <summary>
	''' Returns whether open button in UI component should be displayed depending on its first level access limitation
	''' </summary>
	Public ReadOnly Property HasOpenButton() As Boolean
		Get
			If rpU.GetWordValue(SourceBehaviour, "open-button", False) = "hide" Then Exit Property ' hided from open button
			' segmend could open another server segment
			Dim objSegmSelNode As IXMLDOMElement = Nothing
			If IsSegmSelectNode(objSegmSelNode, False) Then HasOpenButton = True
		End Get
	End Property
	
	''' <summary>
	''' Returns the whole string of added brimeria source buttons based on source, source-beh, source-col
	''' </summary>
	Public ReadOnly Property BrimeriaSrcButtons() As String
		Get
			Dim objSegmSelNode As IXMLDOMElement
			Dim strDefaultValue As String
			
			If SourceMech = "count" Then
				' Option Compare Text makes this match "true" in any letter case, as for every
				' string comparison in this file.
				If rpU.GetWordValue(SourceBehaviour, "brimeria-hide-recounter", False) = "True" Then BrimeriaSrcButtons = "hide-recounter"
			End If
			
			' Without a select node, the only value this can return is the recounter flag set
			' above.
			If Not IsSegmSelectNode(objSegmSelNode, False) Then Exit Property
			
			' "add" button only visible if first level access not "read-only" - NO ... any access level
			If rpU.GetWordValue(SourceBehaviour, "brimeria-add", False) = "show" Then
				strDefaultValue = rpU.GetWordValue(SourceBehaviour, "brimeria-add-by", False)
				BrimeriaSrcButtons = "add" & IIf(strDefaultValue <> "", ":" & strDefaultValue, "")
			End If
			' The result is a "|"-separated list. For example, add shown with brimeria-add-by x plus
			' open shown gives "add:x|open".
			If rpU.GetWordValue(SourceBehaviour, "brimeria-clear", False) = "show" Then BrimeriaSrcButtons = BrimeriaSrcButtons & IIf(BrimeriaSrcButtons = "", "", "|") & "clear"
			If rpU.GetWordValue(SourceBehaviour, "brimeria-open", False) = "show" Then
				strDefaultValue = rpU.GetWordValue(SourceBehaviour, "brimeria-open-by", False)
				BrimeriaSrcButtons = BrimeriaSrcButtons & IIf(BrimeriaSrcButtons = "", "", "|") & "open" & IIf(strDefaultValue <> "", ":" & strDefaultValue, "")
			End If
			
		End Get
	End Property
	
	''' <summary>
	''' Gets whether expand button for display mode's specify second level access limitation should be reflected in ui component
	''' </summary>
	Public ReadOnly Property HasSpecifyButton() As Boolean
		Get
			If rpU.GetWordValue(SourceBehaviour, "specify-button", False) = "hide" Then
				Exit Property
			End If
			HasSpecifyButton = HasSpecifyPossibility
		End Get
	End Property
	
	''' <summary>
	''' Gets whether display mode's specify possibility is permitted
	''' </summary>
	Public ReadOnly Property HasSpecifyPossibility() As Boolean
		Get
			If IsSegmSpecifNode(mobjSegmElm) Then
				If rpU.GetAttribute(mobjSegmElm, "access") <> "read-only" Then HasSpecifyPossibility = True
			End If
		End Get
	End Property
	
	Public ReadOnly Property HasSpecifyPossbltRegardlessOfAccess() As Boolean
		Get
			HasSpecifyPossbltRegardlessOfAccess = IsSegmSpecifNode(mobjSegmElm)
		End Get
	End Property
	
	ReadOnly Property IsSegmSpecifNode(Optional ByVal objSegm As IXMLDOMElement = Nothing) As Boolean
		Get
			If IsNothing(objSegm) Then objSegm = mobjSegmElm
			If objSegm Is Nothing Then objSegm = mobjSegmElm
			' Both "specify" and "both" count as specify nodes.
			If rpU.GetAttribute(objSegm, "select-node") = "specify" Or rpU.GetAttribute(objSegm, "select-node") = "both" Then IsSegmSpecifNode = True
		End Get
	End Property
	
	''' <summary>
	''' Gets to specific fsk reference for repeater tds
	''' </summary>
	Public ReadOnly Property ToFskReference() As String
		Get
			Dim objSegm As IXMLDOMElement
			
			ToFskReference = ""
			' SpecificNumStr is "0" when unset, so any single-character value returns no
			' reference. Only values of two or more characters go on.
			If Len(SpecificNumStr) < 2 Then Exit Property
			
			ToFskReference = "@fsk"
			' A segment that can specify itself uses its own @fsk, with no parent steps.
			If HasSpecifyPossibility Then Exit Property
			
			objSegm = mobjSegmElm
			' Climbs one level per ancestor that has specific-num but no select-node. For example,
			' if this segment and its parent both qualify and the grandparent has a select-node,
			' the result is "../../@fsk".
			While rpU.GetAttribute(objSegm, "select-node") = "" And rpU.GetAttribute(objSegm, "specific-num") <> ""
				ToFskReference = "../" & ToFskReference
				objSegm = objSegm.parentNode
			End While
			
		End Get
	End Property
	
	''' <summary>
	''' Gets the name of the owner document of segment. If it is a pseudo document name of alphacode (e.g. dgw) is returned
	''' </summary>
	Public ReadOnly Property OwnDocName() As String
		Get
			OwnDocName = rXdU.GetOwnerDefName(mobjSegmElm)
		End Get
	End Property
	
	''' <summary>
	''' Gets label of owner document
	''' </summary>
	''' <value>String</value>
	''' <remarks>for dialog heading</remarks>
	Public ReadOnly Property OwnDocLabel() As String
		Get
			OwnDocLabel = rpU.GetChildNdText(rXdU.GetOwnerDefNode(mobjSegmElm), "label")
		End Get
	End Property
	
	''' <summary>
	''' Gets the name of the owner document of segment
	''' </summary>
	Public ReadOnly Property OwnDbDocName() As String
		Get
			Dim strViewOf As String
			Dim objDefNode As IXMLDOMElement
			
			OwnDbDocName = ""
			
			objDefNode = OwnDocDefNd()
			' Pseudo documents return "" here.
			If rXdU.IsItPseudoDoc(objDefNode) Then Exit Property ' get from segm's pseudo-source prop
			
			strViewOf = rpU.GetChildNdText(objDefNode, "view-of")
			' A view-of child takes precedence over the document's own name.
			If strViewOf <> "" Then
				OwnDbDocName = strViewOf
			Else
				OwnDbDocName = rpU.GetChildNdText(objDefNode, "name")
			End If
		End Get
	End Property
	
	''' <summary>
	''' Gets the defining xds file node of owner ipml document
	''' </summary>
	Public ReadOnly Property OwnDocDefNd() As IXMLDOMElement
		Get
			OwnDocDefNd = rXdU.GetOwnerDefNode(mobjSegmElm)
		End Get
	End Property
	
	''' <summary>
	''' Gets if meta funtionality is true for appointed segment's ipml document
	''' </summary>
	Public ReadOnly Property AppTypeMeta() As Boolean
		Get
			AppTypeMeta = IIf(rpU.GetWordValue(rpU.GetAttribute(mobjSegmElm, "dad-info"), "app-type-meta", False) = "true", True, False)
		End Get
	End Property
	
	''' <summary>
	''' Gets if segment is sbe manager
	''' </summary>
	Public ReadOnly Property SbeManager() As Boolean
		Get
			' The attribute is read only while the field is -1. A field holding 0 is taken as
			' false without reading the attribute.
			If mlngSbeManager = -1 Then mlngSbeManager = IIf(rpU.GetAttribute(mobjSegmElm, "sbe-manager") = "true", 1, 0)
			SbeManager = IIf(mlngSbeManager = 1, True, False)
		End Get
	End Property
	
	''' <summary>
	''' Gets or sets (only temporary) if read after context search is in process for a segment list
	''' </summary>
	''' <value>Boolean</value>
	Public Property InTableArea() As Boolean
		Get
			' Before initialization this returns False without touching the cache.
			If Not mblnWasSet Then Exit Property ' no intialize call
			
			' Three-state cache: 0 = not computed, 1 = in table area, -1 = not. It is filled on
			' the first Get after initialization.
			If mintInTableArea = 0 Then
				If rpU.GetAttribute(mobjSegmElm.parentNode, "concept") = "inline" And rXdU.IsSegmentRepeatable(mobjSegmElm.parentNode) Then
					mintInTableArea = 1
				Else
					mintInTableArea = -1
				End If
			End If
			If mintInTableArea = 1 Then InTableArea = True
		End Get
		Set(ByVal Value As Boolean)
			' Setting False stores 0 ("not yet computed"), not -1, so the next Get works the value
			' out again from the parent element instead of returning False.
			mintInTableArea = 0
			If Value Then mintInTableArea = 1
		End Set
	End Property
	
	''' <summary>
	''' Returns whether segment has a select table with conditional options
	''' </summary>
	''' <value>Boolean</value>
	Private ReadOnly Property ConditionalOptions() As Boolean
		Get
			' Only options with a non-empty appear-if count as conditional.
			If mobjSegmElm.selectSingleNode("select/option[@appear-if[.!='']]") Is Nothing Then Exit Property
			
			ConditionalOptions = True
		End Get
	End Property
	
	''' <summary>
	''' Gets created scripts which are is conjunction only
	''' </summary>
	''' <value>String</value>
	''' <remarks>respects leftoffs in xdsFile for ipml select generation</remarks>
	Public ReadOnly Property CreatedScripts() As String
		Get
			CreatedScripts = mstrCreatedScripts
		End Get
	End Property
	
	''' <summary>
	''' Gets instance of (nearest) previous segment in current area
	''' </summary>
	''' <value>CRpXdsSegment object</value>
	''' <remarks>if no previous segment exist or previous segment which exist is out of current area then ExistPreviousSegment returns false</remarks>
	Public ReadOnly Property PreviousSegment() As CblvCrpXDSSegment
		Get
			' A found segment is cached and the flag is not touched again. When none is found, the
			' cache stays Nothing and the search is repeated on every call.
			If mobjPreviousSegment Is Nothing Then
				mblnExistPreviousSegment = False
				If mobjSegmElm Is Nothing Then Exit Property
				Dim objPrevSegmElm As IXMLDOMElement
				' Only siblings are searched, so a segment from outside the current parent area is
				' never returned. On the reverse axis, position()=1 is the nearest one. Siblings
				' that are not area, element or text are skipped.
				objPrevSegmElm = mobjSegmElm.selectSingleNode("preceding-sibling::*[name()='area' or name()='element' or name()='text'][position()=1]")
				If objPrevSegmElm Is Nothing Then Exit Property
				mobjPreviousSegment = New CblvCrpXDSSegment
				' A new wrapper object is built around the sibling element, separate from any
				' instance held in the document's segment list.
				mobjPreviousSegment.SetContent(objPrevSegmElm)
				mblnExistPreviousSegment = True
			End If
			PreviousSegment = mobjPreviousSegment
		End Get
	End Property
	
	''' <summary>
	''' Gets area-label-by property value
	''' </summary>
	Public ReadOnly Property AreaLabelBy() As String
		Get
			AreaLabelBy = rpU.GetWordValue(RepeatBehaviour, "area-label-by", False)
		End Get
	End Property
	
	''' <summary>
	''' Gets elements property value
	''' </summary>
	Public ReadOnly Property UniqueElements() As String
		Get
			UniqueElements = rpU.GetWordValue(RepeatBehaviour, "unique-elements", False)
		End Get
	End Property
	
	ReadOnly Property RemovedFromRole() As Boolean
		Get
			RemovedFromRole = mblnRemovedFromRole
		End Get
	End Property
End Class
