' Downloads and applies area updates described by an XML update map fetched from DownloadUrl. The
' updates list is cached lazily in UpdatesElem, per-area file maps are downloaded and merged into
' one map by JoinFileMaps, and the merged map is flattened into "source|target|type" rows for
' download, copy or removal. Install and update hand those rows to frmDownloading, while
' SetFilesByDownloadMap copies from a local folder, writes a fus.xcf status file and forwards
' request files. A separate path transfers branch items to a server through CDatClient, one file
' list per default or update set. Failures return False or Nothing and leave a message in
' mstrError (sError) and details in mstrUpdMapError; Option Compare Text makes the VB string
' comparisons (=, <>, Select Case) case-insensitive.
Option Compare Text

Imports MSXML2
Imports System.Runtime.InteropServices
''' <summary>
''' Each instance holds one cached updates list and one server client; that state changes only
''' through DownloadUrl, ResetAvailabilityStatus and the lazy getters.
''' </summary>
Friend Class CdatUpdater
  ''' <summary>
  ''' DOM the updates list is loaded into; DownloadUpdXml creates it on first use because it is
  ''' passed ByRef while still Nothing.
  ''' </summary>
  Private mobjUpdates As MSXML2.DOMDocument60 = Nothing
  ''' <summary>
  ''' Cached root of mobjUpdates; Nothing means the list is fetched again on the next UpdatesElem
  ''' read.
  ''' </summary>
  Private mobjUpdatesElm As MSXML2.IXMLDOMElement = Nothing
  ''' <summary>
  ''' Availability state read by UpdatesAvailable: "none" is untested, "on" reachable, and any other
  ''' value ("off") unavailable until reset.
  ''' </summary>
  Private mstrUpdSrvStatus As String = "none"
  ''' <summary>
  ''' Created by EnsureQuavarelClient on first need and then shared by every request and transfer
  ''' call.
  ''' </summary>
  Private mobjClient As CDatClient = Nothing

  ''' <summary>
  ''' When non-empty, replaces the configured download root returned by DownloadUrl.
  ''' </summary>
  Private mstrCustomDownUrl As String = ""
  ''' <summary>
  ''' Technical detail of the last map failure (parse reason, exception text or host check error),
  ''' exposed through UpdMapError.
  ''' </summary>
  Private mstrUpdMapError As String = ""
  ''' <summary>
  ''' Message of the last failure; methods set it and return False or Nothing, so callers read it
  ''' after a failed call.
  ''' </summary>
  Private mstrError As String = ""

  Private ALVARO_DOWNLOAD_REF As String = My.Settings.DownloadServerRef
  ''' <summary>
  ''' Name of the list read from each default or updates folder by TransferOneFileListSet.
  ''' </summary>
  Private ALVARO_BT_FILE_LIST As String = "file-list.xml"
  Private ALVARO_UPDATES_FILE As String = "updates.xml"
  ''' <summary>
  ''' With ALVARO_FILE_MAP_SUF this gives the base map name "default.xml" in GetFileRef.
  ''' </summary>
  Private ALVARO_DEFAULT_NAME As String = "default"
  Private ALVARO_FILE_MAP_SUF As String = "xml"
  ''' <summary>
  ''' When False, TransferFromAFile leaves items that already exist on the server untouched and only
  ''' records their keys.
  ''' </summary>
  Private mblnOverwrite As Boolean = True
  ''' <summary>
  ''' Folder of the request file currently being transferred; TransferFromAFile sets it before
  ''' loading.
  ''' </summary>
  Private mstrTransfFolder As String = ""

  ''' <summary>
  ''' Installs a whole area: the map is built from version 0, so every current file of the area is
  ''' listed, and nothing is removed because both remove lists get the same empty array. Returns
  ''' True when nothing needs downloading, otherwise what the download dialog reports.
  ''' </summary>
  Public Function InstallFolder(ByVal strFolderType As String, ByVal strIntoFolderRef As String,
                                Optional ByVal blnIgnoreUpdType As Boolean = False, Optional ByVal strBeta As String = "all") As Boolean
    Dim arrRemoveFolders(-1) As String
    Dim arrDownloadFiles(-1) As String
    Dim objFilletElm As MSXML2.IXMLDOMElement

    InstallFolder = False
    ' The target folder is prepared first; any rpU.sError detail is appended after a blank line,
    ' and the English text is used when no language element is loaded.
    If Not rpU.MakeFolderWay(strIntoFolderRef) Then
      If rpSettings.LangElem Is Nothing Then
        mstrError = "The install folder is not prepared: " & strIntoFolderRef & IIf(rpU.sError <> "", vbNewLine & vbNewLine & rpU.sError, "")
      Else
        mstrError = rpLang("CdatUpdater", 1, 2, 1) & " " & strIntoFolderRef & IIf(rpU.sError <> "", vbNewLine & vbNewLine & rpU.sError, "")
      End If
      Exit Function
    End If

    frmDownloading.Hide()
    objFilletElm = GetDownloadMap(strFolderType, blnOneFolderSrc:=False, strBeta:=strBeta)
    If objFilletElm Is Nothing Then
      If rpSettings.LangElem Is Nothing Then
        ' The message GetDownloadMap left in mstrError is kept and appended after the folder path.
        mstrError = "The install file map has not been completed. " & strIntoFolderRef & IIf(mstrError <> "", vbNewLine & vbNewLine & mstrError, "")
      Else
        mstrError = rpLang("CdatUpdater", 1, 6, 1) & " " & strIntoFolderRef & IIf(mstrError <> "", vbNewLine & vbNewLine & mstrError, "")
      End If
      Exit Function
    End If

    ' Sources become URLs under DownloadUrl/<area> and targets paths under strIntoFolderRef;
    ' ConvertFilesMapToDownList describes the row format.
    ConvertFilesMapToDownList(objFilletElm, DownloadUrl & "/" & strFolderType, strIntoFolderRef, arrDownloadFiles, blnIgnoreUpdType:=blnIgnoreUpdType)
    frmDownloading.FileList = arrDownloadFiles
    frmDownloading.FolderRemoveList = arrRemoveFolders
    frmDownloading.FileRemoveList = arrRemoveFolders
    ' The dialog is shown only when some list has entries; an empty map counts as success.
    If frmDownloading.AnyItemInList Then
      frmDownloading.ShowDialog()
      InstallFolder = frmDownloading.DownloadedAll
    Else
      InstallFolder = True
    End If
  End Function

  ''' <summary>
  ''' Like InstallFolder, but only updates whose area version is at least lngFromVersion are merged,
  ''' and the folder and file remove lists are filled from remove-in entries. The target folder is
  ''' not prepared here.
  ''' </summary>
  Public Function UpdateFolder(ByVal strFolderType As String, ByVal strIntoFolderRef As String, ByVal lngFromVersion As Long,
                    Optional ByVal blnIgnoreUpdType As Boolean = False, Optional ByVal strBeta As String = "all") As Boolean
    Dim arrRemoveFoldersFiles(-1) As String
    Dim arrRemoveFolders(-1) As String
    Dim arrDownloadFiles(-1) As String
    Dim objFilletElm As MSXML2.IXMLDOMElement
    UpdateFolder = False
    frmDownloading.Hide()

    ' A Nothing map leaves GetDownloadMap's message in mstrError.
    objFilletElm = GetDownloadMap(strFolderType, blnOneFolderSrc:=False, lngFromVersion:=lngFromVersion, strBeta:=strBeta)
    If objFilletElm Is Nothing Then
      'mstrError already exists 
      Exit Function
    End If

    ConvertFilesMapToDownList(objFilletElm, DownloadUrl & "/" & strFolderType, strIntoFolderRef, arrDownloadFiles, blnIgnoreUpdType:=blnIgnoreUpdType)
    frmDownloading.FileList = arrDownloadFiles

    ' Called twice on the same map: True collects folders marked remove-in, False collects files,
    ' and the dialog receives them separately.
    ConvertFilesMapToRemoveList(objFilletElm, strIntoFolderRef, arrRemoveFolders, , True)
    frmDownloading.FolderRemoveList = arrRemoveFolders

    ConvertFilesMapToRemoveList(objFilletElm, strIntoFolderRef, arrRemoveFoldersFiles, , False)
    frmDownloading.FileRemoveList = arrRemoveFoldersFiles

    If frmDownloading.AnyItemInList Then
      frmDownloading.ShowDialog()
      UpdateFolder = frmDownloading.DownloadedAll
    Else
      UpdateFolder = True
    End If
  End Function

  ''' <summary>
  ''' Applies an area from a local copy instead of the server. The map is built with blnOneFolderSrc
  ''' True, so no update-source is set and every file is read from strFromFolder (or its beta
  ''' subfolder) by its relative path. Files are copied one by one, then the status file records the
  ''' available version and queued request files are sent or copied offline. The first failure stops
  ''' with mstrError set, leaving earlier copies in place.
  ''' </summary>
  Public Function SetFilesByDownloadMap(ByVal strFolderType As String, ByVal strFromFolder As String, ByVal strToFolder As String, ByVal lngFromVersion As Long,
                                        Optional ByVal strWebDir As String = "", Optional ByVal strOffLineReqsFolder As String = "", Optional ByVal strBeta As String = "all") As Boolean
    Dim objElm As MSXML2.IXMLDOMElement
    Dim strRow As String
    Dim lngR As Long
    Dim arrCopyFiles(-1) As String
    Dim strRequests(-1) As String
    Dim lngCurrVersion As Long = 0
    Dim blnIsRequest As Boolean
    SetFilesByDownloadMap = False
    If Not rpU.MakeFolderWay(strToFolder) Then
      mstrError = rpLang("CdatUpdater", 1, 2, 1) & " " & strToFolder
      Exit Function
    End If

    objElm = GetDownloadMap(strFolderType, lngFromVersion:=lngFromVersion, blnOneFolderSrc:=True, strBeta:=strBeta)
    If objElm Is Nothing Then Exit Function
    ConvertFilesMapToCopyList(objElm, strFromFolder, strToFolder, arrCopyFiles)

    ' Each row is "source|target|type" and the type decides the action; with Option Compare Text
    ' the type match ignores case.
    For lngR = 0 To UBound(arrCopyFiles)
      strRow = rpU.SubstrAfterLast(arrCopyFiles(lngR), "|")
      ' Request rows are not copied; their source file is queued and handled after all copies.
      If strRow = "request" Then
        rpU.AddStringToArray(strRequests, rpU.SubstrBefore(arrCopyFiles(lngR), "|"))
        blnIsRequest = True
      ElseIf strRow = "establish" Then
        ' Establish rows are copied only when rpU.MyDir returns nothing for the target, so a file
        ' already present there is kept.
        blnIsRequest = rpU.MyDir(rpU.SubstrBetween(arrCopyFiles(lngR), "|")) <> ""
      ElseIf strRow = "custom" Then
        ' Custom rows are never copied here.
        blnIsRequest = True
      Else
        blnIsRequest = False
      End If
      If Not blnIsRequest Then
        ' The target's folder chain is prepared before each copy, since a row can point into a
        ' subfolder the target does not have yet.
        If Not rpU.MakeFolderWay(rpU.SubstrBetween(arrCopyFiles(lngR), "|"), True, True) Then
          mstrError = rpLang("CdatUpdater", 1, 4, 1) & " " & rpU.SubstrBetween(arrCopyFiles(lngR), "|")
          Exit Function
        End If
        If Not rpU.CopyFile(rpU.SubstrBefore(arrCopyFiles(lngR), "|"), rpU.SubstrBetween(arrCopyFiles(lngR), "|"), False) Then
          ' A failed copy reports the whole row, source, target and type together.
          mstrError = rpLang("CdatUpdater", 1, 5, 1) & " " & (arrCopyFiles(lngR))
          Exit Function
        End If
      End If
    Next

    ' The status file gets the version of the first matching update for the area (0 when none
    ' matches), not lngFromVersion.
    lngCurrVersion = GetAvailableAreaVersionNo(strFolderType, strBeta:=strBeta)
    If Not SetFusFile(strFolderType, lngCurrVersion, strToFolder) Then Exit Function
    ' With a web folder given, the server login check must pass before any request is sent or
    ' copied.
    If strWebDir <> "" Then
      If Not rpU.CheckServerLogin(False, "", strWebDir, "", False) Then
        mstrError = rpLang("CdatUpdater", 1, 7, 1)
        Exit Function
      End If
    End If
    ' Requests go to strOffLineReqsFolder when one is given, otherwise straight to the server;
    ' nothing happens when none were queued.
    If UBound(strRequests) >= 0 Then
      If strOffLineReqsFolder <> "" Then
        If Not CopyUpdateRequestFiles(strRequests, strOffLineReqsFolder) Then Exit Function
      Else
        If Not SendUpdateRequests(strRequests) Then Exit Function
      End If
    End If
    SetFilesByDownloadMap = True
  End Function

  ''' <summary>
  ''' Loads each queued request file as XML and passes its root element to the server client; the
  ''' responses are not examined. The first load or send failure stops the loop with the file name
  ''' in mstrError.
  ''' </summary>
  Private Function SendUpdateRequests(ByRef strRequests() As String) As Boolean
    Dim lngR As Long
    Dim objDom As New MSXML2.DOMDocument60

    SendUpdateRequests = False
    objDom.async = False
    ' An empty array returns False; SetFilesByDownloadMap only calls this when requests were
    ' queued.
    If UBound(strRequests) < 0 Then
      Exit Function
      'avoid sending empty requests
    End If
    If Not EnsureQuavarelClient() Then Exit Function
    For lngR = 0 To UBound(strRequests)
      Try
        ' A parse failure is raised so the Catch below handles it the same way as a send failure.
        If Not objDom.load(strRequests(lngR)) Then Err.Raise(0, "", objDom.parseError.reason)
        mobjClient.GetXMLFromServer(objDom.documentElement)
      Catch ex As Exception
        mstrError = "Load XML file error on " & strRequests(lngR) & "; " & ex.ToString
        Exit Function
      End Try
    Next
    SendUpdateRequests = True
  End Function

  ''' <summary>
  ''' Copies each request file into strOffLineReqsFolder under a flat name, so the requests can be
  ''' delivered later without a server connection.
  ''' </summary>
  Private Function CopyUpdateRequestFiles(ByRef strRequests() As String, ByVal strOffLineReqsFolder As String) As Boolean
    Dim strToName As String = ""
    Dim lngR As Long
    CopyUpdateRequestFiles = False
    If UBound(strRequests) < 0 Then
      Exit Function
      'avoid sending empty requests
    End If
    ' With no folder only the client login is checked; otherwise the folder is prepared.
    If strOffLineReqsFolder = "" Then
      If Not EnsureQuavarelClient() Then Exit Function
    ElseIf Not rpU.MakeFolderWay(strOffLineReqsFolder) Then
      mstrError = rpLang("CdatUpdater", 1, 2, 1) & " " & strOffLineReqsFolder
      Exit Function
    End If
    For lngR = 0 To UBound(strRequests)
      ' The name is the part after the updater subfolder in either separator style, else the last
      ' path part, else a numbered fallback; for lngR = 5 that fallback is
      ' "request-005.quavarel-request".
      strToName = rpU.SubstrAfterLast(strRequests(lngR), "\" & rpSettings.System_Renamed.SfUpdater & "\")
      If strToName = "" Then strToName = rpU.SubstrAfterLast(strRequests(lngR), "/" & rpSettings.System_Renamed.SfUpdater & "/")
      If strToName = "" Then strToName = rpU.GetLastPart(strRequests(lngR), "\")
      If strToName = "" Then strToName = rpU.GetLastPart(strRequests(lngR), "/")
      If strToName = "" Then strToName = "request-" & Right("000" & lngR, 3) & ".quavarel-request"
      ' Separators left in a relative name become "-", so "sub\a.xml" is copied as "sub-a.xml"
      ' directly into the folder.
      strToName = strToName.Replace("\", "-").Replace("/", "-")
      If Not rpU.CopyFile(strRequests(lngR), strOffLineReqsFolder & "\" & strToName) Then
        mstrError = rpLang("CdatUpdater", 1, 5, 1) & " " & strRequests(lngR)
        Exit Function
      End If
    Next
    CopyUpdateRequestFiles = True
  End Function

  ''' <summary>
  ''' Writes fus.xcf into strIntoFolder with one area element holding the area name, the version and
  ''' the local time as yyyy-MM-ddTHH:mm:ss. Returns True when rpU.SaveDOM returns an empty string;
  ''' otherwise that text is shown in a message box unless blnSkipErrorMsg is set.
  ''' </summary>
  Public Function SetFusFile(ByVal strForArea As String, ByVal lngForVersion As Long, ByVal strIntoFolder As String, Optional ByVal blnSkipErrorMsg As Boolean = False) As Boolean
    Dim objDom As New MSXML2.DOMDocument60
    Dim strError As String
    objDom.async = False
    objDom.loadXML("<?xml version='1.0' encoding='utf-8'?>" _
              & "<fu:folders-updates-status" _
              & " xmlns:fu='http://www.alvaro.com/update-map' any-update-error='false' >" _
              & "<fu:area name='" & strForArea & "' version='" & lngForVersion & "' time='" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & "'/>" _
              & "</fu:folders-updates-status>")
    rpU.MakeFolderWay(strIntoFolder)
    strError = rpU.SaveDOM(objDom, strIntoFolder & "\fus.xcf")
    ' Versions are refreshed whether or not the save succeeded.
    rpU.RefreshVersions(strIntoFolder)
    SetFusFile = strError = ""
    ' Not (False Or skip) is True only when saving failed and messages are wanted.
    If Not (SetFusFile Or blnSkipErrorMsg) Then
      MsgBox(strError, vbOKOnly, rpData.Caption)
    End If
  End Function

  ''' <summary>
  ''' Reads the area's version from the first update, in document order, that this program version
  ''' can apply and that passes the beta filter. With blnIncludeDefault a zero result falls back to
  ''' the default element's version for the area; no list or no area name gives 0.
  ''' </summary>
  Public Function GetAvailableAreaVersionNo(ByVal strArea As String, Optional ByVal blnIncludeDefault As Boolean = False, Optional ByVal strBeta As String = "all") As Long
    Dim objAreaElm As IXMLDOMElement

    GetAvailableAreaVersionNo = 0
    If UpdatesElem Is Nothing Or strArea = "" Then Exit Function

    ' With strBeta "no" the update predicate reads [@replicator<=N and not(@beta[.='true'])]; [1]
    ' keeps the first area found.
    objAreaElm = UpdatesElem.selectSingleNode("fu:updates/fu:update[@replicator<=" & rpData.VersionLng & GetBetaXCondition(strBeta) & "]/fu:folders/fu:area[@name='" & strArea & "'][1]")
    GetAvailableAreaVersionNo = rpU.ConvStrToLngLng(rpU.GetAttribute(objAreaElm, "version"))
    If GetAvailableAreaVersionNo = 0 And blnIncludeDefault Then
      objAreaElm = UpdatesElem.selectSingleNode("fu:default[@replicator<=" & rpData.VersionLng & "]/fu:folders/fu:area[@name='" & strArea & "'][1]")
      GetAvailableAreaVersionNo = rpU.ConvStrToLngLng(rpU.GetAttribute(objAreaElm, "version"))
    End If
  End Function

  ''' <summary>
  ''' Collects the notes of every update touching strArea into the update-comments element of
  ''' objDefFileMap, creating a file-map document with a stylesheet instruction when the caller
  ''' passes Nothing. Notes are keyed by update number, so a second call for another area reuses
  ''' existing entries and only extends their area attribute. Returns the document root, or Nothing
  ''' with mstrError set.
  ''' </summary>
  Public Function GetUpdatesComments(ByRef objDefFileMap As MSXML2.DOMDocument60, ByVal strArea As String, Optional ByVal lngFromVersion As Long = 0, Optional ByVal strBeta As String = "all") As MSXML2.IXMLDOMElement
    Dim objDom As MSXML2.DOMDocument60 = Nothing
    Dim objCommentsListElm As MSXML2.IXMLDOMNodeList
    Dim objTargCommentsElm As MSXML2.IXMLDOMElement
    Dim objSourCommentsElm As MSXML2.IXMLDOMElement
    Dim objDefaultElm As MSXML2.IXMLDOMElement
    Dim lngNewUpdNo As Long
    Dim blnIsBeta As Boolean = False
    Dim lngCurrVersion As Long
    Dim lngU As Long
    Dim strUpdUrl As String
    GetUpdatesComments = Nothing
    If strArea = "" Then Exit Function
    If UpdatesElem Is Nothing Then
      mstrError = rpLang("CdatUpdater", 1, 3, 1, , , True) & "None available alvaro.example updates list. "
      Exit Function
    End If

    ' Without a default element whose replicator is at or below the program's VersionLng nothing
    ' can be listed.
    objDefaultElm = UpdatesElem.selectSingleNode("/fu:update-map/fu:default[@replicator <= " & rpData.VersionLng & "]")
    If objDefaultElm Is Nothing Then
      mstrError = rpLang("CdatUpdater", 1, 3, 1, , , True) & "None actual program version. "
      Exit Function
    End If
    If objDefFileMap Is Nothing Then
      SetEmptyFuDom(objDefFileMap, "file-map", True, "<?xml-stylesheet href='update-comments.xsl' type='text/xsl'?>")
    End If

    objTargCommentsElm = objDefFileMap.documentElement.selectSingleNode("*[local-name()='update-comments'][1]")
    objCommentsListElm = GetUpdateList(strArea, lngFromVersion, objDefaultElm, strBeta)
    If objCommentsListElm Is Nothing Then
      'mstrError already exists 
      Exit Function
    End If
    ' Walks the update list from its last node to its first; objDom is one document reloaded on
    ' each pass.
    For lngU = objCommentsListElm.length - 1 To 0 Step -1
      lngCurrVersion = rpU.GetChildNdAttr(objCommentsListElm(lngU), "fu:folders/fu:area[@name='" & strArea & "']", "version")
      blnIsBeta = rpU.ConvAttrToBln(objCommentsListElm(lngU), "beta")
      strUpdUrl = "quavarel-file-map"
      ' Each update's own map is fetched by the area version it lists, e.g. U0000042.xml for
      ' version 42.
      If Not DownloadUpdXml(strUpdUrl, objDom, strArea, lngCurrVersion) Then Exit Function
      ' Takes the first numbered update entry that has at least one grandchild, i.e. actual note
      ' content.
      objSourCommentsElm = objDom.documentElement.selectSingleNode("*[local-name()='update-comments'][1]/*[local-name()='update' and @number and */*][1]")
      lngNewUpdNo = rpU.ConvAttrToLngLng(objSourCommentsElm, "number")
      If lngNewUpdNo > 0 Then
        ' An update number already present is not copied twice; the existing entry is the one
        ' extended below.
        If objTargCommentsElm.selectSingleNode("*[local-name()='update' and @number=" & lngNewUpdNo & "]") Is Nothing Then
          objSourCommentsElm = objTargCommentsElm.appendChild(objSourCommentsElm)
          If blnIsBeta Then
            objSourCommentsElm.setAttribute("beta", "true")
          End If
        Else
          objSourCommentsElm = objTargCommentsElm.selectSingleNode("*[local-name()='update' and @number=" & lngNewUpdNo & "]")
        End If
        'add area name
        If InStr(rpU.GetAttribute(objSourCommentsElm, "area"), strArea, vbTextCompare) <= 0 Then
          ' The area joins a comma list: "core" becomes "core,ui" for area ui, and an empty
          ' attribute takes just the name.
          rpU.SetAttribute(objSourCommentsElm, "area", rpU.GetAttribute(objSourCommentsElm, "area") & IIf(rpU.GetAttribute(objSourCommentsElm, "area") = "", "", ",") & strArea, "")
        End If
      End If
    Next
    GetUpdatesComments = objDefFileMap.documentElement
  End Function

  Public Function TheHighestUpdateReplicVer() As Long
    ' Replicator value of the first update in document order that is not marked beta.
    TheHighestUpdateReplicVer = rpU.ConvStrToLngLng(rpU.GetChildNdAttr(UpdatesElem, "fu:updates/fu:update[not(@beta[.='true'])][position()=1]", "replicator"))
  End Function

  ''' <summary>
  ''' Classifies what an installed area needs: "default" when the list is missing, the default
  ''' version is above the installed one, or no update lists the installed version; otherwise
  ''' "complete" when a complete update applies and "normal" when none does. Example: default 5 and
  ''' installed 3 gives "default"; installed 5 with any complete update listing the area gives
  ''' "complete".
  ''' </summary>
  Public Function GetAreaUpdatesRange(ByVal strArea As String, ByVal lngInstalledVersNo As Long, Optional ByVal strBeta As String = "all") As String
    Dim objInstalledUpd, objBaseUpdElm As MSXML2.IXMLDOMElement
    Dim lngDefAreaVersion As Long = GetAreaDefaultVersionNo(strArea)

    GetAreaUpdatesRange = "default"
    If UpdatesElem Is Nothing Or strArea = "" Then Exit Function
    If lngDefAreaVersion > lngInstalledVersNo Then Exit Function
    ' At the default version any complete update for the area counts; past it only complete
    ' updates before the installed one in document order count.
    If lngDefAreaVersion = lngInstalledVersNo Then
      objBaseUpdElm = UpdatesElem.selectSingleNode("fu:updates/fu:update[@replicator<=" & rpData.VersionLng & GetBetaXCondition(strBeta) & " and @consequence='complete' and fu:folders/fu:area[@name='" & strArea & "']][1]")
    Else
      objInstalledUpd = UpdatesElem.selectSingleNode("fu:updates/fu:update[@replicator<=" & rpData.VersionLng & GetBetaXCondition(strBeta) & " and fu:folders/fu:area[@name='" & strArea & "' and @version=" & lngInstalledVersNo & "]][1]")
      If objInstalledUpd Is Nothing Then Exit Function
      ' preceding-sibling with [1] takes the nearest such update; this step applies no beta
      ' filter.
      objBaseUpdElm = objInstalledUpd.selectSingleNode("preceding-sibling::fu:update[@replicator<=" & rpData.VersionLng & " and @consequence='complete'][1]")
    End If

    If objBaseUpdElm Is Nothing Then
      GetAreaUpdatesRange = "normal"
    Else
      GetAreaUpdatesRange = "complete"
    End If
  End Function

  ''' <summary>
  ''' Area nodes of all updates up to the program's replicator version, optionally capped at
  ''' lngUpToVersion; no list or area name returns Nothing.
  ''' </summary>
  Public Function GetVersionListByArea(ByVal strArea As String, Optional ByVal lngUpToVersion As Long = 0) As MSXML2.IXMLDOMNodeList
    If UpdatesElem Is Nothing Or strArea = "" Then Exit Function
    Return UpdatesElem.selectNodes("fu:updates/fu:update[@replicator<=" & rpData.VersionLng & "]/fu:folders/fu:area[@name='" & strArea & "'" & IIf(lngUpToVersion > 0, " and @version<=" & lngUpToVersion, "") & "]")
  End Function

  Public Function GetAreaDefaultVersionNo(ByVal strArea As String) As Long
    Dim objAreaElm As IXMLDOMElement
    GetAreaDefaultVersionNo = 0
    If UpdatesElem Is Nothing Or strArea = "" Then Exit Function
    ' Area version in the default element for this program version; 0 when the area is not listed
    ' there.
    objAreaElm = UpdatesElem.selectSingleNode("fu:default[@replicator<=" & rpData.VersionLng & "]/fu:folders/fu:area[@name='" & strArea & "'][1]")
    GetAreaDefaultVersionNo = rpU.ConvStrToLngLng(rpU.GetAttribute(objAreaElm, "version"))
  End Function

  ''' <summary>
  ''' Packs a dotted code into one number: each part takes two decimal digits and a letter in
  ''' parentheses one final digit, a=0 through j=9. For "2.13.5(b)" the parts give 2, 213, 21305,
  ''' then b gives 213051. A part above 99 spills into the digits of the part before it.
  ''' </summary>
  Public Function ConvertVersionCodeToLong(ByVal strVersionCode As String) As Long
    Dim arrVersParts() As String
    Dim lngV As Long
    Dim strBetaPart As String
    ConvertVersionCodeToLong = 0
    If strVersionCode = "" Then Exit Function
    arrVersParts = Split(strVersionCode, ".")
    For lngV = 0 To UBound(arrVersParts)
      ' Text from "(" on is dropped from each part; the appended "(" lets SubstrBefore find the
      ' delimiter in plain parts too.
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 100 + rpU.ConvStrToLngLng(rpU.SubstrBefore(arrVersParts(lngV) & "(", "("))
    Next
    strBetaPart = LCase(rpU.SubstrBefore(rpU.SubstrAfter(strVersionCode, "("), ")"))
    If strBetaPart = "a" OrElse strBetaPart = "" Then
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10 + 0
    ElseIf strBetaPart = "b" Then
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10 + 1
    ElseIf strBetaPart = "c" Then
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10 + 2
    ElseIf strBetaPart = "d" Then
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10 + 3
    ElseIf strBetaPart = "e" Then
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10 + 4
    ElseIf strBetaPart = "f" Then
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10 + 5
    ElseIf strBetaPart = "g" Then
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10 + 6
    ElseIf strBetaPart = "h" Then
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10 + 7
    ElseIf strBetaPart = "i" Then
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10 + 8
    ElseIf strBetaPart = "j" Then
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10 + 9
    Else
      ' An unrecognised letter shifts in a 0, the same as "a" or no letter.
      ConvertVersionCodeToLong = ConvertVersionCodeToLong * 10
    End If
  End Function

  ''' <summary>
  ''' Builds the merged file map for an area. It starts from the default map, or from an empty
  ''' file-map root when only beta updates are wanted or lngFromVersion is past the default version,
  ''' then merges each applicable update map with JoinFileMaps. Files coming from an update carry
  ''' update-source, which ConvertFilesMapToDownList turns into an updates/ URL; blnOneFolderSrc
  ''' suppresses that. Returns the merged root, or Nothing with mstrError set.
  ''' </summary>
  Private Function GetDownloadMap(ByVal strFolderType As String, Optional ByVal lngFromVersion As Long = 0, Optional ByVal blnOneFolderSrc As Boolean = False,
                                  Optional ByVal strBeta As String = "all") As MSXML2.IXMLDOMElement
    'firstly - download the updates pattern 
    'secondly - according to the argument "strFolderType" find a quavarel-file-map link and download it
    Dim objDefFileMap As MSXML2.DOMDocument60 = Nothing
    Dim objUpdFileMap As MSXML2.DOMDocument60 = Nothing
    Dim objUpdsElm As MSXML2.IXMLDOMNodeList
    Dim objUpdElm As MSXML2.IXMLDOMElement
    Dim objDefaultElm As MSXML2.IXMLDOMElement
    Dim blnIsBeta As Boolean
    Dim lngNewUpdNo As Long
    Dim lngCurrVersion As Long
    Dim lngU As Long
    Dim strUpdUrl As String
    GetDownloadMap = Nothing
    If strFolderType = "" Then Exit Function
    If UpdatesElem Is Nothing Then
      mstrError = rpLang("CdatUpdater", 1, 3, 1, , , True) & "None available alvaro.example updates list. "
      Exit Function
    End If

    objDefaultElm = UpdatesElem.selectSingleNode("/fu:update-map/fu:default[@replicator <= " & rpData.VersionLng & "]")
    If objDefaultElm Is Nothing Then
      mstrError = rpLang("CdatUpdater", 1, 3, 1, , , True) & "None actual program version. "
      Exit Function
    End If
    ' Example: with default area version 10, lngFromVersion 0 or 10 loads default.xml, while 11
    ' starts empty so only updates are merged.
    If strBeta <> "only" And lngFromVersion <= rpU.ConvStrToLngLng(rpU.GetChildNdAttr(objDefaultElm, "fu:folders/fu:area[@name='" & strFolderType & "']", "version")) Then
      strUpdUrl = "quavarel-file-map"
      If Not DownloadUpdXml(strUpdUrl, objDefFileMap, strFolderType) Then Exit Function
    Else
      ' The empty document still gets the fu prefix so the XPath queries in JoinFileMaps resolve
      ' against it.
      SetEmptyFuDom(objDefFileMap, "file-map")
    End If
    objUpdsElm = GetUpdateList(strFolderType, lngFromVersion, objDefaultElm, strBeta)
    If objUpdsElm Is Nothing Then
      'mstrError already exists 
      Exit Function
    End If
    ' Updates are merged from the last list node to the first, so each merge sees the entries of
    ' those merged before it.
    For lngU = objUpdsElm.length - 1 To 0 Step -1
      objUpdElm = objUpdsElm(lngU)
      lngCurrVersion = rpU.GetChildNdAttr(objUpdElm, "fu:folders/fu:area[@name='" & strFolderType & "']", "version")
      lngNewUpdNo = rpU.ConvAttrToLngLng(objUpdElm, "number")
      blnIsBeta = rpU.ConvAttrToBln(objUpdElm, "beta")
      strUpdUrl = "quavarel-file-map"
      ' objUpdFileMap is one DOM reloaded per update; JoinFileMaps clones new nodes into the
      ' default map, so reloading does not disturb what was already merged.
      If Not DownloadUpdXml(strUpdUrl, objUpdFileMap, strFolderType, lngCurrVersion) Then Exit Function
      ' The joined name is the loaded map's file name without extension, e.g. "U0000042" from
      ' ".../!!map/U0000042.xml", and becomes the root of update-source.
      JoinFileMaps(objDefFileMap.documentElement, objUpdFileMap.documentElement, , IIf(blnOneFolderSrc, "", rpU.SubstrBefore(rpU.SubstrAfterLast(objUpdFileMap.url, "/"), ".")), lngNewUpdNo, blnIsBeta)
    Next
    GetDownloadMap = objDefFileMap.documentElement
  End Function

  ''' <summary>
  ''' Returns update elements the program can apply (replicator not above VersionLng) that pass the
  ''' beta filter and list strFolderType at a version of at least lngFromVersion. Returns Nothing
  ''' with mstrError when the list or a matching default element is missing; an empty node list is a
  ''' valid result.
  ''' </summary>
  Private Function GetUpdateList(ByVal strFolderType As String, Optional ByVal lngFromVersion As Long = 0,
                                 Optional ByVal objDeftElem As MSXML2.IXMLDOMElement = Nothing, Optional ByVal strBeta As String = "all") As MSXML2.IXMLDOMNodeList
    If UpdatesElem Is Nothing Then
      mstrError = rpLang("CdatUpdater", 1, 2, 1, , , True)
      Return Nothing
    End If
    If objDeftElem Is Nothing Then
      ' Looked up only when the caller passes no default element; here the beta filter applies to
      ' the default element as well.
      objDeftElem = UpdatesElem.selectSingleNode("/fu:update-map/fu:default[@replicator <= " & rpData.VersionLng & GetBetaXCondition(strBeta) & "]")
      If objDeftElem Is Nothing Then
        mstrError = rpLang("CdatUpdater", 1, 3, 1, , , True) & "None actual program version. "
        Return Nothing
      End If
    End If
    Return UpdatesElem.selectNodes("/fu:update-map/fu:updates/fu:update[@replicator <= " & rpData.VersionLng & GetBetaXCondition(strBeta) & " and fu:folders/fu:area[@name='" & strFolderType & "' and @version >= " & lngFromVersion & "]]")
  End Function

  ''' <summary>
  ''' Flattens a map into "url|path|type" rows, recursing into every fu:folder. A root file a.dll
  ''' without update-source gives
  ''' "&lt;strFromUrl&gt;/default/a.dll|&lt;strToFolder&gt;\a.dll|general"; inside folder bin it
  ''' becomes ".../default/bin/a.dll|...\bin\a.dll|general", and with update-source "U0000042/bin"
  ''' the URL is ".../updates/U0000042/bin/a.dll". With blnIgnoreUpdType the type field stays empty.
  ''' </summary>
  Private Sub ConvertFilesMapToDownList(ByRef objMapElm As MSXML2.IXMLDOMElement, ByRef strFromUrl As String, ByRef strToFolder As String, ByRef strArr() As String,
                                       Optional ByRef strParSubUrl As String = "", Optional ByVal blnIgnoreUpdType As Boolean = False)
    ' Both separators are empty at the root so paths do not gain a doubled separator.
    Dim strSlash As String = IIf(strParSubUrl = "", "", "/")
    Dim strBackSlash As String = IIf(strParSubUrl = "", "", "\")
    Dim objLevelElms As MSXML2.IXMLDOMNodeList
    Dim objElm As MSXML2.IXMLDOMElement
    Dim strType As String = ""
    Dim strSource As String
    Dim strTarget As String
    If objMapElm Is Nothing Then Exit Sub
    ' Files marked remove-in are not downloaded; they go to the remove lists.
    objLevelElms = objMapElm.selectNodes("fu:file[not(@remove-in)]")
    For Each objElm In objLevelElms
      strTarget = strToFolder & strBackSlash & Replace(strParSubUrl, "/", "\") & "\" & objElm.getAttribute("name")
      ' A name that resolves outside strToFolder, for example through "..", is skipped.
      If Not IsPathInFolder(strToFolder, strTarget) Then Continue For
      ReDim Preserve strArr(UBound(strArr) + 1)
      If Not blnIgnoreUpdType Then
        strType = rpU.GetAttribute(objElm, "update-type")
        If strType = "" Then strType = "general"
      End If
      strSource = rpU.GetAttribute(objElm, "update-source")
      If strSource = "" Then
        strArr(UBound(strArr)) = strFromUrl & "/" & "default" & strSlash & strParSubUrl & "/" & objElm.getAttribute("name")
      Else
        strArr(UBound(strArr)) = strFromUrl & "/" & "updates" & "/" & strSource & "/" & objElm.getAttribute("name")
      End If
      strArr(UBound(strArr)) = strArr(UBound(strArr)) & "|" & strTarget & "|" & strType
    Next
    objLevelElms = objMapElm.selectNodes("fu:folder")
    For Each objElm In objLevelElms
      ' The child path is "name" at the root and "parent/name" below; "/" stays until the target
      ' path converts it to "\".
      ConvertFilesMapToDownList(objElm, strFromUrl, strToFolder, strArr, strParSubUrl & strSlash & objElm.getAttribute("name"), blnIgnoreUpdType)
    Next
  End Sub

  ''' <summary>
  ''' Same flattening for local copies: source and target are both folders, files marked beta are
  ''' read from the SfBeta subfolder of strFromFolder, and the type defaults to general. Rows
  ''' failing either containment check are skipped.
  ''' </summary>
  Private Sub ConvertFilesMapToCopyList(ByRef objMapElm As MSXML2.IXMLDOMElement, ByRef strFromFolder As String, ByRef strToFolder As String, ByRef strArr() As String,
                                        Optional ByRef strParSubFolder As String = "")
    Dim strBackSlash As String = IIf(strParSubFolder = "", "", "\")
    Dim objLevelElms As MSXML2.IXMLDOMNodeList
    Dim objElm As MSXML2.IXMLDOMElement
    Dim strType As String = ""
    Dim strBetaFolder As String = ""
    Dim strSourceFile As String
    Dim strTarget As String
    objLevelElms = objMapElm.selectNodes("fu:file[not(@remove-in)]")
    For Each objElm In objLevelElms
      ' Example: a beta file a.dll in folder bin is read from strFromFolder\<SfBeta>\bin\a.dll but
      ' still written to strToFolder\bin\a.dll.
      strBetaFolder = IIf(rpU.GetBoolAttr(objElm, "beta"), "\" & rpSettings.System_Renamed.SfBeta, "")
      strSourceFile = strFromFolder & strBetaFolder & strBackSlash & strParSubFolder & "\" & objElm.getAttribute("name")
      strTarget = strToFolder & strBackSlash & strParSubFolder & "\" & objElm.getAttribute("name")
      If Not IsPathInFolder(strFromFolder, strSourceFile) OrElse Not IsPathInFolder(strToFolder, strTarget) Then Continue For
      ReDim Preserve strArr(UBound(strArr) + 1)
      strType = rpU.GetAttribute(objElm, "update-type")
      If strType = "" Then strType = "general"
      strArr(UBound(strArr)) = strSourceFile
      strArr(UBound(strArr)) = strArr(UBound(strArr)) & "|" & strTarget & "|" & strType
    Next
    objLevelElms = objMapElm.selectNodes("fu:folder")
    For Each objElm In objLevelElms
      ConvertFilesMapToCopyList(objElm, strFromFolder, strToFolder, strArr, strParSubFolder & strBackSlash & objElm.getAttribute("name"))
    Next
  End Sub

  ''' <summary>
  ''' Collects absolute paths of entries marked remove-in, either only folders or only files per
  ''' call. Recursion enters only folders not themselves marked remove-in, so the contents of a
  ''' removed folder are not listed separately.
  ''' </summary>
  Private Sub ConvertFilesMapToRemoveList(ByRef objMapElm As MSXML2.IXMLDOMElement, ByRef strAtFolder As String, ByRef strArr() As String,
                                          Optional ByRef strSubRef As String = "", Optional ByRef blnFolders As Boolean = False)
    Dim strSlash As String = IIf(strSubRef = "", "", "/")
    Dim strBackSlash As String = IIf(strSubRef = "", "", "\")
    Dim objLevelElms As MSXML2.IXMLDOMNodeList
    Dim objElm As MSXML2.IXMLDOMElement
    Dim strTarget As String
    objLevelElms = objMapElm.selectNodes("fu:" & IIf(blnFolders, "folder", "file") & "[@remove-in]")
    For Each objElm In objLevelElms
      strTarget = strAtFolder & strBackSlash & Replace(strSubRef, "/", "\") & "\" & objElm.getAttribute("name")
      If Not IsPathInFolder(strAtFolder, strTarget) Then Continue For
      ReDim Preserve strArr(UBound(strArr) + 1)
      strArr(UBound(strArr)) = strTarget
    Next
    objLevelElms = objMapElm.selectNodes("fu:folder[not(@remove-in)]")
    For Each objElm In objLevelElms
      ConvertFilesMapToRemoveList(objElm, strAtFolder, strArr, strSubRef & strSlash & objElm.getAttribute("name"), blnFolders)
    Next
  End Sub

  ''' <summary>
  ''' Both paths pass through GetFullPath, so ".." segments are resolved before the prefix test;
  ''' "C:\data\..\x" is rejected for "C:\data".
  ''' </summary>
  Private Function IsPathInFolder(ByVal strFolder As String, ByVal strPath As String) As Boolean
    Try
      ' The trailing separator stops a sibling with a longer name from matching. For example,
      ' "C:\data" must not accept "C:\data2\x". Under Mono GetFullPath gives "/" separators.
      Dim strBase As String = System.IO.Path.GetFullPath(strFolder & "\")
      If Not strBase.EndsWith("\") AndAlso Not strBase.EndsWith("/") Then strBase = strBase & "\"
      Return System.IO.Path.GetFullPath(strPath).StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
    Catch ex As Exception
      ' A path GetFullPath cannot process counts as outside the folder.
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Merges one level of an update map into the default map, then recurses into folders present on
  ''' both sides. Entries match by element name and name attribute; unmatched ones are cloned in,
  ''' and for files the update-type, update-source and beta mark follow the update. remove-in and
  ''' add-in are judged against lngUpdateNo, the number of the update being merged.
  ''' </summary>
  Private Sub JoinFileMaps(ByRef objDefaultMapElm As MSXML2.IXMLDOMElement, ByRef objJoinedMapElm As MSXML2.IXMLDOMElement, Optional ByVal strSourcePath As String = "",
                           Optional ByVal strJoinedName As String = "", Optional ByVal lngUpdateNo As Long = -1, Optional ByVal blnAsBeta As Boolean = False)
    Dim objDefLevelElms As MSXML2.IXMLDOMNodeList
    Dim objJoinLevelElms As MSXML2.IXMLDOMNodeList
    Dim objJoinLevelElm As MSXML2.IXMLDOMElement
    Dim objDefLevelElm As MSXML2.IXMLDOMElement
    Dim objDefChangeElm As MSXML2.IXMLDOMElement
    Dim objDefChangedElms As MSXML2.IXMLDOMNodeList
    Dim strSourceFolder As String = ""
    If objDefaultMapElm Is Nothing Or objJoinedMapElm Is Nothing Then Exit Sub
    ' At the top level the source folder is strJoinedName, e.g. "U0000042"; in recursion it is the
    ' parent source plus this folder's name, e.g. "U0000042/bin". A nameless element in recursion
    ' is skipped, and with both inputs empty no update-source is set.
    If strSourcePath <> "" Then
      If objJoinedMapElm.getAttributeNode("name") Is Nothing And strJoinedName = "" Then Exit Sub
      If strJoinedName = "" Then strJoinedName = objJoinedMapElm.getAttribute("name")
      strSourceFolder = strSourcePath & "/" & strJoinedName
    ElseIf strJoinedName <> "" Then
      strSourceFolder = strJoinedName
    End If
    ' Captured before the loop adds entries; default folders already removed at or before this
    ' update are left out of the recursion below.
    objDefLevelElms = objDefaultMapElm.selectNodes("*[local-name()='folder' and @name and not(@remove-in<=" & lngUpdateNo & ")]")
    objJoinLevelElms = objJoinedMapElm.selectNodes("*[@name]")
    For Each objJoinLevelElm In objJoinLevelElms
      objDefLevelElm = objDefaultMapElm.selectSingleNode("*[local-name()='" & objJoinLevelElm.baseName & "' and @name='" & objJoinLevelElm.getAttribute("name") & "']")
      If objDefLevelElm Is Nothing Then
        ' Cloning keeps the merged map independent of the update DOM, which is reloaded for the
        ' next update.
        objDefLevelElm = objDefaultMapElm.appendChild(objJoinLevelElm.cloneNode(True))
        ' A new folder gets update-source on every file inside it, relative to the source folder.
        If strSourceFolder <> "" And objJoinLevelElm.baseName = "folder" Then SetAllFilesByUpdateSource(objDefLevelElm, strSourceFolder)
        ' A beta update marks a new file, or every file under a new folder, as beta.
        If blnAsBeta Then
          If objDefLevelElm.baseName = "file" Then
            objDefLevelElm.setAttribute("beta", "true")
          Else
            objDefChangedElms = objDefLevelElm.selectNodes(".//*[local-name()='file']")
            For Each objDefChangeElm In objDefChangedElms
              objDefChangeElm.setAttribute("beta", "true")
            Next
          End If
        End If
      End If
      ' A matched file is now fetched from this update's folder instead of the default one.
      If strSourceFolder <> "" And objJoinLevelElm.baseName = "file" Then objDefLevelElm.setAttribute("update-source", strSourceFolder)

      ' An entry whose remove-in is not later than this update stays in the merged map marked
      ' remove-in, so it is not downloaded and goes on the remove list.
      If rpU.ConvAttrToLngLng(objJoinLevelElm, "remove-in") > 0 Then
        ' Example: remove-in 40 merged at update 42 is copied; remove-in 50 is not copied at
        ' update 42.
        If Not (rpU.ConvAttrToLngLng(objJoinLevelElm, "remove-in") > lngUpdateNo) Then
          objDefLevelElm.setAttribute("remove-in", rpU.GetAttribute(objJoinLevelElm, "remove-in"))
        End If
      End If
      ' An entry added only by a later update is taken out of the merged map, e.g. add-in 50 at
      ' update 42; one already due loses its add-in mark.
      If rpU.ConvAttrToLngLng(objJoinLevelElm, "add-in") > 0 Then
        If rpU.ConvAttrToLngLng(objJoinLevelElm, "add-in") > lngUpdateNo Then
          objDefLevelElm = objDefaultMapElm.removeChild(objDefLevelElm)
        Else
          objDefLevelElm.removeAttribute("add-in")
        End If
      End If
      If objJoinLevelElm.baseName = "file" Then
        ' The update's type replaces the merged one, even when the update's type is empty.
        If rpU.GetAttribute(objJoinLevelElm, "update-type") <> rpU.GetAttribute(objDefLevelElm, "update-type") Then
          objDefLevelElm.setAttribute("update-type", rpU.GetAttribute(objJoinLevelElm, "update-type"))
        End If
        If blnAsBeta Then objDefLevelElm.setAttribute("beta", "true")
      End If
    Next
    ' Only folders existing on both sides are paired; folders new in this update were cloned whole
    ' above.
    For Each objDefChangeElm In objDefLevelElms
      objJoinLevelElm = objJoinedMapElm.selectSingleNode("*[local-name()='" & objDefChangeElm.baseName & "' and @name='" & objDefChangeElm.getAttribute("name") & "']")
      If Not objJoinLevelElm Is Nothing Then JoinFileMaps(objDefChangeElm, objJoinLevelElm, strSourceFolder,, lngUpdateNo, blnAsBeta)
    Next
  End Sub

  ''' <summary>
  ''' Gives every file under a folder an update-source of the parent path plus folder names: folder
  ''' bin under "U0000042" marks its files "U0000042/bin" and those of bin's folder sub
  ''' "U0000042/bin/sub". An unnamed folder ends the walk at that point.
  ''' </summary>
  Private Sub SetAllFilesByUpdateSource(ByRef objFolderElm As MSXML2.IXMLDOMElement, ByVal strParPath As String)
    Dim objDefChangedElms As MSXML2.IXMLDOMNodeList
    Dim objDefChangeElm As MSXML2.IXMLDOMElement
    Dim strFolderPath As String
    strFolderPath = rpU.GetAttribute(objFolderElm, "name")
    If strFolderPath = "" Then Exit Sub
    strFolderPath = strParPath & IIf(strParPath = "", "", "/") & strFolderPath
    objDefChangedElms = objFolderElm.selectNodes("*[local-name()='file' and @name]")
    For Each objDefChangeElm In objDefChangedElms
      objDefChangeElm.setAttribute("update-source", strFolderPath)
    Next
    objDefChangedElms = objFolderElm.selectNodes("*[local-name()='folder' and @name]")
    For Each objDefChangeElm In objDefChangedElms
      SetAllFilesByUpdateSource(objDefChangeElm, strFolderPath)
    Next
  End Sub

  ''' <summary>
  ''' Replaces objIntoDom with a new synchronous DOM whose XPath uses the fu prefix for
  ''' rpData.NsUpdMap. With a root name it also loads an empty fu root, preceded by the optional
  ''' processing instruction and holding an empty update-comments child when requested; a load
  ''' exception leaves the reference Nothing.
  ''' </summary>
  Private Sub SetEmptyFuDom(ByRef objIntoDom As MSXML2.DOMDocument60,
                            Optional ByVal strNewRootSetName As String = "",
                            Optional ByVal blnCommentsNode As Boolean = False,
                            Optional ByVal strXmlFormatInst As String = "")
    objIntoDom = New MSXML2.DOMDocument60
    objIntoDom.setProperty("SelectionNamespaces", "xmlns:fu='" & rpData.NsUpdMap & "'")
    objIntoDom.setProperty("SelectionLanguage", "XPath")
    objIntoDom.async = False
    If strNewRootSetName <> "" Then
      Try
        objIntoDom.loadXML("<?xml version='1.0' encoding='utf-8' ?>" & strXmlFormatInst & "<fu:" & strNewRootSetName _
            & " xmlns:fu='" & rpData.NsUpdMap & "'>" & IIf(blnCommentsNode, "<fu:update-comments/>", "") _
            & "</fu:" & strNewRootSetName & ">")
      Catch ex As Exception
        objIntoDom = Nothing
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Loads the map named by strType into objIntoDom, creating a prefixed DOM when Nothing is
  ''' passed. mstrError is preset to a message naming the URL and cleared only on success, so every
  ''' failure return leaves a message; the host check replaces it with a short one and copies
  ''' rpU.sError into mstrUpdMapError.
  ''' </summary>
  Private Function DownloadUpdXml(ByRef strType As String, Optional ByRef objIntoDom As MSXML2.DOMDocument60 = Nothing, Optional ByVal strSpecName As String = "", Optional ByVal lngNumber As Long = 0) As Boolean
    Dim strXmlRef As String = GetFileRef(strType, strSpecName, lngNumber)
    DownloadUpdXml = False
    mstrError = rpLang("CdatUpdater", 1, 1, 1, , , True)
    mstrError = IIf(mstrError = "", "An update map file is not available on the alvaro.example site. ", mstrError & " ") & strXmlRef
    If Not rpU.IsUrlHostAvailable(strXmlRef) Then
      mstrError = "Updates unavailable! "
      mstrUpdMapError = rpU.sError
      Exit Function
    ElseIf strXmlRef = "" Then
      Exit Function
    End If
    If objIntoDom Is Nothing Then SetEmptyFuDom(objIntoDom)
    Try
      ' With async off, load returns after the whole document is parsed; False keeps the parse
      ' reason and the URL.
      If Not objIntoDom.load(strXmlRef) Then
        mstrUpdMapError = objIntoDom.parseError.reason & vbNewLine & strXmlRef
        Exit Function
      End If
    Catch ex As Exception
      mstrUpdMapError = ex.ToString
      Exit Function
    End Try
    DownloadUpdXml = True
    mstrError = ""
  End Function

  Private Function GetBetaXCondition(Optional ByVal strBeta As String = "all", Optional ByVal blnSkipAND As Boolean = False) As String
    Select Case strBeta
      Case "no"
        GetBetaXCondition = "not(@beta[.='true'])"
      Case "only"
        GetBetaXCondition = "@beta[.='true']"
      Case Else
        GetBetaXCondition = ""
    End Select
    If Not blnSkipAND And GetBetaXCondition <> "" Then GetBetaXCondition = " and " & GetBetaXCondition
  End Function

  Public ReadOnly Property UpdMapError() As String
    Get
      UpdMapError = mstrUpdMapError
    End Get
  End Property

  ''' <summary>
  ''' Builds a map URL under DownloadUrl/&lt;spec&gt;/!!map/: "quavarel-updates" names updates.xml,
  ''' and "quavarel-file-map" names default.xml or, for number 42, U0000042.xml with seven digits
  ''' after U. Any other type returns an empty string.
  ''' </summary>
  Private Function GetFileRef(ByRef strType As String, Optional ByVal strSpecName As String = "", Optional ByVal lngNumber As Long = 0) As String
    Dim strFileRef As String = ""
    Select Case strType
      Case "quavarel-updates"
        strFileRef = ALVARO_UPDATES_FILE
      Case "quavarel-file-map"
        strFileRef = IIf(lngNumber > 0, "U" & Right("00000000" & lngNumber, 7), ALVARO_DEFAULT_NAME) & "." & ALVARO_FILE_MAP_SUF
    End Select
    GetFileRef = ""
    If strFileRef = "" Then Exit Function
    GetFileRef = DownloadUrl & IIf(strSpecName = "", "", "/") & strSpecName & "/" & "!!map/" & strFileRef
  End Function

  ''' <summary>
  ''' Creates the client once, then reapplies server name, authentication and server type and logs
  ''' in on every call. Returns False with mstrError when the login fails.
  ''' </summary>
  Private Function EnsureQuavarelClient() As Boolean
    If mobjClient Is Nothing Then
      mobjClient = New CDatClient
    End If
    With mobjClient
      .FxnServerAddress = rpSettings.AppSettings.BasicServerFoldersSrvName
      .FxnCombinatedAuth = rpSettings.AppSettings.BasicServerFoldersSrvCombAuth
      .FxnServerType = glbFxnMarshaller
      If Not .LoginToServer(True) Then
        mstrError = "Login to alvaro server " & rpSettings.AppSettings.BasicServerFoldersSrvName & " has not been successful."
        Exit Function
      End If
    End With
    Return True
  End Function

  ''' <summary>
  ''' Makes UpdatesAvailable test the host again and UpdatesElem download the list again on next
  ''' use.
  ''' </summary>
  Public Sub ResetAvailabilityStatus()
    mstrUpdSrvStatus = "none"
    mobjUpdatesElm = Nothing
  End Sub

  ''' <summary>
  ''' Downloads the updates list once and caches its root. When the host is unreachable or the
  ''' download fails the status becomes off, and Nothing is returned without new attempts until
  ''' ResetAvailabilityStatus or a DownloadUrl change.
  ''' </summary>
  Public ReadOnly Property UpdatesElem() As MSXML2.IXMLDOMElement
    Get
      UpdatesElem = Nothing
      If mobjUpdatesElm Is Nothing And UpdatesAvailable Then
        If Not DownloadUpdXml("quavarel-updates", mobjUpdates) Then
          mstrUpdSrvStatus = "off"
          Exit Property
        End If
        mobjUpdatesElm = mobjUpdates.documentElement
      End If
      UpdatesElem = mobjUpdatesElm
    End Get
  End Property

  Public ReadOnly Property UpdatesAvailable() As Boolean
    Get
      ' The host is tested only in state "none" and the answer is remembered for later reads.
      Select Case mstrUpdSrvStatus
        Case "none"
          'make simple test of the update server availability
          UpdatesAvailable = rpU.IsUrlHostAvailable(DownloadUrl)
          If Not UpdatesAvailable Then mstrUpdMapError = rpU.sError
          mstrUpdSrvStatus = IIf(UpdatesAvailable, "on", "off")
        Case "on"
          UpdatesAvailable = True
        Case Else
          'updates is not available or was not tested
          UpdatesAvailable = False
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Setting a root, even an empty one that restores the default, drops the cached list and
  ''' availability state so the next read tests the new host.
  ''' </summary>
  Public Property DownloadUrl() As String
    Get
      DownloadUrl = IIf(mstrCustomDownUrl = "", ALVARO_DOWNLOAD_REF, mstrCustomDownUrl)
    End Get
    Set(ByVal Value As String)
      mstrCustomDownUrl = Value
      mobjUpdatesElm = Nothing
      mstrUpdSrvStatus = "none"
    End Set
  End Property

  Public ReadOnly Property AlvaroUpdatesFile() As String
    Get
      AlvaroUpdatesFile = ALVARO_UPDATES_FILE
    End Get
  End Property

  Public ReadOnly Property sError() As String
    Get
      sError = mstrError
    End Get
  End Property

  ''' <summary>
  ''' Transfers an area's items to the server: the default set first when lngFromVersion is 0, then
  ''' the set of each matching update from the last list node to the first. Stops at the first
  ''' failing set with mstrError set.
  ''' </summary>
  Public Function UpdateAreaBranchTransfer(ByVal strArea As String, Optional ByVal lngFromVersion As Long = 0, Optional ByVal strBeta As String = "all") As Boolean
    Dim objUpdElm As MSXML2.IXMLDOMElement
    Dim objUpdsElm As MSXML2.IXMLDOMNodeList
    Dim lngU As Long

    UpdateAreaBranchTransfer = False
    frmDownloading.Hide()
    objUpdsElm = GetUpdateList(strArea, lngFromVersion, strBeta:=strBeta)
    If objUpdsElm Is Nothing Then
      'mstrError already exists 
      Exit Function
    End If
    ' Login happens before any set is read; the same client serves every transfer below.
    If Not EnsureQuavarelClient() Then Exit Function
    If lngFromVersion = 0 Then
      If Not TransferOneFileListSet(strArea) Then Exit Function
    End If
    For lngU = objUpdsElm.length - 1 To 0 Step -1
      objUpdElm = objUpdsElm(lngU)
      If Not TransferOneFileListSet(strArea, rpU.ConvStrToLngLng(rpU.GetChildNdAttr(objUpdElm, "fu:folders/fu:area[@name='" & strArea & "']", "version"))) Then Exit Function
    Next
    UpdateAreaBranchTransfer = True
  End Function
  ''' <summary>
  ''' Reads file-list.xml from the default folder (version 0 or less) or from updates/U0000042 for
  ''' version 42, and transfers the file entries in document order. The order matters: a child finds
  ''' its parent through pdk and branch attributes that TransferFromAFile writes on the parent's
  ''' entry in this same list.
  ''' </summary>
  Private Function TransferOneFileListSet(ByVal strArea As String, Optional ByVal lngUpdVersion As Long = 0) As Boolean
    Dim objFileList As New CdatXML
    Dim objFileElms As MSXML2.IXMLDOMNodeList
    Dim objFileElm As MSXML2.IXMLDOMElement
    Dim strBtFilesTransfFolder As String = DownloadUrl & "/" & strArea
    TransferOneFileListSet = False
    If lngUpdVersion <= 0 Then
      strBtFilesTransfFolder = strBtFilesTransfFolder & "/default"
    Else
      strBtFilesTransfFolder = strBtFilesTransfFolder & "/updates/U" & Right("0000000" & lngUpdVersion, 7)
    End If
    If Not objFileList.LoadDom(strBtFilesTransfFolder & "/" & ALVARO_BT_FILE_LIST) Then
      mstrError = objFileList.RpError.Description
      Exit Function
    End If
    objFileElms = objFileList.SelectNodes("/file-list/file")
    For Each objFileElm In objFileElms
      If Not TransferFromAFile(objFileElm, strBtFilesTransfFolder) Then
        Exit Function
      End If
    Next
    TransferOneFileListSet = True
  End Function

  ''' <summary>
  ''' Sends one item to the server. The request file holds one or two request elements; with two,
  ''' the first is sent as a prerequisite and the second is the save request. The item id decides
  ''' between creating and overwriting, keys and branch are filled in, and the saved key is written
  ''' back to the file entry as pdk and branch for its children.
  ''' </summary>
  Private Function TransferFromAFile(ByRef objFileElm As MSXML2.IXMLDOMElement, ByRef strTransfFolder As String) As Boolean
    Dim objFileDom As New DOMDocument60
    Dim lngId As Long
    Dim objRequestDom As DOMDocument60
    Dim objParResultElm As MSXML2.IXMLDOMElement = Nothing
    Dim objResponseElm As MSXML2.IXMLDOMElement = Nothing
    Dim objParResultElms As MSXML2.IXMLDOMNodeList
    Dim objParRequiredElm As MSXML2.IXMLDOMElement
    Dim objSkeysDocElm As MSXML2.IXMLDOMElement
    Dim objResultElm As MSXML2.IXMLDOMElement
    Dim objParFileElm As MSXML2.IXMLDOMElement
    Dim objErrorElm As MSXML2.IXMLDOMElement
    Dim objRequestElms As MSXML2.IXMLDOMNodeList
    Dim strFromParentBranch As String = ""
    Dim strFromParentPdk As String = ""
    Dim strTargetParentXiPdk As String = ""
    Dim strTargetXiPdk As String = ""
    objFileDom.async = False
    lngId = rpU.ConvAttrToLngLng(objFileElm, "id")
    objRequestDom = New DOMDocument60
    TransferFromAFile = False
    Try
      'load the download request document
      mstrTransfFolder = strTransfFolder
      If Not objFileDom.load(mstrTransfFolder & "/" & rpU.GetAttribute(objFileElm, "name")) Then
        Err.Raise(0, , rpLang("CdatUpdater", 3, 3, 1) & objFileDom.parseError.reason)
      End If

      'prepare sequence of calling of the request items
      objRequestElms = objFileDom.selectNodes("/envelope/request")
      ' No request element or more than two is an error for this file.
      Select Case objRequestElms.length
        Case 0
          MakeError(rpLang("CdatUpdater", 3, 4, 1) & rpU.GetAttribute(objFileElm, "name") & rpLang("CdatUpdater", 3, 5, 1), "TransferFromAFile", 715, True)
          Exit Function
        Case 1
          objResultElm = objRequestElms.item(0)
          objParRequiredElm = Nothing
        Case 2
          objParRequiredElm = objRequestElms.item(0)
          objResultElm = objRequestElms.item(1)
        Case Else
          MakeError(rpLang("CdatUpdater", 3, 6, 1) & rpU.GetAttribute(objFileElm, "name") & rpLang("CdatUpdater", 3, 7, 1) & objRequestElms.length, "TransferFromAFile", 716, True)
          Exit Function
      End Select

      ' The save request must carry an x_item_shared document with a dkey attribute; it is edited
      ' in place before sending.
      objSkeysDocElm = objResultElm.selectSingleNode("save-document/x_item_shared[@dkey]")
      If objSkeysDocElm Is Nothing Then
        MakeError(rpLang("CdatUpdater", 3, 8, 1) & rpU.GetAttribute(objFileElm, "name") & rpLang("CdatUpdater", 3, 9, 1), "TransferFromAFile", 717, True)
        Exit Function
      End If

      'find elements of parent file in the response
      objParFileElm = objFileElm.selectSingleNode("../file" & "[@pdk and @branch and @id='" & objFileElm.getAttribute("parent-id") & "']")
      If objParFileElm Is Nothing Then
        strTargetParentXiPdk = ""
        strFromParentPdk = ""
        strFromParentBranch = ""
      Else
        ' strFromParentPdk holds the parent's branch and strFromParentBranch that branch plus the
        ' parent pdk and "-": parent pdk "17" with branch "3-" gives "3-17-", the branch string
        ' written into this item.
        strTargetParentXiPdk = objParFileElm.getAttribute("pdk")
        strFromParentPdk = objParFileElm.getAttribute("branch")
        strFromParentBranch = strFromParentPdk & strTargetParentXiPdk & "-"
      End If

      ' Deleted items are included, so an item with the same id is reused rather than created
      ' twice.
      If Not GetXiPdkById(lngId, strTargetXiPdk, True) Then Exit Function

      If strTargetXiPdk = "" Then
        'new item will be created
        'solving of the owner key existing in the skeys of the new item - from targets fdk
        If Not SolveKeysInXItem(strTargetXiPdk, objSkeysDocElm, lngId, strTargetParentXiPdk, strFromParentPdk, strFromParentBranch) Then Exit Function
        ' A new item is saved under "#" plus its id, e.g. "#815"; the response check below expects
        ' that value as orig-dkey.
        strTargetXiPdk = "#" & lngId
      Else
        ' Without overwrite the existing item is only linked: pdk and branch are recorded and
        ' nothing is sent.
        If Not mblnOverwrite Then
          objFileElm.setAttribute("pdk", strTargetXiPdk)
          objFileElm.setAttribute("branch", strFromParentPdk & strTargetParentXiPdk & IIf(strTargetParentXiPdk <> "", "-", ""))
          TransferFromAFile = True
          Exit Function
        End If
        ' Overwriting targets the existing key; SolveKeysInXItem then copies the stored skeys and,
        ' when the list gave no parent, the stored parent and branch.
        objSkeysDocElm.setAttribute("dkey", strTargetXiPdk)
        'solving of the owner key existing in the skeys of the existing item - from targets fdk
        If Not SolveKeysInXItem(strTargetXiPdk, objSkeysDocElm, lngId, strTargetParentXiPdk, strFromParentPdk, strFromParentBranch) Then Exit Function
      End If
      'insert a new item data if it exists in file list
      If Not (objParRequiredElm Is Nothing) Then
        ' The prerequisite is placed in its own request document and sent; only a missing response
        ' counts as failure.
        objResponseElm = mobjClient.GetXMLFromServer(objRequestDom.appendChild(objParRequiredElm))
        If objResponseElm Is Nothing Then
          Err.Raise(0, , rpLang("CdatUpdater", 4, 1, 1) & mobjClient.sError)
        End If
      End If
      objRequestDom = New DOMDocument60
      objRequestDom.async = False
      objResponseElm = mobjClient.GetXMLFromServer(objResultElm)
      'check of item is saved properly
      objParResultElm = objResponseElm.selectSingleNode("/response/save-result[@type='ok' and @doc-type='x_item_shared' and @dkey[.!=0] and @orig-dkey='" & strTargetXiPdk & "']")
      ' Success needs a save-result of type ok for x_item_shared with a non-zero dkey and
      ' orig-dkey equal to the key sent.
      If objParResultElm Is Nothing Then
        MakeError(rpLang("CdatUpdater", 4, 2, 1) & rpU.GetAttribute(objFileElm, "name") & rpLang("CdatUpdater", 4, 3, 1) & rpU.GetAttribute(objResponseElm.selectSingleNode("/response/save-result/error"), "detail") _
                      & "  " & rpU.GetAttribute(objResponseElm.selectSingleNode("/response/save-result"), "detail") & vbNewLine & "Požadavek: " & vbNewLine & objSkeysDocElm.xml, "TransferFromAFile", 705, True)
        Exit Function
      End If
      ' The new server key and the parent's branch prefix are stored for children later in the
      ' list; with no parent the branch is empty.
      objFileElm.setAttribute("pdk", objParResultElm.getAttribute("dkey"))
      objFileElm.setAttribute("branch", strFromParentPdk & strTargetParentXiPdk & IIf(strTargetParentXiPdk <> "", "-", ""))
      'if there are unexpected errors during saving of the item then report a warning
      objParResultElms = objResponseElm.selectNodes("/response/*[@type='error']")
      ' Other error-type response elements give one message each and a False result, although the
      ' item was saved and its pdk recorded.
      If objParResultElms.length > 0 Then
        MakeError(rpLang("CdatUpdater", 4, 4, 1) & rpU.GetAttribute(objFileElm, "name") & ".", "TransferFromAFile", 706, True)
      End If
      For Each objErrorElm In objParResultElms
        Select Case objErrorElm.nodeName
          Case "save-result"
            MakeError(rpLang("CdatUpdater", 4, 5, 1) & rpU.GetChildNdAttr(objErrorElm, "error", "detail"), , 707, True)
          Case "save-settings"
            MakeError(rpLang("CdatUpdater", 4, 6, 1) & rpU.GetAttribute(objErrorElm, "descr"), , 708, True)
          Case "save-file"
            MakeError(rpLang("CdatUpdater", 4, 7, 1), , 708, True)
          Case Else
            MakeError(rpLang("CdatUpdater", 4, 8, 1), , 710, True)
        End Select
      Next
      'return a true if no errors were raised
      If objParResultElms.length > 0 Then
        Exit Function
      End If
    Catch ex As Exception
      ' Exceptions, including those raised through Err.Raise above, end here with the full
      ' exception text.
      mstrError = ex.ToString
      TransferFromAFile = False
      Exit Function
    End Try
    TransferFromAFile = True
  End Function

  ''' <summary>
  ''' Fills the parent key and branch string of the document about to be saved. For an existing item
  ''' it reads the stored document, copies its sub-element skeys onto the new ones, and when the
  ''' list gave no parent derives parent key and branch from the stored document, returning them
  ''' through the ByRef arguments. For a new item only the values passed in are written.
  ''' </summary>
  Private Function SolveKeysInXItem(ByVal strPdk As String, ByRef objResElm As MSXML2.IXMLDOMElement, ByVal lngId As Long, ByRef strTgtParentPdk As String,
                                    ByRef strTgtParentBranch As String, ByRef strTgXiBranch As String) As Boolean
    Dim objResultElm As MSXML2.IXMLDOMElement
    SolveKeysInXItem = False
    If strPdk <> "" Then
      ' strPdk here is always a key found by GetXiPdkById; the "#" key of a new item is assigned
      ' only after this call.
      objResultElm = mobjClient.GetSingleDocumentElm("x_item_shared", CLng(strPdk), True, False)
      If objResultElm Is Nothing Then
        MakeError(rpLang("CdatUpdater", 5, 1, 1) & lngId & rpLang("CdatUpdater", 5, 1, 2) & vbNewLine & mobjClient.sError, "MakeOneNode", 370, False)
        Exit Function
      End If
      Try
        'support for transfer of xi record structure renovation
        UseOrigSkeyAt("general/lang", objResultElm, objResElm)
        UseOrigSkeyAt("x_common/addition", objResultElm, objResElm)
        UseOrigSkeyAt("folder_properties/action", objResultElm, objResElm)
        UseOrigSkeyAt("table_properties/output_process_node", objResultElm, objResElm)
        UseOrigSkeyAt("access/section_name", objResultElm, objResElm)
      Catch ex As Exception
        MakeError(rpLang("CdatUpdater", 5, 2, 1) & lngId & rpLang("CdatUpdater", 5, 2, 2) & vbNewLine & ex.ToString, "MakeOneNode", 371, True)
        Exit Function
      End Try
      ' Example: stored branch_string "3-17-" with parent fdk "17" does not start with "17-", so
      ' the parent branch becomes "3" plus "-" = "3-"; a branch starting with "17-" gives an empty
      ' parent branch.
      If strTgtParentPdk = "" Then
        'retranslate the signature  from the source branch to the target branch 
        strTgtParentPdk = rpU.GetChildNdAttr(objResultElm, "general/parent", "fdk")
        strTgXiBranch = rpU.GetChildNdText(objResultElm, "general/branch_string")
        If strTgtParentPdk = "" Then
          strTgXiBranch = ""
          strTgtParentBranch = ""
        ElseIf rpU.StartsWith(strTgXiBranch, strTgtParentPdk & "-") Then
          strTgtParentBranch = ""
        Else
          strTgtParentBranch = rpU.SubstrBefore(strTgXiBranch, "-" & strTgtParentPdk & "-") & "-"
        End If
      End If
    End If  ' \\ end of the pdk and branch solving
    ' These writes run for new and existing items; a new item without a parent gets empty values.
    rpU.SetChildNdAttr(objResElm, "general/parent", "fdk", strTgtParentPdk, False)
    rpU.SetChildNdText(objResElm, "general/branch_string", strTgXiBranch)
    SolveKeysInXItem = True
  End Function
  ''' <summary>
  ''' Looks up the server key of the item with the given id; when no row comes back strPdk is left
  ''' unchanged and True means a new item is created. blnIcludeBin True also finds items flagged
  ''' deleted, and a query failure returns False with a message.
  ''' </summary>
  Private Function GetXiPdkById(ByVal lngId As Long, ByRef strPdk As String, Optional ByVal blnIcludeBin As Boolean = False) As Boolean
    Dim objTransfElm As MSXML2.IXMLDOMElement

    GetXiPdkById = False
    Try
      objTransfElm = mobjClient.GetFxnSqlQryResult("SELECT pdk FROM dbo.xishd-!- as x" & _
                                                    " WHERE " & IIf(blnIcludeBin, "", " xc_del = 0 AND") & _
                                                    " gnrl_atid = " & CStr(lngId), "branch-transfer-row", False)
      objTransfElm = objTransfElm.selectSingleNode("//row[@pdk]")
      If objTransfElm Is Nothing Then
        'new item will be created
        Return True
      End If
      strPdk = objTransfElm.getAttribute("pdk")
    Catch ex As Exception
      MakeError(rpLang("CdatUpdater", 5, 3, 1) & lngId & rpLang("CdatUpdater", 5, 3, 2) & vbNewLine & ex.ToString, "MakeOneNode", 369)
      Return False
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Pairs nodes at strSubRef by position: each new node takes the stored node's skey, and stored
  ''' nodes beyond the new count are appended under the first parent node of the new document with
  ''' their skey and deleted="true". Three stored lang nodes against two new ones give two copied
  ''' skeys and one added deleted node; new nodes beyond the stored count keep their own skeys.
  ''' </summary>
  Private Sub UseOrigSkeyAt(ByVal strSubRef As String, ByRef objOrigDocElm As MSXML2.IXMLDOMElement, ByRef objNewDocElm As MSXML2.IXMLDOMElement)
    've starším dokumentu vyhledá uzly daného typu pomocí xpath výrazu. Poté ve starším i novějším dokumentu provede porovnání množiny nalezených elementu typu uzel od začátku až do delšího počtu zjištěného elementu z obou množin.
    'nejprve zjistí, jestli alespoň některý z nelen najdených xišd elementu existuje - jestli ne, tak se konverze netýká nadřízeného elementu apod. Proto nedava warning, že je treba udelat konverzi.
    Dim objOrigLevelElms As MSXML2.IXMLDOMNodeList
    Dim objNewLevelElms As MSXML2.IXMLDOMNodeList
    Dim objNewLevelElm As MSXML2.IXMLDOMElement
    Dim lngElmCountMax As Long
    Dim lngElmIndx As Long
    Dim strParSubRef As String
    Dim strLeaveSubRef As String
    objOrigLevelElms = objOrigDocElm.selectNodes(strSubRef)
    objNewLevelElms = objNewDocElm.selectNodes(strSubRef)
    strParSubRef = rpU.SubstrBeforeLast(strSubRef, "/")
    strLeaveSubRef = rpU.SubstrAfterLast(strSubRef, "/")
    ' Nothing to pair when neither document has such nodes.
    If objOrigLevelElms.length = 0 And objNewLevelElms.length = 0 Then
      Exit Sub
    End If
    If objOrigLevelElms.length > objNewLevelElms.length Then
      lngElmCountMax = objOrigLevelElms.length - 1
    Else
      lngElmCountMax = objNewLevelElms.length - 1
    End If
    For lngElmIndx = 0 To lngElmCountMax
      If lngElmIndx < objOrigLevelElms.length And lngElmIndx < objNewLevelElms.length Then
        rpU.SetAttribute(objNewLevelElms.item(lngElmIndx), "skey", rpU.GetAttribute(objOrigLevelElms.item(lngElmIndx), "skey"), "")
      ElseIf lngElmIndx < objOrigLevelElms.length Then
        objNewLevelElm = rpU.InsertElm(objNewDocElm.selectSingleNode(strParSubRef), strLeaveSubRef, False, Nothing, "", False)
        objNewLevelElm.setAttribute("skey", rpU.GetAttribute(objOrigLevelElms.item(lngElmIndx), "skey"))
        objNewLevelElm.setAttribute("deleted", "true")
      End If
    Next
  End Sub
  ''' <summary>
  ''' Only the description is stored, in mstrError, replacing any earlier message.
  ''' </summary>
  Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0, Optional ByRef blnSkipAlert As Boolean = False)
    mstrError = strDescr
  End Sub

End Class
