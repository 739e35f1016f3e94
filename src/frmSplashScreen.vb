''' <summary>
''' The program's splash window. PanelIndexW10 tells how much the display enlarges the design:
''' frmMain.Load copies it into rpData, and the wizard pages multiply their positions by it.
''' </summary>
Friend Class frmSplashScreen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Design width of pctSplash at 100 %.
    ''' </summary>
    Private Const W10WIDTH As Long = 400

    ''' <summary>
    ''' The width pctSplash got from the form's scaling against its design width, e.g. 500 pixels
    ''' give 1.25. Read on each call, so an instance never shown answers as well.
    ''' </summary>
    Public ReadOnly Property PanelIndexW10() As Double
        Get
            Return pctSplash.Size.Width / W10WIDTH
        End Get
    End Property

    Private Sub frmSplashScreen_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        lblCaption.Text = My.Application.Info.Title
        lblVersion.Text = My.Application.Info.Version.ToString()
    End Sub
End Class
