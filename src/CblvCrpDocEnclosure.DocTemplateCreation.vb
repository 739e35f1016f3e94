' Generates and saves the set of XML, XSLT and XSD documents that belong to one document
' definition: action conditions, structure, recount, draft validation, preview, an optional
' schema, form definitions, and either view, pseudo or element-saving templates. Each generated
' object is first obtained through SetAsNew with a template name, the role subfolder and the
' document name, and its marker attributes are rewritten to the document name. Each content area
' of the definition is then wrapped in a CblvCrpXDSSegment, whose ReflectIn* methods append to
' insertion elements shared across all areas, while a running key counter is carried from one area
' to the next. Saving starts only after every area has been reflected, followed by the follow-on
' builders. Failures jump to labelled handlers that adopt the failing object's error or build a
' generic one.
Option Compare Text

Partial Friend Class CblvCrpDocEnclosure


    ''' <summary>
    ''' Reports failure only through mobjError, so callers must inspect it afterwards. blnAdminRole
    ''' affects nothing except whether CreateDuplicityReds runs at the end; strRoleFolder is also
    ''' handed to the later duplicity and recount builders.
    ''' </summary>
    Public Sub CreateDocTemplates(ByRef strRoleFolder As String, Optional ByRef blnAdminRole As Boolean = False)

        Dim elmRootSeg As MSXML2.IXMLDOMElement = Nothing, elmSegA As MSXML2.IXMLDOMElement, elmSegB As MSXML2.IXMLDOMElement
        Dim tpXSDSeg As CblvCrpXDSSegment
        Dim elmStructTemp As MSXML2.IXMLDOMElement = Nothing
        Dim elmViewTemp As MSXML2.IXMLDOMElement = Nothing
        Dim elmPseudoTemp As MSXML2.IXMLDOMElement = Nothing
        Dim elmPseudoLoop As MSXML2.IXMLDOMElement = Nothing
        Dim elmSaveElmTemp As MSXML2.IXMLDOMElement = Nothing
        Dim elmDocOfSaveElms As MSXML2.IXMLDOMElement = Nothing
        Dim elmDocOfSaveElmsForeach As MSXML2.IXMLDOMElement = Nothing
        Dim elmMainDefDoc As MSXML2.IXMLDOMElement = Nothing, elmDocChild As MSXML2.IXMLDOMElement
        Dim objBrimeriaFormDocPreviewLangs() As MSXML2.IXMLDOMElement = Nothing
        Dim objDocStruct As New CdatXML, objDocPreview As New CdatXML, objDocValidateDraft As New CdatXML
        Dim objBrimeriaFormDocPreview As New CdatXML, objDocViewTemp As CdatXML = Nothing, objDocSchema As New CdatXML
        Dim objDocActionCxs As New CdatXML, objDocContdRecnt As New CdatXML
        Dim objDocFormDocPreviewLangs() As CdatXML = {}
        Dim objPseudoTemp As CdatXML = Nothing, objDataSaveTemp As CdatXML = Nothing
        Dim nodSegParent As MSXML2.IXMLDOMNode = Nothing
        Dim elmBrimeriaFormDocPreviewTemp As MSXML2.IXMLDOMElement = Nothing, objXsdSchema As CblvXsdSchema, strXPointer As String
        Dim strViewOfDoc As String = Me.ViewOf, bytI As Short, bytSkey As Short, strSqlParams As String, strSqlParts() As String, strError As String
        Dim blnViewOfDoc As Boolean, blnPseudoOfDoc As Boolean, strRoleSubFolderName As String
        ' The view flag is tested before the pseudo flag further down, so a definition with both
        ' ViewOf and Pseudo set gets only the view templates.
        blnViewOfDoc = (strViewOfDoc <> "")
        blnPseudoOfDoc = (Me.Pseudo <> "")
        strRoleSubFolderName = strRoleFolder & "\" & Me.Name
        mstrRoleFolder = strRoleFolder
        ' Keeps the second element of the array returned by rpU.RemoveFileName; every SetAsNew
        ' below and the schema protocol builder write to this subfolder.
        Me.mstrRoleSubFld = rpU.RemoveFileName(strRoleFolder, False)(1)

        With objDocActionCxs 'Document actions conditions
            ' A False result jumps to L12, which reads objDocActionCxs's own error before any file
            ' is saved.
            If .SetAsNew("doc-new", Me.mstrRoleSubFld, Me.Name, 0, "", False) Then
                ' Segments later receive DocumentElement.firstChild of this object, so this
                ' element must remain the first child of the document element.
                elmDocChild = .InsertFirstDocElmChild(Me.Name)
                With elmDocChild

                    .setAttribute("dkey", "#1000")
                    .setAttribute("app-name", Me.AppName)
                    .setAttribute("app-type", Me.AppType)
                    .setAttribute("app-type-fld", Me.AppTypeFolder)
                    .setAttribute("application-version", rpSettings.ConfigVer.WholeVersCode)
                    ' The time-recount references come from GetTimeRecountRefs and are stored on
                    ' the same document element that the segments fill.
                    rpU.SetFullAttribute(elmDocChild, "time-recount", Me.GetTimeRecountRefs(), False, False, 0)

                End With
            Else
                GoTo L12
            End If
        End With
        With objDocStruct 'Document structure----Begin of doc-structure-----------------------
            .SetAsNew("doc-structure", Me.mstrRoleSubFld, Me.Name, 0, "", False)
            ' document-set becomes the root and the element named after the document its first
            ' child; the area loop passes that first child, and AppendFormOutputProcess receives
            ' the root.
            .InsertDocumentElement("document-set", "")
            elmDocChild = .InsertFirstDocElmChild(Me.Name)
        End With
        With elmDocChild
            .setAttribute("v-of", Me.ViewOf)
            .setAttribute("pseudo", Me.Pseudo)
            .setAttribute("app-type", Me.AppType)
            .setAttribute("app-type-fld", Me.AppTypeFolder)
            .setAttribute("lbl-conv", IIf(Me.HasLblCoversion, "true", "false"))
            ' Wraps each language code in parentheses, e.g. {"en","de"} gives "(en)(de)"; an empty
            ' language array gives "()".
            .setAttribute("lang-codes", "(" & Join(Me.GetDocLangs(), ")(") & ")")

            ' For a view document the table is the short name of the viewed document, looked up in
            ' the definition; otherwise it is this document's own Short_Renamed.
            .setAttribute("db-tab", IIf(blnViewOfDoc, rXdU.GetDocShortByName(strViewOfDoc, Me.mobjDocDefElement), Me.Short_Renamed))
            .setAttribute("type-id", CStr(Me.TypeId))
            .setAttribute("x-id", CStr(Me.Id))
            Me.SetStructActTriggers(elmDocChild)
        End With
        ' When form output is switched off, elmBrimeriaFormDocPreviewTemp stays Nothing and is
        ' passed unchanged to every ReflectInTemplate call and to AppendFormOutputProcess.
        If Not Me.SchemasBrimeriaFormOff Then

            elmBrimeriaFormDocPreviewTemp = EstablishBrimeriaDocFormDef(objBrimeriaFormDocPreview)
            If elmBrimeriaFormDocPreviewTemp Is Nothing Then GoTo L17
        End If
        If Not Me.SchemasBrimeriaFormLangOff Then
            ' Returns one element per language and fills objDocFormDocPreviewLangs with the
            ' matching objects, which are saved later; a Nothing result jumps to the same L17
            ' handler as the form definition.
            objBrimeriaFormDocPreviewLangs = EstablishBrimeriaDocLangDefs(objDocFormDocPreviewLangs)
            If objBrimeriaFormDocPreviewLangs Is Nothing Then GoTo L17
        End If
        With objDocContdRecnt 'Double recount do not occur----Begin of doc-as-new-----------------------
            If .SetAsNew("doc-as-new", Me.mstrRoleSubFld, Me.Name, 0, "", False) Then 'Begin of objDocContdRecnt
                ' Attributes holding the literal match values are rewritten to absolute paths,
                ' e.g. for a document named Invoice: "/document-set/Invoice" and
                ' "/response/document-set/Invoice".
                .SelectSingleNode("/*/*/@match[.='docset-docname']").text = "/document-set/" & Me.Name
                .SelectSingleNode("/*/*/@match[.='resp-docset-docname']").text = "/response/document-set/" & Me.Name
                ' Every select attribute anywhere below the root whose value is exactly 'docname'
                ' becomes the document name.
                For Each nodSegParent In .SelectNodes("/*//@select[.='docname']")
                    nodSegParent.text = Me.Name
                Next
                ' elmRootSeg is the recount insertion point; ReflectInTemplate receives it and
                ' adds each area's recount content beneath it.
                elmRootSeg = rpU.InsertElm(.SelectSingleNode("/*/*[@name='mainTemp']"), Me.Name, False, Nothing, "", False)
                elmRootSeg.setAttribute("dkey", "#001")
            Else : GoTo L13       'End of objDocContdRecnt
            End If
        End With
        With objDocValidateDraft 'Document validation----Begin of objDocValidateDraft
            If .SetAsNew("doc-validt-draft", Me.mstrRoleSubFld, Me.Name, 0, "", False) Then
                ' Unlike the recount template, the match here is relative: "document-set/"
                ' followed by the name, with no leading slash.
                .SelectSingleNode("/*/*/@match[.='docset-docname']").text = "document-set/" & Me.Name
                ' elmSegB is the validation insertion point handed to ReflectInTemplate for every
                ' area.
                elmSegB = rpU.InsertElm(.SelectSingleNode("/*/*[@name='mainTemp']"), Me.Name, False, Nothing, "", False)
                elmSegB.setAttribute("dkey", "#1")
                ' xsl:copy-of with select "@*" copies all attributes of the current source element
                ' onto the generated document element.
                rpU.InsertElm(elmSegB, "xsl:copy-of", False, Nothing, "", False).setAttribute("select", "@*")
                ' The renaming must come after the insertion above, because that lookup searches
                ' for the name 'mainTemp' that this loop removes.
                For Each nodSegParent In .SelectNodes("/*//@name[.='mainTemp']")
                    nodSegParent.text = "mainTemp_" & Me.Name
                Next
            Else : GoTo L14
            End If
        End With
        With objDocPreview 'Document preview----Begin of objDocPreview----------------------------
            If .SetAsNew("doc-print-temp", Me.mstrRoleSubFld, Me.Name, 0, "", False) Then

                ' Replaces the marker inside any attribute value, case-insensitively, so one
                ' attribute can hold it embedded in longer text.
                For Each nodSegParent In .SelectNodes("//@*[contains(.,'insert-doc-name')]")
                    nodSegParent.text = Replace(nodSegParent.text, "insert-doc-name", Me.Name, , , CompareMethod.Text)
                Next
                ' The value is written as a quoted XPath string literal: the viewed document's
                ' name for a view, otherwise this document's name.
                rpU.SetAttribute(.SelectSingleNode("/*/*[@name='dbType']"), "select", "'" & IIf(ViewOf = "", Name, ViewOf) & "'", "")
                ' Appending "//" before splitting on "/" guarantees a third item: "a/b/c" gives
                ' "c", while an empty path gives "//" and an empty string at index 2.
                rpU.SetAttribute(.SelectSingleNode("/*/*[(local-name()='variable' or local-name()='param') and @name='arrayId']"), "select", Split(rpU.GetChildAttrText(Me.mobjDocDefElement, "content/area[@name='x_common']/area[@name='addition']", "psk-dad-path") & "//", "/", , CompareMethod.Text)(2), "0")
                If Me.Color <> "" Then
                    rpU.SetAttribute(.SelectSingleNode("/*/*[@name='docColor']"), "select", "'" & Me.Color & "'", "")
                End If
                elmMainDefDoc = Me.mobjDocDefElement
                ' For a view, the lookup below reads the reference field id from the viewed
                ' document's definition rather than from this one.
                If ViewOf <> "" Then elmMainDefDoc = Me.mobjDocDefElement.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & ViewOf & "']")
                rpU.SetAttribute(.SelectSingleNode("/*/*[(local-name()='variable' or local-name()='param') and @name='fieldId']"), "select", rpU.GetChildAttrText(elmMainDefDoc, "content/area[@name='x_common']/area[@name='addition']/*[@name='reference']", "id"), "0")
                ' Single quotes become ´ so the label can sit inside a single-quoted XPath
                ' literal, e.g. O'Brien becomes 'O´Brien'.
                rpU.SetAttribute(.SelectSingleNode("/*/*[(local-name()='variable' or local-name()='param') and @name='defLbl']"), "select", "'" & Replace(Me.Label, "'", "´", , , CompareMethod.Text) & "'", "")
                ' A tool restriction containing "(o)", in any letter case, switches the openAttach
                ' variable to false().
                If InStr(1, Me.GetToolRestrict(Nothing), "(o)", CompareMethod.Text) > 0 Then rpU.SetChildNdAttr(objDocPreview.DocumentElement, "*[(local-name()='variable' or local-name()='param') and @name='openAttach']", "select", "false()", False)
                ' The attribute holds semicolon-separated id:flag pairs; e.g.
                ' "notes:true;sign:false" removes the element with id gendoc_notes and keeps
                ' gendoc_sign.
                strSqlParams = rpU.GetAttribute(Me.mobjDocDefElement.selectSingleNode("print-temps/print-temp[@xcommons-hiding[.!=''] and @temp-type='generated']"), "xcommons-hiding")
                If strSqlParams <> "" Then
                    strSqlParts = Split(strSqlParams, ";")
                    For bytI = 0 To UBound(strSqlParts)
                        elmSegA = objDocPreview.SelectSingleNode("/*//*[@id='gendoc_" & rpU.SubstrBefore(strSqlParts(bytI), ":") & "']")
                        ' Because of Option Compare Text, a flag of "TRUE" also counts as true.
                        If (elmSegA IsNot Nothing) And rpU.SubstrAfter(strSqlParts(bytI), ":") = "true" Then
                            elmSegA.parentNode.removeChild(elmSegA)
                        End If
                    Next
                End If
                ' elmSegA becomes the preview insertion point (the DIV of the template that has a
                ' match attribute); segments add to it, and the attachments call is appended after
                ' all areas.
                elmSegA = objDocPreview.SelectSingleNode("/*/*[@match]/DIV")
            Else : GoTo L15
            End If
        End With 'objDocPreview----End of objDocPreview--------------------------------------------------------------------------------------
        ' The schema is built when either XSD output or the protocol is wanted, but it is saved as
        ' a file only when XSD output is on; the protocol builder reads the in-memory object.
        If Not Me.SchemasXsdOff Or Me.SchemasProtocolOn Then
            With objDocSchema
                'Begin of objDocSchema-----------------------
                If .SetAsNew("doc-schema", Me.mstrRoleSubFld, Me.Name, 0, "", False) Then
                    .DocumentElement.setAttribute("xmlns", rpSettings.AppSettings.BasicCustomerWebURI)
                    .DocumentElement.setAttribute("targetNamespace", rpSettings.AppSettings.BasicCustomerWebURI)
                    .DocumentElement.setAttribute("creation-type", Me.SchemasXsdTypeCreation)
                    ' Nests element, complexType and sequence under the root; elmStructTemp is the
                    ' sequence that every ReflectInTemplate call extends, and it stays Nothing
                    ' when no schema is built.
                    elmStructTemp = rpU.InsertXSDSequence(rpU.InsertXSDComplexType(rpU.InsertXSDElement(.DocumentElement, Me.Name, "", "", "", "", False), "", False, False), "", "", False)
                    ' Only the "complete" and "key-meta" creation types add a dkey attribute of
                    ' type pkey, placed on the complexType (the sequence's parent); other types
                    ' get no key attribute.
                    Select Case Me.SchemasXsdTypeCreation
                        Case "complete", "key-meta"
                            rpU.InsertXSDAttribute(elmStructTemp.parentNode, "dkey", "pkey", "", "", "", False)
                    End Select
                Else : GoTo L19       'End of objDocSchema
                End If
            End With     'objDocSchema
        End If
        ' In this branch objPseudoTemp holds the save-view template, so both L21 and L23 read
        ' objPseudoTemp's error.
        If blnViewOfDoc Then
            objDocViewTemp = New CdatXML
            objPseudoTemp = New CdatXML

            'Begin of objDocViewTemp-------Begin of objDocViewTemp------Begin of objDocViewTemp------------
            With objDocViewTemp    'Begin of doc-load-view
                If .SetAsNew("doc-load-view", Me.mstrRoleSubFld, Me.Name, 0, "", False) Then
                    With objPseudoTemp 'Begin of doc-save-view
                        If .SetAsNew("doc-save-view", Me.mstrRoleSubFld, Me.Name, 0, "", False) Then
                            For Each nodSegParent In objDocViewTemp.SelectNodes("/*//@select[.='docname']")
                                nodSegParent.text = strViewOfDoc
                            Next
                            ' The call-template has to be inserted while the match still reads
                            ' 'docset-docname'; the next line renames that match, after which this
                            ' lookup would fail.
                            rpU.InsertXSLCallTemplate(objDocViewTemp.SelectSingleNode("/*/*[@match='docset-docname']"), "load-" & Me.Name, "", "", "", "", False, False, False)
                            objDocViewTemp.SelectSingleNode("/*/*/@match[.='docset-docname']").text = "document-set/" & strViewOfDoc
                            elmViewTemp = rpU.InsertElm(objDocViewTemp.DocumentElement, "xsl:template", False, Nothing, "", False)
                            ' "{@dkey}" is an attribute value template, so the output element
                            ' copies dkey from the current source node.
                            rpU.InsertElm(elmViewTemp, Me.Name, False, Nothing, "", False).setAttribute("dkey", "{@dkey}")
                            ' The view area loop later finds the inner element by this template
                            ' name, "load-" plus the document name.
                            elmViewTemp.setAttribute("name", "load-" & Me.Name)
                            For Each nodSegParent In objPseudoTemp.SelectNodes("/*//@select[.='docname']")
                                nodSegParent.text = Me.Name
                            Next
                            ' The second view loop later finds this element by a match equal to
                            ' the document name and mode 'root', so the match is renamed right
                            ' after the insertion.
                            rpU.InsertElm(objPseudoTemp.SelectSingleNode("/*/*[@match='docname']"), strViewOfDoc, False, Nothing, "", False).setAttribute("dkey", "{@dkey}")
                            rpU.SetChildNdAttr(objPseudoTemp.DocumentElement, "*[@match[.='docname']]", "match", Me.Name, True)
                            ' elmMainDefDoc now holds the viewed document's definition; both view
                            ' loops below use it.
                            elmMainDefDoc = DirectCast(mobjDocDefElement.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strViewOfDoc & "']"), MSXML2.IXMLDOMElement)
                        Else : GoTo L21   'End of doc-save-view
                        End If
                    End With
                Else : GoTo L20        'End objDocViewTemp
                End If
            End With               'End of doc-load-view------End of doc-load-view-------------------------------------------------------------
        ElseIf blnPseudoOfDoc Then
            objPseudoTemp = New CdatXML
            objDataSaveTemp = New CdatXML
            With objPseudoTemp 'Begin of objPseudoTemp
                If .SetAsNew("doc-load-pseudo", Me.mstrRoleSubFld, Me.Name, 0, "", False) Then
                    ' Each of these four rewrites turns a generic selector into a type-qualified
                    ' one, e.g. document[@type='Invoice']; a False result from SetAttribute aborts
                    ' through L23.
                    If Not rpU.SetAttribute(objPseudoTemp.SelectSingleNode("/*/*[@match='/']/*[local-name()='apply-templates' and starts-with(@select,'document')]"), "select", "document[@type='" & Me.Name & "']", "") Then
                        GoTo L23
                    End If
                    If Not rpU.SetAttribute(objPseudoTemp.SelectSingleNode("/*/*[@match='/request']/request/*[local-name()='apply-templates' and starts-with(@select,'get-pseudo-document')]"), "select", "get-pseudo-document/document[@type='" & Me.Name & "']", "") Then
                        GoTo L23
                    End If
                    If Not rpU.SetAttribute(objPseudoTemp.SelectSingleNode("/*/*[@match='get-pseudo-document/document[@type]' and *[@name='makeQueries']]"), "match", "get-pseudo-document/document[@type='" & Me.Name & "']", "") Then
                        GoTo L23
                    End If
                    If Not rpU.SetAttribute(objPseudoTemp.SelectSingleNode("/*/*[@match='/document[@type]' and *[@name='makeQueries']]"), "match", "/document[@type='" & Me.Name & "']", "") Then
                        GoTo L23
                    End If
                    ' elmPseudoLoop is the sql-query element that receives the generated select
                    ' and every area's query content. The final pseudo loop reuses this variable
                    ' as its iterator once this value is no longer needed.
                    elmPseudoLoop = objPseudoTemp.SelectSingleNode("/*/*[@name='makeQueries']/sql-query")
                    ' Initial target for the query results; the final pseudo loop reassigns this
                    ' variable for each pseudo area.
                    elmDocOfSaveElmsForeach = rpU.InsertElm(objPseudoTemp.SelectSingleNode("/*/*[@match='sql-query-result']"), Me.Name, False, Nothing, "", False)
                    With objDataSaveTemp
                        If .SetAsNew("doc-save-pseudo", Me.mstrRoleSubFld, Me.Name, 0, "", False) Then
                            ' Every pseudo area found after the main area loop gets its own
                            ' for-each inserted under this save-document element.
                            elmSaveElmTemp = .DocumentElement.selectSingleNode("/*/*[@name='makeSaves']/save-document")
                            If Not rpU.SetAttribute(.DocumentElement.selectSingleNode("/*/*[@match='/']/*[@select='document-type']"), "select", Me.Name, "") Then
                                GoTo L24
                            End If
                            If Not rpU.SetAttribute(.SelectSingleNode("/*/*[@match = 'save-pseudo-document']/*[@select='document-type']"), "select", Me.Name, "") Then
                                GoTo L24
                            End If
                            If Not rpU.SetAttribute(.SelectSingleNode("/*/*[@match = 'save-pseudo-document/document-type' and *[@name='makeSaves']]"), "match", "save-pseudo-document/" & Me.Name, "") Then
                                GoTo L24
                            End If
                            If Not rpU.SetAttribute(.SelectSingleNode("/*/*[@match = '/document-type' and *[@name='makeSaves']]"), "match", "/" & Me.Name, "") Then
                                GoTo L24
                            End If

                            ' Builds a SELECT in mixed text and XSL nodes from Pseudo, a semicolon
                            ' list of key:value pairs.
                            elmPseudoTemp = rpU.InsertElm(elmPseudoLoop, "select", False, Nothing, "", False)
                            elmPseudoTemp.setAttribute("type", "pseudo-params")
                            rpU.ApndTextNd(elmPseudoTemp, "SELECT ")
                            ' strSqlParams serves here as the separator: empty before the first
                            ' pair and ", " after it.
                            strSqlParams = ""
                            strSqlParts = Split(Me.Pseudo, ";")
                            For bytI = 0 To UBound(strSqlParts)
                                ' Compared case-insensitively because of Option Compare Text. E.g.
                                ' "of:Invoice;p:custId" yields SELECT 'Invoice' as 'xtype',
                                ' followed by ", ", a getParam call named 'pcustId', and as
                                ' 'custId'.
                                Select Case rpU.SubstrBefore(strSqlParts(bytI), ":")
                                    Case "of"
                                        rpU.ApndTextNd(elmPseudoTemp, strSqlParams & "'" & rpU.SubstrAfter(strSqlParts(bytI), ":") & "' as 'xtype'")
                                    Case Else
                                        If strSqlParams <> "" Then rpU.ApndTextNd(elmPseudoTemp, strSqlParams)
                                        ' Only the first character of the key is kept in the
                                        ' parameter name, so "param:x" and "p:x" both produce
                                        ' 'px'.
                                        rpU.InsertXSLCallTemplate(elmPseudoTemp, "getParam", "name", "'" & Left(strSqlParts(bytI), 1) & rpU.SubstrAfter(strSqlParts(bytI), ":") & "'", "", "", False, False, False)
                                        rpU.ApndTextNd(elmPseudoTemp, " as '" & rpU.SubstrAfter(strSqlParts(bytI), ":") & "'")
                                End Select
                                strSqlParams = ", "
                            Next
                        Else : GoTo L24
                        End If
                    End With
                Else : GoTo L23   'End of objPseudoTemp
                End If
            End With
        Else
            objDataSaveTemp = New CdatXML
            With objDataSaveTemp
                If .SetAsNew("doc-save-elems", Me.mstrRoleSubFld, Me.Name, 0, "", False) Then '-----------------------------------------------------
                    ' The element named after the document goes inside the for-each over
                    ' of-document. The next lines retarget that for-each to this document type and
                    ' give the element a dkey copied from the source.
                    elmDocOfSaveElms = rpU.InsertElm(.SelectSingleNode("/*/*[@match='/save-elements']/request/save-document/*[local-name()='for-each' and starts-with(@select,'of-document')]"), Me.Name, False, Nothing, "", False)
                    If Not rpU.SetAttribute(DirectCast(elmDocOfSaveElms.parentNode, MSXML2.IXMLDOMElement), "select", "of-document[@type='" & Me.Name & "']", "") Then GoTo L22
                    If Not rpU.SetAttribute(elmDocOfSaveElms, "dkey", "{@dkey}", "") Then GoTo L22
                Else : GoTo L22
                End If
            End With
        End If
        ' bytSkey is threaded through all areas: it is passed into each ReflectInTemplate call and
        ' replaced by ActualSkey afterwards, so keys continue from one area to the next.
        bytSkey = 0
        ' Only direct content/area children are taken, and any area with rep-meta or rep-view
        ' equal to 'true' is skipped.
        With Me.mobjDocDefElement.selectNodes("content/area[not(@rep-meta[.='true']) and not(@rep-view[.='true'])]")
            For bytI = 0 To .length - 1
                tpXSDSeg = New CblvCrpXDSSegment
                tpXSDSeg.SetContent(DirectCast(.item(bytI), MSXML2.IXMLDOMElement))
                With tpXSDSeg
                    ' All areas extend the same insertion elements; the flag after "/Name" is True
                    ' only for the first area.
                    Call .ReflectInTemplate(DirectCast(objDocActionCxs.DocumentElement.firstChild, MSXML2.IXMLDOMElement), DirectCast(objDocStruct.DocumentElement.firstChild, MSXML2.IXMLDOMElement), elmBrimeriaFormDocPreviewTemp, objBrimeriaFormDocPreviewLangs, elmSegA, elmRootSeg, elmSegB, bytSkey, "/" & Me.Name, False, IIf(bytI = 0, True, False), elmStructTemp, elmDocOfSaveElms)
                    ' Returning here happens before any Save call in this method, so none of this
                    ' run's documents is written.
                    If .RpError.Number <> 0 Then
                        Me.mobjError.AdoptContent(.RpError)     'Error bubling
                        Exit Sub
                    End If
                    If blnViewOfDoc Then
                        ' For a view, each area of this document is also reflected into the load
                        ' template's inner element, against the viewed document's definition.
                        Call .ReflectInViewTmp(DirectCast(objDocViewTemp.SelectSingleNode("/*/*[@name='load-" & Me.Name & "']/" & Me.Name), MSXML2.IXMLDOMElement), elmMainDefDoc, strViewOfDoc, "/document-set/" & strViewOfDoc, False, "", Nothing)
                        If .RpError.Number <> 0 Then
                            Me.mobjError.AdoptContent(.RpError)     'Error bubling
                            Exit Sub
                        End If
                    End If
                    If blnPseudoOfDoc Then
                        ' For a pseudo document, each area adds to the query and to the
                        ' query-result element created earlier.
                        Call .ReflectInPseudoTmp(elmPseudoLoop, elmDocOfSaveElmsForeach, "", "", False, Nothing, "", "")
                        If .RpError.Number <> 0 Then
                            Me.mobjError.AdoptContent(.RpError)     'Error bubling
                            Exit Sub
                        End If
                    End If
                    bytSkey = .ActualSkey
                End With
            Next
        End With

        ' Appended after the area loop so the attachments call comes after all area content in the
        ' preview DIV.
        rpU.InsertXSLCallTemplate(elmSegA, "attachments", "sessionId", "$sessionId", "", "", False, False, False)
        If blnViewOfDoc Then
            ' Here the direction is reversed: areas of the viewed document are reflected into the
            ' save-view template, with this document's definition and True passed.
            With elmMainDefDoc.selectNodes("content/area[not(@rep-meta[.='true']) and not(@rep-view[.='true'])]")
                For bytI = 0 To .length - 1
                    tpXSDSeg = New CblvCrpXDSSegment
                    tpXSDSeg.SetContent(DirectCast(.item(bytI), MSXML2.IXMLDOMElement))
                    With tpXSDSeg
                        Call .ReflectInViewTmp(DirectCast(objPseudoTemp.SelectSingleNode("/*/*[@match='" & Me.Name & "' and @mode='root']/" & strViewOfDoc), MSXML2.IXMLDOMElement), Me.mobjDocDefElement, Me.Name, "/document-set/" & Me.Name, True, "", Nothing)
                        If .RpError.Number <> 0 Then
                            Me.mobjError.AdoptContent(.RpError)     'Error bubling
                            Exit Sub
                        End If
                    End With
                Next
            End With
        End If
        If blnPseudoOfDoc Then
            ' Selects areas or elements anywhere under content that have a pseudo-select-node
            ' child and a pseudo-area-no whose value matches the parent's, or whose parent has
            ' none.
            For Each elmPseudoLoop In Me.mobjDocDefElement.selectNodes("content//*[(name()='area' or name()='element') and pseudo-select-node and @pseudo-area-no and (@pseudo-area-no = ../@pseudo-area-no or not(../@pseudo-area-no))]")
                ' xpsource-way holds an XPath evaluated against the definition; entries whose path
                ' finds nothing are skipped.
                elmSegA = Me.mobjDocDefElement.selectSingleNode(rpU.GetAttribute(elmPseudoLoop, "xpsource-way"))
                If elmSegA IsNot Nothing Then
                    elmSegB = DirectCast(rXdU.GetOwnerDefNode(elmSegA, False), MSXML2.IXMLDOMElement)
                    strXPointer = rXdU.GetSegmentReferenceInDocument(elmPseudoLoop)
                    ' Mid drops the first character of the reference, making it relative to
                    ' save-document; only items where the item itself or a descendant is marked
                    ' changed, key-change or deleted are saved.
                    elmDocOfSaveElmsForeach = rpU.InsertXSLForEach(elmSaveElmTemp, Mid(strXPointer, 2) & "[descendant-or-self::*[@changed='true' or @key-change='true' or @deleted='true']]", False)
                    elmDocOfSaveElmsForeach = rpU.InsertElm(elmDocOfSaveElmsForeach, rpU.GetChildNdText(elmSegB, "name"), False, Nothing, "", False)
                    elmRootSeg = rpU.InsertXSLAttribute(elmDocOfSaveElmsForeach, "dkey", False)
                    ' A @pdk that is non-empty and does not start with '#' is used as the key;
                    ' otherwise the following branch outputs '#' plus the position, e.g. "#3" for
                    ' the third item.
                    elmRootSeg = rpU.InsertXSLChooseAndWhen(elmRootSeg, "@pdk[.!='' and not(starts-with(.,'#'))]", True, False, "", "")
                    rpU.InsertXSLValueOf(elmRootSeg, "@pdk", False)
                    rpU.InsertXSLValueOf(DirectCast(elmRootSeg.nextSibling, MSXML2.IXMLDOMElement), "concat('#', position())", False)
                    ' Unless repeat is "none", deleted items also output x_common/deleted with
                    ' changed="true" and the text true.
                    If rpU.GetAttribute(elmPseudoLoop, "repeat") <> "none" Then
                        elmStructTemp = rpU.InsertXSLIf(elmDocOfSaveElmsForeach, "@deleted[.='true']", False, Nothing)
                        elmStructTemp = rpU.InsertElm(rpU.InsertElm(elmStructTemp, "x_common", False, Nothing, "", False), "deleted", False, Nothing, "", False)
                        elmStructTemp.setAttribute("changed", "true")
                        elmStructTemp.text = "true"
                    End If
                    With elmSegB.selectNodes("content/area[not(@rep-meta[.='true']) and not(@rep-view[.='true'])]")
                        For bytI = 0 To .length - 1
                            tpXSDSeg = New CblvCrpXDSSegment
                            tpXSDSeg.SetContent(DirectCast(.item(bytI), MSXML2.IXMLDOMElement))
                            With tpXSDSeg
                                ' Each owner area is reflected with True, the pseudo item and its
                                ' document reference, into the per-item output element.
                                Call .ReflectInPseudoTmp(Nothing, elmDocOfSaveElmsForeach, "", "", True, elmPseudoLoop, "", strXPointer)
                                If .RpError.Number <> 0 Then
                                    Me.mobjError.AdoptContent(.RpError)     'Error bubling
                                    Exit Sub
                                End If
                            End With
                        Next
                    End With
                End If
            Next
        End If
        ' Must succeed before anything is saved; a False result returns without setting an error
        ' here.
        If Not Me.AppendFormOutputProcess(objDocStruct.DocumentElement, elmBrimeriaFormDocPreviewTemp) Then Exit Sub
        ' Saves run one at a time in a fixed order, so a failure part way leaves the documents
        ' saved before it on disk.
        With objDocActionCxs                     'Saving objDocActionCxs
            If Not .Save("", "", "", 0, "", False) Then GoTo L12
        End With
        With objDocContdRecnt                     'Saving objDocContdRecnt
            If Not .Save("", "", "", 0, "", False) Then GoTo L13
        End With
        With objDocValidateDraft                        'Saving objDocValidateDraft
            If Not .Save("", "", "", 0, "", False) Then GoTo L14
        End With
        With objDocStruct                        'Saving objDocStruct
            If Not .Save("", "", "", 0, "", False) Then GoTo L16
        End With
        If blnViewOfDoc Then
            With objDocViewTemp                        'Saving objDocViewTemp
                If Not .Save("", "", "", 0, "", False) Then GoTo L20
            End With
            With objPseudoTemp
                If Not .Save("", "", "", 0, "", False) Then GoTo L21
            End With
        ElseIf blnPseudoOfDoc Then
            With objPseudoTemp
                If Not .Save("", "", "", 0, "", False) Then GoTo L23
            End With
            With objDataSaveTemp
                If Not .Save("", "", "", 0, "", False) Then GoTo L24
            End With
        Else
            With objDataSaveTemp
                If Not .Save("", "", "", 0, "", False) Then GoTo L22
            End With
        End If
        If Not Me.SchemasBrimeriaFormOff Then
            With objBrimeriaFormDocPreview
                If Not .Save("", "", "", 0, "", False) Then GoTo L17
            End With
        End If
        If Not Me.SchemasBrimeriaFormLangOff Then
            ' UBound of the initial empty array is -1, so the loop does nothing when no language
            ' definitions were filled.
            For bytI = 0 To UBound(objDocFormDocPreviewLangs)
                With objDocFormDocPreviewLangs(bytI)
                    If Not .Save("", "", "", 0, "", False) Then GoTo L18
                End With
            Next
        End If
        If Not Me.SchemasXsdOff Then
            With objDocSchema                        'Saving objDocSchema
                If Not .Save("", "", "", 0, "", False) Then GoTo L19
            End With
        End If
        If Me.SchemasProtocolOn Then
            objXsdSchema = New CblvXsdSchema
            ' Uses the in-memory schema object, which was built even if XSD output itself is off.
            If Not objXsdSchema.MakeOnlySchemaProtocolDoc(objDocSchema, Name, Me.mstrRoleSubFld, "") Then
                mobjError.AdoptContent(objXsdSchema.RpError)
                Exit Sub
            End If
        End If

        ' The follow-on builders run only after every save has succeeded; the preview object is
        ' handed over here instead of being saved in the loop above.
        If Not Me.PutPrintTempsTogether(objDocPreview) Then Exit Sub
        For bytI = 0 To UBound(Me.LangsOfDoc)
            If Not Me.CreateDocPreviewCxd(Me.LangsOfDoc(bytI)) Then Exit Sub
        Next
        Call Me.CreateDocActionList()
        If blnAdminRole Then Me.CreateDuplicityReds(strRoleFolder)
        Me.CreateDocRecountPlan(strRoleFolder)
        Exit Sub
' Each handler first adopts the failing object's error. When that error has a number, the method
' returns with it; when the number is zero, a localized fragment naming the failed part is passed
' to L25.
L12:
        Me.mobjError.AdoptContent(objDocActionCxs.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 1, 1, False, "", False)
            GoTo L25
        End If
        Exit Sub
L13:
        Me.mobjError.AdoptContent(objDocContdRecnt.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 2, 1, False, "", False) 'Document recount-------------
            GoTo L25
        End If
        Exit Sub
L14:
        Me.mobjError.AdoptContent(objDocValidateDraft.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 2, 1, False, "", False) 'Document validation -------------
            GoTo L25
        End If
        Exit Sub
L15:
        Me.mobjError.AdoptContent(objDocPreview.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 3, 1, False, "", False) 'Document preview-------------
            GoTo L25
        End If
        Exit Sub
L16:
        Me.mobjError.AdoptContent(objDocStruct.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 4, 1, False, "", False) 'Document structure -----------
            GoTo L25
        End If
        Exit Sub
L17:
        Me.mobjError.AdoptContent(objBrimeriaFormDocPreview.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 4, 2, False, "", False)
            GoTo L25
        End If
        Exit Sub
L18:
        ' bytI still holds the index of the language object whose Save failed.
        Me.mobjError.AdoptContent(objDocFormDocPreviewLangs(bytI).RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 4, 3, False, "", False)
            GoTo L25
        End If
        Exit Sub
L19:
        Me.mobjError.AdoptContent(objDocSchema.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 5, 1, False, "", False) 'Document schema
            GoTo L25
        End If
        Exit Sub
L20:
        Me.mobjError.AdoptContent(objDocViewTemp.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 6, 1, False, "", False) 'Document view template-------------
            GoTo L25
        End If
        Exit Sub
L21:
        Me.mobjError.AdoptContent(objPseudoTemp.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 6, 2, False, "", False) 'Document save view template
            GoTo L25
        End If
        Exit Sub
L22:
        Me.mobjError.AdoptContent(objDataSaveTemp.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 7, 1, False, "", False) 'Document data saving template
            GoTo L25
        End If
        Exit Sub
L23:
        Me.mobjError.AdoptContent(objPseudoTemp.RpError)      'Error bubling
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 8, 1, False, "", False) 'Document pseudo template-------------
            GoTo L25
        End If
        Exit Sub
L24:
        Me.mobjError.AdoptContent(objDataSaveTemp.RpError)      'Error bubling
        ' Unlike the other handlers, this one falls straight into L25 without a GoTo.
        If Me.mobjError.Number = 0 Then
            strError = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 9, 1, False, "", False) 'Document data saving template
        Else : Exit Sub
        End If
L25:
        With Me.mobjError
            .Number = mo_error.mode_error_ADO
            .ProcedureName = "CreateDocTemplates"
            ' The description is built from three localized fragments, with the document name and
            ' the failed part placed between them.
            .Description = RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 10, 1, False, "", False) & Me.Name & RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 10, 2, False, "", False) & strError & RpTransfer.rpLang("CblvCrpDocEnclosure", 1, 10, 3, False, "", False)
            .ClassName = "CblvCrpDocEnclosure"
            .Reference = ""
        End With
    End Sub

End Class
