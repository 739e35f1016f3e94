Imports System.Linq
Imports Xunit

''' <summary>
''' The create-version wizard (CStepsCreateVersion: completion, DAD, pages, install) on an application made by the
''' new-application wizard, its steps one by one (the completion's own test is in CmpAreaTests), the install on the
''' application-server stand-in, closing the built version and building the next one on the first one's history.
''' The XDS is written as the designer saves it: one document and the users-register document.
''' </summary>
Public Class CreateVersionTests

    Private Const PORT As Integer = 18141
    ''' <summary>Answers for the next message boxes, in turn; with none left, Yes (else OK).</summary>
    Private Shared ReadOnly mqueAnswers As New Queue(Of String)
    ''' <summary>What the message boxes and error windows said while a job ran.</summary>
    Private Shared ReadOnly mlstShown As New List(Of String)

    Private Const SHOP_XDS As String =
        "<XDS><Group_Definitions><DocGroup name='shop' label='Shop'/></Group_Definitions><Final_Definitions><Definition_Group>" &
        "<DocumentDef><name>product</name><label>Product</label><group>shop</group><content>" &
        "<area name='general' label='General'><element name='code' label='Code' data='type:varchar'/><element name='price' label='Price' data='type:number'/></area>" &
        "</content></DocumentDef>{users}</Definition_Group></Final_Definitions></XDS>"
    Private Const USERS_DOC As String =
        "<DocumentDef><name>users</name><label>Users</label><group>shop</group><users-register>true</users-register><content>" &
        "<area name='login' label='Login'><element name='userid' label='User' data='type:varchar' mapp-to-user='userid'/>" &
        "<element name='password' label='Password' data='type:varchar' mapp-to-user='password'/><element name='role' label='Role' data='type:number' mapp-to-user='role'/></area>" &
        "<area name='person' label='Person'><element name='displayname' label='Name' data='type:varchar' mapp-to-user='displayname'/>" &
        "<element name='email' label='E-mail' data='type:varchar' mapp-to-user='email'/><element name='lang' label='Language' data='type:varchar' mapp-to-user='lang'/>" &
        "<element name='mail_profile' label='Mail profile' data='type:key' source='foreign:x_mail_profile:/general/name' mapp-to-user='mail_profile'/></area>" &
        "</content></DocumentDef>"

    ''' <summary>
    ''' Runs objJob while a timer answers message boxes from mqueAnswers, logs in as the stand-in's admin, and closes
    ''' error windows and the settings window the new-application wizard opens at its end, noting what each said.
    ''' </summary>
    Private Shared Sub WithAnswers(ByVal objJob As Action)
        Dim tmr As New Timer With {.Interval = 150}
        AddHandler tmr.Tick,
            Sub(s, e)
                For Each frm As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                    If Not frm.Visible Then Continue For
                    If frm.GetType().Name = "MessageBoxForm" Then
                        Dim strWant As String = If(mqueAnswers.Count > 0, mqueAnswers.Dequeue(), "Yes")
                        Dim lstBtns = frm.Controls.OfType(Of Button)().ToList()
                        mlstShown.Add(String.Join("|", lstBtns.Select(Function(b) b.Text.Replace("&", ""))) & " -> " & strWant)
                        Press(frm, strWant, "OK")
                        Exit Sub
                    ElseIf TypeOf frm Is frmErrorView Then
                        mlstShown.Add("error " & DirectCast(frm, frmErrorView).lblNumber.Text & ": " & DirectCast(frm, frmErrorView).txtError.Text)
                        frm.Close()
                        Exit Sub
                    ElseIf TypeOf frm Is dlgLogin Then
                        DirectCast(frm, dlgLogin).txtLogName.Text = "admin"
                        DirectCast(frm, dlgLogin).txtLogPassword.Text = "admin"
                        DirectCast(frm, dlgLogin).OK_Button.PerformClick()
                        Exit Sub
                    ElseIf TypeOf frm Is frmAppSettsDetail Then
                        frm.Close()
                        Exit Sub
                    End If
                Next
            End Sub
        mlstShown.Clear()
        tmr.Start()
        Try
            objJob()
        Finally
            tmr.Stop()
            mqueAnswers.Clear()
            RpTransfer.rpFrmLdr.WizardStopEvent = False
        End Try
    End Sub

    ''' <summary>The tables of the stand-in's database.</summary>
    Private Shared Function Tables(ByVal srv As AppServerStandIn) As String
        Dim objInfo As New Diagnostics.ProcessStartInfo("mysql", "-N -e ""SHOW TABLES"" " & srv.Database) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using objMysql As Diagnostics.Process = Diagnostics.Process.Start(objInfo)
            Tables = objMysql.StandardOutput.ReadToEnd()
            objMysql.WaitForExit()
        End Using
    End Function

    ''' <summary>
    ''' Starts a wizard as frmMain does and acts on its pages, one action per page shown, with the message boxes
    ''' answered; with no action left it closes the window as a user would. Gives the kinds of the pages acted on.
    ''' </summary>
    Private Shared Function RunWizard(ByVal objWizard As _CStepsCLASS, ByVal ParamArray aobjActs() As Action(Of frmWizard)) As List(Of String)
        Dim lstPages As New List(Of String)
        Dim objActs As New Queue(Of Action(Of frmWizard))(aobjActs)
        Dim tmrAct As New Timer With {.Interval = 150}
        AddHandler tmrAct.Tick,
            Sub(s, e)
                Dim frmWiz As frmWizard = RpTransfer.rpFrmLdr.Wizard
                If Not frmWiz.Visible Then Exit Sub
                lstPages.Add(frmWiz.TypeOfForm)
                If objActs.Count > 0 Then objActs.Dequeue()(frmWiz) Else frmWiz.Close()
            End Sub
        tmrAct.Start()
        WithAnswers(Sub()
                        RpTransfer.rpFrmLdr.Wizard.SetStepReference(objWizard)
                        objWizard.StartWizard(False)
                    End Sub)
        tmrAct.Stop()
        Return lstPages
    End Function

    ''' <summary>
    ''' Runs the create-version wizard as frmMain.cmdAppReplicWizard starts it, acting on its pages: the first with
    ''' "finish on its own", the main XDS, Start. Gives the kinds of the pages acted on.
    ''' </summary>
    Private Shared Function RunCreateVersionWizard(ByVal objWizard As _CStepsCLASS) As List(Of String)
        Return RunWizard(objWizard,
                         Sub(w)
                             w.Check1.Checked = True
                             w.cmdNext.PerformClick()
                         End Sub,
                         Sub(w) w.cmdNext.PerformClick(),
                         Sub(w) w.cmdStartDoing.PerformClick())
    End Function

    ''' <summary>
    ''' A new application "Shop" made by the new-application wizard in a copy of the work folder, with
    ''' its versions list made by answering strFirstVersion to "with an editable first version?", its server at
    ''' strAddress, asking before a version is closed or not; its XDS is the shop XDS, with or without the
    ''' users-register document. Returns the application's folder.
    ''' </summary>
    Friend Shared Function NewShopApp(Optional ByVal strFirstVersion As String = "No", Optional ByVal blnUsers As Boolean = True, Optional ByVal blnConfirmClose As Boolean = False,
                                       Optional ByVal strAddress As String = "https://www.shop.example") As String
        Dim strWf As String = CopyOfWorkFolder()
        Dim strApp As String = strWf & "\shop"
        RpTransfer.rpData.WorkFolder = strWf
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage())
        Assert.True(RpTransfer.rpSettings.NewClientApp(True))
        ' frmMain.cmdIntCerateApp: name, work folder, the two config folders, server address and its two folders, Start;
        ' the updates list is missing: make it (Yes), with an editable first version or not, then the done message
        Dim objNext As Action(Of frmWizard) = Sub(w) w.cmdNext.PerformClick()
        mqueAnswers.Enqueue("Yes")
        mqueAnswers.Enqueue(strFirstVersion)
        RunWizard(New CStepsInitNewApplication,
                  Sub(w)
                      w.Text1.Text = "Shop"
                      w.cmdNext.PerformClick()
                  End Sub,
                  Sub(w)
                      w.Text1.Text = strApp
                      w.cmdNext.PerformClick()
                  End Sub,
                  objNext, objNext,
                  Sub(w)
                      w.Text1.Text = strAddress
                      w.Check2.Checked = blnConfirmClose
                      w.cmdNext.PerformClick()
                  End Sub,
                  objNext, objNext,
                  Sub(w) w.cmdStartDoing.PerformClick())
        RpTransfer.rpSettings.AppSettings.Changed = False
        Assert.True(File.Exists(strApp & "/shop.xcf"), String.Join(vbLf, mlstShown))
        File.WriteAllText(strApp & "/shop.xds", SHOP_XDS.Replace("{users}", If(blnUsers, USERS_DOC, "")))
        Return strApp
    End Function

    ''' <summary>Opens the application and its last version as the wizard's start does, with the shop XDS as input.</summary>
    Friend Shared Sub StartVersion(ByVal strApp As String, Optional ByVal blnOpen As Boolean = True)
        If blnOpen Then
            RpTransfer.rpSettings.AppSettings.Changed = False
            Assert.True(RpTransfer.rpSettings.OpenClientApp(strApp & "\shop.xcf"))
        End If
        With RpTransfer.rpSettings
            Assert.True(.IsPossibleToStartCreation(False), .RpError.Description)
            ' the new-application step gives the first version its XDS; a later one takes it from the wizard's page
            If blnOpen Then Assert.Equal(strApp & "\shop.xds", .ConfigVer.CreationInputsXDSMain)
            .ConfigVer.CreationInputsXDSMain = strApp & "\shop.xds"
        End With
        RpTransfer.rpFrmLdr.Wizard.FormDoing.Create()
    End Sub

    ''' <summary>Runs one step's job as its wizard page does and gives its error.</summary>
    Friend Shared Function RunStep(ByVal objJob As _CMainCLASS) As CError
        WithAnswers(Sub() objJob.StartDoing())
        Return objJob.RpError
    End Function

    Friend Shared Sub AssertDone(ByVal objError As CError)
        Assert.True(objError.Number = 0, objError.Number & " " & objError.Description & vbLf & String.Join(vbLf, mlstShown))
    End Sub

    ''' <summary>The roles window (cmdAppRoleList): add a role, with its secrecy level where given, OK.</summary>
    Private Shared Sub AddRoleInRolesWindow(Optional ByVal strSecrecyLev As String = "")
        WhenShown(Sub()
                      RpTransfer.rpFrmLdr.RolesEdit.cmdAddRole.PerformClick()
                      If strSecrecyLev <> "" Then RpTransfer.rpFrmLdr.RolesEdit.txtSecrecyLev.Text = strSecrecyLev
                      RpTransfer.rpFrmLdr.RolesEdit.cmdOK.PerformClick()
                  End Sub)
        RpTransfer.rpFrmLdr.RolesEdit.ShowDialog()
    End Sub

    ''' <summary>Completion, DAD and pages of the open version, each through its step's job.</summary>
    Private Shared Sub BuildUpToPages()
        AssertDone(RunStep(New CblvCmpMaster))
        AssertDone(RunStep(New CblvCrdMaster))
        AssertDone(RunStep(New CblvCrpMaster))
    End Sub

    Private Shared Function DevFile(ByVal strApp As String, ByVal strVersion As String, ByVal strFile As String) As MSXML2.DOMDocument60
        Dim objDom As New MSXML2.DOMDocument60
        Assert.True(objDom.load(strApp & "\versions\" & strVersion & "\development\" & strFile), strFile)
        Return objDom
    End Function

    <Fact>
    Public Sub DadStepWritesTheTablesTheirMapAndTheUsersRegisterDefinition()
        Dim strApp As String = NewShopApp()
        StartVersion(strApp)
        AssertDone(RunStep(New CblvCmpMaster))
        AssertDone(RunStep(New CblvCrdMaster))
        Assert.Equal("2", RpTransfer.rpSettings.ConfigVer.CreationStatus)
        Dim objDad = DevFile(strApp, "ver01-01-01", "dad.xml")
        Dim objXds = DevFile(strApp, "ver01-01-01", "xds.xml")
        ' the product's price is a field of its table, tied to its element in the XDS
        Dim strPriceId As String = objXds.selectSingleNode("//DocumentDef[name='product']//element[@name='price']/@id").text
        Assert.NotNull(objDad.selectSingleNode("/DAD/DocumentGroup[@name='shop']/document[@name='product']/array[@table='prdc']/field[@name='gnrl_prc' and @d-type='numb(10,0)' and @xds-id='" & strPriceId & "']"))
        ' the mail profile key of the users is an array of its own joined to the system table
        Assert.NotNull(objDad.selectSingleNode("/DAD/DocumentGroup/document[@name='users' and @users-register='true']/array[@source-doc='x_mail_profile' and @foreign-main='True']"))
        ' the history of the first version, with the lengths the next version's DAD reads
        Dim objHist = DevFile(strApp, "ver01-01-01", "history-dad.xml")
        Assert.Equal(CStr(objDad.documentElement.getAttribute("the-biggest-id")), CStr(objHist.documentElement.getAttribute("the-biggest-id")))
        Assert.NotEqual("", CStr(objHist.documentElement.getAttribute("maxlen_f_name")))
        Assert.Equal("users", DevFile(strApp, "ver01-01-01", "users-reg-def.xml").selectSingleNode("/users-reg-def/DocumentDef/name").text)
        Dim strCsv As String = File.ReadAllText(strApp & "/versions/ver01-01-01/development/db-tabs.csv")
        Assert.True(strCsv.Contains("shop;product;prdc;gnrl_prc;numb(10,0);/general/price" & vbLf), strCsv)
    End Sub

    <Fact>
    Public Sub PagesStepWritesTheFilesOfEachRoleAndDocument()
        Dim strApp As String = NewShopApp()
        StartVersion(strApp)
        AddRoleInRolesWindow()
        BuildUpToPages()
        Assert.Equal("4", RpTransfer.rpSettings.ConfigVer.CreationStatus)
        Dim strRole As String = strApp & "/versions/ver01-01-01/roles/R0000001"
        For Each strFile As String In {"menus.xml", "doc-list.xml", "match-docs.xml", "drd-lists.xml", "dad.xml", "select-new-doc.xml", "x_whole_edit/form.xml",
                                       "product/form.xml", "product/new.xml", "product/as-new.xml", "product/html-read.xml", "product/hr-lang.xml", "product/print-temp.xml",
                                       "product/save-elems.xml", "product/info.xml", "users/dsn-temp.xml"}
            Assert.True(File.Exists(strRole & "/" & strFile), strFile)
        Next
        Dim objMatch As New MSXML2.DOMDocument60
        Assert.True(objMatch.load(strRole & "/match-docs.xml"))
        ' product, users and the system documents x_mail_profile, x_item_shared, x_action_register and x_settings (the tools read x_item_shared and x_action_register)
        Assert.Equal(6, objMatch.selectNodes("/role-match/role-doc-list/document[@by-version='01-01-01' and @ed-code>0]").length)
        ' every labelled segment has its own text variable: areas carry ids as elements do
        Dim objLang As New MSXML2.DOMDocument60
        Assert.True(objLang.load(strRole & "/users/hr-lang.xml"))
        Dim lstNames As New List(Of String)
        For Each objVar As MSXML2.IXMLDOMElement In objLang.selectNodes("/*/*")
            lstNames.Add(CStr(objVar.getAttribute("name")))
        Next
        Assert.Equal(lstNames.Count, lstNames.Distinct().Count())
        Assert.Contains("lg_" & DevFile(strApp, "ver01-01-01", "xds.xml").selectSingleNode("//DocumentDef[name='users']/content/area[@name='login']/@id").text & "_lbl", lstNames)
        Assert.Contains("<title>Product</title>", File.ReadAllText(strRole & "/product/form.xml"))
    End Sub

    <Fact>
    Public Sub InstallStepLogsInCopiesIntoTheServersFoldersAndLeavesTheVersionOpenWhenAskedSo()
        Using srv As New AppServerStandIn(PORT, , "bld_cv")
            Dim strApp As String = NewShopApp(blnConfirmClose:=True, strAddress:=srv.Address)
            RpTransfer.rpSettings.AppSettings.Changed = False
            Assert.True(RpTransfer.rpSettings.OpenClientApp(strApp & "\shop.xcf"))
            AddRoleInRolesWindow()
            With RpTransfer.rpSettings.AppSettings
                .BasicServerFoldersWebRoot = srv.DataFolder & "/site"
                .BasicServerFoldersDatabase = srv.DataFolder & "/database"
                .Save()
            End With
            StartVersion(strApp, False)
            BuildUpToPages()
            ' the server runs and the application has its first version: go on (Yes); "close the version now?" No
            mqueAnswers.Enqueue("Yes")
            mqueAnswers.Enqueue("No")
            AssertDone(RunStep(New CblvInsMaster))
            Assert.True(srv.Log.Contains("POST /solve"), srv.Log)
            Assert.Equal({"Yes|No -> Yes", "Yes|No -> No"}, mlstShown)
            Assert.Equal("4", RpTransfer.rpSettings.ConfigVer.CreationStatus)
            Assert.False(RpTransfer.rpSettings.ConfigVer.CreationAutoFinish)
            For Each strFile As String In {"site/roles/R0000001/users/form.xml", "site/roles/R0000001/match-docs.xml", "site/shared/checks/product.check",
                                           "site/versions/ver01-01-01/R0000001/product/print-temp.xml", "database/roles/R0000001/dad.xml"}
                Assert.True(File.Exists(srv.DataFolder & "/" & strFile), strFile)
            Next
            ' the built version still has its role files; cmdAppVersClose closes it
            Assert.True(Directory.Exists(strApp & "/versions/ver01-01-01/roles/R0000001"))
            RpTransfer.rpSettings.CloseLastVersion()
            AssertDone(RpTransfer.rpSettings.RpError)
            Assert.Equal("5", RpTransfer.rpSettings.AppSettings.VersionsLastVersionPropertyValue("status"))
        End Using
    End Sub

    <Fact>
    Public Sub CompletionWithoutAUsersRegisterDocumentGoesOnWithItsTextAndTheDadStepStopsOnIt()
        Dim strApp As String = NewShopApp(blnUsers:=False)
        StartVersion(strApp)
        AssertDone(RunStep(New CblvCmpMaster))
        Assert.Equal("1", RpTransfer.rpSettings.ConfigVer.CreationStatus)
        Assert.Contains(RpTransfer.rpLang("CblvCmpDocumentDefs", 3, 2, 1), RpTransfer.rpFrmLdr.Wizard.List3.Items.Cast(Of String)())
        Dim objError As CError = RunStep(New CblvCrdMaster)
        Assert.Equal(75, CInt(objError.Number))
        Assert.Equal("1", RpTransfer.rpSettings.ConfigVer.CreationStatus)
    End Sub

    <Fact>
    Public Sub NextVersionBuildReadsTheHistoryTheClosedFirstVersionWrote()
        Dim strApp As String = NewShopApp()
        StartVersion(strApp)
        AddRoleInRolesWindow()
        BuildUpToPages()
        Dim objXds1 = DevFile(strApp, "ver01-01-01", "xds.xml")
        ' cmdAppVersClose on the built version
        RpTransfer.rpSettings.CloseLastVersion()
        AssertDone(RpTransfer.rpSettings.RpError)
        Assert.Equal("5", RpTransfer.rpSettings.AppSettings.VersionsLastVersionPropertyValue("status"))
        Dim objHist As New MSXML2.DOMDocument60
        Assert.True(objHist.load(strApp & "\app-data\history-xds.xml"))
        Dim lngBiggest As Long = CLng(objHist.documentElement.getAttribute("the-biggest-id"))
        Assert.True(File.Exists(strApp & "/app-data/history-dad.xml"))
        ' cmdAppVersAdd: the new-version window ends its dialog with OK
        WhenShown(Sub()
                      RpTransfer.rpFrmLdr.NewVersion.txtCaption.Text = "second"
                      RpTransfer.rpFrmLdr.NewVersion.cmbVersionImportance.SelectedIndex = 1
                      RpTransfer.rpFrmLdr.NewVersion.cmdSave.PerformClick()
                  End Sub)
        Assert.True(RpTransfer.rpSettings.EstablishNewVersion())
        Assert.Equal(DialogResult.OK, RpTransfer.rpFrmLdr.NewVersion.DialogResult)
        Assert.Equal("ver01-02-00", RpTransfer.rpSettings.AppSettings.VersionsLastVersionPropertyValue("subfolder"))
        File.WriteAllText(strApp & "/shop.xds", File.ReadAllText(strApp & "/shop.xds").Replace("<element name='price' label='Price' data='type:number'/>", "<element name='price' label='Price' data='type:number'/><element name='stock' label='Stock' data='type:number'/>"))
        StartVersion(strApp, False)
        AssertDone(RunStep(New CblvCmpMaster))
        AssertDone(RunStep(New CblvCrdMaster))
        Dim objXds2 = DevFile(strApp, "ver01-02-00", "xds.xml")
        ' what the first version had keeps its ids; the new element gets one above the history's biggest
        For Each strWay As String In {"//DocumentDef[name='product']/id", "//DocumentDef[name='product']/content/area[@name='general']/@id", "//DocumentDef[name='product']//element[@name='price']/@id"}
            Assert.Equal(objXds1.selectSingleNode(strWay).text, objXds2.selectSingleNode(strWay).text)
        Next
        Dim lngStock As Long = CLng(objXds2.selectSingleNode("//element[@name='stock']/@id").text)
        Assert.True(lngStock > lngBiggest, lngStock & " <= " & lngBiggest)
        ' the DAD keeps the product's table and adds the new field to it
        Dim objDad = DevFile(strApp, "ver01-02-00", "dad.xml")
        Assert.NotNull(objDad.selectSingleNode("//document[@name='product']/array[@table='prdc']/field[@name='gnrl_stck' and @xds-id='" & lngStock & "']"))
        Assert.Equal(DevFile(strApp, "ver01-01-01", "dad.xml").selectSingleNode("//document[@name='product']/array/@id").text, objDad.selectSingleNode("//document[@name='product']/array/@id").text)
    End Sub

    <Fact>
    Public Sub ListMadeWithAnEditableFirstVersionCountsItsBaseVersionAsBuiltSoTheBuildReadsItsHistory()
        Dim strApp As String = NewShopApp("Yes")
        StartVersion(strApp)
        Assert.Equal(2, CInt(RpTransfer.rpSettings.AppSettings.VersionsCount))
        Assert.Equal("ver01-01-02", RpTransfer.rpSettings.AppSettings.VersionsLastVersionPropertyValue("subfolder"))
        Dim objError As CError = RunStep(New CblvCmpMaster)
        Assert.NotEqual(0, CInt(objError.Number))
        Assert.Contains("history-xds.xml", objError.Description)
    End Sub
    <Fact>
    Public Sub WizardBuildsANewApplicationsFirstVersionFromItsXdsToItsInstallOnTheServer()
        Using srv As New AppServerStandIn(PORT, , "bld_cv")
            Dim strApp As String = NewShopApp(strAddress:=srv.Address)
            ' the new application speaks the template's language
            Assert.Equal("cs", RpTransfer.rpSettings.AppSettings.BasicCustomerDefaultLang)
            RpTransfer.rpSettings.AppSettings.Changed = False
            Assert.True(RpTransfer.rpSettings.OpenClientApp(strApp & "\shop.xcf"))
            AddRoleInRolesWindow()
            ' the application settings: the install puts the files into the server's site and database folders,
            ' which the server takes up from there
            With RpTransfer.rpSettings.AppSettings
                .BasicServerFoldersWebRoot = srv.DataFolder & "/site"
                .BasicServerFoldersDatabase = srv.DataFolder & "/database"
                .BasicServerFoldersWebDirVal = srv.DataFolder & "/site"
                .BasicServerFoldersDadDirVal = srv.DataFolder & "/database"
                .Save()
            End With
            Dim objWizard As _CStepsCLASS = New CStepsCreateVersion
            Dim lstPages As List(Of String) = RunCreateVersionWizard(objWizard)
            ' no error on the way; the window closed by the user at the end gives -1, as its close button does
            Assert.Empty(mlstShown.Where(Function(m) m.StartsWith("error")))
            Assert.Equal(-1, CInt(objWizard.RpError.Number))
            Assert.Equal({"info", "findfile", "doing", "doing"}, lstPages)
            ' the install logged in, and closed the version
            Assert.True(srv.Log.Contains("POST /solve"), srv.Log & String.Join(vbLf, mlstShown))
            Assert.Equal("5", RpTransfer.rpSettings.ConfigVer.CreationStatus)
            Assert.Equal("5", RpTransfer.rpSettings.AppSettings.VersionsLastVersionPropertyValue("status"))
            ' what each step left: the complete XDS and the DAD with their history, then the installed files
            For Each strFile As String In {"xds.xml", "dad.xml", "history-xds.xml", "history-dad.xml", "db-tabs.csv"}
                Assert.True(File.Exists(strApp & "/versions/ver01-01-01/development/" & strFile), strFile)
            Next
            For Each strFile As String In {"site/roles/R0000001/product/form.xml", "site/roles/R0000001/product/info.xml", "site/roles/R0000001/menus.xml",
                                           "site/shared/other/intra-sections.xml", "site/versions/vers-actu-list.xml", "database/roles/R0000001/dad.xml", "database/roles/existing-roles.xml"}
                Assert.True(File.Exists(srv.DataFolder & "/" & strFile), strFile)
            Next
            Assert.True(File.Exists(strApp & "/app-data/history-xds.xml"))
            ' the server made the tables of the installed DAD
            Assert.Contains("prdc", Tables(srv))
        End Using
    End Sub

    ''' <summary>
    ''' Documents of the kinds whose files the pages step starts from templates of their own, then the files made
    ''' in the role folder: orders' schemas (xsd-type, protocol-on), a view of orders, a pseudo document of orders,
    ''' a single (a lines row) and a multi (a parts row within a lines row) specific node into orders, a select node (an order,
    ''' showing its lines too); below, the product's interface and mapping and a note in a second language.
    ''' </summary>
    Private Shared ReadOnly KIND_DOCS As String() = {
        "<DocumentDef><name>orders</name><label>Orders</label><group>shop</group><schemas>xsd-type:complete; protocol-on:true</schemas><content>" &
        "<area name='general' label='General'><element name='code' label='Code' data='type:varchar'/></area>" &
        "<area name='lines' label='Lines' repetition='type:user'><element name='item' label='Item' data='type:varchar'/><element name='qty' label='Qty' data='type:number'/>" &
        "<area name='parts' label='Parts' repetition='type:user'><element name='part' label='Part' data='type:varchar'/><element name='size' label='Size' data='type:varchar'/></area></area></content>" &
        "<services><area name='general' label='General'><element name='code' label='Code'/></area><area name='lines' label='Lines'><element name='item' label='Item'/><element name='qty' label='Qty'/><area name='parts' label='Parts'><element name='part' label='Part'/></area></area></services></DocumentDef>",
        "<DocumentDef><name>order_view</name><label>Order view</label><group>shop</group><view-of>orders</view-of><content>" &
        "<area name='general' label='General' view-of='/general'><element name='code' label='Code' view-of='/general/code'/></area></content></DocumentDef>",
        "<DocumentDef><name>order_pseudo</name><label>Order pseudo</label><group>shop</group><pseudo>of:orders;varchar:code</pseudo><content>" &
        "<area name='general' label='General'><element name='code' label='Code' data='type:varchar' pseudo-source='select:orders:/general/code'/></area></content></DocumentDef>",
        "<DocumentDef><name>pick_line</name><label>Pick line</label><group>shop</group><content>" &
        "<area name='general' label='General'><element name='line' label='Line' data='type:key' source='foreign:orders:/lines/item'/>" &
        "<element name='spice' label='Spice' data='type:varchar'><select name='spice_level'><option value='1' content='Mild'/><option value='2' content='Hot'/></select></element></area></content></DocumentDef>",
        "<DocumentDef><name>pick_part</name><label>Pick part</label><group>shop</group><content>" &
        "<area name='general' label='General'><element name='part' label='Part' data='type:key' source='foreign:orders:/lines/parts/part'/></area></content></DocumentDef>",
        "<DocumentDef><name>pick_order</name><label>Pick order</label><group>shop</group><content><area name='general' label='General'>" &
        "<element name='order' label='Order' data='type:key' source='foreign:orders:/general/code' source-behaviour='show-repeats-on-select:true;next-col-list:::/lines/item,::/lines/qty'/></area></content></DocumentDef>"}
    Private Shared ReadOnly KIND_FILES As String() = {"orders/schema.xml", "orders/action-protocol.xml", "order_view/load-view.xml", "order_view/save-view.xml",
                                                      "order_pseudo/load-pseudo.xml", "order_pseudo/save-pseudo.xml", "pick_line/ssn-temp.xml", "pick_part/ssn-temp.xml", "pick_order/dsn-temp.xml",
                                                      "prodintf/intf-src-temp.xml", "product/mapp-get.xml", "product/mapp-set.xml"}

    ''' <summary>The product is mapped to the order of the application erp (its code to the order's number) and has an
    ''' interface prodintf of its code; the XDS gets the interface's definition and a document note in German too.</summary>
    Private Const KIND_PRODUCT As String = "<mapp-to-app application='erp' document='order' purpose='erp'/><services><area name='prodintf' interface='true' take-from='/general'>" &
        "<area name='common' take-from='/x_common'/><area name='goods' take-from='/general'><element name='code'/></area></area></services>"
    Private Const KIND_INTF As String = "<Interface_Definitions><Interface_Defs_Group><InterfaceDef><name>prodintf</name><label>Product interface</label><content>" &
        "<area name='common' take-from='/x_common'/><area name='goods'><element name='code' label='Code' data='type:varchar'/></area></content></InterfaceDef></Interface_Defs_Group></Interface_Definitions>"
    Private Const KIND_NOTE As String = "<DocumentDef><name>note</name><label>Note</label><group>shop</group><lang code='de' label='Notiz'/><content><area name='main' label='Main'>" &
        "<lang code='de' label='Inhalt'/><element name='text' label='Text' data='type:varchar'><lang code='de' label='Wortlaut'/></element></area></content></DocumentDef>"
    Private Const KIND_ORDER_XSD As String = "<xsd:schema xmlns:xsd='http://www.w3.org/2001/XMLSchema'><xsd:element name='order'><xsd:complexType><xsd:sequence>" &
        "<xsd:element name='number' type='xsd:string'/></xsd:sequence></xsd:complexType></xsd:element></xsd:schema>"

    ''' <summary>strXml transformed by the stylesheet in file strXsl.</summary>
    Private Shared Function Transformed(ByVal strXml As String, ByVal strXsl As String) As MSXML2.DOMDocument60
        Dim objIn As New MSXML2.DOMDocument60, objXsl As New MSXML2.DOMDocument60
        Transformed = New MSXML2.DOMDocument60
        Assert.True(objIn.loadXML(strXml) And objXsl.load(strXsl), strXsl)
        objIn.transformNodeToObject(objXsl, Transformed)
    End Function

    <Fact>
    Public Sub PagesAndInstallMakeEachDocumentKindsFilesFromTheTemplates()
        Using srv As New AppServerStandIn(PORT, , "bld_cv")
            Dim strApp As String = NewShopApp(blnConfirmClose:=True, strAddress:=srv.Address)
            File.WriteAllText(strApp & "/shop.xds", SHOP_XDS.Replace("{users}", USERS_DOC).Replace("<content><area name='general'", KIND_PRODUCT & "<content><area name='general'") _
                              .Replace("data='type:varchar'/><element name='price'", "data='type:varchar'><mapp-to ref=':erp:/number'/></element><element name='price'") _
                              .Replace("</Definition_Group>", String.Join("", KIND_DOCS) & KIND_NOTE & "</Definition_Group>").Replace("</XDS>", KIND_INTF & "</XDS>"))
            ' the application settings list erp, whose order its app-types folder describes
            Directory.CreateDirectory(strApp & "/app-types/erp")
            File.WriteAllText(strApp & "/app-types/erp/order.schema", KIND_ORDER_XSD)
            RpTransfer.rpSettings.AppSettings.Changed = False
            Assert.True(RpTransfer.rpSettings.OpenClientApp(strApp & "\shop.xcf"))
            ' two roles seeing the same documents (the first role's level), and German as the application's other language
            AddRoleInRolesWindow()
            AddRoleInRolesWindow("100")
            With RpTransfer.rpSettings.AppSettings
                .SetApplication("erp")
                .BasicCustomerAddOtherLang("de")
                .BasicServerFoldersWebRoot = srv.DataFolder & "/site"
                .BasicServerFoldersDatabase = srv.DataFolder & "/database"
                .Save()
            End With
            ' the install: go on (Yes); close the version now? No, so its role folder stays
            mqueAnswers.Enqueue("Yes")
            mqueAnswers.Enqueue("No")
            RunCreateVersionWizard(New CStepsCreateVersion)
            Assert.False(mlstShown.Any(Function(m) m.StartsWith("error")), String.Join(vbLf, mlstShown))
            For Each strFile As String In KIND_FILES
                Assert.True(File.Exists(strApp & "/versions/ver01-01-01/roles/R0000001/" & strFile), strFile)
                Assert.True(File.Exists(srv.DataFolder & "/site/roles/R0000001/" & strFile), "installed " & strFile)
                ' the second role's documents are the same as the first's: the install takes them from the first's folder
                Assert.True(File.Exists(srv.DataFolder & "/site/roles/R0000002/" & strFile), "installed for R0000002 " & strFile)
            Next
            ' what the interface source, the mapping's get and set and the note's menu stylesheet make
            Dim strSite As String = srv.DataFolder & "/site/roles/R0000001/"
            Const PRODUCT As String = "<document-set><product dkey='5'><general><code>A1</code></general></product></document-set>"
            Assert.Equal("A1", Transformed(PRODUCT, strSite & "prodintf/intf-src-temp.xml").selectSingleNode("/document-set/prodintf[@dkey='5' and @dtype='product']/goods/code").text)
            Assert.Equal("A1", Transformed(PRODUCT, strSite & "product/mapp-get.xml").selectSingleNode("/pack/order/number").text)
            Assert.NotNull(Transformed("<order><number>A1</number></order>", strSite & "product/mapp-set.xml").selectSingleNode("/request/save-document/product"))
            ' the note's menu: the default one, and the German one made by its stylesheet
            Dim strMenu As String = File.ReadAllText(strSite & "note/menus.xml")
            Assert.Contains("label=""Text""", strMenu)
            Assert.Contains("lbl-path=""Note - Main - Text""", strMenu)
            Dim objMenuDe As MSXML2.DOMDocument60 = Transformed(strMenu, strSite & "note/menus-de.xsl")
            Assert.Equal("Wortlaut", objMenuDe.selectSingleNode("//sub[@name='text']/@label").text)
            Assert.Equal("Notiz - Inhalt - Wortlaut", objMenuDe.selectSingleNode("//sub[@name='text']/@lbl-path").text)
            ' the specific-node lists: a cell calls its source element's template (a text's) on that element of the row, which shows the titles
            Dim objOrders As New MSXML2.DOMDocument60, objList As New MSXML2.DOMDocument60
            Assert.True(objOrders.loadXML("<document-set><orders dkey='7'><lines skey='1'><item>Bolt</item><parts skey='2'><part>Head</part><size>M8</size></parts></lines>" &
                                          "<lines skey='3'><item>Nut</item><parts skey='4'><part>Thread</part></parts></lines></orders></document-set>"))
            For Each astrList As String() In {New String() {"pick_line", "Bolt", "Nut"}, New String() {"pick_part", "Head", "Thread"}}
                Assert.Contains("call-template name=""_varc""", File.ReadAllText(strSite & astrList(0) & "/ssn-temp.xml"))
                Assert.True(objList.load(strSite & astrList(0) & "/ssn-temp.xml"))
                Assert.Matches("(?s)>" & astrList(1) & "<.*>" & astrList(2) & "<", objOrders.transformNode(objList))
            Next
            ' pick_line's drop-down: the work table body of the shared styles holds its list's template and the _tops one, which shows an option's content for its value;
            ' pick_order's select list calls _varc_tops and _numb_tops for its columns from orders' repeating lines, and the body's _varc_tops and _numb_tops give the value passed to them
            Assert.Matches("call-template name=""_varc_tops""(?s).*call-template name=""_numb_tops""", File.ReadAllText(strSite & "pick_order/dsn-temp.xml"))
            Dim objBody As New MSXML2.DOMDocument60, objValue As New MSXML2.DOMDocument60
            Assert.True(objBody.load(srv.DataFolder & "/site/shared/styles/work-table-body.xml") And objValue.loadXML("<v>2</v>"))
            Dim objTemps As MSXML2.IXMLDOMNodeList = objBody.selectNodes("/*/*[@name='spice_level' or @name='spice_level_tops' or @name='_varc' or @name='_varc_tops' or @name='_numb_tops']")
            Assert.Equal(5, objTemps.length)
            Assert.True(objBody.loadXML("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>" & objTemps(0).xml & objTemps(1).xml & objTemps(2).xml & objTemps(3).xml & objTemps(4).xml &
                                        "<xsl:template match='/'><xsl:call-template name='spice_level_tops'/>|<xsl:call-template name='_varc_tops'><xsl:with-param name='value' select='v'/></xsl:call-template>|<xsl:call-template name='_numb_tops'><xsl:with-param name='value' select='v'/></xsl:call-template></xsl:template></xsl:stylesheet>"))
            Assert.EndsWith("Hot|2|2", objValue.transformNode(objBody))
        End Using
    End Sub

    ''' <summary>In the complete-XDS window that objOpen opens: the path typed and applied (Enter), then "use".</summary>
    Private Shared Sub PickPath(ByVal objOpen As Control, ByVal strPath As String)
        WhenShown(Sub()
                      RpTransfer.rpFrmLdr.ViewComplXDS.txtPath.Text = strPath
                      RpTransfer.rpFrmLdr.ViewComplXDS.SetViewByPath()
                      Click(RpTransfer.rpFrmLdr.ViewComplXDS.cmdUseRef)
                  End Sub)
        Click(objOpen)
    End Sub

    <Fact>
    Public Sub SqlSelectMakerJoinsAForeignDocumentOnTheKeyColumnTheDadNames()
        Using srv As New AppServerStandIn(PORT, , "bld_cv")
            Dim strApp As String = NewShopApp(strAddress:=srv.Address)
            StartVersion(strApp)
            AddRoleInRolesWindow()
            BuildUpToPages()
            RpTransfer.rpData.SubfldOfSelectVers = "ver01-01-01"
            RpTransfer.rpFrmLdr.ViewComplXDSLoaded = False   ' a complete-XDS window of this application's version, as after a start
            ' frmMain.cmdAppSQL: userid and mail_profile of users, the latter joined to x_mail_profile's name; make the query; close (save? No)
            Dim strSql As String = "", objFindError As Exception = Nothing
            WhenShown(Sub()
                          With Global.sellaVan.My.MyProject.Forms.frmSqlSelectMaker
                              PickPath(.cmdAdd, "users/login/userid")
                              PickPath(.cmdAdd, "users/person/mail_profile")
                              PickPath(.cmdJoinFrgn, "x_mail_profile/general/name")
                              Click(.cmdMakeQry)
                              strSql = .txtResultSelect.Text
                              objFindError = Record.Exception(Sub() .txtFindName.Text = "users'")   ' a search with an apostrophe finds nothing
                              Click(.cmdClose)
                          End With
                      End Sub)
            mqueAnswers.Enqueue("No")
            Using objWindows As New WindowsSeen, frm As New frmMain
                WithAnswers(Sub() Click(frm.cmdAppSQL))
            End Using
            RpTransfer.rpFrmLdr.ViewComplXDSLoaded = False   ' disposed with the windows seen
            Assert.Null(objFindError)
            Dim strKey As String = DevFile(strApp, "ver01-01-01", "dad.xml").selectSingleNode("//document[@name='users']/array[@foreign-main='True']/@join-key").text
            Assert.Matches("ON T\w+\.pdk = T\w+\." & strKey & "\s*$", strSql)
            ' the query runs on the server's tables made by the DAD update of the role's DAD
            srv.RoleDad(Xml.Linq.XElement.Load(strApp & "/versions/ver01-01-01/roles/R0000001/dad.xml"))
            Dim objClient As New CDatClient With {.FxnServerAddress = srv.Address}
            Assert.True(objClient.SendDadUpdate(True), objClient.sError)
            Assert.NotNull(objClient.GetFxnSqlQryResult(strSql, , True))
            Assert.Equal("", objClient.sError)
        End Using
    End Sub

    <Fact>
    Public Sub InstallThatFailsAtTheEndOfTheWizardsRunShowsItsErrorAndLeavesTheVersionOpen()
        Dim strApp As String = NewShopApp(blnConfirmClose:=True)
        RpTransfer.rpSettings.AppSettings.Changed = False
        Assert.True(RpTransfer.rpSettings.OpenClientApp(strApp & "\shop.xcf"))
        AddRoleInRolesWindow()
        ' the install's database folder left empty
        RpTransfer.rpSettings.AppSettings.BasicServerFoldersWebRoot = Left(strApp, InStrRev(strApp, "\")) & "srv\site"
        RpTransfer.rpSettings.AppSettings.BasicServerFoldersDatabase = ""
        RpTransfer.rpSettings.AppSettings.Save()
        Dim objWizard As _CStepsCLASS = New CStepsCreateVersion
        RunCreateVersionWizard(objWizard)
        ' the DAD and pages steps, run on their own while their pages were built, read done
        Dim aobjSteps() As _CStepCLASS = DirectCast(GetType(CStepsCreateVersion).GetField("mobjMainSteps", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(objWizard), _CStepCLASS())
        Assert.Equal({"done", "done"}, {aobjSteps(1).Status, aobjSteps(2).Status})
        Assert.Equal({"error 500"}, mlstShown.Where(Function(m) m.StartsWith("error")).Select(Function(m) Left(m, 9)))
        Assert.False(RpTransfer.rpFrmLdr.Wizard.Visible)
        ' the next run stops at each page instead of repeating the install on its own
        Assert.False(RpTransfer.rpSettings.ConfigVer.CreationAutoFinish)
        Assert.Equal("4", RpTransfer.rpSettings.ConfigVer.CreationStatus)
        Assert.Equal("4", RpTransfer.rpSettings.AppSettings.VersionsLastVersionPropertyValue("status"))
    End Sub

    ''' <summary>
    ''' Orders with repeating lines; pick_order's select list shows a column of the lines before one of the order's general
    ''' area, both shown by the text template (_varc_tops, then _varc).
    ''' </summary>
    Private Const SELECT_DOCS As String =
        "<DocumentDef><name>orders</name><label>Orders</label><group>shop</group><content>" &
        "<area name='general' label='General'><element name='code' label='Code' data='type:varchar'/></area>" &
        "<area name='lines' label='Lines' repetition='type:user'><element name='item' label='Item' data='type:varchar'/></area></content>" &
        "<services><area name='general' label='General'><element name='code' label='Code'/></area><area name='lines' label='Lines'><element name='item' label='Item'/></area></services></DocumentDef>" &
        "<DocumentDef><name>pick_order</name><label>Pick order</label><group>shop</group><content><area name='general' label='General'>" &
        "<element name='order' label='Order' data='type:key' source='foreign:orders:/general/code' source-behaviour='show-repeats-on-select:true;next-col-list:::/lines/item,::/general/code'/></area></content></DocumentDef>"

    <Fact>
    Public Sub PagesStepGivesEachTemplateASelectListCallsAndTheActionParamsLabelsToTheLanguageDefinition()
        Dim strApp As String = NewShopApp()
        ' the product has an action with a param in its cba
        File.WriteAllText(strApp & "/shop.xds", SHOP_XDS.Replace("{users}", USERS_DOC & SELECT_DOCS) _
                          .Replace("data='type:number'/></area></content>", "data='type:number'/></area></content><cba><action name='recalc' label='Recalc'><param name='rate' label='Rate' type='number'/></action></cba>"))
        StartVersion(strApp)
        AddRoleInRolesWindow()
        BuildUpToPages()
        Dim strRole As String = strApp & "/versions/ver01-01-01/roles/R0000001/"
        ' every template the select list calls is in its stylesheet
        Dim objDsn As New MSXML2.DOMDocument60
        Assert.True(objDsn.load(strRole & "pick_order/dsn-temp.xml"))
        Dim lstCalled As New List(Of String)
        For Each objCall As MSXML2.IXMLDOMElement In objDsn.selectNodes("//*[local-name()='call-template']")
            lstCalled.Add(CStr(objCall.getAttribute("name")))
        Next
        Assert.Contains("_varc_tops", lstCalled)
        Assert.Contains("_varc", lstCalled)
        For Each strName As String In lstCalled
            Assert.NotNull(objDsn.selectSingleNode("/*/*[local-name()='template' and @name='" & strName & "']"))
        Next
        ' the param's label is in the action's entry of the language definition, and the role's XDS keeps the action as it was
        Dim objLang As New MSXML2.DOMDocument60
        Assert.True(objLang.load(strRole & "product/brimeria-lang.xml"))
        Assert.NotNull(objLang.selectSingleNode("//*[local-name()='actions']/*[local-name()='lang' and @name='recalc']/*[local-name()='lang' and @name='rate' and @label='Rate']"))
        Dim objRoleXds As New MSXML2.DOMDocument60
        Assert.True(objRoleXds.load(strRole & "role.xds"))
        Assert.Equal(1, objRoleXds.selectNodes("//DocumentDef[name='product']/cba/action[@name='recalc']/*").length)
    End Sub

End Class
