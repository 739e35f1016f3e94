' Imports CSV files from the input folder, either as documents saved to the server or as text
' files written into a server folder. PrepareTask checks the task inputs and loads the shared
' state once: pairing keys, dialog values, the structure and the templates. ImportOneCsvFile then
' handles each file in turn: it finds the line of numeric field ids, builds one request element
' per data line through MakeOneLine and MakeOneItem, and writes either CSV text lines or document
' fields through RecordValue. With pairing on, SelectRowsToUpdate and SetKeysForUpdate match the
' built documents to existing rows, so each one is updated, inserted or dropped. Most state sits
' in fields shared by these calls, so PrepareTask must run before any file, and the per-file
' fields are reset when each file starts.
Option Compare Text
''' <summary>
''' Of the interface members, only ReadyTaskDriver, RunToolMainDriver and InputDriver call
''' ImportData. Option Compare Text above makes =, &lt;&gt;, Select Case and InStr calls without an
''' explicit compare mode case-insensitive, so tests such as InpValue(...) = "true" or strId =
''' mstrA1Inp ignore letter case.
''' </summary>
Friend Class CblvToolCsvImport
    Implements _CblvToolCLASS

    ''' <summary>
    ''' Holds the result of the last update-matching query, because SelectRowsToUpdate replaces this
    ''' document with the query's owner document. SetKeysForUpdate searches its rows per document
    ''' and sets pdk to 0 on each row it claims, so no second document can match that row.
    ''' </summary>
    Private mobjRowsDoc As MSXML2.DOMDocument60
    ''' <summary>
    ''' Request for the CSV file being processed, reloaded from scratch at the start of
    ''' ImportOneCsvFile. Each kept data line adds one child below mobjSaveElm, and at the end the
    ''' whole request is sent, dispensed or saved to disk.
    ''' </summary>
    Private mobjReqDoc As MSXML2.DOMDocument60
    ''' <summary>
    ''' The save-document or save-file element under the request root, chosen by whether
    ''' into-folder-only is set. In file mode it also carries name, path and file-type, and it
    ''' finally holds the CSV text.
    ''' </summary>
    Private mobjSaveElm As MSXML2.IXMLDOMElement

    ''' <summary>
    ''' Document structure loaded in PrepareTask. Its elements with type 'e' and an xds-id describe
    ''' the importable fields and are looked up by the ids found in the CSV and in the dialog list.
    ''' </summary>
    Private mobjTypeStruct As CdatTlsXML
    ''' <summary>
    ''' formats.xsl, loaded at most once per task by CheckFormatTemp. Its named templates are the
    ''' XSLT formats, and the whole sheet is applied to the request when any of them is used.
    ''' </summary>
    Private mobjFormsTemp As CdatTlsXML
    ''' <summary>
    ''' doc-new template; its root's first child is cloned as the starting element for each data
    ''' line in document mode.
    ''' </summary>
    Private mobjTypeTemp As CdatTlsXML
    ''' <summary>
    ''' doc-save-view transform, loaded and applied only when the structure marks a child with a
    ''' v-of attribute.
    ''' </summary>
    Private mobjVSaveT As CdatTlsXML
    ''' <summary>
    ''' Built-in format names accepted by CheckFormatTemp, each wrapped in parentheses such as
    ''' "(keyList)". This way a search for "(" &amp; name &amp; ")" cannot hit part of a longer
    ''' name. Cleared at the start of every file.
    ''' </summary>
    Private mstrBuiltInFmts As String
    ''' <summary>
    ''' Optional XPath from xpath-condition, evaluated relative to each new row element. A row on
    ''' which it selects nothing is dropped.
    ''' </summary>
    Private mstrXPathCond As String
    Private mblnXsltFmts As Boolean
    Private mobjError As CError
    Private mobjInCsv As CDatCSV
    ''' <summary>
    ''' Set by SetKeysForUpdate when no document was left to save; it only changes the wording of
    ''' the final message for the file.
    ''' </summary>
    Private mblnEmptyFile As Boolean
    Private mstrSoapActionName As String
    ''' <summary>
    ''' Per-line flags, reset in MakeOneLine. mblnAnyLineMpVal marks a structured field or pairing
    ''' value that counted as a real value. mblnAnyLineVal marks a non-blank value in a column
    ''' without a usable field id. In structured modes a line with neither flag is dropped.
    ''' </summary>
    Private mblnAnyLineMpVal As Boolean

    ''' <summary>
    ''' CSV text lines built row by row in file mode. They are joined into the save-file text, or
    ''' split into chunks of 100 when dispenser is on.
    ''' </summary>
    Private mstrFinalLines() As String
    Private mblnFormtLoaded As Boolean
    ''' <summary>
    ''' Number of conversion errors tolerated so far in the current file; MakeOneItem compares it
    ''' with ShdErrorsTolerance, and it is reset when each file starts.
    ''' </summary>
    Private mlngErrorsCounter As Long
    Private mblnAnyLineVal As Boolean
    Private mblnPresrvFrgn As Boolean
    Private mblnRestToNote As Boolean
    Private mblnOnlyToFile As Boolean
    ''' <summary>
    ''' True unless the target is a plain file, meaning into-folder-only is set and csv-formated is
    ''' off. Only when it is True are the structure, templates, pairing and dialogs used.
    ''' </summary>
    Private mblnDocStruct As Boolean
    Private mblnAnyFormat As Boolean
    Private mblnCsvFormtd As Boolean
    Private mblnFirstLine As Boolean
    Private mblnFNmToNote As Boolean
    Private mblnSetManual As Boolean
    Private mblnFNmToLbl As Boolean
    Private mblnWithHead As Boolean
    ''' <summary>
    ''' Comma-separated xds-ids of non-pairing fields with acs='r' met on the first line of a file;
    ''' MakeOneLine asks the user once about them.
    ''' </summary>
    Private mstrAcsDndLst As String

    ''' <summary>
    ''' Trimmed into-folder-only value; a non-empty value switches the whole import to save-file
    ''' output with one CSV text line per data line.
    ''' </summary>
    Private mstrIntoVtFld As String
    ''' <summary>
    ''' xds-id of the pairing key that equals the document's own type-id, set by SetColString. CSV
    ''' values in that column become pairing values only and are never written as fields. It is 0
    ''' when no key of that kind is configured.
    ''' </summary>
    Private mlngPairPdkId As Long
    ''' <summary>
    ''' Index of the first column holding a field id on the id line; it stays -1 when a file has no
    ''' id line.
    ''' </summary>
    Private mintFirstCol As Short
    Private mstrFiles() As String
    Private mblnMatchg As Boolean
    Private mblnDsbIns As Boolean
    Private mblnDsbUpd As Boolean
    Private mblnViewT As Boolean
    Private mstrDelim As String
    ''' <summary>
    ''' Raw fields of the id line, split on the delimiter; each entry is an eight-digit xds-id,
    ''' optionally followed by "-format". The array runs parallel to mstrHds, which holds the header
    ''' line, or the ids again when with-head is off.
    ''' </summary>
    Private mstrIds() As String
    Private mstrHds() As String
    ''' <summary>
    ''' Pairing state for four keys: A1 from pair-to, A2 from and-pair-to, B1 from or-pair-to and B2
    ''' from or-and-pair-to. A1 with A2, and B1 with B2, each form an AND group, and the two groups
    ''' are ORed when documents are matched to rows. Each Ini flag and string holds a fixed value,
    ''' given as "id=value".
    ''' </summary>
    Private mblnA1Ini As Boolean
    Private mblnA2Ini As Boolean
    Private mblnB1Ini As Boolean
    Private mblnB2Ini As Boolean
    Private mstrA1Ini As String
    Private mstrA2Ini As String
    Private mstrB1Ini As String
    Private mstrB2Ini As String
    ''' <summary>
    ''' Trimmed inputs. SetColString receives these by reference and rewrites them to the bare id,
    ''' dropping any "=value" or "-format" part.
    ''' </summary>
    Private mstrA1Inp As String
    Private mstrA2Inp As String
    Private mstrB1Inp As String
    Private mstrB2Inp As String
    ''' <summary>
    ''' Last value appended to each pairing array, so the same value on consecutive lines is stored
    ''' only once; reset per file.
    ''' </summary>
    Private mstrA1Lst As String
    Private mstrA2Lst As String
    Private mstrB1Lst As String
    Private mstrB2Lst As String
    ''' <summary>
    ''' Baseline copies of the pairing arrays, taken once the dialogs are prepared; ImportOneCsvFile
    ''' restores the arrays from them at the start of each file.
    ''' </summary>
    Private mstrA1t() As String
    Private mstrA2t() As String
    Private mstrB1t() As String
    Private mstrB2t() As String
    ''' <summary>
    ''' Pairing values that come from the dialog list, stored as "id:value" strings; MakeOneLine
    ''' writes each one as a p-id attribute on every row.
    ''' </summary>
    Private mblnIsRA As Boolean
    Private mstrRA() As String
    ''' <summary>
    ''' Values collected per pairing key from all lines of the file; SelectRowsToUpdate places them
    ''' in SQL IN lists.
    ''' </summary>
    Private mstrA1() As String
    Private mstrA2() As String
    Private mstrB1() As String
    Private mstrB2() As String
    ''' <summary>
    ''' Dialog list parsed by AddDialogs. mstrDlgIds holds the field ids, some still with a format
    ''' suffix, and mstrDlgVals holds the value at the same index. Each value comes from an init
    ''' attribute, from a fixed "id=value" or from a prompt to the user.
    ''' </summary>
    Private mblnIsAnyDlg As Boolean
    Private mstrDlgVals() As String
    Private mstrDlgIds() As String
    ''' <summary>
    ''' Scratch field for the value of the dialog entry being resolved.
    ''' </summary>
    Private mstrResVal As String


    Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver

        Return True

    End Function

    Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver

        Return True

    End Function

    Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver

        ' zatim nedo<ladno


    End Sub

    ''' <summary>
    ''' Runs the import at once when the tool runs as a single task whose run-at-start input is
    ''' "true"; on failure the content of mobjError is shown.
    ''' </summary>
    Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver


        If fTools.data.RunMode = "single-task" Then
            If fTools.data.GetTaskInpValue("run-at-start") = "true" Then
                If Not ImportData() Then

                    fTools.ShowPossibleError(mobjError)

                    Exit Sub
                End If
            End If
        End If

    End Sub
    ' zatim to tady dochazi kvuli zpetne kompatibilite s fRT (= DpToolData a DpToolTask),
    ' MakeNotifs() in fRT se postupne prepracuje na CblvToolData resp. CblvToolTask a tenhle respective command bude volas tudy


    Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver

        Return ImportData()

    End Function

    ''' <summary>
    ''' Only the import-data command starts an import. Every other input returns True unchanged, and
    ''' a failed import shows mobjError and returns False.
    ''' </summary>
    Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String,
                                ByRef strEventName As String,
                                Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver

        ' zatim to tady dochazi kvuli zpetne kompatibilite s fRT (= DpToolData a DpToolTask),
        ' MakeNotifs() in fRT se postupne prepracuje na CblvToolData resp. CblvToolTask a jednotlive commandy  a taky inputy rovnez budou volany tudy


        If strInputType = "command" And
           strInputName = "import-data" Then
            If Not ImportData() Then

                fTools.ShowPossibleError(mobjError)

                Exit Function

            End If

        End If


        Return True
    End Function

    Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver

        ' zatim nedo<ladno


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

    ''' <summary>
    ''' Both error properties expose the same mobjError instance, which MakeError and
    ''' CheckFormatTemp fill.
    ''' </summary>
    Private ReadOnly Property Error_Property() As CError Implements _CblvToolCLASS.Error_Renamed
        Get
            Return mobjError
        End Get
    End Property

    ''' <summary>
    ''' The tool keeps no settings of its own, so Settings always returns Nothing and GetToolSetting
    ''' always returns an empty string.
    ''' </summary>
    Public ReadOnly Property Settings() As CdatTlsXML Implements _CblvToolCLASS.Settings
        Get

            Return Nothing
        End Get

    End Property
    Private ReadOnly Property Uts() As CToolUtilities
        Get

            Return fTools.Utils
        End Get
    End Property

    Public ReadOnly Property Error_Renamed() As CError
        Get
            Return mobjError
        End Get

    End Property


    Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting

        'pokud, by tool vyzaduje settings with noinit



        Return ""

    End Function

    ''' <summary>
    ''' Runs a whole task. PrepareTask checks the inputs and loads everything once, and then each
    ''' listed file goes through ImportOneCsvFile in list order. The first file that fails stops the
    ''' loop and the function returns False, so the later files stay in the folder for the next run.
    ''' </summary>
    Public Function ImportData() As Boolean


        ' Nothing is imported unless the settings report ActualToolTaskSave as True; otherwise the
        ' function returns False here.
        If Not fTools.data.Settings.ActualToolTaskSave Then

            Exit Function

        End If
        If PrepareTask() Then

            For i As Short = 0 To UBound(mstrFiles)

                If Not ImportOneCsvFile(InpValue("input-folder") & "\" & mstrFiles(i)) Then

                    Exit Function

                End If

            Next

            ' The optional SOAP action, already checked against the register in PrepareTask, runs
            ' once after all files. Its failure only adds a message and does not change the
            ' result.
            If mstrSoapActionName <> "" Then

                If Not fTools.Client.CallSoapAction(mstrSoapActionName, "table", "", True, False) Then

                    fTools.AddFormInfo(ftLang("CblvToolCsvImport", 1, 1, 1, False), True)

                End If

            End If


            If InpValue("close-on-end") = "true" Then
                fTools.AddFormInfo(ftLang("CblvToolCsvImport", 1, 2, 1, False), False)

                ' With close-on-end set, End stops the process after the wait, so on that path the
                ' messages below and Return True are never reached.
                RpTransfer.rpU.WaitFor(400)

                End
            Else

                If mblnOnlyToFile Then
                    fTools.AddFormInfo(ftLang("CblvToolCsvImport", 1, 3, 1, False), True)

                Else
                    fTools.AddFormInfo(ftLang("CblvToolCsvImport", 1, 4, 1, False), True)

                End If


            End If

            Return True
        End If


    End Function

    ''' <summary>
    ''' Checks the task inputs and turns them into field state, in an order the later steps rely on:
    ''' flags first, then the file list, server login and rights, then structure, pairing columns
    ''' and dialogs. Any failure returns False, usually with a message, and nothing is imported.
    ''' </summary>
    Private Function PrepareTask() As Boolean


        Dim strIdFilter As String = ""
        Dim strIdType As String = ""
        Dim MPElm As MSXML2.IXMLDOMElement

        Dim strA1t() As String = {}

        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 1, 5, 1, False), False)
        ' An empty file mask is offered as *.csv; declining the offer, or failing to store the new
        ' mask, aborts the task.
        If InpValue("file-mask") = "" Then

            If MyMsgBox(ftLang("CblvToolCsvImport", 1, 6, 2, False), MsgBoxStyle.OkCancel, "") <> MsgBoxResult.Ok Then

                Exit Function

            End If
            If Not fTools.data.SetTaskInpValue("file-mask", "*.csv") Then

                alert(ftLang("CblvToolCsvImport", 1, 4, 2, False))

                Exit Function
            End If


        End If


        mstrIntoVtFld = Trim(InpValue("into-folder-only"))
        mblnCsvFormtd = InpValue("csv-formated") = "true"
        ' csv-formated on, or an empty into-folder-only, gives True. For example, into-folder-only
        ' "out" with csv-formated off gives Not (True And True) = False, which is a plain file
        ' export with no structure.
        mblnDocStruct = Not (Not mblnCsvFormtd And mstrIntoVtFld <> "")

        If mblnDocStruct And InpValue("doc-name") = "" Then

            alert(ftLang("CblvToolCsvImport", 1, 6, 1, False))
            Exit Function

        End If

        If InpValue("input-folder") = "" Then

            alert(ftLang("CblvToolCsvImport", 1, 6, 1, False))
            Exit Function

        End If

        ' Disabling insert or update only makes sense with a pairing key, and disabling both would
        ' leave nothing to save.
        If InpValue("pair-to") = "" And InpValue("disable-insert") = "true" Then
            alert(ftLang("CblvToolCsvImport", 1, 7, 1, False))
            Exit Function

        End If
        If InpValue("pair-to") = "" And InpValue("disable-update") = "true" Then
            alert(ftLang("CblvToolCsvImport", 1, 8, 1, False))
            Exit Function

        End If

        If InpValue("disable-insert") = "true" And InpValue("disable-update") = "true" Then
            alert(ftLang("CblvToolCsvImport", 1, 9, 1, False))
            Exit Function

        End If

        ' csv-formated needs a target folder. Together with the rule above this leaves three
        ' modes: documents, plain file and formatted file.
        If mblnCsvFormtd And mstrIntoVtFld = "" Then
            alert(ftLang("CblvToolCsvImport", 1, 10, 1, False))
            Exit Function

        End If

        mstrA1Inp = Trim(InpValue("pair-to"))
        mstrA2Inp = Trim(InpValue("and-pair-to"))
        mstrB1Inp = Trim(InpValue("or-pair-to"))
        mstrB2Inp = Trim(InpValue("or-and-pair-to"))

        ' Pairing and format state is cleared here so nothing carries over from an earlier
        ' ImportData call on the same object.
        mlngPairPdkId = 0
        mblnFormtLoaded = False

        mblnA1Ini = False
        mblnA2Ini = False
        mblnB1Ini = False
        mblnB2Ini = False
        mstrA1Ini = ""
        mstrA2Ini = ""
        mstrB1Ini = ""
        mstrB2Ini = ""

        ' Cloning the empty local array gives each field its own empty array with UBound -1, which
        ' later code tests to see whether any value was collected.
        mstrA1 = strA1t.Clone
        mstrA2 = strA1t.Clone
        mstrB1 = strA1t.Clone
        mstrB2 = strA1t.Clone

        mstrA1t = strA1t.Clone
        mstrA2t = strA1t.Clone
        mstrB1t = strA1t.Clone
        mstrB2t = strA1t.Clone

        mstrA1Lst = ""
        mstrA2Lst = ""
        mstrB1Lst = ""
        mstrB2Lst = ""

        ' The extra keys build on A1, and B2 builds on B1, so a missing base key makes the whole
        ' pairing setup invalid.
        If mstrA1Inp = "" And (mstrA2Inp <> "" Or mstrB1Inp <> "" Or mstrB2Inp <> "") Then
            alert(ftLang("CblvToolCsvImport", 2, 1, 1, False))
            Exit Function

        End If
        If mstrB1Inp = "" And mstrB2Inp <> "" Then
            alert(ftLang("CblvToolCsvImport", 2, 2, 1, False))
            Exit Function

        End If

        ' The file list is read once here; files that appear in the folder later are not part of
        ' this run.
        mstrFiles = fTools.Utils.MakeFolderContList(InpValue("input-folder"), False, InpValue("file-mask"))

        If UBound(mstrFiles) = -1 Then

            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 2, 3, 1, False), True)

            Exit Function

        End If


        mobjInCsv.Delimiter = InpValue("separator")
        mobjInCsv.Qualifier = InpValue("qualifier")

        ' A missing separator falls back to ";". The resolved delimiter is copied to mstrDelim
        ' because the id line and the output lines are split and joined with it directly.
        If mobjInCsv.Delimiter = "" Then
            mobjInCsv.Delimiter = ";"
        End If

        mstrXPathCond = Trim(InpValue("xpath-condition"))

        mstrDelim = mobjInCsv.Delimiter
        mblnPresrvFrgn = IIf(InpValue("preserve-foreign") = "true", True, False)
        mblnOnlyToFile = IIf(InpValue("only-to-file") = "true", True, False)
        mblnRestToNote = IIf(InpValue("rest-to-note") = "true", True, False)
        mblnFNmToNote = IIf(InpValue("fname-to-note") = "true", True, False)
        mblnFNmToLbl = IIf(InpValue("fname-to-label") = "true", True, False)
        mblnSetManual = IIf(InpValue("set-manual") = "true", True, False)
        mblnWithHead = IIf(InpValue("with-head") = "true", True, False)

        mblnDsbIns = IIf(InpValue("disable-insert") = "true", True, False)
        mblnDsbUpd = IIf(InpValue("disable-update") = "true", True, False)

        ' Pairing is on whenever pair-to is set, and it is refused in file mode, so matching
        ' against existing rows only happens for documents.
        mblnMatchg = IIf(mstrA1Inp <> "", True, False)
        If mblnMatchg And mstrIntoVtFld <> "" Then
            alert(ftLang("CblvToolCsvImport", 1, 11, 1, False))
            Exit Function
        End If
        mblnIsRA = False

        ' Dialog pairing values from an earlier task are discarded; AddPairValue fills mstrRA
        ' again per file.
        mstrRA = Split("", "-")

        If Not fTools.ServerLogin() Then Exit Function

        If Not fTools.Client.UserRImport Then
            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 10, 1, False), True)

            Exit Function

        End If

        ' Apostrophes are removed from the action name because it is placed inside a quoted SQL
        ' literal in the register query below.
        mstrSoapActionName = Replace(Trim(InpValue("soap-action")), "'", "")

        If mstrSoapActionName <> "" Then

            MPElm = fTools.Client.GetFxnSqlQryResult("SELECT pdk FROM dbo.xactrgs-!- WHERE head_name = '" & mstrSoapActionName & "' AND mtch_envsrv = 1 AND mtch_envtbl = 1 AND xc_arch = 0 AND xc_del = 0", "soap-register", True)

            If MPElm Is Nothing Then

                fTools.AddFormInfo(ftLang("CblvToolCsvImport", 2, 5, 1, False) & fTools.Client.sError, True)

                Exit Function

            End If

            ' The query must return at least one row; otherwise the named action is not registered
            ' for this use and the task stops.
            If MPElm.selectSingleNode("//row") Is Nothing Then

                fTools.AddFormInfo(ftLang("CblvToolCsvImport", 2, 6, 1, False) & mstrSoapActionName & ftLang("CblvToolCsvImport", 2, 6, 2, False), True)

                Exit Function

            End If


        End If


        ' The structure, the template and the optional view transform are loaded only when
        ' documents or formatted file lines are built; a plain file export never needs them.
        If mblnDocStruct Then

            If Not mobjTypeStruct.Load("doc-structure", fTools.Client.UserRoleSFolder, InpValue("doc-name"), 0, "", True) Then

                fTools.AddFormInfo(ftLang("CblvToolCsvImport", 2, 7, 1, False), True)

                Exit Function

            End If
            fTools.Utils.FilDocStrcWay(mobjTypeStruct.DocumentElement.firstChild, "")

            If Not mobjTypeTemp.Load("doc-new", fTools.Client.UserRoleSFolder, InpValue("doc-name"), 0, "", True) Then

                fTools.AddFormInfo(ftLang("CblvToolCsvImport", 2, 8, 1, False), True)

                Exit Function

            End If

            ' A child with a non-empty v-of attribute marks a view structure, which needs the
            ' extra doc-save-view transform at save time.
            mblnViewT = RpTransfer.rpU.GetChildNdAttr(mobjTypeStruct.DocumentElement, "*[@v-of]", "v-of") <> ""
            If mblnViewT Then

                If Not mobjVSaveT.Load("doc-save-view", fTools.Client.UserRoleSFolder, InpValue("doc-name"), 0, "", True) Then

                    fTools.AddFormInfo(ftLang("CblvToolCsvImport", 2, 8, 1, False), True)

                    Exit Function

                End If
            End If


            ' Each configured pairing key is resolved here, so an unknown or unsuitable id fails
            ' before any file is read. The column name and type returned are discarded here and
            ' computed again in SelectRowsToUpdate.
            If mblnMatchg Then

                If Not SetColString(strIdFilter, mstrA1Inp, strIdType, mblnA1Ini, mstrA1Ini, False) Then Exit Function
                If mstrA2Inp <> "" Then
                    If Not SetColString(strIdFilter, mstrA2Inp, strIdType, mblnA2Ini, mstrA2Ini, False) Then Exit Function
                End If
                If mstrB1Inp <> "" Then
                    If Not SetColString(strIdFilter, mstrB1Inp, strIdType, mblnB1Ini, mstrB1Ini, False) Then Exit Function
                End If
                If mstrB2Inp <> "" Then
                    If Not SetColString(strIdFilter, mstrB2Inp, strIdType, mblnB2Ini, mstrB2Ini, False) Then Exit Function
                End If

            End If

            ' Dialogs come last because they look up ids in the structure and may load
            ' formats.xsl.
            If Not AddDialogs() Then

                Exit Function

            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Parses dialog-list into mstrDlgIds and mstrDlgVals. Entries are separated by ',' or ';'. A
    ''' 'd:' prefix is dropped; 'i:' takes the value from the field's init attribute; 'v:' carries a
    ''' fixed value after '='; and a bare id prompts the user. For example, "i:12345678;
    ''' v:23456789=X" first yields "i:12345678" and "v:23456789=X". The second pass reduces these to
    ''' the bare ids, with the init value and "X" as their values.
    ''' </summary>
    Private Function AddDialogs() As Boolean

        Dim XsdElm As MSXML2.IXMLDOMElement
        Dim strArr1() As String = {}
        Dim strToL() As String
        Dim blnIsId As Boolean
        Dim blnIsVal As Boolean
        Dim blnIsRefOrVal As Boolean
        Dim strToL1 As String
        Dim lngItm As String
        Dim lngIdx As Short
        Dim AnyIdRigthValue As Boolean

        ' An empty list switches dialogs off and succeeds.
        If Trim(InpValue("dialog-list")) = "" Then

            mblnIsAnyDlg = False
            Return True

        End If

        strToL = Split(Replace(Trim(InpValue("dialog-list")), ";", ","), ",")

        mstrDlgVals = strArr1.Clone
        mstrDlgIds = strArr1.Clone

        For lngIdx = 0 To UBound(strToL)

            strToL(lngIdx) = Trim(strToL(lngIdx))

            If Trim(strToL(lngIdx)) = "" Then
                Continue For
            End If

            ' 'd:' is removed before the other prefixes are tested, so "d:i:12345678" still counts
            ' as an 'i:' entry.
            If LCase(Left(strToL(lngIdx), 2)) = "d:" Then

                strToL(lngIdx) = Mid(strToL(lngIdx), 3)

            End If

            blnIsId = IIf(LCase(Left(strToL(lngIdx), 2)) = "i:", True, False)

            If blnIsId Then
                strToL(lngIdx) = Mid(strToL(lngIdx), 3)
            End If

            blnIsVal = IIf(LCase(Left(strToL(lngIdx), 2)) = "v:", True, False)

            If blnIsVal Then
                strToL(lngIdx) = Mid(strToL(lngIdx), 3)
            End If

            ' With neither 'i:' nor 'v:', any entry whose second character is ':' loses its
            ' two-character prefix and is then treated as a prompted id.
            blnIsRefOrVal = Not blnIsVal And Not blnIsId And Mid(strToL(lngIdx), 2, 1) = ":"

            If blnIsRefOrVal Then
                strToL(lngIdx) = Mid(strToL(lngIdx), 3)
            End If

            strToL1 = Trim(strToL(lngIdx))

            ' A fixed value keeps the trimmed text after the first '='. The id part is passed
            ' through ConvertToLng before the two are joined again.
            If blnIsVal And InStr(1, strToL1, "=") > 0 Then

                lngItm = RpTransfer.rpU.ConvertToLng(RpTransfer.rpU.SubstrBefore(strToL1, "="))
                strToL1 = lngItm & "=" & Trim(RpTransfer.rpU.SubstrAfter(strToL1, "="))

            ElseIf InStr(1, strToL1, "-") > 0 Then

                ' A "-format" suffix is checked against formats.xsl only for the first formatted
                ' entry, because mblnAnyFormat is True after it; later suffixes are not checked
                ' here.
                If Not mblnAnyFormat Then
                    If Not CheckFormatTemp(Trim(RpTransfer.rpU.SubstrAfter(strToL1, "-"))) Then
                        Exit Function
                    End If
                End If
                mblnAnyFormat = True
                lngItm = RpTransfer.rpU.ConvertToLng(RpTransfer.rpU.SubstrBefore(strToL1, "-"))
                strToL1 = lngItm & "-" & Trim(RpTransfer.rpU.SubstrAfter(strToL1, "-"))
            Else

                lngItm = RpTransfer.rpU.ConvertToLng(strToL1)
                strToL1 = lngItm
            End If

            RpTransfer.rpU.AddStringToArray(mstrDlgIds, IIf(blnIsId, "i:", IIf(blnIsVal, "v:", "")) & strToL1, True, False, False)

            ' Every id must name a field element in the structure; the first unknown one stops the
            ' task with a message naming both the id and the whole entry.
            XsdElm = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id='" & lngItm & "']")

            If XsdElm Is Nothing Then

                fTools.AddFormInfo(ftLang("CblvToolCsvImport", 2, 9, 1, False) & lngItm & ftLang("CblvToolCsvImport", 2, 9, 2, False) & strToL(lngIdx) & ftLang("CblvToolCsvImport", 2, 9, 3, False), True)

                Exit Function

            Else

                AnyIdRigthValue = True
            End If

        Next


        ' This point is reached without a match only when every entry was blank.
        If Not AnyIdRigthValue Then

            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 3, 1, 1, False), True)

            Exit Function

        End If


        ' The second pass resolves values only after the whole list has passed the checks above,
        ' so no prompt appears for a list that will be rejected.
        For lngIdx = 0 To UBound(mstrDlgIds)
            blnIsId = IIf(LCase(Left(mstrDlgIds(lngIdx), 2)) = "i:", True, False)

            If blnIsId Then
                mstrDlgIds(lngIdx) = Mid(mstrDlgIds(lngIdx), 3)
            End If

            blnIsVal = IIf(LCase(Left(mstrDlgIds(lngIdx), 2)) = "v:", True, False)

            If blnIsVal Then
                mstrDlgIds(lngIdx) = Mid(mstrDlgIds(lngIdx), 3)
            End If

            ' Field ids are eight characters long, so Left(…, 8) cuts off any "-format" or
            ' "=value" tail. For 'v:' entries the stored id is shortened to those eight characters
            ' too, while other entries keep their format suffix for MakeOneItem.
            lngItm = Left(mstrDlgIds(lngIdx), 8)

            If Not blnIsVal Then

                XsdElm = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id='" & lngItm & "']")

                If blnIsId Then

                    mstrResVal = RpTransfer.rpU.GetAttribute(XsdElm, "init")


                Else

                    XsdElm = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id='" & lngItm & "']")

                    ' The user is asked with the field's dtw and lbl; cancelling, or a failed
                    ' prompt, aborts the task.
                    If Not fTools.Utils.AskValue(RpTransfer.rpU.GetAttribute(XsdElm, "dtw"), RpTransfer.rpU.GetAttribute(XsdElm, "lbl"), mstrResVal, False, "") Then

                        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 3, 2, 1, False), True)

                        Exit Function

                    End If

                End If

            Else

                mstrResVal = RpTransfer.rpU.SubstrAfter(mstrDlgIds(lngIdx), "=")
                XsdElm = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id='" & lngItm & "']")
                mstrDlgIds(lngIdx) = lngItm

            End If
            RpTransfer.rpU.AddStringToArray(mstrDlgVals, mstrResVal, False, False, False)

        Next

        ' The pairing arrays are still empty at this point; these copies become the per-file
        ' starting state that ImportOneCsvFile restores.
        mstrA1t = mstrA1.Clone
        mstrA2t = mstrA2.Clone
        mstrB1t = mstrB1.Clone
        mstrB2t = mstrB2.Clone

        mblnIsAnyDlg = True

        Return True

    End Function


    '--------------------------------------------------------
    ' Make request by form type from csv file
    Private Function ImportOneCsvFile(ByRef strPath As String) As Boolean

        ' Processes one CSV file end to end: load it, find the id line, build one request element
        ' per data line, prune and transform the request, then save it or send it and delete the
        ' file. It returns True only at the end of the success path; every early exit and the
        ' error handler leave the result False.
        Dim DocElm As MSXML2.IXMLDOMElement
        Dim OkElms As MSXML2.IXMLDOMNodeList
        Dim OneElm As MSXML2.IXMLDOMElement
        Dim NewOne As MSXML2.IXMLDOMElement
        Dim NewDir As MSXML2.IXMLDOMElement
        Dim NewFil As MSXML2.IXMLDOMElement
        Dim XsdElm As MSXML2.IXMLDOMElement
        Dim blnSetValToDtb As Boolean = False
        Dim strXtcFileNm As String = ""
        Dim XPth As String
        Dim strFileNm As String
        Dim strRqFileNm As String
        Dim strNoteVl As String = ""
        Dim strLblVl As String = ""
        Dim lngEndLine As Long
        Dim lngItm As Long
        Dim lngIdx As Short
        Dim lngIdy As Long


        strFileNm = RpTransfer.rpU.GetFileNmAndWay(strPath)(1)
        mblnEmptyFile = False

        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 3, 3, 1, False) & strFileNm, False)

        If Not mobjInCsv.Load(strPath, False) Then

            MakeError(ftLang("CblvToolCsvImport", 3, 4, 1, False) & strPath, "ImportOneCsvFile", 1)

            Exit Function

        End If

        ' Pairing values are collected per file, so each file starts again from the baseline taken
        ' in AddDialogs.
        If mblnMatchg Then

            mstrA1 = mstrA1t.Clone
            mstrA2 = mstrA2t.Clone
            mstrB1 = mstrB1t.Clone
            mstrB2 = mstrB2t.Clone

            mstrA1Lst = ""
            mstrA2Lst = ""
            mstrB1Lst = ""
            mstrB2Lst = ""

        End If

        ' The root child is save-document in document mode and save-file in file mode. The
        ' per-file format state is cleared here as well, which is why CheckFormatTemp runs again
        ' on each file's first line.
        mobjReqDoc.loadXML("<?xml version='1.0' encoding='utf-8'?><request><save-" & IIf(mstrIntoVtFld = "", "document", "file") & "/></request>")
        mobjSaveElm = mobjReqDoc.documentElement.firstChild
        mobjReqDoc.setProperty("SelectionLanguage", "XPath")
        mobjReqDoc.async = False
        mstrBuiltInFmts = ""
        mblnXsltFmts = False
        mblnAnyFormat = False
        If mstrIntoVtFld <> "" Then

            ' The target file name is today's date in yyyyMMdd form, an underscore and the CSV's
            ' own file name.
            strXtcFileNm = Format(Today(), "yyyyMMdd") & "_" & mobjInCsv.FileName

            mobjSaveElm.setAttribute("name", strXtcFileNm)
            mobjSaveElm.setAttribute("path", mstrIntoVtFld)
            mobjSaveElm.setAttribute("file-type", "txt")
            ReDim mstrFinalLines(-1)

        End If

        ' The scan for the id line starts at the first line. A line is the id line when any of its
        ' items, up to a '-', converts to a number above 9999999, that is, to at least eight
        ' digits.
        mobjInCsv.ActualLineIndex = 0
        mintFirstCol = -1

        mlngErrorsCounter = 0
        For lngIdy = 0 To mobjInCsv.LinesCount - 1
            For lngIdx = 0 To mobjInCsv.ItemsCount - 1

                ' For example, an item "12345678-fmt" gives 12345678 and marks the line, while an
                ' item "42" does not. The "-" appended before SubstrBefore makes items without a
                ' suffix behave the same way.
                If fTools.Utils.ConvStrToLngLng(RpTransfer.rpU.SubstrBefore(mobjInCsv.GetLineItem(lngIdx) & "-", "-")) > 9999999 Then
                    mstrIds = Split(mobjInCsv.Lines(mobjInCsv.ActualLineIndex), mstrDelim, -1, CompareMethod.Text)
                    ' Ids and headers are split from the raw line text on the delimiter. With
                    ' with-head on, the header line is the one right after the id line and both
                    ' lines are skipped; otherwise the ids double as headers.
                    mstrHds = Split(mobjInCsv.Lines(mobjInCsv.ActualLineIndex + IIf(mblnWithHead, 1, 0)), mstrDelim, -1, CompareMethod.Text)
                    mintFirstCol = lngIdx
                    mobjInCsv.NextLine()
                    If mblnWithHead Then
                        mobjInCsv.NextLine()
                    End If

                    Exit For
                End If

            Next

            If mintFirstCol >= 0 Then
                Exit For
            Else
                mobjInCsv.NextLine()
            End If
        Next

        If mblnMatchg Then

            If mblnIsAnyDlg Then

                ' Dialog values that belong to a pairing key are registered before any line and
                ' without a row element, so AddPairValue stores them in mstrRA for every row of
                ' this file.
                For lngItm = 0 To RpTransfer.rpU.Max(UBound(mstrDlgVals), UBound(mstrDlgIds))

                    XsdElm = Nothing

                    AddPairValue(XsdElm, mstrDlgVals(lngItm), Nothing, Left(mstrDlgIds(lngItm), 8), True)

                Next
            End If
            ' Each pairing key without a fixed value must appear as a column id or a dialog id;
            ' otherwise no row could carry it.
            If Not mblnA1Ini Then
                If Not CheckIdInHead(mstrA1Inp) Then Exit Function
            End If

            If Not mblnA2Ini Then
                If Not CheckIdInHead(mstrA2Inp) Then
                    Exit Function
                End If

            End If
            If Not mblnB1Ini Then
                If Not CheckIdInHead(mstrB1Inp) Then Exit Function
            End If

            If Not mblnB2Ini Then
                If Not CheckIdInHead(mstrB2Inp) Then Exit Function
            End If

        End If


        If mintFirstCol < 0 Or mobjInCsv.LinesCount <= mobjInCsv.ActualLineIndex + 1 Then
            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 3, 5, 1, False), False)

            Exit Function

        End If

        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 3, 6, 1, False) & mobjInCsv.LinesCount - (mobjInCsv.ActualLineIndex + 1) & ftLang("CblvToolCsvImport", 3, 6, 2, False) & mobjInCsv.ItemsCount & ftLang("CblvToolCsvImport", 3, 6, 3, False), False)

        mblnFirstLine = True
        If mblnFNmToNote Then
            strNoteVl = ftLang("CblvToolCsvImport", 3, 7, 1, False) & strFileNm
        End If
        ' The label drops ".csv" only when it occurs after the first character: "data.csv" becomes
        ' "data", while a name such as ".csv" stays as it is.
        If mblnFNmToLbl Then
            strLblVl = IIf(InStr(1, strFileNm, ".csv") > 1, RpTransfer.rpU.SubstrBefore(strFileNm, ".csv"), strFileNm)
        End If

        ' Each data line is handled at the CSV's current position, which NextLine advances.
        ' mblnFirstLine is True only for the first call, so per-file checks and prompts run once.
        For lngIdy = mobjInCsv.ActualLineIndex To mobjInCsv.LinesCount - 1

            If Not MakeOneLine(strNoteVl, strLblVl) Then

                Exit Function

            End If
            mblnFirstLine = False
            mobjInCsv.NextLine()

        Next

        If mstrIntoVtFld <> "" Then

            If InpValue("dispenser") = "true" Then

                ' This is ceiling division into chunks of 100 lines. For example, 250 lines give
                ' 250 \ 100 = 2 with a remainder of 50, so three save-file elements.
                lngEndLine = mstrFinalLines.Length \ 100

                If mstrFinalLines.Length Mod 100 > 0 Then
                    lngEndLine += 1
                End If

                For lngIdy = 0 To lngEndLine - 1

                    If lngIdy + 1 = lngEndLine Then
                        ' appendChild moves the existing element to the end, so the original
                        ' element becomes the last chunk and the clones come before it in order.
                        NewOne = mobjSaveElm.parentNode.appendChild(mobjSaveElm)
                    Else
                        NewOne = mobjSaveElm.parentNode.appendChild(mobjSaveElm.cloneNode(True))
                    End If

                    If InStr(strXtcFileNm, ".") > 0 Then
                        ' Mid(10001 + n, 2) gives a four-digit counter starting at "0001". For a
                        ' name ending in "_data.csv", the chunks become "…_data_0001.csv",
                        ' "…_data_0002.csv" and so on.
                        NewOne.setAttribute("name", RpTransfer.rpU.SubstrBeforeLast(strXtcFileNm, ".") & "_" & Mid(10001 + lngIdy, 2) & "." & RpTransfer.rpU.SubstrAfterLast(strXtcFileNm, "."))
                    Else
                        NewOne.setAttribute("name", strXtcFileNm & "_" & Mid(10001 + lngIdy, 2))
                    End If

                    ' Each chunk holds lines n*100 to n*100+99, joined by newlines, with one
                    ' trailing newline.
                    NewOne.text = RpTransfer.rpU.JoinSub(mstrFinalLines, lngIdy * 100, lngIdy * 100 + 99, vbNewLine) & vbNewLine
                Next

            Else

                mobjSaveElm.text = Join(mstrFinalLines, vbNewLine) & vbNewLine

            End If
        Else

            ' A docnote of 2000 characters or more keeps its first 1999 characters, and the rest
            ' moves into "addition" notes of up to 1999 characters each. For example, 4500
            ' characters leave 1999 in docnote, then 1999 and 502 in two additions.
            If mblnRestToNote Then

                OkElms = mobjReqDoc.selectNodes("/*/*/" & InpValue("doc-name") & "/x_common")

                For Each DocElm In OkElms

                    If Len(RpTransfer.rpU.GetChildNdText(DocElm, "docnote")) < 2000 Then
                        Continue For
                    End If
                    strNoteVl = Mid(RpTransfer.rpU.GetChildNdText(DocElm, "docnote"), 2000)
                    RpTransfer.rpU.SetChildNdText(DocElm, "docnote", Left(RpTransfer.rpU.GetChildNdText(DocElm, "docnote"), 1999))
                    Do While Len(strNoteVl) > 0
                        NewOne = RpTransfer.rpU.InsertElm(DocElm, "addition", False, Nothing, "", False)
                        NewOne.setAttribute("skey", "#0")
                        NewDir = RpTransfer.rpU.InsertElm(NewOne, "add_type__", False, Nothing, "", False)
                        NewDir.setAttribute("changed", "true")
                        NewDir.text = "note"

                        NewFil = RpTransfer.rpU.InsertElm(NewOne, "comment", False, Nothing, "", False)
                        NewFil.setAttribute("changed", "true")
                        NewFil.text = Left(strNoteVl, 1999)
                        strNoteVl = Mid(strNoteVl, 2000)
                    Loop

                Next

            End If


            ' Matching with existing rows runs after every line exists, because the pairing values
            ' of the whole file go into a single query.
            If Not SetKeysForUpdate(strFileNm) Then

                Exit Function

            End If

            ' RecordValue removes @empty from every element it fills and from that element's
            ' ancestors. Elements still flagged never received a value and are removed whole.
            OkElms = mobjReqDoc.selectNodes("/*/*/" & InpValue("doc-name") & "//*[@empty]")

            For Each OneElm In OkElms

                OneElm.parentNode.removeChild(OneElm)

            Next

            ' Removing a leaf can turn its parent into a leaf, so the selection is repeated until
            ' no unchanged leaf remains. For example, x/y/z with no changed attributes loses z in
            ' the first pass and y in the second.
            XPth = "/*/*/" & InpValue("doc-name") & "//*[not(*) and not(@changed)]"

            OkElms = mobjReqDoc.selectNodes(XPth)

            Do While OkElms.length > 0

                For Each OneElm In OkElms

                    OneElm.parentNode.removeChild(OneElm)

                Next
                OkElms = mobjReqDoc.selectNodes(XPth)

            Loop

            XPth = "/*/*/" & InpValue("doc-name") & "[not(//*[@changed[.='true']])]"

            OkElms = mobjReqDoc.selectNodes(XPth)

            Do While OkElms.length > 0

                For Each OneElm In OkElms

                    OneElm.parentNode.removeChild(OneElm)

                Next
                OkElms = mobjReqDoc.selectNodes(XPth)

            Loop
            ' From here on, any runtime error jumps to err1, which reports it; the function then
            ' returns False and the file is left in place.
            On Error GoTo err1
            If mblnAnyFormat And mblnXsltFmts Then
                ' The result of the transform replaces the request document itself. A result
                ' without a root element is raised as an error, so an empty request is never sent.
                mobjReqDoc.documentElement.transformNodeToObject(mobjFormsTemp.DOM, mobjReqDoc)
                If mobjReqDoc.documentElement Is Nothing Then
                    Err.Raise(1, "", ftLang("CblvToolCsvImport", 3, 8, 1, False))
                End If
            End If
            On Error GoTo err1
            If mblnViewT Then
                mobjReqDoc.documentElement.transformNodeToObject(mobjVSaveT.DOM, mobjReqDoc)
                If mobjReqDoc.documentElement Is Nothing Then
                    Err.Raise(1, "", ftLang("CblvToolCsvImport", 3, 8, 1, False))
                End If

            End If


        End If

        ' With only-to-file set, the request is saved next to the CSV as <name>-rq.xml, and the
        ' CSV is neither sent nor deleted.
        If mblnOnlyToFile Then
            strRqFileNm = RpTransfer.rpU.SubstrBeforeLast(strFileNm, ".") & "-rq.xml"
            mobjReqDoc.save(InpValue("input-folder") & "\" & strRqFileNm)
            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 3, 9, 1, False) & strFileNm & ftLang("CblvToolCsvImport", 3, 9, 2, False) & strRqFileNm & ftLang("CblvToolCsvImport", 3, 9, 3, False), False)

        Else

            ' The dispenser helper takes over document saving; on this path only its Boolean
            ' result is checked before the file is deleted.
            If InpValue("dispenser") = "true" And mstrIntoVtFld = "" Then
                If Not Uts.SaveDocReqDispenser(mobjReqDoc.documentElement, Nothing, False, RpTransfer.rpU.GetLastPart(strPath, "\", True), "", 0) Then
                    Exit Function
                End If
            Else
                DocElm = fTools.Client.GetXMLFromServer(mobjReqDoc.documentElement, "", True, False, False, Nothing, False, "")

                ' On any send failure the request is saved next to the CSV as <name>.xml, and the
                ' CSV is kept; ImportData then stops processing further files.
                If DocElm Is Nothing Or fTools.Client.sError <> "" Then

                    fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 1, 1, False) & strFileNm & ftLang("CblvToolCsvImport", 4, 1, 2, False) & InpValue("input-folder") & "\" & RpTransfer.rpU.SubstrBeforeLast(strFileNm, ".") & ".xml", False)

                    mobjReqDoc.save(InpValue("input-folder") & "\" & RpTransfer.rpU.SubstrBeforeLast(strFileNm, ".") & ".xml")

                    Exit Function

                End If

                ' The reply is checked for error results of both save-document and save-file; only
                ' the save-file case is reported as an error message.
                If Not DocElm.selectSingleNode("/*/save-result[@type='error']") Is Nothing Then

                    fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 2, 1, False) & strFileNm & ftLang("CblvToolCsvImport", 4, 2, 2, False) & InpValue("input-folder") & "\" & RpTransfer.rpU.SubstrBeforeLast(strFileNm, ".") & ".xml", False)

                    mobjReqDoc.save(InpValue("input-folder") & "\" & RpTransfer.rpU.SubstrBeforeLast(strFileNm, ".") & ".xml")

                    Exit Function

                End If

                If Not DocElm.selectSingleNode("/*/save-file[@type='error']") Is Nothing Then

                    fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 2, 1, False) & strFileNm & ftLang("CblvToolCsvImport", 4, 2, 2, False) & InpValue("input-folder") & "\" & RpTransfer.rpU.SubstrBeforeLast(strFileNm, ".") & ".xml", True)

                    mobjReqDoc.save(InpValue("input-folder") & "\" & RpTransfer.rpU.SubstrBeforeLast(strFileNm, ".") & ".xml")

                    Exit Function

                End If
            End If


            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 3, 1, False) & strFileNm & IIf(Not mblnEmptyFile, ftLang("CblvToolCsvImport", 4, 3, 2, False), ftLang("CblvToolCsvImport", 4, 3, 3, False)), False)
            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 4, 1, False), False)
            ' The source CSV is deleted only after a successful save, so a file that failed is
            ' retried on the next run.
            Kill(InpValue("input-folder") & "\" & strFileNm)
            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 5, 1, False) & strFileNm & ftLang("CblvToolCsvImport", 4, 5, 2, False), False)

        End If

        ImportOneCsvFile = True
        On Error GoTo 0
        Exit Function

