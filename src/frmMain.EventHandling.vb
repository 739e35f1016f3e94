Option Compare Text

Imports System.IO
Imports MSXML2

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the main window's commands for opening and closing an application's settings and for
    ''' working on its versions. Each command calls into rpSettings, then reads rpSettings.RpError:
    ''' a zero Number lets the view be refreshed, and any other value goes to ReadPossibleError.
    ''' Opening pairs a file dialog with a retry that, on error 3, lets the user pick a shared
    ''' folder first. Closing tears down the child windows and the client session before the
    ''' settings are released. Restoring copies a chosen version's .xds files back to the locations
    ''' recorded inside each file.
    ''' </summary>
    Public WithEvents cmdAppRcgViewer As System.Windows.Forms.Button
    Public WithEvents cmdIntOpenAppItem As System.Windows.Forms.Button
    Public WithEvents cmdIntRemoveLast As System.Windows.Forms.Button
    Public WithEvents cmdIntAbout As System.Windows.Forms.Button
    Public WithEvents cmdIntCerateApp As System.Windows.Forms.Button
    Public WithEvents txtHidden As System.Windows.Forms.TextBox
    Public WithEvents cmdAppVersBack As System.Windows.Forms.Button
    Public WithEvents cmdIntOpenLastApp As System.Windows.Forms.Button
    Public WithEvents fmrFileChecker As System.Windows.Forms.Timer
    Public WithEvents cmdAppIntranet As System.Windows.Forms.Button
    Public WithEvents cmdAppQuavarelTools As System.Windows.Forms.Button

#Region "Open App Settings"
    Private Function OpenAppSettings() As Boolean

        Dim strFile As String
        strFile = ChooseFile(rpLang("frmMain", 1, 1, 1, False, "", False), "", "", rpLang("frmMain", 1, 1, 2, False, "", False), False)

        ' ChooseFile gives "" on Cancel and after an exception, so nothing is opened then.
        If strFile = "" Then Exit Function

        OpeningAppSettings(strFile)

    End Function

    ''' <summary>
    ''' On success the view is rebuilt and the file is added to the recent-app list. Error 3 leads
    ''' to a folder question and a recursive retry, which repeats as long as error 3 comes back and
    ''' the user answers Yes.
    ''' </summary>
    Private Function OpeningAppSettings(ByRef strDestin As String) As Boolean

        If rpSettings.OpenClientApp(strDestin, "") Then

            RefreshView(False)

            ' Pending messages are processed so the rebuilt view can repaint before the recent-app
            ' entry is written.
            System.Windows.Forms.Application.DoEvents()

            ' The entry is recorded only after a successful open, together with the customer name
            ' and division.
            Call rpData.InitLastAppSettFile(strDestin, rpSettings.AppSettings.BasicCustomerName, rpSettings.AppSettings.BasicCustomerDivision)

            Return True

        Else

            If rpSettings.RpError.Number = 3 Then

                ' The error is cleared first, so the retry starts without it.
                rpSettings.RpError.Number = 0

                If MsgBox(rpLang("frmMain", 1, 2, 1, False, "", False) + rpLang("frmMain", 1, 2, 2, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.No Then Exit Function

                'Select shared intranet 
                rpData.FolderSelect.SelectedFolder = rpSettings.AppSettings.BasicReplicFoldersSystem
                rpData.FolderSelect.Text = rpLang("frmMain", 1, 3, 1, False, "", False)
                ' If the folder dialog is cancelled, the old folder is kept, but the settings are
                ' still saved and the open is still retried.
                If rpData.FolderSelect.ShowSpec(True) Then

                    rpSettings.AppSettings.BasicReplicFoldersSystem = rpData.FolderSelect.SelectedFolder

                End If

                rpSettings.AppSettings.Save("")

                'recursive call
                Return OpeningAppSettings(strDestin)

            Else

                Call ReadPossibleError(rpSettings.RpError)

            End If

        End If


    End Function

    ''' <summary>
    ''' Forms are destroyed and windows hidden, and the client logs out, before CloseClientApp runs.
    ''' The steps after that run whether or not the close succeeded.
    ''' </summary>
    Private Function CloseAppSettings() As Boolean

        rpFrmLdr.DestroyAllForms()
        IntranetHide()

        XdsDsgHide()

        ToolsHide()

        If rpU.ClientOnLine Then Call rpU.ClientLogOut()

        If Not rpSettings.CloseClientApp Then
            CloseAppSettings = False
        Else
            Me.Text = rpData.Caption

            CloseAppSettings = True
        End If

        rpData.FnListElem = Nothing

        Call ReadPossibleError(rpSettings.RpError)

        Call HideAppUpdateAlert()
        RefreshView(False)

    End Function

#End Region

#Region "Open Versions Upper"

    Private Sub RemoveLastVersion()
        ' The version is removed only on Yes, and the view is refreshed only when no error was
        ' set.
        If MsgBox(rpLang("frmMain", 1, 5, 1, False, "", False) + _
                vbNewLine + vbNewLine + _
                rpLang("frmMain", 1, 5, 2, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then

            rpSettings.RemoveLastVersion()

            If rpSettings.RpError.Number = 0 Then
                RefreshView(False)
            End If

            Call ReadPossibleError(rpSettings.RpError)

        End If
    End Sub

    ''' <summary>
    ''' The restore needs a selected version that is not the last one. It lists that version's .xds
    ''' input files, asks for confirmation, and writes each one to the folder and name given by its
    ''' own attributes.
    ''' </summary>
    Private Sub VersionXdsRestore()

        Dim strFile As String = "",
            OUTxml As New CdatXML,
            strIDFromXML As String,
            strSubFolderFromXML As String,
            lngFiles As Long = 0

        If rpData.SubfldOfSelectVers = "" Then
            MsgBox(rpLang("frmMain", 4, 7, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        ' For example, with VersionsCount 1, or with the last version selected, the restore is
        ' refused.
        If rpSettings.AppSettings.VersionsCount <= 1 Or rpData.SubfldOfSelectVers = rpSettings.AppSettings.VersionsLastVersionPropertyValue("subfolder") Then
            MsgBox(rpLang("frmMain", 4, 10, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        Dim logStrDir As String = rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & rpData.SubfldOfSelectVers & "\" & rpSettings.System_Renamed.SfDevelop & "\" & rpSettings.System_Renamed.SfInput

        Try
            ' Dir with a pattern starts the listing. Each later Dir() without arguments returns
            ' the next match, and "" ends it.
            strFile = Dir(logStrDir & "\*.xds")
        Catch ex2 As Exception
            MsgBox(rpLang("frmMain", 5, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End Try


        Dim arrVLFiles() As String = New String() {},
            arrVINFiles() As String = New String() {}

        While strFile <> ""
            rpU.AddStringToArray(arrVLFiles, strFile, True, False, False)

            lngFiles = lngFiles + 1

            Try
                ' An exception in the middle of the listing ends the loop, keeping the files found
                ' so far.
                strFile = Dir()
            Catch ex As Exception
                strFile = ""
            End Try

        End While

        If lngFiles = 0 Then
            MsgBox(rpLang("frmMain", 5, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        ' Only Yes goes on. No and Cancel both stop.
        If Not MsgBox(rpLang("frmMain", 4, 11, 1, False, "", False) + vbNewLine + vbNewLine + "   " + Join(arrVLFiles, vbNewLine + "   "), MsgBoxStyle.YesNoCancel, rpData.Caption) = MsgBoxResult.Yes Then
            Exit Sub
        End If

        For f = 0 To (lngFiles - 1)

            ' Files are processed one at a time, and the first failure stops the loop. Files
            ' already written stay in place.
            If Not OUTxml.LoadDom(logStrDir & "\" & arrVLFiles(f)) Then
                MsgBox(rpLang("frmMain", 5, 3, 1, False, "", False) & logStrDir & "\" & arrVLFiles(f) & rpLang("frmMain", 5, 3, 2, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Sub
            End If

            strSubFolderFromXML = rpU.GetAttribute(OUTxml.DocumentElement, "source-folder-ref")
            strIDFromXML = rpU.GetAttribute(OUTxml.DocumentElement, "source-file-name")

            ' A file without both attributes has no target, so the restore stops there.
            If strIDFromXML = "" Or strSubFolderFromXML = "" Then
                MsgBox(rpLang("frmMain", 5, 4, 1, False, "", False) & logStrDir & "\" & arrVLFiles(f) & rpLang("frmMain", 5, 4, 2, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Sub
            End If

            If Not OUTxml.SaveAs(strSubFolderFromXML & "\" & strIDFromXML) Then
                MsgBox(rpLang("frmMain", 5, 5, 1, False, "", False) & logStrDir & "\" & arrVLFiles(f) & rpLang("frmMain", 5, 5, 2, False, "", False) & strSubFolderFromXML & "\" & strIDFromXML, MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Sub
            End If

            ' Target paths are collected for the summary message.
            rpU.AddStringToArray(arrVINFiles, strSubFolderFromXML & "\" & strIDFromXML, False, False, False)

        Next

        MsgBox(rpLang("frmMain", 5, 6, 1, False, "", False) & lngFiles & rpLang("frmMain", 5, 6, 2, False, "", False) + _
        vbNewLine + vbNewLine + _
              rpLang("frmMain", 5, 7, 1, False, "", False) + _
        vbNewLine + "  " + Join(arrVINFiles, vbNewLine + "  "), MsgBoxStyle.OkOnly, rpData.Caption)

    End Sub

    Private Sub CloseLastVersion()

        If MsgBox(rpLang("frmMain", 1, 6, 1, False, "", False) + _
              vbNewLine + vbNewLine + _
                     rpLang("frmMain", 1, 6, 2, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then

            'replication would follow
            If Not rpFrmLdr.Opening.Visible Then
                rpFrmLdr.Opening.ProcedeShow("close-last-version")
            Else
                'waiting for finnish replication
                rpSettings.CloseLastVersion()
            End If

            If rpSettings.RpError.Number = 0 Then
                RefreshView(False)
            End If

            Call ReadPossibleError(rpSettings.RpError)

        End If

    End Sub

    Private Sub EditLastVersion()

        ' A version is created only when the NewVersion form's result is "create", and that
        ' comparison ignores case. Unlike EstablishNewVersion, there is no refresh before that.
        rpSettings.EditLastVersion()

        If rpSettings.RpError.Number = 0 Then
            If rpFrmLdr.NewVersion.Result = "create" Then
                CreateVersion(False)
            End If
        Else
            Call ReadPossibleError(rpSettings.RpError)
        End If

    End Sub

    Public Sub AddLastVersionToWindowList()
        ' The view is rebuilt with the version list, so the newest version ends up selected in the
        ' combo.
        RefreshView(False)
    End Sub

    Private Sub EstablishNewVersion()
        rpSettings.EstablishNewVersion()

        ' The view is refreshed before CreateVersion, so the new version is already listed.
        If rpSettings.RpError.Number = 0 Then
            RefreshView(False)
            If rpFrmLdr.NewVersion.Result = "create" Then
                CreateVersion(False)
            End If
        Else
            Call ReadPossibleError(rpSettings.RpError)
        End If

    End Sub

#End Region

#Region "Tree View Events"
#End Region


End Class
