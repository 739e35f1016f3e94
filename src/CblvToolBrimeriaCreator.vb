' Builds brimeria output for the item ids listed in the task input. PrepareCreation must run
' first: it loads settings, role lists and style sheets and fills the member fields that later
' steps read. For each item, MakeOneNode gathers the item's data into one input document,
' transforms it with make-cxd.xsl, and locks and saves the resulting settings on the server. For
' tables it can also build a display XSLT through CreateTableTemp and its helpers. Files are saved
' locally or queued in one save-files request that CreateBrimeria sends at the end. Option Compare
' Text makes string comparisons here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports MSXML2
Friend Class CblvToolBrimeriaCreator
    Implements _CblvToolCLASS
    ''' <summary>
    ''' Shared error holder. MakeError, HasTheClientError and the AdoptContent calls fill it, and
    ''' InputDriver shows it after a failed run. Nothing in this class clears it between runs.
    ''' </summary>
    Private mobjError As CError = New CError
    ''' <summary>
    ''' The Boolean and level fields from here on are filled from task inputs in PrepareCreation and
    ''' read by MakeOneNode and CreateTableTemp during the same run.
    ''' </summary>
    Private mblnIncludeDescs As Boolean
    Private mblnMakePgCxDefs As Boolean
    Private mblnSkipTempErrs As Boolean
    Private mblnDebugPreview As Boolean
    Private mblnMakeCxDefs As Boolean
    ''' <summary>
    ''' 0 means descendant recursion has no depth limit; otherwise descendants are processed only
    ''' while their level stays within this value.
    ''' </summary>
    Private mlngDescendLevel As Long
    Private mblnMakeTemps As Boolean
    ''' <summary>
    ''' Chooses between writing files directly under the server web root and queuing them as file
    ''' elements in mobjReqDom for a single upload.
    ''' </summary>
    Private mblnHttpSave As Boolean
    Private mobjTrItmShDocStc As CdatTlsXML = New CdatTlsXML
    Private mobjSiteRowElm As MSXML2.IXMLDOMElement
    ''' <summary>
    ''' The save-files element of mobjReqDom while files are queued; after the upload it is replaced
    ''' by the server's response element.
    ''' </summary>
    Private mobjCxFilesElm As MSXML2.IXMLDOMElement
    ''' <summary>
    ''' Request document that collects every queued file of the run; it is created in
    ''' PrepareCreation and sent in CreateBrimeria.
    ''' </summary>
    Private mobjReqDom As MSXML2.DOMDocument60
    ''' <summary>
    ''' Role document list; CreateTableTemp looks up each table's document type here.
    ''' </summary>
    Private mobjRlDocLst As CdatTlsXML = New CdatTlsXML
    ''' <summary>
    ''' Shared wtb style sheet, the second source SetColTemplate searches for column templates.
    ''' </summary>
    Private mobjWtbXsl As CdatTlsXML = New CdatTlsXML
    ''' <summary>
    ''' Shared swt output sheet; CreateTableTemp copies each table's t&lt;id&gt;- row templates from
    ''' it.
    ''' </summary>
    Private mobjSWTXsl As CdatTlsXML = New CdatTlsXML
    ''' <summary>
    ''' Special column templates, the first source SetColTemplate searches.
    ''' </summary>
    Private mobjSCTXsl As CdatTlsXML = New CdatTlsXML
    ''' <summary>
    ''' Role dropdown list; InsertSelOptions copies named select lists from it.
    ''' </summary>
    Private mobjDrdLst As CdatTlsXML = New CdatTlsXML
    ''' <summary>
    ''' The make-cxd.xsl transform used by every MakeOneNode call; PrepareCreation overrides its
    ''' parameters in memory.
    ''' </summary>
    Private mobjMkTmp As CdatTlsXML = New CdatTlsXML
    ''' <summary>
    ''' Tool settings that GetCxSetting reads.
    ''' </summary>
    Private mobjSetts As CdatTlsXML = New CdatTlsXML
    ''' <summary>
    ''' Holds name:'value' pairs from brimeria-params, or Nothing when none were given. Each pair
    ''' overrides the select of a matching top-level param or variable in mobjMkTmp.
    ''' </summary>
    Private mstrCxTpPrms() As String
    Private mstrMainBrPdk As String
    Private mstrRoleSfld As String
    Private mstrComeXslt As String
    Private mstrBkmRefXdsId As String
    Private mstrBkmRefDadId As String
    ''' <summary>
    ''' Skip list in the form |5|9|, or just | when empty. Wrapping every id in pipes keeps a lookup
    ''' for |5| from matching 59.
    ''' </summary>
    Private mstrSkpIDs As String
    ''' <summary>
    ''' Ids to create, already normalized to positive numbers up to 999999 by PrepareCreation.
    ''' </summary>
    Private mstrIDs() As String
    ''' <summary>
    ''' Column list shared by GetItemRow and GetMtpChildRowNodes. The aliases become attribute names
    ''' on each result row, and rowItem reads them (pdk, id, type, multiple, link_to_id and so on).
    ''' </summary>
    Private Const ITEM_COLS As String = "pdk as 'pdk', gnrl_rttp 'area', gnrl_sstnm as 'name', gnrl_dsplbl as 'label', gnrl_dsctxt as 'descr', gnrl_icnfl as 'icon', gnrl_clrb as 'colorable', sstprp_path as 'fns', gnrl_itmtp as 'type', gnrl_atid as 'id', tblprp_mltp as 'multiple', tblprp_dctp as 'doc_type', accs_rtp as 'role', fdk1 as 'fdk1', accs_oncmx as 'brimeria', accs_cstmpg as 'custom_page', gnrl_brnstr as 'branch', tblprp_lntid as 'link_to_id' "
    'Functions needed by ToolBase
    Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
        ' The lifecycle members that only return True do no work; creation starts from
        ' RunToolMainDriver or from the create-brimeria command in InputDriver.
        OpenToolDriver = True
    End Function

    Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
        OpenTaskDriver = True
    End Function

    Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
    End Sub

    Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
    End Sub

    Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
        ' Returns the outcome of CreateBrimeria directly; unlike InputDriver, it does not show the
        ' error itself.
        RunToolMainDriver = CreateBrimeria
    End Function

    ''' <summary>
    ''' Only the create-brimeria command triggers work. A failed creation shows the error and returns
    ''' False.
    ''' </summary>
    Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
        ' Option Compare Text makes both tests case-insensitive. Any other input returns True
        ' without doing anything.
        If strInputType = "command" And strInputName = "create-brimeria" Then
            If Not CreateBrimeria Then
                Call ftTransfer.fTools.ShowPossibleError(mobjError)
                Exit Function
            End If
        End If

        InputDriver = True
    End Function

    Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
        CloseToolDriver = True
    End Function

    Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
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

    ''' <summary>
    ''' This interface property and the public Error_Renamed return the same mobjError instance.
    ''' </summary>
    Private ReadOnly Property _CblvToolCLASS_Error_Renamed() As CError Implements _CblvToolCLASS.Error_Renamed
        Get
            _CblvToolCLASS_Error_Renamed = mobjError
        End Get
    End Property
    Public ReadOnly Property Settings() As CdatTlsXML Implements _CblvToolCLASS.Settings
        Get
            Settings = mobjSetts
        End Get
    End Property
    ''' <summary>
    ''' Shortcut to the utilities object that applies templates and sets XSLT variables.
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
    Public Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
        GetToolSetting = GetCxSetting(strType, strName)
    End Function
    ''' <summary>
    ''' Runs one creation. It checks that the task is saved, prepares state, then builds each listed
    ''' id in input order. Next it can write the update status file, and last it sends queued files
    ''' when saving over HTTP. A failure stops the remaining ids and returns False.
    ''' </summary>
    Public Function CreateBrimeria() As Boolean
        If Not ftTransfer.fTools.data.Settings.ActualToolTaskSave Then Exit Function
        If Not PrepareCreation Then Exit Function
        Dim objNodeElm As MSXML2.IXMLDOMElement
        Dim idx As Long
        ' mstrIDs already holds normalized positive numbers, so CLng gets clean input here.
        For idx = 0 To UBound(mstrIDs)
            objNodeElm = GetItemRow(CLng(mstrIDs(idx)))

            ' An id with no undeleted row stops the whole run rather than being skipped.
            If objNodeElm Is Nothing Then
                Call MakeError(ftLang("CblvToolBrimeriaCreator", 1, 1), "CreateBrimeria", 602)
                Exit Function
            End If

            CreateBrimeria = MakeOneNode(objNodeElm)
            If Not CreateBrimeria Then Exit Function
        Next

        ' update-fus queues the status file before the upload below, so it travels in the same
        ' request.
        If rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("update-fus")) Then SetAppFusFile()

        If mblnHttpSave Then
            Call ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBrimeriaCreator", 1, 2))

            ' The number of queued file elements is compared with the server's reported count. For
            ' example, three queued templates must come back with type ok and count 3.
            Dim lngSfi As Long = mobjCxFilesElm.childNodes.length
            If lngSfi > 0 Then
                ' The whole request document is sent, not just save-files, and the returned
                ' element replaces mobjCxFilesElm.
                mobjCxFilesElm = ftTransfer.fTools.Client.GetXMLFromServer(mobjReqDom.documentElement, , True)

                If Not (rpU.GetChildNdAttr(mobjCxFilesElm, "save-files", "type") = "ok" And rpU.GetChildNdAttr(mobjCxFilesElm, "save-files", "count") = CStr(lngSfi)) Then
                    Call ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBrimeriaCreator", 1, 3), True)
                    Exit Function
                End If
            End If

            ' Versions are refreshed after a successful upload or when nothing was queued; a
            ' failed count check exits before this line.
            rpU.RefreshVersions(ftTransfer.fTools.data.Settings.ActualServerWebRootFld)
        End If

        Call ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBrimeriaCreator", 1, 4))
        CreateBrimeria = True
    End Function

    ''' <summary>
    ''' Loads settings, logs in, parses and checks every task input, and loads the documents the
    ''' build needs. It returns True only when all of this succeeds; every early exit leaves the
    ''' result False.
    ''' </summary>
    Private Function PrepareCreation() As Boolean
        Dim objNodeElm As MSXML2.IXMLDOMElement
        Dim strIdsToCreate As String
        Dim strAux() As String
        Dim idx As Long
        Dim lngId As Long

        Call ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBrimeriaCreator", 1, 5))

        PrepareCreation = False
        ' Debug preview is switched on only by a debug entry in brimeria-params, so each run
        ' starts with it off.
        mblnDebugPreview = False

        'Get tool settings
        If Not mobjSetts.Load("tool-settings") Then
            Call mobjError.AdoptContent(mobjSetts.Error_Renamed)
            Exit Function
        End If

        If Not ftTransfer.fTools.ServerLogin() Then Exit Function

        ' The role subfolder read after login selects which dropdown and role document lists are
        ' loaded below.
        mstrRoleSfld = ftTransfer.fTools.Client.UserRoleSFolder

        strIdsToCreate = Trim(ftTransfer.fTools.data.GetTaskInpValue("ids-to-create"))

        If strIdsToCreate = "" Then
            Call MakeError(ftLang("CblvToolBrimeriaCreator", 1, 6), "PrepareCreation", 601)
            Exit Function
        End If

        ' Each part goes through ConvStrToLng and is stored back in normalized form; for example
        ' "12,7" becomes "12" and "7". A part that converts to 0 or less, or above 999999, fails
        ' the whole run.
        mstrIDs = Split(strIdsToCreate, ",")

        For idx = 0 To UBound(mstrIDs)
            lngId = rpU.ConvStrToLng(mstrIDs(idx))
            If lngId <= 0 Or lngId > 999999 Then
                Call MakeError(ftLang("CblvToolBrimeriaCreator", 1, 7), "PrepareCreation", 601)
                Exit Function
            End If

            mstrIDs(idx) = CStr(lngId)
        Next

        mstrSkpIDs = Trim(ftTransfer.fTools.data.GetTaskInpValue("ids-to-skip"))

        If mstrSkpIDs = "" Then
            mstrSkpIDs = "|"
        Else
            ' Skip ids pass the same range check; "5,9" becomes "|5|9|".
            strAux = Split(mstrSkpIDs, ",")

            For idx = 0 To UBound(strAux)
                lngId = rpU.ConvStrToLng(strAux(idx))
                If lngId <= 0 Or lngId > 999999 Then
                    Call MakeError(ftLang("CblvToolBrimeriaCreator", 1, 8), "PrepareCreation", 602)
                    Exit Function
                End If

                strAux(idx) = CStr(lngId)
            Next

            mstrSkpIDs = "|" & Join(strAux, "|") & "|"
        End If

        ' Reset so that parameters from an earlier run do not carry over when none are given now.
        mstrCxTpPrms = Nothing
        strIdsToCreate = Trim(ftTransfer.fTools.data.GetTaskInpValue("brimeria-params"))

        If strIdsToCreate <> "" Then
            strAux = Split(strIdsToCreate, "|")

            strIdsToCreate = ""
            For idx = 0 To UBound(strAux)
                If Trim(strAux(idx)) <> "" Then

                    If strAux(idx) = "debug" Then
                        mblnDebugPreview = True
                    Else
                        ' Each non-debug entry becomes name:'value', with both sides trimmed and
                        ' the value quoted as an XSLT string literal. Appending ":" before
                        ' SubstrBefore keeps the whole entry as the name when it has no colon.
                        ' Example: " size : 10 " becomes size:'10'.
                        strIdsToCreate = strIdsToCreate & IIf(strIdsToCreate = "", "", "|") & Trim(rpU.SubstrBefore(strAux(idx) & ":", ":")) & ":" & "'" & Trim(rpU.SubstrAfter(strAux(idx), ":")) & "'"
                    End If
                End If
            Next

            mstrCxTpPrms = Split(strIdsToCreate, "|")
        End If

        'get xslt name
        mstrComeXslt = Trim(ftTransfer.fTools.data.GetTaskInpValue("brimeria-xslt"))

        ' The xslt name also serves as the root path of every uploaded file.
        If mstrComeXslt = "" Then mstrComeXslt = "brimeria-xslt"

        ' Read before the Boolean flags; MakeOneNode compares it with the recursion level.
        mlngDescendLevel = rpU.ConvStrToLngLng(ftTransfer.fTools.data.GetTaskInpValue("descendants-level"))

        mblnIncludeDescs = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("include-descendants"))

        mblnSkipTempErrs = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("skip-temp-err"))

        mblnMakePgCxDefs = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("make-page-cxd"))

        mblnMakeCxDefs = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("make-cxd"))

        mblnMakeTemps = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("make-temps"))

        mblnHttpSave = rpU.ConvStrToBln(ftTransfer.fTools.data.GetTaskInpValue("http-save"))

        ' Without any output type the result stays False, so CreateBrimeria stops.
        If Not mblnMakeCxDefs And Not mblnMakeTemps Then
            Call MakeError(ftLang("CblvToolBrimeriaCreator", 1, 9), "PrepareCreation", 603)
        ElseIf mblnMakePgCxDefs And Not mblnMakeCxDefs Then
            Call MakeError(ftLang("CblvToolBrimeriaCreator", 2, 1), "PrepareCreation", 603)
            Exit Function
        Else

            ' One request collects every file produced in this run and is sent at the end of
            ' CreateBrimeria.
            mobjReqDom = New DOMDocument60
            ' XPath is selected so that XPath queries on the request document behave consistently.
            mobjReqDom.setProperty("SelectionLanguage", "XPath")

            ' Builds <request><save-files/></request>. The attributes give the default path,
            ' prefix, file type and encoding for every queued file. CreateTableTemp sets its own
            ' path only for ids of 10000 and above.
            mobjCxFilesElm = rpU.InsertElm(CType(mobjReqDom.appendChild(mobjReqDom.createElement("request")), MSXML2.IXMLDOMElement), "save-files")

            mobjCxFilesElm.setAttribute("content-prefix", "<?xml version='1.0' encoding='utf-8'?>")
            mobjCxFilesElm.setAttribute("path", mstrComeXslt & "/tab0000")
            mobjCxFilesElm.setAttribute("file-type", "xml")
            mobjCxFilesElm.setAttribute("codepage", "utf8")

            ' make-cxd.xsl is loaded once per run. The overrides below change this in-memory copy,
            ' which every later MakeOneNode transform uses.
            If Not mobjMkTmp.Load("tool-temp", , , , "make-cxd.xsl") Then
                Call MakeError(ftLang("CblvToolBrimeriaCreator", 2, 2) & mobjMkTmp.Error_Renamed.Description, "PrepareCreation", 607)
                Exit Function
            End If

            If Not mstrCxTpPrms Is Nothing Then
                For idx = 0 To UBound(mstrCxTpPrms)
                    ' Only direct children of the style sheet root that are param or variable,
                    ' have the given name and already carry a select are changed; names with no
                    ' match are ignored.
                    objNodeElm = mobjMkTmp.SelectSingleNode("/*/*[(local-name()='param' or local-name()='variable') and @name='" & rpU.SubstrBefore(mstrCxTpPrms(idx), ":") & "' and @select]")

                    If Not objNodeElm Is Nothing Then objNodeElm.setAttribute("select", rpU.SubstrAfter(mstrCxTpPrms(idx), ":"))
                Next
            End If
            ' The style sheets that supply column and row templates are needed only when table
            ' templates are built.
            If mblnMakeTemps Then

                If Not mobjWtbXsl.Load("shared-styles-wtb", , , , , mblnHttpSave) Then
                    Call mobjError.AdoptContent(mobjWtbXsl.Error_Renamed)
                    Exit Function
                End If

                If Not mobjSCTXsl.Load("tool-temp", , , , "special:spec-col-temps") Then
                    Call mobjError.AdoptContent(mobjSCTXsl.Error_Renamed)
                    Exit Function
                End If

                If Not mobjSWTXsl.Load("shared-output-swt", , , , , mblnHttpSave) Then
                    Call mobjError.AdoptContent(mobjSWTXsl.Error_Renamed)
                    Exit Function
                End If
            End If
            ' Both role lists come from the user's role subfolder and are required, even when no
            ' templates are made.
            If Not mobjDrdLst.Load("role-drd-list", mstrRoleSfld, , , , mblnHttpSave) Then

                Call mobjError.AdoptContent(mobjDrdLst.Error_Renamed) : Exit Function

            ElseIf Not mobjRlDocLst.Load("role-docs-match", mstrRoleSfld, , , , mblnHttpSave) Then

                Call mobjError.AdoptContent(mobjRlDocLst.Error_Renamed) : Exit Function
            End If

            PrepareCreation = True
        End If

    End Function

    ''' <summary>
    ''' Builds one item. It gathers the item's data into an input document, transforms and saves it,
    ''' can create its table template, and then recurses into descendants. Top-level calls leave
    ''' objOwnerElm Nothing, so each item gets a fresh table-detail document. blnOnlyLoadData limits
    ''' a call to gathering data for a multiple child, and lngLevel counts descendant depth from 0.
    ''' </summary>
    Private Function MakeOneNode(ByVal objNodeElm As MSXML2.IXMLDOMElement, Optional ByRef objOwnerElm As MSXML2.IXMLDOMElement = Nothing, Optional ByVal blnOnlyLoadData As Boolean = False, Optional ByVal lngLevel As Long = 0) As Boolean
        Dim objItemElm As MSXML2.IXMLDOMElement
        Dim objChildElm As MSXML2.IXMLDOMElement
        Dim objMainChildElm As MSXML2.IXMLDOMElement
        Dim objBrDom As MSXML2.DOMDocument60 = New DOMDocument60
        Dim objBrDatElm As MSXML2.IXMLDOMElement
        Dim rowData As rowItem : rowData = New rowItem(objNodeElm)
        Dim lstChildrenTr As MSXML2.IXMLDOMNodeList
        Dim objAncTabRow As MSXML2.IXMLDOMElement
        Dim objBranchDom As MSXML2.DOMDocument60
        Dim lstRowElms As MSXML2.IXMLDOMNodeList
        Dim objBranchElm As MSXML2.IXMLDOMElement
        Dim objAuxElm As MSXML2.IXMLDOMElement
        Dim objAnotChildElm As MSXML2.IXMLDOMElement
        Dim objAncTabSttElm As MSXML2.IXMLDOMElement
        Dim objNowNode As MSXML2.IXMLDOMElement
        Dim objOwnTsXML As CdatTlsXML : objOwnTsXML = New CdatTlsXML
        Dim objInputXML As CdatTlsXML
        Dim strBrMode As String
        Dim strChildBrPdk As String
        Dim strIds() As String
        Dim lngIds() As Long
        Dim lngSrpc As Long
        Dim lngLastId As Long

        MakeOneNode = False

        ' Skipped ids count as success, so the run goes on with the next item.
        If InStr(mstrSkpIDs, "|" & rowData.idN & "|") > 0 Then

            Call ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBrimeriaCreator", 2, 3) & rowData.idN)

            MakeOneNode = True
            Exit Function
        End If

        ' Without a pdk the item document and branch listings cannot be fetched, so the run stops.
        If rowData.pdkN = 0 Then
            Call MakeError(ftLang("CblvToolBrimeriaCreator", 2, 4), "MakeOneNode", 604)
            Exit Function
        End If

        objItemElm = ftTransfer.fTools.Client.GetSingleDocumentElm("x_item_shared", rowData.pdkN)

        If objItemElm Is Nothing Then
            Call MakeError(ftLang("CblvToolBrimeriaCreator", 2, 5) & rowData.labelS & ftLang("CblvToolBrimeriaCreator", 2, 5, 2) & ftTransfer.fTools.Client.sError, "MakeOneNode", 605)
            Exit Function

        End If

        ' Rows with multiple 'c' are loaded through their parent and get no progress message of
        ' their own.
        If rowData.multipleS <> "c" Then

            Call ftTransfer.fTools.AddFormInfo(ftLang("CblvToolBrimeriaCreator", 2, 7) & rowData.idN)

        End If

        'Estructure item settings to save
        If objOwnerElm Is Nothing Then
            objInputXML = New CdatTlsXML

            ' The root table-detail carries the item id. CreateTableTemp later queries
            ' /table-detail/multiple-children from table settings placed in this same document.
            Call objInputXML.LoadByXML("tool-brimeria-input", "<?xml version='1.0' encoding='utf-8'?><table-detail id='" & rowData.idN & "'/>")

            objOwnerElm = objInputXML.DocumentElement

        End If

        'moves item data to tool input document
        objItemElm = objOwnerElm.appendChild(objItemElm)

        ' The item type drives everything below: t and w are tables, f is a folder, and p is
        ' treated exactly like f.
        strBrMode = rpU.GetChildNdText(objItemElm, "general/item_type")

        If strBrMode = "p" Then strBrMode = "f"

        strChildBrPdk = Trim(rpU.GetChildNdText(objItemElm, "general/branch_string"))

        'moves parents items settings to tool input document
        If strChildBrPdk <> "-" And Right(strChildBrPdk, 1) = "-" Then

            ' A branch string such as 3-17-42- yields pdks 3, 17 and 42. All of them are fetched
            ' as x_item_shared documents in one set request and placed under parent-items. A lone
            ' - or a string without a trailing dash adds nothing.
            strIds = Split(Left(strChildBrPdk, Len(strChildBrPdk) - 1), "-")

            ReDim lngIds(UBound(strIds))

            For lngSrpc = 0 To UBound(strIds)

                lngIds(lngSrpc) = rpU.ConvStrToLngLng(strIds(lngSrpc))

                ' The same array then holds the document type name for each pdk, which
                ' GetDocumentSetElm takes alongside the pdk array.
                strIds(lngSrpc) = "x_item_shared"

            Next
            objNowNode = rpU.InsertElm(objOwnerElm, "parent-items")

            objNowNode.appendChild(ftTransfer.fTools.Client.GetDocumentSetElm(strIds, lngIds, True))

        End If

        'gets item designer settings

        lngLastId = IIf(rowData.linkIdN > 0, rowData.linkIdN, rowData.idN)

        ' Designer settings come from the setting named after the area plus -table. They are read
        ' for the linked id when link_to_id is positive, otherwise for the item's own id.
        objBrDatElm = ftTransfer.fTools.Client.GetSetting_Renamed(rowData.areaS & "-table", CStr(lngLastId))

        If objBrDatElm Is Nothing Then

            Call MakeError(ftLang("CblvToolBrimeriaCreator", 2, 8) & rowData.areaS & "-table s id=" & lngLastId & ftLang("CblvToolBrimeriaCreator", 2, 8, 2) & ftTransfer.fTools.Client.sError, "MakeOneNode", 606)

            Exit Function

        End If

        ' A table-file whose table has a public view is first converted through
        ' convertor-pub17.xsl, and the converted document element replaces the settings used
        ' below.
        objChildElm = objBrDatElm.selectSingleNode("/response/table-file[table[view/public]]")

        If Not objChildElm Is Nothing Then
            Try
                objBrDatElm = Uts.ApplyTemplate(objChildElm, "type:tool-temp", , , , , , "convertor-pub17.xsl").documentElement

                ' An empty conversion result is routed to the same Catch, so it is reported like a
                ' failed transform.
                If objBrDatElm Is Nothing Then Err.Raise(0)

            Catch ex As Exception
                Call MakeError(ftLang("CblvToolBrimeriaCreator", 2, 9) & lngLastId & ftLang("CblvToolBrimeriaCreator", 2, 9, 2) & vbNewLine & ex.ToString(), "MakeOneNode", 369)
                Exit Function
            End Try
        End If

        If strBrMode = "t" Or strBrMode = "w" Then

            ' For tables only the table-file element is kept. If it is missing, that is an error,
            ' because later steps read table[1] from it.
            objBrDatElm = objBrDatElm.selectSingleNode("/response/table-file")

            If objBrDatElm Is Nothing Then
                Call MakeError(ftLang("CblvToolBrimeriaCreator", 3, 1) & rowData.areaS & "-table s id=" & IIf(rowData.linkIdN > 0, rowData.linkIdN, rowData.idN) & ftLang("CblvToolBrimeriaCreator", 3, 1, 2), "MakeOneNode", 613)
                Exit Function
            End If

            objAuxElm = objBrDatElm.selectSingleNode("table[1]")
            ' The first table element takes its identity and display attributes from the query
            ' row, so the transform sees the row's current values whatever the stored settings
            ' hold.
            rpU.SetFullAttribute(objAuxElm, "id", CStr(objNodeElm.getAttribute("id")))
            rpU.SetFullAttribute(objAuxElm, "pdk", CStr(objNodeElm.getAttribute("pdk")))
            rpU.SetFullAttribute(objAuxElm, "branch", CStr(objNodeElm.getAttribute("branch")))
            rpU.SetFullAttribute(objAuxElm, "colorable", CStr(objNodeElm.getAttribute("colorable")))
            rpU.SetFullAttribute(objAuxElm, "label", CStr(objNodeElm.getAttribute("label")))
            rpU.SetFullAttribute(objAuxElm, "descr", CStr(objNodeElm.getAttribute("descr")))
            rpU.SetFullAttribute(objAuxElm, "name", CStr(objNodeElm.getAttribute("name")))
            rpU.SetFullAttribute(objAuxElm, "icon", CStr(objNodeElm.getAttribute("icon")))

            ' appendChild moves the table-file into the input document, and objBrDatElm now points
            ' at that moved node.
            objBrDatElm = objOwnerElm.appendChild(objBrDatElm)

            If strBrMode = "t" Then
                If Not InsertSelOptions(objBrDatElm) Then : Exit Function
                End If
            End If
            ' A parent table of multiple 'p' loads each of its multiple children under a
            ' multiple-children element. The children are the rows with multiple 'c' under this
            ' pdk, loaded in data-only mode at the same level.
            If Not blnOnlyLoadData And rowData.multipleS = "p" And strBrMode = "t" Then
                lstChildrenTr = GetMtpChildRowNodes(rowData.pdkN)
                If lstChildrenTr Is Nothing Then : Exit Function
                End If

                objMainChildElm = rpU.InsertElm(objOwnerElm, "multiple-children")
                For Each objAnotChildElm In lstChildrenTr
                    If Not MakeOneNode(objAnotChildElm, objMainChildElm, True, lngLevel) Then : Exit Function
                    End If
                Next
            End If
            ' The sorting manage type is set after the multiple children are loaded and before the
            ' transform and template steps read it.
            If strBrMode = "t" Then SetSortingManageType(objBrDatElm)
        End If

        If strBrMode = "t" Or strBrMode = "f" Then
            ' Tables and folders get four listings: their children resolved through bookmarks, the
            ' children's language labels, the parent's children and the children with r0 sections.
            objBranchElm = rpU.InsertElm(objOwnerElm, "branch-items")
            objAuxElm = GetBranchListElm(CStr(rowData.pdkN), True)
            If objAuxElm Is Nothing Then Exit Function
            ' appendChild moves the node, so the listing ends up inside the wrapper element rather
            ' than directly under the owner.
            objBranchElm.appendChild(objOwnerElm.appendChild(objAuxElm))

            objBranchElm = rpU.InsertElm(objOwnerElm, "branch-items-langs")
            objBranchElm.appendChild(objOwnerElm.appendChild(GetBranchLangListElm(CStr(rowData.pdkN))))
            objBranchElm = rpU.InsertElm(objOwnerElm, "parent-branch-items")

            ' fdk1 is the parent's pdk, so this lists every row under the same parent, the item
            ' included.
            objAuxElm = GetBranchListElm(CStr(rowData.fdk1N), True)
            If objAuxElm Is Nothing Then Exit Function
            objBranchElm.appendChild(objOwnerElm.appendChild(objAuxElm))

            objBranchElm = rpU.InsertElm(objOwnerElm, "branch-items-sects")

            objBranchElm.appendChild(objOwnerElm.appendChild(GetBranchSectsElm(CStr(rowData.pdkN), True)))
        End If

        ' Data-only calls for multiple children stop here, because their data already sits in the
        ' parent's input document.
        If Not blnOnlyLoadData Then
            ' Debug preview writes the input and the result to fixed local files and opens them.
            ' This happens only when "debug" was among the brimeria parameters.
            If mblnDebugPreview Then

                objOwnerElm.ownerDocument.save("c:\alvaro\data.xml")

                rpFrmLdr.Help.ShowPage("c:\alvaro\data.xml")

            End If

            ' The input document is transformed with the adjusted mobjMkTmp, and the call includes
            ' makePageForNode:true() or makePageForNode:false() according to make-page-cxd.
            objBranchDom = Uts.ApplyTemplate(objOwnerElm, "", "makePageForNode:" & IIf(mblnMakePgCxDefs, "true", "false") & "()", True, , , , , , mobjMkTmp.DOM)

            If mblnDebugPreview AndAlso Not objBranchDom Is Nothing Then

                objBranchDom.save("c:\alvaro\result.xml")

                rpFrmLdr.Help.ShowPage("c:\alvaro\result.xml")

            End If

            ' A transform that returns a document without a root element counts as having no
            ' result.
            If Not objBranchDom Is Nothing Then : If objBranchDom.documentElement Is Nothing Then : objBranchDom = Nothing
                End If
            End If

            If objBranchDom Is Nothing Then

                Call MakeError(ftLang("CblvToolBrimeriaCreator", 3, 2) & Uts.Error_Renamed.Description, "MakeOneNode", 608)

                Exit Function

            End If

            ' The result is wrapped as a task-spec file named req-<id>.xml, for example
            ' req-42.xml, so its root can be passed to MakeLockSettingSave.
            objOwnTsXML.SetContent(objBranchDom, "task-spec-file", , , rowData.idN, "req-" & rowData.idN & ".xml")


            ' A result without brimeria.* save-settings makes MakeLockSettingSave return False, which
            ' stops the whole run.
            If Not MakeLockSettingSave(objOwnTsXML.DocumentElement) Then : Exit Function
            End If

            ' Templates are built only for tables. With skip-temp-err set, a failed template
            ' leaves its error in mobjError but the node still counts as done.
            If mblnMakeTemps And strBrMode = "t" Then

                objChildElm = objBrDatElm.selectSingleNode("table")
                ' The ancestor table row found from the branch string is passed along with the
                ' table settings.
                objAncTabRow = GetAncestorTabRow(rowData)

                objAncTabSttElm = Nothing

                If Not CreateTableTemp(rowData, objChildElm, objAncTabRow, objAncTabSttElm) AndAlso Not mblnSkipTempErrs Then
                    Exit Function
                End If
            End If
        End If
        ' Descendants are processed when include-descendants is on, the item is a table or folder,
        ' and the depth allows it. With descendants-level 2, items at levels 0 and 1 recurse, but
        ' an item at level 2 does not, since 2 >= 3 fails.
        If mblnIncludeDescs And (strBrMode = "t" Or strBrMode = "f") And (mlngDescendLevel = 0 Or mlngDescendLevel >= lngLevel + 1) Then
            ' Listing without bookmarks gives the direct children that have brimeria enabled; the
            ' query leaves out tables of multiple 'c'.
            objBranchElm = GetBranchListElm(CStr(rowData.pdkN), False)

            If Not objBranchElm Is Nothing Then

                lstRowElms = objBranchElm.selectNodes("result/row[@type='t' or @type='f' or @type='p']")

                For Each objBranchElm In lstRowElms
                    ' Descendants get no owner, so each one builds and saves its own input and
                    ' result documents.
                    If Not MakeOneNode(objBranchElm, , False, lngLevel + 1) Then : Exit Function
                    End If
                Next
            End If
        End If

        MakeOneNode = True

    End Function

    Private Sub SetSortingManageType(ByRef objSettsElm As MSXML2.IXMLDOMElement)
        Dim strMngt As String
        Dim strRngT As String
        Dim strAbody As String
        Dim blnRsdn As Boolean
        Dim blnIrrp As Boolean
        Dim objTabViewElm As MSXML2.IXMLDOMElement : objTabViewElm = objSettsElm.selectSingleNode("table[1]/view")

        strMngt = rpU.GetChildNdAttr(objTabViewElm, "sorting", "manage-type")

        strRngT = rpU.GetChildNdAttr(objSettsElm, "table", "range-type")

        strAbody = rpU.GetChildNdAttr(objSettsElm, "table", "multiple")

        blnRsdn = False

        blnIrrp = False

        If strMngt <> "" Then Exit Sub

        strMngt = "none"

        ' Multiple child tables leave the attribute unwritten, since only this branch sets it.
        If strAbody <> "child" Then

            ' resort-denied counts only when no sorting child carries a select attribute.
            If rpU.GetChildNdAttr(objTabViewElm, "sorting", "resort-denied") = "true" And objTabViewElm.selectSingleNode("sorting/*[@select]") Is Nothing Then

                blnRsdn = True

            End If
            ' Example: a table with no range type and multiple n falls to the last branch. It gets
            ' sql when resorting is allowed and none when it is denied. Interface and action
            ' tables get zero or none, and multiple parents get next or zero.
            If strRngT = "interface" Or strRngT = "action" Then

                If Not blnIrrp Then

                    strMngt = IIf(blnRsdn, "none", "zero")
                Else
                    strMngt = IIf(blnRsdn, "zero+", "next+")

                End If
            ElseIf strAbody = "parent" Then

                If Not blnIrrp Then

                    strMngt = IIf(blnRsdn, "zero", "next")
                Else
                    strMngt = "next+"
                End If
            Else
                If Not blnIrrp Then

                    strMngt = IIf(blnRsdn, "none", "sql")
                Else
                    strMngt = IIf(blnRsdn, "zero+", "next+")

                End If
            End If

            rpU.SetAttribute(objTabViewElm.selectSingleNode("sorting"), "manage-type", strMngt)

        End If

    End Sub

    ''' <summary>
    ''' Sends two requests in order. The first is a get-settings request that locks each brimeria.*
    ''' setting. The second is the transform's own request, with each such save-settings entry
    ''' marked lock=false. Returns False when the element is missing or holds no matching setting.
    ''' </summary>
    Private Function MakeLockSettingSave(ByRef objSettsReqElm As MSXML2.IXMLDOMElement) As Boolean
        Dim objNodeElm As MSXML2.IXMLDOMElement
        Dim objChildElm As MSXML2.IXMLDOMElement
        Dim objGetElm As MSXML2.IXMLDOMElement
        Dim objRespElm As MSXML2.IXMLDOMElement
        Dim objSetsColl As MSXML2.IXMLDOMNodeList
        Dim objReqDoc As MSXML2.DOMDocument60 = New DOMDocument60

        MakeLockSettingSave = False

        If objSettsReqElm Is Nothing Then Exit Function
        ' Only settings with a tb-id and a type starting with "brimeria." take part in the
        ' lock-and-save exchange.
        objSetsColl = objSettsReqElm.selectNodes("save-settings[@tb-id and starts-with(@type, 'brimeria.')]")

        If objSetsColl.length = 0 Then Exit Function

        objNodeElm = CType(objReqDoc.appendChild(objReqDoc.createElement("request")), MSXML2.IXMLDOMElement)

        For Each objChildElm In objSetsColl

            objGetElm = rpU.InsertElm(objNodeElm, "get-settings")

            objGetElm.setAttribute("type", objChildElm.getAttribute("type"))

            objGetElm.setAttribute("tb-id", objChildElm.getAttribute("tb-id"))

            objGetElm.setAttribute("lock", "true")

            ' The save entries are marked in the same loop that builds the lock request, so both
            ' requests are ready before either is sent.
            objChildElm.setAttribute("lock", "false")

        Next

        ' The lock request must go first; the save that follows carries lock=false for the same
        ' settings.
        objRespElm = ftTransfer.fTools.Client.GetXMLFromServer(objNodeElm, , True)

        objRespElm = ftTransfer.fTools.Client.GetXMLFromServer(objSettsReqElm, , True)

        'we do not know if the setting changed or are not equal the current of the database, not verifying result

        MakeLockSettingSave = True

    End Function

    ''' <summary>
    ''' Builds one table's display XSLT from the tab-temp-work template and the table settings. It
    ''' then saves the result in a folder grouped by id, or queues it for upload. Returns False for
    ''' a missing row or pdk, a non-table type, an unknown document type, a template that fails to
    ''' load, or a failure in the column, totals or save steps.
    ''' </summary>
    Private Function CreateTableTemp(ByRef rowData As rowItem, ByRef objTabSettsElm As MSXML2.IXMLDOMElement, ByRef objAncTbElm As MSXML2.IXMLDOMElement, ByRef objAncTabSttElm As MSXML2.IXMLDOMElement) As Boolean
        Dim objTrElms As MSXML2.IXMLDOMNodeList
        Dim objSortElms As MSXML2.IXMLDOMNodeList
        Dim objTpNo As MSXML2.IXMLDOMNodeList
        Dim objTrElm As MSXML2.IXMLDOMElement
        Dim objThElm As MSXML2.IXMLDOMElement
        Dim objTrTemp As CdatTlsXML : objTrTemp = New CdatTlsXML
        Dim objColElm As MSXML2.IXMLDOMElement
        Dim objVarElm As MSXML2.IXMLDOMElement
        Dim objChildElm As MSXML2.IXMLDOMElement
        Dim objMnTrTpl As MSXML2.IXMLDOMElement
        Dim objRowFrom As MSXML2.IXMLDOMElement
        Dim objAuxTrElm As MSXML2.IXMLDOMElement
        Dim objFileElm As MSXML2.IXMLDOMElement
        Dim strVariableName As String
        Dim strTabAlias As String
        Dim strTemFolder As String
        Dim strTabDmdp As String
        Dim strTypePrf As String
        Dim strEosS As String
        Dim strDelimE As String = ""
        Dim intTwC As Short = 0
        Dim intIdx As Short
        Dim blnAnsT As Boolean
        Dim blnAtn As Boolean = False
        Dim blnForceInsertHeaders As Boolean = False
        Dim blnNoFor As Boolean
        Dim blnSepViewDtorTrHe As Boolean
        Dim blnRntCs As Boolean

        CreateTableTemp = False

        If rowData Is Nothing Then : Exit Function
        End If

        If rowData.pdkN = 0 Then : Exit Function
        End If

        If Not rowData.typeS = "t" Then : Exit Function
        End If

        ' Action tables take their document type from instead-doc-type and may lack a role
        ' document entry; other tables must have one.
        If rpU.GetAttribute(objTabSettsElm, "range-type") = "action" Then
            blnAtn = True

            strTypePrf = rpU.GetAttribute(objTabSettsElm, "instead-doc-type")

        Else
            strTypePrf = rpU.GetAttribute(objTabSettsElm, "doc-type")

        End If

        objColElm = mobjRlDocLst.SelectSingleNode("/*/role-doc-list/document[@name='" & strTypePrf & "']")

        If objColElm Is Nothing And Not blnAtn Then

            Call MakeError(ftLang("CblvToolBrimeriaCreator", 3, 4) & strTypePrf & ftLang("CblvToolBrimeriaCreator", 3, 4, 2) & rpU.GetAttribute(objTabSettsElm, "label") & ftLang("CblvToolBrimeriaCreator", 3, 4, 3), "CreateTableTemp", 369)
            Exit Function
        End If

        If Not objTrTemp.Load("tool-temp", , , , "special:tab-temp-work") Then
            Call mobjError.AdoptContent(objTrTemp.Error_Renamed)
            mobjError.Description = ftLang("CblvToolBrimeriaCreator", 3, 5) & rowData.labelS & "'. " & mobjError.Description
            Exit Function
        End If

        ' colCount counts the visible columns: those with id-label and width above 0 that are
        ' neither discarded nor separator lines. InsertOneSumary uses it for the totals colspan.
        Call Uts.SetXsltVar(objTrTemp.DOM, "colCount", CStr(objTabSettsElm.selectNodes("select[1]/columns/column[@id-label and not(@discarted[.='true']) and not(@separ-line='true') and @width[. > 0]]").length), True)

        Call Uts.SetXsltVar(objTrTemp.DOM, "grpByPdk", IIf(Uts.ConvAttrToBln(objTabSettsElm, "grp-by-pdk"), "true()", "false()"), True)

        Call Uts.SetXsltVar(objTrTemp.DOM, "cutTextAt", rpU.GetChildNdAttr(objTabSettsElm, "view", "cut-text-at"))

        ' noView and ignoreItemVwType both read override-view-type, the first as a Boolean and the
        ' second only for the exact value 1.
        Call Uts.SetXsltVar(objTrTemp.DOM, "noView", IIf(Uts.ConvAttrToBln(objTabSettsElm, "override-view-type"), "true()", "false()"), True)

        Call Uts.SetXsltVar(objTrTemp.DOM, "ignoreItemVwType", IIf(rpU.GetAttribute(objTabSettsElm, "override-view-type") = "1", "true()", "false()"), True, False)

        Call Uts.SetXsltVar(objTrTemp.DOM, "skipTotalsTr", IIf(objTabSettsElm.selectSingleNode("view/sumary/*") Is Nothing, "true()", "false()"), True)

        Call Uts.SetXsltVar(objTrTemp.DOM, "tableName", rowData.nameS)

        Call Uts.SetXsltVar(objTrTemp.DOM, "tableId", CStr(rowData.idN))

        Call Uts.SetXsltVar(objTrTemp.DOM, "tabDocType", strTypePrf)
        'selGroups
        If rpU.GetAttribute(objTabSettsElm, "sel-groups-pdk") <> "" And Not objTabSettsElm.selectSingleNode("select[1][grouping[by-col]]") Is Nothing Then
            ' pdkName is set only when the table has a grouping pdk and its first select groups by
            ' a column.
            Call Uts.SetXsltVar(objTrTemp.DOM, "pdkName", rpU.GetAttribute(objTabSettsElm, "sel-groups-pdk"))

        End If
        'The db type of the table or view
        If rpU.GetAttribute(objColElm, "view-of") <> "" Then strTypePrf = rpU.GetAttribute(objColElm, "view-of")

        ' When the role document is a view of another type, tabDbType receives that type instead
        ' of the document type.
        Call Uts.SetXsltVar(objTrTemp.DOM, "tabDbType", strTypePrf)

        ' This manage type, together with the precount checks, decides whether the presort
        ' templates are kept below.
        strTabDmdp = rpU.GetChildNdAttr(objTabSettsElm, "view/sorting", "manage-type")

        ' Precount columns or precount rows require the presort pass.
        blnNoFor = objTabSettsElm.selectNodes("select[1]/columns/column[not(@discarted[.='true']) and *[local-name()='row-precount']]").length > 0

        objTpNo = objTabSettsElm.selectNodes("precounts/*/row")

        If objTpNo.length > 0 Then : blnNoFor = True
        End If

        ' Types starting with zero or next, including zero+ and next+, mark separated sorting.
        blnSepViewDtorTrHe = IIf(rpU.StartsWith(strTabDmdp, "zero") Or rpU.StartsWith(strTabDmdp, "next"), True, False)

        If strTabDmdp = "none" Or strTabDmdp = "sql" Then : blnForceInsertHeaders = True
        End If

        blnRntCs = IIf(rpU.GetAttribute(objTabSettsElm, "range-type") = "interface", True, False)

        ' Block sorting takes its delimiter from the select of the first sorting child that has
        ' attributes, minus the first character, so "$group" becomes "group".
        If rpU.GetChildNdAttr(objTabSettsElm, "view/sorting", "blocks") = "true" And objTabSettsElm.selectNodes("view/sorting/*[@*]").length > 0 Then
            'omit the "$" character from the delimiter field name
            strDelimE = Mid(rpU.GetChildNdAttr(objTabSettsElm, "view/sorting/*[@*]", "select"), 2)

            Call Uts.SetXsltVar(objTrTemp.DOM, "delimE", strDelimE)
            'Eliminar, en plantilla mainTotals, subcabeceras <th> de bloques vacíos
            If objTabSettsElm.selectNodes("view/sorting[@subheads='true']/*").length = 0 Then
                ' Without subheads, the block subheader row is removed from its template.
                objThElm = objTrTemp.SelectSingleNode("/*/*[@name='blockSubhead']/tr")
                If Not objThElm Is Nothing Then
                    objThElm.parentNode.removeChild(objThElm)
                End If
            End If
        End If

        If blnRntCs Then
            ' Interface tables iterate result/row in every branch of sortResult.
            objTrElms = objTrTemp.SelectNodes("/*/*[local-name()='template' and @name='sortResult']/*[local-name()='choose']/*/*[local-name()='for-each']")

            For Each objVarElm In objTrElms

                objVarElm.setAttribute("select", "result/row")

            Next

        End If

        strEosS = rpU.GetChildAttrText(objTabSettsElm, "view/row-filters/filter", "condition-express")

        If strEosS <> "" Then : strEosS = "[$tableRange='item' or (" & strEosS & ")]"
        End If

        ' Each ###row-filter### marker in the result templates is replaced. With the condition
        ' @amount>0 it becomes [$tableRange='item' or (@amount>0)]; without a condition the marker
        ' is removed.
        objTrElms = objTrTemp.SelectNodes("/*/*[local-name()='template' and starts-with(@match, 'result')]//*[contains(@select, '###row-filter###')]")

        For Each objVarElm In objTrElms
            objVarElm.setAttribute("select", Replace(objVarElm.getAttribute("select"), "###row-filter###", strEosS, , , vbTextCompare))

        Next

        ' Presort is kept for multiple parents that are not forced to show headers, for precounts
        ' and for zero/next sorting. Otherwise the Else branch removes every presort template.
        If (rowData.multipleS = "p" And Not blnForceInsertHeaders) Or (blnNoFor) Or (blnSepViewDtorTrHe) Then

            ' The template's sample row in the $prePhase=0 branch is replaced by the table's own
            ' row element when both exist; otherwise objTrElm keeps the sample, or Nothing.
            objMnTrTpl = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @name='rowPresort']/*/*[@test='$prePhase=0']/row")

            objTrElm = objTabSettsElm.selectSingleNode("row[@* or *]")

            If objTrElm Is Nothing Or objMnTrTpl Is Nothing Then
                objTrElm = objMnTrTpl
            Else
                objTrElm = objMnTrTpl.parentNode.appendChild(objTrElm.cloneNode(True))

                objMnTrTpl.parentNode.removeChild(objMnTrTpl)

                ' A dkey attribute on the copied row becomes pdk="{@pdk}", so each output row
                ' carries its source pdk.
                If Not IsDBNull(objTrElm.getAttribute("dkey")) Then
                    objTrElm.setAttribute("pdk", "{@pdk}")
                    objTrElm.removeAttribute("dkey")

                End If
            End If

            objChildElm = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @name='getDocTypeByResType']/*/*[local-name()='choose']")

            ' Interface tables call getDocTypeByResType and get one when clause per multiple
            ' child. Each clause maps type t-<auto_id> to that child's doc type, for example t-15
            ' to child 15's doc_type.
            If blnRntCs And Not objChildElm Is Nothing Then

                Call rpU.InsertXSLCallTemplate(objTrElm, "getDocTypeByResType", , , , , True, False, False)

                objTrElms = objTabSettsElm.selectNodes("/table-detail/multiple-children/x_item_shared")

                For Each objRowFrom In objTrElms

                    objAuxTrElm = rpU.InsertXSLWhen(objChildElm, "../@type='t-" & rpU.GetChildNdText(objRowFrom, "general/auto_id") & "'")

                    objAuxTrElm.text = rpU.GetChildNdText(objRowFrom, "table_properties/doc_type")

                Next

            ElseIf Not objChildElm Is Nothing Then
                ' Other tables drop the whole template that holds the choose, two levels up.
                objChildElm = objChildElm.parentNode.parentNode

                objChildElm.parentNode.removeChild(objChildElm)

            End If
            'Eliminar plantilla raiz con coincidencia respuesta SQL
            objMnTrTpl = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @match='/response/sql-query-result' and not(response)]")

            ' The response-less root templates for SQL and action results are removed, leaving the
            ' presort versions in place.
            If Not objMnTrTpl Is Nothing Then
                objMnTrTpl.parentNode.removeChild(objMnTrTpl)
            End If

            objMnTrTpl = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @match='/response/action/env:Envelope/env:Body/act:action-response/act:sorted-table' and not(response)]")

            If Not objMnTrTpl Is Nothing Then
                objMnTrTpl.parentNode.removeChild(objMnTrTpl)
            End If
            ' Sort keys with a non-empty select are copied, in order, just before the rowPresort
            ' call in the default sort branch.
            objMnTrTpl = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @name='sortResult']/*/*[contains(@test, 'default')]//*[@name='rowPresort']")

            If Not objMnTrTpl Is Nothing Then
                objSortElms = objTabSettsElm.selectNodes("view/sorting/*[@select[.!='']]")

                For intIdx = 0 To objSortElms.length - 1
                    objMnTrTpl.parentNode.insertBefore(objSortElms(intIdx).cloneNode(True), objMnTrTpl)
                Next

            End If
            'insert the row duplications
            Call InsertRowDuplication(objTabSettsElm, objTrElm)

            ' Each precount row group gets a when for its phase, numbered from 1, because phase 0
            ' is the main row output.
            objMnTrTpl = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @name='rowPresort']/*[local-name()='choose']")

            For intIdx = 0 To objTpNo.length - 1
                rpU.InsertXSLWhen(objMnTrTpl, "$prePhase=" & intIdx + 1).appendChild(objTpNo(intIdx).cloneNode(True))
            Next
        Else
            ' Without presort, the response-bearing SQL, sorted-table and action templates are
            ' removed, along with sortResult and rowPresort.
            objTrElm = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @match='/response/sql-query-result' and response]")

            If Not objTrElm Is Nothing Then
                objTrElm.parentNode.removeChild(objTrElm)
            End If

            objTrElm = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @match='/response/sorted-table']")

            If Not objTrElm Is Nothing Then
                objTrElm.parentNode.removeChild(objTrElm)
            End If

            objTrElm = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @match='/response/action/env:Envelope/env:Body/act:action-response/act:sorted-table' and response]")

            If Not objTrElm Is Nothing Then
                objTrElm.parentNode.removeChild(objTrElm)
            End If

            objTrElm = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @name='sortResult']")

            If Not objTrElm Is Nothing Then
                objTrElm.parentNode.removeChild(objTrElm)
            End If

            objTrElm = objTrTemp.SelectSingleNode("/*/*[local-name()='template' and @name='rowPresort']")

            If Not objTrElm Is Nothing Then
                objTrElm.parentNode.removeChild(objTrElm)
            End If
        End If

        'rowColor
        objColElm = objTrTemp.DOM.selectSingleNode("//*[local-name()='variable' and @name='rowColor']")

        ' A rowColor variable from the table view replaces the template's default. Colour texts
        ' starting with [transparent] become transparent, and a text such as red;bold keeps only
        ' red.
        If Not objColElm Is Nothing Then

            objChildElm = objTabSettsElm.selectSingleNode("view/*[local-name()='variable' and @name='rowColor']")

            If Not objChildElm Is Nothing Then

                objChildElm = objColElm.parentNode.insertBefore(objChildElm.cloneNode(True), objColElm)

                objTrElms = objChildElm.selectNodes("*/*[starts-with(., '[transparent]')]")

                For Each objTrElm In objTrElms

                    objTrElm.text = "transparent"

                Next

                objTrElms = objChildElm.selectNodes("*/*[contains(., ';')]")

                For Each objTrElm In objTrElms

                    objTrElm.text = rpU.SubstrBefore(objTrElm.text, ";")

                Next

                objColElm.parentNode.removeChild(objColElm)

            End If
        End If

        If Not blnAnsT Then
            ' Column templates go in first, then totals; a failure in either stops this table.
            If Not InsertColTemps(objTrTemp.DOM, objTabSettsElm, rowData.pdkN, intTwC, strDelimE) Then : Exit Function
            End If
        End If

        If Not blnAnsT Then : If Not SetTotals(objTrTemp.DOM, objTabSettsElm, strDelimE) Then : Exit Function
            End If
        End If
        'get xslt/visible row templates
        objTrElms = mobjSWTXsl.SelectNodes("/*/*[local-name()='template' and starts-with(@name, 't" & rowData.idN & "-')]")

        ' Row templates from shared-output-swt whose names start with t<id>- are appended; for id
        ' 42 this matches t42-x but not t420-x.
        For Each objVarElm In objTrElms

            objTrTemp.DocumentElement.appendChild(objVarElm.cloneNode(True))

        Next

        strTemFolder = ftTransfer.fTools.Tool.GetToolSetting("names", "tab-temp-prefix")
        strTabAlias = strTemFolder & rowData.idN & ".xsl"

        ' Templates are grouped in folders of 10000 ids. Id 4210 goes to the prefix plus 0000, and
        ' id 123456 to the prefix plus 0012, which is all digits but the last four, left-padded to
        ' four. The file name is the prefix plus the id plus .xsl.
        If rowData.idN < 10000 Then
            strTemFolder = strTemFolder & "0000"
        Else
            strVariableName = Left(CStr(rowData.idN), Len(CStr(rowData.idN)) - 4)
            strTemFolder = strTemFolder & Right("0000" & strVariableName, 4)

        End If

        If mblnHttpSave Then
            objFileElm = rpU.InsertElm(mobjCxFilesElm, "file")

            ' Files for ids below 10000 keep the default tab0000 path set on save-files.
            If Not rowData.idN < 10000 Then : objFileElm.setAttribute("path", mstrComeXslt & "/" & strTemFolder)
            End If

            ' The template's root element is moved into the file element, so objTrTemp no longer
            ' holds it afterwards.
            objFileElm.appendChild(objTrTemp.DocumentElement)
            objFileElm.setAttribute("name", strTabAlias)

        Else

            ' Local saves go to web root\brimeria subfolder\xslt subfolder\group folder\file.
            strTemFolder = ftTransfer.fTools.Tool.GetToolSetting("subfolders", "brimeria") & "\" & ftTransfer.fTools.Tool.GetToolSetting("subfolders", "xslt") & "\" & strTemFolder

            ' Local saves go to the web root, then the brimeria and xslt subfolders, then the
            ' group folder.
            If Not objTrTemp.SaveAs(ftTransfer.fTools.data.Settings.ActualServerWebRootFld & "\" & strTemFolder & "\" & strTabAlias) Then
                Call mobjError.AdoptContent(objTrTemp.Error_Renamed)
                mobjError.Description = ftLang("CblvToolBrimeriaCreator", 3, 5) & rowData.labelS & "'. " & mobjError.Description
                Exit Function
            End If

        End If

        CreateTableTemp = True
    End Function

    ''' <summary>
    ''' Fills the table template in place. Each visible column gets a header cell, a data cell, a
    ''' row attribute and a column template. Separator-line content, tool data attributes and
    ''' select-cell content are added afterwards. Returns False when a column has no definition in
    ''' the view or a called template cannot be found.
    ''' </summary>
    Private Function InsertColTemps(ByRef objTemp As MSXML2.DOMDocument60, ByRef objTabSettsElm As MSXML2.IXMLDOMElement, ByRef lngTabPdk As Long, ByRef intToolsWidth As Short, ByVal strDlmE As String) As Boolean
        Dim objDataElm As MSXML2.IXMLDOMElement
        Dim objMainThElm As MSXML2.IXMLDOMElement
        Dim objClmnDt As MSXML2.IXMLDOMElement
        Dim objEntsion As MSXML2.IXMLDOMElement
        Dim objTpElm As MSXML2.IXMLDOMElement
        Dim objColmToS As MSXML2.IXMLDOMElement
        Dim objVlTagTpl As MSXML2.IXMLDOMElement
        Dim objCopTag As MSXML2.IXMLDOMElement
        Dim objRwSpTag As MSXML2.IXMLDOMElement
        Dim objHeadTrElm As MSXML2.IXMLDOMElement
        Dim objSpanElm As MSXML2.IXMLDOMElement
        Dim objVlRwAt As MSXML2.IXMLDOMElement
        Dim objVlRr1 As MSXML2.IXMLDOMElement
        Dim objTfSv As MSXML2.IXMLDOMElement
        Dim objColSt As MSXML2.IXMLDOMElement
        Dim objRwVr As MSXML2.IXMLDOMElement
        Dim objToolElm As MSXML2.IXMLDOMElement
        Dim objAuxElm As MSXML2.IXMLDOMElement
        Dim objt1 As MSXML2.IXMLDOMNodeList
        Dim objAnotAno As MSXML2.IXMLDOMNode
        Dim objDaAl As MSXML2.IXMLDOMNode
        Dim strLabel As String
        Dim strName As String
        Dim strWidth As String
        Dim strLabelN As String = ""
        Dim strCritery As String
        Dim strDetName As String
        Dim strMainTitle As String = ""
        Dim strSubTitle As String = ""
        Dim blnChn1 As Boolean
        Dim blnO1 As Boolean
        Dim blnO2 As Boolean
        Dim blnDataAtt As Boolean
        Dim blnExEnc As Boolean
        Dim blnAttRuEve As Boolean
        Dim blnRsDn As Boolean
        Dim blnRntCs As Boolean
        Dim intTwC As Short
        Dim lngUw As Long
        Dim lngXDP As Long = 0
        Dim lngLDP As Long = 0

        InsertColTemps = False

        ' objColmToS is the row output and objVlTagTpl the tr output inside the result/row
        ' template; both receive content for each column.
        objColmToS = objTemp.selectSingleNode("/*/*[local-name()='template' and @match='result/row']/*[@test]/*[local-name()='choose']/*/row")

        objVlTagTpl = objTemp.selectSingleNode("/*/*[local-name()='template' and @match='result/row']/*[@test]/*[local-name()='choose']/*/tr")
        ' col-temp-sample is cloned once per column and removed at the end.
        objRwVr = objTemp.selectSingleNode("/*/*[local-name()='template' and @name='col-temp-sample']")

        objTfSv = Nothing

        objColSt = Nothing

        blnO1 = HasAnyChild(lngTabPdk, True)

        blnAttRuEve = Uts.ConvAttrToBln(objTabSettsElm, "open-parent-replacing")

        blnRsDn = IIf(rpU.GetChildNdAttr(objTabSettsElm, "view/sorting", "resort-denied") = "true", True, False)

        blnRntCs = IIf(rpU.GetAttribute(objTabSettsElm, "grp-by-pdk") = "1", True, False)

        objDataElm = objTemp.selectSingleNode("/*/*[local-name()='template' and @match='result/row/@*']/*[local-name()='for-each']/*[local-name()='choose']")

        objHeadTrElm = objTemp.selectSingleNode("/*/*[local-name()='template' and starts-with(@match, 'result')]/*[local-name()='choose']/*/table/*[local-name()='if']/thead/tr")
        ' The select cell exists only when $selects=1; it later gets a rowspan and white-space
        ' content.
        objCopTag = rpU.InsertXSLIf(objVlTagTpl, "$selects=1")
        objRwSpTag = rpU.InsertElm(objCopTag, "td", True)

        objRwSpTag.setAttribute("class", "select")

        ' Columns here need id-label and a width attribute and must be neither discarded nor
        ' separator lines. Unlike colCount, width 0 still counts.
        objt1 = objTabSettsElm.selectNodes("select[1]/columns/column[@id-label and not(@separ-line='true') and @width and not(@discarted[.='true'])]")

        blnO2 = objTabSettsElm.selectNodes("select[1]/columns/column[@id-label and not(@discarted[.='true']) and @separ-line='true']").length > 0

        For intTwC = 0 To objt1.length - 1

            objAuxElm = objt1(intTwC)

            'Columns
            strLabel = rpU.GetAttribute(objAuxElm, "col-label")

            strName = rpU.GetAttribute(objAuxElm, "id-label")

            strWidth = rpU.GetAttribute(objAuxElm, "width")
            lngUw = rpU.ConvStrToLngLng(strWidth)

            ' A width of 0 or less means the column is hidden in the table.
            blnChn1 = lngUw <= 0

            ' blnO1 marks a column hidden on the parent. It is true when the column is hidden or
            ' hide-on-parent is true, unless show-on-parent is true.
            blnO1 = rpU.GetAttribute(objAuxElm, "show-on-parent") <> "true" And (blnChn1 Or rpU.GetAttribute(objAuxElm, "hide-on-parent") = "true")

            ' The column's definition is the call-template inside the view's when that matches
            ' name()='<id-label>' or position()=<index+1>; for the third column that is
            ' position()=3.
            objClmnDt = objTabSettsElm.selectSingleNode("view/*[local-name()='choose']/*[local-name()='when' and not(@discarted[.='true']) and (@test=""name()='" & strName & "'"" or @test=""position()=" & intTwC + 1 & """)]//*[local-name()='call-template']")

            If objClmnDt Is Nothing Then
                Call MakeError(ftLang("CblvToolBrimeriaCreator", 3, 6) & strName & ftLang("CblvToolBrimeriaCreator", 3, 6, 2) & rpU.GetAttribute(objTabSettsElm, "label"), "InsertColTemps", 369)
                Exit Function
            End If

            blnDataAtt = False

            blnExEnc = False

            If LCase(objClmnDt.parentNode.nodeName) = "span" Then : blnExEnc = True
            End If

            ' A column hidden both ways gets no cell, only an optional data attribute. Example:
            ' width 0 with show-on-parent true gives ($tableRange='item' or $tableRange='column')
            ' plus the colsVertical check. Width 80 with hide-on-parent true uses data in place of
            ' item.
            If blnChn1 And blnO1 Then
                blnDataAtt = True : strCritery = ""
            ElseIf blnChn1 Or blnO1 Then
                strCritery = "($tableRange='" & IIf(blnChn1, "item", "data") & "' or $tableRange='column') and contains($colsVertical, '|" & strName & "|')"
            Else
                strCritery = "contains($colsVertical, '|" & strName & "|')"

            End If

            If strCritery = "" Then
                objTpElm = Nothing
                objMainThElm = Nothing
                objVlRr1 = Nothing
            Else
                'Insert header and data cells
                objTpElm = rpU.InsertElm(rpU.InsertXSLIf(objVlTagTpl, strCritery), "td")

                objMainThElm = rpU.InsertElm(rpU.InsertXSLIf(objHeadTrElm, strCritery), "th")

                objVlRr1 = rpU.InsertXSLAttribute(rpU.InsertXSLIf(objColmToS, strCritery), strName)
                'data Id for evaluation
                objMainThElm.setAttribute("data-id", strName)
                objTpElm.setAttribute("data-id", strName)

                If Not objMainThElm Is Nothing Then
                    ' data-type comes from the definition's template name: _date gives date and
                    ' _curr gives numb. Other names fall back to the column's d-type.
                    Select Case Left(rpU.GetAttribute(objClmnDt, "name"), 5)
                        Case "_numb", "_bool", "_date", "_time", "_varc", "_text", "_char"
                            objMainThElm.setAttribute("data-type", Mid(rpU.GetAttribute(objClmnDt, "name"), 2, 4))
                        Case "_curr"
                            objMainThElm.setAttribute("data-type", "numb")
                        Case Else
                            objMainThElm.setAttribute("data-type", rpU.GetAttribute(objAuxElm, "d-type"))
                    End Select

                    objMainThElm.setAttribute("data-width", rpU.GetAttribute(objAuxElm, "width"))
                    'Header
                    objMainThElm.text = strLabel

                End If
            End If

            ' A column used by a row-prop-* tool attribute or a pl-ext data value, or marked
            ' reqd-on-data, always gets data-<name>="{@name}" on both outputs. That replaces the
            ' forced path below.
            objAnotAno = objTabSettsElm.selectSingleNode("view/brimeria/tool/@*[starts-with(name(), 'row-prop-') and .='$" & strName & "']")
            objDaAl = objTabSettsElm.selectSingleNode("view/brimeria/tool/pl-ext/data/@value[.='$" & strName & "']")

            If (Not objAnotAno Is Nothing Or Not objDaAl Is Nothing) Or rpU.GetAttribute(objAuxElm, "reqd-on-data") = "true" Then
                objVlTagTpl.setAttribute("data-" & strName, "{@" & strName & "}")
                objColmToS.setAttribute("data-" & strName, "{@" & strName & "}")
                blnDataAtt = False
            End If

            ' Otherwise, columns hidden both ways emit their data attribute only under
            ' $forceDataAtts='yes'. Each output gets one shared if for this, created on first
            ' need.
            If blnDataAtt Then
                If objColSt Is Nothing Then objColSt = rpU.InsertXSLIf(objColmToS, "$forceDataAtts='yes'", True)

                If objTfSv Is Nothing Then objTfSv = rpU.InsertXSLIf(objVlTagTpl, "$forceDataAtts='yes'", True)

                Call rpU.InsertXSLCallTemplate(rpU.InsertXSLAttribute(objColSt, "data-" & strName), strName)

                Call rpU.InsertXSLCallTemplate(rpU.InsertXSLAttribute(objTfSv, "data-" & strName), strName)
            End If

            ' A visible cell shows the column template in a span and exposes @name as data-value
            ' in column range. The row output gets the same value through variable r<name>.
            If Not objTpElm Is Nothing Then
                Call rpU.InsertXSLValueOf(rpU.InsertXSLAttribute(rpU.InsertXSLIf(objTpElm, "$tableRange='column'"), "data-value"), "@" & strName)

                objSpanElm = rpU.InsertElm(objTpElm, "span")

                Call rpU.InsertXSLCallTemplate(objSpanElm, strName)

                Call rpU.InsertXSLCallTemplate(rpU.InsertXSLVariable(objVlRr1, "r" & strName, ""), strName)

                Call rpU.InsertXSLValueOf(objVlRr1, "$r" & strName)
            End If

            ' Only columns with a positive width, or the block delimiter column, get a when in the
            ' attribute template.
            If lngUw > 0 Or strDlmE = strName Then
                Call rpU.InsertXSLCallTemplate(rpU.InsertXSLWhen(objDataElm, "$attName='" & strName & "'"), strName, "insertLabel", "$insertLabel")
            End If

            'column template creation
            objCopTag = objTemp.documentElement.appendChild(objRwVr.cloneNode(True))

            ' The clone is named after the column, tests and iterates @<name>, and receives a copy
            ' of the definition call.
            objCopTag.setAttribute("name", strName)
            'Select On Data value
            objCopTag.selectSingleNode("*[local-name()='choose']/*[local-name()='when' and not(@discarted[.='true'])]/@test").text = "@" & strName
            objCopTag.selectSingleNode("*[local-name()='choose']/*[local-name()='when' and not(@discarted[.='true'])]/*[local-name()='for-each']/@select").text = "@" & strName

            objClmnDt = objCopTag.selectSingleNode("*[local-name()='choose']/*[local-name()='when' and not(@discarted[.='true'])]/*[local-name()='for-each']").appendChild(objClmnDt.cloneNode(True))

            strDetName = rpU.GetAttribute(objClmnDt, "name")

            ' colWidth is passed unless the template name is exactly five characters starting with
            ' _, such as _numb.
            If Left(strDetName, 1) <> "_" Or Not Len(strDetName) = 5 Then
                Call rpU.InsertXSLWithParam(objClmnDt, "colWidth", CStr(rpU.ConvStrToInt(rpU.GetAttribute(objAuxElm, "width"))))
            End If

            'asigns <label>: <data>
            objCopTag.selectSingleNode("*[@test='$insertLabel']/span").text = strLabel & IIf(strLabel = "", "", ": ")

            If Not objClmnDt Is Nothing Then

                ' The called template, and everything it calls, is copied into objTemp.
                If Not SetColTemplate(rpU.GetAttribute(objClmnDt, "name"), objTemp, CStr(objTabSettsElm.getAttribute("label"))) Then Exit Function

            End If

        Next
        'Insert the freeCells in the main title
        If blnO2 Then
            ' Separator-line columns are collected into strLabelN, such as (a)(b), plus
            ' pipe-joined titles and types. In titles, pipes become ; and apostrophes become ´
            ' because the values go into single-quoted XSLT strings.
            objt1 = objTabSettsElm.selectNodes("select[1]/columns/column[@separ-line='true' and not(@discarted[.='true']) and @id-label and @col-label]")
            For Each objAuxElm In objt1

                strLabelN = strLabelN & "(" & objAuxElm.getAttribute("id-label") & ")"

                strMainTitle = strMainTitle & IIf(strMainTitle = "", "", "|") & Replace(Replace(objAuxElm.getAttribute("col-label"), "|", ";", , , vbTextCompare), "'", "´", , , vbTextCompare)

                strSubTitle = strSubTitle & IIf(strSubTitle = "", "", "|") & objAuxElm.getAttribute("d-type")

            Next

            'beforeLastTdVertD1 (insert the rowspan)
            rpU.InsertXSLAttribute(rpU.InsertXSLIf(objRwSpTag, "@*[contains('" & strLabelN & "', concat('(', name(), ')')) and .!='']"), "rowspan").text = "2"

            ' data-line-2 is true when separator lines are not off and any listed attribute has a
            ' value, and false otherwise. The rowspan of 2 on the select cell uses the same test.
            objVlRwAt = rpU.InsertXSLChooseAndWhen(rpU.InsertXSLAttribute(objVlTagTpl, "data-line-2", True), "not($separLineOff='yes') and @*[contains('" & strLabelN & "', concat('(', name(), ')')) and .!='']", True, False, "", "")
            objVlRwAt.text = "true"
            objVlRwAt.nextSibling.text = "false"

        End If
        'white space
        Call rpU.InsertXSLValueOf(objRwSpTag, "$emptyChar")

        objTpElm = objVlTagTpl.firstChild

        ' Tool entries of type item*, prev* and form-input become data attributes. Item and prev
        ' types are numbered separately, so item-edit, prev-x, item-del give item_edit_1,
        ' prev_x_1, item_del_2. A form-input uses its own name.
        objt1 = objTabSettsElm.selectNodes("view/brimeria/tool[starts-with(@type, 'item') or starts-with(@type, 'prev') or @type='form-input']")

        intTwC = 0
        For Each objToolElm In objt1
            If objToolElm.getAttribute("type") = "form-input" Then
                strCritery = CStr(objToolElm.getAttribute("name"))
            ElseIf rpU.StartsWith(CStr(objToolElm.getAttribute("type")), "item") Then
                lngXDP = lngXDP + 1
                strCritery = Replace(CStr(objToolElm.getAttribute("type")), "-", "_") & "_" & lngXDP
            Else
                lngLDP = lngLDP + 1
                strCritery = Replace(CStr(objToolElm.getAttribute("type")), "-", "_") & "_" & lngLDP
            End If

            strDetName = rpU.GetAttribute(objToolElm, "condition-express")

            strLabel = rpU.GetAttribute(objToolElm, "condition-express-2")

            objMainThElm = Nothing

            ' Hidden unavailability always writes data-<tool>, choosing between true and hidden by
            ' the condition; an empty condition becomes true().
            If rpU.GetAttribute(objToolElm, "manner-of-unav") = "hidden" Then

                If Trim(strDetName) = "" Then : strDetName = "true()"
                End If

                objMainThElm = rpU.InsertXSLAttribute(objVlTagTpl, "data-" & strCritery, True)

                objVlRwAt = rpU.InsertXSLChooseAndWhen(objMainThElm, strDetName, True, False, "true", "hidden")

            ElseIf Trim(strDetName) <> "" Then

                ' Without a second condition, the attribute is written as true only when the
                ' condition holds. With one, a choose writes true for the first condition and
                ' hidden for the second.
                If Trim(strLabel) = "" Then

                    objMainThElm = rpU.InsertXSLIf(objVlTagTpl, strDetName, True)

                    rpU.InsertXSLAttribute(objMainThElm, "data-" & strCritery).text = "true"
                Else
                    'Get/Set choose and when template for conditional value in data tag attribute
                    objMainThElm = rpU.InsertXSLChooseAndWhen(objVlTagTpl, strDetName, False, True, "", "").parentNode

                    rpU.InsertXSLAttribute(objMainThElm.firstChild, "data-" & strCritery).text = "true"

                    rpU.InsertXSLAttribute(rpU.InsertXSLWhen(objMainThElm, strLabel), "data-" & strCritery).text = "hidden"

                End If

            End If

            ' The same conditional attribute is copied to the row output.
            If Not objMainThElm Is Nothing Then : objColmToS.appendChild(objMainThElm.cloneNode(True))
            End If

            intTwC = intTwC + 1
        Next

        ' _separ_line is called in two places: in the tr's parent when lines are on, and inside
        ' the tr when they are off.
        If blnO2 Then

            objMainThElm = rpU.InsertXSLIf(objVlTagTpl.parentNode, "not($separLineOff='yes')")

            objEntsion = rpU.InsertXSLCallTemplate(objMainThElm, "_separ_line")

            Call rpU.InsertXSLWithParam(objEntsion, "idLabel", "'" & strLabelN & "'")

            Call rpU.InsertXSLWithParam(objEntsion, "title", "'" & strMainTitle & "'")

            Call rpU.InsertXSLWithParam(objEntsion, "dType", "'" & strSubTitle & "'")

            objEntsion = rpU.InsertXSLCallTemplate(rpU.InsertXSLIf(objVlTagTpl, "$separLineOff='yes'"), "_separ_line")

            Call rpU.InsertXSLWithParam(objEntsion, "idLabel", "'" & strLabelN & "'")

            Call rpU.InsertXSLWithParam(objEntsion, "title", "'" & strMainTitle & "'")

            Call rpU.InsertXSLWithParam(objEntsion, "dType", "'" & strSubTitle & "'")

        End If

        ' Removes the sample column template, since only its named clones are used.
        objTemp.documentElement.removeChild(objRwVr)

        InsertColTemps = True

    End Function

    ''' <summary>
    ''' Copies a named template into objTemp, looking first in the special column templates and then
    ''' in the shared wtb styles. It then recursively copies every template the copy calls. A
    ''' template already present returns True at once, which also stops repeated or circular calls.
    ''' </summary>
    Private Function SetColTemplate(ByRef strTempName As String, ByRef objTemp As MSXML2.DOMDocument60, Optional ByRef strTabLbl As String = "") As Boolean

        Dim objNowNode As MSXML2.IXMLDOMElement
        Dim objChildElm As MSXML2.IXMLDOMElement

        SetColTemplate = False

        If Not objTemp.selectSingleNode("/*/*[local-name()='template' and @name='" & strTempName & "']") Is Nothing Then

            SetColTemplate = True

        Else
            objNowNode = mobjSCTXsl.SelectSingleNode("/*/*[local-name()='template' and @name='" & strTempName & "']")

            If objNowNode Is Nothing Then
                objNowNode = mobjWtbXsl.SelectSingleNode("/*/*[local-name()='template' and @name='" & strTempName & "']")

                If objNowNode Is Nothing Then
                    Call MakeError(ftLang("CblvToolBrimeriaCreator", 3, 7) & strTempName & ftLang("CblvToolBrimeriaCreator", 3, 7, 2) & strTabLbl & ").", "SetColTemplate", 369) : Exit Function
                End If
            End If

            objNowNode = objTemp.documentElement.appendChild(objNowNode.cloneNode(True))
            'Add call-template child templates
            For Each objChildElm In objNowNode.selectNodes(".//*[local-name()='call-template' and @name]")

                If Not SetColTemplate(CStr(objChildElm.getAttribute("name")), objTemp, strTabLbl) Then : Exit Function
                End If
            Next

            SetColTemplate = True
        End If

    End Function

    ''' <summary>
    ''' Lets a row be output extra times, once per row-add that has a condition and a do-var. The
    ''' row moves into a named template rowPresortAddTemp, which takes one string param per do-var.
    ''' A call to that template takes the row's place, and each add gets a conditional call passing
    ''' its do-var as 'true'. Nothing changes when no add qualifies.
    ''' </summary>
    Private Sub InsertRowDuplication(ByRef objTabSettsElm As MSXML2.IXMLDOMElement, ByRef objRowElm As MSXML2.IXMLDOMElement)
        Dim objRowSortsElms As MSXML2.IXMLDOMNodeList
        Dim objDorceElm As MSXML2.IXMLDOMElement
        Dim objCallElm As MSXML2.IXMLDOMElement
        Dim objMainElm As MSXML2.IXMLDOMElement
        Dim objAuxElm As MSXML2.IXMLDOMElement
        Dim objSaveElm As MSXML2.IXMLDOMElement
        Dim objOrigElm As MSXML2.IXMLDOMElement
        Dim strDoVarNam As String
        Dim strTmNam As String
        Dim strSibAxis As String
        Dim objRoSrc As MSXML2.IXMLDOMElement

        objRowSortsElms = objTabSettsElm.selectNodes("view/row-adds/add[@condition-express[.!=''] and phase/do-source/do-var[@name[.!='']]]")
        objOrigElm = objRowElm.ownerDocument.documentElement

        strTmNam = "rowPresortAddTemp"

        If objRowSortsElms.length = 0 Then : Exit Sub
        End If

        ' The call is created at the end of the row's parent and then moved just before the row,
        ' so it takes the row's place.
        objMainElm = objRowElm.parentNode.insertBefore(rpU.InsertXSLCallTemplate(objRowElm.parentNode, strTmNam), objRowElm)

        objSaveElm = rpU.InsertElm(objOrigElm, "xsl:template")
        objSaveElm.setAttribute("name", strTmNam)

        For Each objRoSrc In objRowSortsElms
            Call rpU.InsertXSLParam(objSaveElm, rpU.GetChildNdAttr(objRoSrc, "phase/do-source/do-var", "name"), "''")
        Next

        ' The row leaves the presort template and becomes the body of the new template.
        objRowElm = objSaveElm.appendChild(objRowElm)

        ' The new template goes right after the template that held the row, or stays last when
        ' that template is last.
        objAuxElm = objMainElm.selectSingleNode("ancestor::*[local-name()='template'][1]/following-sibling::*[1]")


        If Not objAuxElm Is Nothing Then

            objSaveElm = objOrigElm.insertBefore(objSaveElm, objAuxElm)

        End If
        'insert row-pdk variable
        Call rpU.InsertXSLVariable(objMainElm.parentNode, "row-pdk", "@pdk[.!='']", , True)

        For Each objRoSrc In objRowSortsElms
            strDoVarNam = rpU.GetChildNdAttr(objRoSrc, "phase/do-source/do-var", "name")

            objDorceElm = rpU.InsertXSLIf(objMainElm.parentNode, CStr(objRoSrc.getAttribute("condition-express")))

            ' A by-pdk add emits its extra row once per pdk group, when the condition holds and
            ' the neighbouring row is missing or has another pdk. The neighbour is the preceding
            ' row for insert-before, otherwise the following one. Rows with pdks 5,5,7 and
            ' insert-before get extras before the first 5 and before 7.
            If rpU.GetBoolAttr(objRoSrc, "by-pdk") Then

                strSibAxis = IIf(rpU.GetBoolAttr(objRoSrc, "insert-before"), "preceding", "following")
                'Defines the respective previous sibling row
                Call rpU.InsertXSLVariable(objDorceElm, strSibAxis & "-" & strDoVarNam, strSibAxis & "-sibling::row[1]")


                objAuxElm = rpU.InsertXSLIf(objDorceElm, "not($" & strSibAxis & "-" & strDoVarNam & ") or $" & strSibAxis & "-" & strDoVarNam & "/@pdk[.!=$row-pdk]")

                objCallElm = rpU.InsertXSLCallTemplate(objAuxElm, strTmNam, , , , , , , False)
            Else
                objCallElm = rpU.InsertXSLCallTemplate(objDorceElm, strTmNam)
            End If

            ' insert-before moves the conditional block ahead of the main call, so the extra row
            ' comes before the normal one.
            If rpU.GetBoolAttr(objRoSrc, "insert-before") Then
                objDorceElm = objMainElm.parentNode.insertBefore(objDorceElm, objMainElm)
            End If

            Call rpU.InsertXSLWithParam(objCallElm, strDoVarNam, "'true'")

        Next
    End Sub

    ''' <summary>
    ''' Builds the totals rows from the table's sumary and subtotals settings. A table whose sumary
    ''' has no SPAN gets no totals and still returns True. Otherwise both the mainTotals and
    ''' blockSubtotals templates must exist with a tr.
    ''' </summary>
    Private Function SetTotals(ByRef objTemp As MSXML2.DOMDocument60, ByRef objAncTabSttElm As MSXML2.IXMLDOMElement, ByRef strDelimE As String) As Boolean
        Dim objCldElms As MSXML2.IXMLDOMNodeList
        Dim strColWord1 As String
        Dim strColWord2 As String
        Dim intTwC As Short

        Dim objSub1TbElm As MSXML2.IXMLDOMElement
        Dim objSub2TbElm As MSXML2.IXMLDOMElement
        Dim objMain1ThElm As MSXML2.IXMLDOMElement
        Dim objMain2ThElm As MSXML2.IXMLDOMElement

        strColWord1 = ""
        strColWord2 = ""
        intTwC = 0

        objSub1TbElm = objAncTabSttElm.selectSingleNode("view/sumary[.//SPAN]")

        If objSub1TbElm Is Nothing Then
            SetTotals = True
            Exit Function
        End If

        objSub2TbElm = objAncTabSttElm.selectSingleNode("view/subtotals[.//SPAN]")
        objMain1ThElm = objTemp.selectSingleNode("/*/*[local-name()='template' and @name='mainTotals' and tr]")
        objMain2ThElm = objTemp.selectSingleNode("/*/*[local-name()='template' and @name='blockSubtotals' and tr]")

        If objMain1ThElm Is Nothing Or objMain2ThElm Is Nothing Then
            Call MakeError(ftLang("CblvToolBrimeriaCreator", 3, 8), "SetTotals", 369) : Exit Function
        End If

        'count
        If Not objSub1TbElm.selectSingleNode(".//*[contains(@select,'$count')]") Is Nothing Then

            ' A $count in the summary adds a count variable over the rows in mainTotals.
            Call rpU.InsertXSLVariable(objMain1ThElm, "count", "count(row)")

        End If

        ' Same visible-column filter as colCount, so the cells for each column line up with the
        ' header.
        objCldElms = objAncTabSttElm.selectNodes("select[1]/columns/column[@id-label and not(@discarted[.='true']) and not(@separ-line='true') and @width[. > 0]]")
        'sumary
        Call InsertOneSumary(objSub1TbElm, objMain1ThElm.selectSingleNode("tr"), (objSub1TbElm.selectSingleNode("./TABLE/TR") Is Nothing), objCldElms, True)

        'Row for Total, Subtotals and averages
        If strDelimE <> "" And Not (objSub2TbElm Is Nothing) Then
            'Sub totals
            If rpU.GetAttribute(objSub1TbElm, "subtotals") = "true" Then

                ' Subtotals are built only with block sorting, a subtotals element and sumary
                ' subtotals="true". The single-cell choice here is also taken from the sumary
                ' layout.
                Call InsertOneSumary(objSub2TbElm, objMain2ThElm.selectSingleNode("tr"), (objSub1TbElm.selectSingleNode("./TABLE/TR") Is Nothing), objCldElms, False)

            End If
        End If

        SetTotals = True

    End Function

    ''' <summary>
    ''' Adds totals cells to a tr. It uses one cell spanning $colCount + $selects when the summary
    ''' has no table rows; otherwise it adds one cell per visible column under the colsVertical
    ''' check. Each column's content comes from the SPAN with its col name that holds a value-of
    ''' whose select is longer than two characters.
    ''' </summary>
    Private Sub InsertOneSumary(ByRef objSumsSettElm As MSXML2.IXMLDOMElement, ByRef objTrElm As MSXML2.IXMLDOMElement, ByVal blnOneTd As Boolean, ByRef objColNdLst As MSXML2.IXMLDOMNodeList, Optional ByVal blnClearResults As Boolean = False)
        Dim objColInfo As MSXML2.IXMLDOMElement
        Dim objTbElm As MSXML2.IXMLDOMElement
        Dim objAuxElm As MSXML2.IXMLDOMElement
        Dim strColName As String
        Dim strResColElm As String
        Dim objSpanElm As MSXML2.IXMLDOMElement
        Dim objLblSpanElm As MSXML2.IXMLDOMElement

        If objSumsSettElm Is Nothing Or objTrElm Is Nothing Then : Exit Sub
        End If

        If blnOneTd Then
            objTbElm = rpU.InsertElm(objTrElm, "td")

            objTbElm.setAttribute("colspan", "{$colCount + $selects}")

        End If

        For Each objColInfo In objColNdLst
            strColName = objColInfo.getAttribute("id-label")

            If Not blnOneTd Then
                objTbElm = rpU.InsertElm(rpU.InsertXSLIf(objTrElm, "contains($colsVertical, '|" & strColName & "|')"), "td")

            End If

            objAuxElm = objSumsSettElm.selectSingleNode(".//SPAN[@col='" & strColName & "' and .//*[local-name()='value-of' and @select[string-length(.)>2]]]")

            If objAuxElm Is Nothing Then

                If Not blnOneTd Then
                    Call rpU.InsertXSLValueOf(objTbElm, "$emptyChar")
                End If
            Else
                'Insercion del texto
                strResColElm = Trim(rpU.GetChildNdText(objAuxElm, "*[local-name()='text'][1]"))

                ' A soft hyphen (character 173) counts as no label.
                If strResColElm <> "" And strResColElm <> ChrW(173) Then
                    objSpanElm = rpU.InsertElm(objTbElm, "span")
                    objSpanElm.setAttribute("class", "label")

                    objSpanElm.text = strResColElm
                End If
                'Insercion del valor XSLT
                objLblSpanElm = rpU.InsertElm(objTbElm, "span")

                objLblSpanElm.setAttribute("class", "bolder")

                ' Everything except the leading text node goes into a bolder span after the label.
                For Each objSpanElm In objAuxElm.selectNodes("*[not(local-name()='text' and position()=1)]")

                    objLblSpanElm.appendChild(objSpanElm.cloneNode(True))

                Next

            End If

        Next
        ' In main totals, result/ is stripped from value-of selects, so sum(result/row/@x) becomes
        ' sum(row/@x), matching the count(row) context.
        If blnClearResults Then
            For Each objSpanElm In objTrElm.selectNodes(".//*[local-name()='value-of' and contains(@select,'result/')]")

                objSpanElm.setAttribute("select", Replace(objSpanElm.getAttribute("select"), "result/", "", , , vbTextCompare))

            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the first undeleted row for an id, or Nothing when the query returns nothing.
    ''' </summary>
    Private Function GetItemRow(ByVal lngId As Long) As MSXML2.IXMLDOMElement
        Dim strQuery As String
        Dim objRowElm As MSXML2.IXMLDOMElement

        strQuery = "SELECT DISTINCT " & ITEM_COLS & " FROM dbo.xishd-!- as tree WHERE xc_del = 0 AND gnrl_atid = " & lngId

        objRowElm = ftTransfer.fTools.Client.GetFxnSqlQryResult(strQuery, "brimeria-creator-row", True)

        If Not objRowElm Is Nothing Then
            GetItemRow = CType(objRowElm.selectSingleNode("//row"), MSXML2.IXMLDOMElement)
        End If
    End Function

    ''' <summary>
    ''' Lists the undeleted multiple 'c' rows whose fdk1 is the given parent pdk.
    ''' </summary>
    Private Function GetMtpChildRowNodes(ByVal lngMtpParPdk As Long) As MSXML2.IXMLDOMNodeList
        Dim strQuery As String
        Dim lstRows As MSXML2.IXMLDOMNodeList

        strQuery = "SELECT DISTINCT " & ITEM_COLS & " FROM dbo.xishd-!- as tree WHERE xc_del = 0 AND tblprp_mltp='c' AND fdk1 = " & lngMtpParPdk

        lstRows = ftTransfer.fTools.Client.GetFxnSqlQryResultNdLst(strQuery, "brimeria-creator-mtps", True, False)

        GetMtpChildRowNodes = lstRows
    End Function

    ''' <summary>
    ''' Lists the undeleted children of a pdk, meaning rows whose fdk1 equals it, that have brimeria
    ''' enabled. Returns the query result element, or Nothing on a client error, which is recorded
    ''' in mobjError. With blnByBookm, a child that references another item reports that item's pdk,
    ''' type, ids and flags.
    ''' </summary>
    Private Function GetBranchListElm(ByRef strForBrPdk As String, Optional ByVal blnByBookm As Boolean = False) As MSXML2.IXMLDOMElement
        Dim strCols As String
        Dim strTcl As String
        Dim strJoin As String
        Dim objQryElm As MSXML2.IXMLDOMElement

        strCols = "d.fdk1 as 'fdk1', d.gnrl_sstnm as 'name', d.gnrl_dsplbl as 'label', d.gnrl_ordr as 'order', d.sstprp_path as 'fns', d.gnrl_rttp as 'area', d.gnrl_dsctxt as 'descr', d.gnrl_icnfl as 'icon', d.gnrl_clrb as 'colorable', d.tblprp_inttb as 'integrated', d.tblprp_intps as 'integr-position', d.tblprp_dfltb as 'default', d.gnrl_brnstr as 'branch', d.bkmprp_idrfr as 'bookm-ref' " & " "

        strTcl = ", " & CaseXi("pdk", blnByBookm) & " as 'pdk', " & CaseXi("gnrl_itmtp", blnByBookm) & " as 'type', " & CaseXi("tblprp_lntid", blnByBookm) & " as 'link_to_id', " & CaseXi("gnrl_atid", blnByBookm) & " as 'id', " & CaseXi("tblprp_mltp", blnByBookm) & " as 'multiple', " & CaseXi("tblprp_dctp", blnByBookm) & " as 'doc_type', " & CaseXi("accs_oncmx", blnByBookm) & " as 'brimeria', " & CaseXi("accs_cstmpg", blnByBookm) & " as 'custom_page' "

        If blnByBookm Then
            ' The referenced pdk is read from bkmprp_idrfr after its first dot, up to 10
            ' characters, so a ref like x.512 joins r.pdk 512. Rows without a match keep their d
            ' columns through CaseXi.
            strJoin = " LEFT JOIN dbo.xishd-!- as r ON r.pdk = CAST(SUBSTRING(d.bkmprp_idrfr, CHARINDEX('.', d.bkmprp_idrfr, 0) + 1, 10) AS bigint)"
        End If

        ' Children are listed only if brimeria is enabled for them. Tables are included only for
        ' multiple 'p' or 'n', so 'c' rows are left out.
        objQryElm = ftTransfer.fTools.Client.GetFxnSqlQryResult("" & "SELECT DISTINCT " & strCols & strTcl & " FROM dbo.xishd-!- as d " & strJoin & " WHERE d.xc_del = 0 AND (" & CaseXi("gnrl_itmtp", blnByBookm) & " <> 't' OR (" & CaseXi("gnrl_itmtp", blnByBookm) & " = 't' and (" & CaseXi("tblprp_mltp", blnByBookm) & " = 'p' or " & CaseXi("tblprp_mltp", blnByBookm) & " = 'n'))) AND d.fdk1 = " & strForBrPdk & " AND " & CaseXi("accs_oncmx", blnByBookm) & " = 1", "sub", True)

        If HasTheClientError(ftLang("CblvToolBrimeriaCreator", 4, 2)) Then Exit Function

        GetBranchListElm = objQryElm

    End Function

    ''' <summary>
    ''' Lists the language rows of the same children, one per language through the left join. An
    ''' error is recorded in mobjError, but the element is returned either way.
    ''' </summary>
    Private Function GetBranchLangListElm(ByRef strForBrPdk As String) As MSXML2.IXMLDOMElement
        Dim strCols As String
        Dim strTcl As String
        Dim strJoin As String
        Dim objQryElm As MSXML2.IXMLDOMElement

        strCols = "d.pdk as 'pdk', d.gnrl_itmtp as 'type', d.fdk1 as 'fdk1'"

        strTcl = ", l.lngtg as 'code', l.lbl as 'label', l.dscr as 'descr'"

        strJoin = " LEFT JOIN dbo.xishd_gnrl_lang-!- as l ON l.tdk = d.pdk"

        objQryElm = ftTransfer.fTools.Client.GetFxnSqlQryResult("" & "SELECT DISTINCT " & strCols & strTcl & " FROM dbo.xishd-!- as d " & strJoin & " WHERE d.xc_del = 0 AND (" & "d.gnrl_itmtp <> 't' OR (d.gnrl_itmtp = 't' and (" & "d.tblprp_mltp = 'p' or d.tblprp_mltp = 'n'))) AND d.fdk1 = " & strForBrPdk & " AND d.accs_oncmx = 1", "sublangs", True)

        GetBranchLangListElm = objQryElm

        If HasTheClientError(ftLang("CblvToolBrimeriaCreator", 4, 2)) Then Exit Function

    End Function


    ''' <summary>
    ''' Lists children whose section names start with r0, with pdk and id resolved through bookmarks
    ''' when asked.
    ''' </summary>
    Private Function GetBranchSectsElm(ByRef strForBrPdk As String, Optional ByVal blnByBookm As Boolean = False) As MSXML2.IXMLDOMElement
        Dim strCols As String
        Dim strTcl As String
        Dim strJoin As String
        Dim objQryElm As MSXML2.IXMLDOMElement

        strCols = "d.fdk1 as 'fdk1', d.gnrl_sstnm as 'name', sc.accs_sctnm as 'section' "

        strTcl = ", " & CaseXi("pdk", blnByBookm) & " as 'pdk', " & CaseXi("gnrl_atid", blnByBookm) & " as 'id' "

        If blnByBookm Then
            strJoin = " LEFT JOIN dbo.xishd-!- as r ON r.pdk = CAST(SUBSTRING(d.bkmprp_idrfr, CHARINDEX('.', d.bkmprp_idrfr, 0) + 1, 10) AS bigint)"
        End If

        objQryElm = ftTransfer.fTools.Client.GetFxnSqlQryResult("" & "SELECT DISTINCT " & strCols & strTcl & " FROM dbo.xishd-!- as d LEFT JOIN dbo.xishd_accs_sctnm-!- as sc ON sc.tdk = d.pdk " & strJoin & " WHERE d.xc_del = 0 AND (" & CaseXi("gnrl_itmtp", blnByBookm) & " <> 't' OR (" & CaseXi("gnrl_itmtp", blnByBookm) & " = 't' and (" & CaseXi("tblprp_mltp", blnByBookm) & " = 'p' or " & CaseXi("tblprp_mltp", blnByBookm) & " = 'n'))) AND sc.accs_sctnm LIKE 'r0%' AND d.fdk1 = " & strForBrPdk & " AND " & CaseXi("accs_oncmx", blnByBookm) & " = 1", "sub", True)

        GetBranchSectsElm = objQryElm

        If HasTheClientError(ftLang("CblvToolBrimeriaCreator", 4, 3)) Then : Exit Function
        End If

    End Function

    ''' <summary>
    ''' Example: CaseXi("pdk", True) yields CASE WHEN r.pdk IS NULL THEN d.pdk ELSE r.pdk END, and
    ''' without bookmarks it yields just d.pdk.
    ''' </summary>
    Private Function CaseXi(ByRef strXiCol As String, ByVal blnByBookm As Boolean) As String
        If blnByBookm Then
            CaseXi = "CASE WHEN r.pdk IS NULL THEN d." & strXiCol & " ELSE r." & strXiCol & " END"
        Else
            CaseXi = "d." & strXiCol
        End If
    End Function

    ''' <summary>
    ''' Gives each table variable that has a dropdown but no select a select list. The list is a
    ''' copy of the role dropdown entry with that name or, for names starting with t, one built from
    ''' the first select's do-block options. Any other unknown name fails with error 610.
    ''' </summary>
    Private Function InsertSelOptions(ByRef objTabFileSettsElm As MSXML2.IXMLDOMElement) As Boolean
        Dim objVarElms As MSXML2.IXMLDOMNodeList
        Dim objVarElm As MSXML2.IXMLDOMElement
        Dim objSelRefElm As MSXML2.IXMLDOMElement
        Dim objAuxElm As MSXML2.IXMLDOMElement
        Dim objSelNodes As MSXML2.IXMLDOMNodeList
        Dim objSaveElm As MSXML2.IXMLDOMElement
        Dim strSelectName As String
        Dim strValueReg As String
        Dim lngPvwc As Long

        objVarElms = objTabFileSettsElm.selectNodes("table/variables/variable[@dropdown[.!=''] and not(select)]")

        For Each objVarElm In objVarElms

            strSelectName = objVarElm.getAttribute("dropdown")

            objSelRefElm = mobjDrdLst.SelectSingleNode("/*/select[@name='" & strSelectName & "']")

            If objSelRefElm Is Nothing Then
                ' The block name is derived from the dropdown name; an empty result sends the name
                ' to the error branch.
                strValueReg = rpU.SubstrBetween(strSelectName & "--", "-")

                If Left(strSelectName, 1) = "t" And strValueReg <> "" Then

                    objSaveElm = rpU.InsertElm(objVarElm, "select")

                    objSaveElm.setAttribute("name", strSelectName)

                    objSelNodes = objTabFileSettsElm.selectNodes("table/select[1]/qry-parts/do-block[@name='" & strValueReg & "']/do-option[@value and @label]")

                    For lngPvwc = 0 To objSelNodes.length - 1
                        objAuxElm = rpU.InsertElm(objSaveElm, "option")

                        objAuxElm.setAttribute("value", rpU.GetAttribute(objSelNodes(lngPvwc), "value"))

                        objAuxElm.text = rpU.GetAttribute(objSelNodes(lngPvwc), "label")

                    Next

                Else
                    Call MakeError(ftLang("CblvToolBrimeriaCreator", 4, 4, 1) & objVarElm.getAttribute("dropdown") & ftLang("CblvToolBrimeriaCreator", 4, 4, 2) & mstrRoleSfld, "EnsureDrdList", 610)

                    Exit Function
                End If
            Else
                objVarElm.appendChild(objSelRefElm.cloneNode(True))

            End If

        Next

        InsertSelOptions = True

    End Function

    ''' <summary>
    ''' Writes the folders-updates status file fus.xcf, recording the application's dynamic version
    ''' and the current local time. The file is queued under the xslt root path for upload, or saved
    ''' in the web root's brimeria subfolder. When the client is online, server versions are then
    ''' requested.
    ''' </summary>
    Private Function SetAppFusFile() As Boolean
        Dim objVrNd As MSXML2.IXMLDOMElement
        Dim strObjDoMvl As MSXML2.DOMDocument60 : strObjDoMvl = New MSXML2.DOMDocument60
        Dim strTfN As String

        strTfN = "fus.xcf"

        strObjDoMvl.async = False

        strObjDoMvl.loadXML("<?xml version='1.0' encoding='utf-8'?>" & "<fu:folders-updates-status xmlns:fu='http://www.alvaro.com/update-map' any-update-error='false' >" & "<fu:area name='application' version='" & rpData.VersionDynamic & "' time='" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & "'/></fu:folders-updates-status>")

        If mblnHttpSave Then

            objVrNd = rpU.InsertElm(mobjCxFilesElm, "file")

            objVrNd.appendChild(strObjDoMvl.documentElement)

            objVrNd.setAttribute("path", mstrComeXslt)

            objVrNd.setAttribute("name", strTfN)

        Else

            strTfN = ftTransfer.fTools.Tool.GetToolSetting("subfolders", "brimeria") & "\" & strTfN

            strObjDoMvl.save(ftTransfer.fTools.data.Settings.ActualServerWebRootFld & "\" & strTfN)

        End If

        If ftTransfer.fTools.Client.OnLine Then

            Call ftTransfer.fTools.Client.GetServerVers("master", True, True)

        End If

        SetAppFusFile = True

    End Function

    ''' <summary>
    ''' Copies a truthy attribute, under a new name when one is given. Empty, no, false and 0 write
    ''' nothing; 1 and yes write true. Anything else is copied trimmed, and lowercased unless
    ''' blnDoNotLCase. Option Compare Text makes these cases case-insensitive, so YES still writes
    ''' true.
    ''' </summary>
    Private Sub SetPositiveAttrib(ByRef objFrom As MSXML2.IXMLDOMElement, ByRef objTo As MSXML2.IXMLDOMElement, ByRef strOrigNm As String, Optional ByRef strAsNm As String = "", Optional ByRef blnDoNotLCase As Boolean = False)
        Dim strValue As String

        strValue = Trim(rpU.GetAttribute(objFrom, strOrigNm))

        If Not blnDoNotLCase Then : strValue = LCase(strValue)
        End If

        If strAsNm = "" Then : strAsNm = strOrigNm
        End If

        If objTo Is Nothing Then : Exit Sub
        End If

        Select Case strValue
            Case Is = "", "no", "false", "0"
            Case "1", "yes" : objTo.setAttribute(strAsNm, "true")
            Case Else : objTo.setAttribute(strAsNm, strValue)
        End Select

    End Sub

    ''' <summary>
    ''' True when the pdk has at least one undeleted child; multiple 'c' children can be excluded. A
    ''' failed query gives False.
    ''' </summary>
    Private Function HasAnyChild(ByRef lngParPdk As Long, Optional ByVal blnExceptMtpChildren As Boolean = False) As Boolean
        Dim lstChildrenTr As MSXML2.IXMLDOMNodeList

        HasAnyChild = False

        lstChildrenTr = ftTransfer.fTools.Client.GetFxnSqlQryResultNdLst("SELECT DISTINCT pdk FROM dbo.xishd-!- as tree WHERE xc_del = 0 and fdk1 = " & lngParPdk & IIf(blnExceptMtpChildren, " and not(tblprp_mltp = 'c')", ""), "xshared-children", False, False)

        If Not lstChildrenTr Is Nothing Then
            HasAnyChild = lstChildrenTr.length > 0
        End If

    End Function

    ''' <summary>
    ''' For tables and folders, finds the ancestor table among the pdks in the row's branch string.
    ''' It queries their types, scans from the last entry back, and returns the first row of type t,
    ''' or Nothing.
    ''' </summary>
    Private Function GetAncestorTabRow(ByRef rowData As rowItem) As MSXML2.IXMLDOMElement
        Dim bkmRef As String
        Dim pdkList As String
        Dim aBrPdks() As String
        Dim branches As MSXML2.IXMLDOMElement
        Dim idx As Short
        GetAncestorTabRow = Nothing

        Select Case rowData.typeS
            Case "t", "f"
            Case Else
                Exit Function
        End Select

        bkmRef = Trim(Replace(rowData.branchS, "-", ","))

        If Left(bkmRef, 1) = "," Then bkmRef = Mid(bkmRef, 1, Len(bkmRef) - 1)

        If bkmRef = "" Then
            Exit Function
        End If

        aBrPdks = Split(bkmRef, ",")

        pdkList = ""
        For idx = 0 To UBound(aBrPdks)
            If Trim(aBrPdks(idx)) <> "" Then pdkList = pdkList & IIf(pdkList = "", "", ",") & CStr(rpU.ConvStrToLngLng(aBrPdks(idx)))
        Next

        If pdkList = "" Then Exit Function

        Try
            ' A failing query is caught and treated as having no ancestor.
            branches = ftTransfer.fTools.Client.GetFxnSqlQryResult("SELECT pdk, gnrl_itmtp as 'type' FROM dbo.xishd-!- as tree WHERE pdk IN (" & pdkList & ")", "xparents", False)
        Catch ex As Exception
            Exit Function
        End Try

        If branches Is Nothing Then Exit Function

        For idx = UBound(aBrPdks) To 0 Step -1
            GetAncestorTabRow = CType(branches.selectSingleNode("result/row[@type='t' and @pdk='" & aBrPdks(idx) & "']"), MSXML2.IXMLDOMElement)
            If Not GetAncestorTabRow Is Nothing Then Exit Function
        Next

    End Function

    ''' <summary>
    ''' Returns True and fills mobjError with number 1000 only when the client reports an error;
    ''' otherwise it returns False and leaves mobjError unchanged.
    ''' </summary>
    Private Function HasTheClientError(Optional ByRef strDescr As String = "") As Boolean
        If ftTransfer.fTools.Client.sError = "" Then Exit Function
        With mobjError
            .ClassName = "CblvToolBrimeriaCreator"
            .Description = strDescr & IIf(strDescr = "", "", vbNewLine) & ftLang("CblvToolBrimeriaCreator", 4, 5) & ftTransfer.fTools.Client.sError
            .Number = 1000
            .ProcedureName = "unknown"
        End With

        HasTheClientError = True

    End Function

    ''' <summary>
    ''' Fills mobjError with the localized prefix and description, using number 2000 when none is
    ''' given. It also shows the message on the form, so callers only need to exit.
    ''' </summary>
    Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0)
        With mobjError
            .ClassName = "CblvToolRecounter"
            .Description = ftLang("CblvToolBrimeriaCreator", 4, 6) & strDescr
            .Number = IIf(intNo = 0, 2000, intNo)
            .ProcedureName = IIf(strProcedure = "", "unknown", strProcedure)
            Call ftTransfer.fTools.AddFormInfo(.ProcedureName & ": " & .Description)
        End With
    End Sub

    ''' <summary>
    ''' Combines the web root, the optional anonym subfolder and the site subfolder from the task
    ''' inputs into one path.
    ''' </summary>
    Private ReadOnly Property SiteFinalFolder() As String
        Get
            Dim strFolder As String
            strFolder = ftTransfer.fTools.data.GetTaskInpValue("anonym-subfolder")
            strFolder = ftTransfer.fTools.data.Settings.ActualServerWebRootFld & "\" & IIf(strFolder <> "", "\", "") & strFolder & "\" & ftTransfer.fTools.data.GetTaskInpValue("site-subfolder")
            SiteFinalFolder = strFolder
        End Get
    End Property

    ''' <summary>
    ''' Reads the text of /&lt;root&gt;/&lt;type&gt;/&lt;name&gt; from the loaded tool settings, for
    ''' example names/tab-temp-prefix. An empty type or name, or a missing node, gives an empty
    ''' string.
    ''' </summary>
    Private Function GetCxSetting(ByRef strType As String, ByRef strName As String) As String
        Dim objNodeElm As MSXML2.IXMLDOMElement

        GetCxSetting = ""

        If strType = "" Then Exit Function
        If strName = "" Then Exit Function

        objNodeElm = mobjSetts.SelectSingleNode("/*/" & strType & "/" & strName)

        If Not objNodeElm Is Nothing Then GetCxSetting = objNodeElm.text
    End Function

    ''' <summary>
    ''' Typed view of one query row. Every property reads its attribute on each call, so changes to
    ''' the element show at once; numeric properties go through ConvAttrToLng.
    ''' </summary>
    Private Class rowItem
        Private mmobjRowElm As MSXML2.IXMLDOMElement
        Private mmblnSubtab As Boolean = False

        Friend Property rowElem() As MSXML2.IXMLDOMElement
            Get
                rowElem = mmobjRowElm
            End Get
            Set(ByVal Value As MSXML2.IXMLDOMElement)
                mmobjRowElm = Value
            End Set
        End Property

        Friend Property subTable() As Boolean
            Get
                subTable = mmblnSubtab
            End Get
            Set(ByVal Value As Boolean)
                mmblnSubtab = Value
            End Set
        End Property

        Friend ReadOnly Property pdkN() As Long
            Get
                pdkN = rpU.ConvAttrToLng(mmobjRowElm, "pdk")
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
            If Not objRowElm Is Nothing Then
                mmobjRowElm = objRowElm
            End If
        End Sub
    End Class
End Class
