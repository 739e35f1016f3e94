' Builds the XSL output for one segment's form field by choosing an HTML control from FTypePart0
' and appending it under a given parent element. InsertInputElems picks the control kind and then
' decides whether it is always disabled or only disabled when the edit-if variable is true.
' InsFldElm creates the element and sets the attributes its flags ask for, and
' InsertProposalDisblAttr adds the conditional disabled attribute. Several later steps find the
' control through lastChild, so it must be the most recent child inserted. Option Compare Text
' makes every string comparison here case-insensitive, including the Select Case on type codes and
' the Access checks.
Option Compare Text

Partial Friend Class CblvCrpXDSSegment

#Region " -- Enums --"
#End Region

#Region " -- Declarations --"
#End Region

#Region " --- Methods ---"
    Private Sub InsertInputElems(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strParEdtIf As String)
        Dim objInp As MSXML2.IXMLDOMElement

        Dim strEdtIf As String = ""
        Dim strPartFdk As String = ""
        Dim strEditIfFormElem As String = ""

        ' A Source starting with "count::" declares an XSL variable cntWidth. It is 20 when
        ' @manual is 'true' or missing, and 0 otherwise, and InsFldElm later subtracts it from the
        ' field width.
        If Left(Source, 7) = "count::" Then
            Dim objCntDif As MSXML2.IXMLDOMElement = RpTransfer.rpU.InsertXSLVariable(objParNd, "cntWidth", "", False, False)
            objInp = RpTransfer.rpU.InsertXSLChooseAndWhen(objCntDif, "@manual='true' or not(@manual)", True, False, "", "")
            objInp.text = "20"
            objInp.nextSibling.text = "0"
        End If

        Select Case FTypePart0
            Case "txf"
                ' The eleventh argument is passed only for date fields, so only date inputs get
                ' the click handler. The last argument makes the input a password box when
                ' FTypePart2 is "password".
                InsFldElm(objParNd, "input", , True, True, True, DTypePart0 = "date", True, , True, True, True, , , , , , , , , FTypePart2 = "password")

            Case "txa"
                InsFldElm(objParNd, "textarea", False, False, True, True, False, True, False, True, False, True, True, True, False, False, False, False, "", False, False)
                ' The value-of goes inside the textarea just created, so the node text becomes the
                ' textarea content instead of a value attribute.
                RpTransfer.rpU.InsertXSLValueOf(objParNd.lastChild, ".", False)

            Case "drd"
                ' With a linked offer, a real select is built and filled from LinkedOffer.
                ' Otherwise the value is kept in a hidden input, and a button that opens udrdw
                ' shows it.
                If LinkedOfferDefined Then
                    InsFldElm(objParNd, "select", , , True, True, , True, True, , True, True, , , , , , , LinkedOffer)
                Else
                    InsFldElm(objParNd, "input")
                    RpTransfer.rpU.SetAttrib(objParNd.lastChild, "value", "{.}")
                    RpTransfer.rpU.SetAttrib(objParNd.lastChild, "style", "display:none")
                    InsFldElm(objParNd, "button", , , True, , True, , True, True, True, True)
                    With objParNd
                        RpTransfer.rpU.SetAttrib(.lastChild, "class", "dropdown CH{@changed}" & IIf(RpTransfer.rpU.SubstrBefore(Me.Source, ":") = "foreign", " {@fg}", ""))
                        RpTransfer.rpU.SetAttrib(.lastChild, "onfocus", "udoc.driv.focusDrd(this)")
                        RpTransfer.rpU.SetAttrib(.lastChild, "onclick", "udrdw.show(this" & IIf(ConditionalOptions, ", false, true", "") & ")")
                        RpTransfer.rpU.SetAttrib(.lastChild, "selectName", SelectName)
                        ' Calls the drd_<Id> template inside the button, passing the current node
                        ' as its value.
                        RpTransfer.rpU.InsertXSLCallTemplate(.lastChild, "drd_" & Me.Id, "value", ".", "", "", False, False, False)
                        CreateXslHrLangForDrd()
                    End With
                End If

            Case "chb"
                InsFldElm(objParNd, "input", False, False, True, False, True, False, False, True, False, True, False, False, True, False, False, False, "", False, False)
                ' The checkbox gets a checked attribute only when the node text is 'true'.
                RpTransfer.rpU.InsertElm(RpTransfer.rpU.InsertXSLIf(objParNd.lastChild, ".='true'", False, Nothing), "xsl:attribute", False, Nothing, "", False).setAttribute("name", "checked")
                RpTransfer.rpU.SetAttrib(objParNd.lastChild, "onfocus", "udoc.driv.focusDrd(this)")

            ' Yes/no pair: a label span and checkbox for 'true', then a label span and checkbox
            ' for 'false'. Each span forwards a click to the checkbox right after it, so this
            ' insertion order must be kept.
            Case "chd"
                With RpTransfer.rpU.InsertElm(objParNd, "span", False, Nothing, "", False)
                    .setAttribute("class", "elblNext yesNoLbl")
                    .setAttribute("onclick", "this.nextSibling.click()")
                    .text = " " & Me.FTypePart1 & ": "
                End With
                InsFldElm(objParNd, "input", , , True, , True, , , True, , True, , , True)
                RpTransfer.rpU.InsertElm(RpTransfer.rpU.InsertXSLIf(objParNd.lastChild, ".='true'", False, Nothing), "xsl:attribute", False, Nothing, "", False).setAttribute("name", "checked")
                RpTransfer.rpU.SetAttrib(objParNd.lastChild, "onfocus", "udoc.driv.focusDrd(this, true)")
                With RpTransfer.rpU.InsertElm(objParNd, "span", False, Nothing, "", False)
                    .setAttribute("class", "elblNext")
                    .setAttribute("onclick", "this.nextSibling.click()")
                    .text = " " & Me.FTypePart2 & ": "
                End With
                ' The twentieth argument makes this box's click handler pass true, where the first
                ' box passes false.
                InsFldElm(objParNd, "input", , , True, , True, , , True, , True, , , True, , , , , True)
                RpTransfer.rpU.InsertElm(RpTransfer.rpU.InsertXSLIf(objParNd.lastChild, ".='false'", False, Nothing), "xsl:attribute", False, Nothing, "", False).setAttribute("name", "checked")
                RpTransfer.rpU.SetAttrib(objParNd.lastChild, "onfocus", "udoc.driv.focusDrd(this, false)")

            Case "img"
                InsertImgElems(objParNd)
            Case "vid"
                InsertVidElems(objParNd)
            Case "fil"
                RpTransfer.rpU.InsertXSLCallTemplate(objParNd, "makeSegmentImgInput", "", "", "", "", False, False, False)
        End Select

        If strPartFdk <> "" Then
            strEdtIf = GetFDKRefFromSeg()
        End If
        ' Read-only fields, and selectable fields whose SelectNumStr is at most one character, are
        ' disabled outright. A file field is the call-template element, so it gets a disabled
        ' parameter instead of an attribute.
        If Access = "read-only" Or (Access = "selectable" And Len(SelectNumStr) <= 1) Then
            If FTypePart0 = "fil" Then RpTransfer.rpU.InsertXSLWithParam(objParNd.lastChild, "disabled", "true()", False, False) Else RpTransfer.rpU.SetAttrib(objParNd.lastChild, "disabled", "")
            ' For chd, lastChild is the 'false' checkbox and two siblings back is the 'true'
            ' checkbox, so both are disabled.
            If FTypePart0 = "chd" Then RpTransfer.rpU.SetAttrib(objParNd.lastChild.previousSibling.previousSibling, "disabled", "")
        Else
            ' Otherwise the field is disabled only when the XSL variable named by
            ' mstrEditIfVarName equals 'true'.
            If mstrEditIfVarName <> "" Then
                strEditIfFormElem = "$" & mstrEditIfVarName & "='true'" & IIf(strPartFdk = "", "", " or (" & strPartFdk & "='' and " & strEdtIf & " > 0)")
            ElseIf strPartFdk <> "" Then
                strEditIfFormElem = strPartFdk & "='' and " & strEdtIf & " > 0"
            End If
        End If
        If strEditIfFormElem <> "" Then
            If FTypePart0 = "fil" Then RpTransfer.rpU.InsertXSLWithParam(objParNd.lastChild, "disabled", strEditIfFormElem, False, False) Else InsertProposalDisblAttr(objParNd.lastChild, strEditIfFormElem)
            If FTypePart0 = "chd" Then InsertProposalDisblAttr(objParNd.lastChild.previousSibling.previousSibling, strEditIfFormElem)
        End If
        ' Appended last so that every lastChild lookup above still finds the field element.
        RpTransfer.rpU.AppendTxtNd(objParNd, CreateSrcMechTypeMark(""))
    End Sub

    ''' <summary>
    ''' Wraps an xsl:attribute named disabled in an xsl:if on the test. With no test given, the test
    ''' is built from mstrEditIfVarName plus strAddCondition. If both are empty, nothing is
    ''' inserted.
    ''' </summary>
    Private Sub InsertProposalDisblAttr(ByRef objParNd As MSXML2.IXMLDOMElement, Optional ByRef strTest As String = "", Optional ByRef strAddCondition As String = "")
        If strTest = "" Then
            If mstrEditIfVarName <> "" Then strTest = "$" & mstrEditIfVarName & "='true'" & strAddCondition
        End If
        If strTest <> "" Then RpTransfer.rpU.InsertXSLAttribute(RpTransfer.rpU.InsertXSLIf(objParNd, strTest, True, Nothing), "disabled", False)
    End Sub

    ''' <summary>
    ''' Creates one element under objParNd and sets only the attributes whose flags are true. Width,
    ''' height, cols and rows come from FTypePart1 and FTypePart2.
    ''' </summary>
    Private Sub InsFldElm(ByRef objParNd As MSXML2.IXMLDOMElement, ByRef strTagName As String, Optional ByRef blnForExtranet_DONT_USE As Boolean = False, Optional ByRef bValue As Boolean = False, Optional ByRef bClass As Boolean = False, Optional ByRef bOnBlur As Boolean = False, Optional ByRef bOnClick As Boolean = False, Optional ByRef bOnFocus As Boolean = False, Optional ByRef bOnChange As Boolean = False, Optional ByRef bOnKeyDown As Boolean = False, Optional ByRef bStyle As Boolean = False, Optional ByRef bTitle As Boolean = False, Optional ByRef bCols As Boolean = False, Optional ByRef bRows As Boolean = False, Optional ByRef bTypeChb As Boolean = False, Optional ByRef bSrc As Boolean = False, Optional ByRef bHeight As Boolean = False, Optional ByRef bWidth As Boolean = False, Optional ByRef sLinkedOffer As String = "", Optional ByRef bAdd As Boolean = False, Optional ByRef bPwd As Boolean = False)
        Dim objInpElm As MSXML2.IXMLDOMElement
        Dim style As String = "font-size:{$inputFontSize}px;"

        Dim bAlignCenter As Boolean
        Dim bAlignRight As Boolean

        Dim strStyle As String = ""
        If bStyle Then
            If Left(Source, 7) = "count::" Then
                ' For example, with ElemFieldWidth 200 this gives "width: {200 - $cntWidth}px;",
                ' which renders as 180px when cntWidth is 20.
                strStyle = "width: {" & ElemFieldWidth & " - $cntWidth}px;" & style
            Else
                strStyle = "width: " & ElemFieldWidth & "px;" & style
            End If
        End If

        ' GetInpValueRef can set the alignment flags through ByRef. An empty reference falls back
        ' to the current node.
        Dim strValueRef As String = GetInpValueRef(objParNd, bAlignCenter, bAlignRight, False, "", False, "")
        If strValueRef = "" Then strValueRef = "."
        If bAlignCenter Then strStyle = strStyle & "text-align:center;"
        If bAlignRight Then strStyle = strStyle & "text-align:right;"

        objInpElm = RpTransfer.rpU.InsertElm(objParNd, strTagName, False, Nothing, "", False)
        Select Case strTagName
            Case "span", "textarea", "input", "select"
                objInpElm.setAttribute("name", "inp")
            Case "img"
                objInpElm.setAttribute("name", "inp")
                objInpElm.setAttribute("alt", "{.}")
        End Select

        Const cstrFuncName As String = "udoc.driv"
        With objInpElm
            If bTypeChb Then .setAttribute("type", "checkbox")
            If bPwd And Not bTypeChb Then .setAttribute("type", "password")
            If bClass Then .setAttribute("class", _
                Me.InputStyleClass & " {@w} CH{@changed}" & _
                IIf(strTagName = "TEXTAREA", " txaMrg", "") & _
                IIf(RpTransfer.rpU.SubstrBefore(Me.Source, ":") = "foreign", " {@fg}", ""))
            If bValue Then
                .setAttribute("value", "{" & strValueRef & "}")
            End If
            If bSrc Then .setAttribute("src", "{.}")
            If bWidth Then .setAttribute("width", FTypePart1)
            If bHeight Then .setAttribute("height", FTypePart2)
            If bOnClick Then .setAttribute("onclick", cstrFuncName & ".click(this, " & IIf(bAdd, "true", "false") & ")")
            If bOnFocus Then .setAttribute("onfocus", cstrFuncName & ".focus(this)")
            If bOnBlur Then .setAttribute("onblur", cstrFuncName & ".blur(this)")
            If bOnChange Then .setAttribute("onchange", cstrFuncName & ".click(this, " & IIf(bAdd, "true", "false") & ")")
            If strStyle <> "" Then .setAttribute("style", strStyle)
            If bCols Then .setAttribute("cols", FTypePart1)
            If bRows Then
                ' A FTypePart2 starting with "-" makes the row count grow with the text. The
                ' subtraction is done before concatenation, so with FTypePart1 60 and
                ' PagesAutoTxaCharLen 10 the divisor is 50. A text of 120 characters then gives
                ' ceiling(121 div 50) + 1 = 4 rows.
                If Left(FTypePart2, 1) = "-" Then
                    Dim shtWidth As Short = RpTransfer.rpU.ConvertToInt(Me.FTypePart1)
                    .setAttribute("rows", "{ceiling((string-length(.) + 1) div " & shtWidth - RpTransfer.rpSettings.AppSettings.PagesAutoTxaCharLen & ") + 1}")
                Else
                    .setAttribute("rows", FTypePart2)
                End If
                ' When bStyle is false the style attribute has not been set yet, so font-size and
                ' any alignment are added here.
                If Not bStyle Then .setAttribute("style", style & strStyle)
            End If
            If bTitle Then .setAttribute("title", "{$lg_" & Id & "_lbl}: {$lg_" & Id & "_dsc}")
        End With

        ' Options are filled in only for a select, even if a linked offer is passed with another
        ' tag.
        If sLinkedOffer <> "" And strTagName = "select" Then
            InsertLkOItemsTemp(objInpElm, sLinkedOffer)
        End If
    End Sub
#End Region

End Class
