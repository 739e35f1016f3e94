Imports System.Linq

''' <summary>
''' The tools of the tools window (frmTools), each run from the window as a user runs it to its real
''' result against the application-server stand-in (stubs/AppServer) that the test starts, and the
''' rules of the tools that the runs rest on. The stand-in holds a version of an application as
''' the create-version wizard installs it (tests/tool-site: the files the tools read, copied from
''' the site/ and database/ folders its install filled for the XDS of customer and invoice, with
''' the system documents x_item_shared and x_action_register), on a MariaDB database of its own.
''' </summary>
Public Class ToolRunTests
    Implements IDisposable

    ''' <summary>
    ''' The bench's server listens on this port; SourceServer starts its second server on PORT + 1,
    ''' so both can run in one test.
    ''' </summary>
    Private Const PORT As Integer = 18180

    ' every window seen during a test: disposed after it
    Private ReadOnly mobjWindows As New WindowsSeen

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test and disposes it afterwards, so the
    ''' WindowsSeen made with it disposes every window of that one test before the next begins,
    ''' including windows a failed assertion left open.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mobjWindows.Dispose()
    End Sub

    ''' <summary>
    ''' A new application whose server is the stand-in (its web root the stand-in's site folder), the
    ''' version's tables made by the DAD update, and the tools window open as the main window's tools
    ''' button opens it. While it lives, each message box is answered (Yes, else OK) and its text kept.
    ''' </summary>
    Private NotInheritable Class ToolsBench
        Implements IDisposable

        ''' <summary>
        ''' The server for the bench's application, built from the tests/tool-site data; the client,
        ''' the application's server name and its web-root and database folders all point at it, and
        ''' Dispose stops it.
        ''' </summary>
        Friend ReadOnly Srv As AppServerStandIn
        Friend ReadOnly Wf As String
        Friend ReadOnly Client As CDatClient
        Private mobjAnswers As Answerer
        Private ReadOnly mlstOthers As New List(Of AppServerStandIn)
        ''' <summary>
        ''' Field initializers run before the constructor body, so this holds the thread's culture
        ''' from before the bench switches to cs-CZ, and Dispose puts it back.
        ''' </summary>
        Private ReadOnly mobjCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

        ''' <summary>
        ''' The steps run in a fixed order: the culture first, so every value read later uses the
        ''' decimal comma, then the server, the application pointing at it, the client's login and
        ''' DAD update, and only then the Answerer and the tools window, whose start may already
        ''' show message boxes.
        ''' </summary>
        Friend Sub New()
            ' the program counts on a Czech system: numbers with a decimal comma
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("cs-CZ")
            Srv = New AppServerStandIn(PORT, Path.Combine(Path.GetDirectoryName(ShippedWorkFolder()), "tests", "tool-site"), "tls_t")
            RpTransfer.rpU = New CReplicUtilities
            Wf = NewAppInCopy(Srv.Address)
            With RpTransfer.rpSettings.AppSettings
                .BasicServerFoldersWebRoot = Srv.DataFolder & "/site"
                .BasicServerFoldersDatabase = Srv.DataFolder & "/database"
                ' The two folder assignments above come after NewAppInCopy cleared Changed, so it
                ' is cleared again here, leaving the application with nothing unsaved.
                .Changed = False
            End With
            Client = New CDatClient With {.FxnServerAddress = Srv.Address}
            ' The client's sError is the assertion's message, so a failed login or update shows
            ' the server's reason.
            Assert.True(Client.LoginToServer(True), Client.sError)
            Assert.True(Client.SendDadUpdate(True), Client.sError)
            ' Started only after the setup's own asserts and before the tools window opens, so a
            ' message box shown by the tools' start is answered instead of blocking the test.
            mobjAnswers = New Answerer
            ' The main window serves only to click its tools button as a user does; it is disposed
            ' right after, and the tools window it opened is reached later through Tools.
            Using frm As New frmMain
                Click(frm.cmdAppQuavarelTools)
            End Using
            ' the window's first activation starts the tools (Mono raises it only under a window manager)
            RaiseActivated(Tools)
        End Sub

        ''' <summary>The texts of the message boxes and error windows shown.</summary>
        Friend ReadOnly Property Texts As List(Of String)
            Get
                Return mobjAnswers.Texts
            End Get
        End Property

        ''' <summary>The tools window (the program's one instance of it).</summary>
        Friend ReadOnly Property Tools As frmTools
            Get
                ' The My.Forms default instance: each read gives the same window until it is
                ' disposed, which is why the bench disposes it once at the end; a read after that
                ' would create a new one.
                Return Global.sellaVan.My.MyProject.Forms.frmTools
            End Get
        End Property

        ''' <summary>Picks the tool by its label in the tools window.</summary>
        Friend Sub PickTool(ByVal strName As String)
            ' The tool is found by its name attribute in the tool list; Single throws if no tool
            ' or more than one has that name, and the label read from it is what the window shows.
            Dim strLabel As String = CStr(ftTransfer.fTools.data.Settings.ToolList.Cast(Of MSXML2.IXMLDOMElement)().Single(Function(t) CStr(t.getAttribute("name")) = strName).getAttribute("label"))
            ' The window has twelve numbered tool labels; the one whose text equals the label is
            ' clicked, and the assertion checks that the click made the tool the actual one. No
            ' match leaves the loop and throws.
            For intNo As Short = 1 To 12
                If Tools.SelectToolLbl(intNo).Text = strLabel Then
                    Click(Tools.SelectToolLbl(intNo))
                    Assert.Equal(strName, ftTransfer.fTools.data.Settings.ActualToolName)
                    Exit Sub
                End If
            Next
            Throw New InvalidOperationException("No tool label " & strLabel)
        End Sub

        ''' <summary>Types a value into the task's input of that name (text, text area, check or combo).</summary>
        Friend Sub SetInput(ByVal strName As String, ByVal strValue As String)
            ' The input is the element of that name under the actual tool's form; its no attribute
            ' says which numbered control of its kind shows it, e.g. a text input with no='3' is
            ' SelectTxt(3).
            Dim objInp As MSXML2.IXMLDOMElement = ftTransfer.fTools.data.Settings.ActualToolElem.selectSingleNode("form/*[@name='" & strName & "']")
            Dim intNo As Short = CShort(objInp.getAttribute("no"))
            ' Any other element name sets no control, and the value check at the end then fails
            ' unless the input already held that value.
            Select Case objInp.nodeName
                Case "text" : Tools.SelectTxt(intNo).Text = strValue
                Case "textarea" : Tools.SelectTxa(intNo).Text = strValue
                ' Only the exact string "true" checks the box; every other value, "True" included,
                ' clears it.
                Case "check" : Tools.SelectChk(intNo).CheckState = If(strValue = "true", CheckState.Checked, CheckState.Unchecked)
                ' The combo's items are taken to follow the input's option elements in order, so
                ' the index of the option whose value matches is selected; with no match FindIndex
                ' gives -1, which leaves the combo with no selection.
                Case "combo" : Tools.SelectCmb(intNo).SelectedIndex = objInp.selectNodes("option").Cast(Of MSXML2.IXMLDOMElement)().ToList().FindIndex(Function(o) CStr(o.getAttribute("value")) = strValue)
            End Select
            ' Reading the value back through the tool's data shows that the control's change
            ' reached the task's input, not just the control.
            Assert.Equal(strValue, ftTransfer.fTools.data.GetTaskInpValue(strName))
        End Sub

        ''' <summary>Clicks the task's command button of that name (its Run).</summary>
        Friend Sub RunCommand(ByVal strName As String)
            ' The command element is found by name, its no attribute picks the numbered command
            ' button, and Click raises its Click event directly, so the handler runs though the
            ' window is not shown.
            Dim objCmd As MSXML2.IXMLDOMElement = ftTransfer.fTools.data.Settings.ActualToolElem.selectSingleNode("form/command[@name='" & strName & "']")
            Click(Tools.SelectCmd(CShort(objCmd.getAttribute("no"))))
        End Sub

        ''' <summary>
        ''' A second stand-in with the same version on a database of its own, as the source of a
        ''' branch; stopped with the bench.
        ''' </summary>
        Friend Function SourceServer() As CDatClient
            ' A second server built from the same tool-site data on the next port, so it holds the
            ' same version on a database of its own.
            Dim objSrc As New AppServerStandIn(PORT + 1, Path.Combine(Path.GetDirectoryName(ShippedWorkFolder()), "tests", "tool-site"), "tls_t")
            mlstOthers.Add(objSrc)
            ' Inside the function its name is its return variable, so the reads of SourceServer
            ' below use this new client rather than calling the function again.
            SourceServer = New CDatClient With {.FxnServerAddress = objSrc.Address}
            Assert.True(SourceServer.LoginToServer(True), SourceServer.sError)
            Assert.True(SourceServer.SendDadUpdate(True), SourceServer.sError)
        End Function


        ''' <summary>Saves documents as the program saves them (save-document); the new dkey of each.</summary>
        Friend Function Save(ByVal strDocsXml As String, Optional ByVal objTo As CDatClient = Nothing) As List(Of Long)
            ' The documents are wrapped in request/save-document and sent as one request; their
            ' '#n' dkeys are the request's own keys, and the list returned holds the keys the
            ' server gave, one per save-result in order, e.g. three customers saved at once give
            ' lngCust(0) to lngCust(2) for the first to the third.
            Dim objDom As New MSXML2.DOMDocument60
            If objTo Is Nothing Then objTo = Client
            Assert.True(objDom.loadXML("<request><save-document>" & strDocsXml & "</save-document></request>"))
            Dim objRes As MSXML2.IXMLDOMElement = objTo.GetXMLFromServer(objDom.documentElement, "", True)
            Assert.True(objRes IsNot Nothing, objTo.sError)
            ' Any save-result of type error fails the test, with the whole response as the
            ' message.
            Assert.True(objRes.selectNodes("//save-result[@type='error']").length = 0, objRes.xml)
            Return objRes.selectNodes("//save-result").Cast(Of MSXML2.IXMLDOMElement)().Select(Function(r) CLng(r.getAttribute("dkey"))).ToList()
        End Function

        ''' <summary>Saves settings of a type and table id as the program saves them (save-settings).</summary>
        Friend Sub SaveSettings(ByVal strType As String, ByVal strTbId As String, ByVal strXml As String, Optional ByVal objTo As CDatClient = Nothing)
            Dim objDom As New MSXML2.DOMDocument60
            If objTo Is Nothing Then objTo = Client
            Assert.True(objDom.loadXML("<request><save-settings type='" & strType & "' tb-id='" & strTbId & "'>" & strXml & "</save-settings></request>"))
            Dim objRes As MSXML2.IXMLDOMElement = objTo.GetXMLFromServer(objDom.documentElement, "", True)
            ' Unlike Save, any element of type error anywhere in the response fails the test, with
            ' the client's error as the message.
            Assert.True(objRes IsNot Nothing AndAlso objRes.selectNodes("//*[@type='error']").length = 0, objTo.sError)
        End Sub


        ''' <summary>The rows of a select on the stand-in's database, as "alias=value" lists.</summary>
        Friend Function Rows(ByVal strSql As String, Optional ByVal objOn As CDatClient = Nothing) As List(Of String)
            If objOn Is Nothing Then objOn = Client
            Dim objRows As MSXML2.IXMLDOMNodeList = objOn.GetFxnSqlQryResultNdLst(strSql, "test", True)
            Assert.True(objRows IsNot Nothing, objOn.sError)
            ' A row becomes its attributes joined as name=value with ";", in the order the result
            ' gives them; a column that comes back with no attribute is left out, as in the
            ' formats test, where the second row keeps "gnrl_nmbr=" with its empty value but shows
            ' no gnrl_prc.
            Return objRows.Cast(Of MSXML2.IXMLDOMElement)().Select(Function(r) String.Join(";", r.selectNodes("@*").Cast(Of MSXML2.IXMLDOMNode)().Select(Function(a) a.nodeName & "=" & a.text))).ToList()
        End Function

        ''' <summary>Runs a statement on the stand-in's database as its administrator would.</summary>
        Friend Sub Sql(ByVal strStatement As String)
            ' The statement goes to the mysql command-line client on the server's database through
            ' its standard input, not through the client's queries; the tests make and drop
            ' triggers this way.
            Using objMysql As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mysql", "-D " & Srv.Database) With {.UseShellExecute = False, .RedirectStandardInput = True})
                objMysql.StandardInput.WriteLine(strStatement)
                ' Closing standard input ends the client's input, so it runs the statement and
                ' exits; without it WaitForExit would wait for more input.
                objMysql.StandardInput.Close()
                objMysql.WaitForExit()
                Assert.Equal(0, objMysql.ExitCode)
            End Using
        End Sub


        ''' <summary>The lines of the tools window's info panel.</summary>
        Friend ReadOnly Property Info As String
            Get
                Return Tools.lblInfo.Text
            End Get
        End Property

        ''' <summary>
        ''' The Answerer is stopped first so it answers no box while the rest is torn down; the
        ''' culture is restored, then the tools window is disposed before the servers stop, the main
        ''' one before those SourceServer started.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            mobjAnswers.Dispose()
            Threading.Thread.CurrentThread.CurrentCulture = mobjCulture
            Tools.Dispose()
            Srv.Dispose()
            For Each objSrv As AppServerStandIn In mlstOthers
                objSrv.Dispose()
            Next
        End Sub
    End Class

    ' ---- the tools

    <Fact>
    Public Sub CsvImportSavesEachLineAsADocumentAndRemovesTheFile()
        Using objBench As New ToolsBench
            Dim strIn As String = PickCsvImport(objBench)
            ' the id line names the fields (xds-ids of the invoice's structure), the next line heads them; a blank line gives no document
            Dim strIds As String = CsvIds(objBench, "invoice", "/general/number", "/general/qty", "/general/price")
            ' The first line holds the three fields' xds-ids, the second is the head, skipped as
            ' with-head is true, and the empty lines give no document; "2,50" is read with the
            ' decimal comma of cs-CZ.
            File.WriteAllText(strIn & "/a.csv", strIds & vbCrLf & "Number;Qty;Price" & vbCrLf & "F-1;3;2,50" & vbCrLf & vbCrLf & "F-2;1;10" & vbCrLf & vbCrLf)
            objBench.RunCommand("import-data")
            ' The database gives prices with two decimals, so 10 is read back as 10.00 and 2,50 as
            ' 2.50.
            Assert.Equal({"gnrl_nmbr=F-1;gnrl_qty=3;gnrl_prc=2.50", "gnrl_nmbr=F-2;gnrl_qty=1;gnrl_prc=10.00"},
                         objBench.Rows("SELECT gnrl_nmbr as 'gnrl_nmbr', gnrl_qty as 'gnrl_qty', gnrl_prc as 'gnrl_prc' FROM dbo.invc-!- ORDER BY pdk"))
            Assert.False(File.Exists(strIn & "/a.csv"), objBench.Info)
        End Using
    End Sub

    ''' <summary>
    ''' Columns with a format in the id line: an unknown format stops the file with a word of it;
    ''' dec(2) (work-folder/tools/csv-import/temps/formats.xsl) and the built-in keyList are imported;
    ''' an empty dec(2) cell, of a text or a number column, is imported as an empty column.
    ''' </summary>
    <Fact>
    Public Sub CsvImportSaysSoOfAnUnknownFormatAndImportsTheFormattedColumns()
        Using objBench As New ToolsBench
            Dim strIn As String = PickCsvImport(objBench)
            Dim strNumber As String = CsvIds(objBench, "invoice", "/general/number")
            ' The number's id carries the format suffix "-abc(1)", which the tool does not know;
            ' it names it in its info and leaves the file in place.
            File.WriteAllText(strIn & "/f.csv", strNumber & "-abc(1)" & vbCrLf & "Number" & vbCrLf & "2,5" & vbCrLf)
            objBench.RunCommand("import-data")
            Assert.Contains("abc(1).", objBench.Info)
            Assert.True(File.Exists(strIn & "/f.csv"))

            ' Three formatted columns, dec(2) on number and price and keyList on the label; the
            ' second data line ";;4" has empty number and price cells.
            File.WriteAllText(strIn & "/f.csv", strNumber & "-dec(2);" & CsvIds(objBench, "invoice", "/general/price") & "-dec(2);" & CsvIds(objBench, "invoice", "/x_common/label") & "-keyList" & vbCrLf & "Number;Price;Keys" & vbCrLf & "2,5;7;1, 02,x,3" & vbCrLf & ";;4" & vbCrLf)
            objBench.RunCommand("import-data")
            ' Worked through: "2,5" under dec(2) gives 2.50 and 7 gives 7.00, and the keyList "1,
            ' 02,x,3" gives "1,2,3", without the space, the leading zero and the x; in the second
            ' line the empty number comes back as an empty value and the empty price as no column
            ' at all.
            Assert.Equal({"gnrl_nmbr=2.50;gnrl_prc=7.00;xc_lbl=1,2,3", "gnrl_nmbr=;xc_lbl=4"}, objBench.Rows("SELECT gnrl_nmbr as 'gnrl_nmbr', gnrl_prc as 'gnrl_prc', xc_lbl as 'xc_lbl' FROM dbo.invc-!- ORDER BY pdk"))
            Assert.False(File.Exists(strIn & "/f.csv"), objBench.Info)
        End Using
    End Sub

    ''' <summary>A line paired (pair-to) on a value with an apostrophe updates the document of that value.</summary>
    <Fact>
    Public Sub CsvImportPairsALineOnAValueWithAnApostrophe()
        Using objBench As New ToolsBench
            objBench.Save("<invoice dkey='#1'><general><number>F'1</number><qty>3</qty></general></invoice>")
            Dim strIn As String = PickCsvImport(objBench)
            Dim strIds As String = CsvIds(objBench, "invoice", "/general/number", "/general/qty")
            File.WriteAllText(strIn & "/p.csv", strIds & vbCrLf & "Number;Qty" & vbCrLf & "F'1;5" & vbCrLf)
            ' pair-to is the number's id, the first in the id line, so a line whose number matches
            ' a saved document updates it instead of adding one.
            objBench.SetInput("pair-to", strIds.Split(";"c)(0))
            objBench.RunCommand("import-data")
            ' One row only, with qty 5 from the file in place of 3: the apostrophe in F'1 still
            ' found the saved invoice.
            Assert.Equal({"gnrl_nmbr=F'1;gnrl_qty=5"}, objBench.Rows("SELECT gnrl_nmbr as 'gnrl_nmbr', gnrl_qty as 'gnrl_qty' FROM dbo.invc-!- ORDER BY pdk"))
        End Using
    End Sub

    <Fact>
    Public Sub DuplicityReducerRemovesTheDuplicateAndMovesItsReferencesToTheKeptDocument()
        Using objBench As New ToolsBench
            ' The first two customers share name and city, the third only the city; lngCust holds
            ' their keys in that order.
            Dim lngCust As List(Of Long) = objBench.Save("<customer dkey='#1'><general><name>Alfa</name><city>Brno</city></general></customer>" &
                                                         "<customer dkey='#2'><general><name>Alfa</name><city>Brno</city></general></customer>" &
                                                         "<customer dkey='#3'><general><name>Beta</name><city>Brno</city></general></customer>")
            ' Each invoice points at a customer through fdk: F-1 at the duplicate, F-2 at the
            ' distinct third customer.
            objBench.Save("<invoice dkey='#i1'><general><number>F-1</number><customer fdk='" & lngCust(1) & "'/></general></invoice>" &
                          "<invoice dkey='#i2'><general><number>F-2</number><customer fdk='" & lngCust(2) & "'/></general></invoice>")
            RunDuplicityReducer(objBench)
            ' The first of the two duplicates is kept and the second is marked deleted (xc_del 1);
            ' the third, with another name, is untouched.
            Assert.Equal({"pdk=" & lngCust(0) & ";del=0", "pdk=" & lngCust(1) & ";del=1", "pdk=" & lngCust(2) & ";del=0"},
                         objBench.Rows("SELECT pdk as 'pdk', xc_del as 'del' FROM dbo.cstm-!- ORDER BY pdk"))
            ' F-1's reference is moved from the removed lngCust(1) to the kept lngCust(0); F-2
            ' keeps lngCust(2).
            Assert.Equal({"nmbr=F-1;cust=" & lngCust(0), "nmbr=F-2;cust=" & lngCust(2)},
                         objBench.Rows("SELECT gnrl_nmbr as 'nmbr', fdk1 as 'cust' FROM dbo.invc-!- ORDER BY pdk"))
        End Using
    End Sub

    ''' <summary>
    ''' A run of the duplicity reducer starts from no list a failed run left: after a run whose save
    ''' the database refused, the next run still keeps the first document and removes only its
    ''' duplicate.
    ''' </summary>
    <Fact>
    Public Sub DuplicityReducerRunAfterAFailedRunStartsAfresh()
        Using objBench As New ToolsBench
            Dim lngCust As List(Of Long) = objBench.Save("<customer dkey='#1'><general><name>Alfa</name><city>Brno</city></general></customer>" &
                                                         "<customer dkey='#2'><general><name>Alfa</name><city>Brno</city></general></customer>")
            ' The trigger makes every update of cstm fail with SQLSTATE 45000, so the database
            ' refuses the reducer's save.
            objBench.Sql("CREATE TRIGGER keep_cstm BEFORE UPDATE ON cstm FOR EACH ROW SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'kept'")
            RunDuplicityReducer(objBench)
            Assert.Equal({"del=0", "del=0"}, objBench.Rows("SELECT xc_del as 'del' FROM dbo.cstm-!- ORDER BY pdk"))
            objBench.Sql("DROP TRIGGER keep_cstm")
            ' With the trigger gone, the second run must give what a first run gives: the first
            ' kept, the second deleted.
            RunDuplicityReducer(objBench)
            Assert.Equal({"pdk=" & lngCust(0) & ";del=0", "pdk=" & lngCust(1) & ";del=1"}, objBench.Rows("SELECT pdk as 'pdk', xc_del as 'del' FROM dbo.cstm-!- ORDER BY pdk"))
        End Using
    End Sub


    <Fact>
    Public Sub DocumentRecounterRecountsTheSelectedDocumentsByTheirPlan()
        Using objBench As New ToolsBench
            ' F-1 has total and VAT 0, while F-2 already holds values that fit its qty and price,
            ' so only the recount can change F-1.
            objBench.Save("<invoice dkey='#1'><general><number>F-1</number><qty>3</qty><price>2,50</price><total>0</total><vat>0</vat></general></invoice>" &
                          "<invoice dkey='#2'><general><number>F-2</number><qty>2</qty><price>100</price><total>200</total><vat>42</vat></general></invoice>")
            objBench.PickTool("document-recounter")
            objBench.SetInput("doc-type", "invoice")
            objBench.SetInput("batch-size", "10")
            ' The select gives the pdk of every undeleted invoice; with a batch size of 10 both
            ' fit one batch.
            objBench.SetInput("select", "SELECT pdk as 'pdk' FROM dbo.invc-!- WHERE xc_del = 0")
            objBench.RunCommand("run-recounter")
            ' F-1: 3 × 2.50 = 7.50; the expected VAT values agree with a rate of 0.21 rounded to
            ' two places, 7.50 × 0.21 = 1.575 → 1.58 and 200 × 0.21 = 42, so F-2 keeps its values.
            Assert.Equal({"ttl=7.50;vat=1.58", "ttl=200.00;vat=42.00"}, objBench.Rows("SELECT gnrl_ttl as 'ttl', gnrl_vat as 'vat' FROM dbo.invc-!- ORDER BY pdk"))
        End Using
    End Sub


    <Fact>
    Public Sub CsvFillingWritesTheValuesOfThePairedDocumentsIntoTheFile()
        Using objBench As New ToolsBench
            objBench.Save("<customer dkey='#1'><general><name>Alfa</name><city>Brno</city></general></customer>" &
                          "<customer dkey='#2'><general><name>Beta</name><city>Praha</city></general></customer>")
            Dim strIn As String = Path.Combine(objBench.Wf, "csv-fill")
            Directory.CreateDirectory(strIn)
            Dim strIds As String = CsvIds(objBench, "customer", "/general/name", "/general/city")
            File.WriteAllText(strIn & "/c.csv", strIds & vbCrLf & "Name;City" & vbCrLf & "Beta;" & vbCrLf & "Alfa;" & vbCrLf & "Gama;" & vbCrLf)
            objBench.PickTool("csv-filling")
            objBench.SetInput("doc-name", "customer")
            objBench.SetInput("input-folder", strIn)
            objBench.SetInput("file-mask", "*.csv")
            objBench.SetInput("separator", ";")
            objBench.SetInput("with-head", "true")
            ' Lines are paired on the name, the first id, and the city, the second id, is filled
            ' from the paired document.
            objBench.SetInput("pair-to", strIds.Split(";"c)(0))
            objBench.SetInput("items-to-fill", strIds.Split(";"c)(1))
            objBench.RunCommand("fill-in-data")
            ' The file keeps its id line, head and line order; Beta gets Praha and Alfa Brno from
            ' their documents, and Gama, with no customer, keeps an empty city.
            Assert.Equal({strIds, "Name;City", "Beta;Praha", "Alfa;Brno", "Gama;"}, File.ReadAllText(strIn & "/c.csv").TrimEnd().Split({vbCrLf}, StringSplitOptions.None))
        End Using
    End Sub


    ''' <summary>
    ''' CSV export through a port (an action of the server, with a parameter line) and by the DAD (a
    ''' file per table of the documents, with the table's fields as columns). A port the server doesn't
    ''' hold: the tool says so, and Run (shared by all the tools) works again for the next run.
    ''' </summary>
    <Fact>
    Public Sub CsvExportSaysSoOfAnUnknownPortAndWritesAPortsRowsAndTheDadsTables()
        Using objBench As New ToolsBench
            objBench.Save("<invoice dkey='#1'><general><number>F-1</number><qty>3</qty></general></invoice>" &
                          "<invoice dkey='#2'><general><number>F-2</number><qty>1</qty></general></invoice>" &
                          "<customer dkey='#3'><general><name>Alfa</name><city>Brno</city></general></customer>")
            File.WriteAllText(objBench.Srv.DataFolder & "/actions/invoices.sql", "SELECT gnrl_nmbr as 'number', gnrl_qty as 'qty' FROM invc WHERE xc_del = 0 AND gnrl_qty >= @minqty ORDER BY pdk")
            Dim strOut As String = Path.Combine(objBench.Wf, "csv-out")
            Directory.CreateDirectory(strOut)
            objBench.PickTool("csv-export")
            objBench.SetInput("export-type", "port")
            objBench.SetInput("output-folder", strOut)
            objBench.SetInput("output-file", "invoices.csv")
            objBench.SetInput("port-name", "no-such-port")
            objBench.RunCommand("export-data")
            ' The info names the missing port, and the first option button being enabled again
            ' shows that Run can be used for the next run.
            Assert.Contains("no-such-port", objBench.Info)
            Assert.True(objBench.Tools.cmdOption01.Enabled)

            objBench.SetInput("port-name", "invoices")
            ' The params input holds the parameter's name on one line and its value on the next:
            ' minqty 2 keeps F-1 (qty 3) and drops F-2 (qty 1).
            objBench.SetInput("params", "minqty" & vbCrLf & "2")
            objBench.SetInput("insert-head", "true")
            objBench.RunCommand("export-data")
            Assert.Equal({"number;qty", "F-1;3"}, File.ReadAllText(strOut & "/invoices.csv").TrimEnd().Split({vbCrLf}, StringSplitOptions.None))

            ' The DAD export writes a file per table of the map, its first line the table's
            ' fields, into the folder the port export used.
            objBench.SetInput("export-type", "dad")
            objBench.SetInput("dad-map", objBench.Srv.DataFolder & "/database/roles/R0000001/dad.xml")
            objBench.RunCommand("export-data")
            Dim astrCust() As String = File.ReadAllText(strOut & "/cstm.csv").TrimEnd().Split({vbCrLf}, StringSplitOptions.None)
            Dim astrCols() As String = astrCust(0).Split(";"c)
            Assert.Equal(2, astrCust.Length)
            ' The column is found by its name in the head, so the test does not depend on the
            ' order of the fields; the invoices' file below is its head and two lines.
            Assert.Equal("Alfa", astrCust(1).Split(";"c)(Array.IndexOf(astrCols, "gnrl_name")))
            Assert.Equal(3, File.ReadAllText(strOut & "/invc.csv").TrimEnd().Split({vbCrLf}, StringSplitOptions.None).Length)
            Assert.False(File.Exists(strOut & "/invc_xc_add.csv"))   ' the additions only with incl-xadds
            Assert.False(File.Exists(strOut & "/xishd.csv"))         ' the system documents only with incl-xsyst

            ' a value holding the delimiter has it swapped, so the line keeps its columns
            objBench.Save("<invoice dkey='#4'><general><number>F;3</number><qty>2</qty></general></invoice>")
            ' Back to the port export, now with the invoice F;3 saved above: its qty 2 passes
            ' minqty, its ";" comes out as ",", so the line keeps two columns, and the file holds
            ' only this run's lines.
            objBench.SetInput("export-type", "port")
            objBench.RunCommand("export-data")
            Assert.Equal({"number;qty", "F-1;3", "F,3;2"}, File.ReadAllText(strOut & "/invoices.csv").TrimEnd().Split({vbCrLf}, StringSplitOptions.None))
        End Using
    End Sub


    <Fact>
    Public Sub AddAttachsUploadsTheFilesAsAdditionsOfTheDocumentsTheirNamesNumber()
        Using objBench As New ToolsBench
            ' The invoice numbers are five digits long, the length the file names start with.
            Dim lngInv As List(Of Long) = objBench.Save("<invoice dkey='#1'><general><number>10001</number></general></invoice>" &
                                                        "<invoice dkey='#2'><general><number>10002</number></general></invoice>")
            Dim strIn As String = Path.Combine(objBench.Wf, "scans")
            Directory.CreateDirectory(strIn)
            File.WriteAllText(strIn & "/10001_order.pdf", "%PDF-1.4 order")
            File.WriteAllText(strIn & "/10001_delivery.pdf", "%PDF-1.4 delivery")
            File.WriteAllText(strIn & "/10002_order.pdf", "%PDF-1.4 second")
            objBench.PickTool("add-attachs")
            objBench.SetInput("doc-name", "invoice")
            objBench.SetInput("doc-label", "Faktury")
            objBench.SetInput("input-folder", strIn)
            objBench.SetInput("column", CsvIds(objBench, "invoice", "/general/number"))
            ' id-length 5 takes the first five characters of a file name as the value looked up in
            ' the number column; with cut-id-for-name the caption is the rest, e.g.
            ' 10001_order.pdf gives the caption _order.pdf on invoice 10001.
            objBench.SetInput("id-length", "5")
            objBench.SetInput("cut-id-for-name", "true")
            objBench.RunCommand("add-attachs")
            ' Sorted by document, then caption, so for the first invoice _delivery.pdf comes
            ' before _order.pdf.
            Dim lstAdds As List(Of String) = objBench.Rows("SELECT tdk as 'doc', typ as 'typ', capt as 'capt', ref as 'ref' FROM dbo.invc_xc_add-!- ORDER BY tdk, capt")
            ' The ref part is cut off before comparing, since its path is made by the upload; it
            ' is checked on its own below.
            Assert.Equal({"doc=" & lngInv(0) & ";typ=file;capt=_delivery.pdf", "doc=" & lngInv(0) & ";typ=file;capt=_order.pdf", "doc=" & lngInv(1) & ";typ=file;capt=_order.pdf"},
                         lstAdds.Select(Function(s) s.Substring(0, s.IndexOf(";ref="))).ToArray())
            ' each reference is the uploaded file in the site's files
            Dim strRef As String = lstAdds(2).Substring(lstAdds(2).IndexOf(";ref=") + 5)
            Assert.StartsWith("files/", strRef)
            ' The third row's reference, the second invoice's file, leads under the site folder to
            ' the uploaded content; afterwards the input folder holds no file.
            Assert.Equal("%PDF-1.4 second", File.ReadAllText(objBench.Srv.DataFolder & "/site/" & strRef))
            Assert.Empty(Directory.GetFiles(strIn))
        End Using
    End Sub


    <Fact>
    Public Sub ExportFilesCopiesTheFileAdditionsOfTheDocumentsOut()
        Using objBench As New ToolsBench
            ' The first addition's file exists under site/files/a1, where files-prefix plus its
            ' reference leads; lost.pdf is never created.
            Directory.CreateDirectory(objBench.Srv.DataFolder & "/site/files/a1")
            File.WriteAllText(objBench.Srv.DataFolder & "/site/files/a1/scan.pdf", "%PDF-1.4 scan")
            Dim lngInv As List(Of Long) = objBench.Save("<invoice dkey='#1'><general><number>F-1</number></general><x_common><addition skey='#a'>" &
                                                        "<add_type__>file</add_type__><caption>scan.pdf</caption><reference>files/a1/scan.pdf</reference><date>2026-12-01</date></addition>" &
                                                        "<addition skey='#b'><add_type__>file</add_type__><caption>lost.pdf</caption><reference>files/a1/lost.pdf</reference><date>2026-12-02</date></addition></x_common></invoice>")
            Dim strOut As String = Path.Combine(objBench.Wf, "exported")
            Directory.CreateDirectory(strOut)
            objBench.PickTool("export-files")
            objBench.SetInput("doc-type", "invoice")
            objBench.SetInput("files-prefix", objBench.Srv.DataFolder & "/site")
            objBench.SetInput("output-folder", strOut)
            objBench.SetInput("for-label-a", CsvIds(objBench, "invoice", "/general/number"))
            objBench.RunCommand("export-files")
            Dim astrOut() As String = Directory.GetFiles(strOut)
            Assert.Equal(1, astrOut.Length)    ' the addition whose file is missing is counted, not copied
            ' The name begins with the number from for-label-a, then the date after "__", then the
            ' caption with its dot as "_", then the document's key followed by "-"; the rest of
            ' the name is not checked.
            Assert.StartsWith("F-1 - __2026-12-01 - scan_pdf (" & lngInv(0) & "-", Path.GetFileName(astrOut(0)))
            Assert.Equal("%PDF-1.4 scan", File.ReadAllText(astrOut(0)))
        End Using
    End Sub


    ''' <summary>
    ''' Requests sending: a typed request goes to the server and its response shows in the task; with
    ''' the dispenser its documents are saved in batches.
    ''' </summary>
    <Fact>
    Public Sub RequestsSendingSendsTheRequestAndShowsTheResponse()
        Using objBench As New ToolsBench
            objBench.PickTool("requests-sending")
            objBench.SetInput("request", "<request><save-document><customer dkey='#1'><general><name>Alfa</name></general></customer></save-document></request>")
            objBench.RunCommand("send-request")
            ' The response is written into the task's response input; on the fresh database the
            ' first customer gets dkey 1.
            Assert.Contains("<save-result doc-type=""customer"" orig-dkey=""#1"" type=""ok"" dkey=""1"" />", ftTransfer.fTools.data.GetTaskInpValue("response"))
            objBench.SetInput("request", "<request><save-document><customer dkey='#2'><general><name>Beta</name></general></customer><customer dkey='#3'><general><name>Gama</name></general></customer></save-document></request>")
            ' With the dispenser on, the request's documents are saved in batches; Beta and Gama
            ' then follow Alfa in the table.
            objBench.SetInput("dispenser", "true")
            objBench.RunCommand("send-request")
            Assert.Equal({"name=Alfa", "name=Beta", "name=Gama"}, objBench.Rows("SELECT gnrl_name as 'name' FROM dbo.cstm-!- ORDER BY pdk"))
        End Using
    End Sub


    <Fact>
    Public Sub LookForXdsIdsListsTheTablesWhoseSettingsNameTheIds()
        Using objBench As New ToolsBench
            objBench.Save("<x_item_shared dkey='#1'><general><auto_id>5</auto_id><display_label>Invoices</display_label><root_type>corporate</root_type><item_type>t</item_type></general></x_item_shared>" &
                          "<x_item_shared dkey='#2'><general><auto_id>6</auto_id><display_label>Customers</display_label><root_type>corporate</root_type><item_type>t</item_type></general></x_item_shared>")
            Dim strTotal As String = CsvIds(objBench, "invoice", "/general/total")
            ' Table 5's column names the total's id with an "e" before it in id-label; table 6
            ' names only "name", so only table 5 is expected in the result.
            objBench.SaveSettings("corporate-table", "5", "<table-file><table id='5' doc-type='invoice'><select><columns><column id-label='e" & strTotal & "' col-label='Total' width='80'/></columns></select></table></table-file>")
            objBench.SaveSettings("corporate-table", "6", "<table-file><table id='6' doc-type='customer'><select><columns><column id-label='name' col-label='Name' width='80'/></columns></select></table></table-file>")
            Dim strTarget As String = Path.Combine(objBench.Wf, "found-ids.xml")
            objBench.PickTool("look-for-xds-ids")
            objBench.SetInput("root-type", "corporate")
            objBench.SetInput("id-list", strTotal)
            objBench.SetInput("target-file", strTarget)
            objBench.RunCommand("look-for-xds-ids")
            Dim objFound As New MSXML2.DOMDocument60
            Assert.True(objFound.load(strTarget))
            Assert.Equal("5", CStr(objFound.selectSingleNode("/found-ids/table/@id").text))
            Assert.Equal(1, objFound.selectNodes("/found-ids/table").length)
            Assert.Equal(1, objFound.selectNodes("/found-ids/table/id[@value='" & strTotal & "']/occurre/column").length)
        End Using
    End Sub


    ''' <summary>
    ''' With no ids the tool writes a summary: each element of the tables' settings lists, in its
    ''' i:in, every table that has it.
    ''' </summary>
    <Fact>
    Public Sub LookForXdsIdsSummaryListsEveryTableWhoseSettingsNameTheElement()
        Using objBench As New ToolsBench
            For Each strId As String In {"5", "6", "7"}
                ' Each item is saved in its own request, so the temporary dkey '#1' can be the
                ' same in all three.
                objBench.Save("<x_item_shared dkey='#1'><general><auto_id>" & strId & "</auto_id><root_type>corporate</root_type><item_type>t</item_type></general></x_item_shared>")
                objBench.SaveSettings("corporate-table", strId, "<table-file><table id='" & strId & "'><view><sorting/></view></table></table-file>")
            Next
            Dim strTarget As String = Path.Combine(objBench.Wf, "summary.xml")
            objBench.PickTool("look-for-xds-ids")
            objBench.SetInput("root-type", "corporate")
            objBench.SetInput("id-list", "")
            objBench.SetInput("target-file", strTarget)
            objBench.RunCommand("look-for-xds-ids")
            Dim objSummary As New MSXML2.DOMDocument60
            Assert.True(objSummary.load(strTarget))
            ' With an empty id list the tool writes the summary: the view element of the three
            ' tables' settings lists each table as "id:" and ";", in id order.
            Assert.Equal("5:;6:;7:;", CStr(CType(objSummary.selectSingleNode("/table/view"), MSXML2.IXMLDOMElement).getAttribute("i:in")))
        End Using
    End Sub


    <Fact>
    Public Sub UpdateTabSettingsTransformsEachTablesSettingsAndSavesThemBack()
        Using objBench As New ToolsBench
            objBench.Save("<x_item_shared dkey='#1'><general><auto_id>5</auto_id><root_type>corporate</root_type><item_type>t</item_type></general></x_item_shared>" &
                          "<x_item_shared dkey='#2'><general><auto_id>6</auto_id><root_type>corporate</root_type><item_type>t</item_type></general></x_item_shared>")
            objBench.SaveSettings("corporate-table", "5", "<table-file><table id='5' label='Invoices'/></table-file>")
            objBench.SaveSettings("corporate-table", "6", "<table-file><table id='6' label='Customers'/></table-file>")
            objBench.PickTool("update-tab-settings")
            ' resave-table.xsl is applied to each table's settings before they are saved back.
            objBench.SetInput("temp-name", "resave-table.xsl")
            objBench.SetInput("root-type", "corporate")
            ' The select gives the auto id of each undeleted item, 5 and 6, each a table whose
            ' settings are processed.
            objBench.SetInput("select", "SELECT gnrl_atid as 'id' FROM dbo.xishd-!- WHERE xc_del = 0 ORDER BY gnrl_atid")
            objBench.RunCommand("update-settings")
            Dim strTask As String = ftTransfer.fTools.data.Settings.ActualToolTaskFolder
            For Each strId As String In {"5", "6"}
                Dim objOut As New MSXML2.DOMDocument60
                ' For each table the task folder gets an id-output.xml holding the save-settings
                ' request that was sent.
                Assert.True(objOut.load(strTask & "/task-spec-file/" & strId & "-output.xml"), objBench.Info)
                Assert.NotNull(objOut.selectSingleNode("/request/save-settings[@type='corporate-table' and @tb-id='" & strId & "']/table-file/table[@id='" & strId & "']"))
                ' saved back: the lock the tool took to read them is released
                Assert.False(File.Exists(objBench.Srv.DataFolder & "/settings/corporate-table.t-" & strId & ".u-.xml.lock"))
                Assert.True(File.Exists(objBench.Srv.DataFolder & "/settings/corporate-table.t-" & strId & ".u-.xml"))
            Next
        End Using
    End Sub


    ''' <summary>A branch on the source: folder 10 with its table 11 (the table's settings kept).</summary>
    Private Shared Function SourceBranch(ByVal objBench As ToolsBench) As CDatClient
        Dim objSrc As CDatClient = objBench.SourceServer()
        Dim lngFolder As Long = objBench.Save("<x_item_shared dkey='#f'><general><auto_id>10</auto_id><item_type>f</item_type><system_name>orders</system_name><display_label>Orders</display_label><root_type>corporate</root_type></general></x_item_shared>", objSrc)(0)
        ' The table's parent is the folder's new key on the source, and its branch string is that
        ' key followed by "-".
        objBench.Save("<x_item_shared dkey='#t'><general><auto_id>11</auto_id><item_type>t</item_type><system_name>invoices</system_name><display_label>Invoices</display_label><root_type>corporate</root_type>" &
                      "<parent fdk='" & lngFolder & "'/><branch_string>" & lngFolder & "-</branch_string></general><table_properties><multiple>n</multiple><doc_type>invoice</doc_type></table_properties></x_item_shared>", objSrc)
        objBench.SaveSettings("corporate-table", "11", "<table-file><table id='11' label='Invoices' doc-type='invoice'/></table-file>", objSrc)
        Return objSrc
    End Function

    <Fact>
    Public Sub BranchTransferCopiesABranchWithItsSettingsFromTheSourceServer()
        Using objBench As New ToolsBench
            Dim objSrc As CDatClient = SourceBranch(objBench)
            objBench.PickTool("branch-transfer")
            objBench.SetInput("transfer-type", "direct")
            objBench.SetInput("source-app-http", objSrc.FxnServerAddress)
            ' Only the folder's id is given; include-descendants brings table 11 along.
            objBench.SetInput("ids-to-transfer", "10")
            objBench.SetInput("include-descendants", "true")
            objBench.SetInput("do-intranet", "true")
            objBench.RunCommand("branch-transfer")
            Dim lstItems As List(Of String) = objBench.Rows("SELECT pdk as 'pdk', gnrl_atid as 'id', gnrl_itmtp as 'type', fdk1 as 'parent', gnrl_brnstr as 'branch' FROM dbo.xishd-!- ORDER BY gnrl_atid")
            Assert.Equal(2, lstItems.Count)
            ' Substring(4) cuts "pdk=" off the folder's first column, giving its key on the
            ' target.
            Dim strFolderPdk As String = lstItems(0).Split(";"c)(0).Substring(4)
            Assert.Equal("pdk=" & strFolderPdk & ";id=10;type=f;branch=", lstItems(0))
            ' The table's parent and branch string point at the folder's key on the target, not at
            ' its key on the source; its settings reach the target's settings folder too.
            Assert.EndsWith(";id=11;type=t;parent=" & strFolderPdk & ";branch=" & strFolderPdk & "-", lstItems(1))
            Assert.True(File.Exists(objBench.Srv.DataFolder & "/settings/corporate-table.t-11.u-.xml"))
        End Using
    End Sub


    ''' <summary>
    ''' Branch transfer through files: to-file writes the source branch's requests and their list into
    ''' the transfer folder; from-file sends them to the target, each child under its new parent.
    ''' </summary>
    <Fact>
    Public Sub BranchTransferWritesTheBranchToFilesAndSendsThemFromThere()
        Using objBench As New ToolsBench
            Dim objSrc As CDatClient = SourceBranch(objBench)
            Dim strFolder As String = Path.Combine(objBench.Wf, "transfer")
            Directory.CreateDirectory(strFolder)
            objBench.PickTool("branch-transfer")
            objBench.SetInput("transfer-type", "to-file")
            objBench.SetInput("tranfer-folder", strFolder)
            objBench.SetInput("source-app-http", objSrc.FxnServerAddress)
            objBench.SetInput("ids-to-transfer", "10")
            objBench.SetInput("include-descendants", "true")
            objBench.SetInput("do-intranet", "true")
            objBench.RunCommand("branch-transfer")
            Dim objList As New MSXML2.DOMDocument60
            ' The list holds one file per item, tf-10.xml with no parent id and tf-11.xml with
            ' parent 10; the message boxes' texts are the assertion's message, and the target's
            ' table stays empty.
            Assert.True(objList.load(strFolder & "/file-list.xml"), String.Join(vbLf, objBench.Texts))
            Assert.Equal({"tf-10.xml:10:", "tf-11.xml:11:10"}, objList.selectNodes("/file-list/file").Cast(Of MSXML2.IXMLDOMElement)().Select(Function(f) f.getAttribute("name") & ":" & f.getAttribute("id") & ":" & f.getAttribute("parent-id")).ToArray())
            Assert.Empty(objBench.Rows("SELECT pdk as 'pdk' FROM dbo.xishd-!-"))

            objBench.SetInput("transfer-type", "from-file")
            objBench.RunCommand("branch-transfer")
            Dim lstItems As List(Of String) = objBench.Rows("SELECT pdk as 'pdk', gnrl_atid as 'id', fdk1 as 'parent' FROM dbo.xishd-!- ORDER BY gnrl_atid")
            Assert.Equal(2, lstItems.Count)
            ' Only the transfer type changed for this run; the table's parent on the target is the
            ' key the folder got now.
            Assert.EndsWith(";id=11;parent=" & lstItems(0).Split(";"c)(0).Substring(4), lstItems(1))
            Assert.True(File.Exists(objBench.Srv.DataFolder & "/settings/corporate-table.t-11.u-.xml"))
        End Using
    End Sub


    <Fact>
    Public Sub BrimeriaCreatorSavesTheBrimeriaDefinitionsOfTheItems()
        Using objBench As New ToolsBench
            Dim lngFolder As Long = objBench.Save("<x_item_shared dkey='#f'><general><auto_id>20</auto_id><item_type>f</item_type><system_name>sales</system_name><display_label>Sales</display_label><root_type>corporate</root_type></general><access><on_brimeria>true</on_brimeria></access></x_item_shared>")(0)
            objBench.Save("<x_item_shared dkey='#t'><general><auto_id>21</auto_id><item_type>t</item_type><system_name>invoices</system_name><display_label>Invoices</display_label><root_type>corporate</root_type>" &
                          "<parent fdk='" & lngFolder & "'/><branch_string>" & lngFolder & "-</branch_string></general><table_properties><multiple>n</multiple><doc_type>invoice</doc_type></table_properties><access><on_brimeria>true</on_brimeria></access></x_item_shared>")
            objBench.SaveSettings("corporate-table", "20", "<table-file><table id='20' label='Sales'><view><sorting/></view></table></table-file>")
            objBench.SaveSettings("corporate-table", "21", "<table-file><table id='21' label='Invoices' doc-type='invoice'><select><columns><column id-label='number' col-label='Number' width='80'/></columns></select><view><sorting/></view></table></table-file>")
            objBench.PickTool("brimeria-creator")
            objBench.SetInput("ids-to-create", "20")
            objBench.SetInput("include-descendants", "true")
            objBench.SetInput("make-cxd", "true")
            objBench.SetInput("make-page-cxd", "true")
            objBench.RunCommand("create-brimeria")
            Dim objPage As New MSXML2.DOMDocument60
            ' Each item gets its own page settings file; the folder's page lists table 21 by its
            ' system name, and the table's page names its doc type and each column with its
            ' col-label.
            Assert.True(objPage.load(objBench.Srv.DataFolder & "/settings/brimeria.page.t-20.u-.xml"))
            Assert.Equal("invoices", CStr(objPage.selectSingleNode("/page[@id='20' and @name='sales']/item[@id='21']/@name").text))
            Assert.True(objPage.load(objBench.Srv.DataFolder & "/settings/brimeria.page.t-21.u-.xml"))
            Assert.Equal("Number", CStr(objPage.selectSingleNode("/page[@id='21']/table[@doc-type='invoice']/column[@name='number']/@label").text))
        End Using
    End Sub


    ''' <summary>
    ''' make-temps writes each table's template into the site's brimeria xslt folder, saved there or
    ''' through http-save; applied to the table's select result it gives the table: a header of the
    ''' visible columns' labels and a row of their values per result row. The customers' table file
    ''' has view/public.
    ''' </summary>
    <Fact>
    Public Sub BrimeriaCreatorMakesATemplatePerTableThatShowsItsSelectResult()
        Using objBench As New ToolsBench
            Dim lngFolder As Long = objBench.Save("<x_item_shared dkey='#f'><general><auto_id>30</auto_id><item_type>f</item_type><system_name>shop</system_name><root_type>corporate</root_type></general><access><on_brimeria>true</on_brimeria></access></x_item_shared>")(0)
            objBench.SaveSettings("corporate-table", "30", "<table-file><table id='30'/></table-file>")
            ' a table of the folder: its key column has no width (not shown), each other column ("name:label:template", "...:separ" a separ-line one) names its column template
            Dim objAddTable As Action(Of String, String, String, String()) =
                Sub(strId, strDoc, strView, astrCols)
                    objBench.Save("<x_item_shared dkey='#t'><general><auto_id>" & strId & "</auto_id><item_type>t</item_type><system_name>t" & strId & "</system_name><display_label>" & strDoc & "s</display_label><root_type>corporate</root_type>" &
                                  "<parent fdk='" & lngFolder & "'/><branch_string>" & lngFolder & "-</branch_string></general><table_properties><multiple>n</multiple><doc_type>" & strDoc & "</doc_type></table_properties><access><on_brimeria>true</on_brimeria></access></x_item_shared>")
                    ' The key column pdk has width 0 so it is not shown, though a template is
                    ' still chosen for it.
                    Dim strCols As String = "<column id-label='pdk' col-label='Key' width='0'/>"
                    Dim strWhens As String = "<xsl:when test=""name()='pdk'""><xsl:call-template name='_numb'/></xsl:when>"
                    For Each astrCol() As String In astrCols.Select(Function(c) c.Split(":"c))
                        ' Each column string "name:label:template" gives a column 60 wide; a
                        ' fourth part sets separ-line, as city:City:_varc:separ does.
                        strCols &= "<column id-label='" & astrCol(0) & "' col-label='" & astrCol(1) & "' width='60'" & If(astrCol.Length > 3, " separ-line='true'", "") & "/>"
                        strWhens &= "<xsl:when test=""name()='" & astrCol(0) & "'""><xsl:call-template name='" & astrCol(2) & "'/></xsl:when>"
                    Next
                    ' strView goes before the sorting in the view, so the customers' table gets
                    ' view/public.
                    objBench.SaveSettings("corporate-table", strId, "<table-file><table id='" & strId & "' doc-type='" & strDoc & "'><select><columns>" & strCols & "</columns></select>" &
                                          "<view>" & strView & "<sorting/><xsl:choose xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>" & strWhens & "</xsl:choose></view></table></table-file>")
                End Sub
            objAddTable("31", "invoice", "", {"number:Number:_varc", "qty:Qty:_numb"})
            objAddTable("32", "customer", "<public/>", {"name:Name:_varc", "city:City:_varc:separ"})
            objBench.Save("<invoice dkey='#1'><general><number>F-1</number><qty>3</qty></general></invoice><invoice dkey='#2'><general><number>F-2</number><qty>1</qty></general></invoice>" &
                          "<customer dkey='#3'><general><name>Alfa</name><city>Brno</city></general></customer>")
            ' Each entry maps a table id to its select and to the expected rows, cells joined by
            ' "|" and rows by ";"; the customers' City column, a separ-line one, comes as its own
            ' row "City: Brno" after Alfa's row, and its label is not in the head.
            Dim objTables As New Dictionary(Of String, String()) From {
                {"31", {"SELECT pdk as 'pdk', gnrl_nmbr as 'number', gnrl_qty as 'qty' FROM dbo.invc-!- ORDER BY pdk", "Number|Qty;F-1|3;F-2|1"}},
                {"32", {"SELECT pdk as 'pdk', gnrl_name as 'name', gnrl_city as 'city' FROM dbo.cstm-!- ORDER BY pdk", "Name;Alfa;City: Brno"}}}
            Dim strXslt As String = objBench.Srv.DataFolder & "/site/brimeria/xslt"
            objBench.PickTool("brimeria-creator")
            objBench.SetInput("ids-to-create", "30")
            objBench.SetInput("include-descendants", "true")
            objBench.SetInput("make-cxd", "true")
            objBench.SetInput("make-temps", "true")
            objBench.SetInput("brimeria-xslt", "brimeria/xslt")
            ' Two passes over the same tables: first the templates are written to the folder, then
            ' through http-save, which stays set once set.
            For Each blnHttp As Boolean In {False, True}
                If blnHttp Then objBench.SetInput("http-save", "true")
                objBench.RunCommand("create-brimeria")
                For Each objTab As KeyValuePair(Of String, String()) In objTables
                    Dim objXsl As New MSXML2.DOMDocument60
                    ' Each template is at tab0000/tab<id>.xsl under the xslt folder; the message
                    ' names the pass and the info.
                    Assert.True(objXsl.load(strXslt & "/tab0000/tab" & objTab.Key & ".xsl"), blnHttp & ": " & objBench.Info)
                    Dim objReq As New MSXML2.DOMDocument60
                    objReq.loadXML("<request><sql-query><select type='t'/></sql-query></request>")
                    objReq.documentElement.firstChild.firstChild.text = objTab.Value(0)
                    Dim objTable As New MSXML2.DOMDocument60
                    ' The select is run on the server and the template applied to the whole result
                    ' document.
                    objBench.Client.GetXMLFromServer(objReq.documentElement, "", True).ownerDocument.transformNodeToObject(objXsl, objTable)
                    ' the header's labels, then each row's values
                    Assert.Equal(objTab.Value(1), String.Join(";", objTable.selectNodes("/table/*/tr").Cast(Of MSXML2.IXMLDOMElement)().Select(Function(r) String.Join("|", r.selectNodes("*").Cast(Of MSXML2.IXMLDOMNode)().Select(Function(c) c.text)))))
                Next
                ' The folder is deleted after each pass, so the second pass must write the
                ' templates again itself.
                Directory.Delete(strXslt, True)
            Next
        End Using
    End Sub


    ''' <summary>The duplicity reducer on customers of the same name and city, keeping the first.</summary>
    Private Shared Sub RunDuplicityReducer(ByVal objBench As ToolsBench)
        ' name is indicator a and city indicator b: customers equal in both count as duplicates.
        objBench.PickTool("duplicity-reducer")
        objBench.SetInput("doc-type", "customer")
        objBench.SetInput("indicator-a", CsvIds(objBench, "customer", "/general/name"))
        objBench.SetInput("indicator-b", CsvIds(objBench, "customer", "/general/city"))
        objBench.RunCommand("run-reducer")
    End Sub

    ''' <summary>csv-import picked for invoices from the *.csv files, headed and separated by ";", of a new folder, which it gives.</summary>
    Private Shared Function PickCsvImport(ByVal objBench As ToolsBench) As String
        Dim strIn As String = Path.Combine(objBench.Wf, "csv-in")
        Directory.CreateDirectory(strIn)
        objBench.PickTool("csv-import")
        objBench.SetInput("doc-name", "invoice")
        objBench.SetInput("input-folder", strIn)
        objBench.SetInput("file-mask", "*.csv")
        objBench.SetInput("separator", ";")
        objBench.SetInput("with-head", "true")
        Return strIn
    End Function

    ''' <summary>The xds-ids of fields of a document's structure (from its role folder), as a CSV id line.</summary>
    Private Shared Function CsvIds(ByVal objBench As ToolsBench, ByVal strDoc As String, ByVal ParamArray astrWays() As String) As String
        Dim objStruct As New MSXML2.DOMDocument60
        Assert.True(objStruct.load(objBench.Srv.DataFolder & "/site/roles/R0000001/" & strDoc & "/structure.xml"))
        ' Each way is appended to /document-set/<doc>, e.g. /general/number to
        ' /document-set/invoice, its element's xds-id taken and the ids joined with ";"; a way
        ' with no element there throws.
        Return String.Join(";", astrWays.Select(Function(w) CStr(CType(objStruct.selectSingleNode("/document-set/" & strDoc & w), MSXML2.IXMLDOMElement).getAttribute("xds-id"))))
    End Function

End Class
