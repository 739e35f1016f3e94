' Shows and edits one of two lists of sort entries kept in the application settings, each with a
' code, label and description, picked by mstrMode ("a" or "o") through two radio buttons. The list
' box shows each entry as "code  . . .  label", and every lookup gets the code back as the text
' before the first double space. The list is filled on the first activation after the form opens,
' and selecting a row fills the three text boxes. Label and description edits are written to the
' settings on every keystroke, while mblnDrivs keeps programmatic fills of the list and boxes from
' being written back. Option Compare Text makes every code comparison here ignore case.
Option Compare Text

Public Class dlgActionsSorting

    ''' <summary>
    ''' Gate for the selection and text-change handlers. It starts False so events raised while the
    ''' form is built and filled change nothing.
    ''' </summary>
    Private mblnDrivs As Boolean = False
    ''' <summary>
    ''' Makes Activated load the list only once per showing. It is reset on closing so the next
    ''' showing reloads.
    ''' </summary>
    Private mblnLoaded As Boolean = False
    Private mstrMode As String = "a"

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' OK_Button carries DialogResult.Cancel and is the CancelButton. Set OK here.
        DialogResult = Windows.Forms.DialogResult.OK
        mblnLoaded = False
        Me.Close()
    End Sub

    Private Sub dlgActionsSorting_FormClosing(ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        mblnLoaded = False
    End Sub

    Private Sub dlgActionsSorting_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        lblCode.Text = rpLang("dlgActionsSorting", 51, 1, 1, False, "", False)
        lblLabel.Text = rpLang("dlgActionsSorting", 51, 2, 1, False, "", False)
        lblDescr.Text = rpLang("dlgActionsSorting", 51, 3, 1, False, "", False)
        grpEdit.Text = rpLang("dlgActionsSorting", 51, 4, 1, False, "", False)
        rbtAreas.Text = rpLang("dlgActionsSorting", 51, 5, 1, False, "", False)
        rbtOperations.Text = rpLang("dlgActionsSorting", 51, 6, 1, False, "", False)
        lblInfo.Text = rpLang("dlgActionsSorting", 51, 7, 1, False, "", False)
        Me.Text = rpLang("dlgActionsSorting", 51, 8, 1, False, "", False)
        cmdUpload.Text = rpLang("dlgActionsSorting", 51, 9, 1, False, "", False) & " "

    End Sub

    Private Sub dlgActionsSorting_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.Activated
        ' Activated fires each time the form regains focus. mblnDrivs turns on only after the list
        ' is filled, so the fill itself writes nothing.
        If Not mblnLoaded Then
            mblnLoaded = True
            RefreshItemList()
            mblnDrivs = True
        End If
    End Sub

    Private Sub RefreshItemList(Optional ByVal blnRemeberSelection As Boolean = False)

        ' Read before the list is cleared, because clearing loses the selection.
        Dim strOriginCode As String = SelectedCode()
        Dim xnlItems As MSXML2.IXMLDOMNodeList
        Dim xelItem As MSXML2.IXMLDOMElement
        Dim blnOriginDrvs As Boolean = mblnDrivs

        ' Clearing the list and the text boxes raises SelectedIndexChanged and TextChanged. With
        ' the gate off, those handlers do not write empty label or description values into the
        ' settings.
        mblnDrivs = False
        lstItems.Items.Clear()
        txtCode.Text = ""
        txtLabel.Text = ""
        txtDescr.Text = ""
        xnlItems = rpSettings.AppSettings.ActSortsNodeList(mstrMode)
        For Each xelItem In xnlItems
            With lstItems.Items

                ' For code "x1" and label "Foo" the row reads "x1  . . .  Foo", and the
                ' code-before-double-space lookups give back "x1".
                .Add(rpU.GetAttribute(xelItem, "code") & "  . . .  " _
                                & rpU.GetAttribute(xelItem, "label"))

            End With
        Next
        ' The gate is restored rather than set, so a refresh made before the first load leaves the
        ' handlers off.
        mblnDrivs = blnOriginDrvs
        If blnRemeberSelection Then
            SelectItemByCode(strOriginCode)
        End If

    End Sub

    Private Sub SelectItemByCode(ByVal strCode As String)

        Dim intItemCounter As Long

        ' Without a wanted code, the selection is cleared.
        If strCode = "" Then
            lstItems.SelectedIndex = -1
            Exit Sub
        End If
        With lstItems
            For intItemCounter = 0 To .Items.Count - 1
                ' Matching ignores case, so "ABC" selects the row "abc". Setting SelectedIndex
                ' raises SelectedIndexChanged, which fills the text boxes when the gate is on.
                If rpU.SubstrBefore(.Items(intItemCounter), "  ") = strCode Then
                    .SelectedIndex = intItemCounter
                    Exit Sub
                End If
            Next
            .SelectedIndex = -1
        End With

    End Sub

    Private Sub EditCode(Optional ByVal strInit As String = "")

        Dim strOriginCode As String = SelectedCode()
        Dim strNew As String

        If strOriginCode = "" Then Exit Sub

        ' On a retry the prompt is seeded with the rejected code, not the original one.
        strNew = GetItemCode(IIf(strInit = "", strOriginCode, strInit))
        If strNew = "" Then Exit Sub
        ' Comparison ignores case, so renaming "abc" to "ABC" returns here and changes nothing.
        If strNew = strOriginCode Then Exit Sub

        ' A code already in use shows a message and prompts again. This repeats until the user
        ' enters a free code, cancels, or returns the original code.
        If rpSettings.AppSettings.ActSortsGetNodeByCode(strNew, mstrMode) IsNot Nothing Then
            MsgBox(rpLang("dlgActionsSorting", 1, 3, 1, False, "", False), vbOKOnly, rpData.Caption)
            EditCode(strNew)
        Else
            rpSettings.AppSettings.ActSortsChangeCode(strOriginCode, strNew, mstrMode)
            RefreshItemList()
            SelectItemByCode(strNew)
        End If

    End Sub

    Private Function GetItemCode(Optional ByVal strInit As String = "") As String

        Dim strReply As String

        strReply = InputBox(rpLang("dlgActionsSorting", 1, 1, 1, False, "", False), rpData.Caption, strInit)
        ' InputBox gives "" on Cancel or on empty input, and callers treat "" as abandoning the
        ' prompt.
        If strReply = "" Then
            Return strReply
        End If
        ' An invalid name is shown again in the prompt for correction. The recursion ends only on
        ' a valid name or "".
        If Not rpU.IsItValidQName(strReply, False, False, False) Then
            MsgBox(rpLang("dlgActionsSorting", 1, 2, 1, False, "", False), vbOKOnly, rpData.Caption)
            strReply = GetItemCode(strReply)
        End If
        Return strReply

    End Function

    Private Sub SelectListItemToPreview()

        ' Ignores selection changes before the first load and during refills or edits.
        If Not mblnDrivs Then Exit Sub

        ' The gate is off while the boxes are filled, so their TextChanged handlers do not write
        ' the loaded values back.
        mblnDrivs = False
        If lstItems.SelectedIndex >= 0 Then
            txtCode.Text = rpU.SubstrBefore(lstItems.Items(lstItems.SelectedIndex), "  ")
            txtLabel.Text = rpSettings.AppSettings.ActSortsGetValueByCode(txtCode.Text, "label", mstrMode)
            txtDescr.Text = rpSettings.AppSettings.ActSortsGetValueByCode(txtCode.Text, "descr", mstrMode)
        Else
            txtCode.Text = ""
            txtLabel.Text = ""
            txtDescr.Text = ""
        End If
        mblnDrivs = True

    End Sub

    Private Sub MakeTheModeSwitch()

        ' Switching fires CheckedChanged on both radio buttons. Comparing with mstrMode means only
        ' the call that sees a changed mode reloads the list.
        If rbtOperations.Checked And mstrMode <> "o" Then
            mstrMode = "o"
            RefreshItemList()
        ElseIf rbtAreas.Checked And mstrMode <> "a" Then
            mstrMode = "a"
            RefreshItemList()
        End If

    End Sub

    Private Sub rbtAreas_CheckedChanged(sender As Object, e As EventArgs) Handles rbtAreas.CheckedChanged
        MakeTheModeSwitch()
    End Sub

    Private Sub rbtOperations_CheckedChanged(sender As Object, e As EventArgs) Handles rbtOperations.CheckedChanged
        MakeTheModeSwitch()
    End Sub

    Private Sub lstItems_SelectedIndexChanged(sender As Object, e As EventArgs) _
                Handles lstItems.SelectedIndexChanged

        SelectListItemToPreview()

    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAddItem.Click

        Dim strNewCode As String = GetItemCode()
        Dim xelNewItem As MSXML2.IXMLDOMElement

        If strNewCode = "" Then
            Exit Sub
        End If
        ' The entry is created with an empty label and description, which are then typed into the
        ' boxes.
        xelNewItem = rpSettings.AppSettings.ActSortsAdd(strNewCode, mstrMode, "", "")
        RefreshItemList()
        SelectItemByCode(strNewCode)

    End Sub

    Private Sub cmdEdit_Click(sender As Object, e As EventArgs) Handles cmdEditCode.Click

        EditCode()

    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As EventArgs) Handles cmdRemoveItem.Click

        Dim strDest As String

        If Not mblnDrivs Then Exit Sub
        If SelectedCode() = "" Then Exit Sub
        If MsgBox(rpLang("dlgActionsSorting", 1, 4, 1, False, "", False), vbOKCancel, rpData.Caption) <> vbOK Then
            Exit Sub
        End If
        ' The next row is chosen before removal, or the previous row if the last row is selected,
        ' or none. With A, B, C and C selected, B becomes selected.
        strDest = SelectedButOneCode()
        rpSettings.AppSettings.ActSortsRemoveByCode(SelectedCode(), mstrMode)
        RefreshItemList()
        SelectItemByCode(strDest)

    End Sub

    Private Sub txtDescr_TextChanged(sender As Object, e As EventArgs) Handles txtDescr.TextChanged

        Dim strText As String

        ' The gate is off during refills and previews, so only user typing reaches the settings.
        ' It is also off during the write so that the handler does not re-enter.
        If Not mblnDrivs Then Exit Sub

        mblnDrivs = False
        strText = txtDescr.Text
        rpSettings.AppSettings.ActSortsSetByCode(SelectedCode, mstrMode, "descr", strText)
        mblnDrivs = True

    End Sub

    Private Sub txtLabel_TextChanged(sender As Object, e As EventArgs) Handles txtLabel.TextChanged

        Dim strText As String

        If Not mblnDrivs Then Exit Sub

        mblnDrivs = False
        strText = txtLabel.Text
        ' The label is saved per keystroke under the selected code.
        rpSettings.AppSettings.ActSortsSetByCode(SelectedCode, mstrMode, "label", strText)
        mblnDrivs = True

    End Sub

    Private Sub cmdUpload_Click(sender As Object, e As EventArgs) Handles cmdUpload.Click

        If rpSettings.AppSettings.ActSortsUpload() Then
            MsgBox(rpLang("dlgActionsSorting", 1, 5, 1, False, "", False), vbOKOnly, rpData.Caption)
        Else
            ' The failure message adds the description held in RpError.
            MsgBox(rpLang("dlgActionsSorting", 1, 6, 1, False, "", False) & " " _
                    & rpSettings.AppSettings.RpError.Description, vbOKOnly, rpData.Caption)
        End If

    End Sub

    Private ReadOnly Property SelectedCode As String
        Get
            Dim strCode As String

            Try
                ' With no selection, Items(-1) throws and the code is "".
                strCode = rpU.SubstrBefore(lstItems.Items(lstItems.SelectedIndex), "  ")
            Catch ex As Exception
                strCode = ""
            End Try
            Return strCode
        End Get
    End Property

    Private ReadOnly Property SelectedButOneCode As String
        Get
            Dim strCode As String

            Try
                ' SelectedIndex is -1 with no selection, so this would point at row 0. cmdRemove
                ' only calls it once SelectedCode is not "".
                If lstItems.SelectedIndex + 1 < lstItems.Items.Count Then
                    strCode = rpU.SubstrBefore(lstItems.Items(lstItems.SelectedIndex + 1), "  ")
                ElseIf lstItems.SelectedIndex > 0 Then
                    strCode = rpU.SubstrBefore(lstItems.Items(lstItems.SelectedIndex - 1), "  ")
                Else
                    strCode = ""
                End If
            Catch ex As Exception
                strCode = ""
            End Try
            Return strCode
        End Get
    End Property

End Class
