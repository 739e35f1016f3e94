' Validates and normalizes a segment's "linked-offer" attribute against the document definition
' that owns the segment, and returns the rebuilt string. The attribute is a list of key:value
' units. A first pass resolves the repeat-reference unit and sets objTargetElem and strPrnPath,
' which later checks rely on. A second pass rejects duplicate or unknown keys, validates each
' value by its key, and marks each referenced node through SetInfluanceAttribute. Raised errors go
' to the handler, which fills mobjError and returns the attribute unchanged. Option Compare Text
' makes the key comparisons case-insensitive.
Option Compare Text

Partial Friend Class CblvCmpSpecFuns

    ''' <summary>
    ''' There are three outcomes. The result is "" when the attribute is blank or the owner is not a
    ''' DocumentDef. It is the untouched attribute, with mobjError set, when validation fails.
    ''' Otherwise it is the normalized units joined with ";".
    ''' </summary>
    Public Function CreateStrLinkedOffer(ByRef objSegmElem As MSXML2.IXMLDOMElement) As String

        Dim arrItemDefUnits() As String
        Dim arrUnits() As String
        Dim objSegmRootDefElem As MSXML2.IXMLDOMElement
        Dim objTargetElem As MSXML2.IXMLDOMElement = Nothing
        Dim objCntntElem As MSXML2.IXMLDOMElement = Nothing
        Dim strFilter As String
        Dim strElementName As String
        Dim lngInStr As Integer
        Dim intI As Short
        Dim intK As Short
        Dim strSubst As String
        Dim arrSubst() As String
        Dim strITS As String
        Dim strPrnPath As String = ""
        Dim strPrnKeyWord As String
        Dim blnFirstBreak As Boolean
        Dim objCurNode As MSXML2.IXMLDOMElement
        Dim strLinkedOffer As String

        CreateStrLinkedOffer = ""

        strLinkedOffer = Trim(RpTransfer.rpU.GetAttribute(objSegmElem, "linked-offer"))

        If strLinkedOffer = "" Then Exit Function

        arrUnits = RpTransfer.rXdU.ApposSenseSplitingParts(strLinkedOffer, "", "")

        objSegmRootDefElem = RpTransfer.rXdU.GetOwnerDefNode(objSegmElem, False)

        ' Only segments owned by a DocumentDef node are processed, because every absolute
        ' reference below is resolved under that node's "content" child.
        If objSegmRootDefElem Is Nothing Then Exit Function

        If objSegmRootDefElem.nodeName <> "DocumentDef" Then Exit Function

        strElementName = RpTransfer.rXdU.GetSegmentReferenceInDocument(objSegmElem)

        ' The handler is armed only after the early exits, so those exits return "" without
        ' touching mobjError.
        On Error GoTo ErrorHandler

        ' This pass must run first because the element-reference checks and the final area check
        ' read objTargetElem and strPrnPath. Only the first repeat-reference unit is handled,
        ' because of the Exit For below.
        For intI = 0 To UBound(arrUnits)
            lngInStr = InStr(1, arrUnits(intI), ":", CompareMethod.Text)
            ' Requiring lngInStr > 1 demands a non-empty key before the colon. Units without a
            ' colon are left for the second pass to reject.
            If lngInStr > 1 Then
                If Trim(Left(arrUnits(intI), lngInStr - 1)) = "repeat-reference" Then
                    strSubst = LCase(Trim(RpTransfer.rpU.SubstrAfter(arrUnits(intI), ":")))
                    ' The value's first character picks the base. A "." value resolves relative to
                    ' the segment element, and a "/" value resolves under the definition's
                    ' "content" child.
                    Select Case Left(strSubst, 1)
                        Case ""
                            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 3, 11, 1, False, "", False))
                        Case "."
                            ' With Resume Next, a path that fails to convert or select leaves
                            ' objTargetElem Nothing, so the failure is reported by the error 1000
                            ' check below.
                            On Error Resume Next
                            objTargetElem = objSegmElem.selectSingleNode(RpTransfer.rXdU.ConvertReferenceToXDSPath(strSubst, False, False))
                            On Error GoTo ErrorHandler
                        Case "/"
                            On Error Resume Next
                            objTargetElem = objSegmRootDefElem.selectSingleNode("content" & RpTransfer.rXdU.ConvertReferenceToXDSPath(strSubst, False, False))
                            On Error GoTo ErrorHandler
                        Case Else
                            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 1, 1, False, "", False))
                    End Select
                    If objTargetElem Is Nothing Then Err.Raise(1000, "", rpLang("CblvCmpSpecFuns", 4, 2, 1, False, "", False) & strSubst & rpLang("CblvCmpSpecFuns", 4, 2, 2, False, "", False))

                    If RpTransfer.rpU.GetAttribute(objTargetElem, "xcompleted") <> "true" Then Err.Raise(1000, "", rpLang("CblvCmpSpecFuns", 4, 3, 1, False, "", False) & strSubst & rpLang("CblvCmpSpecFuns", 4, 3, 2, False, "", False))

                    ' Only targets whose repetition attribute has type user or depend can be
                    ' repeated against. The unit is then rewritten with its lowercased value.
                    Select Case RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(objTargetElem, "repetition"), "type", False)
                        Case "user", "depend"
                            arrUnits(intI) = "repeat-reference:" & strSubst
                            ' Either branch leaves strPrnPath holding the target's absolute
                            ' document reference. For a relative value it is looked up; for an
                            ' absolute value it is the value itself.
                            If Left(strSubst, 1) = "." Then
                                strPrnPath = RpTransfer.rXdU.GetSegmentReferenceInDocument(objTargetElem)
                                strPrnKeyWord = strSubst
                            Else
                                strPrnPath = strSubst
                                strPrnKeyWord = ""
                            End If
                            SetInfluanceAttribute("appear-infl", objSegmElem, objTargetElem, strPrnKeyWord)

                        Case Else
                            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 4, 1, False, "", False) & strSubst & rpLang("CblvCmpSpecFuns", 4, 4, 2, False, "", False))
                    End Select
                    Exit For
                End If
            End If
        Next intI

        ' Every unit must have a colon, including the repeat-reference unit already handled. The
        ' only exception is a blank last unit.
        For intI = 0 To UBound(arrUnits)
            On Error GoTo ErrorHandler
            lngInStr = InStr(1, arrUnits(intI), ":", CompareMethod.Text)
            If lngInStr < 1 Then
                ' A blank last unit comes from a trailing separator. It is tolerated and flagged,
                ' so the joined result can drop the extra ";".
                If intI = UBound(arrUnits) And Trim(arrUnits(intI)) = "" Then
                    blnFirstBreak = True
                    Exit For
                Else
                    Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 5, 1, False, "", False))
                End If
            End If
            strSubst = Trim(RpTransfer.rpU.SubstrAfter(arrUnits(intI), ":"))
            strITS = LCase(Trim(Left(arrUnits(intI), lngInStr - 1)))
            ' Earlier units have already been rewritten with lowercase keys, so a repeated key in
            ' any letter case raises an error. For example, "items-filter:a;Items-Filter:b" fails
            ' on the second unit.
            For intK = 0 To intI - 1
                If strITS = Left(arrUnits(intK), InStr(1, arrUnits(intK), ":", CompareMethod.Text) - 1) Then
                    Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 6, 1, False, "", False) & strITS & rpLang("CblvCmpSpecFuns", 4, 6, 2, False, "", False))
                End If
            Next intK

            Select Case strITS
                Case "repeat-reference"
                    ' do nothing
                Case "element-reference"
                    ' element-reference is allowed only when the repeated target is an area. The
                    ' check also requires the path to lie at or below that area's path.
                    If objTargetElem.nodeName <> "area" Then
                        Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 7, 1, False, "", False))
                    End If
                    If Left(strSubst, 1) <> "/" Then
                        Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 8, 1, False, "", False))
                    End If
                    ' This is a prefix test on whole path steps. With strPrnPath "/a/b", "/a/b/c"
                    ' passes because "/a/b/c/" starts with "/a/b/". "/a/bc" fails because its
                    ' first five characters are "/a/bc".
                    If Left(strSubst & "/", Len(strPrnPath) + 1) <> strPrnPath & "/" Then
                        Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 9, 1, False, "", False))
                    End If
                    On Error Resume Next
                    objCntntElem = objSegmRootDefElem.selectSingleNode("content" & RpTransfer.rXdU.ConvertReferenceToXDSPath(strSubst, False, False))
                    On Error GoTo ErrorHandler
                    If objCntntElem Is Nothing Then Err.Raise(1000, "", rpLang("CblvCmpSpecFuns", 4, 10, 1, False, "", False))
                    If objCntntElem.nodeName <> "element" Then
                        Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 11, 1, False, "", False))
                    End If
                    If RpTransfer.rpU.GetAttribute(objCntntElem, "xcompleted") <> "true" Then Err.Raise(1000, "", rpLang("CblvCmpSpecFuns", 4, 12, 1, False, "", False) & strSubst & rpLang("CblvCmpSpecFuns", 4, 12, 2, False, "", False))
                    SetInfluanceAttribute("appear-infl", objSegmElem, objCntntElem, "")
                    arrUnits(intI) = "element-reference:" & strSubst
                Case "next-element-list"
                    If strSubst = "" Then
                        Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 13, 1, False, "", False))
                    End If
                    arrItemDefUnits = Split(strSubst, ",", , CompareMethod.Text)
                    For intK = 0 To UBound(arrItemDefUnits)
                        If Left(arrItemDefUnits(intK), 1) <> "/" Then
                            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 14, 1, False, "", False))
                        End If
                        ' objCurNode is reused across iterations, so it is cleared to keep a
                        ' failed lookup from leaving the previous node in place.
                        objCurNode = Nothing
                        On Error Resume Next
                        objCurNode = objSegmRootDefElem.selectSingleNode("content" & RpTransfer.rXdU.ConvertReferenceToXDSPath(arrItemDefUnits(intK), False, False))
                        On Error GoTo ErrorHandler
                        If objCurNode Is Nothing Then Err.Raise(1000, "", rpLang("CblvCmpSpecFuns", 4, 15, 1, False, "", False))
                        If objCurNode.nodeName <> "element" Then
                            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 16, 1, False, "", False))
                        End If
                        SetInfluanceAttribute("appear-infl", objSegmElem, objCurNode, "")
                    Next intK
                    arrUnits(intI) = "next-element-list:" & Join(arrItemDefUnits, ",")
                Case "add-assign-list"
                    If strSubst = "" Then
                        Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 4, 17, 1, False, "", False))
                    End If
                    arrItemDefUnits = Split(strSubst, ",", , CompareMethod.Text)
                    For intK = 0 To UBound(arrItemDefUnits)
                        ' An empty item, such as the one after a trailing comma in "a=b,", is
                        ' rejected.
                        If arrItemDefUnits(intK) = "" Then Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 5, 1, 1, False, "", False) & IIf(UBound(arrItemDefUnits) > 0, rpLang("CblvCmpSpecFuns", 5, 1, 2, False, "", False), ""))
                        arrSubst = Split(arrItemDefUnits(intK), "=", , CompareMethod.Text)
                        ' Each item needs exactly one "=", so it splits into exactly two parts.
                        If UBound(arrSubst) <> 1 Then Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 5, 2, 1, False, "", False))
                        arrSubst(0) = Trim(arrSubst(0)) : arrSubst(1) = Trim(arrSubst(1))
                        If Left(arrSubst(0), 1) <> "." Then Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 5, 3, 1, False, "", False))

                        If Left(arrSubst(1), 1) <> "/" Then Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 5, 4, 1, False, "", False))

                        objCurNode = Nothing
                        On Error Resume Next
                        ' The left side of an assignment resolves relative to the segment element.
                        ' The right side resolves under the definition's "content" child. Both
                        ' must be element nodes.
                        objCurNode = objSegmElem.selectSingleNode(RpTransfer.rXdU.ConvertReferenceToXDSPath(arrSubst(0), False, False))
                        On Error GoTo ErrorHandler
                        If objCurNode Is Nothing Then Err.Raise(1000, "", rpLang("CblvCmpSpecFuns", 5, 5, 1, False, "", False))
                        If objCurNode.nodeName <> "element" Then
                            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 5, 6, 1, False, "", False))
                        End If
                        objCurNode = Nothing
                        On Error Resume Next
                        objCurNode = objSegmRootDefElem.selectSingleNode("content" & RpTransfer.rXdU.ConvertReferenceToXDSPath(arrSubst(1), False, False))
                        On Error GoTo ErrorHandler
                        If objCurNode Is Nothing Then Err.Raise(1000, "", rpLang("CblvCmpSpecFuns", 5, 7, 1, False, "", False))
                        If objCurNode.nodeName <> "element" Then
                            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 5, 8, 1, False, "", False))
                        End If
                        ' The trimmed sides are rejoined, so " .x = /a/y" is stored as ".x=/a/y".
                        arrItemDefUnits(intK) = Join(arrSubst, "=")
                    Next intK
                    arrUnits(intI) = "add-assign-list:" & Join(arrItemDefUnits, ",")
                Case "items-filter"
                    If strSubst = "" Then
                        Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 5, 9, 1, False, "", False))
                    End If
                    ' A filter starting with "~" is stored verbatim and bypasses expression
                    ' preparation.
                    If Left(strSubst, 1) = "~" Then
                        strFilter = strSubst
                    Else
                        ' The filter is prepared as a boolean expression in document scope, with
                        ' influences recorded as appear-infl. PrepareExpression reports failure
                        ' through mobjError rather than raising. The function therefore returns
                        ' the original attribute directly and leaves that error in place.
                        strFilter = PrepareExpression(strSubst, False, False, objSegmElem, "linked-offer/items-filter", "", "", RpTransfer.rpU.GetChildNdText(objSegmRootDefElem, "name"), "document", False, "appear-infl", False, "boolean", False, False, False, False, False, False, "", False)
                        If mobjError.Number Then
                            CreateStrLinkedOffer = strLinkedOffer
                            Exit Function
                        End If
                    End If
                    arrUnits(intI) = "items-filter:" & strFilter
                Case Else
                    Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 5, 10, 1, False, "", False))
            End Select
        Next intI

        ' For an area target, an element-reference unit is mandatory, and its element must have
        ' the same d-type as the segment.
        If objTargetElem.nodeName = "area" Then
            If objCntntElem Is Nothing Then Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 5, 11, 1, False, "", False))
            If objSegmElem.getAttribute("d-type") <> objCntntElem.getAttribute("d-type") Then _
                Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 5, 12, 1, False, "", False) & objSegmElem.getAttribute("d-type") + rpLang("CblvCmpSpecFuns", 5, 12, 2, False, "", False) & objCntntElem.getAttribute("d-type") + rpLang("CblvCmpSpecFuns", 5, 12, 3, False, "", False))
        End If

        CreateStrLinkedOffer = Join(arrUnits, ";")
        ' The blank last unit adds one trailing separator. For example, "a:1", "b:2" and "" join
        ' to "a:1;b:2;", and dropping the final character gives "a:1;b:2".
        If blnFirstBreak Then CreateStrLinkedOffer = Left(CreateStrLinkedOffer, Len(CreateStrLinkedOffer) - 1)

        On Error GoTo 0
        Exit Function

ErrorHandler:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 5, 13, 1, False, "", False) & Err.Description
            ' Error 1000 marks a missing or incomplete referenced node and is kept as 1000. Every
            ' other failure is recorded as 253.
            .Number = IIf(Err.Number = 1000, 1000, 253)
            .ProcedureName = "CreateStrLinkedOffer"
        End With

        ' On failure the caller gets the attribute exactly as read, so it must check mobjError to
        ' tell failure from success.
        CreateStrLinkedOffer = strLinkedOffer

        On Error GoTo 0

    End Function
End Class
