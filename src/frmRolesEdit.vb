' Edits an XML roles document (role elements with id, secrecy-lev and sections children plus type,
' label, descr and lic-coef attributes) held in memory and written to disk only by OK.
' LoadAppRoles reads the file, or on request builds a new document with one admin role.
' RefreshView then rebuilds every control from the DOM, and the change handlers write control
' values straight back into the role selected in lstRoles. mblnDrivers is the shared switch that
' makes those handlers ignore the events raised while RefreshView fills controls. Roles are
' appended with the next id or removed from the end; Cancel closes without saving.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmRolesEdit
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Whole roles document; every edit mutates this DOM, and only cmdOK_Click persists it to the
	''' path LoadAppRoles read from.
	''' </summary>
	Private mobjRolesDom As New MSXML2.DOMDocument60
	''' <summary>
	''' Set by AddANewRole and by a type change, and reset to False at the end of LoadAppRoles.
	''' </summary>
	Private mblnAnyChange As Boolean
	Private mintRoleIndex As Short 'index of role that is selected in ListBox
	Private mintSectIndex As Short 'index of correspondig section
	''' <summary>
	''' When False, the control event handlers exit at once. RefreshView saves it, clears it while
	''' filling controls, then restores it, so LoadAppRoles keeps it False until its first refresh
	''' is done.
	''' </summary>
	Private mblnDrivers As Boolean
	
	Private Sub cmbRoleType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbRoleType.SelectedIndexChanged
		If mblnDrivers = False Then Exit Sub
		
		' Indexes follow the order of the items added in frmRolesEdit_Load and the reverse mapping
		' in RefreshView; an index of -1 or any other value stores "common".
		Select Case cmbRoleType.SelectedIndex
			Case 0
				ActualRoleElm.setAttribute("type", "admin")
			Case 1
				ActualRoleElm.setAttribute("type", "common")
			Case 2
				ActualRoleElm.setAttribute("type", "remote")
			Case Else
				ActualRoleElm.setAttribute("type", "common")
		End Select
		mblnAnyChange = True
	End Sub
	''' <summary>
	''' Prompts for "name:level" and returns "" when the name is empty or the dialog is cancelled.
	''' Otherwise it returns the name passed through ConvertToQName, a colon, and the level; "Sales"
	''' gives "Sales:". A level must be an integer from 1 to 999 written exactly as CStr writes it,
	''' so "Sales:5" passes while "Sales:05" or "Sales:" re-prompts.
	''' </summary>
	Private Function EditSectionName(Optional ByRef strInit As String = "") As String
		Dim strSS() As String
		Dim strX As String
		Dim intL As Short
		
		EditSectionName = ""
		If strInit = "" Then strInit = rpLang("frmRolesEdit", 1, 1, 1, False, "", False)
		strX = InputBox(rpLang("frmRolesEdit", 1, 2, 1, False, "", False), rpLang("frmRolesEdit", 1, 2, 2, False, "", False), strInit)
		' The appended colon guarantees at least two pieces, so strSS(1) exists even without a
		' colon ("Sales" gives "Sales" and ""); any pieces after the second are dropped.
		strSS = Split(strX & ":", ":")
		strSS(0) = Trim(strSS(0))
		strSS(1) = Trim(strSS(1))
		
		If strSS(0) = "" Then Exit Function
		
		' Checked only when a colon was typed. An empty level never equals CStr of a number, so
		' "Sales:" is rejected.
		If InStr(1, strX, ":") > 0 Then
			intL = rpU.ConvertToInt(strSS(1))
			If intL <= 0 Or Not (CStr(intL) = strSS(1)) Or intL > 999 Then
				MsgBox(rpLang("frmRolesEdit", 1, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
				' Re-prompts with the rejected text as the default and returns whatever that
				' nested call returns.
				EditSectionName = EditSectionName(strX)
				Exit Function
			End If
		End If
		strSS(0) = rpU.ConvertToQName(strSS(0), False, False, False, False, 0, False)
		
		EditSectionName = strSS(0) & ":" & strSS(1)
	End Function
	
	Private Sub cmdAddRole_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddRole.Click
		
		AddANewRole()
		
		RefreshView(True)
	End Sub
	
	Private Sub cmdAddSection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddSection.Click
		Dim X As String
		Dim elmX As MSXML2.IXMLDOMElement
		
		' Asks for the name before checking for a selected role, so input is discarded when no
		' role is selected.
		X = EditSectionName("nove_oddeleni")
		If X = "" Then Exit Sub
		
		If ActualRoleElm Is Nothing Then Exit Sub
		
		elmX = (rpU.InsertElm((ActualRoleElm.selectSingleNode("sections")), "section", False, Nothing, "", False))
		
		' The level attribute is written only when a level was given; the element text gets the
		' part before the colon.
		If rpU.SubstrAfter(X, ":") <> "" Then elmX.setAttribute("level", rpU.SubstrAfter(X, ":"))
		elmX.text = rpU.SubstrBefore(X, ":")
		
		' No argument, so the currently selected role stays selected.
		RefreshView()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		CloseWin()
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim strX As String
		
		With rpSettings
			rpU.MakeFolderWay(.AppSettings.BasicReplicFoldersAppSyst & "\" & .System_Renamed.SfAppData, True, False)
			
			' The code treats an empty return as success; any other text is shown and the form
			' stays open with edits intact.
			strX = rpU.SaveDOM(mobjRolesDom, .AppSettings.BasicReplicFoldersAppSyst & "\" & .System_Renamed.SfAppData & "\" & .System_Renamed.FlSystemExistRoles, False)
		End With
		
		If strX <> "" Then
			MsgBox(rpLang("frmRolesEdit", 1, 4, 1, False, "", False) & strX, MsgBoxStyle.OkOnly, rpData.Caption)
		Else
			CloseWin()
		End If
	End Sub
	Private Sub CloseWin()
		Close()
	End Sub
	
	''' <summary>
	''' At least one role always remains. The root's last child is removed whatever role is
	''' selected, and highest-role-id becomes the new count (3 roles leave "2"). This matches
	''' AddANewRole, which numbers new ids as count + 1.
	''' </summary>
	Private Sub cmdRemoveRole_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoveRole.Click
		If RolesCount < 2 Then
			MsgBox(rpLang("frmRolesEdit", 1, 5, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		
		mobjRolesDom.documentElement.removeChild(mobjRolesDom.documentElement.lastChild)
		mobjRolesDom.documentElement.setAttribute("highest-role-id", CStr(RolesCount))
		' Selects the new last role.
		RefreshView(True)
	End Sub
	
	Private Sub cmdRemoveSection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoveSection.Click
		' The list index is used directly as the section node index; RefreshView fills lstSections
		' in the same order as sections/section.
		If (lstSections.SelectedIndex < 0) Or (lstSections.SelectedIndex >= RoleSectinosCount) Then
			MsgBox(rpLang("frmRolesEdit", 1, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		
		ActualRoleElm.selectSingleNode("sections").removeChild(ActualRoleElm.selectNodes("sections/section")(lstSections.SelectedIndex))
		
		RefreshView(False)
	End Sub
	
	Private Sub cmdRename_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRename.Click
		Dim elmX As MSXML2.IXMLDOMElement
		Dim strX As String
		If (lstSections.SelectedIndex < 0) Or (lstSections.SelectedIndex >= RoleSectinosCount) Then
			MsgBox(rpLang("frmRolesEdit", 1, 7, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		
		elmX = ActualRoleElm.selectNodes("sections/section")(lstSections.SelectedIndex)
		If elmX Is Nothing Then Exit Sub
		
		' The initial text is "name: level", or just the name when there is no level;
		' EditSectionName trims the space after the colon.
		strX = EditSectionName(elmX.text & IIf(rpU.GetAttribute(elmX, "level") = "", "", ": ") & rpU.GetAttribute(elmX, "level"))
		If strX = "" Then Exit Sub
		
		elmX.text = rpU.SubstrBefore(strX, ":")
		elmX.setAttribute("level", rpU.SubstrAfter(strX, ":"))
		
		' The level attribute is set and then dropped when empty, so a renamed section never keeps
		' an empty level attribute.
		If rpU.SubstrAfter(strX, ":") = "" Then elmX.removeAttribute("level")
		RefreshView(False)
	End Sub
	
	Private Sub frmRolesEdit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		Me.ToolTip1.SetToolTip(txtRoleDescr, rpLang("frmRolesEdit", 51, 1, 1, False, "", False))
		cmdRemoveRole.Text = rpLang("frmRolesEdit", 51, 2, 1, False, "", False)
		cmdAddRole.Text = rpLang("frmRolesEdit", 51, 3, 1, False, "", False)
		cmdRemoveSection.Text = rpLang("frmRolesEdit", 51, 4, 1, False, "", False)
		cmdRename.Text = rpLang("frmRolesEdit", 51, 5, 1, False, "", False)
		cmdAddSection.Text = rpLang("frmRolesEdit", 51, 6, 1, False, "", False)
		cmdCancel.Text = rpLang("frmRolesEdit", 51, 7, 1, False, "", False)
		cmdOK.Text = rpLang("frmRolesEdit", 51, 8, 1, False, "", False)
		lblRoleCoef.Text = rpLang("frmRolesEdit", 51, 9, 1, False, "", False)
		Me.ToolTip1.SetToolTip(lblRoleCoef, rpLang("frmRolesEdit", 51, 9, 2, False, "", False))
		' Item order must stay admin, common, remote, matching the index mappings in
		' cmbRoleType_SelectedIndexChanged and RefreshView.
		cmbRoleType.Items.AddRange(New Object(){rpLang("frmRolesEdit", 51, 11, 1, False, "", False), rpLang("frmRolesEdit", 51, 11, 2, False, "", False), rpLang("frmRolesEdit", 51, 11, 3, False, "", False)})
		lblLevelsInfo.Text = rpLang("frmRolesEdit", 51, 12, 1, False, "", False)
		Label7.Text = rpLang("frmRolesEdit", 51, 13, 1, False, "", False)
		Label6.Text = rpLang("frmRolesEdit", 51, 14, 1, False, "", False)
		Label5.Text = rpLang("frmRolesEdit", 51, 15, 1, False, "", False)
		Label4.Text = rpLang("frmRolesEdit", 51, 16, 1, False, "", False)
		Label3.Text = rpLang("frmRolesEdit", 51, 17, 1, False, "", False)
		Label2.Text = rpLang("frmRolesEdit", 51, 18, 1, False, "", False)
		Label1.Text = rpLang("frmRolesEdit", 51, 19, 1, False, "", False)
		Me.Text = rpLang("frmRolesEdit", 51, 20, 1, False, "", False)
		lblRoleLabel.Text = rpLang("frmRolesEdit", 51, 21, 1, False, "", False)
		Me.ToolTip1.SetToolTip(txtRoleLabel, rpLang("frmRolesEdit", 51, 21, 2, False, "", False))
		
		LoadAppRoles()
	End Sub
	''' <summary>
	''' On a load failure it shows the parser's reason and asks. Yes replaces the DOM with an empty
	''' Roles root plus one admin role; No closes the form. After that, the first role is selected,
	''' the change flag is cleared and the handlers are enabled.
	''' </summary>
	Private Sub LoadAppRoles()
		Dim strM() As String
		mblnDrivers = False
		With rpSettings
			If Not mobjRolesDom.load(.AppSettings.BasicReplicFoldersAppSyst & "\" & .System_Renamed.SfAppData & "\" & .System_Renamed.FlSystemExistRoles) Then
				ReDim strM(4)
				strM(0) = rpLang("frmRolesEdit", 1, 8, 1, False, "", False)
				strM(1) = vbNewLine
				strM(2) = mobjRolesDom.parseError.reason
				strM(3) = vbNewLine & vbNewLine
				strM(4) = rpLang("frmRolesEdit", 1, 8, 2, False, "", False)
				If MsgBox(strM(0) & strM(1) & strM(2) & strM(3) & strM(4), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
					mobjRolesDom.loadXML("<?xml version='1.0' encoding='utf-8'?><Roles highest-role-id='1' replicator-version='" & rpData.Version & "'/>")
					AddANewRole()
				Else
					Me.Close()
					Exit Sub
				End If
			End If
		End With
		mintRoleIndex = 0
		RefreshView()
		mblnAnyChange = False
		mblnDrivers = True
	End Sub
	''' <summary>
	''' The new id is the current role count + 1. With 2 roles, it creates id 3, type common and
	''' secrecy-lev 1, and sets highest-role-id to "3". The first role (id 1) is admin with
	''' secrecy-lev 100. The creation flags start "false", adding is "true", and an empty sections
	''' child is ready for cmdAddSection_Click.
	''' </summary>
	Private Sub AddANewRole()
		Dim elmX As MSXML2.IXMLDOMElement
		Dim NewId As Integer
		
		NewId = mobjRolesDom.selectNodes("/Roles/role").length + 1
		elmX = (rpU.InsertElm(mobjRolesDom.documentElement, "role", False, Nothing, "", False))
		elmX.setAttribute("type", IIf(NewId = 1, "admin", "common"))
		elmX.setAttribute("folder-created", "false")
		elmX.setAttribute("files-created", "false")
		elmX.setAttribute("files-copied", "false")
		elmX.setAttribute("adding", "true")
		rpU.InsertElm(elmX, "id", False, Nothing, "", False).text = CStr(NewId)
		rpU.InsertElm(elmX, "secrecy-lev", False, Nothing, "", False).text = IIf(NewId = 1, "100", "1")
		rpU.InsertElm(elmX, "sections", False, Nothing, "", False)
		mobjRolesDom.documentElement.setAttribute("highest-role-id", CStr(NewId))
		mblnAnyChange = True
	End Sub
	
	''' <summary>
	''' Rebuilds both lists and all detail fields from the DOM with the handlers disabled.
	''' blnSelectLastR moves the selection to the last role.
	''' </summary>
	Private Sub RefreshView(Optional ByRef blnSelectLastR As Boolean = False)
		Dim lstX As MSXML2.IXMLDOMNodeList
		Dim elmX As MSXML2.IXMLDOMElement
		Dim blnSDriv As Boolean
		
		blnSDriv = mblnDrivers
		mblnDrivers = False
		lstRoles.Items.Clear()
		lstX = mobjRolesDom.selectNodes("/Roles/role")
		For	Each elmX In lstX
			' Shows "R" plus the id padded to seven digits (id 12 gives "R0000012"); longer ids
			' keep only their last seven characters.
			lstRoles.Items.Add("R" & VB.Right("0000000" & rpU.GetChildNdText(elmX, "id"), 7))
		Next elmX
		If blnSelectLastR = True Then mintRoleIndex = CShort(lstX.length - 1)
		' Clamps to the last role; 3 roles and index 5 give 2. With no roles the index becomes -1
		' and the detail fields are left as they were.
		If mintRoleIndex >= lstX.length Then mintRoleIndex = CShort(lstX.length - 1)
		
		' The SelectedIndexChanged raised here is ignored because mblnDrivers is False.
		lstRoles.SelectedIndex = mintRoleIndex
		If mintRoleIndex >= 0 Then
			elmX = lstX.Item(mintRoleIndex)
			Select Case rpU.GetAttribute(elmX, "type")
				Case "admin" : cmbRoleType.SelectedIndex = 0
				Case "common" : cmbRoleType.SelectedIndex = 1
				Case "remote" : cmbRoleType.SelectedIndex = 2
				Case Else : cmbRoleType.SelectedIndex = -1
			End Select
			
			' These Text assignments raise TextChanged, which the handlers ignore for the same
			' reason.
			txtRoleId.Text = rpU.GetChildNdText(elmX, "id")
			txtRoleCoef.Text = rpU.GetAttribute(elmX, "lic-coef")
			txtSecrecyLev.Text = rpU.GetChildNdText(elmX, "secrecy-lev")
			txtRoleLabel.Text = rpU.GetAttribute(elmX, "label")
			txtRoleDescr.Text = rpU.GetAttribute(elmX, "descr")
			lstSections.Items.Clear()
			lstSectionLevels.Items.Clear()
			
			lstX = elmX.selectNodes("sections/section")
			For	Each elmX In lstX
				lstSections.Items.Add(elmX.text)
				lstSectionLevels.Items.Add("  " & rpU.GetAttribute(elmX, "level"))
			Next elmX
			
			' Keeps the section selection in range; a role without sections gives -1.
			If mintSectIndex >= lstX.length Then mintSectIndex = CShort(lstX.length - 1)
			lstSections.SelectedIndex = mintSectIndex
		End If
		' Restored rather than forced True, so a refresh during loading does not enable the
		' handlers early.
		mblnDrivers = blnSDriv
	End Sub
	
	Private Sub lstRoles_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRoles.SelectedIndexChanged
		If mblnDrivers = False Then Exit Sub
		
		' Refreshes only on a real change of role, which also stops a loop with the SelectedIndex
		' set inside RefreshView.
		If lstRoles.SelectedIndex <> mintRoleIndex Then
			mintRoleIndex = CShort(lstRoles.SelectedIndex)
			
			RefreshView()
		End If
	End Sub
	
	Private ReadOnly Property RolesCount() As Short
		Get
			RolesCount = CShort(mobjRolesDom.selectNodes("/Roles/role").length)
		End Get
	End Property
	
	Private ReadOnly Property RoleSectinosCount() As Short
		Get
			' With no selected role the property is never assigned and returns 0.
			If ActualRoleElm Is Nothing Then
			Else
				RoleSectinosCount = CShort(ActualRoleElm.selectNodes("sections/section").length)
			End If
		End Get
	End Property
	
	Private ReadOnly Property ActualRoleElm() As MSXML2.IXMLDOMElement
        Get
            ActualRoleElm = Nothing
            ' Maps the list position to the role node at the same position; this relies on
            ' lstRoles listing /Roles/role in document order. Out-of-range or -1 gives Nothing.
            If (lstRoles.SelectedIndex < RolesCount) And (lstRoles.SelectedIndex >= 0) Then ActualRoleElm = mobjRolesDom.selectNodes("/Roles/role").Item(lstRoles.SelectedIndex)
        End Get
	End Property
	
	Private Sub lstSections_MouseDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSections.MouseDown
		' lstSections and lstSectionLevels are parallel columns, name and level per row. Each
		' handler here copies the selection to the other list, and the mirrored handler assigns
		' the same index back.
		lstSectionLevels.SelectedIndex = lstSections.SelectedIndex
	End Sub
	
	Private Sub lstSections_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstSections.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		lstSectionLevels.SelectedIndex = lstSections.SelectedIndex
	End Sub
	
	Private Sub lstSections_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstSections.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		lstSectionLevels.SelectedIndex = lstSections.SelectedIndex
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub lstSections_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSections.SelectedIndexChanged
		lstSectionLevels.SelectedIndex = lstSections.SelectedIndex
	End Sub
	
	Private Sub lstSectionLevels_MouseDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSectionLevels.MouseDown
		lstSections.SelectedIndex = lstSectionLevels.SelectedIndex
	End Sub
	
	Private Sub lstSectionLevels_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstSectionLevels.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		lstSections.SelectedIndex = lstSectionLevels.SelectedIndex
	End Sub
	
	Private Sub lstSectionLevels_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstSectionLevels.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		lstSections.SelectedIndex = lstSectionLevels.SelectedIndex
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub lstSectionLevels_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSectionLevels.SelectedIndexChanged
		lstSections.SelectedIndex = lstSectionLevels.SelectedIndex
	End Sub
	Private Sub txtRoleLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRoleLabel.TextChanged
        If mblnDrivers = False Then Exit Sub
        ' Runs on every keystroke, so the label attribute always matches the text box.
        rpU.SetAttribute(ActualRoleElm, "label", txtRoleLabel.Text, "")
	End Sub
	
	Private Sub txtRoleDescr_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRoleDescr.TextChanged
        If mblnDrivers = False Then Exit Sub
        rpU.SetAttribute(ActualRoleElm, "descr", txtRoleDescr.Text, "")
	End Sub
	
	Private Sub txtSecrecyLev_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSecrecyLev.TextChanged
		Dim intX As Short
		
		If mblnDrivers = False Then Exit Sub
		intX = rpU.ConvertToInt(txtSecrecyLev.Text)
		' secrecy-lev changes only when the converted value is positive; otherwise the previous
		' value stays in the DOM.
		If intX > 0 Then rpU.SetChildNdText(ActualRoleElm, "secrecy-lev", CStr(intX))
	End Sub
	
	Private Sub txtRoleCoef_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRoleCoef.TextChanged
        If mblnDrivers = False Or ActualRoleElm Is Nothing Then Exit Sub
        ' Clearing the box removes lic-coef entirely rather than storing an empty value.
        If Trim(txtRoleCoef.Text) = "" Then
            rpU.SetAttribute(ActualRoleElm, "lic-coef", "", "")
            ActualRoleElm.removeAttribute("lic-coef")
        Else
            Dim intX As Short = rpU.ConvertToInt(txtRoleCoef.Text)
            ' Clamps to 0..100; "250" stores 100 and the box is rewritten to show "100".
            If intX < 0 Then intX = 0
            If intX > 100 Then intX = 100
            rpU.SetAttribute(ActualRoleElm, "lic-coef", CStr(intX), "")
            ' Turning the handlers off keeps the Text assignment from re-entering this handler.
            ' Setting True afterwards is right because the handler only gets this far when it was
            ' already True.
            mblnDrivers = False
            txtRoleCoef.Text = CStr(intX)
            mblnDrivers = True
        End If
    End Sub
End Class
