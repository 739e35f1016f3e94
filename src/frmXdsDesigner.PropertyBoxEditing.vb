' Handles keyboard, mouse, focus and text events for the designer's property grid, where
' TxtPropName and TxtPropValue are paired text boxes indexed 0 to 17, plus the find-XPath box, the
' syntax help box and two embedded browsers. DsgDrivs works as a re-entry guard: handlers exit
' early while it is False, and code that rewrites a box sets it False around the assignment so the
' resulting TextChanged does no work. Value keystrokes are split across three events: KeyDown
' saves the selection and resets per-key state, KeyPress stores the typed character in mintAsciiV,
' and KeyUp uses both to drive the quick offer list, row moves and bracket matching. The browser
' pages report user actions by changing their document title to a command string, which the
' title-changed handlers dispatch. Option Compare Text makes the string comparisons here
' case-insensitive.
Option Compare Text

Imports MSXML2

Partial Friend Class frmXdsDesigner
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Clears mblnOnMouseClick, which txtPropValueToMouseDown sets and txtPropValueToLeave reads.
  ''' </summary>
  Private Sub txtFndValue_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtFndValue.MouseUp
    SetNewEvent()
    mblnOnMouseClick = False
  End Sub

  Private Sub txtFndXPath_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFndXPath.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

    SetNewEvent()
    ' With the guard off, only the character write-back below runs.
    If Not DsgDrivs Then GoTo EventExitSub

    mblnChngXPath = True
    ' KeyPress fires before the character reaches the box, so the cached XPath is the text as it
    ' was before this keystroke.
    mobjDsg.FndCacheXpMode = True
    mobjDsg.FndCacheXPath = txtFndXPath.Text
    HideAllFastMenus(False)

    If KeyAscii = vbKeyReturn Then
      FindFieldValue(True)
    End If

EventExitSub:
    ' The character is written back unchanged; Handled is set only when the code is 0.
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then eventArgs.Handled = True
  End Sub

  Private Sub txtFndXPath_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtFndXPath.KeyUp
    Dim KeyCode As Short = eventArgs.KeyCode
    ' Dividing KeyData by &H10000 keeps only the modifier bits, so Shift is 1, Ctrl 2 and Alt 4;
    ' for Ctrl+J, KeyData is &H2004A and the integer division gives 2.
    Dim Shift As Short = eventArgs.KeyData \ &H10000

    KeyUpServer(KeyCode, Shift, 0)
    If Not DsgDrivs Then Exit Sub

    DsgDrivs = False
    ' Strips the line breaks a Return leaves in the box, with the guard off during the write.
    txtFndXPath.Text = Replace(Replace(txtFndXPath.Text, vbCrLf, ""), vbCr, "")
    DsgDrivs = True
  End Sub

  Private Sub txtPropNameToEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs, ByVal Index As Short)
    ' Index is the 0-based row; calls into the property routines pass Index + 1, so those use
    ' 1-based rows.
    mintFocusdProp = Index
  End Sub


  Private Sub txtPropNameToTextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs, ByVal Index As Short)

    SetNewEvent()

    ServeInputMissing(Index)
    If Not DsgDrivs Then Exit Sub

    ' when new property name has been typed
    mstrNewPropName = rpU.ConvertToQName(LCase(Replace(Trim(TxtPropName(Index).Text), " ", "-")), False, True, True, False, 0, False)
    ' The name is trimmed, has spaces turned into hyphens and is lowercased before ConvertToQName,
    ' so " My Name " reaches it as "my-name". The guard stops the write-back from re-entering this
    ' handler.
    DsgDrivs = False
    TxtPropName(Index).Text = mstrNewPropName
    DsgDrivs = True

    ' Keeps the quick offer selection in step with the normalized name.
    SelectInQuickOffer(TxtPropName(Index).Text, True)

  End Sub

  Private Sub txtPropNameToKeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs, ByVal Index As Short)
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000

    If Not DsgDrivs Then Exit Sub

    ServeInputMissing(Index)

    ' hide tips etc
    HideAllFastMenus(True)

    Select Case KeyCode

      ' start new value
      Case vbKeyReturn

        ' when name is entering, show value
        If mintNewPropIdx < 0 Then
          ' A negative mintNewPropIdx means no property is being inserted, so Return starts a new
          ' one after this row; otherwise it completes the pending name, either from the selected
          ' quick offer item or as typed.
          StartPropertyInserting(Index + 1)

        Else

          ' when name is set using qko, enter into value
          If lstQuickOffer.Visible And lstQuickOffer.SelectedIndex >= 0 Then
            SelectQkoItem(0, "", 0, False)

            ' when new property name has been typed, enter value
          Else
            FinishPropertyInserting(False)
          End If
        End If

      ' Escape - cancel
      Case vbKeyEscape
        InteruptPropertyInserting()

      ' = and :
      Case 187, 190

        ' when qko item is selected - insert it and enter value textbox
        If lstQuickOffer.Visible And lstQuickOffer.SelectedIndex >= 0 Then
          SelectQkoItem(0, "", 0, False)

          ' = starts value, so remove it
        Else
          ' Removes every ':' and '=' already in the name, under the guard so the TextChanged
          ' normalization does not run, then completes the name.
          DsgDrivs = False
          TxtPropName(Index).Text = Replace(Replace(TxtPropName(Index).Text, ":", ""), "=", "")
          DsgDrivs = True
          FinishPropertyInserting(False)
        End If

      ' check for remove
      Case vbKeyBack, vbKeyDelete
        ' if we are entering value, remove*************************************************************************
        If mintNewPropIdx < 0 Then
          ' When no insert is pending, an empty value removes the property; while a new name is
          ' being typed, only an empty name removes it.
          ServeInputMissing(Index)
          If (TxtPropValue(Index).Text = "") Then RemoveProperty(Index + 1)
        Else
          ' if name is typed, remove name and value
          If TxtPropName(Index).Text = "" Then
            RemoveProperty(Index + 1)
          End If
        End If

      Case Else
        ' serve quick offer's moving keys
        ServeKeyDownForQko(KeyCode)

    End Select

  End Sub

  Private Sub txtPropNameToKeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs, ByVal Index As Short)
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000

    SetNewEvent()

    If Not DsgDrivs Then Exit Sub

    If KeyCode = vbKeyEscape Then
      If lstQuickOffer.Visible Then
        ' Escape with the list visible cancels the insert and skips KeyUpServer.
        InteruptPropertyInserting()
        Exit Sub
      End If
    End If

    ' Reserve QKO moving keys
    ServeKeyUpForQko(KeyCode, 0)

    ' All other key-ups reach the shared handler with the 1-based row.
    KeyUpServer(KeyCode, Shift, Index + 1)

  End Sub

  Private Sub txtPropNameToLeave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs, ByVal Index As Short)

    ServeInputMissing(Index)

    ' if control is hidden, do not process it
    If TxtPropName(Index).ReadOnly Then Exit Sub

    ' if qko is shown and item is selected, go to value
    If lstQuickOffer.Visible And lstQuickOffer.SelectedIndex >= 0 Then

      SelectQkoItem(0, "", 0, False)

    Else
      ' finish property editing - move in frmxdsDesigner and save when something was changed
      If FinishPropertyInserting(True) Then
      End If
    End If

  End Sub

  Private Sub txtPropNameToMouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs, ByVal Index As Short)
    SetNewEvent()

    If Not DsgDrivs Then Exit Sub
    HideAllFastMenus(False)
  End Sub

  Private Sub txtPropSyntaxHelp_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtPropSyntaxHelp.KeyUp
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000

    KeyUpServer(KeyCode, Shift, 0)
  End Sub

  Private Sub txtPropSyntaxHelp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtPropSyntaxHelp.MouseMove

    HideFastHelp()
  End Sub

  Private Sub txtPropValueToClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs, ByVal Index As Short)

    ' A click rebuilds the value quick offer list for this row.
    SetValueQkoList(Index, True)
  End Sub

  Private Sub txtPropValueToEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs, ByVal Index As Short)

    mintFocusdProp = Index


    CheckPropHelpContent(Index)

  End Sub

  Private Sub txtPropValueToTextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs, ByVal Index As Short)
    Dim strValue As String
    Dim blnOK As Boolean

    ServeInputMissing(Index)
    SetNewEvent()

    If Not DsgDrivs Then Exit Sub

    ' Each change is stored in mobjDsg at once. On failure the message joins the localized text
    ' with RpError, and processing still continues.
    blnOK = mobjDsg.EdtRecordProperty(TxtPropName(Index).Text, TxtPropValue(Index).Text, Nothing)

    If Not blnOK Then MsgBox(rpLang("frmXdsDesigner", 1, 7, 1, False, "", False) + vbCrLf + mobjDsg.RpError, , rpData.Caption)

    ' The stored value is read back. If it differs from the box it replaces the box text, except
    ' when the last typed character was a space, so a space being typed is not overwritten.
    strValue = mobjDsg.GetPropertyValue(TxtPropName(Index).Text, "", Nothing)

    If TxtPropValue(Index).Text <> strValue And Not mintAsciiV = vbKeySpace Then
      DsgDrivs = False
      TxtPropValue(Index).Text = strValue
      DsgDrivs = True
    End If

    ' if rows count changed, display component properly
    If CShort(TxtPropValue(Index).Height / mlngPropHgh) <> GetNeedRows(Index) Then
      RefreshPrpView(True)
    Else
      TipCheckRefresh()
    End If

    RefreshChgView(True)
    RefreshElmView(True, False, False)
    RefreshTools()

  End Sub

  Private Sub txtPropValueToKeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs, ByVal Index As Short)
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000

    SetNewEvent()

    ' ctrl + H
    If eventArgs.Control And eventArgs.KeyCode = Keys.H Then
      If Not TxtPropValue(Index).ReadOnly Then
        TxtPropValue(Index).ReadOnly = True
        SetTimeout(3, 1, Index)
      End If
    End If
    If Not DsgDrivs Then Exit Sub

    ' Resets the per-keystroke state; KeyPress then sets mintAsciiV and KeyUp reads both.
    mintDelCod = 0
    mintAsciiV = 0

    ' hide tips etc
    HideAllFastMenus(True)

    Select Case KeyCode

      ' enter key
      Case vbKeyReturn

        ' Return first accepts a selected list item. With neither Shift alone nor Ctrl alone it
        ' starts a new property after this row, so Ctrl+Shift (3) also lands there. Shift opens
        ' the sibling-adding box for the parent element, and Ctrl opens the child-adding box for
        ' the displayed element.
        If lstQuickOffer.Visible And lstQuickOffer.SelectedIndex >= 0 Then

          SelectQkoItem(0, "", 0, False)
          Exit Sub

        ElseIf Shift <> 1 And Shift <> vbCtrlMask Then

          StartPropertyInserting(Index + 1)
          Exit Sub

        ElseIf Shift = 1 Then
          ShowItemAddingBox(rpU.GetParentElement(mobjDsg.DisplElm), pctSiblings, lstSblList)

        ElseIf Shift = vbCtrlMask Then
          ShowItemAddingBox(mobjDsg.DisplElm, pctChildren, lstChdList)

        End If

      Case vbKeyJ
        mintValSel = TxtPropValue(Index).SelectionStart

      Case vbKeySpace
        ' Space accepts a selected item, with third argument 1, or hides a list without a
        ' selection. Both paths exit before the selection is saved.
        If lstQuickOffer.Visible And lstQuickOffer.SelectedIndex >= 0 Then

          SelectQkoItem(0, "", 1, False)
          Exit Sub
        ElseIf lstQuickOffer.Visible Then
          HideQuickOffer()
          Exit Sub

        End If

      Case vbKeyDelete
        ' mintDelCod is 1 for Delete and 0 for Backspace; either key on an empty value removes the
        ' property.
        mintDelCod = 1
        If (TxtPropValue(Index).Text = "") Then RemoveProperty(Index + 1)

      Case vbKeyBack
        mintDelCod = 0
        If (TxtPropValue(Index).Text = "") Then RemoveProperty(Index + 1)
        ServeInputMissing(Index)

    End Select

    ServeInputMissing(Index)
    ' The caret saved here lets KeyUp tell whether an arrow key moved the caret inside the box or
    ' should move to another row.
    mintValSel = TxtPropValue(Index).SelectionStart
    mintValSLn = TxtPropValue(Index).SelectionLength
  End Sub

  Private Sub txtPropValueToKeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs, ByVal Index As Short)
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

    SetNewEvent()
    If Not DsgDrivs Then GoTo EventExitSub
    mintAsciiV = KeyAscii
    ' Return schedules timeout 5 for this row. Backspace is stored as 0, so KeyUp treats it as no
    ' typed character.
    If mintAsciiV = vbKeyReturn Then SetTimeout(5, 1, Index)
    If mintAsciiV = vbKeyBack Then mintAsciiV = 0

EventExitSub:
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then eventArgs.Handled = True
  End Sub

  Private Sub txtPropValueToKeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs, ByVal Index As Short)
    Dim KeyCode As Short = eventArgs.KeyCode
    Dim Shift As Short = eventArgs.KeyData \ &H10000
    Dim DoNotReact, blnDel As Boolean
    Dim intMove, qkoDone As Short

    ' A bare Shift or Ctrl release is ignored.
    If (KeyCode = vbKeyShift Or KeyCode = vbKeyControl) And Shift = 0 Then Exit Sub

    CheckPropHelpContent(Index)

    ServeInputMissing(Index)
    ' DoNotReact marks combinations left to other handlers: F1 to F12, Ctrl with Delete, B, F, H
    ' or S, and Alt with arrows, O or P. Ctrl+End and Ctrl+Home use a move of plus or minus 100,
    ' which the clamp below turns into the last or first row. Ctrl+J restores the selection saved
    ' at KeyDown and reopens the list.
    Select Case Shift
      Case 0
        If KeyCode >= vbKeyF1 And KeyCode <= vbKeyF12 Then DoNotReact = True
      Case vbCtrlMask
        Select Case KeyCode
          Case vbKeyDelete, vbKeyB, vbKeyF, vbKeyH, vbKeyS
            DoNotReact = True
          Case vbKeyEnd
            intMove = 100
          Case vbKeyHome
            intMove = -100
          Case vbKeyJ
            TxtPropValue(Index).SelectionStart = mintValSel
            TxtPropValue(Index).SelectionLength = mintValSLn
            SetValueQkoList(Index, True)
            DoNotReact = True
        End Select
      Case vbAltMask
        Select Case KeyCode
          Case vbKeyUp, vbKeyDown, vbKeyLeft, vbKeyRight
            DoNotReact = True
          Case vbKeyO, vbKeyP
            DoNotReact = True
        End Select
    End Select

    ' Plain PageUp and PageDown move 7 rows and Up and Down move 1; Left and Right set qkoDone for
    ' bracket matching.
    If Shift = 0 And Not DoNotReact Then
      Select Case KeyCode
        Case vbKeyPageUp
          intMove = -7
        Case vbKeyPageDown
          intMove = 7
        Case vbKeyUp
          intMove = -1
        Case vbKeyDown
          intMove = 1
        Case vbKeyLeft
          qkoDone = -1
        Case vbKeyRight
          qkoDone = 1
      End Select

    End If

    ' Esc
    If KeyCode = vbKeyEscape Then
      If lstQuickOffer.Visible Then
        HideQuickOffer()
        Exit Sub
      End If
    End If

    ' serve qko if it is rquired
    If rpU.IsItQNameChar("", mintAsciiV, True, True, False) And intMove = 0 And Not DoNotReact Then
      SetValueQkoList(Index, False)
      blnDel = True

    ElseIf mintAsciiV = 32 Then
      If lstQuickOffer.Visible And lstQuickOffer.SelectedIndex >= 0 Then
        SelectQkoItem(1, "", 1, False)
      End If

      SetValueQkoList(Index, False)
      blnDel = True

    ElseIf mintAsciiV <> 0 Then
      If Not DoNotReact Then
        Select Case mintAsciiV
          Case 47, 58
            If lstQuickOffer.Visible And lstQuickOffer.SelectedIndex >= 0 Then
              SelectQkoItem(1, "", 1, False)
            End If

            SetValueQkoList(Index, False)
            blnDel = True
          Case 33, 40, 41, 42, 43, 44, 45, 59, 61, 123 To 125
            If lstQuickOffer.Visible And lstQuickOffer.SelectedIndex >= 0 Then
              SelectQkoItem(1, "", 1, False)
            End If

            blnDel = True
        End Select
      End If
    End If

    If lstQuickOffer.Visible And Not DoNotReact Then
      ' if qko is shown and new key is arrow (or enter), process it in qko
      If intMove <> 0 Then
        TxtPropValue(Index).SelectionStart = mintValSel
        ServeKeyUpForQko(KeyCode, intMove)

        ' if qko content was changed, do not cancel it - it must be canceled two times (by content chang and by pressing Esc or arrows...)... ****************************************************
      ElseIf blnDel Then
        ' if value was already changed, do nothing
      Else
        HideQuickOffer()
      End If
    Else
      ' Rows change only if the caret did not move during the key. intMove becomes a target index
      ' clamped to 0 to 17: row 15 with PageDown gives 22, which becomes 17, and row 3 with
      ' Ctrl+Home gives 0. Only a visible box takes focus.
      If mintValSel = TxtPropValue(Index).SelectionStart Then
        If Index + intMove < 0 Then
          intMove = 0
        ElseIf Index + intMove > 17 Then
          intMove = 17
        Else
          intMove = Index + intMove
        End If
        If TxtPropValue(intMove).Visible Then TxtPropValue(intMove).Focus()
      End If

      If qkoDone <> 0 Then BracketLevelCheck(Index, qkoDone)

      KeyUpServer(KeyCode, Shift, Index + 1)
    End If
  End Sub

  ''' <summary>
  ''' Briefly marks the bracket that matches the one beside the caret. After a Right move it checks
  ''' the character just before the caret, and after a Left move the one just after it. It acts only
  ''' for properties whose schema element has content "expression" or a non-empty refs; a particular
  ''' property first finds the part at the caret.
  ''' </summary>
  Private Sub BracketLevelCheck(ByRef intPropIdx As Short, ByRef intMove As Short)
    Dim intLocCrPos, intCrPos, intPLen As Short
    Dim intStp, intLevel As Short
    Dim strChr As String
    Dim strPartName As String = ""
    Dim oElem As MSXML2.IXMLDOMElement
    Dim oNode As MSXML2.IXMLDOMNode

    ' Exits for a row outside 0 to 17, no move, text shorter than 2 characters or a caret at the
    ' start.
    If intPropIdx < 0 Or intPropIdx > 17 Then Exit Sub
    If intMove = 0 Then Exit Sub
    intPLen = Len(TxtPropValue(intPropIdx).Text)
    If intPLen < 2 Then Exit Sub
    intCrPos = TxtPropValue(intPropIdx).SelectionStart
    intLocCrPos = intCrPos
    If intCrPos < 1 Then Exit Sub
    If intMove < 0 Then intCrPos = intCrPos + 1
    strChr = Mid(TxtPropValue(intPropIdx).Text, intCrPos, 1)
    ' "(" scans forward from level 1 and ")" scans backward from level -1; nested brackets move
    ' the level until it reaches zero.
    If strChr = "(" Then
      intStp = 1
      intLevel = 1
    ElseIf strChr = ")" Then
      intStp = -1
      intLevel = -1
    Else
      Exit Sub
    End If

    oNode = GetPropertyNode(intPropIdx)
    If oNode Is Nothing Then Exit Sub
    If mobjDsg.SchmIsThePropertyParticular(oNode, "") Then
      strPartName = rpU.GetPartNameByPos(TxtPropValue(intPropIdx).Text, intLocCrPos, True)
      If strPartName = "" Then Exit Sub
    End If
    oElem = mobjDsg.SchmGetPropElem(oNode, strPartName)
    If rpU.GetAttribute(oElem, "content") <> "expression" And rpU.GetAttribute(oElem, "refs") = "" Then Exit Sub

    ' If the level never reaches zero, the loop stops at either end of the text and exits with no
    ' change.
    Do While intCrPos + intStp >= 1 And intCrPos + intStp <= intPLen
      ' For "f(a(b))" with the caret at 2 after a Right move, the scan starts at "(" (level 1),
      ' reaches 2 at position 4, 1 at position 6 and 0 at position 7.
      strChr = Mid(TxtPropValue(intPropIdx).Text, rpU.Max(intCrPos + intStp, 1), 1)
      If strChr = "(" Then
        intLevel = intLevel + 1
      ElseIf strChr = ")" Then
        intLevel = intLevel - 1
      End If
      If intLevel = 0 Then
        Dim blnTxtChanged As Boolean
        ' The guard is saved and restored so the temporary text is not handled by TextChanged.
        blnTxtChanged = DsgDrivs
        DsgDrivs = False
        ' Shows "#" in place of the matching bracket for 900 ms, then writes the bracket back. The
        ' caret is reset after each write because assigning Text moves it.
        TxtPropValue(intPropIdx).Text = Strings.Left(TxtPropValue(intPropIdx).Text, intCrPos + intStp - 1) + "#" +
                                        Mid(TxtPropValue(intPropIdx).Text, rpU.Max(intCrPos + intStp + 1, 1))
        TxtPropValue(intPropIdx).SelectionStart = intLocCrPos
        rpU.WaitFor(900)
        TxtPropValue(intPropIdx).Text = Strings.Left(TxtPropValue(intPropIdx).Text, intCrPos + intStp - 1) & IIf(intStp = 1, ")", "(") & Mid(TxtPropValue(intPropIdx).Text, rpU.Max(intCrPos + intStp + 1, 1))
        TxtPropValue(intPropIdx).SelectionStart = intLocCrPos
        DsgDrivs = blnTxtChanged
        Exit Sub
      End If
      intCrPos = intCrPos + intStp
    Loop
  End Sub

  Private Sub txtPropValueToLeave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs, ByVal Index As Short)
    mintFocusdProp = -1

    txtPropSyntaxHelp.Visible = False
    pctPropHelpRef.Visible = False

    ' if value focus is leaving and something has been selected in qko, perform it (only for mouse)
    If mblnAnyQkoSel And lstQuickOffer.Visible And lstQuickOffer.SelectedIndex >= 0 And Not mblnOnMouseClick Then
      SelectQkoItem(0, "", 0, False)
      SetTimeout(2, 1, Index)
    End If

    ' hide qko
    If mintNewPropIdx < 0 Then HideQuickOffer()
  End Sub

  Private Sub txtPropValueToMouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs, ByVal Index As Short)
    mblnOnMouseClick = True
  End Sub

  Private Sub txtPropValueToMouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs, ByVal Index As Short)
    SetNewEvent()
    If Not DsgDrivs Then Exit Sub
    HideAllFastMenus(False)
  End Sub

  Private Sub txtPropValueToMouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs, ByVal Index As Short)
    mblnOnMouseClick = False
  End Sub

  Private Sub txtSegmentRef_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    If mstrOwnerDefRef = "" Then Exit Sub
    ' Opens the owner definition's element; afterwards the selection is collapsed.
    If mobjDsg.NvgOpenElem(Nothing, mstrOwnerDefRef) Then
      RefreshAllOf(True, True, False, False, False, False, False, False, False, False, False)
    End If
    txtSegmentRef.SelectionLength = 0
    txtSegmentRef.SelectionStart = 1
  End Sub

  Private Sub webDefinitions_DocumentTitleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles webDefinitions.DocumentTitleChanged
    Dim oNode As IXMLDOMElement
    Dim strTitle As String = DirectCast(eventSender, System.Windows.Forms.WebBrowser).DocumentTitle
    ' The title has the form "command|ref". Appending "||||" lets index 1 exist even for a bare
    ' command, so "close" splits to "close" followed by empty parts.
    Dim varTitlePts() As String = Split(strTitle + "||||", "|")

    ' When the panel sits right of 6.666, the ref gets mstrOwnerDefRef as a prefix; the same test
    ' sets the show-all argument and the tack side.
    If pctDefinitions.Left > 6.666 Then varTitlePts(1) = mstrOwnerDefRef + varTitlePts(1)
    Select Case varTitlePts(0)
      Case "close"
        HideDefinitions(True)
      Case "close-branch"
        oNode = mobjDsg.NvgGetElemByRef(varTitlePts(1))
        If oNode Is Nothing Then Exit Sub
        ' Open or closed branches are kept as the br-opened attribute on the navigation element,
        ' and the page is then rebuilt.
        If Not IsDBNull(oNode.getAttributeNode("br-opened")) Then oNode.removeAttribute("br-opened")
        ChangeDefPageContent(0)
      Case "open-branch"
        oNode = mobjDsg.NvgGetElemByRef(varTitlePts(1))
        If oNode Is Nothing Then Exit Sub
        oNode.setAttribute("br-opened", "")
        ChangeDefPageContent(0)
      Case "open-item"
        If mobjDsg.NvgOpenElem(Nothing, varTitlePts(1)) Then
          HideDefinitions(False)
          RefreshAllOf(True, True, False, False, False, False, False, False, False, False, False)
          If pctSiblings.Visible Then lstSblList.Focus()
        End If
      Case "open-page"
        ChangeDefPageContent(0)
      Case "show-all"
        mobjDsg.NvgSetAllFoldersShowen(pctDefinitions.Left > 6.666)
        ChangeDefPageContent(0)
      Case "hide-all"
        mobjDsg.NvgSetAllFoldersHidden()
        ChangeDefPageContent(0)
      Case "tack"
        ' Tacking toggles; mintTacked is 1 or -1 by panel side, or 0 when untacked, and the layout
        ' is then recomputed.
        mblnTacked = Not mblnTacked
        If mblnTacked Then
          mintTacked = CShort(IIf(pctDefinitions.Left > 6.666, 1, -1))
        Else
          mintTacked = 0
        End If
        SetPropsPosition()
        ResizeProps()
    End Select
  End Sub

  Private Sub webPropHelp_DocumentTitleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles webPropHelp.DocumentTitleChanged
    Dim strTitle As String = DirectCast(eventSender, System.Windows.Forms.WebBrowser).DocumentTitle
    Dim strHdrRef As String = mobjDsg.HlpLastPropHelpRef
    Select Case strTitle
      Case "change-size"
        ' Toggles between full and non-full help size and swaps the size button image.
        ShowPropertyHelp(mstrHlpMode <> "full")
        webPropHelp.Document.DomDocument.getElementById("sizeButton").innerHTML = HelpResizeIMG
      Case "close"
        HidePropertyHelp()
      Case "support"
        ' With no recorded help ref, a default ref is used; the page address is NsQuavarel, then
        ' the ref, then "-pg.html".
        If strHdrRef = "" Then strHdrRef = "/supp-xds-reference-cz"
        rpFrmLdr.Help.ShowPage(rpData.NsQuavarel + strHdrRef + "-pg.html")
    End Select

  End Sub

End Class
