Imports System.Linq
Imports System.Reflection
Imports Xunit

''' <summary>
''' The application settings window (frmAppSettsDetail) as a user works in it on a new application:
''' each test opens one in a copy of the shipped work folder, shows the window as frmMain does,
''' clicks its controls from one timer and answers the windows they open (choices, file dialogs,
''' input boxes, messages) from another, in the order given.
''' </summary>
Public Class AppSettingsTests

    ''' <summary>
    ''' Name of the second application that every test adds to the new one; it is the item chosen in
    ''' the window's list, the key given to the settings and protocol calls, and the subfolder name
    ''' under app-types and protocols checked in the asserts.
    ''' </summary>
    Private Const APP As String = "parcel"

    ''' <summary>
    ''' A copy of the shipped work folder with a new application in it that has another application
    ''' "parcel", opened with nothing unsaved; returns its folder.
    ''' </summary>
    Private Shared Function OpenNewApp() As String
        ' The work folder is pointed at the copy before any settings are loaded or the new
        ' application is made, so that every later step works on this copy.
        Dim strWf As String = CopyOfWorkFolder()
        Dim strApp As String = strWf & "\parcelapp"
        RpTransfer.rpData.WorkFolder = strWf
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage())
        ' The application's versions folder, with an updates list holding a single version entry,
        ' is written before the application is made.
        Directory.CreateDirectory(strWf & "/parcelapp/versions")
        File.WriteAllText(strWf & "/parcelapp/versions/updates-list.xml", "<updates-list><versions><version caption='first' major='01' minor='01' revision='01' status='0' subfolder='ver01-01-01' creator='main'/></versions></updates-list>")
        ' Cleared here so that making the application starts from a state with nothing marked as
        ' changed.
        RpTransfer.rpSettings.AppSettings.Changed = False
        Assert.True(RpTransfer.rpSettings.NewClientApp(True))
        ' The replication folders point into the new application's own folder, and the application
        ' "parcel" is added before the settings are saved to parcelapp.xcf, the file that later
        ' tests read back.
        With RpTransfer.rpSettings.AppSettings
            .BasicReplicFoldersAppSyst = strApp
            .BasicReplicFoldersVersions = strApp & "\versions"
            .BasicCustomerWebURI = "https://www.parcel.com/"
            .SetApplication(APP)
            .Save(strApp & "\parcelapp.xcf")
        End With
        ' Opened again from the saved file, so each test starts from what was saved and not from
        ' the values just set in memory.
        Assert.True(RpTransfer.rpSettings.OpenClientApp(strApp & "\parcelapp.xcf"))
        Return strApp
    End Function

    ''' <summary>An input file of the given name and text in a new folder; returns its path.</summary>
    Private Shared Function InputFile(ByVal strName As String, ByVal strText As String) As String
        ' A new folder named by a GUID per call, so two tests that both write, for example,
        ' parcel.json never share a file; the file name matters, since an imported JSON is kept as
        ' that name plus .xml under app-types.
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "sv-in-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        File.WriteAllText(Path.Combine(strFolder, strName), strText)
        Return Path.Combine(strFolder, strName)
    End Function

    ''' <summary>
    ''' Shows the settings window as frmMain does; once it is shown, runs aobjSteps on it one per tick
    ''' whenever no other window is open over it, then presses OK (under Mono its closing asks first
    ''' to save changes, if any). Windows opened meanwhile are answered by aobjAnswers in order; one
    ''' that none answers is closed after a while and noted. Returns the texts of the messages shown
    ''' and those notes.
    ''' </summary>
    Private Shared Function InSettings(ByVal aobjSteps() As Action(Of frmAppSettsDetail), ByVal ParamArray aobjAnswers() As Func(Of Form, Boolean)) As List(Of String)
        ' Collects the text of each message box once and a note for every window closed unanswered
        ' or every failure to close by OK; it is returned and is also shown in the failure text of
        ' the final assert.
        Dim lstSaid As New List(Of String)
        ' The counters are captured by both Tick handlers; forms timers tick on the UI thread
        ' inside the modal loops of ShowDialog and of any window opened over it, so the handlers
        ' never run at the same time.
        Dim intStep As Integer = 0
        Dim intAnswer As Integer = 0
        Dim intWaited As Integer = 0
        ' The last window found over the settings window, so that a window still open on later
        ' ticks is neither recorded twice nor given a fresh wait.
        Dim frmSeen As Form = Nothing
        Dim frmSetts As frmAppSettsDetail = RpTransfer.rpFrmLdr.AppSettsDetail
        ' Application.OpenForms lists forms in the order they were opened, so the last visible
        ' modal one other than the settings window is the one currently on top and waiting for
        ' input.
        Dim fnOver As Func(Of Form) = Function() Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f IsNot frmSetts AndAlso f.Modal)
        Dim tmrAnswer As New Timer With {.Interval = 100}
        ' Answers whatever modal window is on top, every 100 ms.
        AddHandler tmrAnswer.Tick,
            Sub(s, e)
                Dim frm As Form = fnOver()
                If frm Is Nothing Then Exit Sub
                ' A window seen for the first time restarts the wait count, and a message box has
                ' its text recorded at once, before any answer might close it.
                If frm IsNot frmSeen Then
                    frmSeen = frm
                    intWaited = 0
                    If frm.GetType().Name = "MessageBoxForm" Then lstSaid.Add(MessageBoxText(frm))
                End If
                ' Only the next answer in the list is offered; an answer returns False when the
                ' window is not its kind or lacks the item or button it needs, and the window then
                ' simply waits, so the answers must come in the order the windows appear.
                If intAnswer < aobjAnswers.Length AndAlso aobjAnswers(intAnswer)(frm) Then
                    intAnswer += 1
                    intWaited = 0
                Else
                    intWaited += 1
                    ' After more than 30 ticks without an answer (about 3.1 s at 100 ms), the
                    ' window is closed and noted; the answer index does not move, so the pending
                    ' answer is then offered to the next window.
                    If intWaited > 30 Then
                        lstSaid.Add("(unanswered " & frm.GetType().Name & " " & frm.Text & ")")
                        frm.Close()
                        intWaited = 0
                    End If
                End If
            End Sub
        Dim tmrStep As New Timer With {.Interval = 150}
        ' Drives the settings window every 150 ms, one step per tick.
        AddHandler tmrStep.Tick,
            Sub(s, e)
                ' No step runs before ShowDialog has made the window visible, nor while any modal
                ' window it opened is still open, so each step's windows are finished before the
                ' next step starts.
                If Not frmSetts.Visible OrElse fnOver() IsNot Nothing Then Exit Sub
                ' intStep counts from 1: with three steps, ticks 1 to 3 run them, ticks 4 to 23
                ' press OK again and again (a closing that is cancelled or still asking is simply
                ' retried), and tick 24 notes the failure and hides the window.
                intStep += 1
                If intStep <= aobjSteps.Length Then
                    aobjSteps(intStep - 1)(frmSetts)
                ElseIf intStep <= aobjSteps.Length + 20 Then
                    frmSetts.cmdOk.PerformClick()
                Else
                    lstSaid.Add("(not closed by OK)")
                    ' Hiding a window shown by ShowDialog ends that call, so the test goes on and
                    ' reports instead of hanging.
                    frmSetts.Hide()
                End If
            End Sub
        ' Both timers start before ShowDialog, which blocks and runs the message loop in which
        ' they tick.
        tmrAnswer.Start()
        tmrStep.Start()
        frmSetts.ShowDialog()
        ' Stopped as soon as the window closes, so neither timer acts on windows of a later test.
        tmrStep.Stop()
        tmrAnswer.Stop()
        RpTransfer.rpFrmLdr.AppSettsDetailLoaded = False
        ' Every answer given must have been used; the message shows how many were and what the
        ' windows said, which is usually the clearest hint to which window came out of order.
        Assert.True(intAnswer = aobjAnswers.Length, "answered " & intAnswer & " of " & aobjAnswers.Length & ": " & String.Join(" | ", lstSaid))
        Return lstSaid
    End Function

    ''' <summary>Selects the application of the given name in the settings window's list.</summary>
    Private Shared Function SelectApp(ByVal strApp As String) As Action(Of frmAppSettsDetail)
        ' Choosing happens by setting the list's selected item to the name, as a click on that
        ' entry would.
        Return Sub(f) f.lstFldAppApps.SelectedItem = strApp
    End Function

    ''' <summary>Clicks the caption label that shows a page of the window.</summary>
    Private Shared Function Page(ByVal fnLabel As Func(Of frmAppSettsDetail, Label)) As Action(Of frmAppSettsDetail)
        ' Pages are reached by clicking their caption label, as a user does, so whatever the
        ' label's click handler does to show the page runs too.
        Return Sub(f) TestFolders.Click(fnLabel(f))
    End Function

    ''' <summary>Answers a choice window with the item whose text starts with strStart.</summary>
    Private Shared Function Chosen(ByVal strStart As String) As Func(Of Form, Boolean)
        Return Function(frm)
                   ' Only the application's choice window is answered here; any other window makes
                   ' the answer wait.
                   If TypeOf frm IsNot frmChooseValue Then Return False
                   With CType(frm, frmChooseValue).lstOptions
                       ' The first item whose text begins with strStart is taken, for example
                       ' Chosen("JSON") takes the first entry starting with "JSON"; the comparison
                       ' is case-sensitive.
                       Dim intItem As Integer = .Items.Cast(Of String)().ToList().FindIndex(Function(s) s.StartsWith(strStart))
                       If intItem < 0 Then Return False
                       ' Only the selection is made here; no button is pressed.
                       .SelectedIndex = intItem
                   End With
                   Return True
               End Function
    End Function

    ''' <summary>Answers an input box with the given text.</summary>
    Private Shared Function Typed(ByVal strText As String) As Func(Of Form, Boolean)
        Return Function(frm)
                   ' An input box is recognised as a window of the exact type Form holding a
                   ' TextBox, so the application's own dialogs and the message boxes, whose types
                   ' derive from Form, never match.
                   If frm.GetType() IsNot GetType(Form) OrElse Not frm.Controls.OfType(Of TextBox)().Any() Then Return False
                   frm.Controls.OfType(Of TextBox)().First().Text = strText
                   ' If the box has no OK button, False is returned and the same text is typed
                   ' again on a later tick.
                   Return Click(frm, "OK")
               End Function
    End Function

    ''' <summary>Answers a message box with the button of the given text.</summary>
    Private Shared Function Pressed(ByVal strButton As String) As Func(Of Form, Boolean)
        ' Message boxes are recognised by the name of their form type; the answer fails, and the
        ' box waits, when it has no button of that text.
        Return Function(frm) frm.GetType().Name = "MessageBoxForm" AndAlso Click(frm, strButton)
    End Function

    ''' <summary>Clicks the button of the given text in frm, if it has one.</summary>
    Private Shared Function Click(ByVal frm As Form, ByVal strButton As String) As Boolean
        ' The ampersand that marks an access key is removed before comparing, so a button shown as
        ' "&Yes" matches "Yes"; only buttons placed directly on the form are searched.
        Dim btn As Button = frm.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = strButton)
        If btn Is Nothing Then Return False
        btn.PerformClick()
        Return True
    End Function

    ''' <summary>Answers an open or save file dialog with the given path, typed into its name box.</summary>
    Private Shared Function FileNamed(ByVal strPath As String) As Func(Of Form, Boolean)
        Return Function(frm)
                   ' The file dialog's window is found by its type name, then its owning
                   ' FileDialog through the private field "owner"; a window of that name whose
                   ' owner is no FileDialog is not answered.
                   If frm.GetType().Name <> "DialogForm" Then Return False
                   Dim dlg As Object = frm.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
                   If TypeOf dlg IsNot FileDialog Then Return False
                   ' The full path is typed into the dialog's file-name box and its open or save
                   ' button is pressed, both reached through private fields of FileDialog, so the
                   ' dialog handles the path as if a user had typed it.
                   CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), ComboBox).Text = strPath
                   CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), Button).PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>Answers the next window of type T by acting in it from a timer of its own, so that windows it opens in turn can be answered.</summary>
    Private Shared Function Within(Of T As Form)(ByVal objAct As Action(Of T)) As Func(Of Form, Boolean)
        ' The answer returns True at once and leaves the action to run once the window is shown,
        ' so the answer timer moves on and the windows the action opens are answered by the
        ' answers that follow.
        Return Function(frm)
                   If TypeOf frm IsNot T Then Return False
                   WhenShown(Sub() objAct(CType(frm, T)))
                   Return True
               End Function
    End Function

    ''' <summary>An attribute of a protocol node.</summary>
    Private Shared Function Att(ByVal objNode As MSXML2.IXMLDOMNode, ByVal strName As String) As String
        ' Reads through the application's own attribute helper, so the asserts see a value as the
        ' application's own code would read it.
        Return RpTransfer.rpU.GetAttribute(objNode, strName)
    End Function

    ''' <summary>The question the settings window's closing asks when there are unsaved changes.</summary>
    Private Shared ReadOnly Property SaveAsked As String
        Get
            ' Taken from the language loaded in OpenNewApp rather than written out, so the
            ' comparison holds whatever the loaded language says.
            Return RpTransfer.rpLang("frmAppSettsDetail", 2, 12, 1)
        End Get
    End Property

    ''' <summary>
    ''' A sample object with every kind of JSON value: numbers, a string, true, null, an empty
    ''' object, a nested object, a list of objects, a list of strings, and a key with a space and
    ''' brackets that is not a valid XML name.
    ''' </summary>
    Private Const JSON_SAMPLE As String =
        "{ ""id"": 1024, ""sender"": ""Depot North"", ""express"": true, ""Weight (kg)"": 2.5," & vbLf &
        "  ""address"": { ""street"": ""Main 1"", ""city"": ""Brno"" }," & vbLf &
        "  ""items"": [ { ""code"": ""A1"", ""count"": 2 }, { ""code"": ""B7"", ""count"": 1 } ]," & vbLf &
        "  ""tags"": [ ""fragile"" ], ""note"": null, ""extra"": {} }"

    ''' <summary>
    ''' A shipment schema covering a token, a decimal, a dateTime, an enumeration with two values,
    ''' an unbounded element of a named type, a required int attribute, and a type that restricts
    ''' its base to fewer elements; each of these is checked in XsdAndFxsSchemasGiveProtocols.
    ''' </summary>
    Private Const XSD_SHIPMENT As String =
        "<xs:schema xmlns:xs='http://www.w3.org/2001/XMLSchema' xmlns:sh='urn:parcel:shipment' targetNamespace='urn:parcel:shipment' elementFormDefault='qualified'>" &
        "<xs:element name='shipment'><xs:complexType><xs:sequence>" &
        "<xs:element name='number' type='xs:token'/><xs:element name='weight' type='xs:decimal'/><xs:element name='sent' type='xs:dateTime'/>" &
        "<xs:element name='priority'><xs:simpleType><xs:restriction base='xs:string'><xs:enumeration value='low'/><xs:enumeration value='high'/></xs:restriction></xs:simpleType></xs:element>" &
        "<xs:element name='item' type='sh:item' minOccurs='0' maxOccurs='unbounded'/><xs:element name='sender' type='sh:sender'/>" &
        "</xs:sequence><xs:attribute name='id' type='xs:int' use='required'/></xs:complexType></xs:element>" &
        "<xs:complexType name='item'><xs:sequence><xs:element name='code' type='xs:string'/><xs:element name='count' type='xs:unsignedShort'/></xs:sequence></xs:complexType>" &
        "<xs:complexType name='party'><xs:sequence><xs:element name='name' type='xs:string'/><xs:element name='phone' type='xs:string' minOccurs='0'/></xs:sequence></xs:complexType>" &
        "<xs:complexType name='sender'><xs:complexContent><xs:restriction base='sh:party'><xs:sequence><xs:element name='name' type='xs:string'/></xs:sequence></xs:restriction></xs:complexContent></xs:complexType>" &
        "</xs:schema>"

    ''' <summary>
    ''' A depot schema in the application's own FXS form, with a nested stock element that the
    ''' protocol must show as repeating.
    ''' </summary>
    Private Const FXS_DEPOT As String =
        "<document-set xmlns:rpl='http://www.alvaro.com/replicator' rpl:replicator-version='1213121'>" &
        "<depot v-of='depot' type-id='12' db-tab='T_DEPOT' type='a' label='Depot'>" &
        "<code xds-id='1' dtw='char' dcl='6' label='Code' rqd='y'/><capacity xds-id='2' dtw='numb' dpl='8' dsl='0' label='Capacity'/>" &
        "<stock xds-id='3' type='a' rptbl='10' label='Stock'><article xds-id='4' dtw='varc' dcl='40' label='Article'/></stock>" &
        "</depot></document-set>"

    ''' <summary>
    ''' A document-literal SOAP service with one port and the single operation GetStatus, whose
    ''' request and response elements and whose address the protocol must carry over.
    ''' </summary>
    Private Const WSDL_TRACK As String =
        "<wsdl:definitions xmlns:wsdl='http://schemas.xmlsoap.org/wsdl/' xmlns:soap='http://schemas.xmlsoap.org/wsdl/soap/' xmlns:xsd='http://www.w3.org/2001/XMLSchema' xmlns:tns='urn:parcel:track' targetNamespace='urn:parcel:track'>" &
        "<wsdl:types><xsd:schema targetNamespace='urn:parcel:track' elementFormDefault='qualified'>" &
        "<xsd:element name='GetStatus'><xsd:complexType><xsd:sequence><xsd:element name='number' type='xsd:string'/></xsd:sequence></xsd:complexType></xsd:element>" &
        "<xsd:element name='GetStatusResponse'><xsd:complexType><xsd:sequence><xsd:element name='status' type='xsd:string'/><xsd:element name='at' type='xsd:dateTime'/></xsd:sequence></xsd:complexType></xsd:element>" &
        "</xsd:schema></wsdl:types>" &
        "<wsdl:message name='GetStatusIn'><wsdl:part name='parameters' element='tns:GetStatus'/></wsdl:message>" &
        "<wsdl:message name='GetStatusOut'><wsdl:part name='parameters' element='tns:GetStatusResponse'/></wsdl:message>" &
        "<wsdl:portType name='TrackPort'><wsdl:operation name='GetStatus'><wsdl:input message='tns:GetStatusIn'/><wsdl:output message='tns:GetStatusOut'/></wsdl:operation></wsdl:portType>" &
        "<wsdl:binding name='TrackBinding' type='tns:TrackPort'><soap:binding style='document' transport='http://schemas.xmlsoap.org/soap/http'/>" &
        "<wsdl:operation name='GetStatus'><soap:operation soapAction='urn:parcel:track#GetStatus'/><wsdl:input><soap:body use='literal'/></wsdl:input><wsdl:output><soap:body use='literal'/></wsdl:output></wsdl:operation></wsdl:binding>" &
        "<wsdl:service name='TrackService'><wsdl:port name='TrackPort' binding='tns:TrackBinding'><soap:address location='http://localhost:18161/track'/></wsdl:port></wsdl:service>" &
        "</wsdl:definitions>"

    ''' <summary>
    ''' A JSON-WSP description whose method lists its parameters limit before zone but numbers zone
    ''' first by def_order, and whose result is a list of a type defined in the description.
    ''' </summary>
    Private Const WSP_TARIFFS As String =
        "{ ""type"": ""jsonwsp/description"", ""version"": ""1.0"", ""servicename"": ""Tariffs"", ""url"": ""http://localhost:18161/tariffs/""," & vbLf &
        "  ""types"": { ""Tariff"": { ""zone"": ""string"", ""price"": ""float"", ""express"": ""boolean"" } }," & vbLf &
        "  ""methods"": { ""listTariffs"": { ""doc_lines"": [""Tariffs of a zone.""]," & vbLf &
        "    ""params"": { ""limit"": { ""def_order"": 2, ""doc_lines"": [], ""type"": ""number"", ""optional"": true }," & vbLf &
        "                ""zone"": { ""def_order"": 1, ""doc_lines"": [], ""type"": ""string"", ""optional"": false } }," & vbLf &
        "    ""ret_info"": { ""doc_lines"": [], ""type"": [""Tariff""] } } } }"

    <Fact>
    Public Sub JsonSampleBecomesASchemaWhoseProtocolIsNamedByTheTypeName()
        ' Steps: show the page, choose "parcel", add a schema, then add a protocol; the answers
        ' pick JSON, give the file, give the root's type name to the first input box and the
        ' schema's name to the second, pick "root" for the protocol and say Yes to saving on
        ' close.
        Dim strApp As String = OpenNewApp()
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionB3), SelectApp(APP),
             Sub(f) f.cmdFldAppSchemasAdd.PerformClick(),
             Sub(f) f.cmdFldAppProtcsAdd.PerformClick()},
            Chosen("JSON"), FileNamed(InputFile("parcel.json", JSON_SAMPLE)), Typed("consignment"), Typed("parcel"),
            Chosen("root"), Pressed("Yes"))
        ' Only the closing question was shown, so neither adding the schema nor adding the
        ' protocol raised a message.
        Assert.Equal({SaveAsked}, lstSaid)
        Assert.Equal({"parcel.xsd"}, RpTransfer.rpSettings.AppSettings.GetAppSchemaFileList(APP))
        Assert.True(File.Exists(strApp & "/app-types/parcel/parcel.json.xml"))
        ' the schema describes the parsed document: jsn:root, its type name, a list's items as jsn:element
        Dim objXsd As New CdatXML
        Assert.True(objXsd.LoadDom(strApp & "/app-types/parcel/parcel.xsd"))
        RpTransfer.SetXsdDomProperties(objXsd.DOM)
        Assert.Equal("http://www.alvaro.com/actions/json", objXsd.DocumentElement.getAttribute("targetNamespace"))
        ' The type name typed at the first input box is kept as appinfo of the root element.
        Assert.Equal("consignment", RpTransfer.rpU.GetChildNdText(objXsd.DocumentElement, "xsd:element[@name='root']/xsd:appinfo/*"))
        ' A list of objects becomes an unbounded, qualified element named element, and the count
        ' value 2 in the sample gives xsd:decimal.
        Assert.NotNull(objXsd.SelectSingleNode("//xsd:element[@name='items']//xsd:element[@name='element' and @form='qualified' and @maxOccurs='unbounded']/*/*/xsd:element[@name='count' and @type='xsd:decimal']"))
        Dim strProt As String = File.ReadAllText(strApp & "/protocols/parcel/sch-parcel-consignment-protocol.xml")
        ' Characters not allowed in an XML name each become an underscore: "Weight (kg)" turns its
        ' space, "(" and ")" into "_", giving "Weight__kg_".
        Assert.Contains("<element name=""Weight__kg_"" content-value=""number""", strProt)
        Assert.Contains("<element name=""element"" ns-prefix=""jsn"" content-value=""string""", strProt)
    End Sub

    <Fact>
    Public Sub JsonThatIsNoObjectIsRefusedAndNothingRegistered()
        ' The JSON file holds only a string, so after the root name is asked the import is refused
        ' with a message that OK closes; no schema name is asked.
        OpenNewApp()
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionB3), SelectApp(APP), Sub(f) f.cmdFldAppSchemasAdd.PerformClick()},
            Chosen("JSON"), FileNamed(InputFile("parcel.json", """just text""")), Typed("consignment"), Pressed("OK"))
        ' The message is the window's text followed by the parser's own text, joined by a space.
        Assert.Equal({RpTransfer.rpLang("frmAppSettsDetail", 1, 15, 1) & " " & RpTransfer.rpLang("CblvJsonParser", 1, 1, 1)}, lstSaid)
        Assert.Empty(RpTransfer.rpSettings.AppSettings.GetAppSchemaFileList(APP))
    End Sub

    <Fact>
    Public Sub JsonListsAndNumbersWithAnExponentBecomeSchemas()
        ' Three schemas are added in a row, each with its own four answers: the type, the file,
        ' the root's type name and the schema's name.
        Dim strApp As String = OpenNewApp()
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionB3), SelectApp(APP), Sub(f) f.cmdFldAppSchemasAdd.PerformClick(),
             Sub(f) f.cmdFldAppSchemasAdd.PerformClick(), Sub(f) f.cmdFldAppSchemasAdd.PerformClick()},
            Chosen("JSON"), FileNamed(InputFile("tally.json", "[ 3, 7 ]")), Typed("tally"), Typed("tally"),
            Chosen("JSON"), FileNamed(InputFile("items.json", "[ { ""code"": ""A1"" }, { ""code"": ""B7"", ""count"": 2 } ]")), Typed("item"), Typed("items"),
            Chosen("JSON"), FileNamed(InputFile("load.json", "{ ""weight"": 2.5e3, ""volume"": 1E-2 }")), Typed("load"), Typed("load"),
            Pressed("Yes"))
        Assert.Equal({SaveAsked}, lstSaid)
        ' a list at the top holds each of its values, numbers as well as objects
        Dim objJson As New CdatXML
        Assert.True(objJson.LoadDom(strApp & "/app-types/parcel/tally.json.xml"))
        ' XPath over a DOM needs the jsn prefix declared on it before any select.
        objJson.DOM.setProperty("SelectionNamespaces", "xmlns:jsn='" & RpTransfer.rpData.NsActJson & "'")
        Assert.Equal({"3", "7"}, objJson.SelectNodes("/jsn:wrapper/jsn:root[@type='array']/jsn:element[@type='number']").Cast(Of MSXML2.IXMLDOMNode)().Select(Function(x) x.text))
        Assert.True(objJson.LoadDom(strApp & "/app-types/parcel/items.json.xml"))
        objJson.DOM.setProperty("SelectionNamespaces", "xmlns:jsn='" & RpTransfer.rpData.NsActJson & "'")
        Assert.Equal({"A1", "B7"}, objJson.SelectNodes("/jsn:wrapper/jsn:root[@type='array']/jsn:element[@type='object']/code").Cast(Of MSXML2.IXMLDOMNode)().Select(Function(x) x.text))
        Dim objXsd As New CdatXML
        Assert.True(objXsd.LoadDom(strApp & "/app-types/parcel/tally.xsd"))
        RpTransfer.SetXsdDomProperties(objXsd.DOM)
        ' A list of numbers at the top level gives one unbounded element typed xsd:decimal.
        Assert.NotNull(objXsd.SelectSingleNode("//xsd:element[@name='element' and @maxOccurs='unbounded' and @type='xsd:decimal']"))
        Assert.True(objXsd.LoadDom(strApp & "/app-types/parcel/load.xsd"))
        RpTransfer.SetXsdDomProperties(objXsd.DOM)
        ' Numbers with an exponent, 2.5e3 and 1E-2, are read as numbers and both give xsd:decimal.
        Assert.Equal(2, objXsd.SelectNodes("//xsd:element[(@name='weight' or @name='volume') and @type='xsd:decimal']").length)
        ' a long list and an object with many properties are read whole
        Dim objParser As New CblvJsonParser
        ' The root name is given in the call, so no input box is asked; 100000 values check that
        ' long input is read whole.
        Dim objLong As MSXML2.DOMDocument60 = objParser.ParseContent("[ " & String.Join(", ", Enumerable.Repeat("7", 100000)) & " ]", "tally")
        Assert.Equal(100000, objLong.selectNodes("/jsn:wrapper/jsn:root/jsn:element").length)
        objLong = objParser.ParseContent("{ " & String.Join(", ", Enumerable.Range(1, 100000).Select(Function(i) """k" & i & """: " & i)) & " }", "load")
        Assert.Equal(100000, objLong.selectNodes("/jsn:wrapper/jsn:root/*").length)
    End Sub

    <Fact>
    Public Sub JsonParserGivesNothingForBrokenTextOrACancelledRootName()
        OpenNewApp()
        ' The parser is used directly here, outside the settings window, except for the last call.
        Dim objParser As New CblvJsonParser
        Dim lstGot As New List(Of String)
        ' a wrong value, an object missing its closing brace, a string missing its closing quote, a cut-off true
        Dim astrBroken() As String = {"{ ""code"": x }", "{ ""code"": ""A1""", "{ ""code"": ""A1", "{ ""express"": tr"}
        For Each strJson As String In astrBroken
            lstGot.Add(strJson & If(objParser.ParseContent(strJson, "parcel") Is Nothing, " gives nothing", " gives a document") &
                       If(objParser.sError.StartsWith(RpTransfer.rpLang("CblvJsonParser", 1, 2, 1) & vbCrLf), " and the parse error", " and no parse error"))
        Next
        ' All four results are compared at once, so a failure shows every broken text and what it
        ' gave.
        Assert.Equal(astrBroken.Select(Function(s) s & " gives nothing and the parse error"), lstGot)
        ' no root name given, and the one asked for cancelled: nothing, and no error
        Dim objDom As MSXML2.DOMDocument60 = Nothing
        ' Called without a root name, the parser asks for one in an input box; the call runs as a
        ' step so that the box is answered by Cancel, which must give Nothing and leave no error.
        Dim lstSaid As List(Of String) = InSettings(
            {Sub(f) objDom = objParser.ParseContent("{ ""code"": ""A1"" }")},
            Function(frm) frm.GetType() Is GetType(Form) AndAlso Click(frm, "Cancel"))
        ' Nothing changed in the settings, so closing by OK asked no question.
        Assert.Empty(lstSaid)
        Assert.Null(objDom)
        Assert.Equal("", objParser.sError)
    End Sub

    <Fact>
    Public Sub XsdAndFxsSchemasGiveProtocols()
        Dim strApp As String = OpenNewApp()
        ' The XSD import asks one name and one element for its protocol; the FXS import asks only
        ' a name and produces its protocol without a separate protocol step.
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionB3), SelectApp(APP),
             Sub(f) f.cmdFldAppSchemasAdd.PerformClick(), Sub(f) f.cmdFldAppProtcsAdd.PerformClick(),
             Sub(f) f.cmdFldAppSchemasAdd.PerformClick(), Sub(f) f.cmdFldAppProtcsAdd.PerformClick()},
            Chosen("XSD"), FileNamed(InputFile("shipment.xsd", XSD_SHIPMENT)), Typed("shipment"), Chosen("shipment"),
            Chosen("FXS"), FileNamed(InputFile("depot.fxs", FXS_DEPOT)), Typed("depot"),
            Pressed("Yes"))
        Assert.Equal({SaveAsked}, lstSaid)
        ' Sorted before comparing, since the order of the protocol list is not checked.
        Assert.Equal({"depot", "shipment"}, RpTransfer.rpSettings.AppSettings.GetAppProtList(APP).OrderBy(Function(s) s))
        ' built-in XSD types by their equivalents, a type of the schema by reference
        Dim objProt As New CdatXML
        Assert.True(objProt.Load("prot-sch-protocol", APP, "", 0, "shipment"))
        objProt.DOM.setProperty("SelectionNamespaces", "xmlns:pd='" & RpTransfer.rpData.NsActProtD & "'")
        With objProt.SelectSingleNode("/pd:schema-protocol/pd:elements/pd:element[@name='shipment']")
            ' The built-in types map as follows: xs:token gives string, xs:dateTime gives
            ' date-time, xs:int gives number, and the two enumeration values are kept as
            ' restrictions.
            Assert.Equal("string", Att(.selectSingleNode("pd:element[@name='number']"), "content-value"))
            Assert.Equal("date-time", Att(.selectSingleNode("pd:element[@name='sent']"), "content-value"))
            Assert.Equal(2, .selectNodes("pd:element[@name='priority']/pd:restrictions/pd:enumeration").length)
            Assert.Equal("number", Att(.selectSingleNode("pd:attribute[@name='id']"), "content-value"))
            ' maxOccurs='unbounded' on item shows as multiple="true".
            Assert.Equal("true", Att(.selectSingleNode("pd:element[@name='item']"), "multiple"))
        End With
        ' Named types of the schema are written once as elements marked by-type, and count, an
        ' xs:unsignedShort there, gives number.
        Assert.Equal("number", Att(objProt.SelectSingleNode("//pd:element[@by-type='true']/pd:element[@name='count']"), "content-value"))
        ' a restricted complex type keeps the base's elements it names and drops the others
        Assert.Equal("string", Att(objProt.SelectSingleNode("//pd:element[@by-type='true']/pd:element[@name='name']"), "content-value"))
        ' The sender type restricts party to name only, so phone is found nowhere in the protocol.
        Assert.Null(objProt.SelectSingleNode("//pd:element[@name='phone']"))
        Assert.True(objProt.Load("prot-sch-protocol", APP, "", 0, "depot"))
        ' A protocol made from an FXS schema is marked by-fxs, and the stock element with its
        ' repeat attribute is shown as multiple.
        Assert.Contains("by-fxs=""true""", objProt.DOM.xml)
        Assert.Contains("<element name=""stock"" label=""Stock"" multiple=""true""", objProt.DOM.xml)
    End Sub

    <Fact>
    Public Sub XsdTypeWithoutEquivalentGivesNoProtocol()
        Dim strApp As String = OpenNewApp()
        ' The weight element is given a type that has no equivalent, so the protocol cannot be
        ' made.
        Dim strXsd As String = XSD_SHIPMENT.Replace("type='xs:decimal'", "type='xs:nosuch'")
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionB3), SelectApp(APP),
             Sub(f) f.cmdFldAppSchemasAdd.PerformClick(), Sub(f) f.cmdFldAppProtcsAdd.PerformClick()},
            Chosen("XSD"), FileNamed(InputFile("shipment.xsd", strXsd)), Typed("shipment"), Chosen("shipment"),
            Pressed("OK"), Pressed("Yes"))
        ' Two messages: the refusal, closed by OK, and the closing question, answered Yes.
        Assert.Equal(2, lstSaid.Count)
        ' The refusal names the element whose type has no equivalent.
        Assert.Contains(RpTransfer.rpLang("CblvXsdSchema", 6, 10, 1), lstSaid(0))
        Assert.Contains("weight", lstSaid(0))
        Assert.Empty(RpTransfer.rpSettings.AppSettings.GetAppProtList(APP))
        ' Not even the protocols folder is made when the only protocol fails.
        Assert.False(Directory.Exists(strApp & "/protocols"))
    End Sub

    <Fact>
    Public Sub WsdlAndJsonWspServicesAreAdded()
        Dim strApp As String = OpenNewApp()
        Dim lstServices As New List(Of String)
        ' Both files go through the same WSDL button; the choice window decides between WSDL and
        ' WSP, and only the WSDL import asks for a file name for the schema it writes.
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionB3), SelectApp(APP),
             Sub(f) f.cmdFldAppServicesAddWsdl.PerformClick(), Sub(f) f.cmdFldAppServicesAddWsdl.PerformClick(),
             Sub(f) lstServices.AddRange(f.lstFldAppServices.Items.Cast(Of String)())},
            Chosen("WSDL"), FileNamed(InputFile("track.wsdl", WSDL_TRACK)), Typed("track.xsd"), Pressed("OK"),
            Chosen("WSP"), FileNamed(InputFile("tariffs.wsp", WSP_TARIFFS)), Pressed("OK"),
            Pressed("Yes"))
        ' Each addition shows a common text followed by a text for its kind, here the WSDL one
        ' first, then the WSP one.
        Dim strAdded As String = RpTransfer.rpLang("frmAppSettsDetail", 5, 1, 1)
        Assert.Equal({strAdded & RpTransfer.rpLang("frmAppSettsDetail", 5, 1, 3), strAdded & RpTransfer.rpLang("frmAppSettsDetail", 5, 1, 2), SaveAsked}, lstSaid)
        ' The list shows services by the names in their descriptions, the WSDL service name and
        ' the JSON-WSP servicename.
        Assert.Equal({"Tariffs", "TrackService"}, lstServices.OrderBy(Function(s) s))
        Assert.Contains("GetStatusResponse", File.ReadAllText(strApp & "/app-types/parcel/track.xsd"))
        Dim objProt As New CdatXML
        Assert.True(objProt.Load("prot-ws-protocol", APP, "", 0, "TrackService"))
        objProt.DOM.setProperty("SelectionNamespaces", "xmlns:pd='" & RpTransfer.rpData.NsActProtD & "'")
        ' A WSDL protocol groups requests by port type and names each request after its operation.
        With objProt.SelectSingleNode("/pd:service-protocol[@service-name='TrackService']/pd:requests/pd:requests-group[@name='TrackPort']/pd:request[@name='GetStatus']")
            ' The binding style and the SOAP address of the port are kept with the request.
            Assert.Equal("http://localhost:18161/track", Att(.selectSingleNode("pd:service-features[@binding-style='document']"), "address-location"))
            Assert.NotNull(.selectSingleNode("pd:request-structure/pd:element[@name='GetStatus']/pd:element[@name='number' and @content-value='string']"))
            Assert.NotNull(.selectSingleNode("pd:response-structure/pd:element[@name='GetStatusResponse']/pd:element[@name='at' and @content-value='date-time']"))
        End With
        Assert.True(objProt.Load("prot-ws-protocol", APP, "", 0, "Tariffs"))
        objProt.DOM.setProperty("SelectionNamespaces", "xmlns:pd='" & RpTransfer.rpData.NsActProtD & "'")
        ' The JSON-WSP service protocol is found by the application name it carries.
        With objProt.SelectSingleNode("/pd:service-protocol[@application-name='parcel']/pd:requests/pd:requests-group/pd:request[@name='listTariffs']")
            Assert.Equal("Tariffs of a zone.", Att(.selectSingleNode("."), "descr"))
            Assert.Equal("http://localhost:18161/tariffs/", Att(.selectSingleNode("pd:service-features"), "address-location"))
            ' the parameters in their def_order, the result a list of a description type
            Assert.Equal({"zone", "limit"}, .selectNodes("pd:request-structure/pd:element[@name='root']/pd:element[@name='args']/pd:element").Cast(Of MSXML2.IXMLDOMNode)().Select(Function(x) Att(x, "name")))
            ' zone has optional false, so it is required.
            Assert.Equal("true", Att(.selectSingleNode("pd:request-structure//pd:element[@name='zone']"), "required"))
            With .selectSingleNode("pd:response-structure/pd:element[@name='root']/pd:element[@name='result']")
                ' A result given as a list of one type name, here ["Tariff"], becomes an element
                ' of that type marked multiple.
                Assert.Equal("Tariff", Att(.selectSingleNode("."), "type-of"))
                Assert.Equal("true", Att(.selectSingleNode("."), "multiple"))
            End With
        End With
        ' Types of the description become by-type elements, and price, a float there, gives
        ' number.
        Assert.Equal("number", Att(objProt.SelectSingleNode("/*/pd:elements/pd:element[@name='Tariff' and @by-type='true']/pd:element[@name='price']"), "content-value"))
    End Sub

    <Fact>
    Public Sub ProtocolsOfTheApplicationsGoToTheServerWithTheirList()
        Dim strApp As String = OpenNewApp()
        ' A web root inside the application folder, set on the server page before the upload.
        Dim strWebRoot As String = strApp & "/web"
        ' a service, as a WSDL gives it, and a schema protocol
        Directory.CreateDirectory(strApp & "/protocols/parcel")
        ' The protocol files are written by hand, then registered, so only the upload is under
        ' test here.
        File.WriteAllText(strApp & "/protocols/parcel/ws-parcel-TrackService-protocol.xml", "<pd:service-protocol xmlns:pd='http://www.alvaro.com/actions/protocol-description' application-name='parcel' service-name='TrackService'/>")
        File.WriteAllText(strApp & "/protocols/parcel/sch-parcel-depot-protocol.xml", "<pd:schema-protocol xmlns:pd='http://www.alvaro.com/actions/protocol-description' application-name='parcel' schema-name='depot'/>")
        With RpTransfer.rpSettings.AppSettings
            .SetAppService(APP, "TrackService")
            .SetAppProtocol(APP, "depot.fxs", "depot", False, True, "depot")
            ' Cleared so the registration above does not count as an unsaved change.
            .Changed = False
        End With
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionB2), Sub(f) f.txtFldSrvWebRoot.Text = strWebRoot,
             Page(Function(f) f.lblCaptionB3), SelectApp(APP), Sub(f) f.cmdFldAppActualizeSrv.PerformClick()},
            Pressed("Yes"), Pressed("OK"))
        ' The first message is the question answered Yes; the second, closed by OK, is the one
        ' reporting the upload done.
        Assert.Equal(2, lstSaid.Count)
        Assert.Equal(RpTransfer.rpLang("frmAppSettsDetail", 5, 4, 1), lstSaid(1))
        ' The register lists each service and schema with its protocol file, and the schema also
        ' with its element.
        Dim strList As String = File.ReadAllText(strWebRoot & "/shared/protocols/ws-list-register.xml")
        Assert.Contains("<service name=""TrackService"" protocol-file=""ws-parcel-TrackService-protocol.xml""", strList)
        Assert.Contains("<schema name=""depot"" protocol-file=""sch-parcel-depot-protocol.xml"" element=""depot""", strList)
        ' The protocol files themselves are copied into a subfolder named after the application.
        Assert.True(File.Exists(strWebRoot & "/shared/protocols/parcel/ws-parcel-TrackService-protocol.xml"))
        Assert.True(File.Exists(strWebRoot & "/shared/protocols/parcel/sch-parcel-depot-protocol.xml"))
    End Sub

    <Fact>
    Public Sub ServerConfigFileIsWrittenFromTheSettings()
        Dim strApp As String = OpenNewApp()
        Dim lstRows As New List(Of String)
        With RpTransfer.rpSettings.AppSettings
            ' as the new-application wizard sets them
            .SrvCfgSetSettingValue("WEBROOT", "parcel\web\")
            .SrvCfgSetSettingValue("PORT", "80")
            .SrvCfgSetSettingValue("FILE_LOG", "TRUE")
            .BasicServerFoldersProgram = strApp & "\prg"
            .BasicServerFoldersSrvInstcName = "parcel1"
            .Save()
        End With
        ' The program folder must exist, since the config files are written into it.
        Directory.CreateDirectory(strApp & "/prg")
        ' The rows are read as the list shows them; generating then shows three message boxes,
        ' answered OK, No and OK in that order.
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionE2),
             Sub(f) lstRows.AddRange(f.lstSrvCfgList.Items.Cast(Of String)()),
             Sub(f) f.cmdSrvCfgGenerate.PerformClick()},
            Pressed("OK"), Pressed("No"), Pressed("OK"))
        Assert.Equal(RpTransfer.rpLang("frmAppSettsDetail", 52, 11, 2), lstSaid(0))
        ' A row holds the setting's name first and its value last, for example "PORT" and "80".
        Assert.Contains(lstRows, Function(r) r.StartsWith("PORT ") And r.EndsWith(" 80"))
        ' The config file is named after the server instance, parcel1.cfg, and written to the
        ' program folder.
        Dim strCfg As String = File.ReadAllText(strApp & "/prg/parcel1.cfg")
        Assert.Contains("#  -----  folders  ---", strCfg)
        Assert.Contains(vbCrLf & "WEBROOT = parcel\web\" & vbCrLf, strCfg)
        Assert.Contains(vbCrLf & "PORT = 80" & vbCrLf, strCfg)
        ' DB_LOG, which this test never sets, is written commented out with an empty value.
        Assert.Contains(vbCrLf & "#DB_LOG = " & vbCrLf, strCfg)
        ' The list of instances holds the single instance name.
        Assert.Equal("parcel1", File.ReadAllText(strApp & "/prg/instances.cfg").Trim())
    End Sub

    <Fact>
    Public Sub ActionSortingTakesANewAreaWithItsLabel()
        Dim strApp As String = OpenNewApp()
        Dim lstItems As New List(Of String)
        ' The sorting dialog is answered twice: first to add an area, whose code the input box
        ' gives, and then, still open, to read its list, set the label and press OK.
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionF3), Sub(f) f.cmdActionAreas.PerformClick()},
            Within(Of dlgActionsSorting)(Sub(d)
                                             ' activated, as a window manager does it (the dialog reads its list then)
                                             RaiseActivated(d)
                                             ' The add is pressed only after the activation, since
                                             ' the dialog reads its list then.
                                             d.cmdAddItem.PerformClick()
                                         End Sub), Typed("hall"),
            Within(Of dlgActionsSorting)(Sub(d)
                                             lstItems.AddRange(d.lstItems.Items.Cast(Of String)())
                                             d.txtLabel.Text = "Hall"
                                             d.OK_Button.PerformClick()
                                         End Sub))
        ' No message box appeared and no closing question was asked.
        Assert.Empty(lstSaid)
        ' The new area shows in the list as its code followed by a dotted leader.
        Assert.Single(lstItems, Function(s) s.StartsWith("hall  . . .  "))
        ' The area is stored with the code typed and the label set afterwards.
        Assert.Contains("area code=""hall"" label=""Hall""", File.ReadAllText(strApp & "/app-data/action-sorts.xml"))
    End Sub

    <Fact>
    Public Sub StylesDialogStaysOpenAfterEachAdd()
        Dim strApp As String = OpenNewApp()
        Dim lstAfterFirst As New List(Of String)
        ' The styles dialog must still be open after each add, since each later answer acts in it
        ' again; the value typed after the first add goes with that first style.
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionC2), Sub(f) f.cmdInvElStyles.PerformClick()},
            Within(Of dlgSegmStyles)(Sub(d) d.cmdAdd.PerformClick()), Typed("parcelLabel"),
            Within(Of dlgSegmStyles)(Sub(d)
                                         lstAfterFirst.AddRange(d.lstNames.Items.Cast(Of String)())
                                         d.txtValue.Text = "color:navy"
                                         d.cmdAdd.PerformClick()
                                     End Sub), Typed("warnBox"),
            Within(Of dlgSegmStyles)(Sub(d) d.OK_Button.PerformClick()),
            Pressed("Yes"))
        Assert.Equal({SaveAsked}, lstSaid)
        ' After the first add the dialog lists exactly the one new name.
        Assert.Equal({"parcelLabel"}, lstAfterFirst)
        ' The value typed before the second add belongs to the first style, parcelLabel, not to
        ' warnBox.
        Assert.Equal("color:navy", RpTransfer.rpSettings.AppSettings.StylesGetValueByName("parcelLabel"))
        ' The second style reaches the saved styles file too.
        Assert.Contains("name=""warnBox""", File.ReadAllText(strApp & "/temps/segment-styles.xml"))
    End Sub

    <Fact>
    Public Sub AutoTextareaLengthIsKeptApartFromTheDropDownSize()
        Dim strApp As String = OpenNewApp()
        ' Only the automatic textarea length is changed, then saved on closing.
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionF1), Sub(f) f.txtCrpAutoTxaCharLen.Text = "33"},
            Pressed("Yes"))
        Assert.Equal({SaveAsked}, lstSaid)
        Dim strXcf As String = File.ReadAllText(strApp & "/parcelapp.xcf")
        Assert.Contains("<auto-txa-char-len>33</auto-txa-char-len>", strXcf)
        ' The drop-down size keeps the 8 it had, so the two settings are stored apart.
        Assert.Contains("<max-drop-down-size>8</max-drop-down-size>", strXcf)
    End Sub

    <Fact>
    Public Sub StandardTextLengthIsStoredAsItselfNotAsTheNumberLength()
        Dim strApp As String = OpenNewApp()
        Dim strShown As String = Nothing
        ' A list entry is chosen first, then the length typed, then the text box is read back
        ' before closing.
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionC2), Sub(f) f.cmbInvElStandLen.SelectedIndex = 3,
             Sub(f) f.txtInvElStandLen.Text = "300", Sub(f) strShown = f.txtInvElStandLen.Text},
            Pressed("Yes"))
        Assert.Equal({SaveAsked}, lstSaid)
        ' The typed 300 stays in the box after the choice, instead of being replaced.
        Assert.Equal("300", strShown)
        Dim strXcf As String = File.ReadAllText(strApp & "/parcelapp.xcf")
        Assert.Contains("<stand-text-len>300</stand-text-len>", strXcf)
        ' The number length keeps the 10 it had, while the standard text length is stored as 300.
        Assert.Contains("<number-length>10</number-length>", strXcf)
    End Sub

    <Fact>
    Public Sub NamingNumbersBeyondTheirTypeAreNotStored()
        OpenNewApp()
        ' Only steps and no answers: no message box may appear, and the values stay unchanged, so
        ' no closing question is asked either.
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionD2), Sub(f) f.txtCmpNmsMinLength.Text = "40000",
             Sub(f) f.txtCmpNmsMaxLength.Text = "40000", Sub(f) f.txtCmpOthStartXdsId.Text = "3000000000"})
        Assert.Empty(lstSaid)
        With RpTransfer.rpSettings.AppSettings
            ' 40000 is beyond a Short, whose largest value is 32767, so both lengths keep 3 and
            ' 255; 3000000000 is beyond an Integer, whose largest value is 2147483647, so the
            ' start id keeps 10000000.
            Assert.Equal({3S, 255S}, {.SyntaxNamesMinLength, .SyntaxNamesMaxLength})
            Assert.Equal(10000000, .SyntaxOtherStartXdsId)
        End With
    End Sub

    <Fact>
    Public Sub SaveAfterAFailedUploadSucceeds()
        Dim strApp As String = OpenNewApp()
        With RpTransfer.rpSettings
            ' the server address is a file here, so nothing can be put under it
            .AppSettings.BasicServerFoldersSrvName = strApp & "\parcelapp.xcf"
            .AppSettings.LsvRegsAdd("speed", "value", "42")
            Assert.False(.AppSettings.LsvRegsUpload())
            ' The failure leaves an error number set in the settings.
            Assert.NotEqual(0S, .AppSettings.RpError.Number)
            ' Saving after that succeeds and leaves the error number at 0, so the old error does
            ' not carry over into the save.
            Assert.True(.SaveAppAndVersionSetts())
            Assert.Equal(0S, .AppSettings.RpError.Number)
        End With
        ' The register entry added before the failed upload is saved as well.
        Assert.Contains("name=""speed"" value=""42""", File.ReadAllText(strApp & "/app-data/lsv-register.xml"))
    End Sub

    <Fact>
    Public Sub FoldersAndFilesAreMadeAtPathsWithSlashes()
        Dim strApp As String = OpenNewApp()
        ' a folder for a new application, missing folders on the way made too
        Assert.True(RpTransfer.rpU.MakeFolderWay(strApp.Replace("\", "/") & "/new/app"))
        Assert.True(Directory.Exists(strApp & "/new/app"))
        ' the intranet settings saved where the save dialog points
        Dim lstSaid As List(Of String) = InSettings(
            {Page(Function(f) f.lblCaptionE3), Sub(f) f.cmdIntrCfgGenerate.PerformClick()},
            FileNamed(strApp.Replace("\", "/") & "/out/intra-settings.xml"), Pressed("OK"))
        ' The same message text as the first one after generating the server config.
        Assert.Equal({RpTransfer.rpLang("frmAppSettsDetail", 52, 11, 2)}, lstSaid)
        Assert.Contains("<settings-file", File.ReadAllText(strApp & "/out/intra-settings.xml"))
        ' a path whose top folder is missing is refused, as on a missing drive
        Assert.False(RpTransfer.rpU.MakeFolderWay("/sv-no-such-top-" & Guid.NewGuid().ToString("N") & "/a"))
    End Sub

End Class
