' Helper routines for the designer form. They restore the property syntax help, track which list
' box the context menus act on, and find the XML element behind a list selection. They also run a
' floating box for adding a child element, read and write settings held under the designer's
' settings element, and show or clear an alert panel. The add box works in stages:
' ShowItemAddingBox fills the type combo from the schema and stores the parent element, the target
' list and a focus flag in form fields; CheckAddKeyDown or a direct call then reaches
' AddTagFromPctBox, which inserts the element through mobjDsg and refreshes the views. Index
' accessors map a number to one of eighteen property name or value text boxes. Per-box event
' handlers pass their box number to shared handlers. Option Compare Text makes every string
' comparison here ignore case, including the Select Case on list-name fragments.
Option Compare Text

#Region "Imports"

Imports MSXML2
Imports vb = Microsoft.VisualBasic
Imports System.Drawing

#End Region

Partial Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

#Region "Private - Fast Help"

    ''' <summary>
    ''' Rebuilds the syntax help text for the current property from mstrPropHelpRef. That value
    ''' holds two parts joined by "|", and both parts are passed to the schema lookup, so it must
    ''' contain the separator. An empty reference means there is no current property, so nothing is
    ''' changed.
    ''' </summary>
    Private Sub HideFastHelp()
        If mstrPropHelpRef = "" Then
            Exit Sub
        End If

        Dim astrHlps() As String
        astrHlps = Split(mstrPropHelpRef, "|")

        txtPropSyntaxHelp.Text = RpTransfer.rpLang("frmXdsDesigner", 4, 9, 1, False, "", False) & mobjDsg.SchmPropSyntax(astrHlps(0), astrHlps(1))
        ' If the composed text equals localized entry (4,10,1), it is replaced by a message built
        ' from entries (4,10,2) and (4,10,3) around the two reference parts. For example,
        ' "row|height" puts "row height" between those two texts.
        If txtPropSyntaxHelp.Text = RpTransfer.rpLang("frmXdsDesigner", 4, 10, 1, False, "", False) Then
            txtPropSyntaxHelp.Text = RpTransfer.rpLang("frmXdsDesigner", 4, 10, 2, False, "", False) & astrHlps(0) & " " & astrHlps(1) & RpTransfer.rpLang("frmXdsDesigner", 4, 10, 3, False, "", False)
        End If
        ' The OLE colour has equal red, green and blue bytes, so its byte order does not matter
        ' and the result is a neutral grey.
        txtPropSyntaxHelp.BackColor = ColorTranslator.FromOle(&HE0E0E0)
    End Sub

#End Region

#Region "Private - Active Menus"

    ''' <summary>
    ''' Records the list box that the list context menus should act on. A Nothing list is ignored,
    ''' so the previous list stays in effect.
    ''' </summary>
    Private Sub SetListForContext(ByRef objList As ListBox)
        If objList Is Nothing Then
            'This might happen when moving to a prop that contains link values
            Exit Sub
        End If

        ' Lists are compared by Name rather than by reference, so a list whose name matches the
        ' stored one never replaces it.
        If mobjListForMenu IsNot Nothing Then
            If mobjListForMenu.Name = objList.Name Then
                Exit Sub
            End If
        End If

        mobjListForMenu = objList
    End Sub

    ''' <summary>
    ''' Always hides the alert panel. When blnOnlyListMenus is True it stops there; otherwise it
    ''' also restores the help text, hides the defs-only check box and calls HideDefinitions.
    ''' </summary>
    Private Sub HideAllFastMenus(Optional ByRef blnOnlyListMenus As Boolean = False)
        pctAlert.Visible = False

        If blnOnlyListMenus = True Then
            Exit Sub
        End If

        Call HideFastHelp()

        ' The add box stays visible while mblnAddFocused is set, so a general hide does not close
        ' a box the user is still filling in.
        If mblnAddFocused = False Then
            pctAddItem.Visible = False
        End If

        chkChgDefsOnly.Visible = False

        Call HideDefinitions(False)
    End Sub

#End Region

