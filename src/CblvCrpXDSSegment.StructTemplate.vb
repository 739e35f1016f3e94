' Builds one element of a temporary structure template from this segment's instance XDS node and
' appends it under the given parent. First it runs one select-node helper for up to three
' select-string passes: the pseudo select, the select possibility, and the quick offer on an
' element. If any pass fails, its error is copied and the method stops. Otherwise it creates an
' element named after the segment and fills it with short-named attributes taken from segment
' properties and node attributes. Areas and elements each get their own attribute branch, and a
' common tail prunes redundant ancestor-path attributes. Option Compare Text makes every "=", "<>"
' and Select Case comparison in this file case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Class CblvCrpXDSSegment

#Region "Temporary SXD template"

    '     Reflects the structure of the instance XDS node in the temporary SXD packaging.
    '     Should get an XML Document Fragment node to work with
    Private Function ReflectInStructTemp(ByRef objTempStrucParElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement

        ' One helper instance serves all three select-string passes below. Its RpError is checked
        ' right after each CreateSQLSelectStr call.
        Dim objSelectNode As New CblvCrpSelectNode
        Dim nodSqoSlctNodes As MSXML2.IXMLDOMNodeList
        Dim nodsOnChngAcns As MSXML2.IXMLDOMNodeList
        Dim nodsOnCntAcns As MSXML2.IXMLDOMNodeList
        Dim nodsSlctStrngAtts As MSXML2.IXMLDOMNodeList
        Dim objOnChngAcn As MSXML2.IXMLDOMElement
        Dim objOnSelAcn As MSXML2.IXMLDOMElement
        Dim nodAttrib As MSXML2.IXMLDOMNode
        Dim nodXqVars As MSXML2.IXMLDOMNodeList
        Dim objXqVar As MSXML2.IXMLDOMElement
        Dim arrstrOldInfl() As String
        Dim objCpStrucSegment As MSXML2.IXMLDOMElement
        Dim objInflSrc As MSXML2.IXMLDOMElement
        Dim strInflList As String = ""
        ' These are declared as empty arrays with upper bound -1, so Join returns an empty string
        ' when no select-string attributes are found.
        Dim arrstrQLSelStrngs(-1) As String
        Dim arrstrQLSelStrTps(-1) As String
        Dim intInflNum As Short
        Dim strSegmSSrc As String
        Dim strSelSep As String = ""
        Dim strXpath As String

        ' Every early exit returns Nothing, with the cause left in mobjError. The template parent
        ' gains a child only at the very end.
        ReflectInStructTemp = Nothing

        Dim objTempSelNode As MSXML2.IXMLDOMElement = Nothing
        If IsSegmPsdSelectNode(objTempSelNode) Then

            objSelectNode.SetContent(mobjSegmElm, , , True)
            ' Only the pseudo pass passes the node's pseudo-subarea-no value; the two other passes
            ' pass an empty string.
            objSelectNode.CreateSQLSelectStr(RpTransfer.rpU.GetAttribute(mobjSegmElm, "pseudo-subarea-no"))
            ' On failure no element has been created yet, so the parent template is left
            ' unchanged.
            If objSelectNode.RpError.Number <> 0 Then
                mobjError.AdoptContent(objSelectNode.RpError)
                Exit Function
            End If
        End If

        If HasSelectPossibility Then
            objSelectNode.SetContent(mobjSegmElm, False, , )
            objSelectNode.CreateSQLSelectStr("")
            If objSelectNode.RpError.Number <> 0 Then
                mobjError.AdoptContent(objSelectNode.RpError)
                Exit Function
            End If
        End If

        ' The quick-offer pass runs only for element segments that have a non-empty QuickOffer.
        ' Under Option Compare Text, a SegmentType of "Element" also matches.
        If SegmentType = "element" And QuickOffer <> "" Then
            objSelectNode.SetContent(mobjSegmElm, , True)
            objSelectNode.CreateSQLSelectStr("")
            If objSelectNode.RpError.Number <> 0 Then
                mobjError.AdoptContent(objSelectNode.RpError)
                Exit Function
            End If
        End If

        ' The element is created by the parent's owner document so that it can be appended to that
        ' parent at the end.
        objCpStrucSegment = objTempStrucParElem.ownerDocument.createElement(Name)
        With objCpStrucSegment
            .setAttribute("lbl", Label)
            If ViewOf <> "" Then
                .setAttribute("v-of", ViewOf)
            End If
            ' Only the first character of the instance node's name is kept; for a node named
            ' "element" this gives "e".
            .setAttribute("type", Left(mobjSegmElm.nodeName, 1))
            .setAttribute("short", Short_Renamed)
            .setAttribute("icn", Icon)

            ' Non-repeatable segments get "0". IIf evaluates both of its arguments, so
            ' GetRepeatVisibleMax is called in either case.
            .setAttribute("rptbl", IIf(Repeatable = True, GetRepeatVisibleMax, "0"))
            SetNonEmptyAtt(objCpStrucSegment, "select-node", RpTransfer.rpU.GetAttribute(mobjSegmElm, "select-node"))

            objTempSelNode = Nothing
            If IsSegmPsdSelectNode(objTempSelNode) Then
                ' pseudo-node is the pseudo-source value cut at its first colon, and is set only
                ' for pseudo select nodes.
                SetNonEmptyAtt(objCpStrucSegment, "pseudo-node", RpTransfer.rpU.SubstrBefore(RpTransfer.rpU.GetAttribute(mobjSegmElm, "pseudo-source"), ":"))
            End If

            SetNonEmptyAtt(objCpStrucSegment, "sel-no", SelectNumStr, True)
            SetNonEmptyAtt(objCpStrucSegment, "spc-no", SpecificNumStr, True)
            SetNonEmptyAtt(objCpStrucSegment, "psd-no", RpTransfer.rpU.GetAttribute(mobjSegmElm, "pseudo-area-no"), True)
            SetNonEmptyAtt(objCpStrucSegment, "src-key", SourceKey)
            SetNonEmptyAtt(objCpStrucSegment, "src-keys", CreateSourceKeys(","))
            SetNonEmptyAtt(objCpStrucSegment, "is-sel", CStr(IIf(HasSelectPossibility, "y", "")))
            ' src-m is the first character of Source up to its first colon; for example,
            ' "count::a+b" gives "c".
            SetNonEmptyAtt(objCpStrucSegment, "src-m", Left(Split(Source, ":")(0), 1))
            If SourceMech = "initial" And LexKey Then
                objCpStrucSegment.setAttribute("lex-key", "y")
            End If
            SetNonEmptyAtt(objCpStrucSegment, "infl", CreateInfluenceStrNDR)
            ' Appending "::" guarantees that index 1 exists. "db:orders" becomes "db:orders::" and
            ' yields "orders", while an empty Source yields an empty string instead of an index
            ' error.
            SetNonEmptyAtt(objCpStrucSegment, "src-dn", Split(Source & "::", ":")(1))
            ' The same "::" padding applies to PseudoSource, so a value without a colon gives an
            ' empty psd-dn.
            SetNonEmptyAtt(objCpStrucSegment, "psd-dn", Split(PseudoSource & "::", ":")(1))
            SetNonEmptyAtt(objCpStrucSegment, "f-lbl-lst", RpTransfer.rpU.GetAttribute(mobjSegmElm, "expr-lbl-list"))
            ' The document name is taken the same way as for src-dn, and the text of that document
            ' definition's "short" child becomes src-ds.
            SetNonEmptyAtt(objCpStrucSegment, "src-ds", RpTransfer.rpU.GetChildNdText(GetDocDefElm(Split(Source & "::", ":")(1)), "short"))

            .setAttribute("xds-id", Id)

            If ViewOf <> "" And HasSelectPossibility Then
                ' For a view with a select possibility, this finds the final document entry named
                ' by the own definition's view-of child. It then follows the content path
                ' converted from ViewOf and copies that node's id.
                .setAttribute("xds-id-s", RpTransfer.rpU.GetAttribute(mobjSegmElm.selectSingleNode( _
                     RpTransfer.rXdU.XdsFinalDocRef & "[name='" & _
                     RpTransfer.rpU.GetChildNdText(OwnDocDefNd, "view-of") & _
                     "']/content" & RpTransfer.rXdU.ConvertSimpRefToXDSPath(ViewOf)), "id"))
            End If
            SetNonEmptyAtt(objCpStrucSegment, "ds-bmk", RpTransfer.rpU.GetWordValue(SourceBehaviour, "disable-bookmarks"))

            If Repeatable Then
                ' This collects the count-infl attributes of the segment and of all of its
                ' descendants.
                nodsOnCntAcns = mobjSegmElm.selectNodes("descendant-or-self::*[@count-infl]")
                ' strXpath is the segment's own reference. It is the filter that separates
                ' internal influences from outside ones.
                strXpath = RpTransfer.rXdU.GetSegmentReferenceInDocument(mobjSegmElm)
                For Each objInflSrc In nodsOnCntAcns
                    arrstrOldInfl = Split(objInflSrc.getAttribute("count-infl"), ";")
                    ' Only the part before the first colon of each count-infl entry is kept.
                    ' References to this segment's own path or below it point inside the segment
                    ' and are dropped. The others are rewritten relative to the parent.
                    For intInflNum = 0 To UBound(arrstrOldInfl)
                        arrstrOldInfl(intInflNum) = RpTransfer.rpU.SubstrBefore(arrstrOldInfl(intInflNum), ":")
                        ' The prefix test appends "/" so that with strXpath "a/b", the entry
                        ' "a/b/c" is dropped while the sibling "a/bc" is kept.
                        If arrstrOldInfl(intInflNum) <> strXpath And Left(arrstrOldInfl(intInflNum), Len(strXpath) + 1) <> strXpath & "/" Then
                            arrstrOldInfl(intInflNum) = RpTransfer.rXdU.GetRelRefBetween(mobjSegmElm.parentNode, Nothing, , arrstrOldInfl(intInflNum))
                            ' Duplicates are detected by a case-insensitive search for the whole
                            ' entry in the list built so far, so each outside reference is listed
                            ' once in mlt-infl.
                            If InStr(1, ";" & strInflList & ";", ";" & arrstrOldInfl(intInflNum) & ";", CompareMethod.Text) = 0 Then
                                strInflList = strInflList & _
                                    IIf(strInflList = "", "", ";") & _
                                    arrstrOldInfl(intInflNum)
                            End If
                        End If
                    Next
                Next
                SetNonEmptyAtt(objCpStrucSegment, "mlt-infl", strInflList)

                ' The node-list variable is reused, now for descendants whose source is a count
                ' expression.
                nodsOnCntAcns = mobjSegmElm.selectNodes("descendant-or-self::*[starts-with(@source, 'count::')]")
                ' The reset is required because strInflList still holds the mlt-infl list. Without
                ' it, cnt-in-rpt would start with those entries.
                strInflList = ""
                For Each objInflSrc In nodsOnCntAcns
                    ' Paths here are relative to the segment itself, not its parent, and are not
                    ' de-duplicated.
                    strInflList = strInflList & _
                       IIf(strInflList = "", "", ";") & _
                       RpTransfer.rXdU.GetRelRefBetween(mobjSegmElm, objInflSrc)
                Next
                SetNonEmptyAtt(objCpStrucSegment, "cnt-in-rpt", strInflList)

                ' Each flag becomes "y" only when its word value in RepeatBehaviour is "true". Any
                ' other value leaves it empty.
                SetNonEmptyAtt(objCpStrucSegment, "jnb", CStr(IIf(RpTransfer.rpU.GetWordValue(RepeatBehaviour, "joinable") = "true", "y", "")))
                SetNonEmptyAtt(objCpStrucSegment, "irm", CStr(IIf(RpTransfer.rpU.GetWordValue(RepeatBehaviour, "irremovable") = "true", "y", "")))
                SetNonEmptyAtt(objCpStrucSegment, "nni", CStr(IIf(RpTransfer.rpU.GetWordValue(RepeatBehaviour, "noneinsertable") = "true", "y", "")))
                ' The max and min counts are copied as found, with no numeric check.
                SetNonEmptyAtt(objCpStrucSegment, "max-r", RpTransfer.rpU.GetWordValue(RepeatBehaviour, "max-count"))
                SetNonEmptyAtt(objCpStrucSegment, "min-r", RpTransfer.rpU.GetWordValue(RepeatBehaviour, "min-count"))
            End If

            ' Areas and elements take separate branches. A segment that is neither gets only the
            ' common attributes before and after this block.
            If IsSegmentArea() Then

                ' The table face is used only for inline, repeatable areas.
                If Concept = "inline" And Repeatable Then
                    .setAttribute("tb-face", "true")
                Else
                    .setAttribute("tb-face", "false")
                End If

                ' AreaLabelBy names a field, and alb describes it. It becomes
                ' "drd;ref;v1:c1|v2:c2" for a drop-down with two options, or
                ' "txf;ref;id;select-num" for a text field acting as a select node. Otherwise alb
                ' is left out.
                strSegmSSrc = AreaLabelBy
                If strSegmSSrc <> "" Then
                    objXqVar = mobjSegmElm.selectSingleNode(RpTransfer.rXdU.ConvertReferenceToXDSPath(strSegmSSrc))
                    If objXqVar Is Nothing Then
                        strSegmSSrc = ""
                    Else
                        ' Only the first three characters of f-type decide the field kind.
                        Select Case Left(RpTransfer.rpU.GetAttribute(objXqVar, "f-type"), 3)
                            Case "drd"
                                strSegmSSrc = "drd;" & strSegmSSrc & ";"
                                nodSqoSlctNodes = objXqVar.selectNodes("select/option")
                                For Each objOnSelAcn In nodSqoSlctNodes
                                    strSegmSSrc = strSegmSSrc & _
                                        strSelSep & objOnSelAcn.getAttribute("value") & ":" & _
                                        objOnSelAcn.getAttribute("content")
                                    ' From the second option on, entries are separated by "|", so
                                    ' no separator precedes the first one.
                                    strSelSep = "|"
                                Next objOnSelAcn
                            Case "txf"
                                Select Case RpTransfer.rpU.GetAttribute(objXqVar, "select-node")
                                    ' A text field counts only when its select-node is "select" or
                                    ' "both". Any other text field drops the label source.
                                    Case "select", "both"
                                        strSegmSSrc = "txf;" & strSegmSSrc & ";" & _
                                            objXqVar.getAttribute("id") & ";" & objXqVar.getAttribute("select-num")
                                    Case Else
                                        strSegmSSrc = ""
                                End Select
                            Case Else
                                strSegmSSrc = ""
                        End Select
                    End If
                End If
                If strSegmSSrc <> "" Then
                    .setAttribute("alb", strSegmSSrc)
                End If
                ' UniqueElements is described in the same format as alb, but into une.
                strSegmSSrc = UniqueElements
                ' The separator must be cleared here. The alb loop may have left it as "|", which
                ' would put a stray separator before the first une option.
                strSelSep = ""
                If strSegmSSrc <> "" Then
                    objXqVar = mobjSegmElm.selectSingleNode(RpTransfer.rXdU.ConvertReferenceToXDSPath(strSegmSSrc))
                    If objXqVar Is Nothing Then
                        strSegmSSrc = ""
                    Else
                        Select Case Left(RpTransfer.rpU.GetAttribute(objXqVar, "f-type"), 3)
                            Case "drd"
                                strSegmSSrc = "drd;" & strSegmSSrc & ";"
                                nodSqoSlctNodes = objXqVar.selectNodes("select/option")
                                For Each objOnSelAcn In nodSqoSlctNodes
                                    strSegmSSrc = strSegmSSrc & _
                                        strSelSep & objOnSelAcn.getAttribute("value") & ":" & _
                                        objOnSelAcn.getAttribute("content")
                                    strSelSep = "|"
                                Next objOnSelAcn
                            Case "txf"
                                Select Case RpTransfer.rpU.GetAttribute(objXqVar, "select-node")
                                    Case "select", "both"
                                        strSegmSSrc = "txf;" & strSegmSSrc & ";" & _
                                            objXqVar.getAttribute("id") & ";" & objXqVar.getAttribute("select-num")
                                    Case Else
                                        strSegmSSrc = ""
                                End Select
                            Case Else
                                strSegmSSrc = ""
                        End Select
                    End If
                End If
                If strSegmSSrc <> "" Then
                    .setAttribute("une", strSegmSSrc)
                End If

            ElseIf IsSegmentElement() Then
                ' The element branch records data type, access and field details. Many values are
                ' written only when non-empty or when a condition holds.
                .setAttribute("dtw", DTypePart0)
                .setAttribute("acs", Left(Access, 1))
                ' The LCase here is redundant with Option Compare Text, but harmless. Any casing
                ' of "true" sets rqd.
                If LCase(Required) = "true" Then
                    .setAttribute("rqd", "y")
                End If
                If GetPropertyValue("autoidentity") <> "" Then
                    .setAttribute("auto-id", "y")
                End If
                If LCase(GetPropertyValue("disclonable")) = "true" Then
                    .setAttribute("dcln", "y")
                End If

                ' v-of-id is written only for image, file or reference elements.
                If DTypePart0 = "imag" Or DTypePart0 = "file" Or Name = "reference" Then
                    SetNonEmptyAtt(objCpStrucSegment, "v-of-id", ViewOfId)
                End If
                SetNonEmptyAtt(objCpStrucSegment, "f-tp", FTypePart0)
                SetNonEmptyAtt(objCpStrucSegment, "ntr", Nature, , , True)
                If Left(Source, 7) = "count::" Then
                    SetNonEmptyAtt(objCpStrucSegment, "js-rfr", GetJsRefresh())
                End If
                ' When FTypePart2 is "-1", the character size is FTypePart1 minus the configured
                ' automatic text-area length; for example, 500 minus 100 gives "400". The Short
                ' scratch variable overflows for values outside its range.
                If FTypePart2 = "-1" Then
                    intInflNum = RpTransfer.rpU.ConvertToInt(FTypePart1)
                    .setAttribute("ch-sz", CStr(intInflNum - RpTransfer.rpSettings.AppSettings.PagesAutoTxaCharLen))
                End If
                ' fol is always "y" or "n", so it is always written.
                SetNonEmptyAtt(objCpStrucSegment, "fol", IIf(FirstOnLine, "y", "n"))
                SetNonEmptyAtt(objCpStrucSegment, "unq", CStr(IIf(RpTransfer.rpU.GetAttribute(mobjSegmElm, "unique") = "true", "y", "")))
                SetNonEmptyAtt(objCpStrucSegment, "lko-adds", GetLkoAddsAttribStr)
                ' Text types keep their length in dcl, and numeric types keep precision and scale
                ' in dpl and dsl. nkey gets a fixed precision of 18 and scale of 0, and a date
                ' with DataType date-time is flagged dttm.
                Select Case DTypePart0
                    Case "char", "varc", "text"
                        SetNonEmptyAtt(objCpStrucSegment, "dcl", DTypePart1)
                    Case "numb", "curr"
                        SetNonEmptyAtt(objCpStrucSegment, "dpl", DTypePart1)
                        SetNonEmptyAtt(objCpStrucSegment, "dsl", DTypePart2)
                    Case "date"
                        If DataType = "date-time" Then
                            objCpStrucSegment.setAttribute("dttm", "y")
                        End If
                    Case "nkey"
                        SetNonEmptyAtt(objCpStrucSegment, "dpl", "18")
                        SetNonEmptyAtt(objCpStrucSegment, "dsl", "0")
                End Select
                SetNonEmptyAtt(objCpStrucSegment, "dcs", DTypePart3)
                SetNonEmptyAtt(objCpStrucSegment, "init", Initial)
                SetNonEmptyAtt(objCpStrucSegment, "msk", Mask)
                SetNonEmptyAtt(objCpStrucSegment, "patt", Pattern)
                SetNonEmptyAtt(objCpStrucSegment, "drd", SelectName)
                If Left(Source, 7) = "count::" Then
                    ' With a limit of 3, the third part keeps any further colons. "count::a:b"
                    ' splits into "count", "" and "a:b", and "a:b" is translated into JavaScript.
                    objCpStrucSegment.setAttribute("c-exp", RpTransfer.rpU.TranslateExprToJS(Split(Source, ":", 3)(2), "segment"))
                End If
                SetNonEmptyAtt(objCpStrucSegment, "c-lvl", CStr(CountLevel))
                SetNonEmptyAtt(objCpStrucSegment, "occ", CStr(IIf(CheckInfl, "y", "")))
                SetNonEmptyAtt(objCpStrucSegment, "c-infl", CreateCountInfluenceStr)
                ' The count-at word is copied only for count sources.
                SetNonEmptyAtt(objCpStrucSegment, "c-at", CStr(IIf(Left(Source, 7) = "count::", RpTransfer.rpU.GetWordValue(SourceBehaviour, "count-at"), "")))
                SetNonEmptyAtt(objCpStrucSegment, "sl-on-ch", RpTransfer.rpU.GetAttribute(mobjSegmElm, "xsel-on-chng"))
                SetNonEmptyAtt(objCpStrucSegment, "q-ref", GetPropertyValue("select-ref"))
                If QuickOffer <> "" Then
                    ' Attributes of qko-select-node whose names start with select-string supply
                    ' both the type suffixes and the select strings.
                    nodsSlctStrngAtts = mobjSegmElm.selectNodes("qko-select-node/@*[starts-with(name(),'select-string')]")
                    For Each nodAttrib In nodsSlctStrngAtts
                        ' Mid from position 15 skips "select-string" plus one more character, so
                        ' "select-string-x" gives "x". Types and strings are added in the same
                        ' order, so their positions match in qo-tps and qko-s.
                        RpTransfer.rpU.AddStringToArray(arrstrQLSelStrTps, Mid(nodAttrib.nodeName, 15))
                        RpTransfer.rpU.AddStringToArray(arrstrQLSelStrngs, nodAttrib.text)
                    Next
                    SetNonEmptyAtt(objCpStrucSegment, "qo-tps", Join(arrstrQLSelStrTps, ";"))
                    SetNonEmptyAtt(objCpStrucSegment, "qko-s", Join(arrstrQLSelStrngs, ";"))
                    ' qo-snr is the path from this segment to the content node that has the same
                    ' select-num and acts as a select node ("select" or "both").
                    SetNonEmptyAtt(objCpStrucSegment, "qo-snr", RpTransfer.rXdU.GetRelRefBetween(mobjSegmElm, OwnDocDefNd.selectSingleNode( _
                        "content//*[@select-num='" & SelectNumStr & "' and (@select-node='select' or @select-node='both')]")))
                    SetNonEmptyAtt(objCpStrucSegment, "qo-add", RpTransfer.rpU.GetWordValue(QuickOffer, "add-list"))
                    If RpTransfer.rpU.GetWordValue(QuickOffer, "pure-field") = "yes" Then
                        SetNonEmptyAtt(objCpStrucSegment, "qko-pr", "y")
                    End If
                    strSegmSSrc = ""
                    nodXqVars = mobjSegmElm.selectNodes("qko-select-node/variable")
                    For Each objXqVar In nodXqVars
                        If strSegmSSrc <> "" Then
                            strSegmSSrc = strSegmSSrc & ";"
                        End If
                        ' Each quick-offer variable becomes "name:expression". The expression
                        ' passes through PickUpFromApostrophes first, and pairs are joined with
                        ' ";".
                        strSegmSSrc = strSegmSSrc & _
                            objXqVar.getAttribute("name") & ":" & _
                            RpTransfer.rpU.PickUpFromApostrophes(objXqVar.getAttribute("express"))
                    Next
                    SetNonEmptyAtt(objCpStrucSegment, "qo-vars", strSegmSSrc)
                End If

                ' strSegmSSrc is reset before collecting on-change action file names, because it
                ' still holds the qo-vars value.
                nodsOnChngAcns = mobjSegmElm.selectNodes("action[@trigger='on-change']")
                strSegmSSrc = ""
                For Each objOnChngAcn In nodsOnChngAcns
                    strSegmSSrc = strSegmSSrc & _
                        IIf(strSegmSSrc = "", "", ";") & _
                        RpTransfer.rpU.GetAttribute(objOnChngAcn, "file-name")
                Next
                SetNonEmptyAtt(objCpStrucSegment, "oca", strSegmSSrc)
            End If

            ' The parent id and both ancestor-path forms are written first, then pruned. The
            ' pruning leaves out values that carry nothing beyond dad-id.
            .setAttribute("dad-id", RpTransfer.rXdU.GetDADId(mobjSegmElm))
            .setAttribute("dp", RpTransfer.rXdU.GetStDads(mobjSegmElm))
            .setAttribute("s-dp", RpTransfer.rXdU.GetStDads(mobjSegmElm, True))

            ' s-dp is checked while dp is still present. Removing dp first would make this
            ' comparison read a missing attribute.
            If (.getAttribute("s-dp") = .getAttribute("dp") Or .getAttribute("dad-id") = .getAttribute("s-dp")) Then
                .removeAttribute("s-dp")
            ElseIf .getAttribute("s-dp") = "" Then
                .removeAttribute("s-dp") 'Legacy
            End If

            ' dp is dropped when it equals dad-id or is empty.
            If .getAttribute("dad-id") = .getAttribute("dp") Then
                .removeAttribute("dp")
            ElseIf .getAttribute("dp") = "" Then
                .removeAttribute("dp")
            End If

            ' Select nodes, whether areas or elements, list their on-select action file names in
            ' osa.
            If IsSegmSelectNode() Then
                nodsOnChngAcns = mobjSegmElm.selectNodes("action[@trigger='on-select']")
                strSegmSSrc = ""
                For Each objOnChngAcn In nodsOnChngAcns
                    strSegmSSrc = strSegmSSrc & _
                        IIf(strSegmSSrc = "", "", ";") & _
                        RpTransfer.rpU.GetAttribute(objOnChngAcn, "file-name")
                Next
                SetNonEmptyAtt(objCpStrucSegment, "osa", strSegmSSrc)
            End If
        End With

        ' appendChild returns the appended node. This is the only path that returns a non-Nothing
        ' result.
        ReflectInStructTemp = objTempStrucParElem.appendChild(objCpStrucSegment)

    End Function

#End Region

End Class
