Option Compare Text

''' <summary>
''' Finds documents of the task's document type whose chosen identifier columns hold equal values,
''' groups those rows, and for each group keeps one document key while sending the others through a
''' server-side XSLT reduce. Under Option Compare Text, every = and &lt;&gt; between strings in this
''' class ignores case, including the identifier comparisons and the input checks such as score-type
''' and keep-last.
''' </summary>
Friend Class CblvToolDuplicity
   Implements _CblvToolCLASS


   ''' <summary>
   ''' Holds a key-converter root. Each key child maps an original skey to a new one under a key
   ''' name. SetKeyConverter rebuilds it for every group, and DoSaveReduce appends it to the
   ''' response before the transform.
   ''' </summary>
   Private mobjKeyConverter As New MSXML2.DOMDocument60
   ''' <summary>
   ''' Server response with the current group's documents. AddIdToKeyConverter reads it, and it is
   ''' fetched again after every save so it matches the server state.
   ''' </summary>
   Private mobjOrigDpDocsElm As MSXML2.IXMLDOMElement

   ''' <summary>
   ''' Request for a get-document call. SetDocInDuplList appends one document child per row of the
   ''' current group, and SetReqDocAsNew empties it again after each group is processed.
   ''' </summary>
   Private mobjGetDocReq As New MSXML2.DOMDocument60
   Private mobjGetDocRqElm As MSXML2.IXMLDOMElement
   ''' <summary>
   ''' Rows from SelectDuplicityList's query, ordered by the identifier columns so that rows with
   ''' equal values sit next to each other.
   ''' </summary>
   Private mobjDuplNdLst As MSXML2.IXMLDOMNodeList

   ''' <summary>
   ''' Reused per group: it first holds the selects request, then receives the transform output,
   ''' which is sent on as the save request.
   ''' </summary>
   Private mobjReqDoc As New MSXML2.DOMDocument60
   ''' <summary>
   ''' First the selects response that becomes the transform input, then the save response.
   ''' </summary>
   Private mobjRespElm As MSXML2.IXMLDOMElement

   ''' <summary>
   ''' Shared error state. A nonzero Number marks a fatal fault, and callers check it after
   ''' PrepareIdentifier and SelectNextDocs.
   ''' </summary>
   Private mobjError As New CError

   Private mobjRDTemp As New CdatTlsXML '"doc-dupl-reds")
   Private mobjDcStct As New CdatTlsXML '"doc-structure")
   Private mobjSetts As New CdatTlsXML '"tool-settings")

   ''' <summary>
   ''' Number of groups saved so far. Only DoSaveReduce increments it, and RunDuplicityReducer
   ''' compares it with mlngCaseCount, where 0 means no limit.
   ''' </summary>
   Private mlngCaseCounter As Long
   ''' <summary>
   ''' One of "highest", "lowest" or "none". It decides whether the score column is selected and how
   ''' it is ordered.
   ''' </summary>
   Private mstrScoreType As String
   ''' <summary>
   ''' Chooses which end of the group's ordered key list is kept. The SQL ordering in
   ''' SelectDuplicityList places the preferred row at that end.
   ''' </summary>
   Private mblnKeepLast As Boolean
   Private mlngCaseCount As Long

   ''' <summary>
   ''' Comma-separated pdk values of the current group, in query order. For example, rows with pdk
   ''' 11 then 12 give "11,12".
   ''' </summary>
   Private mstrPdkLst As String
   Private mlngDplCnt As Long

   ''' <summary>
   ''' The open, ready, close, add, duplicate and remove hooks do no work for this tool. They only
   ''' report success so the host's call sequence continues.
   ''' </summary>
   Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
      Return True
   End Function

   Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
      Return True
   End Function

   Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
   End Sub

   Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
   End Sub

   Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
      Return RunDuplicityReducer()
   End Function

   ''' <summary>
   ''' Only the "run-reducer" command does work. If it fails, the error is shown and the function
   ''' returns its default False. Any other input simply returns True.
   ''' </summary>
   Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
      If strInputType = "command" And strInputName = "run-reducer" Then
         If Not RunDuplicityReducer() Then
            ftTransfer.fTools.ShowPossibleError(mobjError)
            Exit Function
         End If
      End If

      Return True
   End Function

   Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
      Return True
   End Function

   Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
      Return True
   End Function

   Public Function AddTaskDriver(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.AddTaskDriver
      Return True
   End Function

   Public Function DuplicateTaskRequest(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.DuplicateTaskRequest
      Return True
   End Function

   Public Function RemoveTaskDriver() As Boolean Implements _CblvToolCLASS.RemoveTaskDriver
      Return True
   End Function

   Public ReadOnly Property Error_Renamed As CError Implements _CblvToolCLASS.Error_Renamed
      Get
         Return mobjError
      End Get
   End Property

   ''' <summary>
   ''' This tool exposes no settings object, so callers receive Nothing.
   ''' </summary>
   Public ReadOnly Property Settings As CdatTlsXML Implements _CblvToolCLASS.Settings
      Get
         Return Nothing
      End Get
   End Property

   ''' <summary>
   ''' The key that survives the reduce: the helper takes the part after the last comma of
   ''' mstrPdkLst when keep-last is set, otherwise the part before the first comma. RedundantPdkList
   ''' returns the complementary part, so the two together cover the whole group.
   ''' </summary>
   Private ReadOnly Property PreservedPdk() As String
      Get
         If mblnKeepLast Then
            Return rpU.SubstrAfterLast(mstrPdkLst, ",")
         Else
            Return rpU.SubstrBefore(mstrPdkLst, ",")
         End If
      End Get
   End Property

   Private ReadOnly Property RedundantPdkList() As String
      Get
         If mblnKeepLast Then
            Return rpU.SubstrBeforeLast(mstrPdkLst, ",")
         Else
            Return rpU.SubstrAfter(mstrPdkLst, ",")
         End If
      End Get
   End Property

   ''' <summary>
   ''' Returns an empty string for every type and name.
   ''' </summary>
   Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
      Return ""
   End Function

   ''' <summary>
   ''' Main flow: check that the task was saved, prepare, query the candidate rows, then walk the
   ''' rows. Each row joins the current group. A group closes when the next row differs in any
   ''' identifier, and then the key converter, the selects and the save run for it. The function
   ''' returns False on a fatal error recorded in mobjError, while skipped groups are only counted
   ''' in lngErrCnt.
   ''' </summary>
   Private Function RunDuplicityReducer() As Boolean
      Dim lngErrCnt As Long = 0, objRowElm As MSXML2.IXMLDOMElement, objNext1Row As MSXML2.IXMLDOMElement
      Dim blnIdentA As Boolean, blnIdentB As Boolean, blnIdentC As Boolean
      Dim blnIdentD As Boolean, blnIdentE As Boolean, blnIdentF As Boolean

      ' Without a saved task the run stops and returns False without any message.
      If Not ftTransfer.fTools.data.Settings.ActualToolTaskSave Then
         Exit Function
      End If

      If Not PrepareTask() Then Exit Function
      ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 1, 1, 1, False), False)

      If Not SelectDuplicityList() Then Exit Function
      ' No duplicates is a successful outcome: the user is informed and the function returns True.
      If mlngDplCnt = 0 Then
         ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 1, 2, 1, False), False)
         alert(ftLang("CblvToolDuplicity", 1, 3, 1, False))
         Return True
      End If

      For Each objRowElm In mobjDuplNdLst
         ' This is the next row in the result, which by the ORDER BY is the only candidate for the
         ' same group.
         objNext1Row = objRowElm.selectSingleNode("following-sibling::row[position()=1]")
         ' The flags are chained, so each one is True only if all earlier identifiers also match.
         ' On the last row objNext1Row is Nothing, which forces all flags to False and guarantees
         ' that the final group is closed.
         blnIdentA = (Not objNext1Row Is Nothing) And (rpU.GetAttribute(objRowElm, "identA") = rpU.GetAttribute(objNext1Row, "identA"))
         blnIdentB = blnIdentA And (rpU.GetAttribute(objRowElm, "identB") = rpU.GetAttribute(objNext1Row, "identB"))
         blnIdentC = blnIdentB And (rpU.GetAttribute(objRowElm, "identC") = rpU.GetAttribute(objNext1Row, "identC"))
         blnIdentD = blnIdentC And (rpU.GetAttribute(objRowElm, "identD") = rpU.GetAttribute(objNext1Row, "identD"))
         blnIdentE = blnIdentD And (rpU.GetAttribute(objRowElm, "identE") = rpU.GetAttribute(objNext1Row, "identE"))
         blnIdentF = blnIdentE And (rpU.GetAttribute(objRowElm, "identF") = rpU.GetAttribute(objNext1Row, "identF"))
         ' Both branches add the row to the group. Only a mismatch with the next row triggers
         ' processing of the accumulated group.
         If blnIdentF Then
            SetDocInDuplList(objRowElm)
         Else
            SetDocInDuplList(objRowElm)

            ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 1, 4, 1, False) & PreservedPdk & ": ---", False)

            If Not SetKeyConverter() Then Exit Function

            ' A False result with Number still 0 means a skippable group, such as a missing
            ' selects template or an empty redundant list. It is counted, and the loop moves on.
            If Not SelectNextDocs() Then
               If mobjError.Number <> 0 Then Exit Function
               lngErrCnt += 1
            Else
               If Not DoSaveReduce() Then Exit Function
            End If
            ' Clearing the list and the request before the next row keeps the next group from
            ' inheriting documents of this one.
            mstrPdkLst = ""
            SetReqDocAsNew()
         End If

         ' For example, with cases-max 2 the loop stops right after the second successfully saved
         ' group. Groups that failed or were skipped do not count.
         If mlngCaseCount > 0 And mlngCaseCounter >= mlngCaseCount Then
            ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 4, 4, 1, False), True)
            Exit For
         End If
      Next

      ' Summary line: the error count is appended when groups were skipped, otherwise a no-error
      ' text.
      ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 1, 5, 1, False) & IIf(lngErrCnt > 0, ftLang("CblvToolDuplicity", 1, 5, 2, False) & lngErrCnt, ftLang("CblvToolDuplicity", 1, 5, 3, False)), False)
      Return True
   End Function

   ''' <summary>
   ''' Adds one row's document to the pending get-document request and to mstrPdkLst. Both stay in
   ''' the same order, which PreservedPdk and RedundantPdkList rely on.
   ''' </summary>
   Private Sub SetDocInDuplList(ByRef objRowElm As MSXML2.IXMLDOMElement)
      Dim objNewDocElm As MSXML2.IXMLDOMElement, strPDK As String
      strPDK = objRowElm.getAttribute("pdk")

      objNewDocElm = rpU.InsertElm(mobjGetDocRqElm, "document", False, Nothing, "", False)
      objNewDocElm.setAttribute("type", ftTransfer.fTools.data.GetTaskInpValue("doc-type"))
      objNewDocElm.setAttribute("dkey", strPDK)

      If mstrPdkLst = "" Then
         mstrPdkLst = strPDK
      Else
         mstrPdkLst = mstrPdkLst & "," & strPDK
      End If
   End Sub

   ''' <summary>
   ''' Validates the task inputs, resets the per-run state, logs in and loads the three XML
   ''' resources. It returns True only when every step succeeds. doc-type and indicator-a are
   ''' mandatory.
   ''' </summary>
   Private Function PrepareTask() As Boolean
      ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 1, 6, 1, False), False)

      If ftTransfer.fTools.data.GetTaskInpValue("doc-type") = "" _
            Or ftTransfer.fTools.data.GetTaskInpValue("indicator-a") = "" Then
         alert(ftLang("CblvToolDuplicity", 1, 7, 1, False))
         Exit Function
      End If

      ' Any other value, including an empty one, turns scoring off.
      Select Case ftTransfer.fTools.data.GetTaskInpValue("score-type")
         Case "highest", "lowest"
            mstrScoreType = ftTransfer.fTools.data.GetTaskInpValue("score-type")
         Case Else
            mstrScoreType = "none"
      End Select

      ' Keep-last is on only when the input equals "true", ignoring case.
      mblnKeepLast = (ftTransfer.fTools.data.GetTaskInpValue("keep-last") = "true")

      mlngCaseCounter = 0
      mlngCaseCount = 0
      mstrPdkLst = ""
      ' The value must convert back to the same text and be positive. For example, "0" and
      ' negative numbers are rejected, and so is "05" if the converter returns 5, since CStr gives
      ' "5".
      If ftTransfer.fTools.data.GetTaskInpValue("cases-max") <> "" Then
         mlngCaseCount = rpU.ConvStrToLngLng(ftTransfer.fTools.data.GetTaskInpValue("cases-max"))
         If CStr(mlngCaseCount) <> ftTransfer.fTools.data.GetTaskInpValue("cases-max") Or mlngCaseCount <= 0 Then
            alert(ftLang("CblvToolDuplicity", 4, 3, 1, False))
            Exit Function
         End If
      End If

      If Not ftTransfer.fTools.ServerLogin() Then Exit Function
      ' If no stored tool settings exist, an empty settings root is loaded instead, so the object
      ' is always usable.
      If Not mobjSetts.Load("tool-settings", "", "", 0, "", False) Then mobjSetts.LoadByXML("tool-settings", "<?xml version='1.0' encoding='utf-8'?><fxn-duplicity-reducer-settings></fxn-duplicity-reducer-settings>", "", "", 0, "", False)

      ' The reduce template and the document structure are both loaded for the task's document
      ' type. A failure copies the loader's error into mobjError.
      If Not mobjRDTemp.Load("doc-dupl-reds", "R0000001", ftTransfer.fTools.data.GetTaskInpValue("doc-type"), 0, "", True) Then
         mobjError.AdoptContent(mobjRDTemp.Error_Renamed)
         Exit Function
      End If

      If Not mobjDcStct.Load("doc-structure", "R0000001", ftTransfer.fTools.data.GetTaskInpValue("doc-type"), 0, "", True) Then
         mobjError.AdoptContent(mobjDcStct.Error_Renamed)
         Exit Function
      End If
      ' This runs on the structure before any lookup in this class that selects on its way
      ' attributes.
      ftTransfer.fTools.Utils.FilDocStrcWay(mobjDcStct.DocumentElement.firstChild, "")
      SetReqDocAsNew()

      PrepareTask = True

      ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 1, 8, 1, False), False)
   End Function

   ''' <summary>
   ''' Resets the get-document request so that mobjGetDocRqElm points to an empty get-document
   ''' element. XPath is set because later selections on this document use XPath syntax.
   ''' </summary>
   Private Sub SetReqDocAsNew()
      mobjGetDocReq.async = False
      mobjGetDocReq.setProperty("SelectionLanguage", "XPath")
      mobjGetDocReq.loadXML("<?xml version='1.0' encoding='utf-8'?><request><get-document/></request>")
      mobjGetDocRqElm = mobjGetDocReq.documentElement.firstChild
   End Sub

   ''' <summary>
   ''' Builds and runs a self-join. main is joined to next on equal identifier columns, a different
   ''' pdk and a non-deleted next row. Requiring next.pdk to be non-null keeps only rows that have
   ''' at least one partner, and DISTINCT collapses several partners into one row per main document.
   ''' </summary>
   Private Function SelectDuplicityList() As Boolean

      Dim blnIdentA As Boolean = False, blnIdentB As Boolean = False, blnIdentC As Boolean = False
      Dim blnIdentD As Boolean = False, blnIdentE As Boolean = False, blnIdentF As Boolean = False
      Dim strSQLQuery As String, strIdentA As String, strIdentB As String, strIdentC As String
      Dim strIdentD As String, strIdentE As String, strIdentF As String
      Dim strRepeats As String, strCondition As String, strNextCond As String

      ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 1, 9, 1, False), False)
      ' The table name is read from the template's mainTab variable, with its surrounding
      ' apostrophes removed.
      strRepeats = rpU.PickUpFromApostrophes(rpU.GetChildNdAttr(mobjRDTemp.DocumentElement, "*[local-name()='variable' and @name='mainTab']", "select"))

      strNextCond = ""
      ' The user condition filters main in WHERE. A copy with " main." rewritten to " next." is
      ' added to the join so partners meet it too. For example, "main.cnt > 1" becomes " AND
      ' next.cnt > 1". Only occurrences preceded by a space are rewritten.
      strCondition = Trim(ftTransfer.fTools.data.GetTaskInpValue("condition"))
      If strCondition <> "" Then
         strNextCond = " " & strCondition
         strNextCond = " AND " & strNextCond.Replace(" main.", " next.")
      End If

      strSQLQuery = "SELECT DISTINCT main.pdk as 'pdk'"
      If mstrScoreType <> "none" Then
         strSQLQuery = strSQLQuery & ", main.xc_scr as 'score'"
      End If

      ' Each call returns the column name for an 8-digit element id and sets its flag when the
      ' element is numeric. Errors from all six calls are checked once, after the last call.
      strIdentA = PrepareIdentifier(ftTransfer.fTools.data.GetTaskInpValue("indicator-a"), blnIdentA)
      strIdentB = PrepareIdentifier(ftTransfer.fTools.data.GetTaskInpValue("indicator-b"), blnIdentB)
      strIdentC = PrepareIdentifier(ftTransfer.fTools.data.GetTaskInpValue("indicator-c"), blnIdentC)
      strIdentD = PrepareIdentifier(ftTransfer.fTools.data.GetTaskInpValue("indicator-d"), blnIdentD)
      strIdentE = PrepareIdentifier(ftTransfer.fTools.data.GetTaskInpValue("indicator-e"), blnIdentE)
      strIdentF = PrepareIdentifier(ftTransfer.fTools.data.GetTaskInpValue("indicator-f"), blnIdentF)
      If mobjError.Number <> 0 Then Exit Function

      If strIdentA <> "" Then strSQLQuery = strSQLQuery & ", main." & strIdentA & " as 'identA'"
      If strIdentB <> "" Then strSQLQuery = strSQLQuery & ", main." & strIdentB & " as 'identB'"
      If strIdentC <> "" Then strSQLQuery = strSQLQuery & ", main." & strIdentC & " as 'identC'"
      If strIdentD <> "" Then strSQLQuery = strSQLQuery & ", main." & strIdentD & " as 'identD'"
      If strIdentE <> "" Then strSQLQuery = strSQLQuery & ", main." & strIdentE & " as 'identE'"
      If strIdentF <> "" Then strSQLQuery = strSQLQuery & ", main." & strIdentF & " as 'identF'"

      ' A LEFT JOIN combined with the later next.pdk IS NOT NULL test behaves like an inner join
      ' that keeps only rows with a duplicate.
      strSQLQuery = strSQLQuery & " FROM dbo." & strRepeats & "-!- as main LEFT JOIN dbo." & strRepeats & "-!- as next ON next.xc_del = 0 AND main.pdk <> next.pdk" & strNextCond

      If strIdentA <> "" Then strSQLQuery = strSQLQuery & " AND main." & strIdentA & " = next." & strIdentA
      If strIdentB <> "" Then strSQLQuery = strSQLQuery & " AND main." & strIdentB & " = next." & strIdentB
      If strIdentC <> "" Then strSQLQuery = strSQLQuery & " AND main." & strIdentC & " = next." & strIdentC
      If strIdentD <> "" Then strSQLQuery = strSQLQuery & " AND main." & strIdentD & " = next." & strIdentD
      If strIdentE <> "" Then strSQLQuery = strSQLQuery & " AND main." & strIdentE & " = next." & strIdentE
      If strIdentF <> "" Then strSQLQuery = strSQLQuery & " AND main." & strIdentF & " = next." & strIdentF

      strSQLQuery = strSQLQuery & " WHERE main.xc_del = 0 AND next.pdk IS NOT NULL"

      ' Empty identifiers never count as duplicates. A numeric column excludes 0 and NULL, and a
      ' text column excludes '' and NULL, for example NOT(main.col = 0 OR main.col IS NULL).
      If strIdentA <> "" Then strSQLQuery = strSQLQuery & " AND NOT(main." & strIdentA & " = " & IIf(blnIdentA, "0", "''") & " OR main." & strIdentA & " IS NULL)"
      If strIdentB <> "" Then strSQLQuery = strSQLQuery & " AND NOT(main." & strIdentB & " = " & IIf(blnIdentB, "0", "''") & " OR main." & strIdentB & " IS NULL)"
      If strIdentC <> "" Then strSQLQuery = strSQLQuery & " AND NOT(main." & strIdentC & " = " & IIf(blnIdentC, "0", "''") & " OR main." & strIdentC & " IS NULL)"
      If strIdentD <> "" Then strSQLQuery = strSQLQuery & " AND NOT(main." & strIdentD & " = " & IIf(blnIdentD, "0", "''") & " OR main." & strIdentD & " IS NULL)"
      If strIdentE <> "" Then strSQLQuery = strSQLQuery & " AND NOT(main." & strIdentE & " = " & IIf(blnIdentE, "0", "''") & " OR main." & strIdentE & " IS NULL)"
      If strIdentF <> "" Then strSQLQuery = strSQLQuery & " AND NOT(main." & strIdentF & " = " & IIf(blnIdentF, "0", "''") & " OR main." & strIdentF & " IS NULL)"

      If strCondition <> "" Then
         strSQLQuery = strSQLQuery & " AND (" & strCondition & ") "
      End If

      ' Sorting by the identifier columns makes equal rows adjacent, and RunDuplicityReducer's
      ' neighbour test depends on that. identA always comes first, because PrepareTask requires
      ' indicator-a.
      strSQLQuery = strSQLQuery & " ORDER BY "
      If strIdentA <> "" Then strSQLQuery = strSQLQuery & "identA"
      If strIdentB <> "" Then strSQLQuery = strSQLQuery & ", identB"
      If strIdentC <> "" Then strSQLQuery = strSQLQuery & ", identC"
      If strIdentD <> "" Then strSQLQuery = strSQLQuery & ", identD"
      If strIdentE <> "" Then strSQLQuery = strSQLQuery & ", identE"
      If strIdentF <> "" Then strSQLQuery = strSQLQuery & ", identF"

      ' Within a group, the row to keep must sit at the end PreservedPdk reads. With "highest" and
      ' keep-first the order is DESC, so the top score comes first. Keep-last flips the direction
      ' so that score lands at the end. pdk breaks ties.
      If mstrScoreType <> "none" Then
         strSQLQuery = strSQLQuery & ", score"
         If mstrScoreType = "lowest" Then
            strSQLQuery = strSQLQuery & IIf(mblnKeepLast, " DESC", " ASC")
         ElseIf mstrScoreType = "highest" Then
            strSQLQuery = strSQLQuery & IIf(mblnKeepLast, " ASC", " DESC")
         End If
      End If

      strSQLQuery = strSQLQuery & ", pdk"

      ' No node list is treated as a query failure, which is recorded as error 456 with the
      ' client's message.
      mobjDuplNdLst = ftTransfer.fTools.Client.GetFxnSqlQryResultNdLst(strSQLQuery, "duplicity", True, False)

      If mobjDuplNdLst Is Nothing Then
         With mobjError
            .ClassName = "CblvToolDuplicity"
            .Description = ftLang("CblvToolDuplicity", 2, 1, 1, False) & vbNewLine & ftTransfer.fTools.Client.sError
            .Number = 456
            .ProcedureName = "SelectDuplicityList"
         End With
         Exit Function
      End If

      mlngDplCnt = mobjDuplNdLst.length()
      ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 2, 2, 1, False) & mlngDplCnt, False)

      Return True
   End Function

   ''' <summary>
   ''' Starts an empty key-converter, fetches the group's documents, and adds entries for up to five
   ''' reference identifiers. Empty inputs are skipped inside AddIdToKeyConverter.
   ''' </summary>
   Private Function SetKeyConverter() As Boolean
      mobjKeyConverter.async = False
      mobjKeyConverter.setProperty("SelectionLanguage", "XPath")
      mobjKeyConverter.loadXML("<?xml version='1.0' encoding='utf-8'?><key-converter/>")

      If Not GetThisDuplicityDocs() Then Exit Function
      If Not AddIdToKeyConverter(ftTransfer.fTools.data.GetTaskInpValue("indicator-ra")) Then Exit Function
      If Not AddIdToKeyConverter(ftTransfer.fTools.data.GetTaskInpValue("indicator-rb")) Then Exit Function
      If Not AddIdToKeyConverter(ftTransfer.fTools.data.GetTaskInpValue("indicator-rc")) Then Exit Function
      If Not AddIdToKeyConverter(ftTransfer.fTools.data.GetTaskInpValue("indicator-rd")) Then Exit Function
      If Not AddIdToKeyConverter(ftTransfer.fTools.data.GetTaskInpValue("indicator-re")) Then Exit Function
      Return True
   End Function

   ''' <summary>
   ''' Sends the pending get-document request and keeps the response for AddIdToKeyConverter. An
   ''' empty response is recorded as error 458.
   ''' </summary>
   Private Function GetThisDuplicityDocs() As Boolean
      mobjOrigDpDocsElm = ftTransfer.fTools.Client.GetXMLFromServer(mobjGetDocReq.documentElement, "", True, False, False, Nothing, False, "")
      If mobjOrigDpDocsElm Is Nothing Then
         With mobjError
            .ClassName = "CblvToolDuplicity"
            .Description = ftLang("CblvToolDuplicity", 2, 3, 1, False) & ftTransfer.fTools.Client.sError
            .Number = 458
            .ProcedureName = "SetKeyConverter"
         End With
         Exit Function
      End If
      Return True
   End Function

   ''' <summary>
   ''' Compares the elements at one identifier path between the preserved document and the group's
   ''' other documents. In the add-repeats pass, values found only in other documents are copied
   ''' into the preserved document, which is then saved and fetched again. The function then calls
   ''' itself once with blnRepatsCopied True for the second pass.
   ''' </summary>
   Private Function AddIdToKeyConverter(ByRef strIdValue As String, Optional ByRef blnRepatsCopied As Boolean = False) As Boolean

      Dim objDocElm As MSXML2.IXMLDOMElement, objDupElm As MSXML2.IXMLDOMElement
      Dim objDupElemElms As MSXML2.IXMLDOMNodeList, objSegmElm As MSXML2.IXMLDOMElement
      Dim blnAsNumber As Boolean = False
      Dim objVerElm As MSXML2.IXMLDOMElement, objSegmElm2 As MSXML2.IXMLDOMElement
      Dim objKeyElm As MSXML2.IXMLDOMElement
      Dim strNewReference As String, blnAddRepeat As Boolean, strSegmGenRef As String
      Dim strDupl As String, strDupSegm As String, blnChanges As Boolean, strKeyName As String
      Dim strKeyValue As String, objSetElm As MSXML2.IXMLDOMElement
      Dim strSetGenRef As String

      ' Copying happens only in the first pass. The recursive call passes True, so that pass runs
      ' with blnAddRepeat False.
      If ftTransfer.fTools.data.GetTaskInpValue("add-repeats") = "true" And Not blnRepatsCopied Then blnAddRepeat = True

      strDupl = Trim(strIdValue)
      If strDupl = "" Then
         Return True
      End If
      ' With blnGetWay set, the function returns the element's way path, which is appended below
      ' as a relative XPath step.
      strDupl = PrepareIdentifier(strDupl, blnAsNumber, True)
      If mobjError.Number <> 0 Then Exit Function

      On Error GoTo L1
      ' From here on, any runtime error jumps to L1 and is recorded as error 459, prefixed with
      ' strDupSegm.
      objDocElm = mobjOrigDpDocsElm.selectSingleNode("/*/document-set/*[@dkey='" & PreservedPdk & "']")
      If objDocElm Is Nothing Then Err.Raise(1, "", ftLang("CblvToolDuplicity", 2, 4, 1, False) & PreservedPdk & ftLang("CblvToolDuplicity", 2, 4, 2, False))

      strDupSegm = ftLang("CblvToolDuplicity", 2, 5, 1, False) & strDupl & ftLang("CblvToolDuplicity", 2, 5, 2, False)

      ' Selects the identifier's elements with non-empty text in every document of the response
      ' except the preserved one.
      objDupElemElms = mobjOrigDpDocsElm.selectNodes("/*/document-set/*[@dkey!=" & PreservedPdk & "]" & strDupl & "[.!='']")
      For Each objDupElm In objDupElemElms
         ' Looks for an element at the same path in the preserved document with exactly the same
         ' text.
         objSegmElm = objDocElm.selectSingleNode("." & strDupl & "[.='" & objDupElm.text & "']")
         If Not objSegmElm Is Nothing Then
            If Not blnAddRepeat Then
               For Each objSegmElm2 In objSegmElm.selectNodes("ancestor-or-self::*[@skey]")
                  strNewReference = "/" & rpU.SubstrAfter(rpU.SubstrAfter(rpU.GetElemRefGnrl(objSegmElm2), "/document-set/"), "/")
                  ftTransfer.alert(ftLang("CblvToolDuplicity", 2, 6, 1, False))
                  End
                  strSegmGenRef = "/" & rpU.SubstrAfter(rpU.SubstrAfter(rpU.GetElemRefGnrl(objSegmElm), "/document-set/"), "/")

                  strKeyName = "fsk" & rpU.GetAttribute(mobjDcStct.SelectSingleNode("//*[@way='" & strNewReference & "']"), "xds-id")
                  strKeyValue = rpU.GetAttribute(objDupElm.selectSingleNode(rpU.GetRelRefBetweenGnrl(strSegmGenRef, strNewReference)), "skey")
                  If mobjKeyConverter.selectSingleNode("/*/key[@name='" & strKeyName & "' and @orig='" & strKeyValue & "']") Is Nothing Then
                     objKeyElm = rpU.InsertElm(mobjKeyConverter.documentElement, "key", False, Nothing, "", False)
                     objKeyElm.setAttribute("name", strKeyName)
                     objKeyElm.setAttribute("orig", strKeyValue)
                     objKeyElm.setAttribute("new", objSegmElm2.getAttribute("skey"))
                  End If
               Next
            End If
         Else
            If blnAddRepeat Then
               ' ancestor-or-self is a reverse axis in XPath, so position()=last() picks the
               ' outermost ancestor that carries skey. That whole repeat block is what gets
               ' copied.
               objVerElm = objDupElm.selectSingleNode("ancestor-or-self::*[@skey][position()=last()]")
               If Not objVerElm Is Nothing Then
                  ' The parent's reference is cut after "/document-set/" and the step that follows
                  ' it, leaving a path relative to the document element. An empty result means the
                  ' parent is the document itself.
                  strSetGenRef = rpU.GetElemRefGnrl(objVerElm.parentNode)
                  strSetGenRef = rpU.SubstrAfter(rpU.SubstrAfter(strSetGenRef, "/document-set/"), "/")

                  If strSetGenRef = "" Then
                     objSetElm = objDocElm
                  Else
                     objSetElm = objDocElm.selectSingleNode(strSetGenRef)
                  End If

                  ' The copy gets "#" in front of its skey, for example "03" becomes "#03". The
                  ' existence check skips a block already copied, so a repeated pass does not
                  ' duplicate it.
                  If objSetElm.selectSingleNode(objVerElm.nodeName & "[@skey='#" & objVerElm.getAttribute("skey") & "']") Is Nothing Then
                     objVerElm = objSetElm.appendChild(objVerElm.cloneNode(True))
                     objVerElm.setAttribute("skey", "#" & objVerElm.getAttribute("skey"))
                     MarkAllElemsChanged(objVerElm, strSetGenRef)

                     blnChanges = True
                  End If
               End If
            End If
         End If

      Next
      ' A save result of 0 is turned into an L1 error with the save message. After a successful
      ' save the documents are fetched again, so the second pass sees the copies.
      If blnChanges Then
         If ftTransfer.fTools.Client.SaveSingleDocument(objDocElm, True) = 0 Then
            strDupSegm = ftLang("CblvToolDuplicity", 2, 7, 1, False) & ftTransfer.fTools.Client.sError
            GoTo L1
         Else
            If Not GetThisDuplicityDocs() Then
               Exit Function
            End If
         End If
      End If

      If blnAddRepeat Then
         AddIdToKeyConverter = AddIdToKeyConverter(strIdValue, True)
      Else
         AddIdToKeyConverter = True
      End If

      On Error GoTo 0
      Exit Function

' Common failure exit: description and code 459 are stored, and the function returns False.
L1: With mobjError
         .ClassName = "CblvToolDuplicity"
         .Description = strDupSegm & Err.Description
         .Number = 459
         .ProcedureName = "AddIdToKeyConverter"
      End With
   End Function

   ''' <summary>
   ''' Uses the structure definition of a copied segment to flag its data. Editable element
   ''' definitions (type e, not read-only, no auto-id, src-m not f) have their data elements marked
   ''' changed. Key-reference elements are marked change-key, and nested skeys are reset.
   ''' </summary>
   Private Sub MarkAllElemsChanged(ByRef objSegmElm As MSXML2.IXMLDOMElement, ByRef strParGenRef As String)
      Dim objOrigDocSegm As MSXML2.IXMLDOMElement, strSegmGenRef As String, objVarElms As MSXML2.IXMLDOMNodeList
      Dim objDataElms As MSXML2.IXMLDOMNodeList, strSegmWay As String
      Dim objDataElm As MSXML2.IXMLDOMElement

      ' For example, parent "a/b" and node "c" give "a/b/c". An empty parent gives just "c".
      strSegmGenRef = IIf(strParGenRef = "", "", strParGenRef & "/") & objSegmElm.nodeName
      objOrigDocSegm = mobjDcStct.SelectSingleNode("/*/*[1]/" & strSegmGenRef)
      If objOrigDocSegm Is Nothing Then Exit Sub

      objVarElms = objOrigDocSegm.selectNodes("descendant-or-self::*[@type='e' and @acs!='r' and not(@auto-id[.='y']) and @src-m!='f']")
      For Each objOrigDocSegm In objVarElms
         strSegmWay = ftTransfer.fTools.Utils.GetWayAttrib(objOrigDocSegm)
         ' Drops the first Len(strSegmGenRef)+2 characters of the way, leaving a path relative to
         ' the segment. An empty remainder means the segment itself, hence ".".
         strSegmWay = Mid(strSegmWay, Len(strSegmGenRef) + 3)
         If strSegmWay = "" Then strSegmWay = "."
         objDataElms = objSegmElm.selectNodes(strSegmWay)
         For Each objDataElm In objDataElms
            objDataElm.setAttribute("changed", "true")
         Next
      Next

      objDataElms = objSegmElm.selectNodes("descendant-or-self::*[@fdk[.!=''] or fsk[.!='']]")
      For Each objDataElm In objDataElms
         objDataElm.setAttribute("change-key", "true")
      Next

      ' .// excludes the segment itself, so the copy keeps the "#"-prefixed skey set by the
      ' caller, while every nested block gets "#01".
      objDataElms = objSegmElm.selectNodes(".//*[@skey]")
      For Each objDataElm In objDataElms
         objDataElm.setAttribute("skey", "#01")
      Next
   End Sub

   ''' <summary>
   ''' Resolves an identifier input. An 8-digit value is looked up as an element's xds-id in the
   ''' structure and needs a dtw attribute. blnAsNumber is only ever set True, never reset, so
   ''' callers start it at False. The result is either the way path or the element's short names
   ''' joined by "_".
   ''' </summary>
   Private Function PrepareIdentifier(ByRef strIdentVal As String, ByRef blnAsNumber As Boolean, Optional ByRef blnGetWay As Boolean = False) As String
      Dim objSegmElm As MSXML2.IXMLDOMElement, strDupl As String, objZNodeList As MSXML2.IXMLDOMNodeList
      Dim objZNode As MSXML2.IXMLDOMElement, objDtw As Object

      PrepareIdentifier = ""

      If strIdentVal = "" Then Exit Function
      If Len(strIdentVal) = 8 Then
         If rpU.SelectOnlyDigits(strIdentVal, False, False, False) = strIdentVal Then
            ' xds-id is compared without quotes, so the match is numeric.
            objSegmElm = mobjDcStct.SelectSingleNode("/*/*//*[@type='e' and @xds-id=" & strIdentVal & "]")
            strDupl = ftLang("CblvToolDuplicity", 2, 8, 1, False)
            If objSegmElm Is Nothing Then GoTo L1
            If IsDBNull(objSegmElm.getAttribute("dtw")) Then GoTo L1

            objDtw = objSegmElm.getAttribute("dtw")
            ' Currency, number, boolean and nkey types compare against 0 rather than '' in the
            ' empty-value filter.
            If objDtw = "curr" OrElse objDtw = "numb" OrElse objDtw = "bool" OrElse objDtw = "nkey" Then
               blnAsNumber = True
            End If

            If blnGetWay Then
               PrepareIdentifier = ftTransfer.fTools.Utils.GetWayAttrib(objSegmElm)
            Else
               ' For example, short values "ab" then "cd" build "_ab_cd", and Mid(...,2) drops the
               ' leading underscore to give "ab_cd".
               objZNodeList = objSegmElm.selectNodes("ancestor-or-self::*[@short]")
               For Each objZNode In objZNodeList
                  PrepareIdentifier = PrepareIdentifier & "_" & objZNode.getAttribute("short")
               Next
               PrepareIdentifier = Mid(PrepareIdentifier, 2)
            End If

            Exit Function
         End If
      End If

      ' When a way is requested, an input that is not an 8-digit id must contain an underscore,
      ' otherwise it is rejected as error 457.
      If blnGetWay Then
         strDupl = ftLang("CblvToolDuplicity", 2, 9, 1, False)
         If InStr(1, strIdentVal, "_", CompareMethod.Text) = 0 Then
            GoTo L1
         End If
      Else
         strDupl = ftLang("CblvToolDuplicity", 3, 1, 1, False)
         If Left(strIdentVal, 1) <> "" Then
            GoTo L1
         End If
      End If

      PrepareIdentifier = strIdentVal
      Exit Function

