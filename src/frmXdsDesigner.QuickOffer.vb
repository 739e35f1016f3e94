' Handles a designer form's popup-menu actions and its "quick offer" list. The menu actions clone
' the element behind a list item, or copy or move bookmarked elements under the displayed element.
' The quick offer is a suggestion list shown under a property name or value textbox.
' ShowQuickOffer fills lstQuickOffer from an XML node list plus optional extra names, positions
' it, and records which textbox and action it serves in form fields; it can preselect through
' SelectInQuickOffer, which calls ServeQkoDescr for a description box. SelectQkoItem later reads
' those fields to write the chosen entry into the textbox. Option Compare Text makes every string
' "=", "<>" and Select Case comparison here case-insensitive.
Option Compare Text

Imports MSXML2

Partial Friend Class frmXdsDesigner
    Inherits Form

#Region " Global vars declaration "
    Private g As Boolean
#End Region

#Region " Popup Menu handling "
    ''' <summary>
    ''' Clones the element behind the menu's list item; the second EdtCloneNode flag is False only
    ''' for lstSblList and True for any other list. Views are refreshed only when cloning succeeds,
    ''' but ShowPossibleDsgError runs either way.
    ''' </summary>
    Private Sub CloneItemInList()
        SetNewEvent()
        ' Handlers that check DsgDrivs do nothing while it is False, which the refresh blocks
        ' below set while they repopulate lists.
        If Not DsgDrivs Then Exit Sub
        InteruptPropertyInserting()
        If mobjDsg.EdtCloneNode(GetItemElem(mobjListForMenu, NdLstForMenu, True), CBool(IIf(mobjListForMenu.Name = "lstSblList", False, True)), True) Then
            RefreshAllOf(True, True, False, False, False, False, False, False, False, False, False)
        End If
        ShowPossibleDsgError()
    End Sub 'CloneItemInList
    ''' <summary>
    ''' Copies every element in mobjBkmNdLst under the displayed element, or moves them when blnMove
    ''' is True, since EdtMoveElem's copy flag is Not blnMove. The loop stops at the first failure,
    ''' leaving the earlier results in place.
    ''' </summary>
    Private Sub InsertByAllBookmark(Optional ByRef blnMove As Boolean = False)
        Dim objBookmark As IXMLDOMElement, blnAnyBkd As Boolean
        ' On an empty list the message is shown but execution continues; the loop then does
        ' nothing, blnAnyBkd stays False, and only ShowPossibleDsgError runs.
        If mobjBkmNdLst.length = 0 Then MsgBox(rpLang("frmXdsDesigner", 4, 7, 1, False, "", False) & CStr(IIf(blnMove, rpLang("frmXdsDesigner", 4, 7, 2, False, "", False), rpLang("frmXdsDesigner", 4, 7, 3, False, "", False))) & ".", MsgBoxStyle.OkOnly, rpData.Caption) 'No copy bookmarks
        InteruptPropertyInserting()
        If Not DsgDrivs Then Exit Sub
        For Each objBookmark In mobjBkmNdLst
            If mobjDsg.EdtMoveElem(objBookmark, mobjDsg.DisplElm, Nothing, Not blnMove, 0, 0) Then
                blnAnyBkd = True
            Else
                Exit For
            End If
        Next
        If blnAnyBkd Then
            ' DsgDrivs is held False while the views are refreshed and the last child entry is
            ' selected, then set back to True.
            DsgDrivs = False
            RefreshChgView(True)
            RefreshElmView(True, True, True)
            lstChdList.SelectedIndex = lstChdList.Items.Count - 1
            ' The bookmark view is refreshed only after a move, not after a copy.
            If blnMove Then RefreshBkmView(True)
            DsgDrivs = True
        End If
        ShowPossibleDsgError()
    End Sub 'InsertByAllBookmark
    ''' <summary>
    ''' Inserts the designer's special bookmarks under the displayed element, or under its parent
    ''' when blnToSiblings is True. Each bookmark decides copy or move for itself. Unlike the other
    ''' handlers, it neither checks DsgDrivs nor calls InteruptPropertyInserting.
    ''' </summary>
    Private Sub InsertBySpecBookmarks(Optional ByRef blnToSiblings As Boolean = False)
        Dim objParNode As IXMLDOMElement, objBkmNdLst As IXMLDOMNodeList, objBookmark As IXMLDOMElement, blnAnyBkd As Boolean
        objBkmNdLst = mobjDsg.BkmSpecNdLst
        If objBkmNdLst.length = 0 Then MsgBox(rpLang("frmXdsDesigner", 4, 7, 1, False, "", False) & rpLang("frmXdsDesigner", 4, 7, 2, False, "", False) & " / " & rpLang("frmXdsDesigner", 4, 7, 3, False, "", False) & ".", MsgBoxStyle.OkOnly, rpData.Caption) 'No copy bookmarks
        If blnToSiblings Then objParNode = mobjDsg.DisplElm.parentNode Else objParNode = mobjDsg.DisplElm
        For Each objBookmark In objBkmNdLst
            ' Example: x-bookmark="Copy" copies because the comparison ignores case; any other or
            ' missing value moves the element.
            If mobjDsg.EdtMoveElem(objBookmark, objParNode, Nothing, rpU.GetAttribute(objBookmark, "x-bookmark") = "copy", 0, 0) Then
                blnAnyBkd = True
            Else
                Exit For
            End If
        Next
        ' The caller refreshes the element and bookmark views.
        If blnAnyBkd Then RefreshChgView(True)
        ShowPossibleDsgError()
    End Sub 'InsertBySpecBookmarks
    ''' <summary>
    ''' Same copy/move and refresh flow as InsertByAllBookmark, but for the single bookmark behind
    ''' the menu's list item. GetItemElem gets Nothing instead of a node list.
    ''' </summary>
    Private Sub InsertBySelectedBookmark(Optional ByRef blnMove As Boolean = False)
        Dim objBkmNd As IXMLDOMElement
        InteruptPropertyInserting()
        If Not DsgDrivs Then Exit Sub
        objBkmNd = GetItemElem(mobjListForMenu, Nothing, True)
        If objBkmNd Is Nothing Then Exit Sub 'Not found
        If mobjDsg.EdtMoveElem(objBkmNd, mobjDsg.DisplElm, Nothing, Not blnMove, 0, 0) Then
            'Move bookmark to selected position
            DsgDrivs = False
            RefreshChgView(True)
            RefreshElmView(True, True, True)
            lstChdList.SelectedIndex = lstChdList.Items.Count - 1
            If blnMove Then RefreshBkmView(True)
            DsgDrivs = True
        End If
        ShowPossibleDsgError()
    End Sub 'InsertBySelectedBookmark
#End Region '================ Popup Menu handling ====================================================

#Region " QuickOffer handling "
    ''' <summary>
    ''' Selects the first list entry whose start matches the trimmed, lower-cased input, so order
    ''' decides between several matches. DsgDrivs is saved and restored on every exit path.
    ''' blnUseStatus can only turn UseQkoItemStatus on, never off.
    ''' </summary>
    Private Sub SelectInQuickOffer(ByVal strByStartChars As String, ByRef blnUseStatus As Boolean)
        Dim strQuickOffer As String, blnDrivV As Boolean
        blnDrivV = DsgDrivs
        DsgDrivs = False
        txtQkoItemDescr.Visible = False
        If blnUseStatus Then UseQkoItemStatus = True
        strByStartChars = LCase(Trim(strByStartChars))
        If strByStartChars = "" Then 'No input, No selection
            lstQuickOffer.SelectedIndex = -1 : mblnAnyQkoSel = False : DsgDrivs = blnDrivV : Exit Sub
        End If
        Dim intSelCount As Short, intIndex As Short
        intSelCount = Len(strByStartChars)
        For intIndex = 0 To CShort(lstQuickOffer.Items.Count - 1)
            strQuickOffer = LCase(lstQuickOffer.Items(intIndex))
            ' When an entry starts with "$" and the input does not, "$" is prepended once and the
            ' match length grows. Example: input "ab" against "$abc" becomes "$ab" with length 3
            ' and matches. The prefixed input is kept for the remaining entries.
            If Strings.Left(strQuickOffer, 1) = "$" And Strings.Left(strByStartChars, 1) <> "$" Then 'Corection in case of parial Match
                strByStartChars = "$" & strByStartChars
                intSelCount = intSelCount + 1
            End If
            If Strings.Left(strQuickOffer, intSelCount) = strByStartChars Then
                'Match
                lstQuickOffer.SelectedIndex = intIndex : mblnAnyQkoSel = True : DsgDrivs = blnDrivV
                ServeQkoDescr() : Exit Sub
            End If
        Next
        'Do not match with enything
        lstQuickOffer.SelectedIndex = -1 : mblnAnyQkoSel = False : DsgDrivs = blnDrivV
    End Sub 'SelectInQuickOffer
    ''' <summary>
    ''' Maps the selected list index back into mobjQkoNdLst by subtracting mintQkoAdd, the count of
    ''' extra names placed before the nodes. Example: two leading names and SelectedIndex 3 give
    ''' node 1. Extra names, no selection (-1) and non-element nodes leave the description hidden.
    ''' </summary>
    Private Sub ServeQkoDescr()
        Dim strDescr As String, objNdLst As IXMLDOMNodeList, objNode As IXMLDOMElement, blnSep As Boolean
        Dim blnReq As Boolean, intAdditRows As Int32
        txtQkoItemDescr.Visible = False
        If lstQuickOffer.SelectedIndex - mintQkoAdd < 0 Or lstQuickOffer.SelectedIndex - mintQkoAdd >= mobjQkoNdLst.length Then Exit Sub
        Dim objQNode As IXMLDOMNode
        objQNode = mobjQkoNdLst.Item(lstQuickOffer.SelectedIndex - mintQkoAdd)
        If objQNode.nodeType <> DOMNodeType.NODE_ELEMENT Then Exit Sub
        strDescr = rpU.GetAttribute(objQNode, "descr")
        intAdditRows = 1
        ' For a function element, appends a signature line. It holds the name, "(" unless
        ' var="yes", comma-separated arguments with non-required ones in brackets, then ")" and
        ' the return type. Example: "  f(a as string, [b as number]) as number". Two rows are
        ' added for the blank line and the signature.
        Select Case objQNode.baseName
            Case "function"
                strDescr = strDescr & ";" & vbCrLf & vbCrLf & "  " & rpU.GetAttribute(objQNode, "name") & CStr(IIf(rpU.GetAttribute(objQNode, "var") = "yes", "", "("))
                objNdLst = objQNode.selectNodes("fns:argument")
                For Each objNode In objNdLst
                    blnReq = LCase(rpU.GetAttribute(objNode, "required")) = "true"
                    strDescr = strDescr & CStr(IIf(blnSep, ", ", "")) & CStr(IIf(blnReq, "", "[")) & rpU.GetAttribute(objNode, "name") & " as " & rpU.GetAttribute(objNode, "type") & CStr(IIf(blnReq, "", "]"))
                    blnSep = True
                Next
                strDescr = strDescr & CStr(IIf(rpU.GetAttribute(objQNode, "var") = "yes", "", ")")) & " as " & rpU.GetAttribute(objQNode, "return-type")
                intAdditRows = intAdditRows + 2
        End Select
        If strDescr <> "" Then
            ' Rows are the character count divided by W10x(90&), rounded, plus intAdditRows, each
            ' mlngPropHgh high. Math.Round rounds halves to even, so 2.5 gives 2.
            txtQkoItemDescr.Height = (CInt(Math.Round(Len(strDescr) / W10x(90&), 0)) + intAdditRows) * mlngPropHgh
            txtQkoItemDescr.Text = strDescr
            txtQkoItemDescr.Visible = True
        End If
    End Sub 'ServeQkoDescr
    ''' <summary>
    ''' Fills and shows the quick-offer list for textbox index intTexBxIndex, which must be within 0
    ''' to 17. mobjQkoNdLst is set even when that range check exits. A Nothing list always hides the
    ''' offer, and blnHideOnEmpty hides it on zero nodes even if strAddNames has entries.
    ''' </summary>
    Private Overloads Sub ShowQuickOffer(ByRef intTexBxIndex As Short, ByRef blnNameBox As Boolean, ByRef objNdLst As IXMLDOMNodeList, Optional ByRef blnUseNdNames As Boolean = False, Optional ByRef strQkoAction As String = "", Optional ByRef strValueToSelect As String = "", Optional ByRef blnHideOnEmpty As Boolean = False, Optional ByRef blnUseItems As Boolean = False, Optional ByRef strAddNames As String = "", Optional ByRef blnAddNamesFirst As Boolean = False)
        'Set TxtProp object to List and move Children names to ListBox 
        Dim objNode As IXMLDOMNode, strParts() As String, strPart() As String, strSourceKey As String
        mobjQkoNdLst = objNdLst
        txtQkoItemDescr.Visible = False
        If intTexBxIndex < 0 Or 17 < intTexBxIndex Then Exit Sub

        If objNdLst Is Nothing Then
            HideQuickOffer() : Exit Sub
        End If

        Dim intIndex As Short, intTimeout As Short
        ServeInputMissing(intTexBxIndex)
        intTimeout = 0
        ClearTimeout(intTimeout)
        If blnHideOnEmpty And objNdLst.length = 0 Then HideQuickOffer() : Exit Sub

        ' Under a name box the list drops by W10x(16&); under a value box it drops by that box's
        ' height plus 2. The description box sits 2 below the list.
        If blnNameBox Then
            lstQuickOffer.Left = Me.TxtPropName(intTexBxIndex).Left + pctProperts.Left
            lstQuickOffer.Top = CInt(Me.TxtPropName(intTexBxIndex).Top + pctProperts.Top + W10x(16&))
        Else
            lstQuickOffer.Left = Me.TxtPropValue(intTexBxIndex).Left + pctProperts.Left
            lstQuickOffer.Top = Me.TxtPropValue(intTexBxIndex).Top + pctProperts.Top + Me.TxtPropValue(intTexBxIndex).Height + 2
        End If

        txtQkoItemDescr.Top = lstQuickOffer.Top + lstQuickOffer.Height + 2
        txtQkoItemDescr.Left = lstQuickOffer.Left

        lstQuickOffer.Items.Clear()
        ' mintQkoAdd is non-zero only when extra names go first; names appended after the nodes
        ' don't shift node indexes, so ServeQkoDescr's mapping stays valid.
        mintQkoAdd = 0 'Reset for item names without index
        If strAddNames <> "" And blnAddNamesFirst Then
            ' Example: strAddNames "a;b" adds two entries and sets mintQkoAdd to 2; a trailing ";"
            ' adds and counts an empty entry.
            strPart = Split(strAddNames, ";")
            For intIndex = 0 To CShort(UBound(strPart))
                lstQuickOffer.Items.Add(strPart(intIndex))
            Next
            mintQkoAdd = CShort(UBound(strPart) + 1)
        End If
        For Each objNode In objNdLst
            ' Attribute nodes show their text; other nodes show their node name or a segment name
            ' with markers.
            If objNode.nodeType = DOMNodeType.NODE_ATTRIBUTE Then lstQuickOffer.Items.Add(objNode.text) : GoTo nextNode
            If blnUseNdNames Then
                lstQuickOffer.Items.Add(objNode.nodeName) 'Quick Offer is just collection of node names
            Else 'Parts menu
                strSourceKey = Trim(rpU.GetAttribute(objNode, "source-key"))
                ' Appending "::" guarantees at least three parts. " X" is added when part 0 isn't
                ' own or count, part 1 isn't empty, part 2 starts with "/", and there is no
                ' source-key. Example: "db:t:/p" qualifies. Further markers flag area nodes,
                ' node="attribute" and node="parent".
                strParts = Split(Trim(rpU.GetAttribute(objNode, "source")) & "::", ":")
                lstQuickOffer.Items.Add(mobjDsg.GetSegmentName(objNode, True, False, True, objNode.baseName = "function") & CStr(IIf(Trim(strParts(0)) <> "own" And Trim(strParts(0)) <> "count" And Trim(strParts(1)) <> "" And Strings.Left(Trim(strParts(2)), 1) = "/" And strSourceKey = "", " X", "")) & CStr(IIf(objNode.nodeName = "area", "  >>", "")) & CStr(IIf(rpU.GetAttribute(objNode, "node") = "attribute", "  @", "")) & CStr(IIf(rpU.GetAttribute(objNode, "node") = "parent", "  >..<", "")))
            End If
