' Prepares view segments and renumbers DADs against the version history, as part of the partial
' class CblvCrdMaster. CopyDadPropsToViewDocSegm walks a view segment tree recursively. For each
' segment it resolves the "view-of" path to a DAD element in the source document, records at most
' one questionnaire reference and copies DAD attributes onto the segment. CheckAndRenumberDADs
' loads the cached DAD and the history DAD, then either sets up a clone through EstablishTheClone
' or matches each cached DAD to its history entry by name, and saves both documents. Failures are
' reported through mobjError or message boxes, with a False return. Option Compare Text makes the
' string comparisons here case-insensitive, including the "repeat" prefix check.
Option Compare Text
Imports MSXML2

Partial Friend Class CblvCrdMaster
    Implements _CMainCLASS

#Region "Error"

    ''' <summary>
    ''' Returns True only when this segment and every area or element below it were processed. On
    ''' any failure, mobjError is set here or in a deeper call, and the function returns False, the
    ''' default Boolean value. blnParQnry tells whether the parent segment received a questionnaire
    ''' reference; when it did, the tempor-view-id duplicate check is skipped.
    ''' </summary>
    Private Function CopyDadPropsToViewDocSegm(ByRef objViewSegElm As IXMLDOMElement, ByRef objViewSrcDocElm As IXMLDOMElement, ByRef strViewDocId As String, Optional ByVal blnParQnry As Boolean = False _
                                               ) As Boolean
        ''"" initiates the  copying of attributes "dad-id", "dad-path", "key-dad-path"  from DAD to view segment (copied from DAD)
        Dim strParSegViewOf As String
        Dim strViewOf As String
        Dim objDadElm As IXMLDOMElement
        Dim objParReffedElm As IXMLDOMElement
        Dim objInQSubSegDefElms As IXMLDOMNodeList
        Dim objInQSubSegDefElm As IXMLDOMElement
        Dim strTextToAcknowl As String
        Dim LenChnk As Short
        Dim strBnChnkSrcText As String = ""
        Dim strQnryRef As String = ""
        Dim blnQryRefUsed As Boolean = False
        Dim blnChnkDiffers As Boolean

        'initiate the segment in view-document
        'init DAD element from view segment
        strViewOf = objViewSegElm.getAttribute("view-of")
        ' An empty parent view-of skips the ancestor-chunk scan below, so a top segment only
        ' checks its own DAD element.
        strParSegViewOf = rpU.GetAttribute(objViewSegElm.parentNode, "view-of")
        'initiation of DAD element from parent view segment
        Dim arrText(), arrBnChnk() As String
        arrText = Split(strViewOf, "/")
        ' The DAD element is looked up under the content node of the source document. The chunks
        ' in arrText are reused below to build each ancestor path.
        objDadElm = objViewSrcDocElm.selectSingleNode("./content" & rXdU.ConvertReferenceToXDSPath(strViewOf, False, False))
        ' If the first four characters of "repeat" differ, the view segment repeats differently
        ' from its DAD element. Such a segment needs a reference from the word "questionnaire-by"
        ' in the DAD's "repetition", unless the view sets "questionnaire-off" to true, and without
        ' one the segment is rejected.
        If Left(rpU.GetAttribute(objDadElm, "repeat"), 4) <> Left(rpU.GetAttribute(objViewSegElm, "repeat"), 4) Then
            strQnryRef = rpU.GetWordValue(rpU.GetAttribute(objDadElm, "repetition"), "questionnaire-by", False)
            If rpU.GetWordValue(rpU.GetAttribute(objViewSegElm, "repetition"), "questionnaire-off", False) = "true" Then strQnryRef = ""
            If strQnryRef = "" Or blnQryRefUsed Then
                strTextToAcknowl = rpLang("CblvCrdMaster", 5, 2, 1, False, "", False)
                GoTo WriteError
            Else
                ' The leading "./" is stripped so "qnry-refs" holds the DAD path and the bare
                ' reference; for example, view-of content/a/b with questionnaire-by ./q gives
                ' content/a/b;q.
                If rpU.StartsWith(strQnryRef, "./") Then strQnryRef = strQnryRef.Substring(2)
                objViewSegElm.setAttribute("qnry-refs", strViewOf & ";" & strQnryRef)
                blnQryRefUsed = True
            End If
        End If

        ' Chunk i of this segment's view-of is compared with chunk i of the parent's. For example,
        ' view-of content/a/b/c with parent content/a/x skips /a, which matches, and examines
        ' /a/b, which differs. The last chunk, c, is left to the DAD element itself.
        If strParSegViewOf <> "" Then
            arrBnChnk = Split(strParSegViewOf, "/")
            'for each chunk except "content" and last one
            For LenChnk = 1 To UBound(arrText) - 1
                strBnChnkSrcText = strBnChnkSrcText & "/" & arrText(LenChnk)
                ' blnChnkDiffers stays True once set, so a later chunk that happens to match the
                ' parent again is still examined.
                If blnChnkDiffers = True Or arrText(LenChnk) <> rpU.GetArrItemText(arrBnChnk, CInt(LenChnk)) Then
                    'take the element itself
                    blnChnkDiffers = True
                    objParReffedElm = objViewSrcDocElm.selectSingleNode("./content" & rXdU.ConvertReferenceToXDSPath(strBnChnkSrcText, False, False))
                    ' A repeating or node-selecting ancestor needs a questionnaire reference. A
                    ' segment can hold only one "qnry-refs", so a second such level is an error,
                    ' and so is one without a reference.
                    If rpU.GetAttribute(objParReffedElm, "repeat") <> "none" Or rpU.GetAttribute(objParReffedElm, "select-node") <> "" Then
                        strQnryRef = rpU.GetWordValue(rpU.GetAttribute(objParReffedElm, "repetition"), "questionnaire-by", False)
                        If rpU.GetWordValue(rpU.GetAttribute(objViewSegElm, "repetition"), "questionnaire-off", False) = "true" Then strQnryRef = ""
                        If strQnryRef = "" Or blnQryRefUsed Then
                            strTextToAcknowl = rpLang("CblvCrdMaster", 5, 3, 1, False, "", False)
                            GoTo WriteError
                        Else
                            If rpU.StartsWith(strQnryRef, "./") Then strQnryRef = strQnryRef.Substring(2)
                            ' Here the stored path is the partial ancestor path, such as /a/b;q,
                            ' not the full view-of.
                            objViewSegElm.setAttribute("qnry-refs", strBnChnkSrcText & ";" & strQnryRef)
                            blnQryRefUsed = True
                        End If
                    End If
                End If
            Next LenChnk
        End If
        ' When no repetition mismatch demanded a reference, the DAD element's own questionnaire-by
        ' is still taken if present, and blnQryRefUsed then passes that optional reference on to
        ' the children.
        If blnQryRefUsed = False Then
            strQnryRef = rpU.GetWordValue(rpU.GetAttribute(objDadElm, "repetition"), "questionnaire-by", False)
            If rpU.GetWordValue(rpU.GetAttribute(objViewSegElm, "repetition"), "questionnaire-off", False) = "true" Then strQnryRef = ""
            blnQryRefUsed = (strQnryRef <> "")
            If blnQryRefUsed Then
                If rpU.StartsWith(strQnryRef, "./") Then strQnryRef = strQnryRef.Substring(2)
                objViewSegElm.setAttribute("qnry-refs", strViewOf & ";" & strQnryRef)
            End If
        End If

        'write the tempor-view-id
        If strViewDocId <> "" And objViewSegElm.nodeName = "element" And blnQryRefUsed = False And blnParQnry = False Then
            ' Only plain elements outside any questionnaire are marked with the view id. Meeting
            ' the same id on a DAD element means it is mapped twice into this view. On success the
            ' marks stay on the source document; on error they are all removed.
            If rpU.GetAttribute(objDadElm, "tempor-view-id") = strViewDocId Then
                'DAD element already within this view
                strTextToAcknowl = rpLang("CblvCrdMaster", 5, 7, 2, False, "", False)
                GoTo WriteError
            Else
                objDadElm.setAttribute("tempor-view-id", strViewDocId)
            End If
        End If

        'take over from DAD "dad-id", "dad-path", "key-dad-path"
        'or "select-node" or "select-num"
        rpU.AdoptAttribute("dad-id", objDadElm, objViewSegElm, False, "", False)
        rpU.AdoptAttribute("dad-path", objDadElm, objViewSegElm, False, "", False)
        rpU.AdoptAttribute("key-dad-path", objDadElm, objViewSegElm, False, "", False)
        rpU.AdoptAttribute("foreign-dad-path", objDadElm, objViewSegElm, False, "", False)
        rpU.AdoptAttribute("select-node", objDadElm, objViewSegElm, False, "", False)
        rpU.AdoptAttribute("select-num", objDadElm, objViewSegElm, False, "", False)
        rpU.AdoptAttribute("specific-num", objDadElm, objViewSegElm, False, "", False)
        rpU.AdoptAttribute("multi-specific", objDadElm, objViewSegElm, False, "", False)

        ' Only direct area and element children are recursed into. Each child receives this
        ' segment's blnQryRefUsed as its blnParQnry, and the first failing child stops the walk
        ' with False.
        objInQSubSegDefElms = objViewSegElm.selectNodes("./*[name()='area' or name()='element']")
        For Each objInQSubSegDefElm In objInQSubSegDefElms
            If Not CopyDadPropsToViewDocSegm(objInQSubSegDefElm, objViewSrcDocElm, strViewDocId, blnQryRefUsed) Then GoTo CloseAndExit
        Next
        CopyDadPropsToViewDocSegm = True
        GoTo CloseAndExit

