' Generates three per-document XML files from the document definition in mobjDocDefElement: an
' action list, an XSL stylesheet with SQL selects for duplicity "redundants", and a recount plan
' ordered in phases. Each builder gets a CdatXML from SetAsNew, leaves early when
' IsTheSameAsPrevRl is set, fills the XML and saves it, copying any save error into mobjError.
' CreateDuplicityReds drives the recursive InsDuplTmpSegm, which builds nested output elements and
' shared repeat templates and appends sort columns to a list passed by reference. ProjectRefToTemp
' walks reference paths the same way. Option Compare Text makes every string "=" here
' case-insensitive.
Option Compare Text

Partial Friend Class CblvCrpDocEnclosure

    '+++++++++++++++++++++++++++++++++++
    ' Set ActionList for a Document
    Public Sub CreateDocActionList()
        '+++++++++++++++++++++++++++++++++++

        Dim datX As New CdatXML
        Dim objAction As CblvCrpSingleAction
        Dim objActElm As MSXML2.IXMLDOMElement
        Dim strArguments() As String
        Dim astrDefAtt() As String
        Dim sngArg As Short
        Dim intAct As Integer

        ' When the role matches the previous one, nothing is rebuilt and the file saved earlier is
        ' left as it is.
        If IsTheSameAsPrevRl Then Exit Sub

        ' Creates a new "doc-actions" file named after the document, with an empty "actions" root;
        ' action elements follow in mobjActions order.
        datX.SetAsNew("doc-actions", mstrRoleSubFld, Name, 0, "", False)

        datX.InsertDocumentElement("actions", "")

        For intAct = 0 To mobjActions.Length - 1
            objAction = mobjActions.Item(intAct)

            objActElm = rpU.InsertElm(datX.DocumentElement, "action", False, Nothing, "", False)
            objActElm.setAttribute("file-name", objAction.FileName)
            objActElm.setAttribute("label", objAction.Label)
            objActElm.setAttribute("descr", objAction.Descr)
            objActElm.setAttribute("match", objAction.Match)
            objActElm.setAttribute("match-id", objAction.MatchId)
            objActElm.setAttribute("trigger", objAction.Trigger)
            objActElm.setAttribute("public", IIf(objAction.PublicAction, "true", "false"))
            objActElm.setAttribute("icon", objAction.Icon)
            If objAction.Arguments <> "" Then
                ' Arguments are separated by "~x". The first character of each piece goes as the
                ' third argument of TranslateExprToJS and the rest as the expression, so
                ' "Aabc~xBdef" gives ("abc", "instr", "A") and ("def", "instr", "B").
                strArguments = Split(objAction.Arguments, "~x", , vbTextCompare)
                ' Names come by position from the comma list in the matching cba/action
                ' "arguments" attribute. The appended comma keeps Split from returning an empty
                ' array when the attribute is missing.
                astrDefAtt = Split(rpU.GetAttribute(mobjDocDefElement.selectSingleNode("cba/action[@name='" & objAction.FileName & "']"), "arguments") & ",", ",", , vbTextCompare)
                For sngArg = 0 To UBound(strArguments)
                    With rpU.InsertElm(objActElm, "argument", False, Nothing, "", False)
                        .setAttribute("name", rpU.GetArrItemText(astrDefAtt, CType(sngArg, Integer)))
                        ' lastChild is the argument element just inserted by the With, so the
                        ' translated text goes to that argument.
                        objActElm.lastChild.text = rpU.TranslateExprToJS(Mid(strArguments(sngArg), 2), "instr", Left(strArguments(sngArg), 1))
                    End With
                Next
            End If
        Next

        ' A failed save does not raise; the error is copied into mobjError for the caller to
        ' inspect.
        If Not datX.Save("", "", "", 0, "", False) Then
            mobjError.AdoptContent(datX.RpError)
        End If

    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub CreateDuplicityReds(ByRef strRoleFolder As String)
        '++++++++++++++++++++++++++++++++++++++++++++++++++++

        Const AttachsQueryType As String = "__attachs"

        Dim objSelNodes As New CblvCrpSelectNode
        Dim ndlFinSel As MSXML2.IXMLDOMNodeList
        Dim ndlUsrSel As MSXML2.IXMLDOMNodeList
        Dim objDadFin, objSerUsr, objSerFin, objAreSgm, objSqlSelect As MSXML2.IXMLDOMElement
        Dim strFinSegName, strSelNum, strSerKeyLst, strOrdKeyLst As String
        Dim datX As New CdatXML
        Dim sngCol As Short
        Dim objAutSel As MSXML2.IXMLDOMElement
        Dim aSrList() As String
        Dim strWhere As String
        Dim strUsrSqlCol, strUsrRsRef As String

        ' View documents produce no duplicity file.
        If ViewOf <> "" Then Exit Sub

        If IsTheSameAsPrevRl Then Exit Sub

        datX.SetAsNew("doc-dupl-reds", rpU.RemoveFileName(strRoleFolder, False)(1), Name, 0, "", False)

        ' No root is inserted here: the docType/mainTab variables and the selects/sql-query node
        ' are looked up, not created, so this depends on SetAsNew having loaded content. If
        ' nothing loaded, the sub leaves without writing.
        If Not datX.Loaded Then Exit Sub

        ' The select value becomes a quoted XPath string literal, e.g. Name "X" gives
        ' select="'X'".
        rpU.SetChildNdAttr(datX.DocumentElement, _
            "/*/*[(local-name()='variable' or local-name()='param') and @name='docType']", _
            "select", "'" & Name & "'", False)

        rpU.SetChildNdAttr(datX.DocumentElement, _
            "/*/*[(local-name()='variable' or local-name()='param') and @name='mainTab']", _
            "select", "'" & Short_Renamed & "'", False)

        ' Every SQL select is appended under this node. Each select's type matches the template
        ' that handles the result rows of that type.
        objSqlSelect = datX.SelectSingleNode("/*/*[@name='selects']/sql-query")

        ' Finds, in every final document that is neither a view nor a pseudo document, the
        ' elements or areas that select this document (source contains ":Name:") and are not lex
        ' keys. Each one yields one template/query pair in the loop below.
        ndlFinSel = mobjDocDefElement.selectNodes(rXdU.XdsFinalDocRef & _
        "[not(view-of[.!='']) and not(pseudo[.!='none' and .!=''])]" & _
        "/content//*[(name()='element' or name()='area') and " & _
            "(@select-node='select' or @select-node='both') and not(@lex-key[.='true'])" & _
            " and contains(@source,':" & Name & ":')]")

        '  ==============================================================
        objDadFin = mobjDocDefElement.selectSingleNode("content/area[@name='x_common']/area[@name='addition']/element[@name='reference' and @dad-id[.!=''] and @id[.!='']]")

        ' When an attachment reference exists, an extra "__attachs" query reads file rows from the
        ' document's _xc_add table. ##redundants## stays in the text as the placeholder for the
        ' key list.
        If Not objDadFin Is Nothing Then
            objSerFin = rpU.InsertElm(objSqlSelect, "select", False, Nothing, "", False)
            objSerFin.setAttribute("type", AttachsQueryType)
            objSerFin.text = _
                "SELECT tdk as 'key', psk as 'arraykey', " & _
                " '" & objDadFin.getAttribute("dad-id") & "' as 'arrayid', '" & objDadFin.getAttribute("id") & "' as 'fieldid', " & _
                "icn as 'icon', capt as 'caption', prvt as 'private', ref as 'reference', comm as 'comment'" & _
                " FROM dbo." & rpU.GetChildNdText(mobjDocDefElement, "short") & "_xc_add-!-" & _
                " as xc_atts WHERE tdk IN (##redundants##) AND typ='file'"
        End If
        '  ==============================================================

        For Each objAreSgm In ndlFinSel

            ' objDadFin is reused here for the final document definition that owns the area.
            objDadFin = rXdU.GetOwnerDefNode(objAreSgm, False)

            strFinSegName = rpU.GetChildNdText(objDadFin, "name")
            strSerKeyLst = rXdU.GetSegmentReferenceInDocument(objAreSgm)
            ' The copy is needed because InsDuplTmpSegm consumes strSerKeyLst by reference and
            ' leaves it empty.
            strUsrRsRef = strSerKeyLst
            strSelNum = objAreSgm.getAttribute("select-num")

            ' strOrdKeyLst holds ";"-separated "path,column" entries. The first two are always pdk
            ' and fdk. The loop below and InsDuplTmpSegm append more entries.
            strOrdKeyLst = "/dp" + objDadFin.getAttribute("pdk-dad-path") + ",pdk;/dp" & objAreSgm.getAttribute("key-dad-path") & ",fdk"

            ndlUsrSel = objAreSgm.selectNodes("descendant-or-self::*[@select-num=" & strSelNum & " and (@select-node='specify' or @select-node='both')]")
            ' Adds an fsk<id> column for each element the user specifies in the same select group,
            ' with "/f" turned into "/s" in its key path. For example, "/f3/f5" with id 12 gives
            ' ";/dp/s3/s5,fsk12".
            For Each objAutSel In ndlUsrSel : strOrdKeyLst &= ";/dp" & Replace(objAutSel.getAttribute("key-dad-path"), "/f", "/s", , , vbTextCompare) & ",fsk" + objAutSel.getAttribute("id") : Next

            objSerUsr = datX.AppendNewElement("xsl:template")
            ' The type "<segment>-<id>" is the same string given to the select below, which ties
            ' this template to that query's rows.
            objSerUsr.setAttribute("match", "sql-query-result/result[@type='" & strFinSegName & "-" + objAreSgm.getAttribute("id") + "']/row")

            rpU.InsertXSLVariable(objSerUsr, "key", "@pdk", False, False)

            ' Inserting in tmp user segment
            objSerUsr = rpU.InsertElm(objSerUsr, strFinSegName, False, Nothing, "", False)
            objSerUsr.setAttribute("dkey", "{$key}")

            ' Builds the nested output path, first for the area and then for each specified
            ' element. Repeat templates already present are reused, and each newly created one
            ' adds a K column to strOrdKeyLst.
            InsDuplTmpSegm(objSerUsr, strSerKeyLst, objDadFin.selectSingleNode("content"), strOrdKeyLst, "pdk", strSelNum)

            For Each objAutSel In ndlUsrSel
                InsDuplTmpSegm(objSerUsr, rXdU.GetSegmentReferenceInDocument(objAutSel), objDadFin.selectSingleNode("content"), strOrdKeyLst, "pdk", strSelNum)
            Next

            ' INSERT SQL QUERY SELECT
            objSerFin = rpU.InsertElm(objSqlSelect, "select", False, Nothing, "", False)
            objSerFin.setAttribute("type", strFinSegName & "-" + objAreSgm.getAttribute("id"))

            ' 9999 is only a marker value in the condition; it is swapped for the placeholder once
            ' the SQL text is built.
            strWhere = objSelNodes.PrepareSQLSelectStrBy(strFinSegName, strOrdKeyLst, "~an" & strUsrRsRef & "/@fdkey~ce~vn9999", rpCreatingPgs.DAD, objDadFin, True, False)

            ' On failure, the message is prefixed with localized text and the document name, and
            ' the sub ends before saving, so no partial file is written.
            If objSelNodes.RpError.Number Then
                mobjError.AdoptContent(objSelNodes.RpError)
                mobjError.Description = rpLang("CblvCrpDocEnclosure", 1, 11, 1, False, "", False) & Me.Name & "." & vbNewLine & mobjError.Description
                Exit Sub
            End If

            ' Rebuilds strOrdKeyLst as the extra ORDER BY columns, skipping entries 0 and 1 (pdk
            ' and fdk).
            aSrList = Split(strOrdKeyLst, ";", , vbTextCompare)
            strOrdKeyLst = ""
            For sngCol = 2 To UBound(aSrList)
                strUsrSqlCol = rpU.SubstrAfter(aSrList(sngCol), ",")
                ' Chr(75) is "K", the prefix InsDuplTmpSegm gives repeat-key columns, so fsk
                ' columns are dropped. For example, "/dpA,pdk;/dpB,fdk;/dpC,fsk12;/dpD,K7" yields
                ' ", K7". Under Option Compare Text a lowercase "k" also matches.
                If Left(strUsrSqlCol, 1) = Chr(75) Then strOrdKeyLst &= ", " & strUsrSqlCol
            Next

            ' Sorting by pdk and then by the repeat keys is required by the repeat templates,
            ' which compare each row with the row just before it.
            objSerFin.text = Replace(strWhere, " = 9999", " IN (##redundants##)", , , vbTextCompare) & " ORDER BY pdk" & strOrdKeyLst
        Next

        If Not datX.Save("", "", "", 0, "", False) Then
            mobjError.AdoptContent(datX.RpError)
        End If

    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub InsDuplTmpSegm(ByRef objParTmpElm As MSXML2.IXMLDOMElement, _
        ByRef strRestRef As String, ByRef objParSgmElm As MSXML2.IXMLDOMElement, _
        ByRef strQryColList As String, ByRef strParKeyName As String, _
        ByRef strSelectNo As String)
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim strSerNextSeg, strSerPdkAttName, strSelNode, strTmpXVarName As String
        Dim strSerKeyAttName As String = ""
        Dim objDefSegm, objTmpSegm As MSXML2.IXMLDOMElement

        ' An empty path ends the recursion.
        If strRestRef = "" Then Exit Sub

        ' Takes the leading segment and shortens the by-reference path. "a/b/c" gives "a" with
        ' rest "b/c"; the last segment "c" leaves rest "".
        strSerNextSeg = rpU.SubstrBetween(strRestRef & "/", "/")
        strRestRef = Mid(strRestRef, Len(strSerNextSeg) + 2)
        objDefSegm = objParSgmElm.selectSingleNode("./*[@name='" & strSerNextSeg & "']")

        ' Repeatable segments share one named template "repeat<id>" across the whole stylesheet;
        ' it is searched from the root and keyed on column K<id>.
        If rXdU.IsSegmentRepeatable(objDefSegm) Then
            strSerPdkAttName = objDefSegm.getAttribute("id")
            objTmpSegm = DirectCast(objParTmpElm.selectSingleNode("/*/*[local-name()='template' and @name='repeat" & strSerPdkAttName & "']"), MSXML2.IXMLDOMElement)

            If objTmpSegm Is Nothing Then
                ' There is no template repeat in XSL
                strQryColList &= ";/dp" & rpU.GetAttribute(objDefSegm, "psk-dad-path") & ",K" & strSerPdkAttName

                rpU.InsertXSLCallTemplate(objParTmpElm, "repeat" & strSerPdkAttName, "", "", "", "", False, False, False)

                ' The row calls the template for itself and for every following row with the same
                ' parent key, so all of the parent's repeat rows are visited.
                rpU.InsertXSLCallTemplate(rpU.InsertXSLForEach(objParTmpElm, "following-sibling::row[@" & strParKeyName & "=$key]", False), "repeat" & strSerPdkAttName, "", "", "", "", False, False, False)

                strSerKeyAttName = "K" & strSerPdkAttName

                ' Named templates must be top level, so this one goes under the stylesheet root,
                ' not inside the current template.
                objTmpSegm = rpU.InsertElm(objParTmpElm.ownerDocument.documentElement, "xsl:template", False, Nothing, "", False)
                objTmpSegm.setAttribute("name", "repeat" & strSerPdkAttName)
                rpU.InsertXSLVariable(objTmpSegm, "key", "@" & strSerKeyAttName, False, False)
                ' Output happens only when the previous row has a different key. With rows sorted
                ' by that key, each distinct value is emitted once.
                objTmpSegm = rpU.InsertXSLIf(objTmpSegm, "not(preceding-sibling::row[1][@" & strSerKeyAttName & "=$key])", False, Nothing)

                objTmpSegm = rpU.InsertElm(objTmpSegm, strSerNextSeg, False, Nothing, "", False)
                objTmpSegm.setAttribute("skey", "{$key}")

            Else
                strSerKeyAttName = "K" & strSerPdkAttName
                ' The template already exists, so deeper segments nest inside the segment element
                ' already held in its xsl:if.
                objTmpSegm = DirectCast(objTmpSegm.selectSingleNode("./*[local-name()='if']/" & strSerNextSeg), MSXML2.IXMLDOMElement)
            End If
        Else
            ' A non-repeatable segment reuses or creates a plain child, and the parent's key name
            ' passes through unchanged.
            objTmpSegm = DirectCast(objParTmpElm.selectSingleNode(strSerNextSeg), MSXML2.IXMLDOMElement)
            If objTmpSegm Is Nothing Then objTmpSegm = rpU.InsertElm(objParTmpElm, strSerNextSeg, False, Nothing, "", False)
            strSerKeyAttName = strParKeyName
        End If

        ' Only segments in the same select group as the area are marked.
        If strSelectNo = rpU.GetAttribute(objDefSegm, "select-num") Then
            strSelNode = rpU.GetAttribute(objDefSegm, "select-node")

            If strSelNode = "select" Or strSelNode = "both" Then
                objTmpSegm.setAttribute("fdk", "{$preservedPdk}")
            End If

            If strSelNode = "specify" Or strSelNode = "both" Then
                ' This guard stops a second fsk attribute when the same segment is reached through
                ' several paths.
                If objTmpSegm.selectSingleNode("./*[local-name()='attribute' and @name='fsk']") Is Nothing Then
                    strTmpXVarName = rpU.GetAttribute(objDefSegm, "xsource-way")
                    ' xsource-way is an XPath relative to the definition segment. The key name
                    ' suffix is the id of the nearest ancestor-or-self whose repeat starts with
                    ' "user"; it is empty when xsource-way is empty.
                    If strTmpXVarName <> "" Then strTmpXVarName = rpU.GetAttribute(objDefSegm.selectSingleNode(strTmpXVarName & "/ancestor-or-self::*[starts-with(@repeat,'user')][1]"), "id")

                    rpU.InsertXSLCallTemplate(rpU.InsertXSLAttribute(objTmpSegm, "fsk", True), "fskConverter", "keyName", "'fsk" & strTmpXVarName & "'", "keyValue", "@fsk" + objDefSegm.getAttribute("id"), False, False, False)
                End If
            End If

            If strSelNode = "select" Or strSelNode = "both" Or strSelNode = "specify" Then
                objTmpSegm.setAttribute("change-key", "true")
            End If

        End If

        If strRestRef <> "" Then
            ' Recurses into the child, passing this level's key column as the parent key name.
            InsDuplTmpSegm(objTmpSegm, strRestRef, objDefSegm, strQryColList, strSerKeyAttName, strSelectNo)
        End If

    End Sub


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Function ProjectRefToTemp(ByRef objParTempElm As MSXML2.IXMLDOMElement, _
        ByRef objParSgmElm As MSXML2.IXMLDOMElement, _
        ByRef strRestRef As String, _
        Optional ByRef blnNoneRepatOnly As Boolean = False _
    ) As MSXML2.IXMLDOMElement
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim strSerNextSeg As String
        Dim objAreSgm, objTmpElm As MSXML2.IXMLDOMElement

        ' Nothing is the result when the walk stops at a repeatable segment.
        ProjectRefToTemp = Nothing

        ' An empty path returns the element reached so far, which ends the recursion.
        If strRestRef = "" Then
            ProjectRefToTemp = objParTempElm
        Else
            strSerNextSeg = rpU.SubstrBetween(strRestRef & "/", "/")
            strRestRef = Mid(strRestRef, Len(strSerNextSeg) + 2)

            ' The path is consumed by reference, as in InsDuplTmpSegm.
            objAreSgm = DirectCast(objParSgmElm.selectSingleNode("./*[@name='" & strSerNextSeg & "']"), MSXML2.IXMLDOMElement)

            If blnNoneRepatOnly = True Then
                ' With blnNoneRepatOnly set, a repeatable segment makes the function return
                ' Nothing. Elements already created for earlier segments stay in place.
                If rXdU.IsSegmentRepeatable(objAreSgm) Then Exit Function
            End If

            objTmpElm = DirectCast(objParTempElm.selectSingleNode(strSerNextSeg), MSXML2.IXMLDOMElement)

            ' An existing child is reused, so projecting several paths builds one shared tree.
            If objTmpElm Is Nothing Then objTmpElm = rpU.InsertElm(objParTempElm, strSerNextSeg, False, Nothing, "", False)

            ProjectRefToTemp = ProjectRefToTemp(objTmpElm, objAreSgm, strRestRef, blnNoneRepatOnly)
        End If
    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub CreateDocRecountPlan(ByRef strRoleFolder As String)
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim ndlRecElmDeep As MSXML2.IXMLDOMNodeList
        Dim objElm, objRecElm, objNewElm As MSXML2.IXMLDOMElement
        Dim datX As New CdatXML
        Dim sngElmDeep As Short

        If IsTheSameAsPrevRl Then Exit Sub

        datX.SetAsNew("doc-recount-plan", rpU.RemoveFileName(strRoleFolder, False)(1), Name, 0, "", False)

        datX.InsertDocumentElement("doc-recount-plan", "")
        datX.DocumentElement.setAttribute("doc-name", Name)

        ' Loaded is checked only after the root has been inserted.
        If Not datX.Loaded Then Exit Sub

        sngElmDeep = 1

        ' Phase n collects the "count::" elements whose count-level is n, starting at 1.
        ndlRecElmDeep = mobjDocDefElement.selectNodes("content//element[@" & _
            "count-level=" & sngElmDeep & " and starts-with(@source,'count::')]")

        ' The loop stops at the first level with no elements, so with levels 1 and 3 but no 2,
        ' level 3 never gets a phase.
        While ndlRecElmDeep.length > 0

            objRecElm = datX.AppendNewElement("phase")
            objRecElm.setAttribute("number", CStr(sngElmDeep))

            For Each objElm In ndlRecElmDeep

                objNewElm = rpU.InsertElm(objRecElm, "element", False, Nothing, "", False)

                objNewElm.setAttribute("id", rpU.GetAttribute(objElm, "id"))
                objNewElm.setAttribute("d-type", rpU.GetAttribute(objElm, "d-type"))
                objNewElm.setAttribute("ref", rXdU.GetSegmentReferenceInDocument(objElm))
                ' Split is limited to three parts, so colons inside the expression survive:
                ' "count::a:b" gives "count", "", "a:b", and express is "a:b".
                objNewElm.setAttribute("express", Split(rpU.GetAttribute(objElm, "source"), ":", 3, vbTextCompare)(2))

            Next

            sngElmDeep += 1
            ndlRecElmDeep = mobjDocDefElement.selectNodes("content//element[@" & _
                "count-level=" & sngElmDeep & " and starts-with(@source,'count::')]")

        End While

        If Not datX.Save("", "", "", 0, "", False) Then
            mobjError.AdoptContent(datX.RpError)
        End If

    End Sub

End Class
