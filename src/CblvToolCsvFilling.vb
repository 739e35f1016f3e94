' Fills chosen columns of each CSV file in a folder with values fetched by SQL query from the
' table behind a document type. PrepareTask checks the task inputs and loads the document
' structure. It also parses up to four key ("pair") columns and collects any dialog answers, then
' snapshots the key-value arrays as templates. FillInOneCsvFile finds the row of 8-digit ids, maps
' columns, and works through the data in chunks of LNG_SPLIT_SIZE lines. Each chunk runs three
' steps in order: ReadOneLine gathers key values into the four pair arrays, SelectDataRows sends
' one query built from them, and WriteOneLine matches each line against the result and overwrites
' the target columns. Option Compare Text makes every =, <> and InStr comparison in this class
' case-insensitive.
Option Compare Text
Friend Class CblvToolCsvFilling
	Implements _CblvToolCLASS
	''' <summary>
	''' Result document of the last SelectDataRows call, searched by WriteOneLine; starts empty, and
	''' is replaced by an empty document when a chunk has no key conditions.
	''' </summary>
	Private mobjRowsDoc As MSXML2.DOMDocument60
	''' <summary>
	''' Its root's first child carries the type-id and db-tab attributes; items are looked up as
	''' elements with type='e' and a matching xds-id.
	''' </summary>
	Private mobjTypeStruct As CdatTlsXML  '  '  '  BubHelp   struktura propoje docs
	Private mobjError As CError
	Private mobjCsv As CDatCSV
	Private mblnAnyLineMpVal As Boolean
	Private mblnAnyFormat As Boolean
	''' <summary>
	''' True while the first line of a pass is handled; ReadOneItem reports unknown ids only then.
	''' </summary>
	Private mblnFirstLine As Boolean
	''' <summary>
	''' When true, the line after the id row holds column labels and is skipped before the data.
	''' </summary>
	Private mblnWithHead As Boolean
	''' <summary>
	''' Column index of the first 8-digit id found in the id row, or -1 when the file has no id row.
	''' </summary>
	Private mintFirstCol As Short
	Private mstrFiles() As String  '  '  BubHelp   as observe - all files found in the folder
	''' <summary>
	''' Delimiter used to split the id and head rows and stripped from written values.
	''' </summary>
	Private mstrDelim As String
	''' <summary>
	''' Id row split on the delimiter; index i is the id of CSV column i, possibly with a "-suffix".
	''' </summary>
	Private mstrIds() As String
	''' <summary>
	''' Head row split on the delimiter, or the id row again when there is no head row.
	''' </summary>
	Private mstrHds() As String
	''' <summary>
	''' Ids of the items to write, kept parallel with mintWrPos, which holds each item's CSV column.
	''' </summary>
	Private mstrWrIds() As String
	Private mintWrPos() As Short
	''' <summary>
	''' Set by SetColString when a pair input has the "id=value" form; such a key may be absent from
	''' the CSV.
	''' </summary>
	Private mblnA1Ini As Boolean
	Private mblnA2Ini As Boolean
	Private mblnB1Ini As Boolean
	Private mblnB2Ini As Boolean
	''' <summary>
	''' Value after "=" in a pair input, used as a fallback key and added to the SQL condition.
	''' </summary>
	Private mstrA1Ini As String
	Private mstrA2Ini As String
	Private mstrB1Ini As String
	Private mstrB2Ini As String
	''' <summary>
	''' Trimmed pair inputs; SetColString rewrites them in place to the bare id.
	''' </summary>
	Private mstrA1Inp As String
	Private mstrA2Inp As String
	Private mstrB1Inp As String
	Private mstrB2Inp As String
	''' <summary>
	''' Last value appended to each pair array, so consecutive repeats are appended only once.
	''' </summary>
	Private mstrA1Lst As String
	Private mstrA2Lst As String
	Private mstrB1Lst As String
	Private mstrB2Lst As String
	''' <summary>
	''' Copied back into the working arrays at the start of each file and each chunk, so dialog
	''' values stay in every query.
	''' </summary>
	Private mstrA1t() As String  '  '  BubHelp   template
	Private mstrA2t() As String
	Private mstrB1t() As String
	Private mstrB2t() As String
	''' <summary>
	''' Key values collected for the current chunk; SelectDataRows turns each into an IN list.
	''' </summary>
	Private mstrA1() As String  '  '  BubHelp   as observe - both folders
	Private mstrA2() As String
	Private mstrB1() As String
	Private mstrB2() As String
	''' <summary>
	''' Column of each pair key in the id row, set by CheckIdInHead, -1 when absent.
	''' </summary>
	Private mintA1Ps As Short
	Private mintA2Ps As Short
	Private mintB1Ps As Short
	Private mintB2Ps As Short
	''' <summary>
	''' Lines per read/query/write chunk.
	''' </summary>
	Private Const LNG_SPLIT_SIZE As Long = 1000
	''' <summary>
	''' True once AddDialogs has asked at least one value; GetPairVal only consults the dialog
	''' arrays then.
	''' </summary>
	Private mblnIsAnyDlg As Boolean
	''' <summary>
	''' Dialog answers, parallel by index with mstrDlgIds.
	''' </summary>
	Private mstrDlgVals() As String
	Private mstrDlgIds() As String
	''' <summary>
	''' Receives each AskValue answer before it is copied into mstrDlgVals.
	''' </summary>
	Private mstrResVal As String
	Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
		OpenToolDriver = True
	End Function 'TEST
	Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
		OpenTaskDriver = True
	End Function 'TEST
	Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
	End Sub 'TEST
	Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
		' Runs the fill on its own only in single-task mode with run-at-start set to "true".
		If ftTransfer.fTools.data.RunMode = "single-task" Then
			If ftTransfer.fTools.data.GetTaskInpValue("run-at-start") = "true" Then
				If Not FillInData() Then ftTransfer.fTools.ShowPossibleError(mobjError)
			End If
		End If
	End Sub 'TEST
	Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
        RunToolMainDriver = FillInData()
	End Function 'TEST
	Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
		' Responds only to the fill-in-data command; when the fill fails it shows the error and
		' returns False, while any other input returns True.
		If strInputType = "command" And strInputName = "fill-in-data" Then
			If Not FillInData() Then
				ftTransfer.fTools.ShowPossibleError(mobjError)
				Exit Function
			End If
		End If
		InputDriver = True
	End Function 'TEST
	Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
		CloseToolDriver = True
	End Function 'TEST
	Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
		CloseTaskDriver = True
	End Function 'TEST
	Public Function AddTaskDriver(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.AddTaskDriver
        AddTaskDriver = True
	End Function 'TEST
	Public Function DuplicateTaskRequest(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.DuplicateTaskRequest
        DuplicateTaskRequest = True
    End Function 'TEST
	Public Function RemoveTaskDriver() As Boolean Implements _CblvToolCLASS.RemoveTaskDriver
		RemoveTaskDriver = True
	End Function 'TEST
	Private ReadOnly Property _CblvToolCLASS_Error_Renamed() As CError Implements _CblvToolCLASS.Error_Renamed
		Get
			_CblvToolCLASS_Error_Renamed = mobjError
		End Get
	End Property 'TEST
	Public ReadOnly Property Settings() As CdatTlsXML Implements _CblvToolCLASS.Settings
		Get
			Settings = Nothing
		End Get
	End Property 'TEST
	Private ReadOnly Property Uts() As CToolUtilities
		Get
			Uts = ftTransfer.fTools.Utils
		End Get
	End Property 'TEST
	Public ReadOnly Property Error_Renamed() As CError
		Get
			Error_Renamed = mobjError
		End Get
	End Property 'TEST
	Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
		GetToolSetting = ""
	End Function
	''' <summary>
	''' Processes the files in the order MakeFolderContList returned them, and stops at the first
	''' file that fails.
	''' </summary>
	Public Function FillInData() As Boolean
        ' Nothing runs unless the current task settings are saved first.
        If Not ftTransfer.fTools.data.Settings.ActualToolTaskSave Then Exit Function
        If Not PrepareTask() Then Exit Function
        Dim intInd As Short
        For intInd = 0 To UBound(mstrFiles)
            ' The folder input and the bare file name are joined with a backslash.
            If Not FillInOneCsvFile(InpValue("input-folder") & "\" & mstrFiles(intInd)) Then Exit Function
        Next intInd
        ' With close-on-end "true", the statement after a short wait ends the whole application.
        If InpValue("close-on-end") = "true" Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 1, 1, 1, False), False)
            RpTransfer.rpU.WaitFor(400)
            End
        Else
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 1, 2, 1, False), True)
        End If
    End Function
	''' <summary>
	''' Validates inputs and prepares all state that the per-file pass reads. Every failure path
	''' returns False after an alert or form message.
	''' </summary>
	Private Function PrepareTask() As Boolean
		Dim objNoneStr(-1) As String
		Dim strNoneVal As String = ""
		Dim strNoneT As String = ""
		ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 1, 3, 1, False), False)
		' Document name, folder and file mask are all required, and so is the first pair key.
		If InpValue("doc-name") = "" Or _
		InpValue("input-folder") = "" Or _
		InpValue("file-mask") = "" Then
			ftTransfer.alert(ftTransfer.ftLang("CblvToolCsvFilling", 1, 4, 1, False))
			Exit Function
		End If
		If InpValue("pair-to") = "" Then
			ftTransfer.alert(ftTransfer.ftLang("CblvToolCsvFilling", 1, 5, 1, False))
			Exit Function
		End If
		' The keys are used as two groups joined by OR, (pair-to AND and-pair-to) OR (or-pair-to
		' AND or-and-pair-to), so the first key of each group must be given.
		mstrA1Inp = Trim(InpValue("pair-to"))
		mstrA2Inp = Trim(InpValue("and-pair-to"))
		mstrB1Inp = Trim(InpValue("or-pair-to"))
		mstrB2Inp = Trim(InpValue("or-and-pair-to"))
		mblnA1Ini = False
		mblnA2Ini = False
		mblnB1Ini = False
		mblnB2Ini = False
		mstrA1Ini = ""
		mstrA2Ini = ""
		mstrB1Ini = ""
		mstrB2Ini = ""
		If mstrA1Inp = "" And _
		(mstrA2Inp <> "" Or _
		mstrB1Inp <> "" Or _
		mstrB2Inp <> "") Then
			ftTransfer.alert(ftTransfer.ftLang("CblvToolCsvFilling", 1, 6, 1, False))
			Exit Function
		End If
		' Clears the working and template arrays so nothing carries over from an earlier run.
		mstrA1 = objNoneStr.Clone()
		mstrA2 = objNoneStr.Clone()
		mstrB1 = objNoneStr.Clone()
		mstrB2 = objNoneStr.Clone()
		mstrA1t = objNoneStr.Clone()
		mstrA2t = objNoneStr.Clone()
		mstrB1t = objNoneStr.Clone()
		mstrB2t = objNoneStr.Clone()
		mstrA1Lst = ""
		mstrA2Lst = ""
		mstrB1Lst = ""
		mstrB2Lst = ""
		If mstrB1Inp = "" And _
		mstrB2Inp <> "" Then
			ftTransfer.alert(ftTransfer.ftLang("CblvToolCsvFilling", 1, 7, 1, False))
			Exit Function
		End If
		mstrFiles = ftTransfer.fTools.Utils.MakeFolderContList(InpValue("input-folder"), False, InpValue("file-mask"))
		' Stops when no file in the folder matches the mask.
		If UBound(mstrFiles) = -1 Then
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 1, 8, 1, False), True)
			Exit Function
        End If
		mobjCsv.Delimiter = InpValue("separator")
		mobjCsv.Qualifier = InpValue("qualifier")
		' An empty separator input falls back to a semicolon.
		If mobjCsv.Delimiter = "" Then mobjCsv.Delimiter = ";"
		mstrDelim = mobjCsv.Delimiter
		mblnWithHead = IIf(InpValue("with-head") = "true", True, False)
		If Not ftTransfer.fTools.ServerLogin Then Exit Function
		' The structure must load before PrepareFillingIds, AddDialogs and SetColString, because
		' all of them look up xds-id elements in it.
		If Not mobjTypeStruct.Load("doc-structure", ftTransfer.fTools.Client.UserRoleSFolder, InpValue("doc-name"), 0, "", True) Then
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 1, 9, 1, False), True)
			Exit Function
        End If
		ftTransfer.fTools.Utils.FilDocStrcWay(mobjTypeStruct.DocumentElement.firstChild, "")
		If Not PrepareFillingIds() Then Exit Function
		' The column name and type outputs are discarded here. The call is used for its ByRef side
		' effects: it checks that the key maps to a column, and it strips "=value" and "-suffix"
		' from the input while setting the Ini flag and value.
		If Not SetColString(strNoneVal, mstrA1Inp, strNoneT, mblnA1Ini, mstrA1Ini) Then Exit Function
		If mstrA2Inp <> "" Then
			If Not SetColString(strNoneVal, mstrA2Inp, strNoneT, mblnA2Ini, mstrA2Ini) Then Exit Function
		End If
		If mstrB1Inp <> "" Then
			If Not SetColString(strNoneVal, mstrB1Inp, strNoneT, mblnB1Ini, mstrB1Ini) Then Exit Function
		End If
		If mstrB2Inp <> "" Then
			If Not SetColString(strNoneVal, mstrB2Inp, strNoneT, mblnB2Ini, mstrB2Ini) Then Exit Function
		End If
		' Must come after the pair inputs are parsed, because AddPairValue compares dialog ids
		' with the bare pair ids.
		If Not AddDialogs() Then Exit Function
        PrepareTask = True
	End Function
	''' <summary>
	''' Parses items-to-fill into mstrWrIds and checks each id against the structure.
	''' </summary>
	Private Function PrepareFillingIds() As Boolean
		Dim objTypeElm As MSXML2.IXMLDOMElement
		Dim objNoneStr(-1) As String
		Dim objStrings() As String
		Dim strId As String
		Dim strItem As String
		Dim intCntr As Short
		Dim blnAtLeastIn As Boolean
		If Trim(InpValue("items-to-fill")) = "" Then
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 2, 1, 1, False), True)
			Exit Function
        End If
        ' Accepts both semicolons and commas as separators. Empty entries are skipped, so
        ' "123;;456" yields two ids.
        objStrings = Split(Replace(Trim(InpValue("items-to-fill")), ";", ","), ",")
		mstrWrIds = objNoneStr.Clone()
		For intCntr = 0 To UBound(objStrings)
			objStrings(intCntr) = Trim(objStrings(intCntr))
			If Trim(objStrings(intCntr)) <> "" Then
				strId = Trim(objStrings(intCntr))
				' An entry is rejected when it contains anything but digits; for example,
				' "1234567a" fails the whole task.
				If RpTransfer.rpU.SelectOnlyDigits(strId, False, False, False) <> strId Then
					ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 2, 2, 1, False), True)
					Exit Function
				End If
				strItem = RpTransfer.rpU.ConvertToLng(strId)
				strId = strItem
				RpTransfer.rpU.AddStringToArray(mstrWrIds, strId, True, False, False)
				' Adds a placeholder position for each id. FillInOneCsvFile later replaces it with
				' the real column.
				RpTransfer.rpU.AddIntegerToArray(mintWrPos, 0, False, False, False)
				' An id equal to the document's own type-id is accepted without an element lookup.
				If RpTransfer.rpU.GetAttribute(mobjTypeStruct.DocumentElement.firstChild, "type-id") <> strItem Then 'jestli neni dokument sam sobe
					objTypeElm = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id='" & strItem & "']")
					If objTypeElm Is Nothing Then
						ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 2, 3, 1, False) & strItem & ftTransfer.ftLang("CblvToolCsvFilling", 2, 3, 2, False) & objStrings(intCntr) & ftTransfer.ftLang("CblvToolCsvFilling", 2, 3, 3, False), True)
						Exit Function
					End If
				End If
				blnAtLeastIn = True
			End If
		Next intCntr
		If Not blnAtLeastIn Then
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 2, 4, 1, False), True)
			Exit Function
        End If
        PrepareFillingIds = True
	End Function
	''' <summary>
	''' Asks the user for a value for each dialog-list id. The answers seed the pair arrays and act
	''' as defaults in GetPairVal.
	''' </summary>
	Private Function AddDialogs() As Boolean
		Dim objTypeElm As MSXML2.IXMLDOMElement
		Dim objNoneStr(-1) As String
		Dim objStrings() As String
		Dim strAttr As String
		Dim strText As String
		Dim strItem As String
		Dim strId As String
		Dim intCntr As Short
		Dim blnAtLeastIn As Boolean
		' An empty dialog list is not an error; it just disables dialog defaults.
		If Trim(InpValue("dialog-list")) = "" Then
			AddDialogs = True
			mblnIsAnyDlg = False
			Exit Function
        End If
        objStrings = Split(Replace(Trim(InpValue("dialog-list")), ";", ","), ",")
		mstrDlgVals = objNoneStr.Clone()
		mstrDlgIds = objNoneStr.Clone()
		For intCntr = 0 To UBound(objStrings)
			objStrings(intCntr) = Trim(objStrings(intCntr))
			If Trim(objStrings(intCntr)) <> "" Then
				strItem = Trim(objStrings(intCntr))
				If RpTransfer.rpU.SelectOnlyDigits(strItem, False, False, False) <> strItem Then
					ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 2, 5, 1, False), True)
					Exit Function
				End If
				strId = RpTransfer.rpU.ConvertToLng(strItem)
				strItem = strId
				' Dialog ids go through the same digits-only check and structure lookup as the
				' items to fill.
				RpTransfer.rpU.AddStringToArray(mstrDlgIds, strItem, True, False, False)
				If RpTransfer.rpU.GetAttribute(mobjTypeStruct.DocumentElement.firstChild, "type-id") <> strId Then 'jestli neni dokument sam sobe
					objTypeElm = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id='" & strId & "']")
					If objTypeElm Is Nothing Then
						ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 2, 6, 1, False) & strId & ftTransfer.ftLang("CblvToolCsvFilling", 2, 6, 2, False) & objStrings(intCntr) & ftTransfer.ftLang("CblvToolCsvFilling", 2, 6, 3, False), True)
						Exit Function
					End If
				End If
				blnAtLeastIn = True
			End If
		Next intCntr
		If Not blnAtLeastIn Then
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 2, 7, 1, False), True)
			Exit Function
		Else
			For intCntr = 0 To UBound(mstrDlgIds)
				strId = RpTransfer.rpU.SubstrBefore(mstrDlgIds(intCntr) & "-", "-")
				' For the document's own id, the prompt uses the nkey type and the pdk text. For
				' other ids, the prompt takes the element's dtw and lbl attributes.
				If RpTransfer.rpU.GetAttribute(mobjTypeStruct.DocumentElement.firstChild, "type-id") = strId Then
					objTypeElm = Nothing
					strAttr = "nkey"
					strText = "pdk"
				Else
					objTypeElm = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id='" & strId & "']")
					strAttr = RpTransfer.rpU.GetAttribute(objTypeElm, "dtw")
					strText = RpTransfer.rpU.GetAttribute(objTypeElm, "lbl")
				End If
				' A cancelled or failed prompt aborts the task.
				If Not ftTransfer.fTools.Utils.AskValue(strAttr, strText, mstrResVal, False, "") Then
					ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 2, 8, 1, False), True)
					Exit Function
				End If
				RpTransfer.rpU.AddStringToArray(mstrDlgVals, mstrResVal, False, False, False)
				' When the id matches a pair input, the answer becomes a key value for every
				' query.
				AddPairValue(objTypeElm, mstrResVal, Nothing, strId)
            Next intCntr
			' Templates are snapshotted only on this path. Without dialogs they stay as the empty
			' arrays set in PrepareTask.
			mstrA1t = mstrA1.Clone()
			mstrA2t = mstrA2.Clone()
			mstrB1t = mstrB1.Clone()
			mstrB2t = mstrB2.Clone()
			mblnIsAnyDlg = True
            AddDialogs = True
		End If
	End Function
	''' <summary>
	''' Handles one CSV file: locates the id row, maps columns, then runs read, query and write per
	''' chunk and saves. Returns False on any failed step.
	''' </summary>
	Private Function FillInOneCsvFile(ByRef strPath As String) As Boolean
		Dim intInd As Long
		Dim intCntr As Long
        Dim strFileNm As String
        Dim lngSplitStart As Long = 0
        Dim lngSplitEnd As Long = 0
        Dim lngSubInd As Long = 0
        Dim lngPrepInd As Long
		' Element 1 of the returned pair is the file name used in messages.
		strFileNm = RpTransfer.rpU.GetFileNmAndWay(strPath)(1)
		ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 2, 9, 1, False) & strFileNm, False)
		If Not mobjCsv.Load(strPath, False) Then
			MakeError(ftTransfer.ftLang("CblvToolCsvFilling", 3, 1, 1, False) & strPath, "FillInOneCsvFile", 1)
			Exit Function
        End If
		mintA1Ps = 0
		mintA2Ps = 0
		mintB1Ps = 0
		mintB2Ps = 0
		' Each file starts from the dialog-seeded key arrays, not from the previous file's values.
		mstrA1 = mstrA1t.Clone()
		mstrA2 = mstrA2t.Clone()
		mstrB1 = mstrB1t.Clone()
		mstrB2 = mstrB2t.Clone()
		mobjCsv.ActualLineIndex = 0
		mintFirstCol = -1
		For intInd = 0 To mobjCsv.LinesCount - 1
			For intCntr = 0 To mobjCsv.ItemsCount - 1
				' A cell marks the id row when its part before "-" converts to more than 9999999.
				' For example, "12345678-2" qualifies and "42" does not.
				If ftTransfer.fTools.Utils.ConvStrToLng(RpTransfer.rpU.SubstrBefore(mobjCsv.GetLineItem(intCntr) & "-", "-")) > 9999999 Then
					mstrIds = Split(mobjCsv.Lines(mobjCsv.ActualLineIndex), mstrDelim)
					' Without a head row, the id row doubles as the label row.
					mstrHds = Split(mobjCsv.Lines(mobjCsv.ActualLineIndex + IIf(mblnWithHead, 1, 0)), mstrDelim)
					mintFirstCol = intCntr
					'move top on begin
					mobjCsv.NextLine()
					If mblnWithHead Then mobjCsv.NextLine()
					Exit For '!!!!!!
				End If
			Next intCntr
			If mintFirstCol >= 0 Then Exit For '!!!!!
			mobjCsv.NextLine()
        Next intInd
		' Keys with an "=value" fallback may be missing from the file. Other keys must appear in
		' the id row or in the dialog list, or the file fails.
		If Not mblnA1Ini Then
			If Not CheckIdInHead(mstrA1Inp, mintA1Ps) Then Exit Function
		End If
        If Not mblnA2Ini Then
            If Not CheckIdInHead(mstrA2Inp, mintA2Ps) Then Exit Function
        End If
        If Not mblnB1Ini Then
            If Not CheckIdInHead(mstrB1Inp, mintB1Ps) Then Exit Function
        End If
        If Not mblnB2Ini Then
            If Not CheckIdInHead(mstrB2Inp, mintB2Ps) Then Exit Function
        End If
		' Each item to write must be in the id row; dialog ids do not count here. This also sets
		' mintWrPos to its column.
		For intCntr = 0 To UBound(mstrWrIds)
			If Not CheckIdInHead(mstrWrIds(intCntr), mintWrPos(intCntr), True) Then Exit Function
		Next intCntr
		For intCntr = 0 To UBound(mstrWrIds)
			If Not CheckIdInHead(mstrWrIds(intCntr), mintWrPos(intCntr), True) Then Exit Function
		Next intCntr
		' Proceeds only when LinesCount exceeds ActualLineIndex + 1. For example, with data from
		' index 2, a 3-line file stops here and a 10-line file is reported as 7 lines.
		If mintFirstCol < 0 Or mobjCsv.LinesCount <= mobjCsv.ActualLineIndex + 1 Then
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 3, 2, 1, False), False)
			Exit Function
		Else
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 3, 3, 1, False) & mobjCsv.LinesCount - (mobjCsv.ActualLineIndex + 1) & ftTransfer.ftLang("CblvToolCsvFilling", 3, 3, 2, False) & mobjCsv.ItemsCount & ftTransfer.ftLang("CblvToolCsvFilling", 3, 3, 3, False), False)
        End If
		mblnFirstLine = True
		' Iterates ceil(LinesCount / 1000) times. Because data starts after the id and head rows,
		' the last iteration can start past the end; the check below then leaves the loop.
		For lngPrepInd = 0 To mobjCsv.LinesCount - 1 Step LNG_SPLIT_SIZE
            If lngPrepInd > 0 Then
                mstrA1 = mstrA1t.Clone()
                mstrA2 = mstrA2t.Clone()
                mstrB1 = mstrB1t.Clone()
                mstrB2 = mstrB2t.Clone()
            End If
            mstrA1Lst = ""
            mstrA2Lst = ""
            mstrB1Lst = ""
            mstrB2Lst = ""
            ' The first chunk starts at the first data line, and later chunks start where the
            ' previous one ended. For example, with 2001 lines and data from index 2, the chunks
            ' are 2–1001 and 1002–2000, and the third start, 2001, ends the loop.
            lngSplitStart = IIf((lngSplitEnd > 0), lngSplitEnd, (mobjCsv.ActualLineIndex + lngPrepInd * LNG_SPLIT_SIZE))
            If lngSplitStart >= mobjCsv.LinesCount Then Exit For
            lngSplitEnd = lngSplitStart + LNG_SPLIT_SIZE
            If lngSplitEnd > mobjCsv.LinesCount Then lngSplitEnd = mobjCsv.LinesCount
            ' The read pass only collects key values; it changes nothing in the file.
            For intInd = lngSplitStart To lngSplitEnd - 1
                If Not ReadOneLine() Then Exit Function
                mblnFirstLine = False
                mobjCsv.NextLine()
            Next intInd
            ' One query per chunk keeps the IN lists to at most about 1000 values per key.
            If Not SelectDataRows() Then Exit Function
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 3, 4, 1, False) & " (# " & lngSplitStart + 1 & " - " & lngSplitEnd & ")", False)
            ' Rewinds to the chunk start so the write pass visits the same lines the read pass
            ' did.
            mobjCsv.ActualLineIndex = lngSplitStart
            mblnFirstLine = True
            For intInd = lngSplitStart To lngSplitEnd - 1
                If Not WriteOneLine() Then Exit Function
                mblnFirstLine = False
                mobjCsv.NextLine()
            Next intInd
            lngSubInd = lngSubInd + 1
            ' Saves the file after every 10 chunks, that is about every 10000 lines, as well as at
            ' the end.
            If lngSubInd >= 10 Then
                If Not mobjCsv.Save("") Then
                    ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 3, 5, 1, False) & strFileNm & ftTransfer.ftLang("CblvToolCsvFilling", 3, 5, 2, False), True)
                    On Error GoTo 0
                    Exit Function
                End If
                lngSubInd = 0
            End If
        Next lngPrepInd
		If Not mobjCsv.Save("") Then
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 3, 5, 1, False) & strFileNm & ftTransfer.ftLang("CblvToolCsvFilling", 3, 5, 2, False), True)
            On Error GoTo 0
		Else
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 3, 6, 1, False) & strFileNm & ftTransfer.ftLang("CblvToolCsvFilling", 3, 6, 2, False), False)
			FillInOneCsvFile = True
            On Error GoTo 0
        End If
	End Function
    ''' <summary>
    ''' Passes each cell of the current line to ReadOneItem with its id and label. Any runtime error
    ''' reports the 1-based line number and returns False.
    ''' </summary>
    Private Function ReadOneLine() As Boolean
        Dim objDocElm As MSXML2.IXMLDOMElement = Nothing
        Dim intCntr As Short
        Dim strValue As String
        Dim strId As String
        Dim strHd As String
        On Error GoTo E_Handle
        mblnAnyLineMpVal = False
        ' Stops at whichever ends first, the id row or the line. For example, with 6 ids and a
        ' 4-item line, columns 0–3 are read.
        For intCntr = 0 To IIf((UBound(mstrIds) >= mobjCsv.ItemsCount - 1), mobjCsv.ItemsCount - 1, UBound(mstrIds))
            strValue = mobjCsv.Items(intCntr)
            strId = mstrIds(intCntr)
            ' A blank label is replaced by a fallback built from the 1-based column number.
            strHd = IIf(Trim(mstrHds(intCntr)) = "", "sl.č." & intCntr + 1, mstrHds(intCntr))
            If Not ReadOneItem(objDocElm, strValue, strId, strHd) Then Exit Function
        Next intCntr
        ReadOneLine = True
        On Error GoTo 0
        Exit Function
