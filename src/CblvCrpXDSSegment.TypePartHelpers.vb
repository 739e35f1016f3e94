' Supports a segment backed by an MSXML element. It caches the split parts of the segment's DType
' and FType strings, derives a maximum text length, tests selection attributes, and reads
' properties from either child text or attributes. It also builds a JavaScript statement string
' that reformats a raw value for display. CheckDTypeParts and CheckFTypeParts fill mstrDTypeParts
' and mstrFTypeParts, whose slot 4 records the Id they were parsed for. Several members exit early
' unless mblnWasSet is true, so the element must be set first. Option Compare Text makes the
' string comparisons here case-insensitive.
Option Compare Text

Imports MSXML2

Partial Friend Class CblvCrpXDSSegment

    Private Sub CheckDTypeParts()
        Dim PartsOfDType() As String
        ' The cache is rebuilt when slot 0 is empty, when it was filled for another Id, or on
        ' every call while Id is empty.
        If mstrDTypeParts(0) = "" _
        Or mstrDTypeParts(4) <> Me.Id _
        Or Me.Id = "" Then
            ' Non-element segments only get the marker "none" in slot 0, and slots 1 to 4 keep
            ' whatever they held.
            If Me.SegmentType <> "element" Then
                mstrDTypeParts(0) = "none"
            Else
                ' Slots 0 to 3 take the first four parsed parts, and slot 4 stores the Id as the
                ' cache key.
                PartsOfDType = rXdU.ReadDType(Me.DType)
                mstrDTypeParts(0) = PartsOfDType(0)
                mstrDTypeParts(1) = PartsOfDType(1)
                mstrDTypeParts(2) = PartsOfDType(2)
                mstrDTypeParts(3) = PartsOfDType(3)
                mstrDTypeParts(4) = Me.Id
            End If
        End If
    End Sub

    '22.09.2018
    Private Function FieldTempName(ByRef strType As String, Optional ByRef objSegmElm As MSXML2.IXMLDOMElement = Nothing) As String
        Dim strTemp As String = ""
        ' A blank or whitespace type returns an empty string without any lookup.
        If Trim(strType) = "" Then Return strTemp
        If IsNothing(objSegmElm) Then objSegmElm = Nothing
        ' Without an element, the custom-temp value comes from this segment through
        ' GetPropertyValue; otherwise it comes from the given element's attribute. GetWordValue
        ' then picks the entry for strType.
        If objSegmElm Is Nothing Then
            strTemp = rpU.GetWordValue(GetPropertyValue("custom-temp"), strType)
        Else
            strTemp = rpU.GetWordValue(rpU.GetAttribute(objSegmElm, "custom-temp"), strType)
        End If
        FieldTempName = strTemp
    End Function

    Private Sub CheckFTypeParts()
        Dim PartsOfFType() As String
        ' Same refresh rule as CheckDTypeParts, applied to FType.
        If mstrFTypeParts(0) = "" _
        Or mstrFTypeParts(4) <> Me.Id _
        Or Me.Id = "" Then
            If Me.SegmentType <> "element" Then
                mstrFTypeParts(0) = "none"
            Else
                PartsOfFType = rXdU.ReadFType(Me.FType)
                mstrFTypeParts(0) = PartsOfFType(0)
                mstrFTypeParts(1) = PartsOfFType(1)
                mstrFTypeParts(2) = PartsOfFType(2)
                mstrFTypeParts(3) = PartsOfFType(3)
                mstrFTypeParts(4) = Me.Id
            End If
        End If
    End Sub

    Private Function MaxTextLen(ByRef blnOnlyTens As Boolean) As Short
        '(04.11.2012)
        Dim Quot As Short, Remnd As Short, AllLen As Short
        ' Date and key kinds have fixed lengths, and unknown kinds yield -1.
        Select Case Left(Me.DType, 4)
            Case "nkey" : MaxTextLen = 12
            Case "date" : MaxTextLen = 10
            Case "time" : MaxTextLen = 8
            Case "dttm" : MaxTextLen = 19
            Case "numb", "curr"
                Dim strSplDType() As String
                ' The text after the five-character prefix, such as "7,2)" in a hypothetical
                ' "numb(7,2)", is split into at most three parts: precision, scale with ")", and
                ' the rest.
                strSplDType = Split(Mid(Me.DType, 6), ",", 3, CompareMethod.Text)
                ' When the third FType field starts with "true", Quot counts group separators. For
                ' precision 7: (9 - 9 Mod 3) / 3 - 1 = 2, as in 1,234,567. Otherwise Quot stays 0.
                If Trim(Left(Split(Me.FType, ",")(2), 4)) = "true" Then
                    Quot = (CDbl(strSplDType(0)) + 2 - ((CDbl(strSplDType(0)) + 2) Mod 3)) / 3 - 1
                End If
                Dim Prcsn As Short
                Prcsn = CShort(strSplDType(0))
                If blnOnlyTens Then
                    MaxTextLen = 1 + Prcsn + Quot
                Else
                    Dim sc As Short
                    ' The scale comes from the second part with ")" removed. A scale of 0 adds
                    ' nothing, and any other scale adds one separator character plus the scale
                    ' digits.
                    sc = CShort(Replace(strSplDType(1), ")", "", 1, , CompareMethod.Text))
                    Dim pc As Short
                    ' pc is one more than the length of the text between quotes in the third part.
                    ' If that call raises an error, the assignment is skipped and pc stays 0.
                    On Error Resume Next
                    pc = 1 + Len(rpU.SubstrBetween(strSplDType(2), "'"))
                    On Error GoTo 0
                    MaxTextLen = 1 + Prcsn + Quot + IIf(sc = 0, 0, 1 + sc) + pc
                End If
            Case "char", "varc", "text"
                ' The length is the number before ")" in the remaining text, converted implicitly
                ' to Short.
                MaxTextLen = rpU.SubstrBefore(Mid(Me.DType, 6), ")")
            Case Else : MaxTextLen = -1
        End Select
    End Function

    Private Function IsSegmPsdSelectNode(Optional ByRef objSegm As IXMLDOMElement = Nothing) As Boolean
        ' objSegm is ByRef, so a Nothing argument is replaced by mobjSegmElm in the caller's
        ' variable as well.
        If objSegm Is Nothing Then objSegm = mobjSegmElm
        Dim strPsSubAr As String = rpU.GetAttribute(objSegm, "pseudo-subarea-no")
        ' True only when the segment has a pseudo-subarea-no that differs from its parent's value.
        IsSegmPsdSelectNode = strPsSubAr <> "" _
                And rpU.GetAttribute(objSegm.parentNode, "pseudo-subarea-no") <> strPsSubAr
    End Function

    Private Function IsSegmSelectNode(Optional ByRef objSegm As IXMLDOMElement = Nothing, Optional ByVal blnNoLexKey As Boolean = False) As Boolean
        If IsNothing(objSegm) Then objSegm = mobjSegmElm
        If objSegm Is Nothing Then objSegm = mobjSegmElm
        ' "select" and "both" both count, and with blnNoLexKey set, lex-key="true" cancels the
        ' result.
        IsSegmSelectNode = rpU.GetAttribute(objSegm, "select-node") = "select" _
                            Or rpU.GetAttribute(objSegm, "select-node") = "both"
        If IsSegmSelectNode And blnNoLexKey Then
            If rpU.GetAttribute(objSegm, "lex-key") = "true" Then IsSegmSelectNode = False
        End If
    End Function

    '16.02.2022 - Begin
    Private Function GetJsRefresh() As String
        Dim strDot As String, i As Short, blnTwinSerNmb As Boolean
        GetJsRefresh = ""
        strDot = ""
        ' Only the "txf" field type gets a script; every other type returns an empty string.
        If Me.FTypePart0 <> "txf" Then Exit Function
        Select Case Me.DTypePart0
            Case "char", "varc", "text"
                GetJsRefresh = "val += ''"
            Case "numb", "curr", "nkey"
                ' Appending "." guarantees spV[1] exists, empty, when the value has no fraction.
                GetJsRefresh = "var spV = (val + '.').split('.')"
                If Me.FTypePart2 <> "unders" And Me.FTypePart3 = "false" Then
                    GetJsRefresh = GetJsRefresh & "; val = spV[0]"
                Else
                    ' Left-pads the integer part with underscores up to precision + 1 characters.
                    ' With precision 5, "42" becomes "____42" (six characters).
                    GetJsRefresh = GetJsRefresh & "; spV[0] = '" & rpU.GetUnders(rpU.ConvertToInt(Me.DTypePart1) + 1) & "'.substr(spV[0].length) + spV[0]"
                    If Me.FTypePart3 = "true" Then
                        GetJsRefresh = GetJsRefresh & "; val = "
                        ' i is the length of the leading short group. Precision 6 gives 7 Mod 3 =
                        ' 1, so the script emits substr(0, 1) and then groups at 1 and 4, covering
                        ' all 7 characters. With i = 0, the loop starts at 0 with no leading
                        ' separator.
                        i = (rpU.ConvertToInt(Me.DTypePart1) + 1) Mod 3
                        If i > 0 Then
                            GetJsRefresh = GetJsRefresh & "spV[0].substr(0, " & i & ")"
                            strDot = " + '" & rpSettings.AppSettings.PagesThousandSeparator & "' + "
                        End If
                        Dim j As Short
                        For j = i To rpU.ConvertToInt(Me.DTypePart1) Step 3
                            GetJsRefresh = GetJsRefresh & strDot & "spV[0].substr(" & j & ", 3)"
                            strDot = " + '" & rpSettings.AppSettings.PagesThousandSeparator & "' + "
                        Next
                        ' Flags the underscore cleanup appended after the fraction.
                        If Me.FTypePart2 <> "unders" Then blnTwinSerNmb = True
                    Else
                        GetJsRefresh = GetJsRefresh & "; val = spV[0]"
                    End If
                End If
                ' Pads the fraction with zeros up to the scale and appends it after a comma;
                ' "nkey" never gets a fraction.
                If Me.DTypePart2 <> "0" And Me.DTypePart0 <> "nkey" Then
                    GetJsRefresh = GetJsRefresh & "; spV[1] += '" & rpU.GetNulls(rpU.ConvertToInt(Me.DTypePart2)) & "'.substr(spV[1].length)"
                    GetJsRefresh = GetJsRefresh & "; val += ',' + spV[1]"
                End If
                ' Padding underscores, with the separators that follow them, are stripped only
                ' after grouping, and only when the format is not "unders".
                If blnTwinSerNmb Then GetJsRefresh = GetJsRefresh & "; val = val.split('_" & rpSettings.AppSettings.PagesThousandSeparator & "').join('').replace(/_/g, '')"
                ' Currency values get DTypePart3 appended after a space.
                If Me.DTypePart0 = "curr" And Me.DTypePart3 <> "" Then
                    GetJsRefresh = GetJsRefresh & "; val += ' " & Me.DTypePart3 & "'"
                End If
            ' Rewrites yyyy-mm-dd as dd.mm.yyyy.
            Case "date" : GetJsRefresh = "var spV = val.split('-'); val = spV[2] + '.' + spV[1] + '.' + spV[0]"
            ' Drops anything after the first "." such as fractional seconds.
            Case "time" : GetJsRefresh = "var spV = (val + '.').split('.'); val = spV[0]"
            ' Splits at "T", reorders the date part, and strips the fraction from the time part.
            Case "dttm" : GetJsRefresh = "var spVt = ((val + 'T').split('T')[1] + '.').split('.'), spVd = val.split('T')[0].split('-'); val = spVd[2] + '.' + spVd[1] + '.' + spVd[0] + ' ' + spVt[0];"
        End Select
    End Function
    '16.02.2022 - End

    Public Sub SetAttribute(ByRef strAttrName As String, ByRef strValue As String)
        ' Calls made before the element is set are silently ignored.
        If Not mblnWasSet Then Exit Sub
        mobjSegmElm.setAttribute(strAttrName, strValue)
    End Sub

    Private Function GetPropertyValue(ByRef strParamName As String) As String
        ' Returns Nothing while unset, and errors such as a missing element are swallowed.
        If Not mblnWasSet Then Exit Function
        On Error Resume Next
        ' Elements whose tag ends in "Def" store properties as child text; all other elements
        ' store them as attributes.
        If Right(mobjSegmElm.tagName, 3) = "Def" Then
            GetPropertyValue = rpU.GetChildNdText(mobjSegmElm, strParamName)
        Else
            GetPropertyValue = rpU.GetAttribute(mobjSegmElm, strParamName)
        End If
        On Error GoTo 0
    End Function

    Public Function GetDocDefElm(ByRef strDocName As String) As IXMLDOMElement
        ' Returns the first node under the XdsFinalDocRef path whose name equals strDocName, or
        ' Nothing.
        GetDocDefElm = mobjSegmElm.selectSingleNode(rXdU.XdsFinalDocRef _
                        & "[name='" & strDocName & "']")
    End Function

    '12.09.2016
    Public ReadOnly Property WillBeRemoved() As Boolean
        Get
            WillBeRemoved = mblnWillBeRemoved
        End Get
    End Property

    '(30.03.2011)
    Public ReadOnly Property OwnerDocLangNodes() As IXMLDOMNodeList
        Get
            ' Returns Nothing when no element is set.
            If mobjSegmElm Is Nothing Or Not mblnWasSet Then Exit Property
            ' The node list is fetched once and cached in mobjDocLngNds, and later calls return
            ' that cached list.
            If mobjDocLngNds Is Nothing Then mobjDocLngNds = rXdU.GetOwnerDocLangNdLst(mobjSegmElm)
            OwnerDocLangNodes = mobjDocLngNds
        End Get
    End Property

End Class
