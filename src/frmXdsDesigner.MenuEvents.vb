' Turns clicks on the designer's main menu, toolbar and segment and bookmark context menus into
' calls on the shared designer object mobjDsg, then refreshes only the affected views. Most
' handlers first call SetNewEvent, close fast menus or the quick offer, and call
' InteruptPropertyInserting; views are refreshed only when the mobjDsg call returns True. Segment
' context actions work on mobjListForMenu and NdLstForMenu, and characters 4 to 6 of the list's
' name ("Sbl" or "Chd") decide whether the target is the parent of the displayed element or the
' displayed element itself. The recent-XDS entries are refilled from a Dir() enumeration whenever
' the File menu or the Open button drop-down opens, and the numbered open handlers read their file
' name back from mstmMainOpenXds. Option Compare Text makes the string comparisons here, including
' those Select Case tests, case-insensitive.
Option Compare Text

Imports System.Diagnostics.CodeAnalysis
Imports sellaVan.clsReplications.clsCrsXDS.clsCrsSbl
Imports sellaVan.clsReplications.clsCrsXDS.clsCrsSys

Partial Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the file whose name FulfillXdsMenuItems last wrote into slot 1 of mstmMainOpenXds; the
    ''' six handlers below do the same for slots 2 to 7.
    ''' </summary>
    Private Sub tsmMainOpenXds01_Click(sender As Object, e As EventArgs) Handles tsmMainOpenXds01.Click

        HideAllFastMenus(False)
        OpenSingleXdsByName(mstmMainOpenXds(1).Text, False)

    End Sub
    Private Sub tsmMainOpenXds02_Click(sender As Object, e As EventArgs) Handles tsmMainOpenXds02.Click

        HideAllFastMenus(False)
        OpenSingleXdsByName(mstmMainOpenXds(2).Text, False)

    End Sub
    Private Sub tsmMainOpenXds03_Click(sender As Object, e As EventArgs) Handles tsmMainOpenXds03.Click

        HideAllFastMenus(False)
        OpenSingleXdsByName(mstmMainOpenXds(3).Text, False)

    End Sub
    Private Sub tsmMainOpenXds04_Click(sender As Object, e As EventArgs) Handles tsmMainOpenXds04.Click

        HideAllFastMenus(False)
        OpenSingleXdsByName(mstmMainOpenXds(4).Text, False)

    End Sub
    Private Sub tsmMainOpenXds05_Click(sender As Object, e As EventArgs) Handles tsmMainOpenXds05.Click

        HideAllFastMenus(False)
        OpenSingleXdsByName(mstmMainOpenXds(5).Text, False)

    End Sub
    Private Sub tsmMainOpenXds06_Click(sender As Object, e As EventArgs) Handles tsmMainOpenXds06.Click

        HideAllFastMenus(False)
        OpenSingleXdsByName(mstmMainOpenXds(6).Text, False)

    End Sub
    Private Sub tsmMainOpenXds07_Click(sender As Object, e As EventArgs) Handles tsmMainOpenXds07.Click

        HideAllFastMenus(False)
        OpenSingleXdsByName(mstmMainOpenXds(7).Text, False)

    End Sub

    <SuppressMessage("ReSharper", "LoopVariableIsNeverChangedInsideLoop")>
    Private Sub FulfillXdsMenuItems()

        Dim i As Short

        Dim strXds As String

        ' Dir() with no arguments returns the next match of the most recent Dir call that had a
        ' pattern, and an empty string once matches run out; the loop below takes this first name
        ' and keeps asking Dir() for the next.
        strXds = mobjDsg.XdsMakeInitDir
        PaintMenuMainOpen()

        ' Slots are filled in order until strXds turns empty, and every slot after that is hidden.
        ' With three matches, slots 0 to 2 show names and every later slot is hidden. Both arrays
        ' are indexed by i, so mstmMainOpenXds needs at least as many elements as
        ' mmniMainFileOpenXds.
        For i = 0 To UBound(mmniMainFileOpenXds)
            If strXds <> "" Then
                mmniMainFileOpenXds(i).Text = strXds
                mmniMainFileOpenXds(i).Visible = True
                mstmMainOpenXds(i).Text = strXds
                mstmMainOpenXds(i).Visible = True
                ' Advances to the next match; once it returns "" the Else branch hides all
                ' remaining slots.
                strXds = Dir()
            Else
                mmniMainFileOpenXds(i).Visible = False
                mstmMainOpenXds(i).Visible = False
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Closes every open definition after an optional confirmation, backing up the draft first so
    ''' the current state is stored before the definitions close.
    ''' </summary>
    Private Sub mniMainFileCancel_Click(sender As Object, e As EventArgs) Handles mniMainFileCancel.Click

        SetNewEvent()
        HideAllFastMenus(False)
        If mobjDsg.EdtAnyChangedXDS Then
            ' With YesNoCancel, both No and Cancel leave the handler without backing up or closing
            ' anything.
            If MsgBox(rpLang("frmXdsDesigner", 5, 8, 1), MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Exit Sub
        End If
        BackupDraft(False)
        CloseActualXDSs(True)

    End Sub
    Private Sub mniMainFileSaveSet_Click(sender As Object, e As EventArgs) Handles mniMainFileSaveSet.Click

        SetNewEvent()
        HideAllFastMenus(False)

        DoAproposDraftSave(True)

    End Sub

    Private Sub mniMainFileSaveXds_Click(sender As Object, e As EventArgs) Handles mniMainFileSaveXds.Click

        SetNewEvent()
        HideAllFastMenus(False)
        SaveActualDefFile(False)

    End Sub
    Private Sub mniMainFileSaveAllXds_Click(sender As Object, e As EventArgs) Handles mniMainFileSaveAllXds.Click

        SetNewEvent()
        HideAllFastMenus(False)
        SaveAllXDSs(False)

    End Sub

    ''' <summary>
    ''' Restores a working set from a chosen .xdss backup file. An empty name means the chooser was
    ''' dismissed.
    ''' </summary>
    Private Sub mniMainFileOpenRestore_Click(sender As Object, e As EventArgs) Handles mniMainFileOpenRestore.Click

        Dim strSetName As String

        InteruptPropertyInserting()

        strSetName = frmMain.ChooseFile(rpLang("frmXdsDesigner", 5, 9, 1), rpSettings.ConfigVer.FoldersDevelopment,
                                           "", "Zálohy prac. sestav|*.xdss", False)
        If strSetName = "" Then Exit Sub

        ' On failure the designer's error text is appended to the message, and only the first
        ' RefreshAllOf area is repainted. On success the whole start view is rebuilt.
        If Not mobjDsg.RestoreBackupSet(strSetName) Then
            MsgBox(rpLang("frmXdsDesigner", 5, 10, 1) & mobjDsg.RpError, MsgBoxStyle.OkOnly, rpData.Caption)
            RefreshAllOf(True, False, False, False, False, False, False, False, False, False, False)
        Else
            SetStartView()
        End If

    End Sub

    Private Sub mnuMainHelpAbout_Click(sender As Object, e As EventArgs) Handles mnuMainHelpAbout.Click
        rpFrmLdr.About.ShowDialog()
    End Sub

    ''' <summary>
    ''' The settings dialog is modal, so SettsRefresh runs only after it closes. The resize handler
    ''' is then called directly so the layout is recomputed from the new settings.
    ''' </summary>
    Private Sub mniMainToolsSettings_Click(sender As Object, e As EventArgs) Handles mniMainToolsSettings.Click

        InteruptPropertyInserting()

        rpFrmLdr.XdsDsgSetts.ShowDialog()
        mobjDsg.SettsRefresh()

        frmXdsDesigner_Resize(Me, New EventArgs)

    End Sub

    Private Sub tsbMainTosuperior_Click(sender As Object, e As EventArgs) Handles tsbMainTosuperior.Click

        SetNewEvent()
        ' mblnOnMouseClick stays True only while GoToParent runs. It is the same flag that the
        ' toolbar MouseDown and MouseUp handlers set and clear.
        mblnOnMouseClick = True
        GoToParent()
        mblnOnMouseClick = False

    End Sub


    Private Sub tsbMainBackward_Click(sender As Object, e As EventArgs) Handles tsbMainBackward.Click

        NvgBackward()

    End Sub

    ''' <summary>
    ''' Navigation is abandoned if ToNavigPrepare returns False. Otherwise the views refresh only
    ''' when the designer actually moved back, while RefreshTools runs either way so the toolbar
    ''' state matches the history position.
    ''' </summary>
    Private Sub NvgBackward()

        SetNewEvent()
        InteruptPropertyInserting()
        HideQuickOffer()
        If Not ToNavigPrepare() Then Exit Sub
        If mobjDsg.NvgBackward() Then RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
        RefreshTools()

    End Sub

    Private Sub tsbMainForward_Click(sender As Object, e As EventArgs) Handles tsbMainForward.Click

        NvgForward()

    End Sub

    ''' <summary>
    ''' Mirror of NvgBackward that steps forward in the navigation history and uses the same refresh
    ''' flags.
    ''' </summary>
    Private Sub NvgForward()

        SetNewEvent()
        InteruptPropertyInserting()
        HideQuickOffer()
        If Not ToNavigPrepare() Then Exit Sub
        If mobjDsg.NvgForward() Then RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)
        RefreshTools()

    End Sub

    Private Sub ttxDefName_Click(sender As Object, e As EventArgs) Handles ttxDefName.Click

        ' DsgDrivs is False while the form changes controls itself, and every DsgDrivs check in
        ' this file exits early in that state.
        If Not DsgDrivs Then Exit Sub
        ttxDefName.SelectAll()

    End Sub

    ''' <summary>
    ''' Pressing Enter with non-blank text copies the name into the find box and runs a field-value
    ''' search.
    ''' </summary>
    Private Sub ttxDefName_KeyUp(sender As Object, e As KeyEventArgs) Handles ttxDefName.KeyUp

        If Not DsgDrivs Then Exit Sub
        ' Trim makes text made only of spaces count as empty, so no search runs.
        If Trim(ttxDefName.Text) = "" Then Exit Sub
        If e.KeyCode = Keys.Enter Then

            ' Clearing DsgDrivs around the copy makes any handler that checks it ignore this
            ' programmatic change; it is restored before FindFieldValue runs.
            DsgDrivs = False
            txtFndValue.Text = ttxDefName.Text
            DsgDrivs = True

            FindFieldValue(False)

        End If

    End Sub

    Private Sub tsbMainUndo_Click(sender As Object, e As EventArgs) Handles tsbMainUndo.Click

        EdtUndo()

    End Sub

    Private Sub tsbMainRedo_Click(sender As Object, e As EventArgs) Handles tsbMainRedo.Click

        EdtRedo()

    End Sub

    ''' <summary>
    ''' Undo and redo refresh the first, second and last RefreshAllOf areas, and only when the
    ''' designer reports that a step was applied.
    ''' </summary>
    Private Sub EdtUndo()
        HideQuickOffer()
        InteruptPropertyInserting()
        If mobjDsg.EdtUndoPrevStep Then RefreshAllOf(True, True, False, False, False, False, False, False, False, False, True)
    End Sub

    Private Sub EdtRedo()
        HideQuickOffer()
        InteruptPropertyInserting()
        If mobjDsg.EdtRedoNextStep Then RefreshAllOf(True, True, False, False, False, False, False, False, False, False, True)
    End Sub

    Private Sub tsbMainOpen_ButtonClick(sender As Object, e As EventArgs) Handles tsbMainOpen.ButtonClick

        SetNewEvent()
        OpenSingleXDS(False)

    End Sub

    Private Sub tsbMainSave_ButtonClick(sender As Object, e As EventArgs) Handles tsbMainSave.ButtonClick

        SetNewEvent()
        DoAproposDraftSave(True)

    End Sub
    ''' <summary>
    ''' Same action as mniMainFileSaveXds_Click, reached from the toolbar drop-down.
    ''' </summary>
    Private Sub UložitDílčíDefiniciToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles tsmMainSaveXds.Click

        SetNewEvent()
        HideAllFastMenus(False)
        SaveActualDefFile(False)

    End Sub

    Private Sub UložitVšechnaXDSToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles tsmMainSaveAllXds.Click

        SetNewEvent()
        HideAllFastMenus(False)
        SaveAllXDSs(False)

    End Sub

    Private Sub tsbMainRun_Click(sender As Object, e As EventArgs) Handles tsbMainRun.Click
        ToolsRunReplication()
    End Sub

    Private Sub mniMainToolsRun_Click(sender As Object, e As EventArgs) Handles mniMainToolsRun.Click
        ToolsRunReplication()
    End Sub

    ''' <summary>
    ''' Replication starts only when every definition saves successfully; the draft is then saved
    ''' with False and a version is created from the designer's state.
    ''' </summary>
    Private Sub ToolsRunReplication()

        If Not SaveAllXDSs(False) Then Exit Sub
        DoAproposDraftSave(False)
        frmMain.CreateVersionByDsgRun()

    End Sub

    Private Sub tsbMainGoToRef_Click(sender As Object, e As EventArgs) Handles tsbMainGoToRef.Click

        SetNewEvent()
        HideQuickOffer()
        ' Opens the referenced definition and refreshes the same views as history navigation, but
        ' only if NvgOpenRefered returns True.
        If mobjDsg.NvgOpenRefered Then RefreshAllOf(False, True, False, True, True, False, False, False, False, False, False)

    End Sub

    Private Sub tsbMainCloned_Click(sender As Object, e As EventArgs) Handles tsbMainCloned.Click

        SetNewEvent()
        HideQuickOffer()
        EditClonedDefsList()

    End Sub
    Private Sub tsbMainErrors_Click(sender As Object, e As EventArgs) Handles tsbMainErrors.Click
        ' The button stays checked while ShowErrors runs and is unchecked when it returns.
        tsbMainErrors.Checked = True
        ShowErrors()
        tsbMainErrors.Checked = False
    End Sub
    Private Sub mniMainToolsErrors_Click(sender As Object, e As EventArgs) Handles mniMainToolsErrors.Click
        ShowErrors()
    End Sub

    ''' <summary>
    ''' Shows a short alert, opens the main form's error list window, and then closes any fast
    ''' menus.
    ''' </summary>
    Private Sub ShowErrors()

        myAlertShow(rpLang("frmXdsDesigner", 5, 11, 1))

        frmMain.ShowErrorListWindow()
        HideAllFastMenus(False)

    End Sub

    Private Sub tsbMainAnalyse_Click(sender As Object, e As EventArgs) Handles tsbMainAnalyse.Click
        ' The button stays checked while the analysis window is being shown and is unchecked
        ' afterwards.
        tsbMainAnalyse.Checked = True
        ShowCompAnalyse()
        tsbMainAnalyse.Checked = False
    End Sub
    Private Sub mniMainToolsAnalyse_Click(sender As Object, e As EventArgs) Handles mniMainToolsAnalyse.Click

        ShowCompAnalyse()

    End Sub

    ''' <summary>
    ''' Same sequence as ShowErrors, but opens the completeness-analysis window, passing True.
    ''' </summary>
    Private Sub ShowCompAnalyse()

        myAlertShow(rpLang("frmXdsDesigner", 6, 1, 1))

        frmMain.ShowComplAnalyseWindow(True)
        HideAllFastMenus(False)

    End Sub

    Private Sub mnuMainHelpContext_Click(sender As Object, e As EventArgs) Handles mniMainHelpContext.Click
        ShowContextHelp()
    End Sub
    Private Sub tsbMainHelp_Click(sender As Object, e As EventArgs) Handles tsbMainHelp.Click
        ShowContextHelp()
    End Sub

    ''' <summary>
    ''' Context help from the menu and from the toolbar both go through this sequence, which stops
    ''' any property input before switching the help view.
    ''' </summary>
    Private Sub ShowContextHelp()

        SetNewEvent()
        InteruptPropertyInserting()
        SwitchHelpView()

    End Sub

    Private Sub tsbMainStandby_Click(sender As Object, e As EventArgs) Handles tsbMainStandby.Click

        Close()

    End Sub

    Private Sub mniMainClose_Click(sender As Object, e As EventArgs) Handles mniMainClose.Click

        Close()

    End Sub

    ''' <summary>
    ''' The flag stays True from mouse press to release on the toolbar, so code running during a
    ''' toolbar click can see that it came from the mouse.
    ''' </summary>
    Private Sub tstMainTools_MouseDown(sender As Object, e As MouseEventArgs) Handles tstMainTools.MouseDown

        SetNewEvent()
        mblnOnMouseClick = True

    End Sub

    Private Sub tstMainTools_MouseUp(sender As Object, e As MouseEventArgs) Handles tstMainTools.MouseUp

        SetNewEvent()
        mblnOnMouseClick = False

    End Sub

    Private Sub cmiSegmentsInsert_Click(sender As Object, e As EventArgs) Handles cmiSegmentsInsert.Click
        SetNewEvent()
        ' Characters 4 to 6 of the list name choose the target. For a list named like
        ' "lstSblItems", "Sbl" inserts under the parent of the displayed element using
        ' pctSiblings, while "Chd" inserts under the displayed element itself; any other name does
        ' nothing.
        Select Case Mid(mobjListForMenu.Name, 4, 3)
            Case "Sbl"
                ShowItemAddingBox(rpU.GetParentElement(mobjDsg.DisplElm), pctSiblings, mobjListForMenu)
            Case "Chd"
                ShowItemAddingBox(mobjDsg.DisplElm, pctChildren, mobjListForMenu)
        End Select
    End Sub

    ''' <summary>
    ''' Resolves the parent node the same way as the insert handler, stops for other list names or a
    ''' missing parent, and refreshes the property view only when the mapping step succeeds.
    ''' </summary>
    Private Sub cmiSegmentsSetRefsMapps_Click(sender As Object, e As EventArgs)

        SetNewEvent()

        Dim xelUp As MSXML2.IXMLDOMElement

        Select Case Mid(mobjListForMenu.Name, 4, 3)
            Case "Sbl"
                xelUp = rpU.GetParentElement(mobjDsg.DisplElm)
            Case "Chd"
                xelUp = mobjDsg.DisplElm
            Case Else
                Exit Sub
        End Select
        If xelUp Is Nothing Then Exit Sub
        If Not mobjDsg.EdtSetMappRefsToNodes(xelUp) Then Exit Sub
        RefreshPrpView(True)

    End Sub

    Private Sub cmiSegmentsBook_Click(sender As Object, e As EventArgs) Handles cmiSegmentsBook.Click

        BookItemFromMenuList()

    End Sub
    ''' <summary>
    ''' strBookType is "" for a plain bookmark, and "copy" or "cut" when called from those handlers;
    ''' blnUniqueType is passed through unchanged. The bookmark view and the third, fourth, sixth,
    ''' seventh and eighth RefreshAllOf areas are repainted only on success, while
    ''' ShowPossibleDsgError runs in every case past the DsgDrivs check.
    ''' </summary>
    Private Sub BookItemFromMenuList(Optional strBookType As String = "", Optional blnUniqueType As Boolean = False)

        SetNewEvent()

        If Not DsgDrivs Then Exit Sub

        InteruptPropertyInserting()

        If mobjDsg.BkmBookElm(GetItemElem(mobjListForMenu, NdLstForMenu, True), strBookType, blnUniqueType) Then

            RefreshBkmView(True)
            RefreshAllOf(
                False, False,
                True, True, False,
                True, True, True, False,
                False, False)

        End If

        ShowPossibleDsgError()

    End Sub
    ''' <summary>
    ''' Bookmarks every node in NdLstForMenu at once, with the same refresh and error-display
    ''' pattern as BookItemFromMenuList.
    ''' </summary>
    Private Sub BookAllItemsFromMenuList()

        SetNewEvent()
        If Not DsgDrivs Then Exit Sub
        InteruptPropertyInserting()

        If mobjDsg.BkmBookByNdList(NdLstForMenu) Then

            RefreshBkmView(True)
            RefreshAllOf(
                False, False,
                True, True, False,
                True, True, True, False,
                False, False)

        End If

        ShowPossibleDsgError()

    End Sub

    Private Sub cmiSegmentsBookAll_Click(sender As Object, e As EventArgs) Handles cmiSegmentsBookAll.Click

        BookAllItemsFromMenuList()

    End Sub

    Private Sub cmiSegmentsDuplicate_Click(sender As Object, e As EventArgs) Handles cmiSegmentsDuplicate.Click

        CloneItemInList()

    End Sub
    Private Sub cmiSegmentsCopy_Click(sender As Object, e As EventArgs) Handles cmiSegmentsCopy.Click

        BookItemFromMenuList("copy")

    End Sub

    Private Sub cmiSegmentsCut_Click(sender As Object, e As EventArgs) Handles cmiSegmentsCut.Click

        BookItemFromMenuList("cut")

    End Sub
    Private Sub cmiSegmentsPaste_Click(sender As Object, e As EventArgs) Handles cmiSegmentsPaste.Click

        PasteByBookmarksToMenuList()

    End Sub
    Private Sub PasteByBookmarksToMenuList()

        SetNewEvent()

        If Not DsgDrivs Then Exit Sub
        InteruptPropertyInserting()

        ' Pasting needs a displayed element node. The same message is shown when it is missing,
        ' when it is another node type, and when the list is neither a sibling nor a child list.
        If mobjDsg.DisplElm Is Nothing Then
            MsgBox(rpLang("frmXdsDesigner", 6, 5, 1), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
        If mobjDsg.DisplElm.nodeType <> MSXML2.DOMNodeType.NODE_ELEMENT Then
            MsgBox(rpLang("frmXdsDesigner", 6, 5, 1), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        Select Case Mid(mobjListForMenu.Name, 4, 3)
            Case "Sbl"
                ' True pastes at sibling level and False at child level; afterwards the bookmark
                ' and element views are repainted without checking whether anything was inserted.
                InsertBySpecBookmarks(True)
            Case "Chd"
                InsertBySpecBookmarks(False)
            Case Else
                MsgBox(rpLang("frmXdsDesigner", 6, 5, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Sub
        End Select

        RefreshBkmView(True)
        RefreshElmView(True, True, False)

    End Sub

    Private Sub cmiSegmentsRemove_Click(sender As Object, e As EventArgs) Handles cmiSegmentsRemove.Click

        RemoveItemFromList()

    End Sub
    ''' <summary>
    ''' Removes the element behind the selected list item and refreshes the first, second and last
    ''' RefreshAllOf areas only when removal succeeds; any designer error is shown either way.
    ''' </summary>
    Private Sub RemoveItemFromList()

        SetNewEvent()
        If Not DsgDrivs Then Exit Sub
        InteruptPropertyInserting()

        If mobjDsg.EdtRemoveElem(GetItemElem(mobjListForMenu, NdLstForMenu, True)) Then
            RefreshAllOf(True, True, False, False, False,
                         False, False, False, False, False, True)
        End If

        ShowPossibleDsgError()

    End Sub

    Private Sub cmiSegmentsRemoveAll_Click(sender As Object, e As EventArgs) Handles cmiSegmentsRemoveAll.Click

        RemoveAllItemsFromList()

    End Sub

    ''' <summary>
    ''' Removes every node in NdLstForMenu, with the same refresh pattern as single removal.
    ''' </summary>
    Private Sub RemoveAllItemsFromList()

        SetNewEvent()

        If Not DsgDrivs Then Exit Sub
        InteruptPropertyInserting()

        If mobjDsg.EdtRemoveNdLst(NdLstForMenu) Then
            RefreshAllOf(True, True, False, False, False, False,
                         False, False, False, False, True)
        End If

        ShowPossibleDsgError()

    End Sub

    ''' <summary>
    ''' The bookmark context menu passes True for cut and False for copy; the "All" variants act on
    ''' every bookmark instead of the selected one.
    ''' </summary>
    Private Sub cmiBookmarksCut_Click(sender As Object, e As EventArgs) Handles cmiBookmarksCut.Click

        SetNewEvent()
        InsertBySelectedBookmark(True)

    End Sub
    Private Sub cmiBookmarksCopy_Click(sender As Object, e As EventArgs) Handles cmiBookmarksCopy.Click

        SetNewEvent()
        InsertBySelectedBookmark(False)

    End Sub
    Private Sub cmiBookmarksCutAll_Click(sender As Object, e As EventArgs) Handles cmiBookmarksCutAll.Click

        SetNewEvent()
        InsertByAllBookmark(True)

    End Sub
    Private Sub cmiBookmarksCopyAll_Click(sender As Object, e As EventArgs) Handles cmiBookmarksCopyAll.Click

        SetNewEvent()
        InsertByAllBookmark(False)

    End Sub

    Private Sub cmiBookmarksRemove_Click(sender As Object, e As EventArgs) Handles cmiBookmarksRemove.Click

        RemoveSelectedBookmark()

    End Sub
    ''' <summary>
    ''' Works on the bookmark list lstBkmList and mobjBkmNdLst rather than on the segment list.
    ''' Property input is interrupted before the DsgDrivs check, unlike in the booking methods.
    ''' </summary>
    Private Sub RemoveSelectedBookmark()

        SetNewEvent()
        InteruptPropertyInserting()

        If Not DsgDrivs Then Exit Sub

        If mobjDsg.BkmUnbookElm(GetItemElem(lstBkmList, mobjBkmNdLst, True)) Then

            RefreshBkmView(True)
            RefreshAllOf(
                False, False,
                True, True, False,
                True, True, True, False,
                False, False)

        End If
        ShowPossibleDsgError()

    End Sub

    Private Sub cmiBookmarksRemoveAll_Click(sender As Object, e As EventArgs) Handles cmiBookmarksRemoveAll.Click

        SetNewEvent()
        RemoveAllBookmarks()

    End Sub
    ''' <summary>
    ''' Unbooks every node in mobjBkmNdLst and repaints the same areas as single unbooking when it
    ''' succeeds.
    ''' </summary>
    Private Sub RemoveAllBookmarks()

        SetNewEvent()

        InteruptPropertyInserting()

        If Not DsgDrivs Then Exit Sub

        If mobjDsg.BkmUnbookNdList(mobjBkmNdLst) Then

            RefreshBkmView(True)
            RefreshAllOf(
                False, False,
                True, True, False,
                True, True, True, False,
                False, False)

        End If
        ShowPossibleDsgError()

    End Sub

    Private Sub mnuMainFile_DropDownOpening(sender As Object, e As EventArgs) Handles mnuMainFile.DropDownOpening

        SetNewEvent()
        ' Rebuilding the recent-file entries on every opening keeps them in step with the files
        ' currently on disk.
        FulfillXdsMenuItems()

    End Sub

    Private Sub mniMainFileStandby_Click(sender As Object, e As EventArgs) Handles mniMainFileStandby.Click
        SetNewEvent()
        Close()
    End Sub

    Private Sub tsbMainOpen_DropDownOpening(sender As Object, e As EventArgs) Handles tsbMainOpen.DropDownOpening

        SetNewEvent()
        FulfillXdsMenuItems()

    End Sub

    ''' <summary>
    ''' Menu texts have the form "n. name", built in the DropDownOpening handler below. The number
    ''' before the first period minus one gives the zero-based target, so "3. Foo" yields 2. When
    ''' that number is Count + 1, shtMoveIdx equals Count and the target becomes Nothing.
    ''' </summary>
    Private Sub cmiSegmentsMoveTo_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cmiSegmentsMoveTo.DropDownItemClicked

        Dim xelSrc As MSXML2.IXMLDOMElement
        Dim xelDst As MSXML2.IXMLDOMElement

        Dim shtSrcIdx As Short
        Dim shtMoveIdx As Short

        shtMoveIdx = CShort(rpU.SubstrBefore(e.ClickedItem.Text, ".")) - 1

        SetNewEvent()

        If Not DsgDrivs Then Exit Sub
        InteruptPropertyInserting()

        ' The context menu is hidden before the move so it does not stay open over the refreshed
        ' lists.
        cmnSegments.Visible = False

        If Not IsItSblOrChdListBox(mobjListForMenu) Then Exit Sub

        xelSrc = GetItemElem(mobjListForMenu, Nothing, False)
        If xelSrc Is Nothing Then Exit Sub

        shtSrcIdx = mobjListForMenu.SelectedIndex
        If shtSrcIdx >= mobjListForMenu.Items.Count Then Exit Sub
        ' xelDst is the element currently at the chosen position; Nothing stands for the entry
        ' after the last item.
        If shtMoveIdx >= mobjListForMenu.Items.Count Then
            xelDst = Nothing
        Else
            Select Case Mid(mobjListForMenu.Name, 4, 3)
                Case "Sbl"
                    xelDst = mobjSblNdLst(shtMoveIdx)
                Case "Chd"
                    xelDst = mobjChdNdLst(shtMoveIdx)
                Case Else
                    Exit Sub
            End Select
        End If

        ' The element is moved within its own parent, so only its position among its siblings
        ' changes.
        If mobjDsg.EdtMoveElem(xelSrc, xelSrc.parentNode, xelDst, False, 0, 0) Then

            DsgDrivs = False
            ' Selection moves to the next index and wraps to 0 when that index would be past the
            ' end: with 4 items, source 1 selects 2 and source 3 selects 0. DsgDrivs is False
            ' during this so the selection change and the repaint are not handled as user actions.
            mobjListForMenu.SelectedIndex = CInt(IIf(shtSrcIdx + 1 >= mobjListForMenu.Items.Count, 0, shtSrcIdx + 1))
            RefreshElmView(True, True, False)

            RefreshChgView(True)
            DsgDrivs = True

        End If

        ShowPossibleDsgError()

    End Sub

    Private Sub cmiSegmentsMoveTo_DropDownOpening(sender As Object, e As EventArgs) Handles cmiSegmentsMoveTo.DropDownOpening

        Dim mnuItm As ToolStripMenuItem

        Dim shtSrcIdx As Short
        Dim shtDstIdx As Short

        shtSrcIdx = mobjListForMenu.SelectedIndex
        ' Entries are rebuilt on every opening, so numbers and names always match the list as it
        ' is now.
        cmiSegmentsMoveTo.DropDownItems.Clear()

        ' Or evaluates all three tests. An empty list, no selection, or a list that is neither a
        ' sibling nor a child list produces a single disabled placeholder entry.
        If mobjListForMenu.Items.Count <= 0 Or shtSrcIdx < 0 Or Not IsItSblOrChdListBox(mobjListForMenu) Then

            mnuItm = CType(cmiSegmentsMoveTo.DropDownItems.Add(rpLang("frmXdsDesigner", 6, 2, 1)), ToolStripMenuItem)
            mnuItm.Size = New Size(382, 22)
            mnuItm.Enabled = False

        Else

            For shtDstIdx = 1 To mobjListForMenu.Items.Count

                mnuItm = CType(cmiSegmentsMoveTo.DropDownItems.Add(CStr(shtDstIdx) & ". " &
                                                                   mobjListForMenu.Items(shtDstIdx - 1).ToString), ToolStripMenuItem)

                mnuItm.Size = New Size(382, 22)
                ' The selected item's own entry gets a distinct image and is disabled, because
                ' moving an item onto its own position is meaningless.
                If shtSrcIdx = shtDstIdx - 1 Then
                    mnuItm.Image = My.Resources.blueInvMoveIt16
                    mnuItm.Enabled = False
                Else
                    mnuItm.Image = My.Resources.blueInvBefore16
                End If

            Next shtDstIdx

            ' The extra end entry appears only when the selection is not already last: with 4
            ' items, index 1 adds an entry numbered 5, while index 3 adds nothing.
            If shtSrcIdx + 1 < mobjListForMenu.Items.Count Then
                mnuItm = CType(cmiSegmentsMoveTo.DropDownItems.
                    Add(CStr(mobjListForMenu.Items.Count + 1) & rpLang("frmXdsDesigner", 6, 3, 1)), ToolStripMenuItem)
                mnuItm.Size = New Size(382, 22)
                mnuItm.Image = My.Resources.blueInvBeforeEnd16
            End If

        End If

    End Sub

End Class
