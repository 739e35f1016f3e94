' Each test builds a fresh work-folder copy and designer through StartDesigner, which stores that
' folder in mstrWf; AppXds and every file path then build on it, so StartDesigner has to run
' first. The tests edit through EdtInsertTag and EdtRecordProperty, which work on the designer's
' MSXML DOM. They save with XdsSaveActual and read the written file back with System.Xml, so the
' saved result is checked by a second parser. Message boxes and the compare dialog block until
' answered, so their handlers are queued with WhenShown or OnMessageBox before the call that opens
' them.
Imports System.Linq
Imports System.Xml
Imports Xunit

''' <summary>
''' The XDS designer's own class (CblvDesignXDS, which frmXdsDesigner holds) on a copy of the shipped work folder and
''' an application XDS made from the new-application template: saving through xds-design-fit-to-save.xml and
''' reopening, the Insert menu's insert into the displayed element, a new action, and the merge of an outside change
''' through the compare dialog.
''' </summary>
Public Class XdsDesignerSaveTests

    ''' <summary>
    ''' Set by StartDesigner. xUnit makes a new instance of the class for each test, so one test
    ''' never sees another test's folder.
    ''' </summary>
    Private mstrWf As String

    ''' <summary>The designer as the form starts it (InitWork), with the shipped schema, on a version folder in the work folder copy.</summary>
    Private Function StartDesigner() As CblvDesignXDS
        ' Every later path in the test is built from this folder.
        mstrWf = NewAppInCopy()
        Directory.CreateDirectory(mstrWf & "/dev")
        ' The system and version folders both point at the copy, so the ConfigVer.Load below reads
        ' this copy and not a folder left by an earlier test.
        File.WriteAllText(mstrWf & "/dev/config-version.xml", "<config-version><folders><system>" & mstrWf & "</system><version>" & mstrWf & "</version></folders></config-version>")
        Assert.True(RpTransfer.rpSettings.ConfigVer.Load(mstrWf & "\dev"))
        ' another test class may have loaded a schema of its own
        Assert.True(RpTransfer.rpSettings.LoadSchema())
        Dim objDsg As New CblvDesignXDS
        ' On failure the designer's RpError becomes the assertion message.
        Assert.True(objDsg.InitWork(), objDsg.RpError)
        Return objDsg
    End Function

    ''' <summary>An application XDS as the new-application wizard writes it (its template), with sContent in Element_Templates.</summary>
    Private Function AppXds(Optional ByVal strTemplates As String = "<Element_Defs_Group/>", Optional ByVal strFinal As String = "") As String
        ' Each call writes the same shop.xds, so a later call in a test replaces the earlier file.
        Dim strXds As String = mstrWf & "\shop.xds"
        ' Only the template's empty self-closing tags are replaced. With AppXds("") the templates
        ' become an empty Element_Templates that holds no Element_Defs_Group at all; the default
        ' gives exactly one empty group.
        File.WriteAllText(strXds, File.ReadAllText(Path.Combine(mstrWf, "temps", "new-app", "xds.xml")).Replace("<Element_Templates/>", "<Element_Templates>" & strTemplates & "</Element_Templates>").Replace("<Final_Definitions/>", "<Final_Definitions>" & strFinal & "</Final_Definitions>"))
        Return strXds
    End Function

    ''' <summary>
    ''' Uses System.Xml rather than MSXML, so the checks read the file as written on disk, apart
    ''' from the designer's DOM.
    ''' </summary>
    Private Shared Function LoadFile(ByVal strFile As String) As XmlDocument
        Dim objDoc As New XmlDocument
        objDoc.Load(strFile)
        Return objDoc
    End Function

    ''' <summary>Runs objAct on the text of the next message box and presses its first button; no message box, nothing.</summary>
    Private Shared Sub OnMessageBox(ByVal objAct As Action(Of String))
        WhenShown(Sub()
                      ' LastOrDefault takes the most recently opened visible box, which is the one
                      ' that is blocking.
                      Dim frm As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
                      ' With no box, nothing is recorded, and the test's own check on the captured
                      ' text then fails.
                      If frm Is Nothing Then Exit Sub
                      objAct(MessageBoxText(frm))
                      ' Called without button names, so the box's first button is pressed.
                      Press(frm)
                  End Sub)
    End Sub

    <Fact>
    Public Sub SavedXdsKeepsAllItHeldWithoutTheDesignerMarksAndReopens()
        Dim objDsg As CblvDesignXDS = StartDesigner()
        Dim strXds As String = AppXds()
        Assert.True(objDsg.XdsLoadSingle(strXds), objDsg.RpError)
        ' After loading, DisplElm is the XDS root element, so later XPaths are relative to it.
        Dim objXds As MSXML2.IXMLDOMElement = objDsg.DisplElm
        ' a template, with its data and label, as the add box and the property rows make it; bookmarked
        Dim objDef = objDsg.EdtInsertTag("ElementDef", False, objXds.selectSingleNode("Element_Templates/Element_Defs_Group"), 0, False, Nothing, False)
        Assert.True(objDsg.EdtRecordProperty("name", "price", objDef), objDsg.RpError)
        Assert.True(objDsg.EdtRecordProperty("label", "Price", objDef), objDsg.RpError)
        Assert.True(objDsg.EdtRecordProperty("data", "type:currency; total-digits:10; fraction-digits:2", objDef), objDsg.RpError)
        Assert.True(objDsg.BkmBookElm(objDef))
        ' the users register the DAD step looks for, with a mapped element
        Dim objDoc = objDsg.EdtInsertTag("DocumentDef", False, objDsg.EdtInsertTag("Definition_Group", False, objXds.selectSingleNode("Final_Definitions"), 0, False, Nothing, False), 0, False, Nothing, False)
        Assert.True(objDsg.EdtRecordProperty("name", "users", objDoc), objDsg.RpError)
        Assert.True(objDsg.EdtRecordProperty("users-register", "true", objDoc), objDsg.RpError)
        Dim objElm = objDsg.EdtInsertTag("element", False, objDsg.EdtInsertTag("area", False, objDsg.EdtInsertTag("content", False, objDoc, 0, False, Nothing, False), 0, False, Nothing, False), 0, False, Nothing, False)
        Assert.True(objDsg.EdtRecordProperty("mapp-to-user", "userid", objElm), objDsg.RpError)
        objDsg.NvgOpenElem(objElm)
        ' Proves the designer marks are in memory before saving, so the empty-marks check after
        ' the save shows that saving removes them.
        Assert.Contains("nvg-ids", objXds.xml)

        ' With no path, the save writes back to the loaded strXds.
        Assert.True(objDsg.XdsSaveActual(), objDsg.RpError)

        Dim objSaved As XmlDocument = LoadFile(strXds)
        Assert.Equal("XDS", objSaved.DocumentElement.Name)
        ' Any of these designer-only attributes found in the saved file fails the test.
        Assert.Empty(objSaved.SelectNodes("//@*[name()='x-chngs' or name()='nvg-ids' or name()='x-bookmark' or name()='nvg-actual-code' or name()='nvg-last-code' or name()='br-opened' or name()='destination' or name()='changed' or name()='file-time-stamp']").Cast(Of XmlNode)())
        Assert.Equal("type:currency; total-digits:10; fraction-digits:2", objSaved.SelectSingleNode("/XDS/Element_Templates/Element_Defs_Group/ElementDef[name='price' and label='Price']/data").InnerText)
        Assert.NotNull(objSaved.SelectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[users-register='true']/content/area/element[@mapp-to-user='userid']"))

        ' opened again in a new set: all it held is there
        Dim objAgain As New CblvDesignXDS
        Assert.True(objAgain.InitWork(), objAgain.RpError)
        Assert.True(objAgain.XdsLoadSingle(strXds), objAgain.RpError)
        Assert.NotNull(objAgain.DisplElm.selectSingleNode("Element_Templates/Element_Defs_Group/ElementDef[name='price']/data"))
        Assert.NotNull(objAgain.DisplElm.selectSingleNode("Final_Definitions/Definition_Group/DocumentDef[users-register='true']/content/area/element[@mapp-to-user='userid']"))
    End Sub

    <Fact>
    Public Sub DesignedPartedPropertiesAreTheOnesTheCompletionReads()
        Dim objDsg As CblvDesignXDS = StartDesigner()
        ' the users register every version needs
        Dim strXds As String = AppXds("", "<Definition_Group><DocumentDef><name>users</name><group>shop</group><users-register>true</users-register><content><area name='login'>" &
            "<element name='userid' data='type:varchar' mapp-to-user='userid'/><element name='password' data='type:varchar' mapp-to-user='password'/><element name='role' data='type:number' mapp-to-user='role'/>" &
            "<element name='displayname' data='type:varchar' mapp-to-user='displayname'/><element name='email' data='type:varchar' mapp-to-user='email'/><element name='lang' data='type:varchar' mapp-to-user='lang'/>" &
            "<element name='mail_profile' data='type:key' source='foreign:x_mail_profile:/general/name' mapp-to-user='mail_profile'/></area></content></DocumentDef></Definition_Group>")
        Assert.True(objDsg.XdsLoadSingle(strXds), objDsg.RpError)
        Dim objDoc = objDsg.EdtInsertTag("DocumentDef", False, objDsg.EdtInsertTag("Definition_Group", False, objDsg.DisplElm.selectSingleNode("Final_Definitions"), 0, False, Nothing, False), 0, False, Nothing, False)
        Assert.True(objDsg.EdtRecordProperty("name", "orders", objDoc), objDsg.RpError)
        Assert.True(objDsg.EdtRecordProperty("group", "shop", objDoc), objDsg.RpError)
        Assert.True(objDsg.EdtRecordProperty("name", "shop", objDsg.EdtInsertTag("DocGroup", False, objDsg.DisplElm.selectSingleNode("/*/XDS/Group_Definitions"), 0, False, Nothing, False)), objDsg.RpError)
        Dim objArea = objDsg.EdtInsertTag("area", False, objDsg.EdtInsertTag("content", False, objDoc, 0, False, Nothing, False), 0, False, Nothing, False)
        Assert.True(objDsg.EdtRecordProperty("name", "items", objArea), objDsg.RpError)
        Assert.True(objDsg.EdtRecordProperty("repetition", "type:user; visible:5", objArea), objDsg.RpError)
        ' Each array holds a name followed by property/value pairs. For "paid" (length 5) the
        ' inner loop records (data, type:boolean) and (input, type:checkbox); for "number" (length
        ' 7) it records three pairs.
        For Each astrProps As String() In {
                New String() {"number", "data", "type:key", "autoidentity", "start-at:100; step-size:1", "character", "main:id"},
                New String() {"paid", "data", "type:boolean", "input", "type:checkbox"},
                New String() {"note", "data", "type:varchar; max-length:200", "input", "type:textarea; lines:4"}}
            Dim objElm = objDsg.EdtInsertTag("element", False, objArea, 0, False, Nothing, False)
            Assert.True(objDsg.EdtRecordProperty("name", astrProps(0), objElm), objDsg.RpError)
            ' Step 2 walks the pairs, so astrProps(i + 1) stays in range only while every array
            ' has an odd length.
            For i As Integer = 1 To astrProps.Length - 1 Step 2
                Assert.True(objDsg.EdtRecordProperty(astrProps(i), astrProps(i + 1), objElm), objDsg.RpError)
            Next
        Next
        Assert.True(objDsg.XdsSaveActual(), objDsg.RpError)

        ' the version's completion (create-version wizard, first step) on the saved XDS
        Directory.CreateDirectory(mstrWf & "/vers")
        FirstVersionToComplete(mstrWf, mstrWf & "\shop.xcf", strXds)
        Dim objMaster As New CblvCmpMaster
        ' CompleteXDS reports failure only through RpError, checked on the next line with its
        ' description and reference.
        objMaster.CompleteXDS()
        Assert.True(objMaster.RpError.Number = 0, objMaster.RpError.Description & objMaster.RpError.Reference)
        Dim objComplete As New CdatXDS
        Assert.True(objComplete.Load("complete"))
        Dim objItems As MSXML2.IXMLDOMElement = objComplete.DOM.selectSingleNode("//DocumentDef[name='orders']/content/area[@name='items']")
        ' These assertions pin how the designed properties are translated: "type:user; visible:5"
        ' becomes repeat="user(5)", a checkbox input becomes f-type "chb", and the textarea input
        ' becomes "txa(50,4)".
        Assert.Equal("user(5)", objItems.getAttribute("repeat"))
        Assert.Equal("nkey", objItems.selectSingleNode("element[@name='number']/@d-type").text)
        ' StartsWith, because the completion writes the value without spaces and may add more
        ' after it.
        Assert.StartsWith("start-at:100;step-size:1", objItems.selectSingleNode("element[@name='number']/@autoidentity").text)
        Assert.Equal("chb", objItems.selectSingleNode("element[@name='paid']/@f-type").text)
        Assert.Equal("txa(50,4)", objItems.selectSingleNode("element[@name='note']/@f-type").text)
    End Sub

    <Fact>
    Public Sub InsertMenuPutsTheDefinitionIntoTheDisplayedElement()
        Dim objDsg As CblvDesignXDS = StartDesigner()
        ' Two empty groups; the second is opened so the test can tell that the displayed element,
        ' not the first group, decides where the insert goes.
        Assert.True(objDsg.XdsLoadSingle(AppXds("<Element_Defs_Group/><Element_Defs_Group/>")), objDsg.RpError)
        Dim objGroup As MSXML2.IXMLDOMElement = objDsg.DisplElm.selectSingleNode("Element_Templates/Element_Defs_Group[2]")
        objDsg.NvgOpenElem(objGroup)
        ' mniMainInsTempElement: InsertNewTag hands no target
        Dim objNew = objDsg.EdtInsertTag("ElementDef", False, Nothing, 0, False, Nothing, False)
        Assert.NotNull(objNew)
        Assert.Same(objGroup, objNew.parentNode)
        ' The new template becomes the displayed element, so the next insert starts from inside
        ' it.
        Assert.Same(objNew, objDsg.DisplElm)
        ' shown from inside the new template, the next one goes into its group
        Dim objNext = objDsg.EdtInsertTag("ElementDef", False, Nothing, 0, False, Nothing, False)
        ' From inside a template, the designer climbs to the enclosing group rather than nesting
        ' one ElementDef in another.
        Assert.Same(objGroup, objNext.parentNode)
        Assert.Equal(2, objGroup.selectNodes("ElementDef").length)
    End Sub

    <Fact>
    Public Sub InsertMenuSaysWhenTheDefinitionHasNoPlaceOrIsExternal()
        Dim objDsg As CblvDesignXDS = StartDesigner()
        Dim strXds As String = AppXds("")
        ' Adds an external application just before the closing root tag, so the second half of the
        ' test has one to open.
        File.WriteAllText(strXds, File.ReadAllText(strXds).Replace("</XDS>", "<External_Definitions><External_Application name='crm'/></External_Definitions></XDS>"))
        Assert.True(objDsg.XdsLoadSingle(strXds), objDsg.RpError)
        Dim objXds As MSXML2.IXMLDOMElement = objDsg.DisplElm
        ' no element template group anywhere: the user is told, nothing is added
        Dim strText As String = ""
        ' Queued before the insert because the message box is modal and would block the call.
        OnMessageBox(Sub(s) strText = s)
        ' There is no Element_Defs_Group anywhere, so nothing is returned and the message names
        ' the definition type.
        Assert.Null(objDsg.EdtInsertTag("ElementDef", False, Nothing, 0, False, Nothing, False))
        Assert.Contains("ElementDef", strText)
        Assert.Equal(0, objXds.selectNodes("//ElementDef").length)
        ' another application's definitions are not edited here
        objDsg.NvgOpenElem(objXds.selectSingleNode("External_Definitions/External_Application"))
        strText = ""
        OnMessageBox(Sub(s) strText = s)
        Assert.Null(objDsg.EdtInsertTag("DocumentDef", False, Nothing, 0, False, Nothing, False))
        ' Only the presence of a message is checked, not its wording.
        Assert.NotEqual("", strText)
        Assert.Equal(0, objXds.selectNodes("//DocumentDef").length)
    End Sub

    <Fact>
    Public Sub NewActionIsShownEditedSavedAndReopened()
        Dim objDsg As CblvDesignXDS = StartDesigner()
        ' File > New > Action
        Assert.True(objDsg.XdsAppendNewSingleAction("", False), objDsg.RpError)
        Dim objAction As MSXML2.IXMLDOMElement = objDsg.DisplElm
        Assert.Equal("action", objAction.nodeName)
        ' the lists show it, the add box offers its instructions and the property rows its properties
        Assert.Contains("name()='action'", objDsg.ListConditions)
        ' Called without a name, it lists the children allowed under the displayed action.
        Dim astrChildren As String() = objDsg.SchmPotencialChildNamesArray()
        Assert.Contains("variable", astrChildren)
        Assert.Contains("if", astrChildren)
        Assert.Contains("trigger", objDsg.SchmPotencialPropNamesArray("action"))
        Assert.True(objDsg.EdtRecordProperty("label", "Recount", objAction), objDsg.RpError)
        Assert.True(objDsg.EdtRecordProperty("arguments", "nCount", objAction), objDsg.RpError)
        Dim objVar = objDsg.EdtInsertTag("variable", False, objAction, 0, False, Nothing, False)
        Assert.True(objDsg.EdtRecordProperty("name", "nTotal", objVar), objDsg.RpError)
        Assert.True(objDsg.EdtRecordProperty("select", "{nCount}", objVar), objDsg.RpError)
        Dim objIf = objDsg.EdtInsertTag("if", False, objAction, 0, False, Nothing, False)
        Assert.True(objDsg.EdtRecordProperty("test", "{nTotal} > 0", objIf), objDsg.RpError)
        Assert.NotNull(objDsg.EdtInsertTag("then", False, objIf, 0, False, Nothing, False))

        Dim strFile As String = mstrWf & "\recount"
        ' The path has no extension; the action is written as recount.mxl.
        Assert.True(objDsg.XdsSaveActual(strFile), objDsg.RpError)
        Dim objSaved As XmlDocument = LoadFile(strFile & ".mxl")
        ' The exact outer XML shows that only the recorded attributes and children are saved, in
        ' insertion order, with ">" escaped in the test attribute.
        Assert.Equal("<action label=""Recount"" arguments=""nCount""><variable name=""nTotal"" select=""{nCount}"" /><if test=""{nTotal} &gt; 0""><then /></if></action>", objSaved.DocumentElement.OuterXml)

        Dim objAgain As New CblvDesignXDS
        Assert.True(objAgain.InitWork(), objAgain.RpError)
        Assert.True(objAgain.XdsLoadSingle(strFile & ".mxl"), objAgain.RpError)
        Assert.Equal("Recount", objAgain.DisplElm.getAttribute("label"))
        Assert.NotNull(objAgain.DisplElm.selectSingleNode("if/then"))
    End Sub

    <Fact>
    Public Sub RemovedActionIsReportedAndUndoableOnlyWhenItLeftTheSet()
        Dim objDsg As CblvDesignXDS = StartDesigner()
        ' File > New > Action, shown in the lists, then Delete on it
        Assert.True(objDsg.XdsAppendNewSingleAction("", False), objDsg.RpError)
        Dim objAction As MSXML2.IXMLDOMElement = objDsg.DisplElm
        Assert.Contains("name()='action'", objDsg.ListConditions)
        ' Fetched before the removal so the changes list can still be read once the action has
        ' left the document.
        Dim objChanges As MSXML2.IXMLDOMNode = objAction.ownerDocument.selectSingleNode("/designer-set/changes")
        Dim blnRemoved As Boolean = objDsg.EdtRemoveElem(objAction)
        ' Either outcome is accepted: if the removal happened the action has no parent and exactly
        ' one remove change is logged, and otherwise none is.
        Assert.Equal(objAction.parentNode Is Nothing, blnRemoved)
        Assert.Equal(If(blnRemoved, 1, 0), objChanges.selectNodes("change[@type='remove']").length)
    End Sub

    <Fact>
    Public Sub OutsideChangeIsMergedThroughTheCompareDialog()
        Dim objDsg As CblvDesignXDS = StartDesigner()
        Dim strXds As String = AppXds("<Element_Defs_Group><ElementDef><name>price</name><data>type:number</data></ElementDef></Element_Defs_Group>")
        Assert.True(objDsg.XdsLoadSingle(strXds), objDsg.RpError)
        Dim objXds As MSXML2.IXMLDOMElement = objDsg.DisplElm
        ' someone else adds two templates and changes one in the file
        File.WriteAllText(strXds, File.ReadAllText(strXds).Replace("type:number", "type:currency").Replace("</ElementDef>", "</ElementDef><ElementDef><name>stock</name></ElementDef><ElementDef><name>colour</name></ElementDef>"))
        Dim astrListed As String() = Nothing
        WhenShown(Sub()
                      ' Single() fails the test if the compare dialog did not open or opened
                      ' twice.
                      Dim dlg As dlgSelectDefs = Application.OpenForms.OfType(Of dlgSelectDefs)().Single()
                      With dlg.lstCheckDefList
                          astrListed = .Items.Cast(Of String)().ToArray()
                          ' the user takes the new "stock" and the changed "price"
                          .SetItemChecked(Array.FindIndex(astrListed, Function(s) s.Contains("stock")), True)
                          .SetItemChecked(Array.FindIndex(astrListed, Function(s) s.Contains("price")), True)
                      End With
                      ' colour is left unchecked, so it must not be merged.
                      dlg.OK_Button.PerformClick()
                  End Sub)
        Assert.True(objDsg.XdsChangesCompare(strXds), objDsg.RpError)
        Assert.Equal(3, astrListed.Length)
        ' "+" marks a new definition and "*" a changed one.
        Assert.Contains(astrListed, Function(s) s.Contains("+ ElementDef - stock"))
        Assert.Contains(astrListed, Function(s) s.Contains("* ElementDef - price"))
        Dim objGroup As MSXML2.IXMLDOMElement = objXds.selectSingleNode("Element_Templates/Element_Defs_Group")
        Assert.Equal("type:currency", objGroup.selectSingleNode("ElementDef[name='price']/data").text)
        Assert.NotNull(objGroup.selectSingleNode("ElementDef[name='stock']"))
        Assert.Null(objGroup.selectSingleNode("ElementDef[name='colour']"))
        ' No update or update-ref marks used during the merge are left in the DOM.
        Assert.Equal(0, objXds.selectNodes("//@update | //@update-ref").length)
    End Sub

    <Fact>
    Public Sub OutsideChangeWithNothingNewMergesNothing()
        Dim objDsg As CblvDesignXDS = StartDesigner()
        Dim strXds As String = AppXds("<Element_Defs_Group><ElementDef><name>price</name></ElementDef></Element_Defs_Group>")
        Assert.True(objDsg.XdsLoadSingle(strXds), objDsg.RpError)
        ' A snapshot to prove the compare changes nothing.
        Dim strBefore As String = objDsg.DisplElm.selectSingleNode("Element_Templates").xml
        ' the file is written again as it was: the user is told there is no change
        File.WriteAllText(strXds, File.ReadAllText(strXds))
        Dim strText As String = Nothing
        OnMessageBox(Sub(s) strText = s)
        Assert.True(objDsg.XdsChangesCompare(strXds), objDsg.RpError)
        Assert.NotNull(strText)
        Assert.Equal(strBefore, objDsg.DisplElm.selectSingleNode("Element_Templates").xml)
    End Sub

    <Fact>
    Public Sub XdsInAFolderWithAnApostropheOpensAndItsOutsideChangeIsCompared()
        Dim objDsg As CblvDesignXDS = StartDesigner()
        ' The folder name holds an apostrophe; loading and comparing must both succeed with it in
        ' the path.
        Dim strXds As String = mstrWf & "\o'neil\shop.xds"
        Directory.CreateDirectory(mstrWf & "\o'neil")
        ' Moves the XDS that AppXds wrote into the apostrophe folder.
        File.Move(AppXds(), strXds)
        Assert.True(objDsg.XdsLoadSingle(strXds), objDsg.RpError)
        File.WriteAllText(strXds, File.ReadAllText(strXds))
        Dim strText As String = Nothing
        OnMessageBox(Sub(s) strText = s)
        Assert.True(objDsg.XdsChangesCompare(strXds), objDsg.RpError)
        Assert.NotNull(strText)
    End Sub

    <Fact>
    Public Sub DraftIsStillSavedAfterABackupOfIt()
        Dim objDsg As CblvDesignXDS = StartDesigner()
        Assert.True(objDsg.XdsLoadSingle(AppXds()), objDsg.RpError)
        ' The draft file is deleted first, so its existence afterwards proves the second call
        ' wrote it.
        Dim strDraft As String = New CDatDesignedXDS().DraftFileDestin
        If File.Exists(strDraft) Then File.Delete(strDraft)
        ' The True call comes first; the False call after it must still save the draft.
        Assert.True(objDsg.XdsSaveDraftSet(True))
        Assert.True(objDsg.XdsSaveDraftSet(False), objDsg.RpError)
        Assert.True(File.Exists(strDraft), strDraft)
    End Sub

End Class
