' Builds a new application's working setup from the template in rpTransfer.rpSettings.AppInitTemp.
' It reads the server address, folder names, the application name and the clone options, checks
' them, and writes server and interface settings into AppSettings. It then creates the work
' folders, saves the configuration file, the main data file and the roles file, and, in clone
' mode, stores the two history files. StartDoing runs InitAppSettingsAndFolders and then reports
' any error left in mobjError to the wizard protocol. Validation failures show a message and
' return, while failures after writing starts jump to ErrHandl, the only place mobjError is
' filled.
Option Compare Text

Friend Class CblvInitAppSettsMaster
    Implements _CMainCLASS
    
    ''' <summary>
    ''' Error state shared by InitAppSettingsAndFolders, StartDoing and the RpError property; it is
    ''' written only at ErrHandl, by copying AppSettings' error.
    ''' </summary>
    Private mobjError As New CError

    Private Sub _CMainCLASS_ShowDetails() Implements _CMainCLASS.ShowDetails

    End Sub

    Private Sub _CMainCLASS_StartDoing() Implements _CMainCLASS.StartDoing
        Call InitAppSettingsAndFolders()
        ' VB's And evaluates both sides. The description is logged only when an error was adopted
        ' and the version config asks for a creation protocol, so checks that only showed a
        ' message box leave nothing in the protocol.
        If mobjError.Number <> 0 And rpTransfer.rpSettings.ConfigVer.CreationDoProtocol = True Then
            Call rpTransfer.rpFrmLdr.Wizard.FormDoing.ProtocolObj.AddLine(mobjError.Description, False, "")
        End If
    End Sub

    Public Sub InitAppSettingsAndFolders()
        Dim sIntrClientWebURI As String
        Dim sIntrMainClienFldr, sIntrMainServFldr1, sIntrRelClienFldr1 As String
        Dim sIntrClientInitXDS, sIntrClientInitXRL As String
        Dim sIntrWorkFldr, sIntrAppName As String
        Dim bIntrTrueXDSesChoosen As Boolean
        Dim docTestXDS, docTestXRL As MSXML2.DOMDocument60
        Dim objXmlClientInitXRLTypesNodeList As MSXML2.IXMLDOMNodeList
        Dim objClientInitXRLType As MSXML2.IXMLDOMElement
        Dim bIntrOkSetContent As Boolean
        Dim objIntrDAD As CdatDAD
        Dim objIntrXDS As CdatXDS
        Dim sIntrThisXDSname As String
        Dim sIntrNewXCFname As String
        Dim sIntrWebRoot As String
        Dim objXDS As CdatXML
        Dim arrIntrWs() As String, arrITZ() As String
        Dim sIntrErrorToConfTemp As String
        Dim sIntrExFunc As String
        
        ' The template's root element supplies the server address, the versions folder, the two
        ' client folders, the two clone source files, the work folder and the application name;
        ' each value is trimmed, so whitespace-only entries compare equal to "" below.
        sIntrClientWebURI = Trim( _
            rpTransfer.rpU.GetChildNdAttr( _
            rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
            "server", _
            "address"))

        sIntrMainServFldr1 = Trim( _
            rpTransfer.rpU.GetChildNdText( _
            rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
            "versions-folder"))

        sIntrMainClienFldr = Trim( _
            rpTransfer.rpU.GetChildNdAttr( _
            rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
            "config-folders", _
            "data"))

        sIntrRelClienFldr1 = Trim( _
            rpTransfer.rpU.GetChildNdAttr( _
            rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
            "config-folders", _
            "main"))

        sIntrClientInitXDS = Trim( _
            rpTransfer.rpU.GetChildNdAttr( _
            rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
            "clone", _
            "xds-file"))

        sIntrClientInitXRL = Trim( _
            rpTransfer.rpU.GetChildNdAttr( _
            rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
            "clone", _
            "xrl-file"))

        sIntrWorkFldr = Trim( _
            rpTransfer.rpU.GetChildNdText( _
            rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
            "work-folder"))

        sIntrAppName = Trim( _
            rpTransfer.rpU.GetChildNdText( _
            rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
            "app-name"))

        ' Prefix put in front of both address error messages further down.
        sIntrExFunc = rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 1, 1, False, "", False)

        ' Clone mode is on only when clone@done reads "true". It decides whether the data and
        ' roles files come from the template's file paths or from the "est-xds" and "est-xrl"
        ' sources, and whether history files are imported.
        bIntrTrueXDSesChoosen = ( _
            Trim( _
            LCase(rpTransfer.rpU.GetChildNdAttr( _
            rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
            "clone", _
            "done"))) = "true")

        ' With async off, load blocks, and its Boolean result tells directly whether the file
        ' loaded.
        docTestXDS = New MSXML2.DOMDocument60
        docTestXDS.async = False

        docTestXRL = New MSXML2.DOMDocument60
        docTestXRL.async = False

        ' The flag is reused by both file-writing steps. objIntrDAD and objIntrXDS start as
        ' Nothing because the history-file loop treats a non-Nothing object as a duplicate.
        bIntrOkSetContent = False
        objIntrDAD = Nothing
        objIntrXDS = Nothing

        ' One CdatXML instance carries the main data file and then the roles file; each is written
        ' by SaveAs before the next SetContent or Load replaces its content.
        objXDS = New CdatXML

        Call frmMain.WizardAddDoneItem( _
            rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 2, 1, False, "", False))

        ' The converted application name becomes the base of the .xcf and .xds file names. A
        ' result shorter than three characters, an empty one included, stops the method before
        ' anything is written.
        sIntrNewXCFname = rpTransfer.rpU. _
            ConvertToQName(sIntrAppName, False, True, False, True, 3, False)
        If sIntrNewXCFname = "" Or Len(sIntrNewXCFname) < 3 Then
            Call MsgBox( _
                rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 3, 1, False, "", False))
            Exit Sub
        End If

        ' In clone mode both source files must load and contain the expected nodes: the XDS needs
        ' the node at XdsFinalDocRef, the XRL at least one /Roles/role. Any Err.Raise lands in the
        ' Catch, which shows one general message for all four checks and returns.
        If bIntrTrueXDSesChoosen Then
            Try
                If (Not docTestXDS.load(sIntrClientInitXDS)) Then
                    Err.Raise(0)
                End If
                If (docTestXDS.selectSingleNode(rpTransfer.rXdU.XdsFinalDocRef) Is Nothing) Then
                    Err.Raise(0)
                End If

                If (Not docTestXRL.load(sIntrClientInitXRL)) Then
                    Err.Raise(0)
                End If
                If (docTestXRL.selectSingleNode("/Roles/role") Is Nothing) Then
                    Err.Raise(0)
                End If

            Catch Exc As Exception
                Call MsgBox( _
                    rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 6, 1, False, "", False))
                Exit Sub
            End Try
        End If

        ' The work folder must be given and PrepareFolder must succeed; both failures return
        ' before any setting is changed.
        If sIntrWorkFldr = "" Then
            Call MsgBox( _
                rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 4, 1, False, "", False))
            Exit Sub
        End If
        If rpTransfer.rpU.PrepareFolder(sIntrWorkFldr) = False Then
            Call MsgBox( _
                rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 5, 1, False, "", False) & _
                sIntrWorkFldr & _
                rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 5, 2, False, "", False))
            Exit Sub
        Else

            ' A trailing backslash is removed because the work folder is later joined as folder &
            ' "\" & name; e.g. "D:\work\" becomes "D:\work", and the default versions folder
            ' becomes "D:\work\versions".
            If Right(sIntrWorkFldr, 1) = "\" Then
                sIntrWorkFldr = Left(sIntrWorkFldr, Len(sIntrWorkFldr) - 1)
            End If

            ' With versions-folder@separate set to "true" an explicit versions folder is required
            ' and is trimmed the same way; otherwise a given value is still used below, untrimmed.
            If rpTransfer.rpU.GetChildNdAttr( _
                rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
                "versions-folder", _
                "separate") = "true" Then
                If sIntrMainServFldr1 = "" Then
                    Call MsgBox(rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 6, 1, False, "", False))
                    Exit Sub
                Else
                    If Right(sIntrMainServFldr1, 1) = "\" Then
                        sIntrMainServFldr1 = Left(sIntrMainServFldr1, Len(sIntrMainServFldr1) - 1)
                    End If
                End If
            End If

            ' The relative client folder falls back to a fixed default, and the main client folder
            ' falls back to the relative one, so both are non-empty from here on.
            If sIntrRelClienFldr1 = "" Then
                sIntrRelClienFldr1 = "C:\alvaro"
            End If

            If sIntrMainClienFldr = "" Then
                sIntrMainClienFldr = sIntrRelClienFldr1
            End If

            ' Unlike the work folder, these two keep a trailing backslash, since subfolder names
            ' such as "web\" are appended directly.
            If Right(sIntrRelClienFldr1, 1) <> "\" Then
                sIntrRelClienFldr1 = sIntrRelClienFldr1 & "\"
            End If
            If Right(sIntrMainClienFldr, 1) <> "\" Then
                sIntrMainClienFldr = sIntrMainClienFldr & "\"
            End If

            With rpTransfer.rpSettings.AppSettings
                If (Left(sIntrClientWebURI, 7) = "http://" _
                    Or Left(sIntrClientWebURI, 8) = "https://") Then
                    If Right(sIntrClientWebURI, 1) <> "/" Then
                        sIntrClientWebURI = sIntrClientWebURI & "/"
                    End If
                    arrIntrWs = Split(sIntrClientWebURI, "/", -1, CompareMethod.Text)
                    arrITZ = Split(sIntrClientWebURI, ".", -1, CompareMethod.Text)
                    If UBound(arrIntrWs) <> 3 Or UBound(arrITZ) <> 2 Then
                        Call MsgBox( _
                            sIntrExFunc & _
                            rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 7, 1, False, "", False), _
                            , rpTransfer.rpData.Caption)
                        Exit Sub
                    End If
                Else
                    Call MsgBox( _
                        sIntrExFunc & _
                        rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 8, 1, False, "", False), _
                        , _
                        rpTransfer.rpData.Caption)
                    Exit Sub
                End If

                ' From here AppSettings is filled in memory; nothing reaches disk until the Save
                ' further down.
                .VersionsCloned = bIntrTrueXDSesChoosen
                .VersionsClonedXds = sIntrClientInitXDS
                .BasicCustomerWebURI = sIntrClientWebURI
                ' The same address goes to the interface setting url-refs/server/@uri and to the
                ' server name. The settings that follow put the web, files, soap, roles and force
                ' directories under the relative client folder, and the input, load, save, export
                ' and import directories under the main client folder.
                .IntrCfgSetSettingValue("url-refs/server/@uri", sIntrClientWebURI)
                .BasicServerFoldersSrvName = sIntrClientWebURI
                .BasicServerFoldersDefaultInit = sIntrMainClienFldr
                .SrvCfgSetSettingValue("WEBROOT", sIntrRelClienFldr1 & "web\")
                .SrvCfgSetSettingValue("FILESROOT", sIntrRelClienFldr1 & "files\")
                .SrvCfgSetSettingValue("SOAP_CONFIG_DIR", sIntrRelClienFldr1 & "soap\")
                .SrvCfgSetSettingValue("DADDIR", sIntrRelClienFldr1 & "dad\roles\")
                .SrvCfgSetSettingValue("EXTFILESROOT", sIntrMainClienFldr & "input-files\")
                .SrvCfgSetSettingValue("LOADFILEDIR", sIntrMainClienFldr & "load-files\")
                .SrvCfgSetSettingValue("SAVEFILEDIR", sIntrMainClienFldr & "save-files\")
                .SrvCfgSetSettingValue("FORCE_IMPORT_DIR", sIntrRelClienFldr1 & "force\")
                .SrvCfgSetSettingValue("EXPORT_DIR", sIntrMainClienFldr & "export\")
                .SrvCfgSetSettingValue("IMPORT_DIR", sIntrMainClienFldr & "import\")
                .SrvCfgSetSettingValue("PORT", "80")
                .SrvCfgSetSettingValue("SPORT", "443")
                .SrvCfgSetSettingValue("HOMEPAGE", "base.htm")
                ' The auth message uses the raw application name, while file and database names
                ' use the converted one.
                .SrvCfgSetSettingValue("AUTHMESSAGE", "alvaro - " & sIntrAppName)
                .SrvCfgSetSettingValue("PASSWORD_SUBSTITUTE_STR", "oooooooooooo")
                .SrvCfgSetSettingValue("CERTHOSTNAME", _
                    rpTransfer.rpU.SubstrBefore( _
                        rpTransfer.rpU.SubstrBefore( _
                            rpTransfer.rpU.SubstrAfter(sIntrClientWebURI, "//") & ":", _
                        ":") & "/", _
                    "/"))
                .SrvCfgSetSettingValue("FOLDERVERSION", "01-01-01")
                .SrvCfgSetSettingValue("CACHEVERIFY", "REQUEST")
                .SrvCfgSetSettingValue("DBCHECK", "TRUE")

                ' The database names use the file name, cut to 15 characters. A 20-character name
                ' keeps its first 15, giving "alvaro_" plus those 15 characters, and "_ARCHIVE"
                ' is added for the archive base.
                sIntrWebRoot = rpTransfer.rpU.ConvertToQName(sIntrNewXCFname, False, False, False, True, 0, False)
                If Len(sIntrWebRoot) > 15 Then sIntrWebRoot = Left(sIntrWebRoot, 15)
                .SrvCfgSetSettingValue("ARCHIVEDBASE", "alvaro_" & sIntrWebRoot & "_ARCHIVE")
                .SrvCfgSetSettingValue("DBASE", "alvaro_" & sIntrWebRoot)
                ' The variable is reused here, so DSN and QUERYDSN are fixed names that do not
                ' depend on the application name.
                sIntrWebRoot = "alvaro"
                .SrvCfgSetSettingValue("DSN", sIntrWebRoot)
                .SrvCfgSetSettingValue("QUERYDSN", sIntrWebRoot & "Query")
                .SrvCfgSetSettingValue("UNICODEDB", "FALSE")
                .SrvCfgSetSettingValue("FILE_LOG", "TRUE")
                .SrvCfgSetSettingValue("DB_LOG", "FALSE")

                .IntrCfgSetSettingValue("company/label/line-1/@normal", rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 5, 1, False, "", False))
                .IntrCfgSetSettingValue("company/label/line-2/@bold", "The Company")

                ' The versions folder is the configured one when present, otherwise "versions"
                ' under the work folder; a MakeFolderWay failure sends control to ErrHandl.
                If sIntrMainServFldr1 <> "" Then
                    .BasicReplicFoldersVersions = sIntrMainServFldr1
                Else
                    .BasicReplicFoldersVersions = sIntrWorkFldr & "\versions"
                End If
                If Not (rpTransfer.rpU.MakeFolderWay(.BasicReplicFoldersVersions, False, False)) Then
                    GoTo ErrHandl
                End If

                Call frmMain.WizardAddDoneItem( _
                    rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 9, 1, False, "", False))

                ' The first save writes the settings into the work folder as the converted name
                ' plus ".xcf". BasicReplicFoldersAppSyst and everything set after it reach disk
                ' only through the second Save further down.
                Call .Save(sIntrWorkFldr & "\" & sIntrNewXCFname & ".xcf")
                If .RpError.Number <> 0 Then
                    GoTo ErrHandl
                End If
                .BasicReplicFoldersAppSyst = sIntrWorkFldr


                ' Wizard progress: the last item is replaced with its finished text before the
                ' next step is added.
                Call frmMain.WizardChangeLastItem( _
                    rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 10, 1, False, "", False))
                Call frmMain.WizardAddDoneItem( _
                    rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 11, 1, False, "", False))

                ' The three system subfolders are created under the work folder; the roles file is
                ' later written into the SfAppData one.
                If Not (rpTransfer.rpU.MakeFolderWay( _
                    sIntrWorkFldr & "\" & rpTransfer.rpSettings.System_Renamed.SfTemps, False, False)) Then
                    GoTo ErrHandl
                End If
                If Not (rpTransfer.rpU.MakeFolderWay( _
                    sIntrWorkFldr & "\" & rpTransfer.rpSettings.System_Renamed.SfAppData, False, False)) Then
                    GoTo ErrHandl
                End If
                If Not (rpTransfer.rpU.MakeFolderWay( _
                    sIntrWorkFldr & "\" & rpTransfer.rpSettings.System_Renamed.SfAppTypes, False, False)) Then
                    GoTo ErrHandl
                End If

                ' In clone mode the tested XDS document is written as the main .xds and also saved
                ' through a CdatXDS under "cloned-merge". Otherwise the "est-xds" source is loaded
                ' and saved as the main .xds. The flag is set only if every step in the chain
                ' succeeds.
                sIntrThisXDSname = sIntrWorkFldr & "\" & sIntrNewXCFname & ".xds"

                If bIntrTrueXDSesChoosen Then
                    If objXDS.SetContent(docTestXDS, "est-xds", "", "", 0, "", False) Then
                        If objXDS.SaveAs(sIntrThisXDSname) Then
                            objIntrXDS = New CdatXDS
                            objIntrXDS.SetContent(docTestXDS, "cloned-merge", False)
                            If objIntrXDS.Save("cloned-merge") Then bIntrOkSetContent = True
                            ' Releasing objIntrXDS matters: otherwise the history loop would see
                            ' it as already set and reject the XDS history file as a duplicate.
                            objIntrXDS = Nothing
                        End If
                    End If
                Else
                    If objXDS.Load("est-xds", "", "", 0, "", False, False) Then
                        If objXDS.SaveAs(sIntrThisXDSname) Then bIntrOkSetContent = True
                    End If
                End If
                If Not (bIntrOkSetContent) Then
                    Call MsgBox( _
                        rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 12, 1, False, "", False) & _
                        rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 12, 2, False, "", False) & _
                        rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 12, 4, False, "", False), _
                        , _
                        rpTransfer.rpData.Caption)
                    Exit Sub
                Else
                    ' The flag is reset after success so that the roles step starts from False.
                    bIntrOkSetContent = False
                End If

                ' The roles file goes into SfAppData under the name FlSystemExistRoles; it comes
                ' from the tested XRL in clone mode and from "est-xrl" otherwise.
                sIntrThisXDSname = sIntrWorkFldr & "\" & _
                    rpTransfer.rpSettings.System_Renamed.SfAppData & "\" & _
                    rpTransfer.rpSettings.System_Renamed.FlSystemExistRoles
                If bIntrTrueXDSesChoosen Then
                    If objXDS.SetContent(docTestXRL, "est-xrl", "", "", 0, "", False) Then
                        If objXDS.SaveAs(sIntrThisXDSname) Then bIntrOkSetContent = True
                    End If
                Else
                    If objXDS.Load("est-xrl", "", "", 0, "", False, False) Then
                        If objXDS.SaveAs(sIntrThisXDSname) Then bIntrOkSetContent = True
                    End If
                End If
                If Not (bIntrOkSetContent) Then
                    Call MsgBox( _
                        rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 12, 2, False, "", False) & _
                        rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 12, 3, False, "", False) & _
                        rpTransfer.rpLang("CblvInitAppSettsMaster", 1, 12, 4, False, "", False), _
                        , _
                        rpTransfer.rpData.Caption)
                    Exit Sub
                End If


                ' The template must list exactly two clone/hist-file entries. Each root element,
                ' DAD or XDS, is accepted only once and any other root raises, so this means one
                ' DAD file and one XDS file, in either order.
                If bIntrTrueXDSesChoosen Then
                    objXmlClientInitXRLTypesNodeList = rpTransfer. _
                        rpSettings.AppInitTemp.SelectNodes("/*/clone/hist-file")
                    If objXmlClientInitXRLTypesNodeList.length <> 2 Then
                        Call MsgBox( _
                            rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 7, 1, False, "", False), _
                            , _
                            rpTransfer.rpData.Caption)
                        Exit Sub
                    End If

                    For Each objClientInitXRLType In objXmlClientInitXRLTypesNodeList
                        Try
                            ' docTestXDS is reused for each history file; the DAD or XDS object is
                            ' saved within the same pass, before the next load replaces the
                            ' document.
                            If (Not docTestXDS.load(objClientInitXRLType.text)) Then
                                Err.Raise(0)
                            End If
                            ' Under Option Compare Text this Select Case also matches the root
                            ' names in any letter case.
                            Select Case docTestXDS.documentElement.nodeName
                                Case "DAD"
                                    If objIntrDAD Is Nothing Then
                                        ' A DAD history file is refused if its the-biggest-id is
                                        ' below 100000, and an XDS one below 10000000; e.g. an XDS
                                        ' file with 9999999 fails and one with 10000000 passes.
                                        If rpTransfer.rpU.ConvAttrToLngLng(docTestXDS.documentElement, "the-biggest-id") < 100000 Then
                                            Err.Raise(0, , rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 9, 1, False, "", False))
                                        End If
                                        objIntrDAD = New CdatDAD
                                        objIntrDAD.SetAsNew()
                                        objIntrDAD.DOM = docTestXDS
                                        If Not (objIntrDAD.Save("cloned")) Then
                                            Err.Raise(0, , objIntrDAD.RpError.Description)
                                        End If
                                    Else
                                        Err.Raise(0, , rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 8, 1, False, "", False))
                                    End If
                                Case "XDS"
                                    If objIntrXDS Is Nothing Then
                                        If rpTransfer.rpU.ConvAttrToLngLng(docTestXDS.documentElement, "the-biggest-id") < 10000000 Then
                                            Err.Raise(0, , rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 11, 1, False, "", False))
                                        End If
                                        objIntrXDS = New CdatXDS
                                        objIntrXDS.SetAsNew("")
                                        objIntrXDS.DOM = docTestXDS
                                        If Not (objIntrXDS.Save("cloned")) Then
                                            Err.Raise(0, , objIntrXDS.RpError.Description)
                                        End If
                                    Else
                                        Err.Raise(0, , rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 10, 1, False, "", False))
                                    End If
                                Case Else
                                    Err.Raise(0, , rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 12, 1, False, "", False))
                            End Select
                        Catch Exc As Exception
                            ' The message shows the failing path and the exception text, which
                            ' carries the description given to Err.Raise. The method then returns,
                            ' with the .xcf, the main .xds and the roles file already written.
                            Call MsgBox( _
                                rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 13, 1, False, "", False) & vbCrLf & _
                                objClientInitXRLType.text & vbCrLf & _
                                Exc.Message, _
                                , _
                                rpTransfer.rpData.Caption)
                            Exit Sub
                        End Try
                    Next
                End If

                .BasicServerFoldersIsOnLine = ( _
                    rpTransfer.rpU.GetChildNdAttr( _
                    rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
                    "server", _
                    "on-line") = "true")

                If .BasicServerFoldersIsOnLine Then
                    .BasicServerFoldersDatabase = rpTransfer.rpU.GetChildNdAttr( _
                        rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
                        "server", _
                        "dad-roles-folder")
                    .BasicServerFoldersWebRoot = rpTransfer.rpU.GetChildNdAttr( _
                        rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
                        "server", _
                        "web-site-folder")
                    If rpTransfer.rpU.IsItHttpPath(.BasicServerFoldersWebRoot) Then
                        .BasicServerFoldersWebDirBln = True
                        .BasicServerFoldersWebDirVal = sIntrMainClienFldr & "update\web"
                    End If
                    If rpTransfer.rpU.IsItHttpPath(.BasicServerFoldersDatabase) Then
                        .BasicServerFoldersDadDirBln = True
                        .BasicServerFoldersDadDirVal = sIntrMainClienFldr & "update\dad\roles"
                    End If
                End If

                .BasicAskBeforeCloseVer = ( _
                    rpTransfer.rpU.GetChildNdAttr( _
                    rpTransfer.rpSettings.AppInitTemp.DocumentElement, _
                    "server", _
                    "confirm-termination") = "true")

                ' The second save uses an empty path, and its error check routes to ErrHandl like
                ' the first.
                .BasicCustomerName = sIntrAppName
                Call .Save("")
                If .RpError.Number <> 0 Then
                    GoTo ErrHandl
                End If

                ' When AppSettings already counts versions, the version config is reset and
                ' pointed at the main .xds as version 1.1.1 with automatic finish; with no
                ' versions this step is skipped.
                If .VersionsCount > 0 Then
                    With rpTransfer.rpSettings.ConfigVer
                        Call .SetAsNew()
                        .CreationAutoFinish = True
                        .CreationUpdateOnly = False
                        .CreationInputsXDSOnlyMain = True
                        .CreationInputsXDSMain = sIntrWorkFldr & "\" & sIntrNewXCFname & ".xds"
                        .VersionMajor = 1
                        .VersionMinor = 1
                        .VersionRevision = 1
                        If Not (.Save("", "")) Then
                            GoTo ErrHandl
                        End If
                    End With
                End If

                Call frmMain.WizardChangeLastItem( _
                    rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 1, 1, False, "", False))

            End With

            ' The success path closes the wizard, shows the finish message and opens the detail
            ' window.
            rpTransfer.rpFrmLdr.Wizard.Close()
            Call MsgBox( _
                rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 2, 1, False, "", False) & vbCrLf & vbCrLf & _
                rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 2, 2, False, "", False))
            Call frmMain.ShowDetailWindow()

        End If


        ' Stops the success path from falling into ErrHandl.
        Exit Sub


