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
End Class
