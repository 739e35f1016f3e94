' Attaches the files of a folder to documents on a server as one tool of a task framework. The
' interface drivers hand control to AddAttachs, which on its first run calls PrepareTask to read
' the task inputs and the document type into the class fields. AddAttachs then groups the folder's
' files by identifier in an in-memory ids document and asks the server for matching records, or
' numbers the files #1, #2 when new documents are made. It uploads each file through MoveOneId,
' sends one save request built by SaveDocs, and deletes the uploaded files with
' RemoveUploadedFiles. Subfolders are handled by recursive calls that skip preparation and reuse
' the fields PrepareTask filled. Errors are gathered in mobjError by MakeError and
' HasTheClientError.
Option Compare Text
Imports VB = Microsoft.VisualBasic
Imports MSXML2

''' <summary>
''' Implements the tool interface. Apart from the drivers that start AddAttachs, most driver members
''' only return True or hand out the error and settings objects.
''' </summary>
Class CblvToolAddAttachs
    Implements _CblvToolCLASS
    'potomek tridy _CblvToolCLASS - nemeni se
    Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
        OpenToolDriver = True
    End Function
    Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
        OpenTaskDriver = True
    End Function
    Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
    End Sub
    ''' <summary>
    ''' When the task runs on its own and its "run-at-start" input is "true", the attachment run
    ''' starts as soon as the task is ready, with no further command from the user.
    ''' </summary>
    Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
        'pokud je samostatna uloha spustena ze startu, pouzije se primo vestavena funkce
        If ftTransfer.fTools.data.RunMode = "single-task" Then
            If ftTransfer.fTools.data.GetTaskInpValue("run-at-start") = "true" Then
                AddAttachs("", False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The main run passes an empty folder so AddAttachs reads the "input-folder" task input, and
    ''' it runs full preparation.
    ''' </summary>
    Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
        RunToolMainDriver = AddAttachs("", False)
    End Function
    ''' <summary>
    ''' Only the "add-attachs" command does any work. A failed run shows mobjError and leaves the
    ''' result False, while every other input returns True untouched.
    ''' </summary>
    Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
        'zpracovani zadosti o panel nebo dialog
        If strInputType = "command" And strInputName = "add-attachs" Then
            If Not AddAttachs("", False) Then
                ftTransfer.fTools.ShowPossibleError(mobjError)
                Exit Function
            End If
        End If
        InputDriver = True
    End Function
    Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
        'pri ukonceni aplikace
        CloseToolDriver = True
    End Function
    Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
        'pri ukonceni tasku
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
    Private ReadOnly Property _CblvToolCLASS_Error_Renamed() As CError Implements _CblvToolCLASS.Error_Renamed
        Get
            _CblvToolCLASS_Error_Renamed = mobjError
        End Get
    End Property
    ''' <summary>
    ''' Exposes the settings document that PrepareTask loads from "tool-settings"; it stays empty
    ''' until PrepareTask has run.
    ''' </summary>
    Public ReadOnly Property Settings() As CdatTlsXML Implements _CblvToolCLASS.Settings
        Get
            Settings = mobjSetts
        End Get
    End Property
    Private ReadOnly Property Uts() As CToolUtilities
        Get
            Uts = ftTransfer.fTools.Utils
        End Get
    End Property
    Public ReadOnly Property Error_Renamed() As CError
        Get
            Error_Renamed = mobjError
        End Get
    End Property
    Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
        GetToolSetting = ""
    End Function
    'vlastni trida

    Private mobjError As New CError
    ''' <summary>
    ''' The fields below are filled by PrepareTask and read by AddAttachs, MoveOneId and SaveDocs.
    ''' Recursive calls for subfolders skip PrepareTask, so they rely on these values staying set
    ''' from the first call.
    ''' </summary>
    Private mobjPblcRootFldNdLst As MSXML2.IXMLDOMNodeList
    Private mobjAllItemsElm As MSXML2.IXMLDOMElement
    ''' <summary>
    ''' Type structure of the chosen document: file-attribs and vals-to-write mark its elements with
    ''' attach="tools", and the column lookup reads its short names.
    ''' </summary>
    Private mobjTrItmShDocStc As New CdatTlsXML
    Private mobjSiteRowElm As MSXML2.IXMLDOMElement
    Private mobjTypeStruct As New CdatTlsXML
    ''' <summary>
    ''' Template for new documents. PrepareTask fills its leaves with computed values or fixed
    ''' values and prunes the unchanged ones; SaveDocs copies the result into the save stylesheet.
    ''' </summary>
    Private mobjTypeNewTmp As New CdatTlsXML
    ''' <summary>
    ''' Name of the server action called after each folder is processed; it is empty when no action
    ''' is configured.
    ''' </summary>
    Private mstrSoapActionName As String
    Private mobjRlDocLst As New CdatTlsXML
    ''' <summary>
    ''' Stylesheet that turns the ids document into the save request. SaveDocs changes it in place
    ''' before every transform.
    ''' </summary>
    Private mobjSaveXsl As New CdatTlsXML
    Private mobjWtbXsl As New CdatTlsXML
    Private mobjSCTXsl As New CdatTlsXML
    Private mobjDrdLst As New CdatTlsXML
    Private mobjSetts As New CdatTlsXML
    ''' <summary>
    ''' True when every file becomes a new document with the ordinal id #n instead of being matched
    ''' to an existing record.
    ''' </summary>
    Private mblnAsNewDocs As Boolean
    ''' <summary>
    ''' True when file identifiers are taken as raw leading characters of the file name rather than
    ''' from the digits in it.
    ''' </summary>
    Private mblnAlfanumId As Boolean
    Private mstrMainBrPdk As String
    Private mstrRoleSfld As String
    ''' <summary>
    ''' Text naming the file being uploaded. MakeError appends it to every error description, so it
    ''' still names the last file touched after MoveOneId has moved on.
    ''' </summary>
    Private mstrFileInfo As String
    ''' <summary>
    ''' Database column the identifiers are matched against. It is empty for new documents.
    ''' </summary>
    Private mstrColName As String
    Private mstrTabName As String
    Private mblnCutId As Boolean
    ''' <summary>
    ''' Running count of uploaded files, shown in progress messages. It is never reset in this
    ''' class, so numbering carries on through subfolders.
    ''' </summary>
    Private mlngFileCnt As Integer
    Private mstrRange As String 'odkazovany typ
    Private mstrDocTp As String 'uzivatelem zadany nazev dokumentu, jehoz struktura je pouzita
    ''' <summary>
    ''' Number of characters taken as the identifier from each file name; files whose identifier
    ''' comes out shorter are skipped unless identifiers are alphanumeric.
    ''' </summary>
    Private mlngIdLen As Integer
    ''' <summary>
    ''' Ordinal counter for new documents, reset to 0 by PrepareTask.
    ''' </summary>
    Private mlngCnt As Integer
    ''' <summary>
    ''' Recursion depth of AddAttachs. It is 0 only in the outermost call, which is the only one
    ''' allowed to close the application.
    ''' </summary>
    Private mintSubLevel As Integer

    ''' <summary>
    ''' Processes one folder and, when subfolders are included, calls itself for each subfolder with
    ''' blnSkipPreparing set to True. The result is False after any error or a failed server action,
    ''' and True when nothing needed doing.
    ''' </summary>
    Public Function AddAttachs(Optional ByRef strFolderPath As String = "", Optional ByRef blnSkipPreparing As Boolean = False) As Boolean
        Dim pobjAllDocs As New CdatTlsXML
        Dim strFileName As String
        Dim fllSubFoldrs() As String
        Dim intFlsCnt As Integer
        Dim strId As String = ""
        Dim lngCnt As Integer
        Dim i As Short
        Dim nodRows As MSXML2.IXMLDOMNodeList
        Dim nodRow, nodId As MSXML2.IXMLDOMElement
        Dim pxmlToUpld As MSXML2.DOMDocument60
        Dim lngErrNo As Integer
        Dim blnSubOk As Boolean

        If strFolderPath = "" Then
            strFolderPath = ftTransfer.fTools.data.GetTaskInpValue("input-folder")
        End If
        ' A missing or empty folder path ends with True and no work, leaving the choice of folder
        ' to the user.
        If Dir(strFolderPath, vbDirectory) = "" Then
            'neni zadana cilova slozka - interakce s uzivatelem
            AddAttachs = True
            Exit Function
        End If

        ' Preparation runs once. Subfolder calls pass True here and reuse the fields set by the
        ' outer call.
        If blnSkipPreparing = False Then
            'pri opakovanem provadeni nakonfigurovaneho tasku se priprava preskakuje
            If Not (ftTransfer.fTools.data.Settings.ActualToolTaskSave) Then
                'z nejakeho duvodu nemohlo byt ulozeno aktualni nastaveni do mxl,
                'zrejme uz probehla jiná instance tohoto tasku
                Exit Function
            End If
            If Not (PrepareTask()) Then
                Exit Function
            End If
        End If

        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 1, 1, 1, False) & ftTransfer.fTools.data.GetTaskInpValue("doc-label"), False)
        ' From here on, any runtime error jumps to the handler at eh, which tries to record the
        ' uploads already done before reporting.
        On Error GoTo eh

        'nacteni seznamu Id uz pridanych souboru
        pobjAllDocs.LoadByXML("task-spec-file", "<?xml version='1.0' encoding='utf-8'?><ids/>", "", "", 0, "ids-list.mxl", False)
        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 1, 2, 1, False), False)
        System.Windows.Forms.Application.DoEvents()

        'priprava celku s identifikatory
        strFileName = Dir(strFolderPath & "\*.*")
        ' Dir without arguments returns the next match of the pattern set here, so nothing else
        ' may call Dir with a pattern inside this loop. MoveOneId does call it, but only after the
        ' loop ends.
        Do While strFileName <> ""
            'pokud jsou id ciselna, vytahnou se cislice, v opacnem
            'pripade cely retezec
            If Not (mblnAlfanumId) And Not (mblnAsNewDocs) Then
                ' Numeric mode keeps the leading mlngIdLen characters of what SelectOnlyDigits
                ' returns for the name. For example, with mlngIdLen 8 a result of "0001234567"
                ' gives the id "00012345".
                strId = VB.Left(RpTransfer.rpU.SelectOnlyDigits(strFileName, False, False, False), mlngIdLen)
            Else
                'aplikuje se kod pro kazdy pripad krome dokumentu typu "new" - to je osetreno dale
                If Not (mblnAsNewDocs) Then
                    strId = VB.Left(strFileName, mlngIdLen)
                End If
            End If
            ' Shortcut files are skipped, ending in ".lnk" or ".link" and compared without case
            ' because of Option Compare Text.
            If VB.Right(strFileName, 4) = ".lnk" Or VB.Right(strFileName, 5) = ".link" Then
                'vynechavaji se soubory odkazu
                GoTo cn
            End If
            ' In new-document mode every file gets its own id element, numbered in the order Dir
            ' returns the files, so the ids are #1, #2 and so on.
            If mblnAsNewDocs Then
                'nove dokumenty nemaji podklad v databazi, id je jen poradove cislo
                mlngCnt = mlngCnt + 1
                lngCnt = lngCnt + 1
                nodId = RpTransfer.rpU.InsertElm(pobjAllDocs.DocumentElement, "id", False, Nothing, "", False)
                nodId.setAttribute("value", "#" & CStr(lngCnt))
                ' The date and time are joined by "T" because the XPath expressions built in
                ' PrepareTask split @date-time at that letter to get the date and the time parts.
                nodId.setAttribute("date-time", Format(FileDateTime(strFolderPath & "\" & strFileName), "yyyy-MM-ddTHH:mm:ss"))
                ' The size is bytes divided by 1000, with a decimal comma changed to a dot for
                ' XPath. For example, 2500 bytes gives "2.5" even where the locale writes "2,5".
                nodId.setAttribute("size-kB", Replace(CStr((FileLen(strFolderPath & "\" & strFileName)) / 1000), ",", "."))
                nodId.setAttribute("f-source", strFolderPath & "\" & strFileName)
                RpTransfer.rpU.InsertElm(nodId, "file", False, Nothing, "", False).text = Replace(strFileName, "?", "")
            Else
                ' And binds tighter than Or here, so a file is taken when its id has exactly
                ' mlngIdLen characters, or when ids are alphanumeric and the name does not end in
                ' "exe".
                If VB.Len(strId) = mlngIdLen Or mblnAlfanumId And VB.Right(strFileName, 3) <> "exe" Then
                    ' Several files with the same identifier share one id element and each becomes
                    ' one file child of it.
                    nodId = pobjAllDocs.SelectSingleNode("/ids/id[@value=" & RpTransfer.rpU.XPathLiteral(strId) & "]")
                    If nodId Is Nothing Then
                        nodId = RpTransfer.rpU.InsertElm(pobjAllDocs.DocumentElement, "id", False, Nothing, "", False)
                        nodId.setAttribute("value", strId)
                    End If
                    RpTransfer.rpU.InsertElm(nodId, "file", False, Nothing, "", False).text = Replace(strFileName, "?", "")
                End If
            End If
cn:
            strFileName = Dir()
        Loop

        'ziskani poctu identifikatoru
        intFlsCnt = pobjAllDocs.DocumentElement.childNodes.length

        If intFlsCnt > 0 Then
            'najit dokumenty s danym identifikatorem a pripojit
            'k nim prislusny soubor
            If Not (mblnAsNewDocs) Then
                ' The make-select stylesheet turns the ids into a query on
                ' mstrTabName.mstrColName; txtId:true() is added for alphanumeric ids. Each
                ' returned row carries the record's id and pdk attributes.
                pxmlToUpld = ftTransfer.fTools.Utils.ApplyTemplate(pobjAllDocs.DocumentElement, "type:tool-temp", "idTable:" & mstrTabName & ";idCol:" & mstrColName & IIf(mblnAlfanumId, ";txtId:true()", ""), False, "", "", 0, "make-select.xsl", False, Nothing)
                nodRows = ftTransfer.fTools.Client.GetXMLFromServer(pxmlToUpld.documentElement, "", False, False, False, Nothing, False, "").selectNodes("/*/sql-query-result/result/row")
                If HasTheClientError(ftTransfer.ftLang("CblvToolAddAttachs", 1, 3, 1, False)) Then
                    Exit Function
                End If
                ' Only identifiers the server found get files uploaded. Files whose id matched no
                ' row get no file-ref, so they are neither saved nor deleted.
                For Each nodRow In nodRows
                    On Error GoTo eh
                    If Not MoveOneId(RpTransfer.rpU.GetAttribute(nodRow, "id"), RpTransfer.rpU.GetAttribute(nodRow, "pdk"), pobjAllDocs, strFolderPath) Then
                        Err.Raise(1, , ftTransfer.ftLang("CblvToolAddAttachs", 1, 4, 1, False) & RpTransfer.rpU.GetAttribute(nodRow, "id") & ftTransfer.ftLang("CblvToolAddAttachs", 1, 4, 2, False))
                    End If
                Next
            Else
                'id je zde #1, #2 atd.
                i = 1
                For Each nodId In pobjAllDocs.DocumentElement.childNodes
                    On Error GoTo eh
                    If Not MoveOneId("#" & CStr(i), "#" & CStr(i), pobjAllDocs, strFolderPath) Then
                        Err.Raise(1, , ftTransfer.ftLang("CblvToolAddAttachs", 1, 5, 1, False) & RpTransfer.rpU.GetAttribute(nodId, "id") & ftTransfer.ftLang("CblvToolAddAttachs", 1, 5, 2, False))
                    End If
                    i = i + 1
                Next
            End If

            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 1, 6, 1, False), False)
            System.Windows.Forms.Application.DoEvents()

            ' Files are deleted only after the save request succeeded, so a failed save leaves the
            ' originals in the folder for another run.
            If Not (SaveDocs(pobjAllDocs)) Then
                Err.Raise(5, , mobjError.Description)
            End If

            If Not RemoveUploadedFiles(pobjAllDocs, strFolderPath) Then
                Err.Raise(5, , mobjError.Description)
            End If

            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 1, 7, 1, False), False)
            System.Windows.Forms.Application.DoEvents()
        End If

        ' Each subfolder call handles its own files, saves its own documents and checks this input
        ' again, so the whole folder tree is walked depth first.
        If InpValue("include-subfs") = "true" Then
            fllSubFoldrs = ftTransfer.fTools.Utils.MakeFolderContList(strFolderPath, True, "")
            For i = 0 To UBound(fllSubFoldrs)
                mintSubLevel = mintSubLevel + 1
                blnSubOk = AddAttachs(strFolderPath & "\" & fllSubFoldrs(i), True)
                mintSubLevel = mintSubLevel - 1
                If Not blnSubOk Then
                    ' Error number 6 tells the handler below that the failure came from a
                    ' subfolder, which has already handled its own documents, so they are not
                    ' saved a second time here.
                    Err.Raise(6, , mobjError.Description & vbCrLf)
                End If
            Next
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 1, 8, 1, False) & RpTransfer.rpU.SubstrAfterLast(strFolderPath, "\") & ftTransfer.ftLang("CblvToolAddAttachs", 1, 8, 2, False), False)
        End If

        ' When a server action is configured, its result becomes the return value of this call. It
        ' runs once per folder level, including each subfolder.
        If mstrSoapActionName <> "" Then
            AddAttachs = ftTransfer.fTools.Client.CallSoapAction(mstrSoapActionName, "table", "", True, False)
            If Not (AddAttachs) Then
                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 1, 9, 1, False), True)
            End If
        Else
            AddAttachs = True
        End If

        ' End stops the whole application, after a 400 ms pause that lets the closing message be
        ' seen. Nested calls never reach it because mintSubLevel is above 0 there.
        If InpValue("close-on-end") = "true" And mintSubLevel = 0 Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 2, 1, 1, False), False)
            RpTransfer.rpU.WaitFor(400)
            End
        Else
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 2, 2, 1, False), False)
        End If
        Exit Function
