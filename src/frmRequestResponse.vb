' Lets a user edit an XML request, send all of it or one child element of it to the server, view
' the response, and save both the request and the response to files. The request lives in
' mobjReqDOM and is mirrored into txtRequest. ReadXmlFromBox parses edited box text back into that
' document, and SaveFile writes the document rather than the box. Two dirty flags drive
' CheckSaving, which runs before new, open, close and form closing. mblnUseDrivers stops the
' TextChanged handlers from reacting while RefreshView and Load set text in code.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Friend Class frmRequestResponse
	Inherits System.Windows.Forms.Form
	
	Const C_THIS_FORM As String = "frmRequestResponse"
	
	''' <summary>
	''' Replaced on each successful send. It holds an XML declaration followed by the server's
	''' response element as root, and SaveResultFile writes it.
	''' </summary>
	Dim mobjRespDOM As New MSXML2.DOMDocument60 'result XML file with request and response
	''' <summary>
	''' Master copy of the request. While mblnBigReqXml is True the box shows only a message, so
	''' sending and saving use this document directly.
	''' </summary>
	Dim mobjReqDOM As New MSXML2.DOMDocument60 'document with request
	
	''' <summary>
	''' Set when the request document or chosen folder differs from what is on disk, and cleared by
	''' a successful SaveFile.
	''' </summary>
	Dim mblnFileChanged As Boolean 'file changed since last save
	Dim mintSelectedDoc As Short 'which document is currently on the screen
	
	''' <summary>
	''' While False, txtRequest edits do not mark anything dirty and txtWorkFolder edits are not
	''' copied to rpData.TestFolder.
	''' </summary>
	Dim mblnUseDrivers As Boolean 'if false, drivers of events are not processed
	''' <summary>
	''' True when txtRequest text may differ from mobjReqDOM, so the box must be parsed before
	''' saving.
	''' </summary>
	Dim mblnReqChanged As Boolean
	
	''' <summary>
	''' Empty means the request has never been saved or opened, so SaveFile asks for a name.
	''' </summary>
	Dim mstrFileDestin As String ' content of a text box with a name of a file
	
	''' <summary>
	''' True when the request was too long, or failed, to show in txtRequest.
	''' </summary>
	Dim mblnBigReqXml As Boolean
	
	Dim mblnBigResXml As Boolean
	
	''' <summary>
	''' This flag and mstrValBefore pass state from the KeyPress handler to the TextChanged handler
	''' of txtOrderToSend.
	''' </summary>
	Dim mblnKeyEnabled As Boolean
	Dim mstrValBefore As String
	
	''' <summary>
	''' Resets only the document and flags. Callers must clear mstrFileDestin themselves and call
	''' RefreshView(True) to update the box.
	''' </summary>
	Private Sub SetFileAsNew()
		
		mobjReqDOM.loadXML("<?xml version='1.0' encoding='utf-8'?><request/>")
		
		mblnFileChanged = False
		mblnReqChanged = False
		
	End Sub
	
	''' <summary>
	''' Returns True when the caller may go on. If the box was edited, the first question's answer
	''' is reused for saving. Yes parses the box and saves without a second prompt. No skips saving.
	''' Cancel returns False. A parse or save failure also returns False.
	''' </summary>
	Private Function CheckSaving() As Boolean
		
		Dim intRes As MsgBoxResult
		
		If mblnReqChanged Then
			intRes = MsgBox(rpLang(C_THIS_FORM, 1, 1, 1, False, "", False), MsgBoxStyle.YesNoCancel, rpLang(C_THIS_FORM, 1, 1, 2, False, "", False))
			
			If intRes = MsgBoxResult.Yes Then
				If Not ReadXmlFromBox Then
					Exit Function
				End If
			End If
		End If
		
		If mblnFileChanged = True Then
			
			' intRes is still zero only when the box question was not asked, so a separate file
			' question is needed.
			If intRes = 0 Then
				intRes = MsgBox(rpLang(C_THIS_FORM, 1, 2, 1, False, "", False), MsgBoxStyle.YesNoCancel, rpLang(C_THIS_FORM, 1, 2, 2, False, "", False))
			End If
			
			If intRes = MsgBoxResult.Yes Then
				If Not SaveFile Then
					Exit Function
				End If
			ElseIf intRes = MsgBoxResult.Cancel Then
				
				Exit Function
			End If
		End If
		
		CheckSaving = True
		
	End Function
	
	''' <summary>
	''' Writes mobjReqDOM, not the box text, so callers parse the box first when it was edited. The
	''' chosen name is kept in mstrFileDestin and reused by later saves. Cancelling the dialog
	''' returns False.
	''' </summary>
	Private Function SaveFile() As Boolean
		Dim strIsError As String
		If mstrFileDestin = "" Then
			mstrFileDestin = frmMain.ChooseFile(rpLang(C_THIS_FORM, 1, 3, 1, False, "", False), txtWorkFolder.Text, "", rpLang(C_THIS_FORM, 1, 3, 2, False, "", False) & rpSettings.System_Renamed.FlxTestSuffix, True)
			If mstrFileDestin = "" Then
				Exit Function
			End If
			
			' The search starts at character 2, so a dot in first position does not count. For
			' example, "case1" becomes "case1." plus the suffix, but a dot anywhere in the folder
			' part also stops the suffix being added.
			If InStr(2, mstrFileDestin, ".") = 0 Then
				mstrFileDestin = mstrFileDestin & "." & rpSettings.System_Renamed.FlxTestSuffix
			End If
		End If
		
		' rpU.SaveDOM returns error text, and an empty string means success.
		strIsError = rpU.SaveDOM(mobjReqDOM, mstrFileDestin, False)
		If strIsError <> "" Then
			MsgBox(rpLang(C_THIS_FORM, 1, 4, 1, False, "", False) & strIsError, MsgBoxStyle.OKOnly, rpData.Caption)
		Else
			mblnFileChanged = False
			SaveFile = True
		End If
		
	End Function
	
	''' <summary>
	''' Asks for a name every time and does not remember it, and it writes the last response rather
	''' than the request.
	''' </summary>
	Private Function SaveResultFile() As Boolean
		'save file with results
		Dim strFileName As String
		Dim strIsError As String
		strFileName = frmMain.ChooseFile(rpLang(C_THIS_FORM, 1, 5, 1, False, "", False), txtWorkFolder.Text, "", rpLang(C_THIS_FORM, 1, 5, 2, False, "", False) & rpSettings.System_Renamed.FlxTestSuffix, True)
		If strFileName = "" Then
			Exit Function
		End If
		
		If InStr(2, strFileName, ".") = 0 Then
			strFileName = strFileName & "." & rpSettings.System_Renamed.FlxTestSuffix
		End If
		strIsError = rpU.SaveDOM(mobjRespDOM, strFileName, False)
		If strIsError <> "" Then
			MsgBox(rpLang(C_THIS_FORM, 1, 6, 1, False, "", False) & strIsError, MsgBoxStyle.OKOnly, rpData.Caption)
		Else
			SaveResultFile = True
		End If
	End Function
	
	Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
		'browse for a folder with test files and results
		
		rpData.FolderSelect.BindedTextBox = txtWorkFolder
		rpData.FolderSelect.Text = rpLang(C_THIS_FORM, 1, 7, 1, False, "", False)
		rpData.FolderSelect.ShowSpec(False)
		' Marks the file changed, so the next close, new or open prompts to save.
		mblnFileChanged = True
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		If Not CheckSaving Then
			Exit Sub
		End If
		' Flags are cleared after a successful check, so the FormClosing handler raised by
		' Me.Close calls CheckSaving again but finds nothing to prompt for.
		mblnReqChanged = False
		mblnFileChanged = False
		Me.Close()
	End Sub
	
	Private Sub cmdMoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveDown.Click
		
		' Steps to the next child element, for example from "3" to "4". With chkSendImed checked
		' it sends that element at once, so repeated clicks walk through the request.
		txtOrderToSend.Text = CStr(rpU.ConvertToInt(txtOrderToSend.Text) + 1)
		
		If chkSendImed.CheckState = System.Windows.Forms.CheckState.Checked Then
			cmdSentRequest_Click(cmdSentRequest, New System.EventArgs())
		End If
		
	End Sub
	
	Private Sub cmdOne_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOne.Click
		
		txtOrderToSend.Text = "1"
		
	End Sub
	
	
	''' <summary>
	''' Builds the request from the box, or from mobjReqDOM when the box holds only a message. It
	''' optionally keeps one child element, logs in if offline, sends, then shows and stores the
	''' response.
	''' </summary>
	Private Sub cmdSentRequest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSentRequest.Click
		'send a request to the server and shows a result
		
		Dim objReq As MSXML2.DOMDocument60
		Dim objReqOnly As MSXML2.DOMDocument60
		Dim objXmlElRes As MSXML2.IXMLDOMElement
		Dim objXmlElReq As MSXML2.IXMLDOMElement
		Dim objXmlHttp As MSXML2.XMLHTTP60
		
		objReq = New MSXML2.DOMDocument60
		objReqOnly = New MSXML2.DOMDocument60
		objXmlHttp = New MSXML2.XMLHTTP60
		
		If Not mblnBigReqXml Then
			objReq.loadXML(txtRequest.Text)
			If objReq.parseError.errorCode <> 0 Then
				MsgBox(rpLang(C_THIS_FORM, 1, 8, 1, False, "", False) & vbCrLf & objReq.parseError.reason, MsgBoxStyle.OKOnly, rpData.Caption)
				Exit Sub
			End If
		Else
			' Assigns the same object, not a copy, so the setProperty call below also applies to
			' mobjReqDOM.
			objReq = mobjReqDOM
		End If
		
		
		If chkOnlyOneInOrder.CheckState = System.Windows.Forms.CheckState.Checked Then
			
			objReq.setProperty("SelectionLanguage", "XPath")
			
			' XPath positions start at 1, so order 3 picks the third child element of the request
			' root. Zero, non-numeric text or a number beyond the child count yields Nothing and a
			' message.
			objXmlElReq = objReq.selectSingleNode("/request/*[position()=" & rpU.ConvertToInt(txtOrderToSend.Text) & "]")
			If objXmlElReq Is Nothing Then
				MsgBox(rpLang(C_THIS_FORM, 1, 9, 1, False, "", False) & rpU.ConvertToInt(txtOrderToSend.Text) & ".", MsgBoxStyle.OKOnly, rpData.Caption)
				Exit Sub
			End If
			
			objReqOnly.loadXML("<?xml version='1.0'?><request/>")
			
			' A deep clone keeps the original request intact while the wrapper document receives
			' its own copy of the chosen element.
			objReqOnly.documentElement.appendChild(objXmlElReq.cloneNode(True))
		Else
			objReqOnly = objReq
		End If
		
		' A failed login returns silently and nothing is sent.
		If Not rpFrmLdr.FxnClient.Client.OnLine Then
			If Not rpFrmLdr.FxnClient.Client.LoginToServer(True) Then
				Exit Sub
			End If
		End If
		
		' When the result is Nothing, the previous response text and mobjRespDOM stay as they
		' were.
		objXmlElRes = rpFrmLdr.FxnClient.GetXMLFromServer(objReqOnly.documentElement)
		
		If objXmlElRes Is Nothing Then
			Exit Sub
		End If
		
		' Responses over 65500 characters are not put into the box. A message is shown instead.
		If Len(objXmlElRes.xml) > 65500 Then
			txtResponse.Text = rpLang(C_THIS_FORM, 1, 10, 1, False, "", False)
			mblnBigResXml = True
		Else
			' The box is cleared first, so if the assignment raises an error the empty box shows
			' the failure and the message replaces it.
			On Error Resume Next
			
			txtResponse.Text = ""
			txtResponse.Text = objXmlElRes.xml
			On Error GoTo 0
			
			If txtResponse.Text = "" Then
				txtResponse.Text = rpLang(C_THIS_FORM, 1, 11, 1, False, "", False)
				mblnBigResXml = True
			End If
		End If
		
		'saves into request response dom
		mobjRespDOM = New MSXML2.DOMDocument60
		' A fresh document each time, so a saved result file holds only the latest response.
		mobjRespDOM.appendChild(mobjRespDOM.createProcessingInstruction("xml", "version=""1.0"" encoding=""utf-8"""))
		mobjRespDOM.appendChild(objXmlElRes)
		
	End Sub
	
	Private Sub cmdSqlSelectMaker_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSqlSelectMaker.Click
		' The dialog leaves its output in rpData.TempString1, and an empty value means there is
		' nothing to insert.
		rpFrmLdr.SqlSelectMaker.ShowDialog()
		
		If rpData.TempString1 = "" Then Exit Sub
		
		' Replaces the current selection. SelectionStart is zero-based and Mid is one-based, hence
		' the +1. For example, with "abcdef", start 2 and length 2 the result is "ab", then the
		' inserted text, then "ef". The change also marks the request dirty through TextChanged.
		txtRequest.Text = Microsoft.VisualBasic.Left(txtRequest.Text, txtRequest.SelectionStart) & rpData.TempString1 & Microsoft.VisualBasic.Mid(txtRequest.Text, txtRequest.SelectionStart + txtRequest.SelectionLength + 1)
	End Sub
	
	''' <summary>
	''' RefreshView(True) reloads the box from the emptied document and clears mblnReqChanged.
	''' </summary>
	Private Sub cmdTlNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlNew.Click
		If Not CheckSaving Then
			Exit Sub
		End If
		SetFileAsNew()
		
		mstrFileDestin = ""
		mblnFileChanged = False
		RefreshView(True)
	End Sub
	
	Private Sub cmdTlOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlOpen.Click
		Dim strFileSource As String
		Dim objNewReqDOM As New MSXML2.DOMDocument60
		If Not CheckSaving Then
			Exit Sub
		End If
		strFileSource = frmMain.ChooseFile(rpLang(C_THIS_FORM, 1, 12, 1, False, "", False), txtWorkFolder.Text, "", rpLang(C_THIS_FORM, 1, 12, 2, False, "", False) & rpSettings.System_Renamed.FlxTestSuffix, False)
		If strFileSource = "" Then
			Exit Sub
		End If
		
		' On failure the current request and file name are kept, and the parser's reason and
		' source text are shown.
		If Not objNewReqDOM.load(strFileSource) Then
			MsgBox(rpLang(C_THIS_FORM, 2, 1, 1, False, "", False) & objNewReqDOM.parseError.reason & vbCrLf & objNewReqDOM.parseError.srcText, MsgBoxStyle.OKOnly, rpData.Caption)
		Else
			mobjReqDOM = objNewReqDOM
			mstrFileDestin = strFileSource
			' The flags are cleared after RefreshView, so the reload into the box leaves nothing
			' marked changed.
			RefreshView(True)
			mblnFileChanged = False
			mblnReqChanged = False
		End If
	End Sub
	
	Private Sub cmdTlSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlSave.Click
		' The box is parsed first because SaveFile writes the document. RefreshView(False) then
		' updates the caption with the file name.
		If mblnReqChanged Then
			If Not ReadXmlFromBox Then
				Exit Sub
			End If
		End If
		
		SaveFile()
		RefreshView(False)
	End Sub
	
	Private Sub cmdTlSaveRes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTlSaveRes.Click
		SaveResultFile()
	End Sub
	
	''' <summary>
	''' Sets localized captions. The handlers are kept off while the box and the folder are set, so
	''' loading neither marks the request dirty nor writes the folder back.
	''' </summary>
	Private Sub frmRequestResponse_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		cmdBrowse.Text = rpLang(C_THIS_FORM, 51, 1, 1, False, "", False)
		ToolTip1.SetToolTip(cmdBrowse, rpLang(C_THIS_FORM, 51, 2, 1, False, "", False))
		lblReqCount.Text = rpLang(C_THIS_FORM, 51, 3, 1, False, "", False)
		ToolTip1.SetToolTip(lblReqCount, rpLang(C_THIS_FORM, 51, 4, 1, False, "", False))
		cmdClose.Text = rpLang(C_THIS_FORM, 51, 5, 1, False, "", False)
		ToolTip1.SetToolTip(cmdClose, rpLang(C_THIS_FORM, 51, 6, 1, False, "", False))
		chkCheckError.Text = rpLang(C_THIS_FORM, 51, 7, 1, False, "", False)
		chkSendImed.Text = rpLang(C_THIS_FORM, 51, 8, 1, False, "", False)
		chkOnlyOneInOrder.Text = rpLang(C_THIS_FORM, 51, 9, 1, False, "", False)
		Label4.Text = rpLang(C_THIS_FORM, 51, 10, 1, False, "", False)
		lblWorkFolder.Text = rpLang(C_THIS_FORM, 51, 11, 1, False, "", False)
		Label1.Text = rpLang(C_THIS_FORM, 51, 12, 1, False, "", False)
		lblResp.Text = rpLang(C_THIS_FORM, 51, 13, 1, False, "", False)
		cmdSentRequest.Text = rpLang(C_THIS_FORM, 51, 14, 1, False, "", False)
		cmdSqlSelectMaker.Text = rpLang(C_THIS_FORM, 51, 15, 1, False, "", False)
		
		Me.Text = rpLang(C_THIS_FORM, 51, 16, 1, False, "", False)
		
		mblnUseDrivers = False
		SetFileAsNew()
		
		txtResponse.Text = ""
		
		RefreshView(True)
		
		txtWorkFolder.Text = rpData.TestFolder
		
		mblnUseDrivers = True
	End Sub
	
	Private Sub frmRequestResponse_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		
		' The response box starts near mid-height, and every offset is scaled by
		' rpData.PanelIndexW10. The controls between and below the boxes are placed relative to
		' txtResponse, so its Top and Height are set first.
		txtResponse.Top = Me.Height / 2 - CLng(11 * rpData.PanelIndexW10)
		
		txtRequest.Width = Me.Width - CLng(16 * rpData.PanelIndexW10)
		txtResponse.Width = Me.Width - CLng(16 * rpData.PanelIndexW10)
		
		txtRequest.Height = txtResponse.Top - CLng(91 * rpData.PanelIndexW10)
		txtResponse.Height = Me.Height - txtResponse.Top - CLng(91 * rpData.PanelIndexW10)
		
		lblReqCount.Top = txtResponse.Top - CLng(36 * rpData.PanelIndexW10)
		lblResp.Top = txtResponse.Top - CLng(16 * rpData.PanelIndexW10)
		chkOnlyOneInOrder.Top = txtResponse.Top - CLng(36 * rpData.PanelIndexW10)
		txtOrderToSend.Top = txtResponse.Top - CLng(40 * rpData.PanelIndexW10)
		cmdMoveDown.Top = txtResponse.Top - CLng(47 * rpData.PanelIndexW10)
		cmdOne.Top = txtResponse.Top - CLng(47 * rpData.PanelIndexW10)
		chkSendImed.Top = txtResponse.Top - CLng(16 * rpData.PanelIndexW10)
		cmdSentRequest.Top = txtResponse.Top - CLng(44 * rpData.PanelIndexW10)
		
		cmdTlSaveRes.Top = txtResponse.Top - CLng(38 * rpData.PanelIndexW10)
		
		lblWorkFolder.Top = txtResponse.Top + txtResponse.Height + CLng(15 * rpData.PanelIndexW10)
		txtWorkFolder.Top = txtResponse.Top + txtResponse.Height + CLng(31 * rpData.PanelIndexW10)
		chkCheckError.Top = txtResponse.Top + txtResponse.Height + CLng(7 * rpData.PanelIndexW10)
		cmdBrowse.Top = txtResponse.Top + txtResponse.Height + CLng(31 * rpData.PanelIndexW10)
		
	End Sub
	
	''' <summary>
	''' With True the box is reloaded from the document and mblnReqChanged is cleared. In every case
	''' it updates the caption and shows or hides the single-element controls.
	''' </summary>
	Private Sub RefreshView(ByRef blnActualizeReqXml As Boolean)
		
		mblnUseDrivers = False
		
		'if requested, actualize text in the box containing request xml
		If blnActualizeReqXml Then
			On Error GoTo BigReqXml
			' The flag and the message are set first. A too-long document, or an error while
			' assigning the text, jumps to the label and leaves both in place. Only a successful
			' assignment clears the flag.
			mblnBigReqXml = True
			
			txtRequest.Text = rpLang(C_THIS_FORM, 2, 2, 1, False, "", False)
			If Len(mobjReqDOM.xml) > 65500 Then
				GoTo BigReqXml
			Else
				txtRequest.Text = mobjReqDOM.xml
				mblnBigReqXml = False
			End If
			