err1:
        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 6, 1, False) & vbNewLine & Err.Description, True)

        On Error GoTo 0


    End Function

    ''' <summary>
    ''' Turns the CSV line at the current position into one row element below mobjSaveElm, fills it
    ''' column by column through MakeOneItem, and then keeps or drops it. In file mode a kept row is
    ''' flattened into a text line and removed again. Returns False to stop the file.
    ''' </summary>
    Private Function MakeOneLine(ByRef strNote As String, ByRef strLbl As String) As Boolean


        Dim NewOne As MSXML2.IXMLDOMElement
        Dim OkValueAny As Boolean
        Dim StrcElm(-1) As String
        Dim lngIdy As Short
        Dim lngIdx As Short
        Dim strItmVal As String

        ' The list of restricted fields is collected anew for each file, starting on its first
        ' line.
        If mblnFirstLine Then
            mstrAcsDndLst = ""
        End If

        On Error GoTo err1

        If mstrIntoVtFld <> "" Then

            ' In file mode the row is a bare "row" element whose col1, col2 and following
            ' attributes hold the column values.
            NewOne = RpTransfer.rpU.InsertElm(mobjSaveElm, "row", False, Nothing, "", False)

        Else

            ' The row starts as a clone of the template. Its dkey is '#' plus the 1-based CSV line
            ' number, for example '#5' for line index 4. SetKeysForUpdate replaces it with a row's
            ' pdk when the document is matched, and messages show it without the '#'.
            NewOne = mobjSaveElm.appendChild(mobjTypeTemp.DocumentElement.firstChild.cloneNode(True))

            ' sicne 1.5.

            NewOne.setAttribute("dkey", "#" & mobjInCsv.ActualLineIndex + 1)

            If strNote <> "" Then
                AddTextToNote(NewOne, strNote)
            End If

            If strLbl <> "" Then
                SetLabelText(NewOne, strLbl)
            End If

            ' Dialog pairing values are written on every row as p-id attributes, the same
            ' attributes GetXQryForDoc reads.
            If mblnIsRA Then
                For lngIdx = 0 To UBound(mstrRA)
                    NewOne.setAttribute("p-" & RpTransfer.rpU.SubstrBefore(mstrRA(lngIdx), ":"), RpTransfer.rpU.SubstrAfter(mstrRA(lngIdx), ":"))
                Next

            End If

            ' Fixed pairing values from "id=value" inputs are written the same way, because no CSV
            ' column supplies them.
            If mblnA1Ini Then
                NewOne.setAttribute("p-" & mstrA1Inp, mstrA1Ini)
            End If

            If mblnA2Ini Then
                NewOne.setAttribute("p-" & mstrA2Inp, mstrA2Ini)
            End If

            If mblnB1Ini Then
                NewOne.setAttribute("p-" & mstrB1Inp, mstrB1Ini)
            End If

            If mblnB2Ini Then
                NewOne.setAttribute("p-" & mstrB2Inp, mstrB2Ini)
            End If

        End If
        mblnAnyLineMpVal = False
        mblnAnyLineVal = False

        ' The line is read up to whichever ends first, the ids or the items. For example, with six
        ' ids (UBound 5), a line of four items is read at indexes 0 to 3, and a line of eight
        ' items at indexes 0 to 5.
        lngIdy = IIf(UBound(mstrIds) >= mobjInCsv.ItemsCount - 1, mobjInCsv.ItemsCount - 1, UBound(mstrIds))

        For lngIdx = 0 To lngIdy


            strItmVal = mobjInCsv.Items(lngIdx)
            ' A blank header is replaced by a fixed text followed by the 1-based column number.
            ' That number is also the suffix of the col attribute in file mode.
            If Not MakeOneItem(NewOne, strItmVal, mstrIds(lngIdx), IIf(Trim(mstrHds(lngIdx)) = "", "sl.č." & lngIdx + 1, mstrHds(lngIdx)), lngIdx + 1) Then
                Return False
            End If
        Next


        If mstrXPathCond <> "" Then
            OkValueAny = NewOne.selectSingleNode(mstrXPathCond) IsNot Nothing
        Else
            OkValueAny = True
        End If

        ' A line with no counted value is dropped with a message only in structured modes; in
        ' plain file mode only the XPath condition can drop a row.
        If Not mblnAnyLineMpVal And Not mblnAnyLineVal And mblnDocStruct Then

            NewOne.parentNode.removeChild(NewOne)
            NewOne = Nothing

            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 7, 1, False) & mobjInCsv.ActualLineIndex + 1, False)

        Else

            If Not OkValueAny Then
                NewOne.parentNode.removeChild(NewOne)
                NewOne = Nothing
            Else
                ' Dialog values are added after the XPath condition was tested, so the condition
                ' cannot see them. In file mode they are not added at all.
                If mblnIsAnyDlg And mstrIntoVtFld = "" Then
                    For lngIdx = 0 To UBound(mstrDlgIds)

                        If Not MakeOneItem(NewOne, mstrDlgVals(lngIdx), mstrDlgIds(lngIdx), "", 0) Then

                            Exit Function

                        End If
                    Next
                End If

            End If
        End If

        ' The question about restricted fields is asked once per file, after its first line.
        ' Declining stops the file before anything is sent.
        If mblnFirstLine And mstrAcsDndLst <> "" Then

            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 7, 2, False) & mstrAcsDndLst, False)

            If MyMsgBox(ftLang("CblvToolCsvImport", 4, 7, 2, False) & mstrAcsDndLst & vbNewLine & ftLang("CblvToolCsvImport", 4, 7, 3, False), MsgBoxStyle.OkCancel, "") <> MsgBoxResult.Ok Then
                Return False
            End If
            mstrAcsDndLst = ""
        End If

        ' Each value read back from the row that contains the delimiter is wrapped in double
        ' quotes, with its own double quotes turned into single quotes. For example, a value a;b
        ' with ";" becomes "a;b".
        If mstrIntoVtFld <> "" And Not NewOne Is Nothing Then
            ReDim StrcElm(-1)
            For lngIdx = 1 To lngIdy + 1
                RpTransfer.rpU.AddStringToArray(StrcElm, RpTransfer.rpU.GetAttribute(NewOne, "col" & lngIdx), False, False, False)
                If InStr(StrcElm(lngIdx - 1), mstrDelim) > 0 Then
                    StrcElm(lngIdx - 1) = """" & StrcElm(lngIdx - 1).Replace("""", "'") & """"
                End If
            Next
            RpTransfer.rpU.AddStringToArray(mstrFinalLines, Join(StrcElm, mstrDelim), False, False, False)
            ' The row element is removed again, so in file mode the request carries only the
            ' joined text.
            NewOne.parentNode.removeChild(NewOne)
        End If

        MakeOneLine = True
        On Error GoTo 0
        Exit Function

' Any runtime error in the line is reported with the 1-based line number and returns False, which
' stops the whole file.
err1:
        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 4, 8, 1, False) & mobjInCsv.ActualLineIndex + 1 & ftLang("CblvToolCsvImport", 4, 8, 2, False) & vbNewLine & Err.Description, False)

        On Error GoTo 0

    End Function
    ''' <summary>
    ''' Places one CSV value on the row, with the id deciding the route. Below 100, or outside the
    ''' eight-digit range, the value is kept only as note text or as a column. The record-key id
    ''' becomes a pairing value, and in plain file mode the raw value becomes a column. Otherwise
    ''' the structure field is found, and RecordValue or SetCsvImpValue stores the converted value.
    ''' Returns False to stop the line.
    ''' </summary>
    Private Function MakeOneItem(ByRef objDocElm As MSXML2.IXMLDOMElement, ByRef strValue As String, ByRef strId As String, Optional ByRef strHead As String = "", Optional ByVal lngCsvColSuffix As Long = 0) As Boolean
        Dim objStcElm As MSXML2.IXMLDOMElement
        Dim blnIsDateOrTime As Boolean
        Dim strSep As String
        Dim objValElm As MSXML2.IXMLDOMElement
        Dim strValProAct As String = ""
        Dim blnAnyValProFrm As Boolean = False
        Dim blnIsNumber As Boolean = False
        Dim strFormat As String = ""
        Dim ObjTmpElm As MSXML2.IXMLDOMElement
        Dim lngPdkId As Long
        Dim blnErr As Boolean = False
        Dim strFormatPrepr As String = ""
        Dim strEmptyVal As String = ""

        On Error GoTo err1

        ' For example, "12345678-fmt(a)" gives the format "fmt(a)" and the id 12345678. Appending
        ' "-" makes an id without a suffix split the same way.
        strFormat = Trim(RpTransfer.rpU.SubstrAfter(strId, "-"))
        lngPdkId = RpTransfer.rpU.ConvStrToLngLng(RpTransfer.rpU.SubstrBefore(strId & "-", "-"))

        ' A format is validated only on the first line of the file, which is enough because every
        ' line shares the same id line.
        If strFormat <> "" And mblnFirstLine Then
            If Not CheckFormatTemp(strFormat) Then
                Return False
            End If
            mblnAnyFormat = True
        End If

        ' Built-in formats are handed to GetOkValue for conversion; XSLT formats are only recorded
        ' on the element and applied later by the transform.
        If strFormat <> "" AndAlso InStr(mstrBuiltInFmts, "(" & strFormat & ")", CompareMethod.Text) > 0 Then
            strFormatPrepr = strFormat
        End If

        ' Ids below 100 are not fields. With rest-to-note on, the value goes into the note as
        ' "header: value"; in file mode it stays a plain column.
        If lngPdkId < 100 Then
            If mstrIntoVtFld = "" Then
                If Trim(strValue) <> "" And mblnRestToNote Then

                    AddTextToNote(objDocElm, strHead & ": " & strValue)

                End If

            Else
                objDocElm.setAttribute("col" & lngCsvColSuffix, strValue)

                If Trim(strValue) <> "" Then
                    mblnAnyLineVal = True
                End If

            End If


            Return True
        End If

        ' Any id that is not exactly eight digits is handled the same way, but its note entry gets
        ' an extra suffix text.
        If lngPdkId < 10000000 Or lngPdkId > 99999999 Then

            If mstrIntoVtFld = "" Then
                If Trim(strValue) <> "" And mblnRestToNote Then
                    AddTextToNote(objDocElm, strHead & ": " & strValue & ftLang("CblvToolCsvImport", 4, 9, 1, False))
                End If
            Else
                objDocElm.setAttribute("col" & lngCsvColSuffix, strValue)
                If Trim(strValue) <> "" Then
                    mblnAnyLineVal = True
                End If


            End If


            Return True
        End If
        ' Values of the record-key column only feed pairing. In file mode they are still written
        ' as a column.
        If lngPdkId = mlngPairPdkId And mlngPairPdkId <> 0 Then
            Call AddPairValue(Nothing, Trim(strValue), objDocElm, lngPdkId, False)

            mblnAnyLineMpVal = True

            If mstrIntoVtFld <> "" Then
                objDocElm.setAttribute("col" & lngCsvColSuffix, strValue)
            End If

            Return True

        End If

        ' A plain file export writes every remaining column raw, with no structure lookup or
        ' conversion.
        If mstrIntoVtFld <> "" And Not mblnCsvFormtd Then

            objDocElm.setAttribute("col" & lngCsvColSuffix, strValue)

            Return True

        End If

        ' An id the structure does not know is reported once, on the first line. Its values still
        ' reach the note when rest-to-note is on, unless they consist only of zeros and spaces,
        ' such as "000".
        objStcElm = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id=" & lngPdkId & "]")

        If objStcElm Is Nothing Then
            If mblnFirstLine Then
                fTools.AddFormInfo(ftLang("CblvToolCsvImport", 5, 1, 1, False) & lngPdkId & ftLang("CblvToolCsvImport", 5, 1, 2, False), True)
            End If
            If Replace(Trim(strValue), "0", "") <> "" And mblnRestToNote Then

                AddTextToNote(objDocElm, strHead & ftLang("CblvToolCsvImport", 5, 2, 1, False) & lngPdkId & "): " & strValue)

            End If

            Return True
        End If


        ' An element already marked i='y' was filled earlier in this row; its text is passed to
        ' GetOkValue as strValProAct.
        objValElm = objDocElm.selectSingleNode("." & fTools.Utils.GetWayAttrib(objStcElm))
        If objValElm IsNot Nothing Then
            If RpTransfer.rpU.GetAttribute(objValElm, "i") = "y" Then
                strValProAct = objValElm.text
            End If
        End If

        ' From here on, errors count as value-conversion errors, which the handler may tolerate;
        ' earlier errors always fail the line.
        blnAnyValProFrm = True

        If mstrIntoVtFld = "" Then

            MakeOneItem = RecordValue(objDocElm, fTools.Utils.GetOkValue(strValue, objStcElm, strValProAct, "", strFormatPrepr, True), objStcElm, strFormat, strValue)

        Else
            MakeOneItem = SetCsvImpValue(objDocElm, fTools.Utils.GetOkValue(strValue, objStcElm, strValProAct, "", strFormatPrepr, False), objStcElm, strFormat, strValue, lngCsvColSuffix)

        End If


        On Error GoTo 0
        Exit Function
