Imports System.Linq
Imports Xunit

Public Class XdsDesignerFormTests

    <Fact>
    Public Sub DesignerFormHasItsListsPropertyRowsAndMenus()
        ' Built as the program's default instance is, but not disposed here: closing runs the
        ' draft save, which needs a started designer.
        Dim frm As New frmXdsDesigner()
        ' the panels the layout code moves sit on the form itself
        For Each pnl As Control In {frm.pctProperts, frm.pctSiblings, frm.pctChildren, frm.pctChanged, frm.pctFound, frm.pctBookmarks, frm.pctBottomInfo, frm.pctDefinitions, frm.pctMainMenu}
            Assert.Same(frm, pnl.Parent)
        Next
        ' each definition list lies in its own panel and offers its context menu
        Assert.Same(frm.pctSiblings, frm.lstSblList.Parent)
        Assert.Same(frm.pctChildren, frm.lstChdList.Parent)
        Assert.Same(frm.pctBookmarks, frm.lstBkmList.Parent)
        Assert.Same(frm.cmnSegments, frm.lstSblList.ContextMenuStrip)
        Assert.Same(frm.cmnBookmarks, frm.lstBkmList.ContextMenuStrip)
        ' all 18 property rows are in the properties panel
        For i As Integer = 0 To 17
            Assert.Same(frm.pctProperts, frm.TxtPropName(i).Parent)
            Assert.Same(frm.pctProperts, frm.TxtPropValue(i).Parent)
        Next
        Assert.Same(frm.pctFndTools, frm.txtFndValue.Parent)
        Assert.Same(frm.webDefinitions, frm.pctDefinitions.Controls(0))
        ' the menus hold their items
        Assert.Same(frm.mnuMain, frm.mnuMainFile.Owner)
        Assert.Contains(frm.mniMainFileOpenXds07, frm.mniMainFileOpen.DropDownItems.Cast(Of ToolStripItem)())
        Assert.Contains(frm.tsbMainOpen, frm.tstMainTools.Items.Cast(Of ToolStripItem)())
        Assert.Contains(frm.cmiSegmentsMoveToLabel, frm.cmiSegmentsMoveTo.DropDownItems.Cast(Of ToolStripItem)())
    End Sub

End Class
