' Handles the applications tab of the settings form. Caption labels switch the visible panel and
' its title, and checkboxes copy stop flags into rpSettings.AppSettings. Buttons add and remove
' applications, services, schemas, types and protocols there, each followed by a refresh of the
' matching list. Type and protocol creation both start from SelectElementTypeFromFile, which
' yields a prefixed element name that callers split at the colon. Option Compare Text makes every
' "=" string test and Select Case here ignore case.
Option Compare Text

Imports <xmlns:q1="input-app-schema">
Imports <xmlns:q2="output-quavarel-protocol">
Imports <xmlns:q3="input-json-wsep">
Imports <xmlns="output-quavarel-protocol-2">
Imports sellaVan.CRpResult
Imports sellaVan.CdatXMLVersionMigration

Partial Friend Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form
#Region "Load Catalog Files"
    ''' <summary>
    ''' Each caption handler follows the same pattern: ShowPictBox brings up the matching panel,
    ''' then rpLang fetches the section title by form name and index numbers.
    ''' </summary>
    Private Sub lblCaptionA1_Click(sender As Object, e As EventArgs) Handles lblCaptionA1.Click
        ShowPictBox(pctCustomer)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 4)
    End Sub

    Private Sub lblCaptionB1_Click(sender As Object, e As EventArgs) Handles lblCaptionB1.Click
        ShowPictBox(pctFoldersReplicator)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 5)
    End Sub

    Private Sub lblCaptionB2_Click(sender As Object, e As EventArgs) Handles lblCaptionB2.Click
        ShowPictBox(pctFoldersServer)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 6)
    End Sub

    Private Sub lblCaptionC1_Click(sender As Object, e As EventArgs) Handles lblCaptionC1.Click
        ShowPictBox(pctInitsText)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 7)
    End Sub

    Private Sub lblCaptionC2_Click(sender As Object, e As EventArgs) Handles lblCaptionC2.Click
        ShowPictBox(pctInitsElement)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 8)
    End Sub

    Private Sub lblCaptionC3_Click(sender As Object, e As EventArgs) Handles lblCaptionC3.Click
        ShowPictBox(pctInitsArea)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 9)
    End Sub

    Private Sub lblCaptionC4_Click(sender As Object, e As EventArgs) Handles lblCaptionC4.Click
        ShowPictBox(pctInitsDocument)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 10)
    End Sub

    Private Sub lblCaptionC5_Click(sender As Object, e As EventArgs) Handles lblCaptionC5.Click
        ShowPictBox(pctInitsAction)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 11)
    End Sub

    Private Sub lblCaptionD1_Click(sender As Object, e As EventArgs) Handles lblCaptionD1.Click
        ShowPictBox(pctCompletStop)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 12)
    End Sub

    Private Sub lblCaptionD2_Click(sender As Object, e As EventArgs) Handles lblCaptionD2.Click
        ShowPictBox(pctCompletSyntax)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 13)
    End Sub
    Private Sub lblCaptionB3_Click(sender As Object, e As EventArgs) Handles lblCaptionB3.Click
        ShowPictBox(pctFoldersOtherApps)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 14)
    End Sub

    Private Sub lblCaptionE1_Click(sender As Object, e As EventArgs) Handles lblCaptionE1.Click
        ShowPictBox(pctDatabase)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 15)
    End Sub

    Private Sub lblCaptionE2_Click(sender As Object, e As EventArgs) Handles lblCaptionE2.Click
        ShowPictBox(pctServerConfig)
        ' This title uses the four-argument rpLang form. The server config list is then refreshed,
        ' so the panel opens on the current entries rather than stale ones.
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 15, 2)

        RefreshSrvCfgList()
    End Sub

    Private Sub lblCaptionE3_Click(sender As Object, e As EventArgs) Handles lblCaptionE3.Click
        ShowPictBox(pctIntraConfig)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 15, 3)

        RefreshIntrCfgList()
    End Sub

    Private Sub lblCaptionE4_Click(sender As Object, e As EventArgs) Handles lblCaptionE4.Click
        ShowPictBox(pctCustUpdater)
        ' Like the E3 handler, this one refreshes the intra config list when its panel is shown.
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 11, 2)

        RefreshIntrCfgList()
    End Sub

    Private Sub lblCaptionF1_Click(sender As Object, e As EventArgs) Handles lblCaptionF1.Click
        ShowPictBox(pctPagesForms)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 16)
    End Sub

    Private Sub lblCaptionF2_Click(sender As Object, e As EventArgs) Handles lblCaptionF2.Click
        ShowPictBox(pctPagesNumbers)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 17)
    End Sub

    Private Sub lblCaptionF3_Click(sender As Object, e As EventArgs) Handles lblCaptionF3.Click
        ShowPictBox(pctPagesOther)
        lblPartCaption.Text = rpLang("frmAppSettsDetail", 3, 18)
    End Sub

    Private Sub chkCmpStpInheritMissing_CheckedChanged(sender As Object, e As EventArgs) Handles chkCmpStpInheritMissing.CheckedChanged
        ' While mblnStopWriteChange is True, a change to the checkbox is not copied into the
        ' settings. Setting the box under that flag leaves the stored value as it was.
        If mblnStopWriteChange Then Exit Sub
        ' Only CheckState.Checked gives True, so both Unchecked and Indeterminate store False.
        rpSettings.AppSettings.StopOnInheritMissing = IIf(chkCmpStpInheritMissing.CheckState = CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpNonSandwichSrc_CheckedChanged(sender As Object, e As EventArgs) Handles chkCmpStpNonSandwichSrc.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        rpSettings.AppSettings.StopNonSandwichSrc = IIf(chkCmpStpNonSandwichSrc.CheckState = CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpDtwChange_CheckedChanged(sender As Object, e As EventArgs) Handles chkCmpStpDtwChange.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        rpSettings.AppSettings.StopDtwChange = IIf(chkCmpStpDtwChange.CheckState = CheckState.Checked, True, False)
    End Sub

#End Region
#Region "Folders Applications"
    Private Sub cmdFldAppServicesAddWsdl_Click(sender As Object, e As EventArgs) Handles cmdFldAppServicesAddWsdl.Click
        ' ChooseValue gets "key:label" pairs joined by "|", and the key it returns picks the
        ' reader. A return that matches none of the three keys, such as an empty one, runs
        ' nothing.
        Select Case frmMain.ChooseValue("JSON-WSP:WSP - " & rpLang("frmAppSettsDetail", 4, 12, 1) & "|WSDL:WSDL - " & rpLang("frmAppSettsDetail", 4, 12, 2) & "|quavarel-prot:alvaro protocol - " & rpLang("frmAppSettsDetail", 4, 12, 3), )
            Case "JSON-WSP"
                ReadJWspAndGetXsd()

            Case "WSDL"
                ReadWsdlAndGetXsd()

            Case "quavarel-prot"
                ReadQuavarelProtocol()
        End Select
    End Sub

    Private Sub cmdFldAppTypesAdd_Click(sender As Object, e As EventArgs) Handles cmdFldAppTypesAdd.Click
        Dim strRelativeElemName As String
        ' The result looks like "xsd:Order", "fxs:invoice" or "". The part after the colon is the
        ' type name, so "" and a bare "xsd:" both end here.
        strRelativeElemName = SelectElementTypeFromFile()
        If rpU.SubstrAfter(strRelativeElemName, ":") = "" Then Exit Sub

        ' For "xsd:Order", the type "Order" is registered against the selected schema file with
        ' False as the last argument. The list is then refreshed with "Order" as its argument.
        rpSettings.AppSettings.SetAppType(ApplicationName, rpU.SubstrAfter(strRelativeElemName, ":"), ApplicSchemaFile, False, rpU.StartsWith(strRelativeElemName, "fxs:"))
        '20190306, the fxs indication is passed by the method's bool param 'UseFxsMask'
        RefreshAppTypes(rpU.SubstrAfter(strRelativeElemName, ":"))
    End Sub

    Private Sub cmdFldAppProtcsAdd_Click(sender As Object, e As EventArgs) Handles cmdFldAppProtcsAdd.Click
        Dim blnIsXsvMask As Boolean
        Dim strRelativeElemName As String
        Dim xps As CblvFxsParser = Nothing
        Dim xss As CblvXsdSchema = Nothing

        strRelativeElemName = SelectElementTypeFromFile()
        ' The prefix decides which builder makes the protocol. "fxs:" goes to CblvFxsParser and
        ' anything else goes to CblvXsdSchema.
        blnIsXsvMask = rpU.StartsWith(strRelativeElemName, "fxs:")
        If rpU.SubstrAfter(strRelativeElemName, ":") = "" Then Exit Sub

        If blnIsXsvMask Then
            xps = New CblvFxsParser
            If Not xps.MakeSchemaProtocol(ApplicationName, rpU.SubstrAfter(strRelativeElemName, ":"), , ApplicSchemaFile) Then
                ' The message stacks the error description, then the reference if there is one,
                ' then "Class.Procedure". The method then exits before RefreshAppProts, so the
                ' list is untouched on failure.
                MsgBox(
                  rpLang("frmAppSettsDetail", 5, 6, 1) & xps.RpError.Description _
                & IIf(xps.RpError.Reference <> "", vbNewLine & vbNewLine & rpLang("frmAppSettsDetail", 5, 5, 2) & xps.RpError.Reference, "") _
                & vbNewLine & vbNewLine & xps.RpError.ClassName & "." & xps.RpError.ProcedureName)
                Exit Sub
            End If
        Else
            xss = New CblvXsdSchema
            If Not xss.MakeOnlySchemaProtocol(ApplicationName, rpU.SubstrAfter(strRelativeElemName, ":"), , ApplicSchemaFile) Then
                MsgBox(
                  rpLang("frmAppSettsDetail", 5, 5, 1) & xss.RpError.Description _
                & IIf(xss.RpError.Reference <> "", vbNewLine & vbNewLine & rpLang("frmAppSettsDetail", 5, 6, 2) & xss.RpError.Reference, "") _
                & vbNewLine & vbNewLine & xss.RpError.ClassName & "." & xss.RpError.ProcedureName)
                Exit Sub
            End If
        End If
        RefreshAppProts(rpU.SubstrAfter(strRelativeElemName, ":"))
    End Sub

    ''' <summary>
    ''' Returns True only when the copy succeeds. Refusing the prompt, having no export list, or a
    ''' failed CopyWsProtocols all leave the result at its default False.
    ''' </summary>
    Private Function ActualizeProtocolsAtServer(Optional blnAskToSaveSetts As Boolean = False) As Boolean
        Dim rpInst As CDatInstall = New CDatInstall

        If blnAskToSaveSetts Then
            If MsgBox(rpLang("frmAppSettsDetail", 5, 2, 1) & rpLang("frmAppSettsDetail", 5, 2, 2) & vbNewLine & rpLang("frmAppSettsDetail", 5, 2, 3), MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then
                ActualizeProtocolsAtServer = False
                Exit Function
            End If
        End If
        If rpSettings.AppSettings.ExportProtocolList Is Nothing Then
            MsgBox(rpLang("frmAppSettsDetail", 5, 3, 1), , rpData.Caption)
        Else
            ' Save runs before the copy, so the settings are written even when CopyWsProtocols
            ' then fails.
            rpSettings.AppSettings.Save()
            If Not rpInst.CopyWsProtocols Then
                MsgBox(rpInst.RpError.Description, , rpData.Caption)
            Else
                MsgBox(rpLang("frmAppSettsDetail", 5, 4, 1), , rpData.Caption)
                ActualizeProtocolsAtServer = True
            End If
        End If
    End Function
    Private Sub cmdFldAppActualizeSrv_Click(sender As Object, e As EventArgs) Handles cmdFldAppActualizeSrv.Click
        ' The button always passes True, so the user confirms before anything is saved or copied.
        ActualizeProtocolsAtServer(True)
    End Sub

    ''' <summary>
    ''' strDefaultName is filled only by the handler's own recursive calls, so a re-prompt opens
    ''' with the rejected name already typed. Each retry adds one more nested call, and choosing
    ''' Cancel on the message ends the chain.
    ''' </summary>
    Private Sub cmdFldAppAppsAdd_Click(sender As Object, e As EventArgs, Optional strDefaultName As String = "") Handles cmdFldAppAppsAdd.Click
        Dim strAppName As String
        Dim strAppFolder As String

        strAppName = InputBox(rpLang("frmAppSettsDetail", 4, 1, 1), rpLang("frmAppSettsDetail", 4, 1, 2) & rpData.Caption, strDefaultName, -1, -1)
        ' An empty answer, including Cancel on the InputBox, stops without a message.
        If strAppName = "" Then Exit Sub
        ' A name is rejected if it is not a valid QName, if it has 128 or more characters, or if
        ' it is "___". "___" is the name ApplicationName reports for the local application, so a
        ' new application cannot take it.
        If Not rpU.IsItValidQName(strAppName) Or Len(strAppName) >= 128 Or Trim(strAppName) = "___" Then
            If MsgBox(rpLang("frmAppSettsDetail", 4, 2, 1), MsgBoxStyle.OkCancel, rpData.Caption) = MsgBoxResult.Ok Then
                cmdFldAppAppsAdd_Click(sender, e, strAppName)
            End If
        ElseIf Trim(LCase(strAppName)) = "pattern" Then
            MsgBox(rpLang("frmAppSettsDetail", 2, 14, 1), , rpData.Caption)
        Else
            ' For the name "Orders", the folder is BasicReplicFoldersAppSyst\SfAppTypes\Orders.
            strAppFolder = rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppTypes & "\" & strAppName
            If rpSettings.AppSettings.HasApplication(strAppName) Then
                If MsgBox(rpLang("frmAppSettsDetail", 4, 3, 1), MsgBoxStyle.OkCancel, rpData.Caption) = MsgBoxResult.Ok Then
                    cmdFldAppAppsAdd_Click(sender, e, strAppName)
                End If
            Else
                ' The application is registered only after its folder exists. The refresh then
                ' selects the new name.
                If Not rpU.MakeFolderWay(strAppFolder) Then
                    MsgBox(rpLang("frmAppSettsDetail", 4, 4, 1) & strAppFolder)
                Else
                    rpSettings.AppSettings.SetApplication(strAppName)
                    RefreshApplications(, strAppName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns "" whenever a precondition fails: no application selected, a folder name mismatch,
    ''' no schema file, a failed load, or no matching elements. A document-set catalog gives "fxs:"
    ''' plus the node name of its first qualifying child. An XSD gives "xsd:" plus the element the
    ''' user picks from the schema's top-level named elements.
    ''' </summary>
    Private Function SelectElementTypeFromFile() As String
        Dim rpXsd As New CdatXML

        Dim strTypes(-1) As String
        Dim oElems As MSXML2.IXMLDOMNodeList
        Dim oElem As MSXML2.IXMLDOMElement

        SelectElementTypeFromFile = ""
        If ApplicationName = "" Then
            MsgBox(rpLang("frmAppSettsDetail", 1, 1, 1), , rpData.Caption)
        Else
            ' The folder is created first, so that MyDir has a folder to look at.
            rpU.MakeFolderWay(ApplicationFolder)
            ' The name MyDir reports for the folder must equal the application name, ignoring
            ' case.
            If LCase(rpU.MyDir(ApplicationFolder, FileAttribute.Directory)) <> LCase(ApplicationName) Then
                MsgBox(rpLang("frmAppSettsDetail", 1, 2, 1) & ApplicationFolder, , rpData.Caption) 'it should never occur
            ElseIf ApplicSchemaFile = "" Then
                MsgBox(rpLang("frmAppSettsDetail", 1, 3, 2) & ApplicationFolder, , rpData.Caption)
            ElseIf Not rpXsd.Load("input-app-schema", ApplicationName, , , ApplicSchemaFile) Then
                MsgBox(rpLang("frmAppSettsDetail", 1, 4, 1) & " " & rpXsd.rpError.Description)
            Else 'catalog loaded
                If rpXsd.DocumentElement.nodeName = "document-set" Then
                    ' This matches direct children of the root that carry v-of, type-id and
                    ' db-tab. The tab inside the expression is ordinary XPath whitespace.
                    oElems = rpXsd.SelectNodes("/*/*[@v-of and @type-id and" & vbTab & "@db-tab]")
                Else
                    ' local-name() lets the schema and element nodes match whatever namespace
                    ' prefix the XSD uses.
                    oElems = rpXsd.SelectNodes("/*[local-name()='schema']/*[local-name()='element' and @name]")
                End If
                If oElems.length = 0 Then
                    MsgBox(rpLang("frmAppSettsDetail", 1, 6, 1), , rpData.Caption)
                ElseIf rpXsd.DocumentElement.nodeName = "document-set" Then 'it is a little bit reverse
                    ' No choice is offered for a document-set. For a first match <invoice
                    ' v-of=".." type-id=".." db-tab="..">, the result is "fxs:invoice".
                    SelectElementTypeFromFile = "fxs:" & oElems(0).nodeName
                Else
                    For Each oElem In oElems
                        ' Key and label are the same name, so the list reads like
                        ' "Order:Order|Customer:Customer" and the returned key is the element name
                        ' itself.
                        rpU.AddStringToArray(strTypes, oElem.getAttribute("name") & ":" & oElem.getAttribute("name"), True)
                    Next
                    ' If the chooser returns nothing, the result is a bare "xsd:", which callers
                    ' treat as no selection.
                    SelectElementTypeFromFile = "xsd:" & frmMain.ChooseValue(Join(strTypes, "|"))
                End If
            End If
        End If
    End Function

    Private Sub cmdFldAppAppsRemove_Click(sender As Object, e As EventArgs, Optional strDefaultName As String = "") Handles cmdFldAppAppsRemove.Click
        ' Removal uses the currently selected application. RefreshApplications is then called
        ' without a name to select.
        rpSettings.AppSettings.RemoveApplication(ApplicationName)
        RefreshApplications()
    End Sub

    Private Sub cmdFldAppServicesRemove_Click(sender As Object, e As EventArgs) Handles cmdFldAppServicesRemove.Click
        ' The remove handlers below share one pattern: take the names from the current list
        ' selections, remove the entry, then refresh only the list that shows it.
        rpSettings.AppSettings.RemoveAppService(ApplicationName, ApplicServiceName)
        RefreshAppServices()
    End Sub

    Private Sub cmdFldAppSchemasRemove_Click(sender As Object, e As EventArgs) Handles cmdFldAppSchemasRemove.Click
        rpSettings.AppSettings.RemoveAppSchema(ApplicationName, ApplicSchemaFile)
        RefreshAppSchemas()
    End Sub

    Private Sub cmdFldAppTypesRemove_Click(sender As Object, e As EventArgs) Handles cmdFldAppTypesRemove.Click
        rpSettings.AppSettings.RemoveAppType(ApplicationName, ApplicTypeName)
        RefreshAppTypes()
    End Sub

    Private Sub cmdFldAppProtcsRemove_Click(sender As Object, e As EventArgs) Handles cmdFldAppProtcsRemove.Click
        rpSettings.AppSettings.RemoveAppProtocol(ApplicationName, ApplicProtocol)
        RefreshAppProts()
    End Sub

    ''' <summary>
    ''' A new protocol needs a selected application and a name converted by ConvertToQName. An empty
    ''' converted name stops here.
    ''' </summary>
    Private Sub cmdFldAppProtcsCreate_Click(sender As Object, e As EventArgs) Handles cmdFldAppProtcsCreate.Click
        Dim strNewQName As String

        If ApplicationName = "" Then
            MsgBox(rpLang("frmAppSettsDetail", 1, 1, 1), , rpData.Caption)
            Exit Sub
        End If

        strNewQName = rpU.ConvertToQName(InputBox(rpLang("frmAppSettsDetail", 5, 12, 1), rpData.Caption, "my_service"))
        If strNewQName = "" Then Exit Sub

        ' EstablishNewProtocol must succeed before the dialog opens. The service is registered and
        ' listed only if the dialog reports ProtSaved, so cancelling leaves the settings
        ' unchanged.
        If Not dlgPutAProtTogether.EstablishNewProtocol(ApplicationName, strNewQName) Then Exit Sub

        dlgPutAProtTogether.ShowDialog()
        If dlgPutAProtTogether.ProtSaved Then
            rpSettings.AppSettings.SetAppService(ApplicationName, strNewQName)
            RefreshAppServices()
        End If
    End Sub

    Private Sub cmdFldAppProtcsRefr_Click(sender As Object, e As EventArgs) Handles cmdFldAppProtcsRefr.Click
        ' Reloading methods needs both an application and a service selected, and each missing one
        ' has its own message.
        If ApplicationName = "" Then
            MsgBox(rpLang("frmAppSettsDetail", 1, 1, 1), , rpData.Caption)
            Exit Sub
        ElseIf ApplicServiceName = "" Then
            MsgBox(rpLang("frmAppSettsDetail", 1, 1, 2), , rpData.Caption)
            Exit Sub
        End If

        ' A False return from ReloadProtocolMethods is reported, but no list is refreshed in
        ' either case.
        If Not rpSettings.AppSettings.ReloadProtocolMethods(ApplicationName, ApplicServiceName) Then
            MsgBox(rpLang("frmAppSettsDetail", 1, 4, 2), , rpData.Caption)
        End If
    End Sub

    Private Sub cmdFldAppProtcsEdit_Click(sender As Object, e As EventArgs) Handles cmdFldAppProtcsEdit.Click
        ' The dialog opens only when LoadProtocol succeeds. On failure the empty branch does
        ' nothing.
        If Not dlgPutAProtTogether.LoadProtocol(ApplicationName, ApplicServiceName) Then
        Else
            dlgPutAProtTogether.ShowDialog()
        End If
    End Sub
    Private Sub lstFldAppApps_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstFldAppApps.SelectedIndexChanged
        ' While mblnDrivsOff is set, selection changes do not cascade. Otherwise, picking an
        ' application reloads services and schemas, and picking a schema in turn reloads types and
        ' protocols.
        If mblnDrivsOff Then Exit Sub
        RefreshAppServices()
        RefreshAppSchemas()
    End Sub
    Private Sub lstFldAppSchemas_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstFldAppSchemas.SelectedIndexChanged
        If mblnDrivsOff Then Exit Sub
        RefreshAppTypes()
        RefreshAppProts()
    End Sub


    ''' <summary>
    ''' Returns "" when no item is selected, which callers test to mean no application. Otherwise it
    ''' returns the selected item, except that LocalAppAsName (compared ignoring case) becomes
    ''' "___".
    ''' </summary>
    Private ReadOnly Property ApplicationName() As String
        Get
            ApplicationName = ""
            If lstFldAppApps.SelectedIndex < 0 Then Exit Property
            ApplicationName = lstFldAppApps.Items(lstFldAppApps.SelectedIndex)
            If ApplicationName = rpSettings.System_Renamed.LocalAppAsName Then ApplicationName = "___"
        End Get
    End Property

#End Region
End Class
