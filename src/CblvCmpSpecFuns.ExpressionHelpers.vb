' Helpers for one part of the class. They turn tokenised expressions into text form, find or build
' external document definitions in the merged XDS, build and check reference tokens, map data type
' names to one-letter codes, and record influence links between elements. Most members report
' problems by filling mobjError and returning an empty or default value, so callers must check
' mobjError. GetExternalAppDocDefNode stores the application:document key in mstrLastAppType when
' it has to build a definition, and SetXsdTypeAsDenied reads that key. Under Option Compare Text,
' string comparisons and Select Case ignore case.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class CblvCmpSpecFuns

#Region "----==== Functions for translation of expression in FXK to TXT file format ==="
    ''' <summary>
    ''' Splits the expression on "~" and appends text for each token in order. The first character
    ''' of a token picks its kind, and the text from the third character on is its value. Example:
    ''' "~anx~ce~vn5" splits into "", "anx", "ce", "vn5", which give "x", " == " and "5", so the
    ''' result is "x == 5".
    ''' </summary>
    Public Function TranslateRecognizedExpr(ByRef strExpress As String) As String
        Dim strNodeValue As String
        Dim strOpCode As String
        Dim i As Short
        Dim stresTranslated As String = ""
        ' Element 0 is the text before the first "~", and the loop starts at 1, so that text is
        ' dropped.
        Dim arrExpressParts() As String = Split(strExpress, "~")
        Dim strExpPart As String
        For i = 1 To UBound(arrExpressParts)
            strExpPart = arrExpressParts(i)
            ' For "a" and "r" tokens the second character is the type letter written by
            ' GetResultRef. Other tokens use two letters as the code. In both cases the value
            ' starts at character three.
            strNodeValue = Mid(strExpPart, 3, Len(strExpPart) - 2)
            strOpCode = Left(strExpPart, 1)
            Select Case strOpCode
                ' Absolute and relative references emit only the path. For example,
                ' "~aa/Order/Line" emits "/Order/Line".
                Case "a", "r"
                    stresTranslated = stresTranslated & strNodeValue
                ' A "$" token is copied whole, including the "$", but without the "~" removed by
                ' Split.
                Case "$"
                    stresTranslated = stresTranslated & strExpPart
                Case Else
                    ' A code not listed here adds nothing to the result. This includes the
                    ' predicate tokens pl, pn, pe and py made by CheckPredicFn.
                    Select Case Left(strExpPart, 2)
                        Case "ca"
                            stresTranslated = stresTranslated & " > "
                        Case "cb"
                            stresTranslated = stresTranslated & " < "
                        Case "cc"
                            stresTranslated = stresTranslated & " >= "
                        Case "cd"
                            stresTranslated = stresTranslated & " <= "
                        Case "ce"
                            stresTranslated = stresTranslated & " == "
                        Case "cf"
                            stresTranslated = stresTranslated & " <> "
                        Case "cg"
                            stresTranslated = stresTranslated & " =~ "
                        Case "mp"
                            stresTranslated = stresTranslated & " + "
                        Case "mm"
                            stresTranslated = stresTranslated & " - "
                        Case "mc"
                            stresTranslated = stresTranslated & " * "
                        Case "md"
                            stresTranslated = stresTranslated & " | "
                        Case "la"
                            stresTranslated = stresTranslated & " and "
                        Case "lo"
                            stresTranslated = stresTranslated & " or "
                        Case "vs"
                            ' The value is wrapped in single quotes as it stands.
                            stresTranslated = stresTranslated & "'" & strNodeValue & "'"
                        Case "vn"
                            stresTranslated = stresTranslated & strNodeValue
                        Case "vt"
                            stresTranslated = stresTranslated & "true"
                        Case "vf"
                            stresTranslated = stresTranslated & "false"
                        Case "bl"
                            stresTranslated = stresTranslated & "("
                        Case "br"
                            stresTranslated = stresTranslated & ")"
                        Case "sl"
                            stresTranslated = stresTranslated & "["
                        Case "sr"
                            stresTranslated = stresTranslated & "]"
                        Case "sr"
                            stresTranslated = stresTranslated & "]"
                        Case "eq"
                            stresTranslated = stresTranslated & " = "
                        Case "in"
                            ' The value is written between colons, for example "inItem" gives
                            ' ":Item:".
                            stresTranslated = stresTranslated & ":" & strNodeValue & ":"
                        Case "jn"
                            stresTranslated = stresTranslated & " & "
                        Case "jd"
                            stresTranslated = stresTranslated & " join "
                        Case "dc"
                            stresTranslated = stresTranslated & ", "
                        Case "kf"
                            stresTranslated = stresTranslated & "foreign"
                        Case "ki"
                            stresTranslated = stresTranslated & "initial"
                        ' Keyword and function tokens emit their bare name. CheckPredicFn's
                        ' "~fnSum" comes back as "Sum".
                        Case "kw", "fn"
                            stresTranslated = stresTranslated & strNodeValue
                    End Select
            End Select
        Next i

        TranslateRecognizedExpr = stresTranslated
    End Function

