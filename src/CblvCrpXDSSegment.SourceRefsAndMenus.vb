' Builds a segment's corner and action-button markup, relative paths from the segment element to
' its fdk and fsk attributes and to the source it specifies, and the menu entries that mirror the
' segment tree. The path builders climb the segment element's ancestors, reading their select-node
' and source-key attributes. GetParentSpecFSKRefFromSeg stores the ancestor it settles on in
' mobjParSpecifSegmElem, so it must run before GetSpecSrcParentRef, which returns an empty string
' while that field is Nothing. ReflectInMenus recurses into child segment nodes, passing down an
' underscore-joined short way and one label path per language. Option Compare Text makes the
' string comparisons here case-insensitive, so "Select" or "INITIAL" match too.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Imports System.Windows.Forms

Partial Friend Class CblvCrpXDSSegment


    ''' <summary>
    ''' Adds a clickable span to objParNd holding the corner image, and, only when the segment has
    ''' an action with trigger "menu", a sibling action button.
    ''' </summary>
    Private Sub InsertConnerNode(ByRef objParNd As IXMLDOMElement)
        Dim objElmDiv As IXMLDOMElement = Nothing
        Dim objElmBtn As IXMLDOMElement
        Dim objElmImg As IXMLDOMElement
        Dim objXSLVar As IXMLDOMElement
        objElmDiv = rpU.InsertElm(objParNd, "span", False, Nothing, "", False)
        With objElmDiv
            ' Concatenation binds looser than subtraction, so SegmentLevel 3 gives class "pgmnitm
            ' backCnt2".
            .setAttribute("class", "pgmnitm backCnt" & SegmentLevel - 1 & IIf(FTypePart0 = "txa", " txaElbl", ""))
            .setAttribute("onmouseout", "onPgMnOut(this)")
            .setAttribute("onmouseover", "onPgMnOver(this)")
            ' With no edit-if variable the menu gets false; otherwise an attribute value template
            ' maps the variable's first character, 't' to 'r' and 'f' to AccessChar.
            .setAttribute("onclick", "udoc.driv.showMenu(this.parentElement, " & IIf(mstrEditIfVarName = "", "false", "'{translate(substring($" & mstrEditIfVarName & ", 1, 1),'tf', 'r" & AccessChar & "')}'") & ")")
        End With
        ' The variable nti holds "note-" only when the data node has @note, so the image below
        ' resolves to note-corner.png or corner.png.
        objXSLVar = rpU.InsertXSLVariable(objElmDiv, "nti", "", False, False)
        rpU.InsertXSLIf(objXSLVar, "@note", False, Nothing).text = "note-"
        objElmImg = rpU.InsertElm(objElmDiv, "img", False, Nothing, "", False)
        With objElmImg
            .setAttribute("class", "segmcorner")
            .setAttribute("src", "/images{$gNoP}/{$nti}corner.png")
        End With
        If mobjSegmElm.selectNodes("action[@trigger='menu']").length > 0 Then
            objElmBtn = rpU.InsertElm(objParNd, "button", False, Nothing, "", False)
            With objElmBtn
                .setAttribute("title", rpLang("CblvCrpXDSSegment", 6, 6, 1, True, "", False))
                .setAttribute("onclick", "udoc.driv.shwActMn(this.parentElement)")
                .setAttribute("onmouseover", "onPgBtOver(this)")
                .setAttribute("onmouseout", "onPgBtOut(this)")
                .setAttribute("style", "width:22px; height:22px")
                .setAttribute("class", "pagebutton" & " backCnt" & SegmentLevel - 1)
            End With
            objElmImg = rpU.InsertElm(objElmBtn, "img", False, Nothing, "", False)
            objElmImg.setAttribute("src", "/images{$gNoP}/action.png")
        End If
    End Sub
    ''' <summary>
    ''' Builds the relative path from the segment's data node to the fdk attribute it should use.
    ''' </summary>
    Private Function GetFDKRefFromSeg() As String
        Dim strFDKwayFromSegm As String = ""
        Dim objSegmToGetFDK As IXMLDOMElement
        Dim strSelNode As String
        objSegmToGetFDK = mobjSegmElm
        strSelNode = rpU.GetAttribute(objSegmToGetFDK, "select-node")
        ' A segment that selects its own node reads its own fdk.
        If strSelNode = "select" Or strSelNode = "both" Then
            GetFDKRefFromSeg = "./@fdk"
            Exit Function
        End If
        Do
            ' A source-key is only checked on elements whose select-node is neither select nor
            ' both, so the path ends at that key's fdk, e.g. "../k/@fdk" when the parent has
            ' source-key k.
            If rpU.GetAttribute(objSegmToGetFDK, "source-key") <> "" Then
                strFDKwayFromSegm = strFDKwayFromSegm & rpU.GetAttribute(objSegmToGetFDK, "source-key") & "/@fdk"
                GetFDKRefFromSeg = strFDKwayFromSegm
                Exit Function
            End If
            ' Each level climbed adds "../"; stopping at the first selecting ancestor, two levels
            ' up gives "../../@fdk".
            objSegmToGetFDK = objSegmToGetFDK.parentNode
            strSelNode = rpU.GetAttribute(objSegmToGetFDK, "select-node")
            strFDKwayFromSegm = strFDKwayFromSegm & "../"
        Loop Until strSelNode = "select" Or strSelNode = "both"
        strFDKwayFromSegm = strFDKwayFromSegm & "@fdk"
        GetFDKRefFromSeg = strFDKwayFromSegm

    End Function

    ''' <summary>
    ''' Finds the enclosing specifying ancestor and returns the path up to its fsk attribute, or ""
    ''' when none applies; as a side effect it resets mintVarNumber to 100 and sets
    ''' mobjParSpecifSegmElem.
    ''' </summary>
    Private Function GetParentSpecFSKRefFromSeg() As String

        Dim blnPrevElmIsSpecif As Boolean
        Dim strFSKrefFromSegm As String

        strFSKrefFromSegm = ""
        Dim objSegmToGetFSK As IXMLDOMElement = mobjSegmElm
        mobjParSpecifSegmElem = Nothing
        mintVarNumber = 100
        ' A segment with its own source-key or its own select/both selection has no parent fsk to
        ' reach.
        If rpU.GetAttribute(objSegmToGetFSK, "source-key") <> "" Then
            Return ""
        End If
        Dim strSelNode As String = rpU.GetAttribute(objSegmToGetFSK, "select-node")
        If strSelNode = "select" OrElse strSelNode = "both" Then
            Return ""
        End If
        ' The segment itself counts as the first specify level.
        If strSelNode = "specify" Then blnPrevElmIsSpecif = True
        Do While Not objSegmToGetFSK Is Nothing
            objSegmToGetFSK = objSegmToGetFSK.parentNode
            strFSKrefFromSegm = strFSKrefFromSegm & "../"
            strSelNode = rpU.GetAttribute(objSegmToGetFSK, "select-node")
            ' An ancestor with a source-key is treated as selecting: specify becomes both,
            ' anything else becomes select.
            If rpU.GetAttribute(objSegmToGetFSK, "source-key") <> "" Then
                If strSelNode = "specify" Then
                    strSelNode = "both"
                Else
                    strSelNode = "select"
                End If
            End If
            Select Case strSelNode
                ' The second specify level met ends the search; e.g. a specifying segment whose
                ' grandparent also specifies gives "../../@fsk".
                Case "specify"
                    If blnPrevElmIsSpecif Then
                        strFSKrefFromSegm = strFSKrefFromSegm & "@fsk"
                        mobjParSpecifSegmElem = objSegmToGetFSK
                        Exit Do
                    Else
                        blnPrevElmIsSpecif = True
                    End If
                ' A both ancestor yields its fsk only if a specify level lies below it; otherwise
                ' no reference exists.
                Case "both"
                    If blnPrevElmIsSpecif Then
                        strFSKrefFromSegm = strFSKrefFromSegm & "@fsk"
                        mobjParSpecifSegmElem = objSegmToGetFSK
                    Else
                        strFSKrefFromSegm = ""
                        mobjParSpecifSegmElem = Nothing
                    End If
                    Exit Do
                ' A plain selecting ancestor cuts the search off without a reference.
                Case "select"
                    strFSKrefFromSegm = ""
                    mobjParSpecifSegmElem = Nothing
                    Exit Do
            End Select
        Loop
        Return strFSKrefFromSegm
    End Function

    ''' <summary>
    ''' Returns a reference from the specifying ancestor's source to this segment's source, with an
    ''' skey predicate on the nearest repeatable step.
    ''' </summary>
    Private Function GetSpecSrcParentRef() As String

        Dim strSpecSrcParentRef As String = ""
        Dim objSegmDeterminingSource As IXMLDOMElement
        Dim arrSpecificFDKref(), arrSpecificConvertedRef() As String
        Dim strSpecificFDKRef As String, strSpecificConvertedRef As String, strAbsSrcRef As String
        Dim arrAbsSrcRef() As String
        Dim strItemAbsoluteRef As String
        Dim i%

        If mobjParSpecifSegmElem Is Nothing Then Return strSpecSrcParentRef

        ' Both source ways are reduced to the part after "/content/" and converted into
        ' references, so they can be compared as prefixes.
        strSpecificFDKRef = rXdU.ConvertXDSPathToReference("/" & rpU.SubstrAfter(mobjParSpecifSegmElem.getAttribute("xsource-way"), "/content/"))
        strSpecificConvertedRef = strSpecificFDKRef
        strAbsSrcRef = rXdU.ConvertXDSPathToReference("/" & rpU.SubstrAfter(mobjSegmElm.getAttribute("xsource-way"), "/content/"))
        ' When this segment's source is not under the specifier's source, one "/.." is added per
        ' step removed from the specifier reference until the shortened reference is a prefix of
        ' the segment's.
        If Left(strAbsSrcRef, Len(strSpecificFDKRef)) <> strSpecificFDKRef Then
            arrSpecificFDKref = Split(strSpecificFDKRef, "/")
            arrSpecificConvertedRef = Split(strAbsSrcRef, "/")
            strItemAbsoluteRef = strSpecificFDKRef
            ' E.g. specifier "/a/b/c" and segment "/a/d/e": removing c adds "/..", "/a/b" still
            ' doesn't match, removing b gives "/a", which matches, so the result is
            ' "/a/b/c/../..".
            For i = UBound(arrSpecificFDKref) To 0 Step -1
                strItemAbsoluteRef = Left(strItemAbsoluteRef, Len(strItemAbsoluteRef) - Len(arrSpecificFDKref(i)) - 1)
                strSpecificConvertedRef = strSpecificConvertedRef & "/.."
                If Left(strAbsSrcRef, Len(strItemAbsoluteRef)) = strItemAbsoluteRef Then Exit For
            Next
        End If
        ' The specifier's xsource-way is evaluated as an XPath from this segment's element to
        ' reach the node whose repeatability decides where the predicate goes.
        objSegmDeterminingSource = mobjSegmElm.selectSingleNode(mobjParSpecifSegmElem.getAttribute("xsource-way"))
        arrAbsSrcRef = Split(strSpecificFDKRef, "/")
        arrSpecificConvertedRef = Split(strSpecificConvertedRef, "/")
        ' Steps of the specifier reference are paired with that node and its ancestors from the
        ' last step backward, so step i is checked against the node after UBound minus i parent
        ' moves.
        For i = UBound(arrAbsSrcRef) To If(i = 1, 1, 0) Step -1
            If rXdU.IsSegmentRepeatable(objSegmDeterminingSource) Then
                ' The converted reference starts with the specifier reference, so the same index
                ' marks the matching step; if c is repeatable, "/a/b/c/../.." becomes
                ' "/a/b/c[@skey='#parSkey#']/../..".
                arrSpecificConvertedRef(i) = arrSpecificConvertedRef(i) & "[@skey='#parSkey#']"
                strSpecificConvertedRef = Join(arrSpecificConvertedRef, "/")
                Exit For
            End If
            objSegmDeterminingSource = objSegmDeterminingSource.parentNode
        Next
        Return strSpecificConvertedRef

    End Function


    Private Function GetSpecSourceRef()
        Dim objSegmDeterminingSource As IXMLDOMElement
        objSegmDeterminingSource = mobjSegmElm.selectSingleNode(mobjSegmElm.getAttribute("xsource-way"))
        GetSpecSourceRef = rXdU.GetSegmentReferenceInDocument(objSegmDeterminingSource)
        ' Climbs from the source node itself, so a repeatable source node gets the predicate at
        ' the end of its own reference.
        Do Until rXdU.IsSegmentRepeatable(objSegmDeterminingSource)
            objSegmDeterminingSource = objSegmDeterminingSource.parentNode
        Loop
        Dim strRepSegRef As String = rXdU.GetSegmentReferenceInDocument(objSegmDeterminingSource)
        ' Relies on the repeatable node's reference being a prefix of the source reference:
        ' "/a/b/c" with repeatable "/a/b" gives "/a/b[@skey='#skey#']/c".
        GetSpecSourceRef = Left(GetSpecSourceRef, Len(strRepSegRef)) & "[@skey='#skey#']" & Mid(GetSpecSourceRef, Len(strRepSegRef) + 1)
    End Function
    ''' <summary>
    ''' Maps a source mechanism to a one-character mark: initial gives "*", foreign gives "~",
    ''' anything else gives "".
    ''' </summary>
    Private Function CreateSrcMechTypeMark(Optional ByRef strSrcMechanism As String = "") As String
        ' When empty, the mechanism is taken from the text of Source before ":" and, being ByRef,
        ' written back to the caller's variable; "foreign:x" gives "~".
        If strSrcMechanism = "" Then strSrcMechanism = rpU.SubstrBefore(Source, ":")
        If strSrcMechanism = "initial" Then
            CreateSrcMechTypeMark = "*"
        ElseIf strSrcMechanism = "foreign" Then
            CreateSrcMechTypeMark = "~"
        Else
            CreateSrcMechTypeMark = ""
        End If

    End Function

    ''' <summary>
    ''' Adds this segment and, recursively, its named child segments to the menu tree; documents
    ''' fill the given menu, areas open a submenu, elements add items, other types add nothing.
    ''' </summary>
    Public Sub ReflectInMenus(ByRef objParentMenu As CblvCrpMenu, ByRef strParentLabelWays As String(), ByRef strParentShortWay As String, ByRef blnForMenus As Boolean, ByRef objRole As CblvCrpSingleRole)

        Dim strShortWayHere As String, objItemMenu As CblvCrpMenu
        Dim odlSubSegmsNodes As IXMLDOMNodeList, objSegementNode As IXMLDOMElement
        Dim objSubSegm As CblvCrpXDSSegment, arrSubParLabels() As String
        Dim i As Long

        ' Missing inputs at the top call are replaced by an empty short way and one empty label
        ' per language, also in the caller's ByRef variables.
        If IsNothing(strParentShortWay) Then strParentShortWay = ""
        If strParentLabelWays Is Nothing Then strParentLabelWays = GetInitEmptyStrArrayByLangs()
        If Not mblnWasSet Then Exit Sub
        If AppearIf = "~kwinput" Then Exit Sub
        ' Short ways chain with "_": parent "doc_a" and short "b" give "doc_a_b"; at the top only
        ' "b".
        strShortWayHere = strParentShortWay & IIf(strParentShortWay = "", "", "_") & GetPropertyValue("short")
        If SegmentType = "document" Or SegmentType = "area" Then
            If SegmentType = "area" Then
                objItemMenu = New CblvCrpMenu
                objItemMenu.SetSubMenuIn(objParentMenu, Short_Renamed)
                CompleteSubItem(objItemMenu.MenuElement, "", strShortWayHere, strParentLabelWays, False, Nothing, "", "")
                ' The pdk item is built from the segment element's grandparent node.
                MakePdkMenuItem(objItemMenu, mobjSegmElm.parentNode.parentNode)
                CreatePossibleForeignItemInMenu(objItemMenu)
                If Repeatable Then
                    MakePskMenuItemArea(objItemMenu, strParentLabelWays)
                End If
                If IsSegmPsdSelectNode(Nothing) Then MakeDeletedMenuItemPsdArea(objItemMenu, strParentLabelWays)
                odlSubSegmsNodes = mobjSegmElm.selectNodes("*[@name]")
            Else
                ' A document adds its children straight into the given menu and stamps its own
                ' header properties on that menu DOM's root.
                objItemMenu = objParentMenu
                odlSubSegmsNodes = mobjSegmElm.selectNodes("content/*[@name]")
                With objItemMenu.OwnerDOM.documentElement
                    .setAttribute("header-icon", GetPropertyValue("icon"))
                    .setAttribute("header-label", GetPropertyValue("label"))
                    .setAttribute("header-descr", GetPropertyValue("descr"))
                    .setAttribute("header-view-of", GetPropertyValue("view-of"))
                    .setAttribute("header-pseudo", GetPropertyValue("pseudo"))
                    .setAttribute("header-id", GetPropertyValue("id"))
                    .setAttribute("header-short", Short_Renamed)
                End With
            End If
            ' One child segment object is reused, reloaded by SetContent for each child node.
            objSubSegm = New CblvCrpXDSSegment
            For Each objSegementNode In odlSubSegmsNodes
                objSubSegm.SetContent(objSegementNode)
                ' The labels passed down are this segment's own LabelsForTable appended to the
                ' parent paths; both arrays are indexed by language and must have the same length.
                arrSubParLabels = LabelsForTable
                For i = 0 To UBound(arrSubParLabels)
                    ' The separator is a soft hyphen between spaces when this segment is
                    ' repeatable, otherwise " - "; an empty parent label gets no separator, so
                    ' "Orders" and "Line" give "Orders - Line".
                    arrSubParLabels(i) = strParentLabelWays(i) & IIf(strParentLabelWays(i) = "", "", IIf(Repeatable, " " & ChrW(173) & " ", " - ")) & arrSubParLabels(i)
                Next i
                objSubSegm.ReflectInMenus(objItemMenu, arrSubParLabels, strShortWayHere, blnForMenus, objRole)
            Next
            ' Documents add their descend-option items and the own-join and query-part submenus
            ' only after all child segments.
            If SegmentType = "document" Then
                InsertDescendOptionItems(objItemMenu, objRole)
                InsertOwnJnOptionItems(objItemMenu, objRole)
                InsertQryPartItems(objItemMenu, objRole)
            End If
            ' A foreign-key list is added only for an x_common segment placed directly under
            ' content.
            If Name = "x_common" And mobjSegmElm.parentNode.nodeName = "content" Then
                CreatePossibleForgnKeyListInMenu(objItemMenu)
            End If
        ElseIf SegmentType = "element" Then
            CreateItemInMenu(objParentMenu, "", strShortWayHere, strParentLabelWays, False, Nothing, "", "")
            CreatePossibleForeignItemInMenu(objParentMenu)
            CreatePossibleAuthorItemInMenu(objParentMenu)
        End If

    End Sub

    ''' <summary>
    ''' Adds an own-joins submenu with id "__ojns_" to the main menu, labelled per document language
    ''' and marked as an available special-group menu with no items of its own.
    ''' </summary>
    Private Sub InsertOwnJnOptionItems(ByRef objMainMenu As CblvCrpMenu, ByRef objRole As CblvCrpSingleRole)
        Dim objOwnJnOptItemsMnu As New CblvCrpMenu, objLangNd As IXMLDOMElement

        objOwnJnOptItemsMnu.SetSubMenuIn(objMainMenu, "__ojns_")
        objOwnJnOptItemsMnu.MenuElement.setAttribute("label", rpLang("CblvCrpXDSSegment", 6, 11, 1, True, "", False))
        For Each objLangNd In OwnerDocLangNodes
            rXdU.SetLangProperty(objOwnJnOptItemsMnu.MenuElement, objLangNd.getAttribute("code"), "label", rpLang("CblvCrpXDSSegment", 6, 11, 1, True, objLangNd.getAttribute("code"), False), False)
        Next

        objOwnJnOptItemsMnu.MenuElement.setAttribute("separ-path", "")
        objOwnJnOptItemsMnu.MenuElement.setAttribute("menu", "__own_joins")
        objOwnJnOptItemsMnu.MenuElement.setAttribute("menu-group", "special")
        objOwnJnOptItemsMnu.MenuElement.setAttribute("available", "true")
        objOwnJnOptItemsMnu.MenuElement.setAttribute("type", "menu")
    End Sub

    ''' <summary>
    ''' Adds a query-parts submenu with id "__qParts_", built the same way as the own-joins submenu
    ''' but with its own label text and menu value "__qry_parts".
    ''' </summary>
    Private Sub InsertQryPartItems(ByRef objMainMenu As CblvCrpMenu, ByRef objRole As CblvCrpSingleRole)
        Dim objQryPartsMnu As New CblvCrpMenu, objLangNd As IXMLDOMElement

        objQryPartsMnu.SetSubMenuIn(objMainMenu, "__qParts_")
        objQryPartsMnu.MenuElement.setAttribute("label", rpLang("CblvCrpXDSSegment", 6, 7, 1, True, "", False))
        For Each objLangNd In OwnerDocLangNodes
            rXdU.SetLangProperty(objQryPartsMnu.MenuElement, objLangNd.getAttribute("code"), "label", rpLang("CblvCrpXDSSegment", 6, 7, 1, True, objLangNd.getAttribute("code"), False), False)
        Next

        objQryPartsMnu.MenuElement.setAttribute("separ-path", "")
        objQryPartsMnu.MenuElement.setAttribute("menu", "__qry_parts")
        objQryPartsMnu.MenuElement.setAttribute("menu-group", "special")
        objQryPartsMnu.MenuElement.setAttribute("available", "true")
        objQryPartsMnu.MenuElement.setAttribute("type", "menu")
    End Sub

End Class
