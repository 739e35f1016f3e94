' Turns a segment's tilde-separated filter token expressions into XPath text for generated XSLT.
' It also builds the XSLT/HTML nodes of a segment area header and, for each language, templates
' that map drop-down values to text. TranslateFilterToXPath walks the tokens, hands bracketed
' groups back to itself and hands function calls to TranslateFunctnToXPath, which translates each
' argument with TranslateFilterToXPath again. Parts that are not translated token by token go to
' rpU.TranslateExprToJS and are stored by InsertVarNd as variable definitions in a shared var-list
' element, leaving ##varN## placeholders in the output, with mintVarNumber numbering them across
' calls. InsertAreaHdNodes tries InsertALBElems for a data-driven label before it falls back to a
' language label.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

''
' Represents the worksheet's segments collections element  tpc-sgms
Partial Friend Class CblvCrpXDSSegment

    '---hereafter element property and method procedures---
    ''
    'driver parts of method Translate
    ''
    Private Function TranslateFilterToXPath(ByRef strRcgExpress As String) As String
        ' Returns XPath text for a token expression, or an empty string when the expression is
        ' empty or any part fails to translate; the callers shown here treat empty as failure.
        ' Tokens are separated by "~", and the first one or two letters of each token decide what
        ' is emitted.
        Dim strCurVal As String, aintSubLevel As Short
        Dim aintCurSbLvl As Short
        Dim astrCurFltr As String
        Dim strVarExpress As String

        Dim astrRcgArr() As String
        Dim strCurSpcEl As String, strPrevSpcEl As String
        Dim aintCurItem As Short

        ' --- it is necessary to translate special variables ---

        Dim strXPathOut As String
        Dim blnIsValue As Boolean
        Dim strRefRel As String

        strXPathOut = ""
        ' The return value is set to empty first, so every early Exit Function below yields an
        ' empty string and never a partial strXPathOut.
        TranslateFilterToXPath = ""
        If strRcgExpress = "" Then
            Exit Function
        End If
        ' A single value token such as "~vn12" has no further "~" after position 1, so it is
        ' marked as a value and goes through the token loop, which emits 12; "~vsabc" would emit
        ' 'abc' with quotes.
        If InStr(2, strRcgExpress, "~", CompareMethod.Text) = 0 And
                    Left(strRcgExpress, 2) = "~v" Then
            blnIsValue = True
        End If
        ' Without an "~in" substring anywhere, the whole expression goes to the script translator
        ' and is replaced by a ##varN## placeholder, so the token loop below only runs for single
        ' values and expressions containing ~in.
        If Not blnIsValue And InStr(1, strRcgExpress, "~in",
                CompareMethod.Text) <= 0 Then
            strVarExpress = InsertVarNd(rpU.TranslateExprToJS(strRcgExpress, "filter", ""))
            TranslateFilterToXPath = strVarExpress
            Exit Function
        End If

        ' The expression starts with "~", so element 0 of the split is empty and the loop starts
        ' at index 1. The bracket and function cases also advance aintCurItem inside the loop
        ' because they consume tokens themselves.
        astrRcgArr = Split(strRcgExpress, "~",
            -1, CompareMethod.Text)
        strPrevSpcEl = ""
        For aintCurItem = 1 To UBound(astrRcgArr)
            strCurSpcEl = astrRcgArr(aintCurItem)
            Select Case Left(strCurSpcEl, 1)
                ' Comparison operators are written entity-escaped as &gt; and &lt; because the
                ' output sits inside XML text; an unknown second letter emits nothing.
                Case "c"
                    Select Case Mid(strCurSpcEl, 2, 1)
                        Case "a"
                            strXPathOut = strXPathOut + " &gt; "
                        Case "b"
                            strXPathOut = strXPathOut + " &lt; "
                        Case "c"
                            strXPathOut = strXPathOut + " &gt;= "
                        Case "d"
                            strXPathOut = strXPathOut + " &lt;= "
                        Case "e"
                            strXPathOut = strXPathOut + " = "
                        Case "f"
                            strXPathOut = strXPathOut + " != "
                    End Select
                Case "m"
                    Select Case Mid(strCurSpcEl, 2, 1)
                        Case "p"
                            strXPathOut = strXPathOut + " + "
                        Case "m"
                            strXPathOut = strXPathOut + " - "
                        Case "c"
                            strXPathOut = strXPathOut + " * "
                        Case "d"
                            ' XPath has no / operator for division, hence div.
                            strXPathOut = strXPathOut + " div "
                    End Select
                Case "l"
                    Select Case Mid(strCurSpcEl, 2, 1)
                        Case "a"
                            strXPathOut = strXPathOut + " and "
                        Case "o"
                            strXPathOut = strXPathOut + " or "
                    End Select
                Case "$"
                    ' The whole token, including its leading $, is passed to this.getValue and
                    ' used through a variable placeholder.
                    strXPathOut = strXPathOut +
                            InsertVarNd("this.getValue('" + Mid(strCurSpcEl, 1) + "')")
                Case "a", "r"
                    ' A reference directly after an in token becomes a path relative to the
                    ' segment's data source: the part of xsource-way after /content/, prefixed
                    ' with /, is converted to a reference and related to the token text from its
                    ' third character on.
                    If Left(strPrevSpcEl, 2) = "in" Then
                        strRefRel = rpU.GetRelRefBetweenGnrl(
                                rXdU.ConvertXDSPathToReference(
                                "/" + Split(rpU.GetAttribute(mobjSegmElm,
                                "xsource-way"), "/content/", -1, CompareMethod.Text)(1)), Mid(strCurSpcEl, 3))

                        If strRefRel = "" Then '        in case data are missing
                            TranslateFilterToXPath = "" '    XSLT doesn't allow 
                            Exit Function '   comparing numbers with empty strings
                        End If

                        strXPathOut = strXPathOut + strRefRel
                    Else
                        ' Any other reference is translated to script on its own, with its "~"
                        ' restored, and used through a variable placeholder.
                        strVarExpress = InsertVarNd(rpU.TranslateExprToJS("~" +
                                strCurSpcEl, "filter", ""))
                        strXPathOut = strXPathOut + strVarExpress
                    End If
                Case "v"
                    strCurVal = Mid(strCurSpcEl, 3)
                    Select Case Mid(strCurSpcEl, 2, 1)
                        Case "s"
                            strXPathOut = strXPathOut + "'" + strCurVal + "'"
                        Case "n"
                            strXPathOut = strXPathOut + strCurVal
                        Case "t"
                            strXPathOut = strXPathOut + "true()"
                        Case "f"
                            strXPathOut = strXPathOut + "false()"
                    End Select
                Case "b"
                    ' A bracket token: gather the tokens up to its matching close. aintSubLevel
                    ' counts open brackets, and any b token other than br counts as opening.
                    ' aintCurSbLvl records the level of a function token met on the way, but
                    ' collection stops only when aintSubLevel returns to 0.
                    aintSubLevel = 1
                    aintCurSbLvl = 0
                    astrCurFltr = ""
                    Do While aintSubLevel > 0
                        aintCurItem = aintCurItem + 1
                        strCurSpcEl = astrRcgArr(aintCurItem)
                        astrCurFltr = astrCurFltr + "~" + strCurSpcEl
                        Select Case Left(strCurSpcEl, 1)
                            Case "b"
                                If Left(strCurSpcEl, 2) = "br" Then
                                    aintSubLevel = aintSubLevel - 1
                                    If aintSubLevel = aintCurSbLvl Then
                                        aintCurSbLvl = 0
                                    End If
                                Else
                                    aintSubLevel = aintSubLevel + 1
                                End If
                            Case "f"
                                If aintCurSbLvl = 0 Then
                                    aintCurSbLvl = aintSubLevel + 1
                                End If

                        End Select
                    Loop
                    ' The collected text ends with the matching "~br", whose 3 characters are cut
                    ' off before the inner part is translated recursively and wrapped in
                    ' parentheses; for example ~bl~in~vn1~br becomes (1).
                    astrCurFltr = Left(astrCurFltr, Len(astrCurFltr) - 3)

                    strRefRel = TranslateFilterToXPath(astrCurFltr)
                    If strRefRel = "" Then
                        ' A failed inner part aborts the whole translation with the empty result
                        ' set at the start.
                        Exit Function
                    End If
                    strXPathOut = strXPathOut + "(" + strRefRel + ")"
                Case "s"
                    Select Case Mid(strCurSpcEl, 2, 1)
                        Case "l"
                            strXPathOut = strXPathOut + "["
                        Case "r"
                            strXPathOut = strXPathOut + "]"
                    End Select
                Case "j" 'is only between element functions can precede
                    strXPathOut = strXPathOut + " & "
                Case "f" 'previous element also can be bound function
                    ' A function token: the fixed text "~bl" is put after it, and the +2 skips the
                    ' next token as that opening bracket. Tokens are then copied up to and
                    ' including the matching br, counting bl and br pairs.
                    aintSubLevel = 1
                    aintCurSbLvl = 1
                    astrCurFltr = "~" + strCurSpcEl + "~bl"
                    aintCurItem = aintCurItem + 2
                    Do While aintSubLevel > 0
                        strCurSpcEl = astrRcgArr(aintCurItem)
                        astrCurFltr = astrCurFltr + "~" + strCurSpcEl
                        If Left(strCurSpcEl, 2) = "br" Then
                            aintSubLevel = aintSubLevel - 1
                        ElseIf Left(strCurSpcEl, 2) = "bl" Then
                            aintSubLevel = aintSubLevel + 1
                        End If
                        aintCurItem = aintCurItem + 1
                    Loop
                    strRefRel = TranslateFunctnToXPath(astrCurFltr)
                    If strRefRel = "" Then
                        Exit Function
                    End If
                    strXPathOut = strXPathOut + strRefRel
                    ' The inner loop leaves aintCurItem one past the closing br; stepping back one
                    ' lets Next continue at the token after the call.
                    aintCurItem = aintCurItem - 1
                Case "d"
                    strXPathOut = strXPathOut + ", "
                Case "k"
                    ' Only the kwnone keyword emits text; other k tokens, and i tokens such as in,
                    ' emit nothing but still become strPrevSpcEl for the reference case.
                    If strCurSpcEl = "kwnone" Then
                        strXPathOut = strXPathOut + "null"
                    End If
                Case "i"
            End Select
            ' Remembered so that a following a or r token can tell whether it comes right after an
            ' in token.
            strPrevSpcEl = strCurSpcEl
        Next

        TranslateFilterToXPath = strXPathOut
    End Function
    ''
    'driver parts of method TranslateFilterToXPath
    ''
    Private Function TranslateFunctnToXPath(ByRef strFnExpress As String) As String
        ' Translates one function call, given as the function token, an opening bl, arguments
        ' separated by dc tokens and a final br, into name(arg1, arg2). Without an ~in substring
        ' the whole call goes to the script translator instead, as in TranslateFilterToXPath.
        Dim aintSubLevel As Short, aintCurSbLvl As Short
        Dim astrCurFunction As String
        Dim strCurSpcEl As String, astrRcgArr() As String
        Dim strXPathOut As String
        Dim strVarExpress As String

        Dim aintCurItem As Short

        If InStr(1, strFnExpress, "~in",
                CompareMethod.Text) <= 0 Then
            strVarExpress = InsertVarNd(rpU.TranslateExprToJS(strFnExpress, "filter", ""))
            TranslateFunctnToXPath = strVarExpress
            Exit Function
        End If

        astrRcgArr = Split(strFnExpress, "~",
                -1, CompareMethod.Text)
        ' The first two characters of the function token are dropped and the rest becomes the
        ' name, so a token fxname gives name(.
        strXPathOut = Right(astrRcgArr(1), Len(astrRcgArr(1)) - 2) + "("
        aintSubLevel = 1
        aintCurSbLvl = 1
        ' Index 0 is empty, 1 is the function token and 2 its opening bracket, so arguments start
        ' at 3, and the closing br at the end is excluded. The Do loop also advances the For
        ' variable, so each For pass handles one whole argument and Next steps over the separator
        ' that ended it.
        For aintCurItem = 3 To UBound(astrRcgArr) - 1
            astrCurFunction = ""
            ' And binds tighter than Or, so collection stops at a br or dc only at nesting level
            ' 1, never inside the argument's own nested brackets.
            Do Until aintSubLevel = 1 And Left(rpU.GetArrItemText(astrRcgArr, CInt(aintCurItem)), 2) = "br" Or
                    aintSubLevel = 1 And Left(rpU.GetArrItemText(astrRcgArr, CInt(aintCurItem)), 2) = "dc"
                strCurSpcEl = astrRcgArr(aintCurItem)
                astrCurFunction = astrCurFunction + "~" + strCurSpcEl
                If Left(strCurSpcEl, 1) = "b" Then
                    If Left(strCurSpcEl, 2) = "br" Then
                        aintSubLevel = aintSubLevel - 1
                        If aintSubLevel = aintCurSbLvl Then
                            aintCurSbLvl = 0
                        End If
                    Else
                        aintSubLevel = aintSubLevel + 1
                    End If
                End If
                aintCurItem = aintCurItem + 1
            Loop
            ' Each argument is translated as a filter expression of its own; an empty result makes
            ' the whole call fail.
            strVarExpress = TranslateFilterToXPath(astrCurFunction)
            If strVarExpress = "" Then
                TranslateFunctnToXPath = ""
                Exit Function
            End If
            ' The token that ended the argument decides the punctuation: dc adds ", " before the
            ' next argument, and anything else closes the call.
            strXPathOut = strXPathOut + strVarExpress &
                        IIf(astrRcgArr(aintCurItem) = "dc", ", ", ")")
        Next

        TranslateFunctnToXPath = strXPathOut
    End Function
    ''
    'must be called from methods TranslateFilterToXPath and others
    ''
    Private Function InsertVarNd(ByRef strVarExpress As String) As String
        ' Registers a script expression as a named variable definition and returns a ##name##
        ' placeholder, reusing the existing name when the same expression text was registered
        ' before. With mintVarNumber at 3, a new expression returns ##var3## and the counter moves
        ' to 4; the same text again returns ##var3##. Empty input returns an empty string.
        Dim mobjVarDefNd As IXMLDOMElement
        Dim varIsFound As IXMLDOMElement

        InsertVarNd = ""
        If strVarExpress = "" Then
            Exit Function
        End If
        ' The var-list element is created lazily from the segment's owner document and then shared
        ' by every later translation of this instance.
        If mobjAssistSpecVarsElm Is Nothing Then
            mobjAssistSpecVarsElm = mobjSegmElm.ownerDocument.createElement("var-list")
        End If

        varIsFound = mobjAssistSpecVarsElm.selectSingleNode("./variable[@express=""" + strVarExpress + """]")
        If varIsFound Is Nothing Then
            mobjVarDefNd = rpU.InsertElm(mobjAssistSpecVarsElm, "variable", False, Nothing, "", False)
            mobjVarDefNd.setAttribute("name", "var" + CStr(mintVarNumber))
            mobjVarDefNd.setAttribute("express", strVarExpress)
            InsertVarNd = "##var" + CStr(mintVarNumber) + "##"
            mintVarNumber = mintVarNumber + 1
        Else
            InsertVarNd = "##" & varIsFound.getAttribute("name") & "##"
        End If
    End Function

    ''
    ' -  header is inserted if at least segments grips must be visible
    ''
    Private Sub InsertAreaHdNodes(ByRef objParNd As IXMLDOMElement)
        ' Builds a segment area header under objParNd: an XSL variable plMn filled by the
        ' getPlsMinArBtn template, a plus button, an area icon and a label span, and then the
        ' extra nodes and buttons of the label, in that order.
        Dim astrSwByElName As String

        Dim elmAltPlusBttn As IXMLDOMElement
        Dim elmAreaImg As IXMLDOMElement
        Dim objAreaIcon As IXMLDOMElement
        Dim objAreaLabel As IXMLDOMElement
        Dim objApTemplNd As IXMLDOMElement
        Dim astrIconType As String
        Dim astrExSfx As String

        astrSwByElName = rpU.GetAttribute(mobjSegmElm, "switch-by-element")
        rpU.InsertXSLCallTemplate(rpU.InsertXSLVariable(objParNd, "plMn", "", False, False),
                "getPlsMinArBtn", "", "", "", "", False, False, False)

        elmAltPlusBttn = rpU.InsertElm(objParNd, "button", False, Nothing, "", False)
        With elmAltPlusBttn
            .setAttribute("class", "plusbttn")
            .setAttribute("onblur", "udoc.driv.blur(this)")
            .setAttribute("onfocus", "udoc.driv.focus(this)")
            .setAttribute("onclick", "udoc.driv.chHiding(this)")
            .setAttribute("class", "plusbttn")
            .setAttribute("hideFocus", "")
            ' The curly braces make the title an XSLT attribute value template, filled at
            ' transform time from this segment's language variables.
            .setAttribute("title", "{$lg_" + Me.Id + _
                    "_lbl}: {$lg_" + Me.Id + "_dsc}")
        End With
        elmAreaImg = rpU.InsertElm(elmAltPlusBttn, "img", False, Nothing, "", False)
        elmAreaImg.setAttribute("src", "/images{$gNoP}/plusbttn{$plMn}.png")
        elmAreaImg.setAttribute("class", "plusbttnImg")

        objAreaIcon = rpU.InsertElm(objParNd, "img", False, Nothing, "", False)
        With objAreaIcon
            .setAttribute("class", "areaicon")
            .setAttribute("onclick", "udoc.driv.chHiding(this)")
            astrIconType = rpU.SubstrBefore(Me.Icon, ".")
            ' Only area icon types get the plMn suffix. With dynamic icons on, area.png becomes
            ' /icons{$gNoSf}/area{$plMn}.png, while other types are rebuilt from name and
            ' extension without a suffix.
            Select Case astrIconType
                Case "area", "area-doc", "area-sub"
                    astrExSfx = "{$plMn}"
                Case Else
                    astrExSfx = ""
            End Select

            If rpSettings.AppSettings.SyntaxOtherDynamicIcons Then
                .setAttribute("src", "/icons{$gNoSf}/" + astrIconType + astrExSfx +
                        "." + rpU.SubstrAfter(Me.Icon, "."))
            Else
                .setAttribute("src", "/icons{$gNoSf}/" + Me.Icon)
            End If
            .setAttribute("align", "absBottom")
            .setAttribute("alt", "")
        End With

        objAreaLabel = rpU.InsertElm(objParNd, "span", False, Nothing, "", False)
        With objAreaLabel
            ' The label class follows the segment level, and levels above 7 share one class: level
            ' 3 gives albl3 and level 9 gives alblx.
            .setAttribute("class", "albl" & IIf(Me.SegmentLevel > 7, "x",
                    CStr(Me.SegmentLevel)))
            .setAttribute("onclick", "udoc.driv.chHiding(this)")
            ' The default language label and position node are added only when no data-driven
            ' label was inserted.
            If Not InsertALBElems(objAreaLabel) Then
                AddLangRefsOrTexts(objAreaLabel,
                        "$lg_" + Me.Id + "_lbl", Me.Label)
                InsertRPosNode(objAreaLabel, False, False, True)
            End If
        End With

        ' When switch-by-element is set, templates for that element are applied inside the label.
        If astrSwByElName <> "" Then
            objApTemplNd = rpU.InsertElm(objAreaLabel, "xsl:apply-templates", False, Nothing, "", False)
            objApTemplNd.setAttribute("select", astrSwByElName)
        End If
        InsertConnerNode(objAreaLabel)

        InsertSelSpNdButts(objAreaLabel)

        ' Actions Buttons For Selection
        AddSgmActionsButtons(objAreaLabel)

        'actions buttons for every segment main level
        InsertActButtons(objAreaLabel)

    End Sub

    ''' <summary>
    ''' Inserts a label taken from the field named by AreaLabelBy and returns True when it did. It
    ''' returns False when AreaLabelBy is empty, the field is not found or its f-type is neither drd
    ''' nor txf, so the caller falls back to the static label. For drd, an xsl:choose maps the value
    ''' to option content; for txf the value is written directly, through the _date template when
    ''' d-type is date.
    ''' </summary>
    Private Function InsertALBElems(ByRef objParElem As IXMLDOMElement) As Boolean
        Dim objCovVarNd As IXMLDOMElement
        Dim objWhenElm As IXMLDOMElement
        Dim objSelectN As IXMLDOMElement
        Dim objOptionN As IXMLDOMElement
        Dim objOptionList As IXMLDOMNodeList
        Dim astrVarName As String

        astrVarName = AreaLabelBy
        If astrVarName = "" Then
            Exit Function
        End If

        objSelectN = mobjSegmElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(astrVarName, False, False))
        If Not objSelectN Is Nothing Then
            Select Case Left(objSelectN.getAttribute("f-type"), 3)
                Case "drd"
                    InsertRPosNode(objParElem, True, True, False)
                    objCovVarNd = rpU.InsertXSLChooseAndWhen(objParElem, _
                            astrVarName + "=''", False, False, "", "")
                    ' language reference must be inserted  select"
                    objCovVarNd.text = rpLang("CblvCrpXDSSegment", 2, 10, 1, True, "", False)
                    ' InsertXSLChooseAndWhen returns the first xsl:when; its parent is the
                    ' xsl:choose that receives the option branches and the otherwise branch.
                    objCovVarNd = objCovVarNd.parentNode
                    objOptionList = objSelectN.selectNodes("select/option")
                    For Each objOptionN In objOptionList
                        objWhenElm = rpU.InsertXSLWhen(objCovVarNd, _
                                    astrVarName + "='" & _
                                    objOptionN.getAttribute("value") + "'", False)
                        ' refer to the content of corresponding <option> 
                        objWhenElm.text = objOptionN.getAttribute("content")
                    Next objOptionN
                    objWhenElm = rpU.InsertElm(objCovVarNd, "xsl:otherwise", False, Nothing, "", False)
                    ' language reference must be inserted  select"
                    objWhenElm.text = rpLang("CblvCrpXDSSegment", 3, 1, 1, True, "", False)
                Case "txf"
                    InsertRPosNode(objParElem, True, True, False)
                    If objSelectN.getAttribute("d-type") = "date" Then
                        rpU.InsertXSLCallTemplate(objParElem,
                                   "_date", "value", astrVarName, "", "", False, False, False)
                    Else
                        rpU.InsertXSLValueOf(objParElem, astrVarName, False)
                    End If
                Case Else
                    Exit Function
            End Select

            InsertALBElems = True
        End If


    End Function

    ''' <summary>
    ''' For each document language, adds a named template drd_ plus Id to that language's HR
    ''' template document. The template maps its value parameter, which defaults to the context
    ''' node, to the option text in that language. The function returns True in every case.
    ''' </summary>
    Private Function CreateXslHrLangForDrd() As Boolean
        Dim aintCurLang As Long
        Dim astrLanguages() As String

        Dim optionsList As IXMLDOMNodeList

        Dim objChooseNd As IXMLDOMElement
        Dim objWhenElm As IXMLDOMElement
        Dim lngLastLang As Long
        Dim objOptionNd As IXMLDOMElement
        Dim objTemplate As IXMLDOMElement

        astrLanguages = mobjDocument.LangsOfDoc
        lngLastLang = UBound(astrLanguages)

        ' Language index 0 takes text from the option's own content attribute. Other indexes look
        ' up the matching lang child and drop options that have none, so such values fall to the
        ' otherwise branch.
        For aintCurLang = 0 To lngLastLang

            objTemplate = rpU.InsertElm(
                        mobjDocument.HrLangTemps(aintCurLang).DocumentElement,
                        "xsl:template", False, Nothing, "", False)
            objTemplate.setAttribute("name", "drd_" + Me.Id)
            rpU.InsertXSLParam(objTemplate, "value", ".", False, False)
            objChooseNd = rpU.InsertElm(objTemplate, "xsl:choose", False, Nothing, "", False)

            optionsList = mobjSegmElm.selectNodes("select/option")
            For Each objOptionNd In optionsList
                Select Case rpU.GetAttribute(objOptionNd, "appear-if")
                    Case "~kwnone", "~kwinput"
                        ' are not actionable
                        ' we don't translate here 
                        ' if we shall not include segment in default form doc 
                        ' we don't need HR lang equivalent
                    Case Else
                        objWhenElm = rpU.InsertElm(objChooseNd, "xsl:when", False, Nothing, "", False)
                        objWhenElm.setAttribute("test",
                                "$value='" & objOptionNd.getAttribute("value") & "'")
                        If aintCurLang = 0 Then
                            objWhenElm.text = rpU.GetAttribute(objOptionNd, "content")
                        Else
                            objWhenElm.text = rpU.GetChildNdAttr(objOptionNd,
                                  "lang[@code='" + astrLanguages(aintCurLang) +
                                  "']", "content")
                            ' if there is no language version - remove
                            If objWhenElm.text = "" Then
                                objChooseNd.removeChild(objWhenElm)
                            End If
                        End If
                End Select
            Next

            ' An empty value and any unmatched value get fixed texts for the current language.
            objWhenElm = rpU.InsertElm(
                    objChooseNd, "xsl:when", False, Nothing, "", False)
            objWhenElm.setAttribute("test", "$value=''")
            objWhenElm.text = rpLang("CblvCrpXDSSegment", 8, 6, 1, True, astrLanguages(aintCurLang), False)
            rpU.InsertXSLOtherwise(objChooseNd).text = rpLang("CblvCrpXDSSegment", 8, 7, 1, True, astrLanguages(aintCurLang), False)
        Next

        CreateXslHrLangForDrd = True
    End Function

End Class
