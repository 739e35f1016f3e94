' Reads a segment element of an XML definition document in one of four modes (lexicon,
' quick-offer, pseudo-subarea or plain select) and keeps the source document name, select number,
' flags and an optional collation in fields. SetContent must run before CreateSQLSelectStr, which
' reads those fields. CreateSQLSelectStr appends a mode-specific child element and stores on it
' SQL strings built by PrepareSQLSelectStr, plus cxd-* attributes taken from the queryProps value
' passed to those calls. When a redirect interface is named, one string is stored per document
' definition declaring that interface. Option Compare Text makes every string comparison here
' case-insensitive.
Option Compare Text

Partial Friend Class CblvCrpSelectNode

    Private mobjOwnerDocDefElm As MSXML2.IXMLDOMElement
    Private mobjAssistSelElm As MSXML2.IXMLDOMElement
    Private mobjSrcDocDefElm As MSXML2.IXMLDOMElement
    Private mobjSpecSelElm As MSXML2.IXMLDOMElement

    ''' <summary>
    ''' Holds the DISTINCT, TOP, ORDER BY, GROUP BY and descending settings; CreateSQLSelectStr
    ''' copies each one that differs from its default onto the assist element as a cxd-* attribute.
    ''' </summary>
    Private Structure queryProps
        Dim bDistinct As Boolean
        Dim nTop As Short
        Dim sOrderBy As String
        Dim sGroupBy As String
        Dim bOrdDesc As Boolean
    End Structure

    Private mobjSelNdElm As MSXML2.IXMLDOMElement
    Private mobjQkoElm As MSXML2.IXMLDOMElement 'Linked to quick-offers list
    Private mstrDADWayDocPart As String
    Private mstrSrcIntfName As String
    Private mstrInsBefTabNm As String
    Private mstrInsAftTabNm As String
    Private mblnWasFrgnPrs As Boolean
    Private mintVarNumber As Short
    Private mblnShowRepts As Boolean
    Private mstrSelectNum As String
    Private mstrSrcDocNm As String
    Private mblnWasSet As Boolean

    Private mstrColumns() As String
    Private mstrMainTable As String
    Private mblnForLexic As Boolean
    Private mblnForQkOff As Boolean
    Private mblnForPseud As Boolean
    Private mstrUsedItms As String

    Private mstrUsrJns() As String
    Private mstrUsrAls() As String
    Private mstrJoins() As String
    Private mstrConds() As String
    Private mstrCollate As String
    Private mstrPsdAttr As String
    Private mstrLexAttr As String
    Private mstrQkoAttr As String
    Private mblnCntQko As Boolean
    Private mblnQkoOwn As Boolean
    Private mblnQkoPrF As Boolean
    Private mstrQkoFKey As String
    Private mstrQkoSKey As String
    Private mstrQkoFld As String

    Public Sub SetContent(ByRef objSegmElm As MSXML2.IXMLDOMElement, Optional ByRef blnForLex As Boolean = False, Optional ByRef blnForQkO As Boolean = False, Optional ByRef blnForPseudo As Boolean = False)

        Dim arrColl() As String

        If IsNothing(blnForLex) Then blnForLex = False
        If IsNothing(blnForQkO) Then blnForQkO = False
        If IsNothing(blnForPseudo) Then blnForPseudo = False

        mobjSelNdElm = objSegmElm
        mblnForLexic = blnForLex
        mblnForQkOff = blnForQkO
        mblnForPseud = blnForPseudo

        ' Reset on every call so a collation built by an earlier quick-offer call does not carry
        ' over into another mode.
        mstrCollate = ""

        If blnForLex Then

            mstrLexAttr = rpU.GetAttribute(objSegmElm, "lexicon")
            ' Takes the part of the lexicon attribute before the first semicolon and drops its
            ' first seven characters, so the eighth character onward becomes the source document
            ' name.
            mstrSrcDocNm = Mid(rpU.SubstrBefore(mstrLexAttr, ";"), 8)
            mobjQkoElm = Nothing
            mblnShowRepts = True
            mblnCntQko = False

        ElseIf blnForQkO Then

            mstrQkoAttr = rpU.GetAttribute(objSegmElm, "quick-offer")
            mstrSelectNum = rpU.GetAttribute(objSegmElm, "select-num")
            mobjQkoElm = objSegmElm
            ' Without a select number the select node stays Nothing; in quick-offer mode
            ' CreateSQLSelectStr skips the node check and appends to mobjQkoElm instead.
            If mstrSelectNum = "" Then
                mobjSelNdElm = Nothing
            Else
                ' Looks in the owner definition's content for the element marked select-node
                ' 'select' or 'both' that carries the same select-num.
                mobjSelNdElm = rXdU.GetOwnerDefNode(objSegmElm, False).selectSingleNode("content//*[(@select-node='select' or @select-node='both') and @select-num='" & mstrSelectNum & "']")
            End If
            mblnShowRepts = True
            ' True only when the sort-by word is "favorite", matched in any letter case.
            mblnCntQko = IIf(rpU.GetWordValue(mstrQkoAttr, "sort-by", False) = "favorite", True, False)
            mblnQkoPrF = IIf(rpU.GetWordValue(mstrQkoAttr, "pure-field", False) = "yes", True, False)
            ' A source beginning with "o" or "c" always uses the owner document; any other source
            ' uses the owner only when the quick-offer says source "own", and otherwise the
            ' document named in xsource-way.
            Select Case Left(rpU.GetAttribute(objSegmElm, "source"), 1)

                Case "o", "c"
                    mstrSrcDocNm = rXdU.GetOwnerDefName(objSegmElm, "")
                    mblnQkoOwn = True
                Case Else

                    If rpU.GetWordValue(mstrQkoAttr, "source", False) = "own" Then
                        mstrSrcDocNm = rXdU.GetOwnerDefName(objSegmElm, "")
                        mblnQkoOwn = True
                    Else
                        mstrSrcDocNm = rXdU.GetDocumentNameFromXDSPath(rpU.GetAttribute(objSegmElm, "xsource-way"))
                        mblnQkoOwn = False
                    End If
            End Select

            ' Example: an empty set, case "sensitive" and empty accent give "", "sensitive", "",
            ' which become Latin1_General, CS and AS, producing " COLLATE Latin1_General_CS_AS".
            ' All three empty means no collation. A value holding a semicolon yields more than
            ' three parts and also skips the collation.
            arrColl = Split(Trim(rpU.GetWordValue(mstrQkoAttr, "collate-set", False)) & ";" &
                                            Trim(rpU.GetWordValue(mstrQkoAttr, "collate-case", False)) & ";" &
                                            Trim(rpU.GetWordValue(mstrQkoAttr, "collate-accent", False)), ";")

            If UBound(arrColl) = 2 And (arrColl(0) <> "" Or arrColl(1) <> "" Or arrColl(2) <> "") Then
                If arrColl(0) = "" Then arrColl(0) = "Latin1_General"
                If arrColl(1) = "sensitive" Then arrColl(1) = "CS" Else arrColl(1) = "CI"
                If arrColl(2) = "insensitive" Then arrColl(2) = "AI" Else arrColl(2) = "AS"
                mstrCollate = " COLLATE " & Join(arrColl, "_")
            End If

        ElseIf blnForPseudo Then

            ' Pseudo mode takes its number and source from the pseudo-specific attributes rather
            ' than select-num and xsource-way.
            mstrSelectNum = rpU.GetAttribute(objSegmElm, "pseudo-subarea-no")
            mstrSrcDocNm = rXdU.GetDocumentNameFromXDSPath(rpU.GetAttribute(objSegmElm, "xpsource-way"))
            mstrPsdAttr = rpU.GetAttribute(objSegmElm, "pseudo-behaviour")
            mobjQkoElm = Nothing
            mblnShowRepts = True
            mblnCntQko = False

        Else

            mstrSelectNum = rpU.GetAttribute(objSegmElm, "select-num")
            mstrSrcDocNm = rXdU.GetDocumentNameFromXDSPath(rpU.GetAttribute(objSegmElm, "xsource-way"))
            ' Repeats are shown only when the source-behaviour word show-repeats-on-select equals
            ' "true".
            mblnShowRepts = IIf(rpU.GetWordValue(rpU.GetAttribute(objSegmElm, "source-behaviour"), "show-repeats-on-select", False) = "true", True, False)
            mobjQkoElm = Nothing
            mblnCntQko = False

        End If

        ' Both lookups run after the mode branch because they need the source name that the branch
        ' chose. In lexicon mode mstrSelectNum is not assigned and keeps any earlier value.
        mobjSrcDocDefElm = rXdU.GetDocElemByName(mstrSrcDocNm, objSegmElm, False, "")
        mobjOwnerDocDefElm = rXdU.GetOwnerDefNode(objSegmElm, False)

        '======================= Here we performs the feature for search using source redirect -----------------
        arrColl = Split(rpU.GetAttribute(objSegmElm, "redirect-ref"), "/")
        ' The redirect-ref value is split on "/" and item 1 of the parts becomes the interface
        ' name; when it is empty, CreateSQLSelectStr builds a single unsuffixed select string.
        mstrSrcIntfName = rpU.GetArrItemText(arrColl, 1)

        mblnWasSet = True

        ' XPath predicate that matches a definition whose name attribute equals the source
        ' document name.
        mstrDADWayDocPart = "[@name='" & mstrSrcDocNm & "']"


    End Sub

    Public Function CreateSQLSelectStr(Optional ByVal strSubSelNo As String = "") As Boolean
        ' Outside quick-offer mode a select node named "text" needs no SQL, so the method returns
        ' True without appending anything.
        If Not mblnForQkOff Then If mobjSelNdElm.nodeName = "text" Then Return True

        If mobjSrcDocDefElm Is Nothing Then
            ' A missing source definition shows a message built from the select number and source
            ' name, then End stops the whole application.
            MsgBox(rpLang("CblvCrpSelectNode", 1, 1, 1, False, "", False) & mstrSelectNum & rpLang("CblvCrpSelectNode", 1, 1, 2, False, "", False) & mstrSrcDocNm & rpLang("CblvCrpSelectNode", 1, 1, 3, False, "", False), , rpData.Caption)
            End
        End If

        Dim strTempSQLString As String
        Dim queryStruct As New queryProps
        Dim elm As MSXML2.IXMLDOMElement

        '----------Pre creates and adds sql-select node to progress window--------

        If mblnForLexic Then

            ' An empty lexicon SQL string is not sent to Error_Processing: the segment may become
            ' read-only, its lexicon attribute is cleared, the appended node stays, and the
            ' function returns False.
            mobjAssistSelElm = mobjSelNdElm.appendChild(mobjSelNdElm.ownerDocument.createElement("lex-select-node"))
            strTempSQLString = PrepareSQLSelectStr(queryStruct, "", False)

            If strTempSQLString = "" Then
                If rpU.GetWordValue(mstrLexAttr, "type", False) = "restrict" Then mobjSelNdElm.setAttribute("access", "read-only")
                mobjSelNdElm.setAttribute("lexicon", "")
                Exit Function
            End If

            mobjAssistSelElm.setAttribute("select-string", strTempSQLString)
            mobjAssistSelElm.setAttribute("value-tb-ref", rpU.GetAttribute(mobjSpecSelElm, "value-tb-ref"))

        ElseIf mblnForQkOff Then

            mobjAssistSelElm = mobjQkoElm.appendChild(mobjQkoElm.ownerDocument.createElement("qko-select-node"))

            ' One string is built per document definition declaring the redirect interface, each
            ' stored under "select-string-" plus that document's name.
            If Not mblnQkoOwn And mstrSrcIntfName <> "" Then

                For Each elm In mobjQkoElm.selectNodes(rXdU.XdsFinalDocRef & "[interfaces/interface[@name='" & mstrSrcIntfName & "']]")
                    strTempSQLString = PrepareSQLSelectStr(queryStruct, rpU.GetChildNdText(elm, "name"), False)
                    If strTempSQLString = "" Then GoTo Error_Processing
                    mobjAssistSelElm.setAttribute("select-string-" & rpU.GetChildNdText(elm, "name"), strTempSQLString)
                Next
                ' With source "all" the owner document is added as one more target, passing True
                ' as the third argument.
                If rpU.GetWordValue(mstrQkoAttr, "source", False) = "all" Then
                    strTempSQLString = PrepareSQLSelectStr(queryStruct, rXdU.GetOwnerDefName(mobjQkoElm, ""), True)
                    If strTempSQLString = "" Then GoTo Error_Processing
                    mobjAssistSelElm.setAttribute("select-string-" & rXdU.GetOwnerDefName(mobjQkoElm, ""), strTempSQLString)
                End If

            Else

                strTempSQLString = PrepareSQLSelectStr(queryStruct, "", False)
                If strTempSQLString = "" Then GoTo Error_Processing
                mobjAssistSelElm.setAttribute("select-string", strTempSQLString)

            End If

        ElseIf mblnForPseud Then

            mobjAssistSelElm = mobjSelNdElm.appendChild(mobjSelNdElm.ownerDocument.createElement("pseudo-select-node"))
            strTempSQLString = PrepareSQLSelectStr(queryStruct, "", False)
            If strTempSQLString = "" Then GoTo Error_Processing
            mobjAssistSelElm.setAttribute("select-string", strTempSQLString)

        Else

            mobjAssistSelElm = mobjSelNdElm.appendChild(mobjSelNdElm.ownerDocument.createElement("select-node"))

            If mstrSrcIntfName <> "" Then

                ' Plain mode finds interface implementers through a fixed absolute XPath instead
                ' of rXdU.XdsFinalDocRef.
                For Each elm In mobjSelNdElm.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef[interfaces/interface[@name='" & mstrSrcIntfName & "']]")
                    strTempSQLString = PrepareSQLSelectStr(queryStruct, rpU.GetChildNdText(elm, "name"), False)
                    If strTempSQLString = "" Then GoTo Error_Processing
                    mobjAssistSelElm.setAttribute("select-string-" & rpU.GetChildNdText(elm, "name"), strTempSQLString)
                Next

            Else

                strTempSQLString = PrepareSQLSelectStr(queryStruct, "", False)
                If strTempSQLString = "" Then GoTo Error_Processing
                mobjAssistSelElm.setAttribute("select-string", strTempSQLString)

            End If
        End If

        ' Attributes are written only when set, so a TOP of zero or less, empty grouping or
        ' ordering, and false flags leave nothing on the element.
        If queryStruct.bDistinct Then mobjAssistSelElm.setAttribute("cxd-distinct", "true")
        If queryStruct.nTop > 0 Then mobjAssistSelElm.setAttribute("cxd-top", CStr(queryStruct.nTop))
        If queryStruct.sGroupBy <> "" Then mobjAssistSelElm.setAttribute("cxd-group-by", queryStruct.sGroupBy)
        If queryStruct.sOrderBy <> "" Then mobjAssistSelElm.setAttribute("cxd-order-by", queryStruct.sOrderBy)
        If queryStruct.bOrdDesc Then mobjAssistSelElm.setAttribute("cxd-desc-order", "true")

        Return True

Error_Processing:

        ' Any empty SQL string in these branches removes the whole assist element, including
        ' strings already stored for earlier interfaces, so no half-built node remains, and the
        ' function returns False.
        If mobjAssistSelElm Is Nothing Then Exit Function
        mobjAssistSelElm.parentNode.removeChild(mobjAssistSelElm)

        Return False

    End Function

End Class
