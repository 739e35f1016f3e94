' Builds the XSL stylesheet nodes that render one segment, mainly an element's input row: label,
' input controls or custom templates, buttons, row position and per-language text variables. Named
' custom templates are copied once from shared collections into the stylesheet root and then
' called from the current node. A cover span or div wraps the segment's output, and a computed
' rPos variable feeds the position markers. Because of Option Compare Text, every string
' comparison here ignores case.
Option Compare Text
Imports vb = Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports MSXML2

Partial Friend Class CblvCrpXDSSegment


#Region "InsertXSD..."
#Region "InsertElemXslNodes"
    ''' <summary>
    ''' Order matters: label, then inputs or custom input templates, the count button, selection
    ''' buttons, the corner node, and finally the action buttons.
    ''' </summary>
    Private Sub InsertElemNodes(ByRef objParNd As IXMLDOMElement, _
                                    ByRef strParentEditIf As String)
        ''''''The main routine for inserting element (segment) nodes:
        Dim blnBlankInputNodMade As Boolean = False
        If Not Me.InTableArea And Not Me.SbeManager Then
            ' A custom "input-label" template replaces the default label. Labels are skipped
            ' inside table areas and for SbeManager segments.
            If InsertOwnTemp(objParNd, "input-label") = False Then InsertElmLblNodes(objParNd) 'input-label
        End If
        ' VB's Or does not short-circuit, so both lookups run. If both "input" and "whole-input"
        ' templates exist, both are called.
        If InsertOwnTemp(objParNd, "input") = True Or InsertOwnTemp(objParNd, "whole-input") = True Then 'input, whole-input
            blnBlankInputNodMade = True

        Else
            ' For img and vid, the corner node goes before the inputs; for other types it is added
            ' after the selection buttons instead.
            If Not Me.InTableArea And (FTypePart0 = "img" Or FTypePart0 = "vid") Then InsertConnerNode(objParNd) 'whole-input
            InsertInputElems(objParNd, strParentEditIf)
        End If

        ' A Source such as "COUNT::x" also matches because comparison is case-insensitive. A
        ' custom input template suppresses the count button.
        If (Left(Source, 7) = "count::") And blnBlankInputNodMade <> True Then
            InsertElmCntButton(objParNd)
        End If

        InsertSelSpNdButts(objParNd)
        If Not Me.InTableArea And FTypePart0 <> "img" And FTypePart0 <> "vid" And blnBlankInputNodMade <> True And Not Me.SbeManager Then _
            InsertConnerNode(objParNd) 'whole-input
        AddSgmActionsButtons(objParNd)
        If Not Me.SbeManager Then InsertActButtons(objParNd)

    End Sub
    ''' <summary>
    ''' Returns False by default when the template name is empty, strType is not listed, or the
    ''' named template is not in its source collection. In those cases nothing is inserted.
    ''' </summary>
    Private Function InsertOwnTemp(ByRef objParNd As IXMLDOMElement, ByRef strType As String, _
                                   Optional ByRef objSegmElm As IXMLDOMElement = Nothing
                                   ) As Boolean
        Dim objOwnColTmp As IXMLDOMElement = Nothing
        Dim strOwnTmpNm As String
        strOwnTmpNm = FieldTempName(strType, objSegmElm)
        If strOwnTmpNm = "" Then Exit Function
        ' The template is copied only when the stylesheet lacks it, so segments that share a
        ' custom template add it once.
        If objParNd.selectSingleNode("/*/*[local-name() = 'template' and @name='" & strOwnTmpNm & "']") Is Nothing Then
            Select Case strType
                Case "column", ""
                objOwnColTmp = rpCreatingPgs.OwnColTemps.selectSingleNode("/*/*[local-name() = 'template' and @name='" & strOwnTmpNm & "']")
                Case "input", "input-label", "whole-input"
                objOwnColTmp = rpCreatingPgs.OwnInputTemps.selectSingleNode("/*/*[local-name() = 'template' and @name='" & strOwnTmpNm & "']")
                Case "print", "print-label", "whole-print"
                objOwnColTmp = rpCreatingPgs.OwnPrintTemps.selectSingleNode("/*/*[local-name() = 'template' and @name='" & strOwnTmpNm & "']")
                Case "mapp-to"
                objOwnColTmp = rpCreatingPgs.OwnMappTemps.selectSingleNode("/*/*[local-name() = 'template' and @name='" & strOwnTmpNm & "']")
            End Select
            If objOwnColTmp Is Nothing Then Exit Function
            ' A deep clone is appended, so the source collection keeps its own copy.
            objParNd.ownerDocument.documentElement.appendChild(objOwnColTmp.cloneNode(True))
        End If
        ' The call-template is added on every call, even when the template was already present.
        rpU.InsertXSLCallTemplate(objParNd, strOwnTmpNm, "", "", "", "", False, False, False)
        Return True
    End Function
    Private Sub InsertTextSegmNd(ByRef objAreaTmpElem As IXMLDOMElement)
        Dim objInnerElm As IXMLDOMElement
        Dim strLangRel As String

        objInnerElm = InsertCoverElem(objAreaTmpElem)

        InsertSegmentStyle(objInnerElm, Style, False)

        ' The returned element is the new parent, so the break and content go inside the
        ' conditional wrapper.
        objInnerElm = InsertAproposAppearIfNode(objInnerElm, True, False, False)
        InsertAproposFrontBreak(objInnerElm)

        ' For example, parent id "a1" and Name "intro" give "$lg_a1_intro_cont".
        strLangRel = "$lg_" & rpU.GetAttribute(mobjSegmElm.parentNode, "id") & "_" & Name & "_cont"

        AddLangRefsOrTexts(objInnerElm, strLangRel, mobjSegmElm.getAttribute("content"))


    End Sub