#End Region

    ''' <summary>
    ''' Finds the DocumentDef for an external application document under External_Definitions, or
    ''' builds one when it is absent. Empty names passed by reference are filled in from the
    ''' segment's mapping and stay changed for the caller. On failure it returns Nothing and fills
    ''' mobjError.
    ''' </summary>
    Public Function GetExternalAppDocDefNode(ByRef strAppName As String, ByRef strAppDocName As String, ByRef strAlias As String, Optional ByRef objMatchSegm As MSXML2.IXMLDOMElement = Nothing, Optional ByRef objXdsElm As MSXML2.IXMLDOMElement = Nothing, Optional ByRef blnStopCommonError As Boolean = False) As MSXML2.IXMLDOMElement

        Dim xsdSchema As CblvXsdSchema = Nothing
        Dim fxsParser As CblvFxsParser = Nothing
        Dim blnRepeat As Boolean = False
        Dim varResult As MSXML2.IXMLDOMElement
        Dim objObjDefElm As MSXML2.IXMLDOMElement
        Dim objDocDefElm As MSXML2.IXMLDOMElement
        Dim objNewDocDefElm As MSXML2.IXMLDOMElement
        Dim i As Short
        Dim blnSkip As Boolean
        Dim strStopMsg As String = ""

        varResult = Nothing
        varResult = Nothing
        If IsNothing(objMatchSegm) Then
            objMatchSegm = Nothing
        End If
        If IsNothing(objXdsElm) Then
            objXdsElm = Nothing
        End If
        ' With no XDS element given, the root of the merged XDS is searched.
        If objXdsElm Is Nothing Then
            objXdsElm = rpTransfer.rpCompleting.MergeXDS.documentElement
        End If
        ' With no application name, both names come from the mapping found by alias, and any
        ' document name passed in is overwritten.
        If strAppName = "" Then
            objDocDefElm = rXdU.GetMappToAppElem(objMatchSegm, strAlias, "", "", Nothing)
            If objDocDefElm Is Nothing Then
                strStopMsg = rpLang("CblvCmpSpecFuns", 40, 10, 1, False, "", False)
                GoTo OnErrExit
            End If
            strAppName = objDocDefElm.getAttribute("application")
            strAppDocName = objDocDefElm.getAttribute("document")
        ElseIf strAppDocName = "" Then
            ' The owner definition only serves as a check here. If it is missing, the call stops
            ' before the mapping is looked up by application name.
            objObjDefElm = rXdU.GetOwnerDefNode(objMatchSegm, False)
            If objObjDefElm Is Nothing Then
                strStopMsg = rpLang("CblvCmpSpecFuns", 40, 11, 1, False, "", False)
                GoTo OnErrExit
            End If
            objDocDefElm = rXdU.GetMappToAppElem(objMatchSegm, "", strAppName, "", Nothing)
            If objDocDefElm Is Nothing Then
                strStopMsg = rpLang("CblvCmpSpecFuns", 41, 1, 1, False, "", False)
                GoTo OnErrExit
            End If
            strAppDocName = objDocDefElm.getAttribute("document")
        End If

        ' Or evaluates both sides, so either name being empty leads to the error exit.
        If strAppDocName = "" Or strAppName = "" Then
            strStopMsg = rpLang("CblvCmpSpecFuns", 41, 2, 1, False, "", False)
            GoTo OnErrExit
        Else
            ' The application is matched on its name attribute, and the DocumentDef on a child
            ' element called name.
            objNewDocDefElm = objXdsElm.selectSingleNode("External_Definitions/External_Application[@name='" & strAppName & "']/DocumentDef[name='" & strAppDocName & "']")
            If objNewDocDefElm Is Nothing Then
                ' Chr(58) is ":", so the key reads like "Shop:Order". SetXsdTypeAsDenied adds this
                ' key to the denied list.
                mstrLastAppType = strAppName & Chr(58) & strAppDocName
                ' A pair already marked denied fails at once, so no second build is tried.
                For i = 0 To UBound(mstrDeniedSchms)
                    If mstrDeniedSchms(i) = mstrLastAppType Then
                        blnSkip = True
                        Exit For
                    End If
                Next i
                If blnSkip Then
                    strStopMsg = rpLang("CblvCmpSpecFuns", 41, 3, 1, False, "", False)
                    GoTo OnErrExit
                End If
                ' Settings decide whether the definition is built from an FXS source or an XSD
                ' schema. Both builders get objXdsElm as the target.
                If rpSettings.AppSettings.IsTheAppTypeByFxs(strAppName, strAppDocName) Then
                    fxsParser = New CblvFxsParser()
                    objNewDocDefElm = fxsParser.MakeDocumentDefBy(Nothing, strAppName, strAppDocName, Nothing, objXdsElm)
                Else
                    xsdSchema = New CblvXsdSchema()
                    objNewDocDefElm = xsdSchema.MakeDocumentDefBy(Nothing, strAppName, strAppDocName, Nothing, objXdsElm)
                End If
                If objNewDocDefElm Is Nothing Then
                    GoTo OnErrExit
                End If
            End If
            varResult = objNewDocDefElm
            GoTo OnExit
        End If