BigReqXml: 
			On Error GoTo 0
			
			' Shows the number of child elements under the request root.
			lblReqCount.Text = rpLang(C_THIS_FORM, 2, 3, 1, False, "", False) & mobjReqDOM.selectNodes("/request/*").length
			
			mblnReqChanged = False
			
		End If
		
		If mstrFileDestin = "" Then
			Me.Text = rpLang(C_THIS_FORM, 2, 4, 1, False, "", False)
		Else
			' The caption uses element 1 of the array that rpU.RemoveFileName returns.
			Me.Text = rpLang(C_THIS_FORM, 2, 5, 1, False, "", False) & rpU.RemoveFileName(mstrFileDestin, False)(1)
		End If
		
		If chkOnlyOneInOrder.CheckState = System.Windows.Forms.CheckState.Checked Then
			
			cmdMoveDown.Visible = True
			txtOrderToSend.Enabled = True
			chkSendImed.Enabled = True
			cmdOne.Visible = True
			
		Else
			
			cmdMoveDown.Visible = False
			txtOrderToSend.Enabled = False
			chkSendImed.Enabled = False
			cmdOne.Visible = False
			
		End If
		
		mblnUseDrivers = True
		
	End Sub
	
	''' <summary>
	''' When the box holds real XML, its text is parsed into mobjReqDOM. On failure it shows the
	''' reason and line and returns False with mblnReqChanged still set. When the box holds only a
	''' message, the document is kept and just the flags change.
	''' </summary>
	Private Function ReadXmlFromBox() As Boolean
		
		If Not mblnBigReqXml Then
			If Not mobjReqDOM.loadXML(txtRequest.Text) Then
				MsgBox(rpLang(C_THIS_FORM, 2, 6, 1, False, "", False) & vbCrLf & mobjReqDOM.parseError.reason & vbCrLf & rpLang(C_THIS_FORM, 2, 6, 2, False, "", False) & mobjReqDOM.parseError.line, MsgBoxStyle.OKOnly, rpData.Caption)
				Exit Function
			End If
		End If
		
		mblnReqChanged = False
		mblnFileChanged = True
		ReadXmlFromBox = True
	End Function
	
	Private Sub chkOnlyOneInOrder_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOnlyOneInOrder.CheckStateChanged
		' RefreshView runs first, so the box is enabled before Focus is tried.
		RefreshView(False)
		txtOrderToSend.Text = ""
		If txtOrderToSend.Enabled Then txtOrderToSend.Focus()
	End Sub
	
	Private Sub txtOrderToSend_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtOrderToSend.KeyPress
		Dim bytKeyAscii As Short = Asc(eventArgs.KeyChar)
		
		' Allows digits 0-9 and backspace only.
		If (bytKeyAscii >= 48 And bytKeyAscii <= 57) Or bytKeyAscii = 8 Then 'numbers
			'only numbers and backspace is allowed in this field
			mblnKeyEnabled = True
		Else
			mblnKeyEnabled = False
		End If
		
		' Stores the text before the key takes effect, so TextChanged can restore it.
		mstrValBefore = txtOrderToSend.Text
		
		eventArgs.KeyChar = Chr(bytKeyAscii)
		If bytKeyAscii = 0 Then
			eventArgs.Handled = True
		End If
		
	End Sub
	
	Private Sub txtOrderToSend_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOrderToSend.TextChanged
		' After a key that is not allowed, the earlier text is put back. The flag is then set
		' True, so text set in code (cmdOne, cmdMoveDown) is accepted.
		If Not mblnKeyEnabled Then
			txtOrderToSend.Text = mstrValBefore
		End If
		mblnKeyEnabled = True
	End Sub
	
	Private Sub txtRequest_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRequest.TextChanged
		' Only edits made while the handlers are on mark the request and the file dirty.
		If mblnUseDrivers Then
			mblnReqChanged = True
			mblnFileChanged = True
			
		End If
	End Sub
	
	Private Sub txtWorkFolder_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWorkFolder.TextChanged
		' The folder is stored in rpData.TestFolder, which Load puts back into the box next time.
		If mblnUseDrivers Then
			rpData.TestFolder = txtWorkFolder.Text
		End If
	End Sub
	
	Private Sub frmRequestResponse_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		
		' Closing is cancelled when the user chooses Cancel or when parsing or saving fails.
		If Not CheckSaving Then
			e.Cancel = True
			Exit Sub
		End If
	End Sub
End Class