#End Region 'end InsertElemXslNodes
#End Region 'end InsertXSD...:
#Region "BuildStatValues"
    ''' <summary>
    ''' Writes one XSL variable per language template. Template 0 gets the default value, and
    ''' template n gets the value from the lang child whose code is LangsOfDoc(n).
    ''' </summary>
    Private Sub SetFormLangNodes(ByVal strLngPropName As String, _
                                ByVal strLngVarName As String, _
                                Optional ByVal strDefaultVal As String = "", Optional ByVal blnCheckDuplicity As Boolean = False)
        Dim strFormCode() As String = mobjDocument.LangsOfDoc
        Dim objLngElm As IXMLDOMElement
        Dim lngCount As Long
        Dim blnVarDuplicity As Boolean = False
        ' An empty default falls back to the segment element's own attribute.
        If strDefaultVal = "" Then strDefaultVal = rpU.GetAttribute(mobjSegmElm, strLngPropName)
        ' Only template 0 is checked. When the variable exists there, no template is written to.
        If blnCheckDuplicity = True Then blnVarDuplicity = mobjDocument.HrLangTemps(0).SelectSingleNode("/*/*[@name='" & strLngVarName & "']") IsNot Nothing
        If Not blnVarDuplicity Then 
            ' Apostrophes become ´ because the value is wrapped in a single-quoted XPath literal.
            rpU.InsertXSLVariable(mobjDocument.HrLangTemps(0).DocumentElement, strLngVarName, "'" & strDefaultVal.Replace("'", "´") & "'", False, False)
        End If
        If Not blnVarDuplicity Then 
            For lngCount = 1 To UBound(strFormCode)
            objLngElm = mobjSegmElm.selectSingleNode("lang[@code='" & strFormCode(lngCount) & "']")

            rpU.InsertXSLVariable(mobjDocument.HrLangTemps(lngCount).DocumentElement, strLngVarName, "'" & rpU.GetAttribute(objLngElm, strLngPropName).Replace("'", "´") & "'", False, False)
        Next
        End If
    End Sub

