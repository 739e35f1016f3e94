' Builds the XSLT and HTML pieces for one segment's form field: a value expression shaped by the
' field's display template, a select list whose options come from another repeating segment or
' table, and an image field with preview and tool buttons. InsertLkOItemsTemp calls GetInpValueRef
' once for each option's main value and once for each extra listed element. GetInpValueRef returns
' either the raw XPath or "$fval" after inserting an xsl:variable under the given parent. Field
' settings such as FTypePart1, FTypePart2, XSLTName and Initial come from the surrounding class,
' and Option Compare Text makes the = and Select Case tests here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports MSXML2
Imports adxXsltFunctions

Partial Friend Class CblvCrpXDSSegment


    ''' <summary>
    ''' Returns the XPath that yields the display value for strThisRef. blnCenter and blnRight are
    ''' only ever set to True here, never reset, so callers read them as alignment hints. When a
    ''' "$fval" variable is returned, it is declared as a child of objParNd, so the caller must emit
    ''' its value-of inside that same parent after this call.
    ''' </summary>
    Private Function GetInpValueRef(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef blnCenter As Boolean, ByRef blnRight As Boolean, Optional ByRef blnForExtranet_DONT_USE As Boolean = False, Optional ByRef strThisRef As String = "", Optional ByRef blnInsertDrd As Boolean = False, Optional ByRef strTmpName As String = "") As String
        Dim objTmpElm As MSXML2.IXMLDOMElement
        Dim objRadioTemp As MSXML2.IXMLDOMElement
            GetInpValueRef = ""
            If strThisRef = "" Then strThisRef = "."
            If strTmpName = "" Then strTmpName = XSLTName
            ' For a PseudoSource of the form "count::expr", the translated expr replaces the
            ' passed reference entirely.
            If rpU.SubstrBefore(PseudoSource, "::") = "count" Then
                strThisRef = TranslateExpressForXSLT(rpU.SubstrAfter(PseudoSource, "::"), OwnDocName, "", "", "")
            End If
            ' Template names without a leading underscore are user templates called by name;
            ' underscore names are handled inline below. A user template with blnInsertDrd False
            ' leaves the result as the empty string.
            If Left(strTmpName, 1) <> "_" Then
                If blnInsertDrd Then
                    ' The template is looked for first among the top-level children of the
                    ' stylesheet that contains objParNd, then in WorkTableBodyXSL, and is copied
                    ' over once, so later calls find it on the first lookup.
                    objTmpElm = objParNd.selectSingleNode("/*/*[local-name()='template' and @name='" & strTmpName & "']")
                    If objTmpElm Is Nothing Then
                        objTmpElm = rpCreatingPgs.WorkTableBodyXSL.SelectSingleNode("/*/*[@name='" & strTmpName & "']")
                        If objTmpElm Is Nothing Then
                            'log error: control type
                            GetInpValueRef = strThisRef
                            Exit Function
                        Else
                            ' A deep clone is appended, so WorkTableBodyXSL keeps its own copy.
                            objParNd.ownerDocument.documentElement.appendChild(objTmpElm.cloneNode(True))
                        End If
                    End If
                    objRadioTemp = rpU.InsertXSLVariable(objParNd, "fval")
                    rpU.InsertXSLCallTemplate(objRadioTemp, strTmpName, "value", strThisRef)
                    GetInpValueRef = "$fval"
                End If
            Else
                Select Case strTmpName
                    Case "_varc", "_text", "_bool"
                        GetInpValueRef = strThisRef
                        ' Only short varchar fields are centered: with FTypePart1 "10" the value
                        ' 10 is below 11, while "40" stays left.
                        If strTmpName = "_varc" And rpU.ConvertToInt(FTypePart1) < 11 Then
                            blnCenter = True
                        End If
                    Case "_char", "_time"
                        GetInpValueRef = strThisRef
                        blnCenter = True
                    Case "_date"
                        objRadioTemp = rpU.InsertXSLVariable(objParNd, "fval")
                        ' The call-template is created under objParNd and then appended to the
                        ' variable, which moves it there, because appendChild relocates a node
                        ' already in the tree.
                        objRadioTemp.appendChild(rpU.InsertXSLCallTemplate(objParNd, "_date", "value", strThisRef))
                        GetInpValueRef = "$fval"
                        blnCenter = True
                    Case "_dttm"
                        objRadioTemp = rpU.InsertXSLVariable(objParNd, "fval")
                        objRadioTemp.appendChild(rpU.InsertXSLCallTemplate(objParNd, "_dttm", "value", strThisRef))
                        GetInpValueRef = "$fval"
                        blnCenter = True
                    Case Else
                        'number
                        objTmpElm = rpCreatingPgs.WorkTableBodyXSL.SelectSingleNode("/*/*[@name='" & strTmpName & "']/*[contains(@select, 'format-number')]")
                        If FTypePart2 = "unders" Then
                            rpU.InsertXSLVariable(objParNd, "fv1", Replace(objTmpElm.getAttribute("select"), "$value", strThisRef))
                            ' Left-pads the formatted number to MaxTextLen(False) characters taken
                            ' from GetUnders. XPath substring(s,0,n) returns n-1 characters, so
                            ' with width 8 and $fv1 "1,234" the expression 1+8-5=4 gives 3 padding
                            ' characters and 8 in total.
                            rpU.InsertXSLVariable(objParNd, "fval", "concat(substring('" & rpU.GetUnders(MaxTextLen(True), UseThSeparators) & "',0," & (1 + MaxTextLen(False)) & " - string-length($fv1)), $fv1)")
                        ElseIf objTmpElm Is Nothing Then
                            rpU.InsertXSLVariable(objParNd, "fval", strThisRef)
                        Else
                            rpU.InsertXSLVariable(objParNd, "fval", Replace(objTmpElm.getAttribute("select"), "$value", strThisRef))
                        End If
                        GetInpValueRef = "$fval"
                        blnRight = True
                End Select
            End If
    End Function


    ''' <summary>
    ''' Fills the select objSelElm with one option for each distinct value in the linked repeating
    ''' segment or table named by strLnkOffr. It then adds an option for Initial and, when needed, a
    ''' marked option keeping a current value that no longer appears in the list. Any unresolvable
    ''' reference jumps to NoItems, which disables the select instead.
    ''' </summary>
    Private Sub InsertLkOItemsTemp(ByRef objSelElm As MSXML2.IXMLDOMElement, ByRef strLnkOffr As String)
        Dim objOwnDocDefRootElm As MSXML2.IXMLDOMElement
        Dim objCntElm As MSXML2.IXMLDOMElement
        Dim objForEachLnkItmElm As MSXML2.IXMLDOMElement
        Dim objOptElm As MSXML2.IXMLDOMElement
        Dim strTmpLnkOffr As String
        Dim arrTmpParts() As String
        Dim blnCenter As Boolean
        Dim blnRight As Boolean
        Dim strTmpFltr As String
        Dim objForEachElm As MSXML2.IXMLDOMElement
        Dim i As Short
        Dim objIfElm As MSXML2.IXMLDOMElement
        Dim strElemIdent As String
        Dim strContName As String
        Dim strSegmRef As String
        Dim strCont As String
        Dim strTmpRef As String
        Dim strPath As String
        Dim strStartXPath As String
        Dim objRepElm As MSXML2.IXMLDOMElement
        Dim objRepCntElm As MSXML2.IXMLDOMElement
            strContName = ""
            objOwnDocDefRootElm = OwnDocDefNd
            ' ReDim to n gives n+1 empty items, and joining them with "/.." then dropping the
            ' first character yields n ".." steps: n=2 gives "../..", n=0 gives "". This climbs
            ' from the segment back to the document root in the generated XSLT.
            ReDim arrTmpParts(mobjSegmElm.selectNodes("ancestor::*[ancestor::DocumentDef]").length)
            strStartXPath = Mid(Join(arrTmpParts, "/.."), 2)
            strTmpLnkOffr = (rpU.GetWordValue(strLnkOffr, "repeat-reference"))
            If strTmpLnkOffr = "" Then
                'No reference to repeating segment or table
            Else
                ' A leading "." marks a reference relative to this segment. Only the absolute
                ' branch builds strContName from the climbing prefix.
                If Left(strTmpLnkOffr, 1) = "." Then
                    objCntElm = mobjSegmElm.selectSingleNode(rXdU.ConvertSimpRefToXDSPath(strTmpLnkOffr, False))
                    strSegmRef = rXdU.GetSegmentReferenceInDocument(objCntElm)
                Else
                    strContName = strStartXPath & strTmpLnkOffr
                    objCntElm = objOwnDocDefRootElm.selectSingleNode("content" & rXdU.ConvertSimpRefToXDSPath(strTmpLnkOffr, False))
                    strSegmRef = strTmpLnkOffr
                End If
                If objCntElm Is Nothing Then 'malformed reference

                Else
                    strTmpFltr = rpU.GetWordValue(strLnkOffr, "items-filter")
                    If strTmpFltr <> "" Then 'a filter of items
                        ' The filter is split on "~". Item 0 is kept unchanged, and each later
                        ' item is a reference tagged by its first character.
                        arrTmpParts = Split(strTmpFltr, "~")
                        For i = 1 To UBound(arrTmpParts)
                            If Left(arrTmpParts(i), 1) = "r" Then
                                objRepElm = mobjSegmElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(Mid(arrTmpParts(i), 3)))
                                If objRepElm Is Nothing Then 'malformed reference
                                    GoTo NoItems
                                Else
                                    ' An "r" reference is resolved from this segment and bound
                                    ' once, outside the loop, to an "e"+id variable. The filter
                                    ' then compares each linked row against that fixed value
                                    ' rather than a path evaluated per row.
                                    rpU.InsertXSLVariable(objSelElm, "e" & objRepElm.getAttribute("id"), Mid(arrTmpParts(i), 3) & "[1]", True)
                                    arrTmpParts(i) = "$e" & objRepElm.getAttribute("id")
                                End If
                            ElseIf Left(arrTmpParts(i), 1) = "a" Then
                                objRepCntElm = objOwnDocDefRootElm.selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(Mid(arrTmpParts(i), 3)))
                                If objRepCntElm Is Nothing Then 'malformed reference
                                    GoTo NoItems
                                Else
                                    ' An "a" reference is rewritten as an "r" reference relative
                                    ' to the linked segment, keeping its second character, so it
                                    ' is evaluated on each linked row.
                                    arrTmpParts(i) = "r" & Mid(arrTmpParts(i), 2, 1) & rpU.GetRelRefBetweenGnrl(strSegmRef, Mid(arrTmpParts(i), 3))
                                End If
                            End If
                        Next i
                        ' The rewritten filter becomes a predicate on the for-each path. Variables
                        ' already inserted for earlier parts stay in place if a later part jumps
                        ' to NoItems.
                        strContName = strContName & "[" & rpU.TranslateExpressForXSLT(Join(arrTmpParts, "~"), rpU.GetChildNdText(objOwnDocDefRootElm, "name")) & "]"
                    End If
                    If objCntElm.nodeName = "area" Then
                        strTmpRef = rpU.GetWordValue(strLnkOffr, "element-reference")
                        objForEachLnkItmElm = objOwnDocDefRootElm.selectSingleNode("content" & rXdU.ConvertSimpRefToXDSPath(strTmpRef, False))
                        If objForEachLnkItmElm Is Nothing Then 'malformed reference
                            GoTo NoItems
                        End If
                        ' For an area the option value is the column under each row. Example:
                        ' segment "/a/t" and element "/a/t/c" give strPath "./c[1]" and
                        ' strElemIdent ending in "/c".
                        strPath = "." & Mid(strTmpRef, Len(strSegmRef) + 1) & "[1]"
                        strElemIdent = strContName & Mid(strTmpRef, Len(strSegmRef) + 1)
                    Else
                        objForEachLnkItmElm = objCntElm
                        strPath = "."
                        strElemIdent = strContName
                    End If

                    ' actVal captures the field's current value before the for-each changes the
                    ' context node.
                    rpU.InsertXSLVariable(objSelElm, "actVal", ".")

                    objForEachElm = rpU.InsertXSLForEach(objSelElm, strContName)
                    rpU.InsertXSLVariable(objForEachElm, "d" & Id, strPath)

                    ' Skips a row when an earlier sibling has the same value, so each value yields
                    ' one option.
                    objIfElm = rpU.InsertXSLIf(objForEachElm, "not(preceding-sibling::" & objCntElm.getAttribute("name") + "[" & strPath + " = $d" & Id + "])")

                    objOptElm = rpU.InsertElm(objIfElm, "option")
                    objOptElm.setAttribute("value", "{" & strPath & "}")
                    rpU.InsertXSLAttribute(rpU.InsertXSLIf(objOptElm, strPath & " = $actVal"), "selected")

                    ' The display text is formatted by the field's own template name (XSLTName),
                    ' which is inserted into the stylesheet if needed.
                    strCont = GetInpValueRef(objOptElm, blnCenter, blnRight, , strPath, True)
                    rpU.InsertXSLValueOf(objOptElm, strCont)

                    strTmpLnkOffr = rpU.GetWordValue(strLnkOffr, "next-element-list")
                    If strTmpLnkOffr <> "" Then
                        rpU.InsertElm(objOptElm, "xsl:text").text = " ("
                        arrTmpParts = Split(strTmpLnkOffr, ",")
                        For i = 0 To UBound(arrTmpParts)
                            If i > 0 Then rpU.InsertElm(objOptElm, "xsl:text").text = "; "
                            ' Each extra element is shown from its first occurrence in the row and
                            ' formatted with the template named in its definition's xslt
                            ' attribute. An empty attribute falls back to XSLTName.
                            strCont = GetInpValueRef(objOptElm, blnCenter, blnRight, , rpU.GetRelRefBetweenGnrl(strSegmRef, arrTmpParts(i)) & "[1]", True, rpU.GetAttribute(objOwnDocDefRootElm.selectSingleNode("content" & rXdU.ConvertSimpRefToXDSPath(arrTmpParts(i), False)), "xslt"))
                            rpU.InsertXSLValueOf(objOptElm, strCont)
                        Next i
                        rpU.InsertElm(objOptElm, "xsl:text").text = ")"
                    End If
                    objOptElm = rpU.InsertElm(objSelElm, "option")
                    ' The Initial option is selected when the stored value equals Initial.
                    rpU.InsertXSLAttribute(rpU.InsertXSLIf(objOptElm, "$actVal='" & Initial & "'"), "selected")
                    rpU.ApndTextNd(objOptElm, rpLang("CblvCrpXDSSegment", 3, 3, 1))
                    objOptElm.setAttribute("value", Initial)

                    'If this value refers to an element which is missing, put the current value
                    objIfElm = rpU.InsertXSLIf(objSelElm, "$actVal!='" & Initial & "' and not(" & strElemIdent & "[.=$actVal])")
                    objOptElm = rpU.InsertElm(objIfElm, "option")
                    objOptElm.setAttribute("value", "{$actVal}")
                    objOptElm.setAttribute("class", "wrongAlb")
                    objOptElm.setAttribute("selected", "")
                    objOptElm.text = rpLang("CblvCrpXDSSegment", 3, 4, 1)
                    ' Exit Sub keeps the successful path from also running the NoItems block
                    ' below.
                    Exit Sub
                End If
            End If
