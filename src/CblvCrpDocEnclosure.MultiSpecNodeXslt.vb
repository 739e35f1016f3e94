Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2


Partial Class CblvCrpDocEnclosure

    ''' <summary>
    ''' To add specific version for the document specific number required for the "tblview"
    ''' in the template to edit a CRL
    ''' </summary>
    ''' <param name="objSpecNdElement">Specific segment from which to extract the label</param>
    ''' <param name="objWorkTableBodyDOM">The XSLT that generates the table body. This xslt is added
    ''' in the specific part to all specific segments.</param>
    Private Function CreateMultiSpecNdXSLT(ByRef objSpecNdElement As MSXML2.IXMLDOMElement,
                               ByRef strRoleSubFolder As String,
                               ByRef objWorkTableBodyDOM As sellaVan.CdatXML) As Boolean

        Dim objNewTemplate As New CdatXML
        Dim objNewTemplateElmnt As MSXML2.IXMLDOMElement
        Dim objNewTheadTRElmnt As MSXML2.IXMLDOMElement
        Dim objNewTbodyTRElmnt As MSXML2.IXMLDOMElement
        Dim objNewTbodyTDElmnt As MSXML2.IXMLDOMElement
        Dim objNewConverterElmnt As MSXML2.IXMLDOMElement
        Dim objUnidOutpElmnt As MSXML2.IXMLDOMElement
        Dim objCrrntSpecNodes As MSXML2.IXMLDOMNodeList
        Dim objCrrntSpecNode As MSXML2.IXMLDOMElement
        Dim objCrrntSrcNode As MSXML2.IXMLDOMElement
        Dim objSrcRptElmnt As MSXML2.IXMLDOMElement
        Dim strSpecNodeNum As String
        Dim arrRelSegmPath() As String
        Dim objSegmElmntColl() As MSXML2.IXMLDOMElement
        Dim strRelSegmPath As String
        Dim bytFromLvl As Short
        Dim bytWidth As Short
        Dim strForeignRelSegmPath As String
        Dim strAlign As String
        Dim lngSrcLvl As Short
        Dim strConvDoc() As String
        Dim strDocName As String
        Dim strDocRef As String
        Dim strConvSpecNodePath As String
        Dim arrXslts As String = ""
        Dim arrXsltNames() As String
        Dim strCurrXslt As String
        Dim bytTotTbodyWidth As Short
        Dim i As Short

        ' ---------------------------
        ' Table Notes for each column
        ' ---------------------------


        'Head+body( main thtml template for createcollect.xsl)
        '------------------------------------------------------
        CreateMultiSpecNdXSLT = False

        strDocName = RpTransfer.rXdU.GetDocumentNameFromXDSPath(objSpecNdElement.getAttribute("xsource-way"))
        strSpecNodeNum = objSpecNdElement.getAttribute("specific-num")

        'Set a new xslt to hold all the code for the specific node
        If Not objNewTemplate.SetAsNew("doc-ssn", strRoleSubFolder,
                                         Me.Name,
                                         RpTransfer.rpU.ConvAttrToLng(objSpecNdElement, "id"),
                                         "mult", False) Then
            GoTo ExitWithError
        End If

        'Create the xsl:template match to hold the head table from the specific node on
        'Get the absolute path for the source of the specific to achieve the Head Row
        strConvDoc = Split(RpTransfer.rXdU.ConvertXDSPathToReference("/" & RpTransfer.rpU.SubstrAfter(objSpecNdElement.getAttribute("xsource-way"),
                                                                                          "/content/")), "/")
        objNewTheadTRElmnt = objNewTemplate.SelectSingleNode("/*/*[@name='_head']/TABLE/TR")
        ' The template after "_head" is the output template, and its match is set to the document
        ' name further down.
        objUnidOutpElmnt = objNewTemplate.SelectSingleNode("/*/*[@name='_head']").nextSibling

        'Get structure for the source of the specific node
        objSrcRptElmnt = RpTransfer.rXdU.GetSourceRepeatSegm(objSpecNdElement, False)

        'Added to calculate the width of the Head and Body tables
        strConvSpecNodePath = strDocName
        For i = 1 To RpTransfer.rXdU.GetFirstSpecificLevel(objSpecNdElement)
            strConvSpecNodePath = strConvSpecNodePath & "/" & strConvDoc(i)
        Next

        '----------------------
        'Creat the final xslt
        '----------------------
        strDocRef = strDocName & RpTransfer.rXdU.GetSegmentReferenceInDocument(objSrcRptElmnt)
        ReDim arrRelSegmPath(UBound(strConvDoc))
        ReDim objSegmElmntColl(UBound(strConvDoc))
        objCrrntSrcNode = objSpecNdElement.selectSingleNode(RpTransfer.rXdU.XdsFinalDocRef & "[name='" & strDocName & "']/content" &
                                                            RpTransfer.rXdU.ConvertReferenceToXDSPath(strConvSpecNodePath, True, True))

        'Main template associated to each specific cdoc instance
        objSegmElmntColl(i - 1) = objNewTemplate.DocumentElement.appendChild(objNewTemplate.CreateElement("xsl:template"))
        objSegmElmntColl(i - 1).setAttribute("match", strConvSpecNodePath)
        arrRelSegmPath(i - 1) = strConvSpecNodePath

        'Set the path to hold the code of the specific node
        strForeignRelSegmPath = strConvSpecNodePath
        objNewConverterElmnt = objCrrntSrcNode

        ' lngSrcLvl is the level of the last template created. Each new repeatable level is hooked
        ' into that template, which gives a chain of nested apply-templates.
        lngSrcLvl = i - 1 'index of highest level with related segment
        For bytFromLvl = i To UBound(strConvDoc)
            strForeignRelSegmPath = strForeignRelSegmPath & "/" & strConvDoc(bytFromLvl)

            ' Each name in strConvDoc must match a child's name attribute at that depth, because
            ' the next level searches from the node found here.
            objNewConverterElmnt = objNewConverterElmnt.selectSingleNode("./*[@name='" & strConvDoc(bytFromLvl) & "']")
            ' Only repeatable levels get their own template. Non-repeatable levels are only added
            ' to the path and are reached through the next repeatable one.
            If RpTransfer.rXdU.IsSegmentRepeatable(objNewConverterElmnt) Then
                arrRelSegmPath(bytFromLvl) = strForeignRelSegmPath
                'Creates the template to export the level one below the current specific node level
                objSegmElmntColl(bytFromLvl) = objNewTemplate.DocumentElement.appendChild(objNewTemplate.CreateElement("xsl:template"))
                objSegmElmntColl(bytFromLvl).setAttribute("match", strForeignRelSegmPath)

                'Creates the XSL:if tet but at the segment lvl fron the node import
                objNewTemplateElmnt = objSegmElmntColl(lngSrcLvl).appendChild(objNewTemplate.CreateElement("xsl:if"))
                ' Mid from Len(parent path) + 2 drops the parent path and its separating slash,
                ' leaving the path relative to the parent template. For example, parent "Doc/A"
                ' and "Doc/A/B/C" give "B/C".
                objNewTemplateElmnt.setAttribute("test", "not(" & Mid(strForeignRelSegmPath, Len(arrRelSegmPath(lngSrcLvl)) + 2) & ")")
                ' A soft hyphen (U+00AD) is written when the relative path has no nodes, so the
                ' parent template still outputs a character when there are no child rows.
                objNewTemplateElmnt.text = ChrW(173)
                'Creates the Apply template but at the segment lvl fron the node import
                objNewTemplateElmnt = objSegmElmntColl(lngSrcLvl).appendChild(objNewTemplate.CreateElement("xsl:apply-templates"))
                objNewTemplateElmnt.setAttribute("select", Mid(strForeignRelSegmPath, Len(arrRelSegmPath(lngSrcLvl)) + 2))
                ' After the loop, lngSrcLvl is the deepest repeatable level, and the body row is
                ' appended to that template further down.
                lngSrcLvl = bytFromLvl
            End If
        Next

        'Create the apply-template in the source element object (select name - from the head table )
        objUnidOutpElmnt.setAttribute("match", strDocName)
        If objCrrntSrcNode.parentNode.nodeName <> "content" Then
            strRelSegmPath = RpTransfer.rXdU.GetSegmentReferenceInDocument(objCrrntSrcNode.parentNode)
            strRelSegmPath = Mid(strRelSegmPath, 2) & "/" & objCrrntSrcNode.getAttribute("name")
        Else
            strRelSegmPath = CType(objCrrntSrcNode.getAttribute("name"), String)
        End If
        ' Requires the output template to have a first grandchild that carries a select attribute.
        objUnidOutpElmnt.firstChild.firstChild.attributes.getNamedItem("select").text = strRelSegmPath

        'Create Head table:The fist row-> from text-head table
        '- if the node is singular-> actual name (label)
        '-if the node is repetaive -> the one in the annotation
        ' ITERATE IN BOTH TÑE NODES AND  SOURCE OBJECT 
        '------------------
        'Head Table
        '------------------
        ' here it is assumed that the specific is repeatable
        objNewTbodyTRElmnt = objSegmElmntColl(lngSrcLvl).appendChild(objNewTemplate.CreateElement("TR"))
        ' This is an attribute value template, so each row id is "_" plus the instance's skey; the
        ' row handlers receive the row through this.
        objNewTbodyTRElmnt.setAttribute("id", "_{@skey}")
        objNewTbodyTRElmnt.setAttribute("onmouseover", "ovrItm(this)")
        objNewTbodyTRElmnt.setAttribute("onmouseout", "outItm(this)")
        objNewTbodyTRElmnt.setAttribute("ondblclick", "dbcItm(this)")
        objNewTbodyTRElmnt.setAttribute("onclick", "cliItm(this)")

        'Go thorugh the specific nodes and get the parent segment element from text-head table and the source segment from it to:
        '        -Process the header table and calculate the width of the tables
        '        -Add to the text body talbe
        '        -Create the transfer template for the column which depends om the source segment f-type, d-type
        objCrrntSpecNodes = objSpecNdElement.selectNodes("descendant-or-self::element[@specific-num='" & strSpecNodeNum & "']")
        For Each objCrrntSpecNode In objCrrntSpecNodes
            'Get the SOURCE SEGMENT ELEMENT OBJECT TO ADD TO THE NEW xslt
            objCrrntSrcNode = objCrrntSpecNode.selectSingleNode(objCrrntSpecNode.getAttribute("xsource-way"))

            '------------------------------
            'Head table's header with Label
            '------------------------------
            bytWidth = RpTransfer.rXdU.GetColWidthByFType(objCrrntSpecNode.getAttribute("f-type"))
            ' The body table width is the sum of the column widths. For example, columns of 80 and
            ' 120 give a body of 200 and a head of 215.
            bytTotTbodyWidth += bytWidth
            strAlign = RpTransfer.rXdU.GetAlignByDType(objCrrntSrcNode.getAttribute("d-type"))

            objNewTbodyTDElmnt = objNewTheadTRElmnt.appendChild(objNewTemplate.CreateElement("TD"))

            ' Sorting is keyed by "E" plus the id of the source node, not of the specific node.
            objNewTbodyTDElmnt.setAttribute("onclick", "parent.sortBy('E" & objCrrntSrcNode.getAttribute("id") & "')")
            objNewTbodyTDElmnt.setAttribute("align", "center")
            objNewTbodyTDElmnt.setAttribute("width", CStr(bytWidth))
            objNewTbodyTDElmnt.setAttribute("class", "tableHead")
            objNewTbodyTDElmnt.setAttribute("title", RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 4, 1, True, "", False) &
                                                          objCrrntSrcNode.getAttribute("label") &
                                                          RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 4, 2, True, "", False) &
                                                          RpTransfer.rpU.GetAttribute(objCrrntSrcNode.parentNode, "label") &
                                                          RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 4, 3, True, "", False))
            objNewTbodyTDElmnt.text = CType(objCrrntSpecNode.getAttribute("label"), String)

            '--------------------------------
            'Body table 1-n segments
            '--------------------------------
            objNewTbodyTDElmnt = objNewTbodyTRElmnt.appendChild(objNewTemplate.CreateElement("TD"))
            objNewTbodyTDElmnt.setAttribute("align", strAlign)
            'create the child object only if it belongs from the source
            objNewConverterElmnt = RpTransfer.rpU.InsertElm(objNewTbodyTDElmnt, "div", False, Nothing, "", False)
            objNewConverterElmnt.setAttribute("class", "prevVal")
            ' The div gets the same width as the header cell so that body and header columns line
            ' up.
            objNewConverterElmnt.setAttribute("style", "width:" & CStr(bytWidth) & "px;")
            strRelSegmPath = RpTransfer.rpU.GetRelRefBetweenGnrl("/" & arrRelSegmPath(lngSrcLvl),
                                                                 "/" & strDocName &
                                        "/" & RpTransfer.rpU.SubstrAfter(RpTransfer.rXdU.ConvertXDSPathToReference(objCrrntSpecNode.getAttribute("xsource-way")),
                                                                         "/content/"))
            strCurrXslt = objCrrntSrcNode.getAttribute("xslt")
            'CREATE TEXT COLUMN CALLTEMPLATES
            RpTransfer.rpU.InsertXSLCallTemplate(objNewConverterElmnt, strCurrXslt, "value", strRelSegmPath, "", "", False, False, False)

            ' The list keeps a leading comma before each name so that a name is added once. Split
            ' then gives an empty element 0.
            If InStr(1, arrXslts & ",", "," & strCurrXslt & ",") = 0 Then
                arrXslts = arrXslts & "," & strCurrXslt
            End If
        Next

        ' This extra 15px header cell has no body counterpart, so the head table is made 15 wider
        ' than the body table.
        objNewTbodyTDElmnt = objNewTheadTRElmnt.appendChild(objNewTemplate.CreateElement("TD"))
        objNewTbodyTDElmnt.setAttribute("width", "15px")

        'ADD THE USED TEXT XSLTS TO THE WORK TBODY DEFINED BY calling process
        arrXsltNames = Split(arrXslts, ",")
        ' Starts at 1 to skip the empty element 0. With no columns, UBound is 0 and nothing is
        ' copied.
        For i = 1 To UBound(arrXsltNames)
            RpTransfer.rpU.CopyXslTemp(objWorkTableBodyDOM.DOM, objNewTemplate.DOM, arrXsltNames(i))
        Next

        'Create the actual table-head and table-body
        RpTransfer.rpU.SetAttribute(objNewTemplate.SelectSingleNode("//TABLE[@id='headTable']"),
                                    "width", CStr(bytTotTbodyWidth + 15), "")
        RpTransfer.rpU.SetAttribute(objNewTemplate.SelectSingleNode("//TABLE[@id='bodyTable']"),
                                    "width", CStr(bytTotTbodyWidth), "")

        '----------------------------------------------
        'To save whatever the document already saved???
        '----------------------------------------------
        If Not objNewTemplate.Save("", "", "", 0, "", False) Then GoTo ExitWithError

        ' True is returned only after the save succeeds. Every failure jumps to ExitWithError
        ' while the result is still False.
        CreateMultiSpecNdXSLT = True

        ' Keeps the success path from falling into the error handler.
        Exit Function
ExitWithError:
        ' Error details come from the template object, both when creation fails and when saving
        ' fails.
        mobjError.AdoptContent(objNewTemplate.RpError)
        Exit Function
    End Function

    ''' <summary>
    ''' Creates the transfer template for a segment (alone or in table)
    ''' called from the template for a specific node and for each segment
    ''' </summary>
    ''' <param name="objSegmElement">Segm node to be created</param>
    ''' <param name="objTempParentElement">Parent node that will be the parent of the created one</param>
    ''' <param name="strSelNodeNum">Specific nodes number</param>
    ''' <param name="objNewTemplate">XSLT template being created</param>
    ''' <param name="strTmpRef">Source ref of the parent node</param>
    Private Sub CrTrasfTempForSegment(ByRef objSegmElement As MSXML2.IXMLDOMElement,
                                          ByRef objTempParentElement As MSXML2.IXMLDOMElement,
                                          ByRef strSelNodeNum As String,
                                          ByRef objNewTemplate As CdatXML,
                                          Optional strTmpRef As String = "")

        Dim strDocRef As String
        Dim strXSourceWay As String
        Dim strDfltVal As String
        Dim strDefltByAttr As String
        Dim bolNotSpecificNode As Boolean
        Dim objRepeatSegm As MSXML2.IXMLDOMElement
        Dim objChildNodes As MSXML2.IXMLDOMNodeList
        Dim objSubElement As MSXML2.IXMLDOMElement
        Dim objChildElement As MSXML2.IXMLDOMElement
        Dim slctdInxFLnkNode As MSXML2.IXMLDOMElement

        Dim objNewTBodyConverter As MSXML2.IXMLDOMElement


        ' Close the nextNode element match template
        '------------------------------------------

        '*****************************************************
        'Creates the template called from the parent calle or
        ' the elemnt node if not part of a segment
        '******************************************************

        'Creates a flag to know of the segment is the specific node or not
        '****************-----*****************
        If objSegmElement.getAttributeNode("select-num") Is Nothing Then
            ' The node counts as specific only when its select-num equals strSelNodeNum.
            bolNotSpecificNode = True
        Else
            If objSegmElement.getAttribute("select-num") <> strSelNodeNum Then
                bolNotSpecificNode = True
            End If
        End If

        '**************************************
        'Creates (or not) the related segment for a repeatable given segment
        '*****************************************
        If RpTransfer.rpU.GetAttribute(objSegmElement, "repeat") = "depend" Then
            objRepeatSegm = RpTransfer.rXdU.GetSourceRepeatSegm(objSegmElement, False)
            strDocRef = RpTransfer.rXdU.GetSegmentReferenceInDocument(objRepeatSegm)
            If strTmpRef <> "" Then
                objNewTBodyConverter = RpTransfer.rpU.InsertXSLForEach(objTempParentElement,
                                                                       RpTransfer.rpU.GetRelRefBetweenGnrl(strTmpRef, strDocRef), False)
            Else
                objNewTBodyConverter = RpTransfer.rpU.InsertXSLForEach(objTempParentElement, "." & strDocRef, False)
            End If

            objNewTBodyConverter = RpTransfer.rpU.InsertElm(objNewTBodyConverter, objSegmElement.getAttribute("name"), False, Nothing, "", False)
            ' strTmpRef is passed by value, so the new reference reaches only the children visited
            ' through recursion from this call.
            strTmpRef = strDocRef
        Else 'if the segment repeats, only creates the instace if it is required to be exported
            objNewTBodyConverter = RpTransfer.rpU.InsertElm(objTempParentElement, objSegmElement.getAttribute("name"), False, Nothing, "", False)
        End If

        ' Not repeat if not specific node and not segment structure deal then
        If objSegmElement.getAttribute("repeat") <> "none" Then
            'Search the copied element
            objChildElement = objNewTemplate.DocumentElement.firstChild.selectSingleNode("." & RpTransfer.rXdU.GetSegmentReferenceInDocument(objSegmElement))
            ' Any error while copying skey, such as no copied element being found, is ignored and
            ' leaves skey unset.
            On Error Resume Next
            'IF IT HAS, CHECK IF THE ELEMENT REPEATS
            '***********************
            objNewTBodyConverter.setAttribute("skey", objChildElement.getAttribute("skey") +
                  IIf(RpTransfer.rpU.GetAttribute(objSegmElement, "repeat") = "depend", "#{@skey}", ""))
            On Error GoTo 0
        End If

        ' An area recurses into its area and element children in document order and nests their
        ' output under this element.
        If objSegmElement.nodeName = "area" Then
            'Deals with the members including only repetitive and get the value and attributes from the lowest level
            '***************-2016-01-15*****************
            objChildNodes = objSegmElement.selectNodes("./*[name()='area' or name()='element']")
            For Each objSubElement In objChildNodes
                CrTrasfTempForSegment(objSubElement,
                                        objNewTBodyConverter,
                                        strSelNodeNum, objNewTemplate,
                                        strTmpRef)
            Next
        Else
            If bolNotSpecificNode Then
                strDfltVal = RpTransfer.rpU.GetAttribute(objSegmElement, "initial")
                ' Only the first four characters of d-type are compared, and Option Compare Text
                ' makes the match case-insensitive. For these types, a literal "null" default
                ' becomes empty.
                Select Case Left(objSegmElement.getAttribute("d-type"), 4)
                    Case "date", "time", "date-time", "numb", "curr"
                        If strDfltVal = "null" Then
                            strDfltVal = ""
                        End If
                End Select
                objNewTBodyConverter.text = strDfltVal
                If RpTransfer.rpU.SubstrBefore(RpTransfer.rpU.GetAttribute(objSegmElement,
                                                                           "source"), ":") = "count" Then
                    objNewTBodyConverter.setAttribute("manual", "true")
                End If
            Else
                strXSourceWay = objSegmElement.getAttribute("xsource-way")
                strDocRef = RpTransfer.rXdU.ConvertXDSPathToReference("/" &
                                   RpTransfer.rpU.SubstrAfter(strXSourceWay, "/content/"))
                If strTmpRef <> "" Then
                    strDocRef = RpTransfer.rpU.GetRelRefBetweenGnrl(strTmpRef, strDocRef)
                Else
                    strDocRef = "." & strDocRef
                End If
                ' "[1]" keeps only the first matching source node.
                RpTransfer.rpU.InsertXSLValueOf(objNewTBodyConverter,
                                    RpTransfer.rXdU.SetSKeyConditionByXSourceWay(objSegmElement, strXSourceWay, strDocRef, "", "skey") & "[1]", False)
                ' Index 0 is the text before the first colon, so "foreign:x" gives "foreign".
                ' Appending "::" keeps a value with no colon whole.
                Select Case Split(RpTransfer.rpU.GetAttribute(objSegmElement, "source") & "::", ":")(0)
                    Case "initial" 'Because the template has to change the no specific node
                        objNewTBodyConverter.setAttribute("C-{@dkey}", "false") 'Still being used for checkboxes
                        objNewTBodyConverter.setAttribute("changed", "true")
                        objNewTBodyConverter.setAttribute("changcnt", "1")
                    Case "foreign"
                        objNewTBodyConverter.setAttribute("fg", "CHtrue")
                End Select
            End If
        End If

        If objSegmElement.getAttributeNode("select-node") IsNot Nothing Then
            strDefltByAttr = objSegmElement.getAttribute("select-node")
            'At least the new dkey comes from the specific node or the new key was not locked
            '--------------------------------------------------------------------------------
            If RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(objSegmElement.selectSingleNode("ancestor::content[1]//*[@select-num=" &
                                           strSelNodeNum & "]"),
                                                                        "source-behaviour"), "new-source", False) = "always" Then
                bolNotSpecificNode = True
            End If
            ' With "both", the fdk block and the fsk block both run.
            If strDefltByAttr = "select" Or strDefltByAttr = "both" Then
                If objSegmElement.getAttribute("select-num") = strSelNodeNum Then
                    objNewTBodyConverter.setAttribute("fdk", IIf(bolNotSpecificNode, "#0", "{@dkey}"))
                    objNewTBodyConverter.setAttribute("change-key", "true")
                    If RpTransfer.rpU.GetAttribute(objNewTBodyConverter, "skey") <> "" Then
                        ' The composite skey replaces the skey only when the skey step above
                        ' already gave this element one.
                        objNewTBodyConverter.setAttribute("skey", "#0{$msCnt}00{@dkey}0{position()}")
                    End If
                Else
                    'IF IT HAS, CHECK IF THE ELEMENT REPEATS
                    '***********************
                    If objChildElement Is Nothing Then
                        ' objChildElement is still Nothing when repeat was "none", so the copied
                        ' element is looked up here.
                        objChildElement = objNewTemplate.DocumentElement.firstChild.selectSingleNode("." & RpTransfer.rXdU.GetSegmentReferenceInDocument(objSegmElement))
                    End If
                    objNewTBodyConverter.setAttribute("fdk", objChildElement.getAttribute("fdk"))
                    objNewTBodyConverter.setAttribute("change-key", "true")
                End If
            End If
            If strDefltByAttr = "specify" Or strDefltByAttr = "both" Then
                If objSegmElement.getAttribute("select-num") = strSelNodeNum Then
                    'Get the first segment or element copiedfrom the link
                    slctdInxFLnkNode = objSegmElement.selectSingleNode(objSegmElement.getAttribute("xsource-way"))
                    'Search the first non repeatable node
                    Do While slctdInxFLnkNode.getAttribute("repeat") = "none"
                        slctdInxFLnkNode = slctdInxFLnkNode.parentNode
                    Loop
                    objNewTBodyConverter.setAttribute("fsk", "{." & RpTransfer.rXdU.GetSegmentReferenceInDocument(slctdInxFLnkNode) &
                          "[@skey=$skey or $skey='']" &
                          "[1]/@skey}")
                    objNewTBodyConverter.setAttribute("change-key", "true")
                Else
                    'IF IT HAS, CHECK IF THE ELEMENT REPEATS
                    '***********************
                    If objChildElement Is Nothing Then
                        objChildElement = objNewTemplate.DocumentElement.firstChild.selectSingleNode("." & RpTransfer.rXdU.GetSegmentReferenceInDocument(objSegmElement))
                    End If
                    objNewTBodyConverter.setAttribute("fsk", objChildElement.getAttribute("fsk"))
                    objNewTBodyConverter.setAttribute("change-key", "true")
                End If

            End If
        End If

    End Sub
End Class
