Imports System.Linq

''' <summary>
''' The jobs that log in to the application server, run through the program's own forms and
''' classes against the stand-in (stubs/AppServer) that each test starts, and the client rules
''' they rest on: login, sessions, errors.
''' </summary>
Public Class AppServerTests
    Implements IDisposable

    Private Const PORT As Integer = 18100

    ' every window seen during a test: disposed after it
    Private ReadOnly mobjWindows As New WindowsSeen

    ''' <summary>
    ''' xUnit calls this after each test on that test's instance: the windows the test saw are
    ''' disposed, and the client window's loaded flag is cleared so a later test does not begin with
    ''' this test's client marked as loaded.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mobjWindows.Dispose()
        RpTransfer.rpFrmLdr.FxnClientLoaded = False
    End Sub

    ''' <summary>A new application whose server is the stand-in, its web root and database the stand-in's folders.</summary>
    Private Shared Function OpenApp(ByVal srv As AppServerStandIn) As String
        RpTransfer.rpU = New CReplicUtilities   ' as at a start: no client of an earlier server is kept
        Dim strWf As String = NewAppInCopy(srv.Address)
        With RpTransfer.rpSettings.AppSettings
            .BasicReplicFoldersAppSyst = strWf & "/app"
            .BasicServerFoldersWebRoot = srv.DataFolder & "/site"
            .BasicServerFoldersDatabase = srv.DataFolder & "/database"
            .BasicServerFoldersIsOnLine = True
            ' Cleared after the assignments, so the settings read as unchanged even though the
            ' folders were just set.
            .Changed = False
        End With
        Return strWf
    End Function

    ''' <summary>The stand-in on a MariaDB database of its own, with a DAD where an install puts a role's DAD.</summary>
    Private Shared Function StandInWithDatabase(Optional ByVal objDad As Xml.Linq.XElement = Nothing) As AppServerStandIn
        Return New AppServerStandIn(PORT, , "srv_t", objDad)
    End Function

    ''' <summary>The DAD of the action register as an application's DAD step writes it (the fields the register reads and writes).</summary>
    Private Shared Function RegisterDad() As Xml.Linq.XElement
        ' The short name "xactrgs" is reused below as the main array's table name and as the start
        ' of every list table's name.
        Dim objDoc As Xml.Linq.XElement = <document name="x_action_register" short="xactrgs"/>
        ' The main array, id 2000 with key-prev 0, is the document's top level; its pdk key field
        ' has xjoin 200, the number the field ids below count up from.
        Dim objMain As Xml.Linq.XElement = <array id="2000" table="xactrgs" key-prev="0" basic="True" select="True">
                                               <field name="pdk" xds-id="0" join="0" xjoin="200" d-type="num-key"/>
                                           </array>
        ' The id is raised before each use, so the 18 main fields get xds-ids 201 to 218 and the
        ' four list arrays continue from 219.
        Dim intId As Integer = 200
        ' Each entry is name:x-source with an optional third part for the d-type.
        ' "head_name:/head/name" becomes field head_name reading /head/name with the default
        ' varc(800), while "mtch_envtbl:/matching/envir_table:bool" gets d-type bool.
        For Each strField As String In {"head_name:/head/name", "head_lbl:/head/label", "head_file:/head/file", "head_dscr:/head/description", "head_cmmn:/head/comment",
                                        "head_grp:/head/group", "sttn_trnfld:/settings/transform_folder", "mtch_envtbl:/matching/envir_table:bool", "mtch_envfrm:/matching/envir_form:bool",
                                        "mtch_envadd:/matching/envir_addon:bool", "mtch_envsrv:/matching/envir_server:bool", "mtch_oncmx:/matching/on_brimeria:bool",
                                        "sttn_updcon:/settings/upon_doc_only:bool", "sttn_upsgon:/settings/upon_segm_only:bool", "sttn_vldfrm:/settings/valid_from:date",
                                        "sttn_vldt:/settings/valid_to:date", "xc_del:/x_common/deleted:bool", "xc_arch:/x_common/archived:bool"}
            ' No name or path here contains a colon, so the split gives two or three parts, and
            ' astr.Length > 2 is what picks out an explicit d-type.
            Dim astr() As String = strField.Split(":"c)
            intId += 1
            objMain.Add(<field name=<%= astr(0) %> xds-id=<%= intId %> join="0" xjoin="0" d-type=<%= If(astr.Length > 2, astr(2), "varc(800)") %> x-source=<%= astr(1) %>/>)
        Next
        objDoc.Add(objMain)
        ' Each entry is id:table:field:x-source:d-type;
        ' "2002:xactrgs_mtch_usrid:mtch_usrid:/matching/user_id:numb(10,0)" becomes array 2002 on
        ' table xactrgs_mtch_usrid with a numb(10,0) field mtch_usrid. The comma inside numb(10,0)
        ' does not disturb the colon split.
        For Each strList As String In {"2001:xactrgs_mtch_dctp:mtch_dctp:/matching/doc_type:varc(100)", "2002:xactrgs_mtch_usrid:mtch_usrid:/matching/user_id:numb(10,0)",
                                       "2003:xactrgs_mtch_rlid:mtch_rlid:/matching/role_id:numb(10,0)", "2004:xactrgs_head_prmt:name:/head/parameter/name:varc(100)"}
            Dim astr() As String = strList.Split(":"c)
            ' For the three matching lists each repeated value element is a row of its own, so the
            ' row source equals the value's path. For 2004 the rows are the /head/parameter
            ' elements and the name is one of several fields read from each.
            Dim strRows As String = If(astr(0) = "2004", "/head/parameter", astr(3))
            ' Continuing from 218, the four lists get 219 to 222. That number is the xjoin of
            ' their psk, tdk and tak keys, and adding 100 gives the value field's xds-id, for
            ' example 2002 gets xjoin 220 and value xds-id 320.
            intId += 1
            ' key-prev 2000 and the tdk and tak joins to 2000 hang every list array under the main
            ' array.
            Dim objArray As Xml.Linq.XElement = <array id=<%= astr(0) %> table=<%= astr(1) %> key-prev="2000" basic="True" select="True">
                                                    <field name="psk" xds-id="0" join="0" xjoin=<%= intId %> d-type="num-key" x-source=<%= strRows %>/>
                                                    <field name="tdk" xds-id="0" join="2000" xjoin=<%= intId %> d-type="num-key"/>
                                                    <field name="tak" xds-id="0" join="2000" xjoin=<%= intId %> d-type="num-key"/>
                                                    <field name=<%= astr(2) %> xds-id=<%= intId + 100 %> join="0" xjoin="0" d-type=<%= astr(4) %> x-source=<%= astr(3) %>/>
                                                </array>
            ' Only the parameter list carries more columns (label, type, required), and these have
            ' fixed xds-ids 331 to 333 instead of counted ones.
            If astr(0) = "2004" Then
                objArray.Add(<field name="lbl" xds-id="331" join="0" xjoin="0" d-type="varc(250)" x-source="/head/parameter/label"/>,
                             <field name="type" xds-id="332" join="0" xjoin="0" d-type="varc(20)" x-source="/head/parameter/type"/>,
                             <field name="rqrd" xds-id="333" join="0" xjoin="0" d-type="bool" x-source="/head/parameter/required"/>)
            End If
            objDoc.Add(objArray)
        Next
        ' the-biggest-id matches the highest array id used, 2004, and the document sits in a
        ' DocumentGroup named "system".
        Return <DAD the-biggest-id="2004"><DocumentGroup name="system"><%= objDoc %></DocumentGroup></DAD>
    End Function

    ''' <summary>
    ''' Opens a modal window of type T with objOpen, runs objAct in it and closes it with objClose
    ''' (else Close); an exception in objAct is raised once the window has closed.
    ''' </summary>
    Private Shared Sub InWindow(Of T As Form)(ByVal objOpen As Action, ByVal objAct As Action(Of T), Optional ByVal objClose As Action(Of T) = Nothing)
        ' objAct runs inside the callback while objOpen is still blocked on the modal window, so
        ' its exception cannot propagate through objOpen; it is kept here and raised after objOpen
        ' returns.
        Dim exAct As Exception = Nothing
        WhenShown(Sub()
                      ' Nothing when no window of type T is open; objAct then gets Nothing, and
                      ' the exception that usually follows is kept like any other.
                      Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                      Try
                          objAct(frm)
                      Catch ex As Exception
                          exAct = ex
                      Finally
                          ' The Finally closes the window even when objAct threw, so the modal
                          ' opening call can return instead of leaving the test waiting on an open
                          ' dialog.
                          If frm Is Nothing Then
                          ElseIf objClose Is Nothing Then
                              frm.Close()
                          Else
                              objClose(frm)
                          End If
                      End Try
                  End Sub)
        ' The callback is registered first and the opening call comes second, so the callback is
        ' in place before the window appears.
        objOpen()
        ' The window's type name goes into the message and the original exception is kept as the
        ' inner exception.
        If exAct IsNot Nothing Then Throw New InvalidOperationException("In " & GetType(T).Name & ": " & exAct.Message, exAct)
    End Sub

    ''' <summary>Opens a new server client window as frmMain's button does; it logs in on loading.</summary>
    Private Shared Function OpenClient() As frmFxnClient
        ' Cleared before the click; afterwards rpFrmLdr.FxnClient is the window that this click
        ' opened.
        RpTransfer.rpFrmLdr.FxnClientLoaded = False
        ' frmMain is needed only for its button and is disposed at once, while the client window
        ' it opened stays open and is returned to the caller.
        Using frm As New frmMain
            Click(frm.cmdAppClient)
        End Using
        Return RpTransfer.rpFrmLdr.FxnClient
    End Function

    ' ---- the jobs

    <Fact>
    Public Sub IntranetLogsInGetsTheUserAndOpensTheIntranetWindow()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            Using frm As New frmMain
                Click(frm.cmdAppIntranet)
                ' Single fails the test unless exactly one intranet window is open after the
                ' click.
                Dim frmIntra As frmIntranet = Application.OpenForms.OfType(Of frmIntranet)().Single()
                Assert.Equal(srv.Address, frmIntra.lblAdress.Text)
                frmIntra.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ClientWindowLogsInShowsTheServerVersionsAndItsButtons()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            Dim frm As frmFxnClient = OpenClient()
            ' opening asks the server to refresh: the master version goes up by one
            Assert.Equal("server ver.: 816081 / 1", frm.lblServerVer.Text)
            Assert.True(frm.cmdReqRespWind.Visible)
            Assert.True(frm.Client.OnLine)
            Assert.Equal("1", frm.Client.UserNo)
            Assert.True(frm.Client.UserIsAdmin)
            Assert.Equal("R0000001", frm.Client.UserRoleSFolder)
            Click(frm.cmdClose)
        End Using
    End Sub

    <Fact>
    Public Sub RequestTesterSendsTheRequestAndShowsTheAnswer()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            Dim frm As frmFxnClient = OpenClient()
            Dim strResponse As String = ""
            ' closing asks whether to keep the changed request: no
            Using New Answerer With {.Buttons = {"No"}}
                InWindow(Of frmRequestResponse)(Sub() Click(frm.cmdReqRespWind),
                                                Sub(frmReq)
                                                    ' A request with two parts; the answer checked below
                                                    ' holds one element for each part, in the same
                                                    ' order.
                                                    frmReq.txtRequest.Text = "<request><get-user/><get-versions/></request>"
                                                    Click(frmReq.cmdSentRequest)
                                                    strResponse = frmReq.txtResponse.Text
                                                End Sub)
            End Using
            RpTransfer.rpFrmLdr.RequestResponseLoaded = False
            ' ".*" allows any further attributes of user-details after name, and get-versions
            ' gives master 816081 and build 1, the values the client window's label shows.
            Assert.Matches("^<response><user-details type=""ok"" id=""1"" userid=""admin"" name=""Administrator"" .*/><get-versions master=""816081"" build=""1"" /></response>$", strResponse)
            Click(frm.cmdClose)
        End Using
    End Sub

    <Fact>
    Public Sub FilesUpdateHasTheServerTakeUpTheWebFolderAndClosesTheWindow()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            ' A web folder with one stylesheet; the update should take it up as site/css/shop.css.
            Directory.CreateDirectory(srv.DataFolder & "/update/web/css")
            File.WriteAllText(srv.DataFolder & "/update/web/css/shop.css", "body{}")
            With RpTransfer.rpSettings.AppSettings
                .BasicServerFoldersWebDirBln = True
                .BasicServerFoldersWebDirVal = srv.DataFolder.Replace("/", "\") & "\update\web"
                .Changed = False
            End With
            Dim frm As frmFxnClient = OpenClient()
            Using New Answerer
                Click(frm.cmdSendDirUpdate)
            End Using
            Assert.Equal("body{}", File.ReadAllText(srv.DataFolder & "/site/css/shop.css"))
            ' The window is hidden after a files update rather than left showing.
            Assert.False(frm.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub VirtualXItemsGoToTheServersBrimeriaFolder()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            Dim frm As frmFxnClient = OpenClient()
            ' "promo_price" is the answer given to the prompt during the dialog, and the check
            ' below finds the item under that name.
            Using New Answerer("promo_price")
                InWindow(Of dlgVirtualXitems)(Sub() Click(frm.cmdXVirtItems),
                                              Sub(dlg)
                                                  Click(dlg.cmdAdd)
                                                  dlg.txtValue.Text = "0.9"
                                                  Click(dlg.cmdUpload)
                                              End Sub)
            End Using
            Dim objDoc As New Xml.XmlDocument
            objDoc.Load(srv.DataFolder & "/site/brimeria-custom/virtual-x-items.xml")
            ' The XPath picks the value attribute of the x-item whose name is promo_price; the 0.9
            ' typed into the dialog must arrive unchanged.
            Assert.Equal("0.9", objDoc.SelectSingleNode("/virtual-x-items/x-item[@name='promo_price']/@value").Value)
            Click(frm.cmdClose)
        End Using
    End Sub

    <Fact>
    Public Sub LsvRegisterIsUploadedAsTheServersLsvRegister()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            Dim frm As frmFxnClient = OpenClient()
            Using New Answerer("shop_currency")
                InWindow(Of dlgLsvRegister)(Sub() Click(frm.cmdLsvRegister),
                                            Sub(dlg)
                                                Click(dlg.cmdAdd)
                                                Click(dlg.cmdUpload)
                                            End Sub)
            End Using
            ' The match starts at the colon, so the element's namespace prefix does not matter,
            ' only that a value named shop_currency is in the uploaded register.
            Assert.Contains(":value name=""shop_currency""", File.ReadAllText(srv.DataFolder & "/site/brimeria-custom/lsv-register.xml"))
            ' After the upload the register no longer counts as changed.
            Assert.False(RpTransfer.rpSettings.AppSettings.LsvRegsChanged)
            Click(frm.cmdClose)
        End Using
    End Sub

    <Fact>
    Public Sub SiteFileIsUploadedToTheWebRootAndDownloadedFromTheServer()
        Using srv As New AppServerStandIn(PORT)
            Dim strWf As String = OpenApp(srv)
            ' The local copy of a site file sits under app/app-site-files at the same relative
            ' path it has under the server's site folder.
            Dim strLocal As String = strWf & "/app/app-site-files/shared/other/languages.xml"
            Dim strOnServer As String = srv.DataFolder & "/site/shared/other/languages.xml"
            Directory.CreateDirectory(Path.GetDirectoryName(strLocal))
            File.WriteAllText(strLocal, "<languages><language code='cs'/></languages>")
            Directory.CreateDirectory(Path.GetDirectoryName(strOnServer))   ' the site as an install left it
            Dim strUploaded As String = ""
            Dim frm As frmFxnClient = OpenClient()
            Using New Answerer
                InWindow(Of frmSiteFile)(Sub() Click(frm.cmdSiteFiles),
                                         Sub(frmFiles)
                                             frmFiles.txtFileRef.Text = "/shared/other/languages.xml"
                                             Click(frmFiles.cmdAddToList)
                                             ' The first list item is languages.xml; only it is
                                             ' checked, so the upload sends the local 'cs' version
                                             ' to the server.
                                             frmFiles.chlFIleList.SetItemChecked(0, True)
                                             Click(frmFiles.cmdUpload)
                                             ' Read here because the next step overwrites the
                                             ' server's copy to give the download something
                                             ' different to bring back.
                                             strUploaded = File.ReadAllText(strOnServer)
                                             File.WriteAllText(strOnServer, "<languages><language code='en'/></languages>")
                                             File.WriteAllText(srv.DataFolder & "/site/shared/other/site.css", "p { color: navy }")
                                             frmFiles.txtFileRef.Text = "/shared/other/site.css"
                                             Click(frmFiles.cmdAddToList)
                                             ' Both items are checked now: the download overwrites
                                             ' the local languages.xml with the server's 'en'
                                             ' version and creates site.css locally, a file that
                                             ' existed only on the server.
                                             frmFiles.chlFIleList.SetItemChecked(0, True)
                                             frmFiles.chlFIleList.SetItemChecked(1, True)
                                             Click(frmFiles.cmdDownload)
                                         End Sub)
            End Using
            Assert.Equal("<languages><language code='cs'/></languages>", strUploaded)
            Assert.Equal("<languages><language code='en'/></languages>", File.ReadAllText(strLocal))
            Assert.Equal("p { color: navy }", File.ReadAllText(strWf & "/app/app-site-files/shared/other/site.css"))
            Click(frm.cmdClose)
        End Using
    End Sub

    <Fact>
    Public Sub CustomColumnTemplatesReplaceTheirNamesakesInTheServersTableBody()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            Const XSL As String = "xmlns:xsl='http://www.w3.org/1999/XSL/Transform'"
            Dim strBody As String = srv.DataFolder & "/site/shared/styles/work-table-body.xml"
            Directory.CreateDirectory(Path.GetDirectoryName(strBody))
            ' The server's table body has two named templates; only price_cell has a custom
            ' counterpart, so keep_me has to survive untouched.
            File.WriteAllText(strBody, "<xsl:stylesheet version='1.0' " & XSL & "><xsl:template name='price_cell'>old</xsl:template><xsl:template name='keep_me'/></xsl:stylesheet>")
            Dim objTemps As New CdatXML
            ' The custom column templates document is loaded, given a new price_cell template and
            ' saved back, so the client has something to send.
            Assert.True(objTemps.Load("temps-custom-cols", "", "", 0, "", False, False))
            Dim objNew As New MSXML2.DOMDocument60
            objNew.loadXML("<xsl:template name='price_cell' " & XSL & ">new</xsl:template>")
            objTemps.DocumentElement.appendChild(objNew.documentElement)
            Assert.True(objTemps.Save("", "", "", 0, "", False))
            Dim frm As frmFxnClient = OpenClient()
            Using New Answerer
                ' The window is closed with its own close button instead of a plain Close.
                InWindow(Of frmCustomColTemps)(Sub() Click(frm.cmdCustomColTemps), Sub(frmTemps) Click(frmTemps.cmdServerUpdate), Sub(frmTemps) Click(frmTemps.cmdClose))
            End Using
            Dim objDoc As New Xml.XmlDocument
            objDoc.Load(strBody)
            ' price_cell is still the first child and now holds "new", so the custom template
            ' replaced its namesake in place instead of being appended, and keep_me stays second.
            Assert.Equal("new", objDoc.DocumentElement.ChildNodes(0).InnerText)
            Assert.Equal("keep_me", objDoc.DocumentElement.ChildNodes(1).Attributes("name").Value)
            Click(frm.cmdClose)
        End Using
    End Sub

    <Fact>
    Public Sub ActionTestStepTakesTheUserAndASiteFileAndSendsItsOutputToTheServer()
        Using srv As New AppServerStandIn(PORT)
            Dim strProc As String = OpenApp(srv) & "/app/actions/transforms/srvtest"
            Directory.CreateDirectory(strProc)
            ' One step that is not yet done, with two inputs: the user's details and the required
            ' file prices.xml; its output is saved as xml and sent to the server.
            File.WriteAllText(strProc & "/settings.mxl", "<action-steps label='' notes=''><action-step label='to settings' temp-name='to-settings.xsl' save-as='xml' sent-to-server='true' done='false'>" &
                              "<apply-to type='user-detail'/><apply-to type='file' in-file-name='prices.xml' file-required='true'/></action-step></action-steps>")
            ' The template matches /input, so the step's input is one document holding the
            ' server's user-details response and the prices file; the user id taken from it names
            ' whose table is saved and then read back.
            File.WriteAllText(strProc & "/to-settings.xsl", "<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'><xsl:template match='/input'>" &
                              "<request><save-settings type='user-table' tb-id='prices' user='{response/user-details/@id}'><table-file><table><xsl:copy-of select='prices/price'/></table></table-file></save-settings>" &
                              "<get-settings type='user-table' tb-id='prices' user='{response/user-details/@id}'/></request></xsl:template></xsl:stylesheet>")
            Directory.CreateDirectory(srv.DataFolder & "/site/work")
            ' The file the step names, placed in the site's work folder.
            File.WriteAllText(srv.DataFolder & "/site/work/prices.xml", "<prices><price item='tea'/></prices>")
            Dim frm As frmFxnClient = OpenClient()
            InWindow(Of frmActionTest)(Sub() Click(frm.cmdTranfProcTests),
                                       Sub(frmTest)
                                           ' Selecting the first and only step and doing the next
                                           ' one runs that step.
                                           frmTest.lstActSteps.SelectedIndex = 0
                                           Click(frmTest.cmdDoNext)
                                       End Sub,
                                       Sub(frmTest) Click(frmTest.cmdClose))
            RpTransfer.rpFrmLdr.ActionTestLoaded = False
            ' the server's answer is the step's output: the settings saved, then read back
            Assert.Equal("<response><save-settings tb-id=""prices"" user=""1"" type=""ok"" /><table-file><table><price item=""tea"" /></table></table-file></response>",
                         File.ReadAllText(strProc & "/developers/001-step-output.mxl"))
            ' The run also marks the step as done in the procedure's own settings file.
            Assert.Contains("done=""true""", File.ReadAllText(strProc & "/settings.mxl"))
            Click(frm.cmdClose)
        End Using
    End Sub

    <Fact>
    Public Sub SubstepsTesterRunsTheServersActionDefinitionAndSendsTheSubstep()
        Using srv As New AppServerStandIn(PORT)
            Dim strWf As String = OpenApp(srv)
            ' The action definition the tester reads from the server's site, named by the
            ' action-folder in the tester's inits below.
            Dim strDef As String = srv.DataFolder & "/site/shared/actions/_transforms/who-am-i"
            Const XSL As String = "<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'><xsl:template match='/'>"
            Directory.CreateDirectory(strDef)
            ' One read step with a single substep that transforms with ask.xsl and sends the
            ' result to the server, which asks for the user.
            File.WriteAllText(strDef & "/settings.mxl", "<action-steps><action-step phase='read' part='user'><substep temp='ask.xsl' send='true'><input from='content'><ask/></input></substep></action-step></action-steps>")
            File.WriteAllText(strDef & "/extract-soap.xsl", XSL & "<soap-input/></xsl:template></xsl:stylesheet>")
            File.WriteAllText(strDef & "/ask.xsl", XSL & "<request><get-user/></request></xsl:template></xsl:stylesheet>")
            ' the tester's own settings from an earlier run: action, request file and output folder
            Directory.CreateDirectory(strWf & "/viewer")
            File.WriteAllText(strWf & "/req.xml", "<run-action name='who-am-i'/>")
            ' The output folder is written with backslashes; the result file is checked under
            ' strWf/out below.
            File.WriteAllText(strWf & "/viewer/ast-inits.mxl", "<inits><init action-folder='who-am-i' build='' soap-req-file='" & strWf & "/req.xml' output-folder='" &
                              strWf.Replace("/", "\") & "\out' server='" & srv.Address & "'/></inits>")
            Using objAnswers As New Answerer
                Click(RpTransfer.rpFrmLdr.ActionTest.btnSplitActionTester)
                Dim frmTester As frmSubstepsTester = Application.OpenForms.OfType(Of frmSubstepsTester)().Single()
                Click(frmTester.btnRun)
                frmTester.Close()
                ' Exactly one message is shown during the run, and its text must contain "Hotovo".
                Assert.Contains("Hotovo", objAnswers.Texts.Single())
            End Using
            RpTransfer.rpFrmLdr.ActionTestLoaded = False
            ' The sent substep's result file holds the server's answer, the details of user 1.
            Assert.StartsWith("<response><user-details type=""ok"" id=""1""", File.ReadAllText(strWf & "/out/01-01_C-result.xml"))
        End Using
    End Sub

    <Fact>
    Public Sub TransformsRegisterRegistersAFolderAndSendsItsFilesToTheServer()
        Using srv As AppServerStandIn = StandInWithDatabase(RegisterDad())
            Dim strApp As String = OpenApp(srv) & "/app"
            Dim strFolder As String = strApp & "/actions/transforms/price-list"
            Directory.CreateDirectory(strFolder)
            ' The folder's own settings give it a label and notes; the registration below is
            ' listed under the folder name.
            File.WriteAllText(strFolder & "/transf-setts.xml", "<transform label='Price list' notes='prices for the shop'/>")
            File.WriteAllText(strFolder & "/step.xsl", "<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'/>")
            Dim frm As frmFxnClient = OpenClient()
            ' The DAD update has to run first to create the register's tables; on failure the
            ' message is the client's error text.
            Assert.True(frm.Client.SendDadUpdate(True), frm.Client.sError)   ' the register's tables, as the DAD update makes them
            Dim lstRegistered As New List(Of String)
            Using New Answerer
                InWindow(Of frmTransformsRegister)(Sub() Click(frm.cmdTranfProcRegister),
                                                   Sub(frmReg)
                                                       ' price-list is the only unregistered folder, so it
                                                       ' sits at index 0.
                                                       frmReg.lstNotRegistered.SelectedIndex = 0
                                                       Click(frmReg.cmdAdd)
                                                       ' Copied while the window is still open, as it is
                                                       ' closed after this action.
                                                       lstRegistered.AddRange(frmReg.lstRegistered.Items.Cast(Of String)())
                                                       frmReg.lstRegistered.SelectedIndex = 0
                                                       Click(frmReg.cmdToServer)
                                                   End Sub,
                                                   Sub(frmReg) Click(frmReg.cmdClose))
            End Using
            RpTransfer.rpFrmLdr.TransformsRegisterLoaded = False
            ' the new registration is listed at once, and its files are on the server
            Assert.Matches("^price-list \(\d+\)$", lstRegistered.Single())
            Assert.True(File.Exists(srv.DataFolder & "/site/sh-transforms/price-list/step.xsl"))
            ' The actions file is named with an underscore in place of the folder name's hyphen.
            Assert.Contains("runTransformProcedure", File.ReadAllText(srv.DataFolder & "/site/sh-independent/price_list.actions"))
            Click(frm.cmdClose)
        End Using
    End Sub

    <Fact>
    Public Sub FileSavedThroughTheApplicationsServerLandsAsAnAttachmentOrAtItsPath()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            ' The file's content is passed as base64 text of "%PDF-1.4 scan".
            Dim strContent As String = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("%PDF-1.4 scan"))
            ' an attachment goes into a folder of its own, whose path comes back
            Dim strPath As String = RpTransfer.rpU.SaveSingleFile(strContent, "base64", "scan.pdf", , True, True)
            ' The folder name is 32 lowercase hex digits, and the returned path is relative to the
            ' site folder.
            Assert.Matches("^files/[0-9a-f]{32}/scan\.pdf$", strPath)
            Assert.Equal("%PDF-1.4 scan", File.ReadAllText(srv.DataFolder & "/site/" & strPath))
            ' Given a folder and False in place of True, the call returns "ok" rather than a path,
            ' and the file lands at that path under the site.
            Assert.Equal("ok", RpTransfer.rpU.SaveSingleFile(strContent, "base64", "scan.pdf", "shared/other", False, True))
            Assert.Equal("%PDF-1.4 scan", File.ReadAllText(srv.DataFolder & "/site/shared/other/scan.pdf"))
        End Using
    End Sub

    <Fact>
    Public Sub ServerLoginFailsWhenTheVersionsFtpWebRootIsNotLoggedInto()
        Using srv As New AppServerStandIn(PORT)
            OpenApp(srv)
            With RpTransfer.rpSettings.ConfigVer
                ' The version configuration is reset and its web root set to an FTP address, so
                ' the login needs an FTP login as well.
                .SetAsNew()
                .FoldersServerOnLine = True
                .FoldersServerWebRoot = "ftp://127.0.0.1/site"
                .FoldersServerDatabase = srv.DataFolder & "/database"
            End With
            ' the FTP login it asks for is cancelled
            WhenShown(Sub() Application.OpenForms.OfType(Of dlgLogin)().Single().Cancel_Button.PerformClick())
            Assert.False(RpTransfer.rpU.CheckServerLogin(False, "", "", "", True))
            ' Besides the failed login, the client records that the FTP part was what failed.
            Assert.True(RpTransfer.rpU.ClientFtpFailed)
        End Using
    End Sub

    ' ---- the client rules the jobs rest on

    <Fact>
    Public Sub WrongPasswordIsRefusedAndAskedAgainTheRightOneLogsIn()
        Using srv As New AppServerStandIn(PORT)
            ' no user is taken without a name and password
            File.WriteAllText(srv.DataFolder & "/users.xml", File.ReadAllText(srv.DataFolder & "/users.xml").Replace("integrated=""true""", ""))
            ' EnforcePassword makes the login ask for a name and password through dlgLogin.
            Dim objClient As New CDatClient With {.FxnServerAddress = srv.Address, .EnforcePassword = True}
            Dim dlgShown As dlgLogin = Nothing
            Dim lstWarnings As New List(Of String)
            ' Each answer records the dialog's warning text, fills in the admin name and the given
            ' password, and cancels when the password is empty.
            Dim objAnswer As Action(Of String) = Sub(strPassword)
                                                     dlgShown = Application.OpenForms.OfType(Of dlgLogin)().Single()
                                                     lstWarnings.Add(dlgShown.lblVarning.Text)
                                                     dlgShown.txtLogName.Text = "admin"
                                                     dlgShown.txtLogPassword.Text = strPassword
                                                     If strPassword = "" Then dlgShown.Cancel_Button.PerformClick() Else dlgShown.OK_Button.PerformClick()
                                                 End Sub
            ' a wrong password; asked again with a warning: cancel
            WhenShown(Sub()
                          objAnswer("wrong")
                          ' Registered while the first dialog is up, so it answers the dialog
                          ' shown again after the wrong password.
                          WhenShown(Sub() objAnswer(""))
                      End Sub)
            Assert.False(objClient.LoginToServer(True))
            Assert.Equal(2, lstWarnings.Count)
            ' The first dialog had no warning; the second, shown after the refusal, did.
            Assert.Equal("", lstWarnings(0))
            Assert.NotEqual("", lstWarnings(1))
            ' The server's refusal reaches the caller as HTTP 401 in the error text.
            Assert.Contains("401", objClient.sError)

            ' A fresh login with the right password succeeds on the same client object.
            WhenShown(Sub() objAnswer("admin"))
            Assert.True(objClient.LoginToServer(True))
            Assert.Equal("1", objClient.UserNo)
        End Using
    End Sub

    <Fact>
    Public Sub TerminatedSessionLogsInAgainAndTheRequestGoesThrough()
        Using srv As New AppServerStandIn(PORT)
            Dim objClient As New CDatClient With {.FxnServerAddress = srv.Address}
            Assert.True(objClient.LoginToServer(True))
            srv.Stop()
            srv.Start()   ' the server has forgotten the session
            ' The request made after the server lost the session still returns the master version,
            ' and no error is left behind.
            Assert.Equal("816081", objClient.GetServerVers("master", True, True))
            Assert.Equal("", objClient.sError)
        End Using
    End Sub

    <Fact>
    Public Sub ServerErrorReachesTheCallerAsItsNumberAndDetail()
        Using srv As New AppServerStandIn(PORT)
            Dim objClient As New CDatClient With {.FxnServerAddress = srv.Address}
            Assert.True(objClient.LoginToServer(True))
            ' An unknown action returns False, and the error text carries both the server's
            ' number, 404, and its detail naming the action.
            Assert.False(objClient.CallSoapAction("no-such-action", "table", "", True))
            Assert.Contains("404", objClient.sError)
            Assert.Contains("no action 'no-such-action'", objClient.sError)
        End Using
    End Sub

End Class
