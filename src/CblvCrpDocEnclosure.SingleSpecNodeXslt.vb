Option Compare Text

Partial Friend Class CblvCrpDocEnclosure

  Private Function CreateSingleSpecNdXSLT(
   ByRef objSpecNdElement As MSXML2.IXMLDOMElement,
   ByRef strRoleSubFolder As String, ByRef objWorkTableBodyDOM As CdatXML) As Boolean
    Const PROCEDURE_NAME As String = "CreateSingleSpecNdXSLT"

    'constructs [Name].xsl
    'with specified-node=objSpecNd and strRoleSubFolder as SourceSSN
    'the XSLT is written in objWorkTableBodyDOM, should be made empty when this
    'procedure is called

    'the XSLT in objWorkTableBodyDOM can be used twice or more if necessary,
    'this procedure adds successively node (ddd table), template (how to make
    '<DIV> and <A>, html), template (how to display the content of the node,
    'XSL) each of them uses XSLT variables and may appear only once

    'in the <DIV> template, it is very like "Extract-Title" in XrepTopic.MEN,
    'and uses [Topic].xsl as a source to auto-create the name of the Title

    'instead of directly placing the path to the source node into the select
    'statement (e.g. select="XDS/Markets/MarkRef/MarketDescription", we use
    'a variable to store this path and use the variable in the select statement
    'we use the variable (strXdsSource) instead of MarkRef itself because in
    'some xsl API (msxml2, Xalan-Java, Xalan C++, saxon,...), the childNodes
    'and children of the current node (Element-Specified) are not matched,
    'which is a bug of these parsers; switching from msxml2 to another parser (e.g.
    'Xalan-Java) requires checks in the parser’s bug list, before validating the
    'replication of documents (enclosures "children") to which the replicator
    'is addressed. With the variable, we do not need to search the bug list of
    'each parser for each replication because select statements by variables
    'always work with all parsers.

    Dim objBodyLineCol As MSXML2.IXMLDOMNodeList
    Dim objBodyLineLast As MSXML2.IXMLDOMElement

    Dim objXslIfElement As MSXML2.IXMLDOMElement
    Dim objXslAttribElement As MSXML2.IXMLDOMElement

    Dim objSpecNdInTTitleElement As MSXML2.IXMLDOMElement
    Dim objNewXslTempElement As MSXML2.IXMLDOMElement
    Dim objNewDivElement As MSXML2.IXMLDOMElement
    Dim objXslCtrDivElement As MSXML2.IXMLDOMElement
    Dim objNewTElement As MSXML2.IXMLDOMElement

    Dim objSpecNdInRootDef As MSXML2.IXMLDOMElement
    Dim intSnNdGetWay As MSXML2.IXMLDOMElement
    Dim strWayCrResult As String
    Dim strSrcTargNm As String

    Dim objRootRepeatableSrcSgmt As MSXML2.IXMLDOMElement
    Dim objOwnerDef As MSXML2.IXMLDOMElement
    Dim blnDocWasRedirect As Boolean

    Dim objWorkTableBodyDOM_table As CdatXML
    Dim strDocumentName As String
    Dim strDocRedirectRef As String
    Dim strXdsSource As String
    Dim strPostSpecNumber As String

    Dim intTableWidth As Short
    Dim srtSetContextSrcFromRoot As String
    Dim strRtRepCntNm As String
    Dim strExprInBody As String
    Dim intPWColumn As Short
    Dim strAlign As String
    Dim strXSLTName As String
    Dim strXSLTList As String
    Dim strSoubInclude() As String
    Dim strNextColList() As String
    Dim strSdeIncLoop As Short

    strRtRepCntNm = ""

    objWorkTableBodyDOM_table = New CdatXML    'be sure xmldoc is empty

    srtSetContextSrcFromRoot = ""
    intTableWidth = 0
    strXSLTList = ""

    strDocumentName     =
        rXdU.GetDocumentNameFromXDSPath(objSpecNdElement.getAttribute("xsource-way"))
    strDocRedirectRef = RpU.GetAttribute(objSpecNdElement, "redirect-ref")
    If strDocRedirectRef <> "" Then
        ' For a reference like "/TOPIC/a/b", Split gives "", "TOPIC", "a", "b", so element 1
        ' "TOPIC" becomes the document name.
        strDocumentName = Split(strDocRedirectRef, "/")(1)
        blnDocWasRedirect = True
    End If
    strPostSpecNumber   = objSpecNdElement.getAttribute("specific-num")

    'new XSLT
    With objWorkTableBodyDOM_table
        ' If SetAsNew fails, the function goes to the error label, which copies the new document's
        ' error. The function then returns False, because its result is never set on that path.
        If Not .SetAsNew("doc-ssn", strRoleSubFolder,
                         Name,
                         RpU.ConvAttrToLng(objSpecNdElement, "id"), "sing", False) Then
            GoTo err_CreateSingleSpecNdXSLT
        End If
        'find the header row in the model, in the template
        objSpecNdInTTitleElement =
         .SelectSingleNode("/*/*[@name='_head']/TABLE/TR")
        'pick the <template match="*[@rssn]">
        objXslCtrDivElement =
         .SelectSingleNode("/*/*[@name='_head']").nextSibling
    End With

    If blnDocWasRedirect Then
        'refers to schema document bel/interfaces/interface[@name='TOPIC']
        'in the root-def we do not have a /content (not yet in XML)
        objSpecNdInRootDef = objSpecNdElement.selectSingleNode(
         "/XDS/Final_Definitions/Definition_Group/DocumentDef/interfaces/interface[@name='" _
         & strDocumentName & "']" & rXdU.ConvertReferenceToXDSPath(Mid(strDocRedirectRef, InStr(2, strDocRedirectRef, "/", CompareMethod.Text)), False, False))
        'now refers to schema document bel/topic=specNd.ownerDocument.documentElement
        objOwnerDef = rXdU.GetOwnerDefNode(objSpecNdInRootDef, False)
        'go up until a repeatable segment is found
        'or the interface is reached
        Do Until rXdU.IsSegmentRepeatable(objOwnerDef.selectSingleNode("content" & RpU.GetAttribute(objSpecNdInRootDef, "take-from-way")))
            objSpecNdInRootDef = objSpecNdInRootDef.parentNode
            If objSpecNdInRootDef.nodeName = "interface" Then Exit Do
        Loop
        ' When the parent is the interface itself there is no repeating container above, so
        ' strRtRepCntNm stays "".
        If objSpecNdInRootDef.parentNode.nodeName <> "interface" Then
            strRtRepCntNm = rXdU.GetSegmentReferenceInDocument(objSpecNdInRootDef.parentNode)
        End If
        'then with the ancestor containing the user-* attribute
        strSrcTargNm =
            rXdU.GetSegmentReferenceInDocument(
            objOwnerDef.selectSingleNode("content" & RpU.GetAttribute(objSpecNdInRootDef, "take-from-way")).selectSingleNode("ancestor::*[starts-with(@repeat, 'user')]"))
    Else
        'the spec-nd was not redirected:
        'get the first user-repeat node in the subtree of the schema-def of the specnd
        objSpecNdInRootDef =
         rXdU.GetSourceRepeatSegm(objSpecNdElement, False)
        ' A segment directly under "content" has no container. In that case only the document name
        ' goes into the row match.
        If objSpecNdInRootDef.parentNode.nodeName <> "content" Then
            strRtRepCntNm = rXdU.GetSegmentReferenceInDocument(objSpecNdInRootDef.parentNode)
        End If
        strSrcTargNm =
            rXdU.GetSegmentReferenceInDocument(objSpecNdInRootDef.selectSingleNode("ancestor::*[starts-with(@repeat, 'user')]"))
    End If
    'add template for the variable DIV
    'that contains how the title is displayed, and set
    'the variable identification in the call to the template
    objXslCtrDivElement.setAttribute("match", strDocumentName & strSrcTargNm)
    ' This is the path from the repeat-source segment down to the container of the repeating rows,
    ' plus a trailing slash. With strSrcTargNm "/A" and strRtRepCntNm "/A/B", Mid starts at 4 and
    ' gives "B/". It needs strRtRepCntNm to begin with strSrcTargNm.
    strExprInBody =
     CStr(IIf(strRtRepCntNm = "", "",
              Mid(strRtRepCntNm, Len(strSrcTargNm) + 2) & "/"))
    ' The document name is prefixed only after the relative expression above is built, because
    ' that expression uses the unprefixed lengths.
    strRtRepCntNm = strDocumentName & strRtRepCntNm
    objBodyLineLast = objXslCtrDivElement.nextSibling

    If objSpecNdElement.nodeName = "element" Then
        objSpecNdInRootDef = objSpecNdElement.selectSingleNode(
         CStr(objSpecNdElement.getAttribute("xsource-way")))
        strXdsSource = CStr(objSpecNdInRootDef.getAttribute("name"))
        'increment name attribute upward in the root-def when repeat='none'
        If RpU.GetAttribute(objSpecNdInRootDef, "repeat") = "none" Then
            intSnNdGetWay = objSpecNdInRootDef.parentNode
            strXdsSource = intSnNdGetWay.getAttribute("name") + "/" + strXdsSource
            srtSetContextSrcFromRoot = "../"
            ' This climbs through parents that are non-repeating "area" nodes. Each one adds its
            ' name to the path and adds one "../", so both stay the same depth.
            Do While intSnNdGetWay.nodeName = "area" And
                RpU.GetAttribute(intSnNdGetWay, "repeat") = "none"
                intSnNdGetWay = intSnNdGetWay.parentNode
                strXdsSource = intSnNdGetWay.getAttribute("name") + "/" + strXdsSource
                srtSetContextSrcFromRoot = "../" & srtSetContextSrcFromRoot
            Loop
        End If
        'first template: the data of the object (in the xsl:template)
        RpU.SetAttribute(objXslCtrDivElement.firstChild.firstChild,
                         "select", strExprInBody & strXdsSource, "")
        objBodyLineLast.setAttribute("match", strRtRepCntNm & "/" & strXdsSource)
        objBodyLineLast = objBodyLineLast.firstChild
        ' A single-element column always has a fixed width of 400, so the table width is 400 in
        ' this branch.
        intTableWidth = 400
        strAlign = rXdU.GetAlignByDType(objSpecNdInRootDef.getAttribute("d-type"))
        'header cell of the column
        objNewTElement = RpU.InsertElm(objSpecNdInTTitleElement, "TD", False, Nothing, "", False)
        ' Clicking the header calls sortBy in the parent window with "E" followed by the schema id
        ' of the field. The key must be built the same way in all three column loops.
        objNewTElement.setAttribute("onclick",
                            "parent.sortBy('E" & objSpecNdInRootDef.getAttribute("id") & "')")
        objNewTElement.setAttribute("align", "center")
        objNewTElement.setAttribute("width", "400")
        objNewTElement.setAttribute("class", "tableHead")
        objNewTElement.setAttribute(
            "title", RpLang("CblvCrpDocEnclosure", 1, 1, 1, True, "", False) & objSpecNdInRootDef.getAttribute("label") _
            & RpLang("CblvCrpDocEnclosure", 1, 1, 2, True, "", False) & RpU.GetAttribute(objSpecNdInRootDef.parentNode, "label") _
            & RpLang("CblvCrpDocEnclosure", 1, 1, 3, True, "", False))
        objNewTElement.text = CStr(objSpecNdElement.getAttribute("label"))
        'template display of the object data
        objNewTElement = RpU.InsertElm(objBodyLineLast, "TD", False, Nothing, "", False)
        objNewTElement.setAttribute("align", strAlign)
        objNewDivElement = RpU.InsertElm(objNewTElement, "DIV", False, Nothing, "", False)
        objNewDivElement.setAttribute("style", "width:400px")
        objNewDivElement.setAttribute("class", "prevVal")
        objXslAttribElement = RpU.InsertElm(objNewDivElement, "xsl:call-template", False, Nothing, "", False)
        strXSLTName = CStr(objSpecNdInRootDef.getAttribute("xslt"))
        objXslAttribElement.setAttribute("name", strXSLTName)
        ' The list always starts with a comma and each name is added only once. The copy loop
        ' below reads it back from index 1.
        If InStr(1, strXSLTList & ",", "," & strXSLTName & ",") = 0 Then
            strXSLTList = strXSLTList & "," & strXSLTName
        End If
    Else
        RpU.SetAttribute(objXslCtrDivElement.firstChild.firstChild,
                         "select", strExprInBody & objSpecNdInRootDef.getAttribute("name"), "")
        strRtRepCntNm = strRtRepCntNm & "/" & objSpecNdInRootDef.getAttribute("name")
        objBodyLineLast.setAttribute("match", strRtRepCntNm)
        objBodyLineLast = objBodyLineLast.firstChild
        'loop on all duplicated elements
        objBodyLineCol =
         objSpecNdElement.selectNodes(".//element[starts-with(@specific-num,'" &
                        strPostSpecNumber & "')]")
        For Each objRootRepeatableSrcSgmt In objBodyLineCol
            objSpecNdInRootDef = objRootRepeatableSrcSgmt.selectSingleNode(
                CStr(objRootRepeatableSrcSgmt.getAttribute("xsource-way")))
            'max width for the column
            intPWColumn = rXdU.GetColWidthByFType(
              CStr(objRootRepeatableSrcSgmt.getAttribute("f-type")))
            strAlign = rXdU.GetAlignByDType(
              CStr(objRootRepeatableSrcSgmt.getAttribute("d-type")))
            'header cell of the column
            objNewTElement = RpU.InsertElm(objSpecNdInTTitleElement, "TD", False, Nothing, "", False)
            objNewTElement.setAttribute("onclick",
                                    "parent.sortBy('E" & objSpecNdInRootDef.getAttribute("id") & "')")
            objNewTElement.setAttribute("align", "center")
            objNewTElement.setAttribute("width", CStr(intPWColumn))
            objNewTElement.setAttribute("class", "tableHead")
            objNewTElement.setAttribute(
                "title", RpLang("CblvCrpDocEnclosure", 1, 2, 1, True, "", False) & objSpecNdInRootDef.getAttribute("label") _
                & RpLang("CblvCrpDocEnclosure", 1, 2, 2, True, "", False) & RpU.GetAttribute(objSpecNdInRootDef.parentNode, "label") _
                & RpLang("CblvCrpDocEnclosure", 1, 2, 3, True, "", False))
            objNewTElement.text = CStr(objRootRepeatableSrcSgmt.getAttribute("label"))
            'template display of the object data
            objNewTElement = RpU.InsertElm(objBodyLineLast, "TD", False, Nothing, "", False)
            objNewTElement.setAttribute("align", strAlign)
            strWayCrResult = strDocumentName &
                                       rXdU.GetSegmentReferenceInDocument(objSpecNdInRootDef)
            objXslIfElement = objNewTElement.appendChild(
                             objWorkTableBodyDOM_table.CreateElement("xsl:if"))
            ' Mid drops strRtRepCntNm plus its slash, leaving a path relative to the row. With
            ' strRtRepCntNm "DOC/A/B" and strWayCrResult "DOC/A/B/C/D", the test is "not(C/D)".
            ' This only works while strWayCrResult starts with strRtRepCntNm followed by "/".
            objXslIfElement.setAttribute("test", "not(" & Mid(strWayCrResult, Len(strRtRepCntNm) + 2) & ")")
            ' When the field is absent, a soft hyphen gives the cell invisible text, so the cell
            ' is never empty.
            objXslIfElement.text = ChrW(173)
            objXslIfElement = objNewTElement.appendChild(
                             objWorkTableBodyDOM_table.CreateElement("xsl:apply-templates"))
            ' Each column adds its own top-level xsl:template whose match is the full path of the
            ' field. The cell's xsl:apply-templates uses the relative form of the same path.
            objNewXslTempElement = objWorkTableBodyDOM_table.DocumentElement.appendChild(objWorkTableBodyDOM_table.CreateElement("xsl:template"))
            objXslIfElement.setAttribute("select", Mid(strWayCrResult, Len(strRtRepCntNm) + 2))
            objNewXslTempElement.setAttribute("match", strWayCrResult)
            objNewDivElement = objNewXslTempElement.appendChild(
                             objWorkTableBodyDOM_table.CreateElement("DIV"))
            objNewDivElement.setAttribute("style", "width:" & CStr(intPWColumn) & "px")
            objNewDivElement.setAttribute("class", "prevVal")
            objXslAttribElement = objNewDivElement.appendChild(
                             objWorkTableBodyDOM_table.CreateElement("xsl:call-template"))
            strXSLTName = CStr(objRootRepeatableSrcSgmt.getAttribute("xslt"))
            objXslAttribElement.setAttribute("name", strXSLTName)
            If InStr(1, strXSLTList & ",", "," & strXSLTName & ",") = 0 Then
                strXSLTList = strXSLTList & "," & strXSLTName
            End If
            'after the max width for the column is determined
            'adds this width to the total width of the <table>
            intTableWidth = intPWColumn + intTableWidth
        Next
    End If

    'additional columns listed in the source behaviour
    If RpU.GetWordValue(RpU.GetAttribute(objSpecNdElement, "source-behaviour"), "next-specif-col-list", False) <> "" Then
        ' Each entry is split on "~", and item 2 is the reference of the extra column.
        strNextColList = Split(RpU.GetWordValue(RpU.GetAttribute(objSpecNdElement, "source-behaviour"), "next-specif-col-list", False), ",")
        For strSdeIncLoop = 0 To UBound(strNextColList)
            objSpecNdInRootDef = objSpecNdElement.selectSingleNode(
                rXdU.XdsFinalDocRef & "[name='" & strDocumentName & "']/content" &
                rXdU.ConvertReferenceToXDSPath(Split(strNextColList(strSdeIncLoop), "~")(2), True, True))
            ' A reference that cannot be resolved ends the loop, so the entries after it get no
            ' column either.
            If objSpecNdInRootDef Is Nothing Then
                Exit For
            End If
            'max width for the column
            intPWColumn = rXdU.GetColWidthByFType(CStr(objSpecNdInRootDef.getAttribute("f-type")))
            strAlign = rXdU.GetAlignByDType(CStr(objSpecNdInRootDef.getAttribute("d-type")))
            'header cell of the column
            objNewTElement = objSpecNdInTTitleElement.appendChild(
                             objWorkTableBodyDOM_table.CreateElement("TD"))
            objNewTElement.setAttribute("onclick",
                                    "parent.sortBy('E" & objSpecNdInRootDef.getAttribute("id") & "')")
            objNewTElement.setAttribute("align", "center")
            objNewTElement.setAttribute("width", CStr(intPWColumn))
            objNewTElement.setAttribute("class", "tableHead")
            objNewTElement.setAttribute(
                "title", RpLang("CblvCrpDocEnclosure", 1, 3, 1, True, "", False) & objSpecNdInRootDef.getAttribute("label") _
                & RpLang("CblvCrpDocEnclosure", 1, 3, 2, True, "", False) & RpU.GetAttribute(objSpecNdInRootDef.parentNode, "label") _
                & RpLang("CblvCrpDocEnclosure", 1, 3, 3, True, "", False))
            objNewTElement.text = CStr(objSpecNdInRootDef.getAttribute("label"))
            'template display of the object data
            objNewTElement = objBodyLineLast.appendChild(
                             objWorkTableBodyDOM_table.CreateElement("TD"))
            objNewTElement.setAttribute("align", strAlign)
            strWayCrResult = strDocumentName &
                                       rXdU.GetSegmentReferenceInDocument(objSpecNdInRootDef)
            objXslIfElement = objNewTElement.appendChild(
                             objWorkTableBodyDOM_table.CreateElement("xsl:if"))
            objXslIfElement.setAttribute("test", "not(" & Mid(strWayCrResult, Len(strRtRepCntNm) + 2) & ")")
            objXslIfElement.text = ChrW(173)
            objXslIfElement = objNewTElement.appendChild(
                             objWorkTableBodyDOM_table.CreateElement("xsl:apply-templates"))
            objNewXslTempElement = objWorkTableBodyDOM_table.DocumentElement.appendChild(objWorkTableBodyDOM_table.CreateElement("xsl:template"))
            objXslIfElement.setAttribute("select", Mid(strWayCrResult, Len(strRtRepCntNm) + 2))
            objNewXslTempElement.setAttribute("match", strWayCrResult)
            objNewDivElement = objNewXslTempElement.appendChild(
                             objWorkTableBodyDOM_table.CreateElement("DIV"))
            objNewDivElement.setAttribute("style", "width:" & CStr(intPWColumn) & "px")
            objNewDivElement.setAttribute("class", "prevVal")
            objXslAttribElement = objNewDivElement.appendChild(
                             objWorkTableBodyDOM_table.CreateElement("xsl:call-template"))
            strXSLTName = CStr(objSpecNdInRootDef.getAttribute("xslt"))
            objXslAttribElement.setAttribute("name", strXSLTName)
            If InStr(1, strXSLTList & ",", "," & strXSLTName & ",") = 0 Then
                strXSLTList = strXSLTList & "," & strXSLTName
            End If
            'adds this width to the total width of the <table>
            intTableWidth = intPWColumn + intTableWidth
        Next
    End If

    'ends the row with a <TD/> for the scrollbar
    objNewTElement = objSpecNdInTTitleElement.appendChild(
                      objWorkTableBodyDOM_table.CreateElement("TD"))
    objNewTElement.setAttribute("width", "15px")
    With objBodyLineLast
        ' The id is an attribute value template that reads @skey. It goes up one "../" for each
        ' non-repeating level that was folded into the match path. After climbing two levels the
        ' id is "_{../../@skey}".
        .setAttribute("id", "_{" & srtSetContextSrcFromRoot & "@skey}")
        .setAttribute("onmouseover", "ovrItm(this)")
        .setAttribute("onmouseout", "outItm(this)")
        .setAttribute("ondblclick", "dbcItm(this)")
        .setAttribute("onclick", "cliItm(this)")
    End With
    'copy the called templates from the source XSLT
    strSoubInclude = Split(strXSLTList, ",")
    ' Index 0 is the empty string before the first comma. If no template was called, Split returns
    ' a single empty element and the loop does not run.
    For strSdeIncLoop = 1 To UBound(strSoubInclude)
        ' objWorkTableBodyDOM is read only here, as the source of the named templates that the new
        ' stylesheet calls.
        RpU.CopyXslTemp(objWorkTableBodyDOM.DOM,
                      objWorkTableBodyDOM_table.DOM,
                      strSoubInclude(strSdeIncLoop))
    Next
    ' The extra 15 matches the 15px scrollbar cell added to the header row. The body table gets
    ' the width without it.
    RpU.SetAttribute(objWorkTableBodyDOM_table.SelectSingleNode("//TABLE[@id='headTable']"),
                     "width", CStr(intTableWidth + 15), "")
    RpU.SetAttribute(objWorkTableBodyDOM_table.SelectSingleNode("//TABLE[@id='bodyTable']"),
                     "width", CStr(intTableWidth), "")

    If Not objWorkTableBodyDOM_table.Save( _
     "", "", "", 0, "", False) Then
        GoTo err_CreateSingleSpecNdXSLT
    End If

    CreateSingleSpecNdXSLT = True
    Exit Function

err_CreateSingleSpecNdXSLT:
    ' The function's result is left at its default False, and the caller reads the reason from
    ' mobjError.
    mobjError.AdoptContent(objWorkTableBodyDOM_table.RpError)
End Function

End Class
