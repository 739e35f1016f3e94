' Refreshes the designer form's panes from the design object mobjDsg: the sibling and child lists,
' find results, bookmarks, changes, property editors and toolbar state. RefreshAllOf picks the
' panes to refresh from its flags, and each list pane is filled by FullfilListBy from an XML node
' list cached in a form field. Property rows live in the fixed text boxes TxtPropName/TxtPropValue
' 0 to 17, and the find-and-replace routines walk those same boxes through the shared indexes
' mintPropIdx, mintSubPrIdx and mintFoundProp. Code that changes controls saves DsgDrivs, sets it
' False and restores it afterwards. Option Compare Text makes every string comparison here,
' including Select Case and Mid/Left equality, case-insensitive.
Option Compare Text

Imports MSXML2

Partial Friend Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the pane refreshes in a fixed order: elements, find, bookmarks, changes, then
    ''' properties, and blnAll turns each one on. blnSetNdLst makes the list panes fetch fresh node
    ''' lists from mobjDsg instead of reusing the cached ones.
    ''' </summary>
    Private Sub RefreshAllOf(Optional ByRef blnAll As Boolean = False, Optional ByRef blnSetNdLst As Boolean = False, Optional ByRef blnPreserve As Boolean = False, Optional ByRef blnElm As Boolean = False, Optional ByRef blnPrp As Boolean = False, Optional ByRef blnFnd As Boolean = False, Optional ByRef blnBkm As Boolean = False, Optional ByRef blnChg As Boolean = False, Optional ByRef blnSel As Boolean = False, Optional ByVal blnSkipSelectionReset As Boolean = False, Optional blnForceDefRefr As Boolean = False)

        ' The alert is hidden before any pane is redrawn, so it is gone even when every flag is
        ' False.
        myAlertHide()

        If blnElm Or blnAll Then

            RefreshElmView(blnSetNdLst, blnPreserve, blnForceDefRefr)

        End If

        If blnFnd Or blnAll Then

            RefreshFndView(blnSetNdLst)

        End If

        If blnBkm Or blnAll Then

            RefreshBkmView(blnSetNdLst)

        End If

        If blnChg Or blnAll Then

            RefreshChgView(blnSetNdLst)

        End If

        If blnPrp Or blnAll Then

            RefreshPrpView(blnSkipSelectionReset)

        End If

        If blnPrp Or blnAll Then RefreshTools()

        ' blnSel restarts the property search on the selected find result: the item index is taken
        ' from the list, and both the property cursor and the position inside the value go back to
        ' zero.
        If blnSel And lstFndList.SelectedIndex >= 0 Then

            mintItemIdx = lstFndList.SelectedIndex
            mintSubPrIdx = 0
            mintPropIdx = 0
            '04.03.2016 - nothing in case of xpath-modded searching
            If Not mblnFndXPthMod Then

                ShowNextFndValue(True, False)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Lays out one row for each property that the displayed element has, filling boxes 0 upward
    ''' with at most 18 rows. The slot numbered mintNewPropIdx is kept for the property name being
    ''' typed. Boxes left over are hidden.
    ''' </summary>
    Private Sub RefreshPrpView(Optional ByVal blnSkipSelectionReset As Boolean = False)

        Dim avntPrpNames() As String
        Dim blnDiscart As Boolean
        Dim intIdx As Short, shtIdxOfTextBx As Short
        Dim intTxtBxNextRef As Short

        Dim strRtrnNodeName As String = ""


        Dim blnPreserveSelect As Boolean

        txtPropSyntaxHelp.Visible = False
        pctPropHelpRef.Visible = False

        HideQuickOffer()


        ' Saves DsgDrivs and clears it while the boxes are rewritten, and restores it at the end.
        blnPreserveSelect = DsgDrivs

        DsgDrivs = False

        txtSegmentRef.Text = mobjDsg.GetSegmentRefParent(mstrOwnerDefRef, Nothing)
        txtSegmentDescr.Text = mobjDsg.GetSegmentRefDescr(Nothing)

        imgViewInCompl.Visible = (mobjDsg.InDocSegmRef <> "")
        ' GetOwnerDefName also fills strRtrnNodeName by reference. When a name comes back, the
        ' first letter of that node name is put in front of it: node "element" with name "Foo"
        ' shows "e:Foo".
        ttxDefName.Text = RpTransfer.rXdU.GetOwnerDefName(mobjDsg.DisplElm, strRtrnNodeName)
        If ttxDefName.Text <> "" Then
            ttxDefName.Text = Strings.Left(strRtrnNodeName, 1) & ":" & ttxDefName.Text
        End If

        FullfilListBy(lstSblList, mobjSblNdLst, True)

        ' The box is hidden only when its text is exactly one space.
        If ttxDefName.Text = " " Then ttxDefName.Visible = False Else ttxDefName.Visible = True

        ' Clone gives the loop its own copy of the schema array. Entry 0 is passed as the second
        ' argument of every HasProperty/GetPropertyValue call, and entries 1 onward are the
        ' candidate property names.
        avntPrpNames = CType(mobjDsg.SchmPotencialPropNamesArray("").Clone, String())

        ' A "discarted" property whose value is "true" in any letter case greys out the values of
        ' every other row.
        If mobjDsg.HasProperty("discarted", avntPrpNames(0), Nothing) Then
            If LCase(mobjDsg.GetPropertyValue("discarted", avntPrpNames(0), Nothing)) = "true" Then

                blnDiscart = True

            End If
        End If

        ' When the element is not already discarded, its "only-for" value is checked against the
        ' settings, and a positive answer greys the rows out in the same way.
        If Not blnDiscart And mobjDsg.HasProperty("only-for", avntPrpNames(0), Nothing) Then

            If RpTransfer.rpSettings.AppSettings.BasicCustomerInstanceOnlyToDisable(mobjDsg.GetPropertyValue("only-for", avntPrpNames(0), Nothing)) Then
                blnDiscart = True
            End If
        End If

        ' Starts at 1 because entry 0 names the target, not a property.
        For intIdx = 1 To UBound(avntPrpNames)
            If mobjDsg.HasProperty(avntPrpNames(intIdx), avntPrpNames(0), Nothing) Then

                ' When the slot being filled is the new-property slot, the empty editable row goes
                ' there first and the current property moves one slot down. intTxtBxNextRef adds
                ' up the text rows used so far, so each box is placed below the previous ones.
                If shtIdxOfTextBx = mintNewPropIdx Then
                    intTxtBxNextRef += SetOnePropertyTexts(shtIdxOfTextBx, intTxtBxNextRef, mstrNewPropName, "", True)
                    shtIdxOfTextBx += 1
                    If shtIdxOfTextBx > 17 Then
                        Exit For
                    End If
                End If


                intTxtBxNextRef += SetOnePropertyTexts(shtIdxOfTextBx, intTxtBxNextRef, avntPrpNames(intIdx), mobjDsg.GetPropertyValue(avntPrpNames(intIdx), avntPrpNames(0), Nothing), False)
                If blnDiscart And avntPrpNames(intIdx) <> "discarted" Then
                    TxtPropValue(shtIdxOfTextBx).ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(&H90, &H90, &H90))
                Else

                    ' The colour follows the schema category, and any category not listed here
                    ' falls to dark blue.
                    Select Case mobjDsg.SchmPropCategory(avntPrpNames(intIdx))

                        Case "name"

                            TxtPropValue(shtIdxOfTextBx).ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(&H50, &H70, &H50))

                        Case "caption"

                            TxtPropValue(shtIdxOfTextBx).ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, &HA0, 0))

                        Case "comment"

                            TxtPropValue(shtIdxOfTextBx).ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, &HC5, 0))

                        Case "reference"

                            TxtPropValue(shtIdxOfTextBx).ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, &H50, 0))

                        Case "info"

                            TxtPropValue(shtIdxOfTextBx).ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(&H90, &H90, &H90))

                        Case Else

                            TxtPropValue(shtIdxOfTextBx).ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, &HA0))

                    End Select

                End If

                ' SelectAll followed by a zero-length selection at 0 leaves the caret at the start
                ' of the value. blnSkipSelectionReset leaves the current selection as it is.
                If Not blnSkipSelectionReset Then

                    TxtPropValue(shtIdxOfTextBx).SelectAll()


                    TxtPropValue(shtIdxOfTextBx).SelectionStart = 0
                    TxtPropValue(shtIdxOfTextBx).SelectionLength = 0

                End If

                shtIdxOfTextBx = shtIdxOfTextBx + 1
                If shtIdxOfTextBx > 17 Then
                    Exit For
                End If
            End If
        Next

        ' Hides every box from the first unused slot through 17. ServeInputMissing is called
        ' before each box is touched, as it is everywhere else in this code.
        For intIdx = shtIdxOfTextBx To 17

            ServeInputMissing(intIdx)


            TxtPropName(intIdx).Visible = False
            TxtPropValue(intIdx).Visible = False

            ' When the loop reaches the new-property slot, SetOnePropertyTexts lays out the
            ' editable name row and makes it visible again.
            If intIdx = mintNewPropIdx Then
                intTxtBxNextRef += SetOnePropertyTexts(shtIdxOfTextBx, intTxtBxNextRef, mstrNewPropName, "", True)
            End If

        Next

        TipCheckRefresh()

        ' The remove-item controls appear only when at least one row was filled.
        If shtIdxOfTextBx > 0 Then
            imgRemovItem.Visible = True
            lblRemoveItem.Visible = True
        Else
            imgRemovItem.Visible = False
            lblRemoveItem.Visible = False
        End If

        DsgDrivs = blnPreserveSelect

        RefreshTools()


    End Sub
    ''' <summary>
    ''' Reads the schema tip for "properties". Its label attribute goes under a fixed heading in
    ''' lblTip and its title becomes the tooltip. With no tip node the panel is hidden.
    ''' </summary>
    Private Sub TipCheckRefresh()

        mobjPropsTipElm = mobjDsg.SchmGetTipNode("properties")

        If mobjPropsTipElm Is Nothing Then

            pnlTip.Visible = False

        Else

            lblTip.Text = "Chtělo by to ..." & vbCrLf & "   " & mobjPropsTipElm.getAttribute("label")
            ToolTip1.SetToolTip(lblTip, CStr(mobjPropsTipElm.getAttribute("title")))
            pnlTip.Visible = True

        End If

    End Sub
    ''' <summary>
    ''' Places row Index below the intRows text rows already used, sizes it for its own text, and
    ''' returns the number of rows it needs so the caller can add it to its running total.
    ''' </summary>
    Private Function SetOnePropertyTexts(ByRef Index As Short, ByRef intRows As Short, ByRef strName As String, ByRef strValue As String, Optional ByRef blnNewPropEditing As Boolean = False) As Short

        Dim intNeedTxtRows As Short
        Dim shtCurTop As Short
        Dim shtCurHigh As Short

        ServeInputMissing(Index)

        TxtPropName(Index).Text = strName
        TxtPropValue(Index).Text = strValue

        intNeedTxtRows = GetNeedRows(Index)

        ' Each row is W10x(18) high, and the row count is capped at W10x(20). Index*2 adds a gap
        ' of two for each row above. With intRows 3 and Index 2, the top is W10x(80) + 3*W10x(18)
        ' + 4.
        shtCurTop = W10x(80) + RpTransfer.rpU.Min(1 * intRows, CInt(W10x(20))) * W10x(18) + Index * 2
        TxtPropName(Index).Top = shtCurTop
        TxtPropValue(Index).Top = shtCurTop
        TxtPropName(Index).Visible = True
        TxtPropValue(Index).Visible = True
        TxtPropName(Index).Enabled = True
        TxtPropValue(Index).Enabled = True

        shtCurHigh = RpTransfer.rpU.Min(1 * (intNeedTxtRows), CInt(W10x(20))) * W10x(18)
        TxtPropName(Index).Height = shtCurHigh
        TxtPropValue(Index).Height = shtCurHigh

        ' While a new property is being added, only the name box can be edited and tabbed to. For
        ' an existing property it is the other way round.
        If blnNewPropEditing Then

            TxtPropName(Index).ReadOnly = False
            TxtPropName(Index).TabStop = True
            TxtPropValue(Index).ReadOnly = True
            TxtPropValue(Index).TabStop = False

        Else

            TxtPropName(Index).ReadOnly = True
            TxtPropName(Index).TabStop = False
            TxtPropValue(Index).ReadOnly = False
            TxtPropValue(Index).TabStop = True

        End If


        Return intNeedTxtRows

    End Function
    ''' <summary>
    ''' Estimates how many lines the value text needs, counting about 11 width units per character.
    ''' Width 220 gives 20 characters per line, so a 45-character value gives 45 \ 20 = 2 plus 1 for
    ''' the remainder of 5, which is 3 rows. Empty text still gets 1 row.
    ''' </summary>
    Private Function GetNeedRows(ByVal lngIndex As Integer) As Short

        Dim blnOneMore As Boolean
        Dim intNeedRows As Short

        blnOneMore = (Len(TxtPropValue(lngIndex).Text) Mod (TxtPropValue(lngIndex).Width / 11)) > 0
        intNeedRows = CShort(TxtPropValue(lngIndex).Width / 11)
        If intNeedRows < 1 Then intNeedRows = 1


        intNeedRows = CShort(Len(TxtPropValue(lngIndex).Text) \ intNeedRows)
        If blnOneMore Then intNeedRows = intNeedRows + 1
        If intNeedRows < 1 Then intNeedRows = 1
        Return intNeedRows

    End Function
    ''' <summary>
    ''' GetFindType returns "valueMode:nameMode". Index 0 is the value match mode and index 1 is the
    ''' name match mode, as GetFindPropNode reads them. The "*" and "~" wildcards are removed from
    ''' the search value. Returns True and focuses the box when a selection was made.
    ''' </summary>
    Private Function SelectFindPropText(Optional ByRef blnReplacing As Boolean = False) As Boolean

        Dim aType() As String
        Dim objTgtNd As IXMLDOMNode
        Dim strFndPropVal As String
        Dim intPositn As Short

        aType = Split(mobjDsg.GetFindType, ":", , CompareMethod.Text)
        ' Replacing with an empty value mode returns False without doing anything.
        If aType(0) = "" And blnReplacing Then Exit Function

        strFndPropVal = Replace(Replace(txtFndValue.Text, "*", ""), "~", "")
        ' Replacing first works on the text selected by the previous search, and only then looks
        ' for the next match.
        If blnReplacing Then ReplaceAText(strFndPropVal)

        ' Setting mintFoundProp one below the property cursor makes GetFindPropNode start its scan
        ' at mintPropIdx.
        mintFoundProp = mintPropIdx - 1

        objTgtNd = GetFindPropNode(aType, strFndPropVal)

        Do Until objTgtNd Is Nothing
            If mintFoundProp >= 0 Then
                ServeInputMissing(mintFoundProp)

                Select Case aType(0)

                    Case ""

                        Me.TxtPropValue(mintFoundProp).SelectionStart = 0
                        Me.TxtPropValue(mintFoundProp).SelectionLength = 0
                        mintPropIdx = mintFoundProp + 1
                        Exit Do

                    Case "just", "begin"

                        Me.TxtPropValue(mintFoundProp).SelectionStart = 0
                        Me.TxtPropValue(mintFoundProp).SelectionLength = Len(Me.TxtPropValue(mintFoundProp).Text)
                        mintPropIdx = mintFoundProp + 1
                        Exit Do

                    Case "inside"

                        ' mintSubPrIdx 0 means the start of the value, so the search starts at 1
                        ' at the earliest. For value "abcab" and search "ab": the first call
                        ' selects from 0 with length 2 and sets mintSubPrIdx to 3. The next call
                        ' finds position 4 and selects from 3. A third call finds nothing and
                        ' moves on to the next property.
                        intPositn = InStr(RpTransfer.rpU.Max(1, mintSubPrIdx), Me.TxtPropValue(mintFoundProp).Text, strFndPropVal, CompareMethod.Text)

                        If intPositn > 0 Then

                            Me.TxtPropValue(mintFoundProp).SelectionStart = intPositn - 1
                            Me.TxtPropValue(mintFoundProp).SelectionLength = Len(strFndPropVal)

                            mintSubPrIdx = intPositn + Len(strFndPropVal)

                            Exit Do

                        End If

                End Select

            End If

            ' Nothing was selected in this property, so the cursor moves one property forward and
            ' the position inside the value is reset.
            mintPropIdx = mintPropIdx + 1
            mintSubPrIdx = 0

            objTgtNd = GetFindPropNode(aType, strFndPropVal)

        Loop

        '"!!! By 'nothing' type not work"

        If objTgtNd IsNot Nothing Then

            ServeInputMissing(mintFoundProp)
            TxtPropValue(mintFoundProp).Focus()
            SelectFindPropText = True

        End If

    End Function
    ''' <summary>
    ''' Scans the boxes after mintFoundProp for one whose name matches the name mode and whose value
    ''' matches the value mode, where "" accepts anything. A match sets mintFoundProp and returns
    ''' the property node. Reaching a hidden box, or a value mode of "nothing", jumps to the label
    ''' that sets mintFoundProp to -1 and returns Nothing.
    ''' </summary>
    Private Function GetFindPropNode(ByRef strType() As String, ByRef strFnPrVl As String) As IXMLDOMNode

        Dim intIdx As Short
        Dim strSeekningPropName As String
        Dim blnFound As Boolean

        GetFindPropNode = Nothing

        If strType(0) = "nothing" Then

        Else

            strSeekningPropName = Trim(Replace(Replace(txtFndPropName.Text, "*", ""), "~", ""))

            For intIdx = mintFoundProp + 1 To 17
                ServeInputMissing(intIdx)
                ' Rows are filled without gaps, so the first hidden box ends the scan.
                If Not TxtPropValue(intIdx).Visible Then GoTo FndInnerEndFnd
                blnFound = False
                Select Case strType(1)

                    Case "", "just"

                        ' In "" mode every name matches. "just" needs the whole name to be equal,
                        ' ignoring case.
                        blnFound = (strType(1) = "" Or strSeekningPropName = TxtPropName(intIdx).Text)

                    Case "begin"

                        blnFound = (Strings.Left(TxtPropName(intIdx).Text, Len(strSeekningPropName)) = strSeekningPropName)

                    Case "inside"

                        blnFound = (InStr(1, TxtPropName(intIdx).Text, strSeekningPropName, CompareMethod.Text) > 0)

                End Select

                If blnFound Then

                    Select Case strType(0)

                        Case "", "just"

                            blnFound = (strType(0) = "" Or strFnPrVl = TxtPropValue(intIdx).Text)

                        Case "begin"

                            blnFound = (Strings.Left(TxtPropValue(intIdx).Text, Len(strFnPrVl)) = strFnPrVl)

                        Case "inside"

                            blnFound = (InStr(1, TxtPropValue(intIdx).Text, strFnPrVl, CompareMethod.Text) > 0)

                    End Select

                    If blnFound Then

                        GetFindPropNode = GetPropertyNode(intIdx)
                        mintFoundProp = intIdx
                        Exit For

                    End If

                End If

            Next

            Exit Function

        End If

