' Hosts an intranet web page in a WebBrowser control and switches the form between a logo screen,
' the loaded page and a goodbye screen based on the page title. The server address comes from
' shared settings, from the first entry of a history file in roaming application data, or from a
' prompt. WebRefreshStart builds and navigates the URL, the title-changed handler decides which
' controls show, and the resize handler places controls using scale factors worked out from the
' logo picture's size. Zoom goes through the browser's ActiveX object and is stored in
' My.Settings. Option Compare Text makes the string = and <> tests below ignore case.
Option Compare Text

Public Class frmIntranet
    ''' <summary>
    ''' Shows the settings and other-server buttons, and decides whether closing the form really
    ''' closes it or only hides it.
    ''' </summary>
    Private mblnSingleMode As Boolean = False
    Private mstrLocation As String = ""
    ''' <summary>
    ''' Cached query string; once built by WebRefreshStart it is reused on every later refresh.
    ''' </summary>
    Private mstrGetPart As String = ""
    Private mstrCaption As String = "alvaro intranet"

    ''' <summary>
    ''' When set, the title handler shows the goodbye screen whatever the title says.
    ''' </summary>
    Private mblnTermination As Boolean = False
    Private mstrVersion As String = "05.30.10b"
    ''' <summary>
    ''' Command IDs passed to ExecWB on the browser's ActiveX object in PerformZoom.
    ''' </summary>
    Public Enum Exec
        OLECMDID_OPTICAL_ZOOM = 63
    End Enum

    Private Enum execOpt
        OLECMDEXECOPT_DODEFAULT = 0
        OLECMDEXECOPT_PROMPTUSER = 1
        OLECMDEXECOPT_DONTPROMPTUSER = 2
        OLECMDEXECOPT_SHOWHELP = 3
    End Enum

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveDrafts()
        ' Page drafts are saved first, while the document is still loaded. Outside single mode the
        ' close is cancelled and the form is only hidden, so the instance and its browser survive.
        e.Cancel = Not mblnSingleMode
        CloseIntranet()

    End Sub

    Friend Sub SaveDrafts()
        RunScript("InvokeSaveDrafts")
    End Sub


    Private mlngForceCnt As Long = 0
    Private Sub cmdForceNo_Click(sender As Object, e As EventArgs) Handles cmdForceNo.Click
        pnlForceEnd.Visible = False
        ' Besides hiding the panel, this moves the counter to -10.
        mlngForceCnt = -10
    End Sub

    Private Sub WaitFor(seconds As Decimal)
        ' The loop runs seconds*100+1 times at 10 ms each; for example, 1.5 seconds gives 0 To
        ' 150, about 1.51 s, with messages pumped between sleeps so the UI stays responsive.
        Dim intMilliSeconds As Integer = CInt(CDbl(seconds) * 100)
        For i = 0 To intMilliSeconds
            System.Threading.Thread.Sleep(10)
            Application.DoEvents()
        Next
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        cmdSettings.Visible = mblnSingleMode
        cmdOtherSrv.Visible = mblnSingleMode

        Try
            ' Runs the Internet Options ClearMyTracksByProcess entry hidden. If the launch fails,
            ' the error is swallowed so loading carries on.
            Shell("RunDll32.exe InetCpl.cpl, ClearMyTracksByProcess 8", AppWinStyle.Hide)
        Catch ex As Exception

        End Try

        WebRefreshStart()
    End Sub

    Private Sub webIntranet_DocumentTitleChanged(sender As Object, e As EventArgs) Handles webIntranet.DocumentTitleChanged
        Dim strTitle As String = webIntranet.DocumentTitle
        ' Titles shorter than 8 characters, and any title during termination, are left as they are
        ' with no error. Longer titles must start with the expected prefix, or they are blanked
        ' and the error label is shown.
        If Len(strTitle) < 8 Or mblnTermination Then
            lblError.Visible = False
        Else
            If strTitle.Substring(0, 8) = "alvaro" Or strTitle.Substring(0, 5) = "(quavarel)" Then
                lblError.Visible = False
            Else
                strTitle = ""
                lblError.Visible = True
            End If
        End If

        Me.Text = strTitle

        If mblnTermination Then
            cmdLoginRefresh.Visible = False
            cmdSettings.Visible = False
            cmdOtherSrv.Visible = False
            lblCaption.Visible = False
            lblGoodBye.Visible = True
            lblAdress.Visible = False
        Else
            If Mid(strTitle, 1, 6) <> "(quavarel) " Then
                'Normální web se vždy zobrazuje
                cmdLoginRefresh.Visible = True
                cmdSettings.Visible = mblnSingleMode
                cmdOtherSrv.Visible = mblnSingleMode
                lblGoodBye.Visible = False
                lblCaption.Visible = True
                lblAdress.Visible = True
            Else
                cmdLoginRefresh.Visible = False
                cmdSettings.Visible = False
                cmdOtherSrv.Visible = False
                lblGoodBye.Visible = False
                lblCaption.Visible = False
                lblAdress.Visible = False
                PerformZoom(InitialZoom)
            End If
        End If

        ' A blank title, including one blanked above, puts the form back to the logo screen and
        ' hides the browser.
        If strTitle = "" Then
            'původní stav s logem
            webIntranet.Visible = False
            lblQuavarel.Visible = True
            lblVersion.Visible = True
            pctDna.Visible = True
            cmdZoomIn.Visible = False
            cmdZoomOut.Visible = False
        Else
            'Nový Web
            webIntranet.Visible = True
            lblVersion.Visible = False
            lblGoodBye.Visible = False
            lblQuavarel.Visible = False
            pctDna.Visible = False
            cmdZoomIn.Visible = True
            cmdZoomOut.Visible = True
        End If
        ' Termination overrides both branches above and leaves only the logo picture visible.
        If mblnTermination Then
            webIntranet.Visible = False
            lblVersion.Visible = False
            lblQuavarel.Visible = False
            pctDna.Visible = True
            cmdZoomIn.Visible = False
            cmdZoomOut.Visible = False
            Application.DoEvents()
        End If


    End Sub

    ''' <summary>
    ''' Scale factors against a design width of 260 for the logo picture; both stay 1 until
    ''' CheckSizeIndexes finds a different width.
    ''' </summary>
    Private mdblPanelIndexW10 As Double = 1
    Private mdblPanelIndexH10 As Double = 1
    Private Const W10WIDTH As Long = 260


    Private Sub CheckSizeIndexes()
        ' Runs only while the width factor is still 1, so the factors are fixed by the first
        ' resize at a different size. For example, a picture width of 390 gives W = 1.5 and H =
        ' 1.5 - 0.25 = 1.25, so heights scale by half as much as widths.
        If mdblPanelIndexW10 = 1 And pctDna.Size.Width <> W10WIDTH Then
            mdblPanelIndexW10 = pctDna.Size.Width / W10WIDTH
            mdblPanelIndexH10 = mdblPanelIndexW10 - ((mdblPanelIndexW10 - 1) / 2)
        End If
    End Sub
    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        CheckSizeIndexes()
        ' Controls are pinned to the right and bottom edges at design offsets times the scale
        ' factor. For example, a width of 1000 with W = 1.5 puts this button at 1000 - 270 = 730.
        cmdLoginRefresh.Location = New Point(MinusFixIndex(Me.Width, 180), GetFixIndex(20, True))
        cmdSettings.Location = New Point(GetFixIndex(17), MinusFixIndex(Me.Height, 80, True))
        cmdOtherSrv.Location = New Point(GetFixIndex(200), MinusFixIndex(Me.Height, 80, True))
        pctDna.Location = New Point(MinusFixIndex(Me.Width, 280), MinusFixIndex(Me.Height, 300, True))
        lblVersion.Location = New Point(MinusFixIndex(Me.Width, 500), MinusFixIndex(Me.Height, 60, True))

        cmdZoomIn.Location = New Point(MinusFixIndex(Me.Width, 66), MinusFixIndex(Me.Height, 68, True))
        cmdZoomOut.Location = New Point(MinusFixIndex(Me.Width, 94), MinusFixIndex(Me.Height, 68, True))

        ' Roughly centres the logo label, with MaxLng keeping its top at 1 or more on very short
        ' forms.
        lblQuavarel.Location = New Point(MinusFixIndex(Me.Width, 780) / 2, MaxLng(1, MinusFixIndex(Me.Height, 226, True) / 2))
    End Sub

    Private Function MinusFixIndex(intA As Integer, Optional intB_fix As Integer = 0, Optional blnHeight As Boolean = False) As Integer
        ' The Double result is narrowed to Integer on return, so fractional pixels are rounded.
        Return CDbl(intA) - (CDbl(intB_fix) * IIf(blnHeight, PanelIndexH10, PanelIndexW10))
    End Function

    Private Function GetFixIndex(intVal As Integer, Optional blnHeight As Boolean = False) As Integer
        Return CDbl(intVal) * IIf(blnHeight, PanelIndexH10, PanelIndexW10)
    End Function

    ''' <summary>
    ''' On equal values, both helpers return the second argument.
    ''' </summary>
    Private Function MinLng(ByRef lngA As Long, ByRef lngB As Long) As Long
        If lngA < lngB Then
            Return lngA
        Else
            Return lngB
        End If
    End Function

    Private Function MaxLng(ByRef lngA As Long, ByRef lngB As Long) As Long
        If lngA > lngB Then
            Return lngA
        Else
            Return lngB
        End If
    End Function
    Private Sub cmdLoginRefresh_Click(sender As Object, e As EventArgs) Handles cmdLoginRefresh.Click
        WebRefreshStart()
    End Sub
    Private Sub cmdSettings_Click(sender As Object, e As EventArgs) Handles cmdSettings.Click
        SetServerAddress()
    End Sub

    Private Sub SetServerAddress(Optional strInitVal As String = "")
        If strInitVal = "" Then strInitVal = mstrLocation
        If strInitVal = "" Then strInitVal = "https://"
        Dim strAddress As String = LCase(LTrim(InputBox("Zadejte adresu vašeho alvaro serveru:", mstrCaption, strInitVal)))
        If strAddress = "" Then Exit Sub
        ' A False result asks again, prefilled with the text just entered.
        If Not UseANewAddress(strAddress) Then
            SetServerAddress(strAddress)
        End If

    End Sub


    Private Sub WebRefreshStart()
        ' Spaces are removed because they would break the Uri built below.
        If InStr(mstrLocation, " ") > 0 Then mstrLocation = Replace(mstrLocation, " ", "")
        If mstrLocation = "" Then
            ReadAddressHistFromFile()
            mstrLocation = ServerAddress
        End If

        ' Falls back from the history file to a prompt, and stops if there is still no address.
        If mstrLocation = "" Then SetServerAddress("https://")
        If mstrLocation = "" Then Exit Sub

        lblError.Visible = False
        ' The query is built once as "integrated=true&<zoom-20>&<milliseconds into the hour>". For
        ' example, a zoom of 100 at minute 34, second 56, ms 789 gives
        ' "integrated=true&80&2096789". Arithmetic binds tighter than &, so the subtraction is
        ' done first.
        If mstrGetPart = "" Then mstrGetPart = "integrated=true" & "&" & InitialZoom - 20 & "&" & (Now.Minute * 60000) + (Now.Second * 1000) + Now.Millisecond

        lblAdress.Text = mstrLocation
        webIntranet.Navigate(New Uri(mstrLocation & "?" & mstrGetPart))
    End Sub

    Public ReadOnly Property Caption() As String
        Get
            Return mstrCaption
        End Get
    End Property


    Sub New()

        ' Toto volání vyžaduje Návrhář.
        InitializeComponent()

        mstrLocation = ServerAddress
        lblVersion.Text = "Verze - " & mstrVersion

        ' Přidejte libovolný inicializační kód za volání InitializeComponent().

    End Sub

    Public Sub ReadAddressHistFromFile()
        Dim strFileName As String = IntraTxtLogDestin
        Dim strText As String = ""

        Dim lngFileNum As Short
        Try
            ' Reads the whole file as one string. Any failure to open or read leaves strText
            ' empty, and the file is then treated as absent.
            lngFileNum = FreeFile()
            FileOpen(lngFileNum, strFileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
            strText = Space(FileLen(strFileName))
            FileGet(lngFileNum, strText)
        Catch ex As Exception

        End Try
        Try
            ' Closed in its own Try so that a failed open still reaches the close and its errors
            ' are ignored.
            FileClose(lngFileNum)
        Catch ex As Exception

        End Try

        If strText <> "" Then
            Dim strAddress As String
            AdresHistory = strText
            ' The history is "|"-separated. Only the first entry, trimmed and lowercased, is used,
            ' and only if it starts with "http".
            strAddress = Split(strText, "|")(0)
            strAddress = LCase(Trim(strAddress))
            If strAddress <> "" And Mid(strAddress, 1, 4) = "http" Then ServerAddress = strAddress
            My.Settings.Save()
        End If
    End Sub

    Private Function RunScript(strScriptName As String, Optional objArguments() As String = Nothing) As String
        Try
            ' Calls a script function by name in the current page. A missing document or function
            ' gives "" instead of an exception.
            RunScript = webIntranet.Document.InvokeScript(strScriptName, objArguments)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public ReadOnly Property IntraTxtLogDestin As String
        Get
            Return IntraTxtLogFolder & "\" & "last.log"
        End Get
    End Property

    Public ReadOnly Property IntraTxtLogFolder As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & "quavarelIntra"
        End Get
    End Property

    Public ReadOnly Property PanelIndexW10 As Double
        Get
            Return mdblPanelIndexW10
        End Get
    End Property
    Public ReadOnly Property PanelIndexH10 As Double
        Get
            Return mdblPanelIndexH10
        End Get
    End Property

    Private Sub cmdForceYes_Click(sender As Object, e As EventArgs) Handles cmdForceYes.Click
        End
    End Sub

    Private Property ServerAddress() As String
        Get
            Return RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvName
        End Get
        Set(value As String)

        End Set
    End Property
    Private Property AdresHistory As String
        Get
            Return RpTransfer.rpSettings.AppSettings.BasicServerFoldersWebRoot
        End Get
        Set(value As String)

        End Set
    End Property

    Public Function UseANewAddress(ByRef strAddress As String) As Boolean
        ' Returns True for every input, so SetServerAddress accepts the first non-empty entry.
        Return True

    End Function

    ''' <summary>
    ''' Loaded from settings before the constructor body runs. PerformZoom saves each applied value
    ''' back.
    ''' </summary>
    Private InitialZoom As Integer = My.Settings.zoomSize


    Private Sub CloseIntranet()
        Me.Hide()
    End Sub

    Sub PerformZoom(Value As Integer)
        Try
            Dim objOleWb = Nothing
            Dim objWb = webIntranet.ActiveXInstance
            ' Late-bound call on the underlying browser object. On failure the message is shown
            ' and the setting is not saved, while the zoom buttons have already changed
            ' InitialZoom.
            objWb.ExecWB(Exec.OLECMDID_OPTICAL_ZOOM, execOpt.OLECMDEXECOPT_PROMPTUSER, Value, IntPtr.Zero)
            My.Settings.zoomSize = Value
            My.Settings.Save()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmdZoomIn_Click(sender As Object, e As EventArgs) Handles cmdZoomIn.Click
        ' Each click moves the zoom by one step and applies and saves it at once.
        InitialZoom += 1
        PerformZoom(InitialZoom)
    End Sub

    Private Sub cmdZoomOut_Click(sender As Object, e As EventArgs) Handles cmdZoomOut.Click
        InitialZoom -= 1
        PerformZoom(InitialZoom)
    End Sub
End Class
