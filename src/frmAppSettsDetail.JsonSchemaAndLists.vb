' Handles the application-settings form's work with data structures and list boxes. It imports a
' JSON file as an application schema: the JSON is parsed into an XML DOM, a stored template
' transforms it into the schema document, and the result is registered in the app settings. It
' also names and registers an edited structure file. It refreshes a chain of list boxes:
' applications, then services and schemas, and from schemas on to types and protocols. These lists
' all read the shared ApplicationName and ApplicSchemaFile state. Checkbox handlers write their
' state straight into the app settings unless mblnStopWriteChange is set. Option Compare Text
' makes every string = and <> here case-insensitive, including list matching and the ".fxs" test.
Option Compare Text

Partial Friend Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The steps run in order: check that an application is selected, pick and load a JSON file,
    ''' get a type name, load the conversion template, parse and transform, read the namespace, and
    ''' resolve the target file name. Then the parsed DOM is saved beside the schema, and the schema
    ''' is registered and the list refreshed. Each step can end the sub early with no settings
    ''' change. Passing strTypeName or strFileName skips the matching prompt.
    ''' </summary>
    Private Sub AddJsonSchema(Optional ByVal strTypeName As String = "", Optional ByVal strFileName As String = "")
        'Načte z požadovaného umístění JSON a provede jeho konverzi na XML
        Dim objTrans As New CblvJsonParser
        Dim domXml As MSXML2.DOMDocument60
        Dim strFile As String
        Dim strNamespace As String
        Dim objJson As New CdatTXT
        Dim objSch As New CdatXML
        Dim objTmp As New CdatXML

        ' With no application selected there is nowhere to register the schema, so the user only
        ' gets a message.
        If ApplicationName = "" Then
            MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 1, 1, 1, False, "", False), , RpTransfer.rpData.Caption)
            Exit Sub
        End If
        ' ChooseFile starts in ApplicationFolder and returns an empty string when the dialog is
        ' cancelled.
        strFile = frmMain.ChooseFile(RpTransfer.rpLang("frmAppSettsDetail", 1, 3, 1, False, "", False), ApplicationFolder, "", "JSON data (*.json)|*.json|Všechny soubory (*.*)|*.*", False)
        If strFile = "" Then Exit Sub
        'Načtení JSON zdrojového souboru
        If Not objJson.LoadFrom(strFile, False) Then
            MsgBox(objJson.RpError.Description, , RpTransfer.rpData.Caption)
            Exit Sub
        End If
        If strTypeName = "" Then
            ' The proposed default comes from the chosen path through GetFileNmAndWay and
            ' GetArrItemText, and SubstrBeforeLast cuts it before its last dot. An empty answer,
            ' including Cancel, stops the import.
            strTypeName = InputBox(RpTransfer.rpLang("frmAppSettsDetail", 1, 14, 1, False, "", False), RpTransfer.rpData.Caption, RpTransfer.rpU.SubstrBeforeLast(RpTransfer.rpU.GetArrItemText(RpTransfer.rpU.GetFileNmAndWay(strFile), 1), "."))
            If strTypeName = "" Then Exit Sub
        End If
        'Načtení šablony pro převod JSON Schema na XSD
        If Not objTmp.Load("syst-get-xsd-by-json-temp", "", "", 0, "", False, False) Then
            MsgBox(objTmp.RpError.Description, , RpTransfer.rpData.Caption)
        Else
            Try
                '- přeloží JSON soubor na XML s XSD strukturou
                domXml = objTrans.ParseContent(objJson.Content, strTypeName)
                ' Parser errors are checked before the DOM itself, so a reported sError stops the
                ' import even when a document was returned.
                If objTrans.sError <> "" Then
                    MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 1, 15, 1, False, "", False) & " " & objTrans.sError, , RpTransfer.rpData.Caption)
                    Exit Sub
                End If
                ' A Nothing result without an error text ends the import silently. Otherwise the
                ' template DOM turns the parsed XML into objSch.DOM.
                If domXml Is Nothing Then
                    Exit Sub
                Else
                    '- provede transformaci na strukturu FXS
                    Call RpTransfer.TransformDomToObject(domXml, objTmp.DOM, objSch.DOM)
                End If
            Catch ex As Exception
                ' Exceptions from parsing or transforming get the same localized prefix as parser
                ' errors, followed by the full exception text.
                MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 1, 15, 1, False, "", False) & " " & ex.ToString(), , RpTransfer.rpData.Caption)
                Exit Sub
            End Try
            ' Takes the name attribute of the first child of the schema root whose local name is
            ' 'element', whatever its prefix. That value goes to SetAppSchema as the namespace
            ' argument.
            strNamespace = RpTransfer.rpU.GetChildNdAttr(objSch.DocumentElement, "*[local-name()='element' and @name]", "name")

            If strFileName = "" Then
                ' An empty result from SolveXsdFileName means no name was chosen, so the import
                ' stops before anything is written.
                strFileName = SolveXsdFileName(objSch, False, "")
                If strFileName = "" Then
                    Exit Sub
                End If
            End If
            'uložení json schematu
            Try
                ' Writes the parsed DOM into the schema's folder with the extension replaced; for
                ' example "orders.xsd" becomes "orders.json.xml". A failure here is ignored, and
                ' registration below still goes ahead.
                Call domXml.save(objSch.Folder & "\" & RpTransfer.rpU.SubstrBeforeLast(strFileName, ".") & ".json.xml")
            Catch ex As Exception
            End Try
            'uložení struktury json souboru
            Call RpTransfer.rpSettings.AppSettings.SetAppSchema(ApplicationName, strFileName, False, False, True, strNamespace, strTypeName)
            ' Rebuilds the schema list (and through it the types and protocols) with the newly
            ' registered file selected.
            Call RefreshAppSchemas(strFileName, False)
        End If

    End Sub

    ''' <summary>
    ''' Returns the file name under which the structure is kept, or an empty string when the
    ''' document is not a valid structure or the user cancels. The document must have a document-set
    ''' root whose first child has v-of, type-id and db-tab attributes, plus a replicator-version
    ''' attribute in the NsRpl namespace. If the file lies outside ApplicationFolder or has no name,
    ''' it is saved again under a name the user enters.
    ''' </summary>
    Private Function SolveQuavarelStructFileName(ByRef objStruct As CdatXML, Optional ByVal blnAddFileToSettings As Boolean = False,
                                 Optional ByVal strTypeName As String = "") As String
        'Pokud struktura datových typů nemá zadaný název uložení a je interpretován jako editovaný výstup,
            'nabídne jeho název uložení uživateli a podle nastavení nastavuje název uložení do nastavení
        'Pokud už zadaný je, respektuje ho, ale opět jej může nastavit do nastavení aplikace
        'Při zadání definičního jména typu ho předá.
        Dim strStructFile As String = ""

        Dim xmlNd As MSXML2.IXMLDOMNode

        ' The attribute is found by local name, so any prefix matches; its namespace is checked
        ' separately below.
        xmlNd = objStruct.SelectSingleNode("/document-set[*[1][@v-of and @type-id and @db-tab]]/@*[local-name()='replicator-version']")
        If xmlNd Is Nothing Then
            MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 1, 10, 1, False, "", False), , RpTransfer.rpData.Caption)
            Return strStructFile
        End If
        If xmlNd.namespaceURI <> RpTransfer.rpData.NsRpl Then
            MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 1, 10, 1, False, "", False), , RpTransfer.rpData.Caption)
            Return strStructFile
        End If
        xmlNd = objStruct.SelectSingleNode("/document-set/*[1][@v-of and @type-id and @db-tab]")
        ' An explicit strTypeName wins. Otherwise the type name is the element name of the
        ' document-set's first qualifying child.
        If strTypeName = "" And Not xmlNd Is Nothing Then strTypeName = xmlNd.nodeName

        ' The folder comparison is case-insensitive because of Option Compare Text.
        If objStruct.Folder <> ApplicationFolder Or objStruct.FileName = "" Then
            'žádáme o zadání nového jména uložení souboru struktury zadávaného namísto výstupního
            strStructFile = objStruct.FileName
            ' An unnamed file, or one named like the output-roles structure, is offered under the
            ' type name instead of its current name.
            If strStructFile = "" Or strStructFile = RpTransfer.rpSettings.System_Renamed.FlOutputRolesDocStructure Then strStructFile = strTypeName
            strStructFile = InputBox(RpTransfer.rpLang("frmAppSettsDetail", 1, 8, 1, False, "", False), RpTransfer.rpData.Caption, strStructFile)
            If strStructFile = "" Then Return strStructFile

            ' Adds the extension only when it is missing; for example "orders" becomes
            ' "orders.fxs", while "Orders.FXS" stays as it is because of LCase.
            If LCase(Strings.Right(strStructFile, 4)) <> ".fxs" Then strStructFile = strStructFile & ".fxs"

            ' If the save fails, the entered name is still returned, but the early Return skips
            ' registration in the settings.
            If Not objStruct.Save("input-app-schema", ApplicationName, "", 0, strStructFile, False) Then
                MsgBox(RpTransfer.rpLang("frmAppSettsDetail", 1, 9, 1, False, "", False) & strStructFile & " (" & objStruct.RpError.Description & ")", , RpTransfer.rpData.Caption)
                Return strStructFile
            End If
        Else
            strStructFile = objStruct.FileName
        End If

        ' The type name fills both the argument that AddJsonSchema fills with the namespace and
        ' the type-name argument. The boolean flags also differ from that call.
        If strStructFile <> "" And blnAddFileToSettings Then
            'aplikační struktura musela být připojena
            Call RpTransfer.rpSettings.AppSettings.SetAppSchema(ApplicationName, strStructFile, False, True, False, strTypeName, strTypeName)
        End If

        SolveQuavarelStructFileName = strStructFile
    End Function

    Private Sub cmdFldSrvSystem_Click(eventSender As System.Object, eventArgs As System.EventArgs)
        ' Each folder button below works the same way: BrowseFolder writes the chosen path into
        ' the given text box, and a localized caption describes the folder.
        Call BrowseFolder(txtFldSrvWebRoot, RpTransfer.rpLang("frmAppSettsDetail", 2, 2, 1, False, "", False))
    End Sub

    Private Sub cmdFldSrvDataFiles_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdFldSrvDataFiles.Click
        Call BrowseFolder(txtFldSrvDatabase, RpTransfer.rpLang("frmAppSettsDetail", 2, 3, 1, False, "", False))
    End Sub

    Private Sub cmdFldSrvPrg_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdFldSrvPrg.Click
        Call BrowseFolder(txtFldSrvPrg, RpTransfer.rpLang("frmAppSettsDetail", 2, 1, 1, False, "", False))
    End Sub

    Private Sub cmdFldInput_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdFldInput.Click
        Call BrowseFolder(txtFldAppSyst, RpTransfer.rpLang("frmAppSettsDetail", 2, 4, 1, False, "", False))
    End Sub

    Private Sub cmdFldSystem_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdFldSystem.Click
        Call BrowseFolder(txtFldSystem, RpTransfer.rpLang("frmAppSettsDetail", 2, 5, 1, False, "", False))
    End Sub

    Private Sub cmdFldVersions_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdFldVersions.Click
        Call BrowseFolder(txtFldAppVersions, RpTransfer.rpLang("frmAppSettsDetail", 2, 6, 1, False, "", False))
    End Sub

    Private Sub cmdSettViewer_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdSettViewer.Click
        ' Opens the settings viewer in its "app" mode.
        Call frmMain.ShowSettViewer("app")
    End Sub

    Private Sub RefreshApplications(Optional ByVal blnOnLoad As Boolean = False,
                                    Optional ByVal strToSelectName As String = "",
                                    Optional ByVal blnPreserveSelection As Boolean = False)
        ' An explicit name to select takes priority. Only without one does blnPreserveSelection
        ' reselect the current application.
        If strToSelectName = "" And blnPreserveSelection Then strToSelectName = ApplicationName
        ' After the application list is rebuilt, the dependent lists are refreshed. They receive
        ' only the preserve flag, so each reselects its own current value.
        Call RefreshAnList(lstFldAppApps, RpTransfer.rpSettings.AppSettings.GetApplicationList(True), strToSelectName)

        'Seznam služeb apliakce
        Call RefreshAppServices(, blnPreserveSelection)

        'Seznam struktur dat
        Call RefreshAppSchemas(, blnPreserveSelection)

    End Sub

    Private Sub RefreshAppServices(Optional ByVal strToSelectName As String = "",
                                    Optional ByVal blnPreserveSelection As Boolean = False)
        ' With blnOnlyOnEmpty set, the services list stays enabled for the "___" application and
        ' is disabled only when no application is selected.
        If strToSelectName = "" And blnPreserveSelection Then strToSelectName = ApplicServiceName
        Call RefreshAnList(lstFldAppServices, _
                                 RpTransfer.rpSettings.AppSettings.GetAppServiceList(ApplicationName), strToSelectName)
        Call ListEnablingByAppName(lstFldAppServices, lblFldAppServices, lblFoldersOther01, cmdFldAppServicesAddWsdl, blnOnlyOnEmpty:=True)
    End Sub

    Private Sub RefreshAppSchemas(Optional ByVal strToSelectName As String = "",
                                    Optional ByVal blnPreserveSelection As Boolean = False)
        ' Types and protocols are refreshed after the schema list because both read
        ' ApplicSchemaFile for the current application.
        If strToSelectName = "" And blnPreserveSelection Then strToSelectName = ApplicSchemaFile
        Call RefreshAnList(lstFldAppSchemas, _
                                 RpTransfer.rpSettings.AppSettings.GetAppSchemaFileList(ApplicationName, True), strToSelectName)
        Call ListEnablingByAppName(lstFldAppSchemas, lblFldAppSchemas, lblFoldersOther02, cmdFldAppSchemasAdd)
        'Seznam typů struktury dat
        Call RefreshAppTypes(, blnPreserveSelection)
        'Seznam protokolů struktury dat
        Call RefreshAppProts(, blnPreserveSelection)

    End Sub

    Private Sub RefreshAppTypes(Optional ByVal strToSelectName As String = "", Optional ByVal blnPreserveSelection As Boolean = False)
        If strToSelectName = "" And blnPreserveSelection Then strToSelectName = ApplicTypeName
        Call RefreshAnList(lstFldAppTypes, _
                                 RpTransfer.rpSettings.AppSettings.GetAppTypeList(ApplicationName, ApplicSchemaFile), strToSelectName)
        Call ListEnablingByAppName(lstFldAppTypes, lblFldAppTypes, lblFoldersOther03, cmdFldAppTypesAdd)
    End Sub

    Private Sub RefreshAppProts(Optional ByVal strToSelectName As String = "", Optional ByVal blnPreserveSelection As Boolean = False)
        ' As with the types list, the preserved selection here is taken from ApplicTypeName.
        If strToSelectName = "" And blnPreserveSelection Then strToSelectName = ApplicTypeName
        Call RefreshAnList(lstFldAppProtcs, _
                                 RpTransfer.rpSettings.AppSettings.GetAppProtList(ApplicationName, ApplicSchemaFile), strToSelectName)
        Call ListEnablingByAppName(lstFldAppProtcs, lblFldAppProtcs, , cmdFldAppProtcsAdd)
    End Sub

    ''' <summary>
    ''' Fills the list from strValues and selects the first non-empty entry equal to
    ''' strToSelectName, ignoring case. For example, values {"", "A", "B"} with target "b" select
    ''' index 2. The match is found in the array and then looked up again among the list items. An
    ''' empty target, or no match, leaves nothing selected after Clear. A zero-length array gives
    ''' UBound -1, so the list stays empty.
    ''' </summary>
    Private Sub RefreshAnList(ByRef lstToFulfill As System.Windows.Forms.ListBox, ByRef strValues() As String,
                                Optional ByVal strToSelectName As String = "")
        Dim lngSelIndx As Long = -1
        Dim lngIndx As Long
        Dim blnOffDrivs As Boolean = mblnDrivsOff

        ' mblnDrivsOff is forced to False while the list is rebuilt and the selection set. Its
        ' previous value is restored at the end, so the caller's state is kept.
        mblnDrivsOff = False
        lstToFulfill.Items.Clear()
        For lngIndx = 0 To UBound(strValues)
            lstToFulfill.Items.Add(strValues(lngIndx))
            If lngSelIndx < 0 And strValues(lngIndx) <> "" And strValues(lngIndx) = strToSelectName Then lngSelIndx = lngIndx
        Next lngIndx
        If Not lngSelIndx < 0 Then
            lngSelIndx = -1
            For lngIndx = 0 To lstToFulfill.Items.Count - 1
                If lstToFulfill.Items(lngIndx) = strToSelectName Then
                    lngSelIndx = lngIndx
                    Exit For
                End If
            Next
        End If
        If Not lngSelIndx < 0 Then lstToFulfill.SelectedIndex = lngSelIndx
        mblnDrivsOff = blnOffDrivs
    End Sub

    ''' <summary>
    ''' Enables or disables a list together with its label, an optional second label and an optional
    ''' button. All of them are off when no application is selected, and also for "___" unless
    ''' blnOnlyOnEmpty is set.
    ''' </summary>
    Private Sub ListEnablingByAppName(ByRef lstToDisable As System.Windows.Forms.ListBox, ByRef lblToDisable As System.Windows.Forms.Label,
                                Optional ByRef lblNextToDisable As System.Windows.Forms.Label = Nothing,
                                Optional ByRef cmdToDisable As System.Windows.Forms.Button = Nothing, Optional ByVal blnOnlyOnEmpty As Boolean = False)
        ' Or evaluates both sides, which is harmless here. A missing list or label makes the sub
        ' do nothing.
        If lstToDisable Is Nothing Or lblToDisable Is Nothing Then Exit Sub
        If ApplicationName = "" Or (ApplicationName = "___" And Not blnOnlyOnEmpty) Then
            lstToDisable.Enabled = False
            lblToDisable.Enabled = False
            If lblNextToDisable IsNot Nothing Then lblNextToDisable.Enabled = False
            If cmdToDisable IsNot Nothing Then cmdToDisable.Enabled = False
        Else
            lstToDisable.Enabled = True
            lblToDisable.Enabled = True
            If lblNextToDisable IsNot Nothing Then lblNextToDisable.Enabled = True
            If cmdToDisable IsNot Nothing Then cmdToDisable.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Reloads the customer's other languages. Writing to settings is suppressed while the list is
    ''' filled, and the previous flag value is restored, so a suppression already set by a caller
    ''' stays in force.
    ''' </summary>
    Private Sub RefreshCusOtherLangsList()
        Dim lngIndx As Short
        Dim strLangList() As String
        Dim blnStopWrCh As Boolean = mblnStopWriteChange

        mblnStopWriteChange = True
        strLangList = RpTransfer.rpSettings.AppSettings.BasicCustomerGetAppLangList(False)
        lstCusOtherLangs.Items.Clear()
        For lngIndx = 0 To UBound(strLangList)
            lstCusOtherLangs.Items.Add(strLangList(lngIndx))
        Next
        mblnStopWriteChange = blnStopWrCh
    End Sub

    ''' <summary>
    ''' Every checkbox handler below follows this pattern. While mblnStopWriteChange is set (when
    ''' the form fills controls), the change is not written. Otherwise IIf maps Checked to True and
    ''' both Unchecked and Indeterminate to False, and the result is stored in the matching app
    ''' setting.
    ''' </summary>
    Private Sub chkCmpNmsCapitalLetters_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpNmsCapitalLetters.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.SyntaxNamesCapitalLetters = IIf(chkCmpNmsCapitalLetters.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpNmsUnderscoreValid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpNmsUnderscoreValid.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.SyntaxNamesUnderscoreValid = IIf(chkCmpNmsUnderscoreValid.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpDuplicateSecCode_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpStpDuplicateSecCode.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.StopOnDuplicateSecCode = IIf(chkCmpStpDuplicateSecCode.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpDuplicateShort_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpStpDuplicateShort.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.StopOnDuplicateShort = IIf(chkCmpStpDuplicateShort.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpEmptyBasedOn_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpStpEmptyBasedOn.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.StopOnEmptyBasedon = IIf(chkCmpStpEmptyBasedOn.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpOnIdOverwriting_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpStpOnIdOverwriting.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.StopOnIdOverwriting = IIf(chkCmpStpOnIdOverwriting.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpOthIconsBySource_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpOthIconsBySource.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.SyntaxOtherIconsBySource = IIf(chkCmpOthIconsBySource.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpOthDynamicIcons_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpOthDynamicIcons.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.SyntaxOtherDynamicIcons = IIf(chkCmpOthDynamicIcons.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpNonTextOperator_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpStpNonTextOperator.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.StopOnNonTextOperator = IIf(chkCmpStpNonTextOperator.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpRepBehOnNoneRep_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpStpRepBehOnNoneRep.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.StopOnRepBehOnNoneRep = IIf(chkCmpStpRepBehOnNoneRep.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpErrorCumulation_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpStpErrorCumulation.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.StopOnErrCumulation = IIf(chkCmpStpErrorCumulation.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpUnvalidAttSelect_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpStpUnvalidAttSelect.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.StopOnUnvalidAttSelect = IIf(chkCmpStpUnvalidAttSelect.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpSpecialService_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpStpSpecialService.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.StopOnSpecialService = IIf(chkCmpStpSpecialService.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkCmpStpUnvalidOrder_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCmpStpUnvalidOrder.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.StopOnUnvalidOrder = IIf(chkCmpStpUnvalidOrder.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkFldUseDocsForXdsDesing_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFldUseDocsForXdsDesing.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.BasicReplicFoldersUseDocFolderForXdsDsg = IIf(chkFldUseDocsForXdsDesing.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        ' The subfolder label and text box are enabled from the stored setting, not the checkbox,
        ' so they follow what was actually saved. This only runs when the write was not
        ' suppressed.
        lblFldXdsDesignSubfolder.Enabled = RpTransfer.rpSettings.AppSettings.BasicReplicFoldersUseDocFolderForXdsDsg
        txtFldXdsDesignSubfolder.Enabled = RpTransfer.rpSettings.AppSettings.BasicReplicFoldersUseDocFolderForXdsDsg
    End Sub

    Private Sub chkFldSrvOnLine_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFldSrvOnLine.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        ' Writes the server online flag directly; no other control depends on it here.
        RpTransfer.rpSettings.AppSettings.BasicServerFoldersIsOnLine = IIf(chkFldSrvOnLine.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkFldSrvCombinAuth_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFldSrvCombinAuth.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvCombAuth = IIf(chkFldSrvCombinAuth.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkFldAskForCloseVer_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFldAskForCloseVer.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        ' Stores whether to ask before closing a version; nothing else on the form is updated.
        RpTransfer.rpSettings.AppSettings.BasicAskBeforeCloseVer = IIf(chkFldAskForCloseVer.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
    End Sub

    Private Sub chkFldActuOff_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFldActuOff.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.BasicActuOff = IIf(chkFldActuOff.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        ' Switching updates off changes which technology versions apply, so the versions list is
        ' rebuilt right after the setting is stored.
        Call SetTechnoVersionsList()
    End Sub

    Private Sub chkFldActuBetaV_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFldActuBetaV.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.BasicActuBetaV = IIf(chkFldActuBetaV.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        ' Including beta versions likewise changes the offered versions, so the list is rebuilt
        ' after saving.
        Call SetTechnoVersionsList()
    End Sub


    Private Sub chkCustUpdOff_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCustUpdOff.CheckedChanged
        If mblnStopWriteChange Then Exit Sub
        RpTransfer.rpSettings.AppSettings.CustUpdatersOff = IIf(chkCustUpdOff.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        ' The customer updaters list is usable only while updaters are not switched off, and it
        ' follows the stored value.
        lstCustUpdList.Enabled = Not RpTransfer.rpSettings.AppSettings.CustUpdatersOff
    End Sub

End Class
