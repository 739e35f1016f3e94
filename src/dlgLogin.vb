''' <summary>
''' Asks for the user name and password of a server (CDatClient keeps one instance for its
''' session) or of an FTP host (CdatFtpGate, FtpInfoMark set). The values change only on OK.
''' </summary>
Public Class dlgLogin
    Private mstrLogName As String = ""
    Private mstrLogPassword As String = ""
    Private mstrSrvAdddress As String = ""
    Private mblnFtpInfoMark As Boolean = False
    Private mstrVarningLbl As String = ""

    Public Property LogName() As String
        Get
            LogName = mstrLogName
        End Get
        Set(ByVal value As String)
            mstrLogName = value
        End Set
    End Property

    Public Property LogPassword() As String
        Get
            LogPassword = mstrLogPassword
        End Get
        Set(ByVal value As String)
            mstrLogPassword = value
        End Set
    End Property

    Public Property SrvAdddress() As String
        Get
            SrvAdddress = mstrSrvAdddress
        End Get
        Set(ByVal value As String)
            mstrSrvAdddress = value
        End Set
    End Property

    ''' <summary>
    ''' Marks an FTP login: the FTP note shows and the host cannot be changed here.
    ''' </summary>
    Public Property FtpInfoMark() As Boolean
        Get
            FtpInfoMark = mblnFtpInfoMark
        End Get
        Set(ByVal value As Boolean)
            mblnFtpInfoMark = value
        End Set
    End Property

    Public Property VarningLbl() As String
        Get
            VarningLbl = mstrVarningLbl
        End Get
        Set(ByVal value As String)
            mstrVarningLbl = value
        End Set
    End Property

    Private Sub dlgLogin_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' The same instance is shown again for every login, so the boxes are filled at each showing.
        If Not Me.Visible Then Exit Sub
        txtSrvAddress.Text = mstrSrvAdddress
        txtSrvAddress.ReadOnly = mblnFtpInfoMark
        txtLogName.Text = mstrLogName
        txtLogPassword.Text = mstrLogPassword
        lblVarning.Text = mstrVarningLbl
        lblFtpInfo.Visible = mblnFtpInfoMark
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        mstrSrvAdddress = txtSrvAddress.Text
        mstrLogName = txtLogName.Text
        mstrLogPassword = txtLogPassword.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
