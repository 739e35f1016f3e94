''' <summary>
''' Lays out the "picture" page of the shared wizard: a preface label, an image box and an
''' end-notice label, positioned by PanelIndexW10 in the same way as CfrmInfo. The properties read
''' and write those wizard controls directly, and ImageFile loads a picture from disk into the image
''' box. ClearTexts and ImageFile both dispose of the image they replace. This page handles no
''' control events: DriverOn and Destroy are empty.
''' </summary>
Friend Class CfrmPicture
    Implements _CfrmCLASS
    '
    Private Sub ClearTexts()
        '

        With RpTransfer.rpFrmLdr.Wizard
            '
            .Label1.Text = ""
            .Label2.Text = ""
            ' The old image is detached from the box before it is disposed, so the control never
            ' holds a disposed image.
            Dim oldImage As System.Drawing.Image = .Image2.Image
            .Image2.Image = Nothing
            If oldImage IsNot Nothing Then oldImage.Dispose()
            '
        End With
        '
    End Sub
    '
    Public Overloads Sub Create() Implements _CfrmCLASS.Create
        '
        RpTransfer.rpFrmLdr.Wizard.ClearUpControls()
        '

        ClearTexts()
        '
        RpTransfer.rpFrmLdr.Wizard.TypeOfForm = "picture"

        With RpTransfer.rpFrmLdr.Wizard.Label1
            '
            .Top = CInt(45 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(198 * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(73 * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(460 * RpTransfer.rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
            '
        End With
        With RpTransfer.rpFrmLdr.Wizard.Image2
            ' Only the image box's position is set here; its size and stretch mode come from the
            ' ImageFile setter.
            .Top = CInt(120 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(198 * RpTransfer.rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With


        '


        With RpTransfer.rpFrmLdr.Wizard.Label2
            .Top = CInt(283 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(198 * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(53 * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(460 * RpTransfer.rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With
        '
        System.Windows.Forms.Application.DoEvents()
    End Sub
    '
    Private Sub Destroy() Implements _CfrmCLASS.Destroy
        '
    End Sub
    '
    Private Sub DriverOn(ByVal strCommandName As String, ByVal strEventName As String) Implements _CfrmCLASS.DriverOn
        '
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Initialize_Renamed()
        ' Blanks both labels and releases any image as soon as the object is built.
        ClearTexts()
    End Sub
    '
    Public Property Preface() As String
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.Label1.Text
        End Get
        '
        Set(ByVal Value As String)
            '
            RpTransfer.rpFrmLdr.Wizard.Label1.Text = Value
        End Set
    End Property
    '
    Public Property EndNotice() As String
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.Label2.Text
        End Get
        '
        Set(ByVal Value As String)
            '
            RpTransfer.rpFrmLdr.Wizard.Label2.Text = Value
        End Set
    End Property
    '
    Public Property ImageFile() As String
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.Image2.ImageLocation
        End Get
        '
        Set(ByVal Value As String)
            '
            Dim oldImage As System.Drawing.Image = RpTransfer.rpFrmLdr.Wizard.Image2.Image
            ' Image.FromFile keeps the file open for the image's lifetime; if loading throws, the
            ' old image stays in place and is not disposed.
            RpTransfer.rpFrmLdr.Wizard.Image2.Image = System.Drawing.Image.FromFile(Value)
            If oldImage IsNot Nothing Then oldImage.Dispose()
            ' The size is a fixed 307 by 155 pixels, not scaled by PanelIndexW10 as the positions
            ' are; StretchImage then fits any picture into that box.
            RpTransfer.rpFrmLdr.Wizard.Image2.Height = 155
            RpTransfer.rpFrmLdr.Wizard.Image2.Width = 307
            RpTransfer.rpFrmLdr.Wizard.Image2.SizeMode = Windows.Forms.PictureBoxSizeMode.StretchImage
        End Set
    End Property
End Class