#Region "Private - Elm Functions"

    ''' <summary>
    ''' Returns the XML element behind the selected row of objList. Row N is taken as item N of the
    ''' matching node list. Every failure path shows a localized message and returns Nothing, so
    ''' callers must test the result. Because objNdLst is ByRef, a Nothing argument comes back
    ''' holding the node list that was chosen.
    ''' </summary>
    Private Function GetItemElem(ByRef objList As ListBox, Optional ByRef objNdLst As MSXML2.IXMLDOMNodeList = Nothing, Optional ByRef blnSelectTheOnlyOne As Boolean = False) As MSXML2.IXMLDOMElement
        Dim objElem As MSXML2.IXMLDOMElement = Nothing

        Dim strTyp As String

        If objList.SelectedIndex < 0 Then
            ' With blnSelectTheOnlyOne set and exactly one row, that row is selected
            ' automatically. With no selection in any other case, including an empty list, the
            ' method fails.
            If blnSelectTheOnlyOne = True And objList.Items.Count = 1 Then
                Dim blnSavedDrivers As Boolean
                ' DsgDrivs is switched off only while SelectedIndex is set in code, and its
                ' earlier value is put back afterwards.
                blnSavedDrivers = DsgDrivs
                DsgDrivs = False
                objList.SelectedIndex = 0
                DsgDrivs = blnSavedDrivers
            Else
                MsgBox(RpTransfer.rpLang("frmXdsDesigner", 4, 11, 1, False, "", False), , RpTransfer.rpData.Caption)
                GoTo FindElemExit

            End If
        End If

        If objNdLst Is Nothing Then
            ' Characters 4 to 6 of the list's name choose the node list. For example, "lstChdList"
            ' gives "Chd" and so mobjChdNdLst. Any name without one of the five known fragments
            ' fails with a message.
            strTyp = Mid(objList.Name, 4, 3)

            Select Case strTyp
                Case "Sbl"
                    objNdLst = mobjSblNdLst
                Case "Chd"
                    objNdLst = mobjChdNdLst
                Case "Bkm"
                    objNdLst = mobjBkmNdLst
                Case "Fnd"
                    objNdLst = mobjFndNdLst
                Case "Chg"
                    objNdLst = mobjChgNdLst
                Case Else
                    MsgBox(RpTransfer.rpLang("frmXdsDesigner", 5, 1, 1, False, "", False), , RpTransfer.rpData.Caption)
                    GoTo FindElemExit
            End Select
        End If

        ' Rejects a selection past the end of the node list, for example row 5 when the list holds
        ' 5 nodes (indexes 0 to 4).
        If objList.SelectedIndex >= objNdLst.length Then
            MsgBox(RpTransfer.rpLang("frmXdsDesigner", 5, 2, 1, False, "", False), , RpTransfer.rpData.Caption)
            GoTo FindElemExit
        End If

        objElem = objNdLst(objList.SelectedIndex)