E_Handle:
        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 3, 8, 1, False) & mobjCsv.ActualLineIndex + 1 & ftTransfer.ftLang("CblvToolCsvFilling", 3, 8, 2, False) & vbCrLf & Err.Description, False)
        On Error GoTo 0
    End Function
    ''' <summary>
    ''' Looks up the current line's keys in mobjRowsDoc and overwrites the target columns from the
    ''' matching row. Lines without a match are left as they are.
    ''' </summary>
    Private Function WriteOneLine() As Boolean
        Dim objDocElm As MSXML2.IXMLDOMElement
        Dim strQry As String
        Dim intCntr As Short
        On Error GoTo E_Handle
        mblnAnyLineMpVal = False
        strQry = GetXQryForLine()
        ' An empty predicate returns False, which aborts the file.
        If strQry = "" Then Exit Function
        ' Takes only the first row, in document order, whose a1/a2/b1/b2 attributes satisfy the
        ' predicate.
        objDocElm = mobjRowsDoc.selectSingleNode("/*/sql-query-result/result/row[" & strQry & "]")
        If Not objDocElm Is Nothing Then 'any row selected
            For intCntr = 0 To UBound(mstrWrIds)
                ' Each target column gets the row's "e"+id attribute, with every delimiter
                ' character removed so the value cannot split into extra fields.
                mobjCsv.SetLineItem(mintWrPos(intCntr), Replace(RpTransfer.rpU.GetAttribute(objDocElm, "e" & mstrWrIds(intCntr)), mstrDelim, ""))
            Next intCntr
        End If
        WriteOneLine = True
        On Error GoTo 0
        Exit Function
