' Lets the user build a column list and a filter condition over one outline document from the
' complete XDS, and turns them into an SQL select string. The definition lives in mobjFileDOM as a
' sql-select-file element holding outline-doc, a col-list of col elements, condition-express and
' result-select. Each editing handler changes that DOM through the Fl* properties or the col
' helpers, which set mblnFileChanged, and then calls RefreshView to rebuild the controls from it.
' mblnUseDrivers gates the change handlers so that filling controls from code is not written back
' into the DOM. Load must finish first, because it gets the XDS and DAD, creates the empty
' definition and fills the document list; on closing, CheckSaving offers to save and the select is
' handed over in rpData.TempString1.
Option Compare Text
Imports MSXML2
 
Imports VB = Microsoft.VisualBasic
Friend Class frmSqlSelectMaker
	
	Inherits System.Windows.Forms.Form
	
	'Konstruuje příkaz serveru pro vyhledání dokumentů následujících XDS
	
	
	Dim mobjFileDOM As New DOMDocument60
    ''' <summary>
    ''' Complete XDS taken from the ViewComplXDS form during Load. The document names in cmbNameList
    ''' and in the incremental search come from its XdsFinalDocRef nodes, and CreateSelectStr reads
    ''' the outline document's content/area from it.
    ''' </summary>
    Dim mobjComplXDS As DOMDocument60
	
    ''' <summary>
    ''' Set by every write to the definition DOM. It is cleared by SetFileAsNew, by a successful
    ''' SaveFile, on closing and at the end of Load, and CheckSaving prompts only while it is True.
    ''' </summary>
    Dim mblnFileChanged As Boolean
	''' <summary>
	''' Index of the document last accepted in cmbNameList, or -1 after SetFileAsNew. The combo
	''' handler compares against it to ignore repeated events and restores it when the user declines
	''' a switch.
	''' </summary>
	Dim mintSelectedDoc As Short
	''' <summary>
	''' Guard flag: when False, the change handlers of cmbNameList, txtCondExpress, txtResultSelect
	''' and txtFindName do not write into the DOM or start a search. Code that clears it to fill
	''' controls sets it again afterwards.
	''' </summary>
	Dim mblnUseDrivers As Boolean
	''' <summary>
	''' Path of the definition file, empty while unsaved. When empty, SaveFile asks for a name,
	''' GetInitFolder falls back to the configured replica folder and RefreshView shows the new-file
	''' caption.
	''' </summary>
	Dim mstrFileDestin As String
	''' <summary>
	''' Last non-empty prefix the user entered in GetPrefixRequest, offered as the default at the
	''' next prompt.
	''' </summary>
	Dim mstrLstPrefix As String
	
	Dim mblnLoaded As Boolean
	
	
	''' <summary>
	''' Refills cmbNameList with the text of each name child under the XdsFinalDocRef nodes of the
	''' complete XDS, in document order. The guard is saved, cleared and restored around the work,
	''' so clearing and filling the combo does not drive the selection handler.
	''' </summary>
	Private Sub FulfillDocList()
		'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim objNode As MSXML2.IXMLDOMElement
		Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim blnSafeDriv As Boolean

        blnSafeDriv = mblnUseDrivers
		mblnUseDrivers = False
		cmbNameList.Items.Clear()
		objNdLst = mobjComplXDS.selectNodes(rXdU.XdsFinalDocRef & "/name")
		For	Each objNode In objNdLst
			cmbNameList.Items.Add(objNode.text)
		Next objNode
		mblnUseDrivers = blnSafeDriv
	End Sub
	
	
	''' <summary>
	''' Switching documents makes columns and a condition built for the previous document
	''' meaningless. When either exists, the user is asked whether to start a new definition;
	''' declining puts the old index back with the guard off, so the handler runs again without
	''' prompting.
	''' </summary>
	Private Sub cmbNameList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbNameList.SelectedIndexChanged
		
		' Skips events for the index already accepted, including the one raised when the old
		' selection is put back below.
		If mintSelectedDoc = cmbNameList.SelectedIndex Then Exit Sub
		
		If mblnUseDrivers Then
			If lstCols.Items.Count > 0 Or txtCondExpress.Text <> "" Then
				If MsgBox(rpLang("frmSqlSelectMaker", 1, 1, 1, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then
					' SetFileAsNew discards columns and condition and resets mintSelectedDoc to
					' -1. The new outline name is then stored with the guard off, and RefreshView
					' shows the emptied definition.
					SetFileAsNew()
					mblnUseDrivers = False
					FlOutlineDocName = cmbNameList.Items.Item(cmbNameList.SelectedIndex)
					mblnUseDrivers = True
					RefreshView()
				Else
					mblnUseDrivers = False
					cmbNameList.SelectedIndex = mintSelectedDoc
					mblnUseDrivers = True
				End If
			End If
		End If
		' Also reached with the guard off or with no columns and condition, so the outline name
		' simply follows the combo. FlOutlineDocName ignores a value equal to the stored one, so
		' repeating it leaves the change flag alone.
		mintSelectedDoc = cmbNameList.SelectedIndex
		FlOutlineDocName = cmbNameList.Items.Item(cmbNameList.SelectedIndex)
	End Sub
	
	
	'UPGRADE_WARNING: Event cmdAdd.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		
		Dim lngIndex As Short
		Dim objSegDlg As frmViewComplXDS
		Dim strPfx As String
		
		' The shared segment dialog opens at the current outline document, with its show-all
		' button enabled only for this call. After it closes, its Sel* properties describe the
		' pick, and an empty SelSegmDocName means nothing was chosen.
		objSegDlg = rpFrmLdr.ViewComplXDS
		objSegDlg.txtPath.Text = FlOutlineDocName
		objSegDlg.ShowAllBtn = True
		objSegDlg.ShowDialog()
		objSegDlg.ShowAllBtn = False
        If objSegDlg.SelSegmDocName = "" Then Exit Sub
		' A pick from another document first moves the combo to that document, which runs the
		' combo handler and may prompt. If the selection does not change, nothing is added.
		If objSegDlg.SelSegmDocName <> FlOutlineDocName Then
			If Not SetSelectDocByName(objSegDlg.SelSegmDocName) Then Exit Sub
		End If
		' In result-array mode one col is appended per selected child, and each label is the same
		' prefix followed by the child's name. Otherwise a single segment is added, and it needs
		' both a reference and a data-access path.
		If objSegDlg.UseResultArray Then
			If Not objSegDlg.AnyItemInResArray Then
                MsgBox(rpLang("frmSqlSelectMaker", 1, 2, 1, False, "", False) & vbCrLf & rpLang("frmSqlSelectMaker", 1, 2, 2, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
				Exit Sub
			End If
			strPfx = GetPrefixRequest(objSegDlg.SetPrefix)
			For lngIndex = 0 To objSegDlg.SelChildrenCount - 1
				' Dialog paths get a /dp prefix. An empty foreign path therefore arrives as
				' exactly /dp, which AddColItem stores as empty.
				AddColItem(objSegDlg.SelChdRefInDoc(lngIndex), "/dp" & objSegDlg.SelChdDadPath(lngIndex), "/dp" & objSegDlg.SelChdFrgnDadPath(lngIndex), strPfx & objSegDlg.SelChdName(lngIndex), objSegDlg.SelChdFrgnDocName(lngIndex))
			Next lngIndex
		Else
			If objSegDlg.SelSegmRefInDc = "" Or objSegDlg.SelSegmDadPath = "" Then
                MsgBox(rpLang("frmSqlSelectMaker", 1, 3, 1, False, "", False) & vbCrLf & rpLang("frmSqlSelectMaker", 1, 3, 2, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
				Exit Sub
			End If
			strPfx = GetPrefixRequest(objSegDlg.SetPrefix)
			AddColItem(objSegDlg.SelSegmRefInDc, "/dp" & objSegDlg.SelSegmDadPath, "/dp" & objSegDlg.SelFrgnDadPath, strPfx & objSegDlg.SelSegmentName, objSegDlg.SelFrgnDocName)
		End If
		' Any column edit makes the generated select stale. With the guard on, clearing the box
		' also stores an empty result-select through txtResultSelect_TextChanged, and the appended
		' col becomes the selected last row.
		txtResultSelect.Text = ""
		RefreshView()
		lstCols.Focus()
		lstCols.SelectedIndex = lstCols.Items.Count - 1
		'UPGRADE_NOTE: Object objSegDlg may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objSegDlg = Nothing
	End Sub
	
    ''' <summary>
    ''' Returns an empty string unless blnPfx is set, in which case the user is asked, with the last
    ''' prefix as the default. A cancelled or empty answer also gives an empty prefix and keeps the
    ''' remembered one.
    ''' </summary>
    Private Function GetPrefixRequest(ByRef blnPfx As Boolean) As String
        Dim strAns As String
        strAns = ""
        If blnPfx Then
            strAns = InputBox(rpLang("frmSqlSelectMaker", 1, 4, 1, False, "", False), rpLang("frmSqlSelectMaker", 1, 4, 2, False, "", False), mstrLstPrefix)
        End If
        If strAns <> "" Then mstrLstPrefix = strAns
        GetPrefixRequest = strAns
    End Function
	
	
	''' <summary>
	''' Starting folder for the open and save dialogs. It is element 0 of what rpU.RemoveFileName
	''' returns for the current file, while RefreshView shows element 1 in the caption.
	''' </summary>
	Private Function GetInitFolder() As String
		If mstrFileDestin = "" Then
			GetInitFolder = rpSettings.AppSettings.BasicReplicFoldersAppSyst
		Else
			GetInitFolder = rpU.RemoveFileName(mstrFileDestin, False)(0)
		End If
	End Function
	
	
	'UPGRADE_WARNING: Event cmdDuplicate.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdDuplicate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDuplicate.Click
		
		'UPGRADE_NOTE: Object objCol may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim objCol As MSXML2.IXMLDOMElement
		' lstCols rows are built by RefreshView in the same order as FlColNodeList, so the list
		' index addresses the matching col element.
		Dim intIndex As Short
		intIndex = lstCols.SelectedIndex
		If intIndex < 0 Then
            MsgBox(rpLang("frmSqlSelectMaker", 1, 5, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		objCol = FlColNodeList.Item(intIndex)
		' A deep clone, with all attributes, is inserted before the original. The copy therefore
		' takes intIndex, the original moves down by one, and reselecting intIndex highlights the
		' copy.
		objCol = objCol.parentNode.insertBefore(objCol.cloneNode(True), objCol)
		mblnFileChanged = True
		txtResultSelect.Text = ""
		RefreshView()
		lstCols.Focus()
		lstCols.SelectedIndex = intIndex
	End Sub
	
	
	'UPGRADE_WARNING: Event cmdChange.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click
		
		Dim lngIndex As Short
		Dim objSegDlg As frmViewComplXDS
		Dim strPath As String
		
		lngIndex = lstCols.SelectedIndex
		If lngIndex < 0 Then
            MsgBox(rpLang("frmSqlSelectMaker", 1, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		
		objSegDlg = rpFrmLdr.ViewComplXDS
		' Recovers the dialog path from the row text "label: doc-ref". The text is cut at
		' ":JOIN:", then at "/@fdk", then at "/@dkey", and the part after the first ": " is
		' prefixed with the outline name; for example, "Sum: /inv/item/@dkey" with outline
		' "Orders" gives "Orders/inv/item". Each separator is appended before splitting so that
		' the wanted element always exists.
		strPath = VB.Split(lstCols.Items.Item(lngIndex) & ":JOIN:", ":JOIN:")(0)
		strPath = VB.Split(strPath & "/@fdk", "/@fdk")(0)
		strPath = VB.Split(strPath & "/@dkey", "/@dkey")(0)
		strPath = FlOutlineDocName & VB.Split(strPath & ": ", ": ")(1)
		objSegDlg.txtPath.Text = strPath
		' The dialog is shown modally only when it is not already visible; its Sel* properties are
		' read either way.
		If Not objSegDlg.Visible Then
			objSegDlg.ShowDialog()
		End If
		If objSegDlg.SelSegmDocName = "" Then Exit Sub
		If objSegDlg.SelSegmDocName <> FlOutlineDocName Then
			If Not SetSelectDocByName(objSegDlg.SelSegmDocName) Then Exit Sub
		End If
		If objSegDlg.SelSegmRefInDc = "" Or objSegDlg.SelSegmDadPath = "" Then
            MsgBox(rpLang("frmSqlSelectMaker", 1, 7, 1, False, "", False) & vbCrLf & rpLang("frmSqlSelectMaker", 1, 7, 2, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		' Rewrites the col in place, so its position is kept. The label becomes the dialog's
		' segment name, which replaces any label set earlier through cmdLabel.
		UpdateColItem(lngIndex, objSegDlg.SelSegmRefInDc, "/dp" & objSegDlg.SelSegmDadPath, "/dp" & objSegDlg.SelFrgnDadPath, objSegDlg.SelSegmentName, objSegDlg.SelFrgnDocName)
		txtResultSelect.Text = ""
		RefreshView()
		lstCols.Focus()
		lstCols.SelectedIndex = lngIndex
		'UPGRADE_NOTE: Object objSegDlg may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objSegDlg = Nothing
	End Sub

    ''' <summary>
    ''' Puts the reference of the segment picked in the dialog into the condition text at the caret,
    ''' with spaces around it. The document-switch rules are the same as in cmdAdd_Click.
    ''' </summary>
    Private Sub cmdInsertRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsertRef.Click

        Dim intPosition As Short
        Dim objSegDlg As frmViewComplXDS
        objSegDlg = rpFrmLdr.ViewComplXDS
        objSegDlg.txtPath.Text = FlOutlineDocName
        If Not objSegDlg.Visible Then
            objSegDlg.ShowDialog()
        End If
        If objSegDlg.SelSegmDocName = "" Then Exit Sub
        If objSegDlg.SelSegmDocName <> FlOutlineDocName Then
            If Not SetSelectDocByName(objSegDlg.SelSegmDocName) Then Exit Sub
        End If
        If objSegDlg.SelSegmRefInDc = "" Or objSegDlg.SelSegmDadPath = "" Then
            MsgBox(rpLang("frmSqlSelectMaker", 1, 8, 1, False, "", False) & vbCrLf & rpLang("frmSqlSelectMaker", 1, 8, 2, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            intPosition = txtCondExpress.SelectionStart
            ' Example: text "a=1", caret 0 and reference "X" give " X a=1". Double spaces are then
            ' collapsed and the caret set to 0+1+1=2, just after X. Each assignment to Text passes
            ' through txtCondExpress_TextChanged into the DOM.
            txtCondExpress.Text = VB.Left(txtCondExpress.Text, intPosition) & " " & objSegDlg.SelSegmRefInDc & " " & VB.Mid(txtCondExpress.Text, intPosition + 1)
            txtCondExpress.Text = Replace(txtCondExpress.Text, "  ", " ")
            txtCondExpress.SelectionStart = intPosition + Len(objSegDlg.SelSegmRefInDc) + 1
            objSegDlg = Nothing
            txtCondExpress.Focus()
        End If
    End Sub
	
	
	'UPGRADE_WARNING: Event cmdJoinFrgn.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdJoinFrgn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdJoinFrgn.Click
		
		'UPGRADE_NOTE: Object objFrgnSegDlg may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim objFrgnSegDlg As frmViewComplXDS
        Dim lngIndex As Short
		Dim objCol As MSXML2.IXMLDOMElement
		
		lngIndex = lstCols.SelectedIndex
		If lngIndex < 0 Then
            MsgBox(rpLang("frmSqlSelectMaker", 1, 9, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub		'vybere se prvek cizího dokumentu k určení spolupráce s tímto dokumentem
		End If
		
		' Only a col that carries a foreign-doc-name can be joined. The dialog opens at that
		' foreign document, and the pick must come from the same document.
		objCol = FlColNodeList.Item(lngIndex)
		If rpU.GetAttribute(objCol, "foreign-doc-name") = "" Then
            MsgBox(rpLang("frmSqlSelectMaker", 1, 10, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub	'vybraný prvek sestavy musí patřit cizímu dokumentu
        End If

        objFrgnSegDlg = rpFrmLdr.ViewComplXDS
        objFrgnSegDlg.txtPath.Text = CStr(objCol.getAttribute("foreign-doc-name"))
        If Not objFrgnSegDlg.Visible Then
            objFrgnSegDlg.ShowDialog()
        End If
        If objFrgnSegDlg.SelSegmDocName = "" Then Exit Sub
        If objFrgnSegDlg.SelSegmDocName <> objCol.getAttribute("foreign-doc-name") Then
            'UPGRADE_WARNING: Couldn't resolve default property of object objCol.getAttribute(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            MsgBox(rpLang("frmSqlSelectMaker", 1, 11, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
		If objFrgnSegDlg.SelSegmRefInDc = "" Or objFrgnSegDlg.SelSegmDadPath = "" Then
            MsgBox(rpLang("frmSqlSelectMaker", 2, 1, 1, False, "", False) & vbCrLf & rpLang("frmSqlSelectMaker", 2, 1, 2, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
        ' doc-ref becomes "<old doc-ref>:JOIN:<foreign doc>:<reference>", the form that cmdChange
        ' and lstCols_DoubleClick split on. Both new paths are the stored foreign-dad-path plus
        ' the dialog's path from the first "/" at or after position 5. For SelSegmDadPath
        ' "/abc/x/y", InStr gives 5 and Mid gives "/x/y"; that same offset is also applied to
        ' SelFrgnDadPath.
        UpdateColItem(lngIndex, objCol.getAttribute("doc-ref") & ":JOIN:" & objFrgnSegDlg.SelSegmDocName & ":" & objFrgnSegDlg.SelSegmRefInDc, _
                                objCol.getAttribute("foreign-dad-path") & Mid(objFrgnSegDlg.SelSegmDadPath, InStr(5, objFrgnSegDlg.SelSegmDadPath, "/")), _
                                objCol.getAttribute("foreign-dad-path") & Mid(objFrgnSegDlg.SelFrgnDadPath, InStr(5, objFrgnSegDlg.SelSegmDadPath, "/")), _
                                objFrgnSegDlg.SelSegmentName, objFrgnSegDlg.SelFrgnDocName)
        txtResultSelect.Text = ""
        RefreshView()
        lstCols.Focus()
        lstCols.SelectedIndex = lngIndex
        'UPGRADE_NOTE: Object objFrgnSegDlg may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objFrgnSegDlg = Nothing
    End Sub
	
	
	'UPGRADE_WARNING: Event cmdLabel.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdLabel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLabel.Click
		
		Dim lngIndex As Short
		Dim strNm As String
		
		lngIndex = lstCols.SelectedIndex
		If lngIndex < 0 Then
            MsgBox(rpLang("frmSqlSelectMaker", 2, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		
		' The current label is offered as the default. An empty answer, which includes Cancel,
		' keeps the old label, and a new label must pass rpU.IsItValidQName.
		strNm = rpU.GetAttribute(FlColNodeList.Item(lngIndex), "label")
        strNm = InputBox(rpLang("frmSqlSelectMaker", 2, 3, 1, False, "", False), rpLang("frmSqlSelectMaker", 2, 3, 2, False, "", False), strNm)
		If strNm = "" Then Exit Sub
		If Not rpU.IsItValidQName(strNm, False, False, False) Then
            MsgBox(rpLang("frmSqlSelectMaker", 2, 4, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		SetColProperty(lngIndex, "label", strNm)
		
		' Clears the stored select in the DOM directly; RefreshView then shows the box empty.
		FlResultSelect = ""
		RefreshView()
		lstCols.Focus()
		lstCols.SelectedIndex = lngIndex
	End Sub
	
	
	Private Sub cmdMakeQry_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMakeQry.Click
		CreateSelectStr()
	End Sub
	
	
	Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
		
		If lstCols.SelectedIndex < 0 Then
            MsgBox(rpLang("frmSqlSelectMaker", 2, 5, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		With lstCols
			' Removing shifts the following cols up by one; RefreshView rebuilds the rows to
			' match.
			RemoveColItem(.SelectedIndex)
		End With
		
		txtResultSelect.Text = ""
		RefreshView()
	End Sub
	
	
	'UPGRADE_WARNING: Event cmdTlCopy.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdTlCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlCopy.Click
		' Copies only when a select has been generated or typed.
		If txtResultSelect.Text = "" Then Exit Sub
        My.Computer.Clipboard.SetText(txtResultSelect.Text)
	End Sub
	
	
	'UPGRADE_WARNING: Event cmdTlNew.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdTlNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlNew.Click
		
		' Unsaved changes are offered for saving first. Cancel, or a save that fails or is
		' cancelled, keeps the current definition.
		If Not CheckSaving() Then Exit Sub
		SetFileAsNew()
		mstrFileDestin = ""
		RefreshView()
	End Sub
	
	
	'UPGRADE_WARNING: Event cmdTlOpen.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdTlOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlOpen.Click
		
		Dim strTmp As String
		' The file is parsed into a separate DOM, so a failed load leaves the current definition
		' untouched and shows the parse error's reason and source text.
		Dim objTmpDOM As New DOMDocument60
		
		If Not CheckSaving() Then Exit Sub
		With frmMain
            strTmp = .ChooseFile(rpLang("frmSqlSelectMaker", 2, 6, 1, False, "", False), GetInitFolder(), "", "XML soubor|*.xml", False)
			If strTmp = "" Then Exit Sub
		End With
		
		If Not objTmpDOM.load(strTmp) Then
            MsgBox(rpLang("frmSqlSelectMaker", 2, 7, 1, False, "", False) & objTmpDOM.parseError.reason & vbCrLf & objTmpDOM.parseError.srcText, MsgBoxStyle.OkOnly, rpData.Caption)
		Else
			' The loaded document replaces the definition as it is. RefreshView then selects its
			' outline-doc in the combo and lists its cols.
			mobjFileDOM = objTmpDOM
			mstrFileDestin = strTmp
			RefreshView()
		End If
	End Sub
	
	
	'UPGRADE_WARNING: Event cmdTlSave.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub cmdTlSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlSave.Click
		' RefreshView afterwards puts the file name, possibly just chosen, into the caption.
		SaveFile()
		RefreshView()
	End Sub

    ''' <summary>
    ''' Hands the shown select to the caller and clears the change flag, so the FormClosing check
    ''' raised by Me.Close does not ask a second time.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        If Not CheckSaving() Then Exit Sub
        rpData.TempString1 = txtResultSelect.Text
        mblnFileChanged = False
        Me.Close()
    End Sub
	
	Private Sub lstCols_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCols.DoubleClick
		
		If lstCols.SelectedIndex < 0 Then Exit Sub
		' Shows the col's full doc-ref with a line break after each :JOIN: marker, so every joined
		' part gets its own line.
		MsgBox(rpLang("frmSqlSelectMaker", 2, 8, 1, False, "", False) & vbCrLf & Replace(rpU.GetAttribute(FlColNodeList.Item(lstCols.SelectedIndex), "doc-ref"), ":JOIN:", ":JOIN:" & vbCrLf), MsgBoxStyle.OkOnly, rpData.Caption)
	End Sub
	
	
	''' <summary>
	''' Typing stores the condition in the DOM and clears the generated select. That in turn stores
	''' an empty result-select through txtResultSelect_TextChanged.
	''' </summary>
	Private Sub txtCondExpress_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCondExpress.TextChanged
		If mblnUseDrivers Then
			FlConditExpress = txtCondExpress.Text
			txtResultSelect.Text = ""
		End If
	End Sub
	
	
	Private Sub txtResultSelect_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtResultSelect.TextChanged
		' Keeps result-select in the DOM equal to the box, so both typed and generated selects are
		' saved with the file.
		If mblnUseDrivers Then FlResultSelect = txtResultSelect.Text
	End Sub
	
	
	Private Sub txtFindName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFindName.TextChanged
		'UPGRADE_NOTE: Object objNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim objNode As MSXML2.IXMLDOMElement
		
		' Incremental search. The first document name in the complete XDS that starts with the
		' typed text becomes the outline document, and the text enters the query through
		' rpU.XPathLiteral.
		If Not mblnUseDrivers Or txtFindName.Text = "" Then Exit Sub
		objNode = mobjComplXDS.selectSingleNode(rXdU.XdsFinalDocRef & "/name[starts-with(text()," & rpU.XPathLiteral(txtFindName.Text) & ")]")
		If objNode Is Nothing Then Exit Sub
		FlOutlineDocName = objNode.text
        ' If the combo still does not show that name after SetSelectDocByName, for example because
        ' the switch was declined in the combo handler, the search box is emptied with the guard
        ' off and focus goes to the combo.
        If cmbNameList.SelectedIndex < 0 OrElse objNode.text <> cmbNameList.Items.Item(cmbNameList.SelectedIndex) Then
            SetSelectDocByName((objNode.text))
            If cmbNameList.SelectedIndex < 0 OrElse objNode.text <> cmbNameList.Items.Item(cmbNameList.SelectedIndex) Then
                mblnUseDrivers = False
                txtFindName.Text = ""
                cmbNameList.Focus()
                mblnUseDrivers = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the first combo entry that begins with strWantedName; with Option Compare Text the
    ''' match ignores case, so "ord" finds "Orders". It returns True only when that changed the
    ''' selection and the combo kept it. An empty name clears an existing selection, and the result
    ''' is False when the entry was already selected or nothing matches. Setting SelectedIndex runs
    ''' the combo handler, which may prompt and put the old index back, so SelectedIndex is read
    ''' again.
    ''' </summary>
    Private Function SetSelectDocByName(ByRef strWantedName As String) As Boolean
        Dim intI As Short
        Dim intLn As Short
        intLn = Len(strWantedName)
        If intLn = 0 And cmbNameList.SelectedIndex >= 0 Then
            cmbNameList.SelectedIndex = -1
            SetSelectDocByName = cmbNameList.SelectedIndex = -1
        ElseIf intLn > 0 Then
            For intI = 0 To cmbNameList.Items.Count - 1
                If VB.Left(cmbNameList.Items.Item(intI), intLn) = strWantedName Then
                    If cmbNameList.SelectedIndex <> intI Then
                        cmbNameList.SelectedIndex = intI
                        SetSelectDocByName = cmbNameList.SelectedIndex = intI
                    End If
                    Exit For
                End If
            Next intI
        End If
    End Function

    Private Sub txtFindName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFindName.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter moves focus to the combo; the character is passed on unchanged.
        If KeyAscii = 13 Then cmbNameList.Focus()
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtFindName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFindName.Leave
        ' Leaving the search box empties it, so the next search starts from a fresh prefix; an
        ' empty box starts no search anyway.
        mblnUseDrivers = False
        txtFindName.Text = ""
        mblnUseDrivers = True
    End Sub
	
	
	
	
	
	
	''' <summary>
	''' Text of the outline-doc element of the definition. The setter writes, and marks the file
	''' changed, only when the value differs from the stored one.
	''' </summary>
	Private Property FlOutlineDocName() As String
		Get
			'UPGRADE_WARNING: Couldn't resolve default property of object mobjFileDOM.documentElement. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			FlOutlineDocName = rpU.GetChildNdText(mobjFileDOM.documentElement, "outline-doc")
		End Get
		Set(ByVal Value As String)
			If Value <> FlOutlineDocName Then
				'UPGRADE_WARNING: Couldn't resolve default property of object mobjFileDOM.documentElement. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				rpU.SetChildNdText(mobjFileDOM.documentElement, "outline-doc", Value)
				mblnFileChanged = True
			End If
		End Set
	End Property
	
	Private Property FlConditExpress() As String
		Get
			'UPGRADE_WARNING: Couldn't resolve default property of object mobjFileDOM.documentElement. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			FlConditExpress = rpU.GetChildNdText(mobjFileDOM.documentElement, "condition-express")
		End Get
		Set(ByVal Value As String)
			'UPGRADE_WARNING: Couldn't resolve default property of object mobjFileDOM.documentElement. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			rpU.SetChildNdText(mobjFileDOM.documentElement, "condition-express", Value)
			' Unlike FlOutlineDocName, this setter and the one for result-select mark the file
			' changed on every assignment, even when the value is equal.
			mblnFileChanged = True
		End Set
	End Property
	
	Private Property FlResultSelect() As String
		Get
			'UPGRADE_WARNING: Couldn't resolve default property of object mobjFileDOM.documentElement. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			FlResultSelect = rpU.GetChildNdText(mobjFileDOM.documentElement, "result-select")
		End Get
		Set(ByVal Value As String)
			'UPGRADE_WARNING: Couldn't resolve default property of object mobjFileDOM.documentElement. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			rpU.SetChildNdText(mobjFileDOM.documentElement, "result-select", Value)
			mblnFileChanged = True
		End Set
	End Property
	
	Private ReadOnly Property FlColNodeList() As MSXML2.IXMLDOMNodeList
		Get
			' Queried again on each access, so every caller sees the current col elements in
			' document order rather than a cached list.
			FlColNodeList = mobjFileDOM.selectNodes("/sql-select-file/col-list/col")
		End Get
	End Property
	
	Private Sub SetColProperty(ByRef intColIndex As Short, ByRef strPropName As String, ByRef strValue As String)
		' An index at or past the end is ignored and the change flag is left alone.
		If FlColNodeList.length <= intColIndex Then Exit Sub
		With CType(FlColNodeList.Item(intColIndex), MSXML2.IXMLDOMElement)
			.setAttribute(strPropName, strValue)
		End With
		mblnFileChanged = True
	End Sub
	
	''' <summary>
	''' Appends a new col at the end of col-list, so it becomes the last lstCols row after
	''' RefreshView. A foreign path of exactly /dp, which comes from prefixing an empty dialog path,
	''' is stored as empty.
	''' </summary>
	Private Function AddColItem(ByRef strRef As String, ByRef strDP As String, ByRef strFrgnDP As String, ByRef strLabel As String, ByRef strFrgnDcNm As String) As MSXML2.IXMLDOMElement
        Dim objCol As IXMLDOMElement
		objCol = mobjFileDOM.createElement("col")
		objCol = mobjFileDOM.selectSingleNode("/sql-select-file/col-list").appendChild(objCol)
		If strFrgnDP = "/dp" Then strFrgnDP = ""
		objCol.setAttribute("doc-ref", strRef)
		objCol.setAttribute("label", strLabel)
		objCol.setAttribute("dad-path", strDP)
		objCol.setAttribute("foreign-dad-path", strFrgnDP)
		objCol.setAttribute("foreign-doc-name", strFrgnDcNm)
		mblnFileChanged = True
		AddColItem = objCol
	End Function
	
	''' <summary>
	''' Overwrites all five attributes of the col at intIndex and keeps its position, with the same
	''' /dp rule as AddColItem. It returns Nothing without any change when the index is past the
	''' end.
	''' </summary>
	Private Function UpdateColItem(ByRef intIndex As Short, ByRef strRef As String, ByRef strDP As String, ByRef strFrgnDP As String, ByRef strLabel As String, ByRef strFrgnDcNm As String) As MSXML2.IXMLDOMElement
		Dim objCol As MSXML2.IXMLDOMElement
		
		'UPGRADE_NOTE: Object objCol may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objCol = Nothing
        UpdateColItem = Nothing
        If FlColNodeList.length <= intIndex Then Exit Function
        objCol = FlColNodeList.Item(intIndex)
		If strFrgnDP = "/dp" Then strFrgnDP = ""
		objCol.setAttribute("doc-ref", strRef)
		objCol.setAttribute("label", strLabel)
		objCol.setAttribute("dad-path", strDP)
		objCol.setAttribute("foreign-dad-path", strFrgnDP)
		objCol.setAttribute("foreign-doc-name", strFrgnDcNm)
		mblnFileChanged = True
        UpdateColItem = objCol
    End Function

    ''' <summary>
    ''' Detaches the col at intIndex and returns it, and later cols move up one index. An index past
    ''' the end returns Nothing and leaves the change flag alone.
    ''' </summary>
    Private Function RemoveColItem(ByRef intIndex As Short) As MSXML2.IXMLDOMElement
        Dim objCol As MSXML2.IXMLDOMElement
        objCol = Nothing
        RemoveColItem = Nothing
        If FlColNodeList.length <= intIndex Then Exit Function
        objCol = FlColNodeList.Item(intIndex)
        objCol = objCol.parentNode.removeChild(objCol)
        mblnFileChanged = True
        RemoveColItem = objCol
    End Function

    ''' <summary>
    ''' Replaces the definition with an empty skeleton whose element names are the ones the Fl*
    ''' properties, FlColNodeList and AddColItem address. It also resets the file path, the change
    ''' flag and the remembered combo index, but does not refresh the controls.
    ''' </summary>
    Private Sub SetFileAsNew()

        mstrFileDestin = ""
        mblnFileChanged = False
        mintSelectedDoc = -1
        mobjFileDOM.loadXML("<?xml version='1.0' encoding='utf-8'?>" & _
                        "<sql-select-file>" & _
                        "   <outline-doc/>" & _
                        "   <col-list/>" & _
                        "   <condition-express/>" & _
                        "   <result-select/>" & _
                        "</sql-select-file>")
    End Sub

    ''' <summary>
    ''' Returns True when the current definition may be discarded: nothing changed, the user chose
    ''' No, or the user chose Yes and the save succeeded. Cancel, or a save that fails or is
    ''' cancelled, returns False and stops New, Open and closing.
    ''' </summary>
    Private Function CheckSaving() As Boolean
        Dim strAns
        If mblnFileChanged Then
            strAns = MsgBox(rpLang("frmSqlSelectMaker", 2, 9, 1, False, "", False), MsgBoxStyle.YesNoCancel, rpData.Caption)
            If strAns = strAns.Yes Then
                If Not SaveFile() Then Exit Function
            ElseIf strAns = strAns.Cancel Then
                Exit Function
            End If
        End If
        CheckSaving = True
    End Function

    Private Function SaveFile() As Boolean
        ' An unsaved definition asks for a target. Cancelling returns False and leaves
        ' mstrFileDestin empty. If the returned string has no dot from its second character on,
        ' .xml is appended, so "C:\rep\out" becomes "C:\rep\out.xml".
        If mstrFileDestin = "" Then
            mstrFileDestin = frmMain.ChooseFile(rpLang("frmSqlSelectMaker", 2, 10, 1, False, "", False), GetInitFolder(), "", rpLang("frmSqlSelectMaker", 2, 10, 2, False, "", False), True)
            If mstrFileDestin = "" Then Exit Function
            If InStr(2, mstrFileDestin, ".") = 0 Then mstrFileDestin = mstrFileDestin & ".xml"
        End If
		Dim strS As String
        ' rpU.SaveDOM returns an empty string on success and a message otherwise. Only success
        ' clears the change flag and returns True.
        strS = rpU.SaveDOM(mobjFileDOM, mstrFileDestin, False)
        If strS <> "" Then
            MsgBox(rpLang("frmSqlSelectMaker", 2, 11, 1, False, "", False) & strS, MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            mblnFileChanged = False
            SaveFile = True
        End If
    End Function
	
	''' <summary>
	''' Builds the select from the current definition and writes it to txtResultSelect. Through its
	''' TextChanged handler the result is stored in result-select and the file is marked changed.
	''' Nothing is built when there are no cols or when the condition cannot be converted.
	''' </summary>
	Private Sub CreateSelectStr()
		'UPGRADE_NOTE: Object objMakSel may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim objMakSel As CblvCrpSelectNode
		Dim objCheckCnd As CblvCmpSpecFuns
		
		Dim objIXMLDOMReturn As MSXML2.IXMLDOMElement
		
		'UPGRADE_NOTE: Object objChldNd may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim objChldNd As MSXML2.IXMLDOMElement
		
		Dim strBitSel As String = ""
		Dim strLgcXpr As String = ""
		Dim strCols As String = ""
		
		objMakSel = New CblvCrpSelectNode
		objCheckCnd = New CblvCmpSpecFuns
		If FlColNodeList.length = 0 Then
			MsgBox(rpLang("frmSqlSelectMaker", 3, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		
		For	Each objChldNd In FlColNodeList
			' Pairs each col's dad-path and label, separated by ";" from the second pair on. For
			' example, cols (/dp/a, A) and (/dp/b, B) give "/dp/a,A;/dp/b,B".
			strCols = strCols & strBitSel & objChldNd.getAttribute("dad-path") & "," & objChldNd.getAttribute("label")
			strBitSel = ";"
		Next objChldNd
		
		' The outline document's content/area node is needed even without a condition, because its
		' grandparent is passed to PrepareSQLSelectStrBy.
		objIXMLDOMReturn = mobjComplXDS.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & FlOutlineDocName & "']/content/area")
		If Trim(txtCondExpress.Text) <> "" Then
			' A blank condition stays an empty expression. Otherwise an empty result from
			' PrepareExpression means the condition was rejected, and the description in RpError
			' is shown.
			strLgcXpr = objCheckCnd.PrepareExpression(Trim(txtCondExpress.Text), True, True, objIXMLDOMReturn, "admin-filter", FlOutlineDocName, "", FlOutlineDocName, "document", False, "", False, "boolean", False, True, False, False, False, False, "", False)
			If strLgcXpr = "" Then
                MsgBox(rpLang("frmSqlSelectMaker", 3, 2, 1, False, "", False) & objCheckCnd.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
				Exit Sub
			End If
		End If
        ' The DAD of the shared ViewComplXDS form is switched to XPath selection before it is
        ' passed to the select builder.
        rpFrmLdr.ViewComplXDS.VersDAD.setProperty("SelectionLanguage", "XPath")
		txtResultSelect.Text = objMakSel.PrepareSQLSelectStrBy(FlOutlineDocName, strCols, strLgcXpr, rpFrmLdr.ViewComplXDS.VersDAD, objIXMLDOMReturn.parentNode.parentNode, True, False)
	End Sub
	
	''' <summary>
	''' Rebuilds every control from the DOM with the guard off. It selects the outline document in
	''' the combo, lists cols as "label: doc-ref", copies the condition and result text, and sets
	''' the caption. It ends with the guard on, whatever the guard was on entry.
	''' </summary>
	Private Sub RefreshView()
		'UPGRADE_NOTE: Object objColNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim objColNode As MSXML2.IXMLDOMElement
        Dim intI As Short
		
        mblnUseDrivers = False
        ' With the guard off, the combo handler this triggers only records the index and name,
        ' without prompting.
        SetSelectDocByName(FlOutlineDocName)
		intI = lstCols.SelectedIndex
		lstCols.Items.Clear()
		For	Each objColNode In FlColNodeList
			lstCols.Items.Add(objColNode.getAttribute("label") & ": " & objColNode.getAttribute("doc-ref"))
		Next objColNode
		txtCondExpress.Text = FlConditExpress
		txtResultSelect.Text = FlResultSelect
		If mstrFileDestin = "" Then
			Me.Text = rpLang("frmSqlSelectMaker", 3, 3, 1, False, "", False)
		Else
            Me.Text = rpLang("frmSqlSelectMaker", 3, 4, 1, False, "", False) & rpU.RemoveFileName(mstrFileDestin, False)(1)
        End If
        mblnUseDrivers = True
    End Sub

    Private Sub frmSqlSelectMaker_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs for every close, including Me.Close from cmdClose and from Load on failure. A False
        ' from the save check cancels the close; otherwise the select is handed to the caller.
        If Not CheckSaving() Then
            e.Cancel = True
        Else
            rpData.TempString1 = txtResultSelect.Text
            mblnFileChanged = False
            mblnLoaded = False
        End If
    End Sub

    ''' <summary>
    ''' Localises the captions, then shows an alert panel and pumps messages so that it paints
    ''' before the XDS preparation starts. EnsureXDS and LoadDAD on the shared ViewComplXDS form
    ''' must both succeed, or the form closes. SetFileAsNew must run before anything reads the Fl*
    ''' properties, FulfillDocList needs mobjComplXDS, and the guard is turned on before
    ''' RefreshView.
    ''' </summary>
    Private Sub frmSqlSelectMaker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim myXds As frmViewComplXDS
        cmdAdd.Text = rpLang("frmSqlSelectMaker", 51, 1, 1, False, "", False)
        ToolTip1.SetToolTip(cmdAdd, rpLang("frmSqlSelectMaker", 51, 2, 1, False, "", False))
        ToolTip1.SetToolTip(cmbNameList, rpLang("frmSqlSelectMaker", 51, 3, 1, False, "", False))
        ToolTip1.SetToolTip(txtFindName, rpLang("frmSqlSelectMaker", 51, 4, 1, False, "", False))
        cmdInsertRef.Text = rpLang("frmSqlSelectMaker", 51, 5, 1, False, "", False)
        cmdMakeQry.Text = rpLang("frmSqlSelectMaker", 51, 6, 1, False, "", False)
        cmdJoinFrgn.Text = rpLang("frmSqlSelectMaker", 51, 7, 1, False, "", False)
        cmdLabel.Text = rpLang("frmSqlSelectMaker", 51, 8, 1, False, "", False)
        cmdRemove.Text = rpLang("frmSqlSelectMaker", 51, 9, 1, False, "", False)
        cmdDuplicate.Text = rpLang("frmSqlSelectMaker", 51, 10, 1, False, "", False)
        cmdChange.Text = rpLang("frmSqlSelectMaker", 51, 11, 1, False, "", False)
        lblAlert.Text = rpLang("frmSqlSelectMaker", 51, 12, 1, False, "", False)
        cmdClose.Text = rpLang("frmSqlSelectMaker", 51, 13, 1, False, "", False)
        Label6.Text = rpLang("frmSqlSelectMaker", 51, 14, 1, False, "", False)
        Label5.Text = rpLang("frmSqlSelectMaker", 51, 15, 1, False, "", False)
        Label4.Text = rpLang("frmSqlSelectMaker", 51, 16, 1, False, "", False)
        Label3.Text = rpLang("frmSqlSelectMaker", 51, 17, 1, False, "", False)
        Label1.Text = rpLang("frmSqlSelectMaker", 51, 18, 1, False, "", False)
        Label2.Text = rpLang("frmSqlSelectMaker", 51, 19, 1, False, "", False)
        Me.Text = rpLang("frmSqlSelectMaker", 51, 20, 1, False, "", False)
        Me.Visible = True
        pctAlert.Visible = True
        lblAlert.Text = vbCrLf & rpLang("frmSqlSelectMaker", 3, 5, 1, False, "", False)
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()
        myXds = rpFrmLdr.ViewComplXDS
        If myXds.EnsureXDS("") Then
            'UPGRADE_WARNING: Couldn't resolve default property of object rpFrmLdr.ViewComplXDS.ComplXDS. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            mobjComplXDS = rpFrmLdr.ViewComplXDS.ComplXDS
            If Not rpFrmLdr.ViewComplXDS.LoadDAD Then
                MsgBox(rpLang("frmSqlSelectMaker", 3, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Me.Close()
                Exit Sub
            End If
            SetFileAsNew()
            FulfillDocList()
            mblnUseDrivers = True
            RefreshView()
            Me.Visible = True
        Else
            Me.Close()
            Exit Sub
        End If
        pctAlert.Visible = False
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()
        ' The form therefore opens with no pending changes, so closing it straight away asks
        ' nothing.
        mblnFileChanged = False
    End Sub
End Class
