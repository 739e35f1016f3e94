' Shows a small status window with a localized message picked by the operation key, runs that
' operation while the window is visible, then hides it. The key comes either from OpenType or from
' the ProcedeShow argument. Option Compare Text makes the Select Case key matching
' case-insensitive. Only the update check keeps an outcome, read afterwards through BoolResult.
Option Compare Text

Friend Class frmOpening

    Private mstrType As String
    ''' <summary>
    ''' Only the "check-for-updates" case sets this, so other runs leave the previous value.
    ''' </summary>
    Private mblnResult As Boolean = False

    Public Property OpenType() As String
        Get
            Return mstrType
        End Get
        Set(ByVal value As String)
            mstrType = value
        End Set
    End Property

    Public Sub ProcedeShow(Optional ByRef strType As String = "")
        Show()

        ' An empty argument keeps the key set earlier through OpenType.
        If strType <> "" Then mstrType = strType
        Select Case mstrType


            Case "complete-xds"
                lblAlert.Text = vbCrLf & rpLang("frmOpening", 1, 1, 1, False, "", False)
                ' Refresh and DoEvents paint the message before the blocking work starts.
                Refresh()
                System.Windows.Forms.Application.DoEvents()
                ' When EnsureXDS returns False, the form hides and returns without opening the
                ' dialog.
                If Not rpFrmLdr.ViewComplXDS.EnsureXDS(rpData.SubfldOfSelectVers) Then Hide() : Exit Sub
                rpFrmLdr.ViewComplXDS.ShowDialog()

            Case "not-complete-xds"
                lblAlert.Text = vbCrLf & rpLang("frmOpening", 1, 2, 1, False, "", False)
                Refresh()
                System.Windows.Forms.Application.DoEvents()

                frmCmpAnalyse.ShowDialog()
                ' An empty RefToShow means no reference was chosen, so nothing is shown.
                If frmCmpAnalyse.RefToShow <> "" Then
                    frmMain.ShowXdsDsgRef(frmCmpAnalyse.RefToShow)
                End If

            Case "error-list"
                lblAlert.Text = vbCrLf & rpLang("frmOpening", 1, 3, 1, False, "", False)
                Refresh()
                System.Windows.Forms.Application.DoEvents()

                frmMain.ShowErrorListWindow()

            Case "close-last-version"
                lblAlert.Text = vbCrLf & rpLang("frmOpening", 1, 4, 1, False, "", False)
                Refresh()
                System.Windows.Forms.Application.DoEvents()
                rpSettings.CloseLastVersion()

            Case "check-for-updates"
                lblAlert.Text = vbCrLf & rpLang("frmOpening", 1, 6, 1, False, "", False)
                Refresh()
                System.Windows.Forms.Application.DoEvents()

                mblnResult = rpSettings.AnyAvailableUpdates("", False, False)

            Case "wait"
                lblAlert.Text = vbCrLf & rpLang("frmOpening", 1, 5, 1, False, "", False)
                rpU.WaitFor(5000)
        End Select

        ' A key that matches no case falls straight through to here.
        Hide()
    End Sub


    Public ReadOnly Property BoolResult() As Boolean
        Get
            Return mblnResult
        End Get
    End Property
End Class
