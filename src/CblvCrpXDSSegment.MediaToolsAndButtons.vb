' Builds XSLT template fragments that render a segment's media preview and its toolbar buttons, by
' appending elements through rpU under a parent element the caller passes in. Attribute values use
' XSLT attribute value templates such as {$gNoP} or {.}, so URLs, sizes and image names are only
' filled in at transform time. Click, hover and focus handlers are inline script strings that call
' udoc.driv functions or onPgBtOver/onPgBtOut. InsertVidElems reuses AddOneImgTool for its tool
' buttons, and the other methods read the shared segment state (SegmentLevel, Source, Id,
' mobjSegmElm and the Has…Button flags) to decide what to emit. Option Compare Text makes string
' tests such as FTypePart1 <> "0" and Left(Source, 7) = "foreign" ignore case.
Option Compare Text

Imports MSXML2

Partial Class CblvCrpXDSSegment

    ''' <summary>
    ''' Emits a line break and then a one-row table: one cell holds the preview chosen by XSLT
    ''' branches, and a second cell holds the tool buttons. The video and buttons carry name
    ''' attributes, and the table's single onclick handler passes event.srcElement.name to imgChng,
    ''' so the clicked element's name selects the action.
    ''' </summary>
    Private Sub InsertVidElems(ByRef objParElm As IXMLDOMElement)
        Dim objImgNd As IXMLDOMElement
        Dim objVidNd As IXMLDOMElement

        With rpU
            .InsertElm(objParElm, "br", False, Nothing, "", False)
            objVidNd = .InsertElm(objParElm, "table", False, Nothing, "", False)
            objVidNd.setAttribute("class", "imgtab")
            objVidNd.setAttribute("onclick", "udoc.driv.imgChng(this, event.srcElement.name)")
            objVidNd = .InsertElm(objVidNd, "tbody", False, Nothing, "", False)
            Dim objTrElm As IXMLDOMElement = .InsertElm(objVidNd, "tr", False, Nothing, "", False)
            Dim objTdElm As IXMLDOMElement = .InsertElm(objTrElm, "td", False, Nothing, "", False)
            ' The choose/when helper returns a node inside the branch container, and parentNode
            ' climbs to that container. Its firstChild is the branch for an empty value (".=''"),
            ' and later branches are added to or read from the same container.
            Dim objElmTempl As IXMLDOMElement = .InsertXSLChooseAndWhen(objTdElm, ".=''", True, False, "", "").parentNode

            With objElmTempl
                ''---- IF NO VALUE
                objImgNd = rpU.InsertElm(.firstChild, "div", False, Nothing, "", False)
                ' The placeholder is named "load", so a click on the empty preview sends "load" to
                ' imgChng, the same as the load button.
                objImgNd.text = rpLang("CblvCrpXDSSegment", 3, 12, 1, True, "", False)
                objImgNd.setAttribute("class", "noimag")
                objImgNd.setAttribute("name", "load")

                ''---- IF VALUE EXISTS
                objVidNd = rpU.InsertElm(rpU.InsertXSLWhen(objElmTempl, "@source[.!='']", False), "video", False, Nothing, "", False)
                objVidNd.setAttribute("src", "/{.}?{@source}~session={$sessionId}")
                objVidNd.setAttribute("name", "prew")
                objVidNd.setAttribute("alt", "{.}")
                ' A size of "0" leaves the attribute off, so the browser uses the video's own
                ' width or height.
                If FTypePart1 <> "0" Then objVidNd.setAttribute("width", FTypePart1)
                If FTypePart2 <> "0" Then objVidNd.setAttribute("height", FTypePart2)
                ' The dadKey variable is filled from the getDadKey template in the container's
                ' last child, and the video placed there uses it in its URL.
                rpU.InsertXSLCallTemplate(rpU.InsertXSLVariable(.lastChild, "dadKey", "", False, False), "getDadKey", "", "", "", "", False, False, False)
                objVidNd = rpU.InsertElm(.lastChild, "video", False, Nothing, "", False)
                ' With OwnDbDocName "doc", DADId "7" and DADFieldId "3", the value is
                ' "/{.}?type=doc~key={$dKeyNo}~arrayid=7{$dadKey}~fieldid=3~session={$sessionId}",
                ' and the remaining braces are resolved per node by XSLT.
                objVidNd.setAttribute("src", "/{.}?type=" & OwnDbDocName & "~key={$dKeyNo}~arrayid=" & DADId & "{$dadKey}" & "~fieldid=" & DADFieldId & "~session={$sessionId}")
                objVidNd.setAttribute("name", "prew")
                objVidNd.setAttribute("alt", "{.}")
                If FTypePart1 <> "0" Then objVidNd.setAttribute("width", FTypePart1)
                If FTypePart2 <> "0" Then objVidNd.setAttribute("height", FTypePart2)

                ''---- INSERT BUTTONS
                objImgNd = rpU.InsertElm(objTrElm, "TD", False, Nothing, "", False)
                objImgNd.setAttribute("style", "vertical-align: top")
                ' Only "load" and "cler" pass True for blnTab, so only those two are reachable
                ' with the Tab key.
                AddOneImgTool(objImgNd, "load", True, "filesystem.png", rpLang("CblvCrpXDSSegment", 4, 1, 1, True, "", False))
                AddOneImgTool(objImgNd, "book", False, "img-book.png", rpLang("CblvCrpXDSSegment", 4, 2, 1, True, "", False))
                AddOneImgTool(objImgNd, "getb", False, "book-img.png", rpLang("CblvCrpXDSSegment", 4, 3, 1, True, "", False))
                AddOneImgTool(objImgNd, "prew", False, "preview.png", rpLang("CblvCrpXDSSegment", 4, 4, 1, True, "", False))
                AddOneImgTool(objImgNd, "cler", True, "clear.png", rpLang("CblvCrpXDSSegment", 4, 5, 1, True, "", False))
            End With
        End With
    End Sub

    ''' <summary>
    ''' Wraps one icon button in a div, or in a span when blnInSpan is set so that it stays inline.
    ''' No ByRef argument is reassigned here.
    ''' </summary>
    Private Sub AddOneImgTool(ByRef objTdElm As IXMLDOMElement, ByRef strName As String, ByRef blnTab As Boolean, ByRef strIcon As String, ByRef strTitle As String, Optional ByRef blnInSpan As Boolean = False)
        Dim objBtnElm As IXMLDOMElement
        Dim objImgElm As IXMLDOMElement

        With rpU
            objBtnElm = .InsertElm(objTdElm, IIf(blnInSpan, "span", "div"), False, Nothing, "", False)
            objBtnElm = .InsertElm(objBtnElm, "button", False, Nothing, "", False)
            With objBtnElm
                ' Arithmetic binds tighter than &, so SegmentLevel 3 gives the class "backCnt2".
                .setAttribute("class", "pagebutton backCnt" & SegmentLevel - 1)
                .setAttribute("style", "height:22px")
                .setAttribute("title", strTitle)
                .setAttribute("name", strName)
                .setAttribute("onmouseover", "onPgBtOver(this)")
                .setAttribute("onmouseout", "onPgBtOut(this)")
                ' Buttons that are not tabbable get tabindex -1. Tabbable ones reuse the hover
                ' handlers on focus and blur, so keyboard focus looks the same as mouse hover.
                If blnTab = False Then
                    .setAttribute("tabindex", "-1")
                Else
                    .setAttribute("onfocus", "onPgBtOver(this)")
                    .setAttribute("onblur", "onPgBtOut(this)")
                End If
            End With
            objImgElm = rpU.InsertElm(objBtnElm, "img", False, Nothing, "", False)
            objImgElm.setAttribute("src", "/images{$gNoP}/" & strIcon)
            objImgElm.setAttribute("style", "width:16px;height:16px;")
            objImgElm.setAttribute("alt", strTitle)
        End With
    End Sub

    ''' <summary>
    ''' Emits a calculation button sized by $cntWidth. The xsl:if drops it entirely when that width
    ''' is 0.
    ''' </summary>
    Private Sub InsertElmCntButton(ByRef objParNd As MSXML2.IXMLDOMElement)
        Dim objBtnElm As MSXML2.IXMLDOMElement
        Dim objImgElm As MSXML2.IXMLDOMElement
        Dim objCntElm As MSXML2.IXMLDOMElement
        objCntElm = rpU.InsertXSLIf(objParNd, "$cntWidth != 0", False, Nothing)

        objBtnElm = rpU.InsertElm(objCntElm, "button", False, Nothing, "", False)
        With objBtnElm
            .setAttribute("onclick", "udoc.driv.recntElm(this)")
            .setAttribute("style", "display:inline; width:{$cntWidth}px; text-align:center;margin:0px;padding0px;")
            ' The tooltip is the localized prefix followed directly by the segment's Label.
            .setAttribute("title", rpLang("CblvCrpXDSSegment", 4, 6, 1, True, "", False) & Label)
            .setAttribute("class", "pagebutton backCnt" & SegmentLevel - 1)
            .setAttribute("tabindex", "-1")
            .setAttribute("hideFocus", "")

            objImgElm = rpU.InsertElm(objBtnElm, "img", False, Nothing, "", False)
            objImgElm.setAttribute("src", "/images{$gNoP}/calc-16.png")
            objImgElm.setAttribute("style", "width:16px; height:16px;vertical-align:bottom;")

            ' These handlers replace the whole class attribute with "pagebutton_s" or "pagebutton"
            ' instead of calling onPgBtOver/onPgBtOut, so the backCnt class set above is gone
            ' after the first hover.
            .setAttribute("onmouseover", "this.className='pagebutton_s'")
            .setAttribute("onmouseout", "this.className='pagebutton'")
        End With
    End Sub

    Private Sub InsertActButtons(ByRef objParNd As MSXML2.IXMLDOMElement)
        ' Only action children whose trigger is 'button' get a button. With no matches, the loop
        ' emits nothing.
        Dim objElmActnList As MSXML2.IXMLDOMNodeList = mobjSegmElm.selectNodes("action[@trigger='button']")
        Dim objElmAction As MSXML2.IXMLDOMElement
        Dim objBtnElm As MSXML2.IXMLDOMElement
        Dim objImgElm As MSXML2.IXMLDOMElement

        For Each objElmAction In objElmActnList
            objBtnElm = rpU.InsertElm(objParNd, "button", False, Nothing, "", False)
            With objBtnElm
                .setAttribute("title", rpLang("CblvCrpXDSSegment", 4, 7, 1, True, "", False) & rpU.GetAttribute(objElmAction, "descr"))
                ' The action's file-name is placed inside single quotes as runActn's first
                ' argument, and this.parentNode hands the button's container to the script.
                .setAttribute("onclick", "udoc.driv.runActn('" & rpU.GetAttribute(objElmAction, "file-name") & "', this.parentNode)")
                .setAttribute("onmouseover", "onPgBtOver(this)")
                .setAttribute("onmouseout", "onPgBtOut(this)")
                .setAttribute("style", "height:22px;")
                .setAttribute("class", "pagebutton backCnt" & SegmentLevel - 1)
                objImgElm = rpU.InsertElm(objBtnElm, "img", False, Nothing, "", False)
                objImgElm.setAttribute("src", "/images{$gNoP}/action.png")
                objImgElm.setAttribute("style", "width:16px; height:16px;vertical-align:bottom;")
                objImgElm = rpU.InsertElm(objBtnElm, "span", False, Nothing, "", False)
                ' The leading space separates the label text from the icon.
                objImgElm.text = " " & rpU.GetAttribute(objElmAction, "label")
            End With
        Next
    End Sub

    Private Sub InsertSelSpNdButts(ByRef objParNd As IXMLDOMElement)
        Dim objBtnElm As IXMLDOMElement
        Dim objImgElm As IXMLDOMElement
        Dim objParElm As IXMLDOMElement
        Dim strSource As String = ""

        ' Both the select and the open buttons read $selMark, so the variable is declared once
        ' whenever either of them is present.
        If HasSelectButton Or HasOpenButton Then rpU.InsertXSLCallTemplate(rpU.InsertXSLVariable(objParNd, "selMark", "", False, False), "GetSelMark", "", "", "", "", False, False, False)

        If HasSelectButton Then
            objImgElm = rpU.InsertElm(objParNd, "span", False, Nothing, "", False)
            objImgElm.setAttribute("style", "width:16px")
            objImgElm.setAttribute("id", "fl_" & HReadShtBrn)

            ' The filter icon appears only when the node carries @sel-flt. Its tooltip shows
            ' @flt-vals on a new line after the localized text.
            objBtnElm = rpU.InsertXSLIf(objImgElm, "@sel-flt", False, Nothing)
            With objBtnElm
                objImgElm = rpU.InsertElm(objBtnElm, "img", False, Nothing, "", False)
                objImgElm.setAttribute("src", "/images{$gNoP}/filter.png")
                objImgElm.setAttribute("style", "vertical-align: bottom; width:16px; height: 16px;")
                ' In a no-table area the extra .parentElement makes the handler receive the same
                ' container level it gets in a table layout; the button handlers below follow the
                ' same rule.
                objImgElm.setAttribute("onclick", "udoc.driv.clearFlt(this.parentElement" & IIf(IsItNoTableArea, ".parentElement", "") & ")")
                objImgElm.setAttribute("title", rpLang("CblvCrpXDSSegment", 4, 12, 1, True, "", False) & vbCrLf & "{@flt-vals}")
                objImgElm.setAttribute("alt", "")
            End With

            objBtnElm = rpU.InsertElm(objParNd, "button", False, Nothing, "", False)
            With objBtnElm
                .setAttribute("class", "pagebutton backCnt" & SegmentLevel - 1)
                ' Selection starts on mousedown, and onclick only stops the event from bubbling,
                ' so parent click handlers such as imgChng do not also run.
                .setAttribute("onmousedown", "udoc.driv.selFrgn(this" & IIf(IsItNoTableArea, ".parentElement", "") & ", false, true)")
                .setAttribute("onclick", "event.cancelBubble = true;")
                ' The label comes from the label child of the definition element that GetDocDefElm
                ' returns for SubstrBetween(Source, ":").
                .setAttribute("title", rpLang("CblvCrpXDSSegment", 5, 1, 1, True, "", False) & rpU.GetChildNdText(GetDocDefElm(rpU.SubstrBetween(Source, ":")), "label") & rpLang("CblvCrpXDSSegment", 5, 1, 2, True, "", False))
                .setAttribute("onmouseover", "onPgBtOver(this)")
                .setAttribute("onmouseout", "onPgBtOut(this)")
                .setAttribute("style", "width:85px")
                .setAttribute("tabindex", "-1")
                InsertProposalDisblAttr(objBtnElm, "", "")
                rpU.AppendTxtNd(objBtnElm, rpLang("CblvCrpXDSSegment", 5, 2, 1, True, "", False))
                ' The marker is emitted only outside $fAgMode. Its image name follows $selMark:
                ' for example, 'key' gives selnd-key.png.
                objParElm = rpU.InsertXSLIf(objBtnElm, "not($fAgMode)", False, Nothing)
                objImgElm = rpU.InsertElm(objParElm, "SPAN", False, Nothing, "", False)
                With objImgElm
                    .setAttribute("class", "c_mark")
                    ' srcConnMenu is true only while the pointer is over the marker, which lets
                    ' script tell a marker click from a plain button click.
                    .setAttribute("onmouseover", "srcConnMenu=true")
                    .setAttribute("onmouseout", "srcConnMenu=false")
                End With
                rpU.AppendTxtNd(objImgElm, " ")
                objImgElm = rpU.InsertElm(objImgElm, "img", False, Nothing, "", False)
                objImgElm.setAttribute("src", "/images{$gNoP}/selnd-{$selMark}.png")
                objImgElm.setAttribute("alt", rpLang("CblvCrpXDSSegment", 5, 3, 1, True, "", False))
                objImgElm.setAttribute("style", "{$imgSt16}")
            End With
        End If

        If HasOpenButton Then
            ' The whole open button sits inside not($fAgMode), unlike the select button, where
            ' only the marker is conditional.
            objBtnElm = rpU.InsertElm(rpU.InsertXSLIf(objParNd, "not($fAgMode)", False, Nothing), "button", False, Nothing, "", False)
            Dim strLabel As String = rpU.GetChildNdText(GetDocDefElm(rpU.SubstrBetween(Source, ":")), "label")

            With objBtnElm
                .setAttribute("class", "pagebutton backCnt" & SegmentLevel - 1)
                .setAttribute("onclick", "udoc.driv.editSrc(this" & IIf(IsItNoTableArea, ".parentElement", "") & ")")
                .setAttribute("title", rpLang("CblvCrpXDSSegment", 5, 4, 1, True, "", False) & strLabel & "' (zkratka: F8).")
                .setAttribute("onmouseover", "onPgBtOver(this)")
                .setAttribute("onmouseout", "onPgBtOut(this)")
                .setAttribute("style", "width:75px")
                .setAttribute("tabindex", "-1")
            End With
            ' Unlike the calls for the select and specify buttons, this one passes an extra
            ' condition on $selMark.
            InsertProposalDisblAttr(objBtnElm, "", " and $selMark!='key'")

            ' This branch and the one below test $selMark='key' and its negation, so exactly one
            ' caption and icon pair renders inside the button.
            objParElm = rpU.InsertXSLIf(objBtnElm, "$selMark='key'", False, Nothing)
            objParElm.text = rpLang("CblvCrpXDSSegment", 5, 5, 1, True, "", False)
            objImgElm = rpU.InsertElm(objParElm, "IMG", False, Nothing, "", False)
            With objImgElm
                .setAttribute("src", "/images{$gNoP}/form-o.png")
                .setAttribute("style", "vertical-align: bottom; width:16px; height: 16px;")
                ' genFrm is set only while the pointer is over this icon, which tells the click
                ' handler that the icon, not the button body, was pressed.
                .setAttribute("onmouseover", "udoc.driv.genFrm=true")
                .setAttribute("onmouseout", "udoc.driv.genFrm=false")
                .setAttribute("title", rpLang("CblvCrpXDSSegment", 5, 6, 1, True, "", False) & strLabel & "'.")
            End With

            objParElm = rpU.InsertXSLIf(objBtnElm, "$selMark!='key'", False, Nothing)
            objParElm.text = rpLang("CblvCrpXDSSegment", 5, 7, 1, True, "", False)
            objImgElm = rpU.InsertElm(objParElm, "IMG", False, Nothing, "", False)
            With objImgElm
                .setAttribute("src", "/images{$gNoP}/newdoc.png")
                .setAttribute("style", "vertical-align: bottom; width:16px; height: 16px;")
            End With
        End If

        If HasSpecifyButton Then
            objBtnElm = rpU.InsertElm(objParNd, "button", False, Nothing, "", False)
            With objBtnElm
                .setAttribute("class", "pagebutton backCnt" & SegmentLevel - 1)
                .setAttribute("onmousedown", "udoc.driv.spcFrgn(this" & IIf(IsItNoTableArea, ".parentElement", "") & ", true)")
                ' The label is read from the node that the path stored in the segment's
                ' xsource-way attribute selects, followed by "/@label".
                .setAttribute("title", rpLang("CblvCrpXDSSegment", 5, 8, 1, True, "", False) & mobjSegmElm.selectSingleNode(mobjSegmElm.getAttribute("xsource-way") & "/@label").text & rpLang("CblvCrpXDSSegment", 5, 8, 2, True, "", False))
                .setAttribute("onmouseover", "onPgBtOver(this)")
                .setAttribute("onmouseout", "onPgBtOut(this)")
                .setAttribute("style", "width:77px")
                .setAttribute("tabindex", "-1")
                InsertProposalDisblAttr(objBtnElm, "", "")
                rpU.AppendTxtNd(objBtnElm, rpLang("CblvCrpXDSSegment", 5, 9, 1, True, "", False))
                ' Because of Option Compare Text, a Source beginning "Foreign" also matches; when
                ' Source is shorter than 7 characters, Left returns all of it and the test fails.
                If Left(Source, 7) = "foreign" Then rpU.InsertXSLCallTemplate(objBtnElm, "GetSpcMark", "", "", "", "", False, False, False)
            End With
        End If
    End Sub

    Private Sub AddSgmActionsButtons(ByRef objParNd As MSXML2.IXMLDOMElement)
        Dim objElm As IXMLDOMElement

        ' The run menu appears only when $runPoints holds this segment's token framed by pipes.
        ' With Id "12", "|5-by-menu|12-by-menu|" matches, but "|112-by-menu|" does not, because
        ' the leading pipe is part of the search.
        objElm = rpU.InsertXSLIf(objParNd, "$runPoints != '' and contains($runPoints,'|" & Id & "-by-menu|')", False, Nothing)
        rpU.InsertXSLCallTemplate(objElm, "showRunMenu", "", "", "", "", False, False, False)
    End Sub

End Class