FindElemExit:
        GetItemElem = objElem

        Exit Function

    End Function

    ''' <summary>
    ''' Only a Yes answer opens the add box, under the displayed element and targeting the children
    ''' list; No and Cancel do nothing.
    ''' </summary>
    Public Sub AskToChildAdding()

        If MsgBox(RpTransfer.rpLang("frmXdsDesigner", 5, 3, 1, False, "", False), vb.vbYesNoCancel) = MsgBoxResult.Yes Then
            ShowItemAddingBox(mobjDsg.DisplElm, pctChildren, lstChdList)

            'xd 3
            mblnOpenOnAdd = True
        End If

    End Sub

    ''' <summary>
    ''' Shows the floating box for adding a child under objParentElm and returns True only when the
    ''' box is actually shown. A Nothing parent, or a parent with no allowed child names, produces a
    ''' message and a False result.
    ''' </summary>
    Private Function ShowItemAddingBox(ByRef objParentElm As MSXML2.IXMLDOMElement, ByRef objPanel As Panel, ByRef objAddLst As ListBox) As Boolean
        ' Any property insertion in progress is interrupted, and only the list-level menus are
        ' hidden, because a full hide would also hide the add box.
        InteruptPropertyInserting()

        HideAllFastMenus(True)

        HideQuickOffer()

        If objParentElm Is Nothing Then
            MsgBox(RpTransfer.rpLang("frmXdsDesigner", 5, 4, 1, False, "", False), , RpTransfer.rpData.Caption)
            Exit Function
        End If

        Dim i As Short

        cmbAddType.Items.Clear()

        Dim astrPot() As String
        astrPot = mobjDsg.SchmPotencialChildNamesArray(objParentElm.nodeName, True)
        ' The loop starts at 1, so element 0 of the array returned by the schema is never offered
        ' as a type.
        For i = 1 To UBound(astrPot)
            cmbAddType.Items.Add((astrPot(i)))
        Next

        If cmbAddType.Items.Count = 0 Then
            MsgBox(RpTransfer.rpLang("frmXdsDesigner", 5, 5, 1, False, "", False), , RpTransfer.rpData.Caption)
            Exit Function
        End If

        Dim intTop As Short
        Dim intLeft As Short

        ' If reading the panel's position fails, intTop and intLeft stay at zero; intTop is then
        ' raised to the toolbar height by the clamp below.
        On Error Resume Next
        intTop = objPanel.Top + W10x(15)
        intLeft = objPanel.Left
        On Error GoTo 0

        If intTop < mintToolBarHgh Then intTop = mintToolBarHgh

        Dim blnShowToRight As Boolean
        ' A panel further right than W10x(67) gets the box on its left side and uses the second
        ' icon; otherwise the box opens to the right of the panel.
        If intLeft > W10x(67) Then blnShowToRight = True

        If blnShowToRight = True Then
            ' The box's right edge overlaps the panel's left edge by one pixel. For example, a
            ' panel at left 500 and a box 200 wide give a box left of 301.
            pctAddItem.Left = objPanel.Left - pctAddItem.Width + 1
            ' Only on the right-side layout is the top pulled back inside the form, W10x(6) above
            ' the form's bottom edge, when the computed top falls below it.
            If intTop > Me.Height Then
                pctAddItem.Top = Me.Height - pctAddItem.Height - W10x(6)
            Else
                pctAddItem.Top = intTop
            End If
            imgAddIcon2.Visible = True
            imgAddIcon.Visible = False
        Else
            ' The left position adds the siblings panel width to this panel's left, less one
            ' pixel.
            pctAddItem.Left = pctSiblings.Width + objPanel.Left - 1
            pctAddItem.Top = intTop
            imgAddIcon2.Visible = False
            imgAddIcon.Visible = True
        End If

        ' These three fields carry the box's state to AddTagFromPctBox and CheckAddKeyDown.
        ' mblnAddFocused also keeps HideAllFastMenus from hiding the box.
        mobjAddParElm = objParentElm

        mobjListForAdd = objAddLst

        mblnAddFocused = True

        pctAddItem.Visible = True

        ' Every open starts on the first type with empty label and name fields. This is safe
        ' because the combo was checked above to be non-empty.
        cmbAddType.SelectedIndex = 0
        txtAddLabel.Text = ""
        txtAddName.Text = ""

        cmbAddType.Focus()

        Return True
    End Function

    ''' <summary>
    ''' Handles a key pressed in the add box. SetNewEvent runs before anything else.
    ''' </summary>
    Private Sub CheckAddKeyDown(ByRef KeyCode As Short)
        SetNewEvent()

        Select Case KeyCode
            Case Keys.Return
                ' Return inserts the new element just after the target list's selected row. With
                ' no selection, SelectedIndex is -1, so the position becomes 0.
                AddTagFromPctBox(mobjListForAdd.SelectedIndex + 1)
            Case Keys.Escape
                ' Escape only hides the box; nothing is inserted and mblnAddFocused is left
                ' unchanged.
                pctAddItem.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Inserts an element of the chosen type under mobjAddParElm at intAddAtPos. It returns True
    ''' once the insert succeeds. If the box is hidden or the insert returns Nothing, it returns
    ''' False and leaves the box unchanged.
    ''' </summary>
    Private Function AddTagFromPctBox(Optional ByRef intAddAtPos As Short = 0) As Boolean
        If pctAddItem.Visible = False Then
            Exit Function
        End If

        Dim objChildElem As MSXML2.IXMLDOMElement
        objChildElem = mobjDsg.EdtInsertTag(cmbAddType.Items.Item(cmbAddType.SelectedIndex), False, mobjAddParElm, intAddAtPos, False, Nothing, False)

        If objChildElem Is Nothing Then
            Exit Function
        End If

        AddTagFromPctBox = True

        ' An empty text box means the property is not written at all. The label is stored as
        ' typed, while the name is first converted to a QName.
        If txtAddLabel.Text <> "" Then
            mobjDsg.EdtRecordProperty("label", txtAddLabel.Text, objChildElem)
        End If

        If txtAddName.Text <> "" Then
            mobjDsg.EdtRecordProperty("name", RpTransfer.rpU.ConvertToQName((txtAddName.Text), False, False, False, False, 0, False), objChildElem)
        End If

        pctAddItem.Visible = False

        'xd 3
        If mblnOpenOnAdd = True Then
            mblnOpenOnAdd = False
            mobjDsg.NvgOpenElem(objChildElem, "")
        End If

        ' After any insert, the change view is refreshed first, then the element view, then the
        ' property view.
        RefreshChgView(True)

        RefreshElmView(True, False, True)
        RefreshPrpView(False)

    End Function

#End Region

#Region "Private - Settings"

    ''' <summary>
    ''' All of these getters read the text of the child node named strRef under the designer's
    ''' settings element. The Boolean and Short versions convert that text with ConvertToBoolean and
    ''' ConvertToInt.
    ''' </summary>
    Private Function GetBlnSetting(ByRef strRef As String) As Boolean
        GetBlnSetting = RpTransfer.rpU.ConvertToBoolean(RpTransfer.rpU.GetChildNdText(mobjDsg.SettsElm, strRef))
    End Function

    Private Function GetIntSetting(ByRef strRef As String) As Short
        GetIntSetting = RpTransfer.rpU.ConvertToInt(RpTransfer.rpU.GetChildNdText(mobjDsg.SettsElm, strRef))
    End Function

    Private Function GetSetting_Renamed(ByRef strRef As String) As String
        GetSetting_Renamed = RpTransfer.rpU.GetChildNdText(mobjDsg.SettsElm, strRef)
    End Function

    ''' <summary>
    ''' Writes the value as node text and does not call SettsSave itself, unlike SetSetting.
    ''' </summary>
    Private Sub SetIntSetting(ByRef strRef As String, ByRef intValue As Short)
        Call RpTransfer.rpU.SetChildNdText(mobjDsg.SettsElm, strRef, CStr(intValue))
    End Sub

	''' <summary>
	''' Sets an attribute on the node that strAreaRef selects under the settings element. The
	''' settings are then saved straight away unless blnSkipSaving is True, which lets a caller
	''' batch several writes before one save.
	''' </summary>
	Private Sub SetSetting(ByRef strAreaRef As String, ByRef strAttribute As String, ByRef strValue As String, Optional ByRef blnSkipSaving As Boolean = False)

		Call RpTransfer.rpU.SetAttribute(mobjDsg.SettsElm.selectSingleNode(strAreaRef), strAttribute, strValue, "")

		If blnSkipSaving = True Then
			Exit Sub
		End If

		mobjDsg.SettsSave()

	End Sub

