' Routes the designer form's user-interface events to its editing, search, bookmark, change-view
' and help routines. Many handlers first call SetNewEvent and then return at once while DsgDrivs
' is False. Code that changes controls itself clears DsgDrivs for the duration, so these handlers
' ignore those changes. Key-up events on most controls go to KeyUpServer with the key code and a
' modifier mask. Label clicks reuse the matching image handlers, and both arrows of each
' collapsible pane toggle that same pane. Option Compare Text makes string comparisons here
' case-insensitive, so the help-mode test also matches "None".
Option Compare Text

Partial Friend Class frmXdsDesigner
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses of this class can attach to them; the add-type
    ''' combo and the Cancel, Insert and Append buttons are the ones handled in this file.
    ''' </summary>
    Public WithEvents imgCloseHelp As PictureBox
    Public WithEvents webPropHelp As WebBrowser
    Public WithEvents pctPropHelp As Panel
    Public WithEvents pctAddItem As Panel
    Public WithEvents cmbAddType As ComboBox
    Public WithEvents txtAddLabel As TextBox
    Public WithEvents txtAddName As TextBox
    Public WithEvents cmdAddCancel As Button
    Public WithEvents cmdAddInsert As Button
    Public WithEvents cmdAddAppend As Button
    Public WithEvents imgAddIcon2 As PictureBox
    Public WithEvents imgAddIcon As PictureBox
    Public WithEvents lblAddTitle As Label
    Public WithEvents lblAddType As Label
    Public WithEvents lblAddDelim As Label
    Public WithEvents lblAddLabel As Label
    Public WithEvents lblAddName As Label

    ''' <summary>
    ''' Records that the add-type combo has focus; the Leave handler clears the same flag.
    ''' </summary>
    Private Sub cmbAddType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAddType.Enter
        SetNewEvent()
        mblnAddFocused = True
    End Sub
	
    Private Sub cmbAddType_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmbAddType.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData carries Shift, Control and Alt as the bits &H10000, &H20000 and &H40000, so
        ' integer division by &H10000 gives a 1/2/4 mask; for example Ctrl+Shift+A is &H30041,
        ' which gives 3.
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000
		
        SetNewEvent()
		
        ' Every key pressed in the combo goes through CheckAddKeyDown, including Return and
        ' Escape.
        CheckAddKeyDown(KeyCode)
		
    End Sub
	
    Private Sub cmbAddType_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmbAddType.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000
		
        ' Return and Escape are not passed to KeyUpServer from this combo; here they reach only
        ' CheckAddKeyDown through the KeyDown handler.
        If (KeyCode <> Keys.Return) And (KeyCode <> Keys.Escape) Then
			KeyUpServer(KeyCode, ShiftKey, 0)
		End If
		
    End Sub
	
    Private Sub cmbAddType_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAddType.Leave
        SetNewEvent()
        mblnAddFocused = False
    End Sub
	
    Private Sub cmdAddAppend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddAppend.Click
        SetNewEvent()
        ' Passes 0 as the position; the Insert button computes a position from the list selection
        ' instead.
        AddTagFromPctBox(0)
    End Sub
	
    Private Sub cmdAddAppend_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdAddAppend.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        KeyUpServer(KeyCode, ShiftKey, 0)
    End Sub
	
    Private Sub cmdAddCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddCancel.Click
        SetNewEvent()
        pctAddItem.Visible = False
    End Sub
	
    Private Sub cmdAddCancel_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdAddCancel.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        KeyUpServer(KeyCode, ShiftKey, 0)
    End Sub
	
    Private Sub cmdAddInsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddInsert.Click
        SetNewEvent()
        ' Passes the one-based position after the selected item of mobjListForAdd; selected index
        ' 2 gives 3, and with no selection SelectedIndex is -1, so the value is 0, the same one
        ' Append passes.
        AddTagFromPctBox(CShort(mobjListForAdd.SelectedIndex + 1))
    End Sub
	
    Private Sub cmdAddInsert_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdAddInsert.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        KeyUpServer(KeyCode, ShiftKey, 0)
    End Sub
	
    Private Sub frmXdsDesigner_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A close whose cause cannot be determined is cancelled; any other reason runs ForceClose
        ' and lets the form close.
        If e.CloseReason = CloseReason.None Then
			e.Cancel = True
        Else
            ForceClose()
        End If
    End Sub
	
	''' <summary>
	''' Callable from outside the form; mblnSkipFileCheck is set before DoAproposDraftSave runs, and
	''' LoadingStatus is set only after the draft save returns.
	''' </summary>
	Public Sub ForceClose()
		mblnSkipFileCheck = True
        DoAproposDraftSave(False)
        LoadingStatus = True
    End Sub
	
    Private Sub frmXdsDesigner_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000
		
        KeyUpServer(KeyCode, ShiftKey, 0)
    End Sub
	
    Private Sub frmXdsDesigner_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        SetNewEvent()
        mblnOnMouseClick = True
    End Sub
	
    Private Sub frmXdsDesigner_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
		SetNewEvent()
		mblnOnMouseClick = False
	End Sub
	
    Private Sub chkFndInDef_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFndInDef.CheckStateChanged
        ' Returns while DsgDrivs is False, so changes made by code do not start a new search.
        If Not DsgDrivs Then Exit Sub

        ' Stores the check state in the designer object and then reruns FindFieldValue so the
        ' results reflect the new setting.
        mobjDsg.FndCacheInDef = chkFndInDef.CheckState <> 0
		FindFieldValue(False)

    End Sub
	
    Private Sub chkChgDefsOnly_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkChgDefsOnly.CheckStateChanged
        Dim vntValue As String

        If Not DsgDrivs Then Exit Sub

        ' The setting is saved as the text "true" or "false" under window/other, then the change
        ' view is rebuilt to apply it.
        vntValue = IIf(chkChgDefsOnly.CheckState <> 0, "true", "false")
		SetSetting("window/other", "only-def-chngs", vntValue, False)
		RefreshChgView(True)

    End Sub
	
    Private Sub chkChgDefsOnly_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles chkChgDefsOnly.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        KeyUpServer(KeyCode, ShiftKey, 0)
    End Sub
	
    Private Sub imgAddChild_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgAddChild.Click
        SetNewEvent()

        HideQuickOffer()

        ' Opens the adding box for children of the displayed element, using the children pane and
        ' its list.
        ShowItemAddingBox(mobjDsg.DisplElm, pctChildren, lstChdList)
    End Sub

    Private Sub imgAddItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgAddItem.Click
        ' A negative mintNewPropIdx means no property row is being inserted, so a new one starts
        ' at GetVisiblePropsCount(), after the visible properties.
        If mintNewPropIdx < 0 Then
            HideQuickOffer()

            StartPropertyInserting(GetVisiblePropsCount())

        Else

            ' A row is already pending, so it is checked and focused; an empty name leaves it open
            ' for typing, and a filled name finishes the insertion.
            ServeInputMissing(mintNewPropIdx)
            TxtPropName(mintNewPropIdx).Focus()

            If TxtPropName(mintNewPropIdx).Text = "" Then
            Else
                FinishPropertyInserting(False)
            End If

        End If
    End Sub

    Private Sub imgAddSibling_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgAddSibling.Click
        SetNewEvent()

        HideQuickOffer()

        ' Siblings are children of the displayed element's parent, so the parent element is passed
        ' with the siblings pane and list.
        ShowItemAddingBox(RpTransfer.rpU.GetParentElement(mobjDsg.DisplElm), pctSiblings, lstSblList)
    End Sub
	
    Private Sub imgBkmRemoveAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgBkmRemoveAll.Click
        SetNewEvent()
        RemoveAllBookmarks()
    End Sub
	
    Private Sub imgBkmDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgBkmDown.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingBookmarks()
    End Sub
	
    Private Sub imgBkmDown_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgBkmDown.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingBookmarks()
    End Sub
	
    Private Sub imgBkmUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgBkmUp.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingBookmarks()
    End Sub
	
    Private Sub imgBkmUp_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgBkmUp.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingBookmarks()
    End Sub

    ''' <summary>
    ''' Moves the selected element of a sibling or child list one place later among its element
    ''' siblings and keeps the list selection on it.
    ''' </summary>
    Private Sub MoveItemDown()
        Dim objElem As MSXML2.IXMLDOMElement, objInsPoint As MSXML2.IXMLDOMElement
        Dim intIdx As Short, intOldIndex As Short

        SetNewEvent()

        If DsgDrivs = False Then Exit Sub

        'inspection of new valued of controls
        InteruptPropertyInserting()

        ' Only the sibling and child lists can reorder elements; for any other list the pending
        ' insertion has been ended and nothing else happens.
        If Not IsItSblOrChdListBox(mobjListForMenu) Then Exit Sub

        objElem = GetItemElem(mobjListForMenu, Nothing, False)

        If objElem Is Nothing Then Exit Sub

        intOldIndex = mobjListForMenu.SelectedIndex

        ' The last list item cannot move down.
        If intOldIndex < mobjListForMenu.Items.Count - 1 Then
            ' intIdx is the element's one-based position among its element siblings; with one
            ' element before it the value is 2.
            intIdx = CShort(objElem.selectNodes("preceding-sibling::*").length + 1)
            ' The element is placed before the sibling two ahead of it, which moves it past its
            ' next sibling; at position 2 of 4 it goes before item 4, and position 3 is passed as
            ' the new index.
            objInsPoint = objElem.selectSingleNode("following-sibling::*[2]")
            If mobjDsg.EdtMoveElem(objElem, objElem.parentNode, objInsPoint, False, intIdx, intIdx + 1) Then
                ' DsgDrivs stays False while the selection moves and the views refresh, so
                ' handlers that check it do not react to these changes.
                DsgDrivs = False
                mobjListForMenu.SelectedIndex = IIf(intOldIndex + 1 >= mobjListForMenu.Items.Count, 0, intOldIndex + 1)
                RefreshElmView(True, True, True)
                RefreshChgView(True)
                DsgDrivs = True

            End If
            ' Runs whether or not the move succeeded.
            ShowPossibleDsgError()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors MoveItemDown but moves the selected element one place earlier among its element
    ''' siblings.
    ''' </summary>
    Private Sub MoveItemUp()
        Dim objElem As MSXML2.IXMLDOMElement
        Dim intIdx As Short, intOldIndex As Short

        SetNewEvent()

        If DsgDrivs = False Then Exit Sub

        'inspection of new valued of controls
        InteruptPropertyInserting()

        If Not IsItSblOrChdListBox(mobjListForMenu) Then Exit Sub

        objElem = GetItemElem(mobjListForMenu, Nothing, False)

        If objElem Is Nothing Then Exit Sub

        intOldIndex = mobjListForMenu.SelectedIndex

        ' The first list item cannot move up.
        If intOldIndex <> 0 Then
            intIdx = CShort(objElem.selectNodes("preceding-sibling::*").length + 1)
            ' preceding-sibling is a reverse axis, so [1] is the nearest earlier sibling; an
            ' element at position 3 is placed before position 2 and becomes 2, passed as intIdx -
            ' 1.
            If mobjDsg.EdtMoveElem(objElem, objElem.parentNode, objElem.selectSingleNode("preceding-sibling::*[1]"), False, intIdx, intIdx - 1) Then
                DsgDrivs = False
                mobjListForMenu.SelectedIndex = IIf(intOldIndex <= 0, mobjListForMenu.Items.Count - 1, intOldIndex - 1)
                RefreshElmView(True, True, True)
                RefreshChgView(True)
                DsgDrivs = True

            End If
            ShowPossibleDsgError()
        End If

    End Sub

    Private Sub SwitchHelpView()
        ' Any mode other than "none" counts as help being shown, so the call closes it.
        If mstrHlpMode = "none" Then
            ShowPropertyHelp(False)
        Else
            HidePropertyHelp()
        End If
    End Sub

    Private Sub imgFmnToParent_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        SetNewEvent()

        ' The click flag is held True during GoToParent, the same flag the form's MouseDown and
        ' MouseUp handlers set and clear.
        mblnOnMouseClick = True
        GoToParent()
        mblnOnMouseClick = False
    End Sub

    Private Sub imgFndDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgFndDown.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        ' Both arrows of the found-items pane and their double-clicks call the same toggle.
        hidingFound()
    End Sub
	'Hide and show table of found items
    Private Sub imgFndDown_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgFndDown.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingFound()
    End Sub

    Private Sub imgFndExtend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgFndExtend.Click
        ' DsgDrivs is held False while the search text is cleared, the guard the handlers here
        ' check before acting.
        DsgDrivs = False
        txtFndValue.Text = ""
        DsgDrivs = True

    End Sub

    Private Sub imgFndGo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgFndGo.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        ' The first argument is True only when mblnChngXPath is False; the replace button passes
        ' False and True instead.
        ShowNextFndValue(Not mblnChngXPath, False)
		
	End Sub
	
    Private Sub imgFndGo_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgFndGo.DoubleClick
        ' A double-click runs the same find step as a click.
        imgFndGo_Click(imgFndGo, New System.EventArgs())
    End Sub

    Private Sub imgFndReplace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgFndReplace.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        ShowNextFndValue(False, True)
	End Sub

    Private Sub imgFndReplace_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgFndReplace.DoubleClick
        imgFndReplace_Click(imgFndReplace, New System.EventArgs())
    End Sub

    Private Sub imgFndUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgFndUp.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingFound()
	End Sub
	
    Private Sub imgFndUp_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgFndUp.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingFound()
    End Sub
	
    Private Sub imgChdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgChdDown.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingChildren()
	End Sub
	
    Private Sub imgChdDown_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgChdDown.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingChildren()
    End Sub
	
    Private Sub imgChdUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgChdUp.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingChildren()
	End Sub
	
    Private Sub imgChdUp_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgChdUp.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingChildren()
    End Sub
	
    Private Sub imgChgDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgChgDown.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingChanged()
	End Sub
	
    Private Sub imgChgDown_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgChgDown.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingChanged()
    End Sub
	
    Private Sub imgChgUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgChgUp.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingChanged()
    End Sub
	
    Private Sub imgChgUp_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgChgUp.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingChanged()
    End Sub

    Private Sub imgItemHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgItemHelp.Click
        SetNewEvent()
        SwitchHelpView()
    End Sub

    ''' <summary>
    ''' Plain mouse movement over the help image shows the fast help; it does not call SetNewEvent.
    ''' </summary>
    Private Sub imgItemHelp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles imgItemHelp.MouseMove
        ShowFastHelp()
    End Sub

    Private Sub imgPropGoToRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgPropGoToRef.Click
        SetNewEvent()
        HideQuickOffer()
        ' The views are refreshed only when NvgOpenRefered reports that it opened the referenced
        ' item.
        If mobjDsg.NvgOpenRefered() Then
            RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
        End If

    End Sub

    Private Sub imgRemovItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgRemovItem.Click
        SetNewEvent()
        RemoveProperty(0)
    End Sub
	
    Private Sub imgSblDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgSblDown.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingSiblings()
	End Sub
	'Hide items
    Private Sub imgSblDown_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgSblDown.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingSiblings()
    End Sub

    Private Sub imgSblUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgSblUp.Click
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingSiblings()
	End Sub
	
    Private Sub imgSblUp_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgSblUp.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        hidingSiblings()
    End Sub
	'Load frmViewComplXDS
    Private Sub imgViewInCompl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgViewInCompl.Click
        Dim strOwner As String

        ' The comparison view needs an earlier version to compare with, so with one version or
        ' fewer only a message is shown.
        If RpTransfer.rpSettings.AppSettings.VersionsCount <= 1 Then
            MsgBox(RpTransfer.rpLang("frmXdsDesigner", 1, 1, 1), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, RpTransfer.rpData.Caption)

        Else
            strOwner = RpTransfer.rXdU.GetOwnerDefName(mobjDsg.DisplElm)
            ' Without an owner definition name there is no start reference for the view, so a
            ' message is shown instead.
            If strOwner = "" Then
                MsgBox(RpTransfer.rpLang("frmXdsDesigner", 1, 2, 1), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, RpTransfer.rpData.Caption)
            Else
                pctAlert.Visible = True
                lblAlert.Text = vbCrLf & RpTransfer.rpLang("frmXdsDesigner", 1, 3, 1)
                ' Refresh followed by DoEvents paints the alert before the viewer loads.
                Me.Refresh()
                Application.DoEvents()

                With RpTransfer.rpFrmLdr.ViewComplXDS
                    ' Loads the version whose "subfolder" property belongs to the last-but-one
                    ' version.
                    .VersionToXDSLoad = RpTransfer.rpSettings.AppSettings.VersionsLastButOneVersnPropValue("subfolder")
                    ' The start reference is the owner definition name followed by the in-document
                    ' reference of the displayed segment.
                    .RefToStartShow = strOwner & mobjDsg.InDocSegmRef(True)
                End With

                lblAlert.Text = vbCrLf & RpTransfer.rpLang("frmXdsDesigner", 1, 4, 1)
                ' The viewer is shown modally, so the form repaints only after it closes.
                RpTransfer.rpFrmLdr.ViewComplXDS.ShowDialog()
                Me.Refresh()
                Application.DoEvents()
            End If
        End If
    End Sub

	Private Sub lblActDefRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblActDefRef.Click
		' Click and double-click differ only in the first argument passed to ShowDefinitions.
		ShowDefinitions(True, True, False)
		
	End Sub
	
    Private Sub lblActDefRef_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblActDefRef.DoubleClick
        ShowDefinitions(False, True, False)
    End Sub
	
    Private Sub lblActDefRef_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblActDefRef.MouseMove
        ' The page content is changed only while the definitions are hidden.
        If mblnDefVisible = True Then Exit Sub

        ChangeDefPageContent(1)
    End Sub

    Private Sub lblAddChild_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblAddChild.Click
        ' The three "add" labels pass control to their image handlers, so both controls act the
        ' same way.
        imgAddChild_Click(imgAddChild, New System.EventArgs())
    End Sub

    Private Sub lblAddItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblAddItem.Click
        imgAddItem_Click(imgAddItem, New System.EventArgs())
    End Sub

    Private Sub lblAddSibling_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblAddSibling.Click
        imgAddSibling_Click(imgAddSibling, New System.EventArgs())
    End Sub

    Private Sub lblBkmCaption_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblBkmCaption.DoubleClick
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        ' Double-clicking the bookmarks caption toggles the pane in the same way as its arrows.
        hidingBookmarks()
    End Sub

    Private Sub lblBkmCaption_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblBkmCaption.MouseMove
        SetNewEvent()
        If Not DsgDrivs Then Exit Sub

        ' Moving over the bookmarks caption closes any open fast menus, but only while DsgDrivs is
        ' True.
        HideAllFastMenus(False)
    End Sub

End Class
