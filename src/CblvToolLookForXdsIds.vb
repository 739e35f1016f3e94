' Searches stored setting documents, one for each row returned by a SQL query, for given id
' strings or an XPath filter, and writes the matches to an XML file; with an empty id list it
' instead merges every document into one tree of counts. LookForXdsIds reads the task inputs,
' builds the query and an empty result DOM, and saves that DOM once to test the target path. It
' then calls LookForInOneTab for each row, which either hands the document to the recursive
' CollectOneNode or appends table, id and occurre elements. The result DOM, the id array, the mode
' flags and the counters are fields shared by these calls, and the flags and counters are reset at
' the start of each run.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports VB = Microsoft.VisualBasic
Imports MSXML2
''' <summary>
''' Tool plugged into the host through _CblvToolCLASS. Most interface members are no-ops that report
''' success, and the real work starts from RunToolMainDriver or the "look-for-xds-ids" command.
''' </summary>
Class CblvToolLookForXdsIds
	Implements _CblvToolCLASS
	
	''' <summary>
	''' Result tree: a found-ids root in search mode, or a table root in collect mode. It is created
	''' in New and reloaded by every run.
	''' </summary>
	Private mobjResDom As DOMDocument60
	
	Private mblnSearchTextsToo As Boolean
	''' <summary>
	''' True only when the raw id-list input equals "*". Then the XPath filter alone selects nodes.
	''' </summary>
	Private mblnXPathOnlyMode As Boolean
	
	Private mobjError As CError
	
	Private mobjTemp As CdatTlsXML
	
	''' <summary>
	''' Counts table/id pairs that had at least one match, so one table matching two ids adds 2.
	''' </summary>
	Private mlngTabCounter As Integer
	''' <summary>
	''' Total number of matched nodes across all tables and ids.
	''' </summary>
	Private mlngIdCounter As Integer
	Private mblnBackMtch As Boolean
	''' <summary>
	''' Collect mode, chosen when the id list is empty after quotes are removed.
	''' </summary>
	Private mblnColect As Boolean
	Private mstrXPath As String
	Private mstrIds() As String
	Private mstrRoot As String
	
	Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
		OpenToolDriver = True
	End Function
	
	Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
		OpenTaskDriver = True
	End Function
	
	Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
	End Sub
	
	Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
	End Sub
	
	Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
		RunToolMainDriver = LookForXdsIds()
	End Function
	
	''' <summary>
	''' Only the "look-for-xds-ids" command runs the search. If it fails, mobjError is shown and
	''' False is returned, while any other input returns True.
	''' </summary>
	Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
		If strInputType = "command" And strInputName = "look-for-xds-ids" Then
			If Not LookForXdsIds() Then
				Call ftTransfer.fTools.ShowPossibleError(mobjError)
				Exit Function
			End If
		End If
		InputDriver = True
	End Function
	
	Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
		CloseToolDriver = True
	End Function
	
	Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
		CloseTaskDriver = True
	End Function
	
	Public Function AddTaskDriver(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.AddTaskDriver
		AddTaskDriver = True
	End Function
	
	Public Function DuplicateTaskRequest(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.DuplicateTaskRequest
		DuplicateTaskRequest = True
	End Function
	
	Public Function RemoveTaskDriver() As Boolean Implements _CblvToolCLASS.RemoveTaskDriver
		RemoveTaskDriver = True
	End Function
	
	Private ReadOnly Property _CblvToolCLASS_Error_Renamed() As CError Implements _CblvToolCLASS.Error_Renamed
		Get
			_CblvToolCLASS_Error_Renamed = mobjError
		End Get
	End Property
	Public ReadOnly Property Settings() As CdatTlsXML Implements _CblvToolCLASS.Settings
		Get
			Settings = Nothing
		End Get
	End Property
	
	Private ReadOnly Property Uts() As CToolUtilities
		Get
			Uts = ftTransfer.fTools.Utils
		End Get
	End Property
	
	Public ReadOnly Property Error_Renamed() As CError
		Get
			Error_Renamed = mobjError
		End Get
	End Property
	
	Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
		GetToolSetting = ""
	End Function
	
	'set settings and perform the action
	Public Function LookForXdsIds() As Boolean
		Dim objXdsIds As IXMLDOMNodeList
		Dim objCurId As IXMLDOMElement
		
		Dim strSelectionSql As String
		
		Dim strError As String
		Dim i As Short
		Dim MAXi As Short
		
		' Stores the current task inputs first; if that fails, the function ends with its default
		' False.
		If Not ftTransfer.fTools.data.Settings.ActualToolTaskSave() Then Exit Function
		
		' Option Compare Text makes this comparison case-insensitive, so "True" also enables
		' backups.
		mblnBackMtch = InpValue("backup-found") = "true"
		mblnColect = False
		
		'root type
		mstrRoot = VB.Trim(InpValue("root-type"))
		
		'selection sql code
		strSelectionSql = VB.Trim(InpValue("select"))
		
		mlngTabCounter = 0
		mlngIdCounter = 0
		If strSelectionSql = "" Then
			' Default query when none is given. The aliases id and lbl, and pdk, become attributes
			' of each row node read at the loop below. For root "user" the table is xiusr and the
			' only filter is xc_del = 0.
			strSelectionSql = "SELECT DISTINCT pdk, gnrl_atid as 'id', gnrl_dsplbl as 'lbl' FROM dbo." & IIf(mstrRoot = "user", "xiusr", "xishd") & "-!- as tab WHERE xc_del = 0"
			' Adds a root filter. "user" adds none, "brimeria" restricts to corporate or public
			' rows with accs_oncmx=1, and any other root, e.g. "news", adds gnrl_rttp='news' with
			' its single quotes doubled.
			strSelectionSql = strSelectionSql & IIf(mstrRoot = "user", "", IIf(mstrRoot = "brimeria", " AND accs_oncmx=1 AND (gnrl_rttp='corporate' OR gnrl_rttp='public')", " AND gnrl_rttp='" & Replace(mstrRoot, "'", "''") & "'"))
		End If
		
		
		'xpath filter
		mstrXPath = VB.Trim(InpValue("xpath-filter"))
		
		'loads empty result tree
		mobjResDom.async = False
		' An empty id list starts collect mode, but only after the user confirms with OK.
		If VB.Trim(Replace(InpValue("id-list"), "'", "")) = "" Then
			If MsgBox(ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 1, 1, False) & vbCrLf & vbCrLf & ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 1, 2, False), MsgBoxStyle.OkCancel, RpTransfer.rpData.Caption) <> MsgBoxResult.Ok Then Exit Function
			Call mobjResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><table xmlns:i='http://www.alvaro.com/intranet'/>")
			' Registers the i prefix for XPath selections on this DOM.
			Call mobjResDom.setProperty("SelectionNamespaces", "xmlns:i='" & RpTransfer.rpData.NsIntra & "'")
			Call mobjResDom.setProperty("SelectionLanguage", "XPath")
			mblnColect = True
		Else
			' "*" means XPath-only search, which has no condition without a filter, so it is
			' refused.
			If VB.Trim(Replace(InpValue("id-list"), "'", "")) = "*" And mstrXPath = "" Then
				Call MsgBox(ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 2, 2, False), MsgBoxStyle.OkOnly, RpTransfer.rpData.Caption)
				Exit Function
			End If
			Call mobjResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><found-ids/>")
			
			' Quotes are stripped so the ids can sit inside single-quoted XPath literals. For
			' example "'a1', b2" becomes "a1" and "b2" after trimming.
			mstrIds = Split(Replace(InpValue("id-list"), "'", ""), ",")
			MAXi = UBound(mstrIds)
			For i = 0 To MAXi
				mstrIds(i) = Trim(mstrIds(i))
			Next 
		End If
		
		' The empty result is saved at once, so a bad target path fails before the long search
		' begins.
		If VB.Trim(InpValue("target-file")) = "" Then
			Call ftTransfer.alert(ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 2, 1, False))
			Exit Function
		Else
			strError = RpTransfer.rpU.SaveDOM(mobjResDom, VB.Trim(InpValue("target-file")), False)
			
		End If
		If strError <> "" Then
			Call ftTransfer.alert(ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 3, 1, False) & strError & ").")
			Exit Function
		End If
		
		'add the task header
		Call ftTransfer.fTools.data.Settings.ActualToolTaskSave()
		' The query below needs a logged-in client.
		If Not ftTransfer.fTools.ServerLogin() Then Exit Function
		Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 4, 1, False), False)
		objXdsIds = ftTransfer.fTools.Client.GetFxnSqlQryResultNdLst(strSelectionSql, "id-list", True, False)
		If HasTheClientError(ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 5, 1, False)) Then Exit Function
		
		mblnSearchTextsToo = IIf(InpValue("search-texts-too") = "true", True, False)
		mblnXPathOnlyMode = IIf(InpValue("id-list") = "*", True, False)
		Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 6, 1, False) & objXdsIds.length, False)
		
		Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 7, 1, False), False)
		' A False from any table stops the run, leaving the target file holding only the empty
		' tree saved earlier.
		For	Each objCurId In objXdsIds
			If Not LookForInOneTab(RpTransfer.rpU.GetAttribute(objCurId, "id"), RpTransfer.rpU.GetAttribute(objCurId, "lbl"), RpTransfer.rpU.GetAttribute(objCurId, "pdk")) Then Exit Function
		Next objCurId
		
		'completion message
		Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 8, 1, False), False)
		
		'XML file save
		strError = RpTransfer.rpU.SaveDOM(mobjResDom, VB.Trim(InpValue("target-file")), False)
		' This second save overwrites the empty file with the filled result.
		If strError <> "" Then
			Call ftTransfer.alert(ftTransfer.ftLang("CblvToolLookForXdsIds", 1, 9, 1, False) & strError & ").")
			Exit Function
		End If
		
		Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 1, 1, False) & mlngTabCounter & ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 1, 2, False) & mlngIdCounter, False)
		Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 2, 1, False) & VB.Trim(InpValue("target-file")), False)
		
		LookForXdsIds = True
		
	End Function
	
	''' <summary>
	''' Fetches one setting document into objTabRes and either collects it or searches it for each
	''' id. A client error returns False and stops the whole run, while a missing setting is logged
	''' and returns True so the run continues.
	''' </summary>
	Private Function LookForInOneTab(ByRef strId As String, Optional ByRef strLabel As String = "", Optional ByVal strPdk As String = "") As Boolean
		Dim objSett As IXMLDOMElement
		Dim objTot, objNodeOcc As IXMLDOMElement
		Dim objResultTgt As IXMLDOMElement
		Dim objTotNodes, objNodeOccNodes As IXMLDOMNodeList
		
		Dim blnTabResSaved As Boolean
		Dim objTabRes As New CdatTlsXML
		Dim strUserId As String = ""
		Dim strShDom As String = ""
		Dim strSqWhere As String = ""
		
		Dim strTab As String
		
		Dim idx As Short
		Dim ind As Short
		Dim indAttr As Short
		
		If InpValue("user-id") = "true" Then
			strUserId = ftTransfer.fTools.Client.UserNo
		End If
		
		' A brimeria root reads "brimeria.page" settings. Every other root reads "<root>-table".
		objSett = ftTransfer.fTools.Client.GetSetting_Renamed(mstrRoot & IIf(mstrRoot = "brimeria", ".page", "-table"), strId, mstrRoot <> "user", strUserId, True, objTabRes.DOM, False)
		
		If HasTheClientError() Then
			Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 3, 1, False) & strId & ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 3, 2, False), True)
		ElseIf objSett Is Nothing Then 
			Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 4, 1, False) & strId & ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 4, 2, False), True)
			LookForInOneTab = True
		Else
			' Collect mode merges only the first table element found at any depth in the setting.
			If mblnColect Then
				Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 6, 1, False) & strId, False)
				Call CollectOneNode(mobjResDom.documentElement, objSett.selectSingleNode(".//table[1]"), strId)
			Else
				For idx = 0 To UBound(mstrIds)
					If mstrIds(idx) <> "" Then
						
						' strShDom keeps its value for later ids in this call, as it is only ever
						' set here.
						If mblnSearchTextsToo And Not mblnXPathOnlyMode Then
							strShDom = " or contains(., '" & mstrIds(idx) & "')"
						End If
						
						If Not mblnXPathOnlyMode Then
							' For id "x7" this matches elements whose name contains x7, or any
							' attribute whose name or value contains x7. With search-texts-too it
							' also matches elements whose text contains x7. A user filter is then
							' added with "and".
							strSqWhere = "contains(name(), '" & mstrIds(idx) & "')" & strShDom & " or @*[contains(name(), '" & mstrIds(idx) & "') or contains(., '" & mstrIds(idx) & "')]"
							If mstrXPath <> "" Then
								strSqWhere = "(" & strSqWhere & ") and (" & mstrXPath & ")"
							End If
						Else
							' In XPath-only mode the single "*" entry still drives exactly one
							' pass of the loop.
							strSqWhere = mstrXPath
						End If
						
						Try 
							' Keeps only the deepest matches: elements that match but have no
							' matching descendant. This way an ancestor whose text contains the id
							' through a child is not reported as well.
							objTotNodes = objSett.selectNodes(".//*[(" & strSqWhere & ") and not(.//*[" & strSqWhere & "])]")
						Catch objException As Exception
							
							' A bad expression, usually from the user filter, is logged in full
							' and returns False, which ends the run.
							Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 5, 1, False) & vbCrLf & ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 5, 2, False) & vbCrLf & ".//*[(" & strSqWhere & ") and not(.//*[" & strSqWhere & "])]", True)
							
							LookForInOneTab = False
							Exit Function
						End Try
						
						Call ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 6, 1, False) & strId & IIf(objTotNodes.length = 0, ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 6, 2, False), ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 6, 3, False) & objTotNodes.length & "x."), False)
						
						' The table header element is created only on the first match and is
						' reused for later ids of the same setting.
						If objTotNodes.length > 0 And objResultTgt Is Nothing Then
							objResultTgt = RpTransfer.rpU.InsertElm(mobjResDom.documentElement, "table", False, Nothing, "", False)
							Call objResultTgt.setAttribute("label", strLabel)
							Call objResultTgt.setAttribute("area", mstrRoot)
							Call objResultTgt.setAttribute("id", strId)
							If strPdk <> "" Then
								Call objResultTgt.setAttribute("pdk", strPdk)
							End If
						End If
						If objTotNodes.length > 0 Then
							' Adds one id element for each id with matches; each occurre under it
							' holds a deep copy of a matched node.
							objTot = RpTransfer.rpU.InsertElm(objResultTgt, "id", False, Nothing, "", False)
							Call objTot.setAttribute("value", mstrIds(idx))
							For ind = 0 To objTotNodes.length - 1
								objNodeOcc = RpTransfer.rpU.InsertElm(objTot, "occurre", False, Nothing, "", False)
								Call objNodeOcc.appendChild(objTotNodes(ind).cloneNode(True))
								' Builds a path from the ancestors, skipping the first two in the
								' list. For ancestors r, a, b, c this gives "/b/c"; with two or
								' fewer ancestors, no "at" attribute is written.
								objNodeOccNodes = objTotNodes(ind).selectNodes("ancestor::*")
								strTab = ""
								For indAttr = 2 To objNodeOccNodes.length - 1
									strTab = strTab & "/" & objNodeOccNodes(indAttr).nodeName
								Next indAttr
								If strTab <> "" Then
									Call objNodeOcc.setAttribute("at", strTab)
								End If
							Next ind
							mlngTabCounter = mlngTabCounter + 1
							mlngIdCounter = mlngIdCounter + objTotNodes.length
							If Not blnTabResSaved Then
								blnTabResSaved = True
							End If
						End If
					End If
				Next idx
				' With backup-found set, a setting that had any match is saved as "<id>.xml"
				' through the task-spec-file target. A failed save copies its error and stops the
				' run.
				If mblnBackMtch And blnTabResSaved Then
					If Not objTabRes.Save("task-spec-file", "", "", 0, strId & ".xml", False, False) Then
						
						mobjError.AdoptContent(objTabRes.Error_Renamed)
						
						LookForInOneTab = False
						Exit Function
					End If
				End If
			End If
			LookForInOneTab = True
		End If
	End Function
	
	''' <summary>
	''' Merges one setting element into the collect tree. Each attribute name becomes a counter on
	''' the target, so two tables both carrying width give width="2". Each child element is grouped
	''' under one target child per type, with i:cnt counting them and i:in listing "table:id;"
	''' pairs. Recursion repeats this at every depth, and once a make-document element is passed,
	''' all its descendants use the xds type reclassification.
	''' </summary>
	Private Sub CollectOneNode(ByRef objCollElem As IXMLDOMElement, ByRef objSettElem As IXMLDOMElement, ByVal strTabId As String, Optional ByVal blnMakeDocPar As Boolean = False)
		Dim objSettAttrs As IXMLDOMNodeList
		Dim objSettElems As IXMLDOMNodeList
		Dim objTgtElm, objSettElm As IXMLDOMElement
		Dim strSettType, strSettId As String
		Dim lngCounter, lngSettAttr As Long
		If (objCollElem Is Nothing) Or (objSettElem Is Nothing) Then Exit Sub
		' first collect the elements' own attributes
		objSettAttrs = objSettElem.selectNodes("@*")
		For lngSettAttr = 0 To objSettAttrs.length - 1
			If objCollElem.getAttributeNode(objSettAttrs(lngSettAttr).nodeName) Is Nothing Then
				lngCounter = 1
			Else
				' An existing counter is read back as a number and incremented.
				lngCounter = CLng(objCollElem.getAttribute(objSettAttrs(lngSettAttr).nodeName)) + 1
			End If
			Call objCollElem.setAttribute(objSettAttrs(lngSettAttr).nodeName, CStr(lngCounter))
		Next lngSettAttr
		' then collect setting-children
		objSettElems = objSettElem.selectNodes("*")
		For	Each objSettElm In objSettElems
			strSettId = RpTransfer.rpU.GetAttribute(objSettElm, "id")
			strSettType = objSettElm.baseName
			' mark ids of mark-ups or documents in their parent, please
			If blnMakeDocPar And InStr(strSettType, "-") <= 0 Then
				' A positive xds-id gives xds-elem when dtw is set and xds-area otherwise, and
				' that xds-id replaces the id in i:in.
				If RpTransfer.rpU.ConvAttrToLngLng(objSettElm, "xds-id") > 0 Then
					If RpTransfer.rpU.GetAttribute(objSettElm, "dtw") <> "" Then
						strSettType = "xds-elem"
					Else
						strSettType = "xds-area"
					End If
					' set also the corresponding x-id
					strSettId = RpTransfer.rpU.GetAttribute(objSettElm, "xds-id")
				ElseIf RpTransfer.rpU.GetAttribute(objSettElm, "doc-node") <> "" Or RpTransfer.rpU.GetAttribute(objSettElm, "v-of") <> "" Then 
					strSettType = "xds-doc"
					' set also the corresponding x-id
					strSettId = RpTransfer.rpU.GetAttribute(objSettElm, "x-id")
				End If
			End If
			
			' Only a direct child of that name is looked up, so each target keeps at most one
			' element per type.
			objTgtElm = objCollElem.selectSingleNode(strSettType)
			If objTgtElm Is Nothing Then
				objTgtElm = RpTransfer.rpU.InsertElm(objCollElem, strSettType, False, Nothing, "", False)
				Call objTgtElm.setAttribute("i:cnt", "1")
				Call objTgtElm.setAttribute("i:in", strTabId & ":" & strSettId & ";")
			Else
				Call objTgtElm.setAttribute("i:cnt", CStr(CLng(objTgtElm.getAttribute("i:cnt")) + 1))
				Call objTgtElm.setAttribute("i:in", objTgtElm.getAttribute("i:in") & strTabId & ":" & strSettId & ";")
			End If
			Call CollectOneNode(objTgtElm, objSettElm, strTabId, (blnMakeDocPar Or (strSettType = "make-document")))
		Next objSettElm
	End Sub
	
	''' <summary>
	''' Sets the select attribute of the top-level variable or param named strVarName in mobjTemp.
	''' </summary>
	Private Sub SetTempParam(ByRef strVarName As String, ByRef strVarValue As String)
		Call RpTransfer.rpU.SetAttribute(mobjTemp.SelectSingleNode("/*/*[(local-name()='variable' or local-name()='param') and @name='" & strVarName & "']"), "select", strVarValue, "")
	End Sub
	
	''' <summary>
	''' Returns False when the client reports no error text. Otherwise it fills mobjError with
	''' number 1000 and returns True; the client's error text is not cleared here.
	''' </summary>
	Private Function HasTheClientError(Optional ByRef strDescr As String = "") As Boolean
		If ftTransfer.fTools.Client.sError = "" Then Exit Function
		With mobjError
			.ClassName = "CblvToolLookForXdsIds"
			.Description = strDescr & IIf(strDescr = "", "", vbCrLf) & ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 7, 1, False) & ftTransfer.fTools.Client.sError
			.Number = 1000
			.ProcedureName = "unknown"
		End With
		HasTheClientError = True
	End Function
	
	''' <summary>
	''' Fills mobjError with number 2000 unless one is given and "unknown" as procedure when none is
	''' given, then logs it to the form.
	''' </summary>
	Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0)
		With mobjError
			.ClassName = "CblvToolAddAttachs"
			.Description = ftTransfer.ftLang("CblvToolLookForXdsIds", 2, 8, 1, False) & strDescr
			.Number = IIf(intNo = 0, 2000, intNo)
			.ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)
		End With
		Call ftTransfer.fTools.AddFormInfo(mobjError.ProcedureName & ": " & mobjError.Description, False)
	End Sub
	
	Private Function InpValue(ByRef strName As String) As String
		InpValue = ftTransfer.fTools.data.GetTaskInpValue(strName)
	End Function
	
	''' <summary>
	''' The result DOM, error holder and temp document must exist before LookForXdsIds first uses
	''' them.
	''' </summary>
	Public Sub New()
		MyBase.New()
		mobjResDom = New DOMDocument60
		mobjError = New CError
		mobjTemp = New CdatTlsXML
	End Sub
End Class
