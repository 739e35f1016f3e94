' Maintains a list of named XSLT templates held in a CdatXML document loaded under the key
' "temps-custom-cols", and lets the user add, edit, reorder, remove and save them, or merge them
' into a server stylesheet. ReadTemsList loads the document when needed and rebuilds the list box
' from its named top-level templates. Each editing command changes the DOM directly, sets
' mblnChange, rebuilds the list and reselects an entry by name. Every list entry starts with the
' template name followed by a space, so every lookup takes the text before the first space.
' CloseIt hides the form and discards the document. FormClosing lets a real close through only
' after CloseIt has set mblnKeepClosing.
Option Compare Text
Imports System.ComponentModel
Imports System.Xml
Imports System.Windows.Forms

Friend Class frmCustomColTemps
	''' <summary>
	''' Guard flag that is False while the list is rebuilt and until Load has filled it the first
	''' time; cmdRemove does nothing while it is False.
	''' </summary>
	Private mblnDrivs As Boolean = False
	''' <summary>
	''' Template document shared by every handler; it is replaced with an empty instance whenever
	''' the form is closed or hidden.
	''' </summary>
	Private mobjTemps As New CdatXML
	''' <summary>
	''' Marks unsaved edits. Each edit command sets it; it is cleared by a successful save or by
	''' closing.
	''' </summary>
	Private mblnChange As Boolean = False
	''' <summary>
	''' Set by CloseIt so that FormClosing does not cancel the close.
	''' </summary>
	Private mblnKeepClosing As Boolean = False

	Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
		' A failed save leaves the form open, so no edits are lost. With no changes, the form
		' closes without saving.
		If mblnChange = True Then If SaveCustomTemps() = False Then Exit Sub
		CloseIt(True)
	End Sub
	Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
		CloseIt()
	End Sub
	Private Sub CloseIt(Optional blnSkipChageCheck As Boolean = False)
		If blnSkipChageCheck = False Then
			If mblnChange = True Then
				Dim strUDLGName As String = "frmCustomColTemps"
				' Asks for confirmation before discarding unsaved changes; anything but OK keeps
				' the form open.
				If MsgBox(rpLang(strUDLGName, 1, 1, 1, False, "", False), MsgBoxStyle.OkCancel, rpData.Caption) <> MsgBoxResult.Ok Then Exit Sub
			End If
		End If
		mblnKeepClosing = True

		mobjTemps = New CdatXML
		mblnChange = False
		Me.Hide()
	End Sub

	Private Sub frmCustomColTemps_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		If mblnKeepClosing = False Then
			' A close that does not come after CloseIt (for example from the title bar) is
			' cancelled, so the form stays alive and is only hidden.
			e.Cancel = True
			Exit Sub
		End If

		mblnChange = False
		mobjTemps = New CdatXML
		mblnKeepClosing = False
	End Sub
	Private Sub frmCustomColTemps_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		OK_Button.Text = rpLang("frmCustomColTemps", 51, 1, 1, False, "", False)
		cmdClose.Text = rpLang("frmCustomColTemps", 51, 2, 1, False, "", False)
		cmdServerUpdate.Text = rpLang("frmCustomColTemps", 51, 3, 1, False, "", False)
		lblSrvInfo.Text = rpLang("frmCustomColTemps", 51, 4, 1, False, "", False)
		lblSaveInfo.Text = rpLang("frmCustomColTemps", 51, 5, 1, False, "", False)

		' The list is filled before mblnDrivs is enabled, so Remove cannot act on an empty list
		' during load.
		ReadTemsList()
		mblnDrivs = True
	End Sub
	''' <summary>
	''' Selects the first entry whose leading name equals strName; an empty or unmatched name leaves
	''' nothing selected.
	''' </summary>
	Private Sub SelectItemByName(strName As String)
		If strName = "" Then
			lstNames.SelectedIndex = -1
			Exit Sub
		End If
		Dim lngPos As Long
		For lngPos = 0 To lstNames.Items.Count - 1
			' Appending a space lets SubstrBefore find a separator even for an entry with no call
			' suffix, e.g. "colA" becomes "colA " and gives "colA"; Option Compare Text makes the
			' match case-insensitive.
			If rpU.SubstrBefore(lstNames.Items(lngPos) & " ", " ") = strName Then
				lstNames.SelectedIndex = lngPos
				Exit Sub
			End If
		Next
		lstNames.SelectedIndex = -1
	End Sub

	Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
		Dim strName As String
		Dim xelTem As MSXML2.IXMLDOMElement
		xelTem = Nothing
		If EditTempXml(xelTem) = False Then Exit Sub
		mblnChange = True
		' EditTempXml appends a new template at the end of the root, so lastChild is the element
		' just added.
		xelTem = mobjTemps.DocumentElement.lastChild
		strName = rpU.GetAttribute(xelTem, "name")
		ReadTemsList()
		SelectItemByName(strName)
	End Sub
	Private Sub ReadTemsList(Optional blnRemeberSelection As Boolean = False, Optional blnReload As Boolean = False)
		' The selection is read before the list is cleared, because clearing loses it.
		Dim strName As String = SelectedName

		Dim blnCaSav As Boolean = mblnDrivs
		mblnDrivs = False
		lstNames.Items.Clear()
		' Loads from storage only on request or when the current instance is empty; otherwise the
		' in-memory edits are kept.
		If blnReload = True Or mobjTemps.Loaded = False Then
			If mobjTemps.Load("temps-custom-cols", "", "", 0, "", False, False) = False Then
				MsgBox(mobjTemps.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
				Exit Sub
			Else
				' Binds the xsl prefix so that the XPath queries below can match XSLT elements.
				mobjTemps.DOM.setProperty("SelectionNamespaces", "xmlns:xsl='" & rpData.NsXslt & "'")
			End If
		End If
		Dim nleDefTms As MSXML2.IXMLDOMNodeList = mobjTemps.SelectNodes("/xsl:stylesheet/xsl:template[@name[.!='']]")
		Dim xelDefTm As MSXML2.IXMLDOMElement
		Dim nleTcCls As MSXML2.IXMLDOMNodeList
		Dim xelTcCl As MSXML2.IXMLDOMElement
		For Each xelDefTm In nleDefTms
			Dim strCusCol As String = ""
			' Finds call-template elements anywhere inside this template that name another
			' template, leaving out calls to itself.
			nleTcCls = xelDefTm.selectNodes(".//xsl:call-template[@name[.!='' and .!='" & xelDefTm.getAttribute("name") & "']]")
			For Each xelTcCl In nleTcCls
				' Trace: template "a" calling "b" then "c" gives " » b" and then " » b » ; c", so
				' the entry reads "a  ( » b » ; c)".
				strCusCol += " » " & IIf(strCusCol <> "", "; ", "") & xelTcCl.getAttribute("name")
			Next
			lstNames.Items.Add(xelDefTm.getAttribute("name") & IIf(strCusCol <> "", "  (" & strCusCol & ")", ""))
		Next
		mblnDrivs = blnCaSav

		' Without this flag, the rebuilt list is left with no selection.
		If blnRemeberSelection = True Then SelectItemByName(strName)
	End Sub
	Private Sub cmdEdit_Click(sender As Object, e As EventArgs) Handles cmdEdit.Click
		EditTemplate()
	End Sub
	Private Sub EditTemplate(Optional strInit As String = "")
		Dim strName As String = SelectedName
		If strName = "" Then Exit Sub
		' The node is looked up by the leading name of the selected entry.
		Dim xelTem As MSXML2.IXMLDOMElement = mobjTemps.SelectSingleNode("/xsl:stylesheet/xsl:template[@name='" & strName & "']")
		If EditTempXml(xelTem) = False Then Exit Sub
		mblnChange = True
		' The name is read again from the element returned through ByRef, since the edit may have
		' renamed the template.
		Dim strNewName As String = xelTem.getAttribute("name")
		ReadTemsList()
		SelectItemByName(strNewName)
	End Sub
	''' <summary>
	''' Shows the element's XML, or a skeleton template for a new one, in the shared ViewBox dialog.
	''' When the text was changed, it wraps the text in an xsl:stylesheet root, parses it, and puts
	''' the first named template into mobjTemps. It returns False if the text was left unchanged. On
	''' an error it calls itself with blnRec True, which reopens the dialog with the skeleton
	''' instead of the original element.
	''' </summary>
	Private Function EditTempXml(Optional ByRef objTemElm As MSXML2.IXMLDOMElement = Nothing, Optional blnRec As Boolean = False) As Boolean
		Dim xmlTem As New MSXML2.DOMDocument60
		EditTempXml = False

		If blnRec = False And Not objTemElm Is Nothing Then
			rpFrmLdr.ViewBox.TextContent = objTemElm.xml
		Else
			rpFrmLdr.ViewBox.TextContent = "<xsl:template name=""myTemplate"">" & vbCrLf _
				& "  <xsl:param name=""myParam"" select=""''""/>" & vbCrLf _
				& vbCrLf & "</xsl:template>"
		End If
		rpFrmLdr.ViewBox.ShowDialog()
		If rpFrmLdr.ViewBox.Changed = True Then
			With xmlTem
				.setProperty("SelectionNamespaces", "xmlns:xsl='" & rpData.NsXslt & "'")
				.setProperty("SelectionLanguage", "XPath")
				.async = False
				Try
					.loadXML("<?xml version=""1.0"" encoding=""utf-8""?><xsl:stylesheet version=""1.0"" xmlns:xsl=""" & rpData.NsXslt & """>" & rpFrmLdr.ViewBox.TextContent & "</xsl:stylesheet>")
				Catch ex As Exception
					MsgBox(ex.ToString, MsgBoxStyle.OkOnly, rpData.Caption)
					EditTempXml = EditTempXml(objTemElm, True)
					Exit Function
				End Try
				Dim xelTem As MSXML2.IXMLDOMElement = .selectSingleNode("/xsl:stylesheet/xsl:template[@name!='']")
				If xelTem Is Nothing Then
					MsgBox("There is no valid xsl:temlate node. ", MsgBoxStyle.OkOnly, rpData.Caption)
					EditTempXml = EditTempXml(objTemElm, True)
				Else
					If objTemElm Is Nothing Then
						' A Nothing argument means a new template, appended at the end of the
						' root.
						objTemElm = mobjTemps.DocumentElement.appendChild(xelTem)
					Else
						' Inserting before the old element and then removing it keeps the
						' template's position in the list order.
						objTemElm.parentNode.insertBefore(xelTem, objTemElm)
						objTemElm.parentNode.removeChild(objTemElm)
						' ByRef, so the caller now holds the element that is in the document.
						objTemElm = xelTem
					End If
					EditTempXml = True
				End If
			End With
		End If
	End Function
	Private Function SaveCustomTemps() As Boolean
		SaveCustomTemps = False
		' With nothing loaded there is nothing to save, and the result is False.
		If mobjTemps.Loaded = False Then Exit Function

		SaveCustomTemps = mobjTemps.Save("", "", "", 0, "", False)
		' On failure mblnChange stays True, so the close prompt still warns about the changes.
		If SaveCustomTemps = False Then
			MsgBox(mobjTemps.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Function
		End If
		mblnChange = False
	End Function

	Private ReadOnly Property SelectedName() As String
		Get
			Try
				' With no selection, SelectedIndex is -1, the indexer throws, and the Catch
				' returns "".
				SelectedName = lstNames.Items(lstNames.SelectedIndex)
				SelectedName = rpU.SubstrBefore(SelectedName & " ", " ")
			Catch ex As Exception
				SelectedName = ""
			End Try
		End Get
	End Property
	Private ReadOnly Property SelectedNode() As MSXML2.IXMLDOMElement
		Get
			Try
				SelectedNode = mobjTemps.SelectSingleNode("/xsl:stylesheet/xsl:template[@name='" & SelectedName & "']")
			Catch ex As Exception
				SelectedNode = Nothing
			End Try
		End Get
	End Property

	''' <summary>
	''' Name of the entry after the selection, or of the one before it when the last entry is
	''' selected, or "".
	''' </summary>
	Private ReadOnly Property SideItemName() As String
		Get
			Try
				If lstNames.SelectedIndex + 1 < lstNames.Items.Count Then
					SideItemName = lstNames.Items(lstNames.SelectedIndex + 1)
				Else
					If lstNames.SelectedIndex > 0 Then
						SideItemName = lstNames.Items(lstNames.SelectedIndex - 1)
					Else
						SideItemName = ""
					End If
				End If
				SideItemName = rpU.SubstrBefore(SideItemName & " ", " ")
			Catch ex As Exception
				SideItemName = ""
			End Try
		End Get
	End Property
	Private ReadOnly Property NextItemName() As String
		Get
			Try
				If lstNames.SelectedIndex + 1 < lstNames.Items.Count Then
					NextItemName = lstNames.Items(lstNames.SelectedIndex + 1)
				Else
					NextItemName = ""
				End If
				NextItemName = rpU.SubstrBefore(NextItemName & " ", " ")
			Catch ex As Exception
				NextItemName = ""
			End Try
		End Get
	End Property
	Private ReadOnly Property PrevItemName() As String
		Get
			Try
				If lstNames.SelectedIndex > 0 Then
					PrevItemName = lstNames.Items(lstNames.SelectedIndex - 1)
				Else
					PrevItemName = ""
				End If
				PrevItemName = rpU.SubstrBefore(PrevItemName & " ", " ")
			Catch ex As Exception
				PrevItemName = ""
			End Try
		End Get
	End Property

	Private Sub cmdMoveUp_Click(sender As Object, e As EventArgs) Handles cmdMoveUp.Click
		' An empty PrevItemName matches no node because of the @name!='' test, so the first entry
		' cannot move up.
		Dim xelPrev As MSXML2.IXMLDOMElement = mobjTemps.SelectSingleNode("/xsl:stylesheet/xsl:template[@name='" & PrevItemName & "' and @name!='']")

		If SelectedNode Is Nothing Or xelPrev Is Nothing Then Exit Sub
		mobjTemps.DocumentElement.insertBefore(SelectedNode, xelPrev)

		' The list is rebuilt with the selection kept, so the moved template stays selected at its
		' new position.
		ReadTemsList(True)
		mblnChange = True
	End Sub
	Private Sub cmdDown_Click(sender As Object, e As EventArgs) Handles cmdDown.Click
		Dim xelNext As MSXML2.IXMLDOMElement = mobjTemps.SelectSingleNode("/xsl:stylesheet/xsl:template[@name='" & NextItemName & "' and @name!='']")
		If SelectedNode Is Nothing Or xelNext Is Nothing Then Exit Sub

		' Moving the next template in front of the selected one moves the selected template down
		' by one place.
		mobjTemps.DocumentElement.insertBefore(xelNext, SelectedNode)

		ReadTemsList(True)
		mblnChange = True
	End Sub
	Private Sub cmdRemove_Click(sender As Object, e As EventArgs) Handles cmdRemove.Click
		If mblnDrivs = False Then Exit Sub
		' The following name is captured before removal so the selection moves to it; after
		' removing the last entry the name is "" and nothing is selected.
		Dim strCured As String = NextItemName
		Dim xelNew As MSXML2.IXMLDOMElement = mobjTemps.SelectSingleNode("/xsl:stylesheet/xsl:template[@name='" & SelectedName & "']")
		If xelNew Is Nothing Then Exit Sub

		xelNew.parentNode.removeChild(xelNew)
		mblnChange = True
		ReadTemsList()
		SelectItemByName(strCured)
	End Sub

	Private Sub lstNames_DoubleClick(sender As Object, e As EventArgs) Handles lstNames.DoubleClick
		EditTemplate()
	End Sub

	Private Sub cmdServerUpdate_Click(sender As Object, e As EventArgs) Handles cmdServerUpdate.Click
		'//Overwrites tials in shared/styles/work-table-body.xsl
		Dim strFiSpec As String = "/" & rpSettings.System_Renamed.SfShared & "/" & rpSettings.System_Renamed.SfStyles & "/" & rpSettings.System_Renamed.FlOutputOtherWrkTbBd

		' Loads the server copy of the work-table stylesheet. Each named template from mobjTemps
		' replaces the server template of the same name in place, or is appended when there is
		' none. The result is saved to the site files folder and copied to the web root.
		Dim xmlDom As New MSXML2.DOMDocument60
		Dim ntlTs As MSXML2.IXMLDOMNodeList
		Dim xelNew As MSXML2.IXMLDOMElement
		Dim xelTs As MSXML2.IXMLDOMElement

		Dim objMbCust As New CdatXML
		If objMbCust.LoadDom(rpSettings.AppSettings.BasicServerFoldersSrvName & strFiSpec) = False Then
			MsgBox(objMbCust.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If
		objMbCust.DOM.setProperty("SelectionNamespaces", "xmlns:xsl='" & rpData.NsXslt & "'")
		'Insert changed temmplates to the target customized file
		ntlTs = mobjTemps.SelectNodes("/xsl:stylesheet/xsl:template[@name[.!='']]")
		For Each xelTs In ntlTs
			xelNew = objMbCust.SelectSingleNode("/xsl:stylesheet/xsl:template[@name='" & xelTs.getAttribute("name") & "']")
			If xelNew Is Nothing Then
				' Deep clones are inserted so the nodes in mobjTemps stay where they are.
				objMbCust.DocumentElement.appendChild(xelTs.cloneNode(True))
			Else
				objMbCust.DocumentElement.insertBefore(xelTs.cloneNode(True), xelNew)
				objMbCust.DocumentElement.removeChild(xelNew)
			End If
		Next

		'//Save template to application directory, between the definitins
		If objMbCust.SaveAs(SiteFilesFolder & "\shared\styles\" & rpSettings.System_Renamed.FlOutputOtherWrkTbBd) = False Then
			MsgBox(objMbCust.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
			Exit Sub
		End If

		'//Updates managed in definitions folder into app/web dir
		If rpU.CopyFile(SiteFilesFolder & strFiSpec.Replace("/", "\"), _
			rpSettings.AppSettings.BasicServerFoldersWebRoot & strFiSpec, False) = False Then _
			MsgBox(bdGenerateError(999, rpLang("CDatInstall", 3, 6, 1, False, "", False) & strFiSpec, "CDatInstall", "CopyFileList", "").Description, MsgBoxStyle.OkOnly, rpData.Caption) : Exit Sub

		' The final message depends only on this login check; the file steps above have already
		' succeeded by this point.
		If rpU.CheckServerLogin(False, "", rpSettings.AppSettings.GetWebDirBySetts(False), "", False) = False Then
			MsgBox(bdGenerateError(999, rpLang("CDatInstall", 3, 7, 1, False, "", False), "CDatInstall", "CopyFileList", "").Description)
		Else
			MsgBox(rpLang("frmCustomColTemps", 1, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
		End If

	End Sub
	''' <summary>
	''' Local application folder for site files, used both as the save target and as the copy
	''' source.
	''' </summary>
	Private ReadOnly Property SiteFilesFolder() As String
		Get
			SiteFilesFolder = rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppSiteFiles
		End Get
	End Property
End Class