#End Region

#Region "InsertSegmNodes"
    ''' <summary>
    ''' SbeManager elements get a span with class ssSbeElm; areas, repeatables and blocks get a div;
    ''' all others get a span classed as first or next on the line.
    ''' </summary>
    Private Function InsertCoverElem(ByRef objParNd As IXMLDOMElement, Optional ByRef blnForExtranet_DONT_USE As Boolean = False, _
                                     Optional ByRef blnNotAddSsProps As Boolean = False) As IXMLDOMElement
        Dim objCvrNd As IXMLDOMElement

        'Not table-area:
        If Me.SegmentType = "element" And Me.SbeManager Then
            objCvrNd = rpU.InsertElm(objParNd, "span", False, Nothing, "", False)
            objCvrNd.setAttribute("class", "ssSbeElm")
        ElseIf Me.SegmentType = "area" Or Repeatable Or Concept = "block" Then
            objCvrNd = rpU.InsertElm(objParNd, "div", False, Nothing, "", False)
        Else
            objCvrNd = rpU.InsertElm(objParNd, "span", False, Nothing, "", False)
            ' With blnNotAddSsProps set, the cover gets no class, id or key handler, except the
            ' SbeManager class, which is always set.
            If Not blnNotAddSsProps Then
                If Me.FirstOnLine = False Then
                    objCvrNd.setAttribute("class", "ssNxtOL")
                Else
                    objCvrNd.setAttribute("class", "ssFrstOL")
                End If
            End If
        End If

        If Not blnNotAddSsProps Then
            objCvrNd.setAttribute("id", "ss_" & Me.HReadShtBrn)
            objCvrNd.setAttribute("onkeydown", "udoc.driv.keyd(this)")
        End If
        Return objCvrNd
    End Function
#End Region

#Region "InsertIndexMove"
    Private Sub InsertRPosVar(ByRef objParNd As IXMLDOMElement)
        Dim objElm, objIfNd As IXMLDOMElement

        ' rPos holds the 1-based row number that InsertRPosNode prints.
        objElm = rpU.InsertXSLVariable(objParNd, "rPos", "", False, False)

        objIfNd = rpU.InsertXSLChooseAndWhen(objElm, IIf(mblnOnRepBrn, "$parBrn!=$startParBrn", "$parCall='yes'"), True, False, "", "")

        ' concat('0', ...) makes a missing fix- attribute count as 0. For example, fix-x="3" gives
        ' "03", which is 3, so row 2 prints 5.
        rpU.InsertXSLValueOf(objIfNd, "position() + number(concat('0',../@fix-" & Name & "))", False)

        ' The fallback branch is built in the node that follows the when element.
        rpU.InsertXSLVariable(objIfNd.nextSibling, "skey", "@skey", False, False)

        objElm = rpU.InsertElm(objIfNd.nextSibling, "xsl:for-each", False, Nothing, "", False)
        ' Rows marked deleted="true" are filtered out, so position() counts only live siblings,
        ' and the row whose skey matches gets its rank.
        objElm.setAttribute("select", "../" & Name & "[not(@deleted) or @deleted!='true']") 'the select attribute needs to be here for odf compatibility
        objIfNd = rpU.InsertXSLIf(objElm, "$skey=@skey", False, Nothing)
        rpU.InsertXSLValueOf(objIfNd, "position()", False)
    End Sub

    Private Sub InsertRPosNode(ByRef objParNd As IXMLDOMElement, Optional ByRef blnInsertIndexDot As Boolean = False, _
                               Optional ByRef blnForExtranet_DONT_USE As Boolean = False, Optional ByRef blnMakeLang As Boolean = False)
        Dim objElm As IXMLDOMElement
        Dim strIndexColumn As String = Me.IndexColumn
        ' "none" adds nothing at all, not even the span.
        If strIndexColumn = "none" Then Return

        objElm = rpU.InsertElm(objParNd, "span", False, Nothing, "", False)

        Select Case Me.SegmentType
            Case "area"
                If Me.IsItTableFaceArea Then
                    ' In a table-face area, "combine" prints the label and the bold position,
                    ' "label" prints only the label, and "position" or empty prints only the
                    ' number. Any other value leaves an empty, unclassed span.
                    Select Case strIndexColumn
                        Case "combine"
                            AddLangRefsOrTexts(objElm, "$lg_" & Me.Id & "_lbl", Me.Label)
                            rpU.InsertElm(objElm, "xsl:text", False, Nothing, "", False).text = " "
                            rpU.InsertXSLValueOf(rpU.InsertElm(objElm, "b", False, Nothing, "", False), "$rPos", False)
                            objElm.setAttribute("class", "arposcbn")

                        Case "label"
                            AddLangRefsOrTexts(objElm, "$lg_" & Me.Id & "_lbl", Me.Label)
                            rpU.InsertElm(objElm, "xsl:text", False, Nothing, "", False).text = " "
                            objElm.setAttribute("class", "arposlbl")

                        Case "position", ""
                            rpU.InsertXSLValueOf(objElm, "$rPos", False)
                            If blnInsertIndexDot Then rpU.InsertElm(objElm, "xsl:text", False, Nothing, "", False).text = ". "
                            objElm.setAttribute("class", "arpos")

                    End Select

                Else
                    rpU.InsertXSLValueOf(objElm, "$rPos", False)
                    If blnInsertIndexDot Then rpU.InsertElm(objElm, "xsl:text", False, Nothing, "", False).text = ". "
                    objElm.setAttribute("class", "arpos")
                End If
            ' Non-area segments always show the bare position with class erpos and never a
            ' trailing dot.
            Case Else
                objElm.setAttribute("class", "erpos")
                rpU.InsertXSLValueOf(objElm, "$rPos", False)
        End Select
    End Sub
