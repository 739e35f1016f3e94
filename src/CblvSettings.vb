' Holds the program's shared settings state and runs the client-application and version workflow
' around it. The state is the client application settings (mobjAppSettings), the current version's
' configuration (mobjConfigVer), system names, language and schema XML, and a
' folders-updates-status XML. Open, close and, unless skipped, new pass through CheckOfSave first,
' which offers to save unsaved application settings. The version methods keep the last version's
' "status" in the application settings in step with the creation status in the configuration, and
' persist both through SaveAppAndVersionSetts. Failures mostly fill the shared mobjError, read
' through RpError, and return False instead of throwing. Option Compare Text makes = and <> string
' tests here case-insensitive, so ".XCF" counts as ".xcf".
Option Compare Text
''' <summary>
''' Members that build paths from System, such as LoadSchema and IsPossibleToStartCreation, need
''' LoadSystemAndLanguage to have succeeded first, because a failed system load sets System to
''' Nothing.
''' </summary>
Friend Class CblvSettings
    Private mobjLang As New CdatXML
    ''' <summary>
    ''' Returned by LangCode until a caller sets another value; language loading in
    ''' LoadSystemAndLanguage reads a fixed file key and does not consult it.
    ''' </summary>
    Private mstrLangCode As String = "cs" ' LangCode
    ''' <summary>
    ''' Stays Nothing until AppInitTemp is first read, which creates an empty CdatXML.
    ''' </summary>
    Private mobjAppInitTemp As CdatXML
    Private mobjSrvCfgStr As New CdatXML
    Private mobjWorkFldCfg As New CdatXML
    Private mobjSystem As New CdatRpSystemNames
    Private mobjAppSettings As New CdatAppSets
    Private mobjConfigVer As New CdatConfigVer
    ''' <summary>
    ''' Filled by LoadSchema; mblnSchemaLoaded records whether its last load succeeded, and
    ''' SchemaDsgDocumentElem relies on that flag.
    ''' </summary>
    Private mobjSchemaDom As New MSXML2.DOMDocument60
    ''' <summary>
    ''' Created empty on first read of ConfigVerLbo; nothing in this class loads it.
    ''' </summary>
    Private mobjConfigVerLbo As CdatConfigVer = Nothing  ' last build-on version  
    Private mblnSchemaLoaded As Boolean
    ''' <summary>
    ''' Folders-updates-status document; FusElement loads it on first use, and FusInfoReload swaps
    ''' in a fresh object so the next access reads the file again.
    ''' </summary>
    Private mobjFUS As New CdatXML
    ''' <summary>
    ''' One error object shared by every method. Most methods fill it only on failure and leave it
    ''' untouched on success, so a caller should read it right after a False result.
    ''' </summary>
    Private mobjError As New CError
    ''' <summary>
    ''' Set to True by SetAppSettings, SetConfigVersion and SetConfigVersionAsNew when the held
    ''' objects are replaced.
    ''' </summary>
    Private mblnWasAppSettingsSet, mblnWasConfigVerSet As Boolean
    ''' <summary>
    ''' Builds the schema path from the application system folder, the System designer subfolder and
    ''' the schema file name, then loads it synchronously. Returns True and sets mblnSchemaLoaded
    ''' only on a successful parse. On failure it shows the path and the parser's reason, and
    ''' returns the default False.
    ''' </summary>
    Public Function LoadSchema() As Boolean
        Dim strDsgFullXSC As String
        strDsgFullXSC = AppSettings.BasicReplicFoldersSystem & "\" & System.SfXdsDesigner & "\" & System.FlSystemXdsDesignSchema
        ' XPath selection must be set so later selectSingleNode and selectNodes calls on this DOM
        ' accept XPath expressions.
        mobjSchemaDom.setProperty("SelectionLanguage", "XPath")
        ' With async off, load returns only after parsing, so its result and documentElement are
        ' valid at once.
        mobjSchemaDom.async = False
        If Not (mobjSchemaDom.load(strDsgFullXSC)) Then
            MsgBox(rpLang("CDatDesignedXDS", 1, 3, 1) & vbCrLf & strDsgFullXSC & vbCrLf & mobjSchemaDom.parseError.reason, MsgBoxStyle.OkOnly, rpData.Caption)
            mblnSchemaLoaded = False
            ' Leaving here keeps the function's default False.
            Exit Function
        Else
            mblnSchemaLoaded = True
            LoadSchema = True
        End If
    End Function
    Public ReadOnly Property SchemaDsgLoaded As Boolean
        Get
            SchemaDsgLoaded = mblnSchemaLoaded
        End Get
    End Property
    ''' <summary>
    ''' Loads the schema on demand. While the schema is not loaded, every read retries LoadSchema,
    ''' so a missing file shows the error message again on each read and yields Nothing.
    ''' </summary>
    Public ReadOnly Property SchemaDsgDocumentElem As MSXML2.IXMLDOMElement
        Get
            If Not mblnSchemaLoaded Then
                If Not LoadSchema() Then
                    SchemaDsgDocumentElem = Nothing
                    Exit Property
                End If
            End If
            SchemaDsgDocumentElem = mobjSchemaDom.documentElement
        End Get
    End Property
    ''' <summary>
    ''' Saves or discards pending changes, then loads the client file. If loading fails but the
    ''' settings still know their application system folder, the user may pick another work folder.
    ''' The method then calls itself with that folder as the alternative, repeating until a load
    ''' succeeds or the user cancels. Any cancel or other failure returns False with the error kept
    ''' in RpError.
    ''' </summary>
    Public Function OpenClientApp(ByRef strFolderAndFile As String, Optional ByVal strAlterWorkFolder As String = "") As Boolean
        OpenClientApp = False
        If Not CheckOfSave() Then Exit Function
        mobjAppSettings.Load(strFolderAndFile, strAlterWorkFolder)
        If mobjAppSettings.RpError.Number <> 0 Then
            ' The settings error is copied first, so its description is still available for the
            ' prompt below.
            mobjError.AdoptContent(mobjAppSettings.RpError)
            If mobjAppSettings.Loaded Then
                If mobjAppSettings.BasicReplicFoldersAppSyst <> "" Then
                    ' Only the number is cleared, so the description still reaches the message
                    ' text on the next line.
                    mobjError.Number = 0
                    If MsgBox(rpLang("CblvSettings", 4, 6, 1) & vbCrLf & vbCrLf & rpLang("CblvSettings", 4, 6, 2) & "  " & mobjError.Description, _
                            MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                        rpData.FolderSelect.SelectedFolder = mobjAppSettings.BasicReplicFoldersAppSyst
                        If Not (rpData.FolderSelect.ShowSpec(True)) Then Exit Function
                        ' The recursive call runs CheckOfSave and the whole load again with the
                        ' newly chosen folder.
                        OpenClientApp = OpenClientApp(strFolderAndFile, rpData.FolderSelect.SelectedFolder)
                    Else
                        Exit Function
                    End If
                Else
                    Exit Function
                End If
            Else
                Exit Function
            End If
        Else
            ' Marks the configuration as unloaded, so the creation and compile checks load it
            ' again for the newly opened client.
            mobjConfigVer.Loaded = False
            OpenClientApp = True
        End If
    End Function
    ''' <summary>
    ''' blnSkipSaveOrig bypasses the save prompt, for callers that have already dealt with unsaved
    ''' changes.
    ''' </summary>
    Public Function NewClientApp(Optional ByRef blnSkipSaveOrig As Boolean = False) As Boolean
        If Not blnSkipSaveOrig Then
            If Not CheckOfSave() Then Exit Function
        End If
        mobjAppSettings.SetAsNew()
        If mobjAppSettings.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjAppSettings.RpError)
            ' The same unload rule as after opening applies on success, so the configuration is
            ' reloaded for the new client.
            NewClientApp = False
        Else
            mobjConfigVer.Loaded = False
            NewClientApp = True
        End If
    End Function
    ''' <summary>
    ''' Re-reads the currently open client file from its stored path, without a save prompt, so
    ''' unsaved changes in memory are replaced. If nothing is loaded or there is no path, it sets
    ''' only the error number 4 and keeps the rest of the previous error.
    ''' </summary>
    Public Function ReloadClientApp() As Boolean
        If Not mobjAppSettings.Loaded Or mobjAppSettings.FolderAndFile = "" Then
            mobjError.Number = 4
            ReloadClientApp = False
            Exit Function
        End If
        mobjAppSettings.Load(mobjAppSettings.FolderAndFile, "")
        If mobjAppSettings.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjAppSettings.RpError)
            ReloadClientApp = False
        Else
            mobjConfigVer.Loaded = False
            ReloadClientApp = True
        End If
    End Function
    ''' <summary>
    ''' Clearing Changed as well as Loaded makes IsAnySettingUnsaved False and turns SaveClientApp
    ''' into a no-op until another client is opened.
    ''' </summary>
    Public Function CloseClientApp() As Boolean
        If Not CheckOfSave() Then Exit Function
        mobjAppSettings.Loaded = False
        mobjAppSettings.Changed = False
        CloseClientApp = True
    End Function
    ''' <summary>
    ''' Returns True when nothing is unsaved or the user answers No. On Yes it saves, and returns
    ''' True only if SaveClientApp succeeds, which includes the user not cancelling a Save As.
    ''' Cancel, or closing the box, returns False, so the calling operation stops.
    ''' </summary>
    Private Function CheckOfSave() As Boolean
        If Not IsAnySettingUnsaved Then
            CheckOfSave = True
        Else
            Dim sht As Short = MsgBox(vbCrLf & rpLang("CblvSettings", 1, 1, 1) & vbCrLf, MsgBoxStyle.YesNoCancel, rpData.Caption)
            If sht = MsgBoxResult.Yes Then
                If SaveClientApp() Then
                    CheckOfSave = True
                Else
                    CheckOfSave = False
                End If
            ElseIf sht = MsgBoxResult.No Then
                CheckOfSave = True
            Else
                CheckOfSave = False
            End If
        End If
    End Function
    ''' <summary>
    ''' With nothing loaded there is nothing to save, so it reports success. A client that never had
    ''' a file path goes through SaveClientAppAs; otherwise it saves to the stored path.
    ''' </summary>
    Public Function SaveClientApp() As Boolean
        If Not mobjAppSettings.Loaded Then
            SaveClientApp = True
            Exit Function
        End If
        If mobjAppSettings.FolderAndFile = "" Then
            If SaveClientAppAs() Then
                SaveClientApp = True
            Else
                SaveClientApp = False
            End If
        Else
            mobjAppSettings.Save()
            If mobjAppSettings.RpError.Number <> 0 Then
                mobjError.AdoptContent(mobjAppSettings.RpError)
                SaveClientApp = False
            Else
                SaveClientApp = True
            End If
        End If
    End Function
    ''' <summary>
    ''' An empty choice from the file dialog counts as a cancel. After a successful save, the path
    ''' together with the customer name and division is recorded through rpData as the last settings
    ''' file.
    ''' </summary>
    Public Function SaveClientAppAs() As Boolean
        Dim strFolderAndFile As String = My.Forms.frmMain.ChooseFile(rpLang("CblvSettings", 1, 2, 1), "", _
                                                                    "", rpLang("CblvSettings", 1, 2, 2), True)
        If strFolderAndFile = "" Then
            SaveClientAppAs = False
            Exit Function
        End If
        ' The extension test ignores case, so "a.XCF" is kept as is and "a.xml" becomes
        ' "a.xml.xcf".
        If Right(strFolderAndFile, 4) <> ".xcf" Then
            strFolderAndFile &= ".xcf"
        End If
        mobjAppSettings.Save(strFolderAndFile)
        If mobjAppSettings.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjAppSettings.RpError)
            SaveClientAppAs = False
        Else
            rpData.InitLastAppSettFile(strFolderAndFile, mobjAppSettings.BasicCustomerName, mobjAppSettings.BasicCustomerDivision)
            SaveClientAppAs = True
        End If
    End Function
    Public Function BranchechAddNew(ByVal strEndPartCode As String, Optional ByVal strFromBranch As String = "", _
                                    Optional ByVal strDescr As String = "") As Boolean
        My.Forms.frmMain.SetXDSInputs()
    End Function
    ''' <summary>
    ''' Adds a new version through the NewVersion dialog. This needs a loaded client whose last
    ''' version is closed ("5") or has no status at all. If MIIsTheNewVersionCodeCorrect rejects the
    ''' entered code, a message shows the last code and the method calls itself. That repeats every
    ''' check and reopens the dialog until the code is accepted or the user cancels.
    ''' </summary>
    Public Function EstablishNewVersion() As Boolean
        Dim objError As CError
        If Not mobjAppSettings.Loaded Then
            ' objError is only a second reference to mobjError, so the assignments fill the shared
            ' error; setting it to Nothing afterwards drops just the local reference.
            objError = mobjError
            With objError
                .ClassName = "CblvSettings"
                .Description = rpLang("CblvSettings", 1, 3, 1)
                .Number = 511
                .ProcedureName = "EstablishNewVersion"
            End With
            objError = Nothing
            Exit Function
        End If
        ' "0" & makes an empty status convert to 0, and the second test then lets it pass. For
        ' example "3" becomes "03" = 3 < 5 and is refused, "" is allowed, and "5" gives 5, which
        ' is not below 5.
        If CShort("0" & mobjAppSettings.VersionsLastVersionPropertyValue("status")) < 5 _
            And mobjAppSettings.VersionsLastVersionPropertyValue("status") <> "" Then
            objError = mobjError
            With objError
                .ClassName = "CblvSettings"
                .Description = rpLang("CblvSettings", 1, 4, 1)
                .Number = 501
                .ProcedureName = "EstablishNewVersion"
            End With
            objError = Nothing
            Exit Function
        End If
        With rpFrmLdr.NewVersion
            .Mode = "new"
            .ShowDialog()
            If .Result = "cancel" Then
                EstablishNewVersion = False
                Exit Function
            End If
            If Not rpSettings.AppSettings.MIIsTheNewVersionCodeCorrect(.VersionCode) Then
                MsgBox(rpLang("CblvSettings", 4, 8, 1) & " " _
                        & rpSettings.AppSettings.MIGetLastVersionCode() & "/opened:" & rpSettings.AppSettings.MIGetLastVersionOpened(), _
                        MsgBoxStyle.OkOnly, rpData.Caption)
                EstablishNewVersion = EstablishNewVersion()
            Else
                ' The new version's folder path is the versions root joined with the subfolder
                ' typed in the dialog.
                mobjAppSettings.VersionsAddVersion(.txtCaption.Text, .txtMajor.Text, .txtMinor.Text, .txtRevision.Text, "", "0", .txtFolder.Text, _
                        mobjAppSettings.BasicReplicFoldersVersions & "\" & .txtFolder.Text)
                My.Forms.frmMain.AddLastVersionToWindowList()
                ' A fresh configuration object starts the new version with no creation data
                ' carried over from the previous one.
                mobjConfigVer.SetAsNew()
                EstablishNewVersion = True
            End If
        End With
    End Function
    ''' <summary>
    ''' Checks the version numbers typed in the NewVersion dialog. It returns "" when they are
    ''' acceptable and a localized message otherwise, stopping at the first failed rule. Each
    ''' version is compared as one number, major*10000 + minor*100 + revision, so 2.3.4 becomes
    ''' 20304.
    ''' </summary>
    Public Function IsVersionDetailInWinCorrect() As String
        Dim intVerCnt As Short = mobjAppSettings.VersionsCount, intNewMajor, intNewMinor, intNewRevision As Short
        ' Integer is needed because an encoded number can reach 9999*10000 + 99*100 + 99 =
        ' 99,999,999, far beyond Short. The Integer literal 10000 widens the Short operands before
        ' multiplying.
        Dim lngNewVersion, lngLastVersionNo, lngXXVersion As Integer
        Dim lngXXMajor, lngXXMinor, lngXXRev, intLastMajor, intLastMinor, intLastRevision As Short
        IsVersionDetailInWinCorrect = ""
        With rpFrmLdr.NewVersion
            If .Mode = "new" Then
                ' The "0" prefix turns an empty value or text box into 0 instead of a conversion
                ' of "".
                intLastMajor = CShort("0" & mobjAppSettings.VersionsLastVersionPropertyValue("major"))
                intLastMinor = CShort("0" & mobjAppSettings.VersionsLastVersionPropertyValue("minor"))
                intLastRevision = CShort("0" & mobjAppSettings.VersionsLastVersionPropertyValue("revision"))
                intNewMajor = CShort("0" & .txtMajor.Text)
                intNewMinor = CShort("0" & .txtMinor.Text)
                intNewRevision = CShort("0" & .txtRevision.Text)
                ' With no versions yet, only 1.0.0 is accepted.
                If intVerCnt < 1 Then
                    If intNewMajor <> 1 Or intNewMinor <> 0 Or intNewRevision <> 0 Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 1, 5, 1)
                        Exit Function
                    End If
                Else
                    ' A new version is refused while the last one is still open, by the same
                    ' status rule as EstablishNewVersion.
                    If CShort("0" & mobjAppSettings.VersionsLastVersionPropertyValue("status")) < 5 _
                        And mobjAppSettings.VersionsLastVersionPropertyValue("status") <> "" Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 1, 6, 1)
                        Exit Function
                    End If
                    ' The range caps keep each part inside its slot of the encoded number, so
                    ' minor 100 cannot spill into the major digits.
                    If intNewMajor > 9999 Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 1, 7, 1)
                        Exit Function
                    End If
                    If intNewMinor > 99 Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 1, 8, 1)
                        Exit Function
                    End If
                    If intNewRevision > 99 Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 1, 9, 1)
                        Exit Function
                    End If
                    lngLastVersionNo = intLastMajor * 10000 + intLastMinor * 100 + intLastRevision
                    lngNewVersion = intNewMajor * 10000 + intNewMinor * 100 + intNewRevision
                    ' Anything below 1.0.0, for example 0.9.9 = 909, is refused.
                    If lngNewVersion < 10000 Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 1, 10, 1)
                        Exit Function
                    End If
                    ' The new number must be strictly greater than the last one. The message
                    ' appends the last encoded number, e.g. "; last: 10203".
                    If lngLastVersionNo >= lngNewVersion Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 1, 11, 1) & "; last: " & lngLastVersionNo
                        Exit Function
                    End If
                    ' At most 100000 above the last version. From 1.2.3 = 10203 the limit is
                    ' 110203, so 11.0.0 = 110000 passes but 12.0.0 = 120000 is refused.
                    If lngLastVersionNo + 100000 < lngNewVersion Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 1, 12, 1) & "; last: " & lngLastVersionNo
                        Exit Function
                    End If
                  End If
            Else 'edit
                ' In edit mode the dialog holds the last version, so it is compared with the one
                ' before it, at index count - 2.
                lngXXMajor = CShort("0" & mobjAppSettings.VersionsVersionGetProperty(intVerCnt - 2, "major"))
                lngXXMinor = CShort("0" & mobjAppSettings.VersionsVersionGetProperty(intVerCnt - 2, "minor"))
                lngXXRev = CShort("0" & mobjAppSettings.VersionsVersionGetProperty(intVerCnt - 2, "revision"))
                intNewMajor = CShort("0" & .txtMajor.Text)
                intNewMinor = CShort("0" & .txtMinor.Text)
                intNewRevision = CShort("0" & .txtRevision.Text)
                ' When the edited version is the only one, it must stay 1.0.0.
                If intVerCnt < 2 Then
                    If intNewMajor <> 1 Or intNewMinor <> 0 Or intNewRevision <> 0 Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 1, 14, 1)
                        Exit Function
                    End If
                Else
                    If intNewMajor > 9999 Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 2, 1, 1)
                        Exit Function
                    End If
                    If intNewMinor > 99 Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 2, 2, 1)
                        Exit Function
                    End If
                    If intNewRevision > 99 Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 2, 3, 1)
                        Exit Function
                    End If
                    lngXXVersion = lngXXMajor * 10000 + lngXXMinor * 100 + lngXXRev
                    lngNewVersion = intNewMajor * 10000 + intNewMinor * 100 + intNewRevision
                    If lngNewVersion < 10000 Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 2, 4, 1)
                        Exit Function
                    End If
                    ' The edited version must stay above the one before it.
                    If lngXXVersion >= lngNewVersion Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 2, 5, 1)
                        Exit Function
                    End If
                    ' The edit may move at most 10000 above the previous version. From 1.2.3 =
                    ' 10203, 2.2.3 = 20203 passes and 2.2.4 = 20204 is refused.
                    If lngXXVersion + 10000 < lngNewVersion Then
                        IsVersionDetailInWinCorrect = rpLang("CblvSettings", 2, 6, 1)
                        Exit Function
                    End If
                 End If
            End If
        End With
    End Function
    ''' <summary>
    ''' Removes the last version only if it is not closed and is not the sole version. Both refusals
    ''' use error number 502 with different descriptions.
    ''' </summary>
    Public Sub RemoveLastVersion()
        If AppSettings.VersionsLastVersionPropertyValue("status") = "5" Then
            With mobjError
                .ClassName = "CblvSettings"
                .Description = rpLang("CblvSettings", 2, 8, 1) & " " & rpLang("CblvSettings", 2, 8, 3)
                .Number = 502
                .ProcedureName = "RemoveLastVersion"
            End With
        Else
            If AppSettings.VersionsCount = 1 Then
                With mobjError
                    .ClassName = "CblvSettings"
                    .Description = rpLang("CblvSettings", 2, 8, 2) & " " & rpLang("CblvSettings", 2, 8, 3)
                    .Number = 502
                    .ProcedureName = "RemoveLastVersion"
                End With
            Else
                AppSettings.VersionsRemoveLastVersion()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closes the last version. It first runs IsPossibleToStartCreation, which may prompt, create
    ''' folders and save both settings. Then it removes the role files from the work folder and sets
    ''' the main history files, stopping at the first failure with the status unchanged. Only after
    ''' both succeed does it close the version and record status "5" through SetStatusDone.
    ''' </summary>
    Public Sub CloseLastVersion()
        Dim objDADMain As New CDatInstall
        If Not IsPossibleToStartCreation() Then
            With mobjError
                .ClassName = "CblvSettings"
                .Description = rpLang("CblvSettings", 2, 9, 1)
                .Number = 598
                .ProcedureName = "CloseLastVersion"
            End With
            Exit Sub
        End If
        If AppSettings.VersionsLastVersionPropertyValue("status") = "5" Then
            With mobjError
                .ClassName = "CblvSettings"
                .Description = rpLang("CblvSettings", 2, 10, 1)
                .Number = 599
                .ProcedureName = "CloseLastVersion"
            End With
        Else
            objDADMain.RemoveRoleFilesFromReplicWork()
            If objDADMain.RpError.Number <> 0 Then
                mobjError.AdoptContent(objDADMain.RpError)
                Exit Sub
            End If
            objDADMain.SetMainHistoryFiles()
            If objDADMain.RpError.Number <> 0 Then
                mobjError.AdoptContent(objDADMain.RpError)
                Exit Sub
            End If
            AppSettings.MICloseTheVersion()
            ' Status "5" stamps the install end time, clears no later steps, and saves both
            ' settings.
            SetStatusDone("5")
        End If
    End Sub
    ''' <summary>
    ''' Fills the NewVersion dialog with the last version's values and opens it in edit mode.
    ''' Although major, minor, revision and folder are shown, only the caption is written back, at
    ''' index VersionsCount - 1, which is the last version.
    ''' </summary>
    Public Sub EditLastVersion()
        If AppSettings.VersionsLastVersionPropertyValue("status") = "5" Then
            With mobjError
                .ClassName = "CblvSettings"
                .Description = rpLang("CblvSettings", 2, 11, 1)
                .Number = 510
                .ProcedureName = "EditLastVersion"
            End With
        Else
            With mobjAppSettings
                rpFrmLdr.NewVersion.txtCaption.Text = .VersionsLastVersionPropertyValue("caption")
                rpFrmLdr.NewVersion.txtFolder.Text = .VersionsLastVersionPropertyValue("subfolder")
                rpFrmLdr.NewVersion.txtMajor.Text = .VersionsLastVersionPropertyValue("major")
                rpFrmLdr.NewVersion.txtMinor.Text = .VersionsLastVersionPropertyValue("minor")
                rpFrmLdr.NewVersion.txtRevision.Text = .VersionsLastVersionPropertyValue("revision")
                rpFrmLdr.NewVersion.Mode = "edit"
                rpFrmLdr.NewVersion.ShowDialog()
                If rpFrmLdr.NewVersion.Result = "cancel" Then Exit Sub
                .VersionsVersionSetProperty(.VersionsCount - 1, "caption", rpFrmLdr.NewVersion.txtCaption.Text)
                My.Forms.frmMain.RefreshView(False)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Replaces the held configuration; CdatConfigVer is a reference type, so the caller's object
    ''' and this class share one instance afterwards.
    ''' </summary>
    Public Sub SetConfigVersion(ByRef objConfigVer As CdatConfigVer)
        mobjConfigVer = objConfigVer
        mblnWasConfigVerSet = True
    End Sub
    ''' <summary>
    ''' Unlike SetConfigVersion, this builds and initialises its own configuration, so no caller
    ''' shares it.
    ''' </summary>
    Public Sub SetConfigVersionAsNew()
        mobjConfigVer = New CdatConfigVer
        mobjConfigVer.SetAsNew()
        mblnWasConfigVerSet = True
    End Sub
    ''' <summary>
    ''' Loads system names from the work folder first and the language file second. A failed system
    ''' load converts the loader's message into the shared error, sets System to Nothing and returns
    ''' the default False before language is tried.
    ''' </summary>
    Public Function LoadSystemAndLanguage() As Boolean
        If Not mobjSystem.Load(rpData.WorkFolder) Then
            mobjError.AdoptContent(bdGenerateError001(mobjSystem.LoadErrStr))
            mobjSystem = Nothing
            Exit Function
        End If
        ' load language
        If Not mobjLang.Load("work-lang") Then
            mobjError.AdoptContent(mobjLang.RpError)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the root of the folders-updates-status document. It loads the "work-fus" file on
    ''' first use, and if that fails it starts a new document with an empty
    ''' fu:folders-updates-status root in the rpData.NsUpdMap namespace. The new document is written
    ''' to disk only when one of the setters saves it.
    ''' </summary>
    Private ReadOnly Property FusElement As MSXML2.IXMLDOMElement
        Get
            If Not mobjFUS.Loaded Then
                If Not mobjFUS.Load("work-fus") Then
                    mobjFUS.SetAsNew("work-fus")
                    mobjFUS.DOM.loadXML("<?xml version='1.0' encoding='utf-8'?>" _
                            & "<fu:folders-updates-status xmlns:fu='" & rpData.NsUpdMap & "'/>")
                End If
            End If
            FusElement = mobjFUS.DocumentElement
        End Get
    End Property
    ''' <summary>
    ''' Dropping the object makes the next FusElement access load the file from disk again.
    ''' </summary>
    Public Sub FusInfoReload()
        mobjFUS = New CdatXML
    End Sub
    ''' <summary>
    ''' Finds the area child by local-name, so the namespace prefix does not matter, and converts
    ''' its "version" attribute, or its "beta-version" attribute when blnBetaV is True.
    ''' </summary>
    Public Function GetFusAreaVersion(ByRef strAreaName As String, Optional ByVal blnBetaV As Boolean = False) As Long
        GetFusAreaVersion = rpU.ConvStrToLngLng(rpU.GetChildNdAttr(FusElement, "*[local-name()='area' and @name='" & strAreaName & "']", _
                IIf(blnBetaV, "beta-", "") & "version"))
    End Function
    ''' <summary>
    ''' Finds or creates the fu:area element for the name, writes the number and a "time" attribute,
    ''' then saves the document at once. Finally it asks rpU to refresh versions for the document's
    ''' folder. blnUseFromVerNo wins over blnBetaV. For example ("server", 12, False, True) sets
    ''' beta-version="12" and ("server", 12, True, True) sets from-ver="12".
    ''' </summary>
    Public Sub SetFusAreaVersion(ByRef strAreaName As String, ByVal lngNo As Long, _
                Optional ByVal blnUseFromVerNo As Boolean = False, Optional ByVal blnBetaV As Boolean = False)
        Dim elmArea As MSXML2.IXMLDOMElement = FusElement.selectSingleNode("*[local-name()='area' " & _
                "and @name='" & strAreaName & "']")
        ' A blank or all-space name writes and saves nothing.
        If Trim(strAreaName) = "" Then Exit Sub
        If elmArea Is Nothing Then
            elmArea = rpU.InsertElm(FusElement, "fu:area", False, Nothing, rpData.NsUpdMap, False)
            elmArea.setAttribute("name", strAreaName)
        End If
        elmArea.setAttribute(IIf(blnUseFromVerNo, "from-ver", IIf(blnBetaV, "beta-", "") & "version"), CStr(lngNo))
        elmArea.setAttribute("time", Format(Now, ""))
        If Not mobjFUS.Save Then MsgBox(mobjFUS.RpError.Description, , rpData.Caption)
        rpU.RefreshVersions(mobjFUS.Folder)
    End Sub
    ''' <summary>
    ''' Stored as "true" or "false" on the document root. The setter saves immediately, and a failed
    ''' save shows the message and then End terminates the whole application.
    ''' </summary>
    Public Property FusAnyUpdateError As Boolean
        Get
            FusAnyUpdateError = rpU.ConvAttrToBln(FusElement, "any-update-error")
        End Get
        Set(value As Boolean)
            If Not FusElement Is Nothing Then
                FusElement.setAttribute("any-update-error", IIf(value, "true", "false"))
                If Not mobjFUS.Save Then
                    MsgBox(rpLang("CblvSettings", 4, 7, 1) & vbCrLf & mobjFUS.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
                    End
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same storage and save rule as FusAnyUpdateError, on the "any-install-error" attribute.
    ''' </summary>
    Public Property FusAnyInstallError As Boolean
        Get
            FusAnyInstallError = rpU.ConvAttrToBln(FusElement, "any-install-error")
        End Get
        Set(value As Boolean)
            If Not FusElement Is Nothing Then
                FusElement.setAttribute("any-install-error", IIf(value, "true", "false"))
                If Not mobjFUS.Save Then
                    MsgBox(rpLang("CblvSettings", 4, 7, 1) & vbCrLf & mobjFUS.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
                    End
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The area properties below each bind one fixed area name to GetFusAreaVersion and
    ''' SetFusAreaVersion. Every set saves the document straight away.
    ''' </summary>
    Public Property FusReplicatorVersion() As Long
        Get
            FusReplicatorVersion = GetFusAreaVersion("replicator")
        End Get
        Set(ByVal value As Long)
            SetFusAreaVersion("replicator", value)
        End Set
    End Property
    ''' <summary>
    ''' The Beta variants read and write the area's "beta-version" attribute instead of "version".
    ''' </summary>
    Public Property FusReplicatorVersionBeta() As Long
        Get
            FusReplicatorVersionBeta = GetFusAreaVersion("replicator", True)
        End Get
        Set(ByVal value As Long)
            SetFusAreaVersion("replicator", value, False, True)
        End Set
    End Property
    ''' <summary>
    ''' True when the document's folder path contains that source-tree path, compared without case,
    ''' at any position after the first character; a match at position 1 gives False.
    ''' </summary>
    Public ReadOnly Property FusReplicatorDevelop() As Boolean
        Get
            Return InStr(mobjFUS.Folder, "Sources\1-Replikator\work-folder-zero", CompareMethod.Text) > 1
        End Get
    End Property
    Public Property FusIntranetVersion() As Long
        Get
            FusIntranetVersion = GetFusAreaVersion("intranet")
        End Get
        Set(ByVal value As Long)
            SetFusAreaVersion("intranet", value)
        End Set
    End Property
    Public Property FusIntranetVersionBeta() As Long
        Get
            FusIntranetVersionBeta = GetFusAreaVersion("intranet", True)
        End Get
        Set(ByVal value As Long)
            SetFusAreaVersion("intranet", value, False, True)
        End Set
    End Property
    Public Property FusBrimeriaVersion() As Long
        Get
            FusBrimeriaVersion = GetFusAreaVersion("brimeria")
        End Get
        Set(ByVal value As Long)
            SetFusAreaVersion("brimeria", value)
        End Set
    End Property
    Public Property FusBrimeriaVersionBeta() As Long
        Get
            FusBrimeriaVersionBeta = GetFusAreaVersion("brimeria", True)
        End Get
        Set(ByVal value As Long)
            SetFusAreaVersion("brimeria", value, False, True)
        End Set
    End Property
    Public Property FusServerNumber() As Long
        Get
            FusServerNumber = GetFusAreaVersion("server")
        End Get
        Set(ByVal value As Long)
            SetFusAreaVersion("server", value)
        End Set
    End Property
    Public Property FusServerNumberBeta() As Long
        Get
            FusServerNumberBeta = GetFusAreaVersion("server", True)
        End Get
        Set(ByVal value As Long)
            SetFusAreaVersion("server", value, False, True)
        End Set
    End Property
    ''' <summary>
    ''' Replaces the held application settings with the caller's object; later reads through
    ''' AppSettings return it.
    ''' </summary>
    Public Sub SetAppSettings(ByRef objAppSettings As CdatAppSets)
        mobjAppSettings = objAppSettings
        mblnWasAppSettingsSet = True
    End Sub
    ''' <summary>
    ''' Starts creation step strStatus. SetCreationStatus first clears that step and all later ones
    ''' and sets the status in memory without saving. For "0" to "4" it then stamps the creator and
    ''' a start time on that step and saves both settings. With "5" the status is set in memory but
    ''' the method exits unsaved and without refreshing the caption; other values change nothing.
    ''' </summary>
    Public Sub PrepareCreateStatus(ByRef strStatus As String)
        SetCreationStatus(strStatus, True)
        With mobjConfigVer
            Select Case strStatus
                Case "0"
                    .CreationStepsXDSCmplCreator = rpData.CreatorName
                    ' The stamp has the form yyyy-MM-dd HH-mm-ss, with dashes in the time part.
                    .CreationStepsXDSCmplStartTime = Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH-mm-ss")
                    ' A failed save leaves here before the caption refresh, with the error in
                    ' RpError.
                    If Not SaveAppAndVersionSetts() Then Exit Sub
                Case "1"
                    .CreationStepsDADCrtCreator = rpData.CreatorName
                    .CreationStepsDADCrtStartTime = Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH-mm-ss")
                    If Not SaveAppAndVersionSetts() Then Exit Sub
                Case "2"
                    .CreationStepsCloudDistribCreator = rpData.CreatorName
                    .CreationStepsCloudDistribStartTime = Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH-mm-ss")
                    If Not SaveAppAndVersionSetts() Then Exit Sub
                Case "3"
                    .CreationStepsPagesCrtCreator = rpData.CreatorName
                    .CreationStepsPagesCrtStartTime = Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH-mm-ss")
                    If Not SaveAppAndVersionSetts() Then Exit Sub
                Case "4"
                    .CreationStepsInstallCreator = rpData.CreatorName
                    .CreationStepsInstallStartTime = Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH-mm-ss")
                    If Not SaveAppAndVersionSetts() Then Exit Sub
                Case Else
                    Exit Sub
            End Select
        End With
        ' The caption is refreshed only after a successful save.
        My.Forms.frmMain.RefreshCaption()
        On Error Resume Next
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' On version close, the next start numbers are one above the highest IDs the configuration
    ''' used; a maximum DAD ID of 120 gives a start number of 121. Both settings are then saved, and
    ''' that result is returned.
    ''' </summary>
    Public Function SetXdsAndDadIdsToAppSettsOnVersionClose() As Boolean
        mobjAppSettings.CreatingDADStartNumber = mobjConfigVer.CreationMaxDADID + 1
        mobjAppSettings.SyntaxOtherStartXdsId = mobjConfigVer.CreationMaxXDSID + 1
        SetXdsAndDadIdsToAppSettsOnVersionClose = SaveAppAndVersionSetts()
    End Function
    ''' <summary>
    ''' Both area filters together always return False. With no area given, intranet and brimeria are
    ''' checked first, then each custom updater, and the first available update ends the search.
    ''' </summary>
    Public Function AnyAvailableUpdates(Optional ByVal strOnlyForArea As String = "", _
                                Optional ByVal blnTechnoAreaOnly As Boolean = False, _
                                Optional ByVal blnCustomAreaOnly As Boolean = False) As Boolean
        Dim objNL As MSXML2.IXMLDOMNodeList
        Dim objElm As MSXML2.IXMLDOMElement
        Dim objUpdater As CdatUpdater
        Dim lngIdx As Long
        AnyAvailableUpdates = False
        ' Both flags together is a contradiction and returns False at once.
        If blnTechnoAreaOnly And blnCustomAreaOnly Then Exit Function
        If strOnlyForArea = "" Then
            If Not blnCustomAreaOnly Then
                ' Each recursive call checks a single area with only the matching flag set, so it
                ' falls into the area branch below.
                AnyAvailableUpdates = AnyAvailableUpdates("intranet", True)
                If AnyAvailableUpdates Then Exit Function
                AnyAvailableUpdates = AnyAvailableUpdates("brimeria", True)
                If AnyAvailableUpdates Then Exit Function
            End If
            If Not blnTechnoAreaOnly Then
                ' For custom updaters the element's "name" attribute is the lookup key; the
                ' updater itself is later queried with its "area" property.
                objNL = AppSettings.CustUpdaterGetNodeList()
                If objNL Is Nothing Then Exit Function
                For Each objElm In objNL
                    AnyAvailableUpdates = AnyAvailableUpdates(objElm.getAttribute("name"), , True)
                    If AnyAvailableUpdates Then Exit Function
                Next
            End If
        Else
            ' Called with an area but neither flag, both blocks are skipped and the result stays
            ' False. Names other than "intranet" and "brimeria" also stay False here.
            If blnTechnoAreaOnly And Not AppSettings.BasicActuOff Then
                Select Case strOnlyForArea
                    Case "intranet"
                        ' Beta releases count only when beta updates are enabled: "all" includes
                        ' them, "no" leaves them out. An update exists when the available number
                        ' exceeds the installed one.
                        AnyAvailableUpdates = rpUpdater.GetAvailableAreaVersionNo(strOnlyForArea, False, _
                                        IIf(rpSettings.AppSettings.BasicActuBetaV, "all", "no")) > AppSettings.BasicVersionOfIntranet
                    Case "brimeria"
                        AnyAvailableUpdates = rpUpdater.GetAvailableAreaVersionNo(strOnlyForArea, False, _
                                        IIf(rpSettings.AppSettings.BasicActuBetaV, "all", "no")) > AppSettings.BasicVersionOfBrimeria
                End Select
            End If
            If blnCustomAreaOnly And Not AppSettings.CustUpdatersOff Then
                objUpdater = New CdatUpdater
                lngIdx = AppSettings.CustUpdaterNameIndex(strOnlyForArea)
                ' An unknown custom name has no index and reports no updates.
                If lngIdx < 0 Then Exit Function
                ' A fresh updater per call, pointed at this custom entry's server.
                objUpdater.DownloadUrl = AppSettings.CustUpdaterGetProperty(lngIdx, "server")
                AnyAvailableUpdates = objUpdater.GetAvailableAreaVersionNo(AppSettings.CustUpdaterGetProperty(lngIdx, "area"), True, _
                               IIf(rpSettings.AppSettings.CustUpdatersBetaV, "all", "no")) > rpU.ConvStrToLngLng( _
                               AppSettings.CustUpdaterGetProperty(lngIdx, "version"))
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns "none" when no updates are enabled, and "complete" when brimeria or intranet has never
    ''' been installed (version 0). Otherwise it returns the range reported by the updater, where
    ''' "default" becomes "complete".
    ''' </summary>
    Public ReadOnly Property UpdateStatus As String
        Get
            Dim objNL As MSXML2.IXMLDOMNodeList
            Dim objElm As MSXML2.IXMLDOMElement
            Dim objUpdater As CdatUpdater
            Dim strArea As String
            Dim blnITAV, blnCMEV As Boolean
            Dim lngVer As Long
            UpdateStatus = "none"
            ' Nothing to do when the basic updates are off and custom updates are either off or
            ' none are configured.
            If AppSettings.BasicActuOff And (AppSettings.CustUpdatersOff Or AppSettings.CustUpdaterGetNodeList().length = 0) Then
                Exit Property
            End If
            ' A version of 0 means that area was never installed, so a full installation is
            ' reported without asking any server.
            If AppSettings.BasicVersionOfBrimeria = 0 Or AppSettings.BasicVersionOfIntranet = 0 Then
                UpdateStatus = "complete"
                Exit Property
            End If
            ' Each flag is True only if the updater offers a higher number and basic updates are
            ' enabled.
            blnITAV = rpUpdater.GetAvailableAreaVersionNo("intranet", False, IIf(rpSettings.AppSettings.BasicActuBetaV, "all", "no")) _
                    > AppSettings.BasicVersionOfIntranet And Not AppSettings.BasicActuOff
            blnCMEV = rpUpdater.GetAvailableAreaVersionNo("brimeria", False, IIf(rpSettings.AppSettings.BasicActuBetaV, "all", "no")) _
                    > AppSettings.BasicVersionOfBrimeria And Not AppSettings.BasicActuOff
            ' Brimeria is checked first. Intranet and custom areas are checked only while the result
            ' is not already "default" or "complete".
            If blnCMEV Then
                UpdateStatus = rpUpdater.GetAreaUpdatesRange("brimeria", AppSettings.BasicVersionOfBrimeria, _
                        IIf(rpSettings.AppSettings.BasicActuBetaV, "all", "no"))
            End If
            If UpdateStatus <> "default" And UpdateStatus <> "complete" Then
                If blnITAV Then
                    UpdateStatus = rpUpdater.GetAreaUpdatesRange("intranet", AppSettings.BasicVersionOfIntranet, _
                            IIf(rpSettings.AppSettings.BasicActuBetaV, "all", "no"))
                End If
            End If
            ' Entries are checked in list order, and one updater is reused while consecutive
            ' entries share a server. Entries missing an area or server are skipped. Each entry
            ' with updates overwrites the result, so the last one decides unless "complete" ends
            ' the loop.
            If Not AppSettings.CustUpdatersOff And UpdateStatus <> "default" And UpdateStatus <> "complete" Then
                objUpdater = New CdatUpdater
                objNL = AppSettings.CustUpdaterGetNodeList()
                For Each objElm In objNL
                    If objUpdater.DownloadUrl <> rpU.GetAttribute(objElm, "server") Then
                        objUpdater = New CdatUpdater
                        objUpdater.DownloadUrl = rpU.GetAttribute(objElm, "server")
                    End If
                    strArea = rpU.GetAttribute(objElm, "area")
                    If strArea <> "" And objUpdater.DownloadUrl <> "" Then
                        lngVer = rpU.ConvAttrToLngLng(objElm, "version")
                        ' A stored version of 0 passes True as the second argument, while any
                        ' installed version passes False.
                        If objUpdater.GetAvailableAreaVersionNo(strArea, IIf(lngVer = 0, True, False), _
                                IIf(rpSettings.AppSettings.CustUpdatersBetaV, "all", "no")) > lngVer Then
                            UpdateStatus = objUpdater.GetAreaUpdatesRange(strArea, lngVer, IIf(rpSettings.AppSettings.CustUpdatersBetaV, "all", "no"))
                            If UpdateStatus = "default" Then UpdateStatus = "normal" ' some updates were available for custom package
                            If UpdateStatus = "complete" Then
                                Exit For ' more updates are available already 
                            End If
                        End If
                    End If
                Next
            End If
            If UpdateStatus = "default" Then
                UpdateStatus = "complete" ' nothing to update
            End If
        End Get
    End Property
    ''' <summary>
    ''' Marks the end of the step before strStatusDone: "1" stamps the CreationStepsXDSCmpl end
    ''' time, and so on, until "5" stamps the install end time. SetCreationStatus then moves the
    ''' status on, clears later steps and saves, and a second save decides the result. For example
    ''' PrepareCreateStatus("2") starts the cloud step and SetStatusDone("3") closes it. Unknown
    ''' values return False with nothing changed.
    ''' </summary>
    Public Function SetStatusDone(ByRef strStatusDone As String) As Boolean
        SetStatusDone = False
        With mobjConfigVer
            Select Case strStatusDone
                Case "1"
                    .CreationStepsXDSCmplEndTime = Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH-mm-ss")
                Case "2"
                    .CreationStepsDADCrtEndTime = Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH-mm-ss")
                Case "3"
                    .CreationStepsCloudDistribEndTime = Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH-mm-ss")
                Case "4"
                    .CreationStepsPagesCrtEndTime = Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH-mm-ss")
                Case "5"
                    .CreationStepsInstallEndTime = Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH-mm-ss")
                Case Else
                    Exit Function
            End Select
        End With
        SetCreationStatus(strStatusDone)
        ' A failed save keeps False, with the error already copied into RpError.
        If Not SaveAppAndVersionSetts Then
        Else
            SetStatusDone = True
        End If
    End Function
    ''' <summary>
    ''' Clears the stored data of step strStatus and every later step: "0" clears all five, "4" only
    ''' install, "5" none. It then writes the status to both the configuration and the last version
    ''' (index VersionsCount - 1) of the application settings, and saves unless blnDontSaveChng is
    ''' True. Unknown values change nothing.
    ''' </summary>
    Friend Sub SetCreationStatus(ByRef strStatus As String, Optional ByRef blnDontSaveChng As Boolean = False)
        With mobjConfigVer
            Select Case strStatus
                Case "0"
                    .ClearCrtStepXDSCpl()
                    .ClearCrtStepDADCrt()
                    .ClearCrtStepCldDistr()
                    .ClearCrtStepPagesCrt()
                    .ClearCrtStepInstall()
                Case "1"
                    .ClearCrtStepDADCrt()
                    .ClearCrtStepCldDistr()
                    .ClearCrtStepPagesCrt()
                    .ClearCrtStepInstall()
                Case "2"
                    .ClearCrtStepCldDistr()
                    .ClearCrtStepPagesCrt()
                    .ClearCrtStepInstall()
                Case "3"
                    .ClearCrtStepPagesCrt()
                    .ClearCrtStepInstall()
                Case "4"
                    .ClearCrtStepInstall()
                Case "5"
                Case Else
                    Exit Sub
            End Select
        End With
        mobjConfigVer.CreationStatus = strStatus
        mobjAppSettings.VersionsVersionSetProperty(mobjAppSettings.VersionsCount - 1, "status", strStatus)
        If Not blnDontSaveChng Then SaveAppAndVersionSetts()
    End Sub
    ''' <summary>
    ''' The application settings are always saved first, and the configuration only when it is
    ''' loaded. The first failure stops the method, so a failing configuration save leaves the
    ''' application settings already written.
    ''' </summary>
    Public Function SaveAppAndVersionSetts() As Boolean
        With AppSettings
            .Save()
            If .RpError.Number <> 0 Then
                mobjError.AdoptContent(.RpError)
                Exit Function
            End If
        End With
        With ConfigVer
            If .Loaded Then
                .Save()
                If .RpError.Number <> 0 Then
                    mobjError.AdoptContent(.RpError)
                    Exit Function
                End If
            End If
        End With
        SaveAppAndVersionSetts = True
    End Function
    ''' <summary>
    ''' Prepares the last version for creation and returns True only if every step succeeds. It
    ''' needs a loaded client with valid folders and an open last version, offering to establish one
    ''' if there is none or it is closed. It makes sure the version folder and its develop subfolder
    ''' exist, and loads the configuration or offers a fresh one. It copies folder, server and
    ''' version data into the configuration, then saves the configuration and then the application
    ''' settings.
    ''' </summary>
    Public Function IsPossibleToStartCreation(Optional ByRef blnFromBegining As Boolean = False) As Boolean
        If Not AppSettings.Loaded Then

            With mobjError
                .ClassName = "CblvSettings"
                .Description = rpLang("CblvSettings", 3, 1, 1)
                .Number = 503
                .ProcedureName = "StartWizard"
            End With
            Exit Function
        End If
        If Not AppSettings.AreReplicFolderswValid Then
            With mobjError
                .ClassName = "CblvSettings"
                .Description = rpLang("CblvSettings", 3, 2, 1) & vbCrLf & "Ref: " & rpU.TestedDir
                .Number = 504
                .ProcedureName = "StartWizard"
            End With
            Exit Function
        End If
        ' check of last version
        With AppSettings
            If .VersionsCount < 1 Then
                If MsgBox(rpLang("CblvSettings", 3, 3, 1), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then
                    ' Any prompt answered No, or a cancelled new version, returns False without
                    ' setting a new error.
                    If Not EstablishNewVersion() Then Exit Function
                Else
                    Exit Function
                End If
            End If
            If .VersionsLastVersionPropertyValue("status") = "5" Then
                If MsgBox(rpLang("CblvSettings", 3, 4, 1), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then
                    If Not EstablishNewVersion() Then Exit Function
                Else
                    Exit Function
                End If
            End If
            ' Without a subfolder there is no version folder to create, so creation is refused.
            If .VersionsLastVersionPropertyValue("subfolder") = "" Then
                With mobjError
                    .ClassName = "CblvSettings"
                    .Description = rpLang("CblvSettings", 3, 5, 1)
                    .Number = 505
                    .ProcedureName = "IsPossibleToStartCreation"
                End With
                Exit Function
            Else
                ' The version folder is created when rpU.MyDir does not return the subfolder name
                ' itself.
                If rpU.MyDir(.BasicReplicFoldersVersions & "\" & .VersionsLastVersionPropertyValue("subfolder"), FileAttribute.Directory) _
                        <> .VersionsLastVersionPropertyValue("subfolder") Then
                    ' The error jump covers only MkDir; resetting it right after keeps later
                    ' errors from being routed to the folder-creation message.
                    On Error GoTo L0
                    MkDir(.BasicReplicFoldersVersions & "\" & .VersionsLastVersionPropertyValue("subfolder"))
                    On Error GoTo 0
                End If
                ' The develop subfolder is created when rpU.MyDir returns an empty result for it.
                If rpU.MyDir(.BasicReplicFoldersVersions & "\" & .VersionsLastVersionPropertyValue("subfolder") _
                             & "\" & System.SfDevelop, FileAttribute.Directory) = "" Then
                    On Error GoTo L0
                    MkDir(.BasicReplicFoldersVersions & "\" & .VersionsLastVersionPropertyValue("subfolder") _
                          & "\" & System.SfDevelop)
                    On Error GoTo 0
                End If
            End If
        End With
        If Not ConfigVer.Loaded Then
            If Not mobjConfigVer.Load() Then
                mobjError.AdoptContent(ConfigVer.RpError)
                ' Choosing OK discards the load error and continues with an empty configuration;
                ' anything else returns False with the load error kept.
                If MsgBox(mobjError.Description & vbCrLf & vbCrLf & rpLang("CblvSettings", 2, 12, 1), MsgBoxStyle.OkCancel) <> _
                                MsgBoxResult.Ok Then
                    Exit Function
                Else
                    mobjError.Number = 0
                    ConfigVer.SetAsNew()
                End If
            End If
        End If
        ' The configuration already records the version as closed, so that is mirrored into the
        ' application settings before offering a new version.
        If ConfigVer.CreationStatus = "5" Then
            AppSettings.VersionsLastVersionSetProperty("status", "5")
            AppSettings.Save()
            If MsgBox(rpLang("CblvSettings", 3, 6, 1), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then
                If Not EstablishNewVersion() Then Exit Function
            Else
                Exit Function
            End If
        Else
            If blnFromBegining Then
                ' With blnFromBegining, any creation status above 0, for example "3", resets
                ' ConfigVer.VersionStatus to "0".
                If rpU.ConvertToInt(ConfigVer.CreationStatus) > 0 Then
                    ConfigVer.VersionStatus = "0"
                End If
            End If
        End If
        ' Automatic finishing is switched off at the start of every creation run.
        ConfigVer.CreationAutoFinish = False
        ' Folder paths always come from the application settings, while the server and
        ' ask-before-close values below are filled only where the configuration has none, so
        ' values already in the configuration take precedence.
        ConfigVer.FoldersAppSyst = AppSettings.BasicReplicFoldersAppSyst
        ConfigVer.FoldersSystem = AppSettings.BasicReplicFoldersSystem
        ConfigVer.FoldersVersion = AppSettings.BasicReplicFoldersVersions & "\" & AppSettings.VersionsLastVersionPropertyValue("subfolder")
        If ConfigVer.FoldersServerOnLineNode.text = "" Then ConfigVer.FoldersServerOnLine = AppSettings.BasicServerFoldersIsOnLine
        If ConfigVer.CreationAskBeforeCloseVerNode.text = "" Then ConfigVer.CreationAskBeforeCloseVer = AppSettings.BasicAskBeforeCloseVer
        If ConfigVer.FoldersServerWebRoot = "" Then ConfigVer.FoldersServerWebRoot = AppSettings.BasicServerFoldersWebRoot
        If ConfigVer.FoldersServerDatabase = "" Then ConfigVer.FoldersServerDatabase = AppSettings.BasicServerFoldersDatabase
        ' When no main XDS input is set, it defaults to every .xds file in the application system
        ' folder.
        If rpU.GetChildNdText(ConfigVer.CreationInputsXDS, "main") = "" Then
            rpU.SetChildNdText(ConfigVer.CreationInputsXDS, "main", AppSettings.BasicReplicFoldersAppSyst & "\*.xds")
        End If
        ConfigVer.FoldersVersionSubFolder = AppSettings.VersionsLastVersionPropertyValue("subfolder")
        ConfigVer.VersionMajor = AppSettings.VersionsLastVersionPropertyValue("major")
        ConfigVer.VersionMinor = AppSettings.VersionsLastVersionPropertyValue("minor")
        ConfigVer.VersionRevision = AppSettings.VersionsLastVersionPropertyValue("revision")
        ' The last version's status is copied from the configuration, which keeps the two status
        ' records in step.
        AppSettings.VersionsVersionSetProperty(AppSettings.VersionsCount - 1, "status", ConfigVer.CreationStatus)
        AppSettings.VersionsVersionSetProperty(AppSettings.VersionsCount - 1, "creator", rpData.CreatorName)
        ConfigVer.CreationCreatorID = rpData.CreatorName
        ' The configuration is saved before the application settings, so a failure here leaves the
        ' application settings unsaved.
        If Not ConfigVer.Save() Then
            mobjError.AdoptContent(ConfigVer.RpError)
            Exit Function
        End If
        AppSettings.Save()
        If AppSettings.RpError.Number <> 0 Then
            mobjError.AdoptContent(AppSettings.RpError)
            Exit Function
        End If
        IsPossibleToStartCreation = True ' other checks
        Exit Function
' Reached only when MkDir fails while creating a version folder.
L0:
        IsPossibleToStartCreation = False
        With mobjError
            .ClassName = "CblvSettings"
            .Description = rpLang("CblvSettings", 3, 7, 1)
            .Number = 506
            .ProcedureName = "IsPossibleToStartCreation"
        End With
    End Function
    ''' <summary>
    ''' Only the loaded client and valid folders are checked. The error text chosen above becomes
    ''' the error description.
    ''' </summary>
    Public Function IsPossibleToStartUpdating() As Boolean
        Dim strErrorTextForUser As String
        If Not AppSettings.Loaded Then
            strErrorTextForUser = rpLang("CblvSettings", 3, 8, 1)
        Else
            If Not AppSettings.AreReplicFolderswValid Then
                strErrorTextForUser = rpLang("CblvSettings", 3, 2, 1) & vbCrLf & "Ref: " & rpU.TestedDir
            Else
                IsPossibleToStartUpdating = True ' other checks
                Exit Function
            End If
        End If
        ' Number 506 is also used by IsPossibleToStartCreation for folder creation, so only
        ' ProcedureName tells the two apart.
        With mobjError
            .ClassName = "CblvSettings"
            .Description = strErrorTextForUser
            .Number = 506
            .ProcedureName = "IsPossibleToStartUpdating"
        End With
    End Function
    ''' <summary>
    ''' Compiling needs a loaded client, valid folders, at least one version and a closed ("5") last
    ''' version. Unlike the creation check, the folder and server values are copied into the
    ''' configuration unconditionally, overwriting what it held. A configuration that fails to load
    ''' returns False with its own error instead of number 510.
    ''' </summary>
    Public Function IsPossibleToStartCompiling() As Boolean
        Dim strErrorTextForUser As String
        If Not AppSettings.Loaded Then
            strErrorTextForUser = rpLang("CblvSettings", 3, 8, 1)
        Else
            If Not AppSettings.AreReplicFolderswValid Then
                strErrorTextForUser = rpLang("CblvSettings", 3, 2, 1) & vbCrLf & "Ref: " & rpU.TestedDir
            Else
                With AppSettings
                    If .VersionsCount < 1 Then
                        strErrorTextForUser = rpLang("CblvSettings", 3, 10, 1)
                    ElseIf .VersionsLastVersionPropertyValue("status") <> "5" Then
                        strErrorTextForUser = rpLang("CblvSettings", 3, 11, 1)
                    Else ' all required values are available
                        ' The configuration is loaded only if it is not already in memory, so a
                        ' configuration set through SetConfigVersion is kept.
                        If Not ConfigVer.Loaded Then
                            If Not mobjConfigVer.Load() Then
                                mobjError.AdoptContent(ConfigVer.RpError)
                                Exit Function
                            End If
                        End If

                        ConfigVer.FoldersAppSyst = AppSettings.BasicReplicFoldersAppSyst
                        ConfigVer.FoldersSystem = AppSettings.BasicReplicFoldersSystem
                        ConfigVer.FoldersVersion = AppSettings.BasicReplicFoldersVersions & "\" & AppSettings.VersionsLastVersionPropertyValue("subfolder")
                        ConfigVer.FoldersServerOnLine = AppSettings.BasicServerFoldersIsOnLine
                        ConfigVer.FoldersServerWebRoot = AppSettings.BasicServerFoldersWebRoot
                        ConfigVer.FoldersServerDatabase = AppSettings.BasicServerFoldersDatabase
                        ConfigVer.FoldersVersionSubFolder = AppSettings.VersionsLastVersionPropertyValue("subfolder")
                        If Not ConfigVer.Save() Then
                            mobjError.AdoptContent(ConfigVer.RpError)
                            Exit Function
                        End If ' set last version values to configuration
                        AppSettings.Save()
                        IsPossibleToStartCompiling = True ' other checks
                        Exit Function
                    End If
                End With
            End If
        End If
        With mobjError
            .ClassName = "CblvSettings"
            .Description = strErrorTextForUser
            .Number = 510
            .ProcedureName = "IsPossibleToStartCompiling"
        End With
    End Function
    ''' <summary>
    ''' Has the same gates as IsPossibleToStartCompiling but different messages, and it only ensures
    ''' the configuration is loaded, writing nothing back.
    ''' </summary>
    Public Function IsPossibleToStartRecopyInstall() As Boolean
        Dim strErrorTextForUser As String
        If Not AppSettings.Loaded Then
            strErrorTextForUser = rpLang("CblvSettings", 4, 1, 1)
        Else
            If Not AppSettings.AreReplicFolderswValid Then
                strErrorTextForUser = rpLang("CblvSettings", 3, 2, 1) & vbCrLf & "Ref: " & rpU.TestedDir
            Else
                With AppSettings
                    If .VersionsCount < 1 Then
                        strErrorTextForUser = rpLang("CblvSettings", 4, 3, 1)
                    ElseIf .VersionsLastVersionPropertyValue("status") <> "5" Then
                        strErrorTextForUser = rpLang("CblvSettings", 4, 4, 1) & vbCrLf & rpLang("CblvSettings", 4, 4, 2)
                    Else ' all required values are available
                        If Not ConfigVer.Loaded Then
                            If Not mobjConfigVer.Load() Then
                                mobjError.AdoptContent(ConfigVer.RpError)
                                Exit Function
                            End If
                        End If
                        IsPossibleToStartRecopyInstall = True ' other checks
                        Exit Function
                    End If
                End With
            End If
        End If
        With mobjError
            .ClassName = "CblvSettings"
            .Description = strErrorTextForUser
            .Number = 510
            .ProcedureName = "IsPossibleToStartRecopyInstall"
        End With
    End Function



#Region "Property Declarations"
    ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property
    ''' <summary>
    ''' Nothing after a failed LoadSystemAndLanguage, which sets the backing field to Nothing.
    ''' </summary>
    ReadOnly Property System() As CdatRpSystemNames
        Get
            System = mobjSystem
        End Get
    End Property
    ''' <summary>
    ''' Returns exactly what System returns.
    ''' </summary>
    ReadOnly Property System_Renamed() As CdatRpSystemNames
        Get
            System_Renamed = System
        End Get
    End Property
    ReadOnly Property AppSettings() As CdatAppSets
        Get
            AppSettings = mobjAppSettings
        End Get
    End Property
    ReadOnly Property ConfigVer() As CdatConfigVer
        Get
            ConfigVer = mobjConfigVer
        End Get
    End Property
    ReadOnly Property AppInitTemp() As CdatXML
        Get
            If mobjAppInitTemp Is Nothing Then
                mobjAppInitTemp = New CdatXML
            End If
            AppInitTemp = mobjAppInitTemp
        End Get
    End Property
    ''' <summary>
    ''' Creates an empty configuration on first read and returns the same one afterwards.
    ''' </summary>
    ReadOnly Property ConfigVerLbo() As CdatConfigVer
        Get
            If mobjConfigVerLbo Is Nothing Then
                mobjConfigVerLbo = New CdatConfigVer
            End If
            ConfigVerLbo = mobjConfigVerLbo
        End Get
    End Property
    ReadOnly Property LangLoaded() As Boolean
        Get
            LangLoaded = mobjLang.Loaded
        End Get
    End Property
    ''' <summary>
    ''' Reads the language document root directly, without checking LangLoaded first.
    ''' </summary>
    ReadOnly Property LangElem() As MSXML2.IXMLDOMElement
        Get
            LangElem = mobjLang.DocumentElement
        End Get
    End Property
    ''' <summary>
    ''' Only the application settings' Changed flag counts; unsaved configuration changes do not
    ''' trigger the save prompt in CheckOfSave.
    ''' </summary>
    ReadOnly Property IsAnySettingUnsaved() As Boolean
        Get
            If mobjAppSettings.Changed Then
                IsAnySettingUnsaved = True
                Exit Property
            End If
            IsAnySettingUnsaved = False
        End Get
    End Property
    Property LangCode() As String
        Get
            LangCode = mstrLangCode
        End Get
        Set(ByVal Value As String)
            mstrLangCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Loads "syst-srv-cfg-str" on first use and caches it. A failed load, or a root element not
    ''' named "server-config-structure", gives Nothing on that read. After a successful load every
    ''' later read returns the cached root without touching the file.
    ''' </summary>
    ReadOnly Property SrvCfgStructureElem() As MSXML2.IXMLDOMElement
        Get
            SrvCfgStructureElem = Nothing
            Dim objLoadedXML As MSXML2.DOMDocument60 = Nothing
            If Not mobjSrvCfgStr.Loaded Then
                If Not mobjSrvCfgStr.Load("syst-srv-cfg-str") Then Exit Property
                If mobjSrvCfgStr.DocumentElement.nodeName <> "server-config-structure" Then
                    ' new version of loaded structure
                    mobjSrvCfgStr.SetContent(objLoadedXML)
                    Exit Property
                End If
            End If
            SrvCfgStructureElem = mobjSrvCfgStr.DocumentElement
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing for an empty name or a missing structure. A name containing ".." becomes a
    ''' prefix search on the text before "..": it picks the first group/setting whose name starts
    ''' with that prefix but is not exactly the prefix. Any other name must match a setting's name
    ''' exactly.
    ''' </summary>
    Public Function SrvCfgGetSettingElem(ByVal strSettName As String) As MSXML2.IXMLDOMElement
        SrvCfgGetSettingElem = Nothing
        If SrvCfgStructureElem Is Nothing Then Exit Function
        If strSettName = "" Then Exit Function
        If InStr(strSettName, "..") > 0 Then
            strSettName = rpU.SubstrBefore(strSettName, "..")
            SrvCfgGetSettingElem = SrvCfgStructureElem.selectSingleNode("group/setting" & _
                       "[starts-with(@name,'" & strSettName & "') and @name!='" & strSettName & "']")
        Else
            SrvCfgGetSettingElem = SrvCfgStructureElem.selectSingleNode("group/setting[@name='" & strSettName & "']")
        End If
    End Function
    ' method prepares a structure for a text file that completes server settings; in source schema are members in this order: group-lang-code setting-short-name setting-value
    Public Function SrvCfgWriteTextFile(ByVal strDestination As String) As Boolean
        ' Builds the file as an array of lines: a commented title block, then a section per group,
        ' and for each named setting a comment line followed by a "name = value" line.
        Dim objP, objS As MSXML2.IXMLDOMElement
        Dim arrText() As String = {}, strS As String
        SrvCfgWriteTextFile = False
        If strDestination = "" Then Exit Function
        rpU.AddStringToArray(arrText, "#------------------------------------------------------------------------")
        rpU.AddStringToArray(arrText, "#  " & rpLang("frmAppSettsDetail", 52, 10, 1))
        rpU.AddStringToArray(arrText, "#------------------------------------------------------------------------")
        rpU.AddStringToArray(arrText, "")
        ' Only groups with at least one setting whose name attribute is non-empty get a section;
        ' settings without a name are skipped the same way below.
        For Each objP In SrvCfgStructureElem.selectNodes("group[setting[@name[.!='']]]")
            rpU.AddStringToArray(arrText, "")
            strS = rpU.GetAttribute(objP, "name")
            If strS = "" Then strS = "setting group"
            ' The dash run after the group name shrinks with its length, so "mail" (4 characters)
            ' gets 56 dashes and the header width stays roughly constant.
            rpU.AddStringToArray(arrText, "#  -----  " & strS & "  " & Left("------------------------------------------------------------", 60 - Len(strS)))
            For Each objS In objP.selectNodes("setting[@name[.!='']]")
                strS = objS.getAttribute("name")
                rpU.AddStringToArray(arrText, "")
                ' The description text is looked up in the language table by the setting's
                ' "lang-no" attribute.
                rpU.AddStringToArray(arrText, "#  " & rpLang("frmAppSettsDetail", 60, _
                            rpU.ConvAttrToLng(objS, "lang-no"), 1))
                ' A setting that is switched off is still written with its value, but prefixed by
                ' "#" so the line is commented out.
                rpU.AddStringToArray(arrText, IIf(AppSettings.SrvCfgIsSettingOn(strS), "", "#") & strS & " = " & _
                        AppSettings.SrvCfgGetSettingValue(strS))
            Next
        Next
        ' The destination's folder path is prepared before the text is written.
        rpU.MakeFolderWay(strDestination, False, True)
        ' Lines are joined with CR LF, and True is returned only when the plain-text save
        ' succeeds.
        If rpU.SavePlainText(strDestination, Join(arrText, vbCrLf)) Then
            SrvCfgWriteTextFile = True
        Else
            Exit Function
        End If
    End Function
#End Region
End Class
