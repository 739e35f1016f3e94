' Completes the document definitions in the merged XDS for one of three disjoint kinds of run,
' chosen by the two flags: view documents, pseudo documents, or ordinary database documents. It
' first checks that names and short names are unique. It then repeats passes over the selected
' documents, completing service children and the area and action references of each, until every
' document is marked completed or a pass completes nothing new. Failures are left in mobjError,
' usually after the partly completed XDS is saved, and the long loops poll the wizard's stop flag.
' After the passes it checks form output, admin filters and application mappings, and an ordinary
' run ends by reporting user-mapping compatibility.
Option Compare Text

Partial Class CblvCmpDocumentDefs

    Public Sub Complete(ByRef blnViewDoc As Boolean, ByRef blnPseudoDoc As Boolean)
        'completes definitions of all document in the DataDefinition.xml file

        Dim objDocument As MSXML2.IXMLDOMElement
        Dim intZ As Short
        Dim objList As MSXML2.IXMLDOMNodeList
        Dim objElement As _CblvCmpChild
        Dim strName As String
        Dim strShort As String
        Dim blnNotCompleted As Boolean
        Dim intCounter As Short
        Dim strError As String
        Dim objElDoc As MSXML2.IXMLDOMElement
        Dim objSubDocs As MSXML2.IXMLDOMNodeList
        Dim objChild As MSXML2.IXMLDOMElement
        Dim intCh As Short
        Dim intIterat As Short
        Dim blnAnyCreationUpdate As Boolean
        Dim blnOneAreaWithError As Boolean
        Dim strCompatibility As String

        'publish to public variable
        mobjDatMergeXDS = rpCompleting.MergeXDS
        ' The later queries use XPath functions such as not() and name(), so the DOM must evaluate
        ' selections as XPath rather than MSXML's older pattern language.
        mobjDatMergeXDS.DOM.setProperty("SelectionLanguage", "XPath")

        ' Both flags are copied into fields so they stay available to the rest of the class for
        ' this run; the ByRef parameters themselves are never changed here.
        mblnPseudoDoc = blnPseudoDoc
        mblnViewDoc = blnViewDoc

        'pick up documents
        If blnViewDoc Then
            'only view-docs
            mobjDocumentList = mobjDatMergeXDS.DOM. _
            selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[view-of and view-of!='']")
        ElseIf blnPseudoDoc Then
            'only pseudo - docs
            mobjDocumentList = mobjDatMergeXDS.DOM. _
           selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[pseudo and pseudo!='']")
        Else
            'all no - view_documents
            mobjDocumentList = mobjDatMergeXDS.DOM. _
            selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[(not(view-of) or view-of='') and (not(pseudo) or pseudo='')]")
        End If
        ' An empty selection raises an error only for an ordinary run that is not
        ' creation-update-only. An empty view or pseudo selection simply ends the method with no
        ' error set.
        If mobjDocumentList.length < 1 Then
            If Not blnViewDoc And Not blnPseudoDoc And Not rpSettings.ConfigVer.CreationUpdateOnly Then
                'when no change was in the download of design, then terminate process 
                With mobjError
                    .ClassName = "CblvCmpDocumentDefs"
                    .Description = rpLang("CblvCmpDocumentDefs", 1, 1, 1)
                    .Number = 54
                    .ProcedureName = "Complete"
                End With
                Exit Sub
            ElseIf Not blnViewDoc And Not blnPseudoDoc Then
                'special consistence for only-creation-update checking
                rpSettings.ConfigVer.CreationMaxXDSID = rpSettings.AppSettings.SyntaxOtherStartXdsId
            End If
        Else

            ' Ordinary runs reset CreationMaxXDSID to the configured start id before any
            ' completion, which matches the empty-list branch above.
            If Not blnViewDoc And Not blnPseudoDoc Then
                'special consistence for only-creation-update checking
                rpSettings.ConfigVer.CreationMaxXDSID = rpSettings.AppSettings.SyntaxOtherStartXdsId
            End If

            'check name duplicity for documents
            For Each objDocument In mobjDocumentList
                strName = rpU.GetChildNdText(objDocument, "name")
                strShort = rpU.GetChildNdText(objDocument, "short")
                ' A missing short name is derived from the name and written back first, so the
                ' duplicate check below compares the stored short value.
                If strShort = "" Then
                    strShort = rXdU.ShortDownText(strName)
                    SetParameterValue(strName, "short", strShort)
                End If
                ' The query spans all final documents without the update condition, and the
                ' document itself accounts for one match. A count above one therefore means
                ' another document shares its name or short name.
                If mobjDatMergeXDS.DOM.selectNodes(rXdU.XdsFinalDocRef & "[name=" & rpU.XPathLiteral(strName) & " or short=" & rpU.XPathLiteral(strShort) & "]").length > 1 Then
                    With mobjError
                        .ClassName = "CblvCmpDocumentDefs"
                        .Description = rpLang("CblvCmpDocumentDefs", 1, 2, 1) & _
                            strName & _
                            rpLang("CblvCmpDocumentDefs", 1, 2, 2)
                        .Number = 59
                        .ProcedureName = "Complete"
                        .Reference = rXdU.GetSegmentWayInXDS(objDocument)
                    End With
                    Exit Sub
                End If

                ' DoEvents lets the wizard process a stop click. A stop turns into the error
                ' returned by bdGenerateError007 and ends the run without saving.
                Application.DoEvents()
                If rpFrmLdr.WizardStopEvent Then
                    mobjError.AdoptContent(bdGenerateError007())
                    Exit Sub
                End If
            Next
            ' blnAnyCreationUpdate starts True so the first pass runs. blnNotCompleted is set True
            ' only when every document gets marked completed in one pass.
            blnAnyCreationUpdate = True
            blnNotCompleted = False
            intIterat = 0

            If blnPseudoDoc Then
                frmMain.WizardAddDoneItem(rpLang("CblvCmpDocumentDefs", 1, 4, 2) & rpLang("CblvCmpDocumentDefs", 1, 4, 5) & rpLang("CblvCmpDocumentDefs", 1, 4, 6) & CStr(mobjDocumentList.length))
            ElseIf blnViewDoc Then
                frmMain.WizardAddDoneItem(rpLang("CblvCmpDocumentDefs", 1, 4, 2) & rpLang("CblvCmpDocumentDefs", 1, 4, 4) & rpLang("CblvCmpDocumentDefs", 1, 4, 6) & CStr(mobjDocumentList.length))
            Else
                frmMain.WizardAddDoneItem(rpLang("CblvCmpDocumentDefs", 1, 4, 2) & rpLang("CblvCmpDocumentDefs", 1, 4, 3) & rpLang("CblvCmpDocumentDefs", 1, 4, 6) & CStr(mobjDocumentList.length))
            End If
            frmMain.WizardAddDoneItem(rpLang("CblvCmpDocumentDefs", 1, 3, 1))
            frmMain.WizardAddDoneItem(rpLang("CblvCmpDocumentDefs", 1, 4, 1))

            'up-down completing of content
            Do While Not blnNotCompleted And blnAnyCreationUpdate
                intIterat += 1
                frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 1, 5, 1))
                ' The label shows the view text, "pseudo" or "DB" according to the flags, followed
                ' by the pass number.
                frmMain.WizardChangeLastButOneItem(rpLang("CblvCmpDocumentDefs", 1, 6, 1) & IIf(blnViewDoc, rpLang("CblvCmpDocumentDefs", 1, 6, 2), IIf(blnPseudoDoc, "pseudo", "DB")) & rpLang("CblvCmpDocumentDefs", 1, 6, 3) & CStr(intIterat))
                ' Progress and the completed-document count are reset per pass, so intZ counts
                ' only the documents completed in the current pass.
                blnAnyCreationUpdate = False
                intZ = 0

                ' The not-completed record is started fresh for each pass and saved after the pass
                ' finishes.
                mobjNotCompleted.SetAsNew()
                For Each objDocument In mobjDocumentList

                    Application.DoEvents()
                    If rpFrmLdr.WizardStopEvent Then
                        mobjError.AdoptContent(bdGenerateError007())
                        Exit Sub
                    End If

                    frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 1, 7, 1) & objDocument.selectSingleNode("name").text)

                    ' The recurring pattern: on failure, save the partly completed XDS so the work
                    ' done is kept, show a message only if that save fails, then stop.
                    If Not BaseDocumentOn(objDocument) Then
                        If Not SaveCompletedXDS() Then MsgBox(rpLang("CblvCmpDocumentDefs", 1, 8, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Sub
                    End If

                    If Not CompleteDocumentParameters(objDocument) Then Exit Sub

                    If Not mobjSpecFuns.CheckUniqueNamesOnBranch(objDocument.selectSingleNode("content")) Then
                        mobjError.AdoptContent(mobjSpecFuns.RpError)
                        mobjError.Reference = rXdU.GetSegmentWayInXDS(objDocument)
                        If Not SaveCompletedXDS() Then MsgBox(rpLang("CblvCmpDocumentDefs", 1, 9, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Sub
                    End If

                    ' Only ordinary database documents have services, and their service branches
                    ' are checked for unique names before their children are completed.
                    If Not blnViewDoc And Not blnPseudoDoc Then
                        objList = objDocument.selectNodes("./services")
                        For intCh = 0 To objList.length - 1
                            If Not mobjSpecFuns.CheckUniqueNamesOnBranch(objList.item(intCh)) Then
                                mobjError.AdoptContent(mobjSpecFuns.RpError)
                                If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(objDocument)
                                If Not SaveCompletedXDS() Then MsgBox(rpLang("CblvCmpDocumentDefs", 1, 10, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                                Exit Sub
                            End If
                        Next
                        Application.DoEvents()
                        If rpFrmLdr.WizardStopEvent Then
                            mobjError.AdoptContent(bdGenerateError007())
                            Exit Sub
                        End If

                        ' Each direct child of services is dispatched by node name to an element,
                        ' area or action completer. Nodes with any other name are skipped.
                        objList = objDocument.selectNodes("./services/*")
                        For intCh = 0 To objList.length - 1
                            Select Case objList.item(intCh).nodeName
                                Case "element" : objElement = New CblvCmpElement()
                                Case "area" : objElement = New CblvCmpArea()
                                Case "action" : objElement = New CblvCmpAction()
                                Case Else : objElement = Nothing
                            End Select
                            If Not objElement Is Nothing Then
                                objChild = CType(objList.item(intCh), MSXML2.IXMLDOMElement)
                                objElement.SetEl(objChild)
                                ' Service children are completed in the "service" context. Any
                                ' completion they report marks the pass as having made progress.
                                objElement.Complete("service")
                                If objElement.RpError.Number <> 0 Then
                                    mobjError.AdoptContent(objElement.RpError)
                                    If Not SaveCompletedXDS() Then MsgBox(rpLang("CblvCmpDocumentDefs", 1, 11, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                                    Exit Sub
                                Else
                                    If objElement.WasAnythingCompleted Then blnAnyCreationUpdate = True
                                    If Not objElement.IsComplete Then blnNotCompleted = False
                                End If
                            End If

                            Application.DoEvents()
                            If rpFrmLdr.WizardStopEvent Then
                                mobjError.AdoptContent(bdGenerateError007())
                                Exit Sub
                            End If
                        Next

                    End If 'view-doc consists of only area & action without content

                    ' Common parts are inserted before the content is sorted by order, and they
                    ' are inserted again before the short-name check.
                    InsertXCommon(objDocument)
                    If Not mobjSpecFuns.SortChildrenByOrder(objDocument.selectSingleNode("./content")) Then
                        mobjError.AdoptContent(mobjSpecFuns.RpError)
                        If Not SaveCompletedXDS() Then MsgBox(rpLang("CblvCmpDocumentDefs", 2, 1, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Sub
                    End If

                    ' After sorting, content may hold only area children; any other child name is
                    ' rejected for this document.
                    If objDocument.selectNodes("./content/*[name()!='area']").length > 0 Then
                        'area & action have to be here
                        With mobjError
                            .ClassName = "CblvCmpDocumentDefs"
                            .Description = rpLang("CblvCmpDocumentDefs", 2, 2, 1) & rpU.GetChildNdText(objDocument, "name") & rpLang("CblvCmpDocumentDefs", 2, 2, 2)
                            .Number = 39
                            .ProcedureName = "Complete"
                            If .Reference = "" Then .Reference = rXdU.GetSegmentWayInXDS(objDocument)
                        End With
                        If Not SaveCompletedXDS() Then MsgBox(rpLang("CblvCmpDocumentDefs", 2, 1, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Sub
                    End If

                    ' Collects area and action children from both content and cba. The XPath
                    ' admits only those two names, so the Case Else branch below is not reached
                    ' through this list.
                    objList = objDocument.selectNodes("./*[name()='content' or name()='cba']/*[name()='area' or name()='action']")
                    intCounter = 0
                    For Each objElDoc In objList
                        Select Case objElDoc.nodeName
                            Case "area" : objElement = New CblvCmpArea()
                            Case "action" : objElement = New CblvCmpAction()
                            Case Else : Exit Sub
                        End Select
                        objChild = objElDoc
                        objElement.SetEl(objChild)
                        ' Document references complete in the "document" context and receive the
                        ' view-of text, which is empty for documents that are not views.
                        objElement.Complete("document", rpU.GetChildNdText(objDocument, "view-of"))
                        If objElement.RpError.Number <> 0 Then
                            mobjError.AdoptContent(objElement.RpError)
                            ' Without error accumulation the first failing reference saves and
                            ' ends the run. With accumulation, the failure is written as a stop
                            ' reason on that node and the loop continues.
                            If Not rpSettings.AppSettings.StopOnErrCumulation Then
                                If Not SaveCompletedXDS() Then MsgBox(rpLang("CblvCmpDocumentDefs", 2, 3, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                                Exit Sub
                            End If
                            ' After a stop reason is written, Number is set to 1000, which this
                            ' test treats as already recorded. A failure whose own number is not
                            ' 1000 still gets its stop reason.
                            If mobjError.Number <> 1000 Then
                                rXdU.SetStopReason(objChild, rpLang("CblvCmpDocumentDefs", 2, 4, 1) & mobjError.Description & vbCrLf & _
                                    rpLang("CblvCmpDocumentDefs", 2, 4, 2) & CStr(mobjError.Number) & _
                                    rpLang("CblvCmpDocumentDefs", 2, 4, 3) & mobjError.ClassName & _
                                    rpLang("CblvCmpDocumentDefs", 2, 4, 4) & mobjError.ProcedureName, False, True, True)
                                mobjError.Number = 1000
                            End If
                            ' This flag is only ever set to True, so after one failing reference
                            ' no later document is short-checked or marked completed. The loop can
                            ' then end only when a pass makes no progress.
                            blnOneAreaWithError = True
                        Else
                            If objElement.WasAnythingCompleted Then blnAnyCreationUpdate = True
                            If Not objElement.IsComplete Then blnNotCompleted = False
                            ' intCounter counts the fully complete references, so the comparison
                            ' with objList.length below holds only when every area and action of
                            ' the document is complete.
                            If objElement.IsComplete Then intCounter += 1
                        End If
                    Next

                    If Not blnOneAreaWithError Then

                        InsertXCommon(objDocument)
                        If Not mobjSpecFuns.CheckUniqueShortOnBranch(objDocument.selectSingleNode("./content")) Then
                            mobjError.AdoptContent(mobjSpecFuns.RpError)
                            If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(objDocument)
                            If Not SaveCompletedXDS() Then MsgBox(rpLang("CblvCmpDocumentDefs", 2, 5, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                            Exit Sub
                        End If

                        If intCounter = objList.length Then
                            'only if all references are completed
                            strName = objDocument.selectSingleNode("./name").text
                            ' A False result with no error number means the document has no
                            ' content: it is marked not completed and the pass continues. A False
                            ' result with an error ends the run without saving.
                            If Not PrepareViewExpress(objDocument, strName) Then
                                If mobjError.Number = 0 Then
                                    'no content
                                    SetParameterValue(strName, "xcompleted", "false")
                                Else
                                    Exit Sub
                                End If
                            Else
                                ' Service completion is finished only for ordinary documents,
                                ' because only they were given services above. A document is
                                ' counted in intZ and marked completed only after that succeeds.
                                If Not blnViewDoc And Not blnPseudoDoc Then
                                    If Not FinishServiceCompleting(objDocument) Then Exit Sub
                                End If
                                intZ += 1
                                SetParameterValue(strName, "xcompleted", "true")
                            End If
                        End If
                    End If

                    Application.DoEvents()
                    If rpFrmLdr.WizardStopEvent Then
                        mobjError.AdoptContent(bdGenerateError007())
                        Exit Sub
                    End If

                    frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 2, 6, 1))
                Next
                ' The loop ends only when no reference failed and every selected document was
                ' completed in this same pass.
                If Not blnOneAreaWithError And intZ = mobjDocumentList.length Then blnNotCompleted = True
                mobjNotCompleted.Save()
            Loop

            ' Fewer completed documents than selected ones is an error. The description includes
            ' both counts, for example 2 and 3, and its wording depends on whether errors
            ' accumulate.
            If intZ < mobjDocumentList.length Then
                With mobjError
                    .ClassName = "CblvCmpDocumentDefs"
                    strError = rpLang("CblvCmpDocumentDefs", 2, 7, 1) & CStr(intZ) & rpLang("CblvCmpDocumentDefs", 2, 7, 2) & CStr(mobjDocumentList.length) & "."
                    If rpSettings.AppSettings.StopOnErrCumulation Then
                        .Description = rpLang("CblvCmpDocumentDefs", 2, 8, 1) + strError + vbCrLf + rpLang("CblvCmpDocumentDefs", 2, 8, 2)
                    Else
                        .Description = rpLang("CblvCmpDocumentDefs", 2, 9, 1) + strError + rpLang("CblvCmpDocumentDefs", 2, 9, 2)
                    End If
                    .Number = 71
                    .ProcedureName = "Complete"
                End With
                If Not SaveCompletedXDS() Then MsgBox(rpLang("CblvCmpDocumentDefs", 2, 10, 1), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Sub
            End If

            frmMain.WizardAddDoneItem(rpLang("CblvCmpDocumentDefs", 12, 9, 1))
            ' Form output is checked only once every document has completed; the first failure
            ' ends the run.
            For Each objDocument In mobjDocumentList
                If Not CheckFormOutputProcess(objDocument) Then Exit Sub
            Next
            frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 12, 9, 2))

            'compile doc-admin-filter
            If Not blnViewDoc And Not blnPseudoDoc Then
                ' Selects ordinary documents that either have an admin filter with a non-empty
                ' filter expression or have an application mapping.
                objSubDocs = mobjDatMergeXDS.DOM. _
                selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[not(view-of[.!=''])" & _
                            " and not(pseudo[.!=''])" & _
                            " and (admin-filter[@filter-express[.!='']]" & _
                            " or mapp-to-app)]")
                For Each objDocument In objSubDocs
                    frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 2, 11, 1) & rpU.GetChildNdText(objDocument, "name"))
                    ' Filters are compiled only for documents recognised as database document
                    ' definitions. Any other document loses every admin-filter child, removed one
                    ' at a time until the query finds none.
                    If objDocument.selectSingleNode("admin-filter[@filter-express[.!='']]") Is Nothing Then
                        'nothing to do
                    ElseIf rXdU.IsItDbDocDefElem(objDocument) Then
                        If Not CompleteDocAdminFilters(objDocument) Then Exit Sub
                    Else
                        'delete filters
                        Do While objDocument.selectNodes("admin-filter").length > 0
                            objDocument.removeChild(objDocument.selectSingleNode("admin-filter"))
                        Loop
                    End If
                    If Not objDocument.selectSingleNode("mapp-to-app") Is Nothing Then
                        ' Mapping failures keep the check's error and add the document path if
                        ' none was given. Unlike the completion steps, this exits without saving
                        ' the XDS.
                        If Not mobjSpecFuns.CheckMappToApp(objDocument, mobjXsd, True) Then
                            mobjError.AdoptContent(mobjSpecFuns.RpError)
                            If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(objDocument)
                            Exit Sub
                        End If
                    End If
                Next
            End If

            frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 3, 1, 1))
            If blnPseudoDoc Then
                ' Pseudo runs check only the application mappings of pseudo documents; the inner
                ' test repeats the XPath's requirement that mapp-to-app exists.
                objSubDocs = mobjDatMergeXDS.DOM. _
                selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[pseudo[.!='']" & _
                            " and mapp-to-app]")
                For Each objDocument In objSubDocs
                    frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 2, 11, 1) & rpU.GetChildNdText(objDocument, "name"))
                    If Not objDocument.selectSingleNode("mapp-to-app") Is Nothing Then
                        If Not mobjSpecFuns.CheckMappToApp(objDocument, mobjXsd, True) Then
                            mobjError.AdoptContent(mobjSpecFuns.RpError)
                            If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(objDocument)
                            Exit Sub
                        End If
                    End If
                Next
            End If

            frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 3, 1, 1))
            If Not blnViewDoc And Not blnPseudoDoc Then
                ' Counts users-register documents across the whole design. Zero or several give a
                ' fixed message, while exactly one is checked against the user mapping. An empty
                ' result from that check means the document maps every user field as required.
                Select Case mobjDatMergeXDS.DOM.selectNodes(rXdU.XdsFinalDocRef & "[users-register='true']").length
                    Case 0 : strCompatibility = rpLang("CblvCmpDocumentDefs", 3, 2, 1)
                    Case 1
                        strCompatibility = CheckMappToUser()
                        If strCompatibility = "" Then Exit Sub
                    Case Else : strCompatibility = rpLang("CblvCmpDocumentDefs", 3, 3, 1)
                End Select
                ' Otherwise the run ends here with Number 75, whose description carries the
                ' compatibility text; the master shows it and goes on.
                With mobjError
                    .ClassName = "CblvCmpDocumentDefs"
                    .Description = strCompatibility
                    .Number = 75
                    .ProcedureName = "Complete"
                End With
                Exit Sub
            End If
        End If
        ' Reached by view and pseudo runs that pass every check, and by runs whose selection was
        ' empty without raising an error.
        Exit Sub

    End Sub

End Class
