' Takes a request from the "request" task input, which may be inline XML, one file or a folder
' pattern, and sends it to the server either directly or through the dispenser utility. The
' response lands in the "response" task input, either as XML text or as the path of a saved
' response file. Most of the driver lifecycle members just return True. The real work runs in
' SendRequest, reached from RunToolMainDriver or the "send-request" command, and in
' ShowDocumetation for "show-doc". When a pattern matches several files, SendRequest calls itself
' once per file with the file path and its index. Option Compare Text makes every string
' comparison here, including the "true" checks, case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Friend Class CblvToolReqResp
    Implements _CblvToolCLASS
    '+++VERSION;9.71.36.2
    ' version: 9.71.36.1 - startet 20220105 (quavarelFox v9.71.36)
    ' version: 9.71.36.2 - filename with query part allowed 20230425
    
    Dim mobjError As New CError
    Dim mobjInCsv As New CDatCSV
    
    ''' <summary>
    ''' Holds the file names matched by a folder pattern. The recursive per-file calls pass a file
    ''' reference and take the direct load branch, so they leave this array intact while the loop
    ''' walks it.
    ''' </summary>
    Dim mstrFiles() As String

    Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
        '+++VERSION;9.71.03.1
        OpenToolDriver = True
    End Function

    Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
        '+++VERSION;9.71.03.1
        OpenTaskDriver = True
    End Function

    Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
        '+++VERSION;9.71.03.1
    End Sub

    Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
        '+++VERSION;9.71.03.1
    End Sub

    Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
        '+++VERSION;9.71.15.1
        Return SendRequest()
    End Function

    ''' <summary>
    ''' Both commands are checked on their own. On a failure the current mobjError is shown and Exit
    ''' Function returns the default False.
    ''' </summary>
    Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
        '+++VERSION;9.71.15.1
        If strInputType = "command" And strInputName = "send-request" Then
            If Not SendRequest() Then
                fTools.ShowPossibleError(mobjError)
                Exit Function
            End If
        End If
        
        If strInputType = "command" And strInputName = "show-doc" Then
            If Not ShowDocumetation() Then
                fTools.ShowPossibleError(mobjError)
                Exit Function
            End If
        End If
        
        Return True
    End Function

    Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
        '+++VERSION;9.71.03.1
        CloseToolDriver = True
    End Function

    Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
        '+++VERSION;9.71.03.1
        CloseTaskDriver = True
    End Function

    Public Function AddTaskDriver(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.AddTaskDriver
        '+++VERSION;9.71.03.1
        AddTaskDriver = True
    End Function
    
    Public Function DuplicateTaskRequest(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.DuplicateTaskRequest
        '+++VERSION;9.71.03.1
        DuplicateTaskRequest = True
    End Function

    Public Function RemoveTaskDriver() As Boolean Implements _CblvToolCLASS.RemoveTaskDriver
        '+++VERSION;9.71.15.1
        RemoveTaskDriver = True
    End Function

    ''' <summary>
    ''' The interface view hands out the same mobjError instance as the public Error_Renamed
    ''' property.
    ''' </summary>
    Private ReadOnly Property _CblvToolCLASS_Error_Renamed() As CError Implements _CblvToolCLASS.Error_Renamed
        Get
            '+++VERSION;9.71.03.1
            _CblvToolCLASS_Error_Renamed = mobjError
        End Get
    End Property

    ''' <summary>
    ''' This tool keeps no settings object, so callers through the interface always get Nothing.
    ''' </summary>
    Public ReadOnly Property Settings() As CdatTlsXML Implements _CblvToolCLASS.Settings
        Get
            '+++VERSION;9.71.15.1
            Return Nothing
        End Get
    End Property

    '+++IF_MORE_COMMANDS
    Private ReadOnly Property Uts() As CToolUtilities
        Get
            '+++VERSION;9.71.15.1
            Uts = fTools.Utils
        End Get
    End Property
    '+++END

    Public ReadOnly Property Error_Renamed() As CError
        Get
            Error_Renamed = mobjError
        End Get
    End Property

    '+++IF_MORE_SETTINGS
    Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
        '+++VERSION;9.71.03.1
        Return ""
    End Function
    '+++END

    Public Function ShowDocumetation() As Boolean
        '+++VERSION;9.71.36.1
        Dim strToShow As String
        
        ShowDocumetation = False
        
        ' The login must succeed first, because the documentation address comes from the client's
        ' server address.
        If Not fTools.ServerLogin() Then Exit Function
        strToShow = fTools.Client.FxnServerAddress & "/requests-index.html"
        rpFrmLdr.Help.ShowPage(strToShow)
        
        ShowDocumetation = True
    End Function

    ''' <summary>
    ''' An empty strFileRef means a top-level run: it reads the input, saves the task and logs in. A
    ''' non-empty one is a single file from a multi-file pattern, and lngCounter is its zero-based
    ''' index, used to number the response file.
    ''' </summary>
    Public Function SendRequest(Optional ByVal strFileRef As String = "", Optional ByVal lngCounter As Long = 0) As Boolean
        '+++VERSION;9.71.15.1
        Dim xmlDoc As MSXML2.DOMDocument60
        Dim xmlElmResp As MSXML2.IXMLDOMElement
        Dim xmlNodesList As MSXML2.IXMLDOMNodeList
        Dim strFileLoaded As String
        Dim i As Long
        Dim strOutpFile As String
        Dim blnRet As Boolean
        
        SendRequest = False
        
        xmlElmResp = Nothing
        ' A new synchronous document is used each time, so load and loadXML return only after
        ' parsing has finished.
        xmlDoc = New MSXML2.DOMDocument60
        xmlDoc.async = False
            
        If strFileRef <> "" Then
            strFileLoaded = strFileRef
        Else
            ' The trimmed input may be inline XML, a full file path or a folder path with a
            ' file-name part.
            strFileLoaded = Trim(InpValue("request"))
        End If
        
        ' An empty request shows an alert and returns False before anything is saved or sent.
        If strFileLoaded = "" Then
            Call alert(ftLang("CblvToolRecounter", 3, 4, 1, False))
            Exit Function
        End If
        
        'pruefen, ob individ-dispenser ohne dispenser:
        If InpValue("dispenser") <> "true" And InpValue("individ-dispenser") = "true" Then
            Call alert(ftLang("CblvToolRecounter", 3, 5, 1, False))
            Exit Function
        End If
        
        'den task speichern, wenn kein parameter (dh. run-command)
        If strFileRef = "" Then
            ' A top-level run saves the task before sending; if the save fails, nothing is sent.
            If Not fTools.data.Settings.ActualToolTaskSave() Then Exit Function
        End If
        
        'und login, wenn kein parameter (dh. run-command)
        If strFileRef = "" Then
            If Not fTools.ServerLogin() Then Exit Function
        End If
        
        If strFileRef <> "" Then
            If Not xmlDoc.load(strFileLoaded) Then GoTo NoReq
            Call fTools.AddFormInfo(strFileLoaded, False)
        Else
            ' Text starting with "<" is parsed as inline XML; anything else is treated as a path.
            If Left(strFileLoaded, 1) = "<" Then
                'ist xml:
                If Not xmlDoc.loadXML(strFileLoaded) Then GoTo NoReq
            Else
                ' The input is split at its last backslash. For C:\req\a*.xml, the folder C:\req
                ' and the part a*.xml go to the list call.
                mstrFiles = fTools.Utils.MakeFolderContList(rpU.SubstrBeforeLast(strFileLoaded, "\"), False, rpU.SubstrAfterLast(strFileLoaded, "\"))
                ' UBound of -1 means the list is empty, so nothing matched and the run returns
                ' False.
                If UBound(mstrFiles) = -1 Then
                    Call fTools.AddFormInfo(ftLang("CblvToolCsvImport", 2, 3, 1, False), True)
                    Exit Function
                ElseIf UBound(mstrFiles) > 0 Then
                    'mehrere files (ohne file-selector im folder erstellt)
                    For i = 0 To UBound(mstrFiles)
                        ' Each file is sent through a recursive call with its index. The first
                        ' failure returns False and leaves the later files unsent.
                        If Not SendRequest(rpU.SubstrBeforeLast(strFileLoaded, "\") & "\" & mstrFiles(i), i) Then
                            Exit Function
                        End If
                    Next

                    ' Since + binds tighter than &, three matched files (UBound 2) give "Files
                    ' done counter: 3". A failure to store this text is only reported; the run
                    ' still returns True.
                    If Not fTools.data.SetTaskInpValue("response", "Files done counter: " & UBound(mstrFiles) + 1) Then
                        Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 4, 8, 1, False), True)
                    End If
                    Return True
                Else
                    ' A single match is rebuilt into a full path and then handled like a direct
                    ' file load.
                    strFileLoaded = rpU.SubstrBeforeLast(strFileLoaded, "\") & "\" & mstrFiles(0)
                    If Not xmlDoc.load(strFileLoaded) Then GoTo NoReq
                End If
            End If
        End If
    
        ' With load-only set, the request is only parsed: nothing is sent and the task is not
        ' saved again.
        If InpValue("load-only") = "true" Then
            fTools.data.SetTaskInpValue("response", "Load-only")
            Return True
        End If
    
        Select Case InpValue("dispenser")
            Case "true"
                '-------------------------------------------------------------------
                'falls dispenser zu sein hat, darf nicht save-document und
                ' save-folder enthalten sein
            
                xmlDoc.setProperty("SelectionLanguage", "XPath")
                xmlDoc.async = False
                ' This rejects any child of the root that is not named save-document. For example,
                ' a root holding save-document plus one other element is refused.
                If xmlDoc.selectNodes("/*/*[name()!='save-document']").length > 0 Then
                    Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 3, 6, 1, False), True)
                    Exit Function
                End If
                ' Only entries carrying a dkey attribute under /request/save-document count as
                ' dispenser entries. None at all is an error.
                xmlNodesList = xmlDoc.selectNodes("/request/save-document/*[@dkey]")
                    'hat 'dkey' statt 'keys' (ist dispenser)

                If xmlNodesList.length = 0 Then
                    Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 3, 7, 1, False), True)
                    Exit Function
                End If

                    '------------------------------------------------------
                If xmlNodesList.length <= 100 Or InpValue("individ-dispenser") = "true" Then
                    ' senden 1x auf 0-100
                    If Not Uts.SaveDocReqDispenser(Nothing, xmlNodesList, InpValue("individ-dispenser") = "true", "request", strFileLoaded, lngCounter) Then Exit Function

                Else
                    'fehler >100 ohne individ-disp
                    Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 3, 8, 1, False) & xmlNodesList.length & ftLang("CblvToolRecounter", 3, 9, 1, False), True)
                    ' Reached when there are more than 100 dkey entries and individ-dispenser is
                    ' not true. For example, 150 entries give an error message that quotes 150.
                    Exit Function
                End If
                
            Case Else
                '-------------------------------------------------------------------
                'falls dispenser nicht zu sein hat
                
                'senden request
                Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 4, 1, 1, False), False)
                ' The root element of the request is sent to the server. The returned element is
                ' the response, and an empty result or a client error text goes to NoSend.
                xmlElmResp = fTools.Client.GetXMLFromServer(xmlDoc.documentElement, "", True, False, False, Nothing, False, "")
                If xmlElmResp Is Nothing Or fTools.Client.sError <> "" Then
                    GoTo NoSend
                End If
                Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 4, 2, 1, False), False)
        End Select
        
        ' The dispenser branch never sets the response element, so a dispenser run ends up here.
        If xmlElmResp Is Nothing Then
            If InpValue("dispenser") = "true" Then
                Call fTools.data.SetTaskInpValue("response", ftLang("CblvToolRecounter", 4, 3, 1, False))
            Else
                If strFileRef <> "" Then
                    Call fTools.data.SetTaskInpValue("response", ftLang("CblvToolRecounter", 4, 3, 1, False))
                Else
                    Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 4, 4, 1, False), True)
                End If
            End If
            Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 4, 5, 1, False), False)

        Else
            ' A file is forced when save-all-responses is true or when the response XML is longer
            ' than 65500 characters.
            blnRet = (InpValue("save-all-responses") = "true") Or (Len(xmlElmResp.xml) > 65500)

            If blnRet Or InpValue("dispenser") = "true" Or strFileRef <> "" Then
                ' A top-level run writes response.xml into the task folder. A per-file call with
                ' lngCounter 0 writes response-1.xml, index 1 writes response-2.xml, and so on.
                strOutpFile = fTools.data.Settings.ActualToolTaskFolder & "\response" & IIf(strFileRef <> "", "-" & (lngCounter + 1), "") & ".xml"
                Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 4, 6, 1, False) & IIf(InpValue("dispenser") = "true", ftLang("CblvToolRecounter", 4, 6, 2, False), "") & ftLang("CblvToolRecounter", 4, 6, 3, False) & strOutpFile, False)
                ' A failing save jumps to NoSave instead of raising an error.
                On Error GoTo NoSave
                xmlElmResp.ownerDocument.save(strOutpFile)
                On Error GoTo 0
                
                ' Only a top-level run stores the file path. In per-file runs the response value
                ' is left for the final file counter text.
                If strFileRef = "" Then
                    If Not fTools.data.SetTaskInpValue("response", strOutpFile) Then
                        Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 4, 7, 1, False), True)
                    End If
                End If
            Else
                'in einer data value
                If Not fTools.data.SetTaskInpValue("response", Replace(xmlElmResp.xml, vbLf, vbNewLine)) Then
                    ' The inline text has its LF line ends widened to CR LF before it is stored; a
                    ' failure to store it is only reported.
                    Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 4, 8, 1, False), True)
                End If
            End If
        End If
        
        ' The task is saved again so that the new response value is kept.
        If strFileRef = "" Then
            'task speichern
            Call fTools.data.Settings.ActualToolTaskSave()
        End If
        Return True
        
    NoReq:
        ' Shows the parser's reason together with at most the first 500 characters of the input,
        ' which is either a path or inline XML, then returns False.
        Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 4, 9, 1, False) & vbNewLine & ftLang("CblvToolRecounter", 4, 9, 2, False) & vbNewLine & xmlDoc.parseError.reason & vbNewLine & vbNewLine & Left(strFileLoaded, 500), True)
        Exit Function

    NoSave:
        ' Reached when saving the response file fails; reports the error and returns False.
        Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 5, 1, 1, False) & vbNewLine & ftLang("CblvToolRecounter", 5, 1, 2, False) & vbNewLine & xmlDoc.parseError.reason, True)
        Exit Function
    NoSend:
        ' Lists the client error, the status text and number, and the raw response text, then
        ' falls through to End Function and returns False.
        Call fTools.AddFormInfo(ftLang("CblvToolRecounter", 5, 2, 1, False) & vbNewLine & fTools.Client.sError & vbNewLine & ftLang("CblvToolRecounter", 5, 2, 2, False) & fTools.Client.LastRespStatus & " no: " & fTools.Client.LastRespStatusNo & vbNewLine & fTools.Client.ResponseText, True)

    End Function

    ''' <summary>
    ''' Returns True and fills mobjError with number 1000 only when the client holds error text. The
    ''' client text is appended only when strDescr is non-empty, so an empty strDescr leaves the
    ''' Description empty.
    ''' </summary>
    Private Function HasTheClientError(Optional ByRef strDescr As String = "") As Boolean
        '+++VERSION;9.71.02.1
        If fTools.Client.sError = "" Then
        Else
            With mobjError
                .ClassName = "CblvToolRecounter"
                .Description = strDescr & IIf(strDescr = "", "", vbNewLine & ftLang("CblvToolRecounter", 5, 3, 1, False) & fTools.Client.sError)
                .Number = 1000
                .ProcedureName = "unknown"
            End With
            Return True
        End If
    End Function

    ''' <summary>
    ''' A zero intNo becomes 2000 and an empty procedure name becomes "unknown". The formatted text
    ''' is also written to the form info as a non-error entry.
    ''' </summary>
    Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0)
        ' --------------------------------------------------
        ' @:VERSION 9.71.02.1
        ' @:PURPOSE raise error and write to log, format error object
        ' @:PARAMETERS: - strDescr : error description (message) text
        '    - strProcedure: procedure name of procedure
        ' --------------------------------------------------
        With mobjError
            .ClassName = "CblvToolAddAttachs"
            .Description = ftLang("CblvToolRecounter", 5, 4, 1, False) & strDescr
            .Number = IIf(intNo = 0, 2000, intNo)
            .ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)
            Call fTools.AddFormInfo(.ProcedureName & ": " & .Description, False)
        End With
    End Sub
    
    '+++SECTION;1;All private functions
    
    Private Function InpValue(ByRef strName As String) As String
        ' Every task input read in this class goes through here by name.
        Return fTools.data.GetTaskInpValue(strName)
    End Function
End Class
