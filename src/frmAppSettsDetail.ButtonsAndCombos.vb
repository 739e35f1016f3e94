' Option Compare Text makes string comparisons in this file case-insensitive. The handlers below
' run the settings detail form. OK and Cancel check for unsaved changes before hiding the form.
' The language buttons add or remove extra customer languages through the shared AppSettings
' object and then refresh the list. ShowPictBox shows one settings panel at a time. The combo
' handlers copy stored values into their text boxes while mblnStopWriteChange is raised, so
' handlers that check the flag do not write those values back.
Option Compare Text

Partial Friend Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	Public WithEvents cmdFldSrvPrg As System.Windows.Forms.Button
	Public WithEvents lblFldSrvPrg As System.Windows.Forms.Label
	Public WithEvents cmdFldSrvDoInstall As System.Windows.Forms.Button
	Public WithEvents cmdInvArStyles As System.Windows.Forms.Button
	Public WithEvents cmdInvElStyles As System.Windows.Forms.Button
	Public WithEvents txtFldSrvInstanceName As System.Windows.Forms.TextBox
	Public WithEvents lblFldSrvInstanceName As System.Windows.Forms.Label
	Public WithEvents chkCmpStpOnIdOverwriting As System.Windows.Forms.CheckBox
	Public WithEvents txtFldSrvDadDir As System.Windows.Forms.TextBox
	Public WithEvents txtFldSrvWebDir As System.Windows.Forms.TextBox
	Public WithEvents chkFldSrvDadDir As System.Windows.Forms.CheckBox
	Public WithEvents chkFldSrvWebDir As System.Windows.Forms.CheckBox
	Public WithEvents chkCustUpdAsTrBrArea As System.Windows.Forms.CheckBox
	Public WithEvents cmdFldAppProtcsEdit As System.Windows.Forms.Button
	Public WithEvents cmdFldAppProtcsCreate As System.Windows.Forms.Button
	Public WithEvents cmdFldAppProtcsRemove As System.Windows.Forms.Button
	Public WithEvents chkFldSrvCombinAuth As System.Windows.Forms.CheckBox
	Public WithEvents chkFldActuBetaV As System.Windows.Forms.CheckBox
	Public WithEvents chkCustUpdBetaV As System.Windows.Forms.CheckBox
	Public WithEvents cmdFldAppProtcsRefr As System.Windows.Forms.Button
	Public WithEvents cmdActionAreas As System.Windows.Forms.Button
	Public WithEvents cmdLsvRegister As System.Windows.Forms.Button
	Public WithEvents cmdFldAppSchemasRefr As System.Windows.Forms.Button
	Public WithEvents lblCusInstance As System.Windows.Forms.Label
