' Backs the settings detail form's closing path: validates the application settings, then offers
' to save, reload or cancel before the form may close. FormClosing calls IsTheClosePossible, which
' checks ID ranges, the customer web URI and the updater list, then calls AskChangesOnClose. A Yes
' there runs validation again without asking, then saves; a No reloads. Option Compare Text makes
' every string comparison in this file case-insensitive.
Option Compare Text
Imports MSXML2
Partial Friend Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form

#Region "Main Panel"

    Private Sub txtCmpNmsMinLength_TextChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles txtCmpNmsMinLength.TextChanged
        ' While this flag is set, edits in the box are not written to the settings.
        If mblnStopWriteChange Then Exit Sub
        ' The text is read as a Long and range-checked first, so CShort below cannot overflow; for
        ' example "40000" exceeds 32767 and leaves the setting unchanged.
        Dim lngMinLength As Long = rpU.ConvStrToLngLng(txtCmpNmsMinLength.Text)
        If lngMinLength < Short.MinValue Or lngMinLength > Short.MaxValue Then Exit Sub
        rpSettings.AppSettings.SyntaxNamesMinLength = CShort(lngMinLength)
        'nothing more needed, because no calculation needed
    End Sub

#End Region

    Private Sub BrowseFolder(ByRef txtFolderWay As System.Windows.Forms.TextBox, _
                             ByRef strCaption As String)

        ' Binds the given text box to the shared folder picker, sets its caption, then shows it.
        With rpData.FolderSelect
            .BindedTextBox = txtFolderWay
            .Text = strCaption
            .ShowSpec(False)
        End With

    End Sub

    ''' <summary>
    ''' Returns False through every Exit Function, since that is a Boolean's default, and True only
    ''' after all checks pass. Each failed check shows one message and stops at the first fault
    ''' found.
    ''' </summary>
    Private Function IsTheClosePossible(Optional ByRef blnAskAndSaveOnChange As Boolean = False, _
                                        Optional ByRef blnSkipSaveAsk As Boolean = False) As Boolean

        Dim strBasicCustomerWebURI As String

        'some options have to be right
        If (rpSettings.AppSettings.SyntaxOtherStartXdsId < 10000000 _
        Or rpSettings.AppSettings.SyntaxOtherStartXdsId > 89999999) Then
            ' Accepts only eight-digit starts from 10000000 to 89999999; for example 9999999 or
            ' 90000000 is rejected.
            MsgBox(rpLang("frmAppSettsDetail", 2, 7, 1, False, "", False), vbOKOnly, rpData.Caption)
            Exit Function
        End If
        If (rpSettings.AppSettings.CreatingDADStartNumber < 100000 _
        Or rpSettings.AppSettings.CreatingDADStartNumber > 899999) Then
            ' Accepts only six-digit starts from 100000 to 899999.
            MsgBox(rpLang("frmAppSettsDetail", 2, 8, 1, False, "", False), vbOKOnly, rpData.Caption)
            Exit Function
        End If

        'if the customer web uri did not end with a / do it now
        strBasicCustomerWebURI = LCase(Trim(rpSettings.AppSettings.BasicCustomerWebURI))
        If strBasicCustomerWebURI <> "" Then
            If Strings.Left(strBasicCustomerWebURI, 7) <> "http://" And Strings.Left(strBasicCustomerWebURI, 8) <> "https://" Then
                MsgBox(rpLang("frmAppSettsDetail", 2, 10, 1, False, "", False), vbOKOnly, rpData.Caption)
                Exit Function
            Else
                ' A trailing slash is added before splitting so the part counts below hold either
                ' way.
                If Strings.Right(strBasicCustomerWebURI, 1) <> "/" Then strBasicCustomerWebURI = strBasicCustomerWebURI & "/"
                'then url and domain have to have the right amount of parts
                Dim arsUrl() As String = Split(strBasicCustomerWebURI, "/")
                Dim arsDomain() As String = Split(strBasicCustomerWebURI, ".")
                If UBound(arsUrl) <> 3 Or UBound(arsDomain) <> 2 Then
                    MsgBox(rpLang("frmAppSettsDetail", 2, 9, 1, False, "", False), vbOKOnly, rpData.Caption)
                    Exit Function
                End If
                'if this new version is different from the one in the app then also write it to the app
                If strBasicCustomerWebURI <> rpSettings.AppSettings.BasicCustomerWebURI Then
                    ' Under Option Compare Text a change of letter case alone is not a difference,
                    ' so only an added slash or trimmed spaces are written back.
                    rpSettings.AppSettings.BasicCustomerWebURI = strBasicCustomerWebURI
                End If
            End If
        Else
            MsgBox(rpLang("frmAppSettsDetail", 2, 11, 1, False, "", False), vbOKOnly, rpData.Caption)
            Exit Function
        End If

        'check for extreme parameters that can result in a stall if uncared
        Dim ixeUpdaterList As IXMLDOMNodeList = rpSettings.AppSettings.CustUpdaterGetNodeList()
        Dim extXeUpdater As IXMLDOMElement
        If Not (ixeUpdaterList Is Nothing) Then
            For Each extXeUpdater In ixeUpdaterList
                If Not rpU.IsItValidQName(extXeUpdater.getAttribute("name"), False, False, False) _
                Or Not rpU.IsItValidQName(extXeUpdater.getAttribute("area"), False, False, True) Then
                    MsgBox(rpLang("frmAppSettsDetail", 5, 8, 1, False, "", False) & " " & extXeUpdater.getAttribute("name") & " ~ " & extXeUpdater.getAttribute("area"), vbOKOnly, rpData.Caption)
                    Exit Function
                End If
                ' Only earlier siblings are searched, so the first updater with a name passes and
                ' each later repeat is reported.
                If Not (extXeUpdater.selectSingleNode("preceding-sibling::updater[@name='" & extXeUpdater.getAttribute("name") & "']") Is Nothing) Then
                    MsgBox(rpLang("frmAppSettsDetail", 5, 11, 1, False, "", False) & " " & extXeUpdater.getAttribute("name") & " ~ " & extXeUpdater.getAttribute("area"), vbOKOnly, rpData.Caption)
                    Exit Function
                End If
                ' The server is lower-cased first, so "HTTP" and "https" both pass.
                If Not rpU.StartsWith(LCase(extXeUpdater.getAttribute("server")), "http") Then
                    MsgBox(rpLang("frmAppSettsDetail", 5, 9, 1, False, "", False), vbOKOnly, rpData.Caption)
                    Exit Function
                End If
                ' The target must start with "/" and be more than a lone "/" once trimmed.
                If Not rpU.StartsWith(extXeUpdater.getAttribute("target"), "/") _
                Or Trim(extXeUpdater.getAttribute("target")) = "/" Then
                    MsgBox(rpLang("frmAppSettsDetail", 5, 10, 1, False, "", False), vbOKOnly, rpData.Caption)
                    Exit Function
                End If
            Next
        End If

        ' With the skip flag set, validation alone decides, so the nested call from
        ' AskChangesOnClose does not ask again.
        If (Not blnSkipSaveAsk _
        AndAlso Not AskChangesOnClose()) Then
            Exit Function
        End If

        Return True

    End Function
    Private Function AskChangesOnClose() As Boolean

        ' With no changes the close goes ahead at once; otherwise the flag is set, and FormClosing
        ' cancels its next pass when it sees it and clears it.
        If rpSettings.AppSettings.Changed Then
            mblnCloseQry = True
            Select Case MsgBox(rpLang("frmAppSettsDetail", 2, 12, 1, False, "", False), _
                               vbYesNoCancel, rpData.Caption)
                Case MsgBoxResult.Yes
                    ' Validation is run again before saving, and any failure in it or in the save
                    ' keeps the form open.
                    If Not IsTheClosePossible(blnSkipSaveAsk:=True) _
                    OrElse Not SaveAppSetts() Then
                        Return False
                    End If
                    Return True
                Case MsgBoxResult.No
                    ' Choosing No discards the edits by reloading; Cancel or closing the box falls
                    ' to Case Else and keeps the form open.
                    If Not ReloadAppSetts() Then Return False
                    Return True
                Case Else
                    Return False
            End Select
        Else
            Return True
        End If

    End Function
    Private Function ReloadAppSetts() As Boolean
        ' An empty path means the settings were never stored, so fresh ones are created instead of
        ' reloaded. After a failure, answering Yes still returns True, and No returns False.
        If rpSettings.AppSettings.FolderAndFile = "" Then
            If Not rpSettings.NewClientApp(True) Then
                If MsgBox(rpLang("frmAppSettsDetail", 2, 13, 1, False, "", False) & vbCrLf & vbCrLf & rpLang("frmAppSettsDetail", 2, 13, 2, False, "", False), vbYesNo, rpData.Caption) = MsgBoxResult.No Then
                    Exit Function
                End If
            End If
        Else
            If Not rpSettings.ReloadClientApp() Then
                If MsgBox(rpLang("frmAppSettsDetail", 3, 1, 1, False, "", False) & vbCrLf & vbCrLf & rpLang("frmAppSettsDetail", 3, 1, 2, False, "", False), vbYesNo, rpData.Caption) = MsgBoxResult.No Then
                    Exit Function
                End If
            End If
        End If
        Return True
    End Function
    Private Function SaveAppSetts() As Boolean
        ' With no path yet, the save-as path is used and its failure returns False without asking.
        If rpSettings.AppSettings.FolderAndFile = "" Then
            If Not rpSettings.SaveClientAppAs() Then
                Exit Function
            End If
        Else
            If Not rpSettings.SaveAppAndVersionSetts() Then
                ' After a failed save, answering Yes still returns True and lets the close go on.
                If MsgBox(rpLang("frmAppSettsDetail", 3, 2, 1, False, "", False) & vbCrLf & vbCrLf & rpLang("frmAppSettsDetail", 3, 2, 2, False, "", False), vbYesNo, rpData.Caption) = MsgBoxResult.No Then
                    Exit Function
                End If
            End If
        End If
        Return True
    End Function

    Private Sub frmAppSettsDetail_FormClosing(ByVal Sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' A flag left set by AskChangesOnClose cancels this close once and is cleared.
        If mblnCloseQry Then
            'reset the close query flag
            mblnCloseQry = False
            'stop the form from being closed
            e.Cancel = True
            Exit Sub
        End If

        'check the settings and ask to save changes if needed
        If Not IsTheClosePossible(Not mblnSkipCloseAlert, mblnSkipCloseAlert) Then
            'stop the form from being closed
            e.Cancel = True
        End If

        ' The skip flag is cleared after every attempt, so it affects only one close.
        mblnSkipCloseAlert = False

    End Sub

End Class
