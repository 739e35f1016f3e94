' Lays out a numbered pool of option controls (single- and multi-line text boxes, list boxes,
' combo boxes, check boxes and buttons) on a row/column grid and fills the list-style ones from
' XML node lists. Each SetControl method makes a control and its label visible, records its grid
' slot in that kind's position array, then calls the matching Resize method, which turns the
' stored slot into pixels through GetTopPos, GetLeftPos, GetWidth and GetHeight. Because slots are
' stored, a Resize method can be rerun later without the original arguments. SetListCmb and
' SetListLst cache the node list and attribute names per slot, so a call made without a list
' rebuilds from that cache. Methods that change items or selections save mblnDrivers, hold it
' False while they work and put the saved value back; Option Compare Text makes their string
' matches case-insensitive.
Option Compare Text
Imports MSXML2
Partial Friend Class frmTools
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Empties every option text box, clears list and combo selections and unchecks each check box;
	''' list and combo items are kept. mblnDrivers is held False during the changes and then
	''' restored to whatever it was before.
	''' </summary>
	Sub ClearAllOptions()
		Dim blnSetDrivers As Boolean
		
		blnSetDrivers = mblnDrivers
		mblnDrivers = False
		txtOption01.Text = ""
		txtOption02.Text = ""
		txtOption03.Text = ""
		txtOption04.Text = ""
		txtOption05.Text = ""
		txtOption06.Text = ""
		txtOption07.Text = ""
		txtOption08.Text = ""
		txtOption09.Text = ""
		txtOption10.Text = ""
		txtOption11.Text = ""
		txtOption12.Text = ""
		txtOption13.Text = ""
		txtOption14.Text = ""
		
		txaOption01.Text = ""
		txaOption02.Text = ""
		txaOption03.Text = ""
		
		lstOption01.SelectedIndex = -1
		lstOption02.SelectedIndex = -1
		
		cmbOption01.SelectedIndex = -1
		cmbOption02.SelectedIndex = -1
		cmbOption03.SelectedIndex = -1
		cmbOption04.SelectedIndex = -1
		cmbOption05.SelectedIndex = -1
		
		chkOption01.CheckState = CheckState.Unchecked
		chkOption02.CheckState = CheckState.Unchecked
		chkOption03.CheckState = CheckState.Unchecked
		chkOption04.CheckState = CheckState.Unchecked
		chkOption05.CheckState = CheckState.Unchecked
		chkOption06.CheckState = CheckState.Unchecked
		chkOption07.CheckState = CheckState.Unchecked
		chkOption08.CheckState = CheckState.Unchecked
		chkOption09.CheckState = CheckState.Unchecked
		chkOption10.CheckState = CheckState.Unchecked
		chkOption11.CheckState = CheckState.Unchecked
		chkOption12.CheckState = CheckState.Unchecked
		chkOption13.CheckState = CheckState.Unchecked
		chkOption14.CheckState = CheckState.Unchecked
		
		mblnDrivers = blnSetDrivers
	End Sub
	
	''' <summary>
	''' intTop is a grid row, intLeft a column and intWidth a width in columns; blnLeftLbl puts the
	''' label in two columns to the left of the box instead of on the row above. Slots of
	''' mintPosTxt: 0 row, 1 column, 2 fixed line count of 1, 3 width, 4 label-left flag, 5 selector
	''' code. If the box or its label is not found, nothing is shown or stored.
	''' </summary>
	Sub SetControlTxt(ByRef intNo As Short, ByRef strCaption As String, ByRef intTop As Short, ByRef intLeft As Short, ByRef intWidth As Short, Optional ByRef blnLeftLbl As Boolean = False, Optional ByRef strTitle As String = "", Optional ByRef strSelector As String = "")
		Dim objTxt As TextBox
		Dim objSelect As Button
		Dim objTxtLbl As Label
		objTxt = SelectTxt(intNo)
		objTxtLbl = SelectTxtLbl(intNo)
		
		If objTxt Is Nothing Or objTxtLbl Is Nothing Then Exit Sub
		
		objTxt.Visible = True
		objTxtLbl.Visible = True
		' Every option control gets the same TabIndex of 79, so this code does not fix their order
		' among themselves.
		objTxtLbl.TabIndex = 79
		objTxt.TabIndex = 79
		ToolTip1.SetToolTip(objTxt, strTitle)
		objTxtLbl.Text = strCaption & ":"
		
		mintPosTxt(intNo, 0) = intTop
		mintPosTxt(intNo, 1) = intLeft
		mintPosTxt(intNo, 2) = 1
		mintPosTxt(intNo, 3) = intWidth
		mintPosTxt(intNo, 4) = CShort(IIf(blnLeftLbl, 1, 0))
		' A code of 0 means no selector button; if the code names a button that cannot be found,
		' slot 5 is reset to 0 so ResizeTxtBox does not narrow the box for a missing button.
		mintPosTxt(intNo, 5) = GetSelectorCode(strSelector)
		If mintPosTxt(intNo, 5) > 0 Then
			objSelect = SelectTxS(mintPosTxt(intNo, 5))
			If Not objSelect Is Nothing Then
				objSelect.Visible = True
				objSelect.TabIndex = 79
				' Records, under the first character of strSelector and the selector number, which
				' text box this button belongs to.
				SetSelectorTxtBoxNo(Mid(strSelector, 1, 1), GetSelectorNoFromCode(mintPosTxt(intNo, 5)), intNo)
			Else
				mintPosTxt(intNo, 5) = 0
			End If
		End If
		
		ResizeTxtBox(intNo)
	End Sub
	
	''' <summary>
	''' Label-left: label at column intLeft, two columns wide, right-aligned and 2 px below the row
	''' top; box from column intLeft+2, intWidth-2 columns wide on the same row. Label-above: label
	''' on row intTop, 6 px down; box on row intTop+1 at full width. Example: column 1, width 5,
	''' label left gives label width GetWidth(2) and box at column 3 with width GetWidth(3).
	''' </summary>
	Private Sub ResizeTxtBox(ByRef intNo As Short)
		Dim objTxt As TextBox
		Dim objSelect As Button
		Dim objTxtLbl As Label
		objTxt = SelectTxt(intNo)
		objTxtLbl = SelectTxtLbl(intNo)
		
		If objTxt Is Nothing Or objTxtLbl Is Nothing Then Exit Sub
		
		If mintPosTxt(intNo, 4) = 1 Then
			objTxt.Left = GetLeftPos(CShort(mintPosTxt(intNo, 1) + 2))
			objTxtLbl.Left = GetLeftPos(mintPosTxt(intNo, 1))
			objTxtLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
			objTxt.Top = GetTopPos(mintPosTxt(intNo, 0))
			objTxt.Width = GetWidth(CShort(mintPosTxt(intNo, 3) - 2))
			objTxtLbl.Width = GetWidth(2)
			objTxtLbl.Top = GetTopPos(mintPosTxt(intNo, 0)) + 2
		Else
			objTxt.Top = GetTopPos(CShort(mintPosTxt(intNo, 0) + 1))
			objTxtLbl.Width = GetWidth(mintPosTxt(intNo, 3))
			objTxtLbl.TextAlign = System.Drawing.ContentAlignment.TopLeft
			objTxt.Width = GetWidth(mintPosTxt(intNo, 3))
			objTxt.Left = GetLeftPos(mintPosTxt(intNo, 1))
			objTxtLbl.Left = GetLeftPos(mintPosTxt(intNo, 1))
			objTxtLbl.Top = GetTopPos(mintPosTxt(intNo, 0)) + 6
		End If
		
		' The box is narrowed by 36 px and the button placed 4 px past its new right edge, 1 px
		' higher. Width is recomputed from the grid above first, so repeated resizes do not keep
		' shrinking the box.
		If mintPosTxt(intNo, 5) > 0 Then
			objSelect = SelectTxS(mintPosTxt(intNo, 5))
			If Not objSelect Is Nothing Then
				objSelect.Top = objTxt.Top - 1
				objTxt.Width = objTxt.Width - 36
				objSelect.Left = objTxt.Left + objTxt.Width + 4
			End If
		End If
		
		objTxt.Height = GetHeight(1)
		
	End Sub
	
	''' <summary>
	''' Same layout as SetControlTxt, but slot 5 of mintPosTxa holds the line count used for the box
	''' height. A negative count becomes 1, and the caller's variable changes too since it is ByRef;
	''' 0 is stored as is and GetHeight treats it as one line.
	''' </summary>
	Sub SetControlTxa(ByRef intNo As Short, ByRef strCaption As String, ByRef intTop As Short, ByRef intLeft As Short, ByRef intWidth As Short, Optional ByRef blnLeftLbl As Boolean = False, Optional ByRef intLines As Short = 0, Optional ByRef strTitle As String = "")
		Dim objTxa As TextBox
		Dim objTxaLbl As Label
		If intLines < 0 Then intLines = 1
		objTxa = SelectTxa(intNo)
		objTxaLbl = SelectTxaLbl(intNo)
		
		If objTxa Is Nothing Or objTxaLbl Is Nothing Then Exit Sub
		
		objTxa.Visible = True
		objTxaLbl.Visible = True
		objTxaLbl.TabIndex = 79
		objTxa.TabIndex = 79
		ToolTip1.SetToolTip(objTxa, strTitle)
		objTxaLbl.Text = strCaption & ":"
		
		mintPosTxa(intNo, 0) = intTop
		mintPosTxa(intNo, 1) = intLeft
		mintPosTxa(intNo, 2) = 1
		mintPosTxa(intNo, 3) = intWidth
		mintPosTxa(intNo, 4) = CShort(IIf(blnLeftLbl, 1, 0))
		mintPosTxa(intNo, 5) = intLines
		
		ResizeTxaBox(intNo)
	End Sub
	
	''' <summary>
	''' Same geometry as ResizeTxtBox without a selector button; each label width is the result of
	''' rpU.Min with 200 and the computed width, and the height follows the stored line count.
	''' </summary>
	Private Sub ResizeTxaBox(ByRef intNo As Short)
		Dim objTxa As TextBox
		Dim objTxaLbl As Label
		objTxa = SelectTxa(intNo)
		objTxaLbl = SelectTxaLbl(intNo)
		
		If objTxa Is Nothing Or objTxaLbl Is Nothing Then Exit Sub
		
		If mintPosTxa(intNo, 4) = 1 Then
			objTxa.Left = GetLeftPos(CShort(mintPosTxa(intNo, 1) + 2))
			objTxaLbl.Left = GetLeftPos(mintPosTxa(intNo, 1))
			objTxaLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
			objTxa.Top = GetTopPos(mintPosTxa(intNo, 0))
			objTxa.Width = GetWidth(CShort(mintPosTxa(intNo, 3) - 2))
			objTxaLbl.Width = rpU.Min(200, GetWidth(2))
			
			objTxaLbl.Top = GetTopPos(mintPosTxa(intNo, 0)) + 2
		Else
			objTxa.Top = GetTopPos(CShort(mintPosTxa(intNo, 0) + 1))
			objTxaLbl.Width = rpU.Min(200, GetWidth(mintPosTxa(intNo, 3)))
			objTxaLbl.TextAlign = System.Drawing.ContentAlignment.TopLeft
			objTxa.Width = GetWidth(mintPosTxa(intNo, 3))
			objTxa.Left = GetLeftPos(mintPosTxa(intNo, 1))
			objTxaLbl.Left = GetLeftPos(mintPosTxa(intNo, 1))
			objTxaLbl.Top = GetTopPos(mintPosTxa(intNo, 0)) + 6
		End If
		
		objTxa.Height = GetHeight(mintPosTxa(intNo, 5))
	End Sub
	
	''' <summary>
	''' Selects the first task list entry equal to LastInsertedLabel, with mblnDrivers held False so
	''' the selection is not acted on. An empty label or empty list returns before mblnDrivers is
	''' touched; if nothing matches, the current selection stays.
	''' </summary>
	Private Sub SelectLastInsertedTask()
		Dim intCount As Short
		
		If ftTransfer.fTools.data.Settings.LastInsertedLabel = "" Then Exit Sub
		If lstTaskList.Items.Count = 0 Then Exit Sub
		
		Dim blnSetDrivers As Boolean
		
		blnSetDrivers = mblnDrivers
		mblnDrivers = False
		For intCount = 0 To lstTaskList.Items.Count - 1
			If lstTaskList.Items.Item(intCount) = ftTransfer.fTools.data.Settings.LastInsertedLabel Then
				lstTaskList.SelectedIndex = intCount
				Exit For
			End If
		Next 
		mblnDrivers = blnSetDrivers
	End Sub
	
	''' <summary>
	''' Shows list box intNo with its label always above it, records its slot, then refills it
	''' through SetListLst. A non-empty objOptNdLst replaces the slot's cache; a missing or empty
	''' one leaves the earlier cached list in place to be reused.
	''' </summary>
	Sub SetControlLst(ByRef intNo As Short, ByRef strCaption As String, ByRef intTop As Short, ByRef intLeft As Short, ByRef intWidth As Short, ByRef intHeight As Boolean, Optional ByRef strTitle As String = "", Optional ByRef objOptNdLst As MSXML2.IXMLDOMNodeList = Nothing)
		Dim objLst As ListBox
		Dim objLstLbl As Label
		Dim blnSetDrivers As Boolean
		
		blnSetDrivers = mblnDrivers
		mblnDrivers = False
		
		objLst = SelectLst(intNo)
		objLstLbl = SelectLstLbl(intNo)
		
		If objLst Is Nothing Or objLstLbl Is Nothing Then mblnDrivers = blnSetDrivers : Exit Sub
		
		objLst.Visible = True
		objLstLbl.Visible = True
		objLstLbl.TabIndex = 79
		objLst.TabIndex = 79
		ToolTip1.SetToolTip(objLst, strTitle)
		objLstLbl.Text = strCaption & ":"
		
		mintPosLst(intNo, 0) = intTop
		mintPosLst(intNo, 1) = intLeft
		mintPosLst(intNo, 2) = intHeight
		mintPosLst(intNo, 3) = intWidth
		
		ResizeLstBox(intNo)
		' Clearing here also drops the selection, so SetListLst has no previous item to reselect.
		objLst.Items.Clear()
		
		If Not IsNothing(objOptNdLst) Then
			If objOptNdLst.length > 0 Then
				mobjNdLstLst(intNo) = objOptNdLst
				' Cache entries: 0 node kind, 1 system-value attribute, 2 display attribute;
				' "[text]" makes the rebuild show each element's text.
				mobjNdLstTypeLst(intNo, 0) = "element"
				mobjNdLstTypeLst(intNo, 1) = "value"
				mobjNdLstTypeLst(intNo, 2) = "[text]"
			End If
		End If
		
		SetListLst(intNo)
		mblnDrivers = blnSetDrivers
	End Sub
	
	''' <summary>
	''' Places the label 2 px below row intTop and the list from row intTop+1, both at the stored
	''' width; height is left as it is.
	''' </summary>
	Private Sub ResizeLstBox(ByRef intNo As Short)
		Dim objLst As ListBox
		Dim objLstLbl As Label
		objLst = SelectLst(intNo)
		objLstLbl = SelectLstLbl(intNo)
		
		If objLst Is Nothing Or objLstLbl Is Nothing Then Exit Sub
		
		objLst.Top = GetTopPos(CShort(mintPosLst(intNo, 0) + 1))
		objLst.Left = GetLeftPos(mintPosLst(intNo, 1))
		objLst.Width = GetWidth(mintPosLst(intNo, 3))
		objLstLbl.Width = GetWidth(mintPosLst(intNo, 3))
		objLstLbl.Top = GetTopPos(mintPosLst(intNo, 0)) + 2
		objLstLbl.Left = GetLeftPos(mintPosLst(intNo, 1))
	End Sub
	
	''' <summary>
	''' Combo box version of SetControlLst, with the same optional label-left layout as text boxes;
	''' a missing or empty objOptNdLst keeps the slot's earlier cached list.
	''' </summary>
	Sub SetControlCmb(ByRef intNo As Short, ByRef strCaption As String, ByRef intTop As Short, ByRef intLeft As Short, ByRef intWidth As Short, Optional ByRef blnLeftLbl As Boolean = False, Optional ByRef strTitle As String = "", Optional ByRef objOptNdLst As MSXML2.IXMLDOMNodeList = Nothing)
		Dim objCmb As ComboBox
		Dim objCmbLbl As Label
		Dim blnSetDrivers As Boolean
		
		blnSetDrivers = mblnDrivers
		mblnDrivers = False
		
		objCmb = SelectCmb(intNo)
		objCmbLbl = SelectCmbLbl(intNo)
		
		If objCmb Is Nothing Or objCmbLbl Is Nothing Then mblnDrivers = blnSetDrivers : Exit Sub
		
		objCmb.Visible = True
		objCmbLbl.Visible = True
		objCmbLbl.TabIndex = 79
		objCmb.TabIndex = 79
		objCmbLbl.Text = strCaption & ":"
		ToolTip1.SetToolTip(objCmb, strTitle)
		
		mintPosCmb(intNo, 0) = intTop
		mintPosCmb(intNo, 1) = intLeft
		mintPosCmb(intNo, 2) = 1
		mintPosCmb(intNo, 3) = intWidth
		mintPosCmb(intNo, 4) = CShort(IIf(blnLeftLbl, 1, 0))
		
		ResizeCmbBox(intNo)
		objCmb.Items.Clear()
		
		If Not IsNothing(objOptNdLst) Then
			If objOptNdLst.length > 0 Then
				mobjNdLstCmb(intNo) = objOptNdLst
				mobjNdLstTypeCmb(intNo, 0) = "element"
				mobjNdLstTypeCmb(intNo, 1) = "value"
				mobjNdLstTypeCmb(intNo, 2) = "[text]"
			End If
		End If
		
		SetListCmb(intNo)
		mblnDrivers = blnSetDrivers
	End Sub
	
	''' <summary>
	''' Rebuilds combo intNo from objNodeList, or from the slot's cached list and attribute names
	''' when none is given. The selected item's text is saved first and the rebuilt item with equal
	''' text is selected again. blnSkipRefresh leaves the items untouched but a list passed in is
	''' still cached.
	''' </summary>
	Sub SetListCmb(ByRef intNo As Short, Optional ByRef objNodeList As MSXML2.IXMLDOMNodeList = Nothing, Optional ByRef strSystValueAttr As String = "", Optional ByRef strListValueAttr As String = "", Optional ByRef blnSkipRefresh As Boolean = False)
		Dim objElement As MSXML2.IXMLDOMElement
		Dim objNode As MSXML2.IXMLDOMNode
		Dim blnSetNdLst As Boolean
		Dim strSelValue As String = ""
		Dim blnSetDrivers As Boolean
		
		blnSetDrivers = mblnDrivers
		mblnDrivers = False
		
		Dim objCmb As ComboBox
		objCmb = SelectCmb(intNo)
		If objCmb Is Nothing Then mblnDrivers = blnSetDrivers : Exit Sub
		If objCmb.SelectedIndex >= 0 Then strSelValue = objCmb.Items.Item(objCmb.SelectedIndex)
		
		If Not IsNothing(objNodeList) Then
			If Not objNodeList Is Nothing Then blnSetNdLst = True
		End If
		
		If Not blnSetNdLst Then
			objNodeList = mobjNdLstCmb(intNo)
			strSystValueAttr = mobjNdLstTypeCmb(intNo, 1)
			strListValueAttr = mobjNdLstTypeCmb(intNo, 2)
		End If
		
		If Not blnSkipRefresh Then
			objCmb.Items.Clear()
			
			' Both attribute names empty: each node's text is listed. Display attribute empty or
			' "[text]": element text is listed and the name is normalised to "[text]". Otherwise
			' that attribute's value is listed via rpU.GetAttribute and an empty system attribute
			' becomes "[text]"; e.g. display "name" with system "" is cached as "name" and
			' "[text]".
			If strListValueAttr = "" And strSystValueAttr = "" Then
				For Each objNode In objNodeList
					objCmb.Items.Add(objNode.text)
					' When several items match, each match overwrites SelectedIndex, so the last
					' one stays selected.
					If strSelValue <> "" And objNode.text = strSelValue Then objCmb.SelectedIndex = objCmb.Items.Count - 1
				Next objNode
			Else
				For Each objElement In objNodeList
					If strListValueAttr = "" Or strListValueAttr = "[text]" Then
						strListValueAttr = "[text]"
						objCmb.Items.Add(objElement.text)
						If strSelValue <> "" And objElement.text = strSelValue Then objCmb.SelectedIndex = objCmb.Items.Count - 1
					Else
						objCmb.Items.Add(rpU.GetAttribute(objElement, strListValueAttr))
						If strSystValueAttr = "" Then strSystValueAttr = "[text]"
						If strSelValue <> "" And rpU.GetAttribute(objElement, strListValueAttr) = strSelValue Then objCmb.SelectedIndex = objCmb.Items.Count - 1
					End If
				Next objElement
			End If
		End If
		
		' Only a list passed in is cached; slot 0 becomes "element" when either attribute name is
		' set, else "".
		If blnSetNdLst Then
			mobjNdLstCmb(intNo) = objNodeList
			mobjNdLstTypeCmb(intNo, 0) = ""
			If strListValueAttr <> "" Or strSystValueAttr <> "" Then mobjNdLstTypeCmb(intNo, 0) = "element"
			mobjNdLstTypeCmb(intNo, 1) = strSystValueAttr
			mobjNdLstTypeCmb(intNo, 2) = strListValueAttr
		End If
		
		mblnDrivers = blnSetDrivers
	End Sub
	
	''' <summary>
	''' List box twin of SetListCmb with the same fill, reselect and caching rules, using
	''' mobjNdLstLst and mobjNdLstTypeLst.
	''' </summary>
	Sub SetListLst(ByRef intNo As Short, Optional ByRef objNodeList As MSXML2.IXMLDOMNodeList = Nothing, Optional ByRef strSystValueAttr As String = "", Optional ByRef strListValueAttr As String = "", Optional ByRef blnSkipRefresh As Boolean = False)
		Dim objElement As MSXML2.IXMLDOMElement
		Dim objNode As MSXML2.IXMLDOMNode
		Dim blnSetNdLst As Boolean
		Dim strSelValue As String = ""
		Dim blnSetDrivers As Boolean
		
		blnSetDrivers = mblnDrivers
		mblnDrivers = False
		
		Dim objLst As ListBox
		objLst = SelectLst(intNo)
		If objLst Is Nothing Then mblnDrivers = blnSetDrivers : Exit Sub
		If objLst.SelectedIndex >= 0 Then strSelValue = objLst.Items.Item(objLst.SelectedIndex)
		
		If Not IsNothing(objNodeList) Then
			If Not objNodeList Is Nothing Then blnSetNdLst = True
		End If
		
		If Not blnSetNdLst Then
			objNodeList = mobjNdLstLst(intNo)
			strSystValueAttr = mobjNdLstTypeLst(intNo, 1)
			strListValueAttr = mobjNdLstTypeLst(intNo, 2)
		End If
		
		If Not blnSkipRefresh Then
			objLst.Items.Clear()
			
			If strListValueAttr = "" And strSystValueAttr = "" Then
				For Each objNode In objNodeList
					objLst.Items.Add(objNode.text)
					If strSelValue <> "" And objNode.text = strSelValue Then objLst.SelectedIndex = objLst.Items.Count - 1
				Next objNode
			Else
				For Each objElement In objNodeList
					If strListValueAttr = "" Or strListValueAttr = "[text]" Then
						strListValueAttr = "[text]"
						objLst.Items.Add(objElement.text)
						If strSelValue <> "" And objElement.text = strSelValue Then objLst.SelectedIndex = objLst.Items.Count - 1
					Else
						objLst.Items.Add(rpU.GetAttribute(objElement, strListValueAttr))
						If strSystValueAttr = "" Then strSystValueAttr = "[text]"
						If strSelValue <> "" And rpU.GetAttribute(objElement, strListValueAttr) = strSelValue Then objLst.SelectedIndex = objLst.Items.Count - 1
					End If
				Next objElement
			End If
		End If
		
		If blnSetNdLst Then
			mobjNdLstLst(intNo) = objNodeList
			mobjNdLstTypeLst(intNo, 0) = ""
			If strListValueAttr <> "" Or strSystValueAttr <> "" Then mobjNdLstTypeLst(intNo, 0) = "element"
			mobjNdLstTypeLst(intNo, 1) = strSystValueAttr
			mobjNdLstTypeLst(intNo, 2) = strListValueAttr
		End If
		
		mblnDrivers = blnSetDrivers
	End Sub
	
	''' <summary>
	''' Same label-left or label-above geometry as ResizeTxtBox without the selector step; the combo
	''' height is not set.
	''' </summary>
	Private Sub ResizeCmbBox(ByRef intNo As Short)
		Dim objCmb As ComboBox
		Dim objCmbLbl As Label
		objCmb = SelectCmb(intNo)
		objCmbLbl = SelectCmbLbl(intNo)
		
		If objCmb Is Nothing Or objCmbLbl Is Nothing Then Exit Sub
		If mintPosCmb(intNo, 4) = 1 Then
			objCmb.Left = GetLeftPos(CShort(mintPosCmb(intNo, 1) + 2))
			objCmbLbl.Left = GetLeftPos(mintPosCmb(intNo, 1))
			objCmbLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
			objCmb.Top = GetTopPos(mintPosCmb(intNo, 0))
			objCmb.Width = GetWidth(CShort(mintPosCmb(intNo, 3) - 2))
			objCmbLbl.Width = GetWidth(2)
			objCmbLbl.Top = GetTopPos(mintPosCmb(intNo, 0)) + 2
		Else
			objCmb.Top = GetTopPos(CShort(mintPosCmb(intNo, 0) + 1))
			objCmb.Width = GetWidth(mintPosCmb(intNo, 3))
			objCmbLbl.Width = GetWidth(mintPosCmb(intNo, 3))
			objCmbLbl.Top = GetTopPos(mintPosCmb(intNo, 0)) + 6
			objCmbLbl.Left = GetLeftPos(mintPosCmb(intNo, 1))
			objCmbLbl.TextAlign = System.Drawing.ContentAlignment.TopLeft
			objCmb.Left = GetLeftPos(mintPosCmb(intNo, 1))
		End If
	End Sub
	
	''' <summary>
	''' Check boxes carry their own caption and no separate label; slot 2 of mintPosChk is the
	''' height in lines, where 0 yields one line in GetHeight.
	''' </summary>
	Sub SetControlChk(ByRef intNo As Short, ByRef strCaption As String, ByRef intTop As Short, ByRef intLeft As Short, ByRef intWidth As Short, Optional ByRef intHeight As Short = 0, Optional ByRef strTitle As String = "")
		Dim objChk As CheckBox
		
		objChk = SelectChk(intNo)
		
		If objChk Is Nothing Then Exit Sub
		
		objChk.Visible = True
		objChk.TabIndex = 79
		objChk.Text = strCaption
		ToolTip1.SetToolTip(objChk, strTitle)
		
		mintPosChk(intNo, 0) = intTop
		mintPosChk(intNo, 1) = intLeft
		mintPosChk(intNo, 2) = intHeight
		mintPosChk(intNo, 3) = intWidth
		
		ResizeChk(intNo)
	End Sub
	
	Private Sub ResizeChk(ByRef intNo As Short)
		Dim objChk As CheckBox
		
		objChk = SelectChk(intNo)
		
		If objChk Is Nothing Then Exit Sub
		
		objChk.Top = GetTopPos(mintPosChk(intNo, 0))
		objChk.Height = GetHeight(mintPosChk(intNo, 2))
		objChk.Left = GetLeftPos(mintPosChk(intNo, 1))
		objChk.Width = GetWidth(mintPosChk(intNo, 3))
	End Sub
	
	''' <summary>
	''' Stores a button's grid slot in mintPosCmd, with slot 2 as height in lines, and lays it out
	''' through ResizeCmd.
	''' </summary>
	Sub SetControlCmd(ByRef intNo As Short, ByRef strCaption As String, ByRef intTop As Short, ByRef intLeft As Short, ByRef intWidth As Short, Optional ByRef intHeight As Short = 0, Optional ByRef strTitle As String = "")
		Dim objCmd As Button
		
		objCmd = SelectCmd(intNo)
		
		If objCmd Is Nothing Then Exit Sub
		
		objCmd.Visible = True
		objCmd.TabIndex = 79
		objCmd.Text = strCaption
		ToolTip1.SetToolTip(objCmd, strTitle)
		
		mintPosCmd(intNo, 0) = intTop
		mintPosCmd(intNo, 1) = intLeft
		mintPosCmd(intNo, 2) = intHeight
		mintPosCmd(intNo, 3) = intWidth
		
		ResizeCmd(intNo)
	End Sub
	
	''' <summary>
	''' Buttons start 4 px above their row and are 4 px taller than the computed line height.
	''' </summary>
	Private Sub ResizeCmd(ByRef intNo As Short)
		Dim objCmd As Button
		
		objCmd = SelectCmd(intNo)
		
		If objCmd Is Nothing Then Exit Sub
		
		objCmd.Top = GetTopPos(mintPosCmd(intNo, 0)) - 4
		objCmd.Height = GetHeight(mintPosCmd(intNo, 2)) + 4
		objCmd.Left = GetLeftPos(mintPosCmd(intNo, 1))
		objCmd.Width = GetWidth(mintPosCmd(intNo, 3))
	End Sub
	
	''' <summary>
	''' Rows are 23 units apart after a 69-unit top margin, all multiplied by PanIdxH10. With
	''' PanIdxH10 = 1, row 0 is at 69 and row 2 at 115.
	''' </summary>
	Private Function GetTopPos(ByRef intLine As Short) As Integer
		GetTopPos = CInt(69.0 * PanIdxH10 + intLine * 23.0 * PanIdxH10)
	End Function

	''' <summary>
	''' With the task list in use, columns are 48 units wide from a 169-unit offset; without it, 62
	''' units wide starting 8 units left of zero, all times PanIdxW10. With PanIdxW10 = 1, column 2
	''' is at 265 or 116.
	''' </summary>
	Private Function GetLeftPos(ByRef intCols As Short) As Integer
		If ftTransfer.fTools.data.Settings.ActualToolUseTaskList Then
			GetLeftPos = CInt(169.0 * PanIdxW10 + intCols * 48.0 * PanIdxW10)
		Else
			GetLeftPos = CInt(intCols * 62.0 * PanIdxW10 - 8.0 * PanIdxW10)
		End If
	End Function
	
	''' <summary>
	''' Widths of zero or less count as one column; 8 units are taken off so neighbouring controls
	''' keep a gap. With PanIdxW10 = 1, three columns are 136 units with the task list and 178
	''' without.
	''' </summary>
	Private Function GetWidth(ByRef intCols As Short) As Integer
		If intCols <= 0 Then intCols = 1
		If ftTransfer.fTools.data.Settings.ActualToolUseTaskList Then
			GetWidth = CInt(intCols * 48.0 * PanIdxW10 - 8.0 * PanIdxW10)
		Else
			GetWidth = CInt(intCols * 62.0 * PanIdxW10 - 8.0 * PanIdxW10)
		End If
	End Function
	
	''' <summary>
	''' A count of 0 is treated as one line; each line is 23 units minus 4 in total, so three lines
	''' at PanIdxH10 = 1 give 65.
	''' </summary>
	Private Function GetHeight(ByRef intLines As Short) As Integer
		If intLines = 0 Then intLines = 1
		GetHeight = CInt(intLines * 23.0 * PanIdxH10 - 4.0 * PanIdxH10)
	End Function
End Class