' Reached from the three rule violations above, with strTextToAcknowl naming the rule broken. The
' description adds the segment's reference and its owner definition name.
WriteError:
        'write error
        With mobjError
            .ClassName = "CblvCrdMaster"
            .Description = rpLang("CblvCrdMaster", 5, 4, 1, False, "", False) & strTextToAcknowl & vbCrLf & _
                    rpLang("CblvCrdMaster", 5, 4, 2, False, "", False) & rXdU.GetSegmentReferenceInDocument(objViewSegElm) & _
                    rpLang("CblvCrdMaster", 5, 4, 3, False, "", False) & rXdU.GetOwnerDefName(objViewSegElm, "")
            .Number = 178

            .ProcedureName = "CopyDadPropsToViewDocSegm"
            .Reference = rXdU.GetSegmentWayInXDS(objViewSegElm)
        End With
        ' Clearing every tempor-view-id in the source document undoes the marks of the whole walk,
        ' so a later run with the same view id does not meet leftover marks.
        rpU.RemoveAttributes(objViewSrcDocElm.selectNodes(".//*[@tempor-view-id]"), "tempor-view-id")
CloseAndExit:
    End Function
#End Region

#Region "Update XDS"
    ' ''"" updates attribute version in the given DAD to the last version of the instance
    Private Function UseLastVersionDAD() As Boolean
        ' Loads the "ver-hist" DAD and saves it straight back under the same name, reporting
        ' progress in the wizard list. Returns True on success; otherwise it copies the DAD
        ' object's error into mobjError.
        Dim objXdsLastHst As New CdatDAD

        'Load last history
        frmMain.WizardAddDoneItem(rpLang("CblvCrdMaster", 5, 5, 2, False, "", False))
        If Not objXdsLastHst.Load("ver-hist", True) Then
            GoTo CloseAndExit
        End If

        If Not objXdsLastHst.Save("ver-hist") Then
            GoTo CloseAndExit
        Else
            frmMain.WizardChangeLastItem(rpLang("CblvCrdMaster", 5, 5, 3, False, "", False))
            UseLastVersionDAD = True
            Exit Function
        End If
