Imports Xunit

''' <summary>
''' The login, help, LSV register, virtual x-items and version XDS compare windows, opened as
''' their callers open them; a timer acts in the modal window as the user would.
''' </summary>
Public Class FormsTests

    Private Shared mstrApp As String

    ''' <summary>
    ''' Opens an application with two versions (made once): the shipped system.xcf, an XDS per
    ''' version and a small XDS schema (label is a deep-change parameter).
    ''' </summary>
    Private Shared Function OpenTestApp() As String
        ' The folder is built only on the first call and reused by every later test, so files
        ' written by earlier tests stay in it.
        If mstrApp = "" Then MakeTestApp()
        ' Each step that alters AppSettings is followed by clearing Changed, so the test starts
        ' with no pending change recorded.
        Assert.True(RpTransfer.rpSettings.System_Renamed.Load(mstrApp))
        RpTransfer.rpSettings.AppSettings.Changed = False
        Assert.True(RpTransfer.rpSettings.OpenClientApp(mstrApp & "\app.xml"))
        ' app.xml leaves the system replicator folder as an empty element, so it is pointed at the
        ' test folder after the file is opened.
        RpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem = mstrApp
        RpTransfer.rpSettings.AppSettings.Changed = False
        Return mstrApp
    End Function

    Private Shared Sub MakeTestApp()
        ' A GUID in "N" format (32 hex digits, no hyphens) keeps this run's folder apart from
        ' other runs in the temp folder.
        mstrApp = Path.Combine(Path.GetTempPath(), "sv-forms-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mstrApp & "/xds-designer")
        File.Copy(Path.Combine(ShippedWorkFolder(), "system.xcf"), mstrApp & "/system.xcf")
        ' Both name and label are child elements, and only label is marked deep-chng; this is why
        ' a changed label shows up as a deep change in the compare test.
        File.WriteAllText(mstrApp & "/xds-designer/xds-design-schema.xml", "<xds-schema><properties><name><child-of as='element'/></name><label deep-chng='true'><child-of as='element'/></label></properties></xds-schema>")
        ' The application, versions and server folders all sit under the test folder, and the name
        ' limits (3 to 64 characters) admit the 4- and 5-letter names used by the tests.
        File.WriteAllText(mstrApp & "/app.xml", "<application_settings><basic><replicator-folders><app-syst>" & mstrApp & "\app</app-syst><versions>" & mstrApp & "\vers</versions><system/></replicator-folders><server-folders><srv-name>" & mstrApp & "\srv</srv-name></server-folders></basic>" &
                          "<syntax><names><min-length>3</min-length><max-length>64</max-length><capital-letters>false</capital-letters><underscore-valid>true</underscore-valid></names></syntax></application_settings>")
        Directory.CreateDirectory(mstrApp & "/vers/v1/development")
        Directory.CreateDirectory(mstrApp & "/vers/v2/development")
        ' v1 is listed before v2, so v2 is the last version.
        File.WriteAllText(mstrApp & "/vers/updates-list.xml", "<updates-list><versions><version code='1-0-0' caption='first' subfolder='v1'/><version code='1-0-1' caption='second' subfolder='v2'/></versions></updates-list>")
        File.WriteAllText(mstrApp & "/vers/v1/development/xds.xml", "<XDS><Group_Definitions/><Element_Templates><Element_Defs_Group><ElementDef><name>alpha</name><label>A</label></ElementDef><ElementDef><name>beta</name><label>B</label></ElementDef></Element_Defs_Group></Element_Templates><Area_Templates/><Document_Templates/><Final_Definitions/><Interface_Definitions/></XDS>")
        ' Compared with v1: alpha's label changes from A to A2, beta is unchanged and gamma is
        ' new. That gives exactly the two entries expected in the compare test, and no entry for
        ' beta.
        File.WriteAllText(mstrApp & "/vers/v2/development/xds.xml", "<XDS><Group_Definitions/><Element_Templates><Element_Defs_Group><ElementDef><name>alpha</name><label>A2</label></ElementDef><ElementDef><name>beta</name><label>B</label></ElementDef><ElementDef><name>gamma</name><label>G</label></ElementDef></Element_Defs_Group></Element_Templates><Area_Templates/><Document_Templates/><Final_Definitions/><Interface_Definitions/></XDS>")
    End Sub

    <Fact>
    Public Sub LoginDialogHandsBackTheTypedCredentialsOnlyOnOK()
        Dim dlg As New dlgLogin
        ' The server address is set before the dialog opens and checked after OK, which shows the
        ' dialog leaves it alone.
        dlg.SrvAdddress = "https://srv.example"
        ' A preset log name lets the check after OK show that the typed name replaced it.
        dlg.LogName = "old"
        WhenShown(Sub()
                      dlg.txtLogName.Text = "anna"
                      dlg.txtLogPassword.Text = "secret"
                      dlg.OK_Button.PerformClick()
                  End Sub)
        ' ShowDialog blocks until the window closes, so the actions must be queued before this
        ' call.
        dlg.ShowDialog()
        Assert.Equal(DialogResult.OK, dlg.DialogResult)
        Assert.Equal("anna", dlg.LogName)
        Assert.Equal("secret", dlg.LogPassword)
        Assert.Equal("https://srv.example", dlg.SrvAdddress)
        ' shown again as CDatClient does: the boxes show the kept values, Cancel changes nothing
        WhenShown(Sub()
                      ' The box shows the name kept from the first OK, not the preset value.
                      Assert.Equal("anna", dlg.txtLogName.Text)
                      dlg.txtLogName.Text = "eve"
                      dlg.Cancel_Button.PerformClick()
                  End Sub)
        dlg.ShowDialog()
        Assert.Equal(DialogResult.Cancel, dlg.DialogResult)
        Assert.Equal("anna", dlg.LogName)
    End Sub

    <Fact>
    Public Sub HelpPageIsModalAndDropsAnEarlierResult()
        ' A unique page file whose title holds the value the help window should return.
        Dim strPage As String = Path.Combine(Path.GetTempPath(), "sv-help-" & Guid.NewGuid().ToString("N") & ".htm")
        File.WriteAllText(strPage, "<html><head><title>true|icons-01</title></head><body/></html>")
        ' A stale result is planted first, so the final check shows that showing a page does not
        ' leave an earlier value in place.
        sellaVan.My.MyProject.Forms.frmMain.HelpRestVal = "true|stale-01"
        WhenShown(Sub()
                      Assert.True(RpTransfer.rpFrmLdr.Help.Visible)
                      RpTransfer.rpFrmLdr.Help.Close()
                  End Sub)
        ' ShowPage returns only after the window is closed, which is why it is not visible right
        ' after this call.
        RpTransfer.rpFrmLdr.Help.ShowPage(strPage & "?type")
        Assert.False(RpTransfer.rpFrmLdr.Help.Visible)
        Assert.NotEqual("true|stale-01", sellaVan.My.MyProject.Forms.frmMain.HelpRestVal)
    End Sub

    <Fact>
    Public Sub LsvRegisterSetsTheValueOfTheChosenName()
        OpenTestApp()
        With RpTransfer.rpSettings.AppSettings
            ' The name is registered before the dialog opens, so it is in the dialog's list.
            .LsvRegsAdd("speed")
            WhenShown(Sub()
                          With sellaVan.My.MyProject.Forms.dlgLsvRegister
                              Assert.Contains("speed", .lstNames.Items.Cast(Of String)())
                              .lstNames.SelectedItem = "speed"
                              .txtValue.Text = "42"
                              .OK_Button.PerformClick()
                          End With
                      End Sub)
            sellaVan.My.MyProject.Forms.dlgLsvRegister.ShowDialog()
            Assert.Equal("42", .LsvRegsGetValueByName("speed", "value"))
        End With
    End Sub

    <Fact>
    Public Sub VirtualXitemsListIsSavedByTheDialogItself()
        Dim strFile As String = OpenTestApp() & "/app/app-data/virtual-x-items.xml"
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        ' The single x-item has no value attribute. The test makes no save call of its own, so the
        ' value found in the file afterwards was written by the dialog.
        File.WriteAllText(strFile, "<virtual-x-items><x-item name='kntk'/></virtual-x-items>")
        WhenShown(Sub()
                      With sellaVan.My.MyProject.Forms.dlgVirtualXitems
                          .lstNames.SelectedItem = "kntk"
                          .txtValue.Text = "contact"
                          .OK_Button.PerformClick()
                      End With
                  End Sub)
        sellaVan.My.MyProject.Forms.dlgVirtualXitems.ShowDialog()
        Assert.Contains("value=""contact""", File.ReadAllText(strFile))
    End Sub

    <Fact>
    Public Sub VersionCompareListsTheMarkedDefinitionsAndKeepsTheLastXds()
        Dim strLastXds As String = OpenTestApp() & "/vers/v2/development/xds.xml"
        ' The last version's XDS text is kept so it can be checked as unchanged once the window
        ' closes.
        Dim strBefore As String = File.ReadAllText(strLastXds)
        Dim strItems() As String = Nothing
        WhenShown(Sub()
                      With RpTransfer.rpFrmLdr.VersXDSCompare
                          .cmdCompare.PerformClick()
                          ' The list is copied while the window is still open, before Close.
                          strItems = .lstChanges.Items.Cast(Of String)().ToArray()
                          .cmdClose.PerformClick()
                      End With
                  End Sub)
        RpTransfer.rpFrmLdr.VersXDSCompare.ShowDialog()
        ' Two entries, traced from the two XDS files: alpha with a changed deep-change label, and
        ' the new gamma.
        Assert.Equal(2, strItems.Length)
        Assert.Contains("ElementDef - alpha  update=properties  deep-chng", strItems(0))
        Assert.Contains("ElementDef - gamma  update=new", strItems(1))
        ' the comparator saves the marked XDS as the last version's; the window puts it back
        Assert.Equal(strBefore, File.ReadAllText(strLastXds))
    End Sub

    <Fact>
    Public Sub VarOptionsKeepTheEditsAcrossTheDropdownToggleAndShowTheNextStepsOwn()
        Dim frm As frmActVarOptions = RpTransfer.rpFrmLdr.ActVarOptions
        ' as frmActStep's options button opens it
        frm.Options = "a:Alpha" : frm.DocRefType = False : frm.UseOpts = True
        WhenShown(Sub()
                      frm.txtOption.Text = "Beta" : frm.txtValue.Text = "b"
                      frm.cmdAdd.PerformClick()
                      ' Turning the dropdown option off and on again must not drop the entry just
                      ' added.
                      Click(frm.chkUseSelect)
                      Click(frm.chkUseSelect)
                      frm.cmdOK.PerformClick()
                  End Sub)
        frm.ShowDialog()
        Assert.Equal("a:Alpha|b:Beta", frm.Options)
        ' the next step's options, without the dropdown
        frm.Options = "x:Xray" : frm.UseOpts = False
        WhenShown(Sub() frm.cmdOK.PerformClick())
        frm.ShowDialog()
        Assert.Equal("x:Xray", frm.Options)
        frm.Dispose()
        ' The form comes from the shared loader, so the loaded flag is cleared after the form is
        ' disposed.
        RpTransfer.rpFrmLdr.ActVarOptionsLoaded = False
    End Sub

    <Fact>
    Public Sub ActionTestDisablesTheStepsOfAProcedureWhoseSettingsDoNotParse()
        Dim strDefs As String = OpenTestApp() & "/app/" & RpTransfer.rpSettings.System_Renamed.SfActions & "/" & RpTransfer.rpSettings.System_Renamed.SfTransforms & "/"
        Dim strSettings As String = "/settings." & RpTransfer.rpSettings.System_Renamed.FlxTestSuffix
        ' Both procedures start with settings that parse, so both are listed when the window
        ' opens.
        For Each strName As String In {"good", "bad"}
            Directory.CreateDirectory(strDefs & strName)
            File.WriteAllText(strDefs & strName & strSettings, "<action-steps label='' notes=''/>")
        Next
        Dim frm As frmActionTest = RpTransfer.rpFrmLdr.ActionTest
        Dim objErr As Exception = Nothing
        Dim blnAdd As Boolean = True
        Using New Answerer
            WhenShown(Sub()
                          ' The bad settings are broken only after the window is shown, so the
                          ' parse failure is met on selection rather than on load.
                          File.WriteAllText(strDefs & "bad" & strSettings, "<action-steps")
                          Try
                              ' Selecting good first makes the later selection of bad a real
                              ' change of selection.
                              frm.lstActions.SelectedItem = "good"
                              frm.lstActions.SelectedItem = "bad"
                          Catch ex As Exception
                              ' Any exception is kept instead of being rethrown, so the window
                              ' still closes; the check after closing requires that none was
                              ' thrown.
                              objErr = ex
                          End Try
                          ' The Add button's state is read while the unparsable procedure is
                          ' selected, and is expected to be disabled.
                          blnAdd = frm.cmdAdd.Enabled
                          frm.cmdClose.PerformClick()
                      End Sub)
            frm.ShowDialog()
        End Using
        frm.Dispose()
        RpTransfer.rpFrmLdr.ActionTestLoaded = False
        Assert.Null(objErr)
        Assert.False(blnAdd)
    End Sub

End Class
