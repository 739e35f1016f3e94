Imports System.Reflection
Imports Xunit

Public Class XdsDesignerDataTests
    ''' <summary>The designer's start (InitWork: schema, settings, new set) on the shipped work folder.</summary>
    <Fact>
    Public Sub DesignerStartsOnShippedFolder()
        RpTransfer.rpData.WorkFolder = ShippedWorkFolder()
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage(), RpTransfer.rpSettings.RpError.Description)
        Assert.True(RpTransfer.rpSettings.NewClientApp(True))
        Dim objDsg As New CblvDesignXDS
        Assert.True(objDsg.InitWork(), objDsg.RpError)
        ' a definition gets its property rows, and the layout reads its list sizes
        Assert.Contains("name", objDsg.SchmPotencialPropNamesArray("DocumentDef"))
        Assert.Equal("260", RpTransfer.rpU.GetChildAttrText(objDsg.SettsElm, "window/sizes", "lists-width"))
    End Sub

    ''' <summary>
    ''' The designer opened from the main window, an XDS opened from File > Open: the definitions pane's list and single
    ''' definition and the property help, as the designer gets them from xds-designer/'s stylesheets and help.
    ''' </summary>
    <Fact>
    Public Sub DefinitionPanesAndPropertyHelpShowTheOpenedXds()
        Dim strWf As String = NewAppInCopy()
        Directory.CreateDirectory(strWf & "/app/vers")
        File.WriteAllText(strWf & "/app/shop.xds", "<XDS><Group_Definitions/><Element_Templates><Element_Defs_Group><ElementDef><name>price</name></ElementDef></Element_Defs_Group></Element_Templates>" &
                          "<Final_Definitions><Definition_Group><DocumentDef><name>orders</name><label>Orders</label><lang code='de' label='Bestellungen'/><content><element name='a'/><text name='t'/><element name='b'/></content></DocumentDef></Definition_Group></Final_Definitions></XDS>")
        FirstVersionToComplete(strWf & "\app", strWf & "\app\app.xcf", strWf & "\app\shop.xds")
        Using objWindows As New WindowsSeen, frm As New frmMain
            Click(frm.cmdAppXdsDesigner)
            Dim frmDsg As frmXdsDesigner = Global.sellaVan.My.MyProject.Forms.frmXdsDesigner
            frmDsg.mnuMainFile.ShowDropDown()
            Assert.Equal("shop.xds", frmDsg.mniMainFileOpenXds00.Text)
            frmDsg.mniMainFileOpenXds00.PerformClick()
            Dim objDsg As CblvDesignXDS = CType(GetType(frmXdsDesigner).GetField("mobjDsg", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frmDsg), CblvDesignXDS)
            ' the HTML without the whitespace between its tags
            Dim Html As Func(Of String, String) = Function(s) Text.RegularExpressions.Regex.Replace(s, ">\s+<", "><")
            Assert.Matches("<table width=""400"">.*<td>ElementDef</td><td>price</td>.*<td>DocumentDef</td><td>orders</td>", Html(objDsg.NvgGetDefListHtml(400)))
            ' the lang caption opened and edited as the children list's double-click and its value box do
            Assert.True(objDsg.NvgOpenElem(objDsg.NvgGetElemByRef("//DocumentDef[name='orders']/lang")) And objDsg.EdtRecordProperty("label", "Auftraege"))
            Dim strDef As String = Html(objDsg.NvgGetDefHtml(RpTransfer.rpU.GetNodeIndexRef(objDsg.NvgGetElemByRef("//DocumentDef[name='orders']")), 300))
            Assert.Matches("<table width=""300"">.*<td>name</td><td>orders</td>.*<td>label</td><td>Orders</td>", strDef)
            Assert.Contains("<td>lang</td><td>code=de label=Auftraege</td>", strDef)
            Assert.DoesNotContain("price", strDef)
            Assert.Equal("<h4>Data (data)</h4><p>type length max-length min-length total-digits fraction-digits nullable currency min-inclusive max-inclusive min-exclusive max-exclusive pattern</p>", Html(objDsg.HlpGetPropHelpHtml("data")).Trim())
            ' Shift+Alt+Down moves a segment below the next one, of another kind; Undo puts it back first
            Dim objContent As MSXML2.IXMLDOMElement = objDsg.NvgGetElemByRef("//DocumentDef/content")
            Dim Names As Func(Of String) = Function() objContent.selectSingleNode("*[1]/@name").text & objContent.selectSingleNode("*[2]/@name").text & objContent.selectSingleNode("*[3]/@name").text
            Assert.True(objDsg.NvgOpenElem(objContent.firstChild))
            GetType(frmXdsDesigner).GetMethod("RefreshElmView", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmDsg, {True, True, False})
            GetType(frmXdsDesigner).GetMethod("KeyUpServer", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmDsg, {CShort(Keys.Down), CShort(5), CShort(1)})
            Assert.Equal("tab", Names())
            frmDsg.tsbMainUndo.PerformClick()
            Assert.Equal("atb", Names())
        End Using
    End Sub
End Class
