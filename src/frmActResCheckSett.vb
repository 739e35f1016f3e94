' Provides a dialog for editing the result-check child elements of one template step XML element,
' limited to those whose "on" attribute equals OnType. The list box shows the numbers 1..n, and
' position i maps to the i-th matching child in document order. Selecting an entry loads its type,
' xpath and title into the controls. Edits, adds, moves and removals write straight into the DOM,
' with no separate save. Callers must set TmprStepElm and OnType before the form loads, because
' Load reads the step element's children at once.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Friend Class frmActResCheckSett
	Inherits System.Windows.Forms.Form
	
	Private mobjTmprStpElm As MSXML2.IXMLDOMElement 'template step parent element
	Private mobjResChkElm As MSXML2.IXMLDOMElement 'selected result check element
	''' <summary>
	''' When False, every click and change handler returns early. RefreshView clears it while it
	''' fills controls and sets it at the end, so filling controls in code never writes back to the
	''' DOM or re-enters RefreshView. It starts False, so nothing responds until Load's RefreshView
	''' has run.
	''' </summary>
	Private mblnUseDrivers As Boolean
	Private mstrOn As String
	
	Public Property TmprStepElm() As MSXML2.IXMLDOMElement
		Get
			TmprStepElm = mobjTmprStpElm
		End Get
		Set(ByVal Value As MSXML2.IXMLDOMElement)
			mobjTmprStpElm = Value
		End Set
	End Property
	
	Public Property OnType() As String
		Get
			OnType = mstrOn
		End Get
		Set(ByVal Value As String)
			mstrOn = Value
		End Set
	End Property
	
	Private ReadOnly Property ResultCheckNodes() As MSXML2.IXMLDOMNodeList
		Get
			' The node list is rebuilt on every access, so it always reflects the current DOM
			' order, including right after a move or removal.
			ResultCheckNodes = mobjTmprStpElm.selectNodes("result-check[@on='" & mstrOn & "']")
		End Get
	End Property
	
	Private ReadOnly Property SelectedElm() As MSXML2.IXMLDOMElement
		Get
			Dim objSlcetdNode As MSXML2.IXMLDOMElement
			Dim blnAlert As Boolean
			
			objSlcetdNode = Nothing
			' Called without an alert, so no message is shown, and the result stays Nothing when
			' there is no valid selection.
			If IsSelected(blnAlert) Then
				
				objSlcetdNode = ResultCheckNodes.Item(lstQueryIndex.SelectedIndex)
			End If
			
			SelectedElm = objSlcetdNode
			
		End Get
	End Property
	
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		Dim objNewResChkElm As MSXML2.IXMLDOMElement
		
		If Not mblnUseDrivers Then Exit Sub
		
		objNewResChkElm = rpU.InsertElm(mobjTmprStpElm, "result-check")
		objNewResChkElm.setAttribute("on", mstrOn)
		' A new check starts as info-count with an empty xpath and title.
		objNewResChkElm.setAttribute("type", "info-count")
		objNewResChkElm.setAttribute("xpath", "")
		objNewResChkElm.setAttribute("title", "")
		
		RefreshQueryList()
		' The list was rebuilt with drivers off, but drivers are back on here. Setting the index
		' therefore raises SelectedIndexChanged, which runs RefreshView and shows the new element.
		' For example, with 2 checks before, the index becomes 2.
		lstQueryIndex.SelectedIndex = ResultCheckNodes.length - 1
	End Sub
	
	Private Sub cmdMoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveDown.Click
		If Not mblnUseDrivers Then Exit Sub
		
		If Not IsSelected(True) Then Exit Sub
		If lstQueryIndex.SelectedIndex >= lstQueryIndex.Items.Count - 1 Then Exit Sub
		
		' insertBefore puts the node ahead of its reference node, so moving down one place means
		' inserting before the node two below. With order 0,1,2,3 and item 1 selected, inserting
		' before node 3 gives 0,2,1,3. When the selected item is second to last there is no such
		' node, so it is appended after all of the step's children.
		If lstQueryIndex.SelectedIndex = lstQueryIndex.Items.Count - 2 Then
			mobjTmprStpElm.appendChild(SelectedElm) 'lomy jako naposled
		Else
			mobjTmprStpElm.insertBefore(SelectedElm, ResultCheckNodes.Item(lstQueryIndex.SelectedIndex + 2)) 'vkládáme před element ALE o 2 pozice dole
		End If
		
		' Drivers go off so the index change below does not start its own RefreshView. RefreshView
		' then redraws once and turns drivers back on.
		mblnUseDrivers = False
		lstQueryIndex.SelectedIndex = lstQueryIndex.SelectedIndex + 1
		RefreshView()
		
	End Sub
	
	Private Sub cmdMoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveUp.Click
		If Not mblnUseDrivers Then Exit Sub
		
		If Not IsSelected(True) Then Exit Sub
		If lstQueryIndex.SelectedIndex <= 0 Then Exit Sub
		
		' Inserting before the node one above swaps the two items. With 0,1,2,3 and item 2
		' selected, the order becomes 0,2,1,3.
		mobjTmprStpElm.insertBefore(SelectedElm, ResultCheckNodes.Item(lstQueryIndex.SelectedIndex - 1)) 'vkládáme před element
		mblnUseDrivers = False
		lstQueryIndex.SelectedIndex = lstQueryIndex.SelectedIndex - 1
		RefreshView()
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Hide()
	End Sub
	
	Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
		Dim intSlctdPsn As Short
		
		If Not mblnUseDrivers Then Exit Sub
		If Not IsSelected(True) Then Exit Sub
		
		intSlctdPsn = lstQueryIndex.SelectedIndex
		mobjTmprStpElm.removeChild(ResultCheckNodes.Item(lstQueryIndex.SelectedIndex))
		If intSlctdPsn >= ResultCheckNodes.length Then intSlctdPsn = ResultCheckNodes.length - 1
		
		RefreshQueryList()
		' RefreshQueryList keeps the old index but clamps it to the new last item. Removing item 2
		' of 3 leaves item 1 selected, and emptying the list leaves -1.
		RefreshView()
	End Sub
	
	Private Sub optErrorCount_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optErrorCount.CheckedChanged
		' CheckedChanged fires for both the button being cleared and the one being set, so only
		' the newly checked button writes the type.
		If eventSender.Checked Then
			If Not mblnUseDrivers Then Exit Sub
			
			SetSelElmAttr("type", "error-count")
		End If
	End Sub
	
	Private Sub optErrorText_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optErrorText.CheckedChanged
		If eventSender.Checked Then
			If Not mblnUseDrivers Then Exit Sub
			
			SetSelElmAttr("type", "error-text")
			
		End If
	End Sub
	
	Private Sub optInfoCount_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optInfoCount.CheckedChanged
		If eventSender.Checked Then
			If Not mblnUseDrivers Then Exit Sub
			
			SetSelElmAttr("type", "info-count")
			
		End If
	End Sub
	
	Private Sub optInfoText_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optInfoText.CheckedChanged
		If eventSender.Checked Then
			If Not mblnUseDrivers Then Exit Sub
			
			SetSelElmAttr("type", "info-text")
			
		End If
	End Sub
	
	Private Sub txtXPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXPath.TextChanged
		If mblnUseDrivers Then
			' Every keystroke writes the attribute at once.
			SetSelElmAttr("xpath", txtXPath.Text)
		End If
	End Sub
	
	Private Sub txtTitle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTitle.TextChanged
		If mblnUseDrivers Then
			
			SetSelElmAttr("title", txtTitle.Text)
			
		End If
	End Sub
	
	Private Sub lstQueryIndex_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstQueryIndex.SelectedIndexChanged
		If mblnUseDrivers Then
			
			RefreshView()
			
		End If
	End Sub
	
	''' <summary>
	''' Returns True only when matching nodes exist, the list has a selection and the list holds no
	''' more items than there are nodes. The last test fails when the list is stale, for example
	''' after a removal and before it is rebuilt. Messages appear only when blnAlert is True.
	''' </summary>
	Private Function IsSelected(Optional ByRef blnAlert As Boolean = False) As Boolean
		
		'jestli je seznam prázdný vypadneme a oznámíme to
		If ResultCheckNodes.length = 0 Then
			If blnAlert Then MsgBox(rpLang("frmActResCheckSett", 1, 1), MsgBoxStyle.OkOnly, rpData.Caption)
		Else
			'jestli není nic zvoleno pokusíme se opravit
			If lstQueryIndex.SelectedIndex = -1 Or lstQueryIndex.Items.Count > ResultCheckNodes.length Then
				If blnAlert Then MsgBox(rpLang("frmActResCheckSett", 1, 2), MsgBoxStyle.OkOnly, rpData.Caption)
			Else
				IsSelected = True
			End If
		End If
		
		
	End Function
	
	''' <summary>
	''' Returns an empty string when nothing is selected.
	''' </summary>
	Private Function GetSelElmAttr(ByRef strAttrName As String) As String
		Dim blnSlctdElm As Boolean
		
		GetSelElmAttr = ""
		If IsSelected(blnSlctdElm) Then
			GetSelElmAttr = rpU.GetAttribute(SelectedElm, strAttrName)
		End If
		
	End Function
	
	Private Sub SetSelElmAttr(ByRef strAttrName As String, ByRef strValue As String)
		Dim blnSlctdElm As Boolean
		
		If IsSelected(blnSlctdElm) Then
			
			rpU.SetAttribute(SelectedElm, strAttrName, strValue)
			
		End If
	End Sub
	
	Private Sub EnableControls()
		
		If lstQueryIndex.SelectedIndex = -1 Then
			
			frmUseLike.Enabled = False
			optErrorCount.Enabled = False
			optErrorText.Enabled = False
			optInfoCount.Enabled = False
			optInfoText.Enabled = False
			lblXPath.Enabled = False
			txtXPath.Enabled = False
			lblTitle.Enabled = False
			txtTitle.Enabled = False
			
		Else
			
			frmUseLike.Enabled = True
			optErrorCount.Enabled = True
			optErrorText.Enabled = True
			optInfoCount.Enabled = True
			optInfoText.Enabled = True
			lblXPath.Enabled = True
			txtXPath.Enabled = True
			lblTitle.Enabled = True
			txtTitle.Enabled = True
			
		End If
		
	End Sub
	
	''' <summary>
	''' Drivers are switched off so that clearing, adding and re-selecting do not call RefreshView,
	''' which itself calls this method. The previous flag is then restored. If the old index is past
	''' the end it is clamped: index 3 with 2 nodes becomes 1.
	''' </summary>
	Private Sub RefreshQueryList()
		Dim intSlctId As Short
		Dim blnUsDrvs As Boolean
		Dim intRsltChkNo As Short
		Dim intCntr As Short
		
		intSlctId = lstQueryIndex.SelectedIndex
		blnUsDrvs = mblnUseDrivers
		mblnUseDrivers = False
		
		lstQueryIndex.Items.Clear()
		intRsltChkNo = ResultCheckNodes.length
		For intCntr = 1 To intRsltChkNo
			lstQueryIndex.Items.Add(CStr(intCntr))
		Next 
		If intSlctId >= ResultCheckNodes.length Then intSlctId = ResultCheckNodes.length - 1
		lstQueryIndex.SelectedIndex = intSlctId
		
		mblnUseDrivers = blnUsDrvs
	End Sub
	
	Private Sub RefreshView()
		
		mblnUseDrivers = False 'jestli se ukazují, aktualizují se
		
		' The caption depends only on whether OnType is "input". Any other value gets the second
		' caption.
		If mstrOn = "input" Then
			Me.Text = rpLang("frmActResCheckSett", 1, 3)
		Else
			Me.Text = rpLang("frmActResCheckSett", 1, 4)
		End If
		
		If IsSelected Then
			Dim strSltAttr As String
			strSltAttr = GetSelElmAttr("type")
			' An unknown type value leaves the option buttons as they were.
			If strSltAttr = "info-count" Then
				optInfoCount.Checked = True
			ElseIf strSltAttr = "error-count" Then 
				optErrorCount.Checked = True
			ElseIf strSltAttr = "info-text" Then 
				optInfoText.Checked = True
			ElseIf strSltAttr = "error-text" Then 
				optErrorText.Checked = True
			End If
			
			
			txtXPath.Text = GetSelElmAttr("xpath")
			txtTitle.Text = GetSelElmAttr("title")
		Else
			' With no selection, the controls fall back to the same defaults cmdAdd gives a new
			' check.
			optInfoCount.Checked = True 'Nastavíme to na teno, co bude nejvhodnější
			txtXPath.Text = ""
			txtTitle.Text = ""
		End If
		
		' The list is rebuilt after the fields are filled, then the controls are enabled or
		' disabled by selection. Drivers go on only after all of this, so none of these steps
		' write back to the DOM.
		RefreshQueryList()
		EnableControls()
		
		mblnUseDrivers = True
		
	End Sub
	
	Private Sub frmActResCheckSett_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		
		
		'------------------------------
		'lokalizace
		'1 - tlacitka
		cmdRemove.Text = rpLang("frmActResCheckSett", 51, 1)
		cmdAdd.Text = rpLang("frmActResCheckSett", 51, 2)
		cmdClose.Text = rpLang("frmActResCheckSett", 51, 3)
		'2 - popisky
		frmUseLike.Text = rpLang("frmActResCheckSett", 51, 4)
		optErrorText.Text = rpLang("frmActResCheckSett", 51, 5)
		optInfoText.Text = rpLang("frmActResCheckSett", 51, 6)
		optErrorCount.Text = rpLang("frmActResCheckSett", 51, 7)
		optInfoCount.Text = rpLang("frmActResCheckSett", 51, 8)
		lblTitle.Text = rpLang("frmActResCheckSett", 51, 9)
		lblXPath.Text = rpLang("frmActResCheckSett", 51, 10)
		Label1.Text = rpLang("frmActResCheckSett", 51, 11)
		'3 - hlavni okno
		Me.Text = rpLang("frmActResCheckSett", 51, 12)
		
		'------------------------------
		
		
		RefreshView()
		' RefreshView has left drivers on, so selecting the first entry raises
		' SelectedIndexChanged, which redraws the view with that check's values.
		If ResultCheckNodes.length > 0 Then lstQueryIndex.SelectedIndex = 0
		
	End Sub
End Class