#End Region

    'flag to avoid screen updates on dynamic reading of values
    'flag to avoid alerts on closing form without changes

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' If AskChangesOnClose returns False, the form stays open. The skip flag is set before
        ' Hide so the close alert is not raised a second time.
        If Not AskChangesOnClose() Then Exit Sub
        mblnSkipCloseAlert = True
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim blnCanceling As Boolean = False
        ' The form must pass the close check before anything is saved. If SaveAppSetts then fails,
        ' the form also stays open so the user can correct the values.
        If Not IsTheClosePossible(blnCanceling, True) Then Exit Sub
        If Not SaveAppSetts() Then Exit Sub
        mblnSkipCloseAlert = True
        Me.Hide()
    End Sub

    Private Sub cmdCusRemoveOtherLang_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCusRemoveOtherLang.Click
        ' SelectedIndex is -1 when no item is selected, so nothing is removed. The list is
        ' refreshed only when the settings object reports that the removal succeeded.
        If Me.lstCusOtherLangs.SelectedIndex >= 0 Then
            If RpTransfer.rpSettings.AppSettings.BasicCustomerRemoveOtherLang(Me.lstCusOtherLangs.Items(Me.lstCusOtherLangs.SelectedIndex)) Then
                RefreshCusOtherLangsList()
            End If
        End If
    End Sub

    Private Sub cmdCusAddOtherLang_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCusAddOtherLang.Click
        If AddNewLangCode() Then
            RefreshCusOtherLangsList()
        End If
    End Sub

    ''' <summary>
    ''' Returns True once a code has been added. Returns False if the user leaves the box empty or
    ''' presses Cancel, since both make InputBox return an empty string. A rejected code shows a
    ''' message and then calls this function again, with a new level of recursion for each
    ''' rejection.
    ''' </summary>
    Private Function AddNewLangCode(Optional ByVal strCode As String = "") As Boolean
        Dim sFunct As String = ""

        sFunct = "frmAppSettsDetail"
        ' The default text is strCode, so on a retry the rejected entry is shown again for the
        ' user to edit.
        strCode = InputBox(RpTransfer.rpLang(sFunct, 52, 5, 1, False, "", False), RpTransfer.rpData.Caption, strCode)

        If strCode = "" Then
            Return False
        End If

        If Not RpTransfer.rpSettings.AppSettings.BasicCustomerAddOtherLang(strCode) Then
            sFunct = "frmAppSettsDetail"
            MsgBox(RpTransfer.rpLang(sFunct, 52, 6, 1, False, "", False), , RpTransfer.rpData.Caption)
            Return AddNewLangCode(strCode)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Every listed panel is hidden first, so only the requested one remains visible. It is placed
    ''' at Top 50 and 10 pixels right of pnlLinks. For example, with pnlLinks at Left 0 and Width
    ''' 150, the panel's Left becomes 160.
    ''' </summary>
    Private Sub ShowPictBox(ByRef pctToShow As Panel)

        pctCompletStop.Visible = False
        pctCompletSyntax.Visible = False
        pctCustomer.Visible = False
        pctDatabase.Visible = False
        pctFoldersOtherApps.Visible = False
        pctFoldersReplicator.Visible = False
        pctFoldersServer.Visible = False
        pctInitsAction.Visible = False
        pctInitsArea.Visible = False
        pctInitsDocument.Visible = False
        pctInitsElement.Visible = False
        pctInitsText.Visible = False
        pctPagesForms.Visible = False
        pctPagesNumbers.Visible = False
        pctPagesOther.Visible = False
        pctServerConfig.Visible = False
        pctCustUpdater.Visible = False
        pctIntraConfig.Visible = False

        pctToShow.Top = 50
        pctToShow.Left = pnlLinks.Left + pnlLinks.Width + 10
        pctToShow.Visible = True

    End Sub

    Private Sub cmbInvElIcon_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbInvElIcon.SelectedIndexChanged
        Dim skipAppSetts As CdatAppSets
        Dim blnTmpStop As Boolean
        ' The previous flag value is kept and restored at the end rather than cleared. This way, a
        ' caller that had already raised the flag still has it raised after this handler returns.
        ' Setting Text can raise change events, and handlers that test the flag then skip writing
        ' the value back.
        blnTmpStop = mblnStopWriteChange
        mblnStopWriteChange = True

        skipAppSetts = RpTransfer.rpSettings.AppSettings

        ' Each index stands for one element type, from 0 to 9. Any other index, such as -1 when
        ' nothing is selected, leaves the text box unchanged.
        Select Case Me.cmbInvElIcon.SelectedIndex
            Case 0
                Me.txtInvElIcon.Text = skipAppSetts.InitElemIconVarc
            Case 1
                Me.txtInvElIcon.Text = skipAppSetts.InitElemIconTime
            Case 2
                Me.txtInvElIcon.Text = skipAppSetts.InitElemIconNum
            Case 3
                Me.txtInvElIcon.Text = skipAppSetts.InitElemIconDate
            Case 4
                Me.txtInvElIcon.Text = skipAppSetts.InitElemIconOpt
            Case 5
                Me.txtInvElIcon.Text = skipAppSetts.InitElemIconCurr
            Case 6
                Me.txtInvElIcon.Text = skipAppSetts.InitElemIconImg
            Case 7
                Me.txtInvElIcon.Text = skipAppSetts.InitElemIconDrd
            Case 8
                Me.txtInvElIcon.Text = skipAppSetts.InitElemIconText
            Case 9
                Me.txtInvElIcon.Text = skipAppSetts.InitElemIconChar
        End Select

        skipAppSetts = Nothing
        mblnStopWriteChange = blnTmpStop
    End Sub

    Private Sub cmbInvElStandLen_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbInvElStandLen.SelectedIndexChanged
        Dim skipAppSetts As CdatAppSets
        Dim blnTmpStop As Boolean
        blnTmpStop = mblnStopWriteChange
        mblnStopWriteChange = True

        skipAppSetts = RpTransfer.rpSettings.AppSettings

        ' Index 2 reads PagesNumberLength instead of an InitElem length. It is also the only
        ' choice that shows the help label. Every other index hides the label, and an index
        ' outside 0 to 4 changes neither the text box nor the label.
        Select Case Me.cmbInvElStandLen.SelectedIndex
            Case 0
                Me.txtInvElStandLen.Text = CStr(skipAppSetts.InitElemStdVarcLen)
                Me.lblInitElStndHelp.Visible = False
            Case 1
                Me.txtInvElStandLen.Text = CStr(skipAppSetts.InitElemStdNumbLen)
                Me.lblInitElStndHelp.Visible = False
            Case 2
                Me.txtInvElStandLen.Text = CStr(skipAppSetts.PagesNumberLength)
                Me.lblInitElStndHelp.Visible = True
            Case 3
                Me.txtInvElStandLen.Text = CStr(skipAppSetts.InitElemStdTextLen)
                Me.lblInitElStndHelp.Visible = False
            Case 4
                Me.txtInvElStandLen.Text = CStr(skipAppSetts.InitElemStdCharLen)
                Me.lblInitElStndHelp.Visible = False
        End Select

        skipAppSetts = Nothing
        mblnStopWriteChange = blnTmpStop
    End Sub

    Private Sub cmbFxnSrvType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFxnSrvType.SelectedIndexChanged
        'No on click, because causes runtime error if changed by program
        If mblnStopWriteChange Then Exit Sub
        ' The stored type is one-based, so combo index 0 is saved as 1 and index 2 as 3. This
        ' value is only written when the change comes from the user and not while the form is
        ' loading values.
        RpTransfer.rpSettings.AppSettings.CreatingDADFxnSrvType = CShort(cmbFxnSrvType.SelectedIndex + 1)
    End Sub

End Class
