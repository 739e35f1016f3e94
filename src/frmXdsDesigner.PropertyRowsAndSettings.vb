' Lays out the designer's list, property and definition panels, edits a fixed set of 18 property
' rows, each a name text box and a value text box, and reads and writes window layout settings
' kept as attributes under the designer's settings element. On resize, the form reads the frame
' margin and lists width from those settings to place the panels. Property insertion is tracked
' through mintNewPropIdx: -1 means no row is pending. StartPropertyInserting sets it, and
' FinishPropertyInserting, InteruptPropertyInserting and RemoveProperty clear it. The DsgDrivs
' flag gates the resize handler, and the quick-offer key handlers turn it off while they change
' the list selection. Option Compare Text makes every string comparison here case-insensitive,
' including the Select Case checks on property names and help mode.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports MSXML2

Partial Friend Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    '--- follows: DefinitionFinding

    '--- QuickOffer


    Private Sub SetPropsPosition()
        ' Left edge shared by the four list panels. When the definitions panel is tacked at the
        ' far left (Left of 11 or less), the lists start just right of it: Left 8, Width 300 and
        ' margin 6 give 314. Otherwise they start at 12.
        Dim intPropsRightMargin As Short
        If mblnTacked And pctDefinitions.Left <= 11 Then
            intPropsRightMargin = pctDefinitions.Left + pctDefinitions.Width + WinSizesFrmsMargin
        Else
            intPropsRightMargin = 12
        End If
        ' The siblings panel serves as the marker for all four list panels, so the four are moved
        ' together only when their position actually changes.
        If pctSiblings.Left <> intPropsRightMargin Then
            pctBookmarks.Left = intPropsRightMargin
            pctSiblings.Left = intPropsRightMargin
            pctChanged.Left = intPropsRightMargin
            pctFound.Left = intPropsRightMargin
        End If
        ' The properties column follows the lists column, so 314 + a lists width of 200 + a margin
        ' of 6 gives 520. Because WinSizesListsWidth can return 0 on a narrow form, the properties
        ' panel then sits right after the margin.
        pctProperts.Left = intPropsRightMargin + WinSizesListsWidth + WinSizesFrmsMargin
        pctBottomInfo.Left = pctProperts.Left
        pctPropHelp.Left = pctProperts.Left
    End Sub


    Private Sub frmXdsDesigner_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' Resizing is ignored while DsgDrivs is off.
        If Not DsgDrivs Then Exit Sub
        SetNewEvent()
        ' From here on, a failing layout step is skipped and the remaining steps still run.
        ' SetNewEvent comes before this line, so its errors are not suppressed.
        On Error Resume Next
        SetListsWidths()
        tstMainTools.Width = mintMinToolsWd
        SetPropsPosition()
        ResizeProps()
        ' The label is placed at the right edge of the properties panel. The definitions panel
        ' width is added only when that panel is visible and the last definition type is "single".
        lblActDefRef.Left = pctProperts.Width + pctProperts.Left + VB.IIf(mblnDefVisible And mstrLastDefTyp = "single", pctDefinitions.Width, 0)
        lblActDefRef.Height = Me.Height - W10x(50)
        lblDsgSetRef.Height = Me.Height
        HideDefinitions(False)
        ' The definitions panel runs from one margin below the top of the properties panel to one
        ' margin above the bottom of the bottom-info panel. For example, props top 40, info top
        ' 500, info height 60 and margin 6 give Top 46 and Height 500 + 60 - 40 - 12 = 508. The
        ' web view copies that height.
        pctDefinitions.Top = pctProperts.Top + WinSizesFrmsMargin
        pctDefinitions.Height = pctBottomInfo.Top + pctBottomInfo.Height - pctProperts.Top - WinSizesFrmsMargin * 2
        webDefinitions.Height = pctDefinitions.Height
        SetListsHeights()
        ShowingListArrows()
        ResizeDefPosition()
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when called explicitly, and it only passes False to
    ''' the draft-save routine.
    ''' </summary>
    Private Sub Form_Terminate_Renamed()
        DoAproposDraftSave(False)
    End Sub


    ''' <summary>
    ''' Confirms with the user, then loads the history document named by the designer's owner
    ''' destination, lets the user pick cloned merge documents, saves the result, and reloads the
    ''' designer. Each message shown comes from rpLang, using the form name and numeric keys.
    ''' </summary>
    Private Sub EditClonedDefsList()
        Dim objDfs As New CdatXDS
        Dim strDsgHistID As String
        strDsgHistID = mobjDsg.GetOwnerXdsDestination(Nothing)
        If Not rpSettings.AppSettings.VersionsCloned Then
            MsgBox(rpLang("frmXdsDesigner", 6, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
        If strDsgHistID = "" Then
            MsgBox(rpLang("frmXdsDesigner", 6, 8, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
        If MsgBox(rpLang("frmXdsDesigner", 6, 7, 1, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        ' Once this flag is raised, each early exit below lowers it again before returning. It
        ' stays raised only while the save, load and reload sequence runs.
        mblnWaitForXLoad = True
        If Not SaveActualDefFile(False) Then
            mblnWaitForXLoad = False
            Exit Sub
        End If
        If Not objDfs.LoadSpec(strDsgHistID) Then
            MsgBox(objDfs.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            mblnWaitForXLoad = False
            Exit Sub
        End If
        ' When the selection fails with an empty sError, the method returns without any message.
        If Not rXdU.SelectClonedMergeDocsByHistory(objDfs.DocumentElement) Then
            If rXdU.sError <> "" Then
                MsgBox(rXdU.sError, MsgBoxStyle.OkOnly, rpData.Caption)
            End If
            mblnWaitForXLoad = False
            Exit Sub
        End If
        If Not objDfs.Save("") Then
            MsgBox(objDfs.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            mblnWaitForXLoad = False
            Exit Sub
        End If

        ' A failed reload is reported, but navigation and the refresh still run afterwards.
        If Not mobjDsg.XdsLoadSingle(strDsgHistID, True, True) Then
            ShowPossibleDsgError()
        End If
        NvgBackward()
        NvgForward()
        RefreshAllOf(True, True, False, False, False, False, False, False, False, False, False)
        mblnWaitForXLoad = False
        myAlertHide()
    End Sub

    ''' <summary>
    ''' Opens an empty name box in row intShowAtIndex (0 to 17) and shows the candidate property
    ''' names in the quick-offer list. Negative indexes are rejected, as is any call while another
    ''' insertion is pending, and rows past 17 get a message.
    ''' </summary>
    Private Sub StartPropertyInserting(Optional ByRef intShowAtIndex As Short = 0)
        Dim objNdLst As IXMLDOMNodeList
        If intShowAtIndex < 0 Then Exit Sub
        If mintNewPropIdx >= 0 Then Exit Sub
        If intShowAtIndex > 17 Or mintNewPropIdx > 17 Then
            MsgBox(rpLang("frmXdsDesigner", 1, 8, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
        objNdLst = mobjDsg.GetNewPropertyNdLst(Nothing)
        ' When there are no candidate properties, no row is opened.
        If objNdLst.length = 0 Then Exit Sub
        If mintNewPropIdx < 0 Then
            ' Marks the row as pending before the property view is refreshed, so the refresh draws
            ' it as the insertion row.
            mintNewPropIdx = intShowAtIndex
            mstrNewPropName = ""
            RefreshPrpView(False)
        End If

        ' ServeInputMissing is called before every use of the row text box arrays in this file.
        ServeInputMissing(mintNewPropIdx)
        TxtPropName(mintNewPropIdx).Focus()
        ShowQuickOffer(mintNewPropIdx, True, objNdLst, True, "insertProperty", "", False, False, "", False)
    End Sub

    ''' <summary>
    ''' Counts rows from index 0 up to the first hidden name box, so rows are treated as filled in
    ''' from the top. With rows 0 to 4 visible and row 5 hidden, the result is 5, and any visible
    ''' row after a hidden one is not counted.
    ''' </summary>
    Private Function GetVisiblePropsCount() As Short
        Dim intIdx As Short
        Dim intCount As Short
        intCount = 0
        For intIdx = 0 To 17
            If Not TxtPropName(intIdx).Visible Then Exit For
            intCount = intCount + 1
        Next
        GetVisiblePropsCount = intCount
    End Function


    ''' <summary>
    ''' Moves the quick-offer selection for navigation keys: 7 rows for PageUp and PageDown, 1 for
    ''' Up and Down, and ±1000 for Home and End, which the clamp below turns into the first or last
    ''' item. DsgDrivs stays off while SelectedIndex changes, and the caret of the active text box
    ''' is saved in mintQkoSel so that ServeKeyUpForQko can restore it.
    ''' </summary>
    Private Sub ServeKeyDownForQko(ByRef KeyCode As Short)
        Dim intMove As Short
        If Not lstQuickOffer.Visible Then Exit Sub
        mintQkoSel = -1
        DsgDrivs = False
        Select Case KeyCode
            Case System.Windows.Forms.Keys.PageUp
                intMove = -7
            Case System.Windows.Forms.Keys.PageDown
                intMove = 7
            Case System.Windows.Forms.Keys.End
                intMove = 1000
            Case System.Windows.Forms.Keys.Home
                intMove = -1000
            Case System.Windows.Forms.Keys.Up
                intMove = -1
            Case System.Windows.Forms.Keys.Down
                intMove = 1
        End Select
        If intMove <> 0 Then
            ' Clamps the target to the list. With SelectedIndex 3, PageUp gives -4, which becomes
            ' 0, or -1 if the list is empty. With 10 items at index 8, PageDown gives 15, which
            ' becomes 9.
            If lstQuickOffer.SelectedIndex + intMove < 0 Then
                intMove = 0
                If lstQuickOffer.Items.Count = 0 Then intMove = -1
            ElseIf lstQuickOffer.SelectedIndex + intMove < lstQuickOffer.Items.Count Then
                intMove = lstQuickOffer.SelectedIndex + intMove
            Else
                intMove = lstQuickOffer.Items.Count - 1
            End If
            lstQuickOffer.SelectedIndex = intMove
            mblnAnyQkoSel = True
            ' mblnQkoNmBox picks the name box or the value box, and mlngQkoTxtIdx picks the row
            ' whose caret is saved.
            If mblnQkoNmBox Then
                mintQkoSel = TxtPropName(mlngQkoTxtIdx).SelectionStart
            Else
                mintQkoSel = TxtPropValue(mlngQkoTxtIdx).SelectionStart
            End If
        End If
        DsgDrivs = True
    End Sub
    ''' <summary>
    ''' With intMove 0, this puts back the caret that ServeKeyDownForQko saved for navigation keys,
    ''' using 0 if none was saved. With a non-zero intMove, it shifts the selection by that amount.
    ''' Both paths then refresh the item description and clear the saved caret.
    ''' </summary>
    Private Sub ServeKeyUpForQko(ByRef KeyCode As Short, Optional ByRef intMove As Short = 0)
        Dim intNewIdx As Short
        Dim blnDsgUpd As Boolean
        If Not lstQuickOffer.Visible Then Exit Sub
        txtQkoItemDescr.Visible = False
        If intMove = 0 Then
            Select Case KeyCode
                Case System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.PageDown, System.Windows.Forms.Keys.End, System.Windows.Forms.Keys.Home, System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Down
                    If mintQkoSel < 0 Then mintQkoSel = 0
                    If mblnQkoNmBox Then
                        TxtPropName(mlngQkoTxtIdx).SelectionStart = mintQkoSel
                    Else
                        TxtPropValue(mlngQkoTxtIdx).SelectionStart = mintQkoSel
                    End If
            End Select
        Else
            intNewIdx = lstQuickOffer.SelectedIndex + intMove
            ' Clamp example: 5 items at index 3 with intMove 4 gives 7, which becomes 4. An empty
            ' list ends at -1, which clears the selection.
            If intNewIdx < 0 Then
                intNewIdx = 0
            End If
            If intNewIdx >= lstQuickOffer.Items.Count Then
                intNewIdx = lstQuickOffer.Items.Count - 1
            End If
            ' Saves DsgDrivs and puts it back afterwards instead of forcing it on, so a caller
            ' that had it off keeps it off.
            blnDsgUpd = DsgDrivs
            DsgDrivs = False
            lstQuickOffer.SelectedIndex = intNewIdx
            mblnAnyQkoSel = True
            DsgDrivs = blnDsgUpd
        End If
        ServeQkoDescr()
        mintQkoSel = -1
    End Sub

    Private Property UseQkoItemStatus() As Boolean
        Get
            UseQkoItemStatus = True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property


    ''' <summary>
    ''' Each settings property reads its attribute from the settings element on every access;
    ''' nothing is cached. Booleans are written as "true" or "false" and numbers as their string
    ''' form.
    ''' </summary>
    Public Property WinSizesFullscreen() As Boolean
        Get
            WinSizesFullscreen = rpU.ConvertToBoolean(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/sizes", "full-screen"))
        End Get
        Set(ByVal Value As Boolean)
            rpU.SetChildNdAttr(mobjDsg.SettsElm, "window/sizes", "full-screen", IIf(Value, "true", "false"), False)
        End Set
    End Property

    Public Property WinSizesFrmsMargin() As Integer
        Get
            WinSizesFrmsMargin = rpU.ConvertToLng(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/sizes", "frames-margin"))
        End Get
        Set(ByVal Value As Integer)
            rpU.SetChildNdAttr(mobjDsg.SettsElm, "window/sizes", "frames-margin", CStr(Value), False)
        End Set
    End Property
    Public Property WinSizesPaddRight() As Integer
        Get
            WinSizesPaddRight = rpU.ConvertToLng(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/sizes", "padd-right"))
        End Get
        Set(ByVal Value As Integer)
            rpU.SetChildNdAttr(mobjDsg.SettsElm, "window/sizes", "padd-right", CStr(Value), False)
        End Set
    End Property
    Public Property WinSizesPaddBottom() As Integer
        Get
            WinSizesPaddBottom = rpU.ConvertToLng(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/sizes", "padd-bottom"))
        End Get
        Set(ByVal Value As Integer)
            rpU.SetChildNdAttr(mobjDsg.SettsElm, "window/sizes", "padd-bottom", CStr(Value), False)
        End Set
    End Property

    ''' <summary>
    ''' The stored width is raised to mintMinListsWd, then cut so that the properties minimum plus
    ''' 12 still fits, and finally capped at a third of the form width. Form width 900, minimums 150
    ''' and 500, and a stored 300 give 288. A form width of 600 gives 88, which is below the
    ''' minimum, so the result is 0. The setter stores its value unclamped.
    ''' </summary>
    Public Property WinSizesListsWidth() As Integer
        Get
            Dim intWdth As Integer
            intWdth = rpU.ConvertToLng(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/sizes", "lists-width"))
            If intWdth < mintMinListsWd Then intWdth = mintMinListsWd
            If intWdth + mintMinPropsWd + 12 > Me.Width Then intWdth = Me.Width - mintMinPropsWd - 12
            If intWdth < mintMinListsWd Then
                intWdth = 0
            ElseIf intWdth + 12 > Me.Width / 3 Then
                intWdth = Me.Width / 3 - 12
            End If
            WinSizesListsWidth = intWdth
        End Get
        Set(ByVal Value As Integer)
            rpU.SetChildNdAttr(mobjDsg.SettsElm, "window/sizes", "lists-width", CStr(Value), False)
        End Set
    End Property

    ''' <summary>
    ''' Maps the stored panel code: 2 gives 1, 1 gives -1, and anything else, including a missing or
    ''' unparsable value, gives 0.
    ''' </summary>
    Public ReadOnly Property WinListsDisplayPanel() As Integer
        Get
            Select Case rpU.ConvertToLng(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/lists-display", "panel"))
                Case 2
                    WinListsDisplayPanel = 1
                Case 1
                    WinListsDisplayPanel = -1
                Case Else
                    WinListsDisplayPanel = 0
            End Select
        End Get
    End Property

    Public Property WinListsDisplayChildren() As Boolean
        Get
            WinListsDisplayChildren = rpU.ConvertToBoolean(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/lists-display", "children"))
        End Get
        Set(ByVal Value As Boolean)
            rpU.SetChildNdAttr(mobjDsg.SettsElm, "window/lists-display", "children", IIf(Value, "true", "false"), False)
        End Set
    End Property
    Public Property WinListsDisplaySiblings() As Boolean
        Get
            WinListsDisplaySiblings = rpU.ConvertToBoolean(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/lists-display", "siblings"))
        End Get
        Set(ByVal Value As Boolean)
            rpU.SetChildNdAttr(mobjDsg.SettsElm, "window/lists-display", "siblings", IIf(Value, "true", "false"), False)
        End Set
    End Property
    Public Property WinListsDisplayBookmarks() As Boolean
        Get
            WinListsDisplayBookmarks = rpU.ConvertToBoolean(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/lists-display", "bookmarks"))
        End Get
        Set(ByVal Value As Boolean)
            rpU.SetChildNdAttr(mobjDsg.SettsElm, "window/lists-display", "bookmarks", IIf(Value, "true", "false"), False)
        End Set
    End Property

    Public Property WinListsDisplayFound() As Boolean
        Get
            WinListsDisplayFound = rpU.ConvertToBoolean(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/lists-display", "found"))
        End Get
        Set(ByVal Value As Boolean)
            rpU.SetChildNdAttr(mobjDsg.SettsElm, "window/lists-display", "found", IIf(Value, "true", "false"), False)
        End Set
    End Property

    Public Property WinListsDisplayChanged() As Boolean
        Get
            WinListsDisplayChanged = rpU.ConvertToBoolean(rpU.GetChildAttrText(mobjDsg.SettsElm, "window/lists-display", "changed"))
        End Get
        Set(ByVal Value As Boolean)
            rpU.SetChildNdAttr(mobjDsg.SettsElm, "window/lists-display", "changed", IIf(Value, "true", "false"), False)
        End Set
    End Property

    Private ReadOnly Property HelpResizeIMG() As String
        Get
            ' Builds an HTML image tag that shows the fullscreen icon when the help mode is
            ' "bottom" and the toframe icon in every other mode.
            HelpResizeIMG = "<IMG src='images/" & VB.IIf(mstrHlpMode = "bottom", "fullscreen", "toframe") & ".png' style='width: 24px; height: 24px; vertical-align: bottom;'/>"
        End Get
    End Property

    ''' <summary>
    ''' Returns the node list behind whichever side list mobjListForMenu names. For any other
    ''' control it runs an XPath query for a root element named xxx, so a node list object is still
    ''' returned.
    ''' </summary>
    Private ReadOnly Property NdLstForMenu() As IXMLDOMNodeList
        Get
            Select Case mobjListForMenu.Name
                Case "lstBkmList"
                    NdLstForMenu = mobjBkmNdLst
                Case "lstFndList"
                    NdLstForMenu = mobjFndNdLst
                Case "lstChdList"
                    NdLstForMenu = mobjChdNdLst
                Case "lstChgList"
                    NdLstForMenu = mobjChgNdLst
                Case "lstSblList"
                    NdLstForMenu = mobjSblNdLst
                Case Else
                    NdLstForMenu = mobjDsg.DisplElm.selectNodes("/xxx")
            End Select
        End Get
    End Property

    Public Property XPathFinderMode() As Boolean
        Get
            XPathFinderMode = mblnFndXPthMod
        End Get
        Set(ByVal Value As Boolean)
            ' SetFinderInputs runs on every assignment, even when the value is unchanged.
            mblnFndXPthMod = Value
            SetFinderInputs(False)
        End Set
    End Property


    ''' <summary>
    ''' Shows schema syntax help for the property in row intIndex. For properties the schema marks
    ''' as particular, the part name is taken from the value text at the end of the current
    ''' selection. The "name|part" key stored in mstrPropHelpRef, such as "source|" when there is no
    ''' part, is set even when no help text is found.
    ''' </summary>
    Private Sub ShowSyntaxHelp(ByRef intIndex As Short)
        Dim strPrpName As String
        Dim strPartName As String
        strPartName = ""
        If intIndex < 0 Or intIndex > 17 Then Exit Sub
        ServeInputMissing(intIndex)
        If Not TxtPropName(intIndex).Visible Then Exit Sub
        strPrpName = TxtPropName(intIndex).Text
        If mobjDsg.SchmIsThePropertyParticular(Nothing, strPrpName) Then
            strPartName = rpU.GetPartNameByPos(TxtPropValue(intIndex).Text, TxtPropValue(intIndex).SelectionStart + TxtPropValue(intIndex).SelectionLength, True)
        End If
        txtPropSyntaxHelp.Text = mobjDsg.SchmPropSyntax(strPrpName, strPartName)
        mstrPropHelpRef = strPrpName & "|" & strPartName
        ' With no syntax text, the help box and its reference icon are hidden. Otherwise the box
        ' gets a localized prefix and lines up with the row's value box, the reference icon goes
        ' to its right, and the go-to icon is placed below but stays hidden.
        If txtPropSyntaxHelp.Text = "" Then
            txtPropSyntaxHelp.Visible = False
            pctPropHelpRef.Visible = False
        Else
            txtPropSyntaxHelp.Text = rpLang("frmXdsDesigner", 1, 9, 1, False, "", False) & txtPropSyntaxHelp.Text
            txtPropSyntaxHelp.Width = pctProperts.Width - W10x(230)
            txtPropSyntaxHelp.Left = TxtPropValue(intIndex).Left
            txtPropSyntaxHelp.Top = W10x(31)
            txtPropSyntaxHelp.Visible = True
            pctPropHelpRef.Left = txtPropSyntaxHelp.Left + txtPropSyntaxHelp.Width + 1
            pctPropHelpRef.Top = txtPropSyntaxHelp.Top
            pctPropHelpRef.Visible = True
            pctPropGoToRef.Left = txtPropSyntaxHelp.Left + txtPropSyntaxHelp.Width + 1
            pctPropGoToRef.Top = txtPropSyntaxHelp.Top + W10x(25)
            pctPropGoToRef.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Cancels a pending insertion and redraws the rows, and does nothing when none is pending.
    ''' </summary>
    Private Sub InteruptPropertyInserting()
        If mintNewPropIdx < 0 Then Exit Sub
        mintNewPropIdx = -1
        mstrNewPropName = ""
        RefreshPrpView(False)
    End Sub
    ''' <summary>
    ''' Records the pending row's typed name as a new property and returns True on success. It
    ''' returns False when nothing is pending.
    ''' </summary>
    Private Function FinishPropertyInserting(Optional ByRef blnNotAlerting As Boolean = False) As Boolean
        Dim strPrpName As String
        Dim intIdx As Short
        If mintNewPropIdx < 0 Then Exit Function
        ServeInputMissing(mintNewPropIdx)
        If mobjDsg.EdtRecordProperty(TxtPropName(mintNewPropIdx).Text, "", Nothing) Then
            FinishPropertyInserting = True
        End If
        If FinishPropertyInserting Then
            HideQuickOffer()
            ' The name is read before the pending index is cleared, because the index is needed to
            ' reach the text box. Clearing first lets the refresh draw the row as an ordinary
            ' property.
            strPrpName = TxtPropName(mintNewPropIdx).Text
            mintNewPropIdx = -1
            mstrNewPropName = ""
            Select Case strPrpName
                ' These property names trigger the wider RefreshAllOf refresh, while others
                ' refresh only the changed list and the property rows.
                Case "name", "label", "based-on", "take-from", "source", "view-of"
                    RefreshAllOf(True, False, True, False, False, False, False, False, False, False, True)
                Case Else
                    RefreshChgView(True)
                    RefreshPrpView(False)
            End Select
            ' Row order can change after the refresh, so the new property is found again by name
            ' before its value box gets focus.
            intIdx = GetPropertyFormIndex(strPrpName)
            ServeInputMissing(intIdx)
            If intIdx >= 0 Then
                TxtPropValue(intIdx).Focus()
            End If
        Else
            ' On failure the pending row is kept, the error is shown unless blnNotAlerting is set,
            ' and focus returns to the name box.
            If Not blnNotAlerting Then ShowPossibleDsgError()
            TxtPropName(mintNewPropIdx).Focus()
        End If
    End Function
    ''' <summary>
    ''' Cancels any pending insertion before navigation and returns True in every case.
    ''' </summary>
    Private Function ToNavigPrepare() As Boolean
        InteruptPropertyInserting()
        ToNavigPrepare = True
    End Function

    ''' <summary>
    ''' intPropPosition is 1-based, so position 3 clears row 2. A value of 0 or less uses the
    ''' focused row, and with no focused row either, a message is shown and False is returned.
    ''' </summary>
    Private Function RemoveProperty(Optional ByRef intPropPosition As Short = 0) As Boolean
        Dim intClrIdx As Short
        If intPropPosition > 0 Then
            intClrIdx = intPropPosition - 1
        Else
            intClrIdx = mintFocusdProp
        End If
        If mintFocusdProp < 0 And intPropPosition <= 0 Then
            MsgBox(rpLang("frmXdsDesigner", 1, 10, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        End If

        ' While an insertion is pending, a removal request only cancels it and leaves the document
        ' unchanged.
        If mintNewPropIdx >= 0 Then
            mintNewPropIdx = -1
        Else
            If Not mobjDsg.EdtRemoveProperty(GetPropertyNode(intClrIdx)) Then
                ShowPossibleDsgError()
                Exit Function
            End If
        End If
        '--- follows: invalidates ! ---
        RefreshChgView(True)
        RefreshPrpView(False)
        If Not IsDBNull(mobjDsg.DisplElm.getAttributeNode("x-bookmark")) Then RefreshBkmView(True)
        '--- follows: focused prop cleaning ---
        ServeInputMissing(intClrIdx)
        ' After the refresh, focus stays on the same row when it is still shown. Otherwise it
        ' moves to the row above: removing the last of 5 rows (index 4) focuses index 3.
        If TxtPropValue(intClrIdx).Visible Then
            TxtPropValue(intClrIdx).Focus()
            If Not mintDelCod = 0 Then TxtPropValue(intClrIdx).SelectionStart = Len(TxtPropValue(intClrIdx).Text) * mintDelCod + 1
        ElseIf intClrIdx > 0 Then
            If TxtPropValue(intClrIdx - 1).Visible Then
                TxtPropValue(intClrIdx - 1).Focus()
                If Not mintDelCod = 0 Then TxtPropValue(intClrIdx - 1).SelectionStart = Len(TxtPropValue(intClrIdx - 1).Text) * mintDelCod + 1
            End If
        End If
        RemoveProperty = True
    End Function


    ''' <summary>
    ''' Returns Nothing for indexes outside 0 to 17 and for the pending insertion row. Otherwise the
    ''' node is looked up by the name typed in that row.
    ''' </summary>
    Private Function GetPropertyNode(Optional ByRef intIndex As Short = 0) As IXMLDOMNode
        If intIndex < 0 Or intIndex > 17 Then Exit Function
        If intIndex = mintNewPropIdx Then Exit Function
        ServeInputMissing(intIndex)
        GetPropertyNode = mobjDsg.GetPropertyNode(TxtPropName(intIndex).Text, "", Nothing)
    End Function

    ''' <summary>
    ''' Returns -1 for a blank or whitespace name. Otherwise it scans rows until the first hidden
    ''' value box, matching names without regard to case, so "Label" finds the row holding "label".
    ''' </summary>
    Private Function GetPropertyFormIndex(ByRef strName As String) As Short
        Dim intIdx As Short

        GetPropertyFormIndex = -1
        If Trim(strName) = "" Then Exit Function

        For intIdx = 0 To 17
            ServeInputMissing(intIdx)
            If Not TxtPropValue(intIdx).Visible Then Exit For
            If TxtPropName(intIdx).Text = strName Then
                GetPropertyFormIndex = intIdx
                Exit For
            End If
        Next intIdx
    End Function


    ''' <summary>
    ''' Uses the standard definition width but caps it at 80% of the form width and keeps it no
    ''' smaller than W10x(100). A form 1000 wide with a standard width of 900 gives 800.
    ''' mintLastDefWdth is set only the first time, while it is still 0.
    ''' </summary>
    Private Sub SetDefFrameWidth()
        Dim intNewWdth As Short

        intNewWdth = 0
        intNewWdth = mintStdDefWdth
        If Me.Width * 0.8 < intNewWdth Then intNewWdth = Me.Width * 0.8
        If intNewWdth < W10x(100) Then intNewWdth = W10x(100)
        pctDefinitions.Width = intNewWdth
        webDefinitions.Width = intNewWdth
        If mintLastDefWdth = 0 Then mintLastDefWdth = intNewWdth
    End Sub


End Class
