' Lets the user edit a query's name, its SQL text and a note, and insert placeholder variables
' into the text. SetContent fills the fields and builds the variable list. Picking a combo entry,
' or clicking cmdMoveDown, splices that entry into the query at the caret. On close the three
' texts are handed back through rpData.TempString1 to TempString3. QueryChanged reports whether
' the name or query was edited after SetContent.
Option Compare Text
Friend Class frmQuery
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set by the name and query TextChanged handlers and cleared at the end of SetContent, so
	''' loading content does not count as an edit.
	''' </summary>
	Private mblnChanged As Boolean
	
	''' <summary>
	''' Kept False while SetContent repopulates the combo, so setting SelectedIndex there does not
	''' insert text.
	''' </summary>
	Private mblnDrivs As Boolean

    Private Sub cmbInsertVar_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles cmbInsertVar.SelectedIndexChanged

        If Not mblnDrivs Then Exit Sub

        Call InsertVarByCmb()

    End Sub

    Private Sub cmdClose_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdClose.Click

        ' Closing raises FormClosed, which copies the same three values again.
        rpData.TempString1 = txtQueryName.Text
        rpData.TempString2 = txtQuery.Text
        rpData.TempString3 = txtNote.Text

        Me.Close()

    End Sub

    Private Sub cmdMoveDown_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdMoveDown.Click

        Call InsertVarByCmb()

    End Sub

    Private Sub cmdSqlSelectMaker_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdSqlSelectMaker.Click

        ' The dialog returns its SQL in TempString1; an empty string means nothing to apply.
        rpFrmLdr.SqlSelectMaker.ShowDialog()

        If rpData.TempString1 = "" Then Exit Sub

        ' Asks before overwriting a query that is not empty.
        If txtQuery.Text <> "" Then
            Select Case MsgBox(rpLang("frmQuery", 1, 1, 1, False, "", False) & vbCrLf & rpLang("frmQuery", 1, 1, 2, False, "", False), vbYesNo)
                Case MsgBoxResult.No : Exit Sub
            End Select
        End If

        txtQuery.Text = rpData.TempString1

    End Sub

    Private Sub frmQuery_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        txtQueryName.Text = rpLang("frmQuery", 51, 1, 1, False, "", False)
        ToolTip1.SetToolTip(txtQueryName, rpLang("frmQuery", 51, 2, 1, False, "", False))
        cmdSqlSelectMaker.Text = rpLang("frmQuery", 51, 3, 1, False, "", False)
        cmbInsertVar.Items.AddRange(New Object() {rpLang("frmQuery", 51, 4, 1, False, "", False), rpLang("frmQuery", 51, 4, 2, False, "", False), rpLang("frmQuery", 51, 4, 3, False, "", False), rpLang("frmQuery", 51, 4, 4, False, "", False)})
        cmdClose.Text = rpLang("frmQuery", 51, 5, 1, False, "", False)
        lblInsertVar.Text = rpLang("frmQuery", 51, 6, 1, False, "", False)
        lblNote.Text = rpLang("frmQuery", 51, 7, 1, False, "", False)
        lblQueryName.Text = rpLang("frmQuery", 51, 8, 1, False, "", False)
        Label1.Text = rpLang("frmQuery", 51, 9, 1, False, "", False)
        Me.Text = rpLang("frmQuery", 51, 10, 1, False, "", False)

        rpData.TempString1 = (rpData.TempString2 = "")
        ' Turns the combo handler on only after the form has finished loading.
        mblnDrivs = True

    End Sub

    Private Sub frmQuery_Resize(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Resize

        ' Keeps the form at least 333 by 333 so the computed sizes below stay usable.
        If Me.Width < 333 Then Me.Width = 333
        If Me.Height < 333 Then Me.Height = 333

        ' Offsets scale with PanelIndexW10; for example, a width of 500 and a factor of 1 give a
        ' query box 491 wide.
        txtQuery.Width = Math.Abs(Me.Width - CLng(9 * rpData.PanelIndexW10))
        txtQuery.Height = Math.Abs(Me.Height - txtQuery.Top - CLng(27 * rpData.PanelIndexW10)) - txtNote.Height - CLng(19 * rpData.PanelIndexW10)

        txtNote.Width = txtQuery.Width
        txtNote.Top = txtQuery.Top + txtQuery.Height + CLng(10 * rpData.PanelIndexW10)

        ' Sets the label one unit above the query box's bottom edge.
        lblNote.Top = txtQuery.Top + txtQuery.Height - 1

    End Sub

    Private Sub frmQuery_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed

        ' Runs however the form is closed, so the caller always gets the current texts.
        rpData.TempString1 = txtQueryName.Text
        rpData.TempString2 = txtQuery.Text
        rpData.TempString3 = txtNote.Text

    End Sub

    Private Sub txtQuery_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtQuery.TextChanged
        mblnChanged = True
    End Sub

    Private Sub txtQueryName_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtQueryName.TextChanged
        mblnChanged = True
    End Sub

    Public ReadOnly Property QueryChanged As Boolean
        Get
            QueryChanged = mblnChanged
        End Get
    End Property

    Public Sub SetContent(ByRef strQryName As String, ByRef strQuery As String, ByRef strNote As String, ByRef strVars As String)

        mblnDrivs = False

        txtQueryName.Text = strQryName
        ' Bare line feeds become CR LF so the multi-line TextBox shows separate lines.
        txtQuery.Text = Replace(strQuery, Chr(10), vbCrLf)
        txtNote.Text = strNote

        cmbInsertVar.Items.Clear()
        ' The fixed entries take indexes 0 and 1; the separator is added at index 2 only when
        ' strVars is not empty.
        cmbInsertVar.Items.Add("##pdkList##")
        cmbInsertVar.Items.Add("##userId##")
        cmbInsertVar.SelectedIndex = 0

        Dim intIndA As Object, strArr() As String

        If strVars <> "" Then
            cmbInsertVar.Items.Add("----------------")
            ' For example, "a,b" adds ##a## and ##b## at indexes 3 and 4.
            strArr = Split(strVars, ",")
            For intIndA = 0 To UBound(strArr)
                cmbInsertVar.Items.Add("##" & strArr(intIndA) & "##")
            Next
        End If

        mblnChanged = False
        mblnDrivs = True

    End Sub

    Private Sub InsertVarByCmb()

        ' Index 2 is the separator line, and -1 means nothing is selected.
        If cmbInsertVar.SelectedIndex = 2 Or cmbInsertVar.SelectedIndex = -1 Then Exit Sub

        ' Replaces the selection. With "SELECT x", SelectionStart 7 and length 1, Left gives
        ' "SELECT " and Mid from 9 gives "", so x is replaced.
        txtQuery.Text = Microsoft.VisualBasic.Left(txtQuery.Text, txtQuery.SelectionStart) & cmbInsertVar.Items(cmbInsertVar.SelectedIndex) & Mid(txtQuery.Text, txtQuery.SelectionStart + txtQuery.SelectionLength + 1)

    End Sub

End Class
