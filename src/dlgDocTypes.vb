' A dialog for picking a document type from an XML document list fetched from the server. Load
' reads the list synchronously into a DOM and closes the form if that fails. The first activation
' fills the list box through DoSearch, which filters the list by the search box text. The OK
' button stores the chosen entry's leading word for SelectedType. While the search box has focus,
' OK is ignored, so Enter in the box reruns the search instead of closing the dialog.
Option Compare Text

Public Class dlgDocTypes
    '------------------------------------------------------------------------------
    Dim mstrEvenes() As String = {}
    '------------------------------------------------------------------------------
    Dim mstrDocType As String
    '------------------------------------------------------------------------------
    Dim mblnOpened As Boolean = False
    '------------------------------------------------------------------------------
    Dim mblnSearchFocused As Boolean = False
    '------------------------------------------------------------------------------
    Dim mobjDocListDom As MSXML2.DOMDocument60
    '------------------------------------------------------------------------------
    Private Sub dlgDocTypes_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim strFxnDocListUrl As String = ""

        Try
            ' The URL is the server address plus a fixed roles path plus the configured
            ' document-list file name.
            strFxnDocListUrl = ftTransfer.fTools.Client.FxnServerAddress & "/roles/R0000001/" & ftTransfer.fTools.data.Settings.RpSysNameSetts.FlOutputRolesDocList

            mobjDocListDom = New MSXML2.DOMDocument60
            ' Synchronous loading makes load return only after parsing, so DoSearch on activation
            ' finds the DOM already filled.
            mobjDocListDom.async = False

            If mobjDocListDom.load(strFxnDocListUrl) = False Then
                ' load reports failure by returning False rather than throwing, so raising an
                ' error here sends that case into the same Catch as real exceptions.
                Err.Raise(0)
            End If

        Catch ex As Exception
            MsgBox(ftTransfer.fTools.data.GenerateError001(strFxnDocListUrl).Description, , ftTransfer.fTools.data.Caption)
            Me.Close()
        End Try


    End Sub
    '------------------------------------------------------------------------------
    Private Sub dlgDocTypes_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        'Ensure to do once
        If mblnOpened Then
            ' Later activations, such as returning from a message box, keep the current filter and
            ' selection and only restore focus.
            SolveFocus()
            Exit Sub
        End If
        mblnOpened = True

        DoSearch()

    End Sub
    '------------------------------------------------------------------------------
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        '------------------------------------------------------------------------------
        'Prevent Enter being transferred as default dialog response
        If mblnSearchFocused Then Exit Sub
        '------------------------------------------------------------------------------
        If lstItems.SelectedIndex < 0 Then
            '------------------------------------------------------------------------------
            MsgBox("Neprovedli jste výběr žádné položky.", , ftTransfer.fTools.data.Caption)
            Exit Sub
        End If
        '------------------------------------------------------------------------------
        mstrDocType = rpU.SubstrBefore(lstItems.Items(lstItems.SelectedIndex) & " ", " ")
        '------------------------------------------------------------------------------
        Me.DialogResult = DialogResult.OK
        ' Resetting the flag makes the next activation of this same instance run a fresh search.
        mblnOpened = False
        Me.Close()
        '------------------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------------------
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        '------------------------------------------------------------------------------
        Me.DialogResult = DialogResult.Cancel
        mblnOpened = False
        ' After Cancel, SelectedType returns an empty string. Until OK or Cancel runs, it is
        ' Nothing.
        mstrDocType = ""
        Me.Close()
        '------------------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------------------
    'User interface for the caption
    '
    Friend ReadOnly Property SelectedType As String
        Get
            Return mstrDocType
        End Get
    End Property
    '------------------------------------------------------------------------------
    Friend Property Caption As String
        Get
            Return lblCaption.Text
        End Get
        Set(value As String)
            lblCaption.Text = value
        End Set
    End Property
    '------------------------------------------------------------------------------
    Private Sub DoSearch()

        Dim objNodesList As MSXML2.IXMLDOMNodeList
        Dim objNode As MSXML2.IXMLDOMElement
        Dim strXPath As String

        Dim strAttr As String
        Dim strQName As String

        Dim strViewOf As String

        ' The converted text is the filter. An empty result leaves the XPath predicate empty, so
        ' every named document is listed.
        strQName = rpU.ConvertToQName(txtSearchName.Text, False, False, False, False, 0, False)
        strXPath = ""
        If strQName <> "" Then
            ' For example, a QName of inv gives [contains(@name, 'inv')]. The QName is placed
            ' inside a single-quoted XPath literal.
            strXPath = "[contains(@name, '" & strQName & "')]"
        End If

        ' The base path keeps only document elements whose name attribute is non-empty. The
        ' optional predicate is appended after it, e.g.
        ' /document-list/document[@name[.!='']][contains(@name, 'inv')].
        objNodesList = mobjDocListDom.selectNodes("/document-list/document[@name[.!='']]" & strXPath)
        ' Exiting here leaves the previous list contents untouched.
        If IsNothing(objNodesList) Then Exit Sub

        '------------------------------------------------------------------------------
        'Load items
        '
        lstItems.Items.Clear()
        For Each objNode In objNodesList

            strAttr = "view-of"

            strViewOf = rpU.GetAttribute(objNode, strAttr)
            ' A name order with view-of base shows as "order   (v-of: base)". OK then takes the
            ' text before the first space, giving order. OK appends a space first, so a name with
            ' no suffix is still cut correctly.
            lstItems.Items.Add(objNode.getAttribute("name") & IIf(strViewOf = "", "", "   (v-of: " & strViewOf & ")"))

        Next
        '------------------------------------------------------------------------------
        SolveFocus()
        '------------------------------------------------------------------------------
    End Sub
    '------------------------------------------------------------------------------
    Private Sub SolveFocus()
        'Focus
        If lstItems.Items.Count = 0 Then
            ' An empty result moves focus back to the search box so the user can retype.
            txtSearchName.Focus()
        Else
            ' When nothing is selected, the first item is preselected so that OK has a selection without any click.
            If lstItems.SelectedIndex < 0 Then lstItems.SelectedIndex = 0
            lstItems.Focus()
        End If
    End Sub
    '------------------------------------------------------------------------------
    Private Sub txtSearchName_GotFocus(sender As Object, e As EventArgs) Handles txtSearchName.GotFocus
        ' While this flag is true, OK_Button_Click returns at once, so Enter pressed in the search
        ' box only triggers the KeyUp search.
        mblnSearchFocused = True
    End Sub
    '------------------------------------------------------------------------------
    Private Sub txtSearchName_LostFocus(sender As Object, e As EventArgs) Handles txtSearchName.LostFocus
        mblnSearchFocused = False
    End Sub
    '------------------------------------------------------------------------------
    Private Sub txtSearchName_KeyUp(sender As Object, e As KeyEventArgs) Handles txtSearchName.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' KeyUp, not KeyDown, runs the search, so it happens after the key is released.
            DoSearch()

        End If
    End Sub
    '------------------------------------------------------------------------------
    Private Sub cmdSearch_Click(sender As Object, e As EventArgs) Handles cmdSearch.Click
        DoSearch()
    End Sub
    '------------------------------------------------------------------------------
End Class
