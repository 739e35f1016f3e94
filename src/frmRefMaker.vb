' Builds slash-separated references into the merge XDS that mobjAnalyse loads. The user picks a
' document or area template in cmbNameList and walks its content or services tree through
' lstChildNames. The form keeps the absolute path in txtResultReference and a path relative to the
' last reset in txtRelativeReference. Each navigation calls RegisterNewInHistory and then
' RefreshView, which resolves the path to mobjSegmentElm, refills the child list and properties
' text, and sets button visibility. History entries are "root:name:path:relative" strings that
' SetStepFromHistory splits again for the backward and forward buttons. mblnLoaded is cleared
' around programmatic control changes so their change handlers skip navigation.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmRefMaker
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Supplies the merge XDS, the document and area template name lists, and the definition
	''' element for a chosen name.
	''' </summary>
	Dim mobjAnalyse As New CblvCmpAnalyse
    ''' <summary>
    ''' Used only by InsertChildrenXNames, which calls InsertXName on each child before the child's
    ''' xnm attribute is read.
    ''' </summary>
    Dim mobjSpecFns As New CblvCmpSpecFuns

	Dim mobjChildNdList As MSXML2.IXMLDOMNodeList

	''' <summary>
	''' The element currently shown. RefreshView sets it to a definition element, and SetRootByOpt
	''' narrows it to the content or services root and then to the referenced path.
	''' </summary>
	Dim mobjSegmentElm As MSXML2.IXMLDOMElement

	Dim mobjError As New CError

	''' <summary>
	''' Navigation history. Index mintActStepInHist is the current entry. An empty string past it
	''' marks the end of forward history, because RegisterNewInHistory blanks entries instead of
	''' shrinking the array.
	''' </summary>
	Dim mstrStepsHistory() As String
    ''' <summary>
    ''' Either "documents" or "areatemps", set by the two Fill methods. RefreshView uses it to
    ''' choose between GetDocDefElm and GetArTmpDefElm.
    ''' </summary>
    Dim mstrListType As String
	Dim mintActStepInHist As Short
	Dim mblnNeedToSave As Boolean
	''' <summary>
	''' Index of the name shown by the last RefreshView. SelectOtherDoc compares against it so that
	''' a Leave after a mouse pick adds no duplicate history entry.
	''' </summary>
	Dim mintLastDocIndex As Short
	''' <summary>
	''' Set when the find field changes the selected name. RefreshView clears it again.
	''' </summary>
	Dim mblnFilterChanged As Boolean
    ''' <summary>
    ''' Set by the KeyDown handlers, so that the SelectedIndexChanged which follows a keyboard move
    ''' does not navigate. The move then takes effect on Return or Leave.
    ''' </summary>
    Dim mblnKeyDown As Boolean
    ''' <summary>
    ''' Guard for the change handlers. It stays False until Load finishes, and methods that set list
    ''' indexes, options or the filter text clear it while they do so.
    ''' </summary>
    Dim mblnLoaded As Boolean

    ''' <summary>
    ''' A mouse pick navigates at once. A keyboard-driven change is ignored and the flag is reset
    ''' for the next event.
    ''' </summary>
    Private Sub cmbNameList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbNameList.SelectedIndexChanged
        If mblnLoaded And Not mblnKeyDown Then SelectOtherDoc()
        mblnKeyDown = False
    End Sub

    Private Sub SelectOtherDoc()
        ' Paths are cleared because they belong to the previously shown name.
        If mintLastDocIndex <> cmbNameList.SelectedIndex Then
            txtResultReference.Text = ""
            txtRelativeReference.Text = ""
            RegisterNewInHistory()
            RefreshView()
        End If
    End Sub
	
    Private Sub cmbNameList_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmbNameList.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        mblnKeyDown = True
    End Sub

    Private Sub cmbNameList_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbNameList.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Keys.Return is 13, the same code as the carriage-return character, so the comparison
        ' works on KeyAscii. Return commits a name chosen with the arrow keys.
        If KeyAscii = System.Windows.Forms.Keys.Return Then SelectOtherDoc()
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub cmbNameList_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbNameList.Leave
        SelectOtherDoc()
    End Sub

    Private Sub cmdActualize_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdActualize.Click

        mblnKeyDown = False
        With mobjAnalyse
            ' The list is refilled after the reload and its selection goes back to the first name.
            ' This is why paths and filter are cleared before a new history entry is made.
            .ReLoadMergeXDS()
            FillInDocumentList()
            txtResultReference.Text = ""
            txtRelativeReference.Text = ""
            ClearFilter()
            RegisterNewInHistory()
            RefreshView()
        End With
    End Sub

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Hide()
	End Sub

	''' <summary>
	''' Copies the absolute or relative path to the clipboard, depending on chkCopyRelative.
	''' Only-name mode keeps the text after the prefix that RemoveLastStep returns, plus one for the
	''' slash. If that prefix of "/a/b" is "/a", Mid starts at 4 and yields "b". An empty result is
	''' not copied.
	''' </summary>
	Private Sub MakeACopy()
        Dim strClipboard As String

        mblnKeyDown = False
        strClipboard = txtResultReference.Text
		If chkCopyRelative.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
            strClipboard = txtRelativeReference.Text
		End If
		If chkCopyOnlyName.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
            strClipboard = Mid(strClipboard, VB.Len(RpTransfer.rpU.RemoveLastStep(strClipboard, "/")) + 2)
		End If
		If strClipboard <> "" Then
			My.Computer.Clipboard.SetText(strClipboard)
		End If
    End Sub

    Private Sub SetStepFromHistory()
		Dim strName As String
		Dim strPath As String
		Dim strRelativePath As String
		
		Dim strTmp As String
		Dim strRootType As String
		
		
        ' An empty current entry means there is nothing to restore.
        If mstrStepsHistory(mintActStepInHist) = "" Then Exit Sub
		
        ' Entries with fewer than four fields leave the later variables empty instead of raising
        ' an error.
        On Error Resume Next
            strRootType = Trim(Split(mstrStepsHistory(mintActStepInHist), ":")(0))
            strName = Trim(Split(mstrStepsHistory(mintActStepInHist), ":")(1))
            strPath = Trim(Split(mstrStepsHistory(mintActStepInHist), ":")(2))
            strRelativePath = Trim(Split(mstrStepsHistory(mintActStepInHist), ":")(3))
        On Error GoTo 0
		' SetNameInList switches the list and the root options under the guard. Only after that
		' are the stored paths written, and the callers then refresh.
		If Not SetNameInList(strName, strRootType) Then Exit Sub
		
        txtResultReference.Text = strPath
        txtRelativeReference.Text = strRelativePath
    End Sub

    ''' <summary>
    ''' Returns False for an empty name or a name that is not in the list, and shows a message in
    ''' the second case. The list may already have been switched to the other type by then. Matching
    ''' ignores case because of Option Compare Text.
    ''' </summary>
    Private Function SetNameInList(ByRef strName As String, ByRef strRootType As String) As Boolean
		Dim Indx As Short
        Dim blnNameSet As Boolean

        If strName = "" Then Exit Function
		
        ' Area templates and documents share cmbNameList, so the list has to hold the right type
        ' before the name can be found.
        If strRootType = "areatemp" And mstrListType <> "areatemps" Then
			FillInAreaTempList()
        ElseIf strRootType <> "areatemp" And mstrListType = "areatemps" Then 
			FillInDocumentList()
		End If
		
        ' Setting SelectedIndex fires cmbNameList_SelectedIndexChanged. Clearing the guard stops
        ' that from calling SelectOtherDoc and making its own history entry.
        mblnLoaded = False
        For Indx = 0 To cmbNameList.Items.Count - 1
            If cmbNameList.Items(Indx) = strName Then
				blnNameSet = True
				cmbNameList.SelectedIndex = Indx
				Exit For
			End If
        Next Indx

        If Not blnNameSet Then
            MsgBox(RpTransfer.rpLang("frmRefMaker", 1, 1, 1, False, "", False), , RpTransfer.rpData.Caption)
            mblnLoaded = True
            Exit Function
        End If

        SetRootTo(strRootType)
        mblnLoaded = True
		SetNameInList = True
    End Function

    ''' <summary>
    ''' Sets the four option buttons to match a history root type. Any value other than "areatemp"
    ''' or "content", such as "services", selects the services root. The guard is saved and restored
    ''' rather than set to True, so the method also works inside callers that already cleared it.
    ''' </summary>
    Private Sub SetRootTo(ByRef strRootType As String)
		Dim blnOldLoadedSt As Boolean

		blnOldLoadedSt = mblnLoaded
		mblnLoaded = False
		
		Select Case strRootType
			Case "areatemp"
				optDoc.Checked = False
				optAreaTmp.Checked = True
				optDocBody.Checked = True
				optDocService.Checked = False
                If mstrListType <> "areatemps" Then FillInAreaTempList()
			Case "content"
				optDoc.Checked = True
				optAreaTmp.Checked = False
				optDocBody.Checked = True
				optDocService.Checked = False
                If mstrListType = "areatemps" Then FillInDocumentList()
			Case Else
				optDoc.Checked = True
				optAreaTmp.Checked = False
				optDocBody.Checked = False
				optDocService.Checked = True
                If mstrListType = "areatemps" Then FillInDocumentList()
		End Select

		mblnLoaded = blnOldLoadedSt
    End Sub

    ''' <summary>
    ''' Refills cmbNameList from GetMergeDocList and selects the first name under the guard. The
    ''' node list is expected to hold at least one entry for index 0.
    ''' </summary>
    Public Sub FillInDocumentList()
		Dim objNodeList As MSXML2.IXMLDOMNodeList
		Dim objListElm As MSXML2.IXMLDOMNode

		Dim blnOldLoadingSt As Boolean
		
		blnOldLoadingSt = mblnLoaded
		mblnLoaded = False
		
        cmbNameList.Items.Clear()
		objNodeList = mobjAnalyse.GetMergeDocList
		
		For	Each objListElm In objNodeList
			
			cmbNameList.Items.Add(RpTransfer.rpU.GetChildNdText(objListElm, "name"))
			
		Next objListElm
		
        cmbNameList.SelectedIndex = 0

        mblnLoaded = blnOldLoadingSt
        mstrListType = "documents"
    End Sub

    ''' <summary>
    ''' Same as FillInDocumentList, but for GetMergeAreaTmpList, and it marks the list as
    ''' "areatemps".
    ''' </summary>
    Public Sub FillInAreaTempList()
		Dim objNodeList As MSXML2.IXMLDOMNodeList
		Dim objListElm As MSXML2.IXMLDOMNode

        Dim blnOldLoadingSt As Boolean

        blnOldLoadingSt = mblnLoaded
		mblnLoaded = False
		
        cmbNameList.Items.Clear()
		objNodeList = mobjAnalyse.GetMergeAreaTmpList
		
		For	Each objListElm In objNodeList
			
			cmbNameList.Items.Add(RpTransfer.rpU.GetChildNdText(objListElm, "name"))
			
		Next objListElm
		
        cmbNameList.SelectedIndex = 0

        mblnLoaded = blnOldLoadingSt
        mstrListType = "areatemps"
    End Sub

    Private Sub SetFocusOnChildList()
		' Focus can fail, for example while the form is hidden, and that is ignored.
		On Error Resume Next
        lstChildNames.Focus()
		On Error GoTo 0
	End Sub

    ''' <summary>
    ''' Drops the last step of the absolute path and appends ".." to the relative one. After
    ''' refreshing, it reselects the step it came from. Example: from "/a/b" it remembers "b", shows
    ''' the children of "/a" and highlights b.
    ''' </summary>
    Private Sub GoToParent()
        Dim strTemp() As String
        Dim strSelectedItem As String
		Dim Indx As Short
		
		If txtResultReference.Text = "" Then Exit Sub
		
        strTemp = Split(txtResultReference.Text, "/")
        strSelectedItem = strTemp(UBound(strTemp))

        txtResultReference.Text = RpTransfer.rpU.RemoveLastStep(txtResultReference.Text, "/")
        AddToRelativeRef("..")
        RegisterNewInHistory()
        RefreshView()

        ' Reselecting under the guard stops lstChildNames_SelectedIndexChanged from navigating
        ' back into the child.
        mblnLoaded = False
        For Indx = 0 To lstChildNames.Items.Count - 1
            If GetItemName(lstChildNames.Items(Indx)) = strSelectedItem Then
                lstChildNames.SelectedIndex = Indx
                Exit For
            End If
        Next Indx
        mblnLoaded = True
    End Sub

    ''' <summary>
    ''' List items carry a marker suffix such as "hdr   &gt;&gt; ". The first space-separated token
    ''' is the bare name.
    ''' </summary>
    Private Function GetItemName(ByRef strItemString As String) As String
        GetItemName = Split(strItemString, " ")(0)
    End Function

    Private Sub AddToRelativeRef(ByRef strStep As String)
		If txtRelativeReference.Text = "" Then
			txtRelativeReference.Text = strStep
        Else
            txtRelativeReference.Text = txtRelativeReference.Text & "/" & strStep
        End If
	End Sub

    ''' <summary>
    ''' Reads the based-on attribute of the shown element, opens the area template of that name at
    ''' its root, and records the move in history.
    ''' </summary>
    Private Sub UseBasedOn()
		Dim BasedOnRef As String
        mblnKeyDown = False
        BasedOnRef = Trim(RpTransfer.rpU.GetAttribute(mobjSegmentElm, "based-on"))
        If BasedOnRef = "" Then
            MsgBox(RpTransfer.rpLang("frmRefMaker", 1, 2, 1, False, "", False), , RpTransfer.rpData.Caption)
            Exit Sub
        End If
        If Not SetNameInList(BasedOnRef, "areatemp") Then Exit Sub
        txtResultReference.Text = ""
        RegisterNewInHistory()
        RefreshView()
    End Sub

    Private Sub UseSelect()
		' The text selected in the properties box becomes the new absolute path.
		txtResultReference.Text = Trim(txtProperties.SelectedText)

		RegisterNewInHistory()
		RefreshView()
    End Sub

    ''' <summary>
    ''' For the body or area template roots, it finds the source document name and path and opens
    ''' them under the document's services root. For the services root, it opens the take-from path
    ''' under the content root of the same document.
    ''' </summary>
    Private Sub UseSrcRef()
		Dim src As String
		Dim strFirstCol As String
        Dim strSecCol As String
		Dim SrcRefA As String
		Dim strRefAType As String
		Dim elmSrc As MSXML2.IXMLDOMElement
		Dim nodSrc As MSXML2.IXMLDOMNode
		Dim nodOwner As MSXML2.IXMLDOMNode
		
        mblnKeyDown = False

        If optDocBody.Checked Or optAreaTmp.Checked Then
            ' If GetNoColonsViewOf gives a result, that result is the path, and the document name
            ' comes from the view-of child of the owner definition node.
            src = RpTransfer.rXdU.GetNoColonsViewOf(mobjSegmentElm)
            If src = "" Then
                src = RpTransfer.rpU.GetAttribute(mobjSegmentElm, "source")
                If src = "" Then
                    MsgBox(RpTransfer.rpLang("frmRefMaker", 1, 3, 1, False, "", False), , RpTransfer.rpData.Caption)
                    Exit Sub
                End If
                ' The source attribute is colon-separated: field 1 is the name and field 2 is the
                ' path. Missing fields stay empty, and an empty name makes SetNameInList return
                ' False without a message.
                On Error Resume Next
                strFirstCol = Split(src, ":")(1)
                strSecCol = Split(src, ":")(2)
                On Error GoTo 0
            Else
                nodOwner = RpTransfer.rXdU.GetOwnerDefNode(mobjSegmentElm, False)
                strFirstCol = RpTransfer.rpU.GetChildNdText(nodOwner, "view-of")
                strSecCol = RpTransfer.rXdU.GetNoColonsViewOf(mobjSegmentElm)
            End If
            If Not SetNameInList(Trim(strFirstCol), "services") Then Exit Sub
        Else
            SrcRefA = RpTransfer.rpU.GetAttribute(mobjSegmentElm, "take-from")
            If SrcRefA = "" Then
                MsgBox(RpTransfer.rpLang("frmRefMaker", 1, 4, 1, False, "", False), , RpTransfer.rpData.Caption)
                Exit Sub
            End If
            SetRootTo("content")
            strSecCol = SrcRefA
        End If

        txtResultReference.Text = strSecCol
        RegisterNewInHistory()
        RefreshView()
    End Sub

    Private Sub cmdTlBackward_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlBackward.Click

        mblnKeyDown = False
        ' Backward does not register history, so the entries after the current one stay available
        ' to Forward.
        If mintActStepInHist <= 0 Then Exit Sub
		
		mintActStepInHist = mintActStepInHist - 1
        SetStepFromHistory()
        RefreshView()
        ClearFilter()
    End Sub

    Private Sub cmdTlCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlCopy.Click

        MakeACopy()
    End Sub

    Private Sub cmdTlCross_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlCross.Click

        ' Resetting the relative path makes the next steps relative to the current position.
        txtRelativeReference.Text = ""
        SetFocusOnChildList()
    End Sub

    Private Sub cmdTlForward_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlForward.Click

        mblnKeyDown = False
        ' Forward stops at the array end, or at an empty entry left by RegisterNewInHistory or by
        ' a failed RefreshView.
        If mintActStepInHist >= UBound(mstrStepsHistory) Then Exit Sub
		If mstrStepsHistory(mintActStepInHist + 1) = "" Then Exit Sub

        mintActStepInHist = mintActStepInHist + 1
        SetStepFromHistory()
        RefreshView()
        ClearFilter()
    End Sub

    Private Sub cmdTlToSuperior_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlToSuperior.Click

        mblnKeyDown = False
        GoToParent()
    End Sub

    Private Sub cmdUseBasedOn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUseBasedOn.Click

        UseBasedOn()
    End Sub

    Private Sub cmdUseSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUseSelect.Click

        UseSelect()
    End Sub

    Private Sub cmdUseSource_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUseSource.Click

        UseSrcRef()
    End Sub

	Private Sub frmRefMaker_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

	Private Sub chkCopyOnlyName_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCopyOnlyName.CheckStateChanged
		' Copies again at once, so the clipboard follows the new only-name setting.
		MakeACopy()
	End Sub

	Private Sub chkUseValueCommas_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseValueCommas.CheckStateChanged
		RefreshView()
	End Sub

	Private Sub lstChildNames_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstChildNames.Enter
		
		' Preselects the first child under the guard, so the highlight appears without navigating
		' into that child.
		mblnLoaded = False
        If lstChildNames.SelectedIndex < 0 And lstChildNames.Items.Count > 0 Then lstChildNames.SelectedIndex = 0
		mblnLoaded = True
	End Sub

	Private Sub optDoc_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDoc.CheckedChanged
		
		' Reacts only to the button becoming checked and only outside programmatic changes.
		If eventSender.Checked Then
			If mblnLoaded Then
				txtResultReference.Text = ""
				txtRelativeReference.Text = ""
				FillInDocumentList()
				' The other option is unchecked under the guard so that its own handler does not
				' refill its list or add history.
				mblnLoaded = False
                optAreaTmp.Checked = Not optDoc.Checked
                mblnLoaded = True

                RegisterNewInHistory()
                RefreshView()
                SetFocusOnFindField()
			End If
		End If
    End Sub

    Private Sub ClearFilter()
        Dim blnOldLoadedSt As Boolean

        ' Clearing under the guard stops the filter's TextChanged from selecting a name. The
        ' previous guard state is restored rather than set to True.
        blnOldLoadedSt = mblnLoaded
        mblnLoaded = False
        txtFindName.Text = ""
        mblnLoaded = blnOldLoadedSt
    End Sub

    Private Sub optAreaTmp_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAreaTmp.CheckedChanged

        If eventSender.Checked Then
            If mblnLoaded Then
                txtResultReference.Text = ""
                txtRelativeReference.Text = ""
                FillInAreaTempList()
                mblnLoaded = False
                optDoc.Checked = Not optAreaTmp.Checked
                mblnLoaded = True

                RegisterNewInHistory()
                RefreshView()
                SetFocusOnFindField()
            End If
        End If
    End Sub

	Private Sub chkCopyRelative_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCopyRelative.CheckStateChanged
		RefreshView()
	End Sub

    Private Sub lstChildNames_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstChildNames.SelectedIndexChanged

        ' A mouse pick enters the child. Arrow keys only move the highlight, and Return or
        ' Backspace in KeyPress navigates.
        If mblnLoaded Then
            If Not mblnKeyDown Then GoToChild()
            mblnKeyDown = False
        End If
    End Sub

    ''' <summary>
    ''' Appends the selected name to both paths. Example: path "/a", relative "", item "b   ·" gives
    ''' "/a/b" and "b". From an empty path the result starts with "/", which SetRootByOpt relies on
    ''' when it skips field 0.
    ''' </summary>
    Private Sub GoToChild()
	Dim strStep As String
		
            strStep = GetItemName(lstChildNames.Items(lstChildNames.SelectedIndex))
            txtResultReference.Text = txtResultReference.Text & "/" & strStep

            AddToRelativeRef(strStep)
			RegisterNewInHistory()
            RefreshView()
    End Sub

    ''' <summary>
    ''' Starts a new entry after the current one. If entries exist past it, those are blanked;
    ''' otherwise the array grows by one. From Load, with index -1 and a one-slot array, entry 0 is
    ''' blanked and then written. After going back to entry 0 of four, entries 1 to 3 are blanked
    ''' and entry 1 is written.
    ''' </summary>
    Private Sub RegisterNewInHistory()
        Dim Indx As Integer
		
		' Errors raised while building the entry are ignored, and this stays in effect until the
		' procedure ends.
		On Error Resume Next
			Indx = UBound(mstrStepsHistory)
			If Indx > mintActStepInHist Then
				For Indx = mintActStepInHist + 1 To UBound(mstrStepsHistory)
					mstrStepsHistory(Indx) = ""
				Next Indx
			Else
				ReDim Preserve mstrStepsHistory(mintActStepInHist + 1)
			End If

            mintActStepInHist = mintActStepInHist + 1
            If optAreaTmp.Checked Then
                mstrStepsHistory(mintActStepInHist) = "areatemp"
            Else
                If optDocBody.Checked Then
                    mstrStepsHistory(mintActStepInHist) = "content"
                Else
                    mstrStepsHistory(mintActStepInHist) = "services"
                End If
            End If
            ' Entry format is root:name:absolute:relative, for example "content:Doc:/a/b:b".
            mstrStepsHistory(mintActStepInHist) = mstrStepsHistory(mintActStepInHist) & ":" & cmbNameList.Items(cmbNameList.SelectedIndex) & ":" & txtResultReference.Text & ":" & txtRelativeReference.Text

        ClearFilter()
    End Sub

    Private Sub lstChildNames_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstChildNames.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Keys.Alt is &H40000, so dividing KeyData by &H10000 gives 4, which matches vbAltMask.
        ' Alt+Left goes back and Alt+Right goes forward.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        mblnKeyDown = True
        If KeyCode = System.Windows.Forms.Keys.Left And Shift = vbAltMask Then
            cmdTlBackward_Click(cmdTlBackward, New System.EventArgs())
        End If
        If KeyCode = System.Windows.Forms.Keys.Right And Shift = vbAltMask Then
            cmdTlForward_Click(cmdTlForward, New System.EventArgs())
        End If
    End Sub

    Private Sub lstChildNames_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstChildNames.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Keys.Return (13) and Keys.Back (8) equal the Enter and Backspace characters, so KeyAscii
        ' can be compared to them directly.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            If lstChildNames.SelectedIndex <> -1 Then
                GoToChild()
            End If
        Else
            If KeyAscii = System.Windows.Forms.Keys.Back Then
                GoToParent()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub optDocBody_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDocBody.CheckedChanged

        If eventSender.Checked Then
            If mblnLoaded Then
                ' The paths belong to the other root, so they are cleared before the new root is
                ' shown.
                txtResultReference.Text = ""
                txtRelativeReference.Text = ""
                RegisterNewInHistory()
                RefreshView()
            End If
        End If
    End Sub

    Private Sub optDocService_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDocService.CheckedChanged

        If eventSender.Checked Then
            If mblnLoaded Then
                txtResultReference.Text = ""
                txtRelativeReference.Text = ""
                RegisterNewInHistory()
                RefreshView()
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each area, element or text child, calls InsertXName and reads its xnm attribute. With
    ''' blnFillList set, it adds the child to lstChildNames, with "   &gt;&gt; " after areas and "
    ''' ·" after other children. A missing xnm shows as "&lt;no-name&gt;".
    ''' </summary>
    Private Sub InsertChildrenXNames(ByRef objParSegElm As MSXML2.IXMLDOMElement, ByRef blnFillList As Boolean)
        Dim objChildNdList As MSXML2.IXMLDOMNodeList
		Dim objChildElm As MSXML2.IXMLDOMElement
		Dim strXName As String
		
        If objParSegElm Is Nothing Then Exit Sub

        objChildNdList = objParSegElm.selectNodes("./*[name()='area' or name()='element' or name()='text']")
		
        For	Each objChildElm In objChildNdList
			mobjSpecFns.InsertXName(objChildElm)
			If blnFillList Then
				strXName = RpTransfer.rpU.GetAttribute(objChildElm, "xnm")
				If strXName = "" Then strXName = "<no-name>"
				lstChildNames.Items.Add(strXName & VB.IIf(objChildElm.nodeName = "area", "   >> ", "   ·"))
			End If
		Next objChildElm
    End Sub

    Private Sub txtFindName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFindName.TextChanged
        SetNameSelectByTxtFindDoc()
    End Sub

    ''' <summary>
    ''' Selects the first name that starts with the filter text, ignoring case under Option Compare
    ''' Text. Typing "inv" picks the first name beginning with "Inv". The paths are cleared only if
    ''' the selection really moves. History is not recorded here; Return or Leave in the filter does
    ''' that.
    ''' </summary>
    Private Sub SetNameSelectByTxtFindDoc()
        Dim Indx, Tlen As Short
		
		Tlen = VB.Len(txtFindName.Text)
		If Tlen = 0 Then Exit Sub
		
        mblnLoaded = False
        For Indx = 0 To cmbNameList.Items.Count - 1
            If VB.Left(cmbNameList.Items(Indx), Tlen) = txtFindName.Text Then
                If cmbNameList.SelectedIndex <> Indx Then
                    txtRelativeReference.Text = ""
                    txtResultReference.Text = ""
                    cmbNameList.SelectedIndex = Indx
                    mblnFilterChanged = True
                End If
                Exit For
            End If
        Next Indx

        mblnLoaded = True

        ' True keeps focus in the find field while the user types. The view is refreshed even when
        ' no name matches.
        RefreshView(True)
    End Sub

    Private Sub txtFindName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFindName.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Return records the current name in history. Escape empties the filter, which leaves the
        ' selection as it is.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            RegisterNewInHistory()
            RefreshView()
        End If
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            txtFindName.Text = ""
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub txtFindName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFindName.Leave
        If mblnFilterChanged Then
            RegisterNewInHistory()
        End If
    End Sub

    Private Sub txtResultReference_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtResultReference.Leave
        ' A hand-edited absolute path is applied when the box loses focus.
        RefreshView()
    End Sub

    ''' <summary>
    ''' Narrows mobjSegmentElm from the definition element to its content or services child, then to
    ''' the element the absolute path names. The result is Nothing if a step is not found.
    ''' </summary>
    Private Sub SetRootByOpt()
        Dim strSteps() As String
        Dim StepID, RefLen As Short
        Dim objActElm As MSXML2.IXMLDOMElement
        Dim strActStep, StepXPath As String

        If optDocBody.Checked Or optAreaTmp.Checked Then
            mobjSegmentElm = mobjSegmentElm.selectSingleNode("./content")
        Else
            mobjSegmentElm = mobjSegmentElm.selectSingleNode("./services")
        End If

        If Trim(txtResultReference.Text) = "" Then Exit Sub
        ' A leading "/" makes field 0 empty, so "/a/b" splits into "", "a", "b" and the loop walks
        ' steps 1 and 2.
        strSteps = Split(txtResultReference.Text, "/")

        objActElm = mobjSegmentElm
        ' Each level visited gets its xnm attributes before the final query, which selects by xnm.
        ' The walk itself follows @name and stops at the first step that does not match.
        For StepID = 1 To UBound(strSteps)
            InsertChildrenXNames(objActElm, False)
            strActStep = Trim(strSteps(StepID))
            objActElm = objActElm.selectSingleNode("./*[@name='" & strActStep & "']")
            If objActElm Is Nothing Then Exit For
        Next

        StepXPath = RpTransfer.rXdU.ConvertReferenceToXDSPath(txtResultReference.Text, False, False)
        ' The reference names steps by name, but the tree is matched on xnm, so the converted
        ' XPath is rewritten to use @xnm.
        StepXPath = Replace(StepXPath, "@name=", "@xnm=")
        mobjSegmentElm = mobjSegmentElm.selectSingleNode("." & StepXPath)
    End Sub

    Private Sub frmRefMaker_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim strError As String

        ToolTip1.SetToolTip(cmdTlCross, RpTransfer.rpLang("frmRefMaker", 51, 1, 1, False, "", False))
        ToolTip1.SetToolTip(cmdTlForward, RpTransfer.rpLang("frmRefMaker", 51, 2, 1, False, "", False))
        ToolTip1.SetToolTip(cmdTlBackward, RpTransfer.rpLang("frmRefMaker", 51, 3, 1, False, "", False))
        ToolTip1.SetToolTip(cmdTlCopy, RpTransfer.rpLang("frmRefMaker", 51, 4, 1, False, "", False))
        ToolTip1.SetToolTip(cmdActualize, RpTransfer.rpLang("frmRefMaker", 51, 5, 1, False, "", False))

        chkCopyOnlyName.Text = RpTransfer.rpLang("frmRefMaker", 51, 6, 1, False, "", False)
        ToolTip1.SetToolTip(chkCopyOnlyName, RpTransfer.rpLang("frmRefMaker", 51, 7, 1, False, "", False))

        chkUseValueCommas.Text = RpTransfer.rpLang("frmRefMaker", 51, 8, 1, False, "", False)
        ToolTip1.SetToolTip(chkUseValueCommas, RpTransfer.rpLang("frmRefMaker", 51, 9, 1, False, "", False))
        ToolTip1.SetToolTip(txtFindName, RpTransfer.rpLang("frmRefMaker", 51, 10, 1, False, "", False))

        chkCopyRelative.Text = RpTransfer.rpLang("frmRefMaker", 51, 11, 1, False, "", False)
        ToolTip1.SetToolTip(chkCopyRelative, RpTransfer.rpLang("frmRefMaker", 51, 12, 1, False, "", False))

        chkCopyOnAnyChange.Text = RpTransfer.rpLang("frmRefMaker", 51, 13, 1, False, "", False)
        ToolTip1.SetToolTip(chkCopyOnAnyChange, RpTransfer.rpLang("frmRefMaker", 51, 14, 1, False, "", False))

        ToolTip1.SetToolTip(txtResultReference, RpTransfer.rpLang("frmRefMaker", 51, 15, 1, False, "", False))

        cmdUseSelect.Text = RpTransfer.rpLang("frmRefMaker", 51, 16, 1, False, "", False)
        cmdUseSource.Text = "source"
        cmdClose.Text = RpTransfer.rpLang("frmRefMaker", 51, 17, 1, False, "", False)
        optAreaTmp.Text = RpTransfer.rpLang("frmRefMaker", 51, 18, 1, False, "", False)
        optDoc.Text = RpTransfer.rpLang("frmRefMaker", 51, 19, 1, False, "", False)
        optDocService.Text = RpTransfer.rpLang("frmRefMaker", 51, 20, 1, False, "", False)
        optDocBody.Text = RpTransfer.rpLang("frmRefMaker", 51, 21, 1, False, "", False)
        Label7.Text = RpTransfer.rpLang("frmRefMaker", 51, 22, 1, False, "", False)
        Label6.Text = RpTransfer.rpLang("frmRefMaker", 51, 23, 1, False, "", False)
        Label2.Text = RpTransfer.rpLang("frmRefMaker", 51, 24, 1, False, "", False)
        Label5.Text = RpTransfer.rpLang("frmRefMaker", 51, 25, 1, False, "", False)
        Label4.Text = RpTransfer.rpLang("frmRefMaker", 51, 26, 1, False, "", False)
        Label3.Text = RpTransfer.rpLang("frmRefMaker", 51, 27, 1, False, "", False)
        Label1.Text = RpTransfer.rpLang("frmRefMaker", 51, 28, 1, False, "", False)
        Me.Text = RpTransfer.rpLang("frmRefMaker", 51, 29, 1, False, "", False)

        ' A non-empty return is an error text. The form then shows it and hides without loading
        ' the lists.
        strError = mobjAnalyse.LoadMergeXDS()
		If strError <> "" Then
			'... error by loading of objXDS
            MsgBox(strError, , RpTransfer.rpData.Caption)
			Me.Hide()
			Exit Sub
		End If
		
        FillInDocumentList()
        On Error Resume Next
            cmbNameList.SelectedIndex = 0
            mintLastDocIndex = 0
        On Error GoTo 0
        ' History starts at -1 with one slot, so the first RegisterNewInHistory writes entry 0.
        mintActStepInHist = -1
        ReDim mstrStepsHistory(0)
		RegisterNewInHistory()
        RefreshView()
		' The guard is set only now, so change events fired during setup do not navigate.
		mblnLoaded = True
		SetFocusOnFindField()
    End Sub

    Private Sub SetFocusOnFindField()
		On Error Resume Next
            txtFindName.Focus()
		On Error GoTo 0
	End Sub

    Public Property NeedToSave() As Boolean
		Get
		End Get
		Set(ByVal Value As Boolean)
		End Set
	End Property

    ''' <summary>
    ''' Shows the selected name at the current path and updates every dependent control.
    ''' blnDontSetFocus lets the filter field keep focus. If the definition or its root cannot be
    ''' resolved, the current history entry is blanked and the view steps back. That blanking also
    ''' hides Forward, because Forward stops at an empty entry.
    ''' </summary>
    Private Sub RefreshView(Optional ByRef blnDontSetFocus As Boolean = False)
		Dim objElmAttrs As MSXML2.IXMLDOMNodeList
		Dim objAttr As MSXML2.IXMLDOMNode
		Dim OptionList As MSXML2.IXMLDOMElement
		Dim objSelOptElm As MSXML2.IXMLDOMElement
		
        Dim delim As String = ""
        ' Recorded before any lookup, so SelectOtherDoc sees this name as shown even if the lookup
        ' fails.
        mintLastDocIndex = cmbNameList.SelectedIndex
        If mstrListType = "areatemps" Then
            mobjSegmentElm = mobjAnalyse.GetArTmpDefElm(cmbNameList.Items(cmbNameList.SelectedIndex))
        Else
            mobjSegmentElm = mobjAnalyse.GetDocDefElm(cmbNameList.Items(cmbNameList.SelectedIndex))
		End If
        lstChildNames.Items.Clear()
		txtProperties.Text = ""
		If Not blnDontSetFocus Then SetFocusOnChildList()
        If mobjSegmentElm Is Nothing Then
            MsgBox(VB.IIf(mstrListType = "areatemps", RpTransfer.rpLang("frmRefMaker", 1, 5, 1, False, "", False), RpTransfer.rpLang("frmRefMaker", 1, 5, 2, False, "", False)) & RpTransfer.rpLang("frmRefMaker", 1, 5, 3, False, "", False), , RpTransfer.rpData.Caption)
			mstrStepsHistory(mintActStepInHist) = ""
			' Backward calls RefreshView again for the previous entry. At entry 0 it does nothing.
			cmdTlBackward_Click(cmdTlBackward, New System.EventArgs())
        Else
            SetRootByOpt()
            ' The path did not resolve, so the view falls back to the root of the same definition,
            ' with both paths cleared.
            If mobjSegmentElm Is Nothing Then
                If optDoc.Checked Then
                    MsgBox(RpTransfer.rpLang("frmRefMaker", 1, 6, 1, False, "", False), , RpTransfer.rpData.Caption)
                    mobjSegmentElm = mobjAnalyse.GetDocDefElm(cmbNameList.Items(cmbNameList.SelectedIndex))
                Else
                    MsgBox(RpTransfer.rpLang("frmRefMaker", 1, 7, 1, False, "", False), , RpTransfer.rpData.Caption)
                    mobjSegmentElm = mobjAnalyse.GetArTmpDefElm(cmbNameList.Items(cmbNameList.SelectedIndex))
                End If
                txtResultReference.Text = ""
                txtRelativeReference.Text = ""
                SetRootByOpt()
                If mobjSegmentElm Is Nothing Then
                    MsgBox(RpTransfer.rpLang("frmRefMaker", 1, 8, 1, False, "", False), , RpTransfer.rpData.Caption)
                    mstrStepsHistory(mintActStepInHist) = ""
                    cmdTlBackward_Click(cmdTlBackward, New System.EventArgs())
                    Exit Sub
                End If
            End If

            InsertChildrenXNames(mobjSegmentElm, True)
            ' Chr(34) puts double quotes around attribute and option values when the checkbox is
            ' ticked.
            If chkUseValueCommas.CheckState = System.Windows.Forms.CheckState.Checked Then delim = Chr(34)
            txtProperties.Text = "<" & mobjSegmentElm.nodeName & " " & Chr(13) & Chr(10)
            objElmAttrs = mobjSegmentElm.selectNodes("./@*[name()!='xnm']")
			For	Each objAttr In objElmAttrs
				' Attribute names are padded to 16 characters so the values line up; longer names
				' are cut. "type" becomes "type" followed by twelve spaces.
				txtProperties.Text = txtProperties.Text & " " & VB.Left(objAttr.nodeName & "                 ", 16) & " = " & delim & objAttr.text & delim & Chr(13) & Chr(10)
			Next objAttr
			OptionList = mobjSegmentElm.selectSingleNode("./select")
			If Not (OptionList Is Nothing) Then
				txtProperties.Text = txtProperties.Text & Chr(13) & Chr(10) & "   <select"
				If OptionList.getAttributeNode("name") Is Nothing = False Then
					txtProperties.Text = txtProperties.Text & "  name='" & OptionList.getAttribute("name") & "'"
				End If
				objElmAttrs = OptionList.selectNodes("./option")
				For	Each objSelOptElm In objElmAttrs
					txtProperties.Text = txtProperties.Text & Chr(13) & Chr(10) & "   <option value=" & delim & RpTransfer.rpU.GetAttribute(objSelOptElm, "value") & delim & ">" & RpTransfer.rpU.GetAttribute(objSelOptElm, "content") & "</option>"
				Next objSelOptElm
				txtProperties.Text = txtProperties.Text & ">" & Chr(13) & Chr(10)
			End If
            ' Closes the tag with "/>" when the element has no child nodes, otherwise with ">".
            txtProperties.Text = txtProperties.Text & VB.IIf(mobjSegmentElm.childNodes.length > 0, "", "/") & ">"

            ' Only the path that would be copied can be edited. cmdUseSelect is hidden in relative
            ' mode, because it writes the absolute path.
            If chkCopyRelative.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                txtResultReference.Enabled = False
                txtRelativeReference.Enabled = True
                cmdUseSelect.Visible = False
            Else
                txtResultReference.Enabled = True
                txtRelativeReference.Enabled = False
                cmdUseSelect.Visible = True
            End If
			
            ' The root-type frame is hidden for area templates, because SetRootTo always gives
            ' them the body root.
            If mstrListType = "areatemps" Then
                fraDocRootType.Visible = False
                optDocBody.Visible = False
                optDocService.Visible = False
            Else
                fraDocRootType.Visible = True
                optDocBody.Visible = True
                optDocService.Visible = True
            End If
            ' The visibility of these buttons follows the same tests that their click handlers use
            ' to exit early.
            If mintActStepInHist <= 0 Then
                cmdTlBackward.Visible = False
            Else
                cmdTlBackward.Visible = True
            End If
            If mintActStepInHist >= UBound(mstrStepsHistory) Then
                cmdTlForward.Visible = False
            Else
                If mstrStepsHistory(mintActStepInHist + 1) = "" Then
                    cmdTlForward.Visible = False
                Else
                    cmdTlForward.Visible = True
                End If
            End If
            If chkCopyOnAnyChange.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                MakeACopy()
            End If

            ' Reaching this point counts as showing the filter's choice, so the flag is cleared.
            mblnFilterChanged = False

            lstChildNames_Enter(lstChildNames, New System.EventArgs())
        End If
    End Sub
End Class
