' Generates the XSL markup that renders a repeating segment in read view. Everything is emitted
' under the appear-if node for the parent element. It first declares the firstPSN and repCNT
' variables, suffixed with Short_Renamed. For table-face areas it then writes a header row whose
' pixel width is accumulated heading by heading. After that come an xsl:apply-templates over the
' visible window of non-deleted repeats and a footer with the insert button, the roll buttons
' built by AddRollButton, and the repeat count. The footer tests and the apply-templates select
' refer to the suffixed variables, so those declarations must come first in the same scope.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvCrpXDSSegment

    ''' <summary>
    ''' Returns the apply-templates element so the caller can add parameters to it. blnOnReptBrnch
    ''' decides two things: whether ids use the {$segBrn} attribute value template (resolved per
    ''' branch at transform time) or the fixed HReadShtBrnNoSkey, and whether parBrn or parCall is
    ''' passed. strParentEditIf only feeds the insert button's disable attribute.
    ''' </summary>
    Private Function AddParReadCallForRep(ByRef objParACElm As MSXML2.IXMLDOMElement, ByRef blnOnReptBrnch As Boolean, ByRef strParentEditIf As String) As MSXML2.IXMLDOMElement
        Dim objElmList As MSXML2.IXMLDOMNodeList
        Dim objAPElm As MSXML2.IXMLDOMElement
        Dim objChildElm As MSXML2.IXMLDOMElement
        Dim objCaptionElm As MSXML2.IXMLDOMElement
        Dim objDiv As MSXML2.IXMLDOMElement
        Dim objInsBtn As MSXML2.IXMLDOMElement
        Dim objLabelElm As MSXML2.IXMLDOMElement
        Dim intAppCol As Short
        Dim intColSpanFromLeft As Short
        Dim intTotalHeadWidth As Short
        Dim intOpenCntlWidth As Short
        Dim intSpecCntlWidth As Short
        Dim intLiteralWidth As Short
        Dim intFieldWidth As Short
        Dim objIcon As MSXML2.IXMLDOMElement
        Dim objOwnerDoc As DOMDocument60
        Dim objApplyTemplates As MSXML2.IXMLDOMElement
        Dim objAppWidthDiv As MSXML2.IXMLDOMElement
        ' Five slots that GetFieldWidth fills; they are cleared before every call, so no values
        ' carry over from the previous heading.
        Dim objDimAttributes(4) As String
        Dim objTextDiv As MSXML2.IXMLDOMElement
        Dim objChildDiv As MSXML2.IXMLDOMElement

        Dim strInsBtnText As String
        Dim strIndexColumn As String
        ' This value is pasted as literal text into XPath expressions below, so it has to be a
        ' numeric string for the selects and tests to work.
        Dim strMaxRptDspNo As String = ""
        Dim strSrcMechType As String


        Dim intSeqNo As Short
        Dim intAttrNo As Short
        Dim strLgCaption As String
        Dim objXslWhenElm As MSXML2.IXMLDOMElement

        objOwnerDoc = objParACElm.ownerDocument

        ' Put the element max. repeat display no. in variable.
        strMaxRptDspNo = GetRepeatVisibleMax()

        ' objXslWhenElm holds the container for all following output. Further down it is reused
        ' for the footer's xsl:if nodes.
        objXslWhenElm = InsertAproposAppearIfNode(objParACElm, True, False, False)


        ' concat('0', ...) makes a missing or empty @fix attribute evaluate to 0, so firstPSN is
        ' 1. A value of "20" becomes "020", which is 20, giving a firstPSN of 21.
        RpTransfer.rpU.InsertXSLVariable(objXslWhenElm, "firstPSN" & Short_Renamed, "1 + number(concat('0',@fix-" & Name & "))", False, False)
        ' repCNT counts only repeats not marked deleted='true', narrowed further by the same
        ' GetRepeatFilter predicate used in the apply-templates select, so the count and the
        ' displayed window agree.
        RpTransfer.rpU.InsertXSLVariable(objXslWhenElm, "repCNT" & Short_Renamed, "count(" & Name & "[not(@deleted) or @deleted!='true']" & GetRepeatFilter() & ")", False, False)

        ' The header row with column headings is produced only for table-face areas; the footer
        ' below is emitted in every case.
        If IsItTableFaceArea Then
            objDiv = RpTransfer.rpU.InsertElm(objXslWhenElm, "div", False, Nothing, "", False)
            If blnOnReptBrnch Then
                objDiv.setAttribute("id", "rh_{$segBrn}_" & Short_Renamed)
            Else
                objDiv.setAttribute("id", "rh_" & HReadShtBrnNoSkey)
            End If
            objDiv.setAttribute("class", "tbArHd")
            objCaptionElm = RpTransfer.rpU.InsertElm(objDiv, "div", False, Nothing, "", False)
            objCaptionElm.setAttribute("class", "elblHd")
            objCaptionElm.setAttribute("style", "text-align:left; border-width: 0px")

            ' A table-face-caption word in RepeatBehaviour replaces the default caption. If that
            ' word exists but is empty, the caption cell stays empty. Otherwise a localized
            ' prefix, the label and ": " are written.
            If RpTransfer.rpU.ExistValueWord(RepeatBehaviour, "table-face-caption", False) Then

                strLgCaption = RpTransfer.rpU.GetWordValue(RepeatBehaviour, "table-face-caption", False)
                If strLgCaption <> "" Then
                    SetFormLangNodes("caption", "lg_" & Id & "_tbcpt", strLgCaption, True)

                    objLabelElm = RpTransfer.rpU.InsertElm(objCaptionElm, "b", False, Nothing, "", False)
                    AddLangRefsOrTexts(objLabelElm, "$lg_" & Id & "_tbcpt", strLgCaption)
                End If
            Else
                objCaptionElm.text = RpTransfer.rpLang("CblvCrpXDSSegment", 8, 5, 2, True, "", False)
                objLabelElm = RpTransfer.rpU.InsertElm(objCaptionElm, "b", False, Nothing, "", False)
                AddLangRefsOrTexts(objLabelElm, "$lg_" & Id & "_lbl", Label)
                RpTransfer.rpU.AppendTxtNd(objCaptionElm, ": ")
            End If
            ' The description is shown in parentheses only when it differs from the application's
            ' initial area description.
            If Descr <> RpTransfer.rpSettings.AppSettings.InitAreaDesc Then
                objChildElm = RpTransfer.rpU.InsertElm(objCaptionElm, "span", False, Nothing, "", False)
                RpTransfer.rpU.InsertElm(objChildElm, "xsl:text", False, Nothing, "", False).text = " ("
                AddLangRefsOrTexts(objChildElm, "$lg_" & Id & "_dsc", Descr)
                RpTransfer.rpU.InsertElm(objChildElm, "xsl:text", False, Nothing, "", False).text = ")"
                objChildElm.setAttribute("class", "tbFcDesc")
            End If
            ' Re-reads the header div, which is the caption's parent, so that the headings and the
            ' index column are appended beside the caption.
            objDiv = objCaptionElm.parentNode
            ' intAppCol is the running pixel width of the current header line, starting at 5.
            ' intColSpanFromLeft keeps the widest line seen so far. intSeqNo counts the headings
            ' actually laid out.
            intAppCol = 5
            intSeqNo = 0
            intColSpanFromLeft = 5
            ' Initialize the variable for the column to be added to the left of the & .. 
            strIndexColumn = IndexColumn
            intFieldWidth = GetIndexColWidth(strIndexColumn)
            ' A nonzero index-column width adds a leading heading span. Only "combine" and
            ' "position" get a bold localized title in it. Both widths then start at 5 plus that
            ' width, for example 35 for a 30 px column.
            If intFieldWidth <> 0 Then
                objChildElm = RpTransfer.rpU.InsertElm(objDiv, "span", False, Nothing, "", False)
                objChildElm.setAttribute("class", "elblHd")
                If strIndexColumn = "combine" Or strIndexColumn = "position" Then
                    RpTransfer.rpU.InsertElm(objChildElm, "b", False, Nothing, "", False).text = RpTransfer.rpLang("CblvCrpXDSSegment", 8, 3, 2, True, "", False)
                    RpTransfer.rpU.SetAttrib(objChildElm.lastChild, "class", "tabRptOdrHd")
                End If
                objChildElm.setAttribute("style", "width: " & intFieldWidth & "px; border-width: 0px")
                intAppCol = 5 + intFieldWidth
                intColSpanFromLeft = 5 + intFieldWidth
            End If
            ' Elements whose appear-if is ~kwnone or ~kwoutput get no heading.
            objElmList = mobjSegmElm.selectNodes("element[not(@appear-if[.='~kwnone' or .='~kwoutput'])]")
            For Each objAPElm In objElmList

                ' Elements with a hidden label style are skipped entirely and do not advance
                ' intSeqNo.
                If LCase(RpTransfer.rpU.GetAttribute(objAPElm, "style-of-label")) <> "hidden" Then
                    objChildDiv = objDiv
                    ' The heading may be wrapped in a conditional node for the element's
                    ' appear-if. Breaks and spans for this element go into that wrapper.
                    objChildDiv = InsertAproposAppearIfNodeForTbHd(objChildDiv, objAPElm)
                    ' A left break before any heading except the first closes the current line: an
                    ' element with appear-if adds 24 px first, the widest width is updated, and a
                    ' new line starts at 5 with a spacer under the index column. The soft hyphen
                    ' keeps the spacer span from being empty.
                    If HasSegmLeftBreak(objAPElm) And intSeqNo > 0 Then
                        If RpTransfer.rpU.GetAttribute(objAPElm, "appear-if") <> "" Then
                            intAppCol = intAppCol + 24
                        End If
                        If intColSpanFromLeft < intAppCol Then
                            intColSpanFromLeft = intAppCol
                        End If
                        intAppCol = 5
                        RpTransfer.rpU.InsertElm(objChildDiv, "br", False, Nothing, "", False)
                        If intFieldWidth > 0 Then
                            RpTransfer.rpU.InsertElm(objChildDiv, "span", False, Nothing, "", False).setAttribute("style", "width: " & intFieldWidth & "px;")
                            objChildDiv.lastChild.text = ChrW(173)
                            intAppCol = intAppCol + intFieldWidth
                        End If
                    End If
                    For intAttrNo = 0 To 4
                        objDimAttributes(intAttrNo) = ""
                    Next intAttrNo
                    intTotalHeadWidth = GetFieldWidth(objAPElm, objDimAttributes)
                    intOpenCntlWidth = 0
                    intLiteralWidth = 0
                    intSpecCntlWidth = 0
                    ' Control widths reserved in the heading: 75 for the open button and 101 for
                    ' the select button, and the select button only when the element is not
                    ' read-only. Hiding a button through source-behaviour removes its width.
                    If IsSegmSelectNode(objAPElm, False) Then
                        ' Select button.
                        If Not RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(objAPElm, "source-behaviour"), "open-button", False) = "hide" Then
                            intOpenCntlWidth = 75
                        End If
                        If Not RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(objAPElm, "source-behaviour"), "select-button", False) = "hide" And RpTransfer.rpU.GetAttribute(objAPElm, "access") <> "read-only" Then
                            intLiteralWidth = 101
                        End If
                    End If
                    ' The specify button reserves 79 px, again only when it is not hidden and the
                    ' element is not read-only.
                    If IsSegmSpecifNode(objAPElm) Then
                        ' Specify button.
                        If Not RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(objAPElm, "source-behaviour"), "specify-button", False) = "hide" And RpTransfer.rpU.GetAttribute(objAPElm, "access") <> "read-only" Then
                            intSpecCntlWidth = 79
                        End If
                    End If
                    intAppCol = intAppCol + intOpenCntlWidth + intLiteralWidth + intSpecCntlWidth + 1
                    ' With a field width of 120 and both the open and select buttons shown, the
                    ' heading span becomes 120+75+101 = 296 px wide.
                    intTotalHeadWidth = intTotalHeadWidth + intOpenCntlWidth + intLiteralWidth + intSpecCntlWidth
                    ' Lay out the head of the column.
                    objAppWidthDiv = RpTransfer.rpU.InsertElm(objChildDiv, "span", False, Nothing, "", False)
                    objAppWidthDiv.setAttribute("class", "elblHd")
                    objAppWidthDiv.setAttribute("style", "width: " & intTotalHeadWidth & "px")
                    ' getAttribute returns Null, seen here as DBNull, when the attribute is
                    ' absent. A present head-width-infl replaces the span width in the running
                    ' line width but not in the span's own style.
                    If IsDBNull(objAPElm.getAttribute("head-width-infl")) Then
                        intAppCol = intAppCol + intTotalHeadWidth
                    Else
                        intAppCol = intAppCol + RpTransfer.rpU.ConvertToInt(objAPElm.getAttribute("head-width-infl"))
                    End If
                    objIcon = RpTransfer.rpU.InsertElm(objAppWidthDiv, "img", False, Nothing, "", False)
                    objIcon.setAttribute("class", "elmIcn")
                    objIcon.setAttribute("src", "/icons{$gNoSf}/" & RpTransfer.rpU.GetAttribute(objAPElm, "icon"))
                    objIcon.setAttribute("style", "vertical-align: bottom; width:16px; height: 16px;")
                    objIcon.setAttribute("alt", "")
                    ' Checkbox-like f-types whose prefix is "chb" (matched case-insensitively
                    ' because of Option Compare Text) show only the icon and a soft hyphen instead
                    ' of the label text.
                    If Left(RpTransfer.rpU.GetAttribute(objAPElm, "f-type"), 3) <> "chb" Then
                        RpTransfer.rpU.AppendTxtNd(objAppWidthDiv, " " & RpTransfer.rpU.GetAttribute(objAPElm, "label"))
                    Else
                        RpTransfer.rpU.AppendTxtNd(objAppWidthDiv, ChrW(173))
                    End If
                    ' Check if the element originates from a static source, dynamic source, function block.
                    strSrcMechType = CreateSrcMechTypeMark(RpTransfer.rpU.SubstrBefore(RpTransfer.rpU.GetAttribute(objAPElm, "source"), ":"))
                    ' The part of the source attribute before ':' decides the marker. A non-empty
                    ' marker is written after the heading span and adds 5 px to the line.
                    If strSrcMechType <> "" Then
                        RpTransfer.rpU.AppendTxtNd(objChildDiv, strSrcMechType)
                        intAppCol = intAppCol + 5
                    End If

                    objAppWidthDiv.setAttribute("title", RpTransfer.rpU.GetAttribute(objAPElm, "label") & " (" & RpTransfer.rpU.GetAttribute(objAPElm, "descr") & ")")
                    objIcon.setAttribute("title", RpTransfer.rpU.GetAttribute(objAPElm, "label") & " (" & RpTransfer.rpU.GetAttribute(objAPElm, "descr") & ")")
                    intSeqNo = intSeqNo + 1
                    ' The closing widths are added only when intSeqNo reaches the full list
                    ' length. That happens only if every listed element was laid out. They are 24
                    ' px plus 106 for a select button, 80 for an open button and 82 for a specify
                    ' button.
                    If objElmList.length = intSeqNo Then
                        intAppCol = intAppCol + 24
                        If HasSelectButton Then
                            intAppCol = intAppCol + 85 + 16 + 5
                        End If
                        If HasOpenButton Then
                            intAppCol = intAppCol + 75 + 5
                        End If
                        If HasSpecifyButton Then
                            intAppCol = intAppCol + 77 + 5
                        End If
                    Else
                        ' A right break that is not on the last heading starts a new line the same
                        ' way as a left break, but without the 24 px appear-if allowance.
                        If HasSegmRightBreak(objAPElm) Then
                            If intColSpanFromLeft < intAppCol Then
                                intColSpanFromLeft = intAppCol
                            End If
                            intAppCol = 5
                            RpTransfer.rpU.InsertElm(objChildDiv, "br", False, Nothing, "", False)
                            If intFieldWidth > 0 Then
                                RpTransfer.rpU.InsertElm(objChildDiv, "span", False, Nothing, "", False).setAttribute("style", "width: " & intFieldWidth & "px;")
                                objChildDiv.lastChild.text = ChrW(173)
                                intAppCol = intAppCol + intFieldWidth
                            End If
                        End If
                    End If

                End If
            Next objAPElm

            ' Counts the last line, which no break has closed yet, before sizing the header.
            If intColSpanFromLeft < intAppCol Then
                intColSpanFromLeft = intAppCol
            End If

            ' The header gets the widest line plus 30 px; a widest line of 478 gives width:478px
            ' plus 30, so 508px.
            objDiv.setAttribute("style", "width:" & intColSpanFromLeft + 30 & "px;")

            ' Add the action buttons ...
            AddSgmActionsButtons(objDiv)
        End If

        ' Appended after the header so the rows render beneath it.
        objApplyTemplates = objXslWhenElm.appendChild(objOwnerDoc.createElement("xsl:apply-templates"))

        ' Selects positions firstPSN up to firstPSN+max-1 among the filtered repeats. With
        ' firstPSN 21 and a maximum of 10 that is positions 21 to 30.
        objApplyTemplates.setAttribute("select", Name & "[not(@deleted) or @deleted!='true']" & GetRepeatFilter() & "[position()>=$firstPSN" & Short_Renamed & " and position()<$firstPSN" & Short_Renamed & "+" & strMaxRptDspNo & "]")
        ' Nested repeat branches pass their branch value down; top-level calls pass parCall='yes'
        ' instead.
        If blnOnReptBrnch Then
            RpTransfer.rpU.InsertXSLWithParam(objApplyTemplates, "parBrn", "$segBrn", False, False)
        Else
            RpTransfer.rpU.InsertXSLWithParam(objApplyTemplates, "parCall", "'yes'", False, False)
        End If

        ' Start the div that renders the roll button, repeat count and repeat count description.
        objDiv = RpTransfer.rpU.InsertElm(objXslWhenElm, "div", False, Nothing, "", False)
        If blnOnReptBrnch Then
            objDiv.setAttribute("id", "rf_{$segBrn}_" & Short_Renamed)
        Else
            objDiv.setAttribute("id", "rf_" & HReadShtBrnNoSkey)
        End If

        objTextDiv = RpTransfer.rpU.InsertElm(objDiv, "img", False, Nothing, "", False)
        objTextDiv.setAttribute("src", "/images{$gNoP}/pixel.png")
        objTextDiv.setAttribute("width", "10")
        objTextDiv.setAttribute("height", "3")

        ' The 500 px spacer appears only when more repeats exist past the window. With firstPSN 1,
        ' max 10 and repCNT 12, 1+9-12 = -2, so it is shown.
        objXslWhenElm = RpTransfer.rpU.InsertXSLIf(objDiv, "($firstPSN" & Short_Renamed & " + (" & strMaxRptDspNo & "-1) - $repCNT" & Short_Renamed & ") < 0", False, Nothing)
        objTextDiv = RpTransfer.rpU.InsertElm(objXslWhenElm, "img", False, Nothing, "", False)
        objTextDiv.setAttribute("src", "/images{$gNoP}/1x3.bmp")
        objTextDiv.setAttribute("width", "500")
        objTextDiv.setAttribute("height", "3")

        RpTransfer.rpU.InsertElm(objDiv, "br", False, Nothing, "", False)

        ' The insert button is left out only when RepeatBehaviour sets noneinsertable to exactly
        ' "true". Its backCnt class follows the segment nesting level.
        If RpTransfer.rpU.GetWordValue(RepeatBehaviour, "noneinsertable", False) <> "true" Then
            objInsBtn = RpTransfer.rpU.InsertElm(objDiv, "button", False, Nothing, "", False)
            objInsBtn.setAttribute("class", "pagebutton addRptButton" & " backCnt" & CStr(SegmentLevel - 1))
            objInsBtn.setAttribute("onclick", "udoc.driv.addRept(this.parentElement, true)") ' true for inserting in the body-structure
            objInsBtn.setAttribute("title", RpTransfer.rpLang("CblvCrpXDSSegment", 1, 24, 1, True, "", False) & Label & RpTransfer.rpLang("CblvCrpXDSSegment", 1, 24, 2, True, "", False))
            objInsBtn.setAttribute("onmouseover", "onPgBtOver(this, true)")
            objInsBtn.setAttribute("onmouseout", "onPgBtOut(this, true)")
            objInsBtn.setAttribute("onfocus", "onPgBtOver(this, true)")
            objInsBtn.setAttribute("onblur", "onPgBtOut(this, true)")

            InsertEditIfRepeatFootDsblAtt(strParentEditIf, objInsBtn)

            strInsBtnText = RpTransfer.rpLang("CblvCrpXDSSegment", 2, 1, 1, True, "", False) & Label & "' " & IIf(AreaLabelBy <> "", RpTransfer.rpLang("CblvCrpXDSSegment", 2, 1, 2, True, "", False), "") & "(F7)"

            ' Unless bookmarks are disabled, the text sits in a 200 px span and a second span
            ' toggles udoc.driv.multiSel on hover and carries the insert-repeats icon. Otherwise
            ' the button holds plain text.
            If RpTransfer.rpU.GetWordValue(SourceBehaviour, "disable-bookmarks", False) <> "true" Then
                objChildElm = RpTransfer.rpU.InsertElm(objInsBtn, "span", False, Nothing, "", False)
                objChildElm.setAttribute("style", "width: 200px")
                objChildElm.text = strInsBtnText
                objChildElm = RpTransfer.rpU.InsertElm(objInsBtn, "span", False, Nothing, "", False)
                objChildElm.setAttribute("onmouseover", "udoc.driv.multiSel=true")
                objChildElm.setAttribute("onmouseout", "udoc.driv.multiSel=false")
                objChildElm.setAttribute("title", RpTransfer.rpLang("CblvCrpXDSSegment", 2, 2, 1, True, "", False))
                objChildElm.text = " | " & ChrW(173) & " "
                objIcon = RpTransfer.rpU.InsertElm(objChildElm.parentNode.lastChild, "img", False, Nothing, "", False)
                objIcon.setAttribute("src", "/images{$gNoP}/ins-repeats.png")
                objIcon.setAttribute("style", "vertical-align: bottom; width:16px; height: 16px;")
                objIcon.setAttribute("alt", "")
            Else
                RpTransfer.rpU.AppendTxtNd(objInsBtn, strInsBtnText)
            End If
        End If
        ' Roll buttons appear only when the window is not at the first repeat or when there are
        ' more repeats than fit in one window.
        objXslWhenElm = RpTransfer.rpU.InsertXSLIf(objDiv, "$firstPSN" & Short_Renamed & " > 1 or $repCNT" & Short_Renamed & " > " & strMaxRptDspNo, False, Nothing)

        ' Six buttons in display order: back 100, back one window, back 1, forward 1, forward one
        ' window, forward 100.
        AddRollButton(objXslWhenElm, "wingdings", "á", "100", True)
        AddRollButton(objXslWhenElm, "wingdings", "á", strMaxRptDspNo, True)
        AddRollButton(objXslWhenElm, "webdings", "5", "1", True)
        AddRollButton(objXslWhenElm, "webdings", "6", "1", False)
        AddRollButton(objXslWhenElm, "wingdings", "â", strMaxRptDspNo, False)
        AddRollButton(objXslWhenElm, "wingdings", "â", "100", False)

        ' The count span's id follows the same branch rule as the header and footer ids. Its title
        ' and text combine localized variables with repCNT at transform time.
        objChildDiv = RpTransfer.rpU.InsertElm(objDiv, "span", False, Nothing, "", False)
        If blnOnReptBrnch Then
            objChildDiv.setAttribute("id", "ct_{$segBrn}_" & Short_Renamed)
        Else
            objChildDiv.setAttribute("id", "ct_" & HReadShtBrnNoSkey)
        End If
        objChildDiv.setAttribute("class", "repeatcount")
        objChildDiv.setAttribute("title", "{$lg_600_1} »" & Label & "« {$lg_600_2} {$repCNT" & Short_Renamed & "}.")
        RpTransfer.rpU.InsertXSLValueOf(objChildDiv, "concat($lg_610_1, ' ', $repCNT" & Short_Renamed & ")", False)
        Return objApplyTemplates
    End Function


    ''' <summary>
    ''' Emits one scroll button. Clicking it calls rpScroll on the footer div with the count,
    ''' negated when rolling back; for example "-10" scrolls back ten. None of the ByRef arguments
    ''' are reassigned.
    ''' </summary>
    Private Sub AddRollButton(ByRef objParDivElm As MSXML2.IXMLDOMElement, ByRef strFont As String, ByRef strChar As String, ByRef strRollCount As String, ByRef blnRollBack As Boolean)
        Dim objButtonElm As MSXML2.IXMLDOMElement
        Dim objCharElm As MSXML2.IXMLDOMElement

        objButtonElm = RpTransfer.rpU.InsertElm(objParDivElm, "BUTTON", False, Nothing, "", False)

        With objButtonElm
            .setAttribute("class", "pagebutton backCnt" & CStr(Me.SegmentLevel - 1))
            .setAttribute("style", "width: 40px")
            ' tabindex -1 keeps the roll buttons out of keyboard tab order.
            .setAttribute("tabindex", "-1")
            .setAttribute("hideFocus", "")
            .setAttribute("onclick", "udoc.driv.rpScroll(this.parentElement," & IIf(blnRollBack, "-", "") & strRollCount & ",true)")
            .setAttribute("onmouseover", "onPgBtOver(this)")
            .setAttribute("onmouseout", "onPgBtOut(this)")
        End With

        ' Forward buttons show the count before the glyph and back buttons show it after, so the
        ' glyph always sits on the outer edge.
        If Not blnRollBack Then
            objButtonElm.text = strRollCount
        End If
        objCharElm = RpTransfer.rpU.InsertElm(objButtonElm, "span", False, Nothing, "", False)
        ' A count string longer than two characters, such as "100", makes the glyph bolder.
        objCharElm.setAttribute("style", "font-family:" & strFont & IIf(Len(strRollCount) > 2, ";font-weight:bolder", ""))
        objCharElm.text = strChar

        If blnRollBack Then
            RpTransfer.rpU.AppendTxtNd(objButtonElm, strRollCount)
        End If
    End Sub


End Class