#End Region

#Region "InsertElmLabels"
    Private Sub InsertElmLblNodes(ByRef objParNd As IXMLDOMElement)
        Dim objLblNd As IXMLDOMElement, objElm As IXMLDOMElement
        Dim strTxaEL As String
        ' Textarea fields add " txaElbl" to each class below so their labels can be styled apart.
        strTxaEL = IIf(FTypePart0 = "txa", " txaElbl", "")

        ' A "-" marker starts only a segment that is first on its line.
        If FirstOnLine Then
            objLblNd = rpU.InsertElm(objParNd, "span", False, Nothing, "", False)
            objLblNd.setAttribute("class", "elmDot" & strTxaEL)
            objLblNd.text = "-"
        End If
        objElm = rpU.InsertElm(objParNd, "img", False, Nothing, "", False)
        With objElm
            .setAttribute("class", "elmIcn" & strTxaEL)
            ' {$gNoSf} is an attribute value template resolved when the stylesheet runs.
            .setAttribute("src", "/icons{$gNoSf}/" & Me.Icon)
            .setAttribute("style", "vertical-align: bottom;")
            .setAttribute("alt", "")
        End With

        objLblNd = rpU.InsertElm(objParNd, "span", False, Nothing, "", False)
        objLblNd.setAttribute("class", IIf(FirstOnLine, "elblFol", "elblNext") & strTxaEL & " " & InputStyleClassOfLabelCustom)
        ' For checkboxes, clicking the label forwards a click to the label's next sibling.
        If FTypePart0 = "chb" Then objLblNd.setAttribute("onclick", "this.nextSibling.click()")
        AddLangRefsOrTexts(objLblNd, "$lg_" & Me.Id & "_lbl", Me.Label)
        ' The position marker follows the label, so it is subject to the same skip rules as the
        ' label.
        InsertRPosNode(objParNd)
    End Sub

#End Region
End Class
