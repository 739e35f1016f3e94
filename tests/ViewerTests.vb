Imports System.Linq
Imports Xunit

''' <summary>
''' The main window's viewers, run as its buttons run them: each prepares its data from the open
''' application and shows a page of the work folder's viewer folder in the help window. Under Mono
''' the help window renders nothing, so what is checked is what the program prepared for the page
''' and which page it opened (the help window's caption until a page's own title replaces it).
''' The application's folders are given to the program rooted at "\", as a user gives them here.
''' </summary>
Public Class ViewerTests

    Private Const VER As String = "ver01-01-01"
    ''' <summary>The test's folder as the program is given it ("\tmp\...") and as the test reads it ("/tmp/...").</summary>
    Private Shared mstrRoot, mstrRootIO As String

    Private Shared ReadOnly Property Main As frmMain
        Get
            Return sellaVan.My.MyProject.Forms.frmMain
        End Get
    End Property

    Private Shared Function ForIO(ByVal strPath As String) As String
        Return strPath.Replace("\"c, "/"c)
    End Function

    ''' <summary>
    ''' Opens the application "shop" (made once, laid out as the program lays it out) from a copy of
    ''' the shipped work folder: its app-data holds the history DAD and XDS; its one version holds
    ''' an error list, its config-version, its complete XDS and the role "admin" with two documents.
    ''' </summary>
    Private Shared Sub OpenTestApp()
        If mstrRoot = "" Then MakeTestApp()
        RpTransfer.rpData.WorkFolder = mstrRoot & "\wf"
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage())
        RpTransfer.rpSettings.AppSettings.Changed = False
        Assert.True(RpTransfer.rpSettings.OpenClientApp(mstrRoot & "\shop\shop.xcf"))
        RpTransfer.rpSettings.AppSettings.Changed = False
    End Sub

    Private Shared Sub MakeTestApp()
        mstrRootIO = Path.Combine(Path.GetTempPath(), "sv-viewers-" & Guid.NewGuid().ToString("N"))
        mstrRoot = mstrRootIO.Replace("/"c, "\"c)
        CopyOfWorkFolder(mstrRootIO & "/wf")
        Dim strApp As String = mstrRootIO & "/shop"
        Dim strVer As String = strApp & "/versions/" & VER
        For Each strFolder In {"/app-data", "/versions/" & VER & "/development", "/versions/" & VER & "/roles/admin/orders", "/versions/" & VER & "/roles/admin/invoices"}
            Directory.CreateDirectory(strApp & strFolder)
        Next
        File.WriteAllText(strApp & "/shop.xcf", "<application_settings><basic><replicator-folders><app-syst>" & mstrRoot & "\shop</app-syst><versions>" & mstrRoot & "\shop\versions</versions><system/></replicator-folders></basic></application_settings>")
        File.WriteAllText(strApp & "/app-data/history-dad.xml", "<DAD><DocumentGroup name='main'><document name='orders'><array id='a1' name='orders'><field name='pdk'/></array></document></DocumentGroup></DAD>")
        File.WriteAllText(strApp & "/app-data/history-xds.xml", "<XDS><Final_Definitions><Definition_Group><DocumentDef from-version='01-01-01'><name>orders</name><content><area name='head'/></content></DocumentDef></Definition_Group></Final_Definitions></XDS>")
        File.WriteAllText(strApp & "/versions/updates-list.xml", "<updates-list><versions><version caption='first' major='01' minor='01' revision='01' status='0' subfolder='" & VER & "' location='" & mstrRoot & "\shop\versions\" & VER & "'/></versions></updates-list>")
        File.WriteAllText(strVer & "/development/error-list.xml", "<error-list><error date='2026-12-15' number='82' class-name='CblvCmpInstruction' description='no such element'/></error-list>")
        File.WriteAllText(strVer & "/development/config-version.xml", "<config-version><creation><status>0</status></creation></config-version>")
        File.WriteAllText(strVer & "/development/xds.xml", "<XDS><Final_Definitions><Definition_Group><DocumentDef><name>orders</name><content><area name='head'/></content></DocumentDef><DocumentDef><name>invoices</name><content/></DocumentDef></Definition_Group></Final_Definitions></XDS>")
        File.WriteAllText(strVer & "/roles/admin/doc-list.xml", "<document-list><document name='orders'/><document name='invoices'/></document-list>")
        ' the role's XDS under the name the pages step gives it (system.xcf's output/roles/xds)
        Dim docSystem As New Xml.XmlDocument
        docSystem.Load(mstrRootIO & "/wf/system.xcf")
        File.WriteAllText(strVer & "/roles/admin/" & docSystem.SelectSingleNode("/system_settings/files/output/roles/xds").InnerText, "<XDS><Final_Definitions><Definition_Group><DocumentDef><name>orders</name></DocumentDef></Definition_Group></Final_Definitions></XDS>")
        File.WriteAllText(strVer & "/roles/admin/orders/structure.xml", "<structure/>")
        File.WriteAllText(strVer & "/roles/admin/orders/form.xml", "<form/>")
    End Sub

    ''' <summary>
    ''' Runs objAct, which ends in the help window, and gives back the file of the page the help
    ''' window was opened on (closing it), or "message:" when a message box came instead.
    ''' </summary>
    Private Shared Function PageShown(ByVal objAct As Action) As String
        Dim strShown As String = ""
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick,
            Sub(s, e)
                For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If frm.Visible AndAlso frm.GetType().Name = "MessageBoxForm" Then
                        tmr.Stop()
                        strShown = "message:"
                        Press(frm)
                        Exit Sub
                    End If
                Next
                If RpTransfer.rpFrmLdr.Help.Visible Then
                    tmr.Stop()
                    strShown = New Uri(RpTransfer.rpFrmLdr.Help.Text).LocalPath
                    RpTransfer.rpFrmLdr.Help.Close()
                End If
            End Sub
        tmr.Start()
        objAct()
        tmr.Stop()
        Return strShown
    End Function

    Private Shared Function InitPreview(ByVal strAttr As String) As String
        Dim doc As New Xml.XmlDocument
        doc.Load(mstrRootIO & "/wf/viewer/init-preview.xml")
        Return doc.DocumentElement.GetAttribute(strAttr)
    End Function

    Private Shared Function ViewerPage(ByVal strName As String) As String
        Dim strPage As String = mstrRootIO & "/wf/viewer/" & strName
        Assert.True(File.Exists(strPage), strPage)
        Return strPage
    End Function

    <Fact>
    Public Sub ErrorDadXdsAndSettingsViewersNameTheApplicationsFilesAndShowTheirPages()
        OpenTestApp()
        Assert.Equal(ViewerPage("error-preview.htm"), PageShown(Sub() Click(Main.cmdAppErrors)))
        ' the error page reads the version's error list beside it, under the name init-preview gives
        Assert.Equal("error-list.xml", InitPreview("err-file"))
        Assert.Equal(File.ReadAllText(mstrRootIO & "/shop/versions/" & VER & "/development/error-list.xml"), File.ReadAllText(mstrRootIO & "/wf/viewer/error-list.xml"))

        Assert.Equal(ViewerPage("dad-preview.htm"), PageShown(Sub() Click(Main.cmdAppDadViewer)))
        Assert.Equal(mstrRoot & "\shop\app-data\history-dad.xml", InitPreview("dad-destin"))
        Assert.Equal(ViewerPage("xds-preview.htm"), PageShown(Sub() Click(Main.cmdAppXdsViewer)))
        Assert.Equal(mstrRoot & "\shop\app-data\history-xds.xml", InitPreview("xds-destin"))

        Assert.Equal(ViewerPage("settings-preview.htm"), PageShown(Sub() Click(Main.cmdAppSettingsViewer)))
        For Each strAttr In {"dad-destin", "xds-destin", "sett-destin-syst", "sett-destin-app", "sett-destin-ver"}
            Assert.True(File.Exists(ForIO(InitPreview(strAttr))), strAttr & " " & InitPreview(strAttr))
        Next
        Assert.Equal(mstrRoot & "\wf\system.xcf", InitPreview("sett-destin-syst"))
        Assert.Equal(mstrRoot & "\shop\shop.xcf", InitPreview("sett-destin-app"))
        Assert.Equal(mstrRoot & "\shop\versions\" & VER & "\development\config-version.xml", InitPreview("sett-destin-ver"))
    End Sub

    <Fact>
    Public Sub FunctionsViewShowsTheShippedListThatTheFunctionCheckReads()
        OpenTestApp()
        Assert.Equal(ForIO(mstrRoot & "\wf\functions.xml"), PageShown(Sub() Click(Main.cmdAppFunsViewer)))
        RpTransfer.rpData.FnListElem = Nothing
        ' each function the code dispatches by name is in the list
        For Each strFn In {"userId", "roleId", "dKey", "sourceDKey", "maxSourceDKey", "currentUser", "existNode", "count", "sum", "hasFunction", "not", "abs", "today", "getListOf"}
            Assert.NotNull(RpTransfer.rpData.FnGetFunctionDefElem(strFn))
        Next
        ' the expression check takes its return type and arguments from the list
        Dim objSpecFuns As New CblvCmpSpecFuns
        Dim astrChecked() As String = objSpecFuns.CheckFuncSyntax("~fnabs~bl~vn5~br", "source", False, False)
        Assert.Equal({"number", "~fnabs~bl~vn5~br"}, astrChecked)
        Assert.Empty(objSpecFuns.CheckFuncSyntax("~fnabs~bl~br", "source", False, False))
        Assert.Empty(objSpecFuns.CheckFuncSyntax("~fnnoSuchFn~bl~br", "source", False, False))
    End Sub

    <Fact>
    Public Sub FormsAndRolesViewShowsTheRolePreviewTheStructureAndTheForm()
        OpenTestApp()
        Dim strDoc As String = mstrRootIO & "/shop/versions/" & VER & "/roles/admin/orders"
        Dim strView As String = "", strStructure As String = "", strForm As String = "", astrDocs() As String = Nothing
        WhenShown(Sub()
                      With RpTransfer.rpFrmLdr.DocAndRoles
                          .lstRoles.SelectedItem = "admin"
                          astrDocs = .lstDocInRole.Items.Cast(Of String)().ToArray()
                          .lstDocInRole.SelectedItem = "orders"
                          strView = PageShown(Sub() Click(.cmdView))
                          strStructure = PageShown(Sub() Click(.cmdStructure))
                          strForm = PageShown(Sub() Click(.cmdViewForm))
                          .cmdClose.PerformClick()
                      End With
                  End Sub)
        Click(Main.cmdAppFormsViewer)
        Assert.Equal({"invoices", "orders"}, astrDocs)
        ' the role's XDS beside the preview page, and the chosen document named in init-preview
        Assert.Equal(ViewerPage("role-x-preview.htm"), strView)
        Assert.Equal(File.ReadAllText(mstrRootIO & "/shop/versions/" & VER & "/roles/admin/role.xds"), File.ReadAllText(mstrRootIO & "/wf/viewer/role.xds"))
        Assert.Equal("orders", InitPreview("doc-name"))
        ' the document's own files: its structure, and the form page copied beside its form
        Assert.Equal(strDoc & "/structure.xml", strStructure)
        Assert.Equal(strDoc & "/form-preview.htm", strForm)
        Assert.Equal(File.ReadAllText(ViewerPage("form-preview.htm")), File.ReadAllText(strForm))
        Assert.Equal(File.ReadAllText(ViewerPage("docforms.xsl")), File.ReadAllText(strDoc & "/docforms.xsl"))
    End Sub

    <Fact>
    Public Sub CompleteXdsViewShowsTheVersionsXdsForTheDocumentOfThePath()
        OpenTestApp()
        RpTransfer.rpData.SubfldOfSelectVers = VER
        Dim strView As String = ""
        WhenShown(Sub()
                      With RpTransfer.rpFrmLdr.ViewComplXDS
                          .txtPath.Text = "invoices"
                          strView = PageShown(Sub() Click(.cmdView))
                          .cmdClose.PerformClick()
                      End With
                  End Sub)
        Click(Main.cmdAppComplViewer)
        Assert.Equal(ViewerPage("role-x-preview.htm"), strView)
        Assert.Equal(File.ReadAllText(mstrRootIO & "/shop/versions/" & VER & "/development/xds.xml"), File.ReadAllText(mstrRootIO & "/wf/viewer/role.xds"))
        Assert.Equal("invoices", InitPreview("doc-name"))
    End Sub

End Class
