' Handles the designer form's keyboard shortcuts, steps through find results, and opens, creates,
' closes and saves definition files. Most actions follow one order: any pending property insert is
' interrupted, a method on mobjDsg does the work, and RefreshAllOf redraws the parts of the form
' that changed if that call succeeds. Navigation is guarded by ToNavigPrepare. DsgDrivs is
' switched off while the code sets find controls itself, and shortcuts are ignored while it is
' off. The find cursor (mintItemIdx, mintPropIdx, mintSubPrIdx) is shared between ShowNextFndValue
' and FindFieldValue, and Option Compare Text makes string comparisons here case-insensitive.
Option Compare Text

Imports MSXML2

Partial Friend Class frmXdsDesigner
	Inherits System.Windows.Forms.Form
	
	
	Private Sub KeyUpServer(ByRef KeyCode As Short, ByRef Shift As Short, Optional ByRef PropPos As Short = 0)
		
		Dim strCh As String = ""
		
		' Keys are ignored while DsgDrivs is False, which is the state the methods below set while
		' they change find controls themselves.
		If Not DsgDrivs Then Exit Sub
		
		' And binds tighter than Or, so a bare Ctrl key press exits whatever Shift holds, while a
		' Shift key press exits only when Shift is 0.
		If KeyCode = System.Windows.Forms.Keys.ControlKey Or KeyCode = System.Windows.Forms.Keys.ShiftKey And Shift = 0 Then Exit Sub
		
		' Shift is a bit mask: 1 is Shift, vbCtrlMask is Ctrl, vbAltMask is Alt, and 5 is
		' Shift+Alt (1 + 4). Any other combination, such as Ctrl+Shift (3), matches no case and
		' does nothing.
		Select Case Shift
			
			Case 0
				
				Select Case KeyCode
					Case System.Windows.Forms.Keys.F1
						' PropPos is 1-based for the property value boxes (box PropPos - 1) and 0
						' when the key did not come from one. A negative value gives no help at
						' all.
						If PropPos > 0 Then
							ShowPropertyHelp(False)
						ElseIf PropPos = 0 Then
							ShowGeneralHelp()
						End If
						
					Case System.Windows.Forms.Keys.F2
						imgAddItem_Click(imgAddItem, New System.EventArgs())
						
					Case System.Windows.Forms.Keys.F3
						' Passing True makes XPath mode move on to the next hit instead of running
						' the search again.
						ShowNextFndValue(True, False)
						
					Case System.Windows.Forms.Keys.F4
						imgAddSibling_Click(imgAddSibling, New System.EventArgs())
						
					Case System.Windows.Forms.Keys.F5
						ToolsRunReplication()
						
					Case System.Windows.Forms.Keys.F6
						HideQuickOffer()
						ServeInputMissing(0)
						If TxtPropValue(0).Visible Then TxtPropValue(0).Focus()
						
					Case System.Windows.Forms.Keys.F7
						imgAddChild_Click(imgAddChild, New System.EventArgs())
						
					Case System.Windows.Forms.Keys.F8
						imgRemovItem_Click(imgRemovItem, New System.EventArgs())
						
					Case System.Windows.Forms.Keys.F9
						HideQuickOffer()
						If lstSblList.Visible Then lstSblList.Focus()
						
					Case System.Windows.Forms.Keys.F10
						
					Case System.Windows.Forms.Keys.F11
						' Passes Nothing as the node to clone; the view is refreshed only if
						' cloning reports success.
						If mobjDsg.EdtCloneNode(Nothing, False, False) Then RefreshAllOf(True, True, False, False, False, False, False, False, False, False, True)
						
					Case System.Windows.Forms.Keys.F12
						HideQuickOffer()
						If lstChdList.Visible Then lstChdList.Focus()
						
				End Select
				
			Case 1
				
				Select Case KeyCode
					Case System.Windows.Forms.Keys.F6
						If Not mobjDsg.DisplElm Is Nothing Then
							' Shift+F6 shows the raw XML of the displayed element in a modal
							' viewer, and only when an element is displayed.
							RpTransfer.rpFrmLdr.ViewBox.txtContent.Text = mobjDsg.DisplElm.xml
							RpTransfer.rpFrmLdr.ViewBox.ShowDialog()
						End If
						
					Case Else
				End Select
				
			Case vbCtrlMask
				
				Select Case KeyCode
					
					Case System.Windows.Forms.Keys.B
						' Copy element, defaultly to siblings list
						HideAllFastMenus(False)
						' BookItemFromMenuList works on mobjListForMenu, so the siblings list must
						' be chosen before the call.
						mobjListForMenu = lstSblList
						BookItemFromMenuList("", False)
						
					Case System.Windows.Forms.Keys.Delete
						
						HideQuickOffer()
						InteruptPropertyInserting()
						' The error display runs even when removal succeeded, so any message the
						' designer left is shown.
						If mobjDsg.EdtRemoveElem(mobjDsg.DisplElm) Then RefreshAllOf(True, True, False, False, False, False, False, False, False, False, True)
						ShowPossibleDsgError()
						
					' Ctrl+F and Ctrl+H both open the find box. In XPath mode they focus the XPath
					' box; otherwise they seed the value box from the property box the key came
					' from.
					Case System.Windows.Forms.Keys.F, System.Windows.Forms.Keys.H
						
						HideQuickOffer()
						If mblnFndXPthMod Then
							txtFndXPath.Focus()
							txtFndXPath.SelectionStart = 0
							txtFndXPath.SelectionLength = Len(txtFndXPath.Text)
							
						Else
							
							If PropPos > 0 Then
								
								If TxtPropValue(PropPos - 1).SelectionLength > 0 Then
									' Mid is 1-based while SelectionStart is 0-based, hence the
									' +1; for "my:name x" with start 3 and length 4 this gives
									' Mid(text, 4, 4) = "name".
									strCh = Mid(TxtPropValue(PropPos - 1).Text, TxtPropValue(PropPos - 1).SelectionStart + 1, TxtPropValue(PropPos - 1).SelectionLength)
								Else
									' With no selection, the qualified name at the caret position
									' is taken instead.
									strCh = RpTransfer.rpU.GetActualQName(TxtPropValue(PropPos - 1).Text, CShort(TxtPropValue(PropPos - 1).SelectionStart), False, False, False)
									
								End If
								
								If strCh <> "" Then
									' DsgDrivs is cleared around the assignment, as everywhere
									' this code fills a find control itself, and restored right
									' after.
									DsgDrivs = False
									txtFndValue.Text = strCh
									DsgDrivs = True
								End If
								
							End If
							
							txtFndValue.Focus()
							txtFndValue.SelectionStart = 0
							txtFndValue.SelectionLength = Len(txtFndValue.Text)
							
						End If
						
					Case System.Windows.Forms.Keys.S
						HideQuickOffer()
						DoAproposDraftSave(True)
						
					Case System.Windows.Forms.Keys.Y
						EdtRedo()
						
					Case System.Windows.Forms.Keys.Z
						EdtUndo()
						
				End Select
				
			Case vbAltMask
				
				' Every Alt combination first calls ServeInputMissing(0), even for keys handled by
				' no case below.
				ServeInputMissing(0)
				
				Select Case KeyCode
					Case System.Windows.Forms.Keys.Left
						NvgBackward()
						
					Case System.Windows.Forms.Keys.Up
						HideQuickOffer()
						' The sibling selection stops at the first item. Focus then goes back to
						' the first property box so typing can go on.
						If lstSblList.SelectedIndex > 0 Then lstSblList.SelectedIndex = lstSblList.SelectedIndex - 1
						If TxtPropValue(0).Visible Then TxtPropValue(0).Focus()
						
					Case System.Windows.Forms.Keys.Right
						NvgForward()
						
					Case System.Windows.Forms.Keys.Down
						HideQuickOffer()
						If lstSblList.SelectedIndex < lstSblList.Items.Count - 1 Then lstSblList.SelectedIndex = lstSblList.SelectedIndex + 1
						If TxtPropValue(0).Visible Then TxtPropValue(0).Focus()
						
					Case System.Windows.Forms.Keys.O
						HideQuickOffer()
						' Leaves the whole handler if navigation preparation refuses.
						If Not ToNavigPrepare Then Exit Sub
						If mobjDsg.NvgOpenFirstElemOf(GetItemElem(lstSblList, mobjSblNdLst, True)) Then RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
						
					Case System.Windows.Forms.Keys.P
						HideQuickOffer()
						GoToParent()
						
				End Select
				
			' Shift+Alt+Up and Shift+Alt+Down move the current item within the siblings list,
			' which is chosen as the menu list first.
			Case 5
				
				Select Case KeyCode
					Case System.Windows.Forms.Keys.Up
						HideQuickOffer()
						mobjListForMenu = lstSblList
						MoveItemUp()
						
					Case System.Windows.Forms.Keys.Down
						HideQuickOffer()
						mobjListForMenu = lstSblList
						MoveItemDown()
				End Select
				
		End Select
		
	End Sub
	
	Private Sub GoToParent()
		
		Dim intPrvSblIdx As Short
		
		If Not ToNavigPrepare Then Exit Sub
		' The sibling index must be read before moving, since afterwards the current element is
		' the parent. SelectChild then uses it to select that position in the parent's child list.
		intPrvSblIdx = mobjDsg.NvgGetSiblingIndex(Nothing)
		
		If mobjDsg.NvgGoToParent() Then
			RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
			SelectChild(intPrvSblIdx)
		Else
			ShowPossibleDsgError()
		End If
		
	End Sub
	
	''' <summary>
	''' Works in two modes. XPath mode walks the found list one item per call and wraps around. Text
	''' mode opens found items in turn until SelectFindPropText selects an occurrence, so repeated
	''' calls resume from the saved cursor.
	''' </summary>
	Private Sub ShowNextFndValue(Optional ByRef blnSkipStartFind As Boolean = False, Optional ByVal blnReplacing As Boolean = False)
		
		Dim strsrch As String
		Dim blnSvChngStt As Boolean
		
		If mblnFndXPthMod Then
			
			If blnSkipStartFind Then
				mintItemIdx = mintItemIdx + 1
			Else
				' A fresh start re-runs the XPath search and makes sure the found list is shown.
				RefreshFndView(True)
				If Not WinListsDisplayFound Then
					WinListsDisplayFound = True
					SetListsHeights()
				End If
			End If
			
			' Wraps around: with 3 items and the cursor at 2, F3 raises it to 3, which resets it
			' to 0. An empty list then exits before any navigation.
			If lstFndList.Items.Count <= mintItemIdx Then mintItemIdx = 0
			If lstFndList.Items.Count = 0 Then Exit Sub
			
			blnSvChngStt = DsgDrivs
			' The list selection is set with DsgDrivs off, so the list's own change handling is
			' held back; the element is opened explicitly below.
			DsgDrivs = False
			lstFndList.SelectedIndex = mintItemIdx
			DsgDrivs = blnSvChngStt
			
			If Not ToNavigPrepare Then Exit Sub
			If Not mobjDsg.NvgOpenElem(GetItemElem(lstFndList, mobjFndNdLst, False), "") Then Exit Sub
			RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
			mblnChngXPath = False
			
		Else
			
			' When all three cursors are zero (a new search), the found list is rebuilt first
			' without jumping to a hit.
			If mintSubPrIdx + mintPropIdx + mintItemIdx = 0 Then FindFieldValue(False)
			
			' The '*' and '~' characters are removed; the result is used only for the empty check
			' and the messages.
			strsrch = Replace(txtFndValue.Text, "*", "")
			strsrch = Replace(strsrch, "~", "")
			
			' A replace request with nothing left to search for does nothing.
			If strsrch = "" And blnReplacing Then Exit Sub
			
			While mintItemIdx < lstFndList.Items.Count
				
				blnSvChngStt = DsgDrivs
				DsgDrivs = False
				lstFndList.SelectedIndex = mintItemIdx
				DsgDrivs = blnSvChngStt
				
				If Not ToNavigPrepare Then Exit Sub
				If Not mobjDsg.NvgOpenElem(GetItemElem(lstFndList, mobjFndNdLst, False), "") Then Exit Sub
				RefreshAllOf(False, True, False, True, True, False, False, False, False, True, False)
				
				' A True result means an occurrence is selected, so the method stops with the
				' cursor left where it is for the next call.
				If SelectFindPropText(blnReplacing) Then Exit Sub
				
				mintItemIdx = mintItemIdx + 1
				mintSubPrIdx = 0
				mintPropIdx = 0
				' The property cursors restart for the next item, and only the item where the
				' search resumed is passed the replace flag.
				blnReplacing = False
				
			End While
			
			' Reached once the items are used up: an empty list gives the "not found" message,
			' which adds the property name when one is given and an extra note when searching in
			' definitions; otherwise the end-of-results message is shown.
			If lstFndList.Items.Count = 0 Then
				MsgBox(RpTransfer.rpLang("frmXdsDesigner", 3, 2, 1, False, "", False) & strsrch & RpTransfer.rpLang("frmXdsDesigner", 3, 2, 2, False, "", False) & IIf(txtFndPropName.Text <> "", RpTransfer.rpLang("frmXdsDesigner", 3, 2, 3, False, "", False) & txtFndPropName.Text & "'", "") & RpTransfer.rpLang("frmXdsDesigner", 3, 2, 4, False, "", False) & IIf(chkFndInDef.Checked, vbNewLine & vbNewLine & RpTransfer.rpLang("frmXdsDesigner", 3, 2, 5, False, "", False), ""), vbOKOnly, RpTransfer.rpData.Caption)
			Else
				MsgBox(RpTransfer.rpLang("frmXdsDesigner", 3, 3, 1, False, "", False) & strsrch & RpTransfer.rpLang("frmXdsDesigner", 3, 3, 2, False, "", False), vbOKOnly, RpTransfer.rpData.Caption)
			End If
			
		End If
		
	End Sub
	
	Private Sub FindFieldValue(Optional ByRef blnShowFirst As Boolean = False)
		
		' The found-list panel is set up only the first time, with its arrows and the list
		' heights.
		If Not WinListsDisplayFound Then
			WinListsDisplayFound = True
			ShowingListArrows()
			SetListsHeights()
		End If
		
		' blnShowFirst resets the cursor and jumps straight to the first hit; otherwise only the
		' found list is refreshed.
		If blnShowFirst Then
			mintSubPrIdx = 0
			mintPropIdx = 0
			mintItemIdx = 0
			ShowNextFndValue(False, False)
		Else
			RefreshFndView(True)
		End If
		
	End Sub
	
	Private Sub ActualizeFindProps()
		
		Dim svDgsDrvs As Boolean
		Dim objNLst As IXMLDOMNodeList
		Dim objNode As IXMLDOMElement
		Dim intN As Long
		Dim objCBxFndCache As ComboBox
		Dim strSbV As String
		
		' DsgDrivs stays off for the whole method because the three combo boxes are rebuilt below.
		svDgsDrvs = DsgDrivs
		DsgDrivs = False
		
		lblFndCaption.Text = RpTransfer.rpLang("frmXdsDesigner", 3, 4, 1, False, "", False)
		' With results, the caption shows the hit count and the Ctrl+F hint.
		If lstFndList.Items.Count > 0 Then lblFndCaption.Text = RpTransfer.rpLang("frmXdsDesigner", 3, 5, 1, False, "", False) & lstFndList.Items.Count & ")         [Ctrl+F]"
		
		' The current texts are stored first, so the history read back below already includes
		' them.
		mobjDsg.FndSetLastFinderValue(txtFndValue.Text)
		mobjDsg.FndSetLastFinderPropName(txtFndPropName.Text)
		mobjDsg.FndSetLastFinderReplace(txtFndReplaceVal.Text)
		
		' Pass 1 fills the value box, pass 2 the property-name box and pass 3 the replacement box,
		' each from the history type of the same number.
		For intN = 1 To 3
			
			If intN = 1 Then
				objCBxFndCache = txtFndValue
			ElseIf intN = 2 Then
				objCBxFndCache = txtFndPropName
			Else
				objCBxFndCache = txtFndReplaceVal
				
			End If
			
			strSbV = objCBxFndCache.Text
			objCBxFndCache.Items.Clear()
			
			objNLst = mobjDsg.FndGetFinderNodesByType(intN)
			If Not objNLst Is Nothing Then
				For Each objNode In objNLst
					objCBxFndCache.Items.Add(objNode.getAttribute("value"))
				Next objNode
				If objNLst.length > 0 Then objCBxFndCache.SelectedIndex = 0
			End If
			' Clearing the items and setting SelectedIndex 0 would replace the typed text, so the
			' saved text is put back.
			objCBxFndCache.Text = strSbV
			
		Next
		
		DsgDrivs = svDgsDrvs
		
	End Sub
	
	Private Sub EstablishNewSet()
		
		InteruptPropertyInserting()
		myAlertShow(RpTransfer.rpLang("frmXdsDesigner", 3, 6, 1, False, "", False))
		' Nothing new is created if the user cancels closing or closing fails.
		If Not CloseActualXDSs(False) Then Exit Sub
		
		mobjDsg.XdsEstablishNewSet()
		
		RefreshAllOf(True, True, False, False, False, False, False, False, False, False, False)
		
	End Sub
	
	Private Sub OpenNewSet()
		
		InteruptPropertyInserting()
		myAlertShow(RpTransfer.rpLang("frmXdsDesigner", 3, 7, 1, False, "", False))
		mobjDsg.XdsOpenNewSet()
		RefreshAllOf(True, True, False, False, False, False, False, False, False, False, False)
		
	End Sub
	
	Private Sub OpenSingleXDS(Optional ByRef blnNotShow As Boolean = False)
		
		Dim strFileName As String
		
		InteruptPropertyInserting()
		' An empty file name means the dialog was cancelled.
		strFileName = frmMain.ChooseFile(RpTransfer.rpLang("frmXdsDesigner", 3, 8, 1, False, "", False), RpTransfer.rpSettings.AppSettings.BasicReplicFoldersAppSyst, "", "XDS definice aplikace|*.xds", False)
		If strFileName = "" Then Exit Sub
		
		If mobjDsg.XdsLoadSingle(strFileName, blnNotShow, False) Then
			' The fourth and fifth refresh flags follow Not blnNotShow, so a file loaded without
			' showing does not redraw those parts.
			RefreshAllOf(False, True, False, Not blnNotShow, Not blnNotShow, True, False, False, False, False, False)
		Else
			ShowPossibleDsgError()
			myAlertHide()
		End If
		
	End Sub
	
	
	Private Sub OpenActionFile(Optional ByRef blnNotShow As Boolean = False)
		
		Dim strFileName As String
		
		InteruptPropertyInserting()
		strFileName = frmMain.ChooseFile(RpTransfer.rpLang("frmXdsDesigner", 3, 9, 1, False, "", False), RpTransfer.rpSettings.AppSettings.BasicReplicFoldersAppSyst, "", "Soubor akce|*.mxl", False)
		If strFileName = "" Then Exit Sub
		
		If mobjDsg.XdsLoadSingle(strFileName, blnNotShow, False) Then
			RefreshAllOf(False, True, False, Not blnNotShow, Not blnNotShow, True, False, False, False, False, False)
		Else
			ShowPossibleDsgError()
			myAlertHide()
		End If
		
	End Sub
	
	
	Private Sub OpenSingleXdsByName(ByRef strFileName As String, Optional ByRef blnNotShow As Boolean = False)
		
		Dim strShowedName As String
		
		InteruptPropertyInserting()
		' Interrupting the property insert still happens even when no name is given.
		If strFileName = "" Then Exit Sub
		
		' The name is taken as relative to the application-system folder: "app.xds" becomes that
		' folder followed by "/app.xds".
		strShowedName = RpTransfer.rpSettings.AppSettings.BasicReplicFoldersAppSyst & "/" & strFileName
		If mobjDsg.XdsLoadSingle(strShowedName, blnNotShow, False) Then
			RefreshAllOf(False, True, False, Not blnNotShow, Not blnNotShow, True, False, False, False, False, False)
		Else
			ShowPossibleDsgError()
			myAlertHide()
		End If
		
	End Sub
	
	Private Sub AppendNewXDS(Optional ByRef strInitDestinForSavig As String = "", Optional ByRef blnNotShow As Boolean = False)
		
		InteruptPropertyInserting()
		' The optional destination is handed to the designer as the new document's starting save
		' target.
		If Not mobjDsg.XdsAppendNewSingle(strInitDestinForSavig, blnNotShow) Then Exit Sub
		RefreshAllOf(False, True, False, Not blnNotShow, Not blnNotShow, True, False, False, False, False, False)
		
	End Sub
	
	Private Sub AppendNewAction(Optional ByRef strInitDestinForSavig As String = "", Optional ByRef blnNotShow As Boolean = False)
		
		InteruptPropertyInserting()
		If Not mobjDsg.XdsAppendNewSingleAction(strInitDestinForSavig, blnNotShow) Then Exit Sub
		RefreshAllOf(False, True, False, Not blnNotShow, Not blnNotShow, True, False, False, False, False, False)
		
	End Sub
	
	Private Function CloseActualXDSs(Optional ByVal blnSkipConfirm As Boolean = False) As Boolean
		
		HideAllFastMenus(False)
		
		InteruptPropertyInserting()
		
		' Returns True only when XdsCloseSet succeeds. Yes saves first and returns False if
		' choosing a destination or saving fails; No drops the changes; Cancel or closing the box
		' returns False.
		If mobjDsg.XdsExistAnyUnsaved And Not blnSkipConfirm Then
			Select Case MsgBox(RpTransfer.rpLang("frmXdsDesigner", 3, 10, 1, False, "", False), MsgBoxStyle.YesNoCancel, RpTransfer.rpData.Caption)
				Case MsgBoxResult.Yes
					If Not SetAllXdsDestinations() Then Exit Function
					If Not SaveAllXDSs(False) Then Exit Function
					
				Case MsgBoxResult.No
					
				Case Else
					Return False
			End Select
		End If
		
		myAlertShow(RpTransfer.rpLang("frmXdsDesigner", 3, 11, 1, False, "", False))
		
		If Not mobjDsg.XdsCloseSet() Then
			myAlertHide()
		Else
			CloseActualXDSs = True
			RefreshAllOf(True, True, False, False, False, False, False, False, False, False, False)
		End If
		
	End Function
	
	Private Function SetAllXdsDestinations() As Boolean
		
		Dim objNode As IXMLDOMElement
		Dim strFileName As String
		
		' Asks once for each document that has no destination. Cancelling any dialog returns
		' False, but destinations already chosen stay set.
		For Each objNode In mobjDsg.XdsNoDestinationNdLst(True)
			strFileName = frmMain.ChooseFile(RpTransfer.rpLang("frmXdsDesigner", 4, 1, 1, False, "", False), RpTransfer.rpSettings.AppSettings.BasicReplicFoldersAppSyst, "", "XDS definice aplikace|*.xds", True)
			If strFileName = "" Then Exit Function
			mobjDsg.XdsSetDestination(objNode, strFileName)
		Next objNode
		
		SetAllXdsDestinations = True
		
	End Function
	
	Private Function SaveAllXDSs(Optional ByRef blnSkipErrorBox As Boolean = False) As Boolean
		
		InteruptPropertyInserting()
		myAlertShow(RpTransfer.rpLang("frmXdsDesigner", 4, 2, 1, False, "", False))
		SaveAllXDSs = mobjDsg.XdsSaveAll(True, True)
		myAlertHide()
		If Not SaveAllXDSs And Not blnSkipErrorBox Then ShowPossibleDsgError()
		' The title is refreshed whatever the save result, so it shows the unsaved state.
		SetTiltle()
		
	End Function
	
	Private Function SaveActualDefFile(Optional ByRef blnSkipErrorBox As Boolean = False) As Boolean
		
		Dim strFileName As String
		
		InteruptPropertyInserting()
		myAlertShow(RpTransfer.rpLang("frmXdsDesigner", 4, 3, 1, False, "", False))
		' The first attempt passes an empty name, letting the designer use the document's existing
		' destination.
		SaveActualDefFile = mobjDsg.XdsSaveActual("")
		myAlertHide()
		' After a failure the user gets a save-as dialog, filled in with the current file name,
		' and one retry; blnSkipErrorBox True skips both the error box and this fallback.
		If Not SaveActualDefFile And Not blnSkipErrorBox Then
			
			ShowPossibleDsgError()
			strFileName = frmMain.ChooseFile(RpTransfer.rpLang("frmXdsDesigner", 4, 4, 1, False, "", False), RpTransfer.rpSettings.AppSettings.BasicReplicFoldersAppSyst, mobjDsg.XdsGetActualFileName(), "XDS definice aplikace|*.xds", True)
			If strFileName = "" Then Exit Function
			SaveActualDefFile = mobjDsg.XdsSaveActual(strFileName)
			If Not SaveActualDefFile Then ShowPossibleDsgError()
			
		End If
		SetTiltle()
		
	End Function
	
	Private Function BackupDraft(Optional ByRef blnErrorBox As Boolean = False) As Boolean
		
		InteruptPropertyInserting()
		myAlertShow(RpTransfer.rpLang("frmXdsDesigner", 4, 5, 1, False, "", False))
		' Unlike the save methods, the error box appears only when blnErrorBox is True.
		BackupDraft = mobjDsg.XdsSaveDraftSet(True, False)
		myAlertHide()
		If Not BackupDraft And blnErrorBox Then ShowPossibleDsgError()
		
	End Function
	
	Private Function DoAproposDraftSave(Optional ByRef blnErrorBox As Boolean = False) As Boolean
		
		InteruptPropertyInserting()
		myAlertShow(RpTransfer.rpLang("frmXdsDesigner", 4, 6, 1, False, "", False))
		DoAproposDraftSave = mobjDsg.XdsSaveDraftSet(False, False)
		' The find panel state is saved to the settings even when the draft save fails. xpmode
		' comes from whether the XPath box is visible, and only the last call passes False as its
		' final argument.
		SetSetting("tools/fnd-cash", "xpmode", IIf(txtFndXPath.Visible, "true", "false"), True)
		SetSetting("tools/fnd-cash", "value", txtFndValue.Text, True)
		SetSetting("tools/fnd-cash", "prop", txtFndPropName.Text, True)
		SetSetting("tools/fnd-cash", "indef", IIf(chkFndInDef.CheckState <> 0, "true", "false"), True)
		SetSetting("tools/fnd-cash", "replc", txtFndReplaceVal.Text, True)
		SetSetting("tools/fnd-cash", "xpvalue", txtFndXPath.Text, False)
		
		myAlertHide()
		If Not DoAproposDraftSave And blnErrorBox Then ShowPossibleDsgError()
		
	End Function
	
	Private Sub SetNewEvent()
		
		mobjDsg.EdtSetNewEvent()
		
	End Sub
End Class