err1:

        ' Tolerance is checked per file. For example, with ShdErrorsTolerance 3, the counter
        ' values 0, 1 and 2 pass, so three errors are reported as plain messages and the item
        ' counts as done; the fourth fails the line.
        blnErr = blnAnyValProFrm And fTools.data.Settings.ShdErrorsTolerance > mlngErrorsCounter

        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 5, 3, 1, False) & lngPdkId & ftLang("CblvToolCsvImport", 5, 3, 2, False) & Left(strValue, 20) & vbNewLine & Err.Description, Not blnErr)

        On Error GoTo 0

        MakeOneItem = blnErr

        ' A tolerated error runs GetOkValue once more with an empty value and discards the result
        ' before counting the error.
        If blnErr Then

            strEmptyVal = ""
            fTools.Utils.GetOkValue(strEmptyVal, objStcElm, strValProAct, "", "", False)
            mlngErrorsCounter += 1

        End If

    End Function


    ' kontrola formatovaci sablony
    '  -pri zpracovani prnoho resp. prvniho souboru se nacte sablona

    ' pokud neni zapiny, je to prislusna hodnota
    Private Function CheckFormatTemp(ByRef strFormat As String) As Boolean
        ' Checks that a format name exists and records its kind. The name before any '(' must be a
        ' named template in formats.xsl, in which case mblnXsltFmts is set. Otherwise it must be
        ' exactly keyList or keyValue, which are added to mstrBuiltInFmts. Anything else is
        ' reported and returns False.
        Dim strFrmt As String = ""

        ' formats.xsl is loaded once per task, because PrepareTask clears mblnFormtLoaded; a load
        ' failure copies the loader's error into mobjError.
        If Not mblnFormtLoaded Then

            If Not mobjFormsTemp.Load("tool-temp", "", "", 0, "formats.xsl", False) Then
                mobjError.AdoptContent(mobjFormsTemp.Error_Renamed)
                Exit Function
            End If

            mblnFormtLoaded = True

        End If

        If InStr(1, strFormat, "(", CompareMethod.Text) > 0 Then
            strFrmt = RpTransfer.rpU.SubstrBefore(strFormat, "(")
        End If
        ' For example, "fmt(a,b)" is looked up as the template named "fmt". Matching on
        ' local-name() finds the template whatever prefix the sheet uses for it.
        If mobjFormsTemp.SelectSingleNode("/*/*[local-name()='template' and @name='" & IIf(strFrmt = "", strFormat, strFrmt) & "']") Is Nothing Then

            ' Only the bare names count as built-in, so "keyList(x)" is rejected with a message.
            If strFormat = "keyList" Or strFormat = "keyValue" Then
                mstrBuiltInFmts &= "(" & strFormat & ")"
            Else
                fTools.AddFormInfo(ftLang("CblvToolCsvImport", 5, 4, 1, False) & strFormat & ".", False)

                Exit Function
            End If
        Else
            mblnXsltFmts = True
        End If

        Return True

    End Function


    ''' <summary>
    ''' Decides for every document of the request whether it updates an existing row, is inserted or
    ''' is dropped, following disable-insert and disable-update. Without pairing there is nothing to
    ''' decide and it succeeds at once.
    ''' </summary>
    Private Function SetKeysForUpdate(ByRef strFileName As String) As Boolean

        Dim RowsElm As MSXML2.IXMLDOMNodeList
        Dim OneElm As MSXML2.IXMLDOMElement
        Dim AnElm As MSXML2.IXMLDOMElement
        Dim FElmnt As MSXML2.IXMLDOMElement
        Dim strDynamCond As String
        Dim strQuery As String
        Dim strRows As String = ""
        Dim strNameFilt As String = ""
        Dim strTypeColFilt As String = ""
        Dim strRows2() As String = {}
        Dim blnUpdGet() As Boolean = {False, False, False, False}
        Dim strTabl As String
        Dim a1_val As String
        Dim objReqRows As MSXML2.IXMLDOMDocument2
        Dim strAddRes As String
        Dim lngUpdsCount As Long
        Dim blnWNull As Boolean

        ' polozka "pair to" je povinna pri upate tak i pri "doc save" a jinde
        If Not mblnMatchg Then

            Return True

        End If

        ' The rows that can match are fetched in one query for the whole file before any document
        ' is examined.
        If Not SelectRowsToUpdate() Then
            Exit Function

        End If

        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 5, 5, 1, False), False)

        For Each OneElm In mobjReqDoc.selectNodes("/*/save-document/" & InpValue("doc-name"))

            ' GetXQryForDoc returns an empty string only when pairing is off, which cannot happen
            ' here.
            strDynamCond = GetXQryForDoc(OneElm)

            If strDynamCond = "" Then

                Exit Function

            End If


            ' Rows already claimed have pdk 0 and are skipped by @pdk > 0. The rows come ordered
            ' by pdk descending, so the match with the highest pdk is taken first.
            AnElm = mobjRowsDoc.selectSingleNode("/*/sql-query-result/result/row[@pdk > 0 and " & strDynamCond & "]")

            If AnElm IsNot Nothing And Not mblnDsbUpd Then

                ' The document takes over the row's pdk as its dkey, without the '#', which turns
                ' it into an update of that row.
                OneElm.setAttribute("dkey", AnElm.getAttribute("pdk"))
                AnElm.setAttribute("pdk", "0")

                blnWNull = True
            Else
                ' A matched document with updates disabled is removed from the request.
                If AnElm IsNot Nothing Then

                    fTools.AddFormInfo(ftLang("CblvToolCsvImport", 5, 6, 1, False) & Mid(RpTransfer.rpU.GetAttribute(OneElm, "dkey"), 2) & ftLang("CblvToolCsvImport", 5, 6, 2, False), False)

                    OneElm.parentNode.removeChild(OneElm)

                Else

                    ' An unmatched document with inserts disabled is removed too; it still adds to
                    ' the count reported below.
                    If mblnDsbIns Then

                        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 5, 7, 1, False) & Mid(RpTransfer.rpU.GetAttribute(OneElm, "dkey"), 2) & ftLang("CblvToolCsvImport", 5, 7, 2, False), False)

                        lngUpdsCount += 1

                        OneElm.parentNode.removeChild(OneElm)

                    Else

                        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 5, 8, 1, False) & Mid(RpTransfer.rpU.GetAttribute(OneElm, "dkey"), 2) & ftLang("CblvToolCsvImport", 5, 8, 2, False), False)

                        lngUpdsCount += 1

                        ' A new document has its pairing fields, which RecordValue left as
                        ' changed='false', flipped to changed='true' so the insert carries them.
                        ' manual is set to true only where a manual attribute already exists.
                        For Each FElmnt In OneElm.selectNodes(".//*[@changed='false']")

                            FElmnt.setAttribute("changed", "true")
                            If Not IsDBNull(FElmnt.getAttribute("manual")) Then
                                FElmnt.setAttribute("manual", "true")
                            End If

                        Next

                        blnWNull = True
                    End If
                End If

            End If

        Next


        ' In only-to-file mode the fetched rows are saved next to the CSV as <name>-db.xml; the
        ' query text is kept in their qry attribute.
        If mblnOnlyToFile Then
            strAddRes = RpTransfer.rpU.SubstrBeforeLast(strFileName, ".") & "-db.xml"
            mobjRowsDoc.save(InpValue("input-folder") & "\" & strAddRes)
            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 5, 9, 1, False) & strFileName & ftLang("CblvToolCsvImport", 5, 9, 2, False) & strAddRes & ftLang("CblvToolCsvImport", 6, 1, 1, False), False)

        End If

        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 6, 2, 1, False) & IIf(lngUpdsCount = 0, ftLang("CblvToolCsvImport", 6, 2, 2, False), ftLang("CblvToolCsvImport", 6, 2, 3, False) & lngUpdsCount) & ".", False)

        ' When no document is left to update or insert, the file is only marked as empty; the
        ' request is still saved or sent.
        If Not blnWNull Then

            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 6, 3, 1, False), False)
            mblnEmptyFile = True

        End If

        Return True

    End Function

    Private Function GetXQryForDoc(ByRef objDocElm As MSXML2.IXMLDOMElement) As String

        Dim strCnd(3) As String
        Dim blnIfUpd(3) As Boolean
        Dim strClo As String

        GetXQryForDoc = ""

        If Not mblnMatchg Then

            Exit Function

        End If

        ' A1 takes part only when the document carries a p- attribute for it. A2, B1 and B2 take
        ' part whenever values were collected for them or a fixed value was given.
        If mstrA1Inp <> "" And Not IsDBNull(objDocElm.getAttribute("p-" & mstrA1Inp)) Then
            strCnd(0) = "@a1=" & RpTransfer.rpU.XPathLiteral(RpTransfer.rpU.GetAttribute(objDocElm, "p-" & mstrA1Inp))
            blnIfUpd(0) = True
        End If

        If mstrA2Inp <> "" And (UBound(mstrA2) >= 0 Or mblnA2Ini) Then
            strCnd(1) = "@a2=" & RpTransfer.rpU.XPathLiteral(RpTransfer.rpU.GetAttribute(objDocElm, "p-" & mstrA2Inp))
            blnIfUpd(1) = True

        End If

        If mstrB1Inp <> "" And (UBound(mstrB1) >= 0 Or mblnB1Ini) Then
            strCnd(2) = "@b1=" & RpTransfer.rpU.XPathLiteral(RpTransfer.rpU.GetAttribute(objDocElm, "p-" & mstrB1Inp))
            blnIfUpd(2) = True

        End If


        If mstrB2Inp <> "" And (UBound(mstrB2) >= 0 Or mblnB2Ini) Then
            strCnd(3) = "@b2=" & RpTransfer.rpU.XPathLiteral(RpTransfer.rpU.GetAttribute(objDocElm, "p-" & mstrB2Inp))
            blnIfUpd(3) = True

        End If

        ' "(@xxx='xxx')" is returned when no key applies; the rows selected by SelectRowsToUpdate
        ' never carry @xxx, so the document matches nothing.
        If Not blnIfUpd(0) And Not blnIfUpd(1) And Not blnIfUpd(2) And Not blnIfUpd(3) Then

            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 6, 4, 1, False), False)
            Return "(@xxx='xxx')"

        End If


        ' For example, with A1 and B1 configured and both present, the result is "((@a1=L1) or
        ' (@b1=L2))", where L1 and L2 are the literals built by XPathLiteral.
        GetXQryForDoc = "("

        ' vyhoda je, ze pokud jedna z hodnot conditions neni zadana, tak prohledavani nekonci spatnymi vysledkami,
        ' nevydaji se doc, co by se vydat nemely

        If Not ((mstrA1Inp <> "" And Not blnIfUpd(0)) Or (mstrA2Inp <> "" And Not blnIfUpd(1))) Then
            If blnIfUpd(0) Or blnIfUpd(1) Then

                GetXQryForDoc &= "("

                If blnIfUpd(0) Then GetXQryForDoc &= strCnd(0)

                If blnIfUpd(1) Then GetXQryForDoc &= IIf(blnIfUpd(0), " and ", "") & strCnd(1)
                GetXQryForDoc &= ")"

            End If
        End If
        ' A group is left out when any key configured for it has no condition, so a partial AND
        ' group can never match a wider set of rows.
        If Not ((mstrB1Inp <> "" And Not blnIfUpd(2)) Or (mstrB2Inp <> "" And Not blnIfUpd(3))) Then
            If blnIfUpd(2) Or blnIfUpd(3) Then

                GetXQryForDoc &= IIf(GetXQryForDoc = "(", "", " or ") & "("
                If blnIfUpd(2) Then GetXQryForDoc &= strCnd(2)

                If blnIfUpd(3) Then GetXQryForDoc &= IIf(blnIfUpd(2), " and ", "") & strCnd(3)
                GetXQryForDoc &= ")"


            End If
        End If
        If GetXQryForDoc = "(" Then

            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 6, 6, 1, False), False)
            Return "(@xxx='xxx')"

        End If
        GetXQryForDoc &= ")"
    End Function

    ''' <summary>
    ''' Queries the existing rows that could pair with this file. It selects pdk plus each used key
    ''' column under the aliases a1, a2, b1 and b2, so GetXQryForDoc can test them as attributes.
    ''' The result replaces mobjRowsDoc.
    ''' </summary>
    Private Function SelectRowsToUpdate() As Boolean

        Dim RowsElm As MSXML2.IXMLDOMNodeList
        Dim OneElm As MSXML2.IXMLDOMElement
        Dim AnElm As MSXML2.IXMLDOMElement
        Dim strSelFrm As String
        Dim strCond() As String
        Dim strColNem As String = ""
        Dim strColTyp As String = ""
        Dim strSelect As String
        Dim strValTrm As String
        Dim strInit As String
        Dim strFrom As String
        Dim lngUpdsCount As Long
        Dim strDynamCond As String
        Dim strWhere As String = ""
        Dim strRows As String = ""
        Dim strNameFilt As String = ""
        Dim strTypeColFilt As String = ""
        Dim strRows2() As String = {}
        Dim blnGet(3) As Boolean
        Dim blnUpdGet() As Boolean = {False, False, False, False}
        Dim strTabl As String
        Dim a1_val As String
        Dim strQuery As String
        Dim objReqRows As MSXML2.IXMLDOMElement
        Dim strAddRes As String
        Dim strRes2() As String = {}
        Dim lngItm As Long
        Dim blnErr As Boolean


        ReDim strCond(3)
        If Not mblnMatchg Then

            Exit Function

        End If

        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 6, 7, 1, False), False)

        ' The table comes from the db-tab attribute of the structure root's first child, and the
        ' query excludes rows with xc_del other than 0.
        strSelect = "SELECT DISTINCT pdk as 'pdk' "
        strFrom = RpTransfer.rpU.GetAttribute(mobjTypeStruct.DocumentElement.firstChild, "db-tab")
        strFrom = " FROM dbo." & strFrom & "-!- as tab "


        ' SetColString is called again to get the column name and type. The input is already a
        ' bare id, so the fixed value stored in PrepareTask stays unchanged.
        If mstrA1Inp <> "" And UBound(mstrA1) >= 0 Then
            If Not SetColString(strColNem, mstrA1Inp, strColTyp, mblnA1Ini, mstrA1Ini, False) Then Exit Function
            ' Numeric columns ("m") are left unquoted, but SqlVal still quotes any value that is
            ' not numeric; other columns are always quoted.
            strInit = IIf(strColTyp = "m", "", "'")
            strSelect = strSelect & ", " & strColNem & " as 'a1'"
            ' For example, a numeric column with collected values 5 and 7 and a fixed value 9
            ' gives "column IN (5,7,9)"; a text column gives "column IN ('5','7','9')".
            strCond(0) = strColNem & " IN (" & SqlList(mstrA1, strInit) & IIf(mblnA1Ini, "," & SqlVal(mstrA1Ini, strInit), "") & ")"
            blnGet(0) = True

        ElseIf mblnA1Ini Then

            If Not SetColString(strColNem, mstrA1Inp, strColTyp, mblnA1Ini, mstrA1Ini, False) Then Exit Function
            ' When only a fixed value exists, an empty value on a numeric column is quoted, which
            ' gives ''.
            strInit = IIf(strColTyp = "m" And mstrA1Ini <> "", "", "'")
            strSelect = strSelect & ", " & strColNem & " as 'a1'"
            strCond(0) = strColNem & " = " & SqlVal(mstrA1Ini, strInit)
            blnGet(0) = True
        End If

        If mstrA2Inp <> "" And UBound(mstrA2) >= 0 Then

            If Not SetColString(strColNem, mstrA2Inp, strColTyp, mblnA2Ini, mstrA2Ini, False) Then Exit Function

            strInit = IIf(strColTyp = "m", "", "'")
            strSelect = strSelect & ", " & strColNem & " as 'a2'"
            strCond(1) = strColNem & " IN (" & SqlList(mstrA2, strInit) & IIf(mblnA2Ini, "," & SqlVal(mstrA2Ini, strInit), "") & ")"
            blnGet(1) = True

        ElseIf mblnA2Ini Then

            If Not SetColString(strColNem, mstrA2Inp, strColTyp, mblnA2Ini, mstrA2Ini, False) Then Exit Function

            strInit = IIf(strColTyp = "m" And mstrA2Ini <> "", "", "'")
            strSelect = strSelect & ", " & strColNem & " as 'a2'"
            strCond(1) = strColNem & " = " & SqlVal(mstrA2Ini, strInit)
            blnGet(1) = True
        End If


        If mstrB1Inp <> "" And UBound(mstrB1) >= 0 Then

            If Not SetColString(strColNem, mstrB1Inp, strColTyp, mblnB1Ini, mstrB1Ini, False) Then Exit Function

            strInit = IIf(strColTyp = "m", "", "'")
            strSelect = strSelect & ", " & strColNem & " as 'b1'"
            strCond(2) = strColNem & " IN (" & SqlList(mstrB1, strInit) & IIf(mblnB1Ini, "," & SqlVal(mstrB1Ini, strInit), "") & ")"
            blnGet(2) = True

        ElseIf mblnB1Ini Then

            If Not SetColString(strColNem, mstrB1Inp, strColTyp, mblnB1Ini, mstrB1Ini, False) Then Exit Function

            strInit = IIf(strColTyp = "m" And mstrB1Ini <> "", "", "'")
            strSelect = strSelect & ", " & strColNem & " as 'b1'"
            strCond(2) = strColNem & " = " & SqlVal(mstrB1Ini, strInit)
            blnGet(2) = True
        End If


        If mstrB2Inp <> "" And UBound(mstrB2) >= 0 Then

            If Not SetColString(strColNem, mstrB2Inp, strColTyp, mblnB2Ini, mstrB2Ini, False) Then Exit Function

            strInit = IIf(strColTyp = "m", "", "'")
            strSelect = strSelect & ", " & strColNem & " as 'b2'"
            strCond(3) = strColNem & " IN (" & SqlList(mstrB2, strInit) & IIf(mblnB2Ini, "," & SqlVal(mstrB2Ini, strInit), "") & ")"
            blnGet(3) = True

        ElseIf mblnB2Ini Then


            If Not SetColString(strColNem, mstrB2Inp, strColTyp, mblnB2Ini, mstrB2Ini, False) Then Exit Function

            strInit = IIf(strColTyp = "m" And mstrB2Ini <> "", "", "'")
            strSelect = strSelect & ", " & strColNem & " as 'b2'"
            strCond(3) = strColNem & " = " & SqlVal(mstrB2Ini, strInit)

            blnGet(3) = True

        End If
        ' With no collected or fixed value for any key, there is nothing to match and the file
        ' stops with an error.
        If Not blnGet(0) And Not blnGet(1) And Not blnGet(2) And Not blnGet(3) Then

            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 6, 8, 1, False), True)
            Exit Function

        End If


        ' The WHERE part mirrors GetXQryForDoc: (A1 AND A2) OR (B1 AND B2), with each group left
        ' out when one of its configured keys has no condition.
        strSelFrm = "("

        ' vyhoda je, ze pokud jedna z hodnot conditions neni zadana, tak prohledavani nekonci spatnymi vysledkami,
        ' nevydaji se doc, co by se vydat nemely

        If Not ((mstrA1Inp <> "" And Not blnGet(0)) Or (mstrA2Inp <> "" And Not blnGet(1))) Then
            If blnGet(0) Or blnGet(1) Then

                strSelFrm = strSelFrm & "("

                If blnGet(0) Then strSelFrm = strSelFrm & strCond(0)

                If blnGet(1) Then strSelFrm = strSelFrm & IIf(blnGet(0), " AND ", "") & strCond(1)
                strSelFrm = strSelFrm & ")"

            End If
        End If
        If Not ((mstrB1Inp <> "" And Not blnGet(2)) Or (mstrB2Inp <> "" And Not blnGet(3))) Then
            If blnGet(2) Or blnGet(3) Then

                strSelFrm = strSelFrm & IIf(strSelFrm = "(", "", " OR ") & "("
                If blnGet(2) Then strSelFrm = strSelFrm & strCond(2)

                If blnGet(3) Then strSelFrm = strSelFrm & IIf(blnGet(2), " AND ", "") & strCond(3)
                strSelFrm = strSelFrm & ")"


            End If
        End If
        If strSelFrm = "(" Then
            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 6, 9, 1, False), True)
            Exit Function
        End If
        strSelFrm = strSelFrm & ")"
        strSelFrm = " WHERE xc_del = 0 AND " & strSelFrm
        ' Sorting by pdk descending makes SetKeysForUpdate claim the highest pdk first when
        ' several rows match one document.
        strQuery = strSelect & strFrom & strSelFrm & strWhere & " ORDER BY pdk DESC"
        objReqRows = fTools.Client.GetFxnSqlQryResult(strQuery, "csv-import-update", True)

        If objReqRows Is Nothing Then

            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 7, 1, 1, False) & vbNewLine & ftLang("CblvToolCsvImport", 7, 1, 2, False) & fTools.Client.sError, True)

            Exit Function

        End If

        ' A reply with an error detail counts as a failed query, even though a result element came
        ' back.
        If objReqRows.selectSingleNode("sql-query-result/error[@detail]") IsNot Nothing Then

            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 7, 2, 1, False) & vbNewLine & ftLang("CblvToolCsvImport", 7, 2, 2, False) & objReqRows.selectSingleNode("sql-query-result/error/@detail").text, True)

            Exit Function

        End If
        mobjRowsDoc = objReqRows.ownerDocument
        If mblnOnlyToFile Then

            mobjRowsDoc.documentElement.setAttribute("qry", strQuery)

        End If

        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 7, 3, 1, False), False)

        Return True

    End Function

    ''' <summary>
    ''' Doubles apostrophes and wraps the value in the given quote. An empty quote is replaced by '
    ''' for values that are not numeric. For example, "O'Neil" with ' gives 'O''Neil', "12" with no
    ''' quote gives 12, and "A1" with no quote gives 'A1'.
    ''' </summary>
    Private Function SqlVal(ByVal strVal As String, ByVal strQuote As String) As String

        If strQuote = "" And Not IsNumeric(strVal) Then strQuote = "'"
        Return strQuote & Replace(strVal, "'", "''") & strQuote

    End Function

    ''' <summary>
    ''' Applies SqlVal to each value and joins the results with commas; callers pass only arrays
    ''' with at least one value.
    ''' </summary>
    Private Function SqlList(ByVal strVals() As String, ByVal strQuote As String) As String

        Dim strOut(UBound(strVals)) As String
        For intIdx As Integer = 0 To UBound(strVals)
            strOut(intIdx) = SqlVal(strVals(intIdx), strQuote)
        Next
        Return Join(strOut, ",")

    End Function

    ''' <summary>
    ''' Resolves a pairing id to a database column name and a type ("m" numeric, "d" date or time,
    ''' "t" text). The id argument is rewritten to the bare id, and any "=value" part sets blnInit
    ''' and strInit. Returns False, usually with a message, when the id is empty, unknown or
    ''' unsuitable. Every shown call passes False for blnNotAlertSecndArr.
    ''' </summary>
    Private Function SetColString(ByRef strColName As String, ByRef strXdsId As String, ByRef strColType As String, ByRef blnInit As Boolean, ByRef strInit As String, Optional ByRef blnNotAlertSecndArr As Boolean = False) As Boolean

        Dim FElmnt As MSXML2.IXMLDOMElement
        Dim lngRtab As Long
        Dim strTypeColAux As String
        Dim blnIsNumber As Boolean
        Dim strOtp As String
        Dim strSplit() As String

        strColName = ""
        ' For example, "12345678=ABC" gives the id "12345678" and the fixed value "ABC". Only the
        ' text between the first and second '=' is kept, and it is not trimmed.
        If InStr(1, strXdsId, "=") > 0 Then
            blnInit = True
            strSplit = Split(strXdsId, "=")
            strInit = strSplit(1)
            strXdsId = Trim(strSplit(0))
        End If

        If InStr(1, strXdsId, "-") > 0 Then
            strXdsId = Trim(RpTransfer.rpU.SubstrBefore(strXdsId, "-"))
        End If

        If Trim(strXdsId) = "" Then
            Exit Function
        End If


        FElmnt = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id='" & Trim(strXdsId) & "']")

        If FElmnt Is Nothing Then

            ' An id missing from the fields may still be the document's own type-id, taken from
            ' the structure root's child named by doc-name. It is accepted only when it also
            ' equals one of the four raw pairing inputs, and it then maps to column pdk of type
            ' "m".
            If RpTransfer.rpU.GetChildNdAttr(mobjTypeStruct.DocumentElement, Trim(InpValue("doc-name")), "type-id") = Trim(strXdsId) And (InpValue("pair-to") = Trim(strXdsId) Or InpValue("and-pair-to") = Trim(strXdsId) Or InpValue("or-pair-to") = Trim(strXdsId) Or InpValue("or-and-pair-to") = Trim(strXdsId)) Then
                lngRtab = RpTransfer.rpU.ConvertToLng(Trim(strXdsId))
            Else
                fTools.AddFormInfo(ftLang("CblvToolCsvImport", 7, 4, 1, False) & Trim(strXdsId) & ftLang("CblvToolCsvImport", 7, 4, 2, False) & InpValue("doc-name") & ftLang("CblvToolCsvImport", 7, 4, 3, False), True)

                Exit Function
            End If
        End If

        ' Fields with src-m "f" cannot serve as pairing columns.
        If Not lngRtab > 0 Then
            If RpTransfer.rpU.GetAttribute(FElmnt, "src-m") = "f" Then
                If blnNotAlertSecndArr Then

                    strColName = ""
                Else
                    fTools.AddFormInfo(ftLang("CblvToolCsvImport", 7, 5, 1, False) & Trim(strXdsId) & ftLang("CblvToolCsvImport", 7, 5, 2, False) & InpValue("doc-name") & ".", True)

                End If

                Exit Function
            End If
        End If

        If lngRtab > 0 Then

            strColType = "m"

        Else

            strTypeColAux = RpTransfer.rpU.GetAttribute(FElmnt, "dtw")

            ' numb, curr and bool count as numeric, date and time as dates, and every other dtw as
            ' text.
            blnIsNumber = strTypeColAux = "numb" Or strTypeColAux = "curr" Or strTypeColAux = "bool"

            If blnIsNumber Then

                strColType = "m"

            Else


                If strTypeColAux = "date" Or strTypeColAux = "time" Then

                    strColType = "d"
                Else

                    strColType = "t"

                End If

            End If

        End If

        If lngRtab > 0 Then
            strColName = "pdk"
        Else

            ' The column name joins the short attributes of the element and of each ancestor that
            ' has one, outermost first. For example, a field with short "nm" inside a parent with
            ' short "adr" gives "adr_nm". Any level with rptbl other than "0" is refused.
            Do While FElmnt.getAttributeNode("short") IsNot Nothing

                If FElmnt.getAttribute("rptbl") <> "0" Then
                    If blnNotAlertSecndArr Then
                        strColName = ""
                    Else

                        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 7, 6, 1, False) & Trim(strXdsId) & ftLang("CblvToolCsvImport", 7, 6, 2, False) & InpValue("doc-name") & ftLang("CblvToolCsvImport", 7, 6, 3, False), True)

                    End If

                    Exit Function

                Else
                    strColName = FElmnt.getAttribute("short") & IIf(strColName = "", "", "_") & strColName

                End If

                FElmnt = FElmnt.parentNode
            Loop
        End If

        ' Only the first record-key id becomes mlngPairPdkId, which MakeOneItem then routes to
        ' AddPairValue.
        If mlngPairPdkId = 0 And lngRtab > 0 Then

            mlngPairPdkId = lngRtab

        End If

        Return True

    End Function

    ''' <summary>
    ''' Confirms that a pairing id occurs as a column id or a dialog id by comparing the first eight
    ''' characters, so "12345678-fmt" matches "12345678". An empty id always passes, and a missing
    ''' id is reported and returns False.
    ''' </summary>
    Private Function CheckIdInHead(ByRef strId As String) As Boolean

        Dim FElmnt As MSXML2.IXMLDOMElement
        Dim lngRtab As Long
        Dim strTypeColAux As String
        Dim blnIsNumber As Boolean
        Dim strOtp As String
        Dim intIdx As Short

        strId = Trim(strId)

        If Trim(strId) = "" Then

            Return True

        End If

        If mstrIds IsNot Nothing Then

            For intIdx = 0 To UBound(mstrIds)
                If strId = Left(mstrIds(intIdx), 8) Then

                    Return True

                End If

            Next
        End If

        If mstrDlgIds IsNot Nothing Then

            For intIdx = 0 To UBound(mstrDlgIds)
                If strId = Left(mstrDlgIds(intIdx), 8) Then

                    Return True

                End If

            Next
        End If
        fTools.AddFormInfo(ftLang("CblvToolCsvImport", 7, 7, 1, False) & strId & ftLang("CblvToolCsvImport", 7, 7, 2, False), True)

        Return False

    End Function


    ''' <summary>
    ''' Registers a value for every pairing key whose id equals strId, or else the structure
    ''' element's xds-id, and returns True when at least one key matched. A value equal to the last
    ''' one stored for a key is not appended again: values 5, 5, 7, 5 on consecutive lines store 5,
    ''' 7, 5. With no row element the pair goes to mstrRA; otherwise it is written as a p-id
    ''' attribute on the row.
    ''' </summary>
    Private Function AddPairValue(ByRef objStcElm As MSXML2.IXMLDOMElement, ByRef strValue As String, ByRef objDocElm As MSXML2.IXMLDOMElement, Optional ByRef strId As String = "", Optional ByRef blnFromDialog As Boolean = False) As Boolean


        If Not mblnMatchg Then

            Exit Function

        End If

        If strValue = "" Then

            Exit Function
        End If
        If strId = "" And objStcElm Is Nothing Then

            Exit Function
        End If

        If strId = "" Then
            strId = objStcElm.getAttribute("xds-id")
        End If


        If strId = mstrA1Inp Then

            AddPairValue = True
            If mstrA1Lst <> strValue Then

                RpTransfer.rpU.AddStringToArray(mstrA1, strValue, False, False, False)
                mstrA1Lst = strValue

            End If


        End If

        If strId = mstrA2Inp Then
            AddPairValue = True
            If mstrA2Lst <> strValue Then

                RpTransfer.rpU.AddStringToArray(mstrA2, strValue, False, False, False)

                mstrA2Lst = strValue
            End If


        End If

        If strId = mstrB1Inp Then
            AddPairValue = True
            If mstrB1Lst <> strValue Then

                RpTransfer.rpU.AddStringToArray(mstrB1, strValue, False, False, False)
                mstrB1Lst = strValue

            End If

        End If


        If strId = mstrB2Inp Then
            AddPairValue = True
            If mstrB2Lst <> strValue Then

                RpTransfer.rpU.AddStringToArray(mstrB2, strValue, False, False, False)

                mstrB2Lst = strValue
            End If

        End If


        If AddPairValue Then

            If objDocElm Is Nothing Then
                RpTransfer.rpU.AddStringToArray(mstrRA, strId & ":" & strValue, False, False, False)
                mblnIsRA = True

            Else
                objDocElm.setAttribute("p-" & strId, strValue)
            End If

        End If

    End Function

    ''' <summary>
    ''' Decides whether a converted value counts as a real value. It is False when either the
    ''' converted or the imported value is empty; numb and curr then always count, while other types
    ''' count unless they consist only of spaces.
    ''' </summary>
    Private Function AnyLineMpVal(ByRef strOkValue As String, ByRef objStcElm As MSXML2.IXMLDOMElement, ByRef strImpValue As String) As Boolean

        If strOkValue = "" Or strImpValue = "" Then
            Exit Function
        End If
        Select Case objStcElm.getAttribute("dtw")
            Case "date", "time", "bool"
                If Trim(strOkValue) <> "" Then

                    Return True

                End If

            Case "numb", "curr"
                Return True
            Case Else 'varc, text
                ' Trim is applied to a long text only when it starts with ten spaces, since a text
                ' that starts otherwise cannot be blank.
                If Len(strOkValue) > 20 Then
                    If Left(strOkValue, 10) = "          " Then
                        If Trim(strOkValue) = "" Then
                            Exit Function
                        End If
                    End If
                Else
                    If Trim(strOkValue) = "" Then
                        Exit Function
                    End If
                End If
                Return True

        End Select

    End Function

    ''' <summary>
    ''' Writes a converted value into the document element found by the field's path, and returns
    ''' False when that element is missing. It also sets the changed, i, manual, key and format
    ''' attributes that cleanup, SetKeysForUpdate and the format transform later read. A value that
    ''' does not count and has no format is skipped with True.
    ''' </summary>
    Private Function RecordValue(ByRef objDocElm As MSXML2.IXMLDOMElement, ByRef strOkValue As String, ByRef objStcElm As MSXML2.IXMLDOMElement, ByRef strFormat As String, ByRef strImpValue As String) As Boolean

        Dim objePairElm As MSXML2.IXMLDOMElement
        Dim objePairNd As MSXML2.IXMLDOMNodeList
        Dim objeVBlkElm As MSXML2.IXMLDOMElement
        Dim objeParnElm As MSXML2.IXMLDOMElement
        Dim blnTxtSep As Boolean = False
        Dim blnVB As Boolean = False
        Dim strSrcM As String
        Dim lngDcl As Long = 0
        Dim lngLinCnt As Long = 1
        Dim blnAddPair As Boolean

        If Not AnyLineMpVal(strOkValue, objStcElm, strImpValue) Then
            If strFormat = "" Then

                Return True

            End If
        Else

            mblnAnyLineMpVal = True

        End If

        ' A pairing value is written with changed='false', so it acts only as a key unless
        ' SetKeysForUpdate flips it for an insert.
        If AddPairValue(objStcElm, strOkValue, objDocElm, "", False) Then
            blnAddPair = True
        End If

        strSrcM = objStcElm.getAttribute("src-m")

        Select Case objStcElm.getAttribute("dtw")

            Case "varc", "text"

                lngDcl = RpTransfer.rpU.ConvAttrToLng(objStcElm, "dcl")
                ' Long text in a repeated table is split into dcl-sized parts, each in its own
                ' copy of the element. For example, with dcl 40 a value of 100 characters fills
                ' three elements of 40, 40 and 20 characters. The split needs dcl above 10 and
                ' shorter than the value, and it never applies to pairing values.
                blnVB = RpTransfer.rpU.ConvAttrToLngLng(objStcElm, "rptbl") > 0 And Not blnAddPair And lngDcl < Len(strOkValue) And lngDcl > 10

        End Select


        objeVBlkElm = objDocElm.selectSingleNode("." & fTools.Utils.GetWayAttrib(objStcElm))

        If objeVBlkElm Is Nothing Then
            fTools.AddFormInfo(ftLang("CblvToolCsvImport", 7, 8, 1, False) & fTools.Utils.GetWayAttrib(objStcElm) & ftLang("CblvToolCsvImport", 7, 8, 2, False), False)
            Return False
        End If
        ' The And binds before the Or, so the value is written unless src-m is "f" and
        ' preserve-foreign is on.
        If strSrcM = "f" And Not mblnPresrvFrgn Or strSrcM <> "f" Then
            Select Case strSrcM
                Case "f"
                    ' For src-m "f", the structure's select node with the same sel-no, and the
                    ' specify node with the same spc-no, are looked up from the structure root.
                    ' Their counterparts in the document get fdk or fsk "#1" and change-key
                    ' "true".
                    objeParnElm = objStcElm.selectSingleNode("/*//*[@sel-no=" & objStcElm.getAttribute("sel-no") _
                                                                 & " and (@select-node='select' or @select-node='both')]")


                    objePairElm = objDocElm.selectSingleNode("." & fTools.Utils.GetWayAttrib(objeParnElm))

                    If Not objePairElm Is Nothing Then
                        objePairElm.setAttribute("fdk", "#1")
                        objePairElm.setAttribute("change-key", "true")
                    End If

                    If fTools.Utils.ConvAttrToLng(objStcElm, "spc-no") > 0 Then
                        objeParnElm = objStcElm.selectSingleNode("/*//*[@spc-no=" & objStcElm.getAttribute("spc-no") _
                                                                 & " and (@select-node='specify' or @select-node='both')]")

                        objePairElm = objDocElm.selectSingleNode("." & fTools.Utils.GetWayAttrib(objeParnElm))

                        If Not objePairElm Is Nothing Then
                            objePairElm.setAttribute("fsk", "#1")
                            objePairElm.setAttribute("change-key", "true")
                        End If


                    End If

                ' With set-manual on, src-m "c" fields are marked manual, except pairing values,
                ' which get an empty manual attribute.
                Case "c"
                    If mblnSetManual Then

                        objeVBlkElm.setAttribute("manual", IIf(blnAddPair, "", "true"))

                    End If

            End Select


            ' Restricted fields (acs='r') are collected only on the first line, for the single
            ' prompt in MakeOneLine.
            If Not blnAddPair And mblnFirstLine Then
                If RpTransfer.rpU.GetAttribute(objStcElm, "acs") = "r" Then
                    mstrAcsDndLst = IIf(mstrAcsDndLst = "", "", mstrAcsDndLst & ", ") & RpTransfer.rpU.GetAttribute(objStcElm, "xds-id")
                End If
            End If

            ' za predpokl, ze radkovana data budou pokud mozno pokud mozno uplne posledni
            ' otazka je jeste to xpath i pro texty i pro data zalib, jestli pro variab char no

            Do While lngLinCnt = 1 Or blnVB And Len(strOkValue) > lngDcl * (lngLinCnt - 1)

                ' Every part after the first is written into a deep copy of the element, appended
                ' to the same parent.
                If lngLinCnt > 1 Then objeVBlkElm = objeVBlkElm.parentNode.appendChild(objeVBlkElm.cloneNode(True))


                If blnVB Then
                    objeVBlkElm.text = Mid(strOkValue, lngDcl * (lngLinCnt - 1) + 1, lngDcl)
                Else
                    objeVBlkElm.text = strOkValue
                End If

                objeVBlkElm.setAttribute("changed", IIf(blnAddPair, "false", "true"))

                ' i='y' tells MakeOneItem that this element was already filled in the current row.
                objeVBlkElm.setAttribute("i", "y")
                ' Removing @empty from the element and its ancestors on the first part keeps them
                ' out of the cleanup in ImportOneCsvFile.
                If lngLinCnt = 1 Then
                    For Each objePairElm In objeVBlkElm.selectNodes("ancestor-or-self::*[@empty]")
                        objePairElm.removeAttribute("empty")
                    Next
                End If

                If strFormat <> "" Then
                    ' preprl a tedy uz je natvrdo naformatovano
                    If InStr(mstrBuiltInFmts, "(" & strFormat & ")", CompareMethod.Text) <= 0 Then


                        If InStr(1, strFormat, "(", CompareMethod.Text) > 0 Then
                            objeVBlkElm.setAttribute("format", RpTransfer.rpU.SubstrBefore(strFormat, "("))
                            If Right(strFormat, 1) = ")" Then
                                objeVBlkElm.setAttribute("f-params", RpTransfer.rpU.SubstrBeforeLast(RpTransfer.rpU.SubstrAfter(strFormat, "("), ")"))
                            Else
                                objeVBlkElm.setAttribute("f-params", RpTransfer.rpU.SubstrAfter(strFormat, "("))
                            End If
                        Else
                            objeVBlkElm.setAttribute("format", strFormat)
                        End If

                        objeVBlkElm.setAttribute("imp-val", strImpValue)

                    End If
                End If

                lngLinCnt += 1
            Loop

        End If


        Return True

    End Function

    ''' <summary>
    ''' File-mode counterpart of RecordValue: it writes the converted value into the row's col
    ''' attribute instead of into a document element, and it still registers pairing values and
    ''' restricted fields. It returns True on every path.
    ''' </summary>
    Private Function SetCsvImpValue(ByRef objRowElm As MSXML2.IXMLDOMElement, ByRef strOkValue As String, ByRef objStcElm As MSXML2.IXMLDOMElement, ByRef strFormat As String, ByRef strImpValue As String, ByVal lngCsvColSuffix As Long) As Boolean


        If Not AnyLineMpVal(strOkValue, objStcElm, strImpValue) Then
            If strFormat = "" Then

                Return True

            End If
        Else

            mblnAnyLineMpVal = True

        End If

        If AddPairValue(objStcElm, strOkValue, objRowElm, "", False) Then
            SetCsvImpValue = True
        End If

        If Not SetCsvImpValue And mblnFirstLine Then
            If RpTransfer.rpU.GetAttribute(objStcElm, "acs") = "r" Then
                mstrAcsDndLst = IIf(mstrAcsDndLst = "", "", mstrAcsDndLst & ", ") & RpTransfer.rpU.GetAttribute(objStcElm, "xds-id")
            End If
        End If

        objRowElm.setAttribute("col" & lngCsvColSuffix, strOkValue)

        Return True

    End Function

    ''' <summary>
    ''' Lower-cases the value, removes the text "kč" wherever it occurs, and converts the remainder
    ''' with ConvStrToDbl.
    ''' </summary>
    Private Function ConvStrToDblSpec(ByRef strVal As String) As Double

        Return fTools.Utils.ConvStrToDbl(Replace(LCase(strVal), "kč", ""))

    End Function


    ''' <summary>
    ''' Appends text to x_common/docnote, separated from earlier text by "; ", and marks the note
    ''' changed so the cleanup in ImportOneCsvFile keeps it; empty text is ignored.
    ''' </summary>
    Private Sub AddTextToNote(ByRef objDocElm As MSXML2.IXMLDOMElement, ByRef strText As String)

        Dim str As String

        If strText = "" Then

            Exit Sub

        End If

        str = fTools.Utils.GetChildNdText(objDocElm, "x_common/docnote")

        If str = "" Then

            fTools.Utils.SetChildNdText(objDocElm, "x_common/docnote", strText)

        Else

            fTools.Utils.SetChildNdText(objDocElm, "x_common/docnote", str & "; " & strText)


        End If

        fTools.Utils.SetAttribute(objDocElm.selectSingleNode("x_common/docnote"), "changed", "true")

    End Sub

    ''' <summary>
    ''' Overwrites x_common/label and marks it changed; empty text leaves the label untouched.
    ''' </summary>
    Private Sub SetLabelText(ByRef objDocElm As MSXML2.IXMLDOMElement, ByRef strText As String)

        If strText = "" Then

            Exit Sub

        End If

        fTools.Utils.SetChildNdText(objDocElm, "x_common/label", strText)

        fTools.Utils.SetAttribute(objDocElm.selectSingleNode("x_common/label"), "changed", "true")

    End Sub

    ''' <summary>
    ''' Fills mobjError with a description built from a fixed prefix, the number 2000 when none is
    ''' given, and "unknown" as the procedure when none is given. It also echoes the procedure and
    ''' description to the form.
    ''' </summary>
    Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0)

        With mobjError

            .ClassName = "CblvToolAddAttachs"
            .Description = ftLang("CblvToolCsvImport", 7, 9, 1, False) + strDescr
            .Number = IIf(intNo = 0, 2000, intNo)
            .ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)

            fTools.AddFormInfo(.ProcedureName & ": " & .Description, False)

        End With

    End Sub

    ''' <summary>
    ''' All task inputs are read through here, so each call reads the current value from the task
    ''' data.
    ''' </summary>
    Private Function InpValue(ByRef strName As String) As String

        Return fTools.data.GetTaskInpValue(strName)

    End Function


    ''' <summary>
    ''' Creates the documents and helpers the fields rely on; mobjRowsDoc is later replaced by the
    ''' query result in SelectRowsToUpdate.
    ''' </summary>
    Public Sub New()

        mobjRowsDoc = New MSXML2.DOMDocument60
        mobjReqDoc = New MSXML2.DOMDocument60

        mobjTypeStruct = New CdatTlsXML
        mobjFormsTemp = New CdatTlsXML
        mobjTypeTemp = New CdatTlsXML
        mobjVSaveT = New CdatTlsXML
        mobjError = New CError
        mobjInCsv = New CDatCSV
        mblnEmptyFile = False

    End Sub

End Class
