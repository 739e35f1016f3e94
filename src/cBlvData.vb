' Holds application-wide data for the replicator: fixed captions, version strings and XML
' namespace URIs, plus per-user settings kept in an XML ini document and mirrored into
' My.Settings. XInitLoad builds the ini document once, from the file or else from My.Settings, and
' setters and list methods call it lazily before editing; XInitSave then writes both stores.
' InitOpenFile runs the startup checks: it loops until the work folder holds the system file,
' installing or updating through rpUpdater, and ends the process when the user cancels or a check
' fails. mblnIsIniXMLPossible gates most ini reads and writes, while mstrTemporWrkFld keeps a work
' folder in memory when the ini can't be used. A function-definition list is loaded on first use
' and cached for lookups by name.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Friend Class CBlvData
	Private Const CAPTN_STR_START As String = "alvaro   r e p l i c a t o r "
	Private Const CAPTN_STR As String = "alvaro replicator"
	Private Const CAPTN_STR_SMALL As String = "replicator"
	Private Const REPLICATOR_VER As String = "9.71.36(b)"
	Private Const REPLICATOR_YEAR As String = "2025"
	Private Const SYSCPT_STR As String = "alvaro"
    ''' <summary>
    ''' Used in InitOpenFile: a work-folder version above MAX_WF_FUS is replaced by RES_WF_FUS, and
    ''' one below MIN_WF_FUS ends the program; MIN_SRV_MASTER is only exposed as text through
    ''' MinMasterVer.
    ''' </summary>
    Private Const MIN_SRV_MASTER As Long = 816080
    Private Const MIN_WF_FUS As Long = 1213121
    Private Const RES_WF_FUS As Long = 1112222
    Private Const MAX_WF_FUS As Long = 3333330
	
	''' <summary>
	''' Per-user ini file in the roaming AppData folder; XInitLoad reads it and XInitSave rewrites
	''' it, while the same values are mirrored into My.Settings.
	''' </summary>
	Private mstrInitsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\alvaro-replicator-inits.mxl"
    Private mobjComplViewXds As MSXML2.DOMDocument60
    ''' <summary>
    ''' Cached root of the function list; Nothing until FnListElem first loads it.
    ''' </summary>
    Private mobjFnListElm As MSXML2.IXMLDOMElement
    Private mobjXInit As New MSXML2.DOMDocument60
	Private mobjFldSelect As New CdatFolderSelect
	''' <summary>
	''' Set by an install in DoReplicInstallOrUpdate; once True, InitOpenFile skips its initial
	''' reinstall and the later update check.
	''' </summary>
	Private mblnJustInstalled As Boolean = False
	''' <summary>
	''' Set at the end of XInitLoad even when the file could not be read, so the ini document is
	''' built only once.
	''' </summary>
	Private mblnXinitLoaded As Boolean = False
	Private mstrSubfldOfSelectVers As String
	Private mstrCompleteXdsOfVers As String
	''' <summary>
	''' Gates ini reads and writes; InitOpenFile assigns it, and a successful ini file write in
	''' XInitSave sets it True.
	''' </summary>
	Private mblnIsIniXMLPossible As Boolean
	Private mdblPanelIndexW10 As Double = 1
	Private mstrComplXdsViewPath As String
	Private mobjFnListDat As New CdatXML
	''' <summary>
	''' Work folder held in memory when the ini can't be used; it overrides the ini value in
	''' WorkFolder and is copied into the ini by the next XInitSave.
	''' </summary>
	Private mstrTemporWrkFld As String = ""
	''' <summary>
	''' Cache for VersionLng; 0 means not yet computed.
	''' </summary>
	Private mlngReplicVer As Long = 0
	''' <summary>
	''' Slots 1 to 5 back TempString1 to TempString5; slot 0 is not used by them.
	''' </summary>
	Private mstrTmpArr(5) As String
	
	''' <summary>
	''' Namespace URIs handed out unchanged through the Ns* read-only properties below.
	''' </summary>
	Private mstrNsSoapEnv As String = "http://schemas.xmlsoap.org/soap/envelope/"
	Private mstrNsWsdlSoap As String = "http://schemas.xmlsoap.org/wsdl/soap/"
	Private mstrNsSoapHttp As String = "http://schemas.xmlsoap.org/soap/http"
	Private mstrNsXslt As String = "http://www.w3.org/1999/XSL/Transform"
	Private mstrNsWsdl As String = "http://schemas.xmlsoap.org/wsdl/"
	Private mstrNsXsd As String = "http://www.w3.org/2001/XMLSchema"
	
	Private mstrNsActProtD As String = "http://www.alvaro.com/actions/protocol-description"
	Private mstrNsReplFuns As String = "http://www.alvaro.com/replicator/functions"
	Private mstrNsBrimeriaDef As String = "http://www.alvaro.com/brimeria/definition"
	Private mstrNsActSorts As String = "http://www.alvaro.com/actions/sorting"
	Private mstrNsActBase64 As String = "http://www.alvaro.com/actions/base64"
	Private mstrNsActEmpty As String = "http://www.alvaro.com/actions/empty"
	Private mstrNsActInner As String = "http://www.alvaro.com/actions/inner"
	Private mstrNsActText As String = "http://www.alvaro.com/actions/text"
	Private mstrNsActJson As String = "http://www.alvaro.com/actions/json"
	Private mstrNsActCsv As String = "http://www.alvaro.com/actions/csv"
	Private mstrNsActHex As String = "http://www.alvaro.com/actions/hex"
	Private mstrNsUpdMap As String = "http://www.alvaro.com/update-map"
	Private mstrNsTypes As String = "http://www.alvaro.com/types"
	Private mstrNSXsEq As String = "http://www.alvaro.com/XMLSchema-equivalents"
	Private mstrNsXds As String = "http://www.alvaro.com/definitions/xds"
	Private mstrNsDad As String = "http://www.alvaro.com/definitions/dad"
	Private mstrNsRpl As String = "http://www.alvaro.com/replicator"
	Private mstrNsInt As String = "http://www.alvaro.com/intranet"
	Private mstrNsRmv As String = "http://www.alvaro.com/REMOVE"
	Private mstrNsQuavarel As String = "http://www.alvaro.com"
	
	''' <summary>
	''' Appended to the replicator namespace by UpRplWF.
	''' </summary>
	Private mstrUpRWF As String = "/work-folder"
	
	Public ReadOnly Property Caption() As String
		Get
			Caption = CAPTN_STR
		End Get
	End Property
	Public ReadOnly Property CaptionSmall() As String
		Get
			CaptionSmall = CAPTN_STR_SMALL
		End Get
	End Property
	Public ReadOnly Property CaptionStart() As String
		Get
			CaptionStart = CAPTN_STR_START
		End Get
	End Property
	Public Property PanelIndexW10() As Double
		Get
			PanelIndexW10 = mdblPanelIndexW10
		End Get
		Set(ByVal Value As Double)
			mdblPanelIndexW10 = Value
		End Set
	End Property
	
	Public ReadOnly Property CaptionOfWholeSystem() As String
		Get
			CaptionOfWholeSystem = SYSCPT_STR
		End Get
	End Property
	Public ReadOnly Property Version() As String
		Get
			Version = REPLICATOR_VER
		End Get
	End Property
    Public ReadOnly Property VersionLng() As Long
        Get
            ' Converted once by rpUpdater and cached; if the conversion gave 0, it would be
            ' recomputed on every read.
            If mlngReplicVer = 0 Then
                mlngReplicVer = rpUpdater.ConvertVersionCodeToLong(REPLICATOR_VER)
            End If
            VersionLng = mlngReplicVer
        End Get
    End Property
    Public ReadOnly Property VersionYear() As String
        Get
            VersionYear = REPLICATOR_YEAR
        End Get
    End Property
    Public ReadOnly Property CreatorName() As String
        Get
            CreatorName = "main"
        End Get
    End Property
    Public ReadOnly Property MinMasterVer() As String
        Get
            MinMasterVer = CStr(MIN_SRV_MASTER)
        End Get
    End Property
    ''' <summary>
    ''' Writes brimeria\xslt\fus.xcf under the given web root: an update-status document with one
    ''' application area stamped with VersionDynamic and the local time. Returns True when SaveDOM
    ''' reported no error text; otherwise that text is shown unless blnSkipErrorMsg is set.
    ''' </summary>
    Friend Function SetAppFusFile(ByVal strIntoWebRootFolder As String, Optional ByVal blnSkipErrorMsg As Boolean = False) As Boolean
        Dim oXml As New MSXML2.DOMDocument60
        Dim strXcfPath As String
        Dim strError As String

        oXml.async = False
        oXml.loadXML("<?xml version='1.0' encoding='utf-8'?>" &
                            "<fu:folders-updates-status xmlns:fu='http://www.alvaro.com/update-map' any-update-error='false' >" &
                            "<fu:area name='application' version='" & rpData.VersionDynamic() & "' time='" & VB.Format(VB.Now, "yyyy-MM-ddTHH:mm:ss") & "'/></fu:folders-updates-status>")


        ' Creates brimeria\xslt first so the save has a folder to write into.
        Call rpU.MakeFolderWay(strIntoWebRootFolder & "\brimeria\xslt", False, False)

        strXcfPath = strIntoWebRootFolder & "\brimeria\xslt\fus.xcf"
        strError = rpU.SaveDOM(oXml, strXcfPath, False)

        ' Runs whether or not the save succeeded.
        Call rpU.RefreshVersions(strIntoWebRootFolder, False)

        SetAppFusFile = (strError = "")
        If Not SetAppFusFile And Not blnSkipErrorMsg Then MsgBox(strError, MsgBoxStyle.OkOnly, rpData.Caption)

    End Function
    ''' <summary>
    ''' Builds an 8-character stamp from the clock: the last year digit, half the month rounded by
    ''' CInt, the day (plus 40 in even months) as two digits, and the time of day as a four-digit
    ''' fraction of 24 hours.
    ''' </summary>
    Friend Function VersionDynamic() As String
        Dim dtmNow As Date = Now()

        VersionDynamic = Right(CStr(dtmNow.Year), 1)
        ' For April, 4 / 2 gives 2; odd months give a half that CInt rounds, so January's 0.5
        ' becomes 0.
        VersionDynamic = VersionDynamic & CInt(CDec(dtmNow.Month / 2))
        ' Even months add 40 to the day so they differ from the odd month sharing the same digit:
        ' 7 April gives 100+40+7 = 147, kept as 47.
        VersionDynamic = VersionDynamic & Right(CStr(100 + IIf(dtmNow.Month Mod 2 = 0, 40, 0) + dtmNow.Day), 2)
        ' The day fraction is rounded to four places and padded through 10000: 18:00:00 is 0.75,
        ' 10000+7500 = 17500, kept as 7500, so 7 April 2025 at 18:00 yields 52477500.
        VersionDynamic = VersionDynamic & Right(CStr(CLng(10 ^ 4) + CLng(10 ^ 4 * Math.Round((1 / 24) * CDec(dtmNow.Hour) + (1 / (24 * 60)) * CDec(dtmNow.Minute) + (1 / (24 * 60 * 60)) * CDec(dtmNow.Second), 4))), 4)
    End Function
    ''' <summary>
    ''' Loads the list once through CdatXML under the name syst-fn-list; if that load fails, an
    ''' empty functions root in the replicator-functions namespace is used, so lookups find nothing
    ''' instead of failing.
    ''' </summary>
    Public Property FnListElem() As MSXML2.IXMLDOMElement
        Get
            Dim elmFnDefs As MSXML2.IXMLDOMElement = Nothing
            If mobjFnListElm Is Nothing Then
                If Not mobjFnListDat.Load("syst-fn-list", "", "", 0, "", False, False) Then
                    mobjFnListDat.DOM.loadXML("<?xml version='1.0' encoding='utf-8'?>" &
                                               "<functions xmlns='" & mstrNsReplFuns & "'/>")
                End If
                ' Binds the prefix fns to that namespace; the XPath in FnGetFunctionDefElem
                ' depends on it.
                Call mobjFnListDat.DOM.setProperty("SelectionNamespaces", "xmlns:fns='" & mstrNsReplFuns & "'")
                mobjFnListElm = mobjFnListDat.DocumentElement
            End If
            elmFnDefs = mobjFnListElm
            FnListElem = elmFnDefs
        End Get
        Set(ByVal value As MSXML2.IXMLDOMElement)
            ' Replacing the element also points the CdatXML wrapper at its document; setting
            ' Nothing clears the cache, so the next get reloads the list.
            mobjFnListElm = value
            If Not value Is Nothing Then mobjFnListDat.DOM = value.ownerDocument
        End Set
    End Property
    ''' <summary>
    ''' Finds a function element by its name attribute; the name is placed inside single quotes in
    ''' the XPath, and no match returns Nothing.
    ''' </summary>
    Public Function FnGetFunctionDefElem(ByRef strFnName As String) As MSXML2.IXMLDOMElement
        Return FnListElem.selectSingleNode("/fns:functions/fns:function[@name='" & strFnName & "']")
    End Function
    Public Property SubfldOfSelectVers() As String
        Get
            SubfldOfSelectVers = mstrSubfldOfSelectVers
        End Get
        Set(ByVal Value As String)
            mstrSubfldOfSelectVers = Value
        End Set
    End Property
    Public Property CompleteXdsForView() As MSXML2.DOMDocument60
        Get
            CompleteXdsForView = mobjComplViewXds
        End Get
        Set(ByVal Value As MSXML2.DOMDocument60)
            mobjComplViewXds = Value
        End Set
    End Property
    Public Property ComplXdsViewPath() As String
        Get
            ComplXdsViewPath = mstrComplXdsViewPath
            ' Read-once: getting the path also clears it, so a second read returns an empty string
            ' until it is set again.
            mstrComplXdsViewPath = ""
        End Get
        Set(ByVal Value As String)
            mstrComplXdsViewPath = Value
        End Set
    End Property
    Public Property CompleteXdsOfVers() As String
        Get
            CompleteXdsOfVers = mstrCompleteXdsOfVers
        End Get
        Set(ByVal Value As String)
            mstrCompleteXdsOfVers = Value
        End Set
    End Property
    Public Property WorkFolder() As String
        Get
            ' The in-memory folder wins; otherwise the ini value is used only when the ini is
            ' usable, else the result is empty. The getter does not load the ini.
            WorkFolder = ""
            If mstrTemporWrkFld <> "" Then
                WorkFolder = mstrTemporWrkFld
            ElseIf mblnIsIniXMLPossible Then
                WorkFolder = rpU.GetChildNdText(mobjXInit.documentElement, "work-folder")
            End If
        End Get
        Set(ByVal Value As String)
            ' Loads the ini before writing; when it is not usable, the value stays only in memory.
            If Not mblnXinitLoaded Then XInitLoad()
            If mblnIsIniXMLPossible Then
                Call rpU.SetChildNdText(mobjXInit.documentElement, "work-folder", Value)
                mstrTemporWrkFld = ""
                ' XInitSave receives this name in its first parameter, which it does not read, so
                ' the call stores every setting and the whole last-app list.
                Call XInitSave("work-folder")
            Else
                mstrTemporWrkFld = Value
            End If
        End Set
    End Property
    Public Property InitLastAppAutoopen() As Boolean
        Get
            Dim strValue As String
            ' Only the text true counts, compared case-insensitively under Option Compare Text;
            ' when the ini is unusable, the getter returns False.
            If mblnIsIniXMLPossible Then
                strValue = rpU.GetChildNdText(mobjXInit.documentElement, "last-app-autoopen")
                InitLastAppAutoopen = IIf(strValue = "true", True, False)
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not mblnXinitLoaded Then XInitLoad()
            If mblnIsIniXMLPossible Then
                Call rpU.SetChildNdText(mobjXInit.documentElement, "last-app-autoopen", IIf(Value, "true", "false"))
                ' Same full save as in WorkFolder, since the name again lands in the unread first
                ' parameter.
                Call XInitSave("last-app-autoopen")
            End If
        End Set
    End Property
    Public Property TestFolder() As String
        Get
            TestFolder = ""
            If mblnIsIniXMLPossible Then
                TestFolder = rpU.GetChildNdText(mobjXInit.documentElement, "test-folder")
            End If
        End Get
        Set(ByVal Value As String)
            If Not mblnXinitLoaded Then XInitLoad()
            If mblnIsIniXMLPossible Then
                Call rpU.SetChildNdText(mobjXInit.documentElement, "test-folder", Value)
                Call XInitSave("test-folder")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Getting this property deletes the last-app-sett at the zero-based intIndex and saves; an
    ''' index outside the list removes nothing and returns False.
    ''' </summary>
    Public ReadOnly Property RemoveLastAppListItem(ByVal intIndex As Short) As Boolean
        Get
            Dim objElems As MSXML2.IXMLDOMNodeList

            If Not mblnXinitLoaded Then XInitLoad()
            objElems = xInit.selectNodes("/ini/last-app-setts/last-app-sett")
            If objElems.length <= intIndex Or intIndex < 0 Then Exit Property

            Call objElems(intIndex).parentNode.removeChild(objElems(intIndex))

            ' XInitSave returns True whenever the ini document has a root, even when writing the
            ' file failed.
            If XInitSave() Then
                RemoveLastAppListItem = True
            End If
        End Get
    End Property
    ''' <summary>
    ''' Exposes the live ini document, so callers read and change the same nodes that XInitSave
    ''' writes.
    ''' </summary>
    Public ReadOnly Property xInit() As MSXML2.DOMDocument60
        Get
            xInit = mobjXInit
        End Get
    End Property
    Public Property TempString1() As String
        Get
            TempString1 = mstrTmpArr(1)
        End Get
        Set(ByVal Value As String)
            mstrTmpArr(1) = Value
        End Set
    End Property
    Public Property TempString2() As String
        Get
            TempString2 = mstrTmpArr(2)
        End Get
        Set(ByVal Value As String)
            mstrTmpArr(2) = Value
        End Set
    End Property
    Public Property TempString3() As String
        Get
            TempString3 = mstrTmpArr(3)
        End Get
        Set(ByVal Value As String)
            mstrTmpArr(3) = Value
        End Set
    End Property
    Public Property TempString4() As String
        Get
            TempString4 = mstrTmpArr(4)
        End Get
        Set(ByVal Value As String)
            mstrTmpArr(4) = Value
        End Set
    End Property
    Public Property TempString5() As String
        Get
            TempString5 = mstrTmpArr(5)
        End Get
        Set(ByVal Value As String)
            mstrTmpArr(5) = Value
        End Set
    End Property


    ''' <summary>
    ''' Startup check: loads the ini, may reinstall after an earlier update error, then loops until
    ''' the work folder contains the system file, asking the user to pick a folder or install into
    ''' it. It then loads the system names, clamps and checks the work-folder version, updates when
    ''' a newer one is listed, and returns whether the ini is usable. Each End statement ends the
    ''' whole process.
    ''' </summary>
    Public Function InitOpenFile() As Boolean
        Dim blnUseWorkFolder As Boolean = False
        Dim objReplVers As New CdatRpSystemNames

        If Not mblnXinitLoaded Then XInitLoad()
        ' Assumed usable until an install result says otherwise.
        mblnIsIniXMLPossible = True
        ' An earlier update error triggers a full reinstall, except right after an install or in
        ' develop mode.
        If rpSettings.FusAnyUpdateError And Not JustInstalled And Not rpSettings.FusReplicatorDevelop Then
            mblnIsIniXMLPossible = DoReplicInstallOrUpdate(False)
        End If

        ' Remembered so that a failed install can restore the folder used before.
        Dim strPrevWrkFld As String = WorkFolder

        ' MyDir returns the file name only when the system file exists in the folder, so the loop
        ' runs until a valid work folder is set.
        Do While rpU.MyDir(WorkFolder & "\" & rpSettings.System_Renamed.SystemFileName, FileAttribute.Normal) <> rpSettings.System_Renamed.SystemFileName

            ' No folder yet: the user must pick one, and cancelling ends the program.
            ' blnUseWorkFolder records that a folder was just picked, so a later pass installs
            ' into it without asking.
            If WorkFolder = "" Then
                blnUseWorkFolder = True
                frmMain.Visible = True
                MsgBox("To run replicator you need a work folder. Please select a folder for replicator files to run.", MsgBoxStyle.OkOnly, Caption)
                FolderSelect.SelectedFolder = WorkFolder
                If Not FolderSelect.ShowSpec(True) Then
                    End
                End If

                WorkFolder = FolderSelect.SelectedFolder
                strPrevWrkFld = FolderSelect.SelectedFolder
                If Not XInitSave() Then GoTo InitOpenFile_Err
                rpSettings.FusInfoReload()
            Else

                ' The user is asked only when just installed or when no folder was picked in this
                ' loop; in develop mode the answer is ignored and a new folder must be chosen.
                If JustInstalled Or Not blnUseWorkFolder Then
                    frmMain.Visible = True
                    If MsgBox("The folder »" & WorkFolder & "« is not valid or available work folder. Do you want to install it to run replicator? If no, please select another.", vbYesNo, Caption) <> MsgBoxResult.Yes Or rpSettings.FusReplicatorDevelop Then
                        FolderSelect.SelectedFolder = WorkFolder
                        If Not FolderSelect.ShowSpec(True) Then
                            End
                        End If

                        WorkFolder = FolderSelect.SelectedFolder
                        strPrevWrkFld = FolderSelect.SelectedFolder
                        If Not XInitSave() Then GoTo InitOpenFile_Err
                        rpSettings.FusInfoReload()
                    Else
                        If Not rpSettings.FusReplicatorDevelop Then
                            mblnIsIniXMLPossible = DoReplicInstallOrUpdate(False)
                            If Not mblnIsIniXMLPossible And mstrNsQuavarel <> "" Then WorkFolder = strPrevWrkFld
                        End If
                    End If
                Else
                    ' A folder picked in this loop still lacks the system file, so the replicator
                    ' is installed into it directly.
                    mblnIsIniXMLPossible = DoReplicInstallOrUpdate(False)
                    If Not mblnIsIniXMLPossible And mstrNsQuavarel <> "" Then WorkFolder = strPrevWrkFld
                End If
            End If
        Loop

        If Not objReplVers.Load(WorkFolder) Then
            MsgBox("Replicator work-folder »" & WorkFolder & "« is not available for a file loading. Please ensure an available folder.  " & objReplVers.LoadErrStr, MsgBoxStyle.OkOnly, Caption)
            End
        End If
        ' Anything above MAX_WF_FUS is replaced by RES_WF_FUS before the comparisons below.
        If rpSettings.FusReplicatorVersion > MAX_WF_FUS Then rpSettings.FusReplicatorVersion = RES_WF_FUS
        If rpSettings.FusReplicatorDevelop Then
            mblnIsIniXMLPossible = True
        ElseIf rpUpdater.UpdatesElem Is Nothing Then
            If MsgBox("Unable to access to update-list file on alvaro.com, a proposal updates will not run. The replicator could runs with problems!" & vbCrLf & vbCrLf & "Are you sure to continue?" & vbCrLf & vbCrLf & "Reason:  " & rpUpdater.UpdMapError, MsgBoxStyle.YesNo, Caption) <> MsgBoxResult.Yes Then End
        Else
            ' Updates only when the listed replicator area is newer than the recorded version;
            ' otherwise the earlier update-error flag is cleared.
            If Not JustInstalled And rpUpdater.GetAvailableAreaVersionNo(CAPTN_STR_SMALL, False, "all") > rpSettings.FusReplicatorVersion Then
                Call DoReplicInstallOrUpdate(True)
            Else
                rpSettings.FusAnyUpdateError = False
            End If
        End If

        ' Checked after any update, so an update that raised the version lets the program go on.
        If rpSettings.FusReplicatorVersion < MIN_WF_FUS Then
            MsgBox("The version of the working folder is too low for the replicator to run.", MsgBoxStyle.OkOnly, Caption)
            End
        End If

        InitOpenFile = mblnIsIniXMLPossible
        Exit Function

' Reached only when saving the chosen folder fails; the function then returns False.
InitOpenFile_Err:
        On Error GoTo 0
        mblnIsIniXMLPossible = False
    End Function

    ''' <summary>
    ''' With False, installs the replicator area into the work folder, ends the program on failure,
    ''' records the listed version when it is positive and sets the just-installed flag. With True,
    ''' returns early when the listed version equals a positive current one, otherwise updates from
    ''' the current version.
    ''' </summary>
    Private Function DoReplicInstallOrUpdate(ByVal blvUpdateOnly As Boolean) As Boolean

        If Not blvUpdateOnly Then
            DoReplicInstallOrUpdate = rpUpdater.InstallFolder(CAPTN_STR_SMALL, rpData.WorkFolder, False, "no")

            If Not DoReplicInstallOrUpdate Then
                MsgBox(rpUpdater.sError & rpUpdater.UpdMapError, MsgBoxStyle.OkOnly, Caption)
                End
            End If
            ' A listed version of 0 or less is not recorded, so the previous value stays.
            If rpUpdater.GetAvailableAreaVersionNo(CAPTN_STR_SMALL, False, "all") > 0 Then rpSettings.FusReplicatorVersion = rpUpdater.GetAvailableAreaVersionNo(CAPTN_STR_SMALL, False, "all")

            mblnJustInstalled = True
        Else
            ' Exits with the default False, which InitOpenFile ignores in this mode.
            If rpUpdater.GetAvailableAreaVersionNo(CAPTN_STR_SMALL, False, "all") = rpSettings.FusReplicatorVersion And rpSettings.FusReplicatorVersion > 0 Then Exit Function

            DoReplicInstallOrUpdate = rpUpdater.UpdateFolder(CAPTN_STR_SMALL, rpData.WorkFolder, rpSettings.FusReplicatorVersion, False, "all")
            If Not DoReplicInstallOrUpdate Then Exit Function

            ' The new version is recorded only when frmDownloading.DownloadedAll is True;
            ' otherwise the old number stays and the next start sees the update as still pending.
            If frmDownloading.DownloadedAll And rpUpdater.GetAvailableAreaVersionNo(CAPTN_STR_SMALL, False, "all") > 0 Then rpSettings.FusReplicatorVersion = rpUpdater.GetAvailableAreaVersionNo(CAPTN_STR_SMALL, False, "all")

            ' Reached only after a successful update, so this clears the error flag.
            rpSettings.FusAnyUpdateError = Not DoReplicInstallOrUpdate
        End If

    End Function

	''' <summary>
	''' Loads the ini file; when it is missing or unreadable, builds a default document filled from
	''' My.Settings, then saves both stores and marks the ini as loaded.
	''' </summary>
	Private Sub XInitLoad()
		Dim elmFu As MSXML2.IXMLDOMElement
		Dim arrTmp() As String
		Dim arrC() As String
        Dim arrD() As String
		Dim lngIndex As Long = 0

		mobjXInit.async = False
		mobjXInit.setProperty("SelectionLanguage", "XPath")
		
		Try
			' A False load result is turned into an exception so that both kinds of failure share
			' the Catch block.
			If Not mobjXInit.load(mstrInitsPath) Then
				Call Err.Raise(0)
			End If
		Catch ex As Exception
			' Skeleton with the five children that the properties and XInitSave address by name.
			mobjXInit.loadXML("<?xml version='1.0' encoding='utf-8'?><ini><work-folder/><last-app-autoopen/><test-folder/><last-app-setts/><stop-updates/></ini>")

			Call rpU.SetChildNdText(mobjXInit.documentElement, "work-folder", My.Settings.WorkFolder)
			Call rpU.SetChildNdText(mobjXInit.documentElement, "test-folder", My.Settings.TestFolder)
			Call rpU.SetChildNdText(mobjXInit.documentElement, "last-app-autoopen", IIf(My.Settings.LastAppAutoopen, "true", "false"))
			Call rpU.SetChildNdText(mobjXInit.documentElement, "stop-updates", IIf(My.Settings.StopUpdates, "true", "false"))

			If My.Settings.LastAppList <> "" Then

				arrTmp = Split(My.Settings.LastAppList, "|", , CompareMethod.Text)
				' The trailing separator gives company and division one more element than stored:
				' LastAppList a|b|c with LastAppComp and LastAppDivsn both x gives {x, ""}, so b
				' gets empty attributes and the loop stops before c.
				arrC = Split(My.Settings.LastAppComp & "|", "|", , CompareMethod.Text)
				arrD = Split(My.Settings.LastAppDivsn & "|", "|", , CompareMethod.Text)

				For lngIndex = 0 To UBound(arrTmp)
					If UBound(arrC) < lngIndex Or UBound(arrD) < lngIndex Then Exit For

					' Appending keeps the stored order, which XInitSave wrote from the document
					' with the newest entry first.
					elmFu = rpU.InsertElm(mobjXInit.documentElement.selectSingleNode("last-app-setts"), "last-app-sett", False, Nothing, "", False)
					elmFu.text = arrTmp(lngIndex)
					elmFu.setAttribute("company", arrC(lngIndex))
					elmFu.setAttribute("division", arrD(lngIndex))
				Next lngIndex
			End If
		End Try

        ' Writes the newly built document to the file; a successful write marks the ini usable.
        Call XInitSave()

        mblnXinitLoaded = True
	End Sub
    ''' <summary>
    ''' Copies ini values into My.Settings (all of them, or only the one named by strSaveOnlyVal),
    ''' then saves My.Settings and rewrites the ini file. Returns False only when the ini document
    ''' has no root; a failed file write is ignored and still returns True.
    ''' </summary>
    Private Function XInitSave(Optional ByVal nic As String = "", Optional ByVal strSaveOnlyVal As String = "") As Boolean
        Dim elmFus As MSXML2.IXMLDOMNodeList
        Dim elmFu As MSXML2.IXMLDOMElement
        Dim arrTmp() As String = New String() {}
        Dim arrC() As String = New String() {}
        Dim arrD() As String = New String() {}

        XInitSave = False
        If mobjXInit.documentElement Is Nothing Then Exit Function

        ' A work folder held only in memory is written into the ini first, so this save persists
        ' it.
        If mstrTemporWrkFld <> "" Then Call rpU.SetChildNdText(mobjXInit.documentElement, "work-folder", mstrTemporWrkFld)

        If strSaveOnlyVal = "" Or strSaveOnlyVal = "work-folder" Then My.Settings.WorkFolder = rpU.GetChildNdText(mobjXInit.documentElement, "work-folder")
        If strSaveOnlyVal = "" Or strSaveOnlyVal = "test-folder" Then My.Settings.TestFolder = rpU.GetChildNdText(mobjXInit.documentElement, "test-folder")
        If strSaveOnlyVal = "" Or strSaveOnlyVal = "last-app-autoopen" Then My.Settings.LastAppAutoopen = CBool(IIf(rpU.GetChildNdText(mobjXInit.documentElement, "last-app-autoopen") = "true", True, False))
        If strSaveOnlyVal = "" Or strSaveOnlyVal = "stop-updates" Then My.Settings.StopUpdates = CBool(IIf(rpU.GetChildNdText(mobjXInit.documentElement, "stop-updates") = "true", True, False))

        If strSaveOnlyVal = "" Then
            elmFus = mobjXInit.selectNodes("/*/last-app-setts/last-app-sett")
            For Each elmFu In elmFus
                ' The pipe is the join separator, so a pipe inside a value is stored as a
                ' semicolon: a path a|b comes back as a;b.
                Call rpU.AddStringToArray(arrTmp, Replace(elmFu.text, "|", ";"), False, False, False)
                Call rpU.AddStringToArray(arrC, Replace(rpU.GetAttribute(elmFu, "company"), "|", ";"), False, False, False)
                Call rpU.AddStringToArray(arrD, Replace(rpU.GetAttribute(elmFu, "division"), "|", ";"), False, False, False)
            Next elmFu

            ' With no entries, the three lists are cleared instead of joined.
            If elmFus.length > 0 Then
                My.Settings.LastAppList = Join(arrTmp, "|")
                My.Settings.LastAppComp = Join(arrC, "|")
                My.Settings.LastAppDivsn = Join(arrD, "|")
            Else
                My.Settings.LastAppList = ""
                My.Settings.LastAppComp = ""
                My.Settings.LastAppDivsn = ""
            End If
        End If

        My.Settings.Save()

        Try
            Call mobjXInit.save(mstrInitsPath)
            mblnIsIniXMLPossible = True
        Catch ex As Exception
        End Try

        XInitSave = True
	End Function
    ''' <summary>
    ''' Returns the text of the 1-based intFileIdx-th last-app entry, 1 being the newest, unlike the
    ''' zero-based index of RemoveLastAppListItem. A missing entry makes .text fail, which On Error
    ''' Resume Next swallows, leaving the result Nothing, as it also is when the ini is unusable.
    ''' </summary>
    Public Function InitGetLastAppSettFileWay(ByRef intFileIdx As Short) As String
        On Error Resume Next
        If mblnIsIniXMLPossible Then
            InitGetLastAppSettFileWay = mobjXInit.selectSingleNode("/ini/last-app-setts/last-app-sett[" & CStr(intFileIdx) & "]").text
        End If
        On Error GoTo 0
    End Function
    ''' <summary>
    ''' Records strValue as the newest last-app entry, removes an older entry with the same text,
    ''' caps the list, then saves everything.
    ''' </summary>
    Public Sub InitLastAppSettFile(ByRef strValue As String, Optional ByVal strCompany As String = "", Optional ByVal strDivision As String = "")
        Dim elmFus As MSXML2.IXMLDOMNodeList
        Dim elmFu As MSXML2.IXMLDOMElement
        Dim elmSett As MSXML2.IXMLDOMNode
        Dim intIdx As Short

        If Not mblnXinitLoaded Then XInitLoad()
        If mblnIsIniXMLPossible Then
            elmSett = mobjXInit.selectSingleNode("/ini/last-app-setts")
            elmFus = elmSett.selectNodes("./last-app-sett")
            If elmFus.length > 0 Then
                ' The new element goes first, so the rescan below starts at index 1 to skip it.
                elmFu = elmSett.insertBefore(mobjXInit.createElement("last-app-sett"), elmSett.firstChild)
                elmFus = elmSett.selectNodes("./last-app-sett")
                For intIdx = 1 To elmFus.length - 1
                    ' The match is case-insensitive under Option Compare Text, and only the first
                    ' match is removed.
                    If elmFus(intIdx).text = strValue Then
                        elmSett.removeChild(elmFus(intIdx))
                        Exit For
                    End If
                Next intIdx
                elmFus = elmSett.selectNodes("./last-app-sett")
                ' Cap of 150: adding a new distinct path to a full list of 150 gives 151, and the
                ' last, oldest child is dropped; a removed duplicate keeps the count at 150.
                If elmFus.length > 150 Then Call elmSett.removeChild(elmSett.lastChild)
            Else
                ' Empty list: the first entry is simply appended.
                elmFu = elmSett.appendChild(mobjXInit.createElement("last-app-sett"))
            End If

            elmFu.text = strValue
            elmFu.setAttribute("company", strCompany)
            elmFu.setAttribute("division", strDivision)
            Call XInitSave()
        End If

    End Sub
    ''' <summary>
    ''' One shared folder-selection object; InitOpenFile sets its SelectedFolder before showing it.
    ''' </summary>
    Public ReadOnly Property FolderSelect() As CdatFolderSelect
        Get
            FolderSelect = mobjFldSelect
        End Get
    End Property
    Public ReadOnly Property NsSoapEnv() As String
        Get
            NsSoapEnv = mstrNsSoapEnv
        End Get
    End Property
    Public ReadOnly Property NsSoapHttp() As String
        Get
            NsSoapHttp = mstrNsSoapHttp
        End Get
    End Property
    Public ReadOnly Property NsWsdlSoap() As String
        Get
            NsWsdlSoap = mstrNsWsdlSoap
        End Get
    End Property
    Public ReadOnly Property NsXslt() As String
        Get
            NsXslt = mstrNsXslt
        End Get
    End Property
	Public ReadOnly Property NsActSrts() As String
		Get
			NsActSrts = mstrNsActSorts
		End Get
	End Property
	Public ReadOnly Property NsWsdl() As String
		Get
			NsWsdl = mstrNsWsdl
		End Get
	End Property

    Public ReadOnly Property NsXsd() As String
        Get
            NsXsd = mstrNsXsd
        End Get
    End Property
    Public ReadOnly Property NSXsEq() As String
        Get
            NSXsEq = mstrNSXsEq
        End Get
    End Property
    Public ReadOnly Property NsXds() As String
        Get
            NsXds = mstrNsXds
        End Get
    End Property
	
	Public ReadOnly Property NsActJson() As String
		Get
			NsActJson = mstrNsActJson
		End Get
	End Property
	Public ReadOnly Property NsActEmpty() As String
		Get
			NsActEmpty = mstrNsActEmpty
		End Get
	End Property
	Public ReadOnly Property NsActCsv() As String
		Get
			NsActCsv = mstrNsActCsv
		End Get
	End Property
	Public ReadOnly Property NsActText() As String
		Get
			NsActText = mstrNsActText
		End Get
	End Property
	Public ReadOnly Property NsActBase64() As String
		Get
			NsActBase64 = mstrNsActBase64
		End Get
	End Property
	Public ReadOnly Property NsActHex() As String
		Get
			NsActHex = mstrNsActHex
		End Get
	End Property
    Public ReadOnly Property NsDad() As String
        Get
            NsDad = mstrNsDad
        End Get
    End Property


    Public ReadOnly Property NsQuavarel() As String
        Get
            NsQuavarel = mstrNsQuavarel
        End Get
    End Property
    Public ReadOnly Property NsActProtD() As String
        Get
            NsActProtD = mstrNsActProtD
        End Get
    End Property
	Public ReadOnly Property NsBrimeriaDef() As String
		Get
			NsBrimeriaDef = mstrNsBrimeriaDef
		End Get
	End Property

	Public ReadOnly Property NsActInner() As String
		Get
			NsActInner = mstrNsActInner
		End Get
	End Property
    Public ReadOnly Property NsRmv() As String
        Get
            NsRmv = mstrNsRmv
        End Get
    End Property
    Public ReadOnly Property NsRpl() As String
        Get
            NsRpl = mstrNsRpl
        End Get
    End Property
    Public ReadOnly Property NsIntra() As String
        Get
            NsIntra = mstrNsInt
        End Get
    End Property
    ''' <summary>
    ''' Replicator namespace with /work-folder appended.
    ''' </summary>
    Public ReadOnly Property UpRplWF() As String
        Get
            UpRplWF = mstrNsRpl & mstrUpRWF
        End Get
    End Property
    Public ReadOnly Property NsUpdMap() As String
        Get
            NsUpdMap = mstrNsUpdMap
        End Get
    End Property
    Public ReadOnly Property NsTypes() As String
        Get
            NsTypes = mstrNsTypes
        End Get
    End Property
    ''' <summary>
    ''' True only after DoReplicInstallOrUpdate has installed during this run.
    ''' </summary>
    Public ReadOnly Property JustInstalled() As Boolean
        Get
            JustInstalled = mblnJustInstalled
        End Get
    End Property
End Class
