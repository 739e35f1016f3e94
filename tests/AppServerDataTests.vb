Imports System.Linq

''' <summary>
''' The application-server stand-in's database part (stubs/AppServer/Database.vb, on MariaDB) as the
''' program's own classes use it: the client window's DAD update, a document saved and read back in the
''' request tester, the client window's x-settings and statistics lists, its x-settings transfer, and the
''' SQL error they show. Each test starts the stand-in on a database of its own, made from the DAD below
''' (for the transfer, the DAD a version build makes) that an install put into the stand-in's database
''' folder.
''' </summary>
Public Class AppServerDataTests

    Private Const PORT As Integer = 18110

    ''' <summary>A role DAD as the DAD step writes it (the attributes the server reads).</summary>
    Private Shared Function Dad() As System.Xml.Linq.XElement
        Return _
        <DAD the-biggest-id="1072">
            <DocumentGroup name="system">
                <document name="x_settings" short="xstt">
                    <array id="1000" table="xstt" key-prev="0" basic="True" select="True">
                        <field name="pdk" xds-id="0" join="0" xjoin="20" d-type="num-key"/>
                        <field name="idnt_lbl" xds-id="21" join="0" xjoin="0" d-type="varc(100)" x-source="/identification/label"/>
                        <field name="idnt_name" xds-id="22" join="0" xjoin="0" d-type="varc(100)" x-source="/identification/name"/>
                        <field name="idnt_dscr" xds-id="23" join="0" xjoin="0" d-type="varc(500)" x-source="/identification/description"/>
                        <field name="idnt_grp" xds-id="24" join="0" xjoin="0" d-type="numb(5,0)" default="0" x-source="/identification/group"/>
                        <field name="sttn_dttp" xds-id="25" join="0" xjoin="0" d-type="varc(4)" x-source="/setting/data_type"/>
                        <field name="sttn_vrcvl" xds-id="26" join="0" xjoin="0" d-type="varc(250)" x-source="/setting/varchar_value"/>
                        <field name="sttn_nmbvl" xds-id="27" join="0" xjoin="0" d-type="numb(12,0)" x-source="/setting/number_value"/>
                        <field name="sttn_dcmvl" xds-id="28" join="0" xjoin="0" d-type="numb(12,4)" x-source="/setting/decimal_value"/>
                        <field name="sttn_blvl" xds-id="29" join="0" xjoin="0" d-type="bool" x-source="/setting/bool_value"/>
                        <field name="sttn_dtvl" xds-id="30" join="0" xjoin="0" d-type="date" x-source="/setting/date_value"/>
                        <field name="sttn_tmvl" xds-id="31" join="0" xjoin="0" d-type="time" x-source="/setting/time_value"/>
                        <field name="sttn_nkvl" xds-id="32" join="0" xjoin="0" d-type="num-key" x-source="/setting/nkey_value"/>
                        <field name="xc_del" xds-id="33" join="0" xjoin="0" d-type="bool" default="false" x-source="/x_common/deleted"/>
                        <field name="xc_chdt" xds-id="34" join="0" xjoin="0" d-type="date" x-source="/x_common/changed_date"/>
                        <field name="xc_chtm" xds-id="35" join="0" xjoin="0" d-type="time" x-source="/x_common/changed_time"/>
                    </array>
                </document>
            </DocumentGroup>
            <DocumentGroup name="business">
                <document name="kontakt" short="kntk">
                    <array id="1010" table="kntk" key-prev="0" basic="True" select="True">
                        <field name="pdk" xds-id="0" join="0" xjoin="40" d-type="num-key"/>
                        <field name="jmatp_name" xds-id="41" join="0" xjoin="0" d-type="varc(100)" x-source="/jmeno_a_typ/name"/>
                        <field name="xc_del" xds-id="42" join="0" xjoin="0" d-type="bool" default="false" x-source="/x_common/deleted"/>
                        <field name="jmatp_tpknt" xds-id="103" join="0" xjoin="0" d-type="varc(20)" x-source="/jmeno_a_typ/typ"/>
                        <field name="xc_srckey" xds-id="104" join="0" xjoin="0" d-type="num-key" x-source="/x_common/source_key"/>
                    </array>
                </document>
                <document name="faktura" short="fktr">
                    <array id="1020" table="fktr" key-prev="0" basic="True" select="True">
                        <field name="pdk" xds-id="0" join="0" xjoin="50" d-type="num-key"/>
                        <field name="hlvc_cslfkt" xds-id="51" join="0" xjoin="0" d-type="numb(10,0)" x-source="/hlavicka/cislo_faktury"/>
                        <field name="fdk1" xds-id="0" join="1021" xjoin="52" d-type="num-key" x-source="/hlavicka/odberatel"/>
                        <field name="smast_stav" xds-id="54" join="0" xjoin="0" d-type="varc(1)" x-source="/suma_a_stav/stav"/>
                        <field name="smast_dtmuhr" xds-id="55" join="0" xjoin="0" d-type="date" x-source="/suma_a_stav/datum_uhrady"/>
                        <field name="xc_del" xds-id="56" join="0" xjoin="0" d-type="bool" default="false" x-source="/x_common/deleted"/>
                        <field name="xc_chdt" xds-id="57" join="0" xjoin="0" d-type="date" x-source="/x_common/changed_date"/>
                        <field name="xc_chtm" xds-id="58" join="0" xjoin="0" d-type="time" x-source="/x_common/changed_time"/>
                        <field name="xc_srckey" xds-id="105" join="0" xjoin="0" d-type="num-key" x-source="/x_common/source_key"/>
                    </array>
                    <array id="1021" table="kntk" key-prev="1020" basic="False" select="True" join-key="fdk1">
                        <field name="pdk" xds-id="0" join="0" xjoin="52" d-type="num-key"/>
                        <field name="jmatp_name" xds-id="53" join="0" xjoin="0" d-type="varc(100)" x-source="/hlavicka/odberatel/name"/>
                    </array>
                    <array id="1022" table="fktr_pol" key-prev="1020" basic="True" select="True">
                        <field name="psk" xds-id="0" join="0" xjoin="60" d-type="num-key" x-source="/polozky/polozka"/>
                        <field name="tdk" xds-id="0" join="1020" xjoin="60" d-type="num-key"/>
                        <field name="tak" xds-id="0" join="1020" xjoin="60" d-type="num-key"/>
                        <field name="text" xds-id="61" join="0" xjoin="0" d-type="varc(200)" x-source="/polozky/polozka/text"/>
                        <field name="cena" xds-id="62" join="0" xjoin="0" d-type="curr(12,2,'CZK')" x-source="/polozky/polozka/cena"/>
                    </array>
                    <array id="1023" table="fktr_pol_pozn" key-prev="1022" basic="True" select="True">
                        <field name="psk" xds-id="0" join="0" xjoin="63" d-type="num-key" x-source="/polozky/polozka/poznamka"/>
                        <field name="tdk" xds-id="0" join="1020" xjoin="63" d-type="num-key"/>
                        <field name="tak" xds-id="0" join="1022" xjoin="63" d-type="num-key"/>
                        <field name="pozn" xds-id="63" join="0" xjoin="0" d-type="varc(100)" x-source="/polozky/polozka/poznamka"/>
                    </array>
                </document>
                <document name="pracovnik" short="prcv">
                    <array id="1030" table="prcv" key-prev="0" basic="True" select="True">
                        <field name="pdk" xds-id="0" join="0" xjoin="70" d-type="num-key"/>
                        <field name="jmn" xds-id="71" join="0" xjoin="0" d-type="varc(100)" x-source="/jmeno"/>
                        <field name="xc_srckey" xds-id="72" join="0" xjoin="0" d-type="num-key" x-source="/x_common/source_key"/>
                    </array>
                </document>
                <document name="projekt" short="prjk">
                    <array id="1040" table="prjk" key-prev="0" basic="True" select="True">
                        <field name="pdk" xds-id="0" join="0" xjoin="80" d-type="num-key"/>
                        <field name="nzv" xds-id="81" join="0" xjoin="0" d-type="varc(100)" x-source="/nazev"/>
                        <field name="xc_srckey" xds-id="82" join="0" xjoin="0" d-type="num-key" x-source="/x_common/source_key"/>
                        <field name="fdk1" xds-id="0" join="1041" xjoin="106" d-type="num-key" x-source="/odberatel"/>
                    </array>
                    <array id="1041" table="kntk" key-prev="1040" basic="False" select="True" join-key="fdk1">
                        <field name="pdk" xds-id="0" join="0" xjoin="106" d-type="num-key"/>
                        <field name="jmatp_name" xds-id="107" join="0" xjoin="0" d-type="varc(100)" x-source="/odberatel/name"/>
                    </array>
                </document>
                <document name="ukol" short="ukol">
                    <array id="1060" table="ukol" key-prev="0" basic="True" select="True">
                        <field name="pdk" xds-id="0" join="0" xjoin="110" d-type="num-key"/>
                        <field name="nzv" xds-id="111" join="0" xjoin="0" d-type="varc(100)" x-source="/nazev"/>
                        <field name="fdk1" xds-id="0" join="1061" xjoin="112" d-type="num-key" x-source="/projekt"/>
                        <field name="xc_srckey" xds-id="113" join="0" xjoin="0" d-type="num-key" x-source="/x_common/source_key"/>
                    </array>
                    <array id="1061" table="prjk" key-prev="1060" basic="False" select="True" join-key="fdk1">
                        <field name="pdk" xds-id="0" join="0" xjoin="112" d-type="num-key"/>
                    </array>
                </document>
                <document name="vyuctovani_prace" short="vctprc">
                    <array id="1070" table="vctprc" key-prev="0" basic="True" select="True">
                        <field name="pdk" xds-id="0" join="0" xjoin="120" d-type="num-key"/>
                        <field name="hdn" xds-id="121" join="0" xjoin="0" d-type="numb(6,2)" x-source="/hodiny"/>
                        <field name="fdk1" xds-id="0" join="1071" xjoin="122" d-type="num-key" x-source="/ukol"/>
                        <field name="fdk2" xds-id="0" join="1072" xjoin="123" d-type="num-key" x-source="/pracovnik"/>
                        <field name="xc_srckey" xds-id="124" join="0" xjoin="0" d-type="num-key" x-source="/x_common/source_key"/>
                    </array>
                    <array id="1071" table="ukol" key-prev="1070" basic="False" select="True" join-key="fdk1">
                        <field name="pdk" xds-id="0" join="0" xjoin="122" d-type="num-key"/>
                    </array>
                    <array id="1072" table="prcv" key-prev="1070" basic="False" select="True" join-key="fdk2">
                        <field name="pdk" xds-id="0" join="0" xjoin="123" d-type="num-key"/>
                    </array>
                </document>
                <document name="financni_zaznam" short="fnnzzn">
                    <array id="1050" table="fnnzzn" key-prev="0" basic="True" select="True">
                        <field name="pdk" xds-id="0" join="0" xjoin="90" d-type="num-key"/>
                        <field name="fdk1" xds-id="0" join="1051" xjoin="91" d-type="num-key" x-source="/pracovnik"/>
                        <field name="fdk2" xds-id="0" join="1052" xjoin="92" d-type="num-key" x-source="/projekt"/>
                        <field name="fdk3" xds-id="0" join="1053" xjoin="93" d-type="num-key" x-source="/schvalil"/>
                        <field name="xc_del" xds-id="94" join="0" xjoin="0" d-type="bool" default="false" x-source="/x_common/deleted"/>
                        <field name="xc_srckey" xds-id="95" join="0" xjoin="0" d-type="num-key" x-source="/x_common/source_key"/>
                        <field name="xc_toprnd" xds-id="96" join="0" xjoin="0" d-type="numb(6,0)" x-source="/x_common/to_process_nd"/>
                    </array>
                    <array id="1051" table="prcv" key-prev="1050" basic="False" select="True" join-key="fdk1">
                        <field name="pdk" xds-id="0" join="0" xjoin="91" d-type="num-key"/>
                    </array>
                    <array id="1052" table="prjk" key-prev="1050" basic="False" select="True" join-key="fdk2">
                        <field name="pdk" xds-id="0" join="0" xjoin="92" d-type="num-key"/>
                    </array>
                    <array id="1053" table="prcv" key-prev="1050" basic="False" select="True" join-key="fdk3">
                        <field name="pdk" xds-id="0" join="0" xjoin="93" d-type="num-key"/>
                    </array>
                    <array id="1054" table="fnnzzn_xc_add" key-prev="1050" basic="True" select="True">
                        <field name="psk" xds-id="0" join="0" xjoin="97" d-type="num-key" x-source="/x_common/addition"/>
                        <field name="tdk" xds-id="0" join="1050" xjoin="97" d-type="num-key"/>
                        <field name="tak" xds-id="0" join="1050" xjoin="97" d-type="num-key"/>
                        <field name="typ" xds-id="98" join="0" xjoin="0" d-type="varc(10)" x-source="/x_common/addition/type"/>
                        <field name="ref" xds-id="99" join="0" xjoin="0" d-type="file" x-source="/x_common/addition/reference"/>
                        <field name="icn" xds-id="100" join="0" xjoin="0" d-type="varc(50)" x-source="/x_common/addition/icon"/>
                        <field name="capt" xds-id="101" join="0" xjoin="0" d-type="varc(100)" x-source="/x_common/addition/caption"/>
                        <field name="size" xds-id="102" join="0" xjoin="0" d-type="numb(12,0)" x-source="/x_common/addition/size"/>
                    </array>
                </document>
            </DocumentGroup>
        </DAD>
    End Function

    ''' <summary>The stand-in on a MariaDB database of its own, with the DAD where an install puts a role's DAD.</summary>
    Private Shared Function DataServer(Optional ByVal objDad As System.Xml.Linq.XElement = Nothing, Optional ByVal intPort As Integer = PORT) As AppServerStandIn
        Return New AppServerStandIn(intPort, , "dat_t", If(objDad, Dad()))
    End Function

    ''' <summary>A client of the stand-in, logged in, with the tables of the DAD made (its DAD update).</summary>
    Private Shared Function Client(ByVal objData As AppServerStandIn) As CDatClient
        Dim objClient As New CDatClient With {.FxnServerAddress = objData.Address}
        Assert.True(objClient.LoginToServer(True), objClient.sError)
        Assert.True(objClient.SendDadUpdate(True), objClient.sError)
        Return objClient
    End Function

    ''' <summary>Saves one document as the tools save one; its new dkey.</summary>
    Private Shared Function Save(ByVal objClient As CDatClient, ByVal strDocXml As String) As Integer
        Dim objDom As New MSXML2.DOMDocument60
        Assert.True(objDom.loadXML(strDocXml))
        Save = objClient.SaveSingleDocument(objDom.documentElement, True)
        Assert.True(Save > 0, objClient.sError)
    End Function

    ''' <summary>A new application whose server is the stand-in, with its server client window open (logged in).</summary>
    Private Shared Function OpenClientWindow(ByVal objData As AppServerStandIn) As frmFxnClient
        NewAppInCopy(objData.Address)
        ' no client window from an earlier test: it opens and logs in as at its first use
        If RpTransfer.rpFrmLdr.FxnClientLoaded Then RpTransfer.rpFrmLdr.FxnClient.Dispose()
        RpTransfer.rpFrmLdr.FxnClientLoaded = False
        Using frm As New frmMain
            Click(frm.cmdAppClient)
        End Using
        Assert.True(RpTransfer.rpFrmLdr.FxnClient.Client.OnLine)
        Return RpTransfer.rpFrmLdr.FxnClient
    End Function

    ''' <summary>Closes the client window and leaves none behind for the next test.</summary>
    Private Shared Sub CloseClientWindow(ByVal frm As frmFxnClient)
        Click(frm.cmdClose)
        frm.Dispose()
        RpTransfer.rpFrmLdr.FxnClientLoaded = False
    End Sub

    ' ---- the jobs

    <Fact>
    Public Sub DadUpdateOfTheClientWindowMakesTheTablesOfTheInstalledDad()
        Using objData As AppServerStandIn = DataServer()
            Dim frm As frmFxnClient = OpenClientWindow(objData)
            Using objAnswers As New Answerer
                Click(frm.cmdSendDadUpdate)
                Assert.Equal(2, objAnswers.Texts.Count)   ' "do it?" and "done"
            End Using
            Dim lstCols As List(Of String) = frm.Client.GetFxnSqlQryResultNdLst("SELECT TABLE_NAME as 'table', COLUMN_NAME as 'column' FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE()", "dad", True) _
                .Cast(Of MSXML2.IXMLDOMElement)().Select(Function(r) CStr(r.getAttribute("table")) & "." & CStr(r.getAttribute("column"))).ToList()
            ' each basic array a table, each field a column; the foreign arrays only read other tables
            Assert.Equal({"fktr", "fktr_pol", "fktr_pol_pozn", "fnnzzn", "fnnzzn_xc_add", "kntk", "prcv", "prjk", "ukol", "vctprc", "xstt"}, lstCols.Select(Function(s) s.Split("."c)(0)).Distinct().OrderBy(Function(s) s).ToArray())
            Assert.Equal(Dad().Descendants("array").Where(Function(a) a.@basic = "True").Sum(Function(a) a.Elements("field").Count()), lstCols.Count)
            Assert.Contains("fktr_pol_pozn.tak", lstCols)
        End Using
    End Sub

    <Fact>
    Public Sub RequestTesterSavesADocumentAndReadsItBackWithItsRowsAndForeignName()
        Using objData As AppServerStandIn = DataServer()
            Dim frm As frmFxnClient = OpenClientWindow(objData)
            Assert.True(frm.Client.SendDadUpdate(True))
            Dim strSaved As String = "", strRead As String = ""
            WhenShown(Sub()
                          Dim frmReq As frmRequestResponse = RpTransfer.rpFrmLdr.RequestResponse
                          frmReq.txtRequest.Text = "<request><save-document>" &
                              "<kontakt dkey='#k'><jmeno_a_typ><name>Alfa s.r.o.</name></jmeno_a_typ></kontakt>" &
                              "<faktura dkey='#f'><hlavicka><cislo_faktury>2026001</cislo_faktury><odberatel fdk='#k'/></hlavicka>" &
                              "<suma_a_stav><stav>u</stav><datum_uhrady>2026-12-01</datum_uhrady></suma_a_stav><polozky>" &
                              "<polozka skey='#1'><text>Práce</text><cena>1200,50</cena><poznamka skey='#a'>první</poznamka></polozka>" &
                              "<polozka skey='#2'><text>Materiál</text><cena>99.9</cena></polozka></polozky></faktura></save-document></request>"
                          Click(frmReq.cmdSentRequest)
                          strSaved = frmReq.txtResponse.Text
                          frmReq.txtRequest.Text = "<request><get-document><document type='faktura' dkey='1'/></get-document></request>"
                          Click(frmReq.cmdSentRequest)
                          strRead = frmReq.txtResponse.Text
                          ' closing asks whether to keep the changed request: no
                          WhenShown(Sub() Application.OpenForms.OfType(Of Form)().Last(Function(f) f.Visible).Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "No").PerformClick())
                          frmReq.Close()
                      End Sub)
            Click(frm.cmdReqRespWind)
            RpTransfer.rpFrmLdr.RequestResponse.Dispose()
            RpTransfer.rpFrmLdr.RequestResponseLoaded = False
            Assert.Equal("<response><save-result doc-type=""kontakt"" orig-dkey=""#k"" type=""ok"" dkey=""1"" /><save-result doc-type=""faktura"" orig-dkey=""#f"" type=""ok"" dkey=""1"" /></response>", strSaved)
            Dim objDoc As New MSXML2.DOMDocument60
            Assert.True(objDoc.loadXML(strRead))
            Dim objFkt As MSXML2.IXMLDOMElement = objDoc.selectSingleNode("/response/document-set/faktura[@dkey='1']")
            Assert.Equal("2026001", objFkt.selectSingleNode("hlavicka/cislo_faktury").text)
            Assert.Equal("1", objFkt.selectSingleNode("hlavicka/odberatel/@fdk").text)
            Assert.Equal("Alfa s.r.o.", objFkt.selectSingleNode("hlavicka/odberatel/name").text)
            Assert.Equal("2026-12-01", objFkt.selectSingleNode("suma_a_stav/datum_uhrady").text)
            Assert.Equal("false", objFkt.selectSingleNode("x_common/deleted").text)   ' the DAD's default
            Assert.Equal({"1:Práce:1200.50:první", "2:Materiál:99.90:"}, objFkt.selectNodes("polozky/polozka").Cast(Of MSXML2.IXMLDOMElement)().Select(
                         Function(p) p.getAttribute("skey") & ":" & p.selectSingleNode("text").text & ":" & p.selectSingleNode("cena").text & ":" & If(p.selectSingleNode("poznamka[@skey]") Is Nothing, "", p.selectSingleNode("poznamka").text)).ToArray())
            CloseClientWindow(frm)
        End Using
    End Sub

    <Fact>
    Public Sub XSettingsListOfTheClientWindowShowsTheUndeletedSettingsOfGroupZero()
        Using objData As AppServerStandIn = DataServer()
            Dim frm As frmFxnClient = OpenClientWindow(objData)
            Assert.True(frm.Client.SendDadUpdate(True))
            Save(frm.Client, "<x_settings dkey='#1'><identification><label>Rows</label><name>max_rows</name><group>0</group></identification><setting><data_type>numb</data_type><number_value>1000</number_value></setting></x_settings>")
            Save(frm.Client, "<x_settings dkey='#2'><identification><label>Title</label><name>title</name></identification><setting><data_type>varc</data_type><varchar_value>Shop</varchar_value></setting></x_settings>")
            Save(frm.Client, "<x_settings dkey='#3'><identification><label>Other</label><name>other</name><group>1</group></identification><setting><data_type>bool</data_type><bool_value>true</bool_value></setting></x_settings>")
            Save(frm.Client, "<x_settings dkey='#4'><identification><label>Gone</label><name>gone</name></identification><setting><data_type>varc</data_type></setting><x_common><deleted>true</deleted></x_common></x_settings>")
            Dim astrItems() As String = Nothing
            WhenShown(Sub()
                          Dim dlg As dlgXSettsTransfer = Application.OpenForms.OfType(Of dlgXSettsTransfer)().Single()
                          astrItems = dlg.lstXSettings.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
                          dlg.cmdClose.PerformClick()
                      End Sub)
            Click(frm.cmdXSettings)
            Assert.Equal({"max_rows (numb): 1000", "title (varc): Shop"}, astrItems)
            CloseClientWindow(frm)
        End Using
    End Sub

    ''' <summary>
    ''' The client window's x-settings transfer, on the x_settings table of the DAD that a version build makes
    ''' from the shipped system XDS: from a second server, the settings the target lacks are added, without
    ''' their values when the values are not taken (No), and taking them (Yes) updates a differing value. The
    ''' transfer window shows the target's list, then the source's.
    ''' </summary>
    <Fact>
    Public Sub XSettingsTransferAddsTheMissingSettingsAndWithTheValuesUpdatesADifferingOne()
        Dim strApp As String = CreateVersionTests.NewShopApp()
        CreateVersionTests.StartVersion(strApp)
        CreateVersionTests.AssertDone(CreateVersionTests.RunStep(New CblvCmpMaster))
        CreateVersionTests.AssertDone(CreateVersionTests.RunStep(New CblvCrdMaster))
        Dim objDad As System.Xml.Linq.XElement = System.Xml.Linq.XElement.Load(strApp & "/versions/ver01-01-01/development/dad.xml")
        Dim Setting As Func(Of String, String, String, String, String) =
            Function(strName, strType, strElm, strValue) "<x_settings dkey='#1'><identification><label>" & strName & "</label><name>" & strName & "</name><group>0</group></identification>" &
                "<setting><data_type>" & strType & "</data_type><" & strElm & ">" & strValue & "</" & strElm & "></setting></x_settings>"
        Using objData As AppServerStandIn = DataServer(objDad), objSource As AppServerStandIn = DataServer(objDad, PORT + 1)
            Dim objSrcClient As CDatClient = Client(objSource)
            Save(objSrcClient, Setting("max_rows", "numb", "number_value", "250"))
            Save(objSrcClient, Setting("title", "varc", "varchar_value", "Shop"))
            Save(objSrcClient, Setting("vat_rate", "decm", "decimal_value", "21"))
            Dim frm As frmFxnClient = OpenClientWindow(objData)
            Assert.True(frm.Client.SendDadUpdate(True))
            Save(frm.Client, Setting("max_rows", "numb", "number_value", "100"))
            Save(frm.Client, Setting("title", "varc", "varchar_value", "Shop"))
            Dim lstLists As New List(Of String)
            Dim strValues As String = ""
            Using objAnswers As New Answerer(objSource.Address, objSource.Address)
                ' the transfer window, its list kept: "update" (the last time "close"); the answers: the
                ' source's address, combined authentication No, and on the source's list the values strValues
                Dim tmr As New Timer With {.Interval = 200}
                AddHandler tmr.Tick, Sub()
                                         Dim dlg As dlgXSettsTransfer = Application.OpenForms.OfType(Of dlgXSettsTransfer)().FirstOrDefault(Function(f) f.Visible)
                                         If dlg Is Nothing Then Exit Sub
                                         lstLists.Add(String.Join(", ", dlg.lstXSettings.Items.Cast(Of Object)()))
                                         objAnswers.Buttons = {If(dlg.SourceMode, strValues, "No")}
                                         If strValues = "" Then dlg.cmdClose.PerformClick() Else dlg.cmdUpdate.PerformClick()
                                     End Sub
                tmr.Start()
                For Each strValues In {"No", "Yes", ""}
                    Click(frm.cmdXSettings)
                Next
                tmr.Stop()
            End Using
            ' added without its value, vat_rate has the DAD's default
            Dim strSource As String = "max_rows (numb): 250, title (varc): Shop, vat_rate (decm): 21.0000"
            Assert.Equal({"max_rows (numb): 100, title (varc): Shop", strSource,
                          "max_rows (numb): 100, title (varc): Shop, vat_rate (decm): 0.0000", strSource, strSource}, lstLists)
            CloseClientWindow(frm)
        End Using
    End Sub

    ''' <summary>
    ''' The client window of objData's stand-in with its extra functions, which show for that server
    ''' (My.Settings) and log in to the production server objProd; the DAD's tables made on both.
    ''' </summary>
    Private Shared Sub InExtrasWindow(ByVal objData As AppServerStandIn, ByVal objProd As AppServerStandIn, ByVal objAct As Action(Of frmFxnClient))
        Dim strOldSrv As String = MySettings.Default.FxnExtrasServerAddress
        Dim strOldLogin As String = MySettings.Default.FxnExtrasLoginAddress
        Try
            MySettings.Default.FxnExtrasServerAddress = objData.Address
            MySettings.Default.FxnExtrasLoginAddress = objProd.Address
            Dim frm As frmFxnClient = OpenClientWindow(objData)
            Assert.True(frm.cmdOBVETRO.Visible And frm.cmdOBVETROSet.Visible)
            Assert.True(frm.Client.SendDadUpdate(True), frm.Client.sError)
            objAct(frm)
            CloseClientWindow(frm)
        Finally
            MySettings.Default.FxnExtrasServerAddress = strOldSrv
            MySettings.Default.FxnExtrasLoginAddress = strOldLogin
        End Try
    End Sub

    ''' <summary>
    ''' The first extra function copies, type by type, the production documents above the highest
    ''' source key of the local copies into new local documents: each keeps its production key as its
    ''' source key and names the local copies of the documents it names. A second copy finds nothing new.
    ''' </summary>
    <Fact>
    Public Sub ExtrasCopyTheProductionDocumentsNamingTheLocalCopies()
        Using objData As AppServerStandIn = DataServer(), objProd As AppServerStandIn = DataServer(, PORT + 1)
            Dim objProdClient As CDatClient = Client(objProd)
            Save(objProdClient, "<kontakt dkey='#k'><jmeno_a_typ><name>Alfa s.r.o.</name><typ>subjekt</typ></jmeno_a_typ></kontakt>")
            Save(objProdClient, "<kontakt dkey='#k'><jmeno_a_typ><name>Bob</name><typ>osoba</typ></jmeno_a_typ></kontakt>")
            Save(objProdClient, "<pracovnik dkey='#p'><jmeno>Eva</jmeno></pracovnik>")
            Save(objProdClient, "<projekt dkey='#j'><nazev>Web</nazev><odberatel fdk='1'/></projekt>")
            Save(objProdClient, "<faktura dkey='#f'><hlavicka><cislo_faktury>2026001</cislo_faktury><odberatel fdk='1'/></hlavicka>" &
                                "<polozky><polozka skey='#1'><text>Práce</text><cena>1200.50</cena></polozka></polozky></faktura>")
            Save(objProdClient, "<financni_zaznam dkey='#r'><pracovnik fdk='1'/><projekt fdk='1'/></financni_zaznam>")
            InExtrasWindow(objData, objProd,
                Sub(frm)
                    ' local documents of its own: the copies get other keys
                    Save(frm.Client, "<kontakt dkey='#k'><jmeno_a_typ><name>Local</name><typ>subjekt</typ></jmeno_a_typ></kontakt>")
                    Save(frm.Client, "<pracovnik dkey='#p'><jmeno>Local</jmeno></pracovnik>")
                    Using objAnswers As New Answerer
                        Click(frm.cmdOBVETRO)
                        Assert.Equal({"Nyní se zalotujte jako admin do PROD systému...", "Proběhlo zalogování?", "OK!"}, objAnswers.Texts)
                    End Using
                    Assert.Equal(String.Join(vbNewLine, {"OBVETRO log:", "• kontakt: 1", "• kontakt: 1", "• kontakt: 0", "• pracovnik: 1", "• projekt: 1", "• ukol: 0", "• vyuctovani_prace: 0", "• faktura: 1", "• financni_zaznam: 1"}), frm.lblObvetroLog.Text)
                    Assert.Equal({"1::Local", "2:1:Alfa s.r.o.", "3:2:Bob"}, frm.Client.GetFxnSqlQryResultNdLst("SELECT pdk as 'pdk', xc_srckey as 'key', jmatp_name as 'name' FROM kntk ORDER BY pdk", "kntk", True) _
                                 .Cast(Of MSXML2.IXMLDOMElement)().Select(Function(r) r.getAttribute("pdk") & ":" & r.getAttribute("key") & ":" & r.getAttribute("name")).ToArray())
                    Dim objFkt As MSXML2.IXMLDOMElement = frm.Client.GetSingleDocumentElm("faktura", 1, True)
                    Assert.Equal("1", objFkt.selectSingleNode("x_common/source_key").text)
                    Assert.Equal("2", objFkt.selectSingleNode("hlavicka/odberatel/@fdk").text)
                    Assert.Equal("Alfa s.r.o.", objFkt.selectSingleNode("hlavicka/odberatel/name").text)
                    Assert.Equal("Práce:1200.50", objFkt.selectSingleNode("polozky/polozka/text").text & ":" & objFkt.selectSingleNode("polozky/polozka/cena").text)
                    Assert.Equal("2", frm.Client.GetSingleDocumentElm("projekt", 1, True).selectSingleNode("odberatel/@fdk").text)
                    Dim objRec As MSXML2.IXMLDOMElement = frm.Client.GetSingleDocumentElm("financni_zaznam", 1, True)
                    Assert.Equal("2:1", objRec.selectSingleNode("pracovnik/@fdk").text & ":" & objRec.selectSingleNode("projekt/@fdk").text)

                    Using New Answerer
                        Click(frm.cmdOBVETRO)
                    End Using
                    Assert.DoesNotContain(": 1", frm.lblObvetroLog.Text)
                    Assert.Equal("3", frm.Client.GetFxnSqlQryResult("SELECT COUNT(*) as 'n' FROM kntk", "", True).selectSingleNode("result/row/@n").text)
                End Sub)
        End Using
    End Sub

    ''' <summary>A production document that the local server refuses stops the copy with the save's error.</summary>
    <Fact>
    Public Sub ExtrasCopyShowsTheLocalServersSaveErrorAndStops()
        Dim objProdDad As System.Xml.Linq.XElement = Dad()
        objProdDad...<array>.First(Function(a) a.@table = "kntk").Elements("field").First(Function(f) f.@name = "jmatp_name").@<d-type> = "varc(200)"
        Using objData As AppServerStandIn = DataServer(), objProd As AppServerStandIn = DataServer(objProdDad, PORT + 1)
            Save(Client(objProd), "<kontakt dkey='#k'><jmeno_a_typ><name>" & New String("x"c, 150) & "</name><typ>subjekt</typ></jmeno_a_typ></kontakt>")
            InExtrasWindow(objData, objProd,
                Sub(frm)
                    Using objAnswers As New Answerer
                        Click(frm.cmdOBVETRO)
                        Assert.Equal(3, objAnswers.Texts.Count)
                        Assert.StartsWith("Save error:", objAnswers.Texts(2))
                        Assert.Contains("Data too long for column 'jmatp_name'", objAnswers.Texts(2))
                    End Using
                    Assert.Equal(String.Join(vbNewLine, {"OBVETRO log:", "• kontakt: 1"}), frm.lblObvetroLog.Text)
                End Sub)
        End Using
    End Sub

    ''' <summary>A production server whose select of a type fails shows the select's error and stops the copy.</summary>
    <Fact>
    Public Sub ExtrasCopyShowsTheFailedProductionSelectAndStops()
        Dim objProdDad As System.Xml.Linq.XElement = Dad()
        objProdDad...<array>.First(Function(a) a.@table = "kntk").Elements("field").First(Function(f) f.@name = "xc_srckey").Remove()
        Using objData As AppServerStandIn = DataServer(), objProd As AppServerStandIn = DataServer(objProdDad, PORT + 1)
            Client(objProd)
            InExtrasWindow(objData, objProd,
                Sub(frm)
                    Using objAnswers As New Answerer
                        Click(frm.cmdOBVETRO)
                        Assert.Equal(3, objAnswers.Texts.Count)
                        Assert.StartsWith("Select data error: ", objAnswers.Texts(2))
                        Assert.Contains("Unknown column 'xc_srckey'", objAnswers.Texts(2))
                    End Using
                    Assert.Equal(String.Join(vbNewLine, {"OBVETRO log:", "• kontakt"}), frm.lblObvetroLog.Text)
                End Sub)
        End Using
    End Sub

    ''' <summary>A local server that fails while the copy runs stops the copy with the request's error.</summary>
    <Fact>
    Public Sub ExtrasCopyShowsTheFailedLocalRequestsErrorAndStops()
        Using objData As AppServerStandIn = DataServer(), objProd As AppServerStandIn = DataServer(, PORT + 1)
            Save(Client(objProd), "<kontakt dkey='#k'><jmeno_a_typ><name>Alfa s.r.o.</name><typ>subjekt</typ></jmeno_a_typ></kontakt>")
            InExtrasWindow(objData, objProd,
                Sub(frm)
                    ' the local server stops once the production documents of the first type are counted
                    Dim tmr As New Timer With {.Interval = 1}
                    AddHandler tmr.Tick, Sub()
                                             If Not frm.lblObvetroLog.Text.EndsWith(": 1") Then Exit Sub
                                             tmr.Stop()
                                             objData.Stop()
                                         End Sub
                    tmr.Start()
                    Using objAnswers As New Answerer
                        Click(frm.cmdOBVETRO)
                        tmr.Stop()
                        Assert.Equal(3, objAnswers.Texts.Count)
                        Assert.NotEqual("", frm.Client.sError)
                        Assert.Equal(frm.Client.sError, objAnswers.Texts(2))
                    End Using
                    Assert.Equal(String.Join(vbNewLine, {"OBVETRO log:", "• kontakt: 1"}), frm.lblObvetroLog.Text)
                    objData.Start()
                End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' The other extra function, logged in to production as its back office: the local invoices paid
    ''' within the month give their state to the production invoices of the same number; then each
    ''' local financial record still to process goes to production as a new document naming the
    ''' production copies of its worker and project, and its files go there as attachments that the
    ''' document names. The record takes its production key as its source key and is processed. After
    ''' each record the function waits 1.5 to 2.3 minutes; it ends when no record is left.
    ''' </summary>
    <Fact>
    Public Sub ExtrasSendTheLocalRecordWithItsFilesAndTheInvoiceStatesToProduction()
        Using objData As AppServerStandIn = DataServer(), objProd As AppServerStandIn = DataServer(, PORT + 1)
            Dim objProdClient As CDatClient = Client(objProd)
            Save(objProdClient, "<pracovnik dkey='#p'><jmeno>Adam</jmeno></pracovnik>")
            Dim intProdPrc As Integer = Save(objProdClient, "<pracovnik dkey='#p'><jmeno>Eva</jmeno></pracovnik>")
            Save(objProdClient, "<projekt dkey='#j'><nazev>Old</nazev></projekt>")
            Dim intProdPrj As Integer = Save(objProdClient, "<projekt dkey='#j'><nazev>Web</nazev></projekt>")
            Dim intProdInv As Integer = Save(objProdClient, "<faktura dkey='#f'><hlavicka><cislo_faktury>7</cislo_faktury></hlavicka><suma_a_stav><stav>n</stav></suma_a_stav></faktura>")
            Dim intProdOther As Integer = Save(objProdClient, "<faktura dkey='#f'><hlavicka><cislo_faktury>8</cislo_faktury></hlavicka><suma_a_stav><stav>n</stav></suma_a_stav></faktura>")
            InExtrasWindow(objData, objProd,
                Sub(frm)
                    Directory.CreateDirectory(objData.DataFolder & "/site/files/r1")
                    File.WriteAllText(objData.DataFolder & "/site/files/r1/invoice.pdf", "%PDF-1.4 record 1")
                    Dim intPrc As Integer = Save(frm.Client, "<pracovnik dkey='#p'><jmeno>Eva</jmeno><x_common><source_key>" & intProdPrc & "</source_key></x_common></pracovnik>")
                    Dim intPrj As Integer = Save(frm.Client, "<projekt dkey='#j'><nazev>Web</nazev><x_common><source_key>" & intProdPrj & "</source_key></x_common></projekt>")
                    Save(frm.Client, "<faktura dkey='#f'><hlavicka><cislo_faktury>7</cislo_faktury></hlavicka><suma_a_stav><stav>u</stav><datum_uhrady>2026-12-01</datum_uhrady></suma_a_stav></faktura>")
                    Dim intRec As Integer = Save(frm.Client, "<financni_zaznam dkey='#r'><pracovnik fdk='" & intPrc & "'/><projekt fdk='" & intPrj & "'/><x_common><to_process_nd>52003</to_process_nd>" &
                                                 "<addition skey='#1'><type>file</type><reference>files/r1/invoice.pdf</reference><caption>Invoice</caption></addition>" &
                                                 "<addition skey='#2'><type>link</type><reference>http://example.test/</reference></addition></x_common></financni_zaznam>")
                    Using objAnswers As New Answerer
                        Click(frm.cmdOBVETROSet)
                        Assert.Equal({"Nyní se zalotujte jako BACK-OFFICE do PROD systému...", "Proběhlo zalogování BO?", "Hotovo."}, objAnswers.Texts)
                    End Using
                    Dim objInv As MSXML2.IXMLDOMElement = objProdClient.GetSingleDocumentElm("faktura", intProdInv, True)
                    Assert.Equal("u:2026-12-01", objInv.selectSingleNode("suma_a_stav/stav").text & ":" & objInv.selectSingleNode("suma_a_stav/datum_uhrady").text)
                    Assert.Equal("n", objProdClient.GetSingleDocumentElm("faktura", intProdOther, True).selectSingleNode("suma_a_stav/stav").text)

                    Dim objRec As MSXML2.IXMLDOMElement = frm.Client.GetSingleDocumentElm("financni_zaznam", intRec, True)
                    Assert.Equal("0", objRec.selectSingleNode("x_common/to_process_nd").text)
                    Dim strProdKey As String = objRec.selectSingleNode("x_common/source_key").text
                    Assert.Contains("FZ " & intRec & " = " & strProdKey & " ok", frm.lblObvetroLog.Text)
                    Dim objProdRec As MSXML2.IXMLDOMElement = objProdClient.GetSingleDocumentElm("financni_zaznam", CLng(strProdKey), True)
                    Assert.Equal(intProdPrc & ":" & intProdPrj, objProdRec.selectSingleNode("pracovnik/@fdk").text & ":" & objProdRec.selectSingleNode("projekt/@fdk").text)
                    Dim strFile As String = objProdRec.selectSingleNode("x_common/addition[type='file']/reference").text
                    Assert.Matches("^files/[0-9a-f]{32}/invoice\.pdf$", strFile)
                    Assert.Equal("%PDF-1.4 record 1", File.ReadAllText(objProd.DataFolder & "/site/" & strFile))
                    Assert.Equal("http://example.test/", objProdRec.selectSingleNode("x_common/addition[type='link']/reference").text)
                End Sub)
        End Using
    End Sub

    ''' <summary>A local server whose select of the record's files fails shows the select's error and stops the sending.</summary>
    <Fact>
    Public Sub ExtrasSendingShowsTheFailedLocalSelectAndStops()
        Dim objDataDad As System.Xml.Linq.XElement = Dad()
        objDataDad...<array>.First(Function(a) a.@table = "fnnzzn_xc_add").Remove()
        Using objData As AppServerStandIn = DataServer(objDataDad), objProd As AppServerStandIn = DataServer(, PORT + 1)
            Client(objProd)
            InExtrasWindow(objData, objProd,
                Sub(frm)
                    Dim intRec As Integer = Save(frm.Client, "<financni_zaznam dkey='#r'><x_common><to_process_nd>52003</to_process_nd></x_common></financni_zaznam>")
                    Using objAnswers As New Answerer
                        Click(frm.cmdOBVETROSet)
                        Assert.Equal(3, objAnswers.Texts.Count)
                        Assert.StartsWith("Select data error: ", objAnswers.Texts(2))
                        Assert.Contains(".fnnzzn_xc_add' doesn't exist", objAnswers.Texts(2))
                    End Using
                    Assert.Equal(String.Join(vbNewLine, {"HWXbo log:", "FZ " & intRec, "Exit!"}), frm.lblObvetroLog.Text)
                End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' A production key that the local record can't keep as its source key stops the sending with the
    ''' local save's error, so the record is not sent again.
    ''' </summary>
    <Fact>
    Public Sub ExtrasSendingShowsTheLocalServersSaveErrorAndStops()
        Dim objDataDad As System.Xml.Linq.XElement = Dad()
        objDataDad...<array>.First(Function(a) a.@table = "fnnzzn").Elements("field").First(Function(f) f.@name = "xc_srckey").@<d-type> = "numb(1,0)"
        Using objData As AppServerStandIn = DataServer(objDataDad), objProd As AppServerStandIn = DataServer(, PORT + 1)
            Dim objProdClient As CDatClient = Client(objProd)
            For intI As Integer = 1 To 9
                Save(objProdClient, "<financni_zaznam dkey='#r'/>")
            Next
            InExtrasWindow(objData, objProd,
                Sub(frm)
                    Dim intRec As Integer = Save(frm.Client, "<financni_zaznam dkey='#r'><x_common><to_process_nd>52003</to_process_nd></x_common></financni_zaznam>")
                    ' a record taken for sent waits for the next round: it is marked processed, so that round ends
                    Dim tmr As New Timer With {.Interval = 200}
                    AddHandler tmr.Tick, Sub()
                                             If Not frm.lblObvetroLog.Text.Contains(" ok") Then Exit Sub
                                             tmr.Stop()
                                             Save(frm.Client, "<financni_zaznam dkey='" & intRec & "'><x_common><to_process_nd changed='true'>0</to_process_nd></x_common></financni_zaznam>")
                                         End Sub
                    tmr.Start()
                    Using objAnswers As New Answerer
                        Click(frm.cmdOBVETROSet)
                        tmr.Stop()
                        Assert.Equal(3, objAnswers.Texts.Count)
                        Assert.StartsWith("Save error:", objAnswers.Texts(2))
                        Assert.Contains("xc_srckey", objAnswers.Texts(2))
                    End Using
                    Assert.Equal(String.Join(vbNewLine, {"HWXbo log:", "FZ " & intRec & " = 10", "Exit!"}), frm.lblObvetroLog.Text)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SqlErrorIsShownWithTheQueryAndTheDatabasesDetail()
        Using objData As AppServerStandIn = DataServer()
            Dim objClient As CDatClient = Client(objData)
            Using objAnswers As New Answerer
                ' as the client window's extra lists ask, with the error shown
                Assert.Null(objClient.GetFxnSqlQryResultNdLst("SELECT TOP 10 pdk as 'pdk' FROM dbo.smlouva-!- as top10 ORDER BY pdk ASC", "smlouva", True, True))
                Assert.Single(objAnswers.Texts)
                Assert.StartsWith("Select data error: ", objAnswers.Texts(0))
                Assert.Contains("SELECT TOP 10 pdk as 'pdk' FROM dbo.smlouva-!- as top10", objAnswers.Texts(0))
                Assert.Contains("Table '", objAnswers.Texts(0))
                Assert.Contains(".smlouva' doesn't exist", objAnswers.Texts(0))
            End Using
        End Using
    End Sub

End Class
