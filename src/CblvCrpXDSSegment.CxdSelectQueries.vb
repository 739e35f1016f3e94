' Translates source XML definition nodes into cxd: output elements for a segment. Select nodes
' become a cxd:sql block of queries and variable replacements. A link-offer word string becomes a
' cxd:linked-select, with its filter, element and assignment references rewritten relative to the
' linked segment. Param/value trees are copied recursively. Each builder appends into a parent
' element passed by the caller and returns the new element, or Nothing when input is missing or a
' reference cannot be resolved; they share the segment element mobjSegmElm as the base for
' references. Option Compare Text makes the = string comparisons here case-insensitive, including
' node names and literal attribute values.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class CblvCrpXDSSegment

    ''' <summary>
    ''' Returns the new cxd:sql element, or Nothing when either element argument is Nothing. An
    ''' empty base document is taken from XSourceWay, and the base table is looked up only when a
    ''' document name is known.
    ''' </summary>
    Private Function BuildCxdSqlQueryBySelectNode(ByRef objCxdParent As MSXML2.IXMLDOMElement, _
                    ByRef objSelNodeElm As MSXML2.IXMLDOMElement, _
                    ByVal strBaseDocum As String, ByVal strBaseTable As String) As MSXML2.IXMLDOMElement
        'objSelNodeElm is a <select> or <selfil> element
        'Build the cxd:sql node and all its parts, to be appended in objCxdParent
        Dim colSelStrs As MSXML2.IXMLDOMNodeList
        Dim objSqlElm As MSXML2.IXMLDOMElement
        Dim objQryElm As MSXML2.IXMLDOMElement
        Dim objStmtElm As MSXML2.IXMLDOMElement
        Dim colVars As MSXML2.IXMLDOMNodeList
        Dim colAttr As MSXML2.IXMLDOMNodeList
        Dim objVarElm As MSXML2.IXMLDOMElement
        Dim objReplElm As MSXML2.IXMLDOMElement

        Dim objAttrNode As MSXML2.IXMLDOMNode
        Dim objCxdAttNode As MSXML2.IXMLDOMNode
        Dim strAttrName As String
        Dim objCxdPrtElm As MSXML2.IXMLDOMElement

        BuildCxdSqlQueryBySelectNode = Nothing

        objReplElm = Nothing
        objSqlElm = Nothing

        If objSelNodeElm Is Nothing Then
            GoTo SaleSinEscribir
        End If
        If objCxdParent Is Nothing Then
            GoTo SaleSinEscribir
        Else
            objSqlElm = rpU.InsertElm(objCxdParent, "cxd:sql")
        End If

        If strBaseDocum = "" Then
            strBaseDocum = rXdU.GetDocumentNameFromXDSPath(XSourceWay)
        End If
        If strBaseDocum <> "" And strBaseTable = "" Then
            strBaseTable = rXdU.GetDocShortByName(strBaseDocum, mobjSegmElm)
        End If

        ' Each attribute whose name starts with select-string yields one cxd:query. Every cxd-
        ' attribute is copied onto each statement, with its four-character prefix removed by Mid
        ' from position 5.
        colSelStrs = objSelNodeElm.selectNodes("@*[starts-with(name(),'select-string')]")
        colAttr = objSelNodeElm.selectNodes("@*[starts-with(name(),'cxd-')]")
        For Each objAttrNode In colSelStrs
            ' Mid from position 15 drops select-string plus one separator character, so
            ' select-string-X gives X as the base document. A bare select-string gives an empty
            ' name, which falls back to strBaseDocum and also writes the base table.
            strAttrName = Mid(objAttrNode.nodeName, 15)
            objQryElm = rpU.InsertElm(objSqlElm, "cxd:query")
            objStmtElm = rpU.InsertElm(objQryElm, "cxd:statement")
            objStmtElm.text = objAttrNode.text
            For Each objCxdAttNode In colAttr
                objStmtElm.setAttribute(Mid(objCxdAttNode.nodeName, 5), objCxdAttNode.text)
            Next
            objQryElm.setAttribute("base-document", IIf(strAttrName <> "", strAttrName, strBaseDocum))
            If strAttrName = "" Then
                objQryElm.setAttribute("base-table", strBaseTable)
            End If
        Next

        colVars = objSelNodeElm.selectNodes("variable")

        ' The replacement container is created only when variables exist, and every variable
        ' becomes one cxd:part under it.
        If colVars.length > 0 Then
            objReplElm = rpU.InsertElm(objSqlElm, "cxd:replacement")
        End If

        For Each objVarElm In colVars
            objCxdPrtElm = rpU.InsertElm(objReplElm, "cxd:part")
            With objCxdPrtElm
                .setAttribute("hash-mask", "2-2")
                .setAttribute("name", rpU.GetAttribute(objVarElm, "name"))
                ' A userId variable always gets the nkey type and user-key specifics, whatever its
                ' dtw value; other variables take their type from dtw.
                If rpU.GetAttribute(objVarElm, "by-function") = "userId" Then
                    .setAttribute("type", "brimeria.nkey")
                    .setAttribute("specifics", "user-key")
                Else
                    .setAttribute("type", "brimeria." & rpU.GetAttribute(objVarElm, "dtw"))
                End If
                If rpU.StartsWith(rpU.GetAttribute(objVarElm, "by-function"), "getListOf") Then
                    .setAttribute("data-type", "array")
                End If
            End With

            ' The variable's rcg-express is translated into child nodes of the part, resolving
            ' references against this segment's reference in the document.
            rpU.TranslateExpressToCxdNodes(rpU.GetAttribute(objVarElm, "rcg-express"), _
                            objCxdPrtElm, , , , rXdU.GetSegmentReferenceInDocument(mobjSegmElm), _
                            False, Nothing, "")
        Next
        ' The grouping flag goes on objCxdParent beside cxd:sql, not inside it.
        If rpU.GetAttribute(objSelNodeElm, "grp-by-pdk") = "true" Then
            rpU.InsertElm(objCxdParent, "cxd:grid-features").setAttribute("doc-grouping", "true")
        End If

' Both early exits land here with objSqlElm still Nothing, so the caller gets Nothing and nothing
' has been appended.
SaleSinEscribir:
        BuildCxdSqlQueryBySelectNode = objSqlElm
    End Function

    ''' <summary>
    ''' Builds a cxd:linked-select under objCxdParElm from the word-value string strLnkOffr and
    ''' returns it. An empty string returns Nothing without touching the parent. An absent
    ''' repeat-reference, or any reference that fails to resolve, removes the partial element and
    ''' turns the parent into a read-only field.
    ''' </summary>
    Private Function InsCxdLinkedSel(ByRef objCxdParElm As MSXML2.IXMLDOMElement, ByRef strLnkOffr As String) As MSXML2.IXMLDOMElement

        Dim objLnkSel As MSXML2.IXMLDOMElement
        Dim objCxdVarPar As MSXML2.IXMLDOMElement
        Dim objCxdVarPrt As MSXML2.IXMLDOMElement

        Dim objSegmRefElm As MSXML2.IXMLDOMElement
        Dim objLkdSegmt As MSXML2.IXMLDOMElement
        Dim objFltRefElm As MSXML2.IXMLDOMElement
        Dim strRepeatRef As String
        Dim strLkdSegmRef As String
        Dim objDocDefNd As MSXML2.IXMLDOMElement
        Dim strConstToRootDocDefn As String
        Dim strFilterExpres As String
        Dim strFiltrExpr() As String
        Dim strFltPrt As String
        Dim blnGenLSel As Boolean
        Dim strLnkOffrAr() As String
        Dim strLnkOffrElAr() As String
        Dim strAsgPrt As String
        Dim strSegmRefInDoc As String

        strAsgPrt = ""
        strSegmRefInDoc = ""

        If strLnkOffr = "" Then
            'Error
            InsCxdLinkedSel = Nothing
        Else
            objLnkSel = rpU.InsertElm(objCxdParElm, "cxd:linked-select")

            ' For the path prefix built below: with three qualifying ancestors, New String(3) {}
            ' holds four empty strings, Join yields /../../.. and Mid from 2 gives ../../..; with
            ' no such ancestor the prefix is empty.
            objDocDefNd = Me.OwnDocDefNd
            'ConstToRootDocDefn: string with "../../../.." pattern
            '   The length of included path is the quantity of containers
            '   with DocumentDef element being ancestor
            strConstToRootDocDefn = Mid(Join(New String(mobjSegmElm.selectNodes("ancestor::*[ancestor::DocumentDef]").length) {}, _
                                    "/.."), 2)
            strRepeatRef = rpU.GetWordValue(strLnkOffr, "repeat-reference")
            ' Without a repeat-reference, control goes to the Else branch at ReturnNoLinkSel.
            If strRepeatRef <> "" Then
                'objLkdSegmt must be a repetitive segment defined in the current document
                '   with relative reference(LkdSegmRef), to Segment.
                If Left(strRepeatRef, 1) = "." Then
                    'Relative path references the segment in the current document
                    objLkdSegmt = mobjSegmElm.selectSingleNode(rXdU.ConvertSimpRefToXDSPath(strRepeatRef))
                    strLkdSegmRef = rXdU.GetSegmentReferenceInDocument(objLkdSegmt)
                    'This path wont be passed to XSLT module,
                    '   it is used for AttVal translation
                    objLnkSel.setAttribute("repeat-reference", strRepeatRef)
                Else
                    'The reference of segment in the common area comes
                    '   from the origin document
                    'ConstToRootDocDefn: string with "../../../.." pattern
                    strSegmRefInDoc = strConstToRootDocDefn & strRepeatRef
                    ' Absolute references are resolved under the DocumentDef's content child. The
                    ' output attribute is rewritten relative to this segment's own reference.
                    objLkdSegmt = objDocDefNd.selectSingleNode("content" & rXdU.ConvertSimpRefToXDSPath(strRepeatRef))
                    'Path to the segment expressed in terms of origin document
                    strLkdSegmRef = strRepeatRef
                    objLnkSel.setAttribute("repeat-reference", rpU.GetRelRefBetweenGnrl(rXdU.GetSegmentReferenceInDocument(mobjSegmElm), strRepeatRef))
                End If

                If objLkdSegmt Is Nothing Then
                    'Error
                    GoTo ReturnNoLinkSel
                End If
                strFilterExpres = rpU.GetWordValue(strLnkOffr, "items-filter")

                If strFilterExpres <> "" Then
                    'strFiltrExpr() to be translated into Xpath Filter
                    strFiltrExpr = Split(strFilterExpres, "~")
                    ' The loop starts at index 1, so text before the first tilde is kept
                    ' unchanged. Each later part starts with r or a, its second character is a
                    ' type character, and its reference begins at the third character.
                    For prt As Short = 1 To UBound(strFiltrExpr)
                        If Left(strFiltrExpr(prt), 1) = "r" Then
                            'r-reference expression
                            'Build strFiltrExpr(prt) Parts
                            objFltRefElm = mobjSegmElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(Mid(strFiltrExpr(prt), 3)))
                            If objFltRefElm Is Nothing Then
                                'Error al procesar elemento object definición de Xpath-filter
                                GoTo ReturnNoLinkSel
                            End If
                            'Add the var <cxd :replacement>
                            If objCxdVarPar Is Nothing Then
                                ' One replacement container is shared by all r parts and is
                                ' created on the first one.
                                objCxdVarPar = rpU.InsertElm(objLnkSel, "cxd:replacement")
                            End If
                            ' The part name is the type character followed by the id of the
                            ' referenced element.
                            strFltPrt = Mid(strFiltrExpr(prt), 2, 1) & objFltRefElm.getAttribute("id")
                            objCxdVarPrt = rpU.InsertElm(objCxdVarPar, "cxd:part")
                            objCxdVarPrt.setAttribute("name", strFltPrt)
                            objCxdVarPrt.setAttribute("type", "brimeria." & rpU.GetTypeByAChar(Mid(strFiltrExpr(prt), 2, 1)))
                            Call rpU.TranslateExpressToCxdNodes("~" & strFiltrExpr(prt), objCxdVarPrt, , , , , _
                                        False, Nothing, "")
                        ElseIf Left(strFiltrExpr(prt), 1) = "a" Then
                            'filter attribute-reference
                            objFltRefElm = objDocDefNd.selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(Mid(strFiltrExpr(prt), 3)))
                            If objFltRefElm Is Nothing Then
                                'Error
                                GoTo ReturnNoLinkSel
                            End If
                            ' An a part is rewritten as an r part relative to the linked segment.
                            ' For example, aN/x becomes rN followed by the relative reference from
                            ' strLkdSegmRef to /x.
                            strFiltrExpr(prt) = "r" & Mid(strFiltrExpr(prt), 2, 1) & _
                                    rpU.GetRelRefBetweenGnrl(strLkdSegmRef, Mid(strFiltrExpr(prt), 3))
                        End If
                    Next
                    ' The rewritten parts are rejoined with tildes and translated for XSLT using
                    ' the text of the DocumentDef's name child.
                    objLnkSel.setAttribute("xpath-filter", rpU.TranslateExpressForXSLT(Join(strFiltrExpr, "~"), rpU.GetChildNdText(objDocDefNd, "name"), , , _
                            , ))
                End If

                ' Element-reference and next-element-list are read only when the linked segment is
                ' an area. A missing element reference then fails the whole link.
                If objLkdSegmt.nodeName = "area" Then
                    strFilterExpres = rpU.GetWordValue(strLnkOffr, "element-reference")
                    'strFilterExpres a "parent" attribute-reference
                    objSegmRefElm = objDocDefNd.selectSingleNode("content" & rXdU.ConvertSimpRefToXDSPath(strFilterExpres))
                    If objSegmRefElm Is Nothing Then
                        'Error
                        GoTo ReturnNoLinkSel
                    End If
                    objLnkSel.setAttribute("element-reference", rXdU.GetRelRefBetween(objLkdSegmt, objSegmRefElm))
                    strFilterExpres = rpU.GetWordValue(strLnkOffr, "next-element-list")
                    If strFilterExpres <> "" Then
                        strFiltrExpr = Split(strFilterExpres, ",")
                        For ifir As Short = 0 To UBound(strFiltrExpr)
                            ' Comma-separated references are each made relative to the linked
                            ' segment and written back separated by semicolons.
                            strFiltrExpr(ifir) = rpU.GetRelRefBetweenGnrl(strLkdSegmRef, strFiltrExpr(ifir))
                        Next
                        objLnkSel.setAttribute("next-element-list", Join(strFiltrExpr, ";"))
                    End If
                End If
                strAsgPrt = rpU.GetWordValue(strLnkOffr, "add-assign-list")
                If strAsgPrt <> "" Then
                    'strAsgPrt = String with add-assign-list format
                    strLnkOffrAr = Split(strAsgPrt, ",")
                    ' blnGenLSel stays True until the first kept pair, which is written without a
                    ' separator. Later kept pairs get a leading semicolon, and dropped pairs
                    ' become empty strings.
                    blnGenLSel = True
                    For prt As Short = 0 To UBound(strLnkOffrAr)
                        strLnkOffrElAr = Split(strLnkOffrAr(prt), "=")
                        ' The left side must resolve under this segment and the right side under
                        ' the DocumentDef content. An unresolved side is blanked, and the pair is
                        ' dropped only when both sides are blank.
                        If mobjSegmElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(strLnkOffrElAr(0))) Is Nothing Then
                            'Devuelve nulo:
                            '   parent's reference that is not a sibling of Segment.
                            strLnkOffrElAr(0) = ""
                        End If
                        If objDocDefNd.selectSingleNode("content" & rXdU.ConvertSimpRefToXDSPath(strLnkOffrElAr(1))) Is Nothing Then
                            'Devuelve nulo:
                            '   parent's reference that is not a sibling of Segment.
                            strLnkOffrElAr(1) = ""
                        End If

                        If strLnkOffrElAr(0) <> "" Or strLnkOffrElAr(1) <> "" Then
                            ' For a=b,c=d with all sides resolvable, the joined value is a= plus
                            ' the relative reference to b, then ;c= plus the relative reference to
                            ' d.
                            strLnkOffrAr(prt) = IIf(blnGenLSel, "", ";") & strLnkOffrElAr(0) & "=" & _
                                    rpU.GetRelRefBetweenGnrl(strLkdSegmRef, strLnkOffrElAr(1))
                            blnGenLSel = False
                        Else
                            strLnkOffrAr(prt) = ""
                        End If
                    Next
                    ' If no pair survived, the add-assign-list attribute is omitted.
                    If Not blnGenLSel Then
                        objLnkSel.setAttribute("add-assign-list", Join(strLnkOffrAr, ""))
                    End If
                End If

            Else
                'Error
ReturnNoLinkSel:
                ' Failure undoes the insertion, marks the parent as a plain field and sets the
                ' sibling access element's mode to r, so the function returns Nothing.
                objCxdParElm.removeChild(objLnkSel)
                objLnkSel = Nothing
                objCxdParElm.setAttribute("form", "field")
                rpU.SetAttribute(objCxdParElm.selectSingleNode("../access"), "mode", "r")
            End If
        End If
        InsCxdLinkedSel = objLnkSel
    End Function

    ''' <summary>
    ''' Copies a value or param element into a matching cxd element under objCxdParElm and returns
    ''' it. Any other node name, or a name that is blank after trimming, returns Nothing and appends
    ''' nothing.
    ''' </summary>
    Private Function InsCxdControlValue(ByRef objCxdParElm As MSXML2.IXMLDOMElement, _
                ByRef objParamValElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        'objCxdParElm is: Param, Value

        Dim objCxdValElm As MSXML2.IXMLDOMElement
        Dim colInsPars As MSXML2.IXMLDOMNodeList
        Dim strName As String
        Dim strType As String
        Dim objInsParVaEl As MSXML2.IXMLDOMElement

        InsCxdControlValue = Nothing
        If objCxdParElm Is Nothing Or objParamValElm Is Nothing _
                    Then Exit Function

        'Attributes mapping in the name, value and key output elements
        objCxdValElm = Nothing
        If objParamValElm.nodeName = "value" Or objParamValElm.nodeName = "param" Then
            strName = Trim(rpU.GetAttribute(objParamValElm, "name"))
            If strName <> "" Then
                'Creates output cxd:param or cxd:value element
                objCxdValElm = rpU.InsertElm(objCxdParElm, "cxd:" & objParamValElm.nodeName)
                objCxdValElm.setAttribute("name", strName)
                strName = Trim(rpU.GetAttribute(objParamValElm, "value"))
                If strName <> "" Then
                    objCxdValElm.setAttribute("value", strName)
                End If
                strType = Trim(rpU.GetAttribute(objParamValElm, "type"))
                ' The type is normalized ignoring case: n, numb and number become number, b, bool
                ' and boolean become boolean, and any other non-empty text becomes string. An
                ' empty type adds no attribute.
                If strType = "" Then
                    'No Action
                ElseIf strType = "number" Or strType = "numb" Or strType = "n" Then
                    objCxdValElm.setAttribute("type", "number")
                ElseIf strType = "boolean" Or strType = "bool" Or strType = "b" Then
                    objCxdValElm.setAttribute("type", "boolean")
                Else
                    objCxdValElm.setAttribute("type", "string")
                End If
                If Trim(rpU.GetAttribute(objParamValElm, "key")) <> "" Then
                    objCxdValElm.setAttribute("key", Trim(rpU.GetAttribute(objParamValElm, "key")))
                End If
                ' Only child value or param elements with a non-empty name are recursed into, each
                ' nested under the element just created, so the whole tree is copied depth first.
                colInsPars = objParamValElm.selectNodes("*[(name()='value' or name()='param') and @name[.!=''] ]")
                For Each objInsParVaEl In colInsPars
                    'Recursive calling to create recursive value
                    InsCxdControlValue(objCxdValElm, objInsParVaEl)
                Next
            End If
        End If
        InsCxdControlValue = objCxdValElm
    End Function

    ''' <summary>
    ''' Sets the attribute only when strValue is non-empty and not matched by an enabled emptiness
    ''' flag. With blnZeroMeansEmpty set, 0 is skipped, while by default 0 is written. The false and
    ''' none tests are case-insensitive.
    ''' </summary>
    Private Sub SetNonEmptyAtt(ByRef objElm As MSXML2.IXMLDOMElement, ByRef strAttrName As String, ByRef strValue As String, Optional ByRef blnZeroMeansEmpty As Boolean = False, Optional ByRef blnFalseMeansEmpty As Boolean = False, Optional ByRef blnNoneStringMeansEmpty As Boolean = False)
        If strValue = "" Or (strValue = "0" And blnZeroMeansEmpty) _
                Or (LCase(strValue) = "false" And blnFalseMeansEmpty) _
                Or (LCase(strValue) = "none" And blnNoneStringMeansEmpty) Then
            Exit Sub
        End If
        objElm.setAttribute(strAttrName, strValue)
    End Sub


End Class
