' Manages the register of transform actions held on the server, next to the transform subfolders
' on disk. One multi-query loads the register into mobjRegLstElm. From it the form builds two
' lists: local subfolders that hold a settings file but have no register row, and register rows
' that name a transform folder. Choosing a registered item copies its row into the edit fields,
' and each edit sets mblnChanged. Saving fetches the full register document, overwrites it from
' the fields, sends it through SaveDoc and re-runs the query. Registering, removing and uploading
' a folder's files all build XML requests on the same pattern and finish by refreshing the data
' and lists.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports MSXML2

Imports Microsoft.VisualBasic.FileIO
Imports System
Imports System.Text.RegularExpressions

Friend Class frmTransformsRegister
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The result element of the last successful multi-query. It has one result child per query
    ''' name, each holding row elements whose attributes are the SQL column aliases. It is replaced
    ''' on every RefreshRetisterListData call and is read by both list builders, the field loader
    ''' and the GetLine helpers.
    ''' </summary>
    Dim mobjRegLstElm As MSXML2.IXMLDOMElement
    ''' <summary>
    ''' Row of the action-list result for the registered item whose data are shown in the fields,
    ''' found by pdk when the selection changes.
    ''' </summary>
    Dim mobjRegElm As MSXML2.IXMLDOMElement

    ''' <summary>
    ''' Name of the settings file that marks a subfolder as a transform. A folder counts only when
    ''' rpU.MyDir returns exactly this name for the file path. While it is empty, every folder test
    ''' in this form fails.
    ''' </summary>
    Dim mstrTransfSetts As String
    ''' <summary>
    ''' Set by every edit handler and cleared by ClearFields, by a successful save and at the end of
    ''' field loading. Loading assigns text to the boxes, which fires TextChanged, so the flag must
    ''' be reset afterwards.
    ''' </summary>
    Dim mblnChanged As Boolean
    ''' <summary>
    ''' True only after ToLoad has fetched the register and read the settings. The Load handler
    ''' closes the form when it is still False.
    ''' </summary>
    Dim mblnLoaded As Boolean
    ''' <summary>
    ''' Index of the registered item whose data the fields hold. It is the index saved when the user
    ''' agrees to save before switching, and the index restored when switching is cancelled.
    ''' </summary>
    Dim mintRgIdx As Short
    ''' <summary>
    ''' Cleared at the start of every refresh and set only when the query succeeded.
    ''' </summary>
    Dim mblnLoad As Boolean

    ''' <summary>
    ''' File extension used for the action file written to, and read from, the independent folder.
    ''' </summary>
    Dim mstrSufix As String

    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        RegisterItem()
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        RemoveItem()
    End Sub

    Private Sub cmdRemoveFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoveFolder.Click
        RemoveActFolder()
    End Sub


    ''' <summary>
    ''' Calls SaveRegChanges with its default index of -2, meaning the item currently selected in
    ''' lstRegistered.
    ''' </summary>
    Private Sub cmdToolSaveFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToolSaveFile.Click
        SaveRegChanges()
    End Sub

    Private Sub frmTransformsRegister_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Captions and tooltips are all set from rpLang before any data loading, so the texts are
        ' in place even when loading fails and the form closes at once.
        Me.cmdRemoveFolder.Text = rpLang("frmTransformsRegister", 51, 1, 1, False, "", False)
        Me.ToolTip1.SetToolTip(Me.cmdRemoveFolder, rpLang("frmTransformsRegister", 51, 2, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.cmdToServer, rpLang("frmTransformsRegister", 51, 15, 2, False, "", False))
        Me.ToolTip1.SetToolTip(Me.chkUpdatableOnly, rpLang("frmTransformsRegister", 51, 16, 2, False, "", False))
        Me.ToolTip1.SetToolTip(Me.txtRegDescr, rpLang("frmTransformsRegister", 51, 3, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.txtRegOnlyForUser, rpLang("frmTransformsRegister", 51, 4, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.txtRegGroup, rpLang("frmTransformsRegister", 51, 5, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.txtRegOnlyForRole, rpLang("frmTransformsRegister", 51, 6, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.txtRegDocType, rpLang("frmTransformsRegister", 51, 7, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.txtRegComment, rpLang("frmTransformsRegister", 51, 8, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.txtRegLabel, rpLang("frmTransformsRegister", 51, 9, 1, False, "", False))
        Me.ToolTip1.SetToolTip(Me.txtRegName, rpLang("frmTransformsRegister", 51, 10, 1, False, "", False))
        Me.cmdAdd.Text = rpLang("frmTransformsRegister", 51, 11, 1, False, "", False)
        Me.cmdToolSaveFile.Text = rpLang("frmTransformsRegister", 51, 12, 1, False, "", False)
        Me.cmdRemove.Text = rpLang("frmTransformsRegister", 51, 13, 1, False, "", False)
        Me.cmdClose.Text = rpLang("frmTransformsRegister", 51, 14, 1, False, "", False)

        Me.cmdToServer.Text = rpLang("frmTransformsRegister", 51, 15, 1, False, "", False)
        Me.chkUpdatableOnly.Text = rpLang("frmTransformsRegister", 51, 16, 1, False, "", False)

        Me.lblStatus.Text = rpLang("frmTransformsRegister", 51, 17, 1, False, "", False)

        Me.lblRegistered.Text = rpLang("frmTransformsRegister", 51, 18, 1, False, "", False)
        Me.lblNotRegistered.Text = rpLang("frmTransformsRegister", 51, 19, 1, False, "", False)
        Me.lblDescr.Text = rpLang("frmTransformsRegister", 51, 20, 1, False, "", False)
        Me.Text = rpLang("frmTransformsRegister", 51, 21, 1, False, "", False)

        Me.lblNotRegLabel.Text = " "
        Me.lblNotRegDesc.Text = " "

        ' On a first open both flags are False, so ToLoad runs the register query once. The Else
        ' branch below runs it again before building the lists.
        If mblnLoad = False And mblnLoaded = False Then
            ToLoad()
        End If

        ' A failed load leaves mblnLoaded False, so the form closes instead of showing empty
        ' lists.
        If mblnLoaded = False Then
            Me.Close()
        Else
            Me.lblStatus.Text = ""
            mblnLoad = False
            If mblnLoaded = True Then
                ' The lists are built only from fresh data. If this refresh fails, both list boxes
                ' stay as they were and the form remains open.
                If Not RefreshRetisterListData() Then
                    Exit Sub
                End If
                ' Non-registered folders are those with no matching action-list row, so both lists
                ' depend on the same mobjRegLstElm just loaded.
                SetNonRegisteredList()
                SetRegisteredList()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The register query must succeed first. On failure the suffix and settings-file name are
    ''' never read and mblnLoaded stays False.
    ''' </summary>
    Private Sub ToLoad()
        If Not RefreshRetisterListData() Then
            Exit Sub
        End If
        With rpSettings
            mstrSufix = .System_Renamed.FlOutputOtherActionsSuffix
            mstrTransfSetts = .System_Renamed.FlOutputOtherTransfSetts
        End With
        mblnLoaded = True
    End Sub

    Private Sub SetStatus(ByRef strText As String)
        Me.lblStatus.Text = strText
        ' Application.DoEvents repaints the label before the slow server call that usually
        ' follows. It also lets other queued UI events run at that point.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns True only when the server answered all five queries. On failure the status text
    ''' stays visible and mblnLoad remains False.
    ''' </summary>
    Private Function RefreshRetisterListData() As Boolean

        ' The two arrays are parallel. Entry i of arrNameList is the result type under which the
        ' rows of query i appear, for example result[@type='doc_type'].
        Dim arrTableList(4) As String
        Dim arrNameList(4) As String

        SetStatus(rpLang("frmTransformsRegister", 1, 1, 1, False, "", False))
        mblnLoad = False

        ' Register rows that are not deleted or archived, have a non-empty transform folder, and
        ' fall inside their validity window by server time. A NULL bound means open-ended. The
        ' aliases become row attributes, for instance tf_folder, pdk and envir_table.
        arrNameList(0) = "action-list"
        arrTableList(0) = "SELECT ar.pdk as 'pdk', ar.head_name as 'name', ar.head_lbl as 'label', ar.head_file as 'file', ar.head_dscr as 'descr', ar.sttn_trnfld as 'tf_folder', ar.head_cmmn as 'comment', ar.mtch_envtbl as 'envir_table', ar.mtch_envfrm as 'envir_form', ar.mtch_envadd as 'envir_addon', ar.mtch_envsrv as 'envir_server', ar.mtch_oncmx as 'on_brimeria', ar.head_grp as 'group'" & _
            " FROM dbo.xactrgs-!- as ar" & _
            " WHERE ar.xc_del = 0 AND ar.xc_arch = 0 AND ar.sttn_trnfld IS NOT NULL AND ar.sttn_trnfld <> '' " & _
            " AND (ar.sttn_vldfrm < GETDATE() OR ar.sttn_vldfrm IS NULL) " & _
            " AND (ar.sttn_vldt > GETDATE() OR ar.sttn_vldt IS NULL)"

        arrNameList(1) = "doc_type"
        ' The child-table queries join on tdk = pdk. The test psk IS NOT NULL drops the outer-join
        ' rows with no match, so actions without document types add no rows here. These queries do
        ' not filter on the transform folder.
        arrTableList(1) = "SELECT ar.pdk as 'pdk', dt.psk as 'psk', dt.mtch_dctp as 'doc_type'" & _
            " FROM dbo.xactrgs-!- as ar" & _
            " LEFT JOIN dbo.xactrgs_mtch_dctp-!- as dt ON dt.tdk = ar.pdk" & _
            " WHERE ar.xc_del = 0 AND ar.xc_arch = 0 AND dt.psk IS NOT NULL " & _
            " AND (ar.sttn_vldfrm < GETDATE() OR ar.sttn_vldfrm IS NULL) " & _
            " AND (ar.sttn_vldt > GETDATE() OR ar.sttn_vldt IS NULL)"

        arrNameList(2) = "user_id"
        arrTableList(2) = "SELECT ar.pdk as 'pdk', uid.psk as 'psk', uid.mtch_usrid as 'user_id'" & _
            " FROM dbo.xactrgs-!- as ar" & _
            " LEFT JOIN dbo.xactrgs_mtch_usrid-!- as uid ON uid.tdk = ar.pdk" & _
            " WHERE ar.xc_del = 0 AND ar.xc_arch = 0 AND uid.psk IS NOT NULL " & _
            " AND (ar.sttn_vldfrm < GETDATE() OR ar.sttn_vldfrm IS NULL) " & _
            " AND (ar.sttn_vldt > GETDATE() OR ar.sttn_vldt IS NULL)"

        arrNameList(3) = "role_id"
        arrTableList(3) = "SELECT ar.pdk as 'pdk', rid.psk as 'psk', rid.mtch_rlid as 'role_id'" & _
            " FROM dbo.xactrgs-!- as ar" & _
            " LEFT JOIN dbo.xactrgs_mtch_rlid-!- as rid ON rid.tdk = ar.pdk" & _
            " WHERE ar.xc_del = 0 AND ar.xc_arch = 0 AND rid.psk IS NOT NULL " & _
            " AND (ar.sttn_vldfrm < GETDATE() OR ar.sttn_vldfrm IS NULL) " & _
            " AND (ar.sttn_vldt > GETDATE() OR ar.sttn_vldt IS NULL)"

        arrNameList(4) = "parameter"
        ' The required flag is turned into the text 'true' or 'false'. That way
        ' GetAreaLineSetOnlyFor writes it into txtRegParams in the same form SolveOnlyForAreaList
        ' later stores.
        arrTableList(4) = "SELECT ar.pdk as 'pdk', par.psk as 'psk', par.name as 'name', par.lbl as 'label', par.type as 'type', CASE WHEN par.rqrd = 1 THEN 'true' ELSE 'false' END as 'required'" & _
            " FROM dbo.xactrgs-!- as ar" & _
            " LEFT JOIN dbo.xactrgs_head_prmt-!- as par ON par.tdk = ar.pdk" & _
            " WHERE ar.xc_del = 0 AND ar.xc_arch = 0 AND par.psk IS NOT NULL " & _
            " AND (ar.sttn_vldfrm < GETDATE() OR ar.sttn_vldfrm IS NULL) " & _
            " AND (ar.sttn_vldt > GETDATE() OR ar.sttn_vldt IS NULL)"


        ' When offline, a login prompt is attempted. If login fails, the function returns False
        ' without a message.
        If rpFrmLdr.FxnClient.Client.OnLine = False Then
            If rpFrmLdr.FxnClient.Client.LoginToServer(True) = False Then
                GoTo EndOnLine
            End If
        End If

        mobjRegLstElm = rpFrmLdr.FxnClient.Client.GetFxnSqlMultiQryResult(arrTableList, arrNameList, True)

        If mobjRegLstElm Is Nothing Then
            ' The message adds the client's sError text to explain why the query returned nothing.
            MsgBox(rpLang("frmTransformsRegister", 1, 2, 1, False, "", False) & vbCrLf & rpFrmLdr.FxnClient.Client.sError, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        End If

        ' mblnLoad is set only here, so it is True exactly when the last refresh succeeded.
        RefreshRetisterListData = True
        mblnLoad = True
        SetStatus("")
EndOnLine:

    End Function

    ''' <summary>
    ''' Returns True only after the server accepted the document and the register data were
    ''' reloaded. Nothing is saved and False is returned when no edit has been made.
    ''' </summary>
    Private Function SaveRegChanges(Optional ByRef intIndex As Short = -2) As Boolean
        Dim strString As String
        Dim objSaveRegDom As MSXML2.DOMDocument60

        ' Any value of -2 or below means the current selection. An explicit -1 is kept and then
        ' rejected by the range check below.
        If intIndex <= -2 Then
            intIndex = lstRegistered.SelectedIndex
        End If

        If mblnChanged = False Then
            Exit Function
        End If

        If intIndex < 0 Or intIndex >= lstRegistered.Items.Count Then
            MsgBox(rpLang("frmTransformsRegister", 1, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        End If

        ' The pdk is read from the item text "folder (pdk)". Items are never looked up by position
        ' in the data.
        strString = GetPdkFromItem(lstRegistered.Items.Item(intIndex))


        ' GetXActRegDom returns Nothing if the document cannot be fetched or the fields fail
        ' validation. SaveDoc then returns False, and mblnChanged stays True.
        objSaveRegDom = GetXActRegDom(strString)

        If SaveDoc(objSaveRegDom) = False Then
            GoTo EndProc
        End If

        ' The flag is cleared before the refresh, so a failed reload still counts the edits as
        ' stored. The list boxes themselves are not rebuilt here.
        mblnChanged = False
        If Not RefreshRetisterListData() Then
            GoTo EndProc
        End If

        SaveRegChanges = True

EndProc:

    End Function

    ''' <summary>
    ''' Fetches the current register document by pdk and moves it into a new request/save-document
    ''' envelope; appendChild moves the node out of the response document. It then overwrites the
    ''' head and matching children from the form. SaveRegChanges sends the result as it is, while
    ''' SaveActFilesToServer adds save-file elements to the same request first.
    ''' </summary>
    Private Function GetXActRegDom(ByVal strPdk As String) As MSXML2.DOMDocument60
        Dim objRegElm As MSXML2.IXMLDOMElement

        objRegElm = GetRegisterDoc(strPdk)
        If objRegElm Is Nothing Then
            MsgBox(rpLang("frmTransformsRegister", 1, 4, 1, False, "", False) & strPdk & rpLang("frmTransformsRegister", 1, 4, 2, False, "", False) & rpFrmLdr.FxnClient.Client.sError, MsgBoxStyle.OkOnly, rpData.Caption)
            GetXActRegDom = Nothing
            Exit Function
        End If

        GetXActRegDom = New MSXML2.DOMDocument60

        With GetXActRegDom
            .async = False
            .setProperty("SelectionLanguage", "XPath")
            .loadXML("<?xml version='1.0' encoding='utf-8'?><request><save-document/></request>")
            ' objRegElm now points to the copy inside the new request, so the field writes below
            ' change the document that will be sent.
            objRegElm = .documentElement.firstChild.appendChild(objRegElm)

            If WriteActRegPropsFromForm(objRegElm) = False Then
                GetXActRegDom = Nothing
                Exit Function
            End If
        End With

    End Function

    ''' <summary>
    ''' Items have the form "folder (pdk)", so the pdk is the second piece after splitting on "(".
    ''' This relies on the folder part holding no "(". For "exp (57)" the piece is "57)", which
    ''' rpU.SelectOnlyDigits then filters. Because the parameter is ByRef, an empty argument gets
    ''' the selected item's text written back into the caller's variable.
    ''' </summary>
    Private Function GetPdkFromItem(Optional ByRef strItem As String = "") As String
        GetPdkFromItem = ""
        If strItem = "" Then
            If lstRegistered.SelectedIndex < 0 Then
                Exit Function
            Else
                strItem = lstRegistered.Items.Item(lstRegistered.SelectedIndex)
            End If
        End If

        If strItem = "" Then
            Exit Function
        End If

        ' Text without "(" is not a registered item, so no pdk is returned.
        If InStr(1, strItem, "(") = 0 Then
            Exit Function
        End If

        GetPdkFromItem = Split(strItem, "(")(1)
        GetPdkFromItem = rpU.SelectOnlyDigits(GetPdkFromItem, False, False, False)

    End Function

    ''' <summary>
    ''' Asks the server for one x_action_register document by dkey. It returns the first
    ''' x_action_register element carrying a dkey anywhere in the response, or Nothing when the pdk
    ''' is empty, login fails or no answer arrives.
    ''' </summary>
    Private Function GetRegisterDoc(ByRef strPdk As Object) As MSXML2.IXMLDOMElement
        Dim objReqDoc As New MSXML2.DOMDocument60
        Dim objRegRes As MSXML2.IXMLDOMElement

        GetRegisterDoc = Nothing
        If strPdk = "" Then
            Exit Function
        End If

        With objReqDoc
            .async = False
            .setProperty("SelectionLanguage", "XPath")
            .loadXML("<?xml version='1.0' encoding='utf-8'?><request>" & _
                " <get-document>" & _
                "  <document type='x_action_register' dkey='" & strPdk & "'/>" & _
                " </get-document>" & _
                "</request>")


            If rpFrmLdr.FxnClient.Client.OnLine = False Then
                If rpFrmLdr.FxnClient.Client.LoginToServer(True) = False Then
                    GoTo EndOnLine
                End If
            End If

            objRegRes = rpFrmLdr.FxnClient.GetXMLFromServer(.documentElement)

            If objRegRes Is Nothing Then
                GoTo EndProc
            End If
            ' The path starts with //, so the element is found at any depth of the response, not
            ' only directly under the root.
            GetRegisterDoc = objRegRes.selectSingleNode("//x_action_register[@dkey]")

        End With

EndOnLine:
EndProc:

    End Function

    ''' <summary>
    ''' Copies the form into the head and matching children of one x_action_register element. Each
    ''' validation failure raises an error that the handler below turns into one message, returning
    ''' False; writes made before the failure remain in the element. Name and label are stored
    ''' untrimmed, cut to 250 characters. Group is trimmed and cut to 250; description and comment
    ''' are trimmed and cut to 800.
    ''' </summary>
    Private Function WriteActRegPropsFromForm(ByRef objDocElm As MSXML2.IXMLDOMElement) As Boolean
        Dim objObjElm As MSXML2.IXMLDOMElement
        Dim strName As String
        Dim strValue As String

        On Error GoTo ErrorHandler

        ' The head element must already exist below the register element. The register template in
        ' RegisterItem and the documents fetched from the server both supply it.
        objObjElm = objDocElm.selectSingleNode("head")
        If objObjElm Is Nothing Then
            Err.Raise(1, System.Reflection.MethodInfo.GetCurrentMethod.Name, rpLang("frmTransformsRegister", 1, 5, 1, False, "", False))
        End If

        ' name
        If rpU.IsItValidQName(Me.txtRegName.Text, False, False, False) = False Then
            Err.Raise(1, System.Reflection.MethodInfo.GetCurrentMethod.Name, rpLang("frmTransformsRegister", 1, 6, 1, False, "", False))
        End If

        ' The file field receives the same text as the name, so the two always match after a save.
        SetDocFieldChange("name", objObjElm, Microsoft.VisualBasic.Left(Me.txtRegName.Text, 250))
        SetDocFieldChange("file", objObjElm, Microsoft.VisualBasic.Left(Me.txtRegName.Text, 250))

        If Trim(Me.txtRegLabel.Text) = "" Then
            Err.Raise(1, System.Reflection.MethodInfo.GetCurrentMethod.Name, rpLang("frmTransformsRegister", 1, 7, 1, False, "", False))
        End If

        SetDocFieldChange("label", objObjElm, Microsoft.VisualBasic.Left(Me.txtRegLabel.Text, 250))
        SetDocFieldChange("group", objObjElm, Microsoft.VisualBasic.Left(Trim(Me.txtRegGroup.Text), 250))
        SetDocFieldChange("description", objObjElm, Microsoft.VisualBasic.Left(Trim(Me.txtRegDescr.Text), 800))
        SetDocFieldChange("comment", objObjElm, Microsoft.VisualBasic.Left(Trim(Me.txtRegComment.Text), 800))

        ' Parameters use the "(name:type:required:label)" group syntax described at
        ' SolveOnlyForAreaList.
        If Not SolveOnlyForAreaList("parameter", "name,type,required,label", objObjElm, Me.txtRegParams.Text) Then
            Err.Raise(1, System.Reflection.MethodInfo.GetCurrentMethod.Name, rpLang("frmTransformsRegister", 1, 10, 1, False, "", False))
        End If

        ' matching
        objObjElm = objDocElm.selectSingleNode("matching")
        If objObjElm Is Nothing Then
            Err.Raise(1, System.Reflection.MethodInfo.GetCurrentMethod.Name, rpLang("frmTransformsRegister", 1, 8, 1, False, "", False))
        End If

        ' IIf treats any non-zero CheckState as true, so both Checked and Indeterminate are stored
        ' as "true".
        SetDocFieldChange("envir_table", objObjElm, CStr(IIf(Me.chkRegEnvirTable.CheckState, "true", "false")))
        SetDocFieldChange("envir_form", objObjElm, CStr(IIf(Me.chkRegEnvirForm.CheckState, "true", "false")))
        SetDocFieldChange("envir_addon", objObjElm, CStr(IIf(Me.chkRegEnvirAddOn.CheckState, "true", "false")))
        SetDocFieldChange("envir_server", objObjElm, CStr(IIf(Me.chkRegEnvirServer.CheckState, "true", "false")))
        SetDocFieldChange("on_brimeria", objObjElm, CStr(IIf(Me.chkRegOnBrimeria.CheckState, "true", "false")))

        ' Document types are kept as trimmed text, while the user and role lists below pass True
        ' so their entries are filtered through rpU.SelectOnlyDigits.
        If Not SolveOnlyForList("doc_type", objObjElm, Me.txtRegDocType.Text, False) Then
            Err.Raise(1, System.Reflection.MethodInfo.GetCurrentMethod.Name, rpLang("frmTransformsRegister", 1, 9, 1, False, "", False))
        End If

        If Not SolveOnlyForList("user_id", objObjElm, Me.txtRegOnlyForUser.Text, True) Then
            Err.Raise(1, System.Reflection.MethodInfo.GetCurrentMethod.Name, rpLang("frmTransformsRegister", 1, 10, 1, False, "", False))
        End If

        If Not SolveOnlyForList("role_id", objObjElm, Me.txtRegOnlyForRole.Text, True) Then
            Err.Raise(1, System.Reflection.MethodInfo.GetCurrentMethod.Name, rpLang("frmTransformsRegister", 1, 11, 1, False, "", False))
        End If

        WriteActRegPropsFromForm = True

        On Error GoTo 0
        Exit Function
' Err.Description carries the message text raised above, or the text of any runtime error from the
' calls in between.
ErrorHandler:

        MsgBox(rpLang("frmTransformsRegister", 1, 12, 1, False, "", False) & Err.Description, MsgBoxStyle.OkOnly, rpData.Caption)
        On Error GoTo 0
        Exit Function

    End Function

    ''' <summary>
    ''' Syncs the children named strElmName with a "(a)(b)" list. For "(12)(34)", Mid drops the
    ''' first and last characters to give "12)(34", and splitting on ")(" yields "12" and "34". Each
    ''' value reuses the child with equal text or gets a new one with skey "#01", "#02" and so on.
    ''' Every value is marked changed, and every other child of that name is marked deleted. It
    ''' always returns True.
    ''' </summary>
    Private Function SolveOnlyForList(ByRef strElmName As String, ByRef objAreaElm As MSXML2.IXMLDOMElement, ByRef strFieldValue As String, Optional ByRef blnNumberVal As Boolean = False) As Boolean
        Dim objNdList As MSXML2.IXMLDOMNodeList
        Dim intOrIdx As Short
        Dim bytVals() As String
        Dim objElm As MSXML2.IXMLDOMElement

        strFieldValue = Trim(strFieldValue)
        ' An empty field becomes "()", which splits into one empty entry that is skipped, so all
        ' existing children get marked deleted. Because the parameter is ByRef, a Text property
        ' passed in receives this trimmed or "()" value.
        If strFieldValue = "" Then
            strFieldValue = "()"
        End If

        ' The value must be wrapped in parentheses. A bare "12" gives Mid("12", 2, 0), an empty
        ' string, and so adds nothing.
        bytVals = Split(Mid(strFieldValue, 2, Len(strFieldValue) - 2), ")(")

        For intOrIdx = 0 To UBound(bytVals)
            If blnNumberVal Then
                bytVals(intOrIdx) = rpU.SelectOnlyDigits(bytVals(intOrIdx), False, False, False)
            Else
                bytVals(intOrIdx) = Trim(bytVals(intOrIdx))
            End If

            If bytVals(intOrIdx) <> "" Then
                ' Apostrophes become "_" only inside the XPath literal used for lookup. The stored
                ' text keeps the original characters.
                objElm = objAreaElm.selectSingleNode(strElmName & "[.='" & Replace(bytVals(intOrIdx), "'", "_") & "']")

                If objElm Is Nothing Then
                    objElm = rpU.InsertElm(objAreaElm, strElmName, False, Nothing, "", False)
                    objElm.setAttribute("skey", "#0" & intOrIdx + 1)
                End If

                objElm.text = bytVals(intOrIdx)
                objElm.setAttribute("changed", "true")
            End If

        Next intOrIdx

        ' Only children left without a changed attribute are flagged, so entries written in the
        ' loop above are never marked deleted.
        objNdList = objAreaElm.selectNodes(strElmName & "[not(@changed)]")
        For intOrIdx = 0 To objNdList.length - 1
            rpU.SetAttribute(objNdList(intOrIdx), "deleted", "true", "")
        Next intOrIdx

        Return True

    End Function

    ''' <summary>
    ''' Like SolveOnlyForList, but each "(...)" group becomes one strAreaName element with one child
    ''' per name in strElmNames. With names "name,type,required,label", the group
    ''' "(p1:string:true:Label)" gives the values p1, string, true and Label. It returns False after
    ''' a message when there are fewer than two names, the first is not a valid QName, a group is
    ''' empty, or a group's count of ":"-separated values differs from the name count.
    ''' </summary>
    Private Function SolveOnlyForAreaList(ByRef strAreaName As String, ByRef strElmNames As String, ByRef objParAreaElm As MSXML2.IXMLDOMElement, ByRef strFieldValues As String) As Boolean
        Dim objNdList As MSXML2.IXMLDOMNodeList
        Dim objOrElm As MSXML2.IXMLDOMElement
        Dim objSbElm As MSXML2.IXMLDOMElement
        Dim intOrIdx As Short
        Dim bytAreas() As String
        Dim bytVals() As String
        Dim bytNames() As String

        Dim strString As String
        Dim intOrSbdx As Short

        SolveOnlyForAreaList = False

        strString = Trim(strFieldValues)
        ' An empty field skips parsing, so every existing area is marked deleted and True is
        ' returned.
        If strString = "" Then
            GoTo MarkDeleted
        End If

        bytAreas = Split(Mid(strString, 2, Len(strString) - 2), ")(")

        Try
            bytNames = Split(strElmNames, ",")
        Catch Exc As Exception
            MsgBox(rpLang("frmActionTest", 5, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        End Try

        If bytNames.Length <= 1 Or rpU.IsItValidQName(bytNames(0), False, False, False) = False Then
            MsgBox(rpLang("frmActionTest", 5, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        End If

        For intOrIdx = 0 To UBound(bytAreas)
            bytAreas(intOrIdx) = Trim(bytAreas(intOrIdx))
            If bytAreas(intOrIdx) = "" Then
                MsgBox(rpLang("frmActionTest", 5, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Function
            End If

            bytVals = Split(bytAreas(intOrIdx), ":")
            If bytNames.Length <> bytVals.Length Then
                MsgBox(rpLang("frmActionTest", 5, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Function
            End If

            If bytAreas(intOrIdx) = "" Then
                GoTo NextIdx
            End If

            objOrElm = objParAreaElm.selectSingleNode(strAreaName & "[" & bytNames(0) & "='" & Replace(bytAreas(intOrIdx), "'", "_") & "']")
            If objOrElm Is Nothing Then
                objOrElm = rpU.InsertElm(objParAreaElm, strAreaName, False, Nothing, "", False)
                ' A new area gets skey "#0" plus its one-based position, and its first child holds
                ' the first value. The loop below then writes the remaining values.
                objOrElm.setAttribute("skey", "#0" & intOrIdx + 1)

                objSbElm = rpU.InsertElm(objOrElm, bytNames(0), False, Nothing, "", False)
                objSbElm.text = bytVals(0)
                objSbElm.setAttribute("changed", "true")
            End If


            ' Children for the second and later names are created when missing and always
            ' overwritten and marked changed, so an existing area takes the new values.
            For intOrSbdx = 1 To UBound(bytNames)
                objSbElm = objOrElm.selectSingleNode(bytNames(intOrSbdx))
                If objSbElm Is Nothing Then
                    objSbElm = rpU.InsertElm(objOrElm, bytNames(intOrSbdx), False, Nothing, "", False)
                End If
                objSbElm.text = bytVals(intOrSbdx)
                objSbElm.setAttribute("changed", "true")
            Next intOrSbdx
NextIdx:
        Next intOrIdx

MarkDeleted:
        ' An area counts as kept when any of its child elements carries changed; areas without one
        ' are flagged deleted.
        objNdList = objParAreaElm.selectNodes(strAreaName & "[not(*[@changed])]")
        For intOrIdx = 0 To objNdList.length - 1
            rpU.SetAttribute(objNdList(intOrIdx), "deleted", "true", "")
        Next intOrIdx

        SolveOnlyForAreaList = True

    End Function

    ''' <summary>
    ''' Every field written from the form also gets changed="true", the same marker the list helpers
    ''' put on their entries.
    ''' </summary>
    Private Sub SetDocFieldChange(ByRef strElemName As String, ByRef objAreaElm As MSXML2.IXMLDOMElement, ByRef strText As String)
        rpU.SetChildNdText(objAreaElm, strElemName, strText)
        rpU.SetChildNdAttr(objAreaElm, strElemName, "changed", "true", False)
    End Sub

    ''' <summary>
    ''' Lists the transform subfolders that hold the settings file but have no action-list row,
    ''' keeping the selected position where possible. An invalid transform folder shows a message
    ''' and leaves the list as it was.
    ''' </summary>
    Private Sub SetNonRegisteredList()

        With rpU
            Dim objRegXActElm As MSXML2.IXMLDOMElement
            Dim strString As String

            Dim strFldList() As String = .GetSubfolderList(Me.TransformFolder)
            Dim intSelIdx As Short = Me.lstNotRegistered.SelectedIndex
            Dim intFIdx As Short

            If strFldList Is Nothing Then
                MsgBox("Neplatná složka '" & Me.TransformFolder & "' - seznam podsložek není možný.")
                Exit Sub
            End If

            Me.lstNotRegistered.Items.Clear()

            ' The loop starts at 1, so element 0 of the array from GetSubfolderList is never
            ' listed.
            For intFIdx = 1 To UBound(strFldList)
                strString = Me.TransformFolder & "\" & strFldList(intFIdx) & "\" & mstrTransfSetts
                If .MyDir(strString, FileAttribute.Normal) = mstrTransfSetts And mstrTransfSetts <> "" Then
                    ' Only the part of tf_folder before the first "/" is compared. Both "exp" and
                    ' "exp/sub" become "exp" via substring-before(concat(tf_folder,'/'),'/'), so
                    ' folder exp then counts as registered.
                    objRegXActElm = mobjRegLstElm.selectSingleNode("result[@type='action-list']/row[substring-before(concat(@tf_folder,'/'),'/')='" & strFldList(intFIdx) & "']")
                    If objRegXActElm Is Nothing Then
                        Me.lstNotRegistered.Items.Add(strFldList(intFIdx))
                    End If
                End If
            Next intFIdx

            ' The previous index is clamped to the new last item. An empty list gives -1, which
            ' clears the selection.
            If intSelIdx >= Me.lstNotRegistered.Items.Count Then
                intSelIdx = Me.lstNotRegistered.Items.Count - 1
            End If

            Me.lstNotRegistered.SelectedIndex = intSelIdx

        End With

    End Sub

    ''' <summary>
    ''' Rebuilds lstRegistered from every action-list row with a non-empty tf_folder, as "tf_folder
    ''' (pdk)". This is the format GetPdkFromItem and cmdToServer_Click parse. When chkUpdatableOnly
    ''' is checked, only folders that IsTheRegisteredItemUpdatable accepts are added.
    ''' </summary>
    Private Sub SetRegisteredList(Optional ByVal blnByRegistration As Boolean = False)
        With rpU
            Dim objRegXActLstNdList As MSXML2.IXMLDOMNodeList
            Dim objRegXActElm As MSXML2.IXMLDOMElement
            Dim intFIdx As Short
            Dim blnUpdatable As Boolean
            Dim blnAddItem As Boolean

            blnUpdatable = Me.chkUpdatableOnly.Checked

            objRegXActLstNdList = mobjRegLstElm.selectNodes("result[@type='action-list']/row[@tf_folder[.!='']]")

            intFIdx = Me.lstRegistered.SelectedIndex
            ' Clearing and reselecting can raise lstRegistered_SelectedIndexChanged, which loads
            ' fields and may prompt about unsaved edits. mintRgIdx is overwritten below with the
            ' clamped index anyway.
            Me.lstRegistered.Items.Clear()
            For Each objRegXActElm In objRegXActLstNdList
                If blnUpdatable Then
                    blnAddItem = IsTheRegisteredItemUpdatable(objRegXActElm.getAttribute("tf_folder"))
                Else
                    blnAddItem = True
                End If
                If blnAddItem Then
                    Me.lstRegistered.Items.Add(objRegXActElm.getAttribute("tf_folder") & " (" & objRegXActElm.getAttribute("pdk") & ")")
                End If
            Next objRegXActElm

            If intFIdx >= Me.lstRegistered.Items.Count Then
                intFIdx = Me.lstRegistered.Items.Count - 1
            End If

            Me.lstRegistered.SelectedIndex = intFIdx
            ' With no item selected, the edit fields are emptied so no stale data remain.
            If intFIdx < 0 Then
                Me.ClearFields()
            End If
            mintRgIdx = intFIdx
        End With
    End Sub

    ''' <summary>
    ''' Registers the selected unregistered folder in five steps. It reads the folder's settings
    ''' file and writes an action file named after the folder into the independent folder. It then
    ''' fills the fields with defaults and saves a new register record built from them. Finally it
    ''' reloads the data and selects the new item. Failures before the record is built show one
    ''' shared error message.
    ''' </summary>
    Private Sub RegisterItem()
        Dim objXActDoc As New MSXML2.DOMDocument60
        Dim objReqDoc As New MSXML2.DOMDocument60
        Dim objTrfDoc As New MSXML2.DOMDocument60
        Dim strSrcName As String
        Dim strActLabel As String
        Dim strActDescr As String
        Dim strActName As String
        Dim strString As String = ""
        Dim intSubIdx As Short

        If Me.lstNotRegistered.SelectedIndex < 0 Then
            MsgBox(rpLang("frmTransformsRegister", 1, 13, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        strSrcName = Me.lstNotRegistered.Items(Me.lstNotRegistered.SelectedIndex)

        ' The action name is the folder name passed through rpU.ConvertToQName.
        ' SaveActFilesToServer derives the same name to find this file again.
        strActName = rpU.ConvertToQName(strSrcName, False, False, False, False, 0, False)

        If rpU.MyDir(TransformFolder & "\" & strSrcName & "\" & mstrTransfSetts, FileAttribute.Normal) <> mstrTransfSetts Or mstrTransfSetts = "" Then
            GoTo ErrorHandler
        End If

        If objTrfDoc.load(TransformFolder & "\" & strSrcName & "\" & mstrTransfSetts) = False Then
            GoTo ErrorHandler
        End If

        ' The settings file's root supplies the label, which is required, and the notes used as
        ' description.
        strActLabel = Trim(rpU.GetAttribute(objTrfDoc.documentElement, "label"))
        strActDescr = rpU.GetAttribute(objTrfDoc.documentElement, "notes")
        If strActLabel = "" Then
            GoTo ErrorHandler
        End If

        ' The action calls runTransformProcedure with the folder name and label as its two
        ' arguments. Both values, like the attributes, are placed into the markup as plain text.
        objXActDoc.loadXML("<?xml version='1.0' encoding='utf-8'?><action" & _
            " label='" & strActLabel & "'" & _
            " name='" & strActName & "'" & _
            " descr='" & strActDescr & "'" & _
            " match=''" & _
            " run-at=''" & _
            " interface=''" & _
            " icon='action.png'" & _
            " influenced=''" & _
            " note-edit-histiory='false'" & _
            " trigger='button'" & _
            " secrecy-lev=''" & _
            " section=''" & _
            " arguments=''" & _
            " public='true'" & _
            "> <function name='runTransformProcedure'>" & _
            "  <argument name='sTempFld'>" & strSrcName & "</argument>" & _
            "  <argument name='sActLabel'>" & strActLabel & "</argument>" & _
            " </function></action>")

        rpU.MakeFolderWay(IndependFolder, False, False)
        ' rpU.SaveDOM40 yields an empty string on success. Any other text is kept in strString and
        ' shown by the error handler.
        strString = rpU.SaveDOM40(objXActDoc, IndependFolder & "\" & strActName & "." & mstrSufix)

        If strString <> "" Then
            GoTo ErrorHandler
        End If

        With objReqDoc
            objReqDoc.async = False
            objReqDoc.setProperty("SelectionLanguage", "XPath")
            ' The template's dkey '#1000' is used in place of a server key for a new record. The
            ' head children start empty and are filled by WriteActRegPropsFromForm.
            ' transform_folder is already marked changed because no form field writes it.
            objReqDoc.loadXML("<?xml version='1.0' encoding='utf-8'?><request>" & _
                "<save-document>" & _
                "<x_action_register dkey='#1000'>" & _
                "<head><name></name><label></label>" & _
                "<file></file><description></description>" & _
                "<comment></comment><group></group></head>" & _
                "<matching><envir_table>true</envir_table><envir_form>false</envir_form><envir_addon>false</envir_addon></matching>" & _
                "<settings>" & _
                "<valid_from></valid_from>" & _
                "<valid_to></valid_to>" & _
                "<upon_doc_only>false</upon_doc_only>" & _
                "<upon_segm_only>false</upon_segm_only>" & _
                "<transform_folder changed='true'>" & strSrcName & "</transform_folder>" & _
                "</settings>" & _
                "</x_action_register></save-document>" & _
                "</request>")
        End With

        ' These defaults go through the same validation as a manual edit. Access is limited to the
        ' current user's number, as in "(42)", with only the table environment checked.
        ClearFields()

        txtRegDescr.Text = strActDescr
        txtRegLabel.Text = strActLabel
        txtRegName.Text = strActName
        txtRegOnlyForUser.Text = "(" & rpFrmLdr.FxnClient.Client.UserNo & ")"
        chkRegEnvirTable.CheckState = System.Windows.Forms.CheckState.Checked

        ' firstChild.firstChild is the x_action_register element inside save-document.
        If WriteActRegPropsFromForm(objReqDoc.documentElement.firstChild.firstChild) = False Then
            Exit Sub
        End If

        If SaveDoc(objReqDoc) = False Then
            Exit Sub
        End If

        If RefreshRetisterListData() = False Then
            Exit Sub
        End If

        SetNonRegisteredList()
        SetRegisteredList(True)

        ' The new item is found by its "folder (" prefix, since its pdk is known only after the
        ' reload.
        For intSubIdx = 0 To Me.lstRegistered.Items.Count - 1
            If InStr(1, Me.lstRegistered.Items(intSubIdx), strSrcName & " (") = 1 Then
                Me.lstRegistered.SelectedIndex = intSubIdx
                Exit For
            End If
        Next intSubIdx

        Exit Sub
ErrorHandler:

        ' strString is empty unless the action file failed to save, so other failures show the
        ' bare message.
        MsgBox(rpLang("frmTransformsRegister", 2, 1, 1, False, "", False) & vbCrLf & strString, MsgBoxStyle.OkOnly, rpData.Caption)
    End Sub

    ''' <summary>
    ''' Sends a request and returns True only when the response has a child whose type attribute is
    ''' "ok". Otherwise it shows the detail attribute of the response's save-result child. Nothing
    ''' sent or a failed login returns False; only the login failure shows no message.
    ''' </summary>
    Private Function SaveDoc(ByRef objReqDom As MSXML2.DOMDocument60) As Boolean
        Dim objOkElm As MSXML2.IXMLDOMElement

        SaveDoc = False

        If objReqDom Is Nothing Then
            Exit Function
        End If

        If rpFrmLdr.FxnClient.Client.OnLine = False Then
            If rpFrmLdr.FxnClient.Client.LoginToServer(True) = False Then
                GoTo EndOnLine
            End If
        End If

        objOkElm = rpFrmLdr.FxnClient.GetXMLFromServer(objReqDom.documentElement)

        If objOkElm Is Nothing Then
            MsgBox(rpLang("frmTransformsRegister", 2, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        ElseIf objOkElm.selectSingleNode("*[@type='ok']") Is Nothing Then
            MsgBox(rpLang("frmTransformsRegister", 2, 3, 1, False, "", False) & vbCrLf & vbCrLf & rpLang("frmTransformsRegister", 2, 3, 2, False, "", False) & rpU.GetChildNdAttr(objOkElm, "save-result", "detail"), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        Else
            SaveDoc = True
        End If

EndOnLine:

    End Function

    ''' <summary>
    ''' Flags the selected register record as deleted through x_common/deleted. Any answer other
    ''' than Yes, including No, cancels.
    ''' </summary>
    Private Sub RemoveItem()
        Dim objReqDoc As New MSXML2.DOMDocument60
        Dim strPdk As String = ""

        strPdk = GetPdkFromItem(strPdk)

        If strPdk = "" Then
            MsgBox(rpLang("frmTransformsRegister", 2, 4, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        If MsgBox(rpLang("frmTransformsRegister", 2, 5, 1, False, "", False), MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        With objReqDoc
            objReqDoc.async = False
            objReqDoc.loadXML("<?xml version='1.0' encoding='utf-8'?><request>" & _
                "<save-document>" & _
                "<x_action_register dkey='" & strPdk & "'>" & _
                "<x_common><deleted changed='true'>true</deleted></x_common>" & _
                "</x_action_register></save-document>" & _
                "</request>")
        End With

        If SaveDoc(objReqDoc) = False Then
            Exit Sub
        End If

        If RefreshRetisterListData() = False Then
            Exit Sub
        End If

        ' After the reload, the folder reappears among the unregistered items if its settings file
        ' still exists.
        SetNonRegisteredList()
        SetRegisteredList()

    End Sub

    ''' <summary>
    ''' Deletes the selected unregistered folder from disk after confirmation. Only that list is
    ''' rebuilt, because the register data do not change.
    ''' </summary>
    Private Sub RemoveActFolder()
        Dim strString As String

        If Me.lstNotRegistered.SelectedIndex < 0 Then
            MsgBox(rpLang("frmTransformsRegister", 2, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        If MsgBox(rpLang("frmTransformsRegister", 2, 7, 1, False, "", False) & Me.lstNotRegistered.Items.Item(Me.lstNotRegistered.SelectedIndex) & rpLang("frmTransformsRegister", 2, 7, 2, False, "", False), MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        With rpU
            strString = TransformFolder & "\" & Me.lstNotRegistered.Items.Item(Me.lstNotRegistered.SelectedIndex)

            If .RemoveFolder(strString) = True Then
                SetNonRegisteredList()
            Else
                MsgBox(rpLang("frmTransformsRegister", 2, 8, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            End If

        End With

    End Sub

    Private Sub lstNotRegistered_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstNotRegistered.SelectedIndexChanged
        Dim objReqDoc As New MSXML2.DOMDocument60
        Dim strString As String

        ' The labels are cleared first, so a folder whose settings file is missing or unreadable
        ' shows nothing rather than the previous folder's text.
        Me.lblNotRegLabel.Text = ""
        Me.lblNotRegDesc.Text = ""

        If Me.lstNotRegistered.SelectedIndex < 0 Then
            Exit Sub
        End If

        strString = Me.lstNotRegistered.Items.Item(Me.lstNotRegistered.SelectedIndex)

        If rpU.MyDir(TransformFolder & "\" & strString & "\" & mstrTransfSetts, FileAttribute.Normal) <> mstrTransfSetts Or mstrTransfSetts = "" Then
            Exit Sub
        End If

        If objReqDoc.load(TransformFolder & "\" & strString & "\" & mstrTransfSetts) = False Then
            Exit Sub
        End If

        Me.lblNotRegLabel.Text = Trim(rpU.GetAttribute(objReqDoc.documentElement, "label"))

        Me.lblNotRegDesc.Text = rpU.GetAttribute(objReqDoc.documentElement, "notes")

    End Sub

    Private Sub lstRegistered_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRegistered.SelectedIndexChanged
        Dim strPdk As String
        Dim strItm As String = ""

        ' Setting SelectedIndex back to mintRgIdx below raises this event again. This check ends
        ' that second call at once.
        If mintRgIdx = Me.lstRegistered.SelectedIndex Then
            Exit Sub
        End If

        If mblnChanged Then

            Select Case MsgBox(rpLang("frmTransformsRegister", 2, 9, 1, False, "", False) & vbCrLf & vbCrLf & rpLang("frmTransformsRegister", 2, 9, 2, False, "", False), MsgBoxStyle.YesNoCancel)

                ' Yes saves the item shown so far, at mintRgIdx, before the new one loads; a
                ' failed save restores the old selection. No drops the edits. The save also
                ' reloads mobjRegLstElm, so the fields below come from fresh data.
                Case MsgBoxResult.Yes
                    If SaveRegChanges(mintRgIdx) = False Then
                        Me.lstRegistered.SelectedIndex = mintRgIdx
                        Exit Sub
                    End If
                Case MsgBoxResult.Cancel
                    Me.lstRegistered.SelectedIndex = mintRgIdx
                    Exit Sub
            End Select
        End If

        mintRgIdx = Me.lstRegistered.SelectedIndex

        ClearFields()

        strPdk = GetPdkFromItem(strItm)

        mobjRegElm = mobjRegLstElm.selectSingleNode("result[@type='action-list']/row[@pdk='" & strPdk & "']")

        If mobjRegElm Is Nothing Then
            Exit Sub
        End If

        Me.txtRegName.Text = rpU.GetAttribute(mobjRegElm, "name")
        Me.txtRegLabel.Text = rpU.GetAttribute(mobjRegElm, "label")
        Me.txtRegDescr.Text = rpU.GetAttribute(mobjRegElm, "descr")
        Me.txtRegGroup.Text = rpU.GetAttribute(mobjRegElm, "group")
        Me.txtRegComment.Text = rpU.GetAttribute(mobjRegElm, "comment")
        ' The list fields are rebuilt into the same "(a)(b)" and "(n:t:r:l)" forms that the Solve
        ' helpers parse when saving.
        Me.txtRegDocType.Text = GetLineSetOnlyFor(strPdk, "doc_type")
        Me.txtRegOnlyForRole.Text = GetLineSetOnlyFor(strPdk, "role_id")
        Me.txtRegOnlyForUser.Text = GetLineSetOnlyFor(strPdk, "user_id")
        Me.txtRegParams.Text = GetAreaLineSetOnlyFor(strPdk, "parameter", "name,type,required,label")

        ' A box is checked only when the row attribute is exactly "1". ClearFields already
        ' unchecked all of them.
        If rpU.GetAttribute(mobjRegElm, "envir_table") = "1" Then
            Me.chkRegEnvirTable.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If rpU.GetAttribute(mobjRegElm, "envir_addon") = "1" Then
            Me.chkRegEnvirAddOn.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If rpU.GetAttribute(mobjRegElm, "envir_server") = "1" Then
            Me.chkRegEnvirServer.CheckState = System.Windows.Forms.CheckState.Checked
        End If
        If rpU.GetAttribute(mobjRegElm, "envir_form") = "1" Then
            Me.chkRegEnvirForm.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If rpU.GetAttribute(mobjRegElm, "on_brimeria") = "1" Then
            Me.chkRegOnBrimeria.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' Uploading and renaming are allowed only for folders that still exist locally with a
        ' settings file.
        Me.cmdToServer.Enabled = IsTheRegisteredItemUpdatable(rpU.GetAttribute(mobjRegElm, "tf_folder"))
        Me.txtRegName.Enabled = Me.cmdToServer.Enabled

        ' The assignments above raised the change handlers, so the flag is reset to show the
        ' fields match the stored data.
        mblnChanged = False


    End Sub

    ''' <summary>
    ''' Joins the strType values of all rows for one pdk into "(a)(b)" form. Rows for pdk 5 with
    ''' user ids 3 and 8 give "(3)(8)". Empty arguments give "".
    ''' </summary>
    Private Function GetLineSetOnlyFor(ByRef strActPdk As String, ByRef strType As String) As String
        Dim objOnlFrmNdList As MSXML2.IXMLDOMNodeList
        Dim objOnlFrmElm As MSXML2.IXMLDOMElement

        GetLineSetOnlyFor = ""

        If strType = "" Or strActPdk = "" Then
            Exit Function
        End If

        objOnlFrmNdList = mobjRegLstElm.selectNodes("result[@type='" & strType & "']/row[@pdk='" & strActPdk & "' and @" & strType & "[.!='']]")

        For Each objOnlFrmElm In objOnlFrmNdList
            GetLineSetOnlyFor = GetLineSetOnlyFor & "(" & objOnlFrmElm.getAttribute(strType) & ")"
        Next objOnlFrmElm

    End Function

    ''' <summary>
    ''' For every row of the given type and pdk with a non-empty first named attribute, joins the
    ''' named attributes with ":" inside parentheses, giving for example "(p1:string:true:Label)".
    ''' Any exception, such as a name unusable in XPath, returns "".
    ''' </summary>
    Private Function GetAreaLineSetOnlyFor(ByRef strActPdk As String, ByRef strType As String, strNames As String) As String
        Dim objOnlFrmNdList As MSXML2.IXMLDOMNodeList
        Dim objOnlFrmElm As MSXML2.IXMLDOMElement
        Dim arrNames() As String
        Dim dblNm As Long

        GetAreaLineSetOnlyFor = ""

        If strType = "" Or strActPdk = "" Or strNames = "" Then
            Exit Function
        End If

        Try
            arrNames = Split(strNames, ",")

            objOnlFrmNdList = mobjRegLstElm.selectNodes("result[@type='" & strType & "']/row[@pdk='" & strActPdk & "' and @" & arrNames(0) & "[.!='']]")

            For Each objOnlFrmElm In objOnlFrmNdList
                GetAreaLineSetOnlyFor = GetAreaLineSetOnlyFor & "("
                For dblNm = 0 To UBound(arrNames)
                    GetAreaLineSetOnlyFor = GetAreaLineSetOnlyFor & IIf(dblNm = 0, "", ":") & objOnlFrmElm.getAttribute(arrNames(dblNm))
                Next dblNm
                GetAreaLineSetOnlyFor = GetAreaLineSetOnlyFor & ")"
            Next objOnlFrmElm

        Catch Exc As Exception
            GetAreaLineSetOnlyFor = ""
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Each reset raises a change handler, so mblnChanged is cleared last.
    ''' </summary>
    Private Sub ClearFields()

        Me.txtRegDescr.Text = ""
        Me.txtRegDocType.Text = ""
        Me.txtRegLabel.Text = ""
        Me.txtRegName.Text = ""
        Me.txtRegOnlyForRole.Text = ""
        Me.txtRegOnlyForUser.Text = ""
        Me.txtRegComment.Text = ""
        Me.txtRegGroup.Text = ""

        Me.chkRegEnvirTable.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkRegEnvirForm.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkRegEnvirAddOn.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkRegEnvirServer.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkRegOnBrimeria.CheckState = System.Windows.Forms.CheckState.Unchecked

        mblnChanged = False

    End Sub

    ''' <summary>
    ''' Sets a trimmed value as an attribute of mobjRegElm, or removes that attribute when the
    ''' trimmed value is empty.
    ''' </summary>
    Private Sub WriteAProperty(ByVal strValue As String, ByRef strName As String)
        strValue = Trim(strValue)
        If strValue = "" Then
            If Not IsDBNull(mobjRegElm.getAttributeNode(strName)) Then
                mobjRegElm.removeAttribute(strName)
            End If
        Else
            mobjRegElm.setAttribute(strName, strValue)
        End If
    End Sub

    ''' <summary>
    ''' Each TextChanged and CheckStateChanged handler here only sets mblnChanged. The save prompts
    ''' and SaveRegChanges' early exit rely on it, and assignments made in code raise it too.
    ''' </summary>
    Private Sub txtRegLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegLabel.TextChanged
        mblnChanged = True
    End Sub

    Private Sub txtRegLabel_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegLabel.Leave
    End Sub

    Private Sub txtRegDescr_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegDescr.TextChanged
        mblnChanged = True
    End Sub

    Private Sub txtRegDescr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegDescr.Leave
    End Sub

    Private Sub txtRegDocType_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegDocType.TextChanged
        mblnChanged = True
    End Sub

    Private Sub txtRegDocType_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegDocType.Leave
    End Sub

    Private Sub txtRegOnlyForRole_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegOnlyForRole.TextChanged
        mblnChanged = True
    End Sub

    Private Sub txtRegOnlyForUser_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegOnlyForUser.TextChanged
        mblnChanged = True
    End Sub

    Private Sub txtRegOnlyForRole_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegOnlyForRole.Leave
    End Sub

    Private Sub txtRegComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegComment.TextChanged
        mblnChanged = True
    End Sub

    Private Sub txtRegComment_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegComment.Leave
    End Sub

    Private Sub txtRegGroup_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegGroup.TextChanged
        mblnChanged = True
    End Sub

    Private Sub txtRegGroup_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegGroup.Leave
    End Sub

    Private Sub chkRegEnvirTable_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRegEnvirTable.CheckStateChanged
        mblnChanged = True
    End Sub

    Private Sub chkRegEnvirForm_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRegEnvirForm.CheckStateChanged
        mblnChanged = True
    End Sub

    Private Sub chkRegOnBrimeria_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRegOnBrimeria.CheckStateChanged
        mblnChanged = True
    End Sub

    Private Sub txtRegParams_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRegParams.TextChanged
        mblnChanged = True
    End Sub

    Private Sub chkRegEnvirAddOn_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRegEnvirAddOn.CheckStateChanged
        mblnChanged = True
    End Sub

    Private Sub chkRegEnvirSoap_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRegEnvirServer.CheckStateChanged
        mblnChanged = True
    End Sub

    ''' <summary>
    ''' Yes saves the selected item and keeps the form open if that fails. No closes and drops the
    ''' edits. Cancel keeps the form open.
    ''' </summary>
    Private Sub frmTransformsRegister_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mblnChanged = True Then
            Select Case MsgBox(rpLang("frmTransformsRegister", 2, 10, 1, False, "", False) & vbCrLf & vbCrLf & rpLang("frmTransformsRegister", 2, 10, 2, False, "", False), MsgBoxStyle.YesNoCancel)

                Case MsgBoxResult.Yes
                    If SaveRegChanges() = False Then
                        e.Cancel = True
                    End If
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A folder value containing "/" is never updatable. Otherwise it is updatable only when the
    ''' settings file exists in that transform subfolder. "exp/sub" gives False, while "exp" gives
    ''' True if TransformFolder\exp holds the settings file.
    ''' </summary>
    Private Function IsTheRegisteredItemUpdatable(ByVal strActFolder As String) As Boolean
        IsTheRegisteredItemUpdatable = False
        If strActFolder = "" Then
            Exit Function
        End If
        If InStr(strActFolder, "/") > 0 Then

        Else
            strActFolder = Me.TransformFolder & "\" & strActFolder & "\" & mstrTransfSetts
            If rpU.MyDir(strActFolder, FileAttribute.Normal) = mstrTransfSetts And mstrTransfSetts <> "" Then
                IsTheRegisteredItemUpdatable = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Toggling the filter rebuilds the registered list from the data already loaded; no server
    ''' query is made.
    ''' </summary>
    Private Sub chkUpdatableOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUpdatableOnly.CheckedChanged
        SetRegisteredList()
    End Sub

    Private Sub cmdToServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToServer.Click
        Dim strFld As String

        If Me.lstRegistered.SelectedIndex < 0 Then
            Exit Sub
        End If

        ' The folder is the item text before " (", the counterpart of the pdk that GetPdkFromItem
        ' reads after "(".
        strFld = rpU.SubstrBefore(Me.lstRegistered.Items.Item(Me.lstRegistered.SelectedIndex), " (")

        If Me.IsTheRegisteredItemUpdatable(strFld) = False Then
            Exit Sub
        End If

        If MsgBox(rpLang("frmTransformsRegister", 2, 12, 1, False, "", False) & " " & strFld, MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        SaveActFilesToServer(strFld, Me.GetPdkFromItem(""))

        ' The status is cleared whatever the outcome of the upload.
        SetStatus("")

    End Sub

    ''' <summary>
    ''' Uploads one transform folder and its action file in a single request, and returns True only
    ''' when every save-file part succeeds. The request starts from GetXActRegDom, so the form
    ''' fields are validated and saved with the files. Each file in the folder must parse as XML; it
    ''' is sent under "sh-transforms/&lt;folder&gt;". The action file is sent under
    ''' "sh-independent".
    ''' </summary>
    Private Function SaveActFilesToServer(ByVal strActFolder As String, ByVal strPdk As String) As Boolean
        Dim objDoc As New MSXML2.DOMDocument60
        Dim objSFNdList As MSXML2.IXMLDOMNode
        Dim objSFElm As MSXML2.IXMLDOMElement
        Dim objFlDoc As New MSXML2.DOMDocument60
        Dim strActNm As String
        Dim strFiles() As String
        Dim intIdx As Short

        SaveActFilesToServer = False

        If strActFolder = "" Then
            MsgBox(rpLang("frmActionTest", 5, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        End If

        SetStatus(rpLang("frmTransformsRegister", 2, 11, 1, False, "", False) & " " & strActFolder)

        'Check that the index action file exists
        strActNm = rpU.ConvertToQName(strActFolder, False, False, False, False, 0, False)

        ' The action file written by RegisterItem must still exist under the name ConvertToQName
        ' gives this folder.
        If rpU.MyDir(Me.IndependFolder & "\" & strActNm & "." & mstrSufix, FileAttribute.Normal) = "" Then
            MsgBox(rpLang("frmActionTest", 5, 2, 1, False, "", False), MsgBoxStyle.OkOnly)
            Exit Function
        End If

        If rpFrmLdr.FxnClient.Client.OnLine = False Then
            If rpFrmLdr.FxnClient.Client.LoginToServer(True) = False Then
                GoTo EndProc
            End If
        End If

        strFiles = rpU.GetFileList(Me.TransformFolder & "\" & strActFolder, "*.*")

        ' As with the subfolder list, entries start at index 1, so an upper bound of 0 means the
        ' folder holds no files.
        If UBound(strFiles) = 0 Then
            MsgBox(rpLang("frmActionTest", 5, 5, 1, False, "", False), MsgBoxStyle.OkOnly)
            Exit Function
        End If

        objDoc = GetXActRegDom(strPdk)
        If objDoc Is Nothing Then
            GoTo EndProc
        End If

        For intIdx = 1 To UBound(strFiles)
            If objFlDoc.load(Me.TransformFolder & "\" & strActFolder & "\" & strFiles(intIdx)) = False Then
                MsgBox(rpLang("frmActionTest", 5, 6, 1, False, "", False) & " " & Me.TransformFolder & "\" & strActFolder & "\" & strFiles(intIdx) & "." & vbCrLf & objFlDoc.parseError.reason, MsgBoxStyle.OkOnly)
                GoTo EndProc
            End If
            objSFElm = rpU.InsertElm(objDoc.documentElement, "save-file", False, Nothing, "", False)

            objSFElm.setAttribute("name", strFiles(intIdx))
            objSFElm.setAttribute("path", "sh-transforms/" & strActFolder)
            objSFElm.setAttribute("content-prefix", "<?xml version='1.0' encoding='utf-8'?>")
            objSFElm.setAttribute("file-type", "xml")
            objSFElm.setAttribute("codepage", "utf8")
            ' appendChild moves the parsed root out of objFlDoc, so the same document object can
            ' load the next file.
            objSFElm.appendChild(objFlDoc.documentElement)

        Next intIdx

        If objFlDoc.load(Me.IndependFolder & "\" & strActNm & "." & mstrSufix) = False Then
            MsgBox(rpLang("frmActionTest", 5, 6, 1, False, "", False) & " " & Me.IndependFolder & "\" & strActNm & "." & mstrSufix & "." & vbCrLf & objFlDoc.parseError.reason, MsgBoxStyle.OkOnly)
            GoTo EndProc
        End If
        objSFElm = rpU.InsertElm(objDoc.documentElement, "save-file", False, Nothing, "", False)
        objSFElm.setAttribute("name", strActNm & "." & mstrSufix)
        objSFElm.setAttribute("path", "sh-independent")
        objSFElm.setAttribute("content-prefix", "<?xml version='1.0' encoding='utf-8'?>")
        objSFElm.setAttribute("file-type", "xml")
        objSFElm.setAttribute("codepage", "utf8")
        objSFElm.appendChild(objFlDoc.documentElement)

        objSFNdList = rpFrmLdr.FxnClient.Client.GetXMLFromServer(objDoc.documentElement, "", True, True, False, Nothing, False, "")

        If objSFNdList Is Nothing Then
            GoTo EndProc
        End If

        ' Only save-file elements directly under the response root with a type other than "ok"
        ' count as failures. Elements without a type attribute do not match this test.
        If objSFNdList.selectNodes("/*/save-file[@type!='ok']").length > 0 Then
            MsgBox(rpLang("frmActionTest", 5, 7, 1, False, "", False), MsgBoxStyle.OkOnly)
            GoTo EndProc
        End If

        SetStatus(rpLang("frmTransformsRegister", 2, 11, 3, False, "", False) & " " & strActFolder)

        MsgBox(rpLang("frmTransformsRegister", 2, 11, 3, False, "", False) & " " & strActFolder, MsgBoxStyle.OkOnly, rpData.Caption)

        SetStatus("")

        SaveActFilesToServer = True

EndProc:

    End Function


    ''' <summary>
    ''' Built from the settings on every access, as base replication folder, then actions subfolder,
    ''' then transforms subfolder. IndependFolder below is its sibling under the same actions
    ''' subfolder.
    ''' </summary>
    Private ReadOnly Property TransformFolder() As String
        Get
            Return rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfActions & "\" & rpSettings.System_Renamed.SfTransforms
        End Get
    End Property


    Private ReadOnly Property IndependFolder() As String
        Get
            Return rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfActions & "\" & rpSettings.System_Renamed.SfIndependent
        End Get
    End Property


    ''' <summary>
    ''' A private nested class whose only member is a parameterless constructor calling the base
    ''' constructor.
    ''' </summary>
    Private Class SubStepSplitter
        Public Sub New()
            MyBase.New()

        End Sub
    End Class
End Class
