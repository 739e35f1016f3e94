' Backs the server and intranet configuration tabs of the settings form. The server tab lists
' settings from a structure XML element, with a header row for each group. The intranet tab
' flattens a data element by recursion into parallel arrays of display names and XPath strings,
' one entry per list row. Selecting a row fills the edit fields, and the write buttons validate
' the value and store it through rpSettings.AppSettings before rebuilding the list. The shared
' flag mblnDrivsOff is raised whenever code changes a list itself, so that the selection handlers
' ignore those changes. The generate buttons first make sure pending setting changes are saved,
' then write the files.
Option Compare Text
Partial Friend Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form
#Region "Server settings configuration"

    ''' <summary>
    ''' Is empty when ApplicationName is empty; otherwise it joins three parts with backslashes,
    ''' e.g. "D:\Repl", "Apps" and "X" give "D:\Repl\Apps\X".
    ''' </summary>
    Private ReadOnly Property ApplicationFolder() As String
        Get
            Dim strOut As String = ""
            If ApplicationName = "" Then
            Else : strOut = rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System.SfAppTypes & "\" & ApplicationName
            End If
            Return strOut
        End Get
    End Property
    ''' <summary>
    ''' This and the next three properties return the text of the selected list item, or an empty
    ''' string while nothing is selected (SelectedIndex -1).
    ''' </summary>
    Private ReadOnly Property ApplicServiceName() As String
        Get
            Dim strOut As String = ""
            If lstFldAppServices.SelectedIndex < 0 Then : Else : strOut = lstFldAppServices.Items(lstFldAppServices.SelectedIndex)
            End If
            Return strOut
        End Get
    End Property
    Private ReadOnly Property ApplicSchemaFile() As String
        Get
            Dim strOut As String = ""
            If lstFldAppSchemas.SelectedIndex < 0 Then : Else : strOut = lstFldAppSchemas.Items(lstFldAppSchemas.SelectedIndex)
            End If
            Return strOut
        End Get
    End Property
    Private ReadOnly Property ApplicTypeName() As String
        Get
            Dim strOut As String = ""
            If lstFldAppTypes.SelectedIndex < 0 Then : Else : strOut = lstFldAppTypes.Items(lstFldAppTypes.SelectedIndex)
            End If
            Return strOut
        End Get
    End Property
    Private ReadOnly Property ApplicProtocol() As String
        Get
            Dim strOut As String = ""
            If lstFldAppProtcs.SelectedIndex < 0 Then : Else : strOut = lstFldAppProtcs.Items(lstFldAppProtcs.SelectedIndex)
            End If
            Return strOut
        End Get
    End Property


    ''' <summary>
    ''' writes a new version of the Server configuration alvaro.cfg file. Tightly connected with the RpAppSettings class list. The Write file dialog with the default system intralib folder. Overrwrites
    ''' the selected file in both the list and dialog by the default name, alvaro.cfg.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdSrvCfgGenerate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSrvCfgGenerate.Click
        ' Set only when the target path comes from the configured program folder; only in that
        ' case are the VDD and instances files offered afterwards.
        Dim blnForVdd As Boolean = False
        Dim strNewCfgFile As String
        ' Unsaved settings must be saved before generating. Any answer but Yes, a refused close
        ' check or a failed save ends the click without writing anything.
        If rpSettings.AppSettings.Changed Then
            If Not MsgBox(rpLang("frmAppSettsDetail", 53, 6), MsgBoxStyle.YesNoCancel, rpData.Caption) = MsgBoxResult.Yes Then : Exit Sub
            End If
            If Not IsTheClosePossible(False, True) Then : Exit Sub
            End If
            If Not SaveAppSetts() Then : Exit Sub
            End If
        End If
        ' With no program folder configured, the user picks the target in the system folder, and
        ' an empty result (cancelled dialog) aborts. Otherwise the name comes from the instance,
        ' e.g. folder "C:\Srv" and instance "main" give "C:\Srv\main.cfg".
        strNewCfgFile = rpSettings.AppSettings.BasicServerFoldersProgram
        If strNewCfgFile = "" Then
            strNewCfgFile = frmMain.ChooseFile(rpLang("frmAppSettsDetail", 52, 11),
                               rpSettings.AppSettings.BasicReplicFoldersSystem,
                               "alvaro.cfg",
                               "Config file|*.cfg", True)
            If strNewCfgFile = "" Then : Exit Sub
            End If
        Else
            strNewCfgFile &= "\" & rpSettings.AppSettings.InstanceNameOrDefault & ".cfg"
            blnForVdd = True
        End If
        ' IIf picks text variant 2 when the write succeeds and variant 3 when it fails, so one
        ' message reports either outcome.
        MsgBox(rpLang("frmAppSettsDetail", 52, 11, IIf(rpSettings.SrvCfgWriteTextFile(strNewCfgFile), 2, 3)), MsgBoxStyle.OkOnly, rpData.Caption)
        ' The VDD file is optional and follows a Yes/No prompt.
        If blnForVdd Then
            If MsgBox(rpLang("frmAppSettsDetail", 53, 11), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then
                If Not rpSettings.AppSettings.MakeVddFileByAppSettings Then
                    MsgBox(rpLang("frmAppSettsDetail", 53, 12) & "VDD" & rpLang("frmAppSettsDetail", 53, 12, 2), MsgBoxStyle.OkOnly, rpData.Caption)
                Else
                    MsgBox(rpLang("frmAppSettsDetail", 53, 13), MsgBoxStyle.OkOnly, rpData.Caption)
                End If
            End If
            ' The instances file is attempted whatever the VDD answer was. The success text ends
            ' with the target folder, cut at the last backslash, e.g. "C:\Srv\main.cfg" shows
            ' "C:\Srv".
            If Not rpSettings.AppSettings.MakeInstancesCfgFileByAppSettings Then
                MsgBox(rpLang("frmAppSettsDetail", 53, 12) & "instances.cfg" & rpLang("frmAppSettsDetail", 53, 12, 2), MsgBoxStyle.OkOnly, rpData.Caption)
            Else
                MsgBox(rpLang("frmAppSettsDetail", 52, 13) & rpU.SubstrBeforeLast(strNewCfgFile, "\"), MsgBoxStyle.OkOnly, rpData.Caption)
            End If
        End If
    End Sub
#End Region
#Region "Intranet settings configuration"

    ''' <summary>
    ''' Uses the same save-first guard as the server generator, but the target is always chosen in a
    ''' dialog, preset to the system folder and a default file name from the system settings.
    ''' </summary>
    Private Sub cmdIntrCfgGenerate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdIntrCfgGenerate.Click
        Dim strNewIntraSetts As String
        If rpSettings.AppSettings.Changed Then
            If Not MsgBox(rpLang("frmAppSettsDetail", 53, 6), MsgBoxStyle.YesNoCancel, rpData.Caption) = MsgBoxResult.Yes Then : Exit Sub
            End If
            If Not IsTheClosePossible(False, True) Then : Exit Sub
            End If
            If Not SaveAppSetts() Then : Exit Sub
            End If
        End If
        strNewIntraSetts = frmMain.ChooseFile(rpLang("frmAppSettsDetail", 52, 11),
                                              rpSettings.AppSettings.BasicReplicFoldersSystem,
                                              rpSettings.System.FlOutputOtherIntraSetts,
                                              "settings file|*.mxl",
                                              True)
        ' An empty path means the dialog was cancelled.
        If strNewIntraSetts = "" Then : Exit Sub
        End If
        ' Text variant 2 or 3 reports whether the separate intranet settings were saved.
        MsgBox(rpLang("frmAppSettsDetail", 52, 11, IIf(rpSettings.AppSettings.SaveSeparateIntraSetts(strNewIntraSetts), 2, 3)), MsgBoxStyle.OkOnly, rpData.Caption)
    End Sub

    Private Sub cmdSrvCfgWrite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSrvCfgWrite.Click
        ' Validates and writes the value for the currently selected row.
        SrvCfgWriteVal()
    End Sub
    ''' <summary>
    ''' The default index of -1 means the current selection. The selection handler passes the
    ''' previous row instead, to save an edit before leaving it. Returns True only when validation
    ''' passes and SrvCfgSetSettingValue succeeds; blnSkipRefresh lets a caller avoid rebuilding the
    ''' list.
    ''' </summary>
    Private Function SrvCfgWriteVal(Optional ByVal lngIndex As Long = -1, Optional ByVal blnSkipRefresh As Boolean = False) As Boolean
        Dim strSettType As String
        Dim strSettEnum As String
        Dim strOut As String
        Dim blnOut As Boolean
        If lngIndex < 0 Then : lngIndex = lstSrvCfgList.SelectedIndex
        End If
        ' Return True if the value was written
        strSettType = rpU.GetAttribute(rpSettings.SrvCfgGetSettingElem(SrvCfgGetSelectedName(lngIndex)), "type")
        strSettEnum = rpU.GetAttribute(rpSettings.SrvCfgGetSettingElem(SrvCfgGetSelectedName(lngIndex)), "enumeration")
        strOut = ""
        blnOut = False
        Select Case strSettType
            Case "integer"
                ' The text must equal the string form of its own converted value. CStr of a number
                ' is never empty, so an empty integer is rejected, as is any text with letters.
                ' Folder and boolean values, by contrast, may be empty.
                If CStr(rpU.ConvStrToLngLng(txtSrvCfgValue.Text)) <> txtSrvCfgValue.Text Then : strOut = rpLang("frmAppSettsDetail", 53, 1)
                Else 'OK
                End If
            Case "folder"
                ' A non-empty folder must end with a backslash, e.g. "C:\Data\" passes and
                ' "C:\Data" is rejected.
                If txtSrvCfgValue.Text <> "" And Strings.Right(txtSrvCfgValue.Text, 1) <> "\" Then : strOut = rpLang("frmAppSettsDetail", 53, 2)
                Else 'OK
                End If
            Case "boolean"
                ' A non-empty boolean must be TRUE or FALSE, in any letter case.
                If txtSrvCfgValue.Text <> "" And Not (txtSrvCfgValue.Text = "TRUE" Or txtSrvCfgValue.Text = "FALSE") Then : strOut = rpLang("frmAppSettsDetail", 53, 3)
                Else 'OK
                End If
        End Select
        ' The enumeration is a pipe-separated list. Wrapping both sides in pipes matches whole
        ' items only, e.g. "B" is found as "|B|" in "|A|B|C|", while "AB" is not found. This check
        ' runs after the type check and replaces its message when both fail.
        If txtSrvCfgValue.Text <> "" And strSettEnum <> "" Then
            If InStr("|" & strSettEnum & "|", "|" & txtSrvCfgValue.Text & "|", vbTextCompare) = 0 Then
                strOut = rpLang("frmAppSettsDetail", 53, 4)
            End If
        End If
        ' Only one error is shown, after a common prefix, and nothing is stored.
        If strOut <> "" Then
            MsgBox(rpLang("frmAppSettsDetail", 53, 5) & " " & strOut, MsgBoxStyle.OkOnly, rpData.Caption)
        ElseIf rpSettings.AppSettings.SrvCfgSetSettingValue(SrvCfgGetSelectedName(lngIndex), txtSrvCfgValue.Text) Then
            If Not blnSkipRefresh Then : RefreshSrvCfgList()
            End If
            blnOut = True
        End If
        Return blnOut
    End Function

    Private Sub cmdIntrCfgWrite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdIntrCfgWrite.Click
        Dim strOut As String
        strOut = ""
        ' Intranet values are written without validation, to the XPath of the selected row. The
        ' list is rebuilt only when the write succeeds.
        If rpSettings.AppSettings.IntrCfgSetSettingValue(IntrCfgGetSelectedXRef(), txtIntrCfgValue.Text) Then : RefreshIntrCfgList()
        End If
    End Sub

    ''' <summary>
    ''' Check if the AppSettings infrastructure Server Settings structure element is loaded (it is loaded when an application is selected). If not, shows the message. 
    ''' </summary>
    ''' <returns>Returns the structure element existence</returns>
    ''' <remarks></remarks>
    Private Function CheckSrvCfgStructure() As Boolean
        If rpSettings.SrvCfgStructureElem Is Nothing Then
            MsgBox(rpLang("frmAppSettsDetail", 52, 9) & rpSettings.System.FlSystemSrvConfigStructure & rpLang("frmAppSettsDetail", 52, 9, 2), MsgBoxStyle.OkOnly, rpData.Caption)
            Return False
        Else : Return True
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the server list from scratch. The selected index and the old mblnDrivsOff value are
    ''' saved first and restored after the rows are re-added, because Clear and Add would otherwise
    ''' fire the selection handler.
    ''' </summary>
    Private Sub RefreshSrvCfgList()
        Dim lngCurrInd As Long = lstSrvCfgList.SelectedIndex 'frmAppSettsDetail
        Dim objSettElem As MSXML2.IXMLDOMElement
        Dim objSettElems As MSXML2.IXMLDOMNodeList
        Dim objGroupElem As MSXML2.IXMLDOMElement
        Dim objGroupElems As MSXML2.IXMLDOMNodeList
        Dim blnOldDrivesOff As Boolean = mblnDrivsOff
        If Not CheckSrvCfgStructure() Then : Exit Sub
        End If
        mblnDrivsOff = True
        lstSrvCfgList.Items.Clear()
        ' Only groups that contain at least one setting produce rows. Each group gets an
        ' indeterminate header row starting with "===", which the other methods use to recognise
        ' headers.
        objGroupElems = rpSettings.SrvCfgStructureElem.selectNodes("group[setting]")
        Dim strOut As String
        Dim strSetName As String
        For Each objGroupElem In objGroupElems
            strSetName = objGroupElem.getAttribute("name")
            strOut = "============[ " & UCase(strSetName) & " ]========================================================================================"
            lstSrvCfgList.Items.Add(strOut, CheckState.Indeterminate)
            ' Settings without a name, or with an empty one, are skipped.
            objSettElems = objGroupElem.selectNodes("setting[@name[.!='']]")
            For Each objSettElem In objSettElems
                strSetName = objSettElem.getAttribute("name")
                ' The name column is mlngSrvCfgListNameLen + 2 characters wide, and
                ' SrvCfgGetSelectedName reads it back from the row text. With width 10, "port" is
                ' padded with 8 spaces before the value, while "maximumconnections" becomes
                ' "maximumcon.." followed by the value.
                If Len(strSetName) > mlngSrvCfgListNameLen Then
                    strOut = Strings.Left(strSetName, mlngSrvCfgListNameLen) & ".." & rpSettings.AppSettings.SrvCfgGetSettingValue(strSetName)
                Else
                    strOut = strSetName & Strings.Left("                          ", mlngSrvCfgListNameLen + 2 - Len(strSetName)) & rpSettings.AppSettings.SrvCfgGetSettingValue(strSetName)
                End If
                ' The row's check box shows whether the setting is switched on.
                lstSrvCfgList.Items.Add(strOut, rpSettings.AppSettings.SrvCfgIsSettingOn(strSetName))
            Next
        Next
        ' With no previous selection, row 1 is chosen, which is the first setting under the first
        ' header at row 0.
        If lngCurrInd >= 0 Then : lstSrvCfgList.SelectedIndex = CInt(lngCurrInd)
        Else : lstSrvCfgList.SelectedIndex = 1 : lstSrvCfgList.Focus()
        End If
        ' Called directly because the selection handler is suppressed during the rebuild.
        RefreshSrvCfgEditFields()
        mblnDrivsOff = blnOldDrivesOff
    End Sub
    ''' <summary>
    ''' Rebuilds the intranet list. New arrays are built before the list is cleared, and they start
    ''' empty (upper bound -1), so with no data the loop adds no rows.
    ''' </summary>
    Private Sub RefreshIntrCfgList()
        Dim lngCurrInd As Long = lstIntrCfgList.SelectedIndex 'frmAppSettsDetail
        Dim blnOldDrivesOff As Boolean = mblnDrivsOff
        Dim lngCnt As Long
        Dim strTmpNameRefs(-1) As String
        Dim strTmpXPathRefs(-1) As String
        ' Create index arrays for the names, displayied in the name column and xpath references(in the lstXPath entries's tags). Complete with the IntrCfgCompleteListByNode
        IntrCfgCompleteListByNode(rpSettings.AppSettings.IntrCfgDataElem, strTmpNameRefs, "", strTmpXPathRefs, "")
        mblnDrivsOff = True
        lstIntrCfgList.Items.Clear()
        For lngCnt = 0 To UBound(strTmpNameRefs)
            ' Each row is the name padded or cut to 35 characters, a space, and the current value
            ' read through the row's XPath.
            lstIntrCfgList.Items.Add((strTmpNameRefs(lngCnt) & "                                   ").Substring(0, 35) & " " & rpSettings.AppSettings.IntrCfgGetSettingValue(strTmpXPathRefs(lngCnt)))
        Next
        ' This two list are completing with the previous IntrCfgCompleteListByNode()
        mstrIntrCfgNmRefs = strTmpNameRefs
        ' The member arrays are replaced only after the rows are added, so row n matches index n
        ' in both arrays. RefreshIntrCfgEditFields and IntrCfgGetSelectedXRef rely on this.
        mstrIntrCfgXPRefs = strTmpXPathRefs
        ' Restores the previous row, or selects the first row if the list is not empty.
        If lngCurrInd >= 0 Then : lstIntrCfgList.SelectedIndex = CInt(lngCurrInd)
        ElseIf lstIntrCfgList.Items.Count > 0 Then : lstIntrCfgList.SelectedIndex = 0 : lstIntrCfgList.Focus()
        End If
        RefreshIntrCfgEditFields()
        mblnDrivsOff = blnOldDrivesOff
    End Sub
    ''' <summary>
    ''' Recursive procedure, crawls through the child nodes of the given AppSettings element collecting 5 information items to fill the parralel arrays by reference, with the given strNameRef and 
    ''' strArrayRef values adding a dot and the node name deeper and deeper until the bottom level (no child node). The information items are : strNameRefs - the index node name descriptions in the
    ''' first column; strXPathRefs - the index node xpaths as strring containing the full xpath reference from the cfgfldSrvCfgApplication level; The xcap, yscp, exestr - the replicator exe XCAP,
    ''' YSCP and the application exe file name
    '''  </summary>
    ''' <param name="objElm">Referential parameter. The application element given by item reference </param>
    ''' <param name="strNameRefs">Referential parameter.  </param>
    ''' <param name="strParentRef">Index element's ancestor name (all levels up).It is changing during the recursive call, at the bottom level passing to the upper level by value to stay </param>
    ''' <param name="strXPathRefs">Referential parameter</param>
    ''' <param name="strParentXRef">Index element's xpath as string containing the full xpath reference from the cfgfldSrvCfgApplication level  </param>
    ''' <remarks></remarks>
    Private Sub IntrCfgCompleteListByNode(ByRef objElm As MSXML2.IXMLDOMElement,
                                           ByRef strNameRefs() As String,
                                           ByVal strParentRef As String,
                                           ByRef strXPathRefs() As String,
                                           ByVal strParentXRef As String)
        ' For the given element, all its attributes are listed before its child elements. For
        ' example, an element with attribute "a-b" and child <x c="1"/> gives names "ab" and "x.c"
        ' and XPaths "@a-b" and "x/@c".
        Dim objChilds As MSXML2.IXMLDOMNodeList
        Dim lngCnt As Long
        Dim strTmpRef, strTmpXPath As String
        Dim blnSpecAttrsFound As Boolean
        blnSpecAttrsFound = False
        If objElm Is Nothing Or strNameRefs Is Nothing Or strXPathRefs Is Nothing Then : Exit Sub
        End If
        ' Enumarate the specific node's attributes
        objChilds = objElm.selectNodes("@*")
        For lngCnt = 0 To objChilds.length - 1
            ' Adding of a Dot needed, if the Parentref is not zero lenght 
            rpU.AddStringToArray(strNameRefs, (strParentRef & IIf(strParentRef = "", "", ".") & Replace(objChilds.item(lngCnt).nodeName, "-", "")))
            rpU.AddStringToArray(strXPathRefs, (strParentXRef & IIf(strParentXRef = "", "@", "/@") & objChilds.item(lngCnt).nodeName))
            blnSpecAttrsFound = True
        Next
        ' There are some child nodes in this node in this recursion step
        objChilds = objElm.selectNodes("*")
        For lngCnt = 0 To objChilds.length - 1
            ' tmpref : Compound xpath for the given node
            strTmpRef = strParentXRef & IIf(strParentXRef = "", "", "/") & objChilds.item(lngCnt).nodeName
            ' strTmpXPath : Compound Name (or descriptor) for the given node
            strTmpXPath = strParentRef & IIf(strParentRef = "", "", ".") & Replace(objChilds.item(lngCnt).nodeName, "-", "")
            ' A child element with neither sub-elements nor attributes is a leaf and is listed by
            ' its own path. Any other child is recursed into, so its own text is never listed;
            ' only its attributes and descendants are.
            If objChilds.item(lngCnt).selectNodes("*").length = 0 And objChilds.item(lngCnt).selectNodes("@*").length = 0 Then
                ' OK, it is ground level, adding the corres
                rpU.AddStringToArray(strXPathRefs, strTmpRef)
                rpU.AddStringToArray(strNameRefs, strTmpXPath)
                blnSpecAttrsFound = True
            Else
                IntrCfgCompleteListByNode(objChilds.item(lngCnt), strNameRefs, strTmpXPath, strXPathRefs, strTmpRef)
            End If
        Next
    End Sub

    ''' <summary>
    ''' rerfreshes property values of the setting containing edit fields of the selected item.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshSrvCfgEditFields()
        ' Edit fields are hidden for a header row, for no selection, or when no structure element
        ' is found. Otherwise they show the name, the current value, the default and a description
        ' looked up by the element's "lang-no" attribute. The value box is enabled only while the
        ' setting is switched on.
        Dim lngCurrInd As Long = lstSrvCfgList.SelectedIndex
        Dim objSett As MSXML2.IXMLDOMElement = Nothing
        Dim blnOK As Boolean = lngCurrInd >= 0
        Dim blnOldDrivesOff As Boolean = mblnDrivsOff
        Dim strSettName As String = ""
        mblnDrivsOff = True
        If blnOK Then
            If Strings.Left(lstSrvCfgList.Items(CInt(lngCurrInd)), 3) = "===" Then
                blnOK = False
            Else : objSett = rpSettings.SrvCfgGetSettingElem(SrvCfgGetSelectedName())
                strSettName = rpU.GetAttribute(objSett, "name")
                blnOK = Not objSett Is Nothing
            End If
        End If
        ' Show / Hide lots of fields
        lblSrvCfgDefLbl.Visible = blnOK
        lblSrvCfgDefVal.Visible = blnOK
        lblSrvCfgDescr.Visible = blnOK
        lblSrvCfgName.Visible = blnOK
        cmdSrvCfgWrite.Visible = blnOK
        txtSrvCfgValue.Visible = blnOK
        ' mblnDrivsOff is restored on both branches after the controls have been set.
        If Not blnOK Then : mblnDrivsOff = blnOldDrivesOff
        Else
            lblSrvCfgName.Text = strSettName
            txtSrvCfgValue.Text = rpSettings.AppSettings.SrvCfgGetSettingValue(strSettName)
            lblSrvCfgDefVal.Text = rpU.GetAttribute(objSett, "default")
            lblSrvCfgDescr.Text = rpLang("frmAppSettsDetail", 60, rpU.ConvAttrToLng(objSett, "lang-no"))
            txtSrvCfgValue.Enabled = rpSettings.AppSettings.SrvCfgIsSettingOn(strSettName)
            mblnDrivsOff = blnOldDrivesOff
        End If
    End Sub
    Private Sub RefreshIntrCfgEditFields()
        Dim lngCurrInd As Long = lstIntrCfgList.SelectedIndex
        Dim objSett As MSXML2.IXMLDOMElement = Nothing
        Dim blnOK As Boolean = lngCurrInd >= 0
        Dim blnOldDrivesOff As Boolean = mblnDrivsOff
        Dim strSettName As String = ""
        mblnDrivsOff = True
        ' Show / Hide lots of fields
        lblIntrCfgDescr.Visible = blnOK
        lblIntrCfgName.Visible = blnOK
        cmdIntrCfgWrite.Visible = blnOK
        txtIntrCfgValue.Visible = blnOK
        If Not blnOK Then : mblnDrivsOff = blnOldDrivesOff
        Else
            ' The name comes from the parallel array at the same index as the list row.
            lblIntrCfgName.Text = mstrIntrCfgNmRefs(CInt(lngCurrInd))
            txtIntrCfgValue.Text = rpSettings.AppSettings.IntrCfgGetSettingValue(IntrCfgGetSelectedXRef())
            mblnDrivsOff = blnOldDrivesOff
        End If
    End Sub
    ''' <summary>
    ''' Reads the name column from the row text, trimmed, then returns the "name" attribute of the
    ''' matching structure element. Returns an empty string when no row is selected.
    ''' </summary>
    Private Function SrvCfgGetSelectedName(Optional ByVal lngIndex As Long = -1) As String
        Dim strSelString As String
        Dim objSett As MSXML2.IXMLDOMElement
        If lngIndex < 0 Then : lngIndex = lstSrvCfgList.SelectedIndex
        End If
        strSelString = ""
        If lngIndex < 0 Then : ' No item selected
        Else 'there is a selected SrvCfg Item
            strSelString = Trim(Strings.Left(lstSrvCfgList.Items(CInt(lngIndex)), mlngSrvCfgListNameLen + 2))
            objSett = rpSettings.SrvCfgGetSettingElem(strSelString)
            strSelString = rpU.GetAttribute(objSett, "name")
        End If
        Return strSelString
    End Function
    Private Function IntrCfgGetSelectedXRef() As String
        Dim strSelString As String
        Dim lngIndex As Long = lstIntrCfgList.SelectedIndex
        strSelString = ""
        ' An index beyond the XPath array gives an empty reference.
        If lngIndex > UBound(mstrIntrCfgXPRefs) Then : ' No item selected
        Else 'there is a selected Intranet Config Item
            strSelString = mstrIntrCfgXPRefs(CInt(lngIndex))
        End If
        Return strSelString
    End Function

    Private Sub lstSrvCfgList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSrvCfgList.SelectedIndexChanged
        ' Ignored while code, rather than the user, changes the selection.
        If mblnDrivsOff Then : Exit Sub
        End If
        Dim lngNewIndex As Long = lstSrvCfgList.SelectedIndex
        Dim blnOutFrame As Boolean = False
        Dim blnNewOn As Boolean
        ' Deciding whether leaving the edit field is enabled
        If Not mlngSrvCfgLastIndex < 0 Then
            If Strings.Left(lstSrvCfgList.Items(CInt(mlngSrvCfgLastIndex)), 3) = "===" Then
            Else
                If txtSrvCfgValue.Text <> rpSettings.AppSettings.SrvCfgGetSettingValue(SrvCfgGetSelectedName(mlngSrvCfgLastIndex)) Then
                    Select Case MsgBox(rpLang("frmAppSettsDetail", 53, 14), MsgBoxStyle.YesNoCancel, rpData.Caption)
                        Case MsgBoxResult.Yes
                            If Not SrvCfgWriteVal(mlngSrvCfgLastIndex) Then : blnOutFrame = True
                            End If
                        Case MsgBoxResult.No
                        Case Else : blnOutFrame = True
                    End Select
                    If blnOutFrame Then
                        mblnDrivsOff = True
                        lstSrvCfgList.SelectedIndex = CInt(mlngSrvCfgLastIndex)
                        mblnDrivsOff = False
                        Exit Sub
                    End If
                End If
            End If
        End If
        ' Moving the selected index one below in case of a Group Caption item
        If Not lngNewIndex < 0 Then
            ' A click on a header moves to the first setting of that group. If that setting is the
            ' row just left, the user was moving upward, so the selection jumps two rows back to
            ' the last setting of the previous group. For example, with headers at 0 and 5 and row
            ' 6 left for row 5, row 4 is chosen. The > 1 guard keeps row 1 when row 0 is clicked.
            If Strings.Left(lstSrvCfgList.Items(CInt(lngNewIndex)), 3) = "===" Then
                lngNewIndex += 1
                If mlngSrvCfgLastIndex = lngNewIndex And lngNewIndex > 1 Then : lngNewIndex -= 2
                End If
                mblnDrivsOff = True
                lstSrvCfgList.SelectedIndex = CInt(lngNewIndex)
                mblnDrivsOff = False
            End If
            ' Records the row actually landed on, for the next unsaved-edit check.
            mlngSrvCfgLastIndex = lngNewIndex
            ' Store the checkbox state change into the RpAppSetts object
            blnNewOn = lstSrvCfgList.GetItemCheckState(CInt(lngNewIndex)) = CheckState.Checked
            If blnNewOn <> rpSettings.AppSettings.SrvCfgIsSettingOn(SrvCfgGetSelectedName()) Then
                rpSettings.AppSettings.SrvCfgSwitchSetting(SrvCfgGetSelectedName(), lstSrvCfgList.GetItemCheckState(CInt(lngNewIndex)) = CheckState.Checked)
            End If
        End If
        RefreshSrvCfgEditFields()
    End Sub
    Private Sub lstIntrCfgList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstIntrCfgList.SelectedIndexChanged
        If mblnDrivsOff Then : Exit Sub
        End If
        Dim lngNewIndex As Long = lstIntrCfgList.SelectedIndex
        ' Intranet rows need no unsaved-edit check; only the last valid index is kept.
        If Not lngNewIndex < 0 Then : mlngIntrCfgLastIndex = lngNewIndex
        End If
        RefreshIntrCfgEditFields()
    End Sub
#End Region
#Region "Edit field procedures"

    ''' <summary>
    ''' mblnStopWriteChange blocks re-entry while the handler runs. The version is the number before
    ''' " (" in the item text, e.g. "5 (...)" gives 5, and only positive values are stored.
    ''' </summary>
    Private Sub cmbFldSrvIntraVer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFldSrvIntraVer.SelectedIndexChanged
        Dim lngVers As Long
        If mblnStopWriteChange Then : Exit Sub
        End If
        mblnStopWriteChange = True
        If cmbFldSrvIntraVer.SelectedIndex < 0 Then
        Else
            lngVers = rpU.ConvStrToLngLng(rpU.SubstrBefore(cmbFldSrvIntraVer.Items(cmbFldSrvIntraVer.SelectedIndex), " ("))
            If lngVers > 0 Then : rpSettings.AppSettings.BasicVersionOfIntranet = lngVers
            End If
        End If
        mblnStopWriteChange = False
    End Sub

    ''' <summary>
    ''' Same parsing and re-entry guard as the intranet version combo, stored in
    ''' BasicVersionOfBrimeria.
    ''' </summary>
    Private Sub cmbFldSrvBrimeriaVer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFldSrvBrimeriaVer.SelectedIndexChanged
        Dim lngVers As Long
        If mblnStopWriteChange Then : Exit Sub
        End If
        mblnStopWriteChange = True
        If cmbFldSrvBrimeriaVer.SelectedIndex < 0 Then
        Else
            lngVers = rpU.ConvStrToLngLng(rpU.SubstrBefore(cmbFldSrvBrimeriaVer.Items(cmbFldSrvBrimeriaVer.SelectedIndex), " ("))
            If lngVers > 0 Then : rpSettings.AppSettings.BasicVersionOfBrimeria = lngVers
            End If
        End If
        mblnStopWriteChange = False
    End Sub
#End Region

End Class
