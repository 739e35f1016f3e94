' Lays out a side column of collapsible lists: siblings, changed, found and bookmarks stack down
' from the toolbar, and the children list sits at the bottom. Each hiding routine flips one
' display flag, swaps that list's up/down arrow through ShowingListArrows, and then reruns the
' layout. SetListsHeights splits the free height equally among the expanded lists and shrinks
' collapsed ones to a W10x(16) header strip. It then calls SetChdListByVertical to place the
' children panel.
Option Compare Text

Partial Friend Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

    Private Sub SetListsHeights()
        ' Number of expanded lists, 0 to 4; it becomes the divisor for the shared height.
        Dim nShown As Short

        Dim nTop As Integer

        Dim nList2Height As Integer
        Dim nPnlAuxHeight As Integer

        ' Any failing property assignment below is skipped, and layout continues with the next
        ' statement.
        On Error Resume Next

        ' -------------------------
        If WinListsDisplayBookmarks = True Then nShown = nShown + 1
        If WinListsDisplayFound = True Then nShown = nShown + 1
        If WinListsDisplayChanged = True Then nShown = nShown + 1
        If WinListsDisplaySiblings = True Then nShown = nShown + 1
        ' -------------------------
        If WinListsDisplayBookmarks = False Then nPnlAuxHeight = nPnlAuxHeight + 0
        ' Only the found panel keeps its tool strip of mintFndToolHgh while collapsed, so only it
        ' adds to the reserved height; the other lines add zero.
        If WinListsDisplayFound = False Then nPnlAuxHeight = nPnlAuxHeight + mintFndToolHgh
        If WinListsDisplayChanged = False Then nPnlAuxHeight = nPnlAuxHeight + 0
        If WinListsDisplaySiblings = False Then nPnlAuxHeight = nPnlAuxHeight + 0

        ' --------------------------------------------
        pctMainMenu.Height = mintToolBarHgh
        ' Reserved space: one header strip per collapsed list, plus that tool strip and the
        ' toolbar. With two lists shown this is 2 * W10x(16) + nPnlAuxHeight + mintToolBarHgh.
        nList2Height = ((4 - nShown) * W10x(16)) + nPnlAuxHeight + mintToolBarHgh
        nList2Height = (Me.Height - 40 - (nList2Height + (3 * WinSizesFrmsMargin)) - WinSizesPaddBottom)

        ' Assigning the division to an Integer rounds it, so 1000 free over 3 lists gives 333.
        ' With nShown = 0 the total is left undivided, and every panel takes its collapsed branch.
        If nShown > 0 Then nList2Height = nList2Height / nShown

        ' nTop is the running top edge. Each panel advances it by its own height plus one margin,
        ' keeping the fixed order siblings, changed, found, bookmarks.
        nTop = mintToolBarHgh

        ' Siblings List
        pctSiblings.Top = nTop
        If WinListsDisplaySiblings = True Then
            pctSiblings.Height = nList2Height
            ' The list sits under a W10x(15) header inside its panel, so it is that much shorter.
            lstSblList.Height = nList2Height - W10x(15) - 0
            nTop = nTop + nList2Height + WinSizesFrmsMargin
        Else
            pctSiblings.Height = (W10x(16)) + 0
            nTop = nTop + (W10x(16)) + WinSizesFrmsMargin + 0
        End If

        ' Changed List
        pctChanged.Top = nTop
        If WinListsDisplayChanged = True Then
            pctChanged.Height = nList2Height
            lstChgList.Height = nList2Height - W10x(15) - 0
            nTop = nTop + nList2Height + WinSizesFrmsMargin
        Else
            pctChanged.Height = (W10x(16)) + 0
            nTop = nTop + (W10x(16)) + WinSizesFrmsMargin + 0
        End If

        ' Found List
        pctFound.Top = nTop
        If WinListsDisplayFound = True Then
            pctFound.Height = nList2Height
            ' The found list also gives up room to its tool strip, which stays below it.
            lstFndList.Height = nList2Height - W10x(15) - mintFndToolHgh
            nTop = nTop + nList2Height + WinSizesFrmsMargin
        Else
            ' The collapsed found panel keeps its tool strip, matching the amount reserved in
            ' nPnlAuxHeight.
            pctFound.Height = (W10x(16)) + mintFndToolHgh
            nTop = nTop + (W10x(16)) + WinSizesFrmsMargin + mintFndToolHgh
        End If

        ' Bookmarks List
        pctBookmarks.Top = nTop
        If WinListsDisplayBookmarks = True Then
            pctBookmarks.Height = nList2Height
            lstBkmList.Height = nList2Height - W10x(15) - 0
            nTop = nTop + nList2Height + WinSizesFrmsMargin
        Else
            pctBookmarks.Height = (W10x(16)) + 0
            nTop = nTop + (W10x(16)) + WinSizesFrmsMargin + 0
        End If
        ' smalls lists in middle instead of down
        SetChdListByVertical()

        ' --------------------------------------
        pctItemArrows.Visible = WinListsDisplaySiblings
        pctItemArrows.Visible = False
    End Sub

    ''' <summary>
    ''' The children panel grows upward from the bottom info strip. Its height comes from a setting,
    ''' raised to fit a bottom help pane and capped by the form height.
    ''' </summary>
    Private Sub SetChdListByVertical()
        Dim nChdHeight As Short
        Dim nMinChd As Short
        Dim nDefChd As Short
        If WinListsDisplayChildren = False Then
            nChdHeight = mintBtmInfoHgh
        Else
            nDefChd = GetIntSetting("window/sizes/@child-list-height")
            If mstrHlpMode = "bottom" Then
                ' With help shown at the bottom, the panel must hold the help pane, the info strip
                ' and two margins.
                nMinChd = pctPropHelp.Height + mintBtmInfoHgh + (WinSizesFrmsMargin * 2)
            End If
            If nMinChd > nDefChd Then nDefChd = nMinChd
            ' Leaves 56 + 2 margins + 40 above the panel. For a form height of 500 and a margin of
            ' 4, the height is capped at 396.
            If Me.Height < nDefChd + 56 + ((WinSizesFrmsMargin * 2) + 40) Then
                nDefChd = Me.Height - (56 + (WinSizesFrmsMargin * 2) + 40)
            End If
            nChdHeight = nDefChd
        End If

        ' A collapsed or short panel exactly overlays pctBottomInfo.
        If nChdHeight <= mintBtmInfoHgh Then
            pctChildren.Top = pctBottomInfo.Top
            pctChildren.Height = mintBtmInfoHgh
        Else
            ' Top and height are both offset by one margin, so the bottom edge lands at
            ' pctBottomInfo.Top + mintBtmInfoHgh.
            pctChildren.Top = pctBottomInfo.Top + mintBtmInfoHgh - nChdHeight + WinSizesFrmsMargin
            If pctChildren.Top < mintToolBarHgh Then
                pctChildren.Top = mintToolBarHgh + WinSizesFrmsMargin
            End If
            pctChildren.Height = nChdHeight - WinSizesFrmsMargin
        End If
        lstChdList.Height = nChdHeight - W10x(19) - 0

    End Sub

    ''' <summary>
    ''' An expanded list shows its down arrow and a collapsed one its up arrow. The visible arrow is
    ''' placed W10x(22) in from the list width.
    ''' </summary>
    Private Sub ShowingListArrows()
        Dim nU As Integer

        nU = WinSizesListsWidth - W10x(22)
        If WinListsDisplaySiblings = True Then
            imgSblDown.Left = nU
            imgSblDown.Visible = True
            imgSblUp.Visible = False
        Else
            imgSblUp.Left = nU
            imgSblUp.Visible = True
            imgSblDown.Visible = False
        End If
        If WinListsDisplayChildren = True Then
            imgChdDown.Left = nU
            imgChdDown.Visible = True
            imgChdUp.Visible = False
        Else
            imgChdUp.Left = nU
            imgChdUp.Visible = True
            imgChdDown.Visible = False
        End If
        If WinListsDisplayBookmarks = True Then
            imgBkmDown.Left = nU
            imgBkmDown.Visible = True
            imgBkmUp.Visible = False
        Else
            imgBkmUp.Left = nU
            imgBkmUp.Visible = True
            imgBkmDown.Visible = False
        End If
        If WinListsDisplayFound = True Then
            imgFndDown.Left = nU
            imgFndDown.Visible = True
            imgFndUp.Visible = False
        Else
            imgFndUp.Left = nU
            imgFndUp.Visible = True
            imgFndDown.Visible = False
        End If
        If WinListsDisplayChanged = True Then
            imgChgDown.Left = nU
            imgChgDown.Visible = True
            imgChgUp.Visible = False
        Else
            imgChgUp.Left = nU
            imgChgUp.Visible = True
            imgChgDown.Visible = False
        End If
    End Sub

    Private Sub hidingSiblings()
        ' The flag is flipped first because ShowingListArrows and SetListsHeights both read it.
        WinListsDisplaySiblings = Not WinListsDisplaySiblings
        ShowingListArrows()
        SetListsHeights()
    End Sub

    Private Sub hidingChildren()
        WinListsDisplayChildren = Not WinListsDisplayChildren
        ShowingListArrows()
        ' Children are laid out by ResizeProps rather than SetListsHeights.
        ResizeProps()
    End Sub

    Private Sub hidingBookmarks()
        WinListsDisplayBookmarks = Not WinListsDisplayBookmarks
        ShowingListArrows()
        SetListsHeights()
    End Sub

    Private Sub hidingFound()
        WinListsDisplayFound = Not WinListsDisplayFound
        ShowingListArrows()
        SetListsHeights()
    End Sub

    Private Sub hidingChanged()
        WinListsDisplayChanged = Not WinListsDisplayChanged
        ShowingListArrows()
        SetListsHeights()
        ' The changed list is refreshed only after its new size is set.
        RefreshChgView(True)
    End Sub

End Class
