' Lists the roles found under the latest version folder and the documents that each role's list
' file names, and opens previews of them in the help viewer. On load the form sets its captions,
' builds the roles folder path and fills the role list. Picking a role reloads the document list
' from that role's XML file and sets a flag once it has parsed. Each view action first calls
' CheckSelect, then builds paths from the current selections, copies files between the viewer
' folder and the role or document folder, and shows a page.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Friend Class frmDocAndRoles
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' True only when the current role's document list parsed. When loading fails, the list holds a
	''' single message line, and this flag keeps CheckSelect from treating that line as a document.
	''' </summary>
	Private mblnDocLoaded As Boolean
	''' <summary>
	''' Both are set on load. The version folder is the versions folder plus the last version's
	''' subfolder, and every role and document path starts from the roles folder inside it.
	''' </summary>
	Private mstrRolsFld, mstrVerFld As String
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
	End Sub
	
	Private Sub ShowXds()

		Dim strPrevXds As String = rpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpTransfer.rpSettings.System_Renamed.SfViewer

		Dim blnSelected As Boolean
		' True asks CheckSelect for a role only. A document may be left unselected, in which case
		' PrepareDefPreview writes an empty doc-name.
		blnSelected = True
		If CheckSelect(blnSelected) = False Then Exit Sub
		
		'připravit definici role-x-preview:
		If PrepareDefPreview = False Then Exit Sub
		
		'prohlédnout ji v helpu:
		rpFrmLdr.Help.ShowPage(strPrevXds & "\role-x-preview.htm")
		
	End Sub
	
	Private Sub cmdStructure_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStructure.Click
		Dim blnSelected As Boolean
		
		'vyžadovat označení dokumentu:
		blnSelected = False
		' False requires both a selected role and a selected document from a list that actually
		' loaded.
		If CheckSelect(blnSelected) = False Then Exit Sub
		
		'zobrazit strukturu dokumentu:
		rpFrmLdr.Help.ShowPage((ViewDocPath) & "\structure.xml")
		
	End Sub
	
	Private Sub cmdView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdView.Click
		Call ShowXds()
	End Sub
	
	Private Sub cmdViewForm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdViewForm.Click
		
		Dim strStrFO, strDocFO, strPrevFO, strPrevXds As String
		Dim blnSelected As Boolean
		
		strPrevXds = rpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpTransfer.rpSettings.System_Renamed.SfViewer
		
		If strPrevXds = "" Then Exit Sub
		
		'vyžadovat označení dokumentu:
		blnSelected = False
		If CheckSelect(blnSelected) = False Then Exit Sub
		
		On Error GoTo ErrorHandler
		
		strStrFO = rpLang("frmDocAndRoles", 1, 1, 1, False, "", False) & strPrevXds & "\form-doc.css"
		strDocFO = rpLang("frmDocAndRoles", 1, 2, 1, False, "", False) & strPrevXds & "\form-universal.css"
		' The error message shows strPrevFO, so it names the stylesheet until the line below
		' reassigns it to the preview page.
		strPrevFO = rpLang("frmDocAndRoles", 1, 3, 1, False, "", False) & strPrevXds & "\docforms.xsl"
		
		'kopírovat tabulkový prohlížeč:
        If rpU.CopyFile(strPrevXds & "\docforms.xsl", ViewDocPath & "\docforms.xsl", False) = False Then GoTo ErrorHandler
		
		'získat adresy preview:
		strPrevFO = rpLang("frmDocAndRoles", 1, 4, 1, False, "", False) & strPrevXds & "\form-preview.htm"
		' The preview page is copied into the document folder beside the copied docforms.xsl and
		' is opened from there.
		Dim strPrevF As String = ViewDocPath & "\form-preview.htm"
		
		'kopírovat FO pro preview:
        If rpU.CopyFile(strPrevXds & "\form-preview.htm", strPrevF, False) = True Then rpFrmLdr.Help.ShowPage(strPrevF) Else GoTo ErrorHandler

        On Error GoTo 0
		Exit Sub
		