FndInnerEndFnd:

        mintFoundProp = -1

    End Function
    ''' <summary>
    ''' When the text at the selection start still equals the search value, that span is replaced
    ''' with txtFndReplaceVal. Otherwise the cursor is stepped back so the next search looks at the
    ''' same area again.
    ''' </summary>
    Private Sub ReplaceAText(ByRef strFndVal As String)

        Dim blnTurn As Boolean
        Dim shtPositn As Short

        If mintFoundProp < 0 Then
            blnTurn = True
        Else

            ServeInputMissing(mintFoundProp)

            If Mid(Me.TxtPropValue(mintFoundProp).Text, Me.TxtPropValue(mintFoundProp).SelectionStart + 1, Len(strFndVal)) = strFndVal Then
                shtPositn = Me.TxtPropValue(mintFoundProp).SelectionStart

                ' For "foo bar" with selection start 4, search "bar" and replacement "baz qux",
                ' the text becomes "foo " & "baz qux" & "" = "foo baz qux", and mintSubPrIdx
                ' becomes 4 + 7 + 1 = 12. The next search therefore starts after the inserted
                ' text.
                Me.TxtPropValue(mintFoundProp).Text = Strings.Left(Me.TxtPropValue(mintFoundProp).Text, shtPositn) &
                                                      txtFndReplaceVal.Text &
                                                      Mid(Me.TxtPropValue(mintFoundProp).Text, shtPositn + Len(strFndVal) + 1)

                mintSubPrIdx = shtPositn + Len(txtFndReplaceVal.Text) + 1

            Else

                blnTurn = True

            End If

        End If

        If blnTurn Then

            ' With no property cursor, only the position inside the value is reset. Otherwise the
            ' cursor moves back one property, so the scan that follows starts one box earlier.
            If mintPropIdx <= 0 And mintSubPrIdx > 0 Then

                mintSubPrIdx = 0

            ElseIf mintPropIdx > 0 Then

                mintPropIdx = mintPropIdx - 1
                mintSubPrIdx = 0

            End If

        End If

    End Sub
    ''' <summary>
    ''' Refreshes the sibling and child lists, their captions, the selected sibling, the toolbar and
    ''' the title. The definition page is reloaded when blnForceDefRefr is set, or when it is tacked
    ''' with mintTacked = 1 and the owner definition has changed since the last load.
    ''' </summary>
    Private Sub RefreshElmView(ByVal blnSetNdLists As Boolean,
                               Optional ByRef blnPreserveChdSel As Boolean = False,
                               Optional ByRef blnForceDefRefr As Boolean = False)

        Dim strNewOwnerRef As String


        ' New node lists are taken only when an element is displayed. Otherwise the cached lists
        ' are shown again.
        If blnSetNdLists And mobjDsg.DisplElm IsNot Nothing Then

            mobjSblNdLst = mobjDsg.SblNdLst
            mobjChdNdLst = mobjDsg.ChdNdLst

        End If

        FullfilListBy(lstSblList, mobjSblNdLst, False)
        FullfilListBy(lstChdList, mobjChdNdLst, blnPreserveChdSel)

        ' Each caption is localized text followed by the item count, ")" and the shortcut key for
        ' that list.
        lblSblCaption.Text = RpTransfer.rpLang("frmXdsDesigner", 2, 10, 1, False, "", False) & CStr(lstSblList.Items.Count) + ")         [F9]"
        lblChdCaption.Text = RpTransfer.rpLang("frmXdsDesigner", 2, 11, 1, False, "", False) & CStr(lstChdList.Items.Count) + ")         [F12]"

        SelectActualSibling()
        RefreshTools()
        SetTiltle()

        If blnForceDefRefr Or (mblnTacked And mintTacked = 1) Then

            strNewOwnerRef = RpTransfer.rpU.GetNodeIndexRef(RpTransfer.rXdU.GetOwnerDefNode(mobjDsg.DisplElm, False))

            ' mstrTckRef keeps the index reference of the last definition loaded, so page 1 is
            ' rebuilt only when the owner definition changes, unless the reload is forced.
            If strNewOwnerRef <> mstrTckRef Or blnForceDefRefr Then

                mstrOwnerDefRef = strNewOwnerRef
                ChangeDefPageContent(1)
                mstrTckRef = strNewOwnerRef

            End If

        End If

    End Sub
    ''' <summary>
    ''' Passing True for the last argument asks GetListItemText for the bookmark form of each item.
    ''' </summary>
    Private Sub RefreshBkmView(ByVal blnSetNdList As Boolean)

        If blnSetNdList Then mobjBkmNdLst = mobjDsg.BkmNdLst
        FullfilListBy(lstBkmList, mobjBkmNdLst, False, False, True)

    End Sub
    ''' <summary>
    ''' While mblnLoading is set, no new search runs and the find list is cleared. Otherwise a new
    ''' search runs when it is requested or when nothing is cached yet.
    ''' </summary>
    Private Sub RefreshFndView(ByVal blnSetNdList As Boolean)

        Dim blnOrgPreserve As Boolean

        blnOrgPreserve = DsgDrivs

        If mblnLoading Then blnSetNdList = False

        If blnSetNdList Or mobjFndNdLst Is Nothing Then

            ' If the property-name pattern is rejected, a message is shown and the routine exits,
            ' leaving the list and the cached result as they were.
            If Not mobjDsg.SchmIsItLikePropName(txtFndPropName.Text) Then

                MsgBox((RpTransfer.rpLang("frmXdsDesigner", 2, 12, 1, False, "", False) & txtFndPropName.Text) & RpTransfer.rpLang("frmXdsDesigner", 2, 12, 2, False, "", False), , RpTransfer.rpData.Caption)

                Exit Sub

            End If

            mobjFndNdLst = mobjDsg.GetFindListFromSet(txtFndValue.Text, txtFndPropName.Text,
                                                       CBool(IIf(Me.chkFndInDef.CheckState, True, False)), txtFndXPath.Text,
                                                       mblnFndXPthMod)

        End If

        ShowPossibleDsgError()

        If mblnLoading Then

            DsgDrivs = False
            lstFndList.Items.Clear()
            DsgDrivs = blnOrgPreserve


        Else

            ' The first result is selected automatically only when a new search has just returned
            ' at least one node.
            FullfilListBy(lstFndList, mobjFndNdLst, False, (blnSetNdList And mobjFndNdLst.length > 0))

        End If

        ActualizeFindProps()

    End Sub
    Private Sub RefreshChgView(ByVal blnSetNdList As Boolean)

        Dim blnSavedDrivs As Boolean

        ' When WinListsDisplayChanged is False, both the list and the checkbox are left untouched.
        If Not WinListsDisplayChanged Then Exit Sub 'for vbmCreatedBoost

        If blnSetNdList Then mobjChgNdLst = mobjDsg.ChgNdLst
        FullfilListBy(lstChgList, mobjChgNdLst)

        blnSavedDrivs = DsgDrivs
        DsgDrivs = False
        ' The checkbox follows the stored setting: "true" ticks it (1) and anything else clears it
        ' (0). DsgDrivs is cleared around the change.
        Me.chkChgDefsOnly.CheckState = IIf(GetSetting_Renamed("window/other/@only-def-chngs") = "true", 1, 0)
        DsgDrivs = blnSavedDrivs

    End Sub
    ''' <summary>
    ''' Copies the enabled state of back/forward/undo/redo and the undo/redo tooltips from mobjDsg
    ''' onto the toolbar buttons.
    ''' </summary>
    Private Sub RefreshTools()


        With mobjDsg
            tsbMainBackward.Enabled = .ToolBackwardVsbl
            tsbMainForward.Enabled = .ToolForwardVsbl
            tsbMainUndo.ToolTipText = .ToolUndoTitle
            tsbMainRedo.ToolTipText = .ToolRedoTitle
            tsbMainUndo.Enabled = .ToolUndoVsbl

            tsbMainRedo.Enabled = .ToolRedoVsbl

        End With

    End Sub
    ''' <summary>
    ''' Rebuilds the list box with one line per element node, cut to the character count that
    ''' GetLstItmCharCnt works out from the list width. A Nothing node list leaves the box empty.
    ''' DsgDrivs is restored on both exits.
    ''' </summary>
    Private Sub FullfilListBy(ByRef objList As ListBox, ByRef objNodeList As IXMLDOMNodeList, Optional ByRef blnPreserveSelect As Boolean = False, Optional ByRef blnSelectFirst As Boolean = False, Optional ByRef blnSetBookChar As Boolean = False)

        Dim objItmElm As MSXML2.IXMLDOMElement
        Dim shtItmCharCnt As Short
        Dim blnPreserv As Boolean

        blnPreserv = DsgDrivs
        DsgDrivs = False

        Dim lngPrvSelctInx As Integer
        lngPrvSelctInx = objList.SelectedIndex

        If Not blnPreserveSelect Then lngPrvSelctInx = -1

        objList.Items.Clear()

        If objNodeList Is Nothing Then
            DsgDrivs = blnPreserv
            Exit Sub
        End If

        shtItmCharCnt = mobjDsg.GetLstItmCharCnt(objList.Width)

        For Each objItmElm In objNodeList

            objList.Items.Add(mobjDsg.GetListItemText(objItmElm, shtItmCharCnt, False, blnSetBookChar))

        Next

        ' blnSelectFirst wins when there are items. Otherwise the old index comes back only if
        ' blnPreserveSelect is set and the index is still in range.
        If blnSelectFirst And objList.Items.Count > 0 Then

            objList.SelectedIndex = 0

        Else

            ' When the old selection is not kept, the index is -1, which always passes the test
            ' and clears the selection.
            If objList.Items.Count > lngPrvSelctInx Then objList.SelectedIndex = lngPrvSelctInx

        End If

        DsgDrivs = blnPreserv

    End Sub
    ''' <summary>
    ''' Selects the list row that matches the current sibling index from mobjDsg, but only when that
    ''' index is within the list.
    ''' </summary>
    Private Sub SelectActualSibling()

        Dim lngSblIx As Integer
        Dim blnPrsrv As Boolean


        lngSblIx = mobjDsg.NvgGetSiblingIndex(Nothing)

        If lstSblList.Items.Count > lngSblIx Then

            blnPrsrv = DsgDrivs
            DsgDrivs = False

            lstSblList.SelectedIndex = lngSblIx

            DsgDrivs = blnPrsrv


        End If


        ' The arrow is moved to 71 plus 16 for each visible row: index 5 with TopIndex 2 gives 71
        ' + 48 = 119. It is then hidden.
        pctItemArrows.Top = 71 + (lngSblIx - lstSblList.TopIndex) * 16
        pctItemArrows.Visible = False

    End Sub
    ''' <summary>
    ''' Accepts indexes from -1, which clears the selection, up to Count - 1. DsgDrivs is cleared
    ''' around the change.
    ''' </summary>
    Private Sub SelectChild(ByRef intIndex As Short)

        If lstChdList.Items.Count > intIndex And intIndex >= -1 Then

            Dim blnPrsrv As Boolean

            blnPrsrv = DsgDrivs

            DsgDrivs = False
            lstChdList.SelectedIndex = intIndex
            DsgDrivs = blnPrsrv


        End If

    End Sub
    ''' <summary>
    ''' Tells the two lists apart by control Name. Only lstChdList and lstSblList return True. Any
    ''' other list box shows a localized message and returns False.
    ''' </summary>
    Private Function IsItSblOrChdListBox(ByRef objList As ListBox) As Boolean


        Select Case objList.Name

            Case "lstChdList", "lstSblList"

                IsItSblOrChdListBox = True


            Case Else

                MsgBox(RpTransfer.rpLang("frmXdsDesigner", 3, 1, 1, False, "", False), , RpTransfer.rpData.Caption)

        End Select


    End Function


End Class
