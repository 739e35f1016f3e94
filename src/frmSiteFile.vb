Option Compare Text
Friend Class frmSiteFile
    Inherits System.Windows.Forms.Form

    ' Dokument pro definici sekce Site-Files
    Private mobjSiteFiles As New CdatXML

    Private mblnNoteChng As Boolean = False        ' indikuje, že poznámka byla změněna a je nutné uložit s click spustí...
    Private mblnLoaded As Boolean = False ' védy, padá-li sem na activate podruhé (po zavření nějakého dialogu)
    ''' <summary>
    ''' Guard for txtNote_TextChanged: notes are written only while this is True. Code that fills
    ''' fields saves it, sets it False and restores it.
    ''' </summary>
    Private mblnDrivs As Boolean = False          ' indikuje, že data jsou odvozená

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        If Not ToClose() Then
            MsgBox(mobjSiteFiles.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            Close()
        End If

    End Sub

    Private Sub frmSiteFile_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        lblCaption.Text = rpLang("frmSiteFile", 51, 1, 1, False, "", False)
        cmdClose.Text = rpLang("frmSiteFile", 51, 2, 1, False, "", False)
        cmdAddToList.Text = rpLang("frmSiteFile", 51, 3, 1, False, "", False)
        ToolTip1.SetToolTip(cmdAddToList, rpLang("frmSiteFile", 51, 3, 2, False, "", False))
        cmdUpload.Text = rpLang("frmSiteFile", 51, 4, 1, False, "", False)
        ToolTip1.SetToolTip(cmdUpload, rpLang("frmSiteFile", 51, 4, 2, False, "", False))
        cmdDownload.Text = rpLang("frmSiteFile", 51, 5, 1, False, "", False)
        ToolTip1.SetToolTip(cmdDownload, rpLang("frmSiteFile", 51, 5, 2, False, "", False))
        lblDescr.Text = rpLang("frmSiteFile", 51, 6, 1, False, "", False)
        cmdRemove.Text = rpLang("frmSiteFile", 51, 7, 1, False, "", False)
        ToolTip1.SetToolTip(cmdRemove, rpLang("frmSiteFile", 51, 7, 2, False, "", False))
        cmdFolder.Text = rpLang("frmSiteFile", 51, 8, 1, False, "", False)
        ToolTip1.SetToolTip(cmdFolder, rpLang("frmSiteFile", 51, 8, 2, False, "", False))
        lblNotes.Text = rpLang("frmSiteFile", 51, 9, 1, False, "", False)

        frmSiteFile_Activated(eventSender, eventArgs)
        ' Note edits are recorded only from here on. The first fill in Activated runs with the
        ' flag still False, so opening the form never marks the note as changed.
        mblnDrivs = True
    End Sub

    Private Sub frmSiteFile_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Load calls this handler directly, then the form's own Activated follows, and it fires
        ' again after any child dialog closes. The flag limits the setup to once until ToClose
        ' resets it.
        If mblnLoaded Then Exit Sub
        mblnLoaded = True

        ' čistí definice pro aktuální zobrazení
        ClearFields()

        ' načte soubory
        RefreshFileList()

        ' zajistí existenci složky s aktuálními definicemi (SiteFilesFolder)
        If Not rpU.MakeFolderWay(SiteFilesFolder, True, False) Then
            MsgBox(rpU.sError, MsgBoxStyle.OkOnly, rpData.Caption)
            ' The dialog is hidden rather than closed, so mblnLoaded stays True.
            Me.Hide()
        End If

    End Sub

    Private Sub ClearFields()
        Dim accesste As Boolean
        accesste = mblnDrivs
        mblnDrivs = False

        txtFileRef.Text = ""
        txtNote.Text = ""

        mblnDrivs = accesste
    End Sub

    ' načte seznam odkazů na jednotlivé soubory
    Private Sub RefreshFileList(Optional ByVal blnPrezerveTheSelection As Boolean = False)

        ' declare a XDM variables and assignments
        Dim xnList As MSXML2.IXMLDOMNodeList
        Dim xeNode As MSXML2.IXMLDOMElement
        Dim arrstrSelected(-1) As String
        Dim accessde As Boolean

        accessde = mblnDrivs
        ' Checked refs are read before Clear and applied again after it, since Clear drops all
        ' check marks.
        If blnPrezerveTheSelection Then
            arrstrSelected = GetListOfSelectedRefs
        End If
        mblnDrivs = False
        chlFIleList.Items.Clear()

        xnList = SiteFileNodeList

        For Each xeNode In xnList
            chlFIleList.Items.Add(xeNode.getAttribute("ref"))
        Next

        If blnPrezerveTheSelection Then
            SelectItemsBy(arrstrSelected)
        End If
        mblnDrivs = accessde

    End Sub


    ''' <summary>
    ''' Returns the checked items, not the highlighted one. With nothing checked the array is empty
    ''' with UBound -1, which the callers test.
    ''' </summary>
    Private Function GetListOfSelectedRefs() As String()
        Dim intI As Long          ' a loop conter for the selected files

        ' For convenience create a one dimentional array just big enough to hold the selected items
        Dim arrstrSelected(-1) As String ' if the list is empty the array will also be empty as a fall beack option in case no item is actualy selected.
        If chlFIleList.CheckedItems.Count > 0 Then
            ReDim arrstrSelected(chlFIleList.CheckedItems.Count - 1)

            For intI = 0 To chlFIleList.CheckedItems.Count - 1
                arrstrSelected(intI) = CType(chlFIleList.CheckedItems.Item(intI), String)
            Next
        End If

        Return arrstrSelected

    End Function

    ' in the list of selected refs gets the nodelist of sitfs-reg//file nodes corresponding to the selection.
    Private Function GetNodeListOfSelectedRefs() As MSXML2.IXMLDOMNodeList

        ' declare a XDM variables and assignments
        Dim xnListSelected As MSXML2.IXMLDOMNodeList
        Dim strQuery As String
        Dim arrstrSelected() As String

        arrstrSelected = GetListOfSelectedRefs()
        ' select all notes for removal to be written in one mantra.
        xnListSelected = SiteFilesElem.selectNodes("xxx")

        If arrstrSelected.Length = 0 Then
            ' pokud není nic checknutov checklist, tak nevybírat uplně všechny nadcazené elemeny file ze seznamu file ale nevybírat nic
            ' nic nedělat
        Else
            Try
                ' Example: refs "/a.css" and "/b.js" give file[@ref='/a.css' or @ref='/b.js']. Each
                ' ref is written as an XPath literal, so an apostrophe keeps the query valid.
                strQuery = "file[@ref=" + Join(Array.ConvertAll(Of String, String)(arrstrSelected, AddressOf rpU.XPathLiteral), " or @ref=") + "]"
                xnListSelected = SiteFilesElem.selectNodes(strQuery)
            Catch ex As Exception
                ' in this case do nothing
                ' message is given by outer error handling.
            End Try
        End If

        Return xnListSelected

    End Function

    Private Sub SelectItemsBy(ByRef strItems() As String)
        Dim intI As Long          ' a loop conter for the selected files
        Dim j As Long          ' a loop conter for the  items in the checklist
        Dim accessde As Boolean

        accessde = mblnDrivs
        mblnDrivs = False


        ' Every item is unchecked first, so only refs in strItems end up checked. Matching is
        ' case-insensitive under Option Compare Text.
        For j = 0 To chlFIleList.Items.Count - 1
            chlFIleList.SetItemChecked(j, False)
            For intI = 0 To UBound(strItems)
                If strItems(intI) = chlFIleList.Items(j) Then
                    chlFIleList.SetItemChecked(j, True)
                    Exit For
                End If
            Next
        Next
        mblnDrivs = accessde

    End Sub

    ' 20160108 - bylo tam chybně napsáno Close, což nevadilo, protože Closing vyvolalo Close.
    Private Sub frmSiteFile_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing


        If Not ToClose() Then
            MsgBox(mobjSiteFiles.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            ' A failed save keeps the dialog open, with the register and the pending note still in
            ' memory.
            e.Cancel = True
        End If
    End Sub

    ' řeší uložení definic na serveru
    Private Function ToClose() As Boolean
        Dim blnSaved As Boolean
        ' Added and removed entries are saved at once; only note edits wait for this save.
        ' cmdClose_Click runs this and then Close raises Closing, which runs it again. By then
        ' mblnLoaded is False, so the second call returns True without saving.
        If (mblnLoaded And mblnNoteChng) Then
            blnSaved = mobjSiteFiles.Save("", "", "", 0, "", False)
        Else
            blnSaved = True
        End If
        If blnSaved Then
            '    referenced document is destroyed by CDatXML when setting new. This mechanism is used to clear the all the references.
            mobjSiteFiles = New CdatXML
            mblnNoteChng = False
            mblnLoaded = False
        End If

        Return blnSaved

    End Function

    Private ReadOnly Property SiteFilesElem() As MSXML2.IXMLDOMElement
        Get

            ' If the register cannot be loaded, an empty one with root site-files-register is
            ' built in memory. It reaches storage only on the next Save.
            If Not mobjSiteFiles.Loaded Then
                ' pokud není načten stromek dle definice souboru
                If Not mobjSiteFiles.Load("sitfs-reg", "", "", 0, "", False, False) Then
                    ' a nepodaří se jej načíst tak ho musí mít v codedefauldu
                    mobjSiteFiles.SetAsNew("sitfs-reg", "", "", 0, "", False)
                    mobjSiteFiles.InsertDocumentElement("site-files-register", "")
                End If
            End If

            Return mobjSiteFiles.DocumentElement()

        End Get
    End Property

    Private ReadOnly Property SiteFileNodeList() As MSXML2.IXMLDOMNodeList
        Get
            ' Only entries whose ref starts with "/" are listed. Other file elements stay in the
            ' document but are never shown or checked.
            Return SiteFilesElem().selectNodes("file[starts-with(@ref, '/')]")

        End Get
    End Property

    ' cesta k definicím
    Private ReadOnly Property SiteFilesFolder() As String
        Get
            Return rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppSiteFiles()
        End Get
    End Property


    Private ReadOnly Property WebSiteUpdateFolder() As String
        Get
            Return rpSettings.AppSettings.BasicReplicFoldersUpdate & "/" & rpSettings.System_Renamed.SfWeb
        End Get
    End Property

    ' protože má být umístěno ve složce update a zároveň o web... jde o důsledek přejmenování z rootFolder - Syst - PATH ...
    ' proměna na rootFolder - Web - PATH umístěnou v BasicReplicFoldersUpData a úmyslně použita forma .update, nikoliv .definice.
    Private ReadOnly Property WebDirFolder() As String

        Get
            Return rpSettings.AppSettings.BasicReplicFoldersUpdate & "/" & rpSettings.System_Renamed.SfWeb
        End Get

    End Property


    ' zaznamenávání nového volitelného souboru
    Private Sub cmdAddToList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddToList.Click
        ' zaznamená obsah do definice
        Dim xefile As MSXML2.IXMLDOMElement

        ' validace vstupních dat
        If Not rpU.StartsWith(txtFileRef.Text, "/") Or InStr(txtFileRef.Text, ".") <= 0 Then
            MsgBox(rpLang("frmSiteFile", 1, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
        ' validace odkazu na možnost nevyskytování
        Try
            ' Together with the check above (the ref must start with "/" and contain a "."), a
            ' duplicate ref raises into the Catch and shows the same message as invalid input. An
            ' apostrophe in the ref also ends there.
            If SiteFilesElem.selectSingleNode("file[@ref='" + txtFileRef.Text + "']") IsNot Nothing Then Err.Raise(0)
        Catch ex As Exception
            MsgBox(rpLang("frmSiteFile", 1, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End Try

        xefile = rpU.InsertElm(SiteFilesElem, "file", False, Nothing, "", False)
        rpU.SetAttribute(xefile, "ref", txtFileRef.Text, "")

        RefreshFileList()

        If Not mobjSiteFiles.Save("", "", "", 0, "", False) Then
            MsgBox(mobjSiteFiles.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            ' That Save also wrote any pending note edit, so the flag is cleared.
            mblnNoteChng = False
        End If
    End Sub


    Private Sub cmdFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFolder.Click
        Dim strPath As String
        Dim blnAccessde As Boolean

        strPath = txtFileRef.Text
        blnAccessde = mblnDrivs

        If strPath = "" Then
            strPath = rpSettings.AppSettings.BasicReplicFoldersAppSyst
        Else
            ' slash in the path relative to the root folder of site-definitions
            strPath = SiteFilesFolder & strPath.Replace("/", "\")
        End If

        ' nejprve vybrat soubor
        Dim strTo As String = frmMain.ChooseFile(rpLang("frmSiteFile", 1, 9, 1, False, "", False), rpU.SubstrBeforeLast(strPath, "\"), rpU.SubstrAfterLast(strPath, "\"), "Libovolný soubor sídla|*.*", False)

        ' pak do listu
        If rpU.StartsWith(strTo, SiteFilesFolder) Then
            ' A file chosen outside SiteFilesFolder is ignored. Example: SiteFilesFolder &
            ' "\img\logo.png" becomes "/img/logo.png".
            mblnDrivs = False
            txtFileRef.Text = rpU.SubstrAfter(strTo, SiteFilesFolder).Replace("\", "/")
            mblnDrivs = blnAccessde
        End If

    End Sub

    Private Sub cmdUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpload.Click
        Dim intI As Long
        Dim strArrRefs() As String
        strArrRefs = GetListOfSelectedRefs()

        ' aktualizovat vybraný soubor do web/sit_filez

        chlFIleList.Select()

        ' An empty array has UBound -1, so this means nothing is checked.
        If 0 > UBound(strArrRefs) Then
            ' nebylo nic vybráno a nebo je seznam prázdný. Takže také prázdný
            MsgBox(rpLang("frmSiteFile", 1, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        Else
            If MsgBox(rpLang("frmSiteFile", 1, 5, 1, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            For intI = 0 To UBound(strArrRefs)
                ' The source uses backslashes, the target keeps forward slashes. For example
                ' "/css/a.css" goes from SiteFilesFolder & "\css\a.css" to
                ' BasicServerFoldersWebRoot & "/css/a.css". The loop stops at the first failure,
                ' and files copied before it stay copied.
                If Not rpU.CopyFile(SiteFilesFolder & strArrRefs(intI).Replace("/", "\"), rpSettings.AppSettings.BasicServerFoldersWebRoot & strArrRefs(intI), False) Then
                    Call MsgBox(bdGenerateError(999, rpLang("CDatInstall", 3, 6, 1, False, "", False) & strArrRefs(intI), "CDatInstall", "CopyFileList", "").Description, MsgBoxStyle.OkOnly, rpData.Caption)
                    Exit Sub
                End If
            Next
            If Not rpU.CheckServerLogin(False, "", rpSettings.AppSettings.GetWebDirBySetts(False), "", False) Then
                Call MsgBox(bdGenerateError(999, rpLang("CDatInstall", 3, 7, 1, False, "", False), "CDatInstall", "CopyFileList", "").Description)
            Else
                MsgBox(rpLang("frmSiteFile", 1, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            End If
        End If
    End Sub

    ' Stahuje soubory z webu
    Private Sub cmdDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDownload.Click
        Dim intI As Long
        Dim strArrRefs() As String
        Dim bytFile() As Byte
        strArrRefs = GetListOfSelectedRefs()

        chlFIleList.Select()

        If 0 > UBound(strArrRefs) Then
            ' nebylo nic vybráno a nebo je seznam prázdný. Takže také prázdný
            MsgBox(rpLang("frmSiteFile", 1, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        Else
            If MsgBox(rpLang("frmSiteFile", 1, 7, 1, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            For intI = 0 To UBound(strArrRefs)
                ' Each file is copied byte for byte, whatever its content. A file that does not
                ' arrive leaves the local copy as it was. The first failure ends the loop.
                Try
                    ' vytvořit strukturu složek pro nahrání souboru
                    rpU.MakeFolderWay(SiteFilesFolder & strArrRefs(intI).Replace("/", "\"), False, True)
                    ' nahrát a uložit soubor dle seznamu
                    Using wc As New System.Net.WebClient
                        bytFile = wc.DownloadData(rpSettings.AppSettings.BasicServerFoldersSrvName & strArrRefs(intI))
                    End Using
                    IO.File.WriteAllBytes(SiteFilesFolder & strArrRefs(intI).Replace("/", "\"), bytFile)
                Catch ex As Exception
                    Call MsgBox(bdGenerateError(1, ex.Message & "; " & strArrRefs(intI), "", "", "").Description, MsgBoxStyle.OkOnly, rpData.Caption)
                    Exit Sub
                End Try
            Next

            MsgBox(rpLang("frmSiteFile", 1, 8, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)

        End If

    End Sub

    ' načte poznámky
    Private Sub chlFIleList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chlFIleList.SelectedIndexChanged
        Dim blnAccessde As Boolean = mblnDrivs

        ' Filling the fields here must not count as a note edit.
        mblnDrivs = False

        ' Driven by the highlighted item, which is independent of check marks. With no item
        ' highlighted only the note is cleared, and txtFileRef keeps its text.
        If -1 < chlFIleList.SelectedIndex Then
            txtFileRef.Text = chlFIleList.Items(chlFIleList.SelectedIndex)
            txtNote.Text = rpU.GetAttribute(SiteFilesElem.selectSingleNode("file[@ref=" & rpU.XPathLiteral(chlFIleList.Items(chlFIleList.SelectedIndex)) & "]"), "note")
        Else
            txtNote.Text = ""

        End If

        mblnDrivs = blnAccessde

    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As EventArgs) Handles cmdRemove.Click
        Dim xel As MSXML2.IXMLDOMElement
        Dim xnl2 As MSXML2.IXMLDOMNodeList


        ' declare a XDM variables and assignments
        xnl2 = GetNodeListOfSelectedRefs()

        chlFIleList.Select()

        If 0 = xnl2.length Then
            ' nebylo nic vybráno a nebo je seznam prázdný. Takže také prázdný
            MsgBox(rpLang("frmSiteFile", 1, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            If MsgBox(rpLang("frmSiteFile", 1, 4, 1, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            For Each xel In xnl2
                xel.parentNode.removeChild(xel)
            Next

            ' refresh the file list
            RefreshFileList()

            ' save to the file
            If Not mobjSiteFiles.Save("", "", "", 0, "", False) Then
                MsgBox(mobjSiteFiles.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            End If

        End If

    End Sub

    ' update note
    Private Sub txtNote_TextChanged(sender As Object, e As EventArgs) Handles txtNote.TextChanged
        ' Only user typing gets here with mblnDrivs True, because programmatic fills set it False
        ' first.
        If Not mblnDrivs Then
            ' pokud se nejedná o zjištěný odvozený stav... 
            Exit Sub
        End If

        If -1 < chlFIleList.SelectedIndex Then
            ' The note changes in memory only; mblnNoteChng makes ToClose save it.
            rpU.SetAttribute(SiteFilesElem.selectSingleNode("file[@ref=" & rpU.XPathLiteral(chlFIleList.Items(chlFIleList.SelectedIndex)) & "]"), "note", txtNote.Text, "")
            mblnNoteChng = True
        End If

    End Sub

End Class