#End Region

#Region "Private - Alert"

    ''' <summary>
    ''' Refresh repaints the panel at once, so the alert appears even if the caller goes on working
    ''' without returning to the message loop.
    ''' </summary>
    Private Sub myAlertShow(ByRef strText As String)
        lblAlert.Text = strText

        pctAlert.Visible = True

        Call pctAlert.Refresh()

    End Sub
    ''' <summary>
    ''' Acts only when the alert is visible. It hides the panel and resets the label to localized
    ''' entry (5,6,1).
    ''' </summary>
    Private Sub myAlertHide()
        If pctAlert.Visible Then
            pctAlert.Visible = False
            lblAlert.Text = RpTransfer.rpLang("frmXdsDesigner", 5, 6, 1, False, "", False)
            Call pctAlert.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when mobjDsg holds an error text. The error is shown once and then
    ''' cleared, so a later call will not show it again.
    ''' </summary>
    Private Function ShowPossibleDsgError() As Boolean
        If mobjDsg.RpError <> "" Then
            MsgBox(mobjDsg.RpError, , RpTransfer.rpData.Caption)
            ShowPossibleDsgError = True

            Call mobjDsg.ClearError()
        End If
    End Function

#End Region

#Region "Private - Work"

    Private Sub ServeInputMissing(ByRef intIdx As Short)
    End Sub

	''' <summary>
	''' Saves a draft, tells the user and ends the program. End stops execution immediately, so the
	''' draft save must come before it.
	''' </summary>
	Private Sub ErrorEnd()

		DoAproposDraftSave(True)

		MsgBox(RpTransfer.rpLang("frmXdsDesigner", 5, 7, 1, False, "", False), , RpTransfer.rpData.Caption)

		End

	End Sub

    ''' <summary>
    ''' Resets the form's tracking indexes to -1 and the help mode to "none" before the designer
    ''' object initialises. If initialisation fails, the error is shown, the form is closed and
    ''' False is returned.
    ''' </summary>
    Private Function InitWork() As Boolean
        'xd 3
        mintNewPropIdx = -1

        'xd 4.0
        mintFocusdProp = -1

        mstrHlpMode = "none"
        mintFoundProp = -1

        If mobjDsg.InitWork() = False Then
            MsgBox(mobjDsg.RpError, , RpTransfer.rpData.Caption)
            Me.Close()
            Exit Function
        End If

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Maps an index to one of the eighteen property name boxes. Any value outside 0 to 16 falls
    ''' through to box 17, so -1 or 40 both return _txtPropName_17.
    ''' </summary>
    Public Function TxtPropName(ByVal lngIndex As Long) As TextBox
        Select Case lngIndex
            Case 0
                TxtPropName = _txtPropName_0
            Case 1
                TxtPropName = _txtPropName_1
            Case 2
                TxtPropName = _txtPropName_2
            Case 3
                TxtPropName = _txtPropName_3
            Case 4
                TxtPropName = _txtPropName_4
            Case 5
                TxtPropName = _txtPropName_5
            Case 6
                TxtPropName = _txtPropName_6
            Case 7
                TxtPropName = _txtPropName_7
            Case 8
                TxtPropName = _txtPropName_8
            Case 9
                TxtPropName = _txtPropName_9
            Case 10
                TxtPropName = _txtPropName_10
            Case 11
                TxtPropName = _txtPropName_11
            Case 12
                TxtPropName = _txtPropName_12
            Case 13
                TxtPropName = _txtPropName_13
            Case 14
                TxtPropName = _txtPropName_14
            Case 15
                TxtPropName = _txtPropName_15
            Case 16
                TxtPropName = _txtPropName_16
            Case Else
                TxtPropName = _txtPropName_17
        End Select
    End Function

    ''' <summary>
    ''' Does the same for the property value boxes: any index outside 0 to 16 returns
    ''' _txtPropValue_17.
    ''' </summary>
    Public Function TxtPropValue(ByVal lngIndex As Long) As TextBox
        Select Case lngIndex
            Case 0
                TxtPropValue = _txtPropValue_0
            Case 1
                TxtPropValue = _txtPropValue_1
            Case 2
                TxtPropValue = _txtPropValue_2
            Case 3
                TxtPropValue = _txtPropValue_3
            Case 4
                TxtPropValue = _txtPropValue_4
            Case 5
                TxtPropValue = _txtPropValue_5
            Case 6
                TxtPropValue = _txtPropValue_6
            Case 7
                TxtPropValue = _txtPropValue_7
            Case 8
                TxtPropValue = _txtPropValue_8
            Case 9
                TxtPropValue = _txtPropValue_9
            Case 10
                TxtPropValue = _txtPropValue_10
            Case 11
                TxtPropValue = _txtPropValue_11
            Case 12
                TxtPropValue = _txtPropValue_12
            Case 13
                TxtPropValue = _txtPropValue_13
            Case 14
                TxtPropValue = _txtPropValue_14
            Case 15
                TxtPropValue = _txtPropValue_15
            Case 16
                TxtPropValue = _txtPropValue_16
            Case Else
                TxtPropValue = _txtPropValue_17
        End Select
    End Function

#Region "Handles"

    ''' <summary>
    ''' Does nothing unless DsgDrivs is on and a tip element is set. Otherwise it runs the operation
    ''' named in the tip's "operation" attribute and refreshes the property view only when that
    ''' operation reports True.
    ''' </summary>
    Private Sub lblTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim strKey As String
        strKey = RpTransfer.rpU.GetAttribute(mobjPropsTipElm, "operation")

        If DsgDrivs = False Then
            Exit Sub
        End If

        If mobjPropsTipElm Is Nothing Then
            Exit Sub
        End If

        If mobjDsg.SchmDoTipOperation((RpTransfer.rpU.GetAttribute(mobjPropsTipElm, "operation"))) = True Then
            RefreshPrpView(False)
        End If

    End Sub

    ''' <summary>
    ''' Each per-box handler passes the number in its control's name to the shared handler, so a new
    ''' box needs its events wired with the matching number.
    ''' </summary>
    Private Sub _txtPropName_0_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_0.Enter
        txtPropNameToEnter(sender, e, 0)
    End Sub

    Private Sub _txtPropName_0_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_0.KeyDown
        txtPropNameToKeyDown(sender, e, 0)
    End Sub

    Private Sub _txtPropName_0_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_0.KeyUp
        txtPropNameToKeyUp(sender, e, 0)
    End Sub

    Private Sub _txtPropName_0_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_0.Leave
        txtPropNameToLeave(sender, e, 0)
    End Sub

    Private Sub _txtPropName_0_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_0.MouseMove
        txtPropNameToMouseMove(sender, e, 0)
    End Sub

    Private Sub _txtPropName_0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_0.TextChanged
        txtPropNameToTextChanged(sender, e, 0)
    End Sub

    Private Sub _txtPropName_1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_1.Enter
        txtPropNameToEnter(sender, e, 1)
    End Sub

    Private Sub _txtPropName_1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_1.KeyDown
        txtPropNameToKeyDown(sender, e, 1)
    End Sub

    Private Sub _txtPropName_1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_1.KeyUp
        txtPropNameToKeyUp(sender, e, 1)
    End Sub

    Private Sub _txtPropName_1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_1.Leave
        txtPropNameToLeave(sender, e, 1)
    End Sub

    Private Sub _txtPropName_1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_1.MouseMove
        txtPropNameToMouseMove(sender, e, 1)
    End Sub

    Private Sub _txtPropName_1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_1.TextChanged
        txtPropNameToTextChanged(sender, e, 1)
    End Sub

    Private Sub _txtPropName_2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_2.Enter
        txtPropNameToEnter(sender, e, 2)
    End Sub

    Private Sub _txtPropName_2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_2.KeyDown
        txtPropNameToKeyDown(sender, e, 2)
    End Sub

    Private Sub _txtPropName_2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_2.KeyUp
        txtPropNameToKeyUp(sender, e, 2)
    End Sub

    Private Sub _txtPropName_2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_2.Leave
        txtPropNameToLeave(sender, e, 2)
    End Sub

    Private Sub _txtPropName_2_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_2.MouseMove
        txtPropNameToMouseMove(sender, e, 2)
    End Sub

    Private Sub _txtPropName_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_2.TextChanged
        txtPropNameToTextChanged(sender, e, 2)
    End Sub

    Private Sub _txtPropName_3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_3.Enter
        txtPropNameToEnter(sender, e, 3)
    End Sub

    Private Sub _txtPropName_3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_3.KeyDown
        txtPropNameToKeyDown(sender, e, 3)
    End Sub

    Private Sub _txtPropName_3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_3.KeyUp
        txtPropNameToKeyUp(sender, e, 3)
    End Sub

    Private Sub _txtPropName_3_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_3.Leave
        txtPropNameToLeave(sender, e, 3)
    End Sub

    Private Sub _txtPropName_3_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_3.MouseMove
        txtPropNameToMouseMove(sender, e, 3)
    End Sub

    Private Sub _txtPropName_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_3.TextChanged
        txtPropNameToTextChanged(sender, e, 3)
    End Sub

    Private Sub _txtPropName_4_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_4.Enter
        txtPropNameToEnter(sender, e, 4)
    End Sub

    Private Sub _txtPropName_4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_4.KeyDown
        txtPropNameToKeyDown(sender, e, 4)
    End Sub

    Private Sub _txtPropName_4_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_4.KeyUp
        txtPropNameToKeyUp(sender, e, 4)
    End Sub

    Private Sub _txtPropName_4_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_4.Leave
        txtPropNameToLeave(sender, e, 4)
    End Sub

    Private Sub _txtPropName_4_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_4.MouseMove
        txtPropNameToMouseMove(sender, e, 4)
    End Sub

    Private Sub _txtPropName_4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_4.TextChanged
        txtPropNameToTextChanged(sender, e, 4)
    End Sub

    Private Sub _txtPropName_5_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_5.Enter
        txtPropNameToEnter(sender, e, 5)
    End Sub

    Private Sub _txtPropName_5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_5.KeyDown
        txtPropNameToKeyDown(sender, e, 5)
    End Sub

    Private Sub _txtPropName_5_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_5.KeyUp
        txtPropNameToKeyUp(sender, e, 5)
    End Sub

    Private Sub _txtPropName_5_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_5.Leave
        txtPropNameToLeave(sender, e, 5)
    End Sub

    Private Sub _txtPropName_5_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_5.MouseMove
        txtPropNameToMouseMove(sender, e, 5)
    End Sub

    Private Sub _txtPropName_5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_5.TextChanged
        txtPropNameToTextChanged(sender, e, 5)
    End Sub

    Private Sub _txtPropName_6_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_6.Enter
        txtPropNameToEnter(sender, e, 6)
    End Sub

    Private Sub _txtPropName_6_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_6.KeyDown
        txtPropNameToKeyDown(sender, e, 6)
    End Sub

    Private Sub _txtPropName_6_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_6.KeyUp
        txtPropNameToKeyUp(sender, e, 6)
    End Sub

    Private Sub _txtPropName_6_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_6.Leave
        txtPropNameToLeave(sender, e, 6)
    End Sub

    Private Sub _txtPropName_6_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_6.MouseMove
        txtPropNameToMouseMove(sender, e, 6)
    End Sub

    Private Sub _txtPropName_6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_6.TextChanged
        txtPropNameToTextChanged(sender, e, 6)
    End Sub

    Private Sub _txtPropName_7_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_7.Enter
        txtPropNameToEnter(sender, e, 7)
    End Sub

    Private Sub _txtPropName_7_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_7.KeyDown
        txtPropNameToKeyDown(sender, e, 7)
    End Sub

    Private Sub _txtPropName_7_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_7.KeyUp
        txtPropNameToKeyUp(sender, e, 7)
    End Sub

    Private Sub _txtPropName_7_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_7.Leave
        txtPropNameToLeave(sender, e, 7)
    End Sub

    Private Sub _txtPropName_7_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_7.MouseMove
        txtPropNameToMouseMove(sender, e, 7)
    End Sub

    Private Sub _txtPropName_7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_7.TextChanged
        txtPropNameToTextChanged(sender, e, 7)
    End Sub

    Private Sub _txtPropName_8_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_8.Enter
        txtPropNameToEnter(sender, e, 8)
    End Sub

    Private Sub _txtPropName_8_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_8.KeyDown
        txtPropNameToKeyDown(sender, e, 8)
    End Sub

    Private Sub _txtPropName_8_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_8.KeyUp
        txtPropNameToKeyUp(sender, e, 8)
    End Sub

    Private Sub _txtPropName_8_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_8.Leave
        txtPropNameToLeave(sender, e, 8)
    End Sub

    Private Sub _txtPropName_8_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _txtPropName_8.MouseMove
        txtPropNameToMouseMove(sender, e, 8)
    End Sub

    Private Sub _txtPropName_8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_8.TextChanged
        txtPropNameToTextChanged(sender, e, 8)
    End Sub

    ''' <summary>
    ''' Box 9 follows the same rule and passes 9 to each shared handler.
    ''' </summary>
    Private Sub _txtPropName_9_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtPropName_9.Enter
        txtPropNameToEnter(sender, e, 9)
    End Sub

    Private Sub _txtPropName_9_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_9.KeyDown
        txtPropNameToKeyDown(sender, e, 9)
    End Sub

    Private Sub _txtPropName_9_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _txtPropName_9.KeyUp
        txtPropNameToKeyUp(sender, e, 9)
    End Sub

#End Region

End Class
