Option Compare Text
''' <summary>
''' Exports document file attachments into one folder. RunToolMainDriver and the "export-files"
''' command both call RunExportFiles, which calls PrepareTask, then SelectDocumentRefs, then
''' ExportOneFile for each result row. PrepareTask reads the input and output folders and loads
''' mobjDcStct, and the later steps depend on that state.
''' </summary>
Friend Class CblvToolExportFiles
    Implements _CblvToolCLASS
    '
    Private mobjReqDoc As New MSXML2.DOMDocument60
    ''' <summary>
    ''' Holds the query result rows. Each element carries the attributes pdk, psk, date, capt and
    ''' ref, and lblA and lblB when label columns were requested.
    ''' </summary>
    Private mobjRefNdLst As MSXML2.IXMLDOMNodeList
    '
    Private mlngMissingCounter As Long
    ''' <summary>
    ''' Filled by PrepareIdentifier or adopted from a failed structure load; InputDriver shows it
    ''' when an export fails.
    ''' </summary>
    Private mobjError As New sellaVan.CError
    ''' <summary>
    ''' Document structure loaded in PrepareTask. SelectDocumentRefs reads its table name from it,
    ''' and PrepareIdentifier looks up fields in it.
    ''' </summary>
    Private mobjDcStct As New sellaVan.CdatTlsXML
    '
    Private mstrFilesPrefis As String
    ''' <summary>
    ''' Output folder from the "output-folder" input; PrepareTask rejects values longer than 200
    ''' characters, which leaves room for the generated file names.
    ''' </summary>
    Private mstrOutputFldr As String
    '
    Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
        '
        OpenToolDriver = True
        '
    End Function
    '
    Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
        '
        OpenTaskDriver = True
        '
    End Function
    '
    Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
        '
    End Sub
    '
    Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
        '
    End Sub
    '
    Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
        RunToolMainDriver = RunExportFiles()
    End Function
    '
    Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
        '
        If strInputType = "command" And strInputName = "export-files" Then
            ' Because of Option Compare Text, the comparisons above ignore case. Any other input
            ' returns True without doing anything.
            If Not RunExportFiles() Then
                ' Shows mobjError. A failure that only raised an alert may leave this object
                ' unchanged.
                ftTransfer.fTools.ShowPossibleError(mobjError)
                ' Leaves InputDriver with its default result, False.
                Exit Function
            End If
        End If
        '
        InputDriver = True
        '
    End Function
    '
    Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
        '
        CloseToolDriver = True
        '
    End Function
    '
    Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
        '
        CloseTaskDriver = True
        '
    End Function
    '
    Public Function AddTaskDriver(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.AddTaskDriver
        '
        AddTaskDriver = True
        '
    End Function
    '
    Public Function DuplicateTaskRequest(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.DuplicateTaskRequest
        '
        DuplicateTaskRequest = True
        '
    End Function
    '
    Public Function RemoveTaskDriver() As Boolean Implements _CblvToolCLASS.RemoveTaskDriver
        RemoveTaskDriver = True
    End Function
    '
    Public ReadOnly Property Error_Renamed() As sellaVan.CError Implements _CblvToolCLASS.Error_Renamed
        Get
            Error_Renamed = mobjError
        End Get
    End Property
    '
    Public ReadOnly Property Settings() As sellaVan.CdatTlsXML Implements _CblvToolCLASS.Settings
        Get
            Settings = Nothing
        End Get
    End Property
    '
    Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
        GetToolSetting = ""
    End Function
    '
    Private Function RunExportFiles() As Boolean
        ' Zero-based index into mobjRefNdLst.
        Dim intRow As Long
        Dim objRowElm As MSXML2.IXMLDOMElement
        '
        RunExportFiles = False
        '
        If Not ftTransfer.fTools.data.Settings.ActualToolTaskSave() Then Exit Function
        ' Must run before SelectDocumentRefs, because it loads mobjDcStct and resets the
        ' missing-file counter.
        If Not PrepareTask() Then Exit Function
        mobjRefNdLst = SelectDocumentRefs()
        ' Nothing means an identifier was rejected or the query threw an exception.
        If mobjRefNdLst Is Nothing Then Exit Function
        For intRow = 0 To mobjRefNdLst.length - 1
            ' Progress line showing the one-based row number and the total number of rows.
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolExportFiles", 1, 1, 1, False) & intRow + 1 & ftTransfer.ftLang("CblvToolExportFiles", 1, 1, 2, False) & mobjRefNdLst.length, False)
            objRowElm = mobjRefNdLst(intRow)
            ' A failed row is skipped unless the "stop-on-error" input is "true". In that case the
            ' run returns False and no summary is written.
            If Not ExportOneFile(objRowElm) Then If ftTransfer.fTools.data.GetTaskInpValue("stop-on-error") = "true" Then Exit Function
        Next
        ' The summary counts all rows and mlngMissingCounter, which includes both missing sources
        ' and failed copies.
        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolExportFiles", 1, 2, 1, False) & mobjRefNdLst.length & ftTransfer.ftLang("CblvToolExportFiles", 1, 2, 2, False) & mlngMissingCounter, True)
        RunExportFiles = True
        '
    End Function
    '
    Private Function ExportOneFile(ByRef objRowElm As MSXML2.IXMLDOMElement) As Boolean
        '
        ExportOneFile = False
        '
        Dim destFileSpec As String
        Dim strFileSpec As String
        Dim strPrefix As String
        Dim origFlName As String
        '
        origFlName = mstrFilesPrefis & "\" & rpU.GetAttribute(objRowElm, "ref").Replace("/", "\")
        '
        Try
            ' Dir returns an empty string for a missing file. Err.Raise then jumps to the Catch,
            ' so a missing file and an exception from Dir are handled the same way.
            If Dir(origFlName) = "" Then Err.Raise(1)
        Catch ex As Exception
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolExportFiles", 1, 3, 1, False) & rpU.GetAttribute(objRowElm, "capt") & ftTransfer.ftLang("CblvToolExportFiles", 1, 3, 2, False) & rpU.GetAttribute(objRowElm, "pdk") & ftTransfer.ftLang("CblvToolExportFiles", 1, 3, 3, False) & rpU.GetAttribute(objRowElm, "ref"), False)
            ' Counted as missing; the function returns False, so stop-on-error can end the run.
            mlngMissingCounter += 1
            Exit Function
        End Try
        ' Builds the target name as "lblA - lblB__datepart - caption". For example, lblA "N", lblB
        ' "7", date "D9T1" and capt "a.pdf" give "N - 7__D9 - a_pdf".
        strPrefix = rpU.GetAttribute(objRowElm, "lblA")
        strPrefix = strPrefix & IIf(strPrefix = "", "", " - ")
        strPrefix = strPrefix & rpU.GetAttribute(objRowElm, "lblB")
        If strPrefix = " - " Then strPrefix = ""
        ' Adds "__" only when at least one label produced text, so a row without labels starts
        ' with the date part.
        strPrefix = strPrefix & IIf(strPrefix = "", "", "__")
        strPrefix = strPrefix & rpU.SubstrBefore(rpU.GetAttribute(objRowElm, "date"), "T")
        ' Dots in the caption become underscores, so the only dot left is the one before the
        ' extension added below.
        strPrefix &= " - " & rpU.GetAttribute(objRowElm, "capt").Replace(".", "_")
        '
        If InStr(strPrefix, "\") > 0 Then strPrefix = strPrefix.Replace("\", "-")
        ' Replaces characters that Windows does not allow in file names, plus both quote
        ' characters, with "-".
        If InStr(strPrefix, "/") > 0 Then strPrefix = strPrefix.Replace("/", "-")
        If InStr(strPrefix, ":") > 0 Then strPrefix = strPrefix.Replace(":", "-")
        If InStr(strPrefix, "*") > 0 Then strPrefix = strPrefix.Replace("*", "-")
        If InStr(strPrefix, "?") > 0 Then strPrefix = strPrefix.Replace("?", "-")
        If InStr(strPrefix, ">") > 0 Then strPrefix = strPrefix.Replace(">", "-")
        If InStr(strPrefix, "<") > 0 Then strPrefix = strPrefix.Replace("<", "-")
        If InStr(strPrefix, "|") > 0 Then strPrefix = strPrefix.Replace("|", "-")
        If InStr(strPrefix, "'") > 0 Then strPrefix = strPrefix.Replace("'", "-")
        If InStr(strPrefix, """") > 0 Then strPrefix = strPrefix.Replace("""", "-")
        '
        strPrefix = mstrOutputFldr & "\" & strPrefix
        '
        strFileSpec = " (" & rpU.GetAttribute(objRowElm, "pdk") & "-" & rpU.GetAttribute(objRowElm, "psk") & ")" & "." & rpU.SubstrAfterLast(rpU.GetAttribute(objRowElm, "ref"), ".")
        ' Shortens only the prefix, so the " (pdk-psk).ext" suffix always survives. A 20-character
        ' suffix with a 250-character prefix cuts the prefix to 235, giving 255 characters in
        ' total.
        If Len(strPrefix) + Len(strFileSpec) >= 256 Then strPrefix = Mid(strPrefix, 1, 255 - Len(strFileSpec))
        destFileSpec = strPrefix & strFileSpec
        '
        Try
            ' An existing target is left in place and counted as success unless the
            ' "replace-origs" input is "true".
            If Dir(destFileSpec) <> "" Then
                If ftTransfer.fTools.data.GetTaskInpValue("replace-origs") <> "true" Then
                    ExportOneFile = True
                    Exit Function
                End If
            End If
            FileCopy(origFlName, destFileSpec)
        Catch ex As Exception
            ' A failed copy is reported with both paths and counted as missing.
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolExportFiles", 1, 4, 1, False) & origFlName & ftTransfer.ftLang("CblvToolExportFiles", 1, 4, 2, False) & destFileSpec, False)
            mlngMissingCounter += 1
            Exit Function
        End Try
        ExportOneFile = True
        '
    End Function
    '
    Private Function PrepareTask() As Boolean
        '
        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolExportFiles", 1, 5, 1, False), False)
        '
        mstrFilesPrefis = ftTransfer.fTools.data.GetTaskInpValue("files-prefix")
        ' Both folders are read again from the task inputs on every run.
        mstrOutputFldr = ftTransfer.fTools.data.GetTaskInpValue("output-folder")
        '
        If Len(mstrOutputFldr) > 200 Then ftTransfer.alert(ftTransfer.ftLang("CblvToolExportFiles", 1, 6, 1, False)) : Exit Function
        '
        If ftTransfer.fTools.data.GetTaskInpValue("doc-type") = "" Or mstrFilesPrefis = "" Or mstrOutputFldr = "" Then
            ' The document type, the source folder and the output folder are all required.
            ftTransfer.alert(ftTransfer.ftLang("CblvToolExportFiles", 1, 7, 1, False))
            Exit Function
        End If
        Try
            ' The source folder must contain a "files" subfolder, because the query only selects
            ' refs that start with "files/".
            If Dir(mstrFilesPrefis & "\files", Microsoft.VisualBasic.FileAttribute.Directory) <> "files" Then Err.Raise(1, , ftTransfer.ftLang("CblvToolExportFiles", 1, 8, 1, False) & mstrFilesPrefis)
            ' The output folder must already exist; it is not created.
            If Dir(mstrOutputFldr, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then Err.Raise(1, , ftTransfer.ftLang("CblvToolExportFiles", 1, 9, 1, False) & mstrOutputFldr)
        Catch objError As Exception
            ftTransfer.alert(ftTransfer.ftLang("CblvToolExportFiles", 2, 1, 1, False) & vbCrLf & objError.ToString)
            Exit Function
        End Try
        '
        If Not ftTransfer.fTools.ServerLogin Then Exit Function
        ' Needs a server login before loading. On failure the load error is copied into mobjError
        ' so that InputDriver can display it.
        If Not mobjDcStct.Load("doc-structure", "R0000001", ftTransfer.fTools.data.GetTaskInpValue("doc-type"), 0, "", False) Then
            mobjError.AdoptContent(mobjDcStct.Error_Renamed)
            Exit Function
        Else
            ftTransfer.fTools.Utils.FilDocStrcWay(mobjDcStct.DocumentElement.firstChild, "")
        End If
        '
        mlngMissingCounter = 0
        '
        If Not ftTransfer.fTools.ServerLogin Then Exit Function
        ' Without the user's export right the task ends with a message. Note that only this branch
        ' sets PrepareTask to True.
        If ftTransfer.fTools.Client.UserRExport = False Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 4, 4, 1, False), True)
            Exit Function
        Else
            PrepareTask = True
        End If
        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolExportFiles", 2, 2, 1, False), False)
        '
    End Function
    '
    Private Function SelectDocumentRefs() As MSXML2.IXMLDOMNodeList
        '
        Dim strSqlQuery As String
        Dim strDocTab As String
        Dim strTestNum As String
        Dim strIdentA As String
        Dim strIdentB As String
        Dim blnWayIdentA As Boolean
        Dim blnWayIdentB As Boolean
        '
        blnWayIdentA = False
        blnWayIdentB = False
        ' Any early exit returns Nothing, which RunExportFiles treats as failure.
        SelectDocumentRefs = Nothing
        '
        strSqlQuery = "SELECT DISTINCT TOP 10000 main.pdk as 'pdk', xca.psk as 'psk', xca.chdt as 'date', xca.capt as 'capt', xca.ref as 'ref'"
        ' Resolves the optional label columns. A rejected value sets mobjError.Number, which the
        ' next line checks.
        strIdentA = PrepareIdentifier(ftTransfer.fTools.data.GetTaskInpValue("for-label-a"), blnWayIdentA, False)
        strIdentB = PrepareIdentifier(ftTransfer.fTools.data.GetTaskInpValue("for-label-b"), blnWayIdentB, False)
        If mobjError.Number <> 0 Then Exit Function
        '
        If strIdentA <> "" Then strSqlQuery &= ", main." & strIdentA & " as 'lblA'"
        If strIdentB <> "" Then strSqlQuery &= ", main." & strIdentB & " as 'lblB'"
        '
        strDocTab = rpU.GetAttribute(mobjDcStct.SelectSingleNode("/*/*[@db-tab]"), "db-tab")
        ' Takes the table name from the first second-level node that has a db-tab attribute. The
        ' query keeps undeleted documents and their file attachments stored under "files/".
        strSqlQuery &= " FROM dbo." & strDocTab & "-!- as main" &
            " LEFT JOIN dbo." & strDocTab & "_xc_add-!- as xca ON main.pdk = xca.tdk " &
            " WHERE main.xc_del = 0 AND xca.typ = 'file' AND xca.ref LIKE 'files/%'"
        strTestNum = Trim(ftTransfer.fTools.data.GetTaskInpValue("condition"))
        ' The "condition" input is appended as written, inside parentheses, after the fixed
        ' filters.
        If strTestNum <> "" Then strSqlQuery &= " AND (" & strTestNum & ") "
        Try
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolExportFiles", 2, 3, 1, False), False)
            ' The query or its transport may throw an exception; that case is logged and returns
            ' Nothing.
            SelectDocumentRefs = ftTransfer.fTools.Client.GetFxnSqlQryResultNdLst(strSqlQuery, "export-files", False, False)
        Catch ex As Exception
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolExportFiles", 2, 4, 1, False) & vbCrLf & ex.ToString, True)
            SelectDocumentRefs = Nothing
        End Try
        '
    End Function
    '
    Private Function PrepareIdentifier(ByRef strIdentVal As String, ByRef blnAsNumber As Boolean, Optional ByRef blnGetWay As Boolean = False) As String
        ' Accepts either an 8-digit field id, which is looked up in mobjDcStct, or a plain column
        ' name, which is returned unchanged. Errors fill mobjError with Number 457 and return an
        ' empty string.
        Dim objFldRowElm As MSXML2.IXMLDOMElement
        Dim objShortNdLst As MSXML2.IXMLDOMNodeList
        Dim objxdNdPth As Object
        '
        Dim strErrMsg As String
        '
        PrepareIdentifier = ""
        PrepareIdentifier = ""
        If strIdentVal = "" Then Exit Function
        '
        If Len(strIdentVal) = 8 Then
            ' Only an 8-character value made entirely of digits takes the field-id path.
            If rpU.SelectOnlyDigits(strIdentVal, False, False, False) = strIdentVal Then
                ' The id is not quoted in the XPath, so it is compared as a number; "00000012"
                ' matches xds-id 12.
                objFldRowElm = mobjDcStct.SelectSingleNode("/*/*//*[@type='e' and @xds-id=" & strIdentVal & "]")
                strErrMsg = ftTransfer.ftLang("CblvToolExportFiles", 2, 5, 1, False)
                If objFldRowElm Is Nothing Then GoTo ErrPrepareIdentifier
                ' A matching field without a dtw attribute is treated as an error.
                If IsDBNull(objFldRowElm.getAttribute("dtw")) Then GoTo ErrPrepareIdentifier
                objxdNdPth = objFldRowElm.getAttribute("dtw")
                ' Field types curr, numb, bool and nkey mark the identifier as numeric for the
                ' caller.
                If CBool(objxdNdPth = "curr" Or objxdNdPth = "numb" Or objxdNdPth = "bool" Or objxdNdPth = "nkey") Then blnAsNumber = True
                If blnGetWay Then
                    PrepareIdentifier = ftTransfer.fTools.Utils.GetWayAttrib(objFldRowElm)
                    Exit Function
                End If
                '
                objShortNdLst = objFldRowElm.selectNodes("ancestor-or-self::*[@short]")
                For Each objFldRowElm In objShortNdLst
                    PrepareIdentifier &= "_" & objFldRowElm.getAttribute("short")
                Next
                PrepareIdentifier = Mid(PrepareIdentifier, 2)
                Exit Function
            End If
        End If
        '
        If blnGetWay Then
            ' In way mode a plain value must contain "_"; otherwise it must not start with "_".
            ' For example, "_x" is rejected and "name" is returned unchanged.
            strErrMsg = ftTransfer.ftLang("CblvToolExportFiles", 2, 6, 1, False)
            If InStr(1, strIdentVal, "_") = 0 Then GoTo ErrPrepareIdentifier
        Else
            strErrMsg = ftTransfer.ftLang("CblvToolExportFiles", 2, 7, 1, False)
            If Left(strIdentVal, 1) = "_" Then GoTo ErrPrepareIdentifier
        End If
        '
        PrepareIdentifier = strIdentVal
        Exit Function
        '
ErrPrepareIdentifier:
        ' Every rejection path ends here with Number 457 and the offending value in the
        ' description.
        With mobjError
            .ClassName = "CblvToolDuplicity"
            .Description = strErrMsg & ftTransfer.ftLang("CblvToolExportFiles", 2, 8, 1, False) & strIdentVal & ftTransfer.ftLang("CblvToolExportFiles", 2, 8, 2, False)
            .Number = 457
            .ProcedureName = "PrepareIdentifier"
        End With
        '
    End Function
    '
    '
End Class
