' Lays out and fills the panes of the XDS designer form: the properties panel, the sliding
' definitions panel, the property-help pane, the five side lists and the finder tools. The
' definitions and help panes are HTML pages in web-browser controls, and their contents come from
' mobjDsg. Show and hide routines set shared state (mblnTacked, mintTacked, mblnDefVisible,
' mstrLastDefTyp, mstrHlpMode) and then call ResizeProps, which turns that state into sizes and
' positions. SetStartView must run once before the others, since it loads both HTML pages and
' makes the panes visible. Option Compare Text makes every string test here ignore case, including
' the Select Case on mstrHlpMode.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class frmXdsDesigner
	Inherits System.Windows.Forms.Form
	Private Const msClassName As String = "frmXdsDesigner"
	
	
	''' <summary>
	''' intKind picks the view: 1 forces the single definition, -1 forces the list, and 0 chooses
	''' single only when the panel sits to the right of x = 11. A call within 1000 ms of the last
	''' one is not drawn now; it schedules a timer action and exits. Because mlngLastRfr is reset on
	''' every call, a burst of calls keeps pushing the redraw back.
	''' </summary>
	Private Sub ChangeDefPageContent(Optional ByRef intKind As Short = 0)
		
		Dim dtmNow As Date = Now()
		' Milliseconds since midnight, e.g. 10:02:03.500 gives 36000000 + 120000 + 3000 + 500 =
		' 36123500.
		Dim lngNow As Long = (dtmNow.Hour * 3600000) + (dtmNow.Minute * 60000) + (dtmNow.Second * 1000) + dtmNow.Millisecond
		Dim intIndex As Short = 6
		ClearTimeout(intIndex)
		If lngNow < mlngLastRfr + 1000 Then
			SetTimeout(EnumTimerAction.dsdDestroyDefPage, 15, -1)
			mlngLastRfr = lngNow
			Exit Sub
		Else
			mlngLastRfr = lngNow
		End If
		
		SetDefFrameWidth()
		Dim tmpXHTM As Object
		
		' Errors are ignored from here, so a definitions page whose DOM is not loaded yet, or
		' lacks one of these element ids, leaves the view unchanged instead of raising.
		On Error Resume Next
		
		tmpXHTM = webDefinitions.Document.DomDocument.All
		
		If (pctDefinitions.Left > 11 And intKind = 0) Or intKind = 1 Then
			tmpXHTM.pageHead.innerText = RpTransfer.rpLang(msClassName, 1, 11, 1)
			If tmpXHTM.spaceForSingleDef.Style.display <> "block" Then
				tmpXHTM.spaceForSingleDef.Style.display = "block"
				tmpXHTM.spaceForDefList.Style.display = "none"
			End If
			' The HTML is built 50 units narrower than the browser control, leaving room for
			' margins and the scrollbar.
			tmpXHTM.spaceForSingleDef.innerHTML = mobjDsg.NvgGetDefHtml(mstrOwnerDefRef, webDefinitions.Width - 50)
			' mstrLastDefTyp lets ShowDefinitions and ResizeDefPosition know which view is loaded
			' without reading the DOM.
			mstrLastDefTyp = "single"
		Else
			tmpXHTM.pageHead.innerText = RpTransfer.rpLang(msClassName, 2, 1, 1)
			If tmpXHTM.spaceForDefList.Style.display <> "block" Then
				tmpXHTM.spaceForSingleDef.Style.display = "none"
				tmpXHTM.spaceForDefList.Style.display = "block"
			End If
			tmpXHTM.spaceForDefList.innerHTML = mobjDsg.NvgGetDefListHtml(webDefinitions.Width - 50)
			mstrLastDefTyp = "list"
		End If
		
		tmpXHTM = Nothing
		
		On Error GoTo 0
		
	End Sub
	
	''' <summary>
	''' Without blnForce a tacked panel stays put. Hiding a tacked panel untacks it and re-lays out
	''' the properties panel so it takes back the freed width.
	''' </summary>
	Private Sub HideDefinitions(Optional ByRef blnForce As Boolean = False)
		
		If blnForce Or Not mblnTacked Then
			' Parks the panel off the left edge rather than hiding it, so its browser content
			' stays loaded.
			pctDefinitions.Left = -(pctDefinitions.Width + W10x(7))
			If mblnTacked Then
				mblnTacked = False
				SetPropsPosition()
				ResizeProps()
			End If
			mblnDefVisible = False
			mintTacked = 0
		End If
		
	End Sub
	
	''' <summary>
	''' Content is regenerated when the wanted view differs from the loaded one, even if the panel
	''' is already visible. When it was hidden, content is regenerated again if the frame width
	''' changed. A second call that close together is deferred by the throttle in
	''' ChangeDefPageContent.
	''' </summary>
	Private Sub ShowDefinitions(ByRef blnSingleDef As Boolean, Optional ByRef blnForce As Boolean = False, Optional ByRef blnToTack As Boolean = False)
		If blnForce Then
			HideDefinitions(True)
		End If
		
		If (mstrLastDefTyp <> "single" And blnSingleDef) Or (mstrLastDefTyp <> "list" And Not blnSingleDef) Then
			ChangeDefPageContent(CShort(IIf(blnSingleDef, 1, -1)))
		End If
		If mblnDefVisible Then
			Exit Sub
		End If
		
		SetDefFrameWidth()
		If mintLastDefWdth <> pctDefinitions.Width Then
			ChangeDefPageContent(CShort(IIf(blnSingleDef, 1, -1)))
		End If
		mintLastDefWdth = CShort(pctDefinitions.Width)
		
		If blnSingleDef Then
			' The single view is placed so its right edge lines up 11 units past the right edge of
			' the properties panel. The list view docks at the left edge.
			pctDefinitions.Left = pctProperts.Left + pctProperts.Width - pctDefinitions.Width + 11
		Else
			pctDefinitions.Left = 0
		End If
		
		If blnToTack And Not mblnTacked Then
			mblnTacked = True
			' mintTacked records the tacked view as 1 for single and -1 for list, matching the
			' intKind codes of ChangeDefPageContent.
			mintTacked = CShort(IIf(blnSingleDef, 1, -1))
			SetPropsPosition()
			ResizeProps()
		End If
		mblnDefVisible = True
		
	End Sub
	
	''' <summary>
	''' Called on resize; it only moves a visible panel. The single view is placed with its left
	''' edge 11 units past the properties panel.
	''' </summary>
	Private Sub ResizeDefPosition()
		If mblnDefVisible Then
			If mstrLastDefTyp = "single" Then
				pctDefinitions.Left = pctProperts.Left + pctProperts.Width + 11
			Else
				pctDefinitions.Left = 0
			End If
		End If
	End Sub
	
	Private Sub ShowGeneralHelp()
		HideQuickOffer()
		MsgBox(RpTransfer.rpLang(msClassName, 2, 2, 1), , RpTransfer.rpData.Caption)
	End Sub
	
	''' <summary>
	''' The mode string is what ResizeProps reads: "full" covers the whole form, and "bottom" takes
	''' the lower 40% of the properties area.
	''' </summary>
	Private Sub ShowPropertyHelp(Optional ByVal blnFullScreen As Boolean = False)
		HideQuickOffer()
		mstrHlpMode = CStr(IIf(blnFullScreen, "full", "bottom"))
		ChangePropHelpContent()
		tsbMainHelp.Checked = True
		ResizeProps()
	End Sub
	
	''' <summary>
	''' Help text is refreshed only while the help pane is open. Syntax help is shown on every call.
	''' </summary>
	Private Sub CheckPropHelpContent(ByRef intIndex As Short)
		If mstrHlpMode <> "none" Then
			ChangePropHelpContent()
		End If
		ShowSyntaxHelp(intIndex)
	End Sub
	
	Private Sub ChangePropHelpContent()
		
		Dim objNode As IXMLDOMNode
		' If the focused property has no node, mstrLastHlpNdNm keeps the previous name, so the
		' pane goes on showing the last property's help. It only reaches the empty placeholder
		' state when no property has been focused yet.
		objNode = GetPropertyNode(mintFocusdProp)
		If Not objNode Is Nothing Then
			mstrLastHlpNdNm = objNode.nodeName
		End If
		If mstrLastHlpNdNm = "" Then
			webPropHelp.Document.DomDocument.getElementById("pageHead").innerText = RpTransfer.rpLang(msClassName, 2, 3, 1)
			webPropHelp.Document.DomDocument.getElementById("spaceForContent").innerHTML = ""
			webPropHelp.Document.DomDocument.getElementById("sizeButton").innerHTML = ""
		Else
			webPropHelp.Document.DomDocument.getElementById("pageHead").innerText = RpTransfer.rpLang(msClassName, 2, 4, 1)
			webPropHelp.Document.DomDocument.getElementById("sizeButton").innerHTML = HelpResizeIMG
			webPropHelp.Document.DomDocument.getElementById("spaceForContent").innerHTML = mobjDsg.HlpGetPropHelpHtml(mstrLastHlpNdNm)
		End If
		
	End Sub
	
	Private Sub HidePropertyHelp()
		pctPropHelp.Visible = False
		tsbMainHelp.Checked = False
		mstrHlpMode = "none"
		ResizeProps()
	End Sub
	
	''' <summary>
	''' The tree and lists are refreshed only when the designer returns a new node. A failed insert
	''' leaves the view as it was.
	''' </summary>
	Private Sub InsertNewTag(ByRef strName As String)
		Dim objNewNode As Object
		
		objNewNode = mobjDsg.EdtInsertTag(strName, False, Nothing, 0, False, Nothing, False)
		If Not objNewNode Is Nothing Then
			RefreshAllOf(True, True, False, False, False, False, False, False, False, False, True)
		End If
		
	End Sub
	
	Private Sub CreateServiceNode(Optional ByVal strName As String = "")
		Dim objNewNode As Object
		
		' An empty name prompts the user. Cancelling InputBox returns an empty string, which ends
		' the call at the next check.
		If strName = "" Then
			strName = InputBox("Zadejte název uzlu služby", RpTransfer.rpData.Caption, "service")
		End If
		If strName = "" Then Exit Sub
		' The typed name is turned into a qualified XML name before the service node is created.
		strName = RpTransfer.rpU.ConvertToQName(strName, False, False, False, False, 0, False)
		objNewNode = mobjDsg.EdtCreateService(strName, False, Nothing)
		If Not objNewNode Is Nothing Then
			RefreshAllOf(True, True, False, False, False, False, False, False, False, False, True)
		End If
		
	End Sub
	
	Private Sub SetStartView()
		
		' DsgDrivs stays False while panels are shown and content reset, and it is set back to
		' True just before the resize handler is called.
		DsgDrivs = False
		mobjDsg.XdsSetStartContent()
		pctDefinitions.Left = -(pctDefinitions.Width + W10x(7))
		pctDefinitions.Visible = True
		webDefinitions.Visible = True
		pctBottomInfo.Visible = True
		pctBookmarks.Visible = True
		pctChildren.Visible = True
		pctProperts.Visible = True
		pctSiblings.Visible = True
		pctChanged.Visible = True
		pctFound.Visible = True
		RefreshAllOf(True, True, False, False, False, False, False, False, False, False, False) 'vymaže starý obsah
		' Restores the finder's last inputs from saved settings. The in-definitions checkbox is
		' ticked only when the stored text is "true".
		txtFndValue.Text = GetSetting_Renamed("tools/fnd-cash/@value")
		txtFndPropName.Text = GetSetting_Renamed("tools/fnd-cash/@prop")
		txtFndReplaceVal.Text = GetSetting_Renamed("tools/fnd-cash/@replc")
		txtFndXPath.Text = GetSetting_Renamed("tools/fnd-cash/@xpvalue")
		chkFndInDef.CheckState = CInt(IIf(GetSetting_Renamed("tools/fnd-cash/@indef") = "true", 1, 0))
		SetFinderInputs(GetSetting_Renamed("tools/fnd-cash/xpmode") = "true")
		If txtFndValue.Visible Then txtFndValue.Focus()
		' Both browser panes load HTML templates from the system folder. ChangeDefPageContent and
		' ChangePropHelpContent later fill the element ids in those pages.
		webPropHelp.Navigate(New Uri(RpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem & "/" & RpTransfer.rpSettings.System_Renamed.SfXdsDesigner & "/" & RpTransfer.rpSettings.System_Renamed.FlSystemXdsDesignHelpHtm))
		webDefinitions.Navigate(New Uri(RpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem & "/" & RpTransfer.rpSettings.System_Renamed.SfXdsDesigner & "/" & RpTransfer.rpSettings.System_Renamed.FlSystemXdsDesignDefsHtm))
		DsgDrivs = True
		frmXdsDesigner_Resize(Me, New System.EventArgs())
		lblLoading.Visible = False
		
	End Sub
	
	''' <summary>
	''' XPath mode shows only the XPath box. Value mode shows the value, property-name and replace
	''' inputs, and moves the shared label and tooltip to suit.
	''' </summary>
	Private Sub SetFinderInputs(Optional ByRef blnForXPath As Boolean = False)
		
		txtFndXPath.Visible = blnForXPath
		txtFndValue.Visible = Not blnForXPath
		txtFndPropName.Visible = Not blnForXPath
		txtFndReplaceVal.Visible = Not blnForXPath
		imgFndReplace.Visible = Not blnForXPath
		chkFndInDef.Visible = Not blnForXPath
		With lblFnd3
			If blnForXPath Then
				ToolTip1.SetToolTip(imgFndExtend, RpTransfer.rpLang(msClassName, 2, 5, 1))
				.Left = 2
				.Top = 4
				.Text = "XPath:"
			Else
				ToolTip1.SetToolTip(imgFndExtend, RpTransfer.rpLang(msClassName, 2, 6, 1))
				.Left = 24
				.Top = 26
				.Text = RpTransfer.rpLang(msClassName, 2, 7, 1)
			End If
		End With
		
	End Sub
	
	''' <summary>
	''' Builds the caption from the owner XDS file name plus the names of the other XDS files in the
	''' node list. For example, with the owner a.xds and the list a.xds, b.xds, c.xds, the caption
	''' is the base text + " - a.xds   (b.xds, c.xds)    ~ " + the version subfolder.
	''' </summary>
	Private Sub SetTiltle()
		
		Dim objNode As IXMLDOMElement
		Dim strXDS As String
		Dim strFN As String
		Dim strMoreXds As String = ""
		Dim blnOwnerIsFirst As Boolean
		strXDS = mobjDsg.GetOwnerXdsFileName()
		Me.Text = RpTransfer.rpLang(msClassName, 2, 8, 1)
		For	Each objNode In mobjDsg.XdsNodeList((False))
			strFN = mobjDsg.GetOwnerXdsFileName(objNode)
			If strXDS <> strFN Then
				strMoreXds = strMoreXds & IIf(strMoreXds = "", "", ", ") & strFN
			Else
				' Despite its name, this flag is set when the owner's file appears anywhere in the
				' list, not only first. If it is absent, the listed names are dropped and a
				' different language text is appended.
				blnOwnerIsFirst = True
			End If
		Next objNode
		If Not blnOwnerIsFirst Then
			Me.Text = Me.Text & RpTransfer.rpLang(msClassName, 2, 9, 1)
		Else
			If strXDS <> "" Then Me.Text = Me.Text & " - " & strXDS
			If strMoreXds <> "" Then Me.Text = Me.Text & "   (" & strMoreXds & ")"
		End If
		Me.Text = Me.Text & "    ~ " & RpTransfer.rpData.SubfldOfSelectVers
		
	End Sub
	
	''' <summary>
	''' Turns the current layout state into sizes and positions: the tack state, the help mode, the
	''' list width and the form size. The properties width is clamped to at least W10x(250), both
	''' before and after the width of a tacked definitions panel is subtracted.
	''' </summary>
	Private Sub ResizeProps()
		
		Dim intPropsWidth As Short
		Dim intHlpHeight As Short
		Dim intIndex As Short
		
		intPropsWidth = CShort(Me.Width - 12 - WinSizesListsWidth - 11 - WinSizesPaddRight - WinSizesFrmsMargin)
		If intPropsWidth < W10x(250) Then
			intPropsWidth = CShort(W10x(250))
		End If
		tstMainTools.Width = intPropsWidth
		
		pctProperts.Top = mintToolBarHgh
		intPropsWidth = CShort(intPropsWidth - IIf(mblnTacked, pctDefinitions.Width, 0) - 11 + 2)
		If intPropsWidth < W10x(250) Then
			intPropsWidth = CShort(W10x(250))
		End If
		pctProperts.Width = intPropsWidth
		' A narrow properties panel with a tacked definitions panel pushes the children list out
		' to its right. Otherwise the children list sits inside the right end of the properties
		' area.
		If intPropsWidth < WinSizesListsWidth * 2 And mblnTacked Then
			pctChildren.Left = intPropsWidth + W10x(20)
			pctBottomInfo.Width = intPropsWidth - WinSizesFrmsMargin
			pctPropHelp.Width = intPropsWidth - WinSizesFrmsMargin
		Else
			pctChildren.Left = pctProperts.Left + intPropsWidth - WinSizesListsWidth - WinSizesFrmsMargin
			pctBottomInfo.Width = pctProperts.Width - pctChildren.Width - WinSizesFrmsMargin * 2
			pctPropHelp.Width = intPropsWidth - IIf(WinListsDisplayChildren, WinSizesListsWidth + WinSizesFrmsMargin, 0) - WinSizesFrmsMargin
		End If
		
		' intHlpHeight is the whole height shared by properties and help. In bottom mode, 500
		' gives properties 300 and help 500 - 300 - WinSizesFrmsMargin.
		intHlpHeight = CShort(Me.Height - 40 - mintToolBarHgh - mintBtmInfoHgh - WinSizesFrmsMargin - WinSizesPaddBottom)
		Select Case mstrHlpMode
			Case "none"
				pctPropHelp.Visible = False
				pctProperts.Height = intHlpHeight
			Case "bottom"
				pctPropHelp.Visible = True
				pctProperts.Height = CLng(intHlpHeight * 0.6D)
				pctPropHelp.Height = intHlpHeight - pctProperts.Height - WinSizesFrmsMargin
				pctPropHelp.Left = pctProperts.Left
				pctPropHelp.Top = pctProperts.Top + pctProperts.Height + WinSizesFrmsMargin
			Case "full"
				pctPropHelp.Visible = True
				pctProperts.Height = intHlpHeight
				pctPropHelp.Height = Me.Height - 40
				pctPropHelp.Width = Me.Width - 12
				pctPropHelp.Left = 1
				pctPropHelp.Top = 1
		End Select
		' The browser is 2 units larger than its container each way, so the control's border is
		' clipped.
		webPropHelp.Height = pctPropHelp.Height + 2
		webPropHelp.Width = pctPropHelp.Width + 2
		
		SetChdListByVertical()
		
		' Resizes all 18 property value boxes to the panel width less W10x(160).
		For intIndex = 0 To 17
			TxtPropValue(intIndex).Width = CInt(pctProperts.Width - W10x(160))
		Next 
		pctBottomInfo.Left = pctProperts.Left
		pctBottomInfo.Height = mintBtmInfoHgh
		pctBottomInfo.Top = pctProperts.Top + intHlpHeight + WinSizesFrmsMargin
		txtSegmentDescr.Width = CInt(pctBottomInfo.Width - W10x(45))
		txtSegmentDescr.Height = CInt(IIf(pctBottomInfo.Height >= W10x(50), pctBottomInfo.Height - W10x(30), W10x(20)))
		txtSegmentRef.Width = txtSegmentDescr.Width
		
	End Sub
	
	
	''' <summary>
	''' Scales a base pixel size by the application's panel factor, which every layout constant here
	''' goes through.
	''' </summary>
	Private Function W10x(ByVal lngPx As Long) As Long
		
		W10x = lngPx * RpTransfer.rpData.PanelIndexW10
		
	End Function
	
	Private Sub SetListsWidths()
		
		Dim intListsWidth As Short
		
		intListsWidth = CShort(WinSizesListsWidth)
		
		' A list width of zero hides all five side lists.
		If intListsWidth = 0 Then
			pctBookmarks.Visible = False
			pctSiblings.Visible = False
			pctChildren.Visible = False
			pctChanged.Visible = False
			pctFound.Visible = False
		Else
			pctBookmarks.Visible = True
			pctSiblings.Visible = True
			pctChildren.Visible = True
			pctChanged.Visible = True
			pctFound.Visible = True
		End If
		
		' The main menu is at least mintMinMenuWdt wide, and the toolbar starts just to its right.
		If intListsWidth + 11 < mintMinMenuWdt Then
			pctMainMenu.Width = mintMinMenuWdt + WinSizesFrmsMargin
			tstMainTools.Left = mintMinMenuWdt + WinSizesFrmsMargin
		Else
			pctMainMenu.Width = intListsWidth + 11 + WinSizesFrmsMargin
			tstMainTools.Left = intListsWidth + 11 + WinSizesFrmsMargin
		End If
		
		With lstSblList
			.Width = intListsWidth
			pctSiblings.Width = intListsWidth
			imgSblUp.Width = CInt(intListsWidth - W10x(22))
			imgSblDown.Width = CInt(intListsWidth - W10x(22))
			lblSblCaption.Width = CInt(intListsWidth + W10x(8))
		End With
		
		With lstChdList
			.Width = intListsWidth
			pctChildren.Width = intListsWidth
			imgChdUp.Width = CInt(intListsWidth - W10x(22))
			imgChdDown.Width = CInt(intListsWidth - W10x(22))
			lblChdCaption.Width = CInt(intListsWidth + W10x(8))
		End With
		
		With lstChgList
			.Width = intListsWidth
			pctChanged.Width = intListsWidth
			imgChgUp.Width = CInt(intListsWidth - W10x(22))
			imgChgDown.Width = CInt(intListsWidth - W10x(22))
			lblChgCaption.Width = CInt(intListsWidth + W10x(8))
		End With
		
		With lstFndList
			.Width = intListsWidth
			pctFound.Width = intListsWidth
			imgFndUp.Width = CInt(intListsWidth - W10x(22))
			imgFndDown.Width = CInt(intListsWidth - W10x(22))
			lblFndCaption.Width = CInt(intListsWidth + W10x(8))
		End With
		
		With lstBkmList
			.Width = intListsWidth
			pctBookmarks.Width = intListsWidth
			imgBkmUp.Width = CInt(intListsWidth - W10x(22))
			imgBkmDown.Width = CInt(intListsWidth - W10x(22))
			imgBkmRemoveAll.Left = CInt(intListsWidth - W10x(50))
			lblBkmCaption.Width = CInt(intListsWidth + W10x(8))
		End With
		
		Dim intWdth As Short
		pctFndTools.Width = intListsWidth
		intWdth = intListsWidth
		' The finder layout assumes at least W10x(133). With a factor of 1 and a width of 200, the
		' value box is 100 - 32 = 68 wide, and the property box is 100 - 53 = 47 wide, starting at
		' 68 + 36 = 104. Math.Round uses banker's rounding on the half.
		If intWdth < W10x(133) Then intWdth = CShort(W10x(133))
		txtFndReplaceVal.Width = CInt(intWdth - W10x(100))
		txtFndValue.Width = CInt(Math.Round(intWdth / 2) - W10x(32))
		txtFndPropName.Width = CInt(Math.Round(intWdth / 2) - W10x(37) - W10x(16))
		txtFndPropName.Left = CInt(txtFndValue.Width + W10x(36))
		txtFndXPath.Width = CInt(intWdth - W10x(67))
		chkFndInDef.Left = txtFndPropName.Left + txtFndPropName.Width + 3
		txtFndReplaceVal.Width = CInt(intWdth - W10x(100))
		lblFnd2.Left = CInt(txtFndValue.Width + W10x(7))
		txtFndReplaceVal.Left = CInt(W10x(70))
		imgFndReplace.Left = CInt(intWdth - W10x(25))
		imgFndGo.Left = CInt(intWdth - W10x(24))
		
		pctPropHelp.Width = pctProperts.Width
		pctItemArrows.Left = pctSiblings.Left + intListsWidth
		pctItemArrows.Visible = False
		
	End Sub
End Class
