Imports Xunit

''' <summary>
''' XDS completion of areas (CblvCmpArea) and the completion analysis (CblvCmpAnalyse, frmCmpAnalyse)
''' on a tiny XDS; the version's folder holds its config-version and its complete XDS.
''' </summary>
Public Class CmpAreaTests

    ''' <summary>
    ''' Path of the temporary application folder that every test in this class shares. It is empty
    ''' until the first OpenTestApp call and then names the same folder for the rest of the run.
    ''' </summary>
    Private Shared mstrApp As String

    ''' <summary>Makes the folders once; sets the global settings on every call, as other test classes change them.</summary>
    Private Shared Function OpenTestApp() As String
        ' A shared String field starts as Nothing, and VB's string comparison treats Nothing as
        ' equal to "", so the first call builds the folders and later calls reuse them.
        If mstrApp = "" Then MakeTestApp()
        Assert.True(RpTransfer.rpSettings.System_Renamed.Load(mstrApp))
        Assert.True(RpTransfer.rpSettings.NewClientApp(True))
        ' Overrides the loaded system settings so that system folders resolve to the test's own
        ' sys folder.
        RpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem = mstrApp & "\sys"
        RpTransfer.rpSettings.AppSettings.Changed = False
        ' The config-version read here is the one MakeTestApp writes into dev. It points the
        ' system folder at sys and the version folder at the application root, so completion input
        ' and output stay inside the temporary tree.
        Assert.True(RpTransfer.rpSettings.ConfigVer.Load(mstrApp & "\dev"))
        Return mstrApp
    End Function

    Private Shared Sub MakeTestApp()
        ' A GUID in "N" format (32 hex digits, no hyphens) gives each test run its own folder
        ' under the temp path, so runs never see each other's files.
        mstrApp = Path.Combine(Path.GetTempPath(), "sv-cmp-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mstrApp & "/dev")
        ' System_Renamed.Load in OpenTestApp reads the application folder, which needs this
        ' system.xcf beside dev and sys.
        File.Copy(Path.Combine(ShippedWorkFolder(), "system.xcf"), mstrApp & "/system.xcf")
        Directory.CreateDirectory(mstrApp & "/sys/temps")
        ' These are the smallest templates the completion can read from sys/temps: an empty
        ' definition group for the system XDS, and an x_common area.
        File.WriteAllText(mstrApp & "/sys/temps/system-xds.xml", "<Definition_Group/>")
        File.WriteAllText(mstrApp & "/sys/temps/x-common.xml", "<area name='x_common'/>")
        ' Creation status starts at "0", and only the main input XDS is named. LoadXds fills in
        ' that input's path later through CreationInputsXDSMain.
        File.WriteAllText(mstrApp & "/dev/config-version.xml", "<config-version><folders><system>" & mstrApp & "\sys</system><version>" & mstrApp & "</version></folders>" &
                          "<creation><status>0</status><inputs><xds><main/></xds><xds-only-main>true</xds-only-main></inputs></creation></config-version>")
    End Sub

    ''' <summary>The merge XDS the completion prepares from an input XDS with these definitions.</summary>
    Private Shared Function LoadXds(ByVal strDocDefs As String, Optional ByVal strIntfDefs As String = "") As MSXML2.DOMDocument60
        Dim strApp As String = OpenTestApp()
        ' Each call writes its input to a new GUID-named file, so one test's definitions can't
        ' leak into another test's merge XDS.
        Dim strIn As String = strApp & "\" & Guid.NewGuid().ToString("N") & ".xml"
        RpTransfer.rpSettings.ConfigVer.CreationInputsXDSMain = strIn
        ' Document definitions go into Final_Definitions/Definition_Group and interface
        ' definitions into Interface_Definitions/Interface_Defs_Group. Either group may be empty
        ' when its argument is "".
        File.WriteAllText(strIn, "<XDS><Final_Definitions><Definition_Group>" & strDocDefs & "</Definition_Group></Final_Definitions><Interface_Definitions><Interface_Defs_Group>" & strIntfDefs & "</Interface_Defs_Group></Interface_Definitions></XDS>")
        Dim objMaster As New CblvCmpMaster
        objMaster.PrepareMergeXDS()
        ' The error description is the assertion message, so a failed preparation reports why it
        ' failed.
        Assert.True(objMaster.RpError.Number = 0, objMaster.RpError.Description)
        Return objMaster.MergeXDS.DOM
    End Function

    ''' <summary>
    ''' Runs one area completion through the _CblvCmpChild interface. SetEl must come before
    ''' Complete. The context, "document" or "service", tells Complete which part of the definition
    ''' the area belongs to.
    ''' </summary>
    Private Shared Function CompleteArea(ByVal objArea As MSXML2.IXMLDOMElement, ByVal strContext As String) As _CblvCmpChild
        Dim objCmp As _CblvCmpChild = New CblvCmpArea
        objCmp.SetEl(objArea)
        objCmp.Complete(strContext, "")
        Return objCmp
    End Function

    <Fact>
    Public Sub DocumentAreaIsCompletedWithItsNestedAreasTextsAndActions()
        Dim objDom = LoadXds("<DocumentDef><name>order</name><content><area name='head' label='Head'><text name='note' content='Hello'/><area name='inner'><text name='hint' content='Hi'/><action name='save' label='Save'/></area></area></content></DocumentDef>")
        ' The outer area is the root of the completion. The nested area, its text and its action
        ' are reached through it.
        Dim objArea = CompleteArea(objDom.selectSingleNode("//content/area"), "document")
        Assert.Equal(0, objArea.RpError.Number)
        Assert.True(objArea.IsComplete)
        Assert.True(objArea.WasAnythingCompleted)
        ' Counts the elements under content that lack xcompleted='true'. A count of 0 means the
        ' outer area and every descendant were marked.
        Assert.Equal(0, objDom.selectNodes("//content//*[not(@xcompleted='true')]").length)
        ' The nested area, which has no source of its own, gets the "own::" source.
        Assert.Equal("own::", objDom.selectSingleNode("//area[@name='inner']/@source").text)
        ' A second pass finds it complete and completes nothing more.
        objArea = CompleteArea(objDom.selectSingleNode("//content/area"), "document")
        Assert.True(objArea.IsComplete)
        Assert.False(objArea.WasAnythingCompleted)
    End Sub

    <Fact>
    Public Sub ChildErrorLeavesTheAreaIncompleteAndPointsAtTheChild()
        ' The text 'empty' has no content. That is the only difference from the passing document
        ' in the previous test.
        Dim objDom = LoadXds("<DocumentDef><name>order</name><content><area name='head'><area name='inner'><text name='empty'/></area></area></content></DocumentDef>")
        Dim objArea = CompleteArea(objDom.selectSingleNode("//content/area"), "document")
        Assert.Equal(CShort(eErrors.SegmentNotCompleted), objArea.RpError.Number)
        ' The error reference is an XPath-like path that leads to the failing text, not to the
        ' area the completion started from.
        Assert.Contains("text[@name='empty']", objArea.RpError.Reference)
        Assert.False(objArea.IsComplete)
        ' Neither head nor inner gets an xcompleted attribute, so a failure deep in the tree marks
        ' no ancestor.
        Assert.Equal(0, objDom.selectNodes("//area[@xcompleted]").length)
    End Sub

    <Fact>
    Public Sub ServiceAreaTakesItsWayFromTheDocumentAreaAndPassesItToChildren()
        ' The service area has the same name as the content area, and its text has the same name
        ' as the content text. That shared name is how the completion finds where to take from.
        Dim objDom = LoadXds("<DocumentDef><name>order</name><content><area name='head'><text name='note' content='x'/></area></content><services><area name='head'><text name='note'/></area></services></DocumentDef>")
        Dim objArea = CompleteArea(objDom.selectSingleNode("//services/area"), "service")
        Assert.Equal(0, objArea.RpError.Number)
        Assert.True(objArea.IsComplete)
        ' The take-from path is relative to content: "/head" names the content area head.
        Assert.Equal("/head", objDom.selectSingleNode("//services/area/@take-from").text)
        Dim strWay As String = objDom.selectSingleNode("//services/area/text/@xtake-from-way").text
        ' Each child gets its own way, relative to content. Appending that way to the
        ' DocumentDef's content path must reach the very node the document area holds.
        Assert.Same(objDom.selectSingleNode("//content/area/text"), objDom.selectSingleNode("//DocumentDef/content" & strWay))
    End Sub

    <Fact>
    Public Sub InterfaceAreaIsCompletedAndCheckedAgainstItsInterfaceDef()
        ' The document's service area is marked interface and holds only 'sub'. The InterfaceDef
        ' named head lists both 'sub' and 'other', and both definitions carry section and
        ' secrecy-lev.
        Dim objDom = LoadXds("<DocumentDef><name>order</name><section/><secrecy-lev/><content><area name='head'><area name='sub'><text name='note' content='x'/></area></area></content><services><area name='head' interface='true'><area name='sub'/></area></services></DocumentDef>",
                             "<InterfaceDef><name>head</name><section/><secrecy-lev/><content><area name='sub'/><area name='other'/></content></InterfaceDef>")
        Dim objIntf As New CblvCmpArea
        objIntf.SetEl(objDom.selectSingleNode("//services/area"))
        ' CompleteForInterface is used here instead of Complete, so no context string is passed.
        objIntf.CompleteForInterface()
        Assert.Equal(0, objIntf.RpError.Number)
        Assert.True(objIntf.IsComplete)
        ' The InterfaceDef has an area the document's interface area lacks.
        Assert.False(objIntf.CheckInterface("order"))
        ' Error 87 is the interface mismatch. Its reference names the InterfaceDef's area that the
        ' document lacks.
        Assert.Equal(87, objIntf.RpError.Number)
        Assert.Contains("area[@name='other']", objIntf.RpError.Reference)
    End Sub

    <Fact>
    Public Sub AnalyseWindowShowsTheStopReasonsOfUncompletedSegmentsWithTheirReferences()
        Dim strApp As String = OpenTestApp()
        ' A hand-written complete XDS in dev. Head is marked complete with a non-fatal reason.
        ' Inner is incomplete with a fatal reason. The text note has neither mark.
        File.WriteAllText(strApp & "/dev/xds.xml", "<XDS><Final_Definitions><Definition_Group><DocumentDef><name>order</name><xcompleted>false</xcompleted><content>" &
                          "<area name='head' xcompleted='true' stop-reason='was late'><area name='inner' stop-reason='no source' stop-reason-fatal='true'/><text name='note'/></area></content></DocumentDef></Definition_Group></Final_Definitions></XDS>")
        Dim frm As New frmCmpAnalyse
        frm.Show()
        ' Lets the form finish loading so that txtResult holds the analysis text before it is
        ' read.
        Application.DoEvents()
        Dim strText As String = frm.txtResult.Text
        ' a click just after a reference's first slash picks the whole reference
        frm.txtResult.SelectionStart = strText.IndexOf("/XDS/") + 1
        Click(frm.txtResult)
        ' The reference the click picked, read before the form closes.
        Dim strRef As String = frm.RefToShow
        frm.Close()
        Assert.StartsWith("/XDS/Final_Definitions/", strRef)
        ' Each uncompleted segment's full reference ends its own line with CRLF, which is what
        ' lets a click pick one whole reference.
        Assert.Contains("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='order']/content/area[@name='head']/area[@name='inner']" & vbCrLf, strText)
        Assert.Contains("no source", strText)
        ' Head's reason is absent from the window because head is marked complete.
        Assert.DoesNotContain("was late", strText)

        Dim objAnalyse As New CblvCmpAnalyse
        ' The expected count line is assembled from the language strings. Its numbers, 1 and 2,
        ' match the one area marked xcompleted and the two areas in the document.
        Assert.Contains(RpTransfer.rpLang("CblvCmpAnalyse", 1, 1, 2) & RpTransfer.rpLang("CblvCmpAnalyse", 1, 2, 1) & "1" & RpTransfer.rpLang("CblvCmpAnalyse", 1, 2, 2) & "2" & vbCrLf, objAnalyse.CountCompleteSegments(False, "order"))
        Assert.Contains("area[@name='inner']", objAnalyse.ShowUncompletedAreas(False, ""))
        ' Head appears only as the prefix of inner's reference and never as a line of its own,
        ' because it is complete.
        Assert.DoesNotContain("area[@name='head']" & vbCrLf, objAnalyse.ShowUncompletedAreas(False, ""))
        Assert.Contains("was late", objAnalyse.ShowAllStopReasons(False, "order", False))
        ' With the last argument True, the reason on the completed head area is left out.
        Assert.DoesNotContain("was late", objAnalyse.ShowAllStopReasons(False, "order", True))
    End Sub

    <Fact>
    Public Sub ReferenceMakerGetsTheMergeXdsOrItsLoadError()
        Dim strApp As String = OpenTestApp()
        Dim objAnalyse As New CblvCmpAnalyse
        ' Without merge-xds.xml, LoadMergeXDS returns an error text naming the missing file. An
        ' empty return means the load succeeded.
        File.Delete(strApp & "/dev/merge-xds.xml")
        Assert.Contains("merge-xds.xml", objAnalyse.LoadMergeXDS())
        File.WriteAllText(strApp & "/dev/merge-xds.xml", "<XDS><Area_Templates><Area_Defs_Group><AreaDef><name>addr</name></AreaDef></Area_Defs_Group></Area_Templates><Final_Definitions><Definition_Group><DocumentDef><name>order</name></DocumentDef></Definition_Group></Final_Definitions></XDS>")
        Assert.Equal("", objAnalyse.LoadMergeXDS())
        ' The merge document holds one DocumentDef, and the template lookup finds AreaDefs by
        ' their name child.
        Assert.Equal(1, objAnalyse.GetMergeDocList().length)
        Assert.Equal("addr", objAnalyse.GetArTmpDefElm("addr").selectSingleNode("name").text)
        Assert.NotNull(objAnalyse.GetDocDefElm("order"))
    End Sub

    <Fact>
    Public Sub FunctionInstructionNeedsTheRequiredArgumentsOfItsFunction()
        OpenTestApp()
        Dim objMaster As New CblvCmpMaster
        Dim objFns As New MSXML2.DOMDocument60
        Assert.True(objFns.load(Path.Combine(ShippedWorkFolder(), "functions.xml")))
        ' Binds the fns prefix so that XPath queries over the shipped function list can address
        ' its namespace.
        objFns.setProperty("SelectionNamespaces", "xmlns:fns='http://www.alvaro.com/replicator/functions'")
        ' FnListElem is global state. The Finally block clears it so that no other test runs with
        ' this list.
        RpTransfer.rpData.FnListElem = objFns.documentElement
        Try
            Dim objDom As New MSXML2.DOMDocument60
            ' Both function elements call hasFunction. Only the second passes the argument
            ' sFunction.
            objDom.loadXML("<XDS><DocumentDef><name>order</name><cba><action name='calc'><function name='hasFunction'/><function name='hasFunction'><argument name='sFunction'/></function></action></cba></DocumentDef></XDS>")
            Dim objInstr As New CblvCmpInstruction
            ' hasFunction requires sFunction: without it the instruction is refused with error 133
            objInstr.SetContent(objDom.selectSingleNode("//function[1]"), Nothing, "", "order")
            Assert.False(objInstr.CheckInstr())
            Assert.Equal(133, objInstr.RpError.Number)
            ' A fresh instance keeps the first check's error out of the second check.
            objInstr = New CblvCmpInstruction
            objInstr.SetContent(objDom.selectSingleNode("//function[2]"), Nothing, "", "order")
            Assert.True(objInstr.CheckInstr(), objInstr.RpError.Description)
        Finally
            RpTransfer.rpData.FnListElem = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub ActionTheCbaLinksStaysItsOwnWhenContentLinksItTooAndTheActionsAreReloaded()
        Dim strApp As String = OpenTestApp()
        Directory.CreateDirectory(strApp & "/shared/other")
        ' The action file that both links load. Its label is Calc and its body is a single end
        ' step.
        File.WriteAllText(strApp & "/shared/other/calc.actions", "<action label='Calc'><end/></action>")
        ' the head area and the cba both link the action file calc; the cba's link gives it its own icon
        Dim objXds As New CdatXDS
        Assert.True(objXds.DOM.loadXML("<XDS><Final_Definitions><Definition_Group><DocumentDef><name>order</name><content><area name='head'><action file-name='calc'/></area></content>" &
                                       "<cba><action file-name='calc' icon='calc.png'/></cba></DocumentDef></Definition_Group></Final_Definitions></XDS>"))
        ' the first completion, then two reloads of the action files, as the separate actions compile does
        Dim objMaster As New CblvCmpMaster   ' the completion whose helpers the document definitions take
        ' The first pass completes the actions. The two True passes reload the action files over
        ' the already completed XDS, and each pass must leave the cba's action unchanged.
        For Each blnReload As Boolean In {False, True, True}
            Dim objDefs As New CblvCmpDocumentDefs
            Assert.True(objDefs.CompleteActions(objXds, blnReload), objDefs.RpError.Description)
            ' The cba's action is found by the name calc, which the completion gives it from its
            ' file-name.
            Dim objDef As MSXML2.IXMLDOMElement = objXds.DOM.selectSingleNode("//cba/action[@name='calc']")
            Assert.Equal("true", CStr(objDef.getAttribute("cba-owner")))
            Assert.Equal("", CStr(objDef.getAttribute("match")))
            ' The icon set on the cba's link survives every reload.
            Assert.Equal("calc.png", CStr(objDef.getAttribute("icon")))
        Next
    End Sub

    <Fact>
    Public Sub WizardCompletionStepCompletesTheAreasAndTheAnalysisCountsThem()
        ' The copied work folder sits beside the test application folder, named with a "-wf"
        ' suffix.
        Dim strWf As String = CopyOfWorkFolder(OpenTestApp() & "-wf")
        Directory.CreateDirectory(strWf & "/app/vers")
        ' A users-register document whose elements map to user fields. One key element has a
        ' foreign source. The note text has a 40000 maximum length and an initial value.
        File.WriteAllText(strWf & "/app/shop.xds", "<XDS><Group_Definitions><DocGroup name='shop'/></Group_Definitions><Final_Definitions><Definition_Group><DocumentDef><name>users</name><group>shop</group><users-register>true</users-register><content>" &
                          "<area name='login'><element name='userid' data='type:varchar' mapp-to-user='userid'/><element name='password' data='type:varchar' mapp-to-user='password'/><element name='role' data='type:number' mapp-to-user='role'/></area>" &
                          "<area name='person'><element name='displayname' data='type:varchar' mapp-to-user='displayname'/><element name='email' data='type:varchar' mapp-to-user='email'/><element name='lang' data='type:varchar' mapp-to-user='lang'/>" &
                          "<element name='mail_profile' data='type:key' source='foreign:x_mail_profile:/general/name' mapp-to-user='mail_profile'/><element name='note' data='type:text;max-length:40000' initial='abc'/></area></content></DocumentDef></Definition_Group></Final_Definitions></XDS>")
        ' The copied work folder becomes the global work folder before the system and language are
        ' loaded from it.
        RpTransfer.rpData.WorkFolder = strWf
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage())
        Assert.True(RpTransfer.rpSettings.NewClientApp(True))
        FirstVersionToComplete(strWf & "\app", strWf & "\app\app.xcf", strWf & "\app\shop.xds")
        Dim objMaster As New CblvCmpMaster
        objMaster.CompleteXDS()
        Assert.True(objMaster.RpError.Number = 0, objMaster.RpError.Description)
        ' Creation status "1" follows a completion step that succeeded.
        Assert.Equal("1", RpTransfer.rpSettings.ConfigVer.CreationStatus)
        ' the complete XDS: both areas and the x_common area the completion inserts, completed as own areas
        Dim objXds As New CdatXDS
        Assert.True(objXds.Load("complete"))
        ' Each of the three areas must also get a short name and an icon, and must have "none" as
        ' its source way.
        Assert.Equal(3, objXds.DOM.selectNodes("//DocumentDef[name='users']/content/area[@source='own::' and @xsource-way='none' and @short and @icon]").length)
        ' a text longer than a 16-bit length keeps its initial value
        Assert.Equal("abc", objXds.DOM.selectSingleNode("//DocumentDef[name='users']/content/area/element[@name='note']/@initial").text)
        ' the analysis window's counts for the version: the three areas and x_common's addition area
        Assert.Contains(RpTransfer.rpLang("CblvCmpAnalyse", 1, 1, 2) & RpTransfer.rpLang("CblvCmpAnalyse", 1, 2, 1) & "4" & RpTransfer.rpLang("CblvCmpAnalyse", 1, 2, 2) & "4" & vbCrLf, New CblvCmpAnalyse().CountCompleteSegments(False, "users"))
        ' a complete XDS that can't be saved (a folder stands in its place) fails the step, and the status stays "0"
        File.Delete(objXds.Folder & "/xds.xml")
        ' A directory at the file's path makes the save of the complete XDS fail.
        Directory.CreateDirectory(objXds.Folder & "/xds.xml")
        objMaster = New CblvCmpMaster
        objMaster.CompleteXDS()
        ' Error 6 is returned, and the creation status read afterwards is "0" instead of the "1"
        ' from the successful run.
        Assert.Equal(6, objMaster.RpError.Number)
        Assert.Equal("0", RpTransfer.rpSettings.ConfigVer.CreationStatus)
    End Sub

End Class
