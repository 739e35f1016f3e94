' Reconciles the merged document definitions with the version history and checks and completes
' parts of each definition. CompareXDSWithHistory drives the history pass: it loads or builds the
' history XDS, moves the start id past ids already used, and passes each definition to
' CompareDocWithHistory. That method syncs a history segment and marks removed parts off. Failures
' are recorded in mobjError, and the Boolean methods return False. CheckDocsCountPlans walks every
' count element through CheckCountRefsCycl, and FinishServiceCompleting completes service children
' while honouring the wizard's stop request.
Option Compare Text

Partial Friend Class CblvCmpDocumentDefs
    Public Sub CheckDocsCountPlans()
        Dim objDocElemList As MSXML2.IXMLDOMNodeList
        Dim objDocDefElem As MSXML2.IXMLDOMElement
        Dim objCntList As MSXML2.IXMLDOMNodeList
        Dim objCntElem As MSXML2.IXMLDOMElement
        ' Picks only definitions that match the current update condition and hold at least one
        ' content element whose source begins with 'count::'.
        objCntList = mobjDatMergeXDS.DOM.selectNodes(rpTransfer.rXdU.XdsFinalDocRef & rpTransfer.rpSettings.ConfigVer.UpdateCondition & "[content//element[starts-with(@source,'count::')]]")
        For Each objDocDefElem In objCntList
            frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 3, 5, 1) & rpLang("CblvCmpDocumentDefs", 3, 5, 2) & rpTransfer.rpU.GetChildNdText(objDocDefElem, "name"))
            objDocElemList = objDocDefElem.selectNodes("content//element[starts-with(@source,'count::')]")
            ' Every count element is checked, which also gives it the count-level the recount plan
            ' is made by.
            If objDocElemList.length > 0 Then
                For Each objCntElem In objDocElemList
                    ' Splitting on ':' with a limit of 3 gives "count", "", and the rest, so
                    ' "count::a:b" yields "a:b" with any later colons kept.
                    Dim strSyntaxPart As String = Split(objCntElem.getAttribute("source"), ":", 3, CompareMethod.Text)(2)
                    ' The id list starts as "," plus this element's id and is handed to the
                    ' recursive check along with depth 0.
                    Dim strXDSId As String = "," & objCntElem.getAttribute("id")
                    If Not CheckCountRefsCycl(strSyntaxPart, strXDSId,
                                        objCntElem, objDocDefElem, Nothing, 0) Then
                        ' A failed check ends the whole pass, so the closing wizard message is
                        ' only shown when every count element passes.
                        Exit Sub
                    End If
                Next
            End If
        Next
        frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 3, 5, 1) & rpLang("CblvCmpDocumentDefs", 3, 5, 3))
    End Sub

    Private Function FinishServiceCompleting(ByRef objDocumDefElement As MSXML2.IXMLDOMElement) As Boolean
        Dim i As Short
        Dim objServiceList As MSXML2.IXMLDOMNodeList
        Dim objServiceElem As MSXML2.IXMLDOMElement
        Dim cblvCmpEl As _CblvCmpChild
        objServiceList = objDocumDefElement.selectNodes("./services")
        ' Each services branch must have unique names before any of its children is completed; the
        ' first duplicate stops everything.
        For i = 0 To objServiceList.length - 1
            If Not mobjSpecFuns.CheckUniqueNamesOnBranch(objServiceList(i)) Then
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                ' An error that carries no reference gets the path of this definition, so the
                ' report points at the right segment.
                If mobjError.Reference = "" Then
                    mobjError.Reference = rpTransfer.rXdU.GetSegmentWayInXDS(objDocumDefElement)
                End If
                ' The partly completed XDS is still saved on failure, and a message box appears
                ' only if that save fails as well.
                If Not SaveCompletedXDS() Then
                    MsgBox(rpLang("CblvCmpDocumentDefs", 3, 6, 1), , rpData.Caption)
                End If
                Exit Function
            End If
        Next
        ' Lets the UI pump messages so a stop request from the wizard can be seen between the two
        ' phases.
        Call Application.DoEvents()
        If rpFrmLdr.WizardStopEvent Then
            mobjError.AdoptContent(bdGenerateError007())
            Exit Function
        End If

        objServiceList = objDocumDefElement.selectNodes("./services/*")
        For i = 0 To objServiceList.length - 1
            ' Only element, area and action children get a completer, and any other child node is
            ' skipped without error.
            Select Case objServiceList(i).nodeName
                Case "element"
                    cblvCmpEl = New CblvCmpElement
                Case "area"
                    cblvCmpEl = New CblvCmpArea
                Case "action"
                    cblvCmpEl = New CblvCmpAction
                Case Else
                    cblvCmpEl = Nothing
            End Select
            If Not cblvCmpEl Is Nothing Then
                cblvCmpEl.SetEl(objServiceList(i))
                ' Each child is completed in the "service" context, and a non-zero RpError number
                ' aborts with the same error handling as the name check.
                cblvCmpEl.Complete("service")
                If cblvCmpEl.RpError.Number <> 0 Then
                    mobjError.AdoptContent(cblvCmpEl.RpError)
                    If mobjError.Reference = "" Then
                        mobjError.Reference = rpTransfer.rXdU.GetSegmentWayInXDS(objDocumDefElement)
                    End If
                    If Not SaveCompletedXDS() Then
                        MsgBox(rpLang("CblvCmpDocumentDefs", 3, 7, 1), , rpData.Caption)
                    End If
                    Exit Function
                End If
            End If
            Call Application.DoEvents()
            If rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(bdGenerateError007())
                Exit Function
            End If
        Next
        ' True is returned only after every service child has completed and no stop was requested.
        FinishServiceCompleting = True
    End Function

    Public Function CompareXDSWithHistory() As Boolean
        Dim objSegmentList As MSXML2.IXMLDOMNodeList
        Dim objCountElem As MSXML2.IXMLDOMElement
        Dim objSegmentElem As MSXML2.IXMLDOMElement
        Dim lngTheBiggestIdXDSHist As Long = 0
        Dim cdatHistXDS As New CdatXDS
        Dim cdatRetiredXDS As New CdatXDS
        Dim cdatHistoryReply As New CdatXML
        ' Later versions update the stored history, while the first version builds history from
        ' scratch through the XSL branch.
        If Not rpSettings.AppSettings.AtTheFirstVersion Then
            frmMain.WizardAddDoneItem(rpLang("CblvCmpDocumentDefs", 3, 8, 1))
            cdatHistXDS.Load("history")
            If cdatHistXDS.RpError.Number <> 0 Then
                mobjError.AdoptContent(cdatHistXDS.RpError)
                Exit Function
            End If
            lngTheBiggestIdXDSHist = rpU.ConvAttrToLngLng(cdatHistXDS.DocumentElement, "the-biggest-id")
            ' A stored id above 89999999 is treated as unusable and reset to 0, so it cannot push
            ' the start id up.
            If lngTheBiggestIdXDSHist > 89999999 Then
                lngTheBiggestIdXDSHist = 0
            End If
            ' Example: stored biggest 1200 and start 1000 with StopOnIdOverwriting off moves the
            ' start to 1201. With it on, the start stays 1000, and the check below then fails on
            ' the history's ids at or above 1000.
            If lngTheBiggestIdXDSHist >= rpSettings.AppSettings.SyntaxOtherStartXdsId Then
                If Not rpSettings.AppSettings.StopOnIdOverwriting Then
                    rpSettings.AppSettings.SyntaxOtherStartXdsId = lngTheBiggestIdXDSHist + 1
                End If
            End If
            rpSettings.ConfigVer.CreationMaxXDSID = rpSettings.AppSettings.SyntaxOtherStartXdsId
            ' Matches either an id child or an id attribute at or above the start id, because new
            ' ids from the start id on must not collide with history ids.
            If cdatHistXDS.SelectSingleNode("//*[id>=" & rpSettings.AppSettings.SyntaxOtherStartXdsId & " or @id>=" & rpSettings.AppSettings.SyntaxOtherStartXdsId & "]") Is Nothing = False Then
                With mobjError
                    .ClassName = "CblvCmpMaster"
                    .Description = rpLang("CblvCmpMaster", 1, 1, 1) & rpSettings.AppSettings.SyntaxOtherStartXdsId & rpLang("CblvCmpMaster", 1, 1, 2)
                    .Number = 50
                    .ProcedureName = "CompleteXDS"
                End With
                Exit Function
            End If
            objSegmentList = mobjDatMergeXDS.DOM.selectNodes(rpTransfer.rXdU.XdsFinalDocRef & rpTransfer.rpSettings.ConfigVer.UpdateCondition)
            For Each objSegmentElem In objSegmentList
                If Not CompareDocWithHistory(objSegmentElem, cdatHistXDS.DOM) Then
                    Exit Function
                End If
            Next
            ' History segments with a non-empty name that no longer occur in the merged XDS are
            ' kept but flagged off rather than deleted.
            For Each objSegmentElem In cdatHistXDS.SelectNodes(rpTransfer.rXdU.XdsFinalDocRef & "[name[.!='']]")
                If mobjDatMergeXDS.SelectSingleNode(rpTransfer.rXdU.XdsFinalDocRef & "[name='" & objSegmentElem.selectSingleNode("name").text & "']") Is Nothing Then
                    objSegmentElem.setAttribute("off", "true")
                End If
            Next
            If rpU.MarkingOnlyFor(cdatHistXDS.DocumentElement) Then
                If Not InitializeOnlyForInstace(Nothing, cdatHistXDS.DocumentElement) Then
                    MsgBox("Error on init marking in history XDS by last version history XDS of the instance." & vbCrLf & vbCrLf & mobjError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
                    CompareXDSWithHistory = False
                    Exit Function
                End If

            End If
        Else
            frmMain.WizardAddDoneItem(rpLang("CblvCmpDocumentDefs", 3, 9, 1))
            cdatHistXDS.DOM = New MSXML2.DOMDocument60
            If Not cdatHistoryReply.Load("syst-estb-hist-xsl") Then
                mobjError.AdoptContent(cdatHistoryReply.RpError)
                Exit Function
            End If
            ' Quoting the version code makes the XSL parameter's select a string literal, not an
            ' XPath path.
            rpU.SetAttribute(cdatHistoryReply.SelectSingleNode("/*/*[@name='fromVersion']"), "select", "'" & rpSettings.ConfigVer.WholeVersCode & "'", )
            TransformDomToObject(mobjDatMergeXDS.DOM, cdatHistoryReply.DOM, cdatHistXDS.DOM)
        End If

        ' The three loops refresh the count-infl, appear-infl and edit-infl references inside
        ' matching content after ids have been taken from history.
        For Each objCountElem In mobjDatMergeXDS.DOM.selectNodes(rpTransfer.rXdU.XdsFinalDocRef & rpTransfer.rpSettings.ConfigVer.UpdateCondition & "/content//*[@count-infl]")
            ActualizeInflXdsId(objCountElem, "count-infl")
        Next
        For Each objCountElem In mobjDatMergeXDS.DOM.selectNodes(rpTransfer.rXdU.XdsFinalDocRef & rpTransfer.rpSettings.ConfigVer.UpdateCondition & "/content//*[@appear-infl]")
            ActualizeInflXdsId(objCountElem, "appear-infl")
        Next
        For Each objCountElem In mobjDatMergeXDS.DOM.selectNodes(rpTransfer.rXdU.XdsFinalDocRef & rpTransfer.rpSettings.ConfigVer.UpdateCondition & "/content//*[@edit-infl]")
            ActualizeInflXdsId(objCountElem, "edit-infl")
        Next
        ' The saved maximum becomes the baseline that the next run reads as the-biggest-id.
        cdatHistXDS.DocumentElement.setAttribute("the-biggest-id", CStr(rpSettings.ConfigVer.CreationMaxXDSID))
        cdatHistXDS.Save("ver-hist")
        If cdatHistXDS.RpError.Number <> 0 Then
            mobjError.AdoptContent(cdatHistXDS.RpError)
            Exit Function
        End If
        frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 3, 10, 1))
        CompareXDSWithHistory = True
    End Function

    Private Function CompareDocWithHistory(ByRef objDocDefElem As MSXML2.IXMLDOMElement,
                                            ByRef objHistXDSDOM As MSXML2.DOMDocument60) As Boolean
        Dim bolIsNotDbDoc As Boolean = False
        Dim bolCntEl As Boolean = False
        Dim objOldSegmentElem As MSXML2.IXMLDOMElement
        Dim strElemName As String
        Dim bolIsItNewDoc As Boolean
        Dim lngIdxFrag As Long = 0
        Dim objOldAdFillList As MSXML2.IXMLDOMNodeList
        Dim objNewAdFillList As MSXML2.IXMLDOMNodeList
        Dim objNewAdFillElem As MSXML2.IXMLDOMElement
        Dim objContElem As MSXML2.IXMLDOMElement
        Dim objNextElem As MSXML2.IXMLDOMElement
        ' The history segment is found by the definition's name; a missing one is inserted and
        ' prepared, and it counts as a new document.
        objOldSegmentElem = rpTransfer.rXdU.GetDocElemByName(rpTransfer.rpU.GetChildNdText(objDocDefElem, "name"), objHistXDSDOM.documentElement)
        If objOldSegmentElem Is Nothing Then
            objOldSegmentElem = rpTransfer.rXdU.InsertNewDocByIdx(objHistXDSDOM, objDocDefElem, True)
            PrepareForHistoryXDS(objOldSegmentElem)
            bolIsItNewDoc = True
        Else
            bolIsItNewDoc = False
        End If
        rpTransfer.rpU.MarkingOnlyFor(objOldSegmentElem)
        If Not rpTransfer.rXdU.IsItDbDocDefElem(objDocDefElem) Then
            bolIsNotDbDoc = True
        Else
            strElemName = rpLang("CblvCmpDocumentDefs", 3, 11, 1)
        End If
        ' A database document continues only if its short text equals the history's; otherwise it
        ' falls through to error 146 with the label set at the else branch above.
        If bolIsNotDbDoc OrElse objDocDefElem.selectSingleNode("short").text = objOldSegmentElem.selectSingleNode("short").text Then
            strElemName = rpLang("CblvCmpDocumentDefs", 4, 1, 1)
            ' A change between database and non-database kind also ends in error 146, now with the
            ' label chosen just before.
            If rpTransfer.rXdU.IsItDbDocDefElem(objDocDefElem) = rpTransfer.rXdU.IsItDbDocDefElem(objOldSegmentElem) Then
                Call rpTransfer.rpU.SetChildNdText(objOldSegmentElem, "view-of", rpTransfer.rpU.GetChildNdText(objDocDefElem, "view-of"))
                Call rpTransfer.rpU.SetChildNdText(objOldSegmentElem, "pseudo", rpTransfer.rpU.GetChildNdText(objDocDefElem, "pseudo"))
                objOldSegmentElem.setAttribute("to-version", rpSettings.ConfigVer.WholeVersCode)
                objOldSegmentElem.setAttribute("updated-at", rpSettings.ConfigVer.WholeVersCode)
                If Not objOldSegmentElem.getAttributeNode("off") Is Nothing Then
                    objOldSegmentElem.removeAttribute("off")
                End If
                ' The id flows from history into the new definition so a document keeps its id
                ' across versions, while secrecy level and section flow the other way.
                objDocDefElem.selectSingleNode("id").text = objOldSegmentElem.selectSingleNode("id").text
                objOldSegmentElem.selectSingleNode("secrecy-lev").text = objDocDefElem.selectSingleNode("secrecy-lev").text
                objOldSegmentElem.selectSingleNode("section").text = objDocDefElem.selectSingleNode("section").text
                If Not bolIsNotDbDoc Then
                    objOldAdFillList = objOldSegmentElem.selectNodes("admin-filter")
                    objNewAdFillList = objDocDefElem.selectNodes("admin-filter")
                    ' Filters differ if their counts differ, or if any pair at the same position
                    ' differs in filter-express, release-section or release-level. Because the
                    ' counts are equal here, the index into the old list stays in range.
                    bolCntEl = objNewAdFillList.length <> objOldAdFillList.length
                    If Not bolCntEl Then
                        For Each objNewAdFillElem In objNewAdFillList
                            If rpU.GetAttribute(objOldAdFillList(lngIdxFrag), "filter-express") <> rpU.GetAttribute(objNewAdFillElem, "filter-express") Then
                                bolCntEl = True
                            End If
                            If rpU.GetAttribute(objOldAdFillList(lngIdxFrag), "release-section") <> rpU.GetAttribute(objNewAdFillElem, "release-section") Then
                                bolCntEl = True
                            End If
                            If rpU.GetAttribute(objOldAdFillList(lngIdxFrag), "release-level") <> rpU.GetAttribute(objNewAdFillElem, "release-level") Then
                                bolCntEl = True
                            End If
                            If bolCntEl Then
                                Exit For
                            End If
                            lngIdxFrag = lngIdxFrag + 1
                        Next
                    End If
                    objOldAdFillList = objOldSegmentElem.selectNodes("admin-filter")
                    objNewAdFillElem = Nothing
                    ' The old filters are dropped and clones of the new ones are inserted before
                    ' the id element, so history always holds the current filters in their
                    ' original order.
                    For Each objNewAdFillElem In objOldAdFillList
                        objOldSegmentElem.removeChild(objNewAdFillElem)
                    Next
                    objNextElem = objOldSegmentElem.selectSingleNode("id")
                    objNewAdFillList = objDocDefElem.selectNodes("admin-filter")
                    For Each objNewAdFillElem In objNewAdFillList
                        objOldSegmentElem.insertBefore(objNewAdFillElem.cloneNode(True), objNextElem)
                    Next
                End If
                ' Only top-level area and element children are compared, and
                ' CompareSegmWithHistory takes care of the nested parts. The history content node
                ' is looked up again on each pass.
                objNewAdFillList = objDocDefElem.selectNodes("./content/*[name()='area' or name()='element']")
                For Each objNewAdFillElem In objNewAdFillList
                    objContElem = objOldSegmentElem.selectSingleNode("content")
                    If Not CompareSegmWithHistory(objNewAdFillElem, objContElem, bolIsNotDbDoc) Then
                        Exit Function
                    End If
                Next
                If Not bolIsItNewDoc Then
                    ' In an existing document, any area or element that is not already off and was
                    ' not stamped with this version in the comparison above is taken as removed
                    ' and marked off.
                    objOldAdFillList = objOldSegmentElem.selectNodes("content//*[(name()='area' or name()='element') and not(@off[.='true']) and not(@updated-at[.='" & rpSettings.ConfigVer.WholeVersCode & "'])]")
                    For Each objNewAdFillElem In objOldAdFillList
                        objNewAdFillElem.setAttribute("off", "true")
                    Next
                End If
                ' The flag is set and then removed when nothing changed, so the definition keeps
                ' adm-filter-changed only for changed admin filters. Non-database documents never
                ' get it.
                objDocDefElem.setAttribute("adm-filter-changed", "true")
                If Not bolCntEl Then
                    objDocDefElem.removeAttribute("adm-filter-changed")
                End If
                CompareDocWithHistory = True
                Exit Function
            End If
        End If
        With mobjError
            .ClassName = "CblvCmpDocumentDefs"
            .Description = rpLang("CblvCmpDocumentDefs", 4, 2, 1) & objDocDefElem.selectSingleNode("label").text & rpLang("CblvCmpDocumentDefs", 4, 2, 2) & strElemName
            .Number = 146
            .ProcedureName = "CompareDocWithHistory"
        End With
    End Function
End Class
