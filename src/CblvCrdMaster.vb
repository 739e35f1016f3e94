' Runs one creation pass for the wizard. StartDoing registers this instance, stamps the last
' version's create time and calls CreateDAD; afterwards it logs any error left in mobjError.
' CreateDAD sets up the protocol and checks the creation status through StatusCorrect. It then
' compiles with a CblvCrdConvertor and branches on whether the version changed, reporting each
' step to the main form's wizard list. Every failure exits early, so later steps assume the
' earlier ones succeeded.
Option Compare Text

Partial Friend Class CblvCrdMaster
    Implements _CMainCLASS

    ''' <summary>
    ''' Shared error record: StatusCorrect fills it, and failures from the convertor or settings are
    ''' adopted into it; StartDoing reads it after CreateDAD returns.
    ''' </summary>
    Private mobjError As New CError
    Private mobjDatDAD As New CdatDAD
    Private mlngNewHistId As Integer

    Private Sub _CMainCLASS_ShowDetails() Implements _CMainCLASS.ShowDetails
    End Sub

    Private Sub _CMainCLASS_StartDoing() Implements _CMainCLASS.StartDoing
        ' Set before CreateDAD so the global points at this instance for the whole run.
        rpCreatingDADs = Me

        With rpSettings.AppSettings
            ' Local time, 24-hour clock, no time zone part.
            .VersionsLastVersionSetProperty(
                        "create-time",
                        Format(Now(), "yyyy-MM-ddTHH:mm:ss"))
        End With

        CreateDAD()

        ' A protocol line is written only when an error number was recorded and protocol output is
        ' enabled.
        If mobjError.Number <> 0 And rpSettings.ConfigVer.CreationDoProtocol Then
            rpFrmLdr.Wizard.FormDoing.ProtocolObj.AddLine(mobjError.Description, False, "")
        End If

    End Sub

    Public Sub CreateDAD()
        Dim pobjConvertor As CblvCrdConvertor

        Dim pprtProtocolObj As New CDatTxtProtocol
        ' The protocol object is assigned even when protocol output is off; only its Destination
        ' is left unset then.
        rpFrmLdr.Wizard.FormDoing.DoProtocol = rpSettings.ConfigVer.CreationDoProtocol
        If rpSettings.ConfigVer.CreationDoProtocol Then
            pprtProtocolObj.Destination = rpSettings.ConfigVer.FoldersDevelopment + "\" + rpSettings.System_Renamed.FlDevlProtocol
        End If
        rpFrmLdr.Wizard.FormDoing.ProtocolObj = pprtProtocolObj

        ' On failure mobjError already holds the reason, which StartDoing then logs.
        If Not Me.StatusCorrect() Then
            Exit Sub
        End If
        ' Status "1" is the only value StatusCorrect accepts, so it is prepared only after that
        ' check passes.
        rpSettings.PrepareCreateStatus("1")

        rpFrmLdr.Wizard.AllowInterupt()

        pobjConvertor = New CblvCrdConvertor

        frmMain.WizardAddDoneItem(rpLang("CblvCrdMaster", 1, 1, 1, False, "", False))
        frmMain.WizardAddDoneItem(rpLang("CblvCrdMaster", 1, 2, 1, False, "", False))

        ' In update-only mode the LBO configuration must load before compiling; its error is
        ' prefixed with a message from the CblvCmpMaster text section.
        If rpSettings.ConfigVer.CreationUpdateOnly Then

            If rpSettings.ConfigVerLbo.Load("", "", True) = False Then
                mobjError.AdoptContent(rpSettings.ConfigVerLbo.RpError)
                mobjError.Description = rpLang("CblvCmpMaster", 1, 2, 1, False, "", False) + mobjError.Description
                Exit Sub
            End If
        End If

        frmMain.WizardAddDoneItem(rpLang("CblvCrdMaster", 1, 4, 1, False, "", False))

        ' On a failed compile the last wizard item is replaced with a message that embeds the
        ' error number, and no later step runs.
        If pobjConvertor.Compile = False Then
            mobjError.AdoptContent(pobjConvertor.RpError)
            frmMain.WizardChangeLastItem(
                        rpLang("CblvCrdMaster", 1, 5, 1, False, "", False) +
                        CStr(mobjError.Number) +
                        rpLang("CblvCrdMaster", 1, 5, 2, False, "", False))
        Else

            frmMain.WizardChangeLastItem(rpLang("CblvCrdMaster", 1, 6, 1, False, "", False))

            ' Without changes, the last version's DAD is used instead of renumbering; with
            ' changes, the DADs are renumbered against the convertor's input XDS.
            If pobjConvertor.AnyChangesInVersionDAD = False Then
                If Me.UseLastVersionDAD = False Then
                    frmMain.WizardAddDoneItem(
                                rpLang("CblvCrdMaster", 1, 5, 1, False, "", False) +
                                CStr(mobjError.Number) +
                                rpLang("CblvCrdMaster", 1, 5, 2, False, "", False))
                    Exit Sub
                End If
            Else
                If CheckAndRenumberDADs(pobjConvertor.InputXdsDom) = False Then
                    frmMain.WizardAddDoneItem(
                                rpLang("CblvCrdMaster", 1, 5, 1, False, "", False) +
                                CStr(mobjError.Number) +
                                rpLang("CblvCrdMaster", 1, 5, 2, False, "", False))
                    Exit Sub
                End If

                ' A cloned setup with at most one version stops here with status "5" and the
                ' wizard hidden, before any XDS marking; errors from hiding are ignored.
                If rpSettings.AppSettings.VersionsCloned And rpSettings.AppSettings.VersionsCount <= 1 Then
                    frmMain.WizardAddDoneItem(rpLang("CblvCrdMaster", 1, 12, 1, False, "", False))
                    rpSettings.SetCreationStatus("5", False)

                    Try
                        rpFrmLdr.Wizard.Hide()
                    Catch ex As Exception

                    End Try

                    Exit Sub
                End If
            End If

            ' Reached from both branches, so the XDS is marked whether or not the version changed.
            If MarkDADInXDS(pobjConvertor.InputXdsDom) = False Then
                frmMain.WizardAddDoneItem(
                            rpLang("CblvCrdMaster", 1, 5, 1, False, "", False) +
                            CStr(mobjError.Number) +
                            rpLang("CblvCrdMaster", 1, 5, 2, False, "", False))
                Exit Sub
            End If

            ' History pruning runs only for a cloned setup with exactly two versions.
            If rpSettings.AppSettings.VersionsCloned And rpSettings.AppSettings.VersionsCount = 2 Then
                If Me.RemoveOffItemsFromHistory = False Then Exit Sub
            End If

            ' Status "2" is set only after marking succeeded, and before the CSV map step.
            rpSettings.SetStatusDone("2")

            ' The same change flag picks the CSV map source: the last version's map, or a newly
            ' built table map.
            If pobjConvertor.AnyChangesInVersionDAD = False Then
                If Me.UseLastVersionCsvMap = False Then
                    frmMain.WizardAddDoneItem(
                                rpLang("CblvCrdMaster", 1, 5, 1, False, "", False) +
                                CStr(mobjError.Number) +
                                rpLang("CblvCrdMaster", 1, 5, 2, False, "", False))
                    Exit Sub
                End If
            Else
                If Me.MakeDbTabsCsvMap = False Then
                    frmMain.WizardAddDoneItem(
                                rpLang("CblvCrdMaster", 1, 5, 1, False, "", False) +
                                CStr(mobjError.Number) +
                                rpLang("CblvCrdMaster", 1, 5, 2, False, "", False))
                    Exit Sub
                End If
            End If

            frmMain.WizardAddDoneItem(rpLang("CblvCrdMaster", 1, 12, 1, False, "", False))

        End If

    End Sub

    ''' <summary>
    ''' Only status "1" passes: "0" fails with error 131, and any other value fails with 134.
    ''' </summary>
    Private Function StatusCorrect() As Boolean

        If rpSettings.ConfigVer.CreationStatus = "0" Then
            'CreationStatus = 0	Waiting
            With mobjError
                .ClassName = "CblvCrdMaster"
                .Description = rpLang("CblvCrdMaster", 1, 13, 1, False, "", False)
                .Number = 131
                .ProcedureName = "StatusCorrect"
            End With
            Return False
        ElseIf rpSettings.ConfigVer.CreationStatus <> "1" Then
            'CreationStatus = 1 Done/partialy-Optimize
            With mobjError
                .ClassName = "CblvCrdMaster"
                .Description = rpLang("CblvCrdMaster", 2, 1, 1, False, "", False)
                .Number = 134
                .ProcedureName = "StatusCorrect"
            End With
            Return False
        End If

        Return True
    End Function

End Class