ErrorHandler: 
		' Reached both by runtime errors and by the explicit jumps after a failed copy. In the
		' latter case Err.Description may be empty.
		MsgBox(rpLang("frmDocAndRoles", 1, 5, 1, False, "", False) & strPrevFO & vbNewLine & Err.Description, MsgBoxStyle.OkOnly, rpData.Caption)
		On Error GoTo 0
	End Sub
	
	
	''' <summary>
	''' Returns True only when init-preview.xml parses and role.xds copies into the viewer folder.
	''' It then writes the selected document name, or an empty one, into the root's doc-name
	''' attribute and saves the file back, so the preview page sees the current selection. Every
	''' other path leaves the default False.
	''' </summary>
	Private Function PrepareDefPreview() As Boolean
		
		Dim docInit As New MSXML2.DOMDocument60
		Dim strDocName As String
		Dim strPrevXds As String = rpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpTransfer.rpSettings.System_Renamed.SfViewer
		
		'-- název náhledového dokumentu:
		strDocName = ""
		
		'--- načíst nastavení preview x-doc:
        docInit.load(strPrevXds & "\init-preview.xml")
		
		'pokud se načtení nepovedlo:
		If docInit.parseError.errorCode Then
            MsgBox((rpLang("frmDocAndRoles", 1, 6, 1, False, "", False) & vbNewLine & strPrevXds) & ("\init-preview.xml" & vbNewLine & docInit.parseError.reason), MsgBoxStyle.OkOnly, rpData.Caption)
		Else
			
			'vybraný dokument:
			If lstDocInRole.SelectedIndex >= 0 Then strDocName = lstDocInRole.Items(lstDocInRole.SelectedIndex)
			
			'kopírovat role.xds do preview:
            If rpU.CopyFile(ViewRolePath & "\role.xds", strPrevXds & "\role.xds", False) = False Then
                MsgBox((rpLang("frmDocAndRoles", 1, 7, 1, False, "", False) & ViewRolePath) & rpLang("frmDocAndRoles", 1, 7, 2, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Else
                docInit.documentElement.setAttribute("doc-name", strDocName)
                docInit.save(strPrevXds & "\init-preview.xml")
                PrepareDefPreview = True
            End If
			
		End If
		
	End Function
	
	''' <summary>
	''' The role must always be selected. Unless blnRoleOnly is True, a document must also be
	''' selected from a loaded list. For example, if the list failed and the user picks its message
	''' line, SelectedIndex is 0 but mblnDocLoaded is False, so it shows message 9 and returns
	''' False.
	''' </summary>
	Private Function CheckSelect(Optional ByRef blnRoleOnly As Boolean = False) As Boolean
		'kontrola označení role:
		
		If lstRoles.SelectedIndex < 0 Then
			MsgBox(rpLang("frmDocAndRoles", 1, 8, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
		ElseIf (lstDocInRole.SelectedIndex < 0 Or mblnDocLoaded = False) And blnRoleOnly = False Then 
			MsgBox(rpLang("frmDocAndRoles", 1, 9, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
		Else
			CheckSelect = True
		End If
		
	End Function
	
	Private Sub frmDocAndRoles_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
			
		'Načítanou verzi dokumentace a pojmenování role:
		cmdView.Text = rpLang("frmDocAndRoles", 51, 1, 1, False, "", False)
		ToolTip1.SetToolTip(cmdView, rpLang("frmDocAndRoles", 51, 2, 1, False, "", False))

		cmdStructure.Text = rpLang("frmDocAndRoles", 51, 3, 1, False, "", False)
		cmdClose.Text = rpLang("frmDocAndRoles", 51, 4, 1, False, "", False)
		cmdViewForm.Text = rpLang("frmDocAndRoles", 51, 5, 1, False, "", False)
		Label2.Text = rpLang("frmDocAndRoles", 51, 6, 1, False, "", False)
		Label1.Text = rpLang("frmDocAndRoles", 51, 7, 1, False, "", False)
		Me.Text = rpLang("frmDocAndRoles", 51, 8, 1, False, "", False)
		
        ' The latest version's subfolder comes from the version settings, and the role list below
        ' is filled from the subfolders of mstrRolsFld.
        mstrVerFld = rpTransfer.rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & rpTransfer.rpSettings.AppSettings.VersionsLastVersionPropertyValue("subfolder")
        mstrRolsFld = mstrVerFld & "\" & rpTransfer.rpSettings.System_Renamed.SfRoles
		
		'naplnit roles:
		Call rpU.RefreshSubFolderList(lstRoles, mstrRolsFld, True)
		
		'vyprázdnit list dokumentu:
		If lstRoles.SelectedIndex < 0 Then lstDocInRole.Items.Clear()
		
	End Sub
	
	Private Sub frmDocAndRoles_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
	End Sub
	
	Private Sub lstDocInRole_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDocInRole.DoubleClick
		
		' A double click on a document runs the form preview exactly as the button does.
		Call cmdViewForm_Click(cmdViewForm, New System.EventArgs())
		
	End Sub
	
	Private Sub lstRoles_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRoles.SelectedIndexChanged
		
		Dim doc As New MSXML2.DOMDocument60
		Dim colDocs As MSXML2.IXMLDOMNodeList
		Dim elmDoc As MSXML2.IXMLDOMElement
		
		'do listu není potřeba znovu nahrávat při vyprázdnění (vracení fokusu):
		If lstRoles.SelectedIndex < 0 Then Exit Sub
		
		'Naplnit list documents:
		
		'smazat documenty:
		lstDocInRole.Items.Clear()
		' Reset before loading, so a failed load leaves the flag False.
		mblnDocLoaded = False
		
		'načíst seznam dokumentů:
        If doc.load(mstrRolsFld & "\" & lstRoles.Items(lstRoles.SelectedIndex) & "\" & rpTransfer.rpSettings.System_Renamed.FlOutputRolesDocList) = False Then
            'pokud je seznam neutvořen, sdělit to v listu (např. nepovedená replikace)
            lstDocInRole.Items.Add(rpLang("frmDocAndRoles", 1, 10, 1, False, "", False))

        Else
		
		    'Náplň listu:
            colDocs = doc.selectNodes("/document-list/document")
            ' Adds each document element's name attribute in document order. An empty list still
            ' counts as loaded.
            For Each elmDoc In colDocs
                lstDocInRole.Items.Add((elmDoc.getAttribute("name")))
            Next elmDoc
            mblnDocLoaded = True
        End If
		
	End Sub
	
	
	Private ReadOnly Property ViewDocPath As String
		Get
            ' Items(-1) throws, so this is only read after CheckSelect has confirmed that both
            ' lists have a selection.
            ViewDocPath = mstrRolsFld & "\" & lstRoles.Items(lstRoles.SelectedIndex) & "\" & lstDocInRole.Items(lstDocInRole.SelectedIndex)
		End Get
	End Property
	
	Private ReadOnly Property ViewRolePath As String
		Get
            ' Used by PrepareDefPreview, which runs only after the role check has passed.
            ViewRolePath = mstrRolsFld & "\" & lstRoles.Items(lstRoles.SelectedIndex)
		End Get
	End Property
End Class
