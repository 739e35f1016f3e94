Imports Xunit

''' <summary>
''' The shipped work folder as the start reads it, and the build settings of a version
''' (CdatConfigVer): written when a version added from the main window is first opened in the XDS
''' designer, read back when the application is opened again.
''' </summary>
Public Class ConfigVerTests

    <Fact>
    Public Sub StartReadsTheShippedWorkFolder()
        RpTransfer.rpData.WorkFolder = CopyOfWorkFolder()
        RpTransfer.rpSettings.FusInfoReload()
        With RpTransfer.rpSettings
            Assert.True(.LoadSystemAndLanguage())
            Assert.True(.LangLoaded)
            Assert.Equal("config-version.xml", .System.FlDevlConfigVer)
            Assert.Equal("development", .System.SfDevelop)
            Assert.InRange(.FusReplicatorVersion, 1213121L, 3333330L)
            Assert.False(.FusAnyUpdateError)
            Assert.False(.FusAnyInstallError)
        End With
    End Sub

    <Fact>
    Public Sub AddedVersionIsWrittenAndReadBackByTheDesignerStart()
        Dim strWf As String = CopyOfWorkFolder()
        Dim strApp As String = strWf & "\app"
        Directory.CreateDirectory(strApp & "/vers")
        File.WriteAllText(strApp & "/vers/updates-list.xml", "<updates-list><versions/></updates-list>")
        File.WriteAllText(strApp & "/app.xml", "<application_settings><basic><customer><name>c</name></customer>" &
                          "<replicator-folders><app-syst>" & strApp & "</app-syst><versions>" & strApp & "\vers</versions><system/>" &
                          "</replicator-folders><server-folders/></basic><versions/></application_settings>")
        RpTransfer.rpData.WorkFolder = strWf
        With RpTransfer.rpSettings
            Assert.True(.LoadSystemAndLanguage())
            .AppSettings.Changed = False   ' nothing unsaved from other tests, as at a start
            Assert.True(.OpenClientApp(strApp & "\app.xml"))
            ' the main window's "add version" button, saved in the new-version window
            WhenShown(Sub()
                          RpTransfer.rpFrmLdr.NewVersion.txtCaption.Text = "first"
                          RpTransfer.rpFrmLdr.NewVersion.cmbVersionImportance.SelectedIndex = 0
                          RpTransfer.rpFrmLdr.NewVersion.cmdSave.PerformClick()
                      End Sub)
            Assert.True(.EstablishNewVersion())
            ' the XDS designer's start writes the file
            Assert.True(.IsPossibleToStartCreation(False))
            Assert.True(File.Exists(strWf & "/app/vers/ver01-00-00/development/config-version.xml"))
            ' opened again, the designer's start reads it back
            Assert.True(.OpenClientApp(strApp & "\app.xml"))
            Assert.False(.ConfigVer.Loaded)
            Assert.True(.IsPossibleToStartCreation(False))
            Assert.True(.ConfigVer.Loaded)
            Assert.Equal("01-00-00", .ConfigVer.WholeVersCode)
            Assert.Equal(strApp & "\vers\ver01-00-00\development", .ConfigVer.FoldersDevelopment)
            Assert.Equal(strApp & "\*.xds", .ConfigVer.CreationInputsXDSMain)
            Assert.Equal(0S, .ConfigVer.CreationStatusForSteps)
        End With
    End Sub

    <Fact>
    Public Sub BuildResumesAtTheStepOfTheStatus()
        Dim objConfigVer As New CdatConfigVer
        objConfigVer.SetAsNew()
        ' statuses 0..5: XDS compile, DAD create, (cloud distribution), pages, install, closed
        Dim intSteps() As Short = {0, 1, 2, 2, 3, 3}
        For intStatus As Integer = 0 To 5
            objConfigVer.CreationStatus = CStr(intStatus)
            Assert.Equal(intSteps(intStatus), objConfigVer.CreationStatusForSteps)
        Next
    End Sub

    <Fact>
    Public Sub UpdateOnlyBuildSelectsTheUpdatingDocumentsAndTheirViewedTypes()
        Dim objConfigVer As New CdatConfigVer
        Dim objXds As New MSXML2.DOMDocument60
        objConfigVer.SetAsNew()
        Assert.Equal("", objConfigVer.UpdateCondition)
        Assert.Equal(-1, UBound(objConfigVer.ChangedDocTypes))
        objConfigVer.CreationUpdateOnly = True
        objXds.loadXML("<XDS><Final_Definitions><Definition_Group>" &
                       "<DocumentDef updating=''><name>a</name><view-of>b</view-of></DocumentDef>" &
                       "<DocumentDef><name>b</name></DocumentDef>" &
                       "<DocumentDef updating=''><name>c</name><view-of>a</view-of></DocumentDef>" &
                       "</Definition_Group></Final_Definitions></XDS>")
        Assert.Equal(2, objXds.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & objConfigVer.UpdateCondition).length)
        objConfigVer.SetNoneUpdatingDbTypesOfUpdViews(objXds)
        Assert.Equal(New String() {"b"}, objConfigVer.NoneUpdatingDbTypesOfUpdViews)
    End Sub

End Class
