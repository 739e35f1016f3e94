' Builds the entries of this segment's menu XML: each item is an element returned by
' CblvCrpMenu.SetSubItem, then filled with label, descr and lbl-path, their per-language copies,
' and the attributes that make it either a submenu (type menu) or a selectElement command (type
' command). CreateItemInMenu is the main path: it creates the item, hands it to CompleteSubItem,
' and for a repeatable element also adds a key item through MakePskMenuItemElm. Per-language text
' arrays share one layout: index 0 holds the language-neutral text and index i the text for
' OwnerDocLangNodes(i - 1), so they need OwnerDocLangNodes.length + 1 entries. Option Compare Text
' makes the = tests and Select Case here case-insensitive.
Option Compare Text
Option Explicit On
Imports MSXML2
Partial Friend Class CblvCrpXDSSegment

    '----------------------
    'used for segment node
    '----------------------

    Private Sub CreatePossibleAuthorItemInMenu(ByRef objMenu As CblvCrpMenu)
        ' Adds a foreign submenu item for an author or initiator segment, labelled per language
        ' and tied to the users role definition element.
        Dim objRoleRegDefDocElem As IXMLDOMElement
        Dim objRoleMenuSgm As IXMLDOMElement
        Dim strAuthor() As String
        Dim strParts() As String
        Dim strDADPath() As String
        ' Left unassigned, so CreateItemInMenu replaces it with an empty per-language array.
        Dim strAuthorParentLabelWays() As String
        Dim strCsLangCode As String
        Dim intCsPos As Short
        Dim strCode As String
        If Name = "author" Or Name = "initiator" Then
            objRoleRegDefDocElem = rpCreatingPgs.UsersRegDefDocElem
            If objRoleRegDefDocElem Is Nothing Then Exit Sub
            ' Keeps the second slash-separated part of the role definition's pdk-dad-path; for
            ' "a/17/b" that is "17".
            strCsLangCode = rpU.GetAttribute(objRoleRegDefDocElem, "pdk-dad-path")
            strCsLangCode = Split(strCsLangCode, "/")(1)
            ' An initiator uses the hexadecimal form of that id with an "x" prefix, an author the
            ' id as read.
            If Name = "initiator" Then strCsLangCode = "x" & rDdU.ConvertDadIdToHexaVal(rpU.ConvertToLng(strCsLangCode))
            ' Every comma-separated DAD path keeps all parts but its last, which becomes the code
            ' above; with code "17", "d/e1,d/e2" becomes "d/17,d/17".
            strDADPath = Split(DADPath, ",")
            For intCsPos = 0 To UBound(strDADPath)
                strParts = Split(strDADPath(intCsPos), "/")
                strParts(UBound(strParts)) = strCsLangCode
                strDADPath(intCsPos) = Join(strParts, "/")
            Next intCsPos

            ' Index 0 is the language-neutral label and indices 1 to n follow OwnerDocLangNodes,
            ' the layout CompleteSubItem expects.
            ReDim strAuthor(OwnerDocLangNodes.length)
            ' IIf evaluates both rpLang calls; only the author or the initiator suffix is kept.
            strAuthor(0) = rpLang("CblvCrpXDSSegment", 7, 5, 1, True, "", False) & IIf(Name = "author", rpLang("CblvCrpXDSSegment", 7, 5, 2, True, "", False), rpLang("CblvCrpXDSSegment", 7, 5, 3, True, "", False))
            For intCsPos = 1 To UBound(strAuthor)
                strCode = rpU.GetAttribute(OwnerDocLangNodes(intCsPos - 1), "code")
                strAuthor(intCsPos) = rpLang("CblvCrpXDSSegment", 7, 5, 1, True, strCode, False) & IIf(Name = "author", rpLang("CblvCrpXDSSegment", 7, 5, 2, True, strCode, False), rpLang("CblvCrpXDSSegment", 7, 5, 3, True, strCode, False))
            Next intCsPos
            ' Created as a foreign item, so its key gets the f_ prefix and its submenu file path
            ' is the role name joined by "/" with rpSettings.System_Renamed.FlOutputRolesDocMenus.
            objRoleMenuSgm = CreateItemInMenu(objMenu, rpU.GetChildNdText(objRoleRegDefDocElem, "name"), "", strAuthorParentLabelWays, True, strAuthor, rpU.GetChildNdText(objRoleRegDefDocElem, "icon"), rpU.GetChildNdText(objRoleRegDefDocElem, "name") & "/" & rpSettings.System_Renamed.FlOutputRolesDocMenus)
            ' Overwrites the dad-path that CompleteSubItem set from ForeignDADPath, so the item
            ' carries the rewritten paths instead.
            objRoleMenuSgm.setAttribute("dad-path", Join(strDADPath, ","))
        End If
    End Sub
    ''' <summary>
    ''' Creates the menu item for this segment, fills it through CompleteSubItem and returns the new
    ''' element.
    ''' </summary>
    Private Function CreateItemInMenu(ByRef objMenu As CblvCrpMenu, ByRef strSubMenu As String, ByRef strShortWay As String, ByRef strParentLabelWays() As String, _
Optional ByRef blnSpecForeignItem As Boolean = False, Optional ByRef strLabels() As String = Nothing, Optional ByRef strIcon As String = "", Optional ByRef strSubFilePath As String = "") As IXMLDOMElement

        ' The parameter is ByRef, so a caller passing Nothing also ends up holding the empty
        ' array, which MakePskMenuItemElm then indexes.
        If strParentLabelWays Is Nothing Then strParentLabelWays = GetInitEmptyStrArrayByLangs()
        With objMenu  'CblvCrpMenu.SetSubItem
            ' Foreign items are keyed "f_" plus the short name, so their key differs from the
            ' normal item of the same segment.
            CreateItemInMenu = .SetSubItem(IIf(blnSpecForeignItem, "f_", "") + Short_Renamed)
        End With
        Call CompleteSubItem(CreateItemInMenu, strSubMenu, strShortWay, strParentLabelWays, blnSpecForeignItem, strLabels, strIcon, strSubFilePath)

        ' The key item goes into the same menu after this item, only for repeatable elements.
        If SegmentType = "element" And Repeatable Then Call MakePskMenuItemElm(objMenu, strParentLabelWays)
    End Function
    ''' <summary>
    ''' Returns OwnerDocLangNodes.length + 1 empty strings in the shared per-language layout; two
    ''' languages give three entries.
    ''' </summary>
    Private Function GetInitEmptyStrArrayByLangs() As String()
        Dim lngCsPos As Long
        Dim strInitStrArray() As String

        ReDim strInitStrArray(OwnerDocLangNodes.length)
        For lngCsPos = 0 To UBound(strInitStrArray)
            strInitStrArray(lngCsPos) = ""             '0 empty: menu strings without lang knowledge
        Next lngCsPos
        GetInitEmptyStrArrayByLangs = strInitStrArray
    End Function
    ''' <summary>
    ''' Sets labels, descriptions, paths and the menu or command attributes on an item already
    ''' created by SetSubItem.
    ''' </summary>
    Private Sub CompleteSubItem(ByRef objSubElement As IXMLDOMElement, ByRef strSubMenu As String, ByRef strShortWay As String, ByRef strParentLabelWays() As String, _
            Optional ByRef blnSpecForeignItem As Boolean = False, Optional ByRef strLabels() As String = Nothing, Optional ByRef strIcon As String = "", Optional ByRef strSubFilePath As String = "")

        Dim strDadId As String
        Dim objSegmeElement As IXMLDOMElement
        Dim lngCsPos As Long
        Dim strCode As String
        Dim strRemark As String = ""

        ' Without explicit labels the table labels are used; the remarks below are appended to the
        ' array elements in place.
        If strLabels Is Nothing Then strLabels = LabelsForTable
        If strIcon = "" Then strIcon = Icon
        ' Markers added to every label: " [+]" when repeatable, " [x]" when IsSegmSelectNode
        ' reports a select node, then for elements " *" or " ~" by source prefix; a repeatable
        ' element with an "ini..." source ends with " [+] *".
        If Repeatable Then strRemark = strRemark & " [+]"
        If IsSegmSelectNode(objSegmeElement, True) Then strRemark = strRemark & " [x]"
        If SegmentType = "element" Then
            Select Case Left(Source, 3)
                Case "ini" : strRemark = strRemark & " *"
                Case "for" : strRemark = strRemark & " ~"
            End Select
        End If
        If strRemark <> "" Then
            For lngCsPos = 0 To UBound(strLabels)
                strLabels(lngCsPos) = strLabels(lngCsPos) & strRemark
            Next lngCsPos
        End If
        ' The plain attributes carry the index 0 texts; the loop below adds the per-language
        ' copies.
        objSubElement.setAttribute("label", strLabels(0))
        objSubElement.setAttribute("descr", TypeDesc("") & rpLang("CblvCrpXDSSegment", 7, 6, 1, True, "", False) & Descr)
        If SegmentType = "element" Then
            ' Repeatable elements join parent path and label with a soft hyphen (ChrW(173))
            ' between spaces, others with " - "; parent "Doc" and label "Row" give "Doc - Row"
            ' when not repeatable.
            objSubElement.setAttribute("lbl-path", strParentLabelWays(0) + IIf(Repeatable, " " & ChrW(173) & " ", " - ") & strLabels(0))
        End If
        For lngCsPos = 0 To UBound(strLabels)
            ' Index 0, and any index past the language count, gets the empty code.
            If lngCsPos > 0 And lngCsPos <= OwnerDocLangNodes.length Then
                strCode = rpU.GetAttribute(OwnerDocLangNodes(lngCsPos - 1), "code")
            Else
                strCode = ""
            End If
            rXdU.SetLangProperty(objSubElement, strCode, "label", strLabels(lngCsPos), False)
            ' The per-language descr takes the segment element's own language descr rather than
            ' Descr.
            rXdU.SetLangProperty(objSubElement, strCode, "descr", TypeDesc(strCode) & rpLang("CblvCrpXDSSegment", 7, 6, 1, True, strCode, False) & rXdU.GetLangProperty(mobjSegmElm, "descr", strCode, False), False)
            If SegmentType = "element" Then
                rXdU.SetLangProperty(objSubElement, strCode, "lbl-path", strParentLabelWays(lngCsPos) + IIf(Repeatable, " " & ChrW(173) & " ", " - ") & strLabels(lngCsPos), False)
            End If
        Next lngCsPos
        objSubElement.setAttribute("menu", strSubMenu)
        objSubElement.setAttribute("available", "true")
        objSubElement.setAttribute("icon", strIcon)
        If SegmentType = "element" Then
            ' A foreign element becomes a submenu pointing at ForeignDADPath and the submenu file
            ' path, not a command.
            If blnSpecForeignItem Then
                objSubElement.setAttribute("type", "menu")
                objSubElement.setAttribute("dad-path", ForeignDADPath)
                objSubElement.setAttribute("separ-path", strSubFilePath)
            Else
                strDadId = Id
                ' Without an Id, the id is the 8 characters after the first "/e" of DADPath;
                ' "d1/e0000ABCD/x" gives "0000ABCD".
                If strDadId = "" Then strDadId = Left(Split(DADPath, "/e")(1), 8)
                objSubElement.setAttribute("action", "selectElement('" & strDadId & "')")
                objSubElement.setAttribute("type", "command")
                objSubElement.setAttribute("dad-path", DADPath)
                objSubElement.setAttribute("short-path", strShortWay)
                ' The specification joins XSLTName, DTypePart0 and the column field name with
                ' colons.
                objSubElement.setAttribute("specification", XSLTName & ":" & DTypePart0 & ":" & FieldTempName("column", Nothing))
            End If
        Else
            ' Non-element segments always open a submenu; only foreign ones get dad-path and
            ' separ-path.
            objSubElement.setAttribute("type", "menu")
            If blnSpecForeignItem Then
                objSubElement.setAttribute("dad-path", ForeignDADPath)
                objSubElement.setAttribute("separ-path", strSubFilePath)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Inserts an XSL value-of for strLangRef into the given element.
    ''' </summary>
    Private Sub AddLangRefsOrTexts(ByRef objHtRdParElem As IXMLDOMElement, ByRef strLangRef As String, ByRef strCsLangText As String)

        rpU.InsertXSLValueOf(objHtRdParElem, strLangRef, False)
    End Sub
    ''' <summary>
    ''' Adds a pdk command item built from the document definition element, only to the menu named
    ''' "xc".
    ''' </summary>
    Private Sub MakePdkMenuItem(ByRef objXCmnMenu As CblvCrpMenu, ByRef objDocDefElm As IXMLDOMElement)

        Dim objPdkItem As IXMLDOMElement
        Dim i As Long
        Dim strCode As String

        If objXCmnMenu.Name <> "xc" Then Exit Sub
        objPdkItem = objXCmnMenu.SetSubItem("pdk")
        With objPdkItem
            .setAttribute("label", rpLang("CblvCrpXDSSegment", 7, 7, 1, True, "", False))
            .setAttribute("descr", rpLang("CblvCrpXDSSegment", 7, 8, 1, True, "", False) & rpLang("CblvCrpXDSSegment", 7, 8, 2, True, "", False))
            .setAttribute("lbl-path", rpU.GetChildNdText(objDocDefElm, "label") & rpLang("CblvCrpXDSSegment", 7, 9, 1, True, "", False))
            ' This loop runs over the languages directly, so each code comes from
            ' OwnerDocLangNodes(i) with no index-0 offset.
            For i = 0 To OwnerDocLangNodes.length - 1
                strCode = rpU.GetAttribute(OwnerDocLangNodes(i), "code")
                rXdU.SetLangProperty(objPdkItem, strCode, "label", rpLang("CblvCrpXDSSegment", 7, 7, 1, True, strCode, False), False)
                rXdU.SetLangProperty(objPdkItem, strCode, "descr", rpLang("CblvCrpXDSSegment", 7, 8, 1, True, strCode, False) & rpLang("CblvCrpXDSSegment", 7, 8, 2, True, strCode, False), False)
                ' The per-language lbl-path is the document's label in that language plus the
                ' suffix text.
                rXdU.SetLangProperty(objPdkItem, strCode, "lbl-path", rXdU.GetLangProperty(objDocDefElm, "label", strCode, True) & rpLang("CblvCrpXDSSegment", 7, 9, 1, True, strCode, False), False)
            Next i
            .setAttribute("available", "true")
            .setAttribute("icon", "obligate/key16.png")
            .setAttribute("action", "selectElement('" & rpU.GetChildNdText(objDocDefElm, "id") & "')")
            .setAttribute("type", "command")
            ' The dad-path, the action id and the short-path all come from the document
            ' definition, not from this segment.
            .setAttribute("dad-path", rpU.GetAttribute(objDocDefElm, "pdk-dad-path"))
            .setAttribute("short-path", rpU.GetChildNdText(objDocDefElm, "short") & "_pdk")
            .setAttribute("specification", "_nkey:nkey:")
        End With
    End Sub
    ''' <summary>
    ''' Adds a psk command item to the repeated segment's menu, only when the segment element has a
    ''' psk-dad-path.
    ''' </summary>
    Private Sub MakePskMenuItemArea(ByRef objRptSgmMenu As CblvCrpMenu, ByRef strParLblWays() As String)
        Dim objPskItem As IXMLDOMElement
        Dim strLabel() As String
        Dim strPskDadPath As String
        Dim strCsValue As String
        Dim intCsPos As Long

        strPskDadPath = rpU.GetAttribute(mobjSegmElm, "psk-dad-path")
        If strPskDadPath = "" Then Exit Sub

        objPskItem = objRptSgmMenu.SetSubItem("psk")
        strLabel = LabelsForTable
        With objPskItem
            .setAttribute("label", rpLang("CblvCrpXDSSegment", 7, 10, 1, True, "", False))
            .setAttribute("descr", rpLang("CblvCrpXDSSegment", 8, 1, 1, True, "", False) & rpLang("CblvCrpXDSSegment", 8, 1, 2, True, "", False) & rpLang("CblvCrpXDSSegment", 8, 1, 3, True, "", False))
            ' strParLblWays and strLabel use the shared layout, so language intCsPos reads index
            ' intCsPos + 1 and both need at least length + 1 entries.
            .setAttribute("lbl-path", strParLblWays(0) & " " & ChrW(173) & " " & strLabel(0) & rpLang("CblvCrpXDSSegment", 8, 2, 1, True, "", False))
            For intCsPos = 0 To OwnerDocLangNodes.length - 1
                strCsValue = rpU.GetAttribute(OwnerDocLangNodes(intCsPos), "code")
                rXdU.SetLangProperty(objPskItem, strCsValue, "label", rpLang("CblvCrpXDSSegment", 7, 10, 1, True, strCsValue, False), False)
                rXdU.SetLangProperty(objPskItem, strCsValue, "descr", rpLang("CblvCrpXDSSegment", 8, 1, 1, True, strCsValue, False) & rpLang("CblvCrpXDSSegment", 8, 1, 2, True, strCsValue, False) & rpLang("CblvCrpXDSSegment", 8, 1, 3, True, strCsValue, False), False)
                rXdU.SetLangProperty(objPskItem, strCsValue, "lbl-path", strParLblWays(intCsPos + 1) & " " & ChrW(173) & " " & strLabel(intCsPos + 1) & rpLang("CblvCrpXDSSegment", 8, 2, 1, True, strCsValue, False), False)
            Next intCsPos
            .setAttribute("available", "true")
            .setAttribute("icon", "obligate/key16.png")
            ' selectElement gets true as a second argument, unlike the plain element command.
            .setAttribute("action", "selectElement('" & Id & "', true)")
            .setAttribute("type", "command")
            .setAttribute("dad-path", strPskDadPath)
            .setAttribute("short-path", Short_Renamed & "_psk")
            .setAttribute("specification", "_nkey:nkey:")
        End With
    End Sub
    ''' <summary>
    ''' Adds a "_del" command for the deleted flag; each lookup that fails ends the sub without
    ''' adding anything.
    ''' </summary>
    Private Sub MakeDeletedMenuItemPsdArea(ByRef objRptSgmMenu As CblvCrpMenu, ByRef strParLblWays() As String)
        Dim objExistingDeleted, objDocDefElm As IXMLDOMElement
        Dim strLabel() As String
        Dim strAreaOfAreaElemL As String
        Dim intCsPos As Long
        Dim strCsValue As String
        Dim strRootDocName As String

        ' Only segments whose repeat attribute is not "none" get the item.
        If rpU.GetAttribute(mobjSegmElm, "repeat") = "none" Then Exit Sub

        ' The root document comes from the segment's xpsource-way; its definition must hold an
        ' x_common area with a deleted element that has a dad-path.
        strRootDocName = rXdU.GetDocumentNameFromXDSPath(rpU.GetAttribute(mobjSegmElm, "xpsource-way"))
        objDocDefElm = GetDocDefElm(strRootDocName)
        If objDocDefElm Is Nothing Then Exit Sub

        objExistingDeleted = objDocDefElm.selectSingleNode("content/area[@name='x_common']/element[@name='deleted']")
        If objExistingDeleted Is Nothing Then Exit Sub
        strAreaOfAreaElemL = rpU.GetAttribute(objExistingDeleted, "dad-path")
        If strAreaOfAreaElemL = "" Then Exit Sub

        ' From here the variable holds the new menu item; the found element's dad-path was already
        ' read.
        objExistingDeleted = objRptSgmMenu.SetSubItem("_del")
        strLabel = LabelsForTable
        With objExistingDeleted
            .setAttribute("label", rpLang("CblvCrpXDSSegment", 8, 9, 1, True, "", False))
            .setAttribute("descr", rpLang("CblvCrpXDSSegment", 8, 10, 1, True, "", False))
            .setAttribute("lbl-path", strParLblWays(0) & " " & ChrW(173) & " " & strLabel(0) & rpLang("CblvCrpXDSSegment", 8, 2, 2, True, "", False))
            For intCsPos = 0 To OwnerDocLangNodes.length - 1
                strCsValue = rpU.GetAttribute(OwnerDocLangNodes(intCsPos), "code")
                rXdU.SetLangProperty(objExistingDeleted, strCsValue, "label", rpLang("CblvCrpXDSSegment", 8, 9, 1, True, strCsValue, False), False)
                rXdU.SetLangProperty(objExistingDeleted, strCsValue, "descr", rpLang("CblvCrpXDSSegment", 8, 10, 1, True, strCsValue, False), False)
                rXdU.SetLangProperty(objExistingDeleted, strCsValue, "lbl-path", strParLblWays(intCsPos + 1) & " " & ChrW(173) & " " & strLabel(intCsPos + 1) & rpLang("CblvCrpXDSSegment", 8, 2, 2, True, strCsValue, False), False)
            Next intCsPos
            .setAttribute("available", "true")
            .setAttribute("icon", "obligate/bin.png")
            ' selectElement gets false and true as extra arguments, and the specification marks a
            ' boolean field.
            .setAttribute("action", "selectElement('" & Id & "', false, true)")
            .setAttribute("type", "command")
            .setAttribute("dad-path", strAreaOfAreaElemL)
            .setAttribute("short-path", Short_Renamed & "_deleted")
            .setAttribute("specification", "_bool:bool:")
        End With
    End Sub
    ''' <summary>
    ''' Adds a key item keyed "psk_" plus the short name, so each repeatable element in one menu
    ''' gets its own; called from CreateItemInMenu.
    ''' </summary>
    Private Sub MakePskMenuItemElm(ByRef objRptSgmMenu As CblvCrpMenu, ByRef strParLblWays() As String)
        Dim objPskItem As IXMLDOMElement
        Dim strLabel() As String
        Dim strDADPathRow As String
        Dim strCsValue As String
        Dim intCsPos As Long

        ' Foreign sources take key-dad-path with every "f" turned into "p"; others take dad-path
        ' with every "e" turned into "p", so "d3/e5" becomes "d3/p5".
        If rpU.SubstrBefore(Source, ":") = "foreign" Then
            strDADPathRow = Replace(rpU.GetAttribute(mobjSegmElm, "key-dad-path"), "f", "p")
        Else
            strDADPathRow = Replace(rpU.GetAttribute(mobjSegmElm, "dad-path"), "e", "p")
        End If
        ' A missing attribute gives an empty row path, and no item is added.
        If strDADPathRow = "" Then Exit Sub

        strLabel = LabelsForTable
        objPskItem = objRptSgmMenu.SetSubItem("psk_" & Short_Renamed)
        With objPskItem
            .setAttribute("label", rpLang("CblvCrpXDSSegment", 8, 3, 1, True, "", False) & strLabel(0) & ")")   'French must be (& Chr(32),chr(32) in front
            .setAttribute("descr", rpLang("CblvCrpXDSSegment", 8, 4, 1, True, "", False) & rpLang("CblvCrpXDSSegment", 8, 4, 2, True, "", False) & rpLang("CblvCrpXDSSegment", 8, 4, 3, True, "", False))
            .setAttribute("lbl-path", strParLblWays(0) & " " & ChrW(173) & " " & strLabel(0) & rpLang("CblvCrpXDSSegment", 8, 5, 1, True, "", False))
            For intCsPos = 0 To OwnerDocLangNodes.length - 1
                strCsValue = rpU.GetAttribute(OwnerDocLangNodes(intCsPos), "code")
                ' Each language's label wraps that language's table label between the lead-in text
                ' and a closing parenthesis.
                rXdU.SetLangProperty(objPskItem, strCsValue, "label", rpLang("CblvCrpXDSSegment", 8, 3, 1, True, strCsValue, False) & strLabel(intCsPos + 1) & ")", False)
                rXdU.SetLangProperty(objPskItem, strCsValue, "descr", rpLang("CblvCrpXDSSegment", 8, 4, 1, True, strCsValue, False) & rpLang("CblvCrpXDSSegment", 8, 4, 2, True, strCsValue, False) & rpLang("CblvCrpXDSSegment", 8, 4, 3, True, strCsValue, False), False)
                rXdU.SetLangProperty(objPskItem, strCsValue, "lbl-path", strParLblWays(intCsPos + 1) & " " & ChrW(173) & " " & strLabel(intCsPos + 1) & rpLang("CblvCrpXDSSegment", 8, 5, 1, True, strCsValue, False), False)
            Next intCsPos
            .setAttribute("available", "true")
            .setAttribute("icon", "obligate/key16.png")
            .setAttribute("action", "selectElement('" & Id & "', true)")
            .setAttribute("type", "command")
            .setAttribute("dad-path", strDADPathRow)
            .setAttribute("short-path", Short_Renamed & "_psk")
            .setAttribute("specification", "_nkey:nkey:")
        End With
    End Sub


End Class
