Option Compare Text

''' --------------------------------------------------------------------------------------------------
''' <summary>The main data object of alvaro tools main program, named "Master Program Object".
''' The data contained and manageable by this class are stored on permanent files and in
''' memory (RAM), are gathered in three categories:<para>
''' - Settings = all the persistent data, that are stored on "alvaro.settings.xml" and
'''   in the registry - into "ClockChecker.dat" other additional important persistent data (not settings)</para><para>
''' - SupportData = all the temp data used by the VB process in memory that are used temporarily
'''   by this object classes but not saved on persistent environment</para><para>
''' - ActualElement or RequestElement = this data are not persistent. <strong>This is a very 
'''   important concept:</strong>
'''   all the runtime operation of this software is based on the steps of a request to be done.
'''   Multiple requests could be stored on this data structure, and sometime one of them could be
'''   considered most important because the operation made by the software user
'''   managed by a GUI object or because a request list object coordination.<para>
''' If one of the elements found in request queue is considered the "Actual element" or "Request
''' element", this is picked from the queue by the core object and saved on an object element
''' variable. The software is programmed to do, for a long processing, multiple execution starts
''' one by one and Request Element could vary sometime in all the steps of operation, but all
''' steps hare are done before to pass to a second request element, using appropriate code to do
''' this in the best manner.</para><para>
''' The source of the information to use in data processing is the Request Element, instead
''' the source of the information to return is the Response Element. The Response Element
''' could be the same queue element used as the Request Element, but in some case it could
''' be different, greated new and, in the end, linked with the Request Element.</para>
''' </summary>
''' <remarks>
''' Note that in this program the object class have properties, used like variable or all elements
''' data type; properties having a "Object Type", better define as classes, are at all created and
''' made named as "<i>data-object</i>" = not as properties, but like variables.<para>
''' This is because all the "data objects" have no needs to be embedded in Getter or Setter code
''' and because is more clean the way to use the code avoiding long lines cutted.</para>
''' </remarks>
''' --------------------------------------------------------------------------------------------------
Class CBlvTlsData
    '
    ' --- Private constants for this class.
    '
    Private Const CAPTN_STR As String = "alvaro tools"     'the main form caption.
    Private Const TOOLS_PRG_VER As String = "9.30.12b"
    Private Const TOOLS_PRG_YEAR As String = "2023"

    Private Const MIN_WF_FUS As Long = 1213121      'old versions adjoir system
    Private Const RES_WF_FUS As Long = 1213121      'reset value, update ever MIN
    Private Const MAX_WF_FUS As Long = 3333330      'no update auto over this

    '
    ' --- Private or protected member variables.
    '
    Private mobjReqElm As MSXML2.IXMLDOMElement    'the actual element in the queue For the alvaro tools.
    Private mobjPrgSetts As New CDatTlsSettings
    ''' <summary>
    ''' Once an install has run in this process, success or not, it stays True.
    ''' </summary>
    Private mblnJustInstalled As Boolean = False
    Private mobjProt As New CDatTxtProtocol

    Private mdblPanelIndexW10 As Double         'charts tool index image panel.
    Private mdblPanelIndexH10 As Double

    '
    ' --- Entry to edit initialization file in work folder.
    '
    Private mlngReplicVer As Long = 0
    Private mobjXInit As New CdatTlsXML

    Private mstrNsUpdMap As String = "http://www.vendor.example/update-map"
    Private mstrMode As String

    '
    ''' <summary>Actual request running. ITS USE IS DEPRECATEAD</summary>
    '
    Public Property RequestElem() As MSXML2.IXMLDOMElement
        Get
            '
            ' --- Return the request element.
            '
            Return mobjReqElm
        End Get
        Set(ByVal Value As MSXML2.IXMLDOMElement)
            '
            ' --- Set the request element.
            '
            mobjReqElm = Value
        End Set
    End Property
    Public ReadOnly Property Caption As String
        Get
            Return CAPTN_STR
        End Get
    End Property
    Public ReadOnly Property PrgVersion As String
        Get
            Return TOOLS_PRG_VER
        End Get
    End Property

    Public ReadOnly Property PrgYear As String
        Get
            Return TOOLS_PRG_YEAR
        End Get
    End Property

    '
    ''' <summary>The settings data of all program.</summary>
    '
    Public ReadOnly Property Settings() As CDatTlsSettings
        Get
            '
            ' --- Return the settings object instance.
            '
            Return mobjPrgSetts
        End Get
    End Property

    '
    ''' <summary>The work subfolder to use for the job execution following the 
    ''' situation loded from the server working.xml file.</summary>
    '
    Public Property InitWorkFolder() As String
        Get

            '
            ' --- Get work folder data.
            '
            Me.InitTheDom()
            With Me.mobjXInit
                Return RpTransfer.rpU.GetChildNdText(.DocumentElement, "work-folder")
            End With
        End Get
        Set(ByVal Value As String)
            '
            ' --- Set work folder data.
            '
            Me.InitTheDom()
            RpTransfer.rpU.SetChildNdText(Me.mobjXInit.DocumentElement, "work-folder", Value)
            ' Every assignment writes the file at once.
            Me.mobjXInit.Save("", "", "", 0, "", False, False)
        End Set
    End Property
    Private Sub InitTheDom()
        '
        ' --- Ensure the DOM object is loaded.
        '
        If Not Me.mobjXInit.Loaded Then
            ' The document is loaded only while Loaded is False, so later reads and writes use the
            ' copy in memory.
            If Not Me.mobjXInit.Load("init-info", "", "", 0, "", False) Then
                Me.mobjXInit.SetAsNew("init-info", "", "", 0, "", False)
                ' A document that cannot be loaded is replaced by a minimal one with an empty
                ' work-folder node, so the getter and setter always find that node.
                Me.mobjXInit.DOM.loadXML("<?xml version='1.0' encoding='utf-8'?><ini><work-folder/></ini>")
            End If
        End If

    End Sub


    ''' <summary>Tells to the program how develop application pages</summary>
    Public Property RunMode() As String
        Get
            Dim s As String = mstrMode
            ' An unset or empty mode reads as "common", while the field keeps its empty value.
            If mstrMode = "" Then s = "common"
            Return s
        End Get
        Set(ByVal Value As String)
            mstrMode = Value
        End Set
    End Property


    '
    ''' <summary>Standard error object provided by the Alvaro Transfer Library.</summary>
    '
    Public Function GenerateError001(ByRef strReasonDetail As String) As CError

        Dim objError As New CError

        '
        ' --- Generate a specific error as requested.
        '
        With objError
            .ClassName = "CBlvData"
            ' The description is the language text, a line break and then the detail given by the
            ' caller.
            .Description = ftTransfer.ftLang("CblvData", 1, 1, 1, False) & vbCrLf & strReasonDetail
            .Number = 1
            .ProcedureName = "GenerateError001"
        End With

        Return objError

    End Function
    '
    ''' <summary>Hi level input value access</summary>
    '
    Public Function GetTaskInpValue(ByRef strInputName As String) As String
        Return Me.Settings.GetTaskInpValue(strInputName)
    End Function

    '
    ''' <summary>Hi level input value access</summary>
    '
    Public Function SetTaskInpValue(ByRef strInputName As String, ByRef strValue As String) As Boolean
        Return Me.Settings.SetTaskInpValue(strInputName, strValue)
    End Function

    Public ReadOnly Property ActualSrvToolTaskIdString As String
        Get
            Dim s As String = ""

            ' Any of the three values being empty gives an empty id. The check reads
            ' ActualServerLabel, but the id uses ActualServerWorkSubFolder.
            If Settings.ActualServerLabel = "" Or
                Settings.ActualToolName = "" Or
                Settings.ActualToolTaskFolder = "" Then Return ""


            ' The id is made of three parts joined by "|". The last part is taken from
            ' ActualToolTaskFolder with GetLastPart on "\".
            s = Settings.ActualServerWorkSubFolder & "|" & Settings.ActualToolName & "|" &
                RpTransfer.rpU.GetLastPart(Settings.ActualToolTaskFolder, "\", True)
            Return s
        End Get

    End Property

    Public Sub AddInfo(ByRef strText As String)
        ftTransfer.fTools.AddFormInfo(strText, False)
    End Sub

    Public Sub AddProtLine(ByRef strText As String,
            Optional ByRef blnNoDateTimeStamp As Boolean = False)

        ' Without an active task element the line is dropped silently.
        If Settings.ActualToolTaskElem Is Nothing Then Exit Sub

        ' One log file is kept per task per day, named PR plus two-digit year, month and day. No
        ' "\" is added between ActualToolName and ActualServerWorkSubFolderJoin, so any separator
        ' must come from that value.
        Me.mobjProt.AddLine(strText, blnNoDateTimeStamp,
            Settings.GenPrgWorkFld & "\" & Settings.ActualToolName &
            Me.Settings.ActualServerWorkSubFolderJoin & "\" &
            Me.Settings.ActualToolTaskSubfolder & "\PR" & Format(Today, "yyMMdd") & ".log")

    End Sub

    Public Property PanelIndexW10() As Double
        Get
            Return mdblPanelIndexW10
        End Get
        Set(ByVal Value As Double)
            mdblPanelIndexW10 = Value
        End Set
    End Property

    Public Property PanelIndexH10() As Double
        Get
            Return mdblPanelIndexH10
        End Get
        Set(ByVal Value As Double)
            mdblPanelIndexH10 = Value
        End Set
    End Property

    Friend ReadOnly Property SystemDateString() As String
        Get
            ' A year-month-day text sorts in date order. This value is stored in FusUpdCheckedOn.
            Return Format(Today, "yyyy-MM-dd")
        End Get
    End Property

    ''' <summary>Clockchecker tool version</summary>
    Public ReadOnly Property RplVersionLng() As Long
        Get
            If Me.mlngReplicVer = 0 Then
                ' The converted version is cached, but 0 means "not yet computed". A code that
                ' converts to 0 is therefore converted again on every read.
                Me.mlngReplicVer = ftTransfer.ftUpdater.ConvertVersionCodeToLong(
                    frmMain.ToolsRpVersion)
            End If
            Return Me.mlngReplicVer
        End Get
    End Property

    ''' <summary>Clockchecker update map namespace url</summary>
    Public ReadOnly Property NsUpdMap() As String

        Get
            Return Me.mstrNsUpdMap
        End Get

    End Property


    ''' --------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Check/complete/update all the necessaries data.
    ''' </summary>
    ''' <remarks>Called alwais.</remarks>
    ''' --------------------------------------------------------------------------------------------------
    '
    Friend Function CheckInstallAndUpdates() As Boolean

        '
        ' --- When flag for error as twice (or more) is setted, never try to install or update.
        '
        If Settings.FusToolsVersion > MAX_WF_FUS Then Settings.FusUpdLastAppVersion = RES_WF_FUS
        '
        If Not mblnJustInstalled And Settings.FusAnyInstallError Then
            ' A failed install is retried before the develop flag or the update list are looked
            ' at, so develop mode does not skip it. mblnJustInstalled limits this to one install
            ' attempt per process run.
            Return DoToolsInstallOrUpdate(False)
        ElseIf Settings.FusReplicatorDevelop Then
            Return True
        ElseIf (ftTransfer.ftUpdater.UpdatesElem Is Nothing) Then
            'Load failed. Never retried until next software version is released.
            Settings.FusUpdCheckedOn = SystemDateString
            ' The check date and the current version are recorded even though the list could not
            ' be loaded. Any answer but Yes ends the process at once through End. A Yes returns
            ' False, which reports the missing list rather than a failed update.
            Settings.FusUpdLastAppVersion = Me.RplVersionLng
            '
            If MsgBox("Unable to access to update-list file on vendor.example, a proposal updates will " &
                "not run. The alvaro tools could runs with problems!" & vbCrLf &
                vbCrLf & "Are you sure to continue?" & vbCrLf & vbCrLf &
                "Reason:  " & ftTransfer.ftUpdater.UpdMapError, MsgBoxStyle.YesNo, Caption) <> MsgBoxResult.Yes Then

                End
            End If
            '
            Return False
        ElseIf Not mblnJustInstalled And RpTransfer.rpUpdater.GetAvailableAreaVersionNo("tools", False, "all") > Settings.FusToolsVersion Then
            ' An update runs only when the online tools version is greater than the stored one. It
            ' is not run in the same process run as an install.
            Return DoToolsInstallOrUpdate(True)
            '
        Else
            '
            ' --- Current version is the last.
            '
            Settings.FusUpdCheckedOn = SystemDateString
            ' This is also reached when the online version is equal to or lower than the stored
            ' one. Only this path clears the update error flag.
            Settings.FusUpdLastAppVersion = Me.RplVersionLng
            Settings.FusAnyUpdateError = False
            '
            Return True
            '
        End If

    End Function

    Friend Function DoToolsInstallOrUpdate(ByVal blvUpdateOnly As Boolean) As Boolean

        If Not blvUpdateOnly Then
            '
            ' --- Install the tools folder = first execution.
            '
            Dim blnInstOk As Boolean = ftTransfer.ftUpdater.InstallFolder("tools", Settings.GenPrgWorkFld, False, "all")
            ' The stored version changes only when the install succeeded and the online version is
            ' positive, so a 0 never overwrites it.
            If blnInstOk And ftTransfer.ftUpdater.GetAvailableAreaVersionNo("tools", False, "all") > 0 Then Settings.FusToolsVersion = ftTransfer.ftUpdater.GetAvailableAreaVersionNo("tools", False, "all")
            Settings.FusAnyInstallError = Not blnInstOk
            ' This is set even when the install fails. A later CheckInstallAndUpdates in this run
            ' then neither retries the install nor checks for updates.
            mblnJustInstalled = True
            Return blnInstOk
            '
        Else
            '
            ' --- Update the tools folder.
            '
            If ftTransfer.ftUpdater.GetAvailableAreaVersionNo("tools", False, "all") = Settings.FusToolsVersion And Settings.FusToolsVersion > 0 Then
                '
                ' --- Nothing to update.
                '
                Return False
            End If
            '
            ' --- Update the tools folder.
            '
            Dim blnUpdOk As Boolean = ftTransfer.ftUpdater.UpdateFolder("tools", Settings.GenPrgWorkFld,
                            Settings.FusToolsVersion, False, "all")
            ' The stored version follows frmDownloading.DownloadedAll and not blnUpdOk. The
            ' version and the error flag below are therefore set independently of each other.
            If frmDownloading.DownloadedAll And ftTransfer.ftUpdater.GetAvailableAreaVersionNo("tools", False, "all") > 0 Then Settings.FusToolsVersion = ftTransfer.ftUpdater.GetAvailableAreaVersionNo("tools", False, "all")
            '
            ' --- Program update status.
            '
            Settings.FusAnyUpdateError = Not blnUpdOk
            ' False is also returned by the "nothing to update" exit above, so it does not always
            ' mean failure. That exit needs a stored version above 0, so a stored 0 always tries
            ' an update.
            Return blnUpdOk
        End If
    End Function


End Class
