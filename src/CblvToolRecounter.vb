' Recalculates field values in server documents of one type from a per-role recount plan, and
' saves back only the documents whose values changed. Both the run-recounter command and the main
' run driver lead to RunRecounterTask. It reads the task inputs, queries the document keys, loads
' the plan and walks the keys in batches through RecountBatch. Each batch fetches its documents in
' one server request, passes each one to RecountOneDoc, and posts the changed copies in one save
' request. Option Compare Text makes every string test here case-insensitive, including the
' changed-value check.
Option Compare Text

Friend Class CblvToolRecounter
    Implements _CblvToolCLASS

#Region "Properties"

    Public ReadOnly Property Settings() As CdatTlsXML Implements _CblvToolCLASS.Settings
        Get
            ' No XML settings object is kept for this tool, so callers get Nothing.
            Return Nothing
        End Get
    End Property

    '---PRIVATE---------------------------------------
    Private mobjTxtProt As New CDatTxtProtocol
    Private mobjCalculr As New CblvToolRecCalc
    ''' <summary>
    ''' Counts the documents queued for saving in the current run, despite its Boolean-style prefix;
    ''' it is reset at the start of each run.
    ''' </summary>
    Private mblnChngdDocCntr As Integer
    ''' <summary>
    ''' Folder for the per-document detail protocol files; it is only set when detail logging is
    ''' switched on for the run.
    ''' </summary>
    Private mstrDtProtMainPth As String
    '-------------------------------------------------

    Public ReadOnly Property Error_Renamed() As CError Implements _CblvToolCLASS.Error_Renamed
        Get
            Return mobjError
        End Get
    End Property
    ''' <summary>
    ''' Filled by MakeError, by HasTheClientError or from the plan loader's error; it is not cleared
    ''' between runs, so it can still hold an earlier run's content.
    ''' </summary>
    Private mobjError As New CError

    ''' <summary>
    ''' Counts every document RecountOneDoc processed, changed or not.
    ''' </summary>
    Private mlngDocCounter As Integer
    Public ReadOnly Property Counter() As Integer
        Get
            Return mlngDocCounter
        End Get
    End Property

    Public ReadOnly Property ChngCounter() As Integer
        Get
            Return mblnChngdDocCntr
        End Get
    End Property

    ''' <summary>
    ''' Reset to zero each run, but nothing in this class increments it, so the reported error count
    ''' stays 0.
    ''' </summary>
    Private mlngErrCounter As Integer
    Public ReadOnly Property ErrCounter() As Integer
        Get
            Return mlngErrCounter
        End Get
    End Property
#End Region

#Region "Driver inherited from the class _CblvToolCLASS"
    '!!! RETURN VALUES SHOULD BE, IN GENERAL, TOOLTASK DRIVERS DEPENDED:
    ' WITHIN RUN-TOOL-TASK DRIVER:
    ' TRUE: CONTINUE, FALSE: ABORT, SCRAP RESULT (CASCADE IN FURTHER PARENT INSTANCES)
    ' WITHIN ADD/DUPLICATE/REMOVE-TOOL-TASK DRIVER:
    ' TRUE: CONTINUE, FALSE: ABORT, DO NOT SCRAP RESULT (DONT CASCADE IN FURTHER PARENT INSTANCES)
    ' WITHIN OPEN/READY-TOOL-TASK DRIVER:
    ' ! CALLED BEFORE ANY RUN TOOL/TASK INSTANCE
    ' TRUE: CONTINUE, FALSE: BREAK WHOLE PROCESS/CYCLE
    '-------------------------------------------------------------------------------
    Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
        '---handles inputs from form or other tools
        'VALID INPUT REFERENCES:
        'strInputType = command
        '   strInputName = run-recounter
        'rets: true: continue, false: abort

        If strInputType = "command" And strInputName = "run-recounter" Then
            ' A failed run shows mobjError to the user and returns False (the function's default),
            ' which tells the caller to abort.
            If Not RunRecounterTask() Then
                ftTransfer.fTools.ShowPossibleError(mobjError)
                Exit Function
            End If
        End If

        ' Any other input, including an unknown type or name, is accepted and returns True.
        InputDriver = True

    End Function

    Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
        OpenToolDriver = True
    End Function
    Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
        OpenTaskDriver = True
    End Function
    Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
    End Sub
    Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
    End Sub
    Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
        ' Unlike InputDriver, a failure here is passed to the caller as False without showing
        ' mobjError.
        RunToolMainDriver = RunRecounterTask()
    End Function

    Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
        CloseToolDriver = True
    End Function
    Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
        CloseTaskDriver = True
    End Function

    Public Function AddTaskDriver(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.AddTaskDriver
        AddTaskDriver = True
    End Function
    Public Function DuplicateTaskRequest(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.DuplicateTaskRequest
        DuplicateTaskRequest = True
    End Function
    Public Function RemoveTaskDriver() As Boolean Implements _CblvToolCLASS.RemoveTaskDriver
        RemoveTaskDriver = True
    End Function
#End Region

#Region "Get Tool Settings not needed"
    Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
        ' Always returns an empty string, because no tool settings are stored.
        Return ""
    End Function
#End Region

#Region "Recounter methods"
    ''' <summary>
    ''' Returns True only after all batches finish; every early exit returns the default False, and
    ''' most of them fill mobjError first.
    ''' </summary>
    Public Function RunRecounterTask() As Boolean
        Dim objFNdLst As MSXML2.IXMLDOMNodeList
        Dim objPlan As New CdatTlsXML
        Dim objDetProt As New CdatTlsXML
        Dim lngFrom As Integer
        Dim lngBatch As Integer
        Dim strDocType As String
        Dim strPrim As String
        Dim dtmDate As Date

        ' If saving the task or the server login fails, the function exits without touching
        ' mobjError, so any reporting is left to those calls.
        If Not ftTransfer.fTools.data.Settings.ActualToolTaskSave() Then Exit Function

        ' Counters are reset before the run so Counter, ChngCounter and ErrCounter describe only
        ' the latest run.
        mblnChngdDocCntr = 0
        mlngDocCounter = 0
        mlngErrCounter = 0

        If Not ftTransfer.fTools.ServerLogin() Then Exit Function

        lngBatch = CInt(rpU.ConvStrToDbl(ftTransfer.fTools.data.GetTaskInpValue("batch-size")))
        strDocType = ftTransfer.fTools.data.GetTaskInpValue("doc-type")
        strPrim = ftTransfer.fTools.data.GetTaskInpValue("select")

        ' Or evaluates all three tests, which is harmless here; a batch size that is below 1 after
        ' conversion, or a missing type or select value, stops the run with error text 1,1.
        If lngBatch < 1 Or strDocType = "" Or strPrim = "" Then
            MakeError(ftLang("CblvToolRecounter", 1, 1, 1, False), "RunRecounterTask")
            Exit Function
        End If

        'GET FORM NODES BASED ON TYPE
        objFNdLst = ftTransfer.fTools.Client.GetFxnSqlQryResultNdLst(strPrim, strDocType, True, False)
        ' Because HasTheClientError only looks at the client's error string, it must be checked
        ' right after each client call, before the next call can change that string.
        If HasTheClientError() Then Exit Function

        With ftTransfer.fTools.data.Settings
            recntProps.DoDetProt = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("detail-protocol"))
            ' The detail folder is built and created before the empty-result check, so it can
            ' exist even when no documents are found.
            If recntProps.DoDetProt Then
                objDetProt.SetAsNew("task-spec-file", "", "", 0, "file.xml", False)
                dtmDate = ftTransfer.fTools.Client.GetFxnDate(False, True, False)
                ' The folder pattern is FolderIn\DYYYY-MM\dp-DD, taken from the client's date, so
                ' all runs on the same day share one folder.
                mstrDtProtMainPth = objDetProt.FolderIn & "\D" & Format(dtmDate, "yyyy-MM") & "\dp-" & Format(dtmDate, "dd")
                ftTransfer.fTools.Utils.MakeFolderWay(mstrDtProtMainPth)
            End If
        End With

        If objFNdLst.length = 0 Then
            'NOTHING TO MODIFY
            MakeError(ftLang("CblvToolRecounter", 1, 2, 1, False) & strDocType & ".", "RunRecounterTask")
            Exit Function
        End If

        ' The plan is chosen by the user role folder and the document type, so each role and type
        ' can have its own recount rules.
        If Not objPlan.Load("doc-recount-plan", ftTransfer.fTools.Client.UserRoleSFolder, strDocType, 0, "", False) Then
            mobjError.AdoptContent(objPlan.Error_Renamed)
            Exit Function
        End If

        ' Each child of the plan's root is a section, and each section's children define fields to
        ' recount, so an empty root means nothing to do.
        If objPlan.DocumentElement.childNodes.length = 0 Then
            MakeError(ftLang("CblvToolRecounter", 1, 3, 1, False) & strDocType & ftLang("CblvToolRecounter", 1, 3, 2, False), "RunRecounterTask")
            Exit Function
        End If

        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 1, 4, 1, False) & objFNdLst.length, False)

        ' lngFrom starts at 0. For example, with 120 keys and a batch size of 50, the loop runs
        ' batches 0-49, 50-99 and 100-149, and RecountBatch clamps the last one to 100-119. The
        ' first failed batch stops the run, and earlier batches stay saved.
        While lngFrom < objFNdLst.length
            If Not RecountBatch(objFNdLst, lngFrom, lngFrom + lngBatch - 1, objPlan, strDocType) Then Exit Function
            lngFrom = lngFrom + lngBatch
        End While

        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 1, 5, 1, False), False)
        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 1, 6, 1, False) & mlngDocCounter, False)
        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 1, 7, 1, False) & mblnChngdDocCntr, False)
        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 1, 8, 1, False) & mlngErrCounter, False)
        ftTransfer.fTools.AddFormInfo(" ", False)

        Return True

    End Function

    ''' <summary>
    ''' lngTo is ByRef, but the caller passes an expression, so clamping it here does not affect the
    ''' loop in RunRecounterTask.
    ''' </summary>
    Private Function RecountBatch(ByRef objRowNdLst As MSXML2.IXMLDOMNodeList, ByRef lngFrom As Integer, ByRef lngTo As Integer, ByRef objPlan As CdatTlsXML, ByRef strDocType As String) As Boolean
        Dim objRQD As New MSXML2.DOMDocument60()
        Dim objRQST As MSXML2.IXMLDOMElement
        Dim objR As MSXML2.IXMLDOMElement
        Dim objRd As MSXML2.IXMLDOMElement
        Dim objD As MSXML2.IXMLDOMElement
        Dim i As Integer

        objRQD.loadXML("<?xml version='1.0' encoding='UTF-8'?><request><get-document/></request>")
        objRQST = objRQD.documentElement.firstChild

        ' This keeps the last batch inside the node list, so objRowNdLst(i) never goes past its
        ' end.
        If lngTo >= objRowNdLst.length Then lngTo = objRowNdLst.length - 1

        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 1, 9, 1, False) & lngFrom &
                             ftLang("CblvToolRecounter", 1, 9, 2, False) & lngTo &
                             ftLang("CblvToolRecounter", 1, 9, 3, False), False)

        For i = lngFrom To lngTo
            objRd = objRQST.appendChild(objRQD.createElement("document"))
            objRd.setAttribute("type", strDocType)
            ' Each requested document is identified by the pdk attribute of its row in the key
            ' query result.
            objRd.setAttribute("dkey", ftTransfer.fTools.Utils.GetAttribute(objRowNdLst(i), "pdk"))
        Next

        ' The response's first child is expected to hold one element per requested document, and
        ' the recount loop below reads it that way.
        objR = ftTransfer.fTools.Client.GetXMLFromServer(objRQD.documentElement, "", True, False, False, Nothing, False, "")

        If HasTheClientError() Then Exit Function

        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 2, 1, 1, False), False)

        ' Reloading the same DOM replaces the get request with an empty save request, and objRQST
        ' must be reset to the new child element.
        objRQD.loadXML("<?xml version='1.0' encoding='UTF-8'?><request><save-document/></request>")
        objRQST = objRQD.documentElement.firstChild

        'RECOUNT/COMPARE/SELECT SECTIONS FOR EACH DOC:
        For Each objD In objR.firstChild.childNodes
            ' RecountOneDoc appends a deep copy of the document to objRQST only when a field
            ' changed.
            If Not RecountOneDoc(objD, objPlan, objRQST) Then
                'ADDS OBJ TO RESULT ONLY IF MODIFIED
                Exit Function
            End If

            mlngDocCounter += 1
        Next

        ' If no document changed, no save request is sent, which saves a server round trip.
        If objRQST.childNodes.length > 0 Then
            ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 2, 2, 1, False), False)
            objR = ftTransfer.fTools.Client.GetXMLFromServer(objRQD.documentElement, "", True, False, False, Nothing, False, "")
            If HasTheClientError() Then Exit Function

            ' Only the first error element under save-result is reported; its parent supplies the
            ' document type and key, and the batch then fails, which stops the whole run.
            objR = objR.selectSingleNode("/*/save-result/error")
            If Not objR Is Nothing Then
                ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 2, 3, 1, False) & rpU.GetAttribute(objR.parentNode, "doc-type") & ftLang("CblvToolRecounter", 2, 3, 2, False) & rpU.GetAttribute(objR.parentNode, "orig-dkey") & vbCrLf & ftLang("CblvToolRecounter", 2, 3, 3, False) & objR.getAttribute(ftLang("CblvToolRecounter", 2, 4, 1, False)), True)
                Exit Function
            End If
        Else
            ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 2, 5, 1, False), False)
        End If

        'GOING PROPERLY OUT:
        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 2, 6, 1, False), False)
        Return True
    End Function

    ''' <summary>
    ''' Always returns True; changed fields are rewritten in the fetched document itself and flagged
    ''' with changed="true", which the clone sent for saving carries along.
    ''' </summary>
    Private Function RecountOneDoc(ByRef objDocElm As MSXML2.IXMLDOMElement, ByRef objPlan As CdatTlsXML, ByRef objResElm As MSXML2.IXMLDOMElement) As Boolean
        'PREPREPARE
        Dim objF As MSXML2.IXMLDOMNodeList
        Dim objFld As MSXML2.IXMLDOMElement
        Dim objSd As MSXML2.IXMLDOMElement = Nothing
        Dim objSect As MSXML2.IXMLDOMElement
        Dim objFold As MSXML2.IXMLDOMElement
        ' These per-document counters are Short, so a document with more than 32767 matching
        ' fields would overflow.
        Dim lngTtlCounter As Short
        Dim lngTtlChanged As Short
        Dim blnAny As Boolean
        Dim strBefore As String

        If recntProps.DoDetProt Then
            ' The detail line for each document goes to a file named after the element name and
            ' dkey inside the day's protocol folder.
            recntProps.CntDetailProt.AddLine("", True, mstrDtProtMainPth & "\" & objDocElm.nodeName & "-" & objDocElm.getAttribute("dkey") & ".txt")
            recntProps.CntDetailProt.AddLine(ftLang("CblvToolRecounter", 2, 7, 1, False) & objDocElm.nodeName & ", dkey = " & objDocElm.getAttribute("dkey"), False, "")
        End If

        For Each objSect In objPlan.DocumentElement.childNodes
            For Each objFold In objSect.childNodes
                ' The plan's ref is appended to "." to form a path relative to the document. For
                ' example, ref "/head/total" gives ./head/total[not(@manual[.='true'])], so fields
                ' marked manual="true" are never recounted.
                objF = objDocElm.selectNodes("." & objFold.getAttribute("ref") _
                    & "[not(@manual[.='true'])]")

                For Each objFld In objF
                    lngTtlCounter += 1
                    ' objSd is always Nothing here; the calculator gets the expression, the whole
                    ' document, the current field and the plan's data type, and returns the new
                    ' value as text.
                    strBefore = mobjCalculr.CountExpressToString( _
                           objFold.getAttribute("express"), objDocElm, _
                           objFld, objSd, objFold.getAttribute("d-type"))

                    ' Because of Option Compare Text, a value that differs only in letter case
                    ' counts as unchanged and is not written.
                    If objFld.text <> strBefore Then
                        If recntProps.DoDetProt Then
                            recntProps.CntDetailProt.AddLine(ftLang("CblvToolRecounter", 2, 8, 1, False) &
                                                     objFold.getAttribute("ref") &
                                                     ftLang("CblvToolRecounter", 2, 8, 2, False) &
                                                     objFld.text &
                                                     ftLang("CblvToolRecounter", 2, 8, 3, False) &
                                                     strBefore, False, "")
                        Else
                            recntProps.CntDetailProt.AddLine(ftLang("CblvToolRecounter", 2, 9, 1, False), False, "")
                        End If
                        objFld.text = strBefore
                        objFld.setAttribute("changed", "true")
                        blnAny = True
                        lngTtlChanged += 1
                    End If
                Next
            Next
        Next

        'PROCESS REQUEST SECTION
        If blnAny Then
            ' Cloning leaves the fetched response unchanged in structure and gives the save
            ' request its own copy of the modified document.
            objResElm.appendChild(objDocElm.cloneNode(True))
            mblnChngdDocCntr += 1
        End If

        'WRITE TO THE MAIN PROTOCOLL
        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolRecounter", 3, 1, 1, False) & objDocElm.getAttribute("dkey") &
                                      ftLang("CblvToolRecounter", 3, 1, 2, False) & lngTtlCounter &
                                      ftLang("CblvToolRecounter", 3, 1, 3, False) & lngTtlChanged, False)

        Return True

    End Function

    Private Function HasTheClientError() As Boolean
        ' An empty client error string means no error, and the function returns the default False.
        If ftTransfer.fTools.Client.sError = "" Then Exit Function
        With mobjError
            .ClassName = "CblvToolRecounter"
            .Description = ftLang("CblvToolRecounter", 3, 2, 1, False) & ftTransfer.fTools.Client.sError
            ' Client errors always get number 1000 and procedure "unknown"; unlike MakeError,
            ' nothing is written to the form.
            .Number = 1000
            .ProcedureName = "unknown"
        End With
        Return True
    End Function

#End Region

#Region "Make Error"
    Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0)
        With mobjError
            .ClassName = "CblvToolRecounter"
            .Description = ftLang("CblvToolRecounter", 3, 3, 1, False) & strDescr
            ' With the defaults, an error gets number 2000 and procedure "unknown". For example,
            ' MakeError(text, "RunRecounterTask") stores 2000 and that procedure name.
            .Number = IIf(intNo = 0, 2000, intNo)
            .ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)
            ' The error is also echoed to the form log right away, in addition to any later
            ' display through InputDriver.
            ftTransfer.fTools.AddFormInfo(.ProcedureName & ": " & .Description, False)
        End With
    End Sub
#End Region

End Class
