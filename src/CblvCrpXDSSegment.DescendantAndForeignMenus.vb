' Builds parts of an XDS segment's context menus as DOM elements through CblvCrpMenu. It makes a
' submenu of documents that depend on this segment's main document, an item leading to a foreign
' document named in the segment's source, and, for the x_common document only, key-list submenus
' of selectable and pseudo-selectable elements. Each method reads definition nodes with XPath and
' writes menu attributes such as label, menu, dad-path and separ-path. It then loops over
' OwnerDocLangNodes, setting NextLangCode just before each language label so that every label is
' paired with its language code.
Option Compare Text
Imports MSXML2
Partial Class CblvCrpXDSSegment
    ''' <summary>
    ''' Adds a '__desc_' submenu listing the segment definitions whose elements reference this
    ''' document in their source, skipping definitions whose tool restriction for the role contains
    ''' '(l)'. When at least one is listed, a head item leads back into the same '__desc_' menu;
    ''' otherwise a disabled 'noDescendants' command is shown.
    ''' </summary>
    Private Sub InsertDescendOptionItems(ByRef objMainMenu As CblvCrpMenu, ByRef objRole As CblvCrpSingleRole)
        'Wird nur aufgerufen für XDS_registry-Element = x_publ_dir/publishable_doc/...dok 
        'oder x_publ_dir/publishable_doc/...dok/inf ( also von einem XDS_docs Dokument abhängig
        Dim objRsltActionStruct As New CblvCrpDocEnclosure
        Dim objSubMenu As New CblvCrpMenu
        Dim objNewItem As IXMLDOMElement
        Dim blnPathDiv As Boolean
        Dim objDescendSegmsDeps As IXMLDOMNodeList
        Dim objDescendSegm As IXMLDOMElement
        Dim objSegmentDefNd As IXMLDOMElement
        Dim objLangNd As IXMLDOMElement
        Dim objSubItem As IXMLDOMElement
        Dim strMainDoc As String
        'sub-level is menu
        objSubMenu.SetSubMenuIn(objMainMenu, "__desc_")
        objSubMenu.MenuElement.setAttribute("label", RpLang("CblvCrpXDSSegment", 6, 8, 1, True, "", False))
        'Separ-path=fl-xds_docs_menus.xml
        objSubMenu.MenuElement.setAttribute("separ-path", Me.Name & "/" & rpSettings.System_Renamed.FlOutputRolesDocMenus)
        'menu=__desc_... (especific for this obj.)
        objSubMenu.MenuElement.setAttribute("menu", "__desc_" & Me.Name)
        objSubMenu.MenuElement.setAttribute("menu-group", "segments")
        objSubMenu.MenuElement.setAttribute("available", "true")
        objSubMenu.MenuElement.setAttribute("type", "menu")
        'lang elements for head of descendants
        For Each objLangNd In OwnerDocLangNodes
            objSubMenu.NextLangCode = objLangNd.getAttribute("code")
            objSubMenu.MLabelLang = RpLang("CblvCrpXDSSegment", 6, 8, 1, True, objSubMenu.NextLangCode, False)
        Next
        ' Registers a top-level menu under the same '__desc_' name in the owner DOM; the head item
        ' configured after the loop points its menu attribute at this name.
        objSubMenu.SetMainMenuIn(objMainMenu.OwnerDOM, "__desc_" & Me.Name, "segments", "", "", False, "")
        'for the head of descendant object:
        objSubItem = objSubMenu.SetSubItem("next_descendants")
        strMainDoc = Me.Name
        ' A view looks up descendants of the document it is a view of, not of itself.
        If Me.ViewOf <> "" Then strMainDoc = Me.ViewOf
        'fetch all depending segments of the main document
        objDescendSegmsDeps = mobjSegmElm.selectNodes(rXdU.XdsFinalDocRef & "[view-of='']/content//*" &
                "[contains(@source,':" & strMainDoc & ":') and (@select-node='both' or @select-node='select') and not(@lex-key[.='true'])]")
        For Each objDescendSegm In objDescendSegmsDeps
            objSegmentDefNd = rXdU.GetOwnerDefNode(objDescendSegm, False)
            ' SetContent loads the owning definition for the role's folder so that GetToolRestrict
            ' can report the role's restrictions; a case-insensitive '(l)' anywhere in them hides
            ' the entry.
            objRsltActionStruct.SetContent(objSegmentDefNd, objRole.RoleFolder)
            If InStr(1, objRsltActionStruct.GetToolRestrict(objRole), "(l)", CompareMethod.Text) = 0 Then
                ' Records that at least one descendant item was written, which decides the branch
                ' after the loop.
                blnPathDiv = True
                'description of any descendant object:
                objNewItem = objSubMenu.SetSubItem("s" & objDescendSegm.getAttribute("id"))
                ' The label joins the definition label, the RpLang text 6/9, the element's own
                ' label and a closing parenthesis.
                objNewItem.setAttribute("label", rpU.GetChildNdText(objSegmentDefNd, "label") & RpLang("CblvCrpXDSSegment", 6, 9, 1, True, "", False) &
                            objDescendSegm.getAttribute("label") & ")")
                objNewItem.setAttribute("menu", rpU.GetChildNdText(objSegmentDefNd, "name"))
                objNewItem.setAttribute("available", "true")
                objNewItem.setAttribute("type", "menu")
                objNewItem.setAttribute("icon", rpU.GetChildNdText(objSegmentDefNd, "icon"))
                'deviding the dad-path from the pdk-dad-path
                objNewItem.setAttribute("dad-path", "{" & rpU.GetArrItemText(Split(rpU.GetAttribute(mobjSegmElm, "pdk-dad-path"), "/"), 1) & ":/dp" & rpU.GetAttribute(objDescendSegm, "key-dad-path") & "}")
                objNewItem.setAttribute("separ-path", rpU.GetChildNdText(objSegmentDefNd, "name") & "/" & rpSettings.System_Renamed.FlOutputRolesDocMenus)
                For Each objLangNd In OwnerDocLangNodes
                    objSubMenu.NextLangCode = objLangNd.getAttribute("code")
                    ' Same composition as the default label, built per language code.
                    objSubMenu.LabelLang = rXdU.GetLangProperty(objSegmentDefNd, "label", objSubMenu.NextLangCode, True) & RpLang("CblvCrpXDSSegment", 6, 9, 1, True, objSubMenu.NextLangCode, False) & rXdU.GetLangProperty(objDescendSegm, "label", objSubMenu.NextLangCode, False) & ")"
                Next
            End If
        Next
        ' No item passed the restriction check; this includes the case where no element matched at
        ' all.
        If blnPathDiv = False Then
            objSubItem = objSubMenu.SetSubItem("noDescendants")
            objSubItem.setAttribute("label", RpLang("CblvCrpXDSSegment", 6, 10, 1, True, "", False))
            objSubItem.setAttribute("available", "false")
            objSubItem.setAttribute("type", "command")
            For Each objLangNd In OwnerDocLangNodes
                objSubMenu.NextLangCode = objLangNd.getAttribute("code")
                objSubMenu.LabelLang = RpLang("CblvCrpXDSSegment", 6, 10, 1, True, objSubMenu.NextLangCode, False)
            Next
        Else
            'if an xds-segment is selected, then the full substructur-tree of xds segments is shown
            objSubItem.setAttribute("label", RpLang("CblvCrpXDSSegment", 7, 1, 1, True, "", False))
            objSubItem.setAttribute("menu-group", "segments")
            objSubItem.setAttribute("menu", "__desc_" & Me.Name)
            objSubItem.setAttribute("dad-path", "[alias]")
            objSubItem.setAttribute("available", "true")
            objSubItem.setAttribute("type", "menu")
            ' Makes the head item current again, so the language labels that follow refer to it
            ' rather than to the last descendant item.
            objSubMenu.ActualSubItemElement = objSubItem
            For Each objLangNd In OwnerDocLangNodes
                objSubMenu.NextLangCode = objLangNd.getAttribute("code")
                objSubMenu.LabelLang = RpLang("CblvCrpXDSSegment", 7, 1, 1, True, objSubMenu.NextLangCode, False)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds one item leading to the foreign document named in the segment's source. This happens
    ''' only when a foreign dad-path is set, the segment is not a lexicological key and the document
    ''' definition is found.
    ''' </summary>
    Private Sub CreatePossibleForeignItemInMenu(ByRef objMenu As CblvCrpMenu)
        Dim strLblLang() As String
        Dim strLabel As String
        Dim objForeignDocNd As IXMLDOMElement
        Dim lngLang As Long
        Dim strCode As String
        If Me.ForeignDADPath = "" Or Me.LexKey = True Then Exit Sub
        ' The document name is the text SubstrBetween takes from between the colons of the source.
        objForeignDocNd = GetDocDefElm(rpU.SubstrBetween(Me.Source, ":"))
        If objForeignDocNd Is Nothing Then Exit Sub
        ' Index 0 holds the default label and indices 1..n hold one label per language node, so n
        ' nodes need n+1 slots; with two languages the array has three entries.
        ReDim strLblLang(Me.OwnerDocLangNodes.length)
        strLblLang(0) = RpLang("CblvCrpXDSSegment", 7, 2, 1, True, "", False) & rpU.GetChildNdText(objForeignDocNd, "label")   'Beschreibungslabel aller Pfadelemente
        For lngLang = 1 To Me.OwnerDocLangNodes.length
            'Suche den Label-LangNode des Dokuments für diese Sprache:
            strCode = rpU.GetAttribute(OwnerDocLangNodes(lngLang - 1), "code")
            strLabel = rXdU.GetLangProperty(objForeignDocNd, "label", strCode, True)
            ' A language without its own label falls back to the document's default label.
            If strLabel = "" Then
                strLabel = rpU.GetChildNdText(objForeignDocNd, "label")  'Default
            End If
            strLblLang(lngLang) = RpLang("CblvCrpXDSSegment", 7, 2, 1, True, strCode, False) & strLabel
        Next
        ' Passes the document's name, the label array, its icon and a separ-path made from its
        ' name and the output roles menu file setting.
        CreateItemInMenu(objMenu, rpU.GetChildNdText(objForeignDocNd, "name"), "", Nothing, True, strLblLang, rpU.GetChildNdText(objForeignDocNd, "icon"),
                rpU.GetChildNdText(objForeignDocNd, "name") & "/" & rpSettings.System_Renamed.FlOutputRolesDocMenus)
    End Sub
    ''' <summary>
    ''' Runs for the x_common document only. Builds an 'f_key_list' submenu with one submenu per
    ''' content area that holds selectable, non-lexicological elements, and an 'fd_key_list' submenu
    ''' for areas holding pseudo-select-node children. Each element becomes a key item whose action
    ''' calls selectElement with its id.
    ''' </summary>
    Private Sub CreatePossibleForgnKeyListInMenu(ByRef objMenu As CblvCrpMenu)
        'Wird pro Ziel-Dokument nur einmal aufgerufen!
        'all elements of the document who are selectable and not lexicological keys
        Dim objFrgnKeyNd As IXMLDOMElement
        Dim objSelectedFKeyDefNds As IXMLDOMNodeList
        Dim objFillFK_Nds As IXMLDOMNodeList
        Dim objMenuItemFrMnu As IXMLDOMElement
        Dim objNewItm As IXMLDOMElement
        Dim objSubMenu As New CblvCrpMenu
        Dim objSubUpMenu As New CblvCrpMenu
        Dim strSelectNode As String
        Dim strLbl As String
        Dim objLangNd As IXMLDOMElement
        Dim strPathExt As String
        Dim strPseudoAreaNo As String
        Dim objSubItemPseudoKey As IXMLDOMElement
        Dim strPseudoDocRoot As String

        'Alle Schlüsselelemente des Dokumentes in einem Bereich:
        If Me.Name <> "x_common" Then Exit Sub
        ' An area qualifies if it or any descendant carries select-node and is not marked lex-key
        ' 'true'.
        objSelectedFKeyDefNds = Me.OwnDocDefNd.selectNodes("content/area[descendant-or-self::*[@select-node and not(@lex-key[.='true'])]]")
        strLbl = Me.OwnDocLabel
        If objSelectedFKeyDefNds.length > 0 Then
            With objSubUpMenu
                .SetSubMenuIn(objMenu, "f_key_list")
                .Label = RpLang("CblvCrpXDSSegment", 7, 3, 1, True, "", False)
                .Icon = "obligate/key16.png"
                .Available = True
                For Each objLangNd In OwnerDocLangNodes
                    .NextLangCode = objLangNd.getAttribute("code")
                    .MLabelLang = RpLang("CblvCrpXDSSegment", 7, 3, 1, True, .NextLangCode, False)
                Next
            End With
            For Each objFrgnKeyNd In objSelectedFKeyDefNds
                ' Each area gets its own submenu under the key list, keyed by the area's short
                ' attribute.
                objSubMenu.SetSubMenuIn(objSubUpMenu, objFrgnKeyNd.getAttribute("short"))
                With objSubMenu.MenuElement
                    .setAttribute("label", rpU.GetAttribute(objFrgnKeyNd, "label"))
                    .setAttribute("icon", rpU.GetAttribute(objFrgnKeyNd, "icon"))
                    .setAttribute("available", "true")
                End With
                objSubMenu.TakeOverTheLangs(objFrgnKeyNd, True)

                objFillFK_Nds = objFrgnKeyNd.selectNodes("descendant-or-self::*[@select-node and not(@lex-key[.='true'])]")
                For Each objMenuItemFrMnu In objFillFK_Nds
                    strSelectNode = objMenuItemFrMnu.getAttribute("select-node")
                    ' 'select' and 'both' produce a DK item for picking the element itself. The '
                    ' [+]' suffix is added when RepeatableMidBranch returns True for the element.
                    If strSelectNode = "select" Or strSelectNode = "both" Then
                        objNewItm = objSubMenu.SetSubItem("DK" & objMenuItemFrMnu.getAttribute("id"))
                        With objNewItm
                            .setAttribute("label", RpLang("CblvCrpXDSSegment", 7, 4, 1, True, "", False) & objMenuItemFrMnu.getAttribute("label") &
                                     IIf(Me.RepeatableMidBranch(True, objMenuItemFrMnu) = True, " [+]", ""))
                            .setAttribute("action", "selectElement('" & objMenuItemFrMnu.getAttribute("id") + "')")
                            .setAttribute("dad-path", objMenuItemFrMnu.getAttribute("key-dad-path"))
                            ' lbl-path reads 'document label - segment label path - fdk (source
                            ' document)', where the last part is taken from between the colons of
                            ' source.
                            .setAttribute("lbl-path", strLbl & " - " & rXdU.GetSegmentLabelPath(objMenuItemFrMnu) & " - fdk" &
                                        " (" & rpU.SubstrBetween(objMenuItemFrMnu.getAttribute("source"), ":") & ")")
                            .setAttribute("short-path", rXdU.GetSegmentShortBranch(objMenuItemFrMnu))
                            .setAttribute("icon", "obligate/key16.png")
                            .setAttribute("specification", "_numb_0:numb:")
                            .setAttribute("available", "true")
                        End With

                        For Each objLangNd In OwnerDocLangNodes
                            objSubMenu.NextLangCode = objLangNd.getAttribute("code")
                            objSubMenu.LabelLang = RpLang("CblvCrpXDSSegment", 7, 4, 1, True, objSubMenu.NextLangCode, False) &
                                        rXdU.GetLangProperty(objMenuItemFrMnu, "label", objSubMenu.NextLangCode, False)
                        Next
                    ElseIf strSelectNode = "specify" Or strSelectNode = "both" Then 'Eine Elementfüllung wird erwartet
                        ' For 'specify', an SK item is built for an element that expects to be
                        ' filled in.
                        objNewItm = objSubMenu.SetSubItem("SK" & objMenuItemFrMnu.getAttribute("id"))
                        With objNewItm
                            .setAttribute("label", RpLang("CblvCrpXDSSegment", 8, 8, 1, True, "", False) & objMenuItemFrMnu.getAttribute("label"))
                            .setAttribute("action", "selectElement('" & objMenuItemFrMnu.getAttribute("id") + "')")

                            strPathExt = CStr(objMenuItemFrMnu.getAttribute("key-dad-path"))
                            ' Replaces the ninth character from the end of key-dad-path with 'k'
                            ' and keeps the last eight, e.g. 'xyzd12345678' becomes
                            ' 'xyzk12345678'. key-dad-path must be at least nine characters long,
                            ' since Left raises an error for a negative length.
                            .setAttribute("dad-path", Left(strPathExt, Len(strPathExt) - 9) & "k" & Right(strPathExt, 8))
                            .setAttribute("lbl-path", strLbl & " - " & rXdU.GetSegmentLabelPath(objMenuItemFrMnu) & " - fsk")
                            .setAttribute("short-path", rXdU.GetSegmentShortBranch(objMenuItemFrMnu))
                            .setAttribute("icon", "obligate/key16.png")
                            .setAttribute("specification", "_numb_0:numb:")
                            .setAttribute("available", "true")
                        End With
                        For Each objLangNd In OwnerDocLangNodes
                            objSubMenu.NextLangCode = objLangNd.getAttribute("code")
                            objSubMenu.LabelLang = RpLang("CblvCrpXDSSegment", 8, 8, 1, True, objSubMenu.NextLangCode, False) &
                                        rXdU.GetLangProperty(objMenuItemFrMnu, "label", objSubMenu.NextLangCode, False)
                        Next
                    End If
                Next
            Next
        End If
        ' Pseudo keys are handled independently of the first list. Here areas qualify through a
        ' pseudo-select-node child element rather than an attribute, and the method ends when
        ' there are none.
        objSelectedFKeyDefNds = Me.OwnDocDefNd.selectNodes("content/area[descendant-or-self::*[pseudo-select-node]]")
        If objSelectedFKeyDefNds.length = 0 Then Exit Sub
        ' Fresh menu objects, so the pseudo list does not write into the submenus built for the
        ' first list.
        objSubMenu = New CblvCrpMenu
        objSubUpMenu = New CblvCrpMenu
        With objSubUpMenu
            .SetSubMenuIn(objMenu, "fd_key_list")
            .Label = RpLang("CblvCrpXDSSegment", 7, 3, 1, True, "", False) & " - pseudo"
            .Icon = "obligate/key16.png"
            .Available = True
            For Each objLangNd In OwnerDocLangNodes
                .NextLangCode = objLangNd.getAttribute("code")
                .MLabelLang = RpLang("CblvCrpXDSSegment", 7, 3, 1, True, .NextLangCode, False) & " - pseudo"
            Next
        End With
        For Each objFrgnKeyNd In objSelectedFKeyDefNds
            objSubMenu.SetSubMenuIn(objSubUpMenu, objFrgnKeyNd.getAttribute("short"))
            With objSubMenu.MenuElement
                .setAttribute("label", objFrgnKeyNd.getAttribute("label"))
                .setAttribute("icon", objFrgnKeyNd.getAttribute("icon"))
                .setAttribute("available", "true")
            End With
            objSubMenu.TakeOverTheLangs(objFrgnKeyNd, True)

            'Kettenglieder erfassen:
            objFillFK_Nds = objFrgnKeyNd.selectNodes("descendant-or-self::*[pseudo-select-node and @pseudo-area-no[.!='']]")
            ' Only elements with a pseudo-select-node child and a non-empty pseudo-area-no reach
            ' this loop.
            For Each objMenuItemFrMnu In objFillFK_Nds
                strPseudoAreaNo = rpU.GetAttribute(objMenuItemFrMnu, "pseudo-area-no")
                ' Appending '::' guarantees a second part even for an empty or colon-free
                ' attribute. For example, 'x:docA:y' yields 'docA', while an empty attribute
                ' yields an empty string and skips the element.
                strPseudoDocRoot = Split(rpU.GetAttribute(objMenuItemFrMnu, "pseudo-source") & "::", ":")(1)
                'Pseudo auf externe Doc. soll beachtet werden für XDS_ANPASSUNG
                If strPseudoDocRoot <> "" And strPseudoAreaNo <> "" Then
                    objSubItemPseudoKey = objSubMenu.SetSubItem("DK" & objMenuItemFrMnu.getAttribute("id"))
                    'Reference to the xds-doc selected form (global var glblDocSelectedElm)
                    objSubItemPseudoKey.setAttribute("label", RpLang("CblvCrpXDSSegment", 7, 4, 2, True, "", False) & objMenuItemFrMnu.getAttribute("label"))
                    ' The extra argument true sets this call apart from the one-argument
                    ' selectElement calls of the DK and SK items.
                    objSubItemPseudoKey.setAttribute("action", "selectElement('" & objMenuItemFrMnu.getAttribute("id") + "', true)")

                    'Die Daten aus dem Ziel-Dokument verwenden!!!
                    objSubItemPseudoKey.setAttribute("dad-path", Replace(rpU.GetAttribute(rXdU.GetDocElemByName(strPseudoDocRoot, objMenuItemFrMnu, False, ""), "pdk-dad-path"), "/p", "/d"))
                    objSubItemPseudoKey.setAttribute("lbl-path", strLbl & " - " & rXdU.GetSegmentLabelPath(objMenuItemFrMnu) & " - pdk" &
                                        " (" & rpU.SubstrBetween(objMenuItemFrMnu.getAttribute("source"), ":") & ")")
                    objSubItemPseudoKey.setAttribute("short-path", rXdU.GetSegmentShortBranch(objMenuItemFrMnu))
                    objSubItemPseudoKey.setAttribute("icon", "obligate/key16.png")
                    objSubItemPseudoKey.setAttribute("specification", "_numb_0:numb:")
                    objSubItemPseudoKey.setAttribute("available", "true")

                    For Each objLangNd In OwnerDocLangNodes
                        objSubMenu.NextLangCode = objLangNd.getAttribute("code")
                        objSubMenu.LabelLang = RpLang("CblvCrpXDSSegment", 7, 4, 2, True, objSubMenu.NextLangCode, False) &
                                    rXdU.GetLangProperty(objMenuItemFrMnu, "label", objSubMenu.NextLangCode, False)
                    Next
                End If
            Next
        Next
    End Sub
End Class
