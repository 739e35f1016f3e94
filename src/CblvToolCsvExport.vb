' Exports data to delimited text files in one of two modes, chosen by the task input values. In
' "dad" mode it loads an XML map, selects its basic arrays, runs one SQL query per array through
' the client and writes a fresh <table>.csv for each into the output folder. In the other mode it
' fetches a table node from a named SOAP port, once or once per parameter line, and appends the
' rows to one output file. ExportDat is the entry point and always runs PrepareTask first;
' PrepareTask fills the fields (folder, delimiter, qualifier, replacement pair, flags, counter)
' that the writers read later. mlngCounter adds up the rows written across the whole run and feeds
' the summary messages. Option Compare Text makes the = comparisons, Select Case and InStr in this
' file case-insensitive.
Option Compare Text

Imports MSXML2
Imports System.IO

Friend Class CblvToolCsvExport : Implements _CblvToolCLASS


   ''' <summary>
   ''' Map state for "dad" mode: the loaded map document, the arrays picked from it and the mode
   ''' flag. PrepareTask sets all three before any writer runs.
   ''' </summary>
   Private mobjDadDoc As DOMDocument60 = Nothing, _
           mobjArrayNdLst As IXMLDOMNodeList, _
           mblnDadExport As Boolean = False

   Private mobjError As New CError

   ''' <summary>
   ''' mstrDadError holds the client error text from the last array whose query returned nothing.
   ''' ExportDat appends it to the failure message.
   ''' </summary>
   Private mstrOutputFolder As String, _
           mstrOutputFile As String, _
           mblnInclAdds As Boolean, _
           mstrDadError As String

   ''' <summary>
   ''' mobjPrmsCsv holds the parameter lines, and its first line gives the parameter names.
   ''' mstrSearch is the character taken out of field values so it cannot break a column, and
   ''' mstrInstead is what replaces it.
   ''' </summary>
   Private mstrPortName As String, _
           mobjPrmsCsv As CDatCSV, _
           mblnInsHead As Boolean, _
           mblnNotRemv As Boolean, _
           mstrInstead As String, _
           mstrQualifr As String, _
           mstrSearch As String

   ''' <summary>
   ''' mlngCounter counts rows written since PrepareTask reset it. The writers snapshot it on entry
   ''' so they can report how many rows they added.
   ''' </summary>
   Private mlngCounter As Long, mstrDelim As String

   Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
      '###############################################################################################################################################
      OpenToolDriver = True
   End Function
   Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
      '###############################################################################################################################################
      OpenTaskDriver = True
   End Function

   Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
      '###############################################################################################################################################
   End Sub
   ''' <summary>
   ''' Exports straight away only when the run mode is single-task and the task input run-at-start
   ''' is "true". A failure is reported through the shared mobjError.
   ''' </summary>
   Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
      '###############################################################################################################################################
      If ftTransfer.fTools.data.RunMode = "single-task" Then
         With ftTransfer.fTools.data
            If .GetTaskInpValue("run-at-start") = "true" Then
               If Not ExportDat() Then
                  ftTransfer.fTools.ShowPossibleError(mobjError)
               End If
            End If
         End With
      End If
   End Sub

   Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
      '###############################################################################################################################################
      Return ExportDat()
   End Function

   ''' <summary>
   ''' Only the "export-data" command does any work. The function returns False only when that
   ''' export fails, and any other input returns True with no action.
   ''' </summary>
   Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
      '###############################################################################################################################################
      InputDriver = False
      Select Case True
         Case strInputType = "command" And strInputName = "export-data"
            If Not ExportDat() Then
               ftTransfer.fTools.ShowPossibleError(mobjError)
               Exit Function
            End If
      End Select
      InputDriver = True
   End Function

   Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
      '###############################################################################################################################################
      CloseToolDriver = True
   End Function
   Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
      '###############################################################################################################################################
      CloseTaskDriver = True
   End Function

   Public Function AddTaskDriver(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.AddTaskDriver
      '###############################################################################################################################################
      AddTaskDriver = True
   End Function
   Public Function DuplicateTaskRequest(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.DuplicateTaskRequest
      '###############################################################################################################################################
      DuplicateTaskRequest = True
   End Function
   Public Function RemoveTaskDriver() As Boolean Implements _CblvToolCLASS.RemoveTaskDriver
      '###############################################################################################################################################
      RemoveTaskDriver = True
   End Function

   ''' <summary>
   ''' Interface view of the same mobjError that Error_Renamed below exposes publicly.
   ''' </summary>
   Private ReadOnly Property _CblvToolCLASS_Error_Renamed() As CError Implements _CblvToolCLASS.Error_Renamed
      '###############################################################################################################################################
      Get
         _CblvToolCLASS_Error_Renamed = mobjError
      End Get
   End Property

   ''' <summary>
   ''' The tool has no settings object of its own, and GetToolSetting likewise always returns an
   ''' empty string.
   ''' </summary>
   Public ReadOnly Property Settings() As CdatTlsXML Implements _CblvToolCLASS.Settings
      '###############################################################################################################################################
      Get
         Return Nothing
      End Get
   End Property
   Private ReadOnly Property Uts() As CToolUtilities
      '###############################################################################################################################################
      Get
         Return ftTransfer.fTools.Utils
      End Get
   End Property

   Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
      '###############################################################################################################################################
      Return ""
   End Function

   Public ReadOnly Property Error_Renamed() As CError
      '###############################################################################################################################################
      Get
         Return mobjError
      End Get
   End Property

   ''' <summary>
   ''' Returns False with no summary if the actual tool task cannot be saved or PrepareTask fails.
   ''' Otherwise it runs one of the two modes and writes a summary. The summary is a success
   ''' message, or, when the export failed after some rows were already written, a failure message
   ''' with the count.
   ''' </summary>
   Public Function ExportDat() As Boolean
      '###############################################################################################################################################
      Dim lngI As Long, srtI As Short, oneTabElm As IXMLDOMElement = Nothing
      ExportDat = False
      If ftTransfer.fTools.data.Settings.ActualToolTaskSave = False Then Exit Function
      If Not PrepareTask() Then Exit Function

      If mblnDadExport Then
         ' Arrays are exported in map order, and ExportDat keeps the result of the latest one.
         ' Exit For leaves oneTabElm on the failing array, so the failure message below can name
         ' that array's id and table.
         For Each oneTabElm In mobjArrayNdLst
            ExportDat = ExportOneArray(oneTabElm)
            If Not ExportDat Then Exit For
         Next
         If ExportDat Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 1, 1, 1, False) & vbCrLf & vbCrLf & ftTransfer.ftLang("CblvToolCsvExport", 1, 1, 2, False) & mobjArrayNdLst.length & vbCrLf & vbCrLf & ftTransfer.ftLang("CblvToolCsvExport", 1, 1, 3, False), True)
         ElseIf mlngCounter > 0 Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 1, 2, 1, False) & RpTransfer.rpU.GetAttribute(oneTabElm, "id") & ftTransfer.ftLang("CblvToolCsvExport", 1, 2, 2, False) & RpTransfer.rpU.GetAttribute(oneTabElm, "table") & " " & mstrDadError, True)
         End If
      Else
         ' With no parameter CSV there is a single port call; index 0 tells ExportOneTable to send
         ' no parameters.
         If mobjPrmsCsv Is Nothing Then
            ExportDat = ExportOneTable(0, mblnInsHead, "", False)
         Else
            For srtI = 1 To mobjPrmsCsv.LinesCount - 1
               ExportDat = ExportOneTable(srtI, IIf(1 = srtI, mblnInsHead, False), "", IIf(1 = srtI, Not mblnNotRemv, False))
               If Not ExportDat Then Exit For
            Next
         End If
         If ExportDat Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 1, 3, 1, False) & vbCrLf & vbCrLf & ftTransfer.ftLang("CblvToolCsvExport", 1, 3, 2, False) & mlngCounter, True)
         ElseIf mlngCounter > 0 Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 1, 4, 1, False) & mlngCounter, True)
         End If
      End If
   End Function

   ''' <summary>
   ''' Reads and checks every task input and resets the row counter. It returns True only when the
   ''' server login is active and the user holds the export right. Each failed check adds a message
   ''' and returns False.
   ''' </summary>
   Private Function PrepareTask() As Boolean
      '###############################################################################################################################################
      Dim strParams As String = ""
      ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 1, 5, 1, False), False)
      PrepareTask = False

      mblnDadExport = IIf(InpValue("export-type") = "dad", True, False)
      ' Forward slashes become backslashes and one trailing backslash is dropped, so paths built
      ' as folder & "\" & name have a single separator. Example: "C:/out/" becomes "C:\out".
      mstrOutputFolder = Replace(Trim(InpValue("output-folder")), "/", "\")
      If mstrOutputFolder = "" Then
         ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 1, 6, 1, False), True)
         Exit Function
      End If
      If Right(mstrOutputFolder, 1) = "\" Then mstrOutputFolder = Mid(mstrOutputFolder, 1, Len(mstrOutputFolder) - 1)
      If mblnDadExport Then
         If Trim(InpValue("dad-map")) = "" Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 1, 7, 1, False), True)
            Exit Function
         End If
         ' load below runs on whatever document this call leaves in mobjDadDoc. A False return and
         ' an exception both report the map path and stop.
         Call Uts.SetDomPoprs(mobjDadDoc, True)
         Try
            If Not mobjDadDoc.load(Trim(InpValue("dad-map"))) Then
               ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 1, 8, 1, False) & Trim(InpValue("dad-map")) & vbCrLf & mobjDadDoc.parseError.reason, True)
               Exit Function
            End If
         Catch objE As Exception
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 1, 8, 1, False) & Trim(InpValue("dad-map")) & vbCrLf & objE.Message, True)
            Exit Function
         End Try

         ' Picks arrays with basic='True' that have at least one field with a non-empty name.
         ' Unless incl-xsyst is "true", nodes selected by DadDocRef whose name starts with "x_"
         ' are skipped.
         mobjArrayNdLst = mobjDadDoc.selectNodes(RpTransfer.rDdU.DadDocRef & IIf(InpValue("incl-xsyst") = "true", "", "[not(starts-with(@name, 'x_'))]") & "/array[@basic='True' and field[@name[.!='']]]")
         If mobjArrayNdLst.length = 0 Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 1, 9, 1, False) & Trim(InpValue("dad-map")) & ftTransfer.ftLang("CblvToolCsvExport", 1, 9, 2, False), True)
            Exit Function
         End If
      Else
         ' File mode needs both a target file name and a port name.
         If Trim(InpValue("output-file")) = "" Or Trim(InpValue("port-name")) = "" Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 2, 1, 1, False), True)
            Exit Function
         End If
         mstrPortName = ftTransfer.fTools.Utils.ConvertToQName(Trim(InpValue("port-name")), False)
         strParams = Trim(InpValue("params"))
         If strParams = "" Then
            mobjPrmsCsv = Nothing
         Else
            Dim strLineEnd As String, strArr() As String, lngN As Long
            'first try to load it as csv file
            mobjPrmsCsv = New CDatCSV()
            ' Text containing "/", "\" or ":" is taken as a path and loaded as a CSV file.
            ' Otherwise it must span several lines, because one line cannot hold both the names
            ' and a value line.
            If InStr(strParams, "/") > 0 Or InStr(strParams, "\") > 0 Or InStr(strParams, ":") > 0 Then
               If Not mobjPrmsCsv.Load(strParams, True) Then
                  ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 2, 2, 1, False) & strParams & vbCrLf & mobjPrmsCsv.sError, True)
                  Exit Function
               End If
            ElseIf InStr(strParams, vbLf) = 0 And InStr(strParams, vbCr) = 0 And InStr(strParams, vbCrLf) = 0 Then
               ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 2, 3, 1, False) & vbCrLf & ftTransfer.ftLang("CblvToolCsvExport", 2, 3, 2, False), True)
               Exit Function
            Else
               ' CrLf is checked before lone Cr or Lf so a CrLf text is not split at half a line
               ' ending. Example: "id;kind" CrLf "7;A" becomes two lines.
               If InStr(strParams, vbCrLf) > 0 Then
                  strLineEnd = vbCrLf
               ElseIf InStr(strParams, vbCr) > 0 Then
                  strLineEnd = vbCr
               Else
                  strLineEnd = vbLf
               End If
               strArr = Split(strParams, strLineEnd)
               For lngN = 0 To UBound(strArr)
                  ' The first piece goes into the line the new CDatCSV already has. Each later
                  ' piece gets its own added line first.
                  If lngN > 0 Then mobjPrmsCsv.AddLine()
                  mobjPrmsCsv.SetLineString(strArr(lngN))
               Next
            End If
            ' At least a names line plus one value line is required.
            If mobjPrmsCsv.LinesCount < 2 Then
               ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 2, 4, 1, False), True)
               Exit Function
            End If
         End If
      End If

      ' The delimiter is not trimmed so a single space can serve as the delimiter; an empty input
      ' falls back to ";".
      mstrDelim = InpValue("delimiter")
      If mstrDelim = "" Then mstrDelim = ";"
      mstrQualifr = Trim(InpValue("qualifier"))
      ' With no qualifier, the delimiter itself is replaced inside values: ";" becomes ",", ","
      ' becomes ";", a space is removed, anything else becomes a space. With a qualifier, the
      ' qualifier character is swapped instead (" to ', ' to ", others to a space), and delimiters
      ' inside qualified values are kept.
      If mstrQualifr = "" Then
         mstrSearch = mstrDelim
         Select Case mstrDelim
            Case ";" : mstrInstead = ","
            Case "," : mstrInstead = ";"
            Case " " : mstrInstead = ""
            Case Else : mstrInstead = " "
         End Select
      Else
         mstrSearch = mstrQualifr
         Select Case mstrQualifr
            Case """" : mstrInstead = "'"
            Case "'" : mstrInstead = """"
            Case Else : mstrInstead = " "
         End Select
      End If
      mblnInsHead = InpValue("insert-head") = "true"
      mblnInclAdds = InpValue("incl-xadds") = "true"
      mblnNotRemv = InpValue("not-remove") = "true"

      ' The counter is reset on every export, so the summaries count only this run.
      mlngCounter = 0
      ' When there is no server login, PrepareTask returns False here without adding a message of
      ' its own.
      If ftTransfer.fTools.ServerLogin Then
         If Not ftTransfer.fTools.Client.UserRExport Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 4, 4, 1, False), True)
         Else
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 2, 5, 1, False), False)
            PrepareTask = True
         End If
      End If
   End Function

   ''' <summary>
   ''' Fetches one table node from the port, with either no parameters (index 0) or the parameters
   ''' built from one line of mobjPrmsCsv, and passes it to WriteOneSortedTable. It returns False
   ''' when the port gives no node.
   ''' </summary>
   Private Function ExportOneTable(Optional ByVal lngParamsIndex As Long = 0, _
                Optional ByVal blnWriteHead As Boolean = False, _
                Optional ByVal strDestin As String = "", _
                Optional ByVal blnRemoveOrig As Boolean = False) As Boolean
      '###############################################################################################################################################
      Dim sortTabElm As IXMLDOMElement, lngI As Long, strParams() As String = Nothing
      ExportOneTable = False
      ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 2, 6, 1, False) & IIf(lngParamsIndex = 0, ftTransfer.ftLang("CblvToolCsvExport", 2, 6, 2, False), ftTransfer.ftLang("CblvToolCsvExport", 2, 6, 3, False) & lngParamsIndex), False)
      'prepare Params array
      If lngParamsIndex > 0 Then
         ' Selecting the line makes Items(lngI) read from it. Each parameter is sent as
         ' "name:value", e.g. names "id;kind" and line "7;A" give "id:7" and "kind:A".
         mobjPrmsCsv.ActualLineIndex = lngParamsIndex
         For lngI = 0 To mobjPrmsCsv.ItemsCount - 1
            RpTransfer.rpU.AddStringToArray(strParams, mobjPrmsCsv.GetFirstLineItem(lngI) & ":" & mobjPrmsCsv.Items(lngI), False, False, False)
         Next
      End If
      sortTabElm = ftTransfer.fTools.Client.GetSoapPortDataNode(mstrPortName, "table", strParams, "", True, True)
      'now writing:
      If sortTabElm Is Nothing Then
         ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 2, 7, 1, False) & InpValue("port-name") & ftTransfer.ftLang("CblvToolCsvExport", 2, 7, 2, False), False)
      Else
         ExportOneTable = WriteOneSortedTable(sortTabElm, blnWriteHead, strDestin, blnRemoveOrig)
      End If
   End Function

   ''' <summary>
   ''' Writes the row elements of one port table to strDestin, which defaults to the output folder
   ''' plus output-file. The column list comes from the output-names attribute. A node with no rows
   ''' counts as success without touching the file, so no header is written and nothing is deleted.
   ''' </summary>
   Private Function WriteOneSortedTable(ByRef objSortTabElm As IXMLDOMElement, _
                Optional ByVal blnWriteHead As Boolean = False, _
                Optional ByVal strDestin As String = "", _
                Optional ByVal blnRemoveOrig As Boolean = False) As Boolean
      '###############################################################################################################################################
      Dim srtFile As Short, strTabName As String, objRowNdLst As IXMLDOMNodeList, objOneRow As IXMLDOMElement, _
          lngC As Long = mlngCounter, lngR As Long, _
          strFldNms() As String, strValues() As String, strEmptyLine() As String = {}
      If strDestin = "" Then strDestin = mstrOutputFolder & "\" & InpValue("output-file")

      WriteOneSortedTable = False
      ' Rows are the grandchildren named row in any namespace.
      objRowNdLst = objSortTabElm.selectNodes("*/*[local-name()='row']")
      If objRowNdLst.length = 0 Then
         WriteOneSortedTable = True
         Exit Function
      Else
         ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 2, 8, 1, False), False)
      End If
      strTabName = RpTransfer.rpU.GetAttribute(objSortTabElm, "output-names")
      If strTabName = "" Then
         ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 2, 9, 1, False), False)
         Exit Function
      End If
      ' Each comma-separated name in output-names is both a header column and the row attribute
      ' read for that column.
      strFldNms = Split(strTabName, ",")
      If strDestin = "" Then Exit Function

      ' An existing file is deleted only when asked. Err.Raise turns a failed deletion into the
      ' same Catch path, so either way the task reports and returns False.
      If blnRemoveOrig Then
         Try
            If Dir(strDestin) <> "" Then
               ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 3, 1, 1, False) & strDestin, False)
               If Not RpTransfer.rpU.RemoveFile(strDestin) Then
                  Err.Raise(1)
               End If
            End If
         Catch objE As Exception
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 3, 2, 1, False) & strDestin, False)
            Exit Function
         End Try
      End If

      Try
         srtFile = FreeFile()
         ' Append mode creates the file if it is missing, so later parameter passes keep adding to
         ' it.
         FileOpen(srtFile, strDestin, OpenMode.Append)
         If blnWriteHead Then PrintLine(srtFile, Join(strFldNms, mstrDelim))
         For Each objOneRow In objRowNdLst
            ' Each row starts from an empty array. Indexing strValues(lngR) right after
            ' AddStringToArray relies on each call adding exactly one element.
            strValues = strEmptyLine
            For lngR = 0 To UBound(strFldNms)
               RpTransfer.rpU.AddStringToArray(strValues, RpTransfer.rpU.GetAttribute(objOneRow, strFldNms(lngR)), False, False, False)
               ' The search character is replaced before line breaks are flattened. Each CrLf, Cr
               ' or Lf becomes one space, so a row stays on one line.
               If InStr(strValues(lngR), mstrSearch) > 0 Then strValues(lngR) = strValues(lngR).Replace(mstrSearch, mstrInstead)
               If InStr(strValues(lngR), vbLf) > 0 Or InStr(strValues(lngR), vbCr) > 0 Or InStr(strValues(lngR), vbCrLf) > 0 Then
                  strValues(lngR) = strValues(lngR).Replace(vbCrLf, " ")
                  strValues(lngR) = strValues(lngR).Replace(vbCr, " ")
                  strValues(lngR) = strValues(lngR).Replace(vbLf, " ")
               End If
            Next
            ' Every value is wrapped in the qualifier. Example: values a and b with qualifier "
            ' and delimiter ; give "a";"b". With no qualifier this is a plain delimiter join.
            PrintLine(srtFile, mstrQualifr & Join(strValues, mstrQualifr & mstrDelim & mstrQualifr) & mstrQualifr)
            mlngCounter += 1
         Next
         FileClose(srtFile)
      Catch objE As Exception
         ' The file is closed on error too, so the file number is released before the message.
         FileClose(srtFile)
         ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 3, 3, 1, False) & objE.ToString & vbCrLf & ftTransfer.ftLang("CblvToolCsvExport", 3, 3, 2, False) & strDestin, False)
         Exit Function
      End Try
      ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 3, 4, 1, False) & (mlngCounter - lngC), False)
      WriteOneSortedTable = True
   End Function

   ''' <summary>
   ''' Exports one map array to &lt;table&gt;.csv in the output folder. It builds an aliased SELECT
   ''' from the named fields, deletes any earlier file, then writes a header and one line per result
   ''' row with conversions chosen by each field's d-type. It returns True for skipped or empty
   ''' tables, and for a failed query the user chooses to continue past.
   ''' </summary>
   Private Function ExportOneArray(ByRef objArrElm As IXMLDOMElement) As Boolean
      '###############################################################################################################################################
      Dim strTable As String = RpTransfer.rpU.GetAttribute(objArrElm, "table") & ".csv", _
          objFldsNdLst As IXMLDOMNodeList, _
          objRowNdLst As IXMLDOMNodeList, objOneRow As IXMLDOMElement, _
          isPRVK As Boolean = False, isADD As Boolean = False, _
          objOneSqlResult As IXMLDOMElement, _
          strSQLqry As String, _
          strCsv As CDatCSV = New CDatCSV()
      Dim strTabFlds() As String, strTabFldNms() As String, _
          strOneField() As String, strDadTable As String, _
          lngI As Long, lngC As Long = mlngCounter, _
          strEmptyLine() As String = {}

      ExportOneArray = False
      objFldsNdLst = objArrElm.selectNodes("field[@name[.!='']]")
      strDadTable = RpTransfer.rpU.GetAttribute(objArrElm, "table")
      mstrDadError = ""
      'postup vyradime pokud se neexportuji adds
      isPRVK = InStr(strDadTable, "_") <= 0
      isADD = RpTransfer.rpU.SubstrAfter(strDadTable, "_") = "xc_add"
      ' Add tables are skipped with True when incl-xadds is not "true", so the array loop in
      ' ExportDat goes on.
      If mblnInclAdds = False And isADD Then
         ExportOneArray = True
         Exit Function
      Else
         ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 3, 5, 1, False) & strDadTable, False)
         ' The pdk > 0 filter is added only when SubstrAfter finds nothing after an underscore.
         strSQLqry = IIf(RpTransfer.rpU.SubstrAfter(strDadTable, "_") <> "", "", " WHERE pdk > 0")
         ReDim strTabFlds(objFldsNdLst.length - 1)
         For lngI = 0 To UBound(strTabFlds)
            strTabFlds(lngI) = RpTransfer.rpU.GetAttribute(objFldsNdLst(lngI), "name")
         Next
         strCsv.SetFirstLineString(Join(strTabFlds, mstrDelim))
         ReDim strTabFldNms(UBound(strTabFlds))
         For lngI = 0 To UBound(strTabFlds)
            ' Each column is aliased to its own name so the result rows carry attributes named
            ' like the fields, which the writer reads by name below.
            strTabFldNms(lngI) = strTabFlds(lngI) & " as '" & strTabFlds(lngI) & "'"
         Next
         objOneSqlResult = ftTransfer.fTools.Client.GetFxnSqlQryResult("SELECT " & Join(strTabFldNms, ", ") & " FROM " & strDadTable & "-!- as tab" & strSQLqry, "csv-export-" & strDadTable, True)
         If objOneSqlResult Is Nothing Then
            mstrDadError = ftTransfer.fTools.Client.sError
            Exit Function
         End If
         ' On an SQL error the user chooses: Yes returns True and ExportDat moves on to the next
         ' array, No stops the export. Either way nothing is written for this table.
         If Not (objOneSqlResult.selectSingleNode("sql-query-result/error") Is Nothing) Then
            ExportOneArray = MsgBox(ftTransfer.ftLang("CblvToolCsvExport", 3, 6, 1, False) & strDadTable & ftTransfer.ftLang("CblvToolCsvExport", 3, 6, 2, False) & vbCrLf & RpTransfer.rpU.GetAttribute(objOneSqlResult.selectSingleNode("sql-query-result/error"), "detail") & vbCrLf & vbCrLf & ftTransfer.ftLang("CblvToolCsvExport", 3, 6, 3, False), vbYesNo, ftTransfer.fTools.data.Caption) = vbYes
            Exit Function
         End If
         objRowNdLst = objOneSqlResult.selectNodes("result/row")
         ' The empty check comes before the deletion below, so an earlier file for this table
         ' stays as it was.
         If objRowNdLst.length = 0 Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 3, 7, 1, False) & RpTransfer.rpU.GetAttribute(objArrElm, "table") & ftTransfer.ftLang("CblvToolCsvExport", 3, 7, 2, False), False)
            ExportOneArray = True
            Exit Function
         End If

         Try
            If Dir(mstrOutputFolder & "\" & strTable) <> "" Then
               ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 3, 8, 1, False) & strTable, False)
               If Not RpTransfer.rpU.RemoveFile(mstrOutputFolder & "\" & strTable) Then
                  Err.Raise(1)
               End If
            End If
         Catch objE As Exception
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 3, 9, 1, False) & strTable, False)
            Exit Function
         End Try

         Try
            lngI = FreeFile()
            FileOpen(lngI, mstrOutputFolder & "\" & strTable, OpenMode.Append)
            ' In this mode the header line is always written.
            PrintLine(lngI, Join(strTabFlds, mstrDelim))
            For Each objOneRow In objRowNdLst
               strOneField = strEmptyLine
               For lngC = 0 To UBound(strTabFlds)
                  RpTransfer.rpU.AddStringToArray(strOneField, RpTransfer.rpU.GetAttribute(objOneRow, strTabFlds(lngC)), False, False, False)
                  If strOneField(lngC) <> "" Then
                     ' Conversions depend on the first four characters of the field's d-type and
                     ' apply only to non-empty values. "date" keeps the text before the first T,
                     ' and "time" keeps the text between the first and second T. A time value
                     ' without any T raises, and the Catch below reports it as a failure for the
                     ' whole table.
                     Select Case Left(RpTransfer.rpU.GetAttribute(objFldsNdLst(lngC), "d-type"), 4)
                        Case "date" : strOneField(lngC) = Split(strOneField(lngC), "T")(0)
                        Case "time" : strOneField(lngC) = Split(strOneField(lngC), "T")(1)
                        Case "num-" 'pokud se jedná o vazbu, do zavorky tam da puvodni kod, pokud seje opravdu o cele cislo, necha puvodni vyjadreni z XD export.xsl
                           ' A field whose join refers to a table with no basic array in the
                           ' package is written in angle brackets, e.g. 42 becomes <42>.
                           If RpTransfer.rpU.ConvAttrToLngLng(objFldsNdLst(lngC), "join") > 0 Then
                              'pokud existuje vazebni tabulka v packade, pak necha cele cislo v puvodne vygenerovane podobe
                              If IsTheJoinedTypeInThePackage(objFldsNdLst(lngC)) = False Then strOneField(lngC) = "<" & strOneField(lngC) & ">"
                           End If
                        ' Only varc and text values are flattened to one line and have the search
                        ' character replaced; other types are written as returned.
                        Case "varc", "text"
                           If InStr(strOneField(lngC), vbLf) > 0 Or InStr(strOneField(lngC), vbCr) > 0 Or InStr(strOneField(lngC), vbCrLf) > 0 Then
                              strOneField(lngC) = strOneField(lngC).Replace(vbCrLf, " ")
                              strOneField(lngC) = strOneField(lngC).Replace(vbCr, " ")
                              strOneField(lngC) = strOneField(lngC).Replace(vbLf, " ")
                           End If
                           If InStr(strOneField(lngC), mstrSearch) > 0 Then strOneField(lngC) = strOneField(lngC).Replace(mstrSearch, mstrInstead)
                     End Select
                     ' When incl-xadds is not "true", the five xc_ columns of tables without an
                     ' underscore are written empty.
                     If Not mblnInclAdds Then
                        If isPRVK Then
                           If strTabFlds(lngC) = "xc_auth" Then strOneField(lngC) = ""
                           If strTabFlds(lngC) = "xc_crdt" Then strOneField(lngC) = ""
                           If strTabFlds(lngC) = "xc_crtm" Then strOneField(lngC) = ""
                           If strTabFlds(lngC) = "xc_chdt" Then strOneField(lngC) = ""
                           If strTabFlds(lngC) = "xc_chtm" Then strOneField(lngC) = ""
                        Else
                           If isADD Then
                              If strTabFlds(lngC) = "ath" Then strOneField(lngC) = ""
                           End If
                        End If
                     End If
                  End If
               Next
               ' Same qualifier and delimiter layout as in WriteOneSortedTable.
               PrintLine(lngI, mstrQualifr & Join(strOneField, mstrQualifr & mstrDelim & mstrQualifr) & mstrQualifr)
               mlngCounter += 1
            Next
            FileClose(lngI)
         Catch objE As Exception
            FileClose(lngI)
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 4, 1, 1, False) & RpTransfer.rpU.GetAttribute(objArrElm, "table") & ftTransfer.ftLang("CblvToolCsvExport", 4, 1, 2, False) & objE.ToString, False)
            Exit Function
         End Try
         ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvExport", 4, 2, 1, False) & RpTransfer.rpU.GetAttribute(objArrElm, "table") & ftTransfer.ftLang("CblvToolCsvExport", 4, 2, 2, False), False)
         ExportOneArray = True
      End If
   End Function

   ''' <summary>
   ''' Finds the array whose id equals the field's join value, two levels above the field. It then
   ''' checks whether a document two levels above that array holds a basic array for the same table.
   ''' It returns False when no array has that id.
   ''' </summary>
   Private Function IsTheJoinedTypeInThePackage(ByRef objFdkElm As IXMLDOMElement) As Boolean
      '###############################################################################################################################################
      Dim objJndArr As IXMLDOMElement
      IsTheJoinedTypeInThePackage = False
      objJndArr = objFdkElm.selectSingleNode("../../array[@id=" & RpTransfer.rpU.ConvAttrToLngLng(objFdkElm, "join") & "]")
      If objJndArr Is Nothing Then Exit Function
      IsTheJoinedTypeInThePackage = Not (objJndArr.selectSingleNode("../../document[array[@basic='True' and @table='" & RpTransfer.rpU.GetAttribute(objJndArr, "table") & "']]") Is Nothing)
   End Function

   ''' <summary>
   ''' Lowercases the text and removes "kč" before passing it to the shared number converter.
   ''' </summary>
   Private Function ConvStrToDblSpec(ByRef strVal As String) As Double
      '###############################################################################################################################################
      Return ftTransfer.fTools.Utils.ConvStrToDbl(Replace(LCase(strVal), "kč", ""))
   End Function

   ''' <summary>
   ''' Fills the shared mobjError with a prefixed description, number 2000 when none is given and
   ''' "unknown" when no procedure is named, then logs the procedure and description.
   ''' </summary>
   Private Sub MakeError(Optional ByRef strDescr As String = "", _
                Optional ByRef strProcedure As String = "", _
                Optional ByRef intNo As Short = 0)
      '###################################################################################################################################################
      With mobjError : .ClassName = "CblvToolAddAttachs"
         .Description = ftTransfer.ftLang("CblvToolCsvExport", 4, 3, 1, False) & strDescr
         .Number = IIf(intNo = 0, 2000, intNo)
         .ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)
         ftTransfer.fTools.AddFormInfo(.ProcedureName & ": " & .Description, False)
      End With
   End Sub

   ''' <summary>
   ''' Every task input in this class is read through here by its input name.
   ''' </summary>
   Private Function InpValue(ByRef strName As String) As String
      '###############################################################################################################################################
      Return ftTransfer.fTools.data.GetTaskInpValue(strName)
   End Function
End Class