' Reached only by GoTo, from a folder-creation failure, a settings-save failure or a version-save
' failure. Only AppSettings' error is copied into mobjError. A failure from MakeFolderWay or
' ConfigVer.Save therefore shows detail, and reaches the StartDoing protocol, only if
' AppSettings.RpError is also non-zero.
ErrHandl:

        If rpTransfer.rpSettings.AppSettings.RpError.Number <> 0 Then
            Call mobjError.AdoptContent(rpTransfer.rpSettings.AppSettings.RpError)
            sIntrErrorToConfTemp = rpTransfer.rpSettings.AppSettings.RpError.Description
        Else
            sIntrErrorToConfTemp = ""
        End If

        Call frmMain.WizardAddDoneItem( _
                rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 3, 1, False, "", False))

        Call MsgBox( _
            rpTransfer.rpLang("CblvInitAppSettsMaster", 2, 4, 1, False, "", False) & _
            IIf(sIntrErrorToConfTemp = "", "", vbCrLf & sIntrErrorToConfTemp))

    End Sub

    ''' <summary>
    ''' Returns the same CError instance every time, so a caller holding it also sees errors adopted
    ''' later.
    ''' </summary>
    Public ReadOnly Property RpError() As CError Implements _CMainCLASS.RpError
        Get
            RpError = mobjError
        End Get
    End Property

    ''' <summary>
    ''' The getter always returns "" and the setter ignores its value.
    ''' </summary>
    Public Property Parameters() As String Implements _CMainCLASS.Parameters
        Get
            Parameters = ""
        End Get
        Set(ByVal Value As String)
            'Nema nikakvih parametara!
        End Set
    End Property
End Class
