' Routes user input on the designer form's panels: the bookmark, found, child, changed, sibling
' and quick-offer lists, their caption labels, the find/replace boxes, the add-item boxes and the
' autosave timer. Most handlers first call SetNewEvent, then return unless DsgDrivs is true, and
' then hand off to shared form routines. To open an element, a handler calls ToNavigPrepare, looks
' up the element behind the selected row with GetItemElem (the list plus its matching node list),
' passes it to mobjDsg, calls RefreshAllOf if that succeeds, and then calls ShowPossibleDsgError
' either way. The handlers share state: mblnOnMouseClick spans MouseDown to MouseUp, mintLstKC
' pairs KeyDown with KeyUp on the child and sibling lists, and the find counters are zeroed by
' typing; keys not handled locally go to KeyUpServer.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmXdsDesigner
	Inherits System.Windows.Forms.Form
	
	Private Sub lblDsgSetRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblDsgSetRef.Click
		' A single click and a double click on the label make the same ShowDefinitions call, so a
		' fast double click simply repeats it.
		ShowDefinitions(False, True, False)
	End Sub
	
	Private Sub lblDsgSetRef_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblDsgSetRef.DoubleClick
		ShowDefinitions(False, True, False)
	End Sub
	
	Private Sub lblDsgSetRef_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblDsgSetRef.MouseMove
		' Hovering only swaps the definition page content while the definitions panel is not
		' already showing.
		If mblnDefVisible Then Exit Sub
		ChangeDefPageContent(True)
	End Sub
	
	''' <summary>
	''' Double-clicking a list's caption toggles that list's hidden state through its own hiding
	''' routine; the child, changed and sibling captions below follow the same pattern.
	''' </summary>
	Private Sub lblFndCaption_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblFndCaption.DoubleClick
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		hidingFound()
	End Sub
	
	Private Sub lblChdCaption_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblChdCaption.DoubleClick
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		hidingChildren()
	End Sub
	
	''' <summary>
	''' Moving over a caption closes any open fast menus, the same as moving over the properties and
	''' find panels.
	''' </summary>
	Private Sub lblChdCaption_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblChdCaption.MouseMove
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		HideAllFastMenus(False)
	End Sub
	
	Private Sub lblChgCaption_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblChgCaption.DoubleClick
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		hidingChanged()
	End Sub
	
	Private Sub lblChgCaption_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblChgCaption.MouseMove
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		HideAllFastMenus(False)
        ' The changed-list caption also reveals the definitions-only checkbox when
        ' WinListsDisplayChanged is set; nothing here hides it again.
        If (WinListsDisplayChanged) Then chkChgDefsOnly.Visible = True
	End Sub
	
	Private Sub lblRemoveItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblRemoveItem.Click
		' The label forwards to the icon's click handler, so clicking the text or the icon removes
		' the item in the same way.
		imgRemovItem_Click(imgRemovItem, New System.EventArgs())
	End Sub
	
	Private Sub lblSblCaption_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSblCaption.DoubleClick
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		hidingSiblings()
	End Sub
	
	Private Sub lblSblCaption_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblSblCaption.MouseMove
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		HideAllFastMenus(False)
	End Sub
	
	Private Sub lstBkmList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstBkmList.SelectedIndexChanged
	End Sub
	
	Private Sub lstBkmList_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstBkmList.DoubleClick
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		If Not ToNavigPrepare() Then Exit Sub
		' The bookmark list passes False as the third GetItemElem argument; the changed and
		' sibling lists pass True when opening.
		If mobjDsg.NvgOpenElem(GetItemElem(lstBkmList, mobjBkmNdLst, False), "") Then
			RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
		End If
		ShowPossibleDsgError()
	End Sub
	
	Private Sub lstBkmList_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstBkmList.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' KeyData keeps the modifier keys in its upper bits (Shift &H10000, Control &H20000, Alt
		' &H40000), so integer division gives a VB6-style shift mask: Ctrl+Shift+Delete is &H30000
		' + 46, and &H30000 + 46 \ &H10000 = 3.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		HideAllFastMenus(False)
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Enter
				' Enter reuses the double-click path, so keyboard and mouse open a bookmark
				' through the same navigation and refresh.
				lstBkmList_DoubleClick(lstBkmList, New System.EventArgs())
			Case System.Windows.Forms.Keys.Delete
				' Delete removes the bookmark from the element rather than deleting the element;
				' on success the bookmark view is rebuilt first, and then the other panes are
				' refreshed with a different set of flags.
				If mobjDsg.BkmUnbookElm(GetItemElem(lstBkmList, mobjBkmNdLst, False)) Then
					RefreshBkmView(True)
					RefreshAllOf(False, False, True, True, False, True, True, True, False, False, False)
				End If
			Case Else
				' Every other key goes to the form-wide key handler with 0 as its last argument,
				' the same as in every KeyUp handler in this file.
				KeyUpServer((KeyCode), Shift, 0)
		End Select
	End Sub
	
	Private Sub lstBkmList_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstBkmList.MouseDown
		SetNewEvent()
		' mblnOnMouseClick stays True from MouseDown until the matching MouseUp, so other code can
		' tell that a mouse button is held over this control.
		mblnOnMouseClick = True
	End Sub
	
	Private Sub lstBkmList_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstBkmList.MouseMove
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		SetListForContext(lstBkmList)
	End Sub
	
	Private Sub lstBkmList_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstBkmList.MouseUp
		SetNewEvent()
		mblnOnMouseClick = False
		
	End Sub
	
	Private Sub lstFndList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFndList.SelectedIndexChanged
		SetNewEvent()
		' A selection change in the found list opens the hit at once. WinForms also raises
		' SelectedIndexChanged for arrow keys and for selections set in code, so each of these
		' navigates too.
		lstFndList_DoubleClick(lstFndList, New System.EventArgs())
	End Sub
	
	Private Sub lstFndList_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFndList.DoubleClick
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		If Not ToNavigPrepare() Then Exit Sub
		If mobjDsg.NvgOpenElem(GetItemElem(lstFndList, mobjFndNdLst, False), "") Then
			' Unlike the other lists, the found list's refresh after opening sets the ninth
			' RefreshAllOf flag.
			RefreshAllOf(False, True, False, True, True, False, False, False, True, False, False)
		End If
		ShowPossibleDsgError()
	End Sub
	
	Private Sub lstFndList_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstFndList.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
        ' Deleting from the found list asks for confirmation with localized text; the element is
        ' removed only on Yes, and the error display runs only after that answer.
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            If MsgBox(RpTransfer.rpLang(msClassName, 1, 5, 1, False, "", False), vbYesNo) = vbYes Then
                If mobjDsg.EdtRemoveElem(GetItemElem(lstFndList, mobjFndNdLst, False)) Then
                    ' After a removal, the same RefreshAllOf flags are used by every list that can
                    ' delete an element.
                    RefreshAllOf(True, True, False, False, False, False, False, False, False, False, True)
                End If
                ShowPossibleDsgError()
            End If
        Else
            KeyUpServer((KeyCode), Shift, 0)
		End If
	End Sub

	Private Sub lstFndList_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstFndList.MouseDown
		SetNewEvent()
		mblnOnMouseClick = True
	End Sub
	
	Private Sub lstFndList_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstFndList.MouseMove
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub
        SetListForContext(lstFndList)
	End Sub
	
	Private Sub lstFndList_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstFndList.MouseUp
		SetNewEvent()
		mblnOnMouseClick = False

	End Sub

    Private Sub lstChdList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstChdList.SelectedIndexChanged
        SetNewEvent()
        If Not DsgDrivs Then
        End If
    End Sub

    Private Sub lstChdList_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstChdList.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub
        If Not ToNavigPrepare() Then Exit Sub
        If mobjDsg.NvgOpenElem(GetItemElem(lstChdList, mobjChdNdLst, False), "") Then
            RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
        End If
        ShowPossibleDsgError()
    End Sub
	
	Private Sub lstChdList_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstChdList.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		
		' KeyDown only records which key went down; the action waits for KeyUp. mintLstKC is
		' shared with the sibling list.
		mintLstKC = (KeyCode)
	End Sub
	
	Private Sub lstChdList_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstChdList.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		' Example: pressing Delete stores 46 in KeyDown; KeyUp sees 46, resets the value to -1 and
		' acts. A KeyUp whose KeyDown went to another control, or a second KeyUp with no new
		' KeyDown, finds a different value and is ignored.
		If Not mintLstKC = (KeyCode) Then Exit Sub 'Duplicate KeyCode detection
		mintLstKC = - 1
		
		HideAllFastMenus(False)
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Back
				' Backspace moves navigation up to the parent element instead of editing anything.
				GoToParent()
			Case System.Windows.Forms.Keys.Enter
				lstChdList_DoubleClick(lstChdList, New System.EventArgs())
			Case System.Windows.Forms.Keys.Delete
				' Delete on the child list removes the element without a confirmation box. It
				' passes True to GetItemElem, while opening from this list passes False.
				If mobjDsg.EdtRemoveElem(GetItemElem(lstChdList, mobjChdNdLst, True)) Then
					RefreshAllOf(True, True, False, False, False, False, False, False, False, False, True)
				End If
				ShowPossibleDsgError()
			Case Else
				KeyUpServer((KeyCode), Shift, 0)
		End Select
	End Sub
	
	Private Sub lstChdList_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstChdList.MouseDown
        SetNewEvent()
        mblnOnMouseClick = True
    End Sub

    Private Sub lstChdList_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstChdList.MouseMove
        SetNewEvent()
        SetListForContext(lstChdList)
    End Sub

    Private Sub lstChdList_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstChdList.MouseUp
        SetNewEvent()
        mblnOnMouseClick = False
    End Sub
	
	Private Sub lstChgList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstChgList.SelectedIndexChanged
		' Selecting a row in the changed list opens that element immediately through the
		' double-click path, which also calls SetNewEvent.
		lstChgList_DoubleClick(lstChgList, New System.EventArgs())
	End Sub
	
	Private Sub lstChgList_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstChgList.DoubleClick
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		If Not ToNavigPrepare() Then Exit Sub
		If mobjDsg.NvgOpenElem(GetItemElem(lstChgList, mobjChgNdLst, True), "") Then
			RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
		End If
		ShowPossibleDsgError()
	End Sub
	
	Private Sub lstChgList_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstChgList.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Delete Then
            ' The changed list uses its own confirmation message, selected by the different rpLang
            ' index, before it removes an element.
            If MsgBox(RpTransfer.rpLang(msClassName, 1, 6, 1, False, "", False), vbYesNo) = vbYes Then
                If mobjDsg.EdtRemoveElem(GetItemElem(lstChgList, mobjChgNdLst, True)) Then
                    RefreshAllOf(True, True, False, False, False, False, False, False, False, False, True)
                End If
                ShowPossibleDsgError()
            End If
        Else
            KeyUpServer(KeyCode, Shift, 0)
        End If
    End Sub
	
	Private Sub lstChgList_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstChgList.MouseDown
		SetNewEvent()
		mblnOnMouseClick = True
	End Sub
	
	Private Sub lstChgList_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstChgList.MouseMove
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		SetListForContext(lstChgList)
	End Sub
	
	Private Sub lstChgList_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstChgList.MouseUp
		SetNewEvent()
		mblnOnMouseClick = False
	End Sub
	
	Private Sub lstQuickOffer_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstQuickOffer.Click
		
		
	End Sub
	
	Private Sub lstQuickOffer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstQuickOffer.SelectedIndexChanged
		SetNewEvent()
        If Not DsgDrivs Then Exit Sub
        ' A selection in the quick-offer list is applied through SelectQkoItem with zero and empty
        ' arguments and the final flag set to True.
        SelectQkoItem(0, "", 0, True)
    End Sub

	Private Sub lstQuickOffer_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstQuickOffer.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		' Quick-offer key releases go straight to the shared key handler, with no SetNewEvent or
		' DsgDrivs check first.
		KeyUpServer(KeyCode, Shift, 0)
    End Sub
	
	Private Sub lstSblList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSblList.SelectedIndexChanged
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
        If Not ToNavigPrepare() Then Exit Sub
        ' A sibling selection navigates at once; the click that starts a double click can already
        ' raise this event before the DoubleClick handler runs.
        If mobjDsg.NvgOpenElem(GetItemElem(lstSblList, mobjSblNdLst, True), "") Then
            RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
        End If
        ' Under Option Compare Text the "Def" suffix test ignores case, so a node named "typedef"
        ' matches. The page is redrawn only when the definitions panel sits more than 11 pixels
        ' from the left.
        If (Not mobjDsg.NvgActualDefElm Is Nothing And pctDefinitions.Left > 11) Then
            If (VB.Right(mobjDsg.NvgActualDefElm.nodeName, 3) = "Def") Then
                ChangeDefPageContent(False)
            End If
        End If
        ShowPossibleDsgError()
    End Sub
	
	Private Sub lstSblList_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSblList.DoubleClick
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		If Not ToNavigPrepare() Then Exit Sub
		' The double-click calls NvgOpenFirstElemOf, not NvgOpenElem, so selecting and
		' double-clicking a sibling make different navigation calls.
		If mobjDsg.NvgOpenFirstElemOf(GetItemElem(lstSblList, mobjSblNdLst, True)) Then
			RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
		End If
		ShowPossibleDsgError()
	End Sub
	
	Private Sub lstSblList_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstSblList.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		mintLstKC = (KeyCode)
	End Sub
	
	Private Sub lstSblList_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstSblList.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		If Not mintLstKC = (KeyCode) Then Exit Sub 'Duplicate KeyCode detection
		mintLstKC = - 1
		
		HideAllFastMenus(False)
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Back
                GoToParent()
            Case System.Windows.Forms.Keys.Enter
                ' Enter follows the double-click route (NvgOpenFirstElemOf), not the selection
                ' route.
                lstSblList_DoubleClick(lstSblList, New System.EventArgs())
            Case System.Windows.Forms.Keys.Delete
                ' The sibling list passes False to GetItemElem when deleting, but True when
                ' opening.
                If mobjDsg.EdtRemoveElem(GetItemElem(lstSblList, mobjSblNdLst, False)) Then
                    RefreshAllOf(True, True, False, False, False, False, False, False, False, False, True)
                End If
                ShowPossibleDsgError()
            Case Else
                KeyUpServer(KeyCode, Shift, 0)
        End Select
    End Sub
	
	Private Sub lstSblList_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstSblList.MouseDown
		SetNewEvent()
		mblnOnMouseClick = True
	End Sub
	
	Private Sub lstSblList_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstSblList.MouseMove
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		SetListForContext(lstSblList)
	End Sub
	
	Private Sub lstSblList_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstSblList.MouseUp
		SetNewEvent()
		mblnOnMouseClick = False
	End Sub
	
	Private Sub pctFndTools_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles pctFndTools.MouseMove
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		HideAllFastMenus(False)
	End Sub
	
    Private Sub pctProperts_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles pctProperts.MouseDown
        SetNewEvent()
        mblnOnMouseClick = True
    End Sub

    Private Sub pctProperts_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles pctProperts.MouseUp
        SetNewEvent()
        mblnOnMouseClick = False
        HideAllFastMenus(False)
        ' Releasing the mouse over the properties panel also closes the quick-offer list as well
        ' as the fast menus.
        HideQuickOffer()
    End Sub
	
	Private Sub pctProperts_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles pctProperts.MouseMove
		SetNewEvent()
		If Not DsgDrivs Then Exit Sub
		HideAllFastMenus(False)
	End Sub
	
	Private Sub pctPropGoToRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pctPropGoToRef.Click
        ' The picture-box click forwards to the matching image's click handler, so both controls
        ' trigger one action; the help reference below does the same.
        imgPropGoToRef_Click(imgPropGoToRef, New System.EventArgs())
    End Sub
	
	Private Sub pctPropHelpRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pctPropHelpRef.Click
        imgItemHelp_Click(imgItemHelp, New System.EventArgs())
    End Sub
	
	Private Sub tmrSaving_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrSaving.Tick
		' The timer counts its ticks, and the save interval is counted in those ticks.
		Dim lngInterval As Short
		
		mintTimer = mintTimer + 1
        ' The setting is read on every tick, so a change takes effect without restarting the
        ' timer.
        lngInterval = GetIntSetting("other/@save-interval")
        ' An interval of 0 or less turns autosave off, but the counter was already incremented and
        ' keeps rising; once an interval is set again, a counter that is already past it saves on
        ' the next tick.
        If lngInterval <= 0 Then Exit Sub
		' Example: with an interval of 5, ticks 1 to 4 return here, tick 5 saves the draft, and
		' the counter restarts from 0.
		If mintTimer < lngInterval Then Exit Sub
		DoAproposDraftSave(True)
		mintTimer = 0
	End Sub
	
	Private Sub txtAddLabel_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAddLabel.Enter
		SetNewEvent()
		' mblnAddFocused is True while either add box has focus; each box's Leave event clears it
		' again.
		mblnAddFocused = True
	End Sub
	
	Private Sub txtAddLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAddLabel.TextChanged
		SetNewEvent()
		' The name box is rebuilt from the label on every edit, so anything typed into the name
		' box is overwritten by the next label change. The fourth argument is False when the
		' displayed element's node name contains "Def" (ignoring case), for example "TypeDef", and
		' True otherwise.
		txtAddName.Text = RpTransfer.rpU.ConvertToQName(txtAddLabel.Text, False, False, CBool(IIf(InStr(1, mobjDsg.DisplElm.nodeName, "Def", CompareMethod.Text) > 0, False, True)), False, 0, False)
	End Sub
	
	Private Sub txtAddLabel_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtAddLabel.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		SetNewEvent()
		' Key presses in the add boxes go to CheckAddKeyDown; the name box below does the same.
		CheckAddKeyDown((KeyCode))
	End Sub
	
	Private Sub txtAddLabel_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtAddLabel.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		' Enter and Escape are kept away from the shared key handler, so in the add boxes they act
		' only through CheckAddKeyDown on KeyDown.
		If Not (KeyCode = System.Windows.Forms.Keys.Enter) And Not (KeyCode = System.Windows.Forms.Keys.Escape) Then
			KeyUpServer((KeyCode), Shift, 0)
		End If
    End Sub

    Private Sub txtAddLabel_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAddLabel.Leave
        SetNewEvent()
        mblnAddFocused = False
    End Sub
	
	Private Sub txtAddName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAddName.Enter
		SetNewEvent()
		mblnAddFocused = True
	End Sub
	
	Private Sub txtAddName_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtAddName.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		SetNewEvent()
		CheckAddKeyDown((KeyCode))
	End Sub
	
	Private Sub txtAddName_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtAddName.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		If Not (KeyCode = System.Windows.Forms.Keys.Enter) And Not (KeyCode = System.Windows.Forms.Keys.Escape) Then
			KeyUpServer((KeyCode), Shift, 0)
		End If
	End Sub
	
	Private Sub txtAddName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAddName.Leave
		SetNewEvent()
		mblnAddFocused = False
	End Sub
	
	Private Sub txtFndPropName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFndPropName.TextChanged
		If Not DsgDrivs Then Exit Sub
		' The property name is cached on every edit, so a later search reads the current text
		' without querying the control.
		mobjDsg.FndCachePrpNm = txtFndPropName.Text
	End Sub
	
	Private Sub txtFndPropName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFndPropName.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
        SetNewEvent()
        If Not DsgDrivs Then
        Else
            HideAllFastMenus(False)
            ' Keys.Enter is 13, the same code as the carriage-return character that KeyPress
            ' delivers for Enter, so this comparison detects Enter.
            If KeyAscii = System.Windows.Forms.Keys.Enter Then
                FindFieldValue(True)
            Else
                ' Reset indexes
                mintSubPrIdx = 0
                ' Typing any other character zeroes the three search counters; repeated Enter
                ' presses leave them as they are.
                mintPropIdx = 0
                mintItemIdx = 0
            End If
        End If
        ' KeyAscii is not changed here, so the character goes back unchanged and is marked handled
        ' only when its code is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
	
	Private Sub txtFndPropName_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtFndPropName.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		' Enter runs FindFieldValue in KeyPress.
		KeyUpServer((KeyCode), Shift, 0)
	End Sub
	
	Private Sub txtFndReplaceVal_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFndReplaceVal.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		SetNewEvent()
		' The keystroke is replayed into the value box's KeyPress handler with a new argument
		' object. Enter in the replace box therefore runs the search, other keys zero the
		' counters, and nothing done there affects this event.
		txtFndValue_KeyPress(txtFndValue, New System.Windows.Forms.KeyPressEventArgs(Chr(KeyAscii)))
		If Not DsgDrivs Then
		Else
			' Editing the replacement clears FndCacheXpMode, the same as typing in the value box.
			mobjDsg.FndCacheXpMode = False
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub txtFndReplaceVal_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtFndReplaceVal.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		' KeyUp, not KeyPress, caches the replace text: only now does it hold the keystroke.
		If DsgDrivs Then mobjDsg.FndCacheReplc = txtFndReplaceVal.Text
		KeyUpServer((KeyCode), Shift, 0)
	End Sub
	
	Private Sub txtFndReplaceVal_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtFndReplaceVal.MouseDown
		SetNewEvent()
		mblnOnMouseClick = True
    End Sub

    Private Sub txtFndReplaceVal_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtFndReplaceVal.MouseUp
        SetNewEvent()
        mblnOnMouseClick = False
    End Sub

    Private Sub txtFndValue_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFndValue.SelectedIndexChanged
        If Not DsgDrivs Then Exit Sub
        ' Picking an entry from a find box's drop-down caches it and searches straight away, with
        ' no Enter needed; the replace and property-name boxes below work the same way.
        mobjDsg.FndCacheValue = txtFndValue.Text
        FindFieldValue(True)
    End Sub
    Private Sub txtFndReplaceVal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFndReplaceVal.SelectedIndexChanged
        If Not DsgDrivs Then Exit Sub
        mobjDsg.FndCacheReplc = txtFndReplaceVal.Text
        FindFieldValue(True)
    End Sub

    Private Sub txtFndPropName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFndPropName.SelectedIndexChanged
        If Not DsgDrivs Then Exit Sub
        mobjDsg.FndCachePrpNm = txtFndPropName.Text
        FindFieldValue(True)
    End Sub

    Private Sub txtFndValue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFndValue.TextChanged
        If Not DsgDrivs Then Exit Sub
        ' Typing a value clears FndCacheXpMode before the new text is cached.
        mobjDsg.FndCacheXpMode = False
        mobjDsg.FndCacheValue = txtFndValue.Text
    End Sub

    Private Sub txtFndValue_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFndValue.KeyPress
        SetNewEvent()
        ' The value box's KeyPress and the replace box (through the forwarded call) share one
        ' routine, so both apply the same Enter and counter rules.
        FndValueKeyServer(Asc(eventArgs.KeyChar))
    End Sub
	
	''' <summary>
	''' Enter runs the search; any other character zeroes the counters. This is the same logic as
	''' the property-name KeyPress handler.
	''' </summary>
	Private Sub FndValueKeyServer(ByVal KeyAscii As Short)
		If Not DsgDrivs Then Exit Sub
		HideAllFastMenus(False)
		If KeyAscii = System.Windows.Forms.Keys.Enter Then
			FindFieldValue(True)
		Else
			' Reset indexes
            mintSubPrIdx = 0
			mintPropIdx = 0
            mintItemIdx = 0
        End If
	End Sub
	
	Private Sub txtFndValue_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtFndValue.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
        ' Enter is handled in KeyPress.
        KeyUpServer(KeyCode, Shift, 0)
    End Sub

    Private Sub txtFndValue_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtFndValue.MouseDown
        SetNewEvent()
        ' A mouse press in the value box sets the shared click flag, the same as in the other find
        ' boxes.
        mblnOnMouseClick = True
    End Sub

End Class
