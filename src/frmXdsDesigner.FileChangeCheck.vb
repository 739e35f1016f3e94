' A timer asks the designer object for an XDS file changed outside the form, and the compare
' dialog lets the user reload it, compare it or ignore it. A successful reload or compare is
' followed by navigation and a refresh. LoadingStatus keeps the loading flag and the covering
' picture box in step, and StillVisible returns its inverse.
Option Compare Text

Partial Friend Class frmXdsDesigner
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "


    ' WHEN ATTEMPTING TO UPDATE AN XDS FILE - ADVOID THE FILE CHANGE EVENT RAISED

#End Region

    Private Sub fmrFileChecker_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fmrFileChecker.Tick
        ' Polling stops while a load is pending or the compare dialog is open, so a second dialog
        ' is not opened over it.
        If Me.mblnWaitForXLoad Then Exit Sub
        If dlgXdsCompare.Visible Then Exit Sub

        Dim strFileTest As String

        ' The change check runs before the skip flag is tested, so it still runs on skipped ticks;
        ' an empty result means no file changed.
        strFileTest = Me.mobjDsg.XdsCheckSingleFileChanges

        If Me.mblnSkipFileCheck Then Exit Sub

        If Not strFileTest = "" Then

            dlgXdsCompare.txtPath.Text = strFileTest

            ' Cancel leaves the file alone, OK reloads it and Yes compares it; a failed reload or
            ' compare shows an error, hides the alert and exits without refreshing.
            Select Case dlgXdsCompare.ShowDialog
                Case DialogResult.Cancel
                    Exit Sub
                Case DialogResult.OK
                    If Not Me.mobjDsg.XdsLoadSingle(strFileTest, True, True) Then
                        ShowPossibleDsgError()
                        Me.myAlertHide()
                        Exit Sub
                    End If
                Case DialogResult.Yes
                    If Me.mobjDsg.XdsChangesCompare(strFileTest) Then
                    Else
                        ' An empty RpError means the compare failed without a designer error, so a
                        ' localized message is shown instead.
                        If Me.mobjDsg.RpError = "" Then
                            MsgBox(rpLang("frmXdsDesigner", 6, 4, 1, False, "", False), , rpData.Caption)
                        Else
                            ShowPossibleDsgError()
                        End If
                        Me.myAlertHide()
                        Exit Sub
                    End If
            End Select

            ' The navigation and refresh run only after OK or Yes succeeded.
            Me.NvgBackward()
            Me.NvgForward()

            Me.RefreshAllOf(True, True, False, False, False, False, False, False, False, False, False)

        End If

    End Sub
    Private Property DsgDrivs() As Boolean
        Get
            Return Me.mblnDrivs
        End Get

        Set(ByVal value As Boolean)
            Me.mblnDrivs = value
        End Set
    End Property

    Private Sub mniMainToolsTransmisMapp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniMainToolsTransmisMapp.Click
        MsgBox("PŘENOSOVÉ MAPY.")
    End Sub
    Private Sub lblRedTest_Click(sender As Object, e As EventArgs) Handles lblRedTest.Click
        DsgDrivs = True
    End Sub

    Friend ReadOnly Property StillVisible() As Boolean
        Get
            Return Not LoadingStatus
        End Get

    End Property
    Private Property LoadingStatus() As Boolean
        Get
            Return Me.mblnLoading
        End Get

        Set(ByVal value As Boolean)
            ' The picture box is toggled only when the flag changes, so setting the same value
            ' again does nothing.
            If Not value = Me.mblnLoading Then
                Me.pctHideAll.Visible = value
                Me.mblnLoading = value
            End If
        End Set
    End Property
End Class
