' Parses and rebuilds the text of a composite property, a string such as "width: 10; style: bold",
' checking it against the property's part definitions in the loaded design schema. ReadContent
' must run first: it finds the schema element for the property, builds a private XML document with
' one part element per schema part, then runs ParseString, which hands each value to
' CheckPartValue for validation and storage. The other public members read, change or query that
' part document, and all of them do nothing while mblnContent is False. Option Compare Text makes
' every string comparison here case-insensitive, including the "true" and "keyword" checks.
Option Compare Text

Friend Class CblvCompositeProperty

    ''' <summary>
    ''' Holds the most recent error, filled by CreateError and exposed through RpError.
    ''' </summary>
    Private mobjError As New CError
    ''' <summary>
    ''' Working store of parsed values: a parts root with one part element per schema part, carrying
    ''' name, content, multi, exist and value attributes.
    ''' </summary>
    Private mobjPartsDom As New MSXML2.DOMDocument60
    ''' <summary>
    ''' Schema element of the current property, kept so that CheckPartValue can look up keyword
    ''' options.
    ''' </summary>
    Private mobjSchmPropElm As MSXML2.IXMLDOMElement

    Private mstrOrigContent As String
    Private mstrPropName As String
    ''' <summary>
    ''' Gate for every accessor; set only after a successful ReadContent.
    ''' </summary>
    Private mblnContent As Boolean

    Public Function ReadContent(ByRef strPropertyName As String, ByRef strContent As String, Optional ByVal blnSkipParsingChek As Boolean = False) As Boolean

        Dim objPrtElm As MSXML2.IXMLDOMElement
        Dim objEnum As IEnumerator
        Dim lstElms As MSXML2.IXMLDOMNodeList
        Dim strProcName As String
        Dim strDescr As String
        Dim strWho As String
        Dim objError As Exception

        ' The trimmed name is also used in error descriptions and is placed straight into an
        ' XPath, so it must be a valid element name.
        mstrPropName = Trim$(strPropertyName)
        mstrOrigContent = Trim$(strContent)

        ' Cleared before any check, so a failed read leaves the object reporting no content even
        ' if an earlier read succeeded.
        mblnContent = False

        ReadContent = False

        ' A schema that cannot be loaded gives False without recording an error.
        If Not SchemaOkStatus Then Exit Function
        If mstrPropName = vbNullString Then Exit Function

        ' ditial schema informarion
        Try
            ' Matches only a property declared with content='parts' that has at least one child
            ' under parts; an invalid name makes selectSingleNode throw, which is reported below.
            mobjSchmPropElm = SchemaElm.selectSingleNode("/*/properties/" & mstrPropName & "[@content='parts' and parts[*]]")
        Catch objError
            strWho = "CblvCompositeProperty"
            strDescr = rpLang(strWho, 1, 1, 3) & vbNewLine & objError.ToString
            strProcName = "ReadContent"
            CreateError(strDescr, strProcName)
            Exit Function
        End Try
        If mobjSchmPropElm Is Nothing Then

            strWho = "CblvCompositeProperty"
            strProcName = rpLang(strWho, 1, 1, 3)
            strDescr = "ReadContent"
            CreateError(strProcName, strDescr)
            Exit Function
        End If

        ' create content dom
        mobjPartsDom.loadXML("<?xml version='1.0' encoding='utf-8'?><parts/>")
        ' Only schema parts that carry a content attribute become parts, so only those names can
        ' appear in the content string.
        lstElms = mobjSchmPropElm.selectNodes("parts/*[@content]")

        For Each objPrtElm In lstElms

            With rpU.InsertElm(mobjPartsDom.documentElement, "part")
                .setAttribute("name", objPrtElm.nodeName)
                .setAttribute("content", objPrtElm.getAttribute("content"))
                .setAttribute("multi", rpU.GetAttribute(objPrtElm, "multi"))
                ' Every part starts with no value; CheckPartValue or SetPartValue set exist to
                ' true.
                .setAttribute("exist", "false")
                .setAttribute("value", "")
            End With

        Next

        ' Empty content is a valid read that has no part values.
        If mstrOrigContent = vbNullString Then
            mblnContent = True
            ReadContent = True
            Exit Function
        End If

        If Not ParseString(blnSkipParsingChek) Then Exit Function

        mblnContent = True
        ReadContent = True

    End Function

    ''' <summary>
    ''' Walks the content one character at a time through the states n, v, q and a. A colon ends a
    ''' name, a semicolon ends a value, and a quote keeps any semicolons until the matching quote
    ''' closes.
    ''' </summary>
    Private Function ParseString(Optional ByVal blnSkipParsingChek As Boolean = False) As Boolean

        ' splt string in format part1: value1; part2: value2

        Dim intLen As Long
        Dim lngCount As Long
        Dim strPrtName As String
        Dim strPrtVal As String
        Dim strChar As String
        ' Besides the three states listed, "a" means a single-quoted value is open.
        Dim strStat As String = "n"   ' n - waiting nam, v - waiting value, q - quota opened
        Dim objPrtElm As MSXML2.IXMLDOMElement = Nothing
        Dim strProcName As String
        Dim strDescr As String
        Dim strWho As String
        Dim lngErrPos As Long

        strPrtName = ""
        strPrtVal = ""
        ParseString = False

        intLen = Len(mstrOrigContent)

        ' lngCount is zero-based, so it is also the error position; Mid$ needs lngCount + 1.
        For lngCount = 0 To intLen - 1

            strChar = Mid$(mstrOrigContent, lngCount + 1, 1)

            Select Case strStat

                Case "n"
                    Select Case strChar
                        ' The name gathered so far includes any spaces that follow the previous
                        ' semicolon, so it is trimmed here.
                        Case ":"
                            strPrtName = Trim$(strPrtName)
                            If strPrtName = vbNullString Then
                                strWho = "CblvCompositeProperty"
                                strDescr = rpLang(strWho, 1, 2, 1)
                                strProcName = "ParseString"
                                CreateError(strDescr, strProcName, lngCount)
                                Exit Function
                            End If
                            ' search part element in schema
                            Try
                                ' The name goes into the XPath between single quotes; a name with
                                ' an apostrophe throws and is reported as an unknown part.
                                objPrtElm = mobjPartsDom.documentElement.selectSingleNode("part[@name='" & strPrtName & "']")
                            Catch objError As Exception
                                strWho = "CblvCompositeProperty"
                                strProcName = strPrtName & rpLang(strWho, 1, 2, 2)
                                strDescr = "ParseString"
                                CreateError(strProcName, strDescr, lngCount)
                                Exit Function
                            End Try
                            If objPrtElm Is Nothing Then
                                strWho = "CblvCompositeProperty"
                                strProcName = strPrtName & rpLang(strWho, 1, 2, 2)
                                strDescr = "ParseString"
                                CreateError(strProcName, strDescr, lngCount)
                                Exit Function
                            End If
                            ' A part that already has a value may repeat only when its schema
                            ' marks it multi, e.g. "style: bold; style: italic".
                            If objPrtElm.getAttribute("exist") = "true" Then
                                If objPrtElm.getAttribute("multi") <> "true" Then
                                    strWho = "CblvCompositeProperty"
                                    strProcName = rpLang(strWho, 1, 3, 1) & strPrtName & rpLang(strWho, 1, 3, 2)
                                    strDescr = "ParseString"
                                    CreateError(strProcName, strDescr, lngCount)
                                    Exit Function
                                End If
                            End If
                            strStat = "v"
                            strPrtVal = ""
                        ' A semicolon before any colon means a part has no name, or a name with no
                        ' value.
                        Case ";"
                            strWho = "CblvCompositeProperty"
                            strDescr = rpLang(strWho, 1, 3, 1) & IIf(strPrtName = vbNullString, "", rpLang(strWho, 1, 3, 2) & strPrtName)
                            strProcName = "ParseString"
                            CreateError(strDescr, strProcName, lngCount)
                            Exit Function
                        Case Else
                            strPrtName = strPrtName & strChar
                    End Select

                Case "v"
                    Select Case strChar
                        Case ";"
                            ' A semicolon at the very end leaves the state at v, so the value is
                            ' still checked after the loop. For "a:1;", value "1" is checked
                            ' there.
                            If lngCount = intLen - 1 Then Exit For
                            ' CheckPartValue is also what stores the value and sets exist, so with
                            ' blnSkipParsingChek True the string is only checked for its
                            ' structure.
                            If Not blnSkipParsingChek Then If Not CheckPartValue(strPrtVal, strPrtName, objPrtElm, lngCount) Then Exit Function
                            ' if ok
                            strStat = "n"
                            ' strPrtVal is not cleared here; it is cleared when the next colon is
                            ' reached.
                            strPrtName = ""
                        ' Quote characters stay in the value, and semicolons inside the quotes do
                        ' not end it.
                        Case """"
                            strStat = "q"
                            strPrtVal = strPrtVal & strChar
                        Case "'"
                            strStat = "a"
                            strPrtVal = strPrtVal & strChar
                        Case Else
                            strPrtVal = strPrtVal & strChar
                    End Select

                Case "q"
                    strPrtVal = strPrtVal & strChar
                    If strChar = """" Then
                        strStat = "v"
                    End If

                Case "a"
                    strPrtVal = strPrtVal & strChar
                    If strChar = "'" Then
                        strStat = "v"
                    End If

            End Select

        Next

        ' The loop must end in state v; ending in n (e.g. "a:1; b"), q or a is an error.
        If strStat = "v" Then
            ' check last value
            If Not blnSkipParsingChek Then If Not CheckPartValue(strPrtVal, strPrtName, objPrtElm, lngCount) Then Exit Function
        Else
            ' Chooses the message fragment: 2 for a trailing name with no value, 3 for an unclosed
            ' double quote, 4 for an unclosed single quote.
            Select Case strStat
                Case "n"
                    lngErrPos = 2
                Case "q"
                    lngErrPos = 3
                Case Else
                    lngErrPos = 4
            End Select
            strWho = "CblvCompositeProperty"
            strProcName = rpLang(strWho, 1, 8, 1) & rpLang(strWho, 1, 8, CShort(lngErrPos))
            CreateError(strProcName, "ParseString")
            Exit Function
        End If

        ParseString = True

    End Function

    ''' <summary>
    ''' Trims the value in place (ByRef), checks it against the part's content type, then records it
    ''' in the part element. On any failure it returns False before storing anything.
    ''' </summary>
    Private Function CheckPartValue(ByRef strVal As String, ByRef strName As String, ByRef objPrtElm As MSXML2.IXMLDOMElement, ByVal lngPos As Long) As Boolean

        Dim strCntmp As String
        Dim objKeyElm As MSXML2.IXMLDOMElement = Nothing
        Dim strProcName As String
        Dim strDescr As String
        Dim strWho As String

        CheckPartValue = False

        strVal = Trim$(strVal)

        If strVal = vbNullString Then
            strWho = "CblvCompositeProperty"
            strProcName = rpLang(strWho, 1, 5, 1) & strName & rpLang(strWho, 1, 5, 2)
            strDescr = "CheckPartValue"
            CreateError(strProcName, strDescr, lngPos)
            Exit Function
        End If

        strCntmp = objPrtElm.getAttribute("content")

        ' Keyword values are lower-cased and must match an option's text exactly. If none matches,
        ' a "{number}" option lets the value be treated as a number instead. For example, "auto"
        ' is stored as given, while "12" passes only when "{number}" is present.
        If strCntmp = "keyword" Then
            ' translate to low case
            strVal = LCase$(strVal)
            Try
                ' An apostrophe in the value makes this XPath throw; the exception is swallowed
                ' and the number fallback is tried.
                objKeyElm = mobjSchmPropElm.selectSingleNode("parts/" & strName & "/key-words/option[.='" & strVal & "']")
            Catch
            End Try
            If objKeyElm Is Nothing Then
                ' check for numeric
                Try
                    objKeyElm = mobjSchmPropElm.selectSingleNode("parts/" & strName & "/key-words/option[.='{number}']")
                Catch
                End Try
                If objKeyElm Is Nothing Then
                    strWho = "CblvCompositeProperty"
                    strProcName = rpLang(strWho, 1, 7, 1) & strVal & rpLang(strWho, 1, 7, 2) & strName & rpLang(strWho, 1, 7, 3)
                    strDescr = "CheckPartValue"
                    CreateError(strProcName, strDescr, lngPos)
                    Exit Function
                End If
                strCntmp = "number"
            End If
        End If

        If strCntmp = "number" Then
            ' The value must read back identically after conversion to Long and back to text.
            If CStr(rpU.ConvStrToLng(strVal)) <> strVal Then
                strWho = "CblvCompositeProperty"
                strProcName = rpLang(strWho, 1, 6, 1) & strName & rpLang(strWho, 1, 6, 2)
                strDescr = "CheckPartValue"
                CreateError(strProcName, strDescr, lngPos)
                Exit Function
            End If
        End If

        If objPrtElm.getAttribute("multi") = "true" Then
            ' Multi parts gather their values into one comma-separated list; "bold" then "italic"
            ' gives "bold,italic".
            objPrtElm.setAttribute("value", objPrtElm.getAttribute("value") & IIf(objPrtElm.getAttribute("value") = vbNullString, "", ",") & strVal)
        Else
            objPrtElm.setAttribute("value", strVal)
        End If
        objPrtElm.setAttribute("exist", "true")

        CheckPartValue = True

    End Function

    ''' <summary>
    ''' Replaces the whole value, even for a multi part, and refuses an empty name or value. When
    ''' blnOnlyOnEmptyVal is True, GetPartElem finds only parts that have no value, so an existing
    ''' value is kept and False is returned.
    ''' </summary>
    Public Function SetPartValue(ByRef strPartName As String, ByVal strPartValue As String, Optional ByVal blnOnlyOnEmptyVal As Boolean = False) As Boolean

        Dim objPrtElm As MSXML2.IXMLDOMElement

        SetPartValue = False

        strPartValue = Trim$(strPartValue)

        If strPartName = "" Or strPartValue = "" Then Exit Function
        objPrtElm = GetPartElem(strPartName, , blnOnlyOnEmptyVal)
        If objPrtElm Is Nothing Then Exit Function

        objPrtElm.setAttribute("value", strPartValue)
        objPrtElm.setAttribute("exist", "true")
        SetPartValue = True

    End Function

    Public Function GetPartList() As String()

        ' A bound of -1 gives a zero-length array, which is returned when nothing has been read.
        Dim aryStr(-1) As String
        Dim sngCount As Short
        Dim objPrtElm As MSXML2.IXMLDOMElement
        Dim lstElms As MSXML2.IXMLDOMNodeList
        Dim aryStrChl() As String
        Dim objEnum As IEnumerator

        GetPartList = aryStr

        If Not mblnContent Then Exit Function

        ' Parts come out in schema order, not in the order they appeared in the original string.
        lstElms = mobjPartsDom.documentElement.selectNodes("part[@exist[.='true'] and @name and @value]")

        ' create array
        For Each objPrtElm In lstElms
            If objPrtElm.getAttribute("multi") = "true" Then
                ' Each value of a multi part becomes its own "name:value" entry, so the list can
                ' name the same part more than once.
                aryStrChl = Split(objPrtElm.getAttribute("value"), ",")
                For sngCount = 0 To UBound(aryStrChl)
                    rpU.AddStringToArray(aryStr, objPrtElm.getAttribute("name") & ":" & aryStrChl(sngCount))
                Next
            Else
                rpU.AddStringToArray(aryStr, objPrtElm.getAttribute("name") & ":" & objPrtElm.getAttribute("value"))
            End If

        Next

        GetPartList = aryStr

    End Function

    Public Function ComposeContent() As String

        ' Joins with bare semicolons, e.g. "width:10;style:bold;style:italic". ParseString accepts
        ' this back because repeats are allowed for multi parts.
        ComposeContent = Join(GetPartList, ";")

    End Function

    Public Function GetPartValue(ByRef strPartName As String) As String

        ' The only-with-value filter means a part that exists in the schema but has no value is
        ' not found.
        Return rpU.GetAttribute(GetPartElem(strPartName, True), "value")

    End Function

    Public Function GetPartNumberVal(ByRef strPartName As String) As Long

        Return rpU.ConvAttrToLng(GetPartElem(strPartName, True), "value")

    End Function

    Public Function GetPartBooleanVal(ByRef strPartName As String) As Long

        ' true -1, false 0

        Return CLng(rpU.ConvAttrToBln(GetPartElem(strPartName, True), "value"))

    End Function

    ''' <summary>
    ''' Finds the part whether or not it has a value, and resets it to the state ReadContent gave
    ''' it.
    ''' </summary>
    Public Sub RemovePart(ByRef strPartName As String)

        Dim objPrtElm As MSXML2.IXMLDOMElement

        objPrtElm = GetPartElem(strPartName)

        If objPrtElm Is Nothing Then Exit Sub
        objPrtElm.setAttribute("exist", "false")
        objPrtElm.setAttribute("value", "")

    End Sub

    Public Function ExistPart(ByRef strPartName As String) As Boolean

        ' True only when the part currently holds a value, not merely when the schema defines it.
        Return (GetPartElem(strPartName, True) IsNot Nothing)

    End Function

    ''' <summary>
    ''' The list is comma-separated with no spaces. It is wrapped in commas and searched for
    ''' ",name,", so "width,style" matches style, but "width, style" does not.
    ''' </summary>
    Public Function ExistOneOfParts(ByRef strPartList As String) As Boolean

        ' if any of element from parts list exists

        Dim objPrtElm As MSXML2.IXMLDOMElement = Nothing

        ExistOneOfParts = False

        If Not mblnContent Then Exit Function

        Try
            objPrtElm = mobjPartsDom.documentElement.selectSingleNode("part[@exist[.='true'] and contains('," & strPartList & ",', concat(',', @name, ','))]")
        Catch
        End Try

        ExistOneOfParts = Not objPrtElm Is Nothing

    End Function

    Public Function ExistOnlyPartsIn(ByRef strPartList As String, Optional ByRef strGetOthers As String = Nothing) As Boolean

        ' if new values are only in parts list

        Dim objPrtElm As MSXML2.IXMLDOMElement
        Dim lstElms As MSXML2.IXMLDOMNodeList = Nothing
        Dim objEnum As IEnumerator

        ExistOnlyPartsIn = False

        If Not mblnContent Then Exit Function

        Try
            ' Uses the same comma-wrapping test as ExistOneOfParts, negated, to select parts with
            ' values that are outside the list.
            lstElms = mobjPartsDom.documentElement.selectNodes("part[@exist[.='true'] and not(contains('," & strPartList & ",', concat(',', @name, ','))) and @name[.!='']]")
        Catch
            ' A failed query returns False and leaves strGetOthers unchanged.
            Exit Function
        End Try

        ExistOnlyPartsIn = (lstElms.length = 0)

        ' create string with other parts
        If strGetOthers IsNot Nothing And Not lstElms Is Nothing Then
            strGetOthers = vbNullString
            For Each objPrtElm In lstElms
                strGetOthers = strGetOthers & IIf(strGetOthers = vbNullString, "", ",") & objPrtElm.getAttribute("name")
            Next
        End If

    End Function

    Public Function ExistAnyValue() As Boolean

        ' if any of elements have values

        Dim objPrtElm As MSXML2.IXMLDOMElement

        ExistAnyValue = False

        If Not mblnContent Then Exit Function

        objPrtElm = mobjPartsDom.documentElement.selectSingleNode("part[@exist[.='true']]")

        ExistAnyValue = Not objPrtElm Is Nothing

    End Function

    Public ReadOnly Property OrigContent As String
        Get
            ' Gives the trimmed original text only after a successful read.
            If Not mblnContent Then Return ""
            Return mstrOrigContent
        End Get
    End Property

    Public ReadOnly Property RpError As CError
        Get
            Return mobjError
        End Get
    End Property

    ''' <summary>
    ''' Finds a part element by name. An optional filter requires the part to have a value
    ''' (blnOnlyNoneEmptyRestr) or to have none (blnOnlyEmptyRestr). Asking for both gives Nothing,
    ''' and so does a name that breaks the XPath, because its exception is swallowed.
    ''' </summary>
    Private Function GetPartElem(ByRef strPartName As String, Optional ByVal blnOnlyNoneEmptyRestr As Boolean = False, Optional ByVal blnOnlyEmptyRestr As Boolean = False) As MSXML2.IXMLDOMElement

        Dim strAddFilt As String = ""

        GetPartElem = Nothing
        If Not mblnContent Then Exit Function
        If blnOnlyEmptyRestr And blnOnlyNoneEmptyRestr Then Exit Function
        If blnOnlyEmptyRestr Then
            strAddFilt = " and not(@exist[.='true'])"
        ElseIf blnOnlyNoneEmptyRestr Then
            strAddFilt = " and @exist[.='true']"
        End If

        Try
            GetPartElem = mobjPartsDom.documentElement.selectSingleNode("part[@name='" & strPartName & "'" & strAddFilt & "]")
        Catch objError As Exception
        End Try

    End Function

    Private Sub CreateError(ByRef strDescr As String, ByRef strProcName As String, Optional ByVal lngPos As Long = 0, Optional ByVal intNo As Short = 255, Optional ByVal blnSetNoContent As Boolean = False)

        With mobjError
            .ClassName = "CblvCompositeProperty"
            ' Builds the message from localized fragments, the property name, the position when it
            ' is above zero, and the detail after a colon. An error at index 0 therefore shows no
            ' position.
            .Description = rpLang("CblvCompositeProperty", 1, 1, 1) & mstrPropName & rpLang("CblvCompositeProperty", 1, 1, 2) & IIf(lngPos > 0, rpLang("CblvCompositeProperty", 1, 1, 4) & CStr(lngPos), "") & ": " & strDescr
            .Number = intNo
            .ProcedureName = strProcName
            .Reference = ""
        End With
        ' set no content status
        If blnSetNoContent Then mblnContent = False

    End Sub

    ''' <summary>
    ''' Returns Nothing when the schema cannot be loaded.
    ''' </summary>
    Private ReadOnly Property SchemaElm As MSXML2.IXMLDOMElement
        Get
            If Not SchemaOkStatus Then Return Nothing
            Return rpSettings.SchemaDsgDocumentElem
        End Get
    End Property

    Private ReadOnly Property SchemaOkStatus As Boolean
        Get
            ' The schema is loaded on first use and reused afterwards; each check retries the load
            ' until it succeeds.
            Dim blnStatus As Boolean = rpSettings.SchemaDsgLoaded

            If Not blnStatus Then blnStatus = rpSettings.LoadSchema
            Return blnStatus
        End Get
    End Property

    Public Sub New()

        ' Sets the part document to use XPath for selectNodes and selectSingleNode and to load
        ' synchronously, so its queries work as soon as ReadContent has loaded it.
        mobjPartsDom.setProperty("SelectionLanguage", "XPath")
        mobjPartsDom.async = False

    End Sub

End Class