' Reached when there is no repeat-reference, the container is missing, or a filter or element
' reference fails to resolve; the select is left disabled with one empty, selected option.
NoItems:
            rpU.InsertXSLAttribute(objSelElm, "disabled", True)
            objOptElm = rpU.InsertElm(objSelElm, "option")
            objOptElm.text = rpLang("CblvCrpXDSSegment", 3, 5, 1)
            objOptElm.setAttribute("selected", "")
            objOptElm.setAttribute("value", "")
    End Sub

    ''' <summary>
    ''' Emits an image field under objParElm. The table's onclick passes the clicked element's name
    ''' to udoc.driv.imgChng, so the "load" and "prew" names on the div and images act like the
    ''' same-named tool buttons.
    ''' </summary>
    Private Sub InsertImgElems(ByRef objParElm As MSXML2.IXMLDOMElement)
        Dim objGrpElm As MSXML2.IXMLDOMElement
        Dim objDivElm As MSXML2.IXMLDOMElement
        Dim objImgElm As MSXML2.IXMLDOMElement
        Dim objTRElm As MSXML2.IXMLDOMElement
        Dim objTDElm As MSXML2.IXMLDOMElement
        Dim objChooseElm As MSXML2.IXMLDOMElement
        Dim objWhnElm As MSXML2.IXMLDOMElement
        Dim objVarElm As MSXML2.IXMLDOMElement
            rpU.InsertElm(objParElm, "br")
            objGrpElm = rpU.InsertElm(objParElm, "table", False, , "", False)
            objGrpElm.setAttribute("class", "imgtab")
            objGrpElm.setAttribute("onclick", "udoc.driv.imgChng(this, event.srcElement.name)")
            objGrpElm = rpU.InsertElm(objGrpElm, "tbody")
            objTRElm = rpU.InsertElm(objGrpElm, "tr")
            objTDElm = rpU.InsertElm(objTRElm, "td")
            ' An empty field value shows a placeholder div instead of an image.
            objChooseElm = rpU.InsertXSLChooseAndWhen(objTDElm, ".=''", True)
            objChooseElm = objChooseElm.parentNode
            objDivElm = rpU.InsertElm(CType(objChooseElm.firstChild, MSXML2.IXMLDOMElement), "div")
            objDivElm.text = rpLang("CblvCrpXDSSegment", 3, 6, 1)
            objDivElm.setAttribute("class", "noimag")
            objDivElm.setAttribute("name", "load")
            objWhnElm = rpU.InsertXSLWhen(objChooseElm, "@source[.!='']")
            objImgElm = rpU.InsertElm(objWhnElm, "img")
            ' A non-empty @source builds the image URL from the value, the source and $sessionId.
            objImgElm.setAttribute("src", "/{.}?{@source}~session={$sessionId}")
            objImgElm.setAttribute("name", "prew")
            objImgElm.setAttribute("alt", "{.}")
            ' A size part of "0" means no width or height attribute, leaving the image at its
            ' natural size.
            If FTypePart1 <> "0" Then objImgElm.setAttribute("width", FTypePart1)
            If FTypePart2 <> "0" Then objImgElm.setAttribute("height", FTypePart2)
            ' dadKey is declared before the image that uses {$dadKey}, because an XSLT variable
            ' must be in scope where it is referenced.
            objVarElm = rpU.InsertXSLVariable(objChooseElm.lastChild, "dadKey")
            rpU.InsertXSLCallTemplate(objVarElm, "getDadKey")
            objImgElm = rpU.InsertElm(objChooseElm.lastChild, "img")
            ' The choose's last child addresses the image by document type, $dKeyNo, DADId joined
            ' with dadKey, and DADFieldId.
            objImgElm.setAttribute("src", "/{.}?type=" & OwnDbDocName & "~key={$dKeyNo}~arrayid=" & DADId & "{$dadKey}~fieldid=" & DADFieldId & "~session={$sessionId}")
            objImgElm.setAttribute("name", "prew")
            objImgElm.setAttribute("alt", "{.}")
            If FTypePart1 <> "0" Then objImgElm.setAttribute("width", FTypePart1)
            If FTypePart2 <> "0" Then objImgElm.setAttribute("height", FTypePart2)
            objTDElm = rpU.InsertElm(objTRElm, "TD")
            objTDElm.setAttribute("style", "vertical-align: top")
            ' Each tool's name is what imgChng receives when it is clicked.
            AddOneImgTool(objTDElm, "load", True, "filesystem.png", rpLang("CblvCrpXDSSegment", 3, 7, 1), False)
            AddOneImgTool(objTDElm, "book", False, "img-book.png", rpLang("CblvCrpXDSSegment", 3, 8, 1))
            AddOneImgTool(objTDElm, "getb", False, "book-img.png", rpLang("CblvCrpXDSSegment", 3, 9, 1))
            AddOneImgTool(objTDElm, "prew", False, "preview.png", rpLang("CblvCrpXDSSegment", 3, 10, 1))
            AddOneImgTool(objTDElm, "cler", True, "clear.png", rpLang("CblvCrpXDSSegment", 3, 11, 1))
    End Sub

End Class