CloseAndExit:
        ' Only the failure paths arrive here, since success exits before this line.
        mobjError.AdoptContent(objXdsLastHst.RpError)
    End Function

    ''' <summary>
    ''' Returns True when the cached DAD and the history DAD were reconciled and saved, or when a
    ''' clone was set up; otherwise mobjError or a message box gives the reason. A cancelled clone
    ''' prompt returns False without writing mobjError here.
    ''' </summary>
    Private Function CheckAndRenumberDADs(ByRef objInputXdsDomForUpdate As DOMDocument60) As Boolean
        Dim objCachDadForUpdate As New CdatDAD  'CachDadForUpdate will be modified while reading of the updating XDS
        Dim objVerHistDoc As New CdatDAD

        Dim objCashDadElm As IXMLDOMElement
        Dim objHistDadElm As IXMLDOMElement
        Dim objXDSElm As IXMLDOMElement
        Dim objCashDadElms As IXMLDOMNodeList
        Dim intCountUpdates As Integer
        Dim lngBiggestId As Long
        Dim dblPercent As Single
        Dim ProgressPercent As Short
        Dim NewPercent As Short

        'Get DADs, which are to be updated and version history
        frmMain.WizardAddDoneItem(rpLang("CblvCrdMaster", 5, 5, 1, False, "", False))
        objCachDadForUpdate.Load("", False)
        ' A failed cache load falls straight to the end with False; nothing else is loaded or
        ' changed.
        If objCachDadForUpdate.RpError.Number <> 0 Then
            mobjError.AdoptContent(objCachDadForUpdate.RpError)
        Else
            ' XPath selection language is set so that later predicates, such as @id >= n, evaluate
            ' as XPath.
            objCachDadForUpdate.DOM.setProperty("SelectionLanguage", "XPath")
            'get DAD and history
            'history is not needed version got as the first version, 

            If Not rpSettings.AppSettings.AtTheFirstVersion Then
                objVerHistDoc.Load("history", False)
                If objVerHistDoc.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objVerHistDoc.RpError)
                    GoTo CloseAndExit
                Else
                    'to avoid error for versions 1.0
                    If rpU.MarkingOnlyFor(objVerHistDoc.DocumentElement, False) Then
                        If Not InitializeOnlyForInstace(Nothing, objVerHistDoc.DocumentElement) Then
                            MsgBox("Error on init marking in history DAD by last version history DAD of the instance.", MsgBoxStyle.OkOnly, rpData.Caption)
                            CheckAndRenumberDADs = False
                            GoTo CloseAndExit
                        End If
                    End If

                    ' The start number for new DAD ids must lie above every id already in the
                    ' history. For example, a the-biggest-id of 5000 with a start of 4000 raises
                    ' the start to 5001, while a start already above it is kept.
                    lngBiggestId = rpU.ConvAttrToLngLng(objVerHistDoc.DocumentElement, "the-biggest-id")
                    If lngBiggestId >= rpSettings.AppSettings.CreatingDADStartNumber Then
                        rpSettings.AppSettings.CreatingDADStartNumber = lngBiggestId + 1
                    End If
                End If
            Else
                ' At the first version an empty history document is used, so every cached DAD
                ' later gets a new history entry.
                objVerHistDoc.SetAsNew()
            End If
            ' A cloned setup with at most one version takes this branch instead of renumbering.
            ' After EstablishTheClone resets CreatingDADStartNumber, that value becomes
            ' mlngNewHistId, and the renumbering loop is skipped.
            If rpSettings.AppSettings.VersionsCloned And rpSettings.AppSettings.VersionsCount <= 1 Then
                If MsgBox(rpLang("CblvCrdMaster", 6, 11, 1, False, "", False), MsgBoxStyle.OkCancel, rpData.Caption) <> MsgBoxResult.Ok Then
                    GoTo CloseAndExit
                Else
                    If Not EstablishTheClone() Then
                        GoTo CloseAndExit
                    End If
                    MsgBox(rpLang("CblvCrdMaster", 6, 12, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                    mlngNewHistId = rpSettings.AppSettings.CreatingDADStartNumber

                End If
            Else
                With rpSettings
                    mlngNewHistId = .AppSettings.CreatingDADStartNumber
                    .ConfigVer.CreationMaxDADID = .AppSettings.CreatingDADStartNumber - 1
                    ' A history array with an id at or above the new start id means ids would
                    ' collide with ones already issued. The run then stops with error 177 before
                    ' anything is changed.
                    If objVerHistDoc.SelectSingleNode(rDdU.DadDocRef & "/array[@id >= " & mlngNewHistId & "]") IsNot Nothing Then
                        'version is not actual, because all existing updated version will be lost.
                        'exit with error
                        With mobjError
                            .ClassName = "CblvCrdMaster"
                            .Description = rpLang("CblvCrdMaster", 5, 6, 1, False, "", False) & CStr(mlngNewHistId) & rpLang("CblvCrdMaster", 5, 6, 2, False, "", False) & _
                                            rpSettings.System_Renamed.SfAppData & rpLang("CblvCrdMaster", 5, 6, 3, False, "", False)
                            .ProcedureName = "CheckAndRenumberDADs"
                            .Number = 177
                        End With
                        GoTo CloseAndExit
                    End If
                End With
                'select all nodes to update and get their count for the next loop
                objCashDadElms = objCachDadForUpdate.DOM.selectNodes(rDdU.DadDocRef & rpSettings.ConfigVer.UpdateCondition)
                intCountUpdates = 0
                ' The per-item share of 100 is accumulated and rounded; for example, 3 items give
                ' 33, 67 and 100. The wizard line is rewritten only when the rounded value grows,
                ' and zero items leave the loop unrun.
                If objCashDadElms.length = 0 Then
                    dblPercent = 100
                Else
                    dblPercent = 100 / objCashDadElms.length
                End If

                For Each objCashDadElm In objCashDadElms
                    intCountUpdates += 1
                    NewPercent = Math.Round(dblPercent * intCountUpdates, 0)
                    If ProgressPercent < NewPercent Then
                        frmMain.WizardChangeLastItem(rpLang("CblvCrdMaster", 5, 7, 1, False, "", False) & NewPercent & "%")
                        ProgressPercent = NewPercent
                    End If
                    ' The history is matched on the DAD's name attribute, but the XDS is matched
                    ' on a child element called name, as the two predicates differ.
                    objHistDadElm = objVerHistDoc.DOM.selectSingleNode(rDdU.DadDocRef & "[@name='" & objCashDadElm.getAttribute("name") & "']")

                    'get XDS element of the given DAD and name
                    objXDSElm = objInputXdsDomForUpdate.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & objCashDadElm.getAttribute("name") & "']")
                    ' A cached DAD with no history entry gets one, created from it and its XDS
                    ' element, before GetThroughDoc runs.
                    If objHistDadElm Is Nothing Then
                        objHistDadElm = EstablishDocInHstDad(objCashDadElm, objVerHistDoc.DOM, objXDSElm)
                    End If
                    'Replace the name array in cashDad  by the name array in the appropriate dad
                    If Not GetThroughDoc(objCashDadElm, objHistDadElm, objXDSElm) Then
                        ' Both documents are saved even on failure, so changes made to earlier
                        ' DADs in the loop are kept, and the method returns False.
                        objCachDadForUpdate.Save("")
                        objVerHistDoc.Save("ver-hist")
                        GoTo CloseAndExit
                    End If
                Next

                Dim nls As IXMLDOMNodeList
                ' History DADs with a non-empty name that no longer exist in the cache are marked
                ' off="true" rather than removed.
                nls = objVerHistDoc.SelectNodes(rDdU.DadDocRef & "[@name[.!='']]")
                For Each objHistDadElm In nls
                    If objCachDadForUpdate.SelectSingleNode(rDdU.DadDocRef & "[@name='" & objHistDadElm.getAttribute("name") & "']") Is Nothing Then
                        objHistDadElm.setAttribute("off", "true")
                    End If
                Next
                CheckOldHistApps(objVerHistDoc.DocumentElement)
                'Loop for updating


                If rpSettings.ConfigVer.CreationUpdateOnly Then
                    'The version only updated
                    If Not rDdU.UpdateToVersionAttribs(objVerHistDoc.DOM, objCachDadForUpdate.DOM, False) Then
                        ' Error 159 carries rDdU.sError as its description.
                        mobjError.Description = rDdU.sError
                        mobjError.ProcedureName = "CheckAndRenumberDADs"
                        mobjError.ClassName = "CblvCrdMaster"
                        mobjError.Number = 159
                        GoTo CloseAndExit
                    End If
                Else
                    'not updated version is created anew
                End If

                'Finish the renumbering
                FinishRnmbDADs(objCachDadForUpdate.DocumentElement, objVerHistDoc.DocumentElement)


                'Save the DADs
                objCachDadForUpdate.Save("")
                ' Both saves run before either result is checked, so one failing does not stop the
                ' other.
                objVerHistDoc.Save("ver-hist")

                'DAD and XDS are changed - now error is critical
                If objCachDadForUpdate.RpError.Number <> 0 Or objVerHistDoc.RpError.Number <> 0 Then
                    mobjError.AdoptContent(bdGenerateError006(rpLang("CblvCrdMaster", 5, 8, 1, False, "", False)))
                    GoTo CloseAndExit
                End If
                'DADs could not be destroyed any more
            End If
            ' Runs for both the clone and the renumbering branch, leaving CreationMaxDADID one
            ' below the start id used for new history entries.
            rpSettings.ConfigVer.CreationMaxDADID = mlngNewHistId - 1
            CheckAndRenumberDADs = True
        End If
CloseAndExit:
    End Function

    ''' <summary>
    ''' Prepares a cloned history by loading the cloned XDS and DAD, raising their the-biggest-id
    ''' markers, merging them with the merged XDS and saving the result as the new history. Every
    ''' failure shows a message box and returns False.
    ''' </summary>
    Private Function EstablishTheClone() As Boolean
        Dim objDadDoc As New CdatDAD
        Dim objClonedDoc As New CdatXDS
        Dim objMergedXDSDoc As New CdatXDS

        EstablishTheClone = False
        If Not objClonedDoc.Load("cloned", False) Then
            MsgBox(objClonedDoc.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        End If
        If Not objDadDoc.Load("cloned", False) Then
            MsgBox(objDadDoc.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function

        End If
        'determine the real biggest ID
        rXdU.GetClonedHistoryWashedDef(objClonedDoc.DOM, False)
        rDdU.GetClonedHistoryWashedDef(objDadDoc.DOM, False)

        If Not objMergedXDSDoc.Load("merge", False) Then
            MsgBox(objMergedXDSDoc.RpError.Description)
            Exit Function
        End If
        ' New ids are moved past the cloned ones. For example, a DAD the-biggest-id of 2345 gives
        ' a start number of 3345, which is also written back as the new biggest id; XDS ids get an
        ' offset of 100000 instead of 1000.
        rpSettings.AppSettings.SyntaxOtherStartXdsId = 100000 + rpU.ConvAttrToLngLng(objClonedDoc.DOM.documentElement, "the-biggest-id")
        rpSettings.AppSettings.CreatingDADStartNumber = 1000 + rpU.ConvAttrToLngLng(objDadDoc.DOM.documentElement, "the-biggest-id")
        objClonedDoc.DOM.documentElement.setAttribute("the-biggest-id", CStr(rpSettings.AppSettings.SyntaxOtherStartXdsId))
        objDadDoc.DOM.documentElement.setAttribute("the-biggest-id", CStr(rpSettings.AppSettings.CreatingDADStartNumber))

        If Not rXdU.EstablishClonedHistoryByMerge(objMergedXDSDoc.DocumentElement, objClonedDoc.DocumentElement, objDadDoc.DocumentElement) Then
            MsgBox(rpLang("CblvCrdMaster", 6, 13, 1, False, "", False) & vbNewLine & _
                 rXdU.sError, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        End If
        If Not objClonedDoc.Save("history") Then
            MsgBox(objClonedDoc.RpError.Description)
            Exit Function
        End If
        If Not objDadDoc.Save("history") Then
            MsgBox(objDadDoc.RpError.Description)
            Exit Function
        End If
        ' The result of this save is not used; True is returned either way.
        objDadDoc.Save("ver-hist") 'mendatory
        EstablishTheClone = True
    End Function

    ''' <summary>
    ''' Loads the "ver-hist" XDS and DAD, passes each through GetClonedHistoryWashedDef with True,
    ''' where EstablishTheClone passes False, and saves both back. Any load or save failure shows a
    ''' message box and returns False, possibly after the XDS was already saved.
    ''' </summary>
    Private Function RemoveOffItemsFromHistory() As Boolean

        Dim objXDSDoc As New CdatXDS
        Dim objDADDoc As New CdatDAD

        RemoveOffItemsFromHistory = False
        If Not objXDSDoc.Load("ver-hist", False) Then
            MsgBox(objXDSDoc.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        End If
        If Not objDADDoc.Load("ver-hist", False) Then
            MsgBox(objDADDoc.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        End If
        rXdU.GetClonedHistoryWashedDef(objXDSDoc.DOM, True)
        rDdU.GetClonedHistoryWashedDef(objDADDoc.DOM, True)
        If Not objXDSDoc.Save("ver-hist") Then
            MsgBox(objXDSDoc.RpError.Description)
            Exit Function
        End If
        If Not objDADDoc.Save("ver-hist") Then
            MsgBox(objDADDoc.RpError.Description)
            Exit Function
        End If
        RemoveOffItemsFromHistory = True
    End Function
#End Region



End Class
