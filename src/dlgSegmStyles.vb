' Lets the user add, rename, remove and edit named styles that rpSettings.AppSettings stores.
' Every change goes straight to that store, and then ReadStyleList rebuilds lstNames from it. The
' selection is found again by name through SelectItemByName. mblnDrivs turns the list handlers off
' until Load finishes and while the list is being rebuilt. Option Compare Text makes every string
' comparison here case-insensitive.
Option Compare Text

Public Class dlgSegmStyles
    ''' <summary>
    ''' This is false before Load and during a list rebuild. While it is false, the list handlers
    ''' and cmdRemove do nothing.
    ''' </summary>
    Dim mblnDrivs As Boolean = False


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The designer gives this button DialogResult.Cancel; OK is set here.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub dlgSegmStyles_Load(sender As Object, e As EventArgs) Handles Me.Load
        ReadStyleList()
        mblnDrivs = True
    End Sub


    ''' <summary>
    ''' This is a linear search that ignores case. An empty or unmatched name clears the selection.
    ''' </summary>
    Private Sub SelectItemByName(ByVal strName As String)
        Dim lng As Long
        If strName = "" Then lstNames.SelectedIndex = -1 : Exit Sub
        For lng = 0& To lstNames.Items.Count - 1&
            If lstNames.Items(CInt(lng)) = strName Then
                lstNames.SelectedIndex = CInt(lng)
                Exit Sub
            End If
        Next
        lstNames.SelectedIndex = -1
    End Sub


    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        Dim strNewName As String
        Dim node As MSXML2.IXMLDOMElement

        strNewName = GetStyleName()

        ' InputBox returns an empty string on Cancel, so a cancelled add changes nothing.
        If strNewName = "" Then Exit Sub

        node = rpSettings.AppSettings.StylesAdd(strNewName, "")

        ReadStyleList()
        SelectItemByName(strNewName)
    End Sub

    Private Sub ReadStyleList(Optional blnRemeberSelection As Boolean = False)
        ' The name is captured before Items.Clear, because clearing the list loses the selection.
        Dim strX As String = SelectedName
        Dim node As MSXML2.IXMLDOMElement

        ' The flag is saved and restored rather than set to True, so a rebuild that runs before
        ' Load still leaves the handlers off.
        Dim blnX As Boolean = mblnDrivs

        mblnDrivs = False

        lstNames.Items.Clear()
        For Each node In rpSettings.AppSettings.StylesNodeList()
            lstNames.Items.Add(rpU.GetAttribute(node, "name"))
        Next

        mblnDrivs = blnX

        If blnRemeberSelection Then
            SelectItemByName(strX)
        End If
    End Sub

    Private Sub cmdEdit_Click(sender As Object, e As EventArgs) Handles cmdEdit.Click
        EditName()
    End Sub

    Private Sub EditName(Optional strInit As String = "")
        Dim strOld As String = SelectedName
        Dim strNew As String

        If strOld = "" Then Exit Sub

        strNew = GetStyleName(IIf(strInit = "", strOld, strInit))

        If strNew = "" Then Exit Sub

        ' The comparison ignores case, so renaming "Bold" to "bold" exits here without changing
        ' anything.
        If strNew = strOld Then Exit Sub

        If Not rpSettings.AppSettings.StylesGetNodeByName(strNew) Is Nothing Then
            MsgBox(rpLang("dlgSegmentStyles", 1, 3, 1, False, "", False), vbOKOnly, rpData.Caption)
            ' The rename is retried recursively, with the rejected name filled in as the initial
            ' text.
            EditName(strNew)
        Else
            rpSettings.AppSettings.StylesChangeName(strOld, strNew)
            ReadStyleList()
            SelectItemByName(strNew)
        End If
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim strX As String

        If mblnDrivs = False Then Exit Sub

        ' The neighbour is read before the removal, because the reload changes the indexes. For
        ' example, with A, B, C and C selected, this gives B.
        strX = SelectedButOneName

        rpSettings.AppSettings.StylesRemoveByName(SelectedName)
        ReadStyleList()
        SelectItemByName(strX)
    End Sub

    Private Function GetStyleName(Optional ByVal strInit As String = "") As String
        GetStyleName = InputBox(rpLang("dlgSegmentStyles", 1, 1, 1, False, "", False), rpData.Caption, strInit)

        If GetStyleName = "" Then Exit Function

        If Not rpU.IsItValidQName(GetStyleName, False, False, True) Then
            MsgBox(rpLang("dlgSegmentStyles", 1, 2, 1, False, "", False), vbOKOnly, rpData.Caption)
            ' The prompt repeats recursively, with the invalid text filled in, until the user
            ' enters a valid name or cancels.
            GetStyleName = GetStyleName(GetStyleName)
        End If
    End Function

    ''' <summary>
    ''' A click refreshes the value even when the selected index has not changed, which is a case
    ''' where SelectedIndexChanged does not fire.
    ''' </summary>
    Private Sub lstNames_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstNames.MouseClick
        If mblnDrivs = False Then Exit Sub
        If lstNames.SelectedIndex < 0 Then Exit Sub

        txtValue.Text = rpSettings.AppSettings.StylesGetValueByName(lstNames.Items(lstNames.SelectedIndex))
    End Sub

    Private Sub lstNames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstNames.SelectedIndexChanged
        If mblnDrivs = False Then Exit Sub

        txtValue.Text = rpSettings.AppSettings.StylesGetValueByName(lstNames.Items(lstNames.SelectedIndex))
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        ' Each keystroke is written straight to the style of the selected name.
        rpSettings.AppSettings.StylesSetByName(SelectedName, txtValue.Text)
    End Sub

    Private ReadOnly Property SelectedName() As String
        Get
            Try
                ' With no selection, SelectedIndex is -1 and the lookup throws. Callers then get
                ' "", which they treat as no selection.
                SelectedName = lstNames.Items(lstNames.SelectedIndex)
            Catch ex As Exception
                SelectedName = ""
            End Try
        End Get
    End Property

    Private ReadOnly Property SelectedButOneName() As String
        Get
            Try
                If lstNames.SelectedIndex + 1 < lstNames.Items.Count Then
                    SelectedButOneName = lstNames.Items(lstNames.SelectedIndex + 1)
                ElseIf lstNames.SelectedIndex > 0 Then
                    SelectedButOneName = lstNames.Items(lstNames.SelectedIndex - 1)
                Else
                    SelectedButOneName = ""
                End If
            Catch ex As Exception
                SelectedButOneName = ""
            End Try
        End Get
    End Property
End Class