L1: With mobjError
         .ClassName = "CblvToolDuplicity"
         .Description = strDupl & ftLang("CblvToolDuplicity", 3, 2, 1, False) & strIdentVal & ftLang("CblvToolDuplicity", 3, 2, 2, False)
         .Number = 457
         .ProcedureName = "PrepareIdentifier"
      End With
   End Function

   ''' <summary>
   ''' Runs the template's selects query for the group's redundant keys and leaves the response in
   ''' mobjRespElm for DoSaveReduce. It returns False with no error number when there is no template
   ''' or nothing to reduce, and with error 444 when the server reports a query error.
   ''' </summary>
   Private Function SelectNextDocs() As Boolean
      Dim objVariableElm As MSXML2.IXMLDOMElement, objSelectNode As MSXML2.IXMLDOMElement
      Dim strRedundantsList As String

      ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 3, 3, 1, False), False)

      ' The template is reloaded for every group because the placeholder below is replaced in
      ' place. Without the reload, later groups would keep the first group's key list.
      If Not mobjRDTemp.Load("doc-dupl-reds", "R0000001", ftTransfer.fTools.data.GetTaskInpValue("doc-type"), 0, "", True) Then
         mobjError.AdoptContent(mobjRDTemp.Error_Renamed)
         Exit Function
      End If

      objVariableElm = mobjRDTemp.SelectSingleNode("/*/*[local-name()='template' and @name='selects']")

      If objVariableElm Is Nothing Then
         ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 3, 4, 1, False), False)
         Exit Function
      End If

      strRedundantsList = RedundantPdkList
      If strRedundantsList = "" Then
         ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 3, 5, 1, False) & " pdk = " & mstrPdkLst, False)
         Exit Function
      End If

      For Each objSelectNode In objVariableElm.selectNodes("sql-query/select")
         ' Replaces the placeholder, ignoring case, with the redundant keys, for example "12,13".
         objSelectNode.text = Replace(objSelectNode.text, "##redundants##", strRedundantsList, , , CompareMethod.Text)
      Next

      mobjReqDoc.loadXML("<?xml version='1.0' encoding='utf-8'?><request/>")
      mobjReqDoc.documentElement.appendChild(objVariableElm.firstChild.cloneNode(True))

      mobjRespElm = ftTransfer.fTools.Client.GetXMLFromServer(mobjReqDoc.documentElement, "", True, False, False, Nothing, False, "")
      If Not mobjRespElm.selectSingleNode("sql-query-result/error") Is Nothing Then
         With mobjError
            .ClassName = "CblvToolDuplicity"
            .Description = ftLang("CblvToolDuplicity", 3, 6, 2, False) & vbNewLine & rpU.GetAttribute(mobjRespElm.selectSingleNode("sql-query-result/error"), "detail")
            .Number = 444
            .ProcedureName = "SelectNextDocs"
         End With
         Exit Function
      End If

      ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 3, 6, 1, False), False)
      Return True
   End Function

   ''' <summary>
   ''' Fills the template's XSLT parameters, transforms the selects response together with the key
   ''' converter into a save request, sends it, and checks the save result. Only a clean save
   ''' increments mlngCaseCounter.
   ''' </summary>
   Private Function DoSaveReduce() As Boolean

      ' The redundant list is passed as a quoted string literal, while the preserved key is
      ' inserted unquoted as an expression. The two flags become true() or false().
      rpU.SetChildNdAttr(mobjRDTemp.DocumentElement, "*[local-name()='param' and @name='redundantPdkList']", "select", "'" & RedundantPdkList & "'", False)
      rpU.SetChildNdAttr(mobjRDTemp.DocumentElement, "*[local-name()='param' and @name='preservedPdk']", "select", PreservedPdk, False)
      rpU.SetChildNdAttr(mobjRDTemp.DocumentElement, "*[local-name()='param' and @name='joinRefsOnRemoved']", "select", IIf(ftTransfer.fTools.data.GetTaskInpValue("insert-bin-refs") = "true", "true()", "false()"), False)
      rpU.SetChildNdAttr(mobjRDTemp.DocumentElement, "*[local-name()='param' and @name='keepAttachs']", "select", IIf(ftTransfer.fTools.data.GetTaskInpValue("keep-attachs") = "true", "true()", "false()"), False)
      If Not mobjKeyConverter.documentElement Is Nothing Then
         mobjRespElm.appendChild(mobjKeyConverter.documentElement)

      End If

      ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 3, 7, 1, False), False)

      Try
         ' If the transform throws, the first 1000 characters of its input are logged for
         ' diagnosis, and the group fails.
         mobjRespElm.transformNodeToObject(mobjRDTemp.DOM, mobjReqDoc)
      Catch ex As Exception
         ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 3, 8, 1, False) & Left(mobjRespElm.xml, 1000), False)
         Exit Function
      End Try

      mobjRespElm = ftTransfer.fTools.Client.GetXMLFromServer(mobjReqDoc.documentElement, "", True, False, False, Nothing, False, "")
      If mobjRespElm Is Nothing Then
         ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 3, 9, 1, False) & ftTransfer.fTools.Client.sError, False)
         Exit Function
      End If

      ' mobjError.Description holds the save error detail. An empty value means the save
      ' succeeded.
      mobjError.Description = rpU.GetChildNdAttr(mobjRespElm, "save-result/error", "detail")
      If mobjError.Description <> "" Then
         ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 4, 1, 1, False) & mobjError.Description, False)
         Exit Function
      End If

      mlngCaseCounter += 1
      ftTransfer.fTools.AddFormInfo(ftLang("CblvToolDuplicity", 4, 2, 1, False), False)

      Return True
   End Function

End Class
