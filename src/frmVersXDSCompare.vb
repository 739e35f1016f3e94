''' <summary>
''' Compares the complete XDS of two versions of the open application
''' ({versions}\{subfolder}\{development}\{xds}): CblvXdsComparator marks the differences in the
''' newer one (update, deep-chng, update-ref) and the marked definitions are listed.
''' </summary>
Public Class frmVersXDSCompare
    ''' <summary>
    ''' Subfolder of each version, in the order of the version lists.
    ''' </summary>
    Private mstrSubfolders() As String = New String() {}

    Private Sub frmVersXDSCompare_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        Dim objVerElm As MSXML2.IXMLDOMElement
        Dim strText As String
        Dim i As Integer = 0

        ' The same instance is shown again and again, so the lists are read at every showing.
        If Not Me.Visible Then Exit Sub
        lstChanges.Items.Clear()
        lblResult.Text = ""
        cboVersNew.Items.Clear()
        cboVersOrig.Items.Clear()
        ReDim mstrSubfolders(rpSettings.AppSettings.VersionsCount - 1)
        For Each objVerElm In rpSettings.AppSettings.VersionsList
            mstrSubfolders(i) = rpU.GetAttribute(objVerElm, "subfolder")
            strText = rpU.GetAttribute(objVerElm, "code") & "  " & rpU.GetAttribute(objVerElm, "caption")
            cboVersNew.Items.Add(strText)
            cboVersOrig.Items.Add(strText)
            i = i + 1
        Next
        ' The last version is offered against the last but one.
        cboVersNew.SelectedIndex = i - 1
        If i > 1 Then cboVersOrig.SelectedIndex = i - 2
    End Sub

    Private Function GetXdsPath(ByVal intVerIndex As Integer) As String
        With rpSettings
            GetXdsPath = .AppSettings.BasicReplicFoldersVersions & "\" & mstrSubfolders(intVerIndex) & "\" & .System_Renamed.SfDevelop & "\" & .System_Renamed.FlDevlXDS
        End With
    End Function

    Private Sub cmdCompare_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCompare.Click
        Dim objNewXds As New CdatXDS
        Dim objOrigXds As New CdatXDS
        Dim objComparator As New CblvXdsComparator
        Dim objDefElm As MSXML2.IXMLDOMElement
        Dim strSavedXds As String
        Dim bytSavedXds() As Byte = Nothing
        Dim blnMarked As Boolean
        Dim j As Integer = 0

        lstChanges.Items.Clear()
        lblResult.Text = ""
        If cboVersNew.SelectedIndex < 0 Or cboVersOrig.SelectedIndex < 0 Or cboVersNew.SelectedIndex = cboVersOrig.SelectedIndex Then
            MsgBox(rpLang("frmVersXDSCompare", 1, 1, 1, False, "", False), vbOKOnly, rpData.Caption)
            Exit Sub
        End If
        If Not objNewXds.LoadSpec(GetXdsPath(cboVersNew.SelectedIndex)) Then
            MsgBox(objNewXds.RpError.Description, vbOKOnly, rpData.Caption)
            Exit Sub
        End If
        If Not objOrigXds.LoadSpec(GetXdsPath(cboVersOrig.SelectedIndex)) Then
            MsgBox(objOrigXds.RpError.Description, vbOKOnly, rpData.Caption)
            Exit Sub
        End If

        ' MarkChangesInMergeXds saves the marked XDS as the complete XDS of the actual version. This
        ' window only shows the differences, so that file is put back as it was.
        strSavedXds = IIf(rpSettings.ConfigVer.Folder = "", rpSettings.AppSettings.VersionsDevelopmentRef, rpSettings.ConfigVer.Folder) & "\" & rpSettings.System_Renamed.FlDevlXDS
        If IO.File.Exists(strSavedXds) Then bytSavedXds = IO.File.ReadAllBytes(strSavedXds)
        Me.Cursor = Cursors.WaitCursor
        blnMarked = objComparator.MarkChangesInMergeXds(objNewXds, objOrigXds)
        If Not bytSavedXds Is Nothing Then
            IO.File.WriteAllBytes(strSavedXds, bytSavedXds)
        ElseIf IO.File.Exists(strSavedXds) Then
            IO.File.Delete(strSavedXds)
        End If
        Me.Cursor = Cursors.Default
        If Not blnMarked Then
            MsgBox(rpLang("frmVersXDSCompare", 1, 2, 1, False, "", False) & vbNewLine & vbNewLine & objComparator.RpError.Description, vbOKOnly, rpData.Caption)
            Exit Sub
        End If

        ' Definitions (and DocGroup nodes) three levels below /XDS with an update mark on themselves
        ' or below, each with its marks: update (new, properties, structure, both), deep-chng and
        ' update-ref.
        For Each objDefElm In objNewXds.SelectNodes("/XDS/*/*/*[(contains(name(), 'Def') or name()='DocGroup') and .//@update]")
            j = j + 1
            lstChanges.Items.Add(j & ") " & objDefElm.parentNode.parentNode.nodeName & ": " _
                & objDefElm.nodeName & " - " & rpU.GetAttribute(objDefElm, "name") & rpU.GetChildNdText(objDefElm, "name") _
                & "  update=" & rpU.GetAttribute(objDefElm, "update") _
                & IIf(rpU.GetAttribute(objDefElm, "deep-chng") = "true", "  deep-chng", "") _
                & IIf(rpU.GetAttribute(objDefElm, "update-ref") = "", "", "  update-ref=" & rpU.GetAttribute(objDefElm, "update-ref")))
        Next
        lblResult.Text = rpLang("frmVersXDSCompare", 1, 3, 1, False, "", False) & " " & j
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