' The XSD builder exists only if the code got as far as building, so earlier failures always take
' the Else branch. If that builder failed, only its own error is copied, and only when its number
' is nonzero. Other failures get error 218, made from the names, the alias and strStopMsg, unless
' blnStopCommonError is set.
OnErrExit:
        If Not xsdSchema Is Nothing Then
            If xsdSchema.RpError.Number <> 0 Then mobjError.AdoptContent(xsdSchema.RpError)
        Else
            If Not blnStopCommonError Then
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = rpLang("CblvCmpSpecFuns", 41, 4, 1, False, "", False) & strAppName & rpLang("CblvCmpSpecFuns", 41, 4, 2, False, "", False) & strAppDocName & rpLang("CblvCmpSpecFuns", 41, 4, 3, False, "", False) & strAlias & rpLang("CblvCmpSpecFuns", 41, 4, 4, False, "", False) & vbNewLine _
                                  & strStopMsg
                    .Number = 218
                    .ProcedureName = "GetExternalAppDocDefNode"
                End With
            End If
        End If
OnExit:

        ' varResult is set only on the success path, so every error exit returns Nothing.
        GetExternalAppDocDefNode = varResult

    End Function

    ''' <summary>
    ''' Adds the key from the most recent GetExternalAppDocDefNode call that had to build a
    ''' definition. Later calls for that application and document then stop at the denied check.
    ''' </summary>
    Public Sub SetXsdTypeAsDenied()
        rpU.AddStringToArray(mstrDeniedSchms, mstrLastAppType, True, True, False)
    End Sub

    Private Function GetResultRef(ByRef strRef As String, Optional ByRef strKeyNm As String = "", Optional ByRef strDtpChar As String = "", Optional ByRef blnRelative As Boolean = False) As String

        If strDtpChar = "" Then strDtpChar = "a"
        strRef = RemoveKeyName(strRef)
        If strKeyNm = "" Then
            GetResultRef = "~" & IIf(blnRelative, "r", "a") & strDtpChar & strRef
        Else
            GetResultRef = "~" & IIf(blnRelative, "r", "a") & "n" & strRef & "/@" & strKeyNm
        End If
    End Function

    ''' <summary>
    ''' Only "fdkey" and "fskey" mark the segment. The mark goes in an attribute such as
    ''' "xchk-fdkey", with the reference and attribute name placed inside localized text. Any other
    ''' key name leaves the element unchanged.
    ''' </summary>
    Private Sub AddFKeyCheckMark(ByRef objSegmElm As MSXML2.IXMLDOMElement, ByRef strKeyNm As String, ByRef strAttNm As String, ByRef strRef As String)
        If objSegmElm Is Nothing Then Exit Sub
        If strKeyNm = "" Then Exit Sub

        Select Case strKeyNm
            Case "fdkey", "fskey"
                objSegmElm.setAttribute("xchk-" & strKeyNm, rpLang("CblvCmpSpecFuns", 41, 5, 1, False, "", False) & strRef & rpLang("CblvCmpSpecFuns", 41, 5, 2, False, "", False) & strAttNm)
        End Select
    End Sub

    Private Function RemoveKeyName(ByRef strRef As String) As String

        RemoveKeyName = strRef
        If InStr(1, strRef, "/@") > 0 Then
            RemoveKeyName = rpU.SubstrBeforeLast(strRef, "/@")
        End If
    End Function

    ''' <summary>
    ''' Returns True when the last path step is an attribute. It can still write an error to
    ''' mobjError while returning True, so callers must check both.
    ''' </summary>
    Private Function IsItKeyRef(ByRef strRef As String, Optional ByRef blnIsAreaCorect As Boolean = False) As Boolean

        IsItKeyRef = False
        If Trim(strRef) = "" Then Exit Function
        ' A reference without "@" returns False before any path is split.
        If InStr(1, strRef, "@") = 0 Then Exit Function
        If Left(rpU.SubstrAfterLast(strRef, "/"), 1) = "@" Then
            IsItKeyRef = True
            Select Case LCase(rpU.SubstrAfterLast(strRef, "/@"))
                Case "skey", "fdkey", "fskey"
                ' "dkey" is accepted only with nothing before "/@", as in "/@dkey". "/A/@dkey"
                ' records error 173.
                Case "dkey"
                    If rpU.SubstrBeforeLast(strRef, "/@") <> "" Then
                        With mobjError
                            .ClassName = "CblvCmpSpecFuns"
                            .Description = rpLang("CblvCmpSpecFuns", 41, 6, 1, False, "", False) & strRef & rpLang("CblvCmpSpecFuns", 41, 6, 2, False, "", False)
                            .ProcedureName = "IsItKeyRef"
                            .Number = 173
                        End With
                    End If
                Case Else
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = rpLang("CblvCmpSpecFuns", 41, 7, 1, False, "", False) & strRef & rpLang("CblvCmpSpecFuns", 41, 7, 2, False, "", False)
                        .ProcedureName = "IsItKeyRef"
                        .Number = 174
                    End With
            End Select
            ' When blnIsAreaCorect is set, error 175 is written after the name checks and replaces
            ' any error they recorded.
            If blnIsAreaCorect Then
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = rpLang("CblvCmpSpecFuns", 41, 8, 1, False, "", False) & strRef & rpLang("CblvCmpSpecFuns", 41, 8, 2, False, "", False)
                    .ProcedureName = "IsItKeyRef"
                    .Number = 175
                End With
            End If
        End If

    End Function

    ''' <summary>
    ''' "all", "any", "exist" and "empty" become predicate tokens, in any case, so "Exist" gives
    ''' "~pe". Other words become a function token and keep their original case.
    ''' </summary>
    Public Function CheckPredicFn(ByRef strKeyWord As String) As String
        Dim strfName As String = LCase(strKeyWord)

        Select Case strfName
            Case "all"
                CheckPredicFn = "~pl"
            Case "any"
                CheckPredicFn = "~pn"
            Case "exist"
                CheckPredicFn = "~pe"
            Case "empty"
                CheckPredicFn = "~py"
            Case Else
                CheckPredicFn = "~fn" & strKeyWord
        End Select
    End Function
    ''' <summary>
    ''' Splits on "[" and keeps the leading text. For each later piece it keeps only what
    ''' rpU.SubstrBetween returns for that piece and "]". Any piece without "]" ends the call with
    ''' error 94 and an empty result. So nested brackets such as "a[b[c]]d" fail, because the piece
    ''' "b" has no "]".
    ''' </summary>
    Public Function RemoveSqaresFromExpression(ByRef strExpression As String) As String
        RemoveSqaresFromExpression = ""
        Dim arrExpressParts() As String = Split(strExpression, "[")
        Dim i As Short
        Dim strVal As String
        strVal = arrExpressParts(0)
        For i = 1 To UBound(arrExpressParts)
            If InStr(arrExpressParts(i), "]") < 1 Then
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = rpLang("CblvCmpSpecFuns", 41, 9, 1, False, "", False) & vbNewLine & rpLang("CblvCmpSpecFuns", 41, 9, 2, False, "", False) & vbNewLine & strExpression
                    .Number = 94
                    .ProcedureName = "RemoveSqaresFromExpression"
                End With
                Exit Function
            End If
            strVal = strVal & rpU.SubstrBetween(arrExpressParts(i), "]")
        Next i

        RemoveSqaresFromExpression = strVal
    End Function

    Public Function VariableType(ByRef strDType As String, Optional ByRef blnRecognizeText As Boolean = False, Optional ByRef blnRecognizeCurrency As Boolean = False) As String
        If IsNothing(blnRecognizeText) Then blnRecognizeText = False
        ' Only the first three letters count, after trimming and lowering case. "Varchar(20)"
        ' gives "s", and "Currency" gives "n" unless currency is asked for, in which case it gives
        ' "c".
        Select Case Left(Trim(LCase(strDType)), 3)
            Case "cha", "var"
                VariableType = "s"
            Case "cur"
                If blnRecognizeCurrency Then
                    VariableType = "c"
                Else
                    VariableType = "n"
                End If
            Case "num", "nke", "key"
                VariableType = "n"
            Case "boo", "opt"
                VariableType = "b"
            Case "dat"
                VariableType = "d"
            Case "tim"
                VariableType = "t"
            ' Text, image, video and file types get their own letters only when blnRecognizeText
            ' is set. Otherwise they collapse to "s".
            Case "tex"
                If blnRecognizeText Then
                    VariableType = "x"
                Else
                    VariableType = "s"
                End If
            Case "ima", "img"
                If blnRecognizeText Then
                    VariableType = "i"
                Else
                    VariableType = "s"
                End If
            Case "vid"
                If blnRecognizeText Then
                    VariableType = "v"
                Else
                    VariableType = "s"
                End If
            Case "fil"
                If blnRecognizeText Then
                    VariableType = "f"
                Else
                    VariableType = "s"
                End If
            ' An unknown type name returns "" and records error 89.
            Case Else
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = rpLang("CblvCmpSpecFuns", 41, 10, 1, False, "", False) & strDType & rpLang("CblvCmpSpecFuns", 41, 10, 2, False, "", False)
                    .Number = 89
                    .ProcedureName = "VariableType"
                End With
                VariableType = ""
                Exit Function
        End Select
    End Function

    ''' <summary>
    ''' Keeps a ";"-separated list of "reference:relatRef:id" entries in the named attribute of the
    ''' influencing element, with at most one entry per segment reference. An empty attribute name
    ''' does nothing, and an empty relatRef is stored as "/". Example: "/A:/:3" plus segment "/B"
    ''' with no id gives "/A:/:3;/B:/:".
    ''' </summary>
    Private Sub SetInfluanceAttribute(ByRef strInflAttrName As String, ByRef objMatchSegmElement As MSXML2.IXMLDOMElement, ByRef objInfluentingElemElement As MSXML2.IXMLDOMElement, Optional ByRef strRelatRef As String = "")
        Dim strReference As String
        Dim strInflValue As String
        Dim blnIsAlreadySet As Boolean
        Dim strkeyId As String = ""
        Dim arrInflValues() As String
        Dim i As Integer

        If strInflAttrName <> "" Then
            If strRelatRef = "" Then strRelatRef = "/"
            strReference = rXdU.GetSegmentReferenceInDocument(objMatchSegmElement)
            ' The id field stays empty when the segment's id attribute reads as DBNull.
            If Not IsDBNull(objMatchSegmElement.getAttribute("id")) Then strkeyId = objMatchSegmElement.getAttribute("id")
            If objInfluentingElemElement.getAttributeNode(strInflAttrName) Is Nothing Then
                objInfluentingElemElement.setAttribute(strInflAttrName, strReference & ":" & strRelatRef & ":" & strkeyId)
            Else
                strInflValue = rpU.GetAttribute(objInfluentingElemElement, strInflAttrName)
                arrInflValues = Split(strInflValue, ";")
                For i = 0 To UBound(arrInflValues)
                    ' Duplicates are found by comparing only the reference part of each entry, so
                    ' a second call for the same segment keeps the first relatRef and id.
                    If rpU.SubstrBefore(arrInflValues(i), ":") = strReference Then
                        blnIsAlreadySet = True
                        Exit For
                    End If
                Next i
                If Not blnIsAlreadySet Then
                    objInfluentingElemElement.setAttribute(strInflAttrName, strInflValue & ";" & strReference & ":" & strRelatRef & ":" & strkeyId)
                End If
            End If
        End If
    End Sub
End Class
