Public Class StartTests
    ''' <summary>The start: the shipped work folder loads as frmMain's start loads it, and the main window shows it.</summary>
    <Fact>
    Public Sub StartShowsShippedWorkFolderAndItsVersion()
        Dim strWork As String = ShippedWorkFolder()
        RpTransfer.rpSettings.AppSettings.Loaded = False   ' as at a start: no application open (other tests open one)
        RpTransfer.rpData.WorkFolder = strWork
        Assert.True(RpTransfer.rpSettings.LoadSystemAndLanguage(), RpTransfer.rpSettings.RpError.Description)
        Dim frm As New frmMain
        frm.RefreshView()
        Assert.Contains(strWork, frm.lblIntQuavarelFolder.Text)
        Assert.Contains("[fus: " & RpTransfer.rpSettings.FusReplicatorVersion & "]", frm.lblIntQuavarelFolder.Text)
        Assert.True(RpTransfer.rpSettings.FusReplicatorVersion > 0)
    End Sub
End Class