' The handler leaves the result False. When some ids already carry a pdk, meaning files were
' uploaded, it still sends the save request so those uploads are recorded in the documents.
eh:
        MakeError(Err.Description & vbCrLf & ftTransfer.ftLang("CblvToolAddAttachs", 2, 3, 1, False) & strFolderPath, "AddAttachs", 10)
        ftTransfer.fTools.AddFormInfo("Při přesunu vznikla chyba:" & mobjError.Description, False)
        lngErrNo = Err.Number
        On Error GoTo 0
        If pobjAllDocs.SelectNodes("/ids/id[@pdk]").length > 0 And lngErrNo <> 6 Then
            If Not (SaveDocs(pobjAllDocs)) Then
                MakeError(mobjError.Description & vbCrLf & ftTransfer.ftLang("CblvToolAddAttachs", 2, 4, 1, False) & vbCrLf & mstrFileInfo, "AddAttachs", 20)
                ' The "saved" attribute is set only by a successful SaveDocs. Without it, the ids
                ' document is also written to a local file so that the uploaded references are not
                ' lost.
                If RpTransfer.rpU.GetAttribute(pobjAllDocs.DocumentElement, "saved") <> "true" Then
                    pobjAllDocs.Save("", "", "", 0, "", False, False)
                End If
            Else
                mobjError.Description = mobjError.Description & vbCrLf & ftTransfer.ftLang("CblvToolAddAttachs", 2, 5, 1, False)
            End If
        Else
            mobjError.Description = mobjError.Description & vbCrLf & ftTransfer.ftLang("CblvToolAddAttachs", 2, 6, 1, False)
        End If
        ftTransfer.fTools.AddFormInfo(mobjError.Description, False)
    End Function
    ''' <summary>
    ''' Reads and checks every task input and loads the type structure, the new-document template
    ''' and the save stylesheet into fields. Every refusal shows a message and leaves the result
    ''' False; only the last line sets True.
    ''' </summary>
    Private Function PrepareTask() As Boolean
        'priprava typu dokumentů - nejdrive se nactou S-foldery a dtw
        Dim strDateAttr As String = ""
        Dim strTimeAttr As String = ""
        Dim strSizeAttr As String = ""
        Dim strIdAttr As String = ""
        Dim blnChanged As Boolean
        Dim nodsTyp As MSXML2.IXMLDOMNodeList
        Dim nodNewTp As MSXML2.IXMLDOMElement
        Dim nodRem As MSXML2.IXMLDOMElement
        Dim nodTyp As MSXML2.IXMLDOMElement
        Dim blnHasColmn As Boolean
        Dim strRange As String
        Dim strVal As String
        Dim i As Short

        If Not mobjSetts.Load("tool-settings", "", "", 0, "", False) Then
            mobjError.AdoptContent(mobjSetts.Error_Renamed)
            Exit Function
        End If
        If Not ftTransfer.fTools.ServerLogin() Then Exit Function

        ' Without the import right on the server the task cannot proceed.
        If Not (ftTransfer.fTools.Client.UserRImport) Then
            'je nutno ziskat pravo import
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolCsvImport", 4, 10, 1, False), True)
            Exit Function
        End If

        mblnAsNewDocs = RpTransfer.rpU.ConvStrToBln(InpValue("as-new-docs"))
        mstrDocTp = VB.Trim(InpValue("doc-name"))
        ' The type structure comes from the user's role folder and is named by the "doc-name"
        ' input; a failed load stops preparation.
        If Not mobjTypeStruct.Load("doc-structure", ftTransfer.fTools.Client.UserRoleSFolder, mstrDocTp, 0, "", True) Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 2, 7, 1, False) & mstrDocTp & ftTransfer.ftLang("CblvToolAddAttachs", 2, 7, 2, False), True)
            Exit Function
        End If
        ftTransfer.fTools.Utils.FilDocStrcWay(CType(mobjTypeStruct.DocumentElement.firstChild, MSXML2.IXMLDOMElement), "")
        If mblnAsNewDocs Then
            If Not mobjTypeNewTmp.Load("doc-new", ftTransfer.fTools.Client.UserRoleSFolder, mstrDocTp, 0, "", True) Then
                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 2, 8, 1, False) & mstrDocTp & ftTransfer.ftLang("CblvToolAddAttachs", 2, 8, 2, False), True)
                Exit Function
            End If
        End If

        ' A type that carries a v-of attribute is refused with a message that names the value of
        ' that attribute.
        strRange = RpTransfer.rpU.GetChildNdAttr(mobjTypeStruct.DocumentElement, mstrDocTp, "v-of")
        If strRange <> "" Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 2, 9, 1, False) & mstrDocTp & ftTransfer.ftLang("CblvToolAddAttachs", 2, 9, 2, False) & strRange & ".", True)
            Exit Function
        End If
        ' Only a type that names a database table (db-tab) can be matched to records or saved.
        mstrTabName = RpTransfer.rpU.GetChildNdAttr(mobjTypeStruct.DocumentElement, mstrDocTp, "db-tab")
        If mstrTabName = "" Then
            'nejedna se o tridotyp ale o druhovy typ
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 3, 1, 1, False) & mstrDocTp & ftTransfer.ftLang("CblvToolAddAttachs", 3, 1, 2, False), True)
            Exit Function
        End If
        ' Single quotes are stripped from the action name before it is placed in the quoted SQL
        ' literal below.
        mstrSoapActionName = VB.Replace(VB.Trim(InpValue("soap-action")), "'", "")
        If mstrSoapActionName <> "" Then
            Dim nodDsc As MSXML2.IXMLDOMElement
            nodDsc = ftTransfer.fTools.Client.GetFxnSqlQryResult("SELECT pdk FROM dbo.xactrgs-!- WHERE head_name = '" & mstrSoapActionName & "' AND mtch_envsrv = 1 AND mtch_envtbl = 1 AND xc_arch = 0 AND xc_del = 0",
                                                "soap-register", True)
            If (nodDsc Is Nothing) Then
                'nastala chyba a je treba ji oznamit
                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 3, 2, 1, False) & ftTransfer.fTools.Client.sError, True)
                Exit Function
            End If
            ' The query must return at least one row, meaning the action is registered and not
            ' archived or deleted.
            If nodDsc.selectSingleNode("//row") Is Nothing Then
                'soap funkce nenalezena
                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 3, 3, 1, False) & mstrSoapActionName & ftTransfer.ftLang("CblvToolAddAttachs", 3, 3, 2, False), True)
                Exit Function
            End If
        End If

        Dim strAttribs() As String
        Dim strInpVal As String
        Dim elmAtr As MSXML2.IXMLDOMElement
        Dim strAttrXp As String
        ' "file-attribs" lists the xds-ids of fields to fill from file properties, separated by
        ' commas or semicolons. For example, "10000001;10000002".
        strInpVal = VB.Trim(InpValue("file-attribs"))
        If strInpVal <> "" Then
            strInpVal = VB.Replace(strInpVal, ",", ";")
            strAttribs = VB.Split(strInpVal, ";")
            For i = 0 To UBound(strAttribs)
                'ziskame xpath prislusneho atributu v typove strukture
                elmAtr = mobjTypeStruct.SelectSingleNode("/document-set/" & mstrDocTp & "//*[@type='e' and @xds-id='" & strAttribs(i) & "' and (@acs='e' or @acs='s')]")
                If elmAtr Is Nothing Then
                    ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 3, 4, 1, False) & mstrDocTp & ftTransfer.ftLang("CblvToolAddAttachs", 3, 4, 2, False) & strAttribs(i) & ftTransfer.ftLang("CblvToolAddAttachs", 3, 4, 3, False), True)
                    Exit Function
                End If
                ' Marking the element lets the vals-to-write loop below refuse the same field a
                ' second time.
                elmAtr.setAttribute("attach", "tools")
                'podle druhu atributu se urci vkladana hodnota
                Select Case RpTransfer.rpU.GetAttribute(elmAtr, "dtw")
                    Case "text", "char", "varc"
                        'stačí pouze ID
                        If strIdAttr <> "" Then
                            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 3, 5, 1, False) & strAttribs(i) & ftTransfer.ftLang("CblvToolAddAttachs", 3, 5, 2, False), True)
                            Exit Function
                        End If
                        strIdAttr = strAttribs(i)
                        strAttrXp = "@f-source"
                    Case "date"
                        'pouze datum
                        If strDateAttr <> "" Then
                            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 3, 6, 1, False) & strAttribs(i) & ftTransfer.ftLang("CblvToolAddAttachs", 3, 6, 2, False), True)
                            Exit Function
                        End If
                        strDateAttr = strAttribs(i)
                        strAttrXp = "substring-before(@date-time,'T')"
                    Case "time"
                        'pouze time
                        If strTimeAttr <> "" Then
                            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 3, 7, 1, False) & strAttribs(i) & ftTransfer.ftLang("CblvToolAddAttachs", 3, 7, 2, False), True)
                            Exit Function
                        End If
                        strTimeAttr = strAttribs(i)
                        strAttrXp = "substring-after(@date-time,'T')"
                    Case "numb", "curr"
                        If strSizeAttr <> "" Then
                            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 3, 8, 1, False) & strAttribs(i) & ftTransfer.ftLang("CblvToolAddAttachs", 3, 8, 2, False), True)
                            Exit Function
                        End If
                        strSizeAttr = strAttribs(i)
                        'pokud je zadana hodnota dsl = 0, pak se vklada celociselna hodnota
                        If RpTransfer.rpU.GetAttribute(elmAtr, "dsl") = "0" Then
                            strAttrXp = "round(@size-kB)"
                        Else
                            'jinak se vklada cislo s dsl desetinnymi misty
                            strVal = RpTransfer.rpU.RepeatString("0", RpTransfer.rpU.ConvAttrToInt(elmAtr, "dsl"))
                            strAttrXp = "round(@size-kB * 1" & strVal & ") div 1" & strVal & ""
                        End If
                    Case Else
                        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 3, 9, 1, False) & strAttribs(i) & ftTransfer.ftLang("CblvToolAddAttachs", 3, 9, 2, False), True)
                        Exit Function
                End Select

                'najdeme prislusny prvek z typu novych dokumentu
                nodNewTp = mobjTypeNewTmp.SelectSingleNode("/document-set/" & mstrDocTp & ftTransfer.fTools.Utils.GetWayAttrib(elmAtr) & "[not(*)]")
                If nodNewTp Is Nothing Then
                    ftTransfer.fTools.AddFormInfo("Podle odkazu " & ftTransfer.fTools.Utils.GetWayAttrib(elmAtr) & " nebyl pro prvek '" & elmAtr.getAttribute("lbl") & " (id: " & elmAtr.getAttribute("xds-id") & " nalezen odpovídající segment v šabloně nového dokumentu typu " & mstrDocTp, True)
                    Exit Function
                End If
                'nahrazka prvku za vypocteny
                nodNewTp.text = ""
                nodNewTp.setAttribute("changed", "true")
                RpTransfer.rpU.InsertXSLValueOf(nodNewTp, strAttrXp, False)
                blnChanged = True 'oznacime ze nastala zmena
            Next i
        End If

        'syntaxe je: <xdsId> = <hodnota na zapis> | ...
        strInpVal = InpValue("vals-to-write")
        If strInpVal <> "" Then
            'jsou zadany nejake hodnoty k zapisu - projdeme
            strAttribs = VB.Split(strInpVal, "|")
            For i = 0 To UBound(strAttribs)
                nodTyp = mobjTypeStruct.SelectSingleNode("/document-set/" & mstrDocTp & "//*[@type='e' and @xds-id='" & VB.Trim(RpTransfer.rpU.SubstrBefore(strAttribs(i), "=")) & "' and (@acs='e' or @acs='s') and @way]")
                If nodTyp Is Nothing Then
                    ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 4, 1, 1, False) & mstrDocTp & ftTransfer.ftLang("CblvToolAddAttachs", 4, 1, 2, False) & VB.Trim(RpTransfer.rpU.SubstrBefore(strAttribs(i), "=")) & ftTransfer.ftLang("CblvToolAddAttachs", 4, 1, 3, False), True)
                    Exit Function
                End If
                If RpTransfer.rpU.GetAttribute(nodTyp, "attach") = "tools" Then
                    'jiz je pouzito
                    ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 4, 2, 1, False) & nodTyp.getAttribute("lbl") & " (id: " & nodTyp.getAttribute("xds-id") & ftTransfer.ftLang("CblvToolAddAttachs", 4, 2, 2, False), True)
                    Exit Function
                End If
                nodTyp.setAttribute("attach", "tools")
                If mblnAsNewDocs Then
                    'kopie odpovidajiciho segmentu do sablony novych dokumentu
                    nodNewTp = mobjTypeNewTmp.SelectSingleNode("/document-set/" & mstrDocTp & ftTransfer.fTools.Utils.GetWayAttrib(nodTyp))
                    If nodNewTp Is Nothing Then
                        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 4, 3, 1, False) & ftTransfer.fTools.Utils.GetWayAttrib(nodTyp) & ftTransfer.ftLang("CblvToolAddAttachs", 4, 3, 2, False) & nodTyp.getAttribute("lbl") & " (id: " & nodTyp.getAttribute("xds-id") & ftTransfer.ftLang("CblvToolAddAttachs", 4, 3, 3, False) & mstrDocTp, True)
                        Exit Function
                    End If
                    'doplneni obsahu segmentu
                    strVal = RpTransfer.rpU.SubstrAfter(strAttribs(i), "=")
                    ' A value in braces is accepted only as "{dialog}", which asks the user for
                    ' the value now. Cancelling the dialog stops preparation.
                    If VB.Left(VB.Trim(strVal), 1) = "{" Then
                        If VB.Trim(strVal) <> "{dialog}" Then
                            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 4, 4, 1, False), True)
                            Exit Function
                        Else
                            'je pozadovan dialog pro doplneni doposud nevyplnene hodnoty
                            If Not (ftTransfer.fTools.Utils.AskValue(RpTransfer.rpU.GetAttribute(nodTyp, "dtw"), RpTransfer.rpU.GetAttribute(nodTyp, "lbl"), strVal, False, RpTransfer.rpU.GetAttribute(nodTyp, "init"))) Then
                                'uzivatel stornoval akci
                                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 4, 5, 1, False), True)
                                Exit Function
                            End If
                        End If
                    End If
                    nodNewTp.setAttribute("changed", "true")
                    ' GetOkValue turns the given text into the value stored in the template leaf,
                    ' judged against the field's type element.
                    nodNewTp.text = ftTransfer.fTools.Utils.GetOkValue(strVal, nodTyp, "", "", "", False)
                End If
                blnChanged = True
            Next i
        End If

        ' Filling fields from file properties or fixed values is allowed only when new documents
        ' are created; for existing records any such setting is refused.
        If blnChanged And Not (mblnAsNewDocs) Then
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 4, 6, 1, False), True)
            Exit Function
        ElseIf blnChanged Then
            'odstrani se prvky bez zmeny
            For Each nodRem In mobjTypeNewTmp.SelectNodes("/*/" & mstrDocTp & "//*[not(*) and not(@changed[.='true']) and local-name()!='value-of']")
                nodRem.parentNode.removeChild(nodRem)
            Next
            ' Second pass: removing leaves in the first pass can leave their parents without
            ' children, and this pass removes those too.
            For Each nodRem In mobjTypeNewTmp.SelectNodes("/*/" & mstrDocTp & "//*[not(*) and not(@changed[.='true']) and local-name()!='value-of']")
                nodRem.parentNode.removeChild(nodRem)
            Next
        End If

        If Not mblnAsNewDocs Then
            'pokud je zadan sloupec, pak overeni zda je to spravne cislo
            Dim nodAttr As MSXML2.IXMLDOMElement
            mstrColName = InpValue("column")
            ' An 8-digit "column" value is read as an xds-id and replaced by the column name;
            ' anything else is used as the column name itself.
            If VB.Trim(mstrColName) = RpTransfer.rpU.SelectOnlyDigits(mstrColName, False, False, False) And Len(VB.Trim(mstrColName)) = 8 Then
                'je zadano xds-id atributu, ziska se jmeno sloupce
                nodAttr = mobjTypeStruct.SelectSingleNode("//*[@type='e' and @xds-id='" & VB.Trim(mstrColName) & "']")
                If Not (nodAttr Is Nothing) Then
                    '- vyhledame short-name v typu
                    mstrColName = RpTransfer.rpU.GetAttribute(nodAttr, "short")
                    If RpTransfer.rpU.GetAttribute(nodAttr, "rptbl") <> "0" Then blnHasColmn = True

                    '- zohlednime pripadnou hierarchii
                    nodsTyp = nodAttr.selectNodes("ancestor::*[@type='a']")
                    For i = nodsTyp.length - 1 To 0 Step -1
                        mstrColName = RpTransfer.rpU.GetAttribute(CType(nodsTyp(i), MSXML2.IXMLDOMElement), "short") & "_" & mstrColName
                        If RpTransfer.rpU.GetAttribute(CType(nodsTyp(i), MSXML2.IXMLDOMElement), "rptbl") <> "0" Then blnHasColmn = True
                    Next
                    ' A field under any element whose rptbl is not "0" cannot serve as the match
                    ' column, so preparation stops.
                    If blnHasColmn Then
                        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 4, 7, 1, False), True)
                        Exit Function
                    End If
                Else
                    ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 4, 8, 1, False) & mstrDocTp & ftTransfer.ftLang("CblvToolAddAttachs", 4, 8, 2, False) & mstrColName & ftTransfer.ftLang("CblvToolAddAttachs", 4, 8, 3, False), True)
                    Exit Function
                End If
            Else
                mstrColName = VB.Trim(mstrColName)
            End If
        Else
            mstrColName = ""
        End If

        ' A fresh stylesheet object is created because SaveDocs changes the loaded one in place.
        mobjSaveXsl = New CdatTlsXML

        'otevre se xsl pro ulozeni
        If Not mobjSaveXsl.Load("tool-temp", "", "", 0, "make-save.xsl", False) Then
            mobjError.AdoptContent(mobjSaveXsl.Error_Renamed)
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 4, 9, 1, False) & mobjError.Description, True)
            Exit Function
        End If

        mblnCutId = RpTransfer.rpU.ConvStrToBln(InpValue("cut-id-for-name"))
        mblnAlfanumId = RpTransfer.rpU.ConvStrToBln(InpValue("alfanumeric-id"))
        mlngIdLen = RpTransfer.rpU.ConvStrToLng(InpValue("id-length"))

        mlngCnt = 0 'slouzi pro ocislovani #1, #2 atd pri novych dokumentech
        PrepareTask = True
    End Function

    ''' <summary>
    ''' Uploads every file listed under the id element whose value equals strId, and records the
    ''' server's reference on each file element and strPdk on the id element. Files missing from the
    ''' folder are reported and skipped.
    ''' </summary>
    Private Function MoveOneId(ByRef strId As String, ByRef strPdk As String, ByRef objIDsDoc As CdatTlsXML, ByRef strSrcFolder As String) As Boolean
        Dim nodsFile As MSXML2.IXMLDOMNodeList
        Dim nodFile As MSXML2.IXMLDOMElement
        Dim strFNmStt As String
        Dim strFNmExt As String
        Dim fatFile As FileAttribute
        Dim bytFileSign As Byte
        Dim strFNmNew As String
        Dim i2 As Short
        Dim strUplResult As String

        'zpracovani prvku id
        nodsFile = objIDsDoc.SelectNodes("/ids/id[@value='" & strId & "']/file")
        For Each nodFile In nodsFile
            If InStr(1, nodFile.text, ".") > 0 Then
                'vypocteni pripony
                strFNmExt = VB.Split(nodFile.text, ".")(UBound(VB.Split(nodFile.text, ".")))
                '   -bez diakritiky
                strFNmExt = ftTransfer.fTools.Utils.RemoveDiacritic(strFNmExt)
                nodFile.setAttribute("ext", strFNmExt)
                '   -vypocteni jmena bez pripony
                strFNmStt = VB.Left(nodFile.text, Len(nodFile.text) - Len(strFNmExt) - 1)
                '   -bez diakritiky
                strFNmStt = ftTransfer.fTools.Utils.RemoveDiacritic(strFNmStt)
            Else
                '   -bez diakritiky
                strFNmStt = ftTransfer.fTools.Utils.RemoveDiacritic((nodFile.text))
                strFNmExt = "x"
            End If
            'omezeni delky jmena a pripony
            If Len(strFNmStt) > 240 Then strFNmStt = VB.Left(strFNmStt, 240)
            If Len(strFNmExt) > 4 Then strFNmExt = VB.Left(strFNmExt, 4)
            strFNmNew = strFNmStt & "." & strFNmExt
            If Dir(strSrcFolder & "\" & nodFile.text) <> "" Then
                mstrFileInfo = ftTransfer.ftLang("CblvToolAddAttachs", 5, 3, 1, False) & strSrcFolder & "\" & nodFile.text
                fatFile = GetAttr(strSrcFolder & "\" & nodFile.text)
                ' CByte fails for values above 255, so the read-only bit (value 1) is cleared only
                ' when the attributes fit in a byte.
                If Not fatFile > 255 Then
                    'pokud je nastaven atribut pouze pro cteni, zrusi se
                    bytFileSign = CByte(GetAttr(strSrcFolder & "\" & nodFile.text))
                    If bytFileSign And 1 Then SetAttr(strSrcFolder & "\" & nodFile.text, bytFileSign - 1)
                End If
                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 5, 4, 1, False) & strSrcFolder & "\" & nodFile.text & ftTransfer.ftLang("CblvToolAddAttachs", 5, 4, 2, False) & strFNmNew & " (pdk: " & strPdk & "; ID: " & strId & ").", False)
                strUplResult = RpTransfer.rpU.UploadAttachByHttp(strSrcFolder, nodFile.text)
                mlngFileCnt = mlngFileCnt + 1
                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 5, 5, 1, False) & CStr(mlngFileCnt) & ftTransfer.ftLang("CblvToolAddAttachs", 5, 5, 2, False), False)
                ' Setting pdk on the id element is what the error handler in AddAttachs checks to
                ' see whether anything was uploaded.
                Call RpTransfer.rpU.SetAttribute(CType(nodFile.parentNode, MSXML2.IXMLDOMElement), "pdk", strPdk, "")
                ' The file-ref attribute marks the file as uploaded; both SaveDocs and
                ' RemoveUploadedFiles select files only by this attribute.
                nodFile.setAttribute("file-ref", strUplResult)
                nodFile.setAttribute("index", CStr(i2))
            Else
                ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 5, 6, 1, False) & strSrcFolder & "\" & nodFile.text & ftTransfer.ftLang("CblvToolAddAttachs", 5, 6, 2, False), False)
            End If
        Next
        System.Windows.Forms.Application.DoEvents()
        MoveOneId = True
    End Function
    ''' <summary>
    ''' Builds one save request from all uploaded files by transforming the ids document with the
    ''' save stylesheet, then sends it to the server. With no uploaded files it returns True at
    ''' once; failures leave local copies named with a date and time stamp.
    ''' </summary>
    Private Function SaveDocs(ByRef objIDsDoc As CdatTlsXML) As Boolean
        Dim nodChNew As MSXML2.IXMLDOMElement
        Dim nodChTmp As MSXML2.IXMLDOMElement
        Dim pxml4req As MSXML2.DOMDocument60
        Dim nodChCm As MSXML2.IXMLDOMElement
        Dim txtCatalogs As String
        Dim nodDat As MSXML2.IXMLDOMNode
        Dim strDedicTemp As String = ""

        ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 5, 7, 1, False) & objIDsDoc.SelectNodes("/ids/id/file[@file-ref]").length, False)

        ' The call-template is switched so that new documents use the specialContent template and
        ' existing records use commonContent.
        If objIDsDoc.SelectNodes("/ids/id/file[@file-ref]").length > 0 Then
            'prepnuti templatu na specialContent nebo commonContent
            Call RpTransfer.rpU.SetChildNdAttr(mobjSaveXsl.DocumentElement, "*[local-name()='template' and @match='/ids']/request/save-document/*[local-name()='for-each']/*[local-name()='call-template']", "name", IIf(mblnAsNewDocs, "specialContent", "commonContent"), False)

            If mblnAsNewDocs Then
                nodChCm = mobjSaveXsl.SelectSingleNode("/*/*[local-name()='template' and @name='specialContent']")
                If nodChCm Is Nothing Then
                    ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 5, 8, 1, False), True)
                    GoTo eh2
                Else
                    'vyprazdneni templatu
                    Do While Not (nodChCm.firstChild Is Nothing)
                        nodChCm.removeChild(nodChCm.firstChild)
                    Loop
                    'vlozeni sablony noveho dokumentu
                    nodChNew = nodChCm.appendChild(mobjTypeNewTmp.SelectSingleNode("/*/" & mstrDocTp).cloneNode(True))
                    ' The braces form an XSLT attribute value template, so each new document's key
                    ' is filled with the pdk of the id being transformed.
                    nodChNew.setAttribute("dkey", "{@pdk}")
                    nodChCm = nodChNew.selectSingleNode("x_common")
                    If nodChCm Is Nothing Then nodChCm = RpTransfer.rpU.InsertElm(nodChNew, "x_common", False, Nothing, "", False)
                    ' The makeFiles call sits in the x_common child, which is created when the
                    ' template has none.
                    RpTransfer.rpU.InsertXSLCallTemplate(nodChCm, "makeFiles", "", "", "", "", False, False, False)
                End If
            End If

            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 5, 9, 1, False), False)

            ' The parameter string passes the document name, the insert marks, the comment and,
            ' when cut-id-for-name is on, the id length; otherwise cutIdNm is 0.
            txtCatalogs = "docName:" & mstrDocTp & ";urlPrfx:;constNm:;insMark:" & InpValue("insert-marks") & ";cutIdNm:" & IIf(mblnCutId, CStr(mlngIdLen), "0") & ";comment:" & InpValue("comment")
            pxml4req = ftTransfer.fTools.Utils.ApplyTemplate(objIDsDoc.DocumentElement, "", txtCatalogs, False, "", "", 0, "", False, mobjSaveXsl.DOM)
            ' When the transform fails, the ids document is saved to a datadoc file, the path is
            ' added to the error, and the result is False.
            If ftTransfer.fTools.Utils.Error_Renamed.Number <> 0 Then
                strDedicTemp = Format(Today, "yyyyMMdd") & "_" & Format(TimeOfDay, "hh-mm-ss")
                RpTransfer.rpU.SaveDOM((objIDsDoc.DOM), (ftTransfer.fTools.data.Settings.ActualToolTaskFolder & "\datadoc-" & strDedicTemp & ".mxl"), False)
                mobjError.AdoptContent(ftTransfer.fTools.Utils.Error_Renamed)
                mobjError.Description = mobjError.Description & vbCrLf & ftTransfer.ftLang("CblvToolAddAttachs", 6, 1, 1, False) & ftTransfer.fTools.data.Settings.ActualToolTaskFolder & "\datadoc-" & strDedicTemp & ".mxl"
                GoTo eh2
            End If
            System.Windows.Forms.Application.DoEvents()
            nodDat = ftTransfer.fTools.Client.GetXMLFromServer(pxml4req.documentElement, ftTransfer.fTools.data.Settings.ActualToolTaskFolder & "\not-saved.mxl", False, False, False, Nothing, False, "")
            If HasTheClientError(ftTransfer.ftLang("CblvToolAddAttachs", 6, 2, 1, False)) Then GoTo eh3
            If nodDat Is Nothing Then GoTo eh3
            ' Any response text containing "err" counts as a failure, as do a client error and a
            ' missing response.
            If InStr(1, nodDat.xml, "err") > 0 Then GoTo eh3
            'hodnota zda uz data byla jednou odeslana
            objIDsDoc.DocumentElement.setAttribute("saved", "true")
            ftTransfer.fTools.AddFormInfo(ftTransfer.ftLang("CblvToolAddAttachs", 6, 3, 1, False) & vbCrLf & nodDat.xml, False)
        End If
        SaveDocs = True
        Exit Function
' Both the ids and the request are saved under the same stamp, so the two files can be matched and
' the request sent again.
eh3:
        If strDedicTemp = "" Then strDedicTemp = Format(Today, "yyyyMMdd") & "_" & Format(TimeOfDay, "hh-mm-ss")
        'ulozeni identifikatoru
        RpTransfer.rpU.SaveDOM((objIDsDoc.DOM), (ftTransfer.fTools.data.Settings.ActualToolTaskFolder & "\datadoc-" & strDedicTemp & ".mxl"), False)
        'ulozeni requestu
        RpTransfer.rpU.SaveDOM(pxml4req, (ftTransfer.fTools.data.Settings.ActualToolTaskFolder & "\request-" & strDedicTemp & ".mxl"), False)
        strDedicTemp = ftTransfer.ftLang("CblvToolAddAttachs", 6, 4, 1, False) & ftTransfer.ftLang("CblvToolAddAttachs", 6, 4, 2, False) & ftTransfer.ftLang("CblvToolAddAttachs", 6, 4, 3, False) & strDedicTemp & ftTransfer.ftLang("CblvToolAddAttachs", 6, 5, 1, False)
        ftTransfer.fTools.AddFormInfo(strDedicTemp, False)
        If Not (nodDat Is Nothing) Then ftTransfer.fTools.AddFormInfo(vbCrLf & nodDat.xml, False)
        MakeError(strDedicTemp, "SaveDocs", 30)
        SaveDocs = False
        Exit Function
eh2:
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes only the files that carry a file-ref, meaning they were uploaded. The first failed
    ''' deletion stops the loop and returns False, and files already deleted stay deleted.
    ''' </summary>
    Private Function RemoveUploadedFiles(ByRef objIDsDoc As CdatTlsXML, ByRef strFolderPath As String) As Boolean
        'odstraneni souboru, ktere byly nahrany
        Dim nodsFile As MSXML2.IXMLDOMNodeList
        Dim nodFile As MSXML2.IXMLDOMElement
        RemoveUploadedFiles = False

        nodsFile = objIDsDoc.SelectNodes("/ids/id/file[@file-ref]")
        For Each nodFile In nodsFile
            Try
                RpTransfer.rpU.RemoveFile(strFolderPath & "\" & nodFile.text)
            Catch exh As Exception
                MakeError(exh.Message & vbCrLf & strFolderPath & "\" & nodFile.text, "RemoveUploadedFiles")
                GoTo eh
            End Try
        Next
        RemoveUploadedFiles = True
eh:
    End Function

    ''' <summary>
    ''' Returns True and fills mobjError with number 1000 only when the client holds an error text.
    ''' Otherwise it returns False and leaves mobjError as it is.
    ''' </summary>
    Private Function HasTheClientError(Optional ByRef strDescr As String = "") As Boolean
        'hlaseni chyby klienta
        If ftTransfer.fTools.Client.sError = "" Then Exit Function
        With mobjError
            .ClassName = "CblvToolAddAttachs"
            .Description = strDescr & IIf(strDescr = "", "", vbCrLf) & ftTransfer.ftLang("CblvToolAddAttachs", 6, 6, 1, False) & ftTransfer.fTools.Client.sError
            .Number = 1000
            .ProcedureName = "unknown"
        End With
        HasTheClientError = True
    End Function
    ''' <summary>
    ''' Overwrites mobjError, using 2000 when no number is given and "unknown" when no procedure is
    ''' named, appends mstrFileInfo, and shows the error on the form.
    ''' </summary>
    Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0)
        With mobjError
            .ClassName = "CblvToolAddAttachs"
            .Description = ftTransfer.ftLang("CblvToolAddAttachs", 6, 7, 1, False) & strDescr & mstrFileInfo
            .Number = IIf(intNo = 0, 2000, intNo)
            .ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)
            ftTransfer.fTools.AddFormInfo(.ProcedureName & ": " & .Description, False)
        End With
    End Sub
    Private Function InpValue(ByRef strName As String) As String
        InpValue = ftTransfer.fTools.data.GetTaskInpValue(strName)
    End Function
    ''' <summary>
    ''' Returns the attribute strName of the child element strType under the settings root. It
    ''' returns an empty string when either name is empty or the attribute is missing.
    ''' </summary>
    Private Function GetAttSetting(ByRef strType As String, ByRef strName As String) As String
        Dim nodAvail As MSXML2.IXMLDOMNode
        GetAttSetting = ""
        If strType = "" Then Exit Function
        If strName = "" Then Exit Function
        nodAvail = mobjSetts.SelectSingleNode("/*/" & strType & "/@" & strName)
        If Not (nodAvail Is Nothing) Then GetAttSetting = nodAvail.text
    End Function
    'inicializace
    Public Sub New()
        MyBase.New()
    End Sub
End Class
