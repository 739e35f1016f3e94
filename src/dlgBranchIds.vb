' A dialog for choosing ids from a list built by a database query. On first activation, on Enter
' in either search box and on the search button, DoSearch builds a query from the name filter and
' id box and fills the checked list. OK joins the checked entries' ids into a comma-separated
' string that callers read through SelectedIds. Cancel clears that string. mblnOpened makes the
' query run once per showing, and mblnSearchFocused keeps OK from closing while a search box has
' focus.
Option Compare Text

Public Class dlgBranchIds

    ''' <summary>
    ''' Holds the comma-separated ids collected by OK. It is empty after Cancel.
    ''' </summary>
    Private mstrEvenes() As String = {}   ' event list - result
    Private mstrIds As String               ' list of ids

    ''' <summary>
    ''' Set on first activation and reset by OK and Cancel, so a reused dialog searches again on its
    ''' next showing.
    ''' </summary>
    Private mblnOpened As Boolean = False
    Private mblnSearchFocused As Boolean = False

    Private Sub dlgBranchIds_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    Private Sub dlgBranchIds_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated


        ' Later activations only restore focus and keep the current list.
        If mblnOpened Then
            SolveFocus()
        Else
            mblnOpened = True
            DoSearch()
        End If
    End Sub

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        ' While a search box has focus, the click does nothing, so Enter there only runs a search.
        If mblnSearchFocused Then Return

        Dim s As String

        ' convert values into string
        mstrIds = ""
        For Each s In Me.lstItems.CheckedItems
            ' Each item starts with its id and " - " (see DoSearch), so the text before that
            ' separator is the id.
            mstrIds += IIf(mstrIds = "", "", ",") + rpU.SubstrBefore(s, " - ")

        Next

        ' If nothing is checked, a message is shown and the dialog stays open.
        If mstrIds = "" Then
            MsgBox("Neprovedli jste výběr žádné položky.", , fTools.data.Caption)
            Return
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        mblnOpened = False

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        mblnOpened = False
        ' Cleared so that SelectedIds returns an empty string after Cancel.
        mstrIds = ""
        Me.Close()
    End Sub

    Friend ReadOnly Property SelectedIds As String
        Get
            Return mstrIds
        End Get
    End Property

    Friend Property Caption() As String
        Get
            Return Me.lblCaption.Text
        End Get
        Set(ByVal value As String)
            Me.lblCaption.Text = value
        End Set
    End Property

    '
    ' execute select and fill the list
    '
    Private Sub DoSearch()
        Dim strQry As String
        Dim strFilter As String
        Dim idAg As Long
        Dim nodes As MSXML2.IXMLDOMNodeList
        Dim nodeEv As MSXML2.IXMLDOMElement
        Dim strDate As String


        ' The name filter is matched as a substring of gnrl_sstnm.
        strFilter = rpU.ConvertToQName(txtSearchName.Text, False, False, False, False, 0, False)
        idAg = rpU.ConvStrToLngLng(txtSearchID.Text)

        ' prepare and execute query
        '
        strQry = "SELECT TOP 100"
        strQry &= "  xs.pdk as 'pdk', (xs.xc_chdt + xs.xc_chtm) as 'changed', xs.gnrl_itmtp as 'type', xs.gnrl_dsplbl as 'label', xs.gnrl_atid as 'id'"
        strQry &= " FROM dbo.xishd-!- as xs  "
        strQry &= " WHERE xs.xc_del = 0 AND xs.gnrl_dsplbl IS NOT NULL AND xs.gnrl_atid IS NOT NULL AND xs.gnrl_itmtp IS NOT NULL"
        strQry &= "  AND xs.gnrl_rttp IN ('corporate', 'public') AND xs.gnrl_itmtp IN ('f', 't', 'p')"
        strQry &= "  AND NOT(gnrl_itmtp='t' AND xs.tblprp_mltp='c')"

        ' Single quotes are doubled so the filter stays inside the SQL string literal.
        If strFilter <> "" Then strQry &= " AND xs.gnrl_sstnm LIKE '%" & strFilter.Replace("'", "''") & "%'"

        ' A short number is treated as a leading part of the id. For example, 5 gives ">= 5000",
        ' 42 gives ">= 4200" and 123 gives ">= 1230", while 1234 or more must match exactly. A
        ' value of 0 takes the second branch and gives ">= 0".
        If idAg > 0 And idAg < 10 Then
            strQry &= " AND xs.gnrl_atid >= " & 1000 * idAg
        ElseIf idAg < 100 Then
            strQry &= " AND xs.gnrl_atid >= " & 100 * idAg
        ElseIf idAg < 1000 Then
            strQry &= " AND xs.gnrl_atid >= " & 10 * idAg
        Else
            strQry &= " AND xs.gnrl_atid = " & idAg
        End If


        strQry &= " ORDER BY changed DESC"

        nodes = fTools.Client.GetFxnSqlQryResultNdLst(strQry, "branch-id-search-tool", True, False)
        ' With no result, the list keeps its earlier contents.
        If nodes Is Nothing Then Return

        ' populate result listbox
        '
        Me.lstItems.Items.Clear()

        For Each nodeEv In nodes
            strDate = nodeEv.getAttribute("changed")
            ' Turns "YYYY-MM-DDThh:mm:ss.fff" into "DD.MM.YYYY hh:mm:ss". The appended "." gives
            ' SubstrBefore a separator to find when there are no fractional seconds.
            strDate = rpU.SubstrBefore(rpU.SubstrAfterLast(strDate, "-"), "T") & "." & rpU.SubstrBefore(rpU.SubstrAfter(strDate, "-"), "-") & "." & rpU.SubstrBefore(strDate, "-") & " " & rpU.SubstrAfter(rpU.SubstrBefore(strDate & ".", "."), "T")

            Me.lstItems.Items.Add(nodeEv.getAttribute("id") & " - " & strDate & " - [" & nodeEv.getAttribute("type") & "] " & nodeEv.getAttribute("label"))

        Next

        SolveFocus()

    End Sub

    ''' <summary>
    ''' An empty list sends the user back to the id box. Otherwise the first row is selected so keys
    ''' act on it right away.
    ''' </summary>
    Private Sub SolveFocus()
        ' set focus
        If Me.lstItems.Items.Count = 0 Then
            Me.txtSearchID.Focus()
        Else
            Me.lstItems.SelectedIndex = 0
            Me.lstItems.Focus()
        End If
    End Sub

#Region "Control events"

    Private Sub txtSearchID_GotFocus(sender As Object, e As EventArgs) Handles txtSearchID.GotFocus
        mblnSearchFocused = True
    End Sub

    Private Sub txtSearchID_LostFocus(sender As Object, e As EventArgs) Handles txtSearchID.LostFocus
        mblnSearchFocused = False
    End Sub

    Private Sub txtSearchID_KeyUp(sender As Object, e As KeyEventArgs) Handles txtSearchID.KeyUp
        If e.KeyCode = Keys.Return Then DoSearch()
    End Sub

    Private Sub txtSearchName_GotFocus(sender As Object, e As EventArgs) Handles txtSearchName.GotFocus
        mblnSearchFocused = True
    End Sub

    Private Sub txtSearchName_LostFocus(sender As Object, e As EventArgs) Handles txtSearchName.LostFocus
        mblnSearchFocused = False
    End Sub

    Private Sub txtSearchName_KeyUp(sender As Object, e As KeyEventArgs) Handles txtSearchName.KeyUp
        If e.KeyCode = Keys.Return Then DoSearch()
    End Sub

    Private Sub cmdSearch_Click(sender As System.Object, e As System.EventArgs) Handles cmdSearch.Click
        DoSearch()
    End Sub

#End Region

End Class
