Option Compare Text

Imports MSXML2

Partial Friend Class CblvCrpXDSSegment

    '---31-03-2015 Needed to avoid inserting repeat-behaviour on hide-message element of message segments when
    '              the segment is not repeatable, but is just after the end of a repeatable branch

    'Parameter	 strParentEditIf	    strParentEditIf	Parent xsl:choose @ edit-if value or string ""
    '			                                    if in the previous xsl:when, there is no edit-if or in this schema path
    'Parameter	 strEditIf		        EditIf		    Value of edit-if attribute (segment edit-if; no branching) (no modifying)

    Private Sub InsertEditIfArg(ByRef strParentEditIf As String, ByRef objParApplElm As IXMLDOMElement, ByRef objSegTmpElm As IXMLDOMElement)
        'Creates or modifies  a <xsl:choose> element d to estimate the edit-if conditional expression.
        ' The value of edit-if for the segment or the value of the @edit-if attribute of the enclosing branch
        ' is translated in a path, to find the value in the document.
        ' The condition is estimated in two templates.
        ' In the main template, there is one variable:
        '   <xsl:variable name="segEIf">
        '     <xsl:choose>
        '       <xsl:when test="- the condition appears in the match set or in a segment reference"> 
        '		<xsl:call-template name="segEditIf">
        '			<xsl:with-param name="segEIfList" select="The list of paths for the edit-if conditional expression
        '                                                                implying fields that do not pertain to
        '		                                    																			segments other than this or the parent ones,".../>
        '			<xsl:with-param name="segEIfStructure" select="branch without any segment that is more of them that
        '                                                                       these, including this one>" ".../> " "> 
        '    	</xsl:call-template > 
        '		</xsl:when>		
        '   <xsl:when test= "-- the condition doesn't contain paths for segments or doesn't appear in segments references "
        '-- if the edit-if condition is not the parent one:
        '     <xsl:when test="the read translated part of the expression, concerning the this segment (seg)">
        '      <xsl:with-param name="parEIf" select="Parent @edit-if"
        '       Or <xsl:when test="$parEIf ...">
        '	    </xsl:when>
        '	  </xsl:when>
        '-- Otherwise the field pertain to parent segments
        '     <xsl:when test="the value of the par segm edit-if follows">
        '        <xsl:when test="the value of the seg edit-if and the one of the parent, if exists.">
        '			<xsl:when test="the field value following the edit-if or the exist(field)...">
        '	    </xsl:when>
        '	  </xsl:when>
        ' </xsl:when>
        Dim objXslWhElm As IXMLDOMElement 'xsl:when added element
        Dim objXslVarPElm As IXMLDOMElement 'xsl:variable added element
        Dim objXslParElm As IXMLDOMElement 'xsl:param added element

        ' With no edit-if at either level, both members are cleared so later steps emit no edit-if
        ' logic for this segment.
        If strParentEditIf = "" And EditIf = "" Then
            mstrReadTmpEditIf = ""
            mstrEditIfVarName = ""
            Exit Sub
        End If

        If strParentEditIf = "" Then 'There is no par Edit-if Dcn var
            ' --- From the example in method comment, the block arriving here is written in bold
            ' --- The non read expression, ps.1 -> $segEIf (parEIf - read expression, ps.2)
            '
            '                                           -- Added xsl:choose by this block
            '                                           |                                        *    <xsl:variable name="segEIf">
            '                                           |                                        *      <xsl:choose>
            mstrReadTmpEditIf = EditIf
            ' The variable name is kept so later steps know whether segEIf or parEIf holds the
            ' value.
            mstrEditIfVarName = "segEIf" '
            objXslVarPElm = rpU.InsertXSLVariable(objSegTmpElm, "segEIf")          ' *      <xsl:variable name="segEIf">
            '*      <xsl:choose>
            '*        <xsl:when test="$parEIf">       -- Added xs:when by this block
            '*            <xsl:call-template name="segEditIf">
            '*              <xsl:with-param name="segEIfList" select=" The conditional expression */commit-induced-act/act[@act-code='set' and @to is not(@to='')]"!="" and */commit-induced-act/act[@act-code='close']"!=""" ".../>
            '*              <xsl:with-param name="segEIfStructure" select="The  read edit-if branch |-- Ex.1.2. Table.feed"*/commit-induced-act/act):(*/commit-induced-act/close)"".../>
            '*            </xsl:call-template>           -- 
            '*          </xsl:when>
            objXslWhElm = rpU.InsertXSLChooseAndWhen(objXslVarPElm, TranslateExpressForXSLT(mstrReadTmpEditIf, rXdU.GetOwnerDefName(mobjSegmElm), "", "", rXdU.GetSegmentReferenceInDocument(mobjSegmElm)), True)
            ' The call with True also creates the sibling used below. If that sibling is missing,
            ' nextSibling is Nothing and setting its text fails. The first branch yields "false"
            ' and the alternative yields "true".
            objXslWhElm.text = "false" '*          </xsl:when>
            objXslWhElm = objXslWhElm.nextSibling 'Insert the alternative when
            objXslWhElm.text = "true" '*          <xsl:when test="true()"/>
        ElseIf EditIf = "" Then 'The segm belongs to a para branch having edit-if, but has no edit-if
            ' --- From the example in method comment, the block arriving here is written in bold
            '
            '                                           -- Added xsl:param by this block
            '                                           |                                        **    <xsl:param name="parEIf"/>   It is taken as parent-with-param
            '                                           |                                        *     <xsl:variable name="segEIf">
            '                                           |                                        *      <xsl:choose>
            mstrReadTmpEditIf = rXdU.AddToParentStep(strParentEditIf)
            ' A param is used instead of a variable because the value arrives from the parent's
            ' apply-templates through with-param.
            mstrEditIfVarName = "parEIf"
            objXslParElm = rpU.InsertXSLParam(objSegTmpElm, "parEIf") '**    <xsl:param name="parEIf"/>
            '*      <xsl:choose>
            '*        <xsl:when test="$parEIf">
            '*          <xsl:call-template name="segEditIf">
            '*            <xsl:with-param name="segEIfList" select=" the conditional expression */commit-induced-act/act[@act-code='set' and @to is not(@to='')]"!="" and */commit-induced-act/act[@act-code='close']"!=""" ".../>
            '*            <xsl:with-param name="segEIfStructure" select="The  read edit-if branch |-- Ex.1.2. Table.feed"*/commit-induced-act/act):(*/commit-induced-act/close)"".../>
            '*          </xsl:call-template>
            '*        </xsl:when>
            objXslWhElm = rpU.InsertXSLChooseAndWhen(objXslParElm, TranslateExpressForXSLT(mstrReadTmpEditIf, rXdU.GetOwnerDefName(mobjSegmElm), "", "", rXdU.GetSegmentReferenceInDocument(mobjSegmElm)), True)
            objXslWhElm.text = "false" '*        </xsl:when>
            objXslWhElm = objXslWhElm.nextSibling
            objXslWhElm.text = "true" '*        <xsl:when test="true()"/>
            ' Looks for a segEIf variable in the parent segment's template, whose match is the
            ' document set path plus NameWay without its last step. If there is none, the parent
            ' only forwards its own parEIf. Otherwise its segEIf is passed down, so every child
            ' receives the nearest computed edit-if value.
            If objParApplElm.selectSingleNode("/*/*[@match='/document-set/" & OwnDocName _
                    & rpU.RemoveLastStep(NameWay, "/") & "']/*[@name='segEIf']") Is Nothing Then
                rpU.InsertXSLWithParam(objParApplElm, "parEIf", "$parEIf")
            Else
                rpU.InsertXSLWithParam(objParApplElm, "parEIf", "$segEIf")
            End If
            ' -- From the example in method comment, the str in param is 
            '
            ' -- For segm -> Ex.1.2.,  segm.feed.edit-if
            '*              <xsl:with-param name="parEIf" select="~la1~la1/commit-induced-act/act/@to~br != '' or ~la1/commit-induced-act/~br!= ''">
            ' --                                                        Parent @edit-if
        Else
            ' --- From the example in method comment, the block arriving here is written in bold
            ' The non read expression, ps.1 and 3 -> $segEIf (parEIf - read expression, ps.2)
            '                                           -- Added xsl:choose by this block
            '                                           |                                      *    <xsl:variable name="segEIf">  -- New variable
            '                                           |                                      *      <xsl:choose>
            '                                           |                                      *        <xsl:when test="~bl$segEIf <> ''">
            '                                           |                                      *          <xsl:call-template name="segEditIf">
            '                                           |                                      *           <xsl:with-param name="segEIfList" select="the conditional expression"/>
            '                                           |                                      *           <xsl:with-param name="segEIfStructure" select="The  read edit-if branch"/>
            '                                           |                                      *          </xsl:call-template>
            '                                           |                                      *        </xsl:when>
            '                                           |                                      *        <xsl:when test="~bl false ~br~la or ~la1 not read expresion ~br">
            '                                           |                                      *          <xsl:call-template name="segEditIf"> ~bl not read expresion ~br~la...
            ' -- the param strings follow
            mstrReadTmpEditIf = "~bl" & EditIf & "~br~la~bl" & rXdU.AddToParentStep(strParentEditIf) & "~br"
            ' The segment and parent expressions are each wrapped in marker tokens that
            ' TranslateExpressForXSLT combines into one test.
            mstrEditIfVarName = "segEIf"
            objXslVarPElm = rpU.InsertXSLVariable(objSegTmpElm, "segEIf") ' -- * <xsl:variable name="segEIf"> -- Added xsl:variable by this block
            ' -- *   <xsl:choose>
            ' -- From the example in method comment, the test of the when is the read expression written in bold
            objXslWhElm = rpU.InsertXSLChooseAndWhen(objXslVarPElm,
                TranslateExpressForXSLT(mstrReadTmpEditIf, rXdU.GetOwnerDefName(mobjSegmElm), "",
                    "", rXdU.GetSegmentReferenceInDocument(mobjSegmElm)), True)
            '             *     <xsl:when test="false() or true() ~bl $parEIf<> ''">
            objXslWhElm.text = "false" ' -- *     </xsl:when>
            objXslWhElm = objXslWhElm.nextSibling 'Insert the alternative when
            objXslWhElm.text = "true" ' -- *     <xsl:when test="true()"/>
        End If

    End Sub
    ''' <summary>
    ''' Adds the disabling logic for the segment from its own edit-if and the enclosing branch's
    ''' edit-if combined with "and".
    ''' </summary>
    Private Sub InsertEditIfRepeatFootDsblAtt(ByRef strParentEditIf As String, ByRef objParElm As IXMLDOMElement)
        'Inserts for the segment when  non repeat (Plus)
        ' --FOR SECTION
        '   <xsl:with-param name="disabledSF" select="~bl., ~la7/@last = 'true' and ($parEIf!='+') ~br"/
        ' -- FOR TABLE
        ' <xsl:if test=". != 'true' and $parEIf != '+'"> 	
        '   <xsl:attribute name="disabled"/>
        ' </xsl:if>

        Dim strExpTranslEIf As String
        Dim objXslIfElm As IXMLDOMElement

        If strParentEditIf = "" And EditIf = "" Then
            Exit Sub
        End If
        If strParentEditIf = "" Then 'There is no par Edit-if Dcn var
            ' From the example in method comment, the expression is like this:
            strExpTranslEIf = TranslateExpressForXSLT(EditIf, rXdU.GetOwnerDefName(mobjSegmElm), Name & "/",
                        "", rXdU.GetSegmentReferenceInDocument(CType(mobjSegmElm.parentNode, IXMLDOMElement)))
        ElseIf EditIf = "" Then 'The segm belongs to a para branch having edit-if, but has no edit-if
            ' The parent's edit-if is translated without the Name & "/" prefix, because its paths
            ' do not start at this segment.
            strExpTranslEIf = TranslateExpressForXSLT(strParentEditIf, rXdU.GetOwnerDefName(mobjSegmElm), "",
                    "", rXdU.GetSegmentReferenceInDocument(CType(mobjSegmElm.parentNode, IXMLDOMElement)))
        Else
            ' From the example in method comment, the expression is like this:
            strExpTranslEIf = "(" & TranslateExpressForXSLT(EditIf, rXdU.GetOwnerDefName(mobjSegmElm),
                    Name & "/", "", rXdU.GetSegmentReferenceInDocument(CType(mobjSegmElm.parentNode, IXMLDOMElement))) _
                    & ") and (" & TranslateExpressForXSLT(strParentEditIf, rXdU.GetOwnerDefName(mobjSegmElm), "",
                    "", rXdU.GetSegmentReferenceInDocument(CType(mobjSegmElm.parentNode, IXMLDOMElement))) & ")"
        End If

        ' If translation yields an empty expression, nothing is inserted and the segment stays
        ' enabled.
        If strExpTranslEIf <> "" Then
            ' A section is rendered through a call-template and receives the condition as the
            ' disabled param. A table gets an xsl:if that adds the disabled attribute. In both
            ' cases the segment is disabled when the edit-if expression is false.
            If objParElm.nodeName = "xsl:call-template" Then
                ' -- FOR SECTION, the condition expression into param
                rpU.InsertXSLWithParam(objParElm, "disabled", "not(" & strExpTranslEIf & ")")
            Else
                ' -- FOR TABLE, the condition expression into if, and insert the disable attribure
                objXslIfElm = rpU.InsertXSLIf(objParElm, "not(" & strExpTranslEIf & ")", True)
                rpU.InsertXSLAttribute(objXslIfElm, "disabled")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Inserts a line break, and in table areas an index-column spacer, before a segment that
    ''' starts a line.
    ''' </summary>
    Private Sub InsertAproposFrontBreak(ByRef objSegSSElem As IXMLDOMElement)

        'Rule: The <xxx/br> is inserted at start of segment only if the segment doesn't follow a segment that is a block concept 
        '      and the field of the segment and its label follow a block concept => code
        If SegmentType = "area" Or Repeatable _
                Or Concept = "block" Then
            Exit Sub
        End If
        If FirstOnLine Then '--------------- It is the first on the line 
            ' A missing previous segment counts as a block, so the first segment gets no break.
            Dim strPrevCont As String = If(PreviousSegment Is Nothing, "block", PreviousSegment.Concept)
            If strPrevCont <> "block" Then
                rpU.InsertElm(objSegSSElem, "br")
                ' Inside a table area, a spacer as wide as the index column keeps the segment
                ' aligned under the row content.
                If InTableArea Then
                    Dim strIndexColumn As String = Trim(rpU.GetWordValue(rpU.GetAttribute(CType(mobjSegmElm.parentNode, IXMLDOMElement), "repeat-behaviour"), "index-column"))
                    Dim intWidthIC As Short = GetIndexColWidth(strIndexColumn)
                    If intWidthIC > 0 Then 'To insert width spaces
                        rpU.InsertElm(objSegSSElem, "span").setAttribute("style", "width: " & intWidthIC & "px;")
                        objSegSSElem.lastChild.text = "­" 'This is char 173, un unvisible hyphenation char
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maps the index-column word to a pixel width. Matching ignores case under Option Compare
    ''' Text. An unknown word falls to Case Else, which returns 0, so no spacer is added.
    ''' </summary>
    Private Function GetIndexColWidth(ByRef strIndexColumn As String) As Short
        Select Case strIndexColumn
            Case "position", ""
                GetIndexColWidth = 50
            Case "combine"
                ' 150 is the label width 100 plus the position width 50.
                GetIndexColWidth = 150 '150:>100+50
            Case "label"
                GetIndexColWidth = 100 '100: The space occupy by an index column of 4 as "[2]."
            Case "none"
                GetIndexColWidth = 0
            Case Else
        End Select

    End Function
    ''' <summary>
    ''' Wraps the segment in its appear-if and hidden-segments test and returns the node where
    ''' content goes. "~kwinput" and "~kwoutput" are resolved depending on whether this is the print
    ''' template.
    ''' </summary>
    Private Function InsertAproposAppearIfNode(ByRef objSegSSElem As IXMLDOMElement,
                    Optional ByRef blnToParentInserting As Boolean = False, Optional ByRef blnForExtranet_DONT_USE As Boolean = False,
                    Optional ByRef blnInPrintTemp As Boolean = False) As IXMLDOMElement
        'It is not inserted the if element for the extranet, and if the segment is non-field 
        '               (as xxx event segments)

        Dim strIfTest As String = AppearIf
        Dim strHiddenSgmsIf As String
        ' The test expects each hidden id to be enclosed in pipes. With $hiddenSgms '|3|12|', Id
        ' 12 is hidden, but Id 1 or 2 is not.
        strHiddenSgmsIf = "$hiddenSgms = '' or not(contains($hiddenSgms,'|" & Id & "|'))"
        ' The condition here always holds, so only the hidden-segments filter applies. It is
        ' applied only to area and element nodes, and any other node is returned unwrapped.
        If strIfTest = "" Or (strIfTest = "~kwinput" And Not blnInPrintTemp) _
                Or (strIfTest = "~kwoutput" And blnInPrintTemp) Then
            If mobjSegmElm.nodeName = "area" Or mobjSegmElm.nodeName = "element" Then
                InsertAproposAppearIfNode = rpU.InsertXSLIf(objSegSSElem, strHiddenSgmsIf)
            Else
                InsertAproposAppearIfNode = objSegSSElem
            End If
            Exit Function
        End If
        ' The condition never holds in this template, and the element is returned as it is,
        ' without the hidden-segments test.
        If strIfTest = "~kwinput" And blnInPrintTemp _
                Or (strIfTest = "~kwoutput" And Not blnInPrintTemp) Then
            InsertAproposAppearIfNode = objSegSSElem
        Else
            'objSegSSElem la etichetta span, con l'attributo aproposCode
            If blnInPrintTemp Then
                ' The dKeyNo variable is declared ahead of the xsl:if inserted below. The
                ' "~fndKey" lookup is matched without regard to case under Option Compare Text.
                If InStr(1, strIfTest, "~fndKey") > 0 Then
                    rpU.InsertXSLCallTemplate(rpU.InsertXSLVariable(objSegSSElem, "dKeyNo", , True), "getDKeyNo")
                End If
            End If
            ' When inserting into the parent, paths get the Name & "/" prefix and are resolved
            ' against the parent segment's reference.
            InsertAproposAppearIfNode =
                rpU.InsertXSLIf(objSegSSElem, "(" & TranslateExpressForXSLT(strIfTest, rXdU.GetOwnerDefName(mobjSegmElm),
                    IIf(blnToParentInserting = True, Name & "/", ""), "",
                    rXdU.GetSegmentReferenceInDocument(IIf(blnToParentInserting = True, CType(mobjSegmElm.parentNode, IXMLDOMElement), mobjSegmElm))) _
                    & ") and (" & strHiddenSgmsIf & ")")
        End If

    End Function
    ''' <summary>
    ''' Builds the appear-if test for a table header from a child's condition. It returns
    ''' objSegSSElem when no test applies.
    ''' </summary>
    Private Function InsertAproposAppearIfNodeForTbHd(ByRef objSegSSElem As IXMLDOMElement,
            ByRef objChldElm As IXMLDOMElement) As IXMLDOMElement
        Dim strIf As String = rpU.GetAttribute(objChldElm, "appear-if")
        Dim blnIsOutsideRef As Boolean
        Dim astrIfSplitted() As String
        Dim intIf As Short
        InsertAproposAppearIfNodeForTbHd = objSegSSElem

        If strIf = "" Or strIf = "~kwinput" Then
        Else
            If InStr(1, strIf, "~r") > 0 Then 'Single dist path is absolute or relative to model
                astrIfSplitted = Split(strIf, "~r") 'It can't arrive there from viewers
                ' Element 0 is the text before the first "~r", so only the later pieces hold
                ' paths.
                For intIf = 1 To UBound(astrIfSplitted)
                    ' Characters 2 to 7 follow the one-character marker that comes after "~r". A
                    ' path that does not climb "../../" points outside the row, and that drops the
                    ' whole condition.
                    If Mid(astrIfSplitted(intIf), 2, 6) <> "../../" Then
                        blnIsOutsideRef = True
                    Else
                        ' The header is evaluated two levels above the child, so "../../" becomes
                        ' "./". For example, "X../../a" becomes "X./a", keeping the leading
                        ' character.
                        astrIfSplitted(intIf) = Left(astrIfSplitted(intIf), 1) & "./" _
                            & Mid(astrIfSplitted(intIf), 8)
                    End If
                Next
                strIf = Join(astrIfSplitted, "~r")
            End If
            ' If any path points outside, no xsl:if is inserted and the header always shows.
            If Not blnIsOutsideRef Then
                InsertAproposAppearIfNodeForTbHd = rpU.InsertXSLIf(objSegSSElem,
                        TranslateExpressForXSLT(strIf, rXdU.GetOwnerDefName(objChldElm), "", "",
                            rXdU.GetSegmentReferenceInDocument(CType(objChldElm.parentNode.parentNode, IXMLDOMElement))))
            End If
        End If

    End Function
    Private Function InsertChhiddHTMLReadForArea(ByRef objSegSSElem As IXMLDOMElement, ByRef blnOnReptBrnch As Boolean) As IXMLDOMElement
        Dim objChildrOpenSgms As IXMLDOMNodeList
        Dim objChSgmElem As IXMLDOMElement
        Dim objSplActElem As IXMLDOMElement
        Dim strBrancVal As String
        Dim blnRepBrnch As Boolean
        Dim objBrnDivElm As IXMLDOMElement 'The div that comprehends all children elements
        Dim objTestPMElem As IXMLDOMElement

        ' Non-area segments get no container and are returned unchanged.
        If SegmentType <> "area" Then
            InsertChhiddHTMLReadForArea = objSegSSElem
            Exit Function
        End If
        objBrnDivElm = rpU.InsertElm(objSegSSElem, "div")
        objBrnDivElm.setAttribute("id", "ac_" & HReadShtBrn)
        objBrnDivElm.setAttribute("style", "padding-left:35px")
        objBrnDivElm.setAttribute("onclick", "ccBubb()")
        If IsItTableFaceArea Then
            ' A different class is used when at least one non-inline child is shown without a
            ' condition or with "~kwinput".
            If mobjSegmElm.selectNodes("element[@concept!='inline' and (not(@appear-if) or @appear-if='' or @appear-if='~kwinput')]").length > 0 Then
                objBrnDivElm.setAttribute("class", "tbArCntMt")
            Else
                objBrnDivElm.setAttribute("class", "tbArCnt")
            End If
        Else
            objBrnDivElm.setAttribute("class", "cmnArCnt backCnt" & SegmentLevel)
        End If
        If IsItTableFaceArea Then InsertRPosNode(objBrnDivElm, False, False, True)
        If Repeatable Or blnOnReptBrnch Then
            ' On a repeating branch the id extends the branch id received from the parent.
            ' Otherwise it starts from this segment's own short branch.
            If mblnOnRepBrn Then 'Before the xsl:for-each
                strBrancVal = "concat($parBrn, '_" & Short_Renamed & "'"
            Else 'Repeatable segment arrives here just when it is repeated, in an earlier occurence (table)
                strBrancVal = "concat('" & rXdU.GetSegmentShortBranch(mobjSegmElm) & "'"
            End If
            ' Repeatable segments add the occurrence key, with '#' turned into '_'. With $parBrn
            ' 'a_b', Short_Renamed 'c' and @skey '#2', the result is 'a_b_c___2'.
            If Repeatable Then strBrancVal &= ",'__', translate(@skey, '#', '_')"
            strBrancVal &= ")"
            rpU.InsertXSLVariable(objBrnDivElm, "segBrn", strBrancVal)
        End If
        ' A table-face area returns the container itself, and its children are not applied here.
        If IsItTableFaceArea Then
            InsertChhiddHTMLReadForArea = objBrnDivElm
            Exit Function
        End If

        ' The returned xsl:if covers the closed state. Opened children are applied under the
        ' opposite test, so only one of the two renders.
        InsertChhiddHTMLReadForArea = rpU.InsertXSLIf(objBrnDivElm, "$plMn!='+'")
        ' Only children marked opened and having a name are applied. Their name is the select
        ' path.
        objChildrOpenSgms = mobjSegmElm.selectNodes("element[@opened='true' and @name]")
        If objChildrOpenSgms.length > 0 Then
            objTestPMElem = rpU.InsertXSLIf(objBrnDivElm, "not($plMn!='+')")
            blnRepBrnch = Repeatable Or mblnOnRepBrn
            For Each objChSgmElem In objChildrOpenSgms
                objSplActElem = rpU.InsertElm(objTestPMElem, "xsl:apply-templates")
                objSplActElem.setAttribute("select", objChSgmElem.getAttribute("name"))
                ' parBrn is passed only on a repeated branch, so the child template can build its
                ' own segBrn from this one.
                If blnRepBrnch Then rpU.InsertXSLWithParam(objSplActElem, "parBrn", "$segBrn")
            Next
        End If
    End Function

End Class
