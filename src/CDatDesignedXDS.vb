Option Compare Text
Imports MSXML2
''' <summary>
''' Coordinates one in-memory designer-set XML document and its helper documents. The designer set
''' holds XDS and action definitions plus a changes log used for undo and redo. Settings, roles,
''' help and style files are loaded on first use, and their flags record whether each loaded. Errors
''' are reported through the mstrErr text, not by exceptions.
''' </summary>
Friend Class CDatDesignedXDS
	'--
	Private mobjXdsSetDom As DOMDocument60
	''' <summary>
	''' Settings document, loaded lazily through SettsElm by LoadWinSettings; the finders
	''' most-recent lists live under its root.
	''' </summary>
	Private mobjSettsDom As DOMDocument60
	''' <summary>
	''' Roles document loaded by LoadRoles; SectionNdLstByRoles rebuilds a temporary addons element
	''' inside it on each call.
	''' </summary>
	Private mobjRolesDom As DOMDocument60
	Private mobjHelpDom As DOMDocument60
	Private mobjHelpStl As DOMDocument60
	Private mobjDefsStl As DOMDocument60
	Private mobjDefAStl As DOMDocument60
	''' <summary>
	''' Transform stylesheet loaded on the first SaveSingleXDS and reused; SaveNonCorrectXdsFile
	''' removes its doctype-system attribute for a moment and puts it back.
	''' </summary>
	Private mobjFitSave As DOMDocument60
	''' <summary>
	''' In-memory xc-list document created empty at construction; it caches one x_common area per
	''' application alias for GetXCAreaElmByAType.
	''' </summary>
	Private mobjXCList As DOMDocument60
	''' <summary>
	''' Set by undo and redo when a node or attribute is removed: it holds the neighbour left behind
	''' (next sibling, else previous sibling, or the owner element for an attribute). It is cleared
	''' at the start of each step.
	''' </summary>
	Private mobjDoingSibl As IXMLDOMElement
	''' <summary>
	''' The changes element of the current set. It must be reselected whenever the whole document is
	''' replaced (SetAsNew, LoadDraftFile), or it would point into the discarded tree.
	''' </summary>
	Private mobjChngElm As IXMLDOMElement
	''' <summary>
	''' Root of the help XML; Nothing means help has not loaded yet, so HelpStyleDom and GetHelpNode
	''' try LoadPropsHelp again.
	''' </summary>
	Private mobjHlpElm As IXMLDOMElement
	Private mblnDfsStlLoaded As Boolean
	Private mblnDfAStlLoaded As Boolean
	Private mblnSetnsLoaded As Boolean
	Private mblnRolesLoaded As Boolean
	Private mstrLastDestin As String
	''' <summary>
	''' Number of definitions loaded into the set: reset by SetAsNew, set from the XDS count on
	''' draft load, raised by each LoadSingleXDS.
	''' </summary>
	Private mintLoadCnt As Short
	''' <summary>
	''' XPath reference of the node touched by the last undo or redo, read by callers through
	''' ChangedSegmentRef.
	''' </summary>
	Private mstrChngRef As String
	''' <summary>
	''' Last error message, exposed by RpError. Most methods overwrite it only on failure, so a
	''' stale message can remain until ClearError or the next method that resets it.
	''' </summary>
	Private mstrErr As String
	'-- file name
	Private Const DESIGN_SET_FILE_NAME = "designer-set.xdss"
	'-- create a new XDSset
	Public Function SetAsNew() As Boolean
		' The string is built before loadXML runs, so NvgActualCode and NvgLastCode are read from
		' the old root. With no root, both getters give 1000000, and the new set starts with
		' nvg-ids='(1000000)'.
		mobjXdsSetDom.loadXML("<?xml version='1.0' encoding='utf-8'?>" & "<designer-set nvg-ids='(" & NvgActualCode & ")' any-change='false' nvg-last-code='" & NvgLastCode & "' nvg-actual-code='" & NvgActualCode & "'><changes/></designer-set>")
		' Reselects the changes element so undo and redo work on the new tree rather than on the
		' replaced one.
		mobjChngElm = mobjXdsSetDom.selectSingleNode("/*/changes")
		mintLoadCnt = 0
		SetAsNew = True
	End Function
	'-------------------------------------------
	'-- load the initial XDSset
	'-------------------------------------------
	Public Function LoadDraftFile() As Boolean
		' Loading is synchronous because Async is turned off at construction, so the return value
		' reflects the parse result at once.
		If Not mobjXdsSetDom.load(DraftFileDestin) Then
			' On a parse failure, the message joins the localized text, the path and the parser
			' reason; the set falls back to an empty one and the function returns False.
			mstrErr = rpLang("CDatDesignedXDS", 1, 1, 1, False, "", False) & DraftFileDestin & "." & vbCrLf & mobjXdsSetDom.parseError.reason
			SetAsNew()
		Else
			' A file that parses but has no /designer-set/changes element is treated as invalid
			' and replaced by a new empty set.
			If mobjXdsSetDom.selectSingleNode("/designer-set/changes") Is Nothing Then
				mstrErr = rpLang("CDatDesignedXDS", 1, 2, 1, False, "", False) & DraftFileDestin & "." & vbCrLf & rpLang("CDatDesignedXDS", 1, 2, 2, False, "", False)
				SetAsNew()
			Else
				' Only XDS children are counted, so action elements loaded from the draft do not
				' raise the load count.
				mintLoadCnt = CShort(mobjXdsSetDom.selectNodes("/*/XDS").length)
				mobjChngElm = mobjXdsSetDom.selectSingleNode("/*/changes")
				' Reads the stored code and writes it back through the setter, which clamps it. A
				' stored "500" or a missing value becomes "1000000".
				NvgLastCode = rpU.ConvertToLng(rpU.GetAttribute(mobjXdsSetDom.documentElement, "nvg-last-code"))
				' A draft just read from disk matches its file, so the dirty flag is cleared and
				' SaveXDSSetDraft will not rewrite it without a change.
				AnyChangeInDraftSet = False
				LoadDraftFile = True
			End If
		End If
	End Function
	Public Function LoadSchema() As Boolean
		' The schema is loaded once by the settings object; later calls return its cached state.
		LoadSchema = rpSettings.SchemaDsgLoaded
		If LoadSchema Then Exit Function 
		LoadSchema = rpSettings.LoadSchema
	End Function
	'-----------------------------------------------------------
	' E X T E R N A L    -  R E A D    P R O P E R T I E S
	'-----------------------------------------------------------
	Public ReadOnly Property SettingsDestin() As String
		Get
			SettingsDestin = rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfXdsDesigner & "\" & rpSettings.System_Renamed.FlSystemXdsDesignSetts
		End Get
	End Property
	'-------------------------------------------
	'-- check the XDSset exists
	'-------------------------------------------
	Public ReadOnly Property ExistDraftFile() As Boolean
		Get
			' MyDir returns the matching file name. Under Option Compare Text the comparison
			' ignores case, and a mismatch leaves the property at its default False.
			If rpU.MyDir(DraftFileDestin, FileAttribute.Normal) = DESIGN_SET_FILE_NAME Then ExistDraftFile = True
		End Get
	End Property
	Public ReadOnly Property DraftFileDestin() As String
		Get
			Dim astrSubFldrs() As String
			' The draft lives either under the user's application-data folder or in the
			' development folder, depending on this setting.
			If rpSettings.AppSettings.BasicReplicFoldersUseDocFolderForXdsDsg Then
				astrSubFldrs = New String(){Trim(rpSettings.AppSettings.BasicReplicFoldersXdsDsgDocSubfolder)}
				' An empty subfolder setting is skipped, so the path is the application-data
				' folder, the fixed folder, the version subfolder, then the file name, with no
				' doubled backslash.
				DraftFileDestin = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\alvaro-replicator" & IIf(astrSubFldrs(0) = "", "", "\" & astrSubFldrs(0)) & "\" & rpSettings.ConfigVer.FoldersVersionSubFolder & "\" & DESIGN_SET_FILE_NAME
			Else
				DraftFileDestin = rpSettings.ConfigVer.FoldersDevelopment & "\" & "designer-set.xdss"
			End If
		End Get
	End Property
	'-------------------------
	' current ref navigable
	Public Property ActualRef() As String
		Get
			ActualRef = ""
			' With no loaded root the getter returns an empty string and the setter does nothing.
			If mobjXdsSetDom.documentElement Is Nothing Then Exit Property
			ActualRef = mobjXdsSetDom.documentElement.getAttribute("actual-ref")
		End Get
		Set(ByVal Value As String)
			If mobjXdsSetDom.documentElement Is Nothing Then Exit Property
			mobjXdsSetDom.documentElement.setAttribute("actual-ref", Value)
		End Set
	End Property
	'-------------------------
	' current count loaded
	Public ReadOnly Property LoadCount() As Short
		Get
			LoadCount = mintLoadCnt
		End Get
	End Property
	'-------------------------
	' last open/save destin
	Public ReadOnly Property LastFolder() As String
		Get
			' Returns the folder part of the last stored destination, or an empty string when none
			' is stored.
			If mstrLastDestin <> "" Then
				LastFolder = rpU.RemoveFileName(mstrLastDestin, False)(0)
			Else
				LastFolder = ""
			End If
		End Get
	End Property
	Public ReadOnly Property DOM() As DOMDocument60
		Get
			DOM = mobjXdsSetDom
		End Get
	End Property
	Public ReadOnly Property DocumentElement() As IXMLDOMElement
		Get
			'-- return the DOM root element
			DocumentElement = mobjXdsSetDom.documentElement
		End Get
	End Property
	'-----------------------------------------------------------
	'-- Settings
	'-----------------------------------------------------------
	Public ReadOnly Property SettsElm() As IXMLDOMElement
		Get
			' The first access triggers the load. If loading fails, the root stays Nothing, so
			' this returns Nothing and every later access retries the load.
			If Not mblnSetnsLoaded Then LoadWinSettings()
			SettsElm = mobjSettsDom.documentElement
		End Get
	End Property
	Public ReadOnly Property SchemaDoc() As DOMDocument60
		Get
			SchemaDoc = rpSettings.SchemaDsgDocumentElem.ownerDocument
		End Get
	End Property
	''' <summary>
	''' Keeps a most-recent search list per type inside the settings finders element, capped at 20
	''' entries per type.
	''' </summary>
	Public Sub FndSetNewFinder(ByRef lngType As Long, ByRef strValue As String)
		Dim objSearch As IXMLDOMElement
		'--
		objSearch = FndGetItemElement(lngType, strValue)
		If strValue = "" Then Exit Sub 
		If FindersElm Is Nothing Then Exit Sub 
		If objSearch Is Nothing Then
			' No finder with this value and type exists yet, so a new finder element is created
			' under finders.
			objSearch = rpU.InsertElm(FindersElm, "finder", True, Nothing, "", False)
		Else
			' An existing match is moved to the front of finders; one that is already first is
			' left where it is.
			If Not objSearch.previousSibling Is Nothing Then FindersElm.insertBefore(objSearch, FindersElm.firstChild)
		End If
		objSearch.setAttribute("value", strValue)
		objSearch.setAttribute("type", CStr(lngType))
		' While the type has more than 20 entries, the entry at zero-based index 20 in document
		' order is removed. For example, 22 entries of a type lose their 21st twice, ending at 20.
		While FndCountByType(lngType) > 20
			FindersElm.removeChild(FndGetItemNodes(lngType).item(20))
		End While
	End Sub
	''' <summary>
	''' Returns the value of the first finder of this type in document order, or an empty string
	''' when there is none or settings are unavailable.
	''' </summary>
	Public Function FndGetLastFinder(ByRef lngType As Long) As String
		Dim objSearch As IXMLDOMElement
		'--
		objSearch = FndGetItemElement(lngType)
		FndGetLastFinder = ""
		If objSearch Is Nothing Then Exit Function 
		FndGetLastFinder = rpU.GetAttribute(objSearch, "value")
	End Function
	Public Function FndGetItemElement(ByRef lngType As Long, Optional ByRef strValue As String = "") As IXMLDOMElement
		FndGetItemElement = Nothing
		If FindersElm Is Nothing Then Exit Function 
		' The value is placed in a temporary searched attribute and compared as ../@searched. A
		' value such as it's, with a quote, cannot break the XPath that way. The attribute is
		' removed right after.
		FindersElm.setAttribute("searched", strValue)
		' An empty value drops the value test, so the first finder of the given type is returned
		' whatever its value.
		FndGetItemElement = FindersElm.selectSingleNode("finder[" & IIf(strValue = "", "", "@value=../@searched and ") & "@type=" & CStr(lngType) & "][1]")
		FindersElm.removeAttribute("searched")
	End Function
	Public Function FndGetItemNodes(ByRef lngType As Long) As IXMLDOMNodeList
		FndGetItemNodes = Nothing
		If FindersElm Is Nothing Then Exit Function 
		' Returns all finders of the type in document order, or Nothing when settings are
		' unavailable.
		FndGetItemNodes = FindersElm.selectNodes("finder[@type=" & lngType & "]")
	End Function
	Public Function FndCountByType(ByRef lngType As Long) As Long
		FndCountByType = 0
		If FindersElm Is Nothing Then Exit Function 
		' Returns 0 when settings are unavailable, which stops the trimming loop in
		' FndSetNewFinder.
		FndCountByType = FindersElm.selectNodes("finder[@type=" & lngType & "]").length
	End Function
	Private ReadOnly Property FindersElm() As IXMLDOMElement
		Get
			' Reading this property can change the settings document: a missing finders element is
			' created on first access.
			If SettsElm Is Nothing Then
				FindersElm = Nothing
			Else
				FindersElm = SettsElm.selectSingleNode("finders")
				If FindersElm Is Nothing Then FindersElm = rpU.InsertElm(SettsElm, "finders", False, Nothing, "", False)
			End If
		End Get
	End Property
	'-----------------------------------------------------------
	'-- Changes
	'-----------------------------------------------------------
	Public Property ChngCount() As Integer
		Get
			' The step count is kept in the counter attribute of the changes element, not counted
			' from its children, so it must be updated together with every step added or removed.
			ChngCount = rpU.ConvertToLng(rpU.GetAttribute(mobjChngElm, "counter"))
		End Get
		Set(ByVal Value As Integer)
			If mobjChngElm Is Nothing Then Exit Property 
			mobjChngElm.setAttribute("counter", CStr(Value))
		End Set
	End Property
	Public ReadOnly Property AnyChange() As Boolean
		Get
			' AnyChange means the log holds recorded steps. AnyUnsavedChange looks instead at
			' per-definition changed flags, and AnyChangeInDraftSet at the whole draft.
			AnyChange = ChngCount > 0
		End Get
	End Property
	'-- check if there is something to save
	Public ReadOnly Property AnyUnsavedChange() As Boolean
		Get
			' True when any XDS element has changed='true'; action elements are not checked.
			AnyUnsavedChange = mobjXdsSetDom.selectNodes("/*/XDS[@changed='true']").length > 0
		End Get
	End Property
	Public Property ChngUndoMove() As Integer
		Get
			' Number of steps currently undone and available for redo. ChngCount minus this value
			' is the number of applied steps.
			ChngUndoMove = rpU.ConvertToLng(rpU.GetAttribute(mobjChngElm, "undo-move"))
		End Get
		Set(ByVal Value As Integer)
			If mobjChngElm Is Nothing Then Exit Property 
			mobjChngElm.setAttribute("undo-move", CStr(Value))
		End Set
	End Property
	Public ReadOnly Property ChngUndoStepElm() As IXMLDOMElement
		Get
			ChngUndoStepElm = Nothing
			' For example, counter 5 with undo-move 2 leaves 3 applied steps, so the undo step is
			' childNodes item 2, the third change. Zero or fewer applied steps returns Nothing.
			If (ChngCount - ChngUndoMove) <= 0 Then Exit Property 
			ChngUndoStepElm = mobjChngElm.childNodes.item(ChngCount - ChngUndoMove - 1)
		End Get
	End Property
	Public ReadOnly Property ChngRedoStepElm() As IXMLDOMElement
		Get
			ChngRedoStepElm = Nothing
			If ChngUndoMove <= 0 Then Exit Property 
			' With counter 5 and undo-move 2, this returns item 3, the fourth change, which is the
			' first step that was undone.
			ChngRedoStepElm = mobjChngElm.childNodes.item(ChngCount - ChngUndoMove)
		End Get
	End Property
	'-----------------------------------------------------------
	'-- 'formed source ids' reserved 3rd id digit,types:
	'		' - 0: undefined
	'		' - 1: system
	'		' - 9: dropped items
	Public Property NvgLastCode() As Integer
		Get
			' Codes below 1000000 are raised to 1000000, so a set without a root or without the
			' attribute reports 1000000.
			If Not mobjXdsSetDom.documentElement Is Nothing Then NvgLastCode = rpU.ConvertToLng(rpU.GetAttribute(mobjXdsSetDom.documentElement, "nvg-last-code"))
			If NvgLastCode < 1000000 Then NvgLastCode = 1000000
		End Get
		Set(ByVal Value As Integer)
			' The setter applies the same floor, and it writes nothing when no document is loaded.
			If Value < 1000000 Then Value = 1000000
			If Not mobjXdsSetDom.documentElement Is Nothing Then
				mobjXdsSetDom.documentElement.setAttribute("nvg-last-code", CStr(Value))
			End If
		End Set
	End Property
	Public Property NvgActualCode() As Integer
		Get
			' Same floor rule as NvgLastCode, applied to the nvg-actual-code attribute.
			If Not mobjXdsSetDom.documentElement Is Nothing Then NvgActualCode = rpU.ConvertToLng(rpU.GetAttribute(mobjXdsSetDom.documentElement, "nvg-actual-code"))
			If NvgActualCode < 1000000 Then NvgActualCode = 1000000
		End Get
		Set(ByVal Value As Integer)
			If Value < 1000000 Then Value = 1000000
			If Not mobjXdsSetDom.documentElement Is Nothing Then
				mobjXdsSetDom.documentElement.setAttribute("nvg-actual-code", CStr(Value))
			End If
		End Set
	End Property
	Public ReadOnly Property FirstXdsElem() As IXMLDOMElement
		Get
			' Only XDS children are considered; an action placed before the first XDS is skipped.
			FirstXdsElem = mobjXdsSetDom.selectSingleNode("/*/XDS")
		End Get
	End Property
	Public ReadOnly Property LastXdsElem() As IXMLDOMElement
		Get
			' Returns the last root child that is either an XDS or an action in document order, so
			' it is the most recently appended definition of either kind.
			LastXdsElem = mobjXdsSetDom.selectSingleNode("/*/*[name()='XDS' or name()='action'][position()=last()]")
		End Get
	End Property
	'-----------------------------------------------------------
	'-- flag of any change
	'-----------------------------------------------------------
	Public Property AnyChangeInDraftSet() As Boolean
		Get
			' The dirty flag is kept as the any-change attribute on the root, so it is saved
			' inside the draft file itself.
			AnyChangeInDraftSet = rpU.ConvertToBoolean(rpU.GetAttribute(mobjXdsSetDom.documentElement, "any-change"))
		End Get
		Set(ByVal Value As Boolean)
			If mobjXdsSetDom.documentElement Is Nothing Then Exit Property 
			' Stored as the literal text true or false; with no loaded root the change is dropped.
			mobjXdsSetDom.documentElement.setAttribute("any-change", IIf(Value, "true", "false"))
		End Set
	End Property
	'-----------------------------------------------------------
	'-- XDSs
	'-----------------------------------------------------------
	Public ReadOnly Property NoDestinationXdsNdLst(Optional ByVal blnOnlyChanged As Boolean = False) As IXMLDOMNodeList
		Get
			' Selects XDS definitions that have no file yet, meaning the destination is missing or
			' empty, optionally limited to those flagged changed.
			NoDestinationXdsNdLst = mobjXdsSetDom.selectNodes("/*/XDS[(not(@destination) or @destination='')" & IIf(blnOnlyChanged, " and @changed='true'", "") & "]")
		End Get
	End Property
	Public ReadOnly Property XdsNodeList(Optional ByVal blnOnlyChanged As Boolean = False) As IXMLDOMNodeList
		Get
			' Selects all XDS children, or only those with changed='true' when the flag is set;
			' action elements are never included.
			XdsNodeList = mobjXdsSetDom.selectNodes("/*/XDS" & IIf(blnOnlyChanged, "[@changed='true']", ""))
		End Get
	End Property
	'---- get the list of icons in XDSset
	Public ReadOnly Property XdsIconNodeList(Optional ByVal strAddOnItem As String = "") As IXMLDOMNodeList
		Get
			Dim i As Short
			Dim astrResult() As String
			Dim objIconLst As IXMLDOMNodeList
			Dim objParentIcons As IXMLDOMElement
			'--
			ReDim astrResult(-1)
			' Collects icon texts from exactly three levels below each XDS that are non-empty and
			' contain a dot.
			objIconLst = mobjXdsSetDom.selectNodes("/*/XDS/*/*/*/icon[.!='' and contains(., '.')]")
			' With no icons and no extra item, the found list is returned as is, and any x-icons
			' element from an earlier call is left in place.
			If objIconLst.length = 0 And strAddOnItem = "" Then Return objIconLst
			If mobjXdsSetDom.documentElement Is Nothing Then Return objIconLst
			objParentIcons = mobjXdsSetDom.documentElement.selectSingleNode("x-icons")
			' The x-icons element is rebuilt on every call, so removing the old one prevents
			' duplicate icons from piling up in the draft.
			If Not objParentIcons Is Nothing Then mobjXdsSetDom.documentElement.removeChild(objParentIcons)
			objParentIcons = rpU.InsertElm(mobjXdsSetDom.documentElement, "x-icons", False, Nothing, "", False)
			For i = 1 To objIconLst.length
				' Each icon text is gathered into the array through rpU.AddStringToArray before
				' the output elements are written.
				rpU.AddStringToArray(astrResult, objIconLst.item(i - 1).text, True, True, False)
			Next i
			If strAddOnItem <> "" Then rpU.AddStringToArray(astrResult, strAddOnItem, True, True, False)
			For i = 0 To UBound(astrResult)
				' Entries that contain a pipe keep only the text after it. For example, set|a.png
				' is written as a.png.
				If InStr(astrResult(i), "|") > 0 Then
					rpU.InsertElm(objParentIcons, "icon", False, Nothing, "", False).text = rpU.SubstrAfter(astrResult(i), "|")
				Else
					rpU.InsertElm(objParentIcons, "icon", False, Nothing, "", False).text = astrResult(i)
				End If
			Next i
			' The returned list points into the x-icons element under the set root, so it is also
			' saved with the draft.
			objIconLst = objParentIcons.selectNodes("icon")
			Return objIconLst
		End Get
	End Property
	'- external 2 read properties object
	'-------------------------------------------
	'-- Help Style
	'-- return null if error
	'-------------------------------------------
	Public ReadOnly Property HelpStyleDom() As DOMDocument60
		Get
			'-- on first load: set values
			HelpStyleDom = Nothing
			' Help counts as loaded once the help root is known; otherwise LoadPropsHelp is tried,
			' and Nothing is returned if it fails.
			If (mobjHlpElm Is Nothing) AndAlso (Not LoadPropsHelp()) Then Exit Property 
			HelpStyleDom = mobjHelpStl
		End Get
	End Property
	'-------------------------------------------
	'-- Definition(s) Style
	'-------------------------------------------
	Public ReadOnly Property DefsStyleDom() As DOMDocument60
		Get
			DefsStyleDom = Nothing
			' The style is loaded on first request; a failed load returns Nothing and is retried
			' on the next request.
			If (Not mblnDfsStlLoaded) AndAlso (Not LoadDefsStyle()) Then Exit Property 
			DefsStyleDom = mobjDefsStl
		End Get
	End Property
	'-------------------------------------------
	'-- Roles
	'-------------------------------------------
	Public Property RolesLoaded() As Boolean
		Get
			RolesLoaded = mblnRolesLoaded
		End Get
		Set(ByVal Value As Boolean)
			' LoadRoles does not set this flag, so callers set it to keep SectionNdLstByRoles from
			' reloading the roles file on each call.
			mblnRolesLoaded = Value
		End Set
	End Property
	Public Function SectionNdLstByRoles(Optional ByVal strAddOnNameList As String = "") As IXMLDOMNodeList
		Dim astrAddons() As String
		Dim i As Short
		Dim objRoot As IXMLDOMElement
		Dim objElem As IXMLDOMElement
		Dim objRole As IXMLDOMElement
		SectionNdLstByRoles = Nothing
		'---
		If Not mblnRolesLoaded AndAlso Not LoadRoles() Then Exit Function 
		'-- remove add-ons (if exist)
		SectionNdLstByRoles = mobjRolesDom.selectNodes("/Roles/addons")
		' Removes the add-ons from any earlier call, so the result reflects only the list passed
		' now.
		For	Each objElem In SectionNdLstByRoles
			mobjRolesDom.documentElement.removeChild(objElem)
		Next
		
		'-- add new add-ons
		If strAddOnNameList <> "" Then
			' For example, A|B becomes two section elements under addons/sections, each marked
			' distinct so the final query includes them.
			astrAddons = Split(strAddOnNameList, "|")
			objRoot = rpU.InsertElm(mobjRolesDom.documentElement, "addons", False, Nothing, "", False)
			objRole = rpU.InsertElm(objRoot, "sections", False, Nothing, "", False)
			For i = 0 To UBound(astrAddons)
				rpU.InsertElm(objRole, "section", False, Nothing, "", False).text = astrAddons(i)
				' An empty distinct attribute is enough, because the final query tests only that
				' @distinct exists.
				rpU.SetAttribute(objRole.lastChild, "distinct", "", "")
			Next i
		End If
		
		'-- choose all roles
		SectionNdLstByRoles = mobjRolesDom.selectNodes("/Roles/*[name()='role' or name()='addons']/sections/section[@distinct]")
	End Function
	''' <summary>
	''' Marks the first occurrence of each non-empty trimmed section name with a distinct attribute,
	''' so SectionNdLstByRoles lists each name once.
	''' </summary>
	Public Sub MarkDistictRoleSections()
		Dim objList As IXMLDOMNodeList
		Dim objElem As IXMLDOMElement
		Dim strVal As String
		Dim strPipedNames As String
		'--
		strPipedNames = "|"
		objList = mobjRolesDom.selectNodes("/Roles/role/sections/section")
		For	Each objElem In objList
			strVal = Trim(objElem.text)
			If strVal = "" Then GoTo NextIteration
			' The Text compare method ignores case, so Sales and sales count as the same name and
			' only the first one is marked.
			If InStr(1, strPipedNames, "|" & strVal & "|", CompareMethod.Text) < 1 Then
				strPipedNames = strPipedNames & strVal & "|"
				objElem.setAttribute("distinct", "")
			End If
NextIteration: 
		Next objElem
	End Sub
	'-------------------------------------------
	'-- Defaults-Actions Style
	'-- return null if error
	'-------------------------------------------
	Public ReadOnly Property DefActStyleDom() As DOMDocument60
		Get
			DefActStyleDom = Nothing
			' Loaded on first request, like DefsStyleDom; a failed load returns Nothing and is
			' retried next time.
			If (Not mblnDfAStlLoaded) AndAlso (Not LoadDefActStyle()) Then Exit Property 
			DefActStyleDom = mobjDefAStl
		End Get
	End Property
	Public ReadOnly Property DoingSibling() As IXMLDOMElement
		Get
			DoingSibling = mobjDoingSibl
		End Get
	End Property
	Public ReadOnly Property ChangedSegmentRef() As String
		Get
			ChangedSegmentRef = mstrChngRef
		End Get
	End Property
	Public ReadOnly Property RpError() As String
		Get
			RpError = mstrErr
		End Get
	End Property
	Public Function LoadWinSettings() As Boolean
		' A failed load returns False, sets the message and keeps the loaded flag false, so
		' SettsElm will try again.
		If Not mobjSettsDom.load(SettingsDestin) Then
			mstrErr = rpLang("CDatDesignedXDS", 1, 4, 1, False, "", False) & vbCrLf & SettingsDestin
			mblnSetnsLoaded = False
		Else
			LoadWinSettings = True
			mblnSetnsLoaded = True
		End If
	End Function
	Public Function SaveSettFile() As Boolean
		' Any save error jumps to the end label, and the function returns False without setting a
		' message.
		On Error GoTo ExitError
		mobjSettsDom.save(SettingsDestin)
		On Error GoTo 0
		SaveSettFile = True
		mblnSetnsLoaded = True
		Exit Function 
ExitError: 
	End Function
	'-- get rol-involved source nodes
	Public Function LoadRoles() As Boolean
		Dim destin As String
		'-- Define destin file & root element
		destin = rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppData & "\" & rpSettings.System_Renamed.FlSystemExistRoles
		' XPath selection is set here because the constructor does not configure the roles
		' document.
		mobjRolesDom.setProperty("SelectionLanguage", "XPath")
		If Not mobjRolesDom.load(destin) Then
			mstrErr = rpLang("CDatDesignedXDS", 1, 5, 1, False, "", False) & vbCrLf & destin
		Else
			' Distinct marks are added right after loading, because SectionNdLstByRoles filters on
			' them.
			MarkDistictRoleSections()
			LoadRoles = True
		End If
	End Function
	Public Function LoadPropsHelp() As Boolean
		Dim destin As String
		'-- Define destin file & root element
		destin = rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfXdsDesigner & "\" & rpSettings.System_Renamed.FlSystemXdsDesignHelpXsl
		' The help stylesheet is loaded first; if either file fails, the function returns False
		' and mobjHlpElm stays Nothing.
		If Not mobjHelpStl.load(destin) Then
			mstrErr = rpLang("CDatDesignedXDS", 1, 6, 1, False, "", False) & vbCrLf & destin & vbCrLf & mobjHelpStl.parseError.reason
			Exit Function 
		End If
		destin = rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfXdsDesigner & "\" & rpSettings.System_Renamed.FlSystemXdsDesignHelpXml
		If Not mobjHelpDom.load(destin) Then
			mstrErr = rpLang("CDatDesignedXDS", 1, 7, 1, False, "", False) & vbCrLf & destin & vbCrLf & mobjHelpDom.parseError.reason
			Exit Function 
		End If
		' Set only after both files load, since this field is what marks help as available.
		mobjHlpElm = mobjHelpDom.documentElement
		LoadPropsHelp = True
	End Function
	'-------------------------------------------
	'-- load default styles
	'-------------------------------------------
	Public Function LoadDefsStyle() As Boolean
		Dim destin As String
		Dim i As Short
		'-------------------------------------------------------------------------
		'-- get the value from langs-file, setting that value at node root
		'------------------------------------------------------------------------------
		destin = rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfXdsDesigner & "\" & rpSettings.System_Renamed.FlSystemXdsDesignDefsXsl
		If Not mobjDefsStl.load(destin) Then
			mstrErr = rpLang("CDatDesignedXDS", 1, 8, 1, False, "", False) & vbCrLf & destin & vbCrLf & mobjDefsStl.parseError.reason
			mblnDfsStlLoaded = False
			Exit Function 
		Else
			' Fills the 19 placeholders named lang1 to lang19 in the stylesheet with localized
			' texts from section 5 of the language file.
			For i = 1 To 19
				rpU.SetChildNdText(mobjDefsStl.documentElement, "*[@name='lang" & i & "']", rpLang("CDatDesignedXDS", 5, i, 1, False, "", False))
			Next i
			mblnDfsStlLoaded = True
			LoadDefsStyle = True
		End If
	End Function
	Public Function LoadDefActStyle() As Boolean
		Dim destin As String
		Dim i As Short
		'-------------------------------------------------------------------------
		'-- get the value from langs-file, setting that value 
		'-- at node root
		'------------------------------------------------------------------------------
		destin = rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfXdsDesigner & "\" & rpSettings.System_Renamed.FlSystemXdsDesignDefActXsl
		If Not mobjDefAStl.load(destin) Then
			mstrErr = rpLang("CDatDesignedXDS", 1, 9, 1, False, "", False) & vbCrLf & destin & vbCrLf & mobjDefAStl.parseError.reason
			mblnDfAStlLoaded = False
			Exit Function 
		Else
			' Same placeholder filling as the definitions style, here with 16 texts from section 4
			' of the language file.
			For i = 1 To 16
				rpU.SetChildNdText(mobjDefAStl.documentElement, "*[@name='lang" & i & "']", rpLang("CDatDesignedXDS", 4, i, 1, False, "", False))
			Next i
			mblnDfAStlLoaded = True
			LoadDefActStyle = True
		End If
	End Function
	Public Function GetHelpNode(Optional ByRef strRef As String = "") As IXMLDOMElement
		GetHelpNode = Nothing
		If mobjHlpElm Is Nothing Then
			If Not LoadPropsHelp() Then Exit Function 
		End If
		' An empty reference returns the help root itself.
		If strRef = "" Then
			GetHelpNode = mobjHlpElm
		Else
			' A malformed XPath in strRef raises no error; the result simply stays Nothing.
			On Error Resume Next
			GetHelpNode = mobjHlpElm.selectSingleNode(strRef)
			On Error GoTo 0
		End If
	End Function
	Public Function XdsMakeInitDir() As String
		' Returns the first .xds file name found in the application-system folder, or whatever
		' MyDir returns when there is none.
		XdsMakeInitDir = rpU.MyDir(rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\*.xds", FileAttribute.Normal)
	End Function
	Public ReadOnly Property XdsFolderForView() As String
		Get
			XdsFolderForView = rpSettings.AppSettings.BasicReplicFoldersAppSyst
		End Get
	End Property
	''' <summary>
	''' Appends a blank XDS built by CdatXDS to the set and returns the appended element.
	''' </summary>
	Public Function AppendNewSingleXDS(Optional ByRef strDestin As String = "") As IXMLDOMElement
		Dim objXds As New CdatXDS
		Dim objDom As New DOMDocument60
		'--
		AppendNewSingleXDS = Nothing
		If mobjXdsSetDom.documentElement Is Nothing Then 
			mstrErr = rpLang("CDatDesignedXDS", 1, 10, 1, False, "", False)
			Exit Function
		End If
		objDom.createProcessingInstruction("xml", "version=""1.0"" encoding=""utf-8""")
		objXds.SetAsNew("")
		' The template is parsed again into a separate document so that its root element can be
		' moved under the set root.
		objDom.loadXML(objXds.DocumentElement.xml)
		AppendNewSingleXDS = mobjXdsSetDom.documentElement.appendChild(objDom.documentElement)
		AppendNewSingleXDS.setAttribute("destination", strDestin)
		' A new blank definition starts unchanged, and its destination may stay empty until it is
		' first saved.
		AppendNewSingleXDS.setAttribute("changed", "false")
		AnyChangeInDraftSet = True
	End Function
	Public Function AppendNewSingleAction(Optional ByRef strDestin As String = "") As IXMLDOMElement
		Dim objDom As New DOMDocument60
		'--
		AppendNewSingleAction = Nothing
		If mobjXdsSetDom.documentElement Is Nothing Then
			mstrErr = rpLang("CDatDesignedXDS", 1, 11, 1, False, "", False)
			Exit Function 
		End If
		objDom.Async = False
		' The action element is built from a literal with empty destination and changed='false'
		' attributes; only the destination is then filled in.
		objDom.loadXML("<?xml version='1.0' encoding='utf-8'?><action destination='' changed='false'/>")
		If Not objDom.documentElement Is Nothing Then objDom.documentElement.setAttribute("destination", strDestin)
		AppendNewSingleAction = mobjXdsSetDom.documentElement.appendChild(objDom.documentElement)
		AnyChangeInDraftSet = True
	End Function
	'-------------------------------------------
	'-- Load or Reload single XDS
	'-- may not removes changes done before
	'-- adds on XDSset new load XDS (not reload)
	'------------------------------------------
	Public Function LoadSingleXDS(ByRef strDestin As String, Optional ByRef blnReload As Boolean = False) As Boolean
		Dim objDom As New DOMDocument60
		Dim objResult As IXMLDOMElement
		Dim objNew As IXMLDOMElement
		'--
		objDom.Async = False
		If mobjXdsSetDom.documentElement Is Nothing Then SetAsNew()
		' Slashes are turned into backslashes so the match by destination finds stored paths.
		' strDestin is ByRef, so the caller's string is changed too.
		strDestin = Replace(strDestin, "/", "\")
		' The path goes through a temporary searched attribute, so quotes in it cannot break the
		' XPath.
		mobjXdsSetDom.documentElement.setAttribute("searched", strDestin)
		objResult = SelectSingleNode("/*/*[(name()='XDS' or name()='action') and @destination=../@searched]")
		mobjXdsSetDom.documentElement.removeAttribute("searched")
		' With blnReload set but no existing element, the file is appended as a new definition.
		If (Not blnReload) And (Not objResult Is Nothing) Then
			mstrErr = rpLang("CDatDesignedXDS", 2, 1, 1, False, "", False) & strDestin & rpLang("CDatDesignedXDS", 2, 1, 2, False, "", False)
			Exit Function 
		End If
		If Not objDom.load(strDestin) Then
			mstrErr = rpLang("CDatDesignedXDS", 2, 2, 1, False, "", False) & strDestin & rpLang("CDatDesignedXDS", 2, 2, 2, False, "", False) & vbCrLf & objDom.parseError.reason
		ElseIf objDom.documentElement.nodeName <> "XDS" And objDom.documentElement.nodeName <> "action" Then
			mstrErr = rpLang("CDatDesignedXDS", 2, 3, 1, False, "", False) & strDestin & rpLang("CDatDesignedXDS", 2, 3, 2, False, "", False) & objDom.documentElement.nodeName
		Else
			If objResult Is Nothing Then
				objNew = mobjXdsSetDom.documentElement.appendChild(objDom.documentElement)
			Else
				' The new element is inserted before the old one and the old one is then removed,
				' so the definition keeps its place in the set.
				objNew = mobjXdsSetDom.documentElement.insertBefore(objDom.documentElement, objResult)
				mobjXdsSetDom.documentElement.removeChild(objResult)
				objResult = Nothing
			End If
			' The file time stamp stored here is what CheckSingleXdsFileChanges compares against
			' later.
			objNew.setAttribute("file-time-stamp", rpU.GetFileDateTimeStr(strDestin, False))
			objNew.setAttribute("instance-type", rpSettings.AppSettings.BasicCustomerInstanceType)
			objNew.setAttribute("destination", strDestin)
			objNew.setAttribute("changed", "false")
			' The counter also rises on a reload, so it counts loads rather than distinct
			' definitions.
			mintLoadCnt = mintLoadCnt + 1
			AnyChangeInDraftSet = True
			LoadSingleXDS = True
		End If
	End Function
	Public Sub RefreshTimeStampOfXds(ByRef strDestin As String)
		Dim objXds As IXMLDOMElement
		If mobjXdsSetDom Is Nothing Then Exit Sub 
		' The lookup matches XDS elements only, so action elements are never refreshed here.
		objXds = GetSingleXdsElmByDestin(strDestin)
		If objXds Is Nothing Then Exit Sub 
		objXds.setAttribute("file-time-stamp", rpU.GetFileDateTimeStr(strDestin, False))
		AnyChangeInDraftSet = True
	End Sub
	Private Function CheckXdsDtdFile() As Boolean
		' True only when Dir finds the DTD file in the system folder under its configured name.
		If Dir(rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.FlSystemXdsDtd) = rpSettings.System_Renamed.FlSystemXdsDtd Then CheckXdsDtdFile = True
	End Function
	''' <summary>
	''' Saves one XDS or action to its file through the fit-to-save transform and returns True on
	''' success.
	''' </summary>
	Public Function SaveSingleXDS(ByRef objDefElm As IXMLDOMElement, Optional ByVal strDestin As String = "", Optional ByRef blnAskForPathIfNeed As Boolean = False) As Boolean
		Dim objDom As New DOMDocument60
		Dim objXds As IXMLDOMElement
		Dim strExt As String
		'--
		If objDefElm Is Nothing Or IsDBNull(objDefElm) Then
			mstrErr = rpLang("CDatDesignedXDS", 2, 4, 1, False, "", False)
			Exit Function 
		ElseIf objDefElm.nodeName <> "XDS" And objDefElm.nodeName <> "action" Then
			mstrErr = rpLang("CDatDesignedXDS", 2, 5, 1, False, "", False) & objDefElm.nodeName
			Exit Function 
		End If
		' An explicit strDestin wins; otherwise the element's stored destination is used.
		If strDestin = "" Then strDestin = rpU.GetAttribute(objDefElm, "destination")
		If strDestin = "" Then
			' The file dialog is shown only when no path is known and the caller allowed asking.
			If blnAskForPathIfNeed Then strDestin = frmMain.ChooseFile(rpLang("CDatDesignedXDS", 2, 6, 2, False, "", False), rpSettings.AppSettings.BasicReplicFoldersAppSyst, "", "definitions (*.xds)|*.xds|XML files (*.xml)|*.xml|all files (*.*)|*.*", True)
		End If
		If strDestin = "" Then
			mstrErr = rpLang("CDatDesignedXDS", 2, 7, 1, False, "", False)
			Exit Function 
		Else
			' The extension follows the node name. C:\a\b for an XDS becomes C:\a\b.xds, while
			' b.XDS is kept as is because Option Compare Text ignores case.
			strExt = IIf(objDefElm.nodeName = "XDS", ".xds", ".mxl")
			If Right(strDestin, 4) <> strExt Then strDestin = strDestin & strExt
		End If
		' The transform is loaded once per object; after a failed load the root stays Nothing, so
		' the next save tries again.
		If mobjFitSave.documentElement Is Nothing Then
			mobjFitSave.Async = False
			If Not mobjFitSave.load(rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfXdsDesigner & "\" & rpSettings.System_Renamed.FlSystemXdsDesignFitToSave) Then
				mstrErr = rpLang("CDatDesignedXDS", 2, 8, 1, False, "", False) & rpSettings.System_Renamed.FlSystemXdsDesignFitToSave & rpLang("CDatDesignedXDS", 2, 8, 2, False, "", False) & vbCrLf & mobjFitSave.parseError.reason
				Exit Function 
			End If
		End If
		'---------
		On Error GoTo SaveError
		' The element is transformed into objDom; a parse error in the result is treated like a
		' runtime error.
		TransformElemToObject(objDefElm, mobjFitSave, objDom)
		If objDom.parseError.errorCode <> 0 Then
			GoTo SaveError
		Else
			On Error GoTo 0
			objXds = objDom.documentElement
			' Bookkeeping attributes used only inside the set are stripped, so the written file
			' does not carry them.
			If Not IsDBNull(objXds.getAttributeNode("file-time-stamp")) Then objXds.removeAttribute("file-time-stamp")
			If Not IsDBNull(objXds.getAttributeNode("instance-type")) Then objXds.removeAttribute("instance-type")
			If Not IsDBNull(objXds.getAttributeNode("destination")) Then objXds.removeAttribute("destination")
			If Not IsDBNull(objXds.getAttributeNode("changed")) Then objXds.removeAttribute("changed")
			' SaveDOM40 returns error text, and an empty string means the file was written.
			mstrErr = rpU.SaveDOM40(objDom, strDestin)
			If mstrErr = "" Then
				' After a successful write, the in-set element gets a fresh time stamp,
				' changed='false' and the final path, so a later save or change check sees it as
				' current.
				objDefElm.setAttribute("file-time-stamp", rpU.GetFileDateTimeStr(strDestin, False))
				objDefElm.setAttribute("instance-type", rpSettings.AppSettings.BasicCustomerInstanceType)
				objDefElm.setAttribute("changed", "false")
				objDefElm.setAttribute("destination", strDestin)
				AnyChangeInDraftSet = True
				SaveSingleXDS = True
			End If
		End If
		Exit Function
SaveError: 
		' The message collects the parser reason and the runtime error text, whichever are
		' present.
		mstrErr = rpLang("CDatDesignedXDS", 2, 9, 1, False, "", False) & vbCrLf
		If objDom.parseError.errorCode <> 0 Then mstrErr = mstrErr & objDom.parseError.reason
		If Err.Number <> 0 Then mstrErr = mstrErr & vbCrLf & Err.Description
		On Error GoTo 0
		' An untyped copy is attempted as plain.xds in the development folder, and the message
		' notes when that copy was written; the function still returns False.
		If SaveNonCorrectXdsFile(objDefElm) Then mstrErr = mstrErr & vbCrLf & rpLang("CDatDesignedXDS", 2, 10, 1, False, "", False)
	End Function
	'---- return destination file is changed 
	Public Function CheckSingleXdsFileChanges() As String
		Dim objXdsList As IXMLDOMNodeList
		Dim objXdsElem As IXMLDOMElement
		
		CheckSingleXdsFileChanges = ""
		objXdsList = mobjXdsSetDom.selectNodes("/*/*[(name()='XDS' or name()='action') and @destination[.!=''] and @file-time-stamp]")
		For	Each objXdsElem In objXdsList
			If rpU.GetFileDateTimeStr(objXdsElem.getAttribute("destination"), False) <> objXdsElem.getAttribute("file-time-stamp") Then
				CheckSingleXdsFileChanges = objXdsElem.getAttribute("destination")
				' The stored stamp is refreshed at once, so each external change is reported only
				' once and one file is reported per call.
				objXdsElem.setAttribute("file-time-stamp", rpU.GetFileDateTimeStr(objXdsElem.getAttribute("destination"), False))
				Exit For
			End If
		Next objXdsElem
	End Function
	Public Function GetSingleXdsElmByDestin(ByRef strDestin As String) As IXMLDOMElement
		GetSingleXdsElmByDestin = Nothing
		If mobjXdsSetDom.documentElement Is Nothing Then Exit Function
		' Same temporary searched-attribute technique as LoadSingleXDS; the match is exact, so the
		' path must use the same form as the stored one.
		mobjXdsSetDom.documentElement.setAttribute("searched", strDestin)
		GetSingleXdsElmByDestin = mobjXdsSetDom.selectSingleNode("/*/XDS[@destination=../@searched]")
		mobjXdsSetDom.documentElement.removeAttribute("searched")
	End Function
	''' <summary>
	''' Writes the transformed definition without the DOCTYPE declaration to plain.xds in the
	''' development folder, returning True when that write succeeds.
	''' </summary>
	Private Function SaveNonCorrectXdsFile(ByRef objDefElm As IXMLDOMElement) As Boolean
		Dim objDom As New DOMDocument60
		Dim objXds As IXMLDOMElement
		Dim objFit As IXMLDOMElement = Nothing
		Dim strDocType As String = ""
		'---------
		On Error GoTo SaveError
		objFit = mobjFitSave.selectSingleNode("/*/*[@method='xml']")
		strDocType = rpU.GetAttribute(objFit, "doctype-system")
		' Removing doctype-system from the xml output element makes the transform produce a
		' document with no DTD reference.
		objFit.removeAttribute("doctype-system")
		TransformElemToObject(objDefElm, mobjFitSave, objDom)
		' The attribute is restored right after the transform so that later normal saves still
		' emit the DOCTYPE; the error path below restores it as well.
		If strDocType <> "" Then objFit.setAttribute("doctype-system", strDocType)
		' A parse error is raised on purpose so the error handler restores the attribute and
		' returns False.
		If objDom.parseError.errorCode <> 0 Then Err.Raise(1, "", objDom.parseError.reason)
		objXds = objDom.documentElement
		If Not IsDBNull(objXds.getAttributeNode("destination")) Then objXds.removeAttribute("destination")
		If Not IsDBNull(objXds.getAttributeNode("changed")) Then objXds.removeAttribute("changed")
		On Error GoTo 0
		If (rpU.SaveDOM40(objDom, rpSettings.ConfigVer.FoldersDevelopment & "\plain.xds")) <> "" Then Exit Function 
		SaveNonCorrectXdsFile = True
		Exit Function
SaveError: 
		If Not objFit Is Nothing AndAlso strDocType <> "" Then objFit.setAttribute("doctype-system", strDocType)
		On Error GoTo 0
	End Function
	''' <summary>
	''' Saves XDS elements only, never actions. The first failed save ends the loop, leaving the
	''' rest unsaved and the draft file in place.
	''' </summary>
	Public Function SaveAllXDS(Optional ByRef blnOnlyChanged As Boolean = False, Optional ByRef blnRemoveDraftFile As Boolean = False, Optional ByRef blnAskForPathIfNeed As Boolean = False) As Boolean
		Dim objXdsList As IXMLDOMNodeList
		Dim objXdsElem As IXMLDOMElement
		Dim blnSave As Boolean
		
		objXdsList = mobjXdsSetDom.selectNodes("/designer-set/XDS")
		For	Each objXdsElem In objXdsList
			If blnOnlyChanged Then
				blnSave = False
				If rpU.GetAttribute(objXdsElem, "changed") = "true" Then blnSave = True
			Else
				blnSave = True
			End If
			If blnSave Then
				If Not SaveSingleXDS(objXdsElem, "", blnAskForPathIfNeed) Then Exit Function 
			End If
		Next objXdsElem
		' The draft is deleted only after every selected definition saved successfully.
		If blnRemoveDraftFile Then RemoveDraftFile()
		SaveAllXDS = True
	End Function
	''' <summary>
	''' Deletes the draft file if it exists. A failed delete records a message, but the function's
	''' value is left at False.
	''' </summary>
	Public Function RemoveDraftFile() As Boolean
		'---- remove draft file (before overwrite features)
		If ExistDraftFile Then
			On Error GoTo RemoveError
			Kill(DraftFileDestin)
			On Error GoTo 0
		End If
		Return True
RemoveError: 
		mstrErr = rpLang("CDatDesignedXDS", 2, 11, 1, False, "", False) & vbCrLf & DraftFileDestin & Err.Description
		On Error GoTo 0
	End Function
	'----- for backup's functionality
	Public Function RestoreBackupSet(ByVal strFromDestin As String) As Boolean
		Dim strDestin As String
		'--
		strDestin = DraftFileDestin
		mstrErr = ""
		' An empty or missing source returns False with an empty message, since mstrErr was
		' cleared just above.
		If strFromDestin = "" Then Exit Function 
		If rpU.MyDir(strFromDestin, FileAttribute.Normal) = "" Then Exit Function 
		If Not rpU.CopyFile(strFromDestin, strDestin, False) Then
			mstrErr = rpLang("CDatDesignedXDS", 3, 1, 1, False, "", False)
			Exit Function 
		End If
		Return True
	End Function
	'--------------------------------------------------------------------------
	'-- central routine for saving the available xDesignerSet changes
	'--------------------------------------------------------------------------
	Public Function SaveXDSSetDraft(Optional ByVal blnAsBackUp As Boolean = False, Optional ByVal blnForceSave As Boolean = False) As Boolean
		Dim strDestin As String
		'--
		strDestin = DraftFileDestin
		mstrErr = ""
		If mobjXdsSetDom.documentElement Is Nothing Then Exit Function 
		' A backup gets a name of the form designer-set_BACK-yyyy-MM-dd_HH-mm-ss.xdss next to the
		' draft, so each backup is a separate file.
		If blnAsBackUp Then strDestin = rpU.SubstrBeforeLast(strDestin, ".") & "_BACK-" & Format(Today, "yyyy-MM-dd") & "_" & Format(TimeOfDay, "HH-mm-ss") & ".xdss"
		' An unchanged set is not rewritten, yet the function still returns True because no error
		' text was produced.
		If AnyChangeInDraftSet Or blnAsBackUp Or blnForceSave Then
			' Creates any missing folders on the path before writing.
			rpU.MakeFolderWay(strDestin, False, True)
			mstrErr = rpU.SaveDOM40(mobjXdsSetDom, strDestin)
		End If
		If mstrErr = "" Then
			SaveXDSSetDraft = True
			' A backup leaves the dirty flag set, since the real draft file has still not been
			' written.
			If Not blnAsBackUp Then AnyChangeInDraftSet = False
		End If
	End Function
	'-----------------------------------------------------------
	'-- set DESTINATION and FILETIMESTAMP
	'-----------------------------------------------------------
	Public Sub SetXdsDestination(ByRef objXdsElem As IXMLDOMElement, ByRef strDestin As String)
		If objXdsElem Is Nothing Then Exit Sub 
		' Only XDS elements take a destination here; action elements and Nothing are ignored.
		If objXdsElem.nodeName <> "XDS" Then Exit Sub 
		objXdsElem.setAttribute("destination", strDestin)
	End Sub
	'-----------------------------------------------------------
	'-- set OWNER XDS attribs
	'-----------------------------------------------------------
	Public Function SetOwnerXdsAttribute(ByRef objSegmElm As IXMLDOMNode, ByRef strName As String, ByRef strValue As String) As Boolean
		Dim objXDS As IXMLDOMElement
		'--
		If objSegmElm Is Nothing Or strName = "" Or strValue = "" Then
			mstrErr = rpLang("CDatDesignedXDS", 3, 2, 1, False, "", False)
			Exit Function 
		End If
		' Finds the closest enclosing XDS, or the node itself when it is one; an action has no XDS
		' ancestor and is refused.
		objXDS = objSegmElm.selectSingleNode("ancestor-or-self::XDS")
		If objXDS Is Nothing Then
			mstrErr = rpLang("CDatDesignedXDS", 3, 3, 1, False, "", False)
		Else
			objXDS.setAttribute(strName, strValue)
			SetOwnerXdsAttribute = True
		End If
	End Function
	'------------------------------------------------
	'-- get the owneer XDS
	'------------------------------------------------
	Public Function GetOwnerXdsElm(ByRef objSegmElm As IXMLDOMNode) As IXMLDOMElement
		GetOwnerXdsElm = Nothing
		If objSegmElm Is Nothing Then Exit Function 
		' The root is refused; for any other node, the closest enclosing XDS or Nothing is
		' returned.
		If objSegmElm.nodeName = "designer-set" Then Exit Function 
		GetOwnerXdsElm = objSegmElm.selectSingleNode("ancestor-or-self::XDS")
	End Function
	'------------------------------------------------
	'-- next step of the changes
	'------------------------------------------------
	Public Function ChngRedoNextStep() As Boolean
		Dim objChangeStep As IXMLDOMElement
		Dim objTargElm As IXMLDOMElement
		Dim objRefElm As IXMLDOMElement = Nothing
		Dim strType As String
		Dim strAttr As String
		Dim strTarg As String
		Dim intNewUp As Short
		'--
		If ChngUndoMove <= 0 Then Exit Function 
		mobjDoingSibl = Nothing
		' position() counts from 1. With counter 5 and undo-move 2, it picks change 4, the same
		' step as ChngRedoStepElm.
		objChangeStep = mobjChngElm.selectSingleNode("change[position()=" & CStr(ChngCount - ChngUndoMove + 1) & "]")
		If objChangeStep Is Nothing Then Exit Function 
		strType = objChangeStep.getAttribute("type")
		' For add steps the source comes from the stored node copy, so no reference has to
		' resolve.
		If strType <> "add" Then
			objRefElm = mobjXdsSetDom.selectSingleNode(objChangeStep.getAttribute("ref"))
			If objRefElm Is Nothing Then Exit Function 
			mstrChngRef = objChangeStep.getAttribute("ref")
		End If
		strAttr = rpU.GetAttribute(objChangeStep, "attrib")
		strTarg = rpU.GetAttribute(objChangeStep, "target")
		' upa holds the one-based position the node had after the change was made, and it is used
		' to put it back there.
		intNewUp = rpU.ConvertToInt(rpU.GetAttribute(objChangeStep, "upa"))
		Select Case strType
			Case "text"
				If strAttr = "" Then
					objRefElm.text = objChangeStep.getAttribute("value")
				Else
					objRefElm.setAttribute(strAttr, objChangeStep.getAttribute("value"))
				End If
				ChngIncrementSgmCounter(objRefElm)
			Case "move", "copy"
				' For element steps, target names the moved node itself, so its parent is found by
				' dropping the last step; for attribute steps, target is the owner element.
				objTargElm = mobjXdsSetDom.selectSingleNode(IIf(strAttr = "", rpU.RemoveLastStep(strTarg, "/"), strTarg))
				If objTargElm Is Nothing Then Exit Function 
				If strAttr = "" Then
					' A copy clones the source deep; a move passes the node itself, and
					' appendChild takes it out of its old parent.
					If strType = "copy" Then objRefElm = objRefElm.cloneNode(True)
					objRefElm = objTargElm.appendChild(objRefElm)
					If intNewUp > 0 Then
						' The node lands at position upa among all element children. For example,
						' with upa 2 and four children after the append, it is inserted before the
						' second one and becomes the second.
						If objTargElm.selectNodes("./*").length > intNewUp Then
							objTargElm.insertBefore(objRefElm, objTargElm.selectNodes("./*").item(intNewUp - 1))
						End If
					Else
						' Without upa, the index comes from the last step of the target. For
						' ...field[3], the last five characters give 3, and the node becomes the
						' third field if at least three others exist. Only the final five
						' characters are read, so at most three digits fit.
						If objTargElm.selectNodes(objRefElm.nodeName).length > rpU.ConvertToInt(rpU.SubstrAfter(rpU.SubstrBefore(Right(strTarg, 5), "]"), "[")) Then
							objTargElm.insertBefore(objRefElm, objTargElm.selectNodes(objRefElm.nodeName).item(rpU.ConvertToInt(rpU.SubstrAfter(rpU.SubstrBefore(Right(strTarg, 5), "]"), "[")) - 1))
						End If
					End If
				Else
					objTargElm.setAttribute(strAttr, rpU.GetAttribute(objRefElm, strAttr))
					' A move takes the attribute off the source after copying its value; a copy
					' leaves it there.
					If strType = "move" And Not IsDBNull(objRefElm.getAttributeNode(strAttr)) Then objRefElm.removeAttribute(strAttr)
				End If
				' The step's target becomes the changed reference, so callers refresh the node
				' where the result now is.
				mstrChngRef = objChangeStep.getAttribute("target")
				ChngIncrementSgmCounter(objTargElm)
			Case "add"
				objTargElm = mobjXdsSetDom.selectSingleNode(IIf(strAttr = "", rpU.RemoveLastStep(strTarg, "/"), strTarg))
				If objTargElm Is Nothing Then Exit Function 
				If strAttr = "" Then
					' The stored copy is cloned again so that the change record keeps its own copy
					' for later undo and redo.
					objRefElm = objChangeStep.selectSingleNode("node/*")
					If objRefElm Is Nothing Then Exit Function 
					objRefElm = objTargElm.appendChild(objRefElm.cloneNode(True))
					If intNewUp > 0 Then
						If objTargElm.selectNodes("./*").length > intNewUp Then
							objTargElm.insertBefore(objRefElm, objTargElm.selectNodes("./*").item(intNewUp - 1))
						End If
					Else
						If objTargElm.selectNodes(objRefElm.nodeName).length > rpU.ConvertToInt(rpU.SubstrAfter(rpU.SubstrBefore(Right(strTarg, 5), "]"), "[")) Then
							objTargElm.insertBefore(objRefElm, objTargElm.selectNodes(objRefElm.nodeName).item(rpU.ConvertToInt(rpU.SubstrAfter(rpU.SubstrBefore(Right(strTarg, 5), "]"), "[")) - 1))
						End If
					End If
				Else
					objTargElm.setAttribute(strAttr, objChangeStep.getAttribute("value"))
				End If
				mstrChngRef = objChangeStep.getAttribute("target")
				ChngIncrementSgmCounter(objTargElm)
			Case "remove"
				'--- create the root element with siblings
				mobjDoingSibl = IIf(strAttr = "", objRefElm.nextSibling, objRefElm)
				If mobjDoingSibl Is Nothing Then mobjDoingSibl = objRefElm.previousSibling
				' The parent's counter is raised before the removal, because the removed node
				' cannot be reached afterwards.
				ChngIncrementSgmCounter(objRefElm.parentNode)
				If strAttr = "" Then objRefElm.parentNode.removeChild(objRefElm)
				If strAttr <> "" Then If Not IsDBNull(objRefElm.getAttributeNode(strAttr)) Then objRefElm.removeAttribute(strAttr)
			Case Else
				Exit Function 
		End Select
		' One fewer step is undone, so the redo pointer moves forward by one.
		ChngUndoMove = ChngUndoMove - 1
		AnyChangeInDraftSet = True
		ChngRedoNextStep = True
	End Function
	'-----------------------------------------------------------
	'-- previous step of the changes
	'-----------------------------------------------------------
	Public Function ChngUndoPrevStep() As Boolean
		Dim objChangeStep As IXMLDOMElement
		Dim objRefElm As IXMLDOMElement
		Dim objTargElm As IXMLDOMElement
		Dim strType As String
		Dim strAttr As String
		Dim strRef As String
		Dim strTarg As String
		Dim intNewUp As Short
		Dim intCntChanges As Integer
		'--
		intCntChanges = ChngCount
		'-- reset the member of assigned sibling to be created as root element with children
		'-- new root element is created only if the property DoingSibling is assigned at the end of this func.
		mobjDoingSibl = Nothing
		If intCntChanges - ChngUndoMove <= 0 Then Exit Function 
		' Together with the test above, this means at least one applied step must exist.
		If intCntChanges <= 0 Then Exit Function 
		' With counter 5 and undo-move 2, it picks change 3, the latest applied step.
		objChangeStep = mobjChngElm.selectSingleNode("change[position()=" & CStr(intCntChanges - ChngUndoMove) & "]")
		If objChangeStep Is Nothing Then Exit Function 
		strType = objChangeStep.getAttribute("type")
		strAttr = rpU.GetAttribute(objChangeStep, "attrib")
		strTarg = rpU.GetAttribute(objChangeStep, "target")
		strRef = rpU.GetAttribute(objChangeStep, "ref")
		mstrChngRef = strRef
		' upb holds the position the node had before the change, and it is used to put the node
		' back where it was.
		intNewUp = rpU.ConvertToInt(rpU.GetAttribute(objChangeStep, "upb"))
		Select Case strType
			Case "text"
				objRefElm = mobjXdsSetDom.selectSingleNode(strRef)
				If objRefElm Is Nothing Then Exit Function 
				If strAttr = "" Then
					objRefElm.text = objChangeStep.getAttribute("before")
				Else
					objRefElm.setAttribute(strAttr, objChangeStep.getAttribute("before"))
				End If
				ChngDecrementSgmCounter(objRefElm)
			Case "move"
				' Undoing a move takes the node now at target and returns it to the parent of the
				' original reference, or to the referenced element when the step is for an
				' attribute.
				objRefElm = mobjXdsSetDom.selectSingleNode(IIf(strAttr = "", rpU.RemoveLastStep(strRef, "/"), strRef))
				objTargElm = mobjXdsSetDom.selectSingleNode(strTarg)
				If objRefElm Is Nothing Or objTargElm Is Nothing Then Exit Function 
				If strAttr = "" Then
					objTargElm = objRefElm.appendChild(objTargElm)
					If intNewUp > 0 Then
						If objRefElm.selectNodes("./*").length > intNewUp Then
							objRefElm.insertBefore(objTargElm, objRefElm.selectNodes("./*").item(intNewUp - 1))
						End If
					Else
						' Same index rule as redo: the last bracketed index in the original
						' reference, read from its last five characters, decides the position when
						' upb is absent.
						If objRefElm.selectNodes(objTargElm.nodeName).length > rpU.ConvertToInt(rpU.SubstrAfter(rpU.SubstrBefore(Right(strRef, 5), "]"), "[")) Then
							objRefElm.insertBefore(objTargElm, objRefElm.selectNodes(objTargElm.nodeName).item(rpU.ConvertToInt(rpU.SubstrAfter(rpU.SubstrBefore(Right(strRef, 5), "]"), "[")) - 1))
						End If
					End If
				Else
					objRefElm.setAttribute(strAttr, rpU.GetAttribute(objTargElm, strAttr))
					If Not IsDBNull(objTargElm.getAttributeNode(strAttr)) Then objTargElm.removeAttribute(strAttr)
				End If
				ChngDecrementSgmCounter(objTargElm)
			Case "copy", "add"
				' Undoing a copy or add removes what was created at the target.
				objTargElm = mobjXdsSetDom.selectSingleNode(strTarg)
				If objTargElm Is Nothing Then Exit Function 
				' The neighbour is recorded before removal for DoingSibling, using the same
				' sibling order as redo's remove case.
				mobjDoingSibl = IIf(strAttr = "", objTargElm.nextSibling, objTargElm) ' to convert in a root element
				If mobjDoingSibl Is Nothing Then mobjDoingSibl = objTargElm.previousSibling
				' The parent's counter is lowered before the node is detached, while the parent is
				' still reachable from it.
				ChngDecrementSgmCounter(objTargElm.parentNode)
				If strAttr = "" Then objTargElm.parentNode.removeChild(objTargElm)
				If strAttr <> "" Then If Not IsDBNull(objTargElm.getAttributeNode(strAttr)) Then objTargElm.removeAttribute(strAttr)
				' if the object will be created as root element these assignation
				' it will be substituted for next new set (DoingSibling), if
				' not the object remove from tree and change deleted
				mstrChngRef = rpU.RemoveLastStep(strTarg, "/")
			Case "remove"
				' Undoing a remove puts a clone of the stored node back under the parent of the
				' original reference, or restores the attribute value on the referenced element.
				objRefElm = mobjXdsSetDom.selectSingleNode(IIf(strAttr = "", rpU.RemoveLastStep(strRef, "/"), strRef))
				If objRefElm Is Nothing Then Exit Function 
				ChngDecrementSgmCounter(objRefElm)
				If strAttr = "" Then
					objTargElm = objChangeStep.selectSingleNode("node/*")
					If objTargElm Is Nothing Then Exit Function 
					objTargElm = objRefElm.appendChild(objTargElm.cloneNode(True))
					If intNewUp > 0 Then
						If objRefElm.selectNodes("./*").length > intNewUp Then
							objRefElm.insertBefore(objTargElm, objRefElm.selectNodes("./*").item(intNewUp - 1))
						End If
					Else
						If objRefElm.selectNodes(objTargElm.nodeName).length > rpU.ConvertToInt(rpU.SubstrAfter(rpU.SubstrBefore(Right(strRef, 5), "]"), "[")) Then
							objRefElm.insertBefore(objTargElm, objRefElm.selectNodes(objTargElm.nodeName).item(rpU.ConvertToInt(rpU.SubstrAfter(rpU.SubstrBefore(Right(strRef, 5), "]"), "[")) - 1))
						End If
					End If
				Else
					objRefElm.setAttribute(strAttr, objChangeStep.getAttribute("value"))
				End If
			Case Else
				Exit Function 
		End Select
		ChngUndoMove = ChngUndoMove + 1
		AnyChangeInDraftSet = True
		ChngUndoPrevStep = True
	End Function
	'-----------------------------------------------------------
	'-- register a new step of the changes
	'-- if exist already redo steps (undo-move > 0), they are gone
	'-----------------------------------------------------------
	Public Function ChngAddAStepElm(ByRef strType As String, ByRef objNode As IXMLDOMNode, Optional ByRef strBefore As String = "", Optional ByRef strOrigRef As String = "", Optional ByRef intBeforePos As Short = 0, Optional ByRef intAfterPos As Short = 0) As Boolean
		Dim objChangeStep As IXMLDOMElement
		Dim objCommElm As IXMLDOMElement
		Dim objRefElm As IXMLDOMElement
		Dim strAttr As String = ""
		Dim strRef As String
		'--
		mstrErr = rpLang("CDatDesignedXDS", 3, 4, 1, False, "", False)
		If objNode Is Nothing Or mobjChngElm Is Nothing Then Exit Function 
		AnyChangeInDraftSet = True
		Select Case objNode.nodeType
			Case DOMNodeType.NODE_ELEMENT
				' The node is stored by an index-based path from rpU.GetNodeIndexRef, which later
				' XPath lookups resolve back to the node.
				strRef = rpU.GetNodeIndexRef(objNode)
			Case DOMNodeType.NODE_ATTRIBUTE
				' Attributes are referenced through their owner element, with the attribute name
				' kept separately in attrib.
				objCommElm = rpU.GetParentElement(objNode)
				strRef = rpU.GetNodeIndexRef(objCommElm)
				strAttr = objNode.nodeName
			Case Else
				mstrErr = rpLang("CDatDesignedXDS", 3, 5, 1, False, "", False)
				Exit Function 
		End Select
		If strRef = "" Or strType = "" Then Exit Function 
		mstrErr = ""
		'-- save steps running in reverse
		If strType = "text" Then
			' An edit that leaves the text as it was is not recorded, but it still counts as
			' success.
			If objNode.text = strBefore Then
				ChngAddAStepElm = True
				Exit Function 
			End If
			If Not ClearToRedoChanges() Then Exit Function 
			objChangeStep = mobjChngElm.lastChild
			' Repeated text edits to the same node and attribute merge into the last step, which
			' keeps the first before value and the latest value. Three edits in a row to one field
			' leave one step.
			If (objChangeStep Is Nothing) Or (rpU.GetAttribute(objChangeStep, "type") <> "text") Or (rpU.GetAttribute(objChangeStep, "ref") <> strRef) Or (rpU.GetAttribute(objChangeStep, "attrib") <> strAttr) Then
				objChangeStep = rpU.InsertElm(mobjChngElm, "change", False, Nothing, "", False)
				ChngCount = ChngCount + 1
				objChangeStep.setAttribute("before", strBefore)
				objRefElm = mobjXdsSetDom.selectSingleNode(strRef)
				ChngIncrementSgmCounter(objRefElm)
			End If
			objChangeStep.setAttribute("type", "text")
		Else
			' A move or copy to the same reference and position records nothing and returns False.
			If strOrigRef = strRef And (strType = "copy" Or strType = "move") And (intBeforePos = intAfterPos) Then Exit Function 
			If Not ClearToRedoChanges() Then Exit Function 
			objChangeStep = rpU.InsertElm(mobjChngElm, "change", False, Nothing, "", False)
			ChngCount = ChngCount + 1
			objChangeStep.setAttribute("type", strType)
			' For an element step, the counter is raised on its parent (/..); for an attribute
			' step, on the element itself.
			objRefElm = mobjXdsSetDom.selectSingleNode(strRef & IIf(strAttr = "", "/..", ""))
			ChngIncrementSgmCounter(objRefElm)
		End If
		If strAttr <> "" Then objChangeStep.setAttribute("attrib", strAttr)
		Select Case strType
			Case "text"
				objChangeStep.setAttribute("ref", strRef)
				objChangeStep.setAttribute("value", objNode.text)
				objChangeStep.setAttribute("info", rpLang("CDatDesignedXDS", 3, 6, 1, False, "", False) & objNode.nodeName)
				' Positions mean nothing for text steps. They are zeroed here, and because they
				' are ByRef the caller's variables are zeroed too.
				intBeforePos = 0
				intAfterPos = 0
			Case "move", "copy"
				objChangeStep.setAttribute("ref", strOrigRef)
				objChangeStep.setAttribute("target", strRef)
				objChangeStep.setAttribute("info", IIf(strType = "move", rpLang("CDatDesignedXDS", 3, 7, 1, False, "", False), rpLang("CDatDesignedXDS", 3, 7, 2, False, "", False)) + objNode.nodeName)
			Case "add"
				objChangeStep.setAttribute("target", strRef)
				If strAttr = "" Then
					' A deep copy of the added node is kept under a node child so that redo can
					' insert it again.
					rpU.InsertElm(objChangeStep, "node", False, Nothing, "", False).appendChild(objNode.cloneNode(True))
				Else
					objChangeStep.setAttribute("value", objNode.text)
				End If
				objChangeStep.setAttribute("info", rpLang("CDatDesignedXDS", 3, 8, 1, False, "", False) & objNode.nodeName)
			Case "remove"
				If strAttr = "" Then
					objChangeStep.setAttribute("ref", strOrigRef)
					' A deep copy of the removed element is kept so that undo can rebuild it under
					' the original parent.
					rpU.InsertElm(objChangeStep, "node", False, Nothing, "", False).appendChild(objNode.cloneNode(True))
				Else
					' For attribute removes, the reference is stored with the last step dropped,
					' the value kept separately.
					objChangeStep.setAttribute("ref", rpU.RemoveLastStep(strOrigRef, "/"))
					objChangeStep.setAttribute("value", objNode.text)
				End If
				objChangeStep.setAttribute("info", rpLang("CDatDesignedXDS", 3, 9, 1, False, "", False) & objNode.nodeName)
			Case Else
				' An unknown type removes the step element that was just inserted.
				mobjChngElm.removeChild(objChangeStep)
				mstrErr = rpLang("CDatDesignedXDS", 3, 11, 1, False, "", False) & strType & rpLang("CDatDesignedXDS", 3, 11, 2, False, "", False)
				Exit Function 
		End Select
		' Only positive positions are stored; undo and redo then fall back to the index in the
		' reference path.
		If intBeforePos > 0 Then objChangeStep.setAttribute("upb", CStr(intBeforePos))
		If intAfterPos > 0 Then objChangeStep.setAttribute("upa", CStr(intAfterPos))
		ChngAddAStepElm = True
	End Function
	' eliminate redo options if a new change occurry
	Public Function ClearToRedoChanges() As Boolean
		Dim objChangeNdList As IXMLDOMNodeList
		Dim objChangeElm As IXMLDOMElement
		If ChngUndoMove = 0 Then
			ClearToRedoChanges = True
			Exit Function 
		End If
		' For example, counter 5 and undo-move 2 removes changes 4 and 5.
		objChangeNdList = mobjChngElm.selectNodes("change[position() > " & CStr(ChngCount - ChngUndoMove) & "]")
		For	Each objChangeElm In objChangeNdList
			mobjChngElm.removeChild(objChangeElm)
		Next objChangeElm
		' The counter is recounted from the remaining change elements, which leaves 3 in that
		' example, rather than subtracted.
		ChngCount = mobjChngElm.selectNodes("change").length
		ChngUndoMove = 0
		ClearToRedoChanges = True
	End Function
	'-----------------------------------------------------------
	'-- special Q's 
	'-----------------------------------------------------------
	Public Function SelectSingleNode(ByRef strQuery As String, Optional ByRef blnTreatException As Boolean = False) As IXMLDOMNode
		SelectSingleNode = Nothing
		If strQuery = "" Then Exit Function 
		' With the flag, a malformed query gives Nothing instead of raising an error.
		If blnTreatException Then On Error Resume Next
		SelectSingleNode = mobjXdsSetDom.selectSingleNode(strQuery)
		If blnTreatException Then On Error GoTo 0
	End Function
	Public Function SelectNodes(ByRef strQuery As String, Optional ByRef blnTreatException As Boolean = False) As IXMLDOMNodeList
		'--
		If strQuery = "" Then strQuery = "/xxx"
		If blnTreatException Then On Error Resume Next
		SelectNodes = mobjXdsSetDom.selectNodes(strQuery)
		If blnTreatException Then On Error GoTo 0
	End Function
	'-----------------------------------------------------------
	'-- Utilities
	'-----------------------------------------------------------
	Public Function CreateElement(ByRef strName As String) As IXMLDOMElement
		CreateElement = mobjXdsSetDom.createElement(strName)
	End Function
	Public Function AppendChild(ByRef objNewRootElem As IXMLDOMElement) As IXMLDOMElement
		AppendChild = mobjXdsSetDom.appendChild(objNewRootElem)
	End Function
	'-- Gets the 1st matching property element
	Public Function GetSchemaElm(ByRef strName As String) As IXMLDOMElement
		' Looks in every third-level element of the schema for the first one whose element name
		' equals strName. The name is quoted in the XPath, so a name containing an apostrophe
		' would break the query.
		GetSchemaElm = rpSettings.SchemaDsgDocumentElem.selectSingleNode("/*/*/*[name()='" & strName & "']")
	End Function
	Public Function GetSchemaNdLst(ByRef strXPcond As String) As IXMLDOMNodeList
		On Error Resume Next
		' strXPcond is ByRef, so the caller's string gains the brackets; a malformed condition
		' yields Nothing with no error.
		If strXPcond <> "" Then strXPcond = "[" & strXPcond & "]"
		GetSchemaNdLst = rpSettings.SchemaDsgDocumentElem.selectNodes("/*/*/*" & strXPcond)
		On Error GoTo 0
	End Function
	Public Function GetSubstrctureElm(ByRef strName As String) As IXMLDOMElement
		GetSubstrctureElm = rpSettings.SchemaDsgDocumentElem.selectSingleNode("/*/substructures/*[name()='" & strName & "']")
	End Function
	Public Function GetPropertyElm(ByRef strName As String, Optional ByRef strPartName As String = "") As IXMLDOMElement
		GetPropertyElm = rpSettings.SchemaDsgDocumentElem.selectSingleNode("/*/properties/*[name()='" & strName & "']")
		If GetPropertyElm Is Nothing Or strPartName = "" Then Exit Function 
		' With a part name, it returns the first part element that has a content attribute,
		' instead of the property itself.
		GetPropertyElm = GetPropertyElm.selectSingleNode("parts/*[@content and name()='" & strPartName & "']")
	End Function
	Public Function GetSchemaComment(ByRef strName As String) As String
		GetSchemaComment = rpU.GetAttribute(GetSchemaElm(strName), "comment")
	End Function
	''' <summary>
	''' Climbs from the element to the nearest ancestor whose schema entry is not marked
	''' navig-denied='true'; an element that is not denied returns itself.
	''' </summary>
	Public Function GetNavigableElem(ByRef objRefElm As IXMLDOMElement) As IXMLDOMElement
		GetNavigableElem = Nothing
		If objRefElm Is Nothing Then Exit Function 
		GetNavigableElem = objRefElm
		Do While rpU.GetAttribute(GetSchemaElm(GetNavigableElem.nodeName), "navig-denied") = "true"
			GetNavigableElem = GetNavigableElem.parentNode
		Loop
	End Function
	''' <summary>
	''' Lowers the x-chngs counter on the nearest navigable element. For example, a count of 1 is
	''' written as 0 and then removed, so an element with no pending changes carries no counter.
	''' </summary>
	Public Sub ChngDecrementSgmCounter(ByRef objRefElm As IXMLDOMElement)
		Dim objNavigElem As IXMLDOMElement
		Dim intCNavChgn As Short
		'--
		If objRefElm Is Nothing Then Exit Sub 
		objNavigElem = GetNavigableElem(objRefElm)
		If objNavigElem Is Nothing Then Exit Sub 
		intCNavChgn = rpU.ConvertToInt(rpU.GetAttribute(objNavigElem, "x-chngs"))
		objNavigElem.setAttribute("x-chngs", CStr(intCNavChgn - 1))
		If intCNavChgn <= 1 Then objNavigElem.removeAttribute("x-chngs")
	End Sub
	''' <summary>
	''' Raises the same counter that undo lowers, so editing views can mark navigable elements that
	''' have pending changes.
	''' </summary>
	Public Sub ChngIncrementSgmCounter(ByRef objRefElm As IXMLDOMElement)
		Dim objNavigElem As IXMLDOMElement
		'--
		If objRefElm Is Nothing Then Exit Sub 
		objNavigElem = GetNavigableElem(objRefElm)
		If objNavigElem Is Nothing Then Exit Sub 
		objNavigElem.setAttribute("x-chngs", CStr(rpU.ConvertToInt(rpU.GetAttribute(objNavigElem, "x-chngs")) + 1))
	End Sub
	Public Function RemoveSingleXDS(ByRef objXdsElm As IXMLDOMElement) As Boolean
		Dim intNdIndexDgts As Short
		Dim intIndex As Integer
		'--
		mstrErr = rpLang("CDatDesignedXDS", 3, 12, 1, False, "", False)
		If objXdsElm Is Nothing Then Exit Function 
		If objXdsElm.nodeName <> "XDS" Then Exit Function 
		mstrErr = ""
		intIndex = rpU.GetElementIndex(objXdsElm, True)
		intNdIndexDgts = 19 + Len(CStr(intIndex))
		' The element is detached from the set with no change step recorded, so this removal
		' cannot be undone through the changes log.
		objXdsElm.parentNode.removeChild(objXdsElm)
		AnyChangeInDraftSet = True
		RemoveSingleXDS = True
	End Function
	''' <summary>
	''' Returns a clone of the x_common area for an alias, creating it through CdatXML on first
	''' request and caching the original in mobjXCList.
	''' </summary>
	Public Function GetXCAreaElmByAType(ByRef strAppAlias As String) As IXMLDOMElement
		Dim objNewDom As CdatXML
		'--
		GetXCAreaElmByAType = Nothing
		If mobjXCList.documentElement Is Nothing Then Exit Function 
		' The alias is quoted in the XPath, so an alias containing an apostrophe would break the
		' lookup.
		GetXCAreaElmByAType = mobjXCList.documentElement.selectSingleNode("area[@name='x_common' and @at='" & strAppAlias & "']")
		If GetXCAreaElmByAType Is Nothing Then
			objNewDom = New CdatXML
			If Not objNewDom.SetAsNew("sh-x-common", "", "", 0, strAppAlias, False) Then Exit Function 
			If objNewDom.DocumentElement Is Nothing Then Exit Function 
			GetXCAreaElmByAType = mobjXCList.documentElement.appendChild(objNewDom.DocumentElement)
			GetXCAreaElmByAType.setAttribute("at", strAppAlias)
		End If
		' A deep clone is returned so that edits by the caller never change the cached copy.
		GetXCAreaElmByAType = GetXCAreaElmByAType.cloneNode(True)
	End Function
	Public Sub ClearError()
		mstrErr = ""
	End Sub
	Private Sub Class_Initialize_Renamed()
		' Turning Async off makes load and loadXML finish before returning, so each load result
		' shows success right away.
		mobjXdsSetDom.Async = False
		mobjSettsDom.Async = False
		mobjXCList.Async = False
		mobjHelpDom.Async = False
		mobjHelpStl.Async = False
		mobjDefsStl.Async = False
		mobjDefAStl.Async = False
		' XPath selection is needed for the position(), name() and contains() expressions used
		' throughout the class.
		mobjXdsSetDom.setProperty("SelectionLanguage", "XPath")
		mobjSettsDom.setProperty("SelectionLanguage", "XPath")
		mobjHelpDom.setProperty("SelectionLanguage", "XPath")
		mobjHelpStl.setProperty("SelectionLanguage", "XPath")
		mobjDefsStl.setProperty("SelectionLanguage", "XPath")
		mobjDefAStl.setProperty("SelectionLanguage", "XPath")
		mobjFitSave.setProperty("SelectionLanguage", "XPath")
		mobjXCList.setProperty("SelectionLanguage", "XPath")
		' Starts the cache with an empty xc-list root, which GetXCAreaElmByAType requires before
		' it does anything.
		mobjXCList.loadXML("<?xml version='1.0' encoding='utf-8'?><xc-list/>")
	End Sub
	Public Sub New()
		MyBase.New()
		' All documents are created before Class_Initialize_Renamed runs, because it configures
		' each of them except the roles document.
		mobjXdsSetDom = New DOMDocument60
		mobjSettsDom = New DOMDocument60
		mobjRolesDom = New DOMDocument60
		mobjHelpDom = New DOMDocument60
		mobjHelpStl = New DOMDocument60
		mobjDefsStl = New DOMDocument60
		mobjDefAStl = New DOMDocument60
		mobjFitSave = New DOMDocument60
		mobjXCList = New DOMDocument60
		mblnDfsStlLoaded = False
		mblnDfAStlLoaded = False
		mblnSetnsLoaded = False
		mblnRolesLoaded = False
		Class_Initialize_Renamed()
	End Sub
End Class
