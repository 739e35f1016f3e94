' Builds one form segment's XSLT print-template output, checks where the segment may be placed,
' walks its child segments, and computes its influence strings. The influence strings are lists of
' references to other segments named in appear-infl and edit-infl attributes.
' CreateInfluenceStrNDR picks the area or element builder by SegmentType, optimizes the result
' through OptimalizeInflcStr, and stores it in Influence, while InfluenceCxd gets the unoptimized
' list. Failures are not raised: IsSegmentValid fills the shared mobjError, and
' ReflectAreaChildrenInForm copies a failing child's error into it. Option Compare Text makes the
' string comparisons here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Partial Friend Class CblvCrpXDSSegment

    ''' <summary>
    ''' Adds a span to objCoverElm that carries the segment style, then fills it with XSLT that
    ''' renders the value. The content is chosen first by FTypePart0 (drd without a linked offer, or
    ''' txa) and otherwise by DTypePart0. A DTypePart0 matching no Case leaves the span without
    ''' value content.
    ''' </summary>
    Private Sub CreateElemPrintTemp(ByRef objCoverElm As MSXML2.IXMLDOMElement,
                                    ByRef blnIsInTableArea As Boolean)

        Dim objsElm As MSXML2.IXMLDOMElement
        Dim objpElm As MSXML2.IXMLDOMElement
        Dim objiElm As MSXML2.IXMLDOMElement

        Dim strARelativeRef As String

        With rpU
            'Insert span element into the cover element
            objsElm = .InsertElm(objCoverElm, "span")

            ' If the span cannot be inserted, nothing is added and mobjError is left untouched.
            If objsElm Is Nothing Then Exit Sub
            InsertSegmentStyle(objsElm, Style, False)

            ' The click template call goes in before any content nodes. Below, strARelativeRef is
            ' Name inside a table area, so the value is read from the row's child, and "."
            ' otherwise, so the value is the context node itself.
            .InsertXSLCallTemplate(objsElm, "onElmClickAttr")

            'AbsRef to template element (from print template's root). In CBL-XSLT
            strARelativeRef = IIf(blnIsInTableArea, Name, ".")

            'Insert content nodes into the span element
            If FTypePart0 = "drd" And Not LinkedOfferDefined Then
                ' This branch passes "." as the value even inside a table area, and calls a
                ' template whose name comes from the segment Id.
                .InsertXSLCallTemplate(objsElm, "drd_" & Id, "value", ".")
            ElseIf FTypePart0 = "txa" Then
                ' Text-area values go in a DIV of class txaValue, and the textLineBreaks template
                ' receives the value reference as its content parameter.
                objpElm = .InsertElm(objsElm, "DIV")
                objpElm.setAttribute("class", "txaValue")
                .InsertXSLCallTemplate(objpElm, "textLineBreaks", "content", strARelativeRef)
            Else
                Select Case DTypePart0

                    Case "date"
                        ' Output appears only for a non-empty value. The XPath substrings are
                        ' 1-based, so an ISO value yyyy-mm-dd is reordered to dd.mm.yyyy.
                        objiElm = .InsertXSLIf(objsElm, strARelativeRef & "!=''")

                        .InsertXSLValueOf(objiElm, "substring(" & strARelativeRef & ",9,2)")
                        .ApndTextNd(objiElm, ".")
                        .InsertXSLValueOf(objiElm, "substring(" & strARelativeRef & ",6,2)")
                        .ApndTextNd(objiElm, ".")
                        .InsertXSLValueOf(objiElm, "substring(" & strARelativeRef & ",1,4)")


                    ' These types are copied out unformatted.
                    Case "time", "char", "varc", "text", "dttm"
                        .InsertXSLValueOf(objsElm, strARelativeRef)

                    ' The pattern starts with "# ##0" when FTypePart3 is "true" and with "0"
                    ' otherwise. When DTypePart2 is not "0", a ',' and
                    ' GetNulls(CShort(DTypePart2)) are appended. For example, DTypePart2 "2" gives
                    ' "# ##0," followed by GetNulls(2). A non-numeric DTypePart2 makes CShort
                    ' throw.
                    Case "numb" 'Numeric field (with decimal point and DTypePart2 as number of decimals)
                        .InsertXSLValueOf(objsElm, _
                                 "format-number(" & strARelativeRef & ",'" & IIf(FTypePart3 = "true", "# ##0", "0") & _
                                 IIf(DTypePart2 = "0", "", "," & .GetNulls(CShort(DTypePart2))) & "')")

                    ' Same grouping choice as numb, but never with a decimal part.
                    Case "nkey"   'Numeric field (without decimal point)
                        .InsertXSLValueOf(objsElm, _
                                     "format-number(" & strARelativeRef & ",'" & IIf(FTypePart3 = "true", "# ##0", "0") & _
                                     "')")

                    Case "curr" 'Numeric field , with DTypePart2 as number of decimals, DTypePart3 as currency

                        ' Formats like numb, then concat appends a space and the DTypePart3 text
                        ' after the number.
                        .InsertXSLValueOf(objsElm, _
                                 "concat(format-number(" & strARelativeRef & ",'" & IIf(FTypePart3 = "true", "# ##0", "0") & _
                                 IIf(DTypePart2 = "0", "", "," & .GetNulls(CShort(DTypePart2))) & "'),' " & DTypePart3 & "')")

                    ' Two separate xsl:if blocks print the localized texts for 'true' and 'false'.
                    ' Any other value prints nothing.
                    Case "bool"
                        objiElm = .InsertXSLIf(objsElm, strARelativeRef & "='true'")
                        objiElm.text = rpLang("CblvCrpXDSSegment", 2, 8, 1, True)
                        objiElm = .InsertXSLIf(objsElm, strARelativeRef & "='false'")
                        objiElm.text = rpLang("CblvCrpXDSSegment", 2, 9, 1, True)

                    Case "imag"
                        objiElm = .InsertElm(objsElm, "IMG")
                        ' The braces make src an attribute value template, so the image URL is the
                        ' field's value.
                        objiElm.setAttribute("src", "{" & strARelativeRef & "}")
                        objiElm.setAttribute("alt", Label)

                    Case "file"
                        objiElm = .InsertElm(objsElm, "IMG")
                        ' The icon name is built from the text after the first '.' in the value.
                        ' For example, "a.b.pdf" gives f-b.pdf.png under the icon folder and the
                        ' $gNo variable.
                        objiElm.setAttribute("src", "/" & rpSettings.System_Renamed.SfIcons & "/{$gNo}/f-{substring-after(" & _
strARelativeRef & ", '.')}.png")
                        objiElm.setAttribute("style", "width: 16px; height: 16px; vertical-align: bottom;")
                        objiElm.setAttribute("alt", Label)
                End Select
            End If

        End With

    End Sub

    ''' <summary>
    ''' Passes its arguments through to rpU.TranslateExpressForXSLT, adding an empty sixth argument.
    ''' </summary>
    Public Function TranslateExpressForXSLT(ByRef strExpress As String,
                                            ByRef strOwnerDocName As String,
                                   Optional ByRef strRelNamePrefix As String = "",
                                   Optional ByRef strAbsRefPrefix As String = "",
                                   Optional ByRef strAbsRefToRelInContext As String = "") _
                                As String

        Return rpU.TranslateExpressForXSLT(strExpress, strOwnerDocName, strRelNamePrefix,
                                           strAbsRefPrefix, strAbsRefToRelInContext, "")
    End Function

    Private Function IsSegmentArea() As Boolean

        IsSegmentArea = False
        ' nodeName is compared case-insensitively under Option Compare Text.
        If mobjSegmElm.nodeName = "area" Then IsSegmentArea = True
    End Function

    Private Function IsSegmentElement() As Boolean

        IsSegmentElement = False
        If mobjSegmElm.nodeName = "element" Then IsSegmentElement = True
    End Function

    ''' <summary>
    ''' Checks three placement rules in order and stops at the first that fails. Each failure fills
    ''' mobjError with the class, procedure, a localized description and a number (401, 402 or 404),
    ''' then returns False.
    ''' </summary>
    Private Function IsSegmentValid() As Boolean
        'Check...
        '1. Je vyfarbeny Repeat brainch
        '2. Je v exhibite 
        'objSegm ma IXMLDOMElement
        '3. ma nastaveny repeatable - z TEXTu deleguje na brainch

        If SegmentType = "area" And InTableArea Then

            With mobjError
                .ClassName = "CblvCrpXDSSegment"
                .Description = rpLang("CblvCrpXDSSegment", _
                                             1, 1, 1) & " : '" & Label & _
                               rpLang("CblvCrpXDSSegment", _
                                            1, 1, 2) & "'" & vbNewLine & _
                               rpLang("CblvCrpXDSSegment", _
                                            1, 1, 3) & " : '" & Name & _
                               rpLang("CblvCrpXDSSegment", _
                                            1, 1, 4) & " : '" & mobjDocument.Label & "'"
                .Number = 401
                .ProcedureName = "IsSegmentValid"
            End With
            IsSegmentValid = False
            Exit Function
        End If

        If SegmentType = "element" Then
            ' A text area (FType starting "txa") inside a table area is rejected. This is the only
            ' case that also records the segment's path in Reference.
            If Left(FType, 3) = "txa" And InTableArea Then
                With mobjError
                    .ClassName = "CblvCrpXDSSegment"
                    .Description = rpLang("CblvCrpXDSSegment", _
                                                 1, 2, 1) & " : '" & Label & _
                                   rpLang("CblvCrpXDSSegment", _
                                                1, 2, 2) & "'" & vbNewLine & _
                                   rpLang("CblvCrpXDSSegment", _
                                                1, 2, 3) & " : '" & Name & _
                                   rpLang("CblvCrpXDSSegment", _
                                                1, 2, 4) & " : '" & mobjDocument.Label & "'"
                    .Number = 402
                    .ProcedureName = "IsSegmentValid"
                    .Reference = rXdU.GetSegmentWayInXDS(mobjSegmElm)
                End With
                IsSegmentValid = False
                Exit Function
            End If
        End If

        ' Any repeatable segment inside a table area is rejected as 404.
        If Repeatable And InTableArea Then
            With mobjError
                .ClassName = "CblvCrpXDSSegment"
                .Description = rpLang("CblvCrpXDSSegment", _
                                             1, 3, 1) & " : '" & Label & _
                                  rpLang("CblvCrpXDSSegment", _
                                               1, 3, 2) & "'" & vbNewLine & _
                                  rpLang("CblvCrpXDSSegment", _
                                               1, 3, 3) & " : '" & mobjDocument.Label & "'"
                .Number = 404

                .ProcedureName = "IsSegmentValid"
            End With

            IsSegmentValid = False
            Exit Function
        End If

        ' The result is True only when mobjError holds no number. An error already set before the
        ' call leaves the default False.
        If mobjError.Number = 0 Then
            IsSegmentValid = True
        End If
    End Function

    'Call ReflectInForm for the area children
    Private Function ReflectAreaChildrenInForm() As Boolean

        Dim objChildNds As MSXML2.IXMLDOMNodeList
        Dim objSegment As CblvCrpXDSSegment
        Dim objPrevSegment As CblvCrpXDSSegment = Nothing
        Dim i As Short
        Dim blnOnRepBranch As Boolean
        Dim blnHasPrevSegment As Boolean


        'Ak segment je rep alebo je umiestneny v rep brainch
        If Not Repeatable Then
            ' The branch counts as repeating if this segment is repeatable itself; otherwise the
            ' flag is inherited from mblnOnRepBrn.
            blnOnRepBranch = mblnOnRepBrn
        Else : blnOnRepBranch = True
        End If

        ' Only direct area, element and text children are taken, skipping those whose rep-meta or
        ' rep-view is 'true'.
        objChildNds = mobjSegmElm.selectNodes(
            "./*[name()='area' or name()='element' or name()='text'][not(@rep-meta[.='true']) and not(@rep-view[.='true'])]")
        If objChildNds.length > 0 Then
            For i = 0 To objChildNds.length - 1
                objSegment = New CblvCrpXDSSegment
                objSegment.SetContent(objChildNds(i))
                ' The previous sibling is rebuilt from node i-1 on each pass. For the first child
                ' blnHasPrevSegment is False, so objPrevSegment stays Nothing.
                If blnHasPrevSegment Then
                    objPrevSegment = New CblvCrpXDSSegment
                    objPrevSegment.SetContent(objChildNds(i - 1))
                End If

                If Not objSegment.ReflectInForm _
                          (mintSegmentLevel, mobjDocument,
                           blnHasPrevSegment, _
                           blnOnRepBranch, mobjReadTempParElem, _
                           mstrReadTmpEditIf, objPrevSegment) _
                Then

                    ' The first child that fails stops the loop, and its error is copied into this
                    ' segment's mobjError.
                    mobjError.AdoptContent(objSegment.RpError)
                    ReflectAreaChildrenInForm = False
                    Exit Function
                End If
                ' Each child overwrites mstrCreatedScripts, so after the loop it holds the last
                ' child's scripts.
                mstrCreatedScripts = objSegment.CreatedScripts
                blnHasPrevSegment = True
            Next i
        End If
        ' With no matching children the result is True.
        ReflectAreaChildrenInForm = True
    End Function

    ''' <summary>
    ''' Joins the relative references from this segment to every element under the owner
    ''' definition's content that has a non-empty source-key and a select-num equal to SelectNumStr.
    ''' Two matches x and y give "x,y". The result is "" when IsSegmSelectNode is false.
    ''' </summary>
    Private Function CreateSourceKeys(Optional ByVal strDelimiter As String = ",") As String

        Dim objRelSourceElms As MSXML2.IXMLDOMNodeList
        Dim objSourceElm As MSXML2.IXMLDOMElement
        Dim strDel As String = ""

        CreateSourceKeys = ""

        If Not IsSegmSelectNode(Nothing, False) Then Exit Function

        objRelSourceElms = rXdU.GetOwnerDefNode(mobjSegmElm, False).selectNodes(
            "content//*[@source-key!='' and @select-num='" & SelectNumStr & "']")
        For Each objSourceElm In objRelSourceElms
            CreateSourceKeys = CreateSourceKeys & strDel &
                               rXdU.GetRelRefBetween(mobjSegmElm, objSourceElm,
                                                       "", "")
            ' The delimiter is set only after the first item, so the result never starts with it.
            strDel = strDelimiter
        Next

    End Function

    ''' <summary>
    ''' Segment types other than area and element return "" and clear both Influence and
    ''' InfluenceCxd.
    ''' </summary>
    Private Function CreateInfluenceStrNDR() As String

        CreateInfluenceStrNDR = ""
        Dim strInflc As String

        'Determine current InflStr and InflCxd
        If SegmentType = "area" Then
            strInflc = CreateAreaInflcStrNDR()
            CreateInfluenceStrNDR = OptimalizeInflcStr(strInflc, False)
        End If
        If SegmentType = "element" Then
            strInflc = CreateElemInflcStrNDR()
            CreateInfluenceStrNDR = OptimalizeInflcStr(strInflc, False)
        End If

        Influence = CreateInfluenceStrNDR
        InfluenceCxd = ""
        If CreateInfluenceStrNDR <> "" Then
            ' InfluenceCxd is rebuilt unoptimized, and only when the optimized string is not
            ' empty.
            If SegmentType = "area" Then InfluenceCxd = CreateAreaInflcStrNDR()
            If SegmentType = "element" Then InfluenceCxd = CreateElemInflcStrNDR()
        End If

    End Function

    ''' <summary>
    ''' Gathers, from every descendant element that has appear-infl or edit-infl, the paths named in
    ''' its ';'-separated entries. Each distinct path outside this segment becomes one relative
    ''' reference, and the references are joined with ';'.
    ''' </summary>
    Private Function CreateAreaInflcStrNDR() As String

        Dim objRelEmembrElms As MSXML2.IXMLDOMNodeList
        Dim objEmembrElm As MSXML2.IXMLDOMElement
        Dim strRExpr As String = ""     'Expression in given table row
        Dim strInfl As String           'InflStr from CblExprNdr or InflCxd from Element
        Dim intInflSk As Integer        'Segment name start position in InflStr
        Dim strInfls() As String
        Dim strCBLExprs() As String
        Dim strSelfRef As String
        Dim i As Short

        CreateAreaInflcStrNDR = ""

        'Get all influencial elements - these containing attributes: appear-infl, edit-infl
        objRelEmembrElms = mobjSegmElm.selectNodes(
                       ".//element[@appear-infl or @edit-infl]")
        If objRelEmembrElms.length = 0 Then
            Exit Function
        End If

        strSelfRef = rXdU.GetSegmentReferenceInDocument(mobjSegmElm)   'not same as name or ln_name
        intInflSk = Len(strSelfRef)

        For Each objEmembrElm In objRelEmembrElms
            If rXdU.HasElementNonEmptyAttribute(objEmembrElm, "appear-infl") And
                rXdU.HasElementNonEmptyAttribute(objEmembrElm, "edit-infl") Then
                ' When both attributes are filled they are joined with ';'. Otherwise plain
                ' concatenation yields whichever one has text.
                strInfl = rpU.GetAttribute(objEmembrElm, "appear-infl") & ";" & rpU.GetAttribute(objEmembrElm, "edit-infl")
            Else
                strInfl = rpU.GetAttribute(objEmembrElm, "appear-infl") & rpU.GetAttribute(objEmembrElm, "edit-infl")
            End If
            strInfls = Split(strInfl, ";")

            For i = 0 To UBound(strInfls)
                ' Only the text before the first ':' is used as the path. With a self reference
                ' "a/b", the entry "a/b/c" is skipped but "a/bc" is kept, because the prefix test
                ' includes the '/'.
                strCBLExprs = Split(strInfls(i), ":")
                ' Entries whose path is this segment's own reference or lies below it are skipped.
                If strCBLExprs(0) = strSelfRef Or Left(strCBLExprs(0), intInflSk + 1) = strSelfRef & "/" Then Continue For
                ' Wrapping both sides in ';' makes the duplicate test match whole paths: "a/b" is
                ' found in ";a/b;" but not in ";x/a/bc;".
                If InStr(1, ";" & strRExpr, ";" & strCBLExprs(0) & ";") = 0 Then
                    strRExpr = strRExpr & strCBLExprs(0) & ";"
                    CreateAreaInflcStrNDR = CreateAreaInflcStrNDR & ";" &
                                            rXdU.GetRelRefBetween(mobjSegmElm, Nothing, "", strCBLExprs(0))
                End If
            Next i
        Next

        If CreateAreaInflcStrNDR <> "" Then
            ' Drops the ';' put before the first reference.
            CreateAreaInflcStrNDR = Mid(CreateAreaInflcStrNDR, 2)
        End If

    End Function

    ''' <summary>
    ''' Turns this element's own appear-infl and edit-infl entries into relative references joined
    ''' by ';'. Each entry must contain a ':', or index 1 of the Split result does not exist and an
    ''' exception is raised.
    ''' </summary>
    Private Function CreateElemInflcStrNDR() As String

        Dim objEmembrElm As MSXML2.IXMLDOMElement
        Dim strInfls() As String
        Dim strCBLExprs() As String
        Dim strPathParts() As String
        Dim strElmCBLPath As String     'Segm CblExpr for breadcrumb (without Content)
        Dim strInfl As String           'InflStr from CblExprNdr or InflCxd from Element
        Dim i As Short

        CreateElemInflcStrNDR = ""
        If rXdU.HasElementNonEmptyAttribute(mobjSegmElm, "appear-infl") And
            rXdU.HasElementNonEmptyAttribute(mobjSegmElm, "edit-infl") Then
            strInfl = rpU.GetAttribute(mobjSegmElm, "appear-infl") & ";" & rpU.GetAttribute(mobjSegmElm, "edit-infl")
        Else
            strInfl = rpU.GetAttribute(mobjSegmElm, "appear-infl") & rpU.GetAttribute(mobjSegmElm, "edit-infl")
        End If
        If strInfl = "" Then Exit Function

        strInfls = Split(strInfl, ";")
        ReDim strCBLExprs(UBound(strInfls))
        For i = 0 To UBound(strInfls)
            strElmCBLPath = Split(strInfls(i), ":", 2)(0)
            strInfl = Split(strInfls(i), ":", 3)(1)
            strPathParts = Split(strElmCBLPath, "/")
            ' For example, "./../seg" becomes "../seg".
            If Left(strInfl, 5) = "./../" Then   'Some elem attr make posible construct ./../segment-name. In this case remove the leading ./
                strInfl = Mid(strInfl, 3)
            End If
            ' When the entry points back at this element through "../Name", the reference is
            ' resolved instead to the sibling named by the last part of the entry's path. If no
            ' such sibling exists, the slot stays empty.
            If Left(strInfl, 3) = "../" And Mid(strInfl, 4) = Name Then
                objEmembrElm = mobjSegmElm.selectSingleNode("../*[@name='" & strPathParts(UBound(strPathParts)) & "']")
                If Not objEmembrElm Is Nothing Then
                    strCBLExprs(i) = "../" & objEmembrElm.getAttribute("name")
                End If
            Else
                strCBLExprs(i) = rXdU.GetRelRefBetween(mobjSegmElm, Nothing, "", strElmCBLPath)
            End If
        Next i
        ' Empty slots leave doubled or edge separators, which the next steps collapse and trim.
        CreateElemInflcStrNDR = Join(strCBLExprs, ";")
        CreateElemInflcStrNDR = Replace(CreateElemInflcStrNDR, ";;", ";")
        If Left(CreateElemInflcStrNDR, 1) = ";" Then
            CreateElemInflcStrNDR = Mid(CreateElemInflcStrNDR, 2)
        End If
        If Right(CreateElemInflcStrNDR, 1) = ";" Then
            CreateElemInflcStrNDR = Left(CreateElemInflcStrNDR, Len(CreateElemInflcStrNDR) - 1)
        End If

    End Function

    ''' <summary>
    ''' Returns "" for empty input. Otherwise it first runs RepeatInflOptimalizing unless
    ''' blnSkipRepeatOptim is set, then a fixed sequence of GeneralInflOptimalizing passes. It stops
    ''' as soon as only one entry (no ';') is left, since a single reference has nothing to merge.
    ''' </summary>
    Private Function OptimalizeInflcStr(ByRef strInflExpr As String,
                               Optional blnSkipRepeatOptim As Boolean = False) _
                                 As String

        'First perform RepeatInflOptimalizing (global repeated expressions)
        OptimalizeInflcStr = ""
        If strInflExpr = "" Then Exit Function
        If Not blnSkipRepeatOptim Then
            OptimalizeInflcStr = RepeatInflOptimalizing(strInflExpr)
        Else : OptimalizeInflcStr = strInflExpr
        End If
        If InStr(1, OptimalizeInflcStr, ";") = 0 Then Exit Function

        'cut condition: 0(All):2(umbr)
        OptimalizeInflcStr = GeneralInflOptimalizing(OptimalizeInflcStr, 0, 1)
        OptimalizeInflcStr = GeneralInflOptimalizing(OptimalizeInflcStr, 1, 2)
        OptimalizeInflcStr = GeneralInflOptimalizing(OptimalizeInflcStr, 0, 1)
        ' This is checked again because the first three passes may have reduced the list to one
        ' entry.
        If InStr(1, OptimalizeInflcStr, ";") = 0 Then Exit Function

        'cut condition: 1
        OptimalizeInflcStr = GeneralInflOptimalizing(OptimalizeInflcStr, 2, 4)
        OptimalizeInflcStr = GeneralInflOptimalizing(OptimalizeInflcStr, 0, 1)
        OptimalizeInflcStr = GeneralInflOptimalizing(OptimalizeInflcStr, 3, 6)
        OptimalizeInflcStr = GeneralInflOptimalizing(OptimalizeInflcStr, 0, 1)

    End Function

End Class
