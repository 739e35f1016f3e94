' Builds readable descriptions and slash-separated path references for elements of the designed
' XDS document, runs value and name searches over it as XPath queries, and starts up the data
' object. GetSegmentRefDescr classifies an element by where its schema definition sits, and for
' segments it calls GetElementNameRef, which walks parents up to the document element.
' GetFindListFromSet stores the search terms in the find fields first, because GetFindType and
' GetFindQuery read those fields rather than their own arguments. The displayed element in
' mobjDisplElm is the default subject of descriptions and the default search context. InitWork
' loads schema and settings before InitNewSet creates an empty set and makes its root the
' displayed element.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class CblvDesignXDS

    'XDS data object

    'sub object for specific functions

    'Displayed xml element (actualy displayed object)...

    'last xml element refering the segment...

    Public Function GetSegmentRefDescr(Optional ByRef objElm As MSXML2.IXMLDOMElement = Nothing) As String
        ' Starts empty, so each early exit returns the text built so far: empty when there is no
        ' element, no schema definition or no named owner.
        GetSegmentRefDescr = ""
        ' Falls back to the displayed element; because the parameter is ByRef, a caller that
        ' passes its own Nothing variable gets that variable set to this element too.
        If objElm Is Nothing Then objElm = mobjDisplElm
        If objElm Is Nothing Then Exit Function

        Dim objDef As MSXML2.IXMLDOMElement
        Dim objElmPar As MSXML2.IXMLDOMElement
        Dim objDefPar As MSXML2.IXMLDOMElement

        Dim strNm As String
        Dim strNSp As String

        Select Case objElm.nodeName
            Case "designer-set"
                '(Designer set)
                GetSegmentRefDescr = rpLang("CblvDesignXDS", 4, 10, 1)
            Case "XDS" 'root segment with no definition...
                '(root element)
                strNm = rpU.GetAttribute(objElm, "destination")
                If strNm = "" Then strNm = rpLang("CblvDesignXDS", 4, 11, 1)
                GetSegmentRefDescr = rpLang("CblvDesignXDS", 4, 12, 1) & vbCrLf & rpLang("CblvDesignXDS", 4, 12, 2) & strNm
            Case Else
                ' Every other node is classified by the name of the parent of its schema
                ' definition, that is, by the schema group that defines it; a node name the schema
                ' does not know gives an empty result.
                objDef = SchmGetElem(objElm.nodeName)
                If objDef Is Nothing Then Exit Function

                Select Case objDef.parentNode.nodeName
                    Case "substructures"
                        objElmPar = objElm.parentNode
                        ' Recurses up the document: a substructure is described as its parent's
                        ' description followed by ' >> ' and its own schema comment, so two nested
                        ' substructures end in '>> comment1 >> comment2'.
                        GetSegmentRefDescr = GetSegmentRefDescr(objElmPar) & (" >> " + objDef.getAttribute("comment"))

                    Case "structures"
                        GetSegmentRefDescr = objDef.getAttribute("comment")
                        ' Structures that the schema declares as children of the XDS root get the
                        ' root-segment suffix and no owner part.
                        If rpU.HasReferedNode(objDef, "child-of[.='XDS']") Then
                            '(root segment)
                            GetSegmentRefDescr = GetSegmentRefDescr + rpLang("CblvDesignXDS", 4, 13, 1)
                            Exit Function

                        End If
                        objDefPar = objElm.parentNode
                        strNm = GetSegmentName(objDefPar)
                        ' The owner may be the direct parent or, when that has no name, the
                        ' grandparent; if neither is named the result is only the schema comment.
                        If strNm = "" Then
                            objDefPar = rpU.GetParentElement(objDefPar)
                            strNm = GetSegmentName(objDefPar)
                            If strNm = "" Then Exit Function

                        End If

                        '(structure) 'Name' (comment)
                        GetSegmentRefDescr = GetSegmentRefDescr + rpLang("CblvDesignXDS", 5, 1, 1) + SchmGetTypeLng(objDefPar.nodeName) + " '" + strNm + "' (~ " + SchmComment(objDefPar) + ")"

                    Case "definitions"
                        GetSegmentRefDescr = objDef.getAttribute("comment") + " "
                        strNm = GetSegmentName(objElm)
                        If strNm = "" Then
                            '(undefined)
                            strNm = rpLang("CblvDesignXDS", 5, 2, 1)
                        Else
                            strNm = "'" + strNm + "'"

                        End If
                        GetSegmentRefDescr = GetSegmentRefDescr + strNm + ""

                    Case "segments"
                        GetSegmentRefDescr = objDef.getAttribute("comment") + " "
                        strNm = GetSegmentName(objElm)
                        ' An empty nsp attribute drops both the namespace caption and its value;
                        ' the second line shows the element's path from GetElementNameRef.
                        strNSp = rpU.GetAttribute(objElm, "nsp")
                        If strNm = "" Then
                            '(unnamed)
                            strNm = rpLang("CblvDesignXDS", 5, 3, 1)
                        Else
                            strNm = "'" + strNm + "'"

                        End If
                        GetSegmentRefDescr = GetSegmentRefDescr + strNm & IIf(strNSp = "", "", rpLang("CblvDesignXDS", 5, 4, 1)) & strNSp & vbCrLf & rpLang("CblvDesignXDS", 5, 4, 2) & GetElementNameRef(objElm)

                    Case "properties"
                        '(structure) 'Name' (comment)
                        GetSegmentRefDescr = rpLang("CblvDesignXDS", 5, 5, 1)
                        ' Properties describe their owner instead of themselves: the parent, or
                        ' the grandparent when the parent has no name; if neither is named only
                        ' the opening caption is returned.
                        objElmPar = objElm.parentNode
                        strNm = GetSegmentName(objElmPar)
                        If strNm = "" Then
                            objElmPar = objElmPar.parentNode
                            strNm = GetSegmentName(objElmPar)
                            If strNm = "" Then Exit Function

                        End If
                        GetSegmentRefDescr = GetSegmentRefDescr + rpLang("CblvDesignXDS", 5, 6, 1) + SchmGetTypeLng(objElmPar.nodeName) + " '" + strNm + "' (~ " + SchmComment(objElmPar) + ")"

                End Select

        End Select

    End Function

    'Gets the element reference name which is
    'the XPAth to the element...
    Private Function GetElementNameRef(ByRef objElem As MSXML2.IXMLDOMElement, _
            Optional ByRef blnToRoot As Boolean = False) As String

        Dim objDispElm As MSXML2.IXMLDOMElement


        GetElementNameRef = ""

        If objElem Is Nothing Then
            Exit Function

            'root item (Designer object) cannot be replicated...
        ElseIf objElem.parentNode Is Nothing Then
            Exit Function

        End If

        ' Builds the path bottom-up, prepending one piece per ancestor until the document element
        ' is reached, which is added last as '/' plus its node name. Named nodes add '/name' and
        ' unnamed ones add '(nodeName) '. Example: named segment B inside an unnamed content node
        ' inside named segment A under root R gives '/R/A(content) /B'.
        objDispElm = objElem
        ' Rebuilt on each call. Without blnToRoot it holds the path recorded at the last named
        ' node added, and it is emptied by an unnamed node that is not content. With blnToRoot it
        ' is only ever cleared.
        mstrInDocSegmRef = ""
        Do While objDispElm.parentNode.nodeType <> MSXML2.DOMNodeType.NODE_DOCUMENT
            Dim strNm As String = mobjSpecFuns.PrepareName(objDispElm, True, True, False, 3)
            Dim strNmIn As String
            If strNm <> "" Then
                ' Without blnToRoot, a named node whose node name contains 'Def' in any letter
                ' case stops the walk, and only the path below it is returned, with no root
                ' prefix.
                If InStr(1, objDispElm.nodeName, "Def", CompareMethod.Text) > 0 And Not blnToRoot Then Exit Function
                strNmIn = "/" & strNm
                If Not blnToRoot Then mstrInDocSegmRef = strNmIn + GetElementNameRef
            Else
                strNmIn = "(" + objDispElm.nodeName + ") "

                'content node is identification required...
                If objDispElm.nodeName <> "content" Then mstrInDocSegmRef = ""

            End If
            GetElementNameRef = strNmIn + GetElementNameRef
            objDispElm = objDispElm.parentNode
        Loop

        GetElementNameRef = "/" + objDispElm.nodeName + GetElementNameRef

    End Function

    ''' <summary>
    ''' Makes sure mobjDisplElm is set. It tries the navigator's current definition element, then
    ''' the existing document element, then the document element of a newly created empty set, and
    ''' returns False only when none of these exists.
    ''' </summary>
    Private Function CheckDisplNd() As Boolean
        If mobjDisplElm Is Nothing Then
            mobjDisplElm = NvgActualDefElm
            If mobjDisplElm Is Nothing Then
                If mobjDat.DocumentElement Is Nothing Then
                    If Not mobjDat.SetAsNew Then Exit Function

                End If
                If mobjDat.DocumentElement Is Nothing Then Exit Function

                mobjDisplElm = mobjDat.DocumentElement

            End If

        End If
        CheckDisplNd = True

    End Function

    'search function returning nodes...
    Public Function GetFindListFromSet(ByRef strValue As String, ByRef strPropName As String, _
            Optional ByRef blnInDefOnly As Boolean = False, Optional ByRef strXPath As String = "", _
            Optional ByRef blnXPathMode As Boolean = False) As MSXML2.IXMLDOMNodeList


        Dim objDispElm As MSXML2.IXMLDOMElement = mobjDisplElm
        Dim strQr As String


        If blnXPathMode Then
            ' In XPath mode line breaks become spaces, so multi-line input forms one expression.
            ' The trimmed text is stored before an empty one is replaced by the '/xxx'
            ' placeholder, which GetFindQuery also uses when the value is missing.
            strQr = Trim(Replace(strXPath, vbCrLf, " "))
            mstrFndXPath = strQr
            If strQr = "" Then strQr = "/xxx"
            ' The added predicate keeps only nodes that carry an attribute or a child element.
            strQr = strQr + "[./@* or ./*]"
        Else
            ' These fields must be set before GetFindQuery runs, because it builds the query from
            ' them through GetFindType.
            mstrFndValue = rpU.RemoveXMLDeniedChars(strValue)
            mstrFndPrpNm = rpU.RemoveXMLDeniedChars(strPropName)
            mblnFndInDef = blnInDefOnly
            strQr = GetFindQuery(strValue, strPropName, blnInDefOnly)
            ' Definition-only queries start with '.', so the context moves from the displayed node
            ' to its owning definition node, or else to its owning XDS element; if there is
            ' neither, the placeholder query is used.
            If mblnFndInDef Then
                If Not SchmIsNodeDefinition(objDispElm) Then
                    objDispElm = rXdU.GetOwnerDefNode(objDispElm, False)
                    If objDispElm Is Nothing Then objDispElm = mobjDat.GetOwnerXdsElm(mobjDisplElm)

                End If
                If objDispElm Is Nothing Then strQr = "/xxx"

            End If
        End If '--- XPath mode
        ' Queries that start with '/' ignore the context node, but selectNodes still needs one, so
        ' the document element is the fallback.
        If objDispElm Is Nothing Then objDispElm = mobjDat.DocumentElement

        On Error GoTo errHand
        GetFindListFromSet = objDispElm.selectNodes(strQr)

        On Error GoTo 0


        Exit Function
' An XPath error records a mode-specific message plus the parser's text in mstrErr and returns the
' placeholder query's node list, so callers still receive a list.
errHand:
        mstrErr = (IIf(blnXPathMode, rpLang("CblvDesignXDS", 5, 7, 1), rpLang("CblvDesignXDS", 5, 7, 2)) & vbCrLf) & Err.Description
        GetFindListFromSet = objDispElm.selectNodes("/xxx")

        On Error GoTo 0


    End Function

    ''' <summary>
    ''' Encodes the search as 'valueMatch:nameMatch'. Each part is 'just' when the term starts or
    ''' ends with '~', 'begin' when it ends with '*', and 'inside' otherwise. Example: value 'abc*'
    ''' with name '~id' gives 'begin:just', and value '' with name 'nm' gives ':inside'.
    ''' </summary>
    Public Function GetFindType() As String
        Dim strTyp As String
        Dim strNm As String
        Dim strLoc As String

        GetFindType = ""
        strLoc = ""
        ' A name made only of '*', '~' and spaces counts as empty.
        strNm = Trim(Replace(Replace(mstrFndPrpNm, "*", ""), "~", ""))
        If (mstrFndValue = "" Or mstrFndValue = "*") And strNm <> "" Then
            If Left(mstrFndPrpNm, 1) = "~" Or Right(mstrFndPrpNm, 1) = "~" Then
                GetFindType = ":just"
            ElseIf Right(mstrFndPrpNm, 1) = "*" Then
                GetFindType = ":begin"
            Else
                GetFindType = ":inside"
            End If

        ElseIf mstrFndValue = "" Or mstrFndValue = "*" Then
            GetFindType = "nothing"
        Else
            If strNm <> "" Then
                If Left(mstrFndPrpNm, 1) = "~" Or Right(mstrFndPrpNm, 1) = "~" Then
                    strLoc = "just"
                ElseIf Right(mstrFndPrpNm, 1) = "*" Then
                    strLoc = "begin"
                Else
                    strLoc = "inside"
                End If

            End If
            strNm = Replace(Replace(mstrFndValue, "*", ""), "~", "")
            ' Only a trailing '*' means 'begin'; '*abc' is treated as 'inside'.
            If Left(mstrFndValue, 1) = "~" Or Right(mstrFndValue, 1) = "~" Then
                strTyp = "just"
            ElseIf Right(mstrFndValue, 1) = "*" Then
                strTyp = "begin"
            Else
                strTyp = "inside"
            End If
            GetFindType = strTyp + ":" + strLoc

        End If

    End Function

    ''' <summary>
    ''' Turns GetFindType's code into an XPath that selects the elements owning a match, which is
    ''' either an attribute or a leaf child element.
    ''' </summary>
    Private Function GetFindQuery(ByRef strValue As String, ByRef strPropName As String, _
            Optional ByRef blnInDefOnly As Boolean = False) As String

        Dim strWhrPrp As String
        Dim strWhrVal As String
        Dim strNm As String


        strWhrPrp = ""
        strWhrVal = ""
        strNm = Trim(Replace(Replace(mstrFndPrpNm, "*", ""), "~", ""))

        Dim vTmp() As String = Split(GetFindType, ":")
        If vTmp(0) = "" Then
            Select Case vTmp(1)
                Case "just"
                    strWhrVal = "name()='" + strNm + "'"
                Case "begin"
                    strWhrVal = "starts-with(name(), '" + strNm + "')"
                Case "inside"
                    strWhrVal = "contains(name(), '" + strNm + "')"
            End Select
            GetFindQuery = IIf(blnInDefOnly, ".", "/*/XDS") & "//*[@*[" & strWhrVal & "] or *[" & strWhrVal & " and not(./*)]]"
        ElseIf vTmp(0) = "nothing" Then
            'deliberately invalid query (value missing)...
            Return "/xxx"

        Else
            ' In this branch the code always contains ':', so a second part exists; it is empty
            ' when no name was given, which leaves strWhrPrp empty.
            If vTmp(1) <> "" Then
                Select Case vTmp(1)
                    Case "just"
                        strWhrPrp = " and name()='" + strNm + "'"
                    Case "begin"
                        strWhrPrp = " and starts-with(name(), '" + strNm + "')"
                    Case "inside"
                        strWhrPrp = " and contains(name(), '" + strNm + "')"
                End Select

            End If
            strWhrVal = Replace(Replace(mstrFndValue, "*", ""), "~", "")
            Select Case vTmp(0)
                Case "just"
                    strWhrVal = ".='" + strWhrVal + "'"
                Case "begin"
                    strWhrVal = "starts-with(., '" + strWhrVal + "')"
                Case "inside"
                    strWhrVal = "contains(., '" + strWhrVal + "')"
            End Select


            GetFindQuery = IIf(blnInDefOnly, ".", "/*/XDS") & "//*[@*[" & strWhrVal & strWhrPrp & "] or *[" & strWhrVal & " and not(./*) and not(./@*)" & strWhrPrp & "]]"

        End If


    End Function

    Public Function SettsSave() As Boolean
        Return mobjDat.SaveSettFile 'cultures and other settings

    End Function

    Public Sub SettsRefresh()
        mobjDat.LoadWinSettings()
    End Sub

    ''' <summary>
    ''' Schema and window settings load first. Roles are then marked for reloading and
    ''' EdtSetNewEvent runs, and only after that is a new empty set created. A failure at any step
    ''' returns False.
    ''' </summary>
    Public Function InitWork() As Boolean
        If Not mobjDat.LoadSchema Then Exit Function
        If Not mobjDat.LoadWinSettings Then Exit Function 'cultures and other settings

        mobjDat.RolesLoaded = False

        EdtSetNewEvent()

        If Not InitNewSet() Then Exit Function
        Return True

    End Function

    ''' <summary>
    ''' Finder slot 1 holds the value, 2 the property name and 3 the replacement text; the setters
    ''' below use the same slot numbers.
    ''' </summary>
    Public Function FndGetLastFinderValue() As String
        Return mobjDat.FndGetLastFinder(1)

    End Function
    Public Function FndGetLastFinderPropName() As String
        Return mobjDat.FndGetLastFinder(2)

    End Function
    Public Function FndGetLastFinderReplace() As String
        Return mobjDat.FndGetLastFinder(3)

    End Function


    Public Sub FndSetLastFinderValue(ByRef strValue As String)
        mobjDat.FndSetNewFinder(1, strValue)

    End Sub

    Public Sub FndSetLastFinderPropName(ByRef strValue As String)
        mobjDat.FndSetNewFinder(2, strValue)

    End Sub

    Public Sub FndSetLastFinderReplace(ByRef strValue As String)
        mobjDat.FndSetNewFinder(3, strValue)

    End Sub


    Public Function FndGetFinderNodesByType(ByRef lngType As Long) As MSXML2.IXMLDOMNodeList
        Return mobjDat.FndGetItemNodes(lngType)

    End Function

    ''' <summary>
    ''' Creates a new empty set and makes its document element the displayed node. If creation fails
    ''' it returns False and leaves the displayed node unchanged.
    ''' </summary>
    Public Function InitNewSet() As Boolean
        If Not mobjDat.SetAsNew Then Exit Function

        mobjDisplElm = mobjDat.DocumentElement

        Return True

    End Function

    ''' <summary>
    ''' Moves the data object's error text into mstrErr and clears it there, so the same error is
    ''' not picked up twice.
    ''' </summary>
    Private Sub AdoptDatError()
        mstrErr = mobjDat.RpError
        mobjDat.ClearError()

    End Sub

    Public Sub ClearError()
        mstrErr = ""

    End Sub

    Public Sub New()
        mobjDat = New CDatDesignedXDS
        mobjSpecFuns = New CblvCmpSpecFuns
        mstrHlpRef = ""

        ' ReDim leaves mobjPsdSgmArr with a single slot at index 0.
        ReDim mobjPsdSgmArr(0)

    End Sub

End Class
