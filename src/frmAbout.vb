' Shows an about dialog whose labels are filled on load from RpTransfer.rpLang text and
' RpTransfer.rpData fields, and whose close button closes the form.
Option Strict Off
Option Explicit On
Friend Class frmAbout
    Inherits System.Windows.Forms.Form
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		
		Me.Close()
	End Sub
	
	Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.lblVersion.Text = RpTransfer.rpLang("frmAbout", 51, 1, 1, False, "", False) ' systém alvaro replicator
		Me.cmdClose.Text = RpTransfer.rpLang("frmAbout", 51, 2, 1, False, "", False) ' Zavřít
		' Replaces the version label text set above, so the label ends up as the first rpLang
		' piece, the caption, the second piece, then the version.
		Me.lblVersion.Text = RpTransfer.rpLang("frmAbout", 1, 1, 1, False, "", False) & RpTransfer.rpData.Caption & RpTransfer.rpLang("frmAbout", 1, 1, 2, False, "", False) & RpTransfer.rpData.Version
		Me.lblCrYear.Text = "© " & RpTransfer.rpData.VersionYear
        Me.lblCaption.Text = RpTransfer.rpData.CaptionOfWholeSystem
    End Sub
End Class
