' Copies a branch of shared items from a source application server to the target one. It works in
' one of three ways: directly between both clients, by writing one request file per item plus a
' file list into a local folder, or by replaying such files. TransferBranch runs PrepareTransfer,
' which reads the task inputs, logs on and loads templates. It then passes each requested id to
' MakeOneNode, which builds one save request per item through AddXItemSave, AddTempFileSave,
' AddSettSave and MakeOneNodeAction, sends or writes it, and recurses through MakeOneNodeChildren.
' The options, language list, skip list, file list and error object are class fields filled by
' PrepareTransfer and read by the later steps, so PrepareTransfer must succeed before any item is
' handled.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class CblvToolBranchTransfer
    Implements _CblvToolCLASS

    'Class properties ======================================================================================
    Private mobjError As New CError 'object class error
    Private mblnIncludeDescs As Boolean 'Include descendants according to the level parameter
    Private mblnBackupSetts As Boolean 'Dont export settings but keep some actual, namely links to others settings (assign with the next one)
    Private mblnDoIntranet As Boolean 'Copy also to items for the intranet (workflow) - non clones, no brimeria
    Private mblnDoActions As Boolean 'Copy also the actions (script, template files and transform map)
    Private mblnOverwrite As Boolean 'Update the existing item transmission
    Private mblnDoRemove As Boolean 'Remove items in the destination which are not in the original branch
    Private mblnDoBrimeria As Boolean 'Copy also the brimeria
    ''' <summary>
    ''' After PrepareTransfer this holds the date as normalized by rpU.PrepareDateStr, or "" when no
    ''' filter was given. When it is filled, DateFilterCol adds an include column to the source
    ''' queries, and rowItem.includeB reads that column.
    ''' </summary>
    Private mstrChangesFrom As String 'Date filter; items not changed since then are not saved, only their children
    ''' <summary>
    ''' Zero or less means no depth limit in MakeOneNodeChildren. The requested item counts as level
    ''' 0, so a value of 2 lets items at levels 0, 1 and 2 be sent, but not the children of level 2
    ''' items.
    ''' </summary>
    Private mlngDescendLevel As Long 'How many levels do we go down in the branch
    Private mblnHttpSave As Boolean 'Save the data via https; otherwise save into the local data disk
    Private mobjSrcClient As New CDatClient
    Private mobjTrItmShDocStc As New CdatTlsXML 'Locked structure of the document created using posted data
    Private mobjSiteRowElm As MSXML2.IXMLDOMElement 'The result row of the current saved item
    Private mobjAsNewXslDom As MSXML2.DOMDocument60 'Dom containing the basic transmission template
    Private mobjFileListDom As MSXML2.DOMDocument60 'File list content
    Private mobjRlDocLst As New CdatTlsXML 'List of roles and their relation to sites
    Private mstrTransfFolder As String 'Local folder for files with the data
    ''' <summary>
    ''' Comma-separated ids of existing target items whose clone mode is "d" or "u". PrepareTransfer
    ''' resets it, and TransferBranch reports and clears it at the end of a successful run.
    ''' </summary>
    Private mstrTransfLocked As String 'List of branch items locked during transfer
    ''' <summary>
    ''' Normalized by PrepareTransfer to exactly one of "direct", "to-file" or "from-file".
    ''' </summary>
    Private mstrTransfType As String 'The way to set data (direct transfer, save to file, transfer from file)
    Private mobjWtbXsl As New CdatTlsXML 'Web technologies bindings between sites and actor levels
    Private mobjSCTXsl As New CdatTlsXML 'Settings for creating content of transmission from sources of master version
    Private mobjDrdLst As New CdatTlsXML 'Row data list
    Private mobjMkTmp As New CdatTlsXML 'Empty selector to be used for making any temp
    Private mobjSetts As New CdatTlsXML 'Tool settings
    Private mstrMainBrPdk As String 'Main branch pdk in the master version transmission site cast
    Private mstrRoleSfld As String 'Subfolder representing language of the user on the site being currently treated
    Private mstrComeXslt As String 'Xslt document folder for brimeria pages
    ''' <summary>
    ''' Language codes in the order they appear in the source languages.xml. AddSettSave expands
    ''' "[lang]" once per code, while the removal step in MakeOneNodeChildren uses only the first
    ''' code. It is filled only when the source server is contacted, which is not the case in
    ''' from-file mode.
    ''' </summary>
    Private mstrLangs() As String 'Array of source app languages
    Private mstrBkmRefXdsId As String 'Reference bookmark pointing to the target bookmark
    Private mstrBkmRefDadId As String 'Reference to the paragraph with the bookmark being referenced
    ''' <summary>
    ''' Kept pipe-delimited, such as "|3|5|", or as "|" when nothing is skipped. MakeOneNode can
    ''' then look for "|13|" with InStr without matching 3 inside 13.
    ''' </summary>
    Private mstrSkpIDs As String 'Item ids skipped in the transfer
    ''' <summary>
    ''' Each entry is rewritten by PrepareTransfer as the text of its converted number, and it must
    ''' lie in the range 1..999999.
    ''' </summary>
    Private mstrIDs() As String 'Id of items to be copied

    ''' <summary>
    ''' For clone rows (multiple = 'c' with a parent fdk1), the brimeria, custom_page and clone_mode
    ''' values are taken from the parent row joined as xp. Clones therefore follow their parent's
    ''' access settings.
    ''' </summary>
    Private Const ITEM_COLS As String = "xi.pdk as 'pdk', xi.gnrl_rttp as 'area', xi.gnrl_sstnm as 'name', xi.gnrl_dsplbl as 'label', xi.gnrl_dsctxt as 'descr', xi.gnrl_icnfl as 'icon', xi.gnrl_clrb as 'colorable', xi.sstprp_path as 'fns', xi.gnrl_itmtp as 'type', xi.gnrl_atid as 'id', xi.tblprp_mltp as 'multiple', xi.tblprp_dctp as 'doc_type', xi.fdk1 as 'fdk1', CASE WHEN xi.tblprp_mltp='c' and xi.fdk1 IS NOT NULL THEN xp.accs_oncmx ELSE xi.accs_oncmx END as 'brimeria', CASE WHEN xi.tblprp_mltp='c' and xi.fdk1 IS NOT NULL THEN xp.accs_cstmpg ELSE xi.accs_cstmpg END as 'custom_page', xi.gnrl_brnstr as 'branch', xi.tblprp_lntid as 'link_to_id', CASE WHEN xi.tblprp_mltp='c' and xi.fdk1 IS NOT NULL THEN xp.accs_clnmd ELSE xi.accs_clnmd END as 'clone_mode', xi.tblprp_trns as 'transform', xi.tblprp_tfnm as 'tf_name' "

    'Class definitions
    Private Class rowItem
        ''' <summary>
        ''' rowItem wraps one "row" element of a query result and reads its attributes on demand.
        ''' The typed properties convert or default the raw attribute text, so callers never touch
        ''' the XML directly.
        ''' </summary>
        Private mmobjRowElm As MSXML2.IXMLDOMElement 'Row representation
        Private mmblnSubtab As Boolean 'The row represents & is a subtable

        Friend Property rowElem() As MSXML2.IXMLDOMElement
            Get
                rowElem = mmobjRowElm
            End Get
            Set(value As MSXML2.IXMLDOMElement)
                mmobjRowElm = value
            End Set
        End Property

        Friend Property subTable() As Boolean
            Get
                subTable = mmblnSubtab
            End Get
            Set(value As Boolean)
                mmblnSubtab = value
            End Set
        End Property

        Friend ReadOnly Property pdkN() As Long
            Get
                pdkN = rpU.ConvAttrToLng(mmobjRowElm, "pdk")
            End Get
        End Property

        Friend ReadOnly Property includeB() As Boolean
            Get
                ' Only the literal "0" excludes a row. Rows without an include attribute, which
                ' happens when no date filter is set, count as included.
                If rpU.GetAttribute(mmobjRowElm, "include") = "0" Then
                    includeB = False
                Else
                    includeB = True
                End If
            End Get
        End Property

        Friend ReadOnly Property fdk1N() As Long
            Get
                fdk1N = rpU.ConvAttrToLng(mmobjRowElm, "fdk1")
            End Get
        End Property

        Friend ReadOnly Property idN() As Long
            Get
                idN = rpU.ConvAttrToLng(mmobjRowElm, "id")
            End Get
        End Property

        Friend ReadOnly Property linkIdN() As Long
            Get
                linkIdN = rpU.ConvAttrToLng(mmobjRowElm, "link_to_id")
            End Get
        End Property

        Friend ReadOnly Property cloneModeS() As String
            Get
                cloneModeS = Trim(rpU.GetAttribute(mmobjRowElm, "clone_mode"))
                ' A blank or missing clone_mode is read as "e". The skip tests in MakeOneNode
                ' compare only against "d", "r" and "u", so such rows are transferred.
                If cloneModeS = "" Then cloneModeS = "e" 'default
            End Get
        End Property

        Friend ReadOnly Property nameS() As String
            Get
                nameS = rpU.GetAttribute(mmobjRowElm, "name")
            End Get
        End Property

        Friend ReadOnly Property labelS() As String
            Get
                labelS = rpU.GetAttribute(mmobjRowElm, "label")
            End Get
        End Property

        Friend ReadOnly Property descrS() As String
            Get
                descrS = rpU.GetAttribute(mmobjRowElm, "descr")
            End Get
        End Property

        Friend ReadOnly Property areaS() As String
            Get
                areaS = rpU.GetAttribute(mmobjRowElm, "area")
            End Get
        End Property

        Friend ReadOnly Property iconS() As String
            Get
                iconS = rpU.GetAttribute(mmobjRowElm, "icon")
            End Get
        End Property

        Friend ReadOnly Property typeS() As String
            Get
                typeS = rpU.GetAttribute(mmobjRowElm, "type")
            End Get
        End Property

        Friend ReadOnly Property multipleS() As String
            Get
                multipleS = rpU.GetAttribute(mmobjRowElm, "multiple")
            End Get
        End Property

        Friend ReadOnly Property brimeriaB() As Boolean
            Get
                brimeriaB = rpU.ConvAttrToBln(mmobjRowElm, "brimeria")
            End Get
        End Property

        Friend ReadOnly Property transformB() As Boolean
            Get
                transformB = rpU.ConvAttrToBln(mmobjRowElm, "transform")
            End Get
        End Property

        Friend ReadOnly Property tfNameS() As String
            Get
                tfNameS = rpU.GetAttribute(mmobjRowElm, "tf_name")
            End Get
        End Property

        Friend ReadOnly Property docTypeS() As String
            Get
                docTypeS = rpU.GetAttribute(mmobjRowElm, "doc_type")
            End Get
        End Property

        Friend ReadOnly Property branchS() As String
            Get
                branchS = rpU.GetAttribute(mmobjRowElm, "branch")
            End Get
        End Property

        Public Sub New(Optional ByRef objRowElm As MSXML2.IXMLDOMElement = Nothing)
            mmblnSubtab = False 'as default
            ' Without an argument the row element stays Nothing, and every property then reads
            ' from a missing element.
            If Not objRowElm Is Nothing Then mmobjRowElm = objRowElm
        End Sub

    End Class

    ''' <summary>
    ''' tranformProps looks up one transformation record by name and exposes its stored folder split
    ''' at "/". For example, a folder of "abc/v2" gives folderMainS "abc" and folderBuildS "v2".
    ''' MakeOneNodeAction needs both parts to be non-empty.
    ''' </summary>
    Private Class tranformProps

        Private mmstrTfName As String
        Private mmobjRowElm As MSXML2.IXMLDOMElement
        Private mmobjClient As CDatClient

        Friend ReadOnly Property rowElem() As MSXML2.IXMLDOMElement
            Get
                rowElem = mmobjRowElm
            End Get
        End Property

        Friend ReadOnly Property nameS() As String
            Get
                nameS = mmstrTfName
            End Get
        End Property

        Friend ReadOnly Property folderMainS() As String
            Get
                folderMainS = rpU.SubstrBefore(rpU.GetAttribute(mmobjRowElm, "folder"), "/")
            End Get
        End Property

        Friend ReadOnly Property folderBuildS() As String
            Get
                folderBuildS = rpU.SubstrAfter(rpU.GetAttribute(mmobjRowElm, "folder"), "/")
            End Get
        End Property

        Friend ReadOnly Property serverB() As Boolean
            Get
                serverB = rpU.GetBoolAttr(mmobjRowElm, "server")
            End Get
        End Property

        Friend ReadOnly Property brimeriaB() As Boolean
            Get
                brimeriaB = rpU.GetBoolAttr(mmobjRowElm, "brimeria")
            End Get
        End Property

        Friend ReadOnly Property sFolder() As String
            Get
                sFolder = rpU.GetAttribute(mmobjRowElm, "folder")
            End Get
        End Property

        ''' <summary>
        ''' This constructor takes an already fetched row. The name comes from that row's name
        ''' attribute, so it is "" when no row is given.
        ''' </summary>
        Public Sub New(ByRef byClient As CDatClient, Optional ByRef objRowElm As MSXML2.IXMLDOMElement = Nothing)
            Me.mmobjClient = byClient
            Me.mmobjRowElm = objRowElm
            Me.mmstrTfName = rpU.GetAttribute(objRowElm, "name")
        End Sub

        Public Sub New(ByRef byClient As CDatClient, ByVal strTfName As String)
            Me.mmobjClient = byClient
            SetItemRow(strTfName)
        End Sub

        ''' <summary>
        ''' nameS stays "" unless the query on the given client returns a row. MakeOneNodeAction
        ''' treats an empty name as "transformation not found" and copies nothing.
        ''' </summary>
        Private Sub SetItemRow(ByVal strTfName As String)
            mmstrTfName = ""
            mmobjRowElm = Nothing
            If Trim(strTfName) = "" Then Exit Sub
            ' Single quotes in the name are doubled before it is placed inside the SQL literal, so
            ' a name such as O'Brien stays one string value.
            Me.mmobjRowElm = Me.mmobjClient.GetFxnSqlQryResult("SELECT pdk as 'pdk', head_name as 'name', sttn_trnfld as 'folder', mtch_envsrv as 'server', mtch_oncmx as 'brimeria' FROM dbo.xactrgs-!- as xa   WHERE xc_del = 0 AND xc_arch = 0 AND head_name = '" & Replace(strTfName, "'", "''") & "'", "branch-transfer-row", True)
            If mmobjRowElm Is Nothing Then Exit Sub
            ' Only the first row of the result is kept, and nameS is then set to the requested
            ' name rather than to the stored one.
            Me.mmobjRowElm = Me.mmobjRowElm.selectSingleNode("//row")
            If Not mmobjRowElm Is Nothing Then mmstrTfName = strTfName
        End Sub

    End Class

    'Implemented properties from the interface ==============================================================
    Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
        'Tool initialization if performed by driver
        OpenToolDriver = True
    End Function

    ''' <summary>
    ''' These interface hooks either do nothing or return True unconditionally, so the host's tool
    ''' and task steps pass through this class without extra checks.
    ''' </summary>
    Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
        'Task initialization data get form the settings
        OpenTaskDriver = True
    End Function

    Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
        'Adjustments needed after all tasks process has been finished
    End Sub

    Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
        'Adjustments needed after a task was finished
    End Sub

    Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
        'Supposed to be called by the task processing script
        RunToolMainDriver = TransferBranch()
    End Function

    Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
        ' Only the "command" input named "branch-transfer" starts a transfer. On failure the error
        ' is shown and the function returns its default of False; every other input is accepted
        ' with True.
        If strInputType = "command" And strInputName = "branch-transfer" Then
            If Not TransferBranch() Then
                ftTransfer.fTools.ShowPossibleError(mobjError)
                Exit Function
            End If
        End If
        InputDriver = True 'The input has been processed
    End Function

    Private ReadOnly Property mobjError_Renamed() As CError Implements _CblvToolCLASS.Error_Renamed
        Get
            ' Both this interface property and the public Error_Renamed return the same mobjError
            ' instance, so errors recorded by MakeError are visible through either.
            mobjError_Renamed = mobjError
        End Get
    End Property

    Public ReadOnly Property Settings() As CdatTlsXML Implements _CblvToolCLASS.Settings
        Get
            Settings = mobjSetts
        End Get
    End Property

    ''' <summary>
    ''' Uts is shorthand for the host's shared utilities; AddXItemSave and GetRequestDom use it for
    ''' template application and DOM setup.
    ''' </summary>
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

    Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
        'Tool deinitialization
        CloseToolDriver = True
    End Function

    Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
        'Task termination
        CloseTaskDriver = True
    End Function

    Public Function AddTaskDriver(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.AddTaskDriver
        'This function is executed just before a task definition is created into the database
        AddTaskDriver = True
    End Function

    Public Function DuplicateTaskRequest(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.DuplicateTaskRequest
        'This function is executed just failed to add task definition into the database
        DuplicateTaskRequest = True
    End Function

    Public Function RemoveTaskDriver() As Boolean Implements _CblvToolCLASS.RemoveTaskDriver
        'Eventual restrictions for removing the task
        RemoveTaskDriver = True
    End Function

    Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
        GetToolSetting = GetCxSetting(strType, strName)
    End Function

    Private Function GetCxSetting(ByRef strType As String, ByRef strName As String) As String
        GetCxSetting = ""
        If strType = "" Then Exit Function
        If strName = "" Then Exit Function
        Dim objResElm As MSXML2.IXMLDOMElement = mobjSetts.SelectSingleNode("/*/" & strType & "/" & strName)
        If Not objResElm Is Nothing Then GetCxSetting = objResElm.text
    End Function


    ''' <summary>
    ''' Entry point of the transfer. It saves the task, prepares all state, and then either replays
    ''' the file list or walks each requested root id. It stops at the first failing item and
    ''' returns False; it returns True only when every item was handled.
    ''' </summary>
    Public Function TransferBranch() As Boolean
        'Treat cast of the tool branchque transfer to outer sources
        Dim objSrcRow As MSXML2.IXMLDOMElement 'Row of the source item
        Dim objSrcRows As MSXML2.IXMLDOMNodeList
        Dim objSrcRowSingle As MSXML2.IXMLDOMElement
        Dim lngCnt As Long

        ' The current task must be saved before any preparation; if that fails the function
        ' returns its default of False without touching the transfer state.
        If ftTransfer.fTools.data.Settings.ActualToolTaskSave() = False Then Exit Function

        If PrepareTransfer() = False Then Exit Function
        ' Files are replayed in file-list order. In to-file mode MakeOneNode writes each item's
        ' entry before it recurses into the children, so a parent's entry precedes its children.
        ' That lets TransferFromAFile find the parent's target pdk on an entry it has already
        ' processed.
        If mstrTransfType = "from-file" Then 'Get data from the file list
            objSrcRows = mobjFileListDom.selectNodes("/file-list/file")
            For Each objSrcRowSingle In objSrcRows
                If TransferFromAFile(objSrcRowSingle) = False Then
                    ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 1, 1, 1, False) & rpU.GetAttribute(objSrcRowSingle, "name") & ftLang("CblvToolBranchTransfer", 1, 1, 2, False), True)
                    Exit Function
                End If
            Next
        Else
            'Go cycle thru branches
            For lngCnt = 0 To UBound(mstrIDs)
                ' Root rows are read from the source with ITEM_COLS plus the date filter column. A
                ' missing row for any requested id stops the whole run with error 602.
                objSrcRow = GetItemSrcRow(mstrIDs(lngCnt))
                If objSrcRow Is Nothing Then
                    MakeError(ftLang("CblvToolBranchTransfer", 1, 2, 1, False) & mstrIDs(lngCnt) & ftLang("CblvToolBranchTransfer", 1, 2, 2, False), "TransferBranch", 602)
                    Exit Function
                End If
                ' Roots are sent at level 0 with no target parent. MakeOneNode then takes the
                ' branch from an existing target item, and SolveKeysInXItem takes it from the
                ' original document.
                TransferBranch = MakeOneNode(objSrcRow)
                If TransferBranch = False Then
                    ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 1, 3, 1, False), True)
                    Exit Function
                End If
            Next
        End If
        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 1, 4, 1, False), False)
        TransferBranch = True
        ' Locked items do not make the run fail; they are only listed in one alert after the
        ' success message, and the list is cleared for the next run.
        If mstrTransfLocked <> "" Then ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 4, 9, 1, False) & " - seznam: " & mstrTransfLocked, True)
        mstrTransfLocked = ""

    End Function

    ''' <summary>
    ''' Fills every field the transfer needs from the task inputs and checks them, and makes the
    ''' needed server connections. It returns False at the first failed check, usually after
    ''' MakeError has recorded a numbered error. The order matters: the transfer type decides which
    ''' folders, logins and templates are required.
    ''' </summary>
    Private Function PrepareTransfer() As Boolean
        'Prepare some values in private variables
        Dim objDocTmp As New MSXML2.DOMDocument60
        Dim objRowSubs As MSXML2.IXMLDOMNodeList
        Dim strTmp As String
        Dim strBuff() As String
        Dim lngTmp As Long
        Dim lngBuff As Long

        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 1, 5, 1, False), False)
        PrepareTransfer = False

        'Initialize
        mstrRoleSfld = ""
        mstrTransfLocked = ""
        mobjAsNewXslDom = New MSXML2.DOMDocument60
        ' The tool settings must load first, because GetCxSetting and the setting-area lists read
        ' them later. On failure their error is copied into mobjError.
        If mobjSetts.Load("tool-settings", "", "", 0, "", False) = False Then
            mobjError.AdoptContent(mobjSetts.Error_Renamed)
            Exit Function
        End If
        mstrTransfType = ftTransfer.fTools.data.GetTaskInpValue("transfer-type")
        ' Any value other than "to-file" or "from-file", compared trimmed and case-insensitively,
        ' becomes "direct", and that includes an empty input.
        Select Case Trim(LCase(mstrTransfType))
            Case "to-file"
                mstrTransfType = "to-file"
            Case "from-file"
                mstrTransfType = "from-file"
            Case Else
                mstrTransfType = "direct"
        End Select
        If Not mstrTransfType = "direct" Then
            'Interaction with files is expected. Local folder is needed
            mstrTransfFolder = Trim(ftTransfer.fTools.data.GetTaskInpValue("tranfer-folder"))
            ' One trailing separator is removed, so "C:\data\" becomes "C:\data" and later paths
            ' can be built as folder & "\" & name.
            If Right(mstrTransfFolder, 1) = "\" Or Right(mstrTransfFolder, 1) = "/" Then mstrTransfFolder = Mid(mstrTransfFolder, 1, Len(mstrTransfFolder) - 1)
            ' The folder must already exist; it is not created here, and error 600 stops the
            ' preparation.
            If ftTransfer.fTools.Utils.MyDir(mstrTransfFolder, FileAttribute.Directory) = "" Then
                MakeError(ftLang("CblvToolBranchTransfer", 1, 6, 1, False), "PrepareTransfer", 600)
                Exit Function
            End If
            'Prepare the file list
            mobjFileListDom = New MSXML2.DOMDocument60
            mobjFileListDom.async = False
            If mstrTransfType = "to-file" Then
                'A new file list should be created
                mobjFileListDom.loadXML("<?xml version='1.0' encoding='utf-8'?><file-list/>")
            Else
                'eventual file-list is expected
                Try
                    ' In from-file mode, file-list.xml in the folder must parse and contain at
                    ' least one /file-list/file element. Both failures are raised, and the Catch
                    ' turns them into error 607.
                    If mobjFileListDom.load(mstrTransfFolder & "\file-list.xml") = False Then Err.Raise(0, , ftLang("CblvToolBranchTransfer", 1, 7, 1, False) & mobjFileListDom.parseError.reason)
                    If mobjFileListDom.selectNodes("/file-list/file").length = 0 Then Err.Raise(0, , ftLang("CblvToolBranchTransfer", 1, 8, 1, False))
                Catch ex As Exception
                    MakeError(ex.Message, "PrepareTransfer", 607)
                    Exit Function
                End Try
            End If
        End If

        'Get the transfered role
        If mstrTransfType <> "to-file" Then
            'The client needs to be ready and logged on
            If ftTransfer.fTools.ServerLogin() = False Then Exit Function
            ' The target must be logged on in direct and from-file modes. Its role subfolder is
            ' upper-cased so the later comparison with R0000001 does not depend on case.
            mstrRoleSfld = UCase(ftTransfer.fTools.Client.UserRoleSFolder)
        End If

        'Make the data reachable in the source bond
        If mstrTransfType <> "from-file" Then
            'The client needs to be ready and logged on
            strTmp = Trim(LCase(ftTransfer.fTools.data.GetTaskInpValue("source-app-http")))
            If Not rpU.StartsWith(strTmp, "http://") And Not rpU.StartsWith(strTmp, "https://") Then
                MakeError(ftLang("CblvToolBranchTransfer", 1, 9, 1, False), "PrepareTransfer", 601)
                Exit Function
            End If
            If Right(strTmp, 1) = "/" Then strTmp = Left(strTmp, Len(strTmp) - 1) 'The last slash cannot be in the server address
            ' When a different source address is requested, the old session is logged off and its
            ' address cleared. The block below then logs on anew, while a matching online session
            ' is reused as it is.
            If Not mobjSrcClient.FxnServerAddress = strTmp Then
                'Different server has been addressed
                If Not mobjSrcClient.FxnServerAddress = "" Then
                    'Something was addressed before
                    mobjSrcClient.LogoffServer(True)
                    mobjSrcClient.FxnServerAddress = ""
                End If
            End If
            If mobjSrcClient.FxnServerAddress = "" Or mobjSrcClient.OnLine = False Then
                'We need to activate the client and login
                mobjSrcClient.FxnServerType = glbFxnMarshaller
                mobjSrcClient.FxnServerAddress = strTmp
                mobjSrcClient.FxnCombinatedAuth = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("combin-auth-src"))
                ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 2, 1, 1, False), False)
                If mobjSrcClient.LoginToServer(True) = False Then
                    ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 2, 2, 1, False), True)
                    ' Clearing the address after a failed login makes the next run try a fresh
                    ' login instead of treating this address as already active.
                    mobjSrcClient.FxnServerAddress = ""
                    Exit Function
                End If
                ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 2, 3, 1, False), False)
            End If

            'Check that the end-point is online and read the language properties
            objDocTmp.setProperty("SelectionLanguage", "XPath")
            objDocTmp.async = False
            Try
                ' languages.xml serves both as a reachability check and as the language source.
                ' Only language elements with a non-empty code count, and error 602 is raised when
                ' none exists.
                If objDocTmp.load(strTmp & "/shared/other/languages.xml") = False Then Err.Raise(0)
                objRowSubs = objDocTmp.selectNodes("/languages/language[@code[.!='']]")
                If objRowSubs.length = 0 Then Err.Raise(0)
            Catch ex As Exception
                MakeError(ftLang("CblvToolBranchTransfer", 2, 4, 1, False), "PrepareTransfer", 602)
                Exit Function
            End Try
            strTmp = ""
            ' The codes are joined with commas and split again; for example, two elements with
            ' codes "en" and "de" give mstrLangs = {"en", "de"}.
            For lngBuff = 0 To objRowSubs.length - 1
                strTmp = strTmp & IIf(strTmp = "", "", ",") & rpU.GetAttribute(objRowSubs(lngBuff), "code")
            Next
            mstrLangs = strTmp.Split(","c)
            ' The source role is used only when the target did not provide one, which happens in
            ' to-file mode because no target login is made.
            If mstrRoleSfld = "" Then mstrRoleSfld = UCase(mobjSrcClient.UserRoleSFolder)
        End If

        'Some work with the role tring data depends eventually
        If Not mstrRoleSfld = "R0000001" Then
            'Role specification is applicable only for an organisation site
            MakeError(ftLang("CblvToolBranchTransfer", 2, 5, 1, False), "PrepareTransfer", 601)
            Exit Function

        End If


        'Prepare layout containing variables
        strTmp = Trim(ftTransfer.fTools.data.GetTaskInpValue("ids-to-transfer")) 'data
        ' Root ids are required unless files are replayed, since from-file takes its items from
        ' the file list.
        If strTmp = "" And Not mstrTransfType = "from-file" Then
            MakeError(ftLang("CblvToolBranchTransfer", 2, 6, 1, False), "PrepareTransfer", 601)
            Exit Function
        End If
        If Not mstrTransfType = "from-file" Then
            'Check content of ids
            mstrIDs = Split(strTmp, ",")
            For lngBuff = 0 To UBound(mstrIDs)
                lngTmp = rpU.ConvStrToLng(mstrIDs(lngBuff))
                ' Every id must convert to a number from 1 to 999999. A single bad entry rejects
                ' the whole list with error 601; the skip list is checked the same way with error
                ' 602.
                If lngTmp <= 0 Or lngTmp > 999999 Then
                    MakeError(ftLang("CblvToolBranchTransfer", 2, 7, 1, False), "PrepareTransfer", 601)
                    Exit Function
                End If
                mstrIDs(lngBuff) = CStr(lngTmp)
            Next
            mstrSkpIDs = Trim(ftTransfer.fTools.data.GetTaskInpValue("ids-to-skip"))
            If mstrSkpIDs = "" Then
                mstrSkpIDs = "|"
            Else
                strBuff = Split(mstrSkpIDs, ",")
                For lngBuff = 0 To UBound(strBuff)
                    lngTmp = rpU.ConvStrToLng(strBuff(lngBuff))
                    If lngTmp <= 0 Or lngTmp > 999999 Then
                        MakeError(ftLang("CblvToolBranchTransfer", 2, 8, 1, False), "PrepareTransfer", 602)
                        Exit Function
                    End If
                    strBuff(lngBuff) = CStr(lngTmp)
                Next
                ' For example, "3,5" becomes "|3|5|", so every id is enclosed by pipes on both
                ' sides.
                mstrSkpIDs = "|" & Join(strBuff, "|") & "|"
            End If
        End If
        ' The remaining options are read without validation; the boolean ones go through
        ' rpU.ConvStrToBln.
        mlngDescendLevel = rpU.ConvStrToLngLng(ftTransfer.fTools.data.GetTaskInpValue("descendants-level")) 'Levels to descend always counted from zero
        mblnIncludeDescs = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("include-descendants"))
        mblnBackupSetts = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("backup-settings"))
        mblnDoIntranet = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("do-intranet"))
        mblnDoActions = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("do-actions"))
        mblnOverwrite = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("overwrite")) 'Overwrite existing items if any
        mblnDoRemove = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("do-remove")) 'Remove the items not on the source branch
        mblnDoBrimeria = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("do-brimeria")) 'Export also brimeria items
        mblnHttpSave = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("http-save")) 'Save the data via https; otherwise save into the local data disk
        mstrChangesFrom = Trim(ftTransfer.fTools.data.GetTaskInpValue("changes-from")) 'If changes from are filled, delete not changed items
        If Not mstrChangesFrom = "" Then
            mstrChangesFrom = rpU.PrepareDateStr(mstrChangesFrom, False)
            ' An unreadable date makes PrepareDateStr return "". The user then gets a message box
            ' and the preparation returns False without a MakeError entry.
            If mstrChangesFrom = "" Then
                MsgBox("Neplatný datumový formát ve filtru změn od.", vbOKOnly, rpData.Caption)
                Exit Function
            End If
        End If

        If mstrTransfType <> "from-file" Then
            'Transfer xslt
            mobjAsNewXslDom.setProperty("SelectionLanguage", "XPath")
            mobjAsNewXslDom.async = False
            Try
                ' In to-file mode the as-new template comes from the source server, because the
                ' target may not be reachable. In direct mode it comes from the target's own
                ' address. Either way AddXItemSave needs it.
                If mstrTransfType = "to-file" Then
                    'Template is loaded from the source master
                    If mobjAsNewXslDom.load(mobjSrcClient.FxnServerAddress & "/roles/r0000001/x_item_shared/as-new.xml") = False Then Err.Raise(0)
                Else
                    'Everything is local
                    If mobjAsNewXslDom.load(ftTransfer.fTools.data.Settings.ActualServerAddress & "/roles/r0000001/x_item_shared/as-new.xml") = False Then Err.Raise(0)
                End If
            Catch ex As Exception
                MakeError(ftLang("CblvToolBranchTransfer", 2, 9, 1, False), "PrepareTransfer", 601)
                Exit Function
            End Try

            ' At least one of intranet, brimeria or actions must be selected, or nothing would be
            ' copied.
            If mblnDoIntranet = False And mblnDoBrimeria = False And mblnDoActions = False Then
                MakeError(ftLang("CblvToolBranchTransfer", 3, 1, 1, False), "PrepareTransfer", 603)
                Exit Function
            End If

            'Destination folders
            mstrComeXslt = Trim(ftTransfer.fTools.data.GetTaskInpValue("brimeria-xslt"))
            If mstrComeXslt = "" Then mstrComeXslt = "brimeria-xslt" 'standard destination for the replicator

        End If

        ' True is returned only after every check for the current transfer type has passed.
        PrepareTransfer = True

    End Function

    ''' <summary>
    ''' Replays one saved item request file against the target. It finds the parent's target pdk and
    ''' branch among earlier file-list entries and resolves the item's own target key. It then sends
    ''' the request and records the resulting pdk and branch on the file entry, so later children
    ''' can find it.
    ''' </summary>
    Private Function TransferFromAFile(ByRef objFileElm As MSXML2.IXMLDOMElement) As Boolean
        'Send one items from file to the target branch
        Dim objRequest As MSXML2.DOMDocument60
        Dim objReqErr As MSXML2.DOMDocument60
        Dim objResult As MSXML2.IXMLDOMElement
        Dim objRowPrtElm As MSXML2.IXMLDOMElement 'pdk, doctype, multiple of the parent row
        Dim objRequNode As MSXML2.IXMLDOMElement
        Dim objResNodeInf As MSXML2.IXMLDOMElement 'pdk, doctype, multiple of the current item
        Dim objResNode As MSXML2.IXMLDOMElement
        Dim objResNodes As MSXML2.IXMLDOMNodeList
        Dim objSettSave As MSXML2.IXMLDOMElement
        Dim lngId As Long 'Id of the current item
        Dim strPrePdk As String
        Dim strPreBranch As String
        Dim strPreBrPdk As String 'Branch string and pdk (resp the new branch string of the item) created from branch string and pdk of the parent
        Dim strDkey As String
        Dim objRowElm As MSXML2.IXMLDOMElement

        TransferFromAFile = False
        objRequest = New MSXML2.DOMDocument60
        objRequest.async = False

        ' The id attribute was written by MakeOneNode as the source item's auto id, and the target
        ' key lookup below uses it.
        lngId = rpU.ConvAttrToLngLng(objFileElm, "id")
        objReqErr = New MSXML2.DOMDocument60
        objResult = Nothing
        objResNode = Nothing
        strPrePdk = ""
        strPreBrPdk = ""
        strPreBranch = ""
        strDkey = ""

        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 3, 2, 1, False) & rpU.GetAttribute(objFileElm, "name"), False)

        Try

            If objRequest.load(mstrTransfFolder & "\" & rpU.GetAttribute(objFileElm, "name")) = False Then Err.Raise(0, , ftLang("CblvToolBranchTransfer", 3, 3, 1, False) & objRequest.parseError.reason)
            objResNodes = objRequest.selectNodes("/envelope/request")
            ' An envelope holds either the item request alone or a preliminary request followed by
            ' the item request. The preliminary one is sent first; any other count stops this file
            ' with error 715 or 716.
            Select Case objResNodes.length
                Case 0
                    MakeError(ftLang("CblvToolBranchTransfer", 3, 4, 1, False) & rpU.GetAttribute(objFileElm, "name") & ftLang("CblvToolBranchTransfer", 3, 5, 1, False), "TransferFromAFile", 715, True)
                    Exit Function
                Case 1
                    objRequNode = objResNodes(0)
                    objRowPrtElm = Nothing
                Case 2
                    objRowPrtElm = objResNodes(0)
                    objRequNode = objResNodes(1)
                Case Else
                    MakeError(ftLang("CblvToolBranchTransfer", 3, 6, 1, False) & rpU.GetAttribute(objFileElm, "name") & ftLang("CblvToolBranchTransfer", 3, 7, 1, False) & objResNodes.length, "TransferFromAFile", 716, True)
                    Exit Function
            End Select
            ' The item request must carry an x_item_shared save with a dkey attribute, because its
            ' keys and parent are rewritten below.
            objSettSave = objRequNode.selectSingleNode("save-document/x_item_shared[@dkey]")
            If objSettSave Is Nothing Then
                MakeError(ftLang("CblvToolBranchTransfer", 3, 8, 1, False) & rpU.GetAttribute(objFileElm, "name") & ftLang("CblvToolBranchTransfer", 3, 9, 1, False), "TransferFromAFile", 717, True)
                Exit Function
            End If

            'Get the parent item preliminary branch string and pdk
            objRowElm = objFileElm.selectSingleNode("../file[@pdk and @branch and @id='" & objFileElm.getAttribute("parent-id") & "']")
            If objRowElm Is Nothing Then
                strPrePdk = ""
                strPreBranch = ""
                strPreBrPdk = ""
            Else
                strPrePdk = objRowElm.getAttribute("pdk")
                strPreBranch = objRowElm.getAttribute("branch")
                strPreBrPdk = strPreBranch & strPrePdk & "-"
            End If

            'Get the item id in the target master
            If GetXiPdkById(lngId, strDkey, True) = False Then Exit Function

            If strDkey = "" Then 'Save a new item
                'Make the xitem node
                If SolveKeysInXItem(strDkey, objSettSave, lngId, strPrePdk, strPreBranch, strPreBrPdk) = False Then Exit Function
                strDkey = "#" & lngId
            Else
                If Not mblnOverwrite Then
                    ' Without overwrite the existing item is left as it is, but its pdk and branch
                    ' are still recorded, so child files can attach to it. The function returns
                    ' True.
                    objFileElm.setAttribute("pdk", strDkey)
                    objFileElm.setAttribute("branch", strPreBranch & strPrePdk & IIf(strPrePdk <> "", "-", ""))
                    TransferFromAFile = True
                    Exit Function
                End If
                objSettSave.setAttribute("dkey", strDkey)
                ' With overwrite the request targets the existing pdk. SolveKeysInXItem copies
                ' skeys from the target document and, when there is no parent, fills strPrePdk and
                ' strPreBranch by reference from that document.
                If SolveKeysInXItem(strDkey, objSettSave, lngId, strPrePdk, strPreBranch, strPreBrPdk) = False Then Exit Function
            End If

            If Not objRowPrtElm Is Nothing Then
                ' appendChild moves the preliminary request into a fresh document, and that
                ' document is sent on its own. A missing response is raised and reported by the
                ' Catch.
                objResult = ftTransfer.fTools.Client.GetXMLFromServer(objReqErr.appendChild(objRowPrtElm), "", False, False, False, Nothing, False, "")
            End If
            If Not objRowPrtElm Is Nothing And objResult Is Nothing Then Err.Raise(0, , ftLang("CblvToolBranchTransfer", 4, 1, 1, False) & ftTransfer.fTools.Client.sError)
            objReqErr = New MSXML2.DOMDocument60
            objReqErr.async = False
            objResult = ftTransfer.fTools.Client.GetXMLFromServer(objRequNode, "", False, False, False, Nothing, False, "") 'Save item
            ' The save counts as done only when the response has an ok x_item_shared result with a
            ' non-zero dkey whose orig-dkey equals the key that was sent.
            objResNode = objResult.selectSingleNode("/response/save-result[@type='ok' and @doc-type='x_item_shared' and @dkey[.!=0] and @orig-dkey='" & strDkey & "']")
            If objResNode Is Nothing Then
                MakeError(ftLang("CblvToolBranchTransfer", 4, 2, 1, False) & rpU.GetAttribute(objFileElm, "name") & ftLang("CblvToolBranchTransfer", 4, 3, 1, False) & rpU.GetAttribute(objResult.selectSingleNode("/response/save-result/error"), "detail") & "  " & rpU.GetAttribute(objResult.selectSingleNode("/response/save-result"), "detail") & vbCrLf & "Požadavek: " & vbCrLf & objSettSave.xml, "TransferFromAFile", 705, True)
                Exit Function
            End If
            ' The new pdk and branch go onto the in-memory file-list entry, which later entries
            ' match through their parent-id.
            objFileElm.setAttribute("pdk", objResNode.getAttribute("dkey"))
            objFileElm.setAttribute("branch", strPreBranch & strPrePdk & IIf(strPrePdk <> "", "-", ""))
            ' Error nodes for settings, files or other parts are reported one by one. The function
            ' then returns False even though the item itself was saved.
            objResNodes = objResult.selectNodes("/response/*[@type='error']")
            If objResNodes.length > 0 Then MakeError(ftLang("CblvToolBranchTransfer", 4, 4, 1, False) & rpU.GetAttribute(objFileElm, "name") & ".", "TransferFromAFile", 706, True)
            For Each objResNodeInf In objResNodes
                Select Case objResNodeInf.nodeName
                    Case "save-result"
                        MakeError(ftLang("CblvToolBranchTransfer", 4, 5, 1, False) & rpU.GetChildNdAttr(objResNodeInf, "error", "detail"), "", 707, True)
                    Case "save-settings"
                        MakeError(ftLang("CblvToolBranchTransfer", 4, 6, 1, False) & rpU.GetAttribute(objResNodeInf, "descr"), "", 708, True)
                    Case "save-file"
                        MakeError(ftLang("CblvToolBranchTransfer", 4, 7, 1, False), "", 708, True)
                    Case Else
                        MakeError(ftLang("CblvToolBranchTransfer", 4, 8, 1, False), "", 710, True)
                End Select
            Next
            If objResNodes.length > 0 Then Exit Function

        Catch ex As Exception

            ftTransfer.fTools.AddFormInfo(ex.Message, False)

        End Try

        TransferFromAFile = True

    End Function

    ''' <summary>
    ''' Transfers one item, with its template, settings and actions, and then its children. The work
    ''' is either a request sent to the target or a file written to the local folder. It returns
    ''' True also when the item is skipped on purpose, and False only on a failure that should stop
    ''' the walk.
    ''' </summary>
    Private Function MakeOneNode(ByVal objNodeSrcElm As MSXML2.IXMLDOMElement, Optional ByRef objOwnerElm As MSXML2.IXMLDOMElement = Nothing, Optional ByVal blnOnlyLoadData As Boolean = False, Optional ByVal lngLevel As Long = 0, Optional ByVal blnParentOnCx As Boolean = False, Optional ByVal strTgtParentPdk As String = "", Optional ByVal strTgtParentBranch As String = "", Optional ByVal strTgtParentId As String = "") As Boolean
        'Copy the item out to the target
        Dim strTgtParentBrPdk As String = strTgtParentBranch & strTgtParentPdk & IIf(strTgtParentPdk = "", "", "-")
        Dim objItemData As New rowItem(objNodeSrcElm) 'Data source
        Dim objResElm As MSXML2.IXMLDOMElement 'Item document in the source
        Dim objBndPtnSrcElm As MSXML2.IXMLDOMElement
        Dim objTransform As MSXML2.DOMDocument60 = Nothing
        Dim objSrcRequest As MSXML2.DOMDocument60 'Request for item transfer
        Dim objResDom As MSXML2.DOMDocument60
        Dim objResultSubs As MSXML2.IXMLDOMNodeList
        Dim objResultElm As MSXML2.IXMLDOMElement
        Dim objResultTrgElm As MSXML2.IXMLDOMElement
        Dim blnOnBrimeria As Boolean = False
        Dim mmobjXiDocDat As CdatTlsXML = New CdatTlsXML
        Dim lngIdParentSou As Long
        Dim strXiDkey As String

        MakeOneNode = False

        ' Items in the skip list, or whose own clone mode is "d" or "r", are reported and passed
        ' over with True, and their children are not visited either.
        If InStr(mstrSkpIDs, "|" & CStr(objItemData.idN) & "|") > 0 Or objItemData.cloneModeS = "d" Or objItemData.cloneModeS = "r" Then
            ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 4, 9, 1, False) & CStr(objItemData.idN) & IIf(objItemData.cloneModeS = "d" Or objItemData.cloneModeS = "r", ftLang("CblvToolBranchTransfer", 4, 9, 2, False), ""), False)
            MakeOneNode = True
            Exit Function
        End If

        If objItemData.pdkN = 0 Then
            MakeError(ftLang("CblvToolBranchTransfer", 5, 1, 1, False), "MakeOneNode", 604, True)
            Exit Function
        End If
        'Get the source data
        objResElm = mobjSrcClient.GetSingleDocumentElm("x_item_shared", objItemData.pdkN, False, False)
        If objResElm Is Nothing Then
            MakeError(ftLang("CblvToolBranchTransfer", 5, 4, 1, False) & objItemData.labelS & " (id: " & CStr(objItemData.idN) & ftLang("CblvToolBranchTransfer", 5, 4, 2, False) & mobjSrcClient.sError, "MakeOneNode", 605, True)
            Exit Function
        End If

        blnOnBrimeria = objItemData.brimeriaB 'Export this child on brimeria
        ' A table clone never goes to brimeria, whatever its row says; this flag is also passed on
        ' to its children.
        If objItemData.typeS = "t" And objItemData.multipleS = "c" Then blnOnBrimeria = False 'No clones on brimeria
        lngIdParentSou = objItemData.idN 'The source id of the item being copied
        ' In to-file mode the target is not queried, so every item is written as new with key "#"
        ' & id.
        If mstrTransfType = "to-file" Then
            objResultElm = Nothing 'This is not needed - the target bond is a local folder
        Else
            objResultElm = GetItemRow(lngIdParentSou, False, True) 'Check the existence of the current node in the target
        End If
        Dim objItemPrt As rowItem 'Child row parent data

        If objResultElm Is Nothing Then
            'New item is to be copied
            objItemPrt = Nothing
            strXiDkey = "#" & lngIdParentSou
        Else
            'It already exist in the target master
            objItemPrt = New rowItem(objResultElm)
            ' For an existing item the request uses the target pdk as its key; the response's
            ' orig-dkey is checked against that same value.
            strXiDkey = objItemPrt.pdkN
            If strTgtParentPdk = "" Then 'In the topmost branch we need to use the target bond branch property
                ' For a root item that already exists, the target's own branch string replaces the
                ' empty one computed above, so its children get branches under the target's
                ' position.
                strTgtParentBrPdk = objItemPrt.branchS
            End If
        End If

        'Level related test
        If Not mstrChangesFrom = "" Then
            ' With a date filter, an item changed before the date is not saved itself, but its
            ' children are still visited through MakeOneNodeChildren. Clones take the OrElse
            ' branch and report success without a children pass.
            If Not objItemData.includeB Then
                'the item is not newer - not save it, only eventually its children
                If objItemData.multipleS = "c" OrElse MakeOneNodeChildren(objItemData, lngLevel, blnOnBrimeria, strXiDkey, strTgtParentBrPdk, CStr(lngIdParentSou)) Then
                    ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 5, 3, 2, False) & CStr(objItemData.idN), False)
                    MakeOneNode = True
                End If
                Exit Function
            End If
        End If
        If objItemData.multipleS = "c" Then
            ' A clone can only be created under a known parent pdk; a clone met as a root is
            ' rejected with error 605.
            If strTgtParentPdk = "" Then
                'Clone item which was to be copied new into the target bond cannot be copied without a parent
                MakeError(ftLang("CblvToolBranchTransfer", 5, 2, 1, False) & CStr(objItemData.idN) & ftLang("CblvToolBranchTransfer", 5, 2, 2, False), "MakeOneNode", 605, True)
                Exit Function
            End If
        Else
            ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 5, 3, 1, False) & CStr(objItemData.idN), False)
        End If

        If Not objResultElm Is Nothing Then
            'Item already exists in the target master
            If objItemPrt.cloneModeS = "d" Or objItemPrt.cloneModeS = "u" Then
                ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBranchTransfer", 4, 9, 1, False) & CStr(objItemPrt.idN) & ftLang("CblvToolBranchTransfer", 4, 9, 2, False), False)
                mstrTransfLocked = mstrTransfLocked & IIf(mstrTransfLocked = "", "", ",") & CStr(objItemPrt.idN)
                MakeOneNode = True
                Exit Function
            End If
            ' Without overwrite an existing item is not resent, but its children still are, so new
            ' descendants can reach a branch that already exists.
            If Not mblnOverwrite Then 'not overwrite
                'transfer is not acceptable - jump over that branch of the source branchque 
                If objItemData.multipleS = "c" OrElse MakeOneNodeChildren(objItemData, lngLevel, blnOnBrimeria, strXiDkey, strTgtParentBrPdk, CStr(lngIdParentSou)) Then MakeOneNode = True
                Exit Function
            End If
        End If


        ' Request order: item document, brimeria template, settings, action files, then optionally
        ' the fus file.
        objSrcRequest = GetRequestDom() 'Prepare the request including addition transformation
        ' The save document goes into the request first, because AddTempFileSave can clear
        ' blnOnBrimeria by reference, and that changes which setting areas are selected next.
        If Not AddXItemSave(objSrcRequest, objResElm, objItemData.typeS, lngIdParentSou, strTgtParentPdk, strTgtParentBranch, strTgtParentId, strTgtParentBrPdk) Then Exit Function
        If Not objItemData.multipleS = "c" Then
            'Temp save is not needed for clones
            If Not AddTempFileSave(objSrcRequest, objItemData.typeS, lngIdParentSou, blnOnBrimeria) Then Exit Function
        End If
        'Additional settings requests
        objResultSubs = GetSettAreaTypeNdLst(objItemData.typeS, blnOnBrimeria, objItemData.areaS)
        For Each objBndPtnSrcElm In objResultSubs
            'Single setting record
            If Not AddSettSave(objSrcRequest, objItemData.idN, IIf(rpU.GetAttribute(objBndPtnSrcElm, "linked") = "true", objItemData.linkIdN, 0), objBndPtnSrcElm.getAttribute("type")) Then Exit Function
        Next
        If mblnDoActions Then
            If Not MakeOneNodeAction(objSrcRequest, objItemData) Then Exit Function
        End If
        ' The update status file is added only in direct mode, and only when the update-fus task
        ' input is true.
        If mstrTransfType = "direct" And rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("update-fus")) Then  'Update the fus file telling same versions of the file
            SetAppFusFile(objSrcRequest)
        End If


        'Send command for saving the item - save to file if need
        If mstrTransfType = "to-file" Then
            objResDom = New MSXML2.DOMDocument60
            objResDom.async = False
            objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><envelope/>")
            objResDom.documentElement.appendChild(objSrcRequest.documentElement)
            ' The entry is named after the source id, for example "tf-123.xml" for id 123. Its
            ' parent-id is the caller's source id, empty for roots, and TransferFromAFile uses it
            ' to find the parent later.
            objBndPtnSrcElm = rpU.InsertElm(mobjFileListDom.documentElement, "file", False, Nothing, "", False)
            objBndPtnSrcElm.setAttribute("name", "tf-" & lngIdParentSou & ".xml")
            objBndPtnSrcElm.setAttribute("parent-id", strTgtParentId)
            objBndPtnSrcElm.setAttribute("id", CStr(lngIdParentSou))
            Try
                objResDom.save(mstrTransfFolder & "\" & objBndPtnSrcElm.getAttribute("name"))
                ' The file list is rewritten after each item, so the list on disk covers every
                ' request file written so far even if a later item fails.
                mobjFileListDom.save(mstrTransfFolder & "\file-list.xml")
            Catch ex As Exception
                MakeError(ftLang("CblvToolBranchTransfer", 5, 5, 1, False) & ex.Message, "MakeOneNode", 606, True)
                Exit Function
            End Try
            'Nothing more to do now
        Else
            If Not objSrcRequest.selectSingleNode("/request/transform") Is Nothing Then
                objTransform = GetRequestDom()
                ' appendChild moves the transform node out of the item request. The item is thus
                ' saved without it, and the transform is sent on its own only after the save
                ' succeeded.
                objTransform.documentElement.appendChild(objSrcRequest.selectSingleNode("/request/transform"))
            End If
            objResultElm = ftTransfer.fTools.Client.GetXMLFromServer(objSrcRequest.documentElement, "", False, False, False, Nothing, False, "") 'Save item and its temp item
            If objResultElm Is Nothing Then
                MakeError(ftLang("CblvToolBranchTransfer", 5, 6, 1, False) & objItemData.labelS & " (id: " & CStr(objItemData.idN) & ftLang("CblvToolBranchTransfer", 5, 6, 2, False) & ftTransfer.fTools.Client.sError, "MakeOneNode", 704, True)
                Exit Function
            End If
            ' The target's master versions are refreshed right after the save.
            ftTransfer.fTools.Client.GetMasterVers(True, True, False) 'To increase the master versions
            ' Confirms that the response saved this very item: an ok result for x_item_shared with
            ' a non-zero dkey and orig-dkey equal to the key sent, either "#id" or the target pdk.
            objResultTrgElm = objResultElm.selectSingleNode("/response/save-result[@type='ok' and @doc-type='x_item_shared' and @dkey[.!=0] and @orig-dkey='" & strXiDkey & "']")
            If objResultTrgElm Is Nothing Then
                MakeError(ftLang("CblvToolBranchTransfer", 5, 7, 1, False) & objItemData.labelS & " (id: " & CStr(objItemData.idN) & ftLang("CblvToolBranchTransfer", 5, 7, 2, False) & vbCrLf & rpU.GetChildNdAttr(objResultElm, "//error[@detail]", "detail"), "MakeOneNode", 705, True)
                Exit Function
            End If
            objResultSubs = objResultElm.selectNodes("/response/*[@type='error']")
            ' Any error node in the response is reported in detail, and then the walk stops for
            ' this item, before the transform and children are handled.
            If objResultSubs.length > 0 Then MakeError(ftLang("CblvToolBranchTransfer", 5, 8, 1, False) & objItemData.labelS & " (id: " & CStr(objItemData.idN) & ").", "MakeOneNode", 706, True)
            For Each objBndPtnSrcElm In objResultSubs
                'Register the eventual error
                Select Case objBndPtnSrcElm.nodeName
                    Case "save-result"
                        MakeError(ftLang("CblvToolBranchTransfer", 5, 9, 1, False) & rpU.GetChildNdAttr(objBndPtnSrcElm, "error", "detail"), "", 707, True)
                    Case "save-settings"
                        MakeError(ftLang("CblvToolBranchTransfer", 6, 1, 1, False) & rpU.GetAttribute(objBndPtnSrcElm, "descr"), "", 708, True)
                    Case "save-file"
                        MakeError(ftLang("CblvToolBranchTransfer", 6, 2, 1, False), "", 708, True)
                    Case Else
                        MakeError(ftLang("CblvToolBranchTransfer", 6, 3, 1, False), "", 710, True)
                End Select
            Next
            If objResultSubs.length > 0 Then Exit Function 'Big error
            If Not objTransform Is Nothing Then
                objResultElm = ftTransfer.fTools.Client.GetXMLFromServer(objTransform.documentElement, "", False, False, False, Nothing, False, "")
                If objResultElm Is Nothing Then
                    MakeError(ftLang("CblvToolBranchTransfer", 5, 6, 1, False) & objItemData.labelS & " (id: " & CStr(objItemData.idN) & ftLang("CblvToolBranchTransfer", 5, 6, 2, False) & ftTransfer.fTools.Client.sError, "MakeOneNode", 704, True)
                    Exit Function
                ElseIf Not objResultElm.selectSingleNode("/response/*[@type='error']") Is Nothing Then
                    ' A transform reply that contains an error is only reported; the item and its
                    ' children are still processed.
                    MakeError(ftLang("CblvToolBranchTransfer", 8, 5, 1, False) & rpU.GetAttribute(objResultElm.selectSingleNode("/response/*[@detail]"), "detail"), "", 720, True)
                End If
            End If
            ' The saved item's target dkey becomes the parent key passed to the children. In
            ' to-file mode the key stays as it was, and the parent is linked later through the
            ' file list.
            strXiDkey = objResultTrgElm.getAttribute("dkey")

        End If

        ' Clone items have no children pass here, because their descendants are taken from their
        ' table's clone pass.
        If Not objItemData.multipleS = "c" Then
            If Not MakeOneNodeChildren(objItemData, lngLevel, blnOnBrimeria, strXiDkey, strTgtParentBrPdk, CStr(lngIdParentSou)) Then Exit Function
        End If

        MakeOneNode = True

    End Function

    ''' <summary>
    ''' Sends the children of one source item through MakeOneNode, one level deeper. When removal is
    ''' enabled, it then marks as deleted the target children missing from the source. With
    ''' blnMtpChdOnly it handles only the clone tables under a table and skips the depth checks.
    ''' </summary>
    Private Function MakeOneNodeChildren(ByRef objSrcData As rowItem, ByVal lngLevel As Long, ByVal blnOnBrimeria As Boolean, ByVal strTgtParentPdk As String, ByVal strTgtParentBranch As String, ByVal strTgtParentId As String, Optional ByVal blnMtpChdOnly As Boolean = False) As Boolean
        'Send all children of the track
        Dim objResChldElms As MSXML2.IXMLDOMNodeList
        Dim objResChldElm As MSXML2.IXMLDOMElement
        Dim objSrcRequest As MSXML2.DOMDocument60
        Dim objTrgRequestChk As MSXML2.DOMDocument60
        Dim objResultElm As MSXML2.IXMLDOMElement
        Dim objResNodeElmLast As MSXML2.IXMLDOMElement
        Dim objResChdRows As MSXML2.IXMLDOMNodeList
        Dim objResChdRow As MSXML2.IXMLDOMElement
        Dim objTrgRequestCat As MSXML2.IXMLDOMElement
        Dim objResReqElm As MSXML2.IXMLDOMElement
        Dim objRowElm As MSXML2.IXMLDOMElement
        Dim objResultSubs As MSXML2.IXMLDOMNodeList = Nothing
        Dim objSettSave As MSXML2.IXMLDOMElement
        Dim objSetarea As MSXML2.IXMLDOMElement
        Dim strIdsList As String = ""
        Dim strSetType As String = ""
        Dim strIdsArch() As String
        Dim lngItemsArch As Long

        ' Collects the source ids of children sent successfully; the removal step below compares
        ' the target children against them.
        strIdsArch = New String(-1) {}
        lngItemsArch = 0
        MakeOneNodeChildren = False

        ' A clone table's own descendants are not walked again here.
        If objSrcData.typeS = "t" And objSrcData.multipleS = "c" Then
            'All table clones descendants are derived here, so do not derive them one more time.
            MakeOneNodeChildren = True
            Exit Function
        End If

        If Not blnMtpChdOnly Then
            ' Children are not walked when descendants are excluded, when the item is not a "t",
            ' "f" or "p", or when the level limit is passed. For example, with limit 2, level 2
            ' stops because 2 < 3. Tables still get their clone pass, and a table that passes the
            ' checks has its clone pass before the normal one.
            If (Not mblnIncludeDescs) Or (Not (objSrcData.typeS = "t" Or objSrcData.typeS = "f" Or objSrcData.typeS = "p")) Or (mlngDescendLevel > 0 And mlngDescendLevel < lngLevel + 1) Then
                If objSrcData.typeS = "t" Then
                    MakeOneNodeChildren = MakeOneNodeChildren(objSrcData, lngLevel, blnOnBrimeria, strTgtParentPdk, strTgtParentBranch, strTgtParentId, True)
                Else
                    MakeOneNodeChildren = True
                End If
                Exit Function
            ElseIf objSrcData.typeS = "t" Then
                'Take apart non-clone descendants for a new table
                MakeOneNodeChildren = MakeOneNodeChildren(objSrcData, lngLevel, blnOnBrimeria, strTgtParentPdk, strTgtParentBranch, strTgtParentId, True)
            End If
        End If

        'Continue with children models

        objResNodeElmLast = GetBranchSrcListElm(CStr(objSrcData.pdkN), blnMtpChdOnly)
        If objResNodeElmLast Is Nothing Then
            MakeError(ftLang("CblvToolBranchTransfer", 6, 4, 1, False) & objSrcData.labelS & " (id: " & CStr(objSrcData.idN) & ").", "", 0, True)
            Exit Function
        End If
        ' Only folder, table, page, bookmark and wizard rows are visited; each one goes through
        ' the full MakeOneNode rules, including skips and locks.
        objResChldElms = objResNodeElmLast.selectNodes("result/row[@type='f' or @type='t' or @type='p' or @type='b' or @type='w']") 'Children are frequently represented by XItmsC rows while their types are stored in their XItmsD rows
        For Each objResChldElm In objResChldElms
            ' Children receive this item's target key as their parent pdk and this item's branch
            ' string as their parent branch. MakeOneNode then joins the two into the child's
            ' branch.
            If Not MakeOneNode(objResChldElm, , , lngLevel + 1, blnOnBrimeria, strTgtParentPdk, strTgtParentBranch, strTgtParentId) Then Exit Function
            ReDim Preserve strIdsArch(lngItemsArch)
            strIdsArch(lngItemsArch) = objResChldElm.getAttribute("id")
            lngItemsArch = lngItemsArch + 1
        Next

        If mblnDoRemove Then 'Remove the items not on the source branch
            'Remove all non-archived branch elements from the target master branch not present in the source branch
            'Prepare the delete request
            objSrcRequest = GetRequestDom()
            objTrgRequestChk = GetRequestDom()
            objRowElm = GetBranchListElm(CStr(objSrcData.pdkN))
            If Not objRowElm Is Nothing Then
                objResReqElm = Nothing
                ' Ids are wrapped in parentheses, for example "(3)(5)(9)". contains() then matches
                ' "(5)" but not the 5 inside "(15)", and rows whose id is in the list are kept out
                ' of the removal.
                If lngItemsArch > 0 Then strIdsList = "(" & Join(strIdsArch, ")(") & ")"
                ' The target children are read with the same kind filter as the source list. With
                ' no ids collected, every such child qualifies for removal.
                objResChdRows = objRowElm.selectNodes("result/row[(@type='t' or @type='f' or @type='p' or @type='b' or @type='w')" & IIf(lngItemsArch > 0, " and not(contains('" & strIdsList & "', concat('(', @id, ')')))", "") & "]")
                For Each objResChdRow In objResChdRows
                    ' One save-document element is created lazily and collects one x_item_shared
                    ' delete per removed row.
                    If objResReqElm Is Nothing Then
                        objResReqElm = rpU.InsertElm(objTrgRequestChk.documentElement, "save-document", False, Nothing, "", False)
                    End If
                    objTrgRequestCat = rpU.InsertElm(objResReqElm, "x_item_shared", False, Nothing, "", False)
                    objTrgRequestCat.setAttribute("dkey", objResChdRow.getAttribute("pdk"))
                    ' A removed item is not erased; its x_common/deleted field is set to "true"
                    ' and marked as changed.
                    objTrgRequestCat = rpU.InsertElm(rpU.InsertElm(objTrgRequestCat, "x_common", False, Nothing, "", False), "deleted", False, Nothing, "", False)
                    objTrgRequestCat.setAttribute("changed", "true")
                    objTrgRequestCat.text = "true"
                    objResultSubs = GetSettAreaTypeNdLst(objSrcData.typeS, blnOnBrimeria, objSrcData.areaS)
                    For Each objSetarea In objResultSubs
                        strSetType = objSetarea.getAttribute("type")
                        ' Setting deletions replace "[lang]" with the first language only, unlike
                        ' AddSettSave, which expands all languages.
                        strSetType = Replace(strSetType, "[lang]", mstrLangs(0), , , CompareMethod.Text)
                        objSettSave = rpU.InsertElm(objSrcRequest.documentElement, "save-settings", False, Nothing, "", False)
                        objSettSave.setAttribute("tb-id", objResChdRow.getAttribute("id"))
                        objSettSave.setAttribute("type", strSetType)
                        objSettSave.setAttribute("delete", "true")
                    Next
                Next
                ' The request is sent only when something is to be removed. Setting deletions
                ' follow in a second request, and only after the first reply's first child has
                ' type "ok".
                If objResChdRows.length > 0 Then
                    objResultElm = ftTransfer.fTools.Client.GetXMLFromServer(objTrgRequestChk.documentElement, "", True, True, False, Nothing, False, "")
                    If objResultElm Is Nothing Then
                        MakeError(ftLang("CblvToolBranchTransfer", 6, 5, 1, False) & ftTransfer.fTools.Client.sError, "", 0, True)
                        Exit Function
                    ElseIf Not rpU.GetAttribute(objResultElm.firstChild, "type") = "ok" Then
                        MakeError(ftLang("CblvToolBranchTransfer", 6, 6, 1, False) & ftTransfer.fTools.Client.sError, "", 0, True)
                        Exit Function
                    Else
                        If objResultSubs.length > 0 Then
                            If Not MakeSettingSave(objSrcRequest.documentElement) Then Exit Function
                        End If
                    End If
                End If
            End If
        End If
        MakeOneNodeChildren = True
    End Function

    ''' <summary>
    ''' Adds one save-settings element holding the source settings of the given type for the item. A
    ''' type containing "[lang]" is expanded once per language. Missing settings are ignored except
    ''' for the corporate-table and public-table types.
    ''' </summary>
    Private Function AddSettSave(ByRef objReqDom As MSXML2.DOMDocument60, ByVal lngId As Long, ByVal lngLinkToId As Long, ByVal strSettType As String) As Boolean
        Dim objReqSetts As MSXML2.IXMLDOMElement
        Dim objResSetts As MSXML2.IXMLDOMElement
        Dim lngIdSrv As Long
        Dim lngCnt As Long

        ' For example, id 120 with link id 0 reads settings of id 120, while link id 95 reads
        ' settings of id 95. The save is also keyed to the id that was read.
        lngIdSrv = IIf(lngLinkToId > 0, lngLinkToId, lngId)
        AddSettSave = False
        If strSettType = "" Or lngIdSrv <= 0 Then
            MakeError(ftLang("CblvToolBranchTransfer", 6, 7, 1, False), "", 0, True)
            Exit Function
        End If
        If InStr(strSettType, "[lang]", CompareMethod.Text) > 0 Then
            For lngCnt = 0 To UBound(mstrLangs)
                ' For example, with languages "en" and "de", the type "brimeria-[lang]" becomes
                ' two calls, for "brimeria-en" and "brimeria-de". The first failure returns False.
                AddSettSave = AddSettSave(objReqDom, lngId, lngLinkToId, Replace(strSettType, "[lang]", mstrLangs(lngCnt), , , CompareMethod.Text))
                If AddSettSave = False Then Exit Function
            Next
            Exit Function
        End If

        ' Only the first child of the reply is used, and a child with type "error" counts as no
        ' settings.
        objResSetts = mobjSrcClient.GetSetting_Renamed(strSettType, CStr(lngIdSrv), False, "", True, Nothing, False)
        If objResSetts Is Nothing Then
        ElseIf Not objResSetts.selectSingleNode("*[1]") Is Nothing Then
            objResSetts = objResSetts.selectSingleNode("*[1]")
            If rpU.GetAttribute(objResSetts, "type") = "error" Then objResSetts = Nothing
        Else
            objResSetts = Nothing
        End If
        If objResSetts Is Nothing Then
            If strSettType = "corporate-table" Or strSettType = "public-table" Then
                MakeError(ftLang("CblvToolBranchTransfer", 6, 8, 1, False) & strSettType & ftLang("CblvToolBranchTransfer", 6, 8, 2, False) & CStr(lngIdSrv) & ftLang("CblvToolBranchTransfer", 6, 8, 3, False), CStr(True))
            Else
                AddSettSave = True
            End If
        Else
            ' The fetched settings element is moved under the new save-settings node, with tb-id
            ' set to the id it was read from.
            objReqSetts = rpU.InsertElm(objReqDom.documentElement, "save-settings", False, Nothing, "", False)
            objReqSetts.setAttribute("tb-id", CStr(lngIdSrv))
            objReqSetts.setAttribute("type", strSettType)
            objReqSetts.appendChild(objResSetts)
            AddSettSave = True
        End If

    End Function

    ''' <summary>
    ''' Turns the source item document into the save document inside the request. It strips
    ''' authorship, time and clone-mode fields, sets the auto id, and resolves the target key and
    ''' parent. It returns False when the template fails or the key or parent cannot be resolved.
    ''' </summary>
    Private Function AddXItemSave(ByRef objReqDom As MSXML2.DOMDocument60, ByRef objXiDocElm As MSXML2.IXMLDOMElement, ByVal strItemType As String, ByVal lngId As Long, ByVal strTgtParentPdk As String, ByVal strTgtParentBranch As String, ByVal strTgtParentId As String, ByVal strTgXiBranch As String) As Boolean
        Dim objXiDocSaveElm As MSXML2.IXMLDOMElement
        Dim objSaveDocElm As MSXML2.IXMLDOMElement
        Dim objXiDocSaves As MSXML2.IXMLDOMNodeList
        Dim strKeySave As String = ""
        Dim objElm As MSXML2.IXMLDOMElement

        AddXItemSave = False
        Try
            ' The source item document passes through as-new.xml to become the save document. A
            ' failure or empty result stops the item.
            objXiDocSaveElm = Uts.ApplyTemplate(objXiDocElm, "", "", False, "", "", 0, "", False, mobjAsNewXslDom).documentElement
            If objXiDocSaveElm Is Nothing Then Err.Raise(0)
        Catch ex As Exception
            MakeError(ftLang("CblvToolBranchTransfer", 6, 9, 1, False) & lngId & ftLang("CblvToolBranchTransfer", 6, 9, 2, False) & vbCrLf & ex.ToString, "MakeOneNode", 369, True)
            Exit Function
        End Try

        ' All saves in one request share a single save-document element, which is created on first
        ' use.
        objSaveDocElm = objReqDom.selectSingleNode("/*/save-document")
        If objSaveDocElm Is Nothing Then objSaveDocElm = rpU.InsertElm(objReqDom.documentElement, "save-document", False, Nothing, "", False)
        ' The transformed element is adopted into the request, and the cleanup below edits the
        ' copy that will be sent.
        objXiDocSaveElm = objSaveDocElm.appendChild(objXiDocSaveElm)

        'Purge the author and time group in the saved structure
        objXiDocSaves = objXiDocSaveElm.selectNodes("x_common/*[name()='author' or name()='initiator' or name()='createdate' or name()='createtime' or name()='changedate' or name()='changetime' or name()='to_process_nd' or name()='messenger']")
        For Each objElm In objXiDocSaves
            objElm.parentNode.removeChild(objElm)
        Next
        ' clone_mode is removed, so the target keeps its own clone mode.
        objXiDocSaves = objXiDocSaveElm.selectNodes("access/clone_mode")
        For Each objElm In objXiDocSaves
            objElm.parentNode.removeChild(objElm)
        Next
        rpU.SetChildNdAttr(objXiDocSaveElm, "general/auto_id", "changed", "true", False)
        ' auto_id carries the source id and is marked as changed, which keeps the id the same in
        ' both applications.
        rpU.SetChildNdText(objXiDocSaveElm, "general/auto_id", CStr(lngId))

        ' In to-file mode the target is not consulted. The key stays "#" & id and the parent is
        ' not set here; TransferFromAFile resolves both on replay.
        If mstrTransfType = "to-file" OrElse GetXiPdkById(lngId, strKeySave, True) Then 'eventuelně zjisti klíč - a případně ho oprav
            If mstrTransfType = "to-file" OrElse SolveKeysInXItem(strKeySave, objXiDocSaveElm, lngId, strTgtParentPdk, strTgtParentBranch, strTgXiBranch) Then
                If strKeySave = "" Then strKeySave = "#" & lngId
                objXiDocSaveElm.setAttribute("dkey", strKeySave)
                ' The referenced id and user story links are cleared, and the item is saved
                ' unlocked with no lock author.
                rpU.SetChildNdAttr(objXiDocSaveElm, "system_properties/referenced_id", "fdk", "", False)
                rpU.SetChildNdAttr(objXiDocSaveElm, "general/user_story", "fdk", "", False)
                rpU.SetChildNdText(objXiDocSaveElm, "general/lock_xi", "false")
                rpU.SetChildNdText(objXiDocSaveElm, "general/lock_author", "")
                AddXItemSave = True
            End If
        End If


    End Function

    ''' <summary>
    ''' Prepares the save document for a target key. When the item already exists, skeys are copied
    ''' from the target document, and when no parent was given, the parent and branch are taken from
    ''' that document. The parent pdk and branch string are then written into the save document.
    ''' </summary>
    Private Function SolveKeysInXItem(ByVal strPdk As String, ByRef objResElm As MSXML2.IXMLDOMElement, ByVal lngId As Long, ByRef strTgtParentPdk As String, ByRef strTgtParentBranch As String, ByRef strTgXiBranch As String) As Boolean
        Dim objOrgDoc As MSXML2.IXMLDOMElement
        SolveKeysInXItem = False

        'Get the originating item master version
        If Not strPdk = "" Then
            ' strPdk must be the numeric pdk of an existing target item, because it is converted
            ' with CLng; an empty key skips this whole block.
            objOrgDoc = ftTransfer.fTools.Client.GetSingleDocumentElm("x_item_shared", CLng(strPdk), True, False)
            If objOrgDoc Is Nothing Then
                MakeError(ftLang("CblvToolBranchTransfer", 7, 1, 1, False) & lngId & ftLang("CblvToolBranchTransfer", 7, 1, 2, False) & vbCrLf & ftTransfer.fTools.Client.sError, "MakeOneNode", 370)
                Exit Function
            End If
            Try
                ' Sub-elements in these five areas are matched by position to the target's
                ' existing ones, so the save updates those records instead of adding duplicates.
                UseOrigSkeyAt("general/lang", objOrgDoc, objResElm)
                UseOrigSkeyAt("x_common/addition", objOrgDoc, objResElm)
                UseOrigSkeyAt("folder_properties/action", objOrgDoc, objResElm)
                UseOrigSkeyAt("table_properties/output_process_node", objOrgDoc, objResElm)
                UseOrigSkeyAt("access/section_name", objOrgDoc, objResElm)

            Catch ex As Exception
                MakeError(ftLang("CblvToolBranchTransfer", 7, 2, 1, False) & lngId & ftLang("CblvToolBranchTransfer", 7, 2, 2, False) & vbCrLf & Err.ToString, "MakeOneNode", 371, True)
                Exit Function
            End Try


            If strTgtParentPdk = "" Then
                ' A root item keeps its target parent. For example, branch "1-7-42-9-" with parent
                ' "42" does not start with "42-", so the parent branch becomes "1-7" & "-" =
                ' "1-7-".
                strTgtParentPdk = rpU.GetChildNdAttr(objOrgDoc, "general/parent", "fdk") 'The original node parent is to be used for the tree assignment 
                strTgXiBranch = rpU.GetChildNdText(objOrgDoc, "general/branch_string") 'Original branch is to be used
                If strTgtParentPdk = "" Then
                    'Target parent is defined for the branch of the respective tree
                    strTgXiBranch = ""
                    strTgtParentBranch = ""
                Else
                    If rpU.StartsWith(strTgXiBranch, strTgtParentPdk & "-") Then
                        'Still keep the original branch if it is in the output tree
                        strTgtParentBranch = ""
                    Else
                        'Correct the target parent branch by the original item branch tail
                        strTgtParentBranch = rpU.SubstrBefore(strTgXiBranch, "-" & strTgtParentPdk & "-") & "-"
                    End If
                End If
            End If
        End If

        ' The parent pdk is written in every case, even an empty one for a new root.
        rpU.SetChildNdAttr(objResElm, "general/parent", "fdk", strTgtParentPdk, False) 'Use the new parent for all cases
        rpU.SetChildNdText(objResElm, "general/branch_string", strTgXiBranch)
        SolveKeysInXItem = True

    End Function

    ''' <summary>
    ''' Pairs the elements at strSubRef in the original and new documents by position, and copies
    ''' each original skey onto its new counterpart. An original with no counterpart is added to the
    ''' new document with deleted="true" so the target removes it; extra new elements are left
    ''' without a skey.
    ''' </summary>
    Private Sub UseOrigSkeyAt(ByVal strSubRef As String, ByRef objOrigDocElm As MSXML2.IXMLDOMElement, ByRef objNewDocElm As MSXML2.IXMLDOMElement)
        'Copy setting keys from the original document
        Dim objOrgElms As MSXML2.IXMLDOMNodeList
        Dim objNewElms As MSXML2.IXMLDOMNodeList
        Dim objNewElm As MSXML2.IXMLDOMElement
        Dim strParPath As String
        Dim strNdName As String
        Dim vCount As Long
        Dim lngCnt As Long

        strParPath = rpU.SubstrBeforeLast(strSubRef, "/")
        strNdName = rpU.SubstrAfterLast(strSubRef, "/")
        objOrgElms = objOrigDocElm.selectNodes(strSubRef)
        objNewElms = objNewDocElm.selectNodes(strSubRef)
        If objOrgElms.length = 0 And objNewElms.length = 0 Then Exit Sub
        ' The loop covers the larger of the two counts. For example, 3 originals and 2 new
        ' elements give two skey copies and one deleted element.
        If objOrgElms.length > objNewElms.length Then vCount = objOrgElms.length - 1 Else vCount = objNewElms.length - 1
        For lngCnt = 0 To vCount
            If lngCnt < objOrgElms.length And lngCnt < objNewElms.length Then
                rpU.SetAttribute(objNewElms(lngCnt), "skey", rpU.GetAttribute(objOrgElms(lngCnt), "skey"), "")
            ElseIf lngCnt < objOrgElms.length Then
                objNewElm = rpU.InsertElm(objNewDocElm.selectSingleNode(strParPath), strNdName, False, Nothing, "", False)
                objNewElm.setAttribute("skey", rpU.GetAttribute(objOrgElms(lngCnt), "skey"))
                objNewElm.setAttribute("deleted", "true")
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies an item's action files from the source transformation folders into the item request
    ''' as save-file elements. It returns True without changes when the item names no
    ''' transformation, or when the transformation or its folders are not found. Otherwise it
    ''' requires the update.quavarel-request file to contain a transform.
    ''' </summary>
    Private Function MakeOneNodeAction(ByRef objReqDom As MSXML2.DOMDocument60, ByRef rowSrcData As rowItem) As Boolean
        Dim objRequMst As MSXML2.DOMDocument60 = Nothing
        Dim objResLs As MSXML2.IXMLDOMElement
        Dim objResFls As MSXML2.IXMLDOMNodeList
        Dim objResFl As MSXML2.IXMLDOMElement
        Dim objSaveFl As MSXML2.IXMLDOMElement
        Dim objResErr As MSXML2.IXMLDOMElement
        Dim blnHasTransf As Boolean = False

        MakeOneNodeAction = True
        If rowSrcData.tfNameS = "" Then Exit Function

        Dim objTfProps As tranformProps = New tranformProps(mobjSrcClient, rowSrcData.tfNameS)
        If objTfProps.nameS = "" Then Exit Function 'Transformation not found
        If objTfProps.folderMainS = "" Or objTfProps.folderBuildS = "" Then Exit Function 'Missing transformations folder

        MakeOneNodeAction = False
        ' The load request asks the source for the files in the main folder, the files in its
        ' build subfolder, and the named .cax file in sh-independent, none of them recursively.
        ftTransfer.fTools.Utils.SetDomPoprs(objRequMst, False)
        objRequMst.appendChild(objRequMst.createElement("request"))
        objSaveFl = rpU.InsertElm(objRequMst.documentElement, "load-files", False, Nothing, "", False)
        objSaveFl.setAttribute("path", "sh-transforms/" & objTfProps.folderMainS)
        objSaveFl.setAttribute("file-type", "xml")
        objSaveFl.setAttribute("recurse", "false")
        objSaveFl.setAttribute("mask", "*.*")
        objSaveFl = rpU.InsertElm(objRequMst.documentElement, "load-files", False, Nothing, "", False)
        objSaveFl.setAttribute("path", "sh-transforms/" & objTfProps.folderMainS & "/" & objTfProps.folderBuildS)
        objSaveFl.setAttribute("file-type", "xml")
        objSaveFl.setAttribute("recurse", "false")
        objSaveFl.setAttribute("mask", "*.*")
        objSaveFl = rpU.InsertElm(objRequMst.documentElement, "load-files", False, Nothing, "", False)
        objSaveFl.setAttribute("mask", objTfProps.nameS & ".cax")
        objSaveFl.setAttribute("path", "sh-independent")
        objSaveFl.setAttribute("file-type", "xml")
        objSaveFl.setAttribute("recurse", "false")
        objResLs = mobjSrcClient.GetXMLFromServer(objRequMst.documentElement, "", True, False, False, Nothing, False, "")
        If objResLs Is Nothing Then
            MakeError(ftLang("CblvToolBranchTransfer", 8, 4, 1, False) & objTfProps.nameS & ".", "MakeOneNodeAction", 805, True)
            Exit Function
        End If
        ' Only an error at the first load-files level is checked here; its descr is included in
        ' error 806.
        objResErr = objResLs.selectSingleNode("load-files[@type='error']")
        If Not objResErr Is Nothing Then
            MakeError(ftLang("CblvToolBranchTransfer", 8, 4, 1, False) & objTfProps.nameS & " (" & rpU.GetAttribute(objResErr, "descr") & ").", "MakeOneNodeAction", 806, True)
            Exit Function
        End If
        ' Only file elements that have content are copied, each one as a UTF-8 XML save-file at
        ' the same name and path on the target.
        objResFls = objResLs.selectNodes("/response/load-files/file[*]")
        For Each objResFl In objResFls
            objSaveFl = rpU.InsertElm(objReqDom.documentElement, "save-file", False, Nothing, "", False)
            objSaveFl.setAttribute("name", objResFl.getAttribute("name"))
            objSaveFl.setAttribute("path", objResFl.getAttribute("path"))
            objSaveFl.setAttribute("content-prefix", "<?xml version='1.0' encoding='utf-8'?>")
            objSaveFl.setAttribute("file-type", "xml")
            objSaveFl.setAttribute("codepage", "utf8")
            ' A clone of the file content is saved, so the transform can still be moved out of the
            ' original response node below.
            objSaveFl.appendChild(objResFl.selectSingleNode("*").cloneNode(True))
            ' The transform inside update.quavarel-request is added to the item request. Without it
            ' the action copy fails.
            If Not objResFl.selectSingleNode("request/transform") Is Nothing And objResFl.getAttribute("name") = "update.quavarel-request" Then
                ' The transform is moved to the request's top level, where MakeOneNode later
                ' splits it off and sends it after the item save.
                objReqDom.documentElement.appendChild(objResFl.selectSingleNode("request/transform"))
                blnHasTransf = True
            End If
        Next
        If Not blnHasTransf Then
            MakeError(ftLang("CblvToolBranchTransfer", 8, 6, 1, False) & objTfProps.nameS, "MakeOneNodeAction", 860, True)
            Exit Function
        End If

        'Everything is ready - resume into the transmission process

        MakeOneNodeAction = True

    End Function

    ''' <summary>
    ''' Adds the compiled brimeria template of a table item to the request, or writes it locally.
    ''' </summary>
    Private Function AddTempFileSave(ByRef objReqDom As MSXML2.DOMDocument60, ByVal strItmType As String, ByVal lngId As Long, ByRef blnOnBrimeria As Boolean) As Boolean
        'Add the temp file save (comp. xslt invocation result) command
        Dim objAnySave As MSXML2.IXMLDOMElement
        Dim objReqDoc As MSXML2.DOMDocument60
        Dim strTmpFNm As String
        Dim strTmpFPt As String
        Dim strTNmPrx As String

        ' The template is needed only for tables, with brimeria enabled for the task and for this
        ' item.
        If Not strItmType = "t" Or Not mblnDoBrimeria Or Not blnOnBrimeria Then
            AddTempFileSave = True
            Exit Function
        End If
        ' The prefix comes from the tool setting names/tab-temp-prefix, and the file name is that
        ' prefix followed by the id and ".xsl".
        strTNmPrx = ftTransfer.fTools.Tool.GetToolSetting("names", "tab-temp-prefix")

        If lngId <= 0 Then
            MakeError(ftLang("CblvToolBranchTransfer", 7, 3, 1, False) & ftTransfer.fTools.Client.sError, "", 0, True)
            Exit Function
        End If
        ' Templates are grouped by the id without its last four digits, padded to four. For
        ' example, id 1234 goes to "tab0000", and id 123456 goes to "tab" & Right("0000" & "12",
        ' 4) = "tab0012".
        If lngId < 10000 Then
            strTmpFNm = "tab0000"
            strTNmPrx = strTNmPrx & lngId & ".xsl"
        Else
            strTmpFNm = "tab" & Right("0000" & Left(CStr(lngId), Len(CStr(lngId)) - 4), 4)
            strTNmPrx = strTNmPrx & lngId & ".xsl"
        End If
        ' For example, id 123456 reads "/brimeria/xslt/tab0012/" & prefix & "123456.xsl" from the
        ' source server.
        strTmpFPt = "/brimeria/xslt/" & strTmpFNm & "/" & strTNmPrx
        objReqDoc = New MSXML2.DOMDocument60
        objReqDoc.async = False
        Try

            If objReqDoc.load(mobjSrcClient.FxnServerAddress & strTmpFPt) = False Then Err.Raise(0)
        Catch ex As Exception
            MakeError(ftLang("CblvToolBranchTransfer", 7, 4, 1, False) & lngId & ftLang("CblvToolBranchTransfer", 7, 4, 2, False) & strTmpFPt & ftLang("CblvToolBranchTransfer", 7, 4, 3, False), "AddTempFileSave", 707, True)
            ' A template that fails to load is only reported. blnOnBrimeria is ByRef, so it is
            ' cleared in MakeOneNode as well. Brimeria setting areas are then not requested for this
            ' item (they are selected after this call), and its children are also treated as not
            ' on brimeria.
            blnOnBrimeria = False
            AddTempFileSave = True
            Exit Function
        End Try

        ' The template goes to the target either inside the request under the brimeria-xslt folder,
        ' or directly into the local web root.
        If mblnHttpSave Then
            objAnySave = rpU.InsertElm(objReqDom.documentElement, "save-file", False, Nothing, "", False)
            objAnySave.setAttribute("name", strTNmPrx)
            objAnySave.setAttribute("path", mstrComeXslt & "/" & strTmpFNm)
            objAnySave.setAttribute("content-prefix", "<?xml version='1.0' encoding='utf-8'?>")
            objAnySave.setAttribute("file-type", "xml")
            objAnySave.setAttribute("codepage", "utf8")
            objAnySave.appendChild(objReqDoc.documentElement)
        Else
            Try
                ' With http-save off, the same relative path with backslashes is written under the
                ' target web root; a write failure stops the item with error 708.
                objReqDoc.save(ftTransfer.fTools.data.Settings.ActualServerWebRootFld & Replace(strTmpFPt, "/", "\"))
            Catch ex As Exception
                MakeError(ftLang("CblvToolBranchTransfer", 7, 5, 1, False) & lngId & ftLang("CblvToolBranchTransfer", 7, 5, 2, False) & ftTransfer.fTools.data.Settings.ActualServerWebRootFld & strTmpFPt, "AddTempFileSave", 708, True)
                Exit Function
            End Try
        End If
        AddTempFileSave = True
    End Function

    ''' <summary>
    ''' Every request document starts as an empty request element; the DOM itself is prepared by the
    ''' utilities' SetDomPoprs.
    ''' </summary>
    Private Function GetRequestDom() As MSXML2.DOMDocument60
        GetRequestDom = Nothing
        Uts.SetDomPoprs(GetRequestDom, True)
        GetRequestDom.loadXML("<?xml version='1.0' encoding='utf-8'?><request/>")
    End Function

    ''' <summary>
    ''' Sends a request made of save-settings elements to the target. It fails when the element is
    ''' Nothing or when no save-settings has both tb-id and type, and otherwise returns True once
    ''' the request has been sent.
    ''' </summary>
    Private Function MakeSettingSave(ByRef objSettsReqElm As MSXML2.IXMLDOMElement) As Boolean
        Dim objResult As MSXML2.IXMLDOMElement
        Dim objDocTmp As MSXML2.DOMDocument60 = New MSXML2.DOMDocument60
        Dim objRtnElms As MSXML2.IXMLDOMNodeList

        MakeSettingSave = False
        If objSettsReqElm Is Nothing Then
            MakeError(ftLang("CblvToolBranchTransfer", 7, 6, 1, False) & ftTransfer.fTools.Client.sError, "", 0, True)
            Exit Function
        End If


        objRtnElms = objSettsReqElm.selectNodes("save-settings[@tb-id and @type]")
        If objRtnElms.length = 0 Then
            MakeError(ftLang("CblvToolBranchTransfer", 7, 7, 1, False) & ftTransfer.fTools.Client.sError, "", 0, True)
            Exit Function
        End If
        objResult = ftTransfer.fTools.Client.GetXMLFromServer(objSettsReqElm, "", True, False, False, Nothing, False, "")
        MakeSettingSave = True
    End Function

    ''' <summary>
    ''' Looks up the target pdk for an auto id. It returns True with strPdk unchanged when no row
    ''' exists, so callers must start with "". It returns False only when the query throws. With
    ''' blnIcludeBin the xc_del = 0 condition is left out.
    ''' </summary>
    Private Function GetXiPdkById(ByVal lngId As Long, ByRef strPdk As String, Optional ByVal blnIcludeBin As Boolean = False) As Boolean
        Dim objRowElm As MSXML2.IXMLDOMElement
        GetXiPdkById = False
        'Basic for set-in the item row
        Try
            objRowElm = ftTransfer.fTools.Client.GetFxnSqlQryResult("SELECT pdk FROM dbo.xishd-!- as x WHERE " & IIf(blnIcludeBin, "", " xc_del = 0 AND") & " gnrl_atid = " & CStr(lngId), "branch-transfer-row", False)
            objRowElm = objRowElm.selectSingleNode("//row[@pdk]")
            If objRowElm Is Nothing Then
                GetXiPdkById = True
                Exit Function
            Else
                strPdk = objRowElm.getAttribute("pdk")
            End If
        Catch ex As Exception
            MakeError(ftLang("CblvToolBranchTransfer", 7, 8, 1, False) & lngId & ftLang("CblvToolBranchTransfer", 7, 8, 2, False) & vbCrLf & ex.ToString, "MakeOneNode", 369)
            GetXiPdkById = False
            Exit Function

        End Try
        GetXiPdkById = True
    End Function

    ''' <summary>
    ''' Reads one item row from the target with the same columns as the source query but without the
    ''' date filter. It returns Nothing when the query gives no result, and it records a description
    ''' only when blnSetError is set.
    ''' </summary>
    Private Function GetItemRow(ByVal lngId As Long, Optional ByVal blnSetError As Boolean = False, Optional ByVal blnIcludeBin As Boolean = False) As MSXML2.IXMLDOMElement
        'Basic for set-in the item row
        GetItemRow = ftTransfer.fTools.Client.GetFxnSqlQryResult("SELECT DISTINCT " & ITEM_COLS & " FROM dbo.xishd-!- as xi LEFT JOIN dbo.xishd-!- as xp ON xp.pdk=xi.fdk1 " & " WHERE " & IIf(blnIcludeBin, "", " xi.xc_del = 0 AND") & " xi.gnrl_atid = " & CStr(lngId), "branch-transfer-row", True)
        If GetItemRow Is Nothing Then
            If blnSetError Then mobjError.Description = ftLang("CblvToolBranchTransfer", 7, 9, 1, False) & CStr(lngId) & "; " & ftTransfer.fTools.Client.sError
        Else
            GetItemRow = GetItemRow.selectSingleNode("//row")
        End If
    End Function

    ''' <summary>
    ''' Source counterpart of GetItemRow. It adds the include column when a date filter is set, so
    ''' the rows it returns can drive MakeOneNode.
    ''' </summary>
    Private Function GetItemSrcRow(ByVal lngId As Long, Optional ByVal blnSetError As Boolean = False, Optional ByVal blnIcludeBin As Boolean = False) As MSXML2.IXMLDOMElement
        'Basic for set-in the item row
        GetItemSrcRow = mobjSrcClient.GetFxnSqlQryResult("SELECT DISTINCT " & ITEM_COLS & DateFilterCol & " FROM dbo.xishd-!- as xi LEFT JOIN dbo.xishd-!- as xp ON xp.pdk=xi.fdk1 " & " WHERE " & IIf(blnIcludeBin, "", " xi.xc_del = 0 AND") & " xi.gnrl_atid = " & CStr(lngId), "branch-transfer-row", True)
        If GetItemSrcRow Is Nothing Then
        Else
            GetItemSrcRow = GetItemSrcRow.selectSingleNode("//row")
        End If
    End Function

    ''' <summary>
    ''' Lists the target clone rows whose fdk1 is the given table pdk, with the same columns as the
    ''' single-row queries.
    ''' </summary>
    Private Function GetMtpChildRowNodes(ByVal lngMtpParPdk As Long, Optional ByVal blnIcludeBin As Boolean = False) As MSXML2.IXMLDOMNodeList
        GetMtpChildRowNodes = ftTransfer.fTools.Client.GetFxnSqlQryResultNdLst("SELECT DISTINCT " & ITEM_COLS & DateFilterCol & " FROM dbo.xishd-!- as xi LEFT JOIN dbo.xishd-!- as xp ON xp.pdk=xi.fdk1 " & " WHERE " & IIf(blnIcludeBin, "", " xi.xc_del = 0 AND") & " xi.tblprp_mltp='c' AND xi.fdk1 = " & CStr(lngMtpParPdk), "branch-transfer-mtps", True, False)
        If GetMtpChildRowNodes Is Nothing Then
        Else
        End If
    End Function

    ''' <summary>
    ''' For example, with mstrChangesFrom set, rows whose xi.xc_chdt is at or after the date get
    ''' include = 1 and older ones get 0. Without a filter the column is absent and rowItem.includeB
    ''' treats every row as included.
    ''' </summary>
    Private ReadOnly Property DateFilterCol() As String
        Get
            'Based on the value in mstrChangesFrom, prepare addidional col for XItmsC and XItmsD
            If mstrChangesFrom = "" Then
                DateFilterCol = ""
            Else
                DateFilterCol = ", CASE WHEN xi.xc_chdt >= '" & mstrChangesFrom & "' THEN 1 ELSE 0 END as 'include' "
            End If
        End Get
    End Property

    ''' <summary>
    ''' Lists the direct target children of a pdk, excluding clone tables. Table rows count only
    ''' when their multiple value is "p" or "n". The removal step in MakeOneNodeChildren depends on
    ''' this.
    ''' </summary>
    Private Function GetBranchListElm(ByRef strForBrPdk As String, Optional ByVal blnIcludeBin As Boolean = False) As MSXML2.IXMLDOMElement
        'Basic for set-in the item row
        GetBranchListElm = ftTransfer.fTools.Client.GetFxnSqlQryResult("SELECT DISTINCT pdk as 'pdk', fdk1 as 'fdk1', tblprp_lntid as 'link_to_id', gnrl_sstnm as 'name', gnrl_dsplbl as 'label', gnrl_ordr as 'order', gnrl_rttp as 'area', gnrl_dsctxt as 'descr', gnrl_icnfl as 'icon', gnrl_clrb as 'colorable', sstprp_path as 'fns', gnrl_itmtp as 'type', gnrl_atid as 'id', tblprp_mltp as 'multiple', tblprp_inttb as 'integrated', tblprp_intps as 'integr-position', tblprp_dfltb as 'default', tblprp_dctp as 'doc_type', accs_oncmx as 'brimeria', accs_clnmd as 'clone_mode', accs_cstmpg as 'custom_page', gnrl_brnstr as 'branch' " & " FROM dbo.xishd-!- as tree " & " WHERE " & IIf(blnIcludeBin, "", " xc_del = 0 AND") & " (gnrl_itmtp <> 't' OR (gnrl_itmtp = 't' and (tblprp_mltp = 'p' or tblprp_mltp = 'n'))) AND fdk1 = " & strForBrPdk, "sub", True)
        If HasTheClientError(ftLang("CblvToolBranchTransfer", 8, 2, 1, False)) Then
        End If
    End Function

    ''' <summary>
    ''' Lists the direct source children of a pdk in one of two modes. Clone mode returns only clone
    ''' tables, takes brimeria, clone mode and custom page from the parent row joined as xp, and
    ''' fixes transform to 0 and tf_name to "". Normal mode excludes clone tables and uses each
    ''' row's own values.
    ''' </summary>
    Private Function GetBranchSrcListElm(ByRef strForBrPdk As String, Optional ByVal blnMtpChdOnly As Boolean = False) As MSXML2.IXMLDOMElement
        'Basic for set-in the item row
        Dim strNdLs1 As String
        Dim strNdLs2 As String
        Dim strNdLs3 As String

        strNdLs1 = "xi.pdk as 'pdk', xi.fdk1 as 'fdk1', xi.tblprp_lntid as 'link_to_id', xi.gnrl_sstnm as 'name', xi.gnrl_dsplbl as 'label', xi.gnrl_ordr as 'order', xi.gnrl_rttp as 'area', xi.gnrl_dsctxt as 'descr', xi.gnrl_icnfl as 'icon', xi.gnrl_itmtp as 'type', xi.gnrl_atid as 'id', xi.tblprp_mltp as 'multiple', xi.tblprp_inttb as 'integrated', xi.tblprp_intps as 'integr-position', xi.tblprp_dfltb as 'default', xi.tblprp_dctp as 'doc_type', xi.gnrl_brnstr as 'branch'"
        If blnMtpChdOnly Then
            strNdLs3 = " AND xi.gnrl_itmtp = 't' AND xi.tblprp_mltp='c'"
            strNdLs2 = " LEFT JOIN dbo.xishd-!- as xp ON xp.pdk=xi.fdk1 "
            strNdLs1 = strNdLs1 & ", xp.accs_oncmx as 'brimeria', xp.accs_clnmd as 'clone_mode', xp.accs_cstmpg as 'custom_page', 0 as 'transform', '' as 'tf_name'"
        Else
            strNdLs3 = " AND (xi.gnrl_itmtp <> 't' OR (xi.gnrl_itmtp = 't' and (xi.tblprp_mltp = 'p' or xi.tblprp_mltp = 'n')))"
            strNdLs2 = ""
            strNdLs1 = strNdLs1 & ", xi.accs_oncmx as 'brimeria', xi.accs_clnmd as 'clone_mode', xi.accs_cstmpg as 'custom_page', xi.tblprp_trns as 'transform', xi.tblprp_tfnm as 'tf_name'"
        End If

        GetBranchSrcListElm = mobjSrcClient.GetFxnSqlQryResult("SELECT DISTINCT " & strNdLs1 & DateFilterCol & "  FROM dbo.xishd-!- as xi " & strNdLs2 & " WHERE xi.xc_del = 0 " & " AND xi.fdk1 = " & strForBrPdk & strNdLs3, "sub", True)
        If HasTheClientError(ftLang("CblvToolBranchTransfer", 8, 3, 1, False)) Then
        End If
    End Function

    Private Function GetSettAreaTypeNdLst(ByVal strItmType As String, ByVal blnOnBrimeria As Boolean, Optional ByVal strSharedArea As String = "") As MSXML2.IXMLDOMNodeList
        Dim strXpth As String = ""

        If mblnDoIntranet And strSharedArea <> "" Then strXpth = "starts-with(@type, '" & strSharedArea & "')"
        If mblnDoBrimeria And blnOnBrimeria Then strXpth = strXpth & IIf(strXpth = "", "", " or ") & "starts-with(@type, 'brimeria')"
        If strXpth <> "" Then strXpth = "(" & strXpth & ")"
        If strItmType = "f" Or strItmType = "p" Then strXpth = strXpth & IIf(strXpth = "", "", " and ") & "@folder='true'"
        If strItmType = "b" Then strXpth = strXpth & IIf(strXpth = "", "", " and ") & "@bookmark='true'"
        If strItmType = "w" Then strXpth = strXpth & IIf(strXpth = "", "", " and ") & "@wizard='true'"
        If strItmType = "t" Then strXpth = strXpth & IIf(strXpth = "", "", " and ") & "@table='true'"
        GetSettAreaTypeNdLst = ftTransfer.fTools.Tool.Settings.SelectNodes("/*/areas/area[" & strXpth & "]")
    End Function

    ''' <summary>
    ''' Builds an update status document that holds the application version and the current time.
    ''' With http-save it is added to the request as fus.xcf in the brimeria-xslt folder; otherwise
    ''' it is written under the local web root, and the versions there are refreshed.
    ''' </summary>
    Private Function SetAppFusFile(ByRef objReqDom As MSXML2.DOMDocument60) As Boolean
        Dim objDom As MSXML2.DOMDocument60 = New MSXML2.DOMDocument60
        Dim objAnySave As MSXML2.IXMLDOMElement
        Dim strFuName As String

        strFuName = "fus.xcf"
        objDom.async = False
        objDom.loadXML("<?xml version='1.0' encoding='utf-8'?><fu:folders-updates-status xmlns:fu='http://www.update-map.example/update-map' any-update-error='false' ><fu:area name='application' version='" & rpData.VersionDynamic & "' time='" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & "'/></fu:folders-updates-status>")
        If mblnHttpSave Then
            objAnySave = rpU.InsertElm(objReqDom.documentElement, "save-file", False, Nothing, "", False)
            objAnySave.appendChild(objDom.documentElement)
            objAnySave.setAttribute("content-prefix", "<?xml version='1.0' encoding='utf-8'?>")
            objAnySave.setAttribute("path", mstrComeXslt)
            objAnySave.setAttribute("file-type", "xml")
            objAnySave.setAttribute("codepage", "utf8")
            objAnySave.setAttribute("name", strFuName)
        Else
            'Write the file directly into the local web root
            strFuName = ftTransfer.fTools.Tool.GetToolSetting("subfolders", "brimeria") & "\" & strFuName
            objDom.save(ftTransfer.fTools.data.Settings.ActualServerWebRootFld & "\" & strFuName)
            rpU.RefreshVersions(ftTransfer.fTools.data.Settings.ActualServerWebRootFld, False)
        End If

        SetAppFusFile = True

    End Function

    ''' <summary>
    ''' Copies an attribute only when it carries a positive value. "", "no", "false" and "0" write
    ''' nothing, "1" and "yes" become "true", and any other value is copied as it is, lower-cased
    ''' unless blnDoNotLCase is set.
    ''' </summary>
    Private Sub SetPositiveAttrib(ByRef objFrom As MSXML2.IXMLDOMElement, ByRef objTo As MSXML2.IXMLDOMElement, ByRef strOrigNm As String, Optional ByRef strAsNm As String = "", Optional ByRef blnDoNotLCase As Boolean = False)

        Dim strTmp As String

        strTmp = Trim(rpU.GetAttribute(objFrom, strOrigNm))
        If Not blnDoNotLCase Then strTmp = LCase(strTmp)
        If strAsNm = "" Then strAsNm = strOrigNm
        If objTo Is Nothing Then Exit Sub

        Select Case strTmp
            Case "", "no", "false", "0"
            Case "1", "yes"
                objTo.setAttribute(strAsNm, "true")
            Case Else
                objTo.setAttribute(strAsNm, strTmp)
        End Select

    End Sub

    ''' <summary>
    ''' Reports whether the target has any row under the given parent pdk, optionally leaving out
    ''' clone tables. A failed query counts as no children.
    ''' </summary>
    Private Function HasAnyChild(ByRef lngParPdk As Long, Optional ByVal blnExceptMtpChildren As Boolean = False, Optional ByVal blnIcludeBin As Boolean = False) As Boolean
        'Does the pdk give a result in ItmsD?
        Dim objResult As MSXML2.IXMLDOMNodeList
        HasAnyChild = False
        objResult = ftTransfer.fTools.Client.GetFxnSqlQryResultNdLst("SELECT DISTINCT pdk FROM dbo.xishd-!- as tree WHERE " & IIf(blnIcludeBin, "", " xc_del = 0 AND") & " fdk1 = " & CStr(lngParPdk) & IIf(blnExceptMtpChildren, " and not(tblprp_mltp = 'c')", ""), "xshared-children", False, False)
        If objResult Is Nothing Then
        Else
            HasAnyChild = (objResult.length > 0)
        End If
    End Function

    Private Function GetAncestorTabRow(ByRef rowData As rowItem) As MSXML2.IXMLDOMElement
        'Find the ancestor table transaction
        Dim objResult As MSXML2.IXMLDOMElement
        Dim arrParN() As String
        Dim intParC As Short
        GetAncestorTabRow = Nothing

        ' Only tables and folders are searched; for other types, and for an empty branch string,
        ' the function returns Nothing.
        Select Case rowData.typeS
            Case "t", "f"
            Case Else
                Exit Function
        End Select
        Dim strParBrPkds As String = Trim(Replace(rowData.branchS, "-", ","))
        If Left(strParBrPkds, 1) = "," Then strParBrPkds = Mid(strParBrPkds, 1, Len(strParBrPkds) - 1)
        If strParBrPkds = "" Then Exit Function

        Try
            objResult = ftTransfer.fTools.Client.GetFxnSqlQryResult("SELECT pdk, gnrl_itmtp as 'type' FROM dbo.xishd-!- as tree WHERE pdk IN (" & strParBrPkds & ")", "xparents", False)
        Catch ex As Exception
            Exit Function
        End Try
        If objResult Is Nothing Then Exit Function

        arrParN = Split(strParBrPkds, ",")
        For intParC = UBound(arrParN) To 0
            GetAncestorTabRow = objResult.selectSingleNode("result/row[@type='t' and @pdk='" & strParBrPkds(intParC) & "']")
            If Not GetAncestorTabRow Is Nothing Then
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' Turns a non-empty target client error into mobjError with number 1000, prefixed with the
    ''' given description, and returns True. It reads only the target client's error text.
    ''' </summary>
    Private Function HasTheClientError(Optional ByRef strDescr As String = "") As Boolean
        If ftTransfer.fTools.Client.sError = "" Then
            HasTheClientError = False
        Else
            With mobjError
                .ClassName = "CblvToolRecounter"
                .Description = strDescr & IIf(strDescr = "", "", vbCrLf) & "Chyba při odeslání požadavku na server. " & ftTransfer.fTools.Client.sError
                .Number = 1000
                .ProcedureName = "unknown"
            End With
            HasTheClientError = True
        End If
    End Function

    ''' <summary>
    ''' A number of 0 becomes 2000 and an empty procedure becomes "unknown". The message always goes
    ''' to the form info, and as an alert unless blnSkipAlert is set.
    ''' </summary>
    Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0, Optional ByRef blnSkipAlert As Boolean = False)

        With mobjError
            .ClassName = "CblvToolRecounter"
            .Description = "Chyba při zpracování úlohy. " & strDescr
            .Number = IIf(intNo = 0, 2000, intNo)
            .ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)
        End With
        ftTransfer.fTools.AddFormInfo(mobjError.ProcedureName & ": " & mobjError.Description, Not blnSkipAlert)
    End Sub

    Private ReadOnly Property SiteFinalFolder() As String
        Get
            Dim strSubFld As String
            strSubFld = ftTransfer.fTools.data.GetTaskInpValue("anonym-subfolder")
            ' The path is built under the target web root from the anonym-subfolder and
            ' site-subfolder task inputs.
            SiteFinalFolder = ftTransfer.fTools.data.Settings.ActualServerWebRootFld & "\" & IIf(Not strSubFld = "", "\", "") & strSubFld & "\" & ftTransfer.fTools.data.GetTaskInpValue("site-subfolder")
        End Get
    End Property


    Public Sub New()
        ' Nothing is set up here; all transfer state is prepared by PrepareTransfer at the start
        ' of each run.
        Call MyBase.New()

    End Sub

End Class