E_Handle:
        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 3, 9, 1, False) & mobjCsv.ActualLineIndex + 1 & ftTransfer.ftLang("CblvToolCsvFilling", 3, 9, 2, False) & vbCrLf & Err.Description, False)
        On Error GoTo 0
    End Function
	''' <summary>
	''' Turns one cell into a key value when its column id is a known 8-digit item. Cells that
	''' cannot be used are skipped with True, and only a runtime error returns False.
	''' </summary>
	Private Function ReadOneItem(ByRef objDocElm As MSXML2.IXMLDOMElement, ByRef strValue As String, ByRef strId As String, ByRef strHead As String) As Boolean
		Dim objTypeElm As MSXML2.IXMLDOMElement
		Dim strWay As String
		Dim strDtw As String
		Dim lngTypeId As Long
		objTypeElm = Nothing
		strWay = ""
		On Error GoTo E_Handle
		With RpTransfer.rpU
			lngTypeId = .ConvStrToLngLng(.SubstrBefore(strId & "-", "-"))
		End With
        ' Columns whose id prefix is not exactly 8 digits (10000000–99999999) are ignored.
        If (lngTypeId < 10000000) Or (lngTypeId > 99999999) Then
            ReadOneItem = True
            Exit Function
        End If
		' The document's own id has no element, so its type is taken as nkey.
		If RpTransfer.rpU.GetAttribute(mobjTypeStruct.DocumentElement.firstChild, "type-id") = CStr(lngTypeId) Then
			strDtw = "nkey"
		Else
			objTypeElm = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id=" & lngTypeId & "]")
			If objTypeElm Is Nothing Then
				' mblnFirstLine is cleared after the first line of the file and never set again
				' before a read pass, so this warning appears once per file.
				If mblnFirstLine Then
					ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 4, 1, 1, False) & lngTypeId & ftTransfer.ftLang("CblvToolCsvFilling", 4, 1, 2, False), True)
				End If
				ReadOneItem = True
				Exit Function
			Else
				strDtw = objTypeElm.getAttribute("dtw")
			End If
        End If
        ' Normalises the raw text through GetOkValue for this element before it is tested or
        ' stored.
        strValue = ftTransfer.fTools.Utils.GetOkValue(strValue, objTypeElm, strWay, "", "", False)
        ' Empty or zero-like values are not collected, so they never enter the IN lists.
        If Not AnyLineMpVal(strValue, strDtw) Then
            ReadOneItem = True
            Exit Function
        End If
        mblnAnyLineMpVal = True
        ' The numeric id is passed as a string, so AddPairValue matches it against the bare pair
        ' ids.
        AddPairValue(objTypeElm, strValue, objDocElm, lngTypeId)
        ReadOneItem = True
        On Error GoTo 0
        Exit Function