nextNode:
        Next
        If strAddNames <> "" And blnAddNamesFirst = False Then
            strPart = Split(strAddNames, ";")
            For intIndex = 0 To CShort(UBound(strPart))
                lstQuickOffer.Items.Add(strPart(intIndex))
            Next
        End If

        ' These fields tell SelectQkoItem which textbox, name or value box and action the open
        ' list belongs to.
        mblnQkoVsble = True : lstQuickOffer.Visible = True : mlngQkoTxtIdx = intTexBxIndex : mblnQkoNmBox = blnNameBox : mobjQkoNdLst = objNdLst : mstrQkoActn = strQkoAction
        If strValueToSelect <> "" Then SelectInQuickOffer(strValueToSelect, blnUseItems)
    End Sub 'ShowQuickOffer
    Private Sub HideQuickOffer()
        ' Clears the visible and selected flags, the pseudo element list, the go-to-reference
        ' picture and the description box.
        mblnQkoVsble = False : SetTimeout(0, 1, -1) : mobjDsg.ClearPseudoElmList() : mblnAnyQkoSel = False : pctPropGoToRef.Visible = False : txtQkoItemDescr.Visible = False
    End Sub 'HideQuickOffer
    ''' <summary>
    ''' Exits unless the list is shown or blnForceSelect is set, then hides it before checking the
    ''' selection, so it closes even when nothing is inserted. Only the entry's first word is used.
    ''' Example: "name  @" inserts "name", dropping markers added by ShowQuickOffer.
    ''' </summary>
    Private Sub SelectQkoItem(Optional ByRef intCharBack As Short = 0, Optional ByRef strAddChars As String = "", Optional ByRef intCloseCharLen As Short = 0, Optional ByRef blnForceSelect As Boolean = False)
        Dim blnNamBx As Boolean, intSelStart As Short, strOldText As String, strSelItmIcon As String
        If Not mblnQkoVsble And Not blnForceSelect Then Exit Sub
        HideQuickOffer()
        Dim intSelItem As Short
        intSelItem = CShort(lstQuickOffer.SelectedIndex)
        If intSelItem < 0 Then Exit Sub
        If Not UseQkoItemStatus Then Exit Sub
        strSelItmIcon = Split(lstQuickOffer.Items(intSelItem) & " ")(0)
        ' blnNamBx starts as the opposite of the box kind, False for the name box and True for the
        ' value box. Some actions below force it to False.
        If mblnQkoNmBox Then 'Name box selected
            strOldText = TxtPropName(mlngQkoTxtIdx).Text : intSelStart = TxtPropName(mlngQkoTxtIdx).SelectionStart - intCharBack : blnNamBx = False
        Else 'Value box selected
            strOldText = TxtPropValue(mlngQkoTxtIdx).Text : intSelStart = TxtPropValue(mlngQkoTxtIdx).SelectionStart - intCharBack : blnNamBx = True
        End If
        Select Case strSelItmIcon 'Select value for specific Quick Offer Item Icon
            ' On an "icon" property, "selector..." opens a picker page after a server login check.
            ' Its result in frmMain.HelpRestVal is read as "flag|value", and a flag of "true"
            ' prefixes "colorable:". The action switches to insertProperty so the whole text is
            ' replaced.
            Case "selector..."
                If TxtPropName(mlngQkoTxtIdx).Text = "icon" Then
                    If Not rpU.CheckServerLogin(False, "", "", "", False) Then Exit Sub
                    frmHelp.ShowPage(rpSettings.AppSettings.BasicServerFoldersSrvName & "/icon-selector-g-01.htm")

                    strSelItmIcon = rpU.SubstrAfter(frmMain.HelpRestVal, "|")
                    If strSelItmIcon = "" Then Exit Sub
                    If rpU.SubstrBefore(frmMain.HelpRestVal, "|") = "true" Then strSelItmIcon = "colorable:" & strSelItmIcon
                    mstrQkoActn = "insertProperty"
                End If
        End Select

        Select Case mstrQkoActn
            Case "insertProperty"
                If mblnQkoNmBox Then 'Name box selected
                    TxtPropName(mlngQkoTxtIdx).Text = strSelItmIcon
                Else 'Value box selected
                    TxtPropValue(mlngQkoTxtIdx).Text = strSelItmIcon
                End If
                FinishPropertyInserting(False)
                Exit Sub
            Case "selectSubPropName"
                blnNamBx = False
            Case "selectRefStep"
                blnNamBx = False
            Case "selectKeyWord"
                If blnNamBx Then blnNamBx = True
        End Select

        ' All other actions replace only the current name around the caret through
        ' ReplaceActualQName. On success, strOldText and intSelStart are written back to the same
        ' box.
        If Not rpU.ReplaceActualQName(strOldText, intSelStart, strSelItmIcon, strAddChars, False, intCloseCharLen, blnNamBx) Then Exit Sub

        If mblnQkoNmBox Then 'Name box selected
            TxtPropName(mlngQkoTxtIdx).SelectionStart = 0
            TxtPropName(mlngQkoTxtIdx).Text = strOldText
            TxtPropName(mlngQkoTxtIdx).SelectionStart = intSelStart
        Else 'Value box selected
            TxtPropValue(mlngQkoTxtIdx).SelectionStart = 0
            TxtPropValue(mlngQkoTxtIdx).Text = strOldText
            TxtPropValue(mlngQkoTxtIdx).SelectionStart = intSelStart
        End If
    End Sub 'SelectQkoItem
#End Region '=============== QuickOffer handling ================================================

    ''' <summary>
    ''' mstrPropHelpRef must hold at least one "|", since both parts are indexed. When the caption
    ''' equals the localized text, a localized message built from both parts replaces it. The
    ''' background color is given in OLE (BGR) order.
    ''' </summary>
    Private Sub ShowFastHelp()
        Dim strHelpRef As String()
        If mstrPropHelpRef = "" Then Exit Sub
        strHelpRef = Split(mstrPropHelpRef, "|")
        txtPropSyntaxHelp.Text = "Popis: " & mobjDsg.SchmPropCaption(strHelpRef(0), strHelpRef(1))
        If txtPropSyntaxHelp.Text = rpLang("frmXdsDesigner", 4, 8, 1, False, "", False) Then txtPropSyntaxHelp.Text = rpLang("frmXdsDesigner", 4, 8, 2, False, "", False) & strHelpRef(0) & " " & strHelpRef(1) & rpLang("frmXdsDesigner", 4, 8, 3, False, "", False)
        txtPropSyntaxHelp.BackColor = ColorTranslator.FromOle(&HFFE5E5)
    End Sub 'ShowFastHelp
End Class 'frmXdsDesigner