E_Handle:
        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 4, 2, 1, False) & lngTypeId & ftTransfer.ftLang("CblvToolCsvFilling", 4, 2, 2, False) & Left(strValue, 20) & vbCrLf & Err.Description, True)
        On Error GoTo 0
    End Function
	Private Function GetXQryForLine() As String
		Dim strParts(3) As String
		Dim blnParts(3) As Boolean
		GetXQryForLine = ""
		If mstrA1Inp <> "" Then
			strParts(0) = "@a1=" & RpTransfer.rpU.XPathLiteral(GetKeyVal(mstrA1Inp, mblnA1Ini, mstrA1Ini))
			blnParts(0) = True
		End If
		If mstrA2Inp <> "" Then
			strParts(1) = "@a2=" & RpTransfer.rpU.XPathLiteral(GetKeyVal(mstrA2Inp, mblnA2Ini, mstrA2Ini))
			blnParts(1) = True
		End If
		If mstrB1Inp <> "" Then
			strParts(2) = "@b1=" & RpTransfer.rpU.XPathLiteral(GetKeyVal(mstrB1Inp, mblnB1Ini, mstrB1Ini))
			blnParts(2) = True
		End If
		If mstrB2Inp <> "" Then
			strParts(3) = "@b2=" & RpTransfer.rpU.XPathLiteral(GetKeyVal(mstrB2Inp, mblnB2Ini, mstrB2Ini))
			blnParts(3) = True
		End If
		If Not blnParts(0) And _
		Not blnParts(1) And _
		Not blnParts(2) And _
		Not blnParts(3) Then
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 4, 3, 1, False), True)
			Exit Function
		Else
			' The outer parentheses let the result sit directly inside row[...].
			GetXQryForLine = "("
			If blnParts(0) Or blnParts(1) Then
				GetXQryForLine = GetXQryForLine & "("
				If blnParts(0) Then GetXQryForLine = GetXQryForLine & strParts(0)
				If blnParts(1) Then GetXQryForLine = GetXQryForLine & IIf(blnParts(0), " and ", "") & strParts(1)
				GetXQryForLine = GetXQryForLine & ")"
			End If
			If blnParts(2) Or blnParts(3) Then
				GetXQryForLine = GetXQryForLine & IIf(blnParts(0) Or blnParts(1), " or ", "") & "("
				If blnParts(2) Then GetXQryForLine = GetXQryForLine & strParts(2)
				If blnParts(3) Then GetXQryForLine = GetXQryForLine & IIf(blnParts(2), " and ", "") & strParts(3)
				GetXQryForLine = GetXQryForLine & ")"
			End If
			GetXQryForLine = GetXQryForLine & ")"
		End If
	End Function
	''' <summary>
	''' A dialog value is the default, and a non-empty value in the line's matching column overrides
	''' it. The id row entry is compared without its "-suffix".
	''' </summary>
	Private Function GetPairVal(ByRef strXdsId As String) As String
		Dim strNewVal As String
		Dim intIndex As Short
		GetPairVal = ""
		If strXdsId = "" Then Exit Function
		If mblnIsAnyDlg Then
			For intIndex = 0 To UBound(mstrDlgIds)
				If strXdsId = mstrDlgIds(intIndex) Then
					GetPairVal = mstrDlgVals(intIndex)
					Exit For
				End If
			Next intIndex
		End If
		' Only the first column whose id matches is consulted. If that cell is empty, the dialog
		' value, or "", is kept.
		For intIndex = 0 To UBound(mstrIds)
			If strXdsId = RpTransfer.rpU.SubstrBefore(mstrIds(intIndex) & "-", "-") Then 'jestli neni pair element
				strNewVal = mobjCsv.GetLineItem(intIndex)
				If strNewVal <> "" Then GetPairVal = strNewVal
				Exit For
			End If
		Next intIndex
	End Function
	''' <summary>
	''' Builds and runs one SQL query for the current chunk, selecting pdk, each target item as
	''' 'e'+id and each key as a1–b2. Rows are limited to the collected key values, and the result
	''' is stored in mobjRowsDoc.
	''' </summary>
	Private Function SelectDataRows() As Boolean
        Dim objRowsDoc As MSXML2.IXMLDOMElement
		Dim strColName As String = ""
		Dim strColType As String = ""
		Dim strQry As String
		Dim strArrPart(3) As String
		Dim blnArrPart(3) As Boolean
		Dim strTable As String
		Dim strColQuot As String
		Dim strPart As String
		Dim intCntr As Short
		ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 4, 4, 1, False), False)
		' ---------------- columns ----------------
		strQry = "SELECT DISTINCT pdk as 'pdk' "
		' The table name comes from the db-tab attribute of the structure root's first child.
		strTable = RpTransfer.rpU.GetAttribute(mobjTypeStruct.DocumentElement.firstChild, "db-tab")
		strTable = " FROM dbo." & strTable & "-!- as tab "
		' Column names for the items to write come from SetColString; an item that cannot be
		' mapped fails the chunk.
		For intCntr = 0 To UBound(mstrWrIds)
			If Not SetColString(strColName, mstrWrIds(intCntr), strColType, mblnA1Ini, mstrA1Ini) Then Exit Function
			strQry = strQry & ", " & strColName & " as 'e" & mstrWrIds(intCntr) & "'"
		Next intCntr
		' ---------------- blocks ----------------
		If mstrA1Inp <> "" And UBound(mstrA1) >= 0 Then
			If Not SetColString(strColName, mstrA1Inp, strColType, mblnA1Ini, mstrA1Ini) Then Exit Function
            strColQuot = IIf(strColType = "m", "", "'")
            strQry = strQry & ", " & strColName & " as 'a1'"
            strArrPart(0) = strColName & " IN (" & SqlLiterals(mstrA1, strColQuot) & IIf(mblnA1Ini, "," & SqlLiteral(mstrA1Ini, strColQuot), "") & ")"
			blnArrPart(0) = True
		ElseIf mblnA1Ini Then
			If Not SetColString(strColName, mstrA1Inp, strColType, mblnA1Ini, mstrA1Ini) Then Exit Function
            strColQuot = IIf((strColType = "m") And mstrA1Ini <> "", "", "'")
            strQry = strQry & ", " & strColName & " as 'a1'"
			strArrPart(0) = strColName & " = " & SqlLiteral(mstrA1Ini, strColQuot)
			blnArrPart(0) = True
		End If
		If mstrA2Inp <> "" And UBound(mstrA2) >= 0 Then
			If Not SetColString(strColName, mstrA2Inp, strColType, mblnA2Ini, mstrA2Ini) Then Exit Function
            strColQuot = IIf(strColType = "m", "", "'")
            strQry = strQry & ", " & strColName & " as 'a2'"
            strArrPart(1) = strColName & " IN (" & SqlLiterals(mstrA2, strColQuot) & IIf(mblnA2Ini, "," & SqlLiteral(mstrA2Ini, strColQuot), "") & ")"
			blnArrPart(1) = True
		ElseIf mblnA2Ini Then
			If Not SetColString(strColName, mstrA2Inp, strColType, mblnA2Ini, mstrA2Ini) Then Exit Function
            strColQuot = IIf((strColType = "m") And mstrA2Ini <> "", "", "'")
            strQry = strQry & ", " & strColName & " as 'a2'"
			strArrPart(1) = strColName & " = " & SqlLiteral(mstrA2Ini, strColQuot)
			blnArrPart(1) = True
		End If
		If mstrB1Inp <> "" And UBound(mstrB1) >= 0 Then
			If Not SetColString(strColName, mstrB1Inp, strColType, mblnB1Ini, mstrB1Ini) Then Exit Function
            strColQuot = IIf(strColType = "m", "", "'")
            strQry = strQry & ", " & strColName & " as 'b1'"
            strArrPart(2) = strColName & " IN (" & SqlLiterals(mstrB1, strColQuot) & IIf(mblnB1Ini, "," & SqlLiteral(mstrB1Ini, strColQuot), "") & ")"
			blnArrPart(2) = True
		ElseIf mblnB1Ini Then
			If Not SetColString(strColName, mstrB1Inp, strColType, mblnB1Ini, mstrB1Ini) Then Exit Function
            strColQuot = IIf((strColType = "m") And mstrB1Ini <> "", "", "'")
            strQry = strQry & ", " & strColName & " as 'b1'"
			strArrPart(2) = strColName & " = " & SqlLiteral(mstrB1Ini, strColQuot)
			blnArrPart(2) = True
		End If
		If mstrB2Inp <> "" And UBound(mstrB2) >= 0 Then
			If Not SetColString(strColName, mstrB2Inp, strColType, mblnB2Ini, mstrB2Ini) Then Exit Function
            strColQuot = IIf(strColType = "m", "", "'")
            strQry = strQry & ", " & strColName & " as 'b2'"
            strArrPart(3) = strColName & " IN (" & SqlLiterals(mstrB2, strColQuot) & IIf(mblnB2Ini, "," & SqlLiteral(mstrB2Ini, strColQuot), "") & ")"
			blnArrPart(3) = True
		ElseIf mblnB2Ini Then
			If Not SetColString(strColName, mstrB2Inp, strColType, mblnB2Ini, mstrB2Ini) Then Exit Function
            strColQuot = IIf((strColType = "m") And mstrB2Ini <> "", "", "'")
            strQry = strQry & ", " & strColName & " as 'b2'"
			strArrPart(3) = strColName & " = " & SqlLiteral(mstrB2Ini, strColQuot)
			blnArrPart(3) = True
		End If
		' When no key has a condition, no query is sent. An empty result document means the write
		' pass matches nothing.
		If Not blnArrPart(0) And _
		Not blnArrPart(1) And _
		Not blnArrPart(2) And _
		Not blnArrPart(3) Then
			ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 4, 5, 1, False), True)
			mobjRowsDoc = New MSXML2.DOMDocument60
			SelectDataRows = True
			Exit Function
		Else
			strPart = "("
			If blnArrPart(0) Or blnArrPart(1) Then
				strPart = strPart & "("
				If blnArrPart(0) Then strPart = strPart & strArrPart(0)
				If blnArrPart(1) Then strPart = strPart & IIf(blnArrPart(0), " AND ", "") & strArrPart(1)
				strPart = strPart & ")"
			End If
			If blnArrPart(2) Or blnArrPart(3) Then
				strPart = strPart & IIf(blnArrPart(0) Or blnArrPart(1), " OR ", "") & "("
				If blnArrPart(2) Then strPart = strPart & strArrPart(2)
				If blnArrPart(3) Then strPart = strPart & IIf(blnArrPart(2), " AND ", "") & strArrPart(3)
				strPart = strPart & ")"
			End If
			strPart = strPart & ")"
			' Only rows whose xc_del is 0 are selected, and the key groups are joined as (A1 AND
			' A2) OR (B1 AND B2).
			strPart = " WHERE xc_del = 0 AND " & strPart
			strQry = strQry & strTable & strPart & " ORDER BY pdk DESC"
			' A Nothing result reports the client's sError. A result with an error detail element
			' reports that detail; either way the function returns False.
			objRowsDoc = ftTransfer.fTools.Client.GetFxnSqlQryResult(strQry, "csv-import-update", True)
            If objRowsDoc Is Nothing Then
                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 4, 6, 1, False) & vbCrLf & ftTransfer.ftLang("CblvToolCsvFilling", 4, 6, 2, False) & ftTransfer.fTools.Client.sError, True)
            Else
                ' On success the whole owner document is kept, because WriteOneLine searches from
                ' its root.
                If objRowsDoc.selectSingleNode("sql-query-result/error[@detail]") Is Nothing Then
                    mobjRowsDoc = objRowsDoc.ownerDocument
                    ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 4, 8, 1, False), False)
                    SelectDataRows = True
                Else
                    ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 4, 7, 1, False) & vbCrLf & ftTransfer.ftLang("CblvToolCsvFilling", 4, 7, 2, False) & objRowsDoc.selectSingleNode("sql-query-result/error/@detail").text, True)
                End If
            End If
        End If
	End Function
    Private Function SqlEscaped(ByVal strVals() As String) As String()
        Dim strRes() As String = strVals.Clone()
        Dim intInd As Integer
        For intInd = 0 To UBound(strRes)
            strRes(intInd) = Replace(strRes(intInd), "'", "''")
        Next intInd
        Return strRes
    End Function
    ''' <summary>
    ''' Joins one SqlLiteral per value with commas. For example, with an empty quote, "1","x" gives
    ''' 1,'x'.
    ''' </summary>
    Private Function SqlLiterals(ByVal strVals() As String, ByVal strColQuot As String) As String
        Dim strRes(UBound(strVals)) As String
        Dim intInd As Integer
        For intInd = 0 To UBound(strVals)
            strRes(intInd) = SqlLiteral(strVals(intInd), strColQuot)
        Next intInd
        Return Join(strRes, ",")
    End Function
    ''' <summary>
    ''' Doubles single quotes in the value. When no quote is requested but the value is not a plain
    ''' number (optional sign, decimals, exponent, surrounding spaces allowed), quotes are added
    ''' anyway. For example, ("12.5","") gives 12.5, ("abc","") gives 'abc', ("O'Neil","'") gives
    ''' 'O''Neil', and Nothing gives ''.
    ''' </summary>
    Private Function SqlLiteral(ByVal strVal As String, ByVal strColQuot As String) As String
        Dim strRaw As String = If(strVal, "")
        If strColQuot = "" And Not System.Text.RegularExpressions.Regex.IsMatch(strRaw, "^ *[-+]?([0-9]+(\.[0-9]*)?|\.[0-9]+)([eE][-+]?[0-9]+)? *\z") Then strColQuot = "'"
        Return strColQuot & Replace(strRaw, "'", "''") & strColQuot
    End Function
    ''' <summary>
    ''' Takes the line value or dialog value from GetPairVal, and falls back to the "=value" part
    ''' only when that is empty and a fallback was given.
    ''' </summary>
    Private Function GetKeyVal(ByRef strXdsId As String, ByVal blnInit As Boolean, ByVal strInit As String) As String
        GetKeyVal = GetPairVal(strXdsId)
        If GetKeyVal = "" And blnInit Then GetKeyVal = strInit
    End Function
    ''' <summary>
    ''' Maps an item id to a SQL column name and type class. It also rewrites strXdsId to the bare
    ''' id and records any "=value" fallback through the ByRef arguments. Returns False when the id
    ''' is empty, unknown, a fixed-value item or inside a repeating parent.
    ''' </summary>
    Private Function SetColString(ByRef strColName As String, ByRef strXdsId As String, ByRef strColType As String, ByRef blnInit As Boolean, ByRef strInit As String, Optional ByRef blnNotAlertSecndArr As Boolean = False) As Boolean
        Dim objTypeElm As MSXML2.IXMLDOMElement = Nothing
        Dim objStrings() As String
        Dim strAttr As String
        'convert name
        strColName = ""
        'convert value
        If InStr(1, strXdsId, "=") > 0 Then
            blnInit = True
            objStrings = Split(strXdsId, "=")
            strInit = objStrings(1)
            strXdsId = Trim(objStrings(0))
        End If
        ' A "-suffix" is dropped, so "12345678-3" maps like "12345678".
        If InStr(1, strXdsId, "-") > 0 Then strXdsId = Trim(RpTransfer.rpU.SubstrBefore(strXdsId, "-"))
        If Trim(strXdsId) = "" Then Exit Function
        ' ======= attribute or column of data table =======
        If RpTransfer.rpU.GetAttribute(mobjTypeStruct.DocumentElement.firstChild, "type-id") = Trim(strXdsId) Then
            SetColString = True
            strColName = "pdk"
        Else
            objTypeElm = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id='" & Trim(strXdsId) & "']")
            If objTypeElm Is Nothing Then
                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 4, 9, 1, False) & Trim(strXdsId) & ftTransfer.ftLang("CblvToolCsvFilling", 4, 9, 2, False) & InpValue("doc-name") & ftTransfer.ftLang("CblvToolCsvFilling", 4, 9, 3, False), True)
                Exit Function
            Else
                ' Items with src-m "f" cannot be queried. The message is suppressed when
                ' blnNotAlertSecndArr is set, but the result is still False.
                If RpTransfer.rpU.GetAttribute(objTypeElm, "src-m") = "f" Then 'jestli  neni fixed value
                    If blnNotAlertSecndArr Then
                        strColName = ""
                    Else
                        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 5, 1, 1, False) & Trim(strXdsId) & ftTransfer.ftLang("CblvToolCsvFilling", 5, 1, 2, False) & InpValue("doc-name") & ".", True)
                    End If
                Else
                    strAttr = RpTransfer.rpU.GetAttribute(objTypeElm, "dtw")
                    ' numb, curr, bool and nkey give "m" (unquoted where possible), date and time
                    ' give "d", and any other type gives "t".
                    If strAttr = "numb" Or strAttr = "curr" Or strAttr = "bool" Or strAttr = "nkey" Then strColType = "m" Else If strAttr = "date" Or strAttr = "time" Then strColType = "d" Else strColType = "t"
                    'join name
                    Do While Not objTypeElm.getAttributeNode("short") Is Nothing
                        If objTypeElm.getAttribute("rptbl") <> "0" Then
                            If blnNotAlertSecndArr Then
                                strColName = ""
                            Else
                                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 5, 2, 1, False) & Trim(strXdsId) & ftTransfer.ftLang("CblvToolCsvFilling", 5, 2, 2, False) & InpValue("doc-name") & ftTransfer.ftLang("CblvToolCsvFilling", 5, 2, 3, False), True)
                            End If
                            Exit Function
                        End If
                        ' Any level with rptbl other than "0" aborts the mapping, because a
                        ' repeating group has no single column.
                        strColName = objTypeElm.getAttribute("short") & IIf(strColName = "", "", "_") & strColName
                        objTypeElm = objTypeElm.parentNode
                    Loop
                    'vratit uspesny konec
                    SetColString = True
                End If
            End If
        End If
    End Function
	''' <summary>
	''' Finds the id-row column of an id and returns its position in intPos, or -1. An empty id is
	''' accepted. Unless blnNoneDialog is set, an id found only in the dialog list is also accepted,
	''' with position -1.
	''' </summary>
	Private Function CheckIdInHead(ByRef strId As String, ByRef intPos As Short, Optional ByRef blnNoneDialog As Boolean = False) As Boolean
		Dim intCntr As Short
		strId = Trim(strId)
		intPos = -1
		If Trim(strId) = "" Then
			CheckIdInHead = True
			Exit Function
        End If
        For intCntr = 0 To UBound(mstrIds)
            ' Compares against the first 8 characters of each cell, so a cell "12345678-2" matches
            ' id 12345678.
            If strId = Left(mstrIds(intCntr), 8) Then
                CheckIdInHead = True
                intPos = intCntr
                Exit Function
            End If
        Next intCntr
        If Not blnNoneDialog And Not mstrDlgIds Is Nothing Then
            For intCntr = 0 To UBound(mstrDlgIds)
                If strId = Left(mstrDlgIds(intCntr), 8) Then
                    CheckIdInHead = True
                    Exit Function
                End If
            Next intCntr
        End If
        ' Not found: reports the id and returns False.
        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvFilling", 5, 3, 1, False) & strId & ftTransfer.ftLang("CblvToolCsvFilling", 5, 3, 2, False), True)
	End Function
	''' <summary>
	''' Appends strValue to every pair array whose key equals the id and returns True if any key
	''' matched. Empty values, or a missing id with no element, are ignored.
	''' </summary>
	Private Function AddPairValue(ByRef objStcElm As MSXML2.IXMLDOMElement, ByRef strValue As String, ByRef objDocElm As MSXML2.IXMLDOMElement, Optional ByRef strId As String = "") As Boolean
		If strValue = "" Then Exit Function
		If strId = "" And objStcElm Is Nothing Then Exit Function
		If strId = "" Then strId = objStcElm.getAttribute("xds-id")
		' The four checks are independent, so one id used for several keys feeds each of them.
		If strId = mstrA1Inp Then 'pokud jde o nektery pair element
			AddPairValue = True
			' Only a repeat of the immediately preceding value is skipped. For example, 5,5,7,5
			' appends 5,7,5, so the IN list may still hold duplicates.
			If mstrA1Lst <> strValue Then
				RpTransfer.rpU.AddStringToArray(mstrA1, strValue, False, False, False)
				mstrA1Lst = strValue
			End If
		End If
		If strId = mstrA2Inp Then 'pokud jde o nektery pair element
			AddPairValue = True
			If mstrA2Lst <> strValue Then
				RpTransfer.rpU.AddStringToArray(mstrA2, strValue, False, False, False)
				mstrA2Lst = strValue
			End If
		End If
		If strId = mstrB1Inp Then 'pokud jde o nektery pair element
			AddPairValue = True
			If mstrB1Lst <> strValue Then
				RpTransfer.rpU.AddStringToArray(mstrB1, strValue, False, False, False)
				mstrB1Lst = strValue
			End If
		End If
		If strId = mstrB2Inp Then 'pokud jde o nektery pair element
			AddPairValue = True
			If mstrB2Lst <> strValue Then
				RpTransfer.rpU.AddStringToArray(mstrB2, strValue, False, False, False)
				mstrB2Lst = strValue
			End If
		End If
	End Function
	''' <summary>
	''' Decides whether a normalised value counts as present by type: dates, times and booleans must
	''' be non-blank, numbers must convert to non-zero, and other text must be non-blank.
	''' </summary>
	Private Function AnyLineMpVal(ByRef strValue As String, ByVal strDtw As String) As Boolean
		If strValue = "" Then Exit Function
		Select Case strDtw
			Case "date", "time", "bool"
				If Trim(strValue) <> "" Then AnyLineMpVal = True
			' A value that converts to 0, for example "0", is treated as absent and never becomes
			' a key.
			Case "numb", "curr"
				If RpTransfer.rpU.ConvStrToDbl(strValue) <> 0 Then AnyLineMpVal = True
			Case "nkey"
				If RpTransfer.rpU.ConvStrToLngLng(strValue) <> 0 Then AnyLineMpVal = True
			Case Else
				' For text longer than 20 characters, only values starting with 10 spaces are
				' trimmed and tested; any other long value counts as present.
				If Len(strValue) > 20 Then
					If Left(strValue, 10) = "          " Then
						If Trim(strValue) = "" Then Exit Function
					End If
				Else
					If Trim(strValue) = "" Then Exit Function
				End If
            AnyLineMpVal = True
		End Select
	End Function
    Private Function ConvStrToDblSpec(ByRef strVal As String) As Double
        Return ftTransfer.fTools.Utils.ConvStrToDbl(Replace(LCase(strVal), "kč", ""))
    End Function
    Private Sub AddTextToNote(ByRef objDocElm As MSXML2.IXMLDOMElement, ByRef strText As String)
        Dim strNote As String
        If strText = "" Then Exit Sub
        strNote = ftTransfer.fTools.Utils.GetChildNdText(objDocElm, "x_common/docnote")
        If strNote = "" Then
            ftTransfer.fTools.Utils.SetChildNdText(objDocElm, "x_common/docnote", strText)
        Else
            ftTransfer.fTools.Utils.SetChildNdText(objDocElm, "x_common/docnote", strNote & "; " & strText)
        End If
        ftTransfer.fTools.Utils.SetAttribute(objDocElm.selectSingleNode("x_common/docnote"), "changed", "true")
    End Sub
    ''' <summary>
    ''' Fills mobjError for ShowPossibleError and echoes it to the form. The number defaults to 2000
    ''' and the procedure to "unknown".
    ''' </summary>
    Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0)
        With mobjError
            .ClassName = "CblvToolAddAttachs"
            .Description = ftTransfer.ftLang("CblvToolCsvFilling", 5, 4, 1, False) & strDescr
            .Number = IIf(intNo = 0, 2000, intNo)
            .ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)
            ftTransfer.fTools.AddFormInfo(.ProcedureName & ": " & .Description, False)
        End With
    End Sub
    ''' <summary>
    ''' Reads a task input by name through the tool data object.
    ''' </summary>
    Private Function InpValue(ByRef strName As String) As String
        Return ftTransfer.fTools.data.GetTaskInpValue(strName)
    End Function
	''' <summary>
	''' Creates the helper objects that every run reuses. mobjRowsDoc starts empty, so a lookup
	''' before any query finds no row.
	''' </summary>
	Public Sub New()
		MyBase.New()
        mobjRowsDoc = New MSXML2.DOMDocument60
        mobjTypeStruct = New CdatTlsXML
        mobjError = New CError
        mobjCsv = New CDatCSV
	End Sub
End Class
