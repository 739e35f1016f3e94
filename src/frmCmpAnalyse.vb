' A form that runs one of eight analyses through a single CblvCmpAnalyse object and shows the
' returned text in txtResult. Load localizes the captions, fills the document list, selects the
' last analysis and runs it. After that, any change of analysis, document, services or fatal-only
' box reruns DoAnalyse, which reads the current control states through the properties below. A
' click in the result looks for a "/XDS/" reference around the caret; a hit is kept for RefToShow
' and shows cmdOpenRef, which closes the form. Option Compare Text makes those string tests
' case-insensitive, so "/xds/" matches as well.
Option Compare Text
Option Strict Off
Option Explicit On
Imports MSXML2

Friend Class frmCmpAnalyse
	Inherits System.Windows.Forms.Form
	
    Private mobjAnalyse As New CblvCmpAnalyse
    ''' <summary>
    ''' Becomes True the first time the user toggles chkFatalOnly, and from then on DoAnalyse stops
    ''' forcing the box on.
    ''' </summary>
    Private mblnFatalChkChanged As Boolean = False
	Dim mobjError As New CError
    Dim mblnReload As Boolean
    Dim mstrSelRef As String

    ''' <summary>
    ''' True only while DoAnalyse ticks chkFatalOnly from code, so that chkFatalOnly_CheckedChanged
    ''' neither counts it as a user change nor starts a nested analysis.
    ''' </summary>
    Private mblnNoDrivs As Boolean = False
	
	
    Private Sub DoAnalyse()

        ' If the user has not touched the box yet, it is unchecked and StopOnErrCumulation is set,
        ' then the box is ticked before each run.
        If Not mblnFatalChkChanged And Not FatalsOnly And rpTransfer.rpSettings.AppSettings.StopOnErrCumulation Then
            mblnNoDrivs = True
            chkFatalOnly.Checked = True
            mblnNoDrivs = False
        End If

        txtResult.Text = rpLang("frmCmpAnalyse", 1, 1, 1, False, "", False)
        ' Lets the placeholder text paint before the analysis call, which may take a while.
        Application.DoEvents()

        ' The indexes follow the order of the eight items added in Load (text group 51,7, entries
        ' 1 to 8), so reordering those items changes which analysis runs. Cases 1 and 2 differ
        ' only in the Boolean passed. Case Else also covers -1, when nothing is selected.
        Select Case cmbAnalyseList.SelectedIndex
            Case 0
                txtResult.Text = mobjAnalyse.CountCompleteSegments(IncludeServices, SelctdDocName)
            Case 1
                txtResult.Text = mobjAnalyse.ShowUncompletedDocuments(IncludeServices, True)
            Case 2
                txtResult.Text = mobjAnalyse.ShowUncompletedDocuments(IncludeServices, False)
            Case 3
                txtResult.Text = mobjAnalyse.ShowUncompletedAreas(IncludeServices, SelctdDocName)
            Case 4
                txtResult.Text = mobjAnalyse.ShowUncompletedElements(IncludeServices, SelctdDocName)
            Case 5
                txtResult.Text = mobjAnalyse.ShowUncompletedTexts(IncludeServices, SelctdDocName)
            Case 6
                txtResult.Text = mobjAnalyse.ShowAllStopReasons(IncludeServices, SelctdDocName, FatalsOnly)
            Case 7
                txtResult.Text = mobjAnalyse.ShowNoncomplStopReasons(IncludeServices, SelctdDocName, FatalsOnly)
            Case Else
                txtResult.Text = rpLang("frmCmpAnalyse", 1, 2, 1, False, "", False)
        End Select

        txtResult.SelectAll()
        ' SelectAll followed by a zero length leaves the caret at the start, with nothing
        ' highlighted.
        txtResult.SelectionLength = 0

    End Sub

    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property

    Public ReadOnly Property FatalsOnly() As Boolean
        Get
            If chkFatalOnly.CheckState = System.Windows.Forms.CheckState.Checked Then
                FatalsOnly = True
            Else
                FatalsOnly = False
            End If
        End Get
    End Property

    Public ReadOnly Property IncludeServices() As Boolean
        Get
            If chkIncludeServices.CheckState = System.Windows.Forms.CheckState.Checked Then
                IncludeServices = True
            Else
                IncludeServices = False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is the placeholder item that SetDocList adds first, and -1 means no selection; both
    ''' give "". Any other index returns that item's text.
    ''' </summary>
    Private ReadOnly Property SelctdDocName() As String
        Get
            Dim selDocName As String = ""
            Dim selDocPos As Integer = cmbDocList.SelectedIndex
            If selDocPos <= 0 Then
                ' Nechat prazdne
            Else
                selDocName = cmbDocList.Items.Item(selDocPos)
            End If
            Return selDocName
        End Get
    End Property

    ''' <summary>
    ''' Not cleared when a later click finds nothing, so the value matches the text only while
    ''' cmdOpenRef is visible.
    ''' </summary>
    Public ReadOnly Property RefToShow As String
        Get
            Return mstrSelRef
        End Get
    End Property

    Public Property Reload() As Boolean
        Get
            Return mblnReload
        End Get
        Set(value As Boolean)
            mblnReload = value
        End Set
    End Property

    Private Sub cmbAnalyseList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAnalyseList.SelectedIndexChanged
        DoAnalyse()
    End Sub

    Private Sub cmbDocList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDocList.SelectedIndexChanged
        DoAnalyse()
    End Sub

	Private Sub cmdActualize_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdActualize.Click
        ' Resetting XDSLoaded before the run is the only difference between Refresh and a plain
        ' rerun.
        mobjAnalyse.XDSLoaded = False
		DoAnalyse()
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	Private Sub cmdOpenRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenRef.Click
        cmdOpenRef.Visible = False
        Me.Close()
    End Sub

	Private Sub frmCmpAnalyse_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ToolTip1.SetToolTip(cmdOpenRef, rpLang("frmCmpAnalyse", 51, 1, 1, False, "", False))
        chkFatalOnly.Text = rpLang("frmCmpAnalyse", 51, 2, 1, False, "", False)
        ToolTip1.SetToolTip(chkFatalOnly, rpLang("frmCmpAnalyse", 51, 3, 1, False, "", False))
        cmdActualize.Text = rpLang("frmCmpAnalyse", 51, 4, 1, False, "", False)
        cmdClose.Text = rpLang("frmCmpAnalyse", 51, 5, 1, False, "", False)
        chkIncludeServices.Text = rpLang("frmCmpAnalyse", 51, 6, 1, False, "", False)
        cmbAnalyseList.Items.AddRange(New Object() {rpLang("frmCmpAnalyse", 51, 7, 1, False, "", False), rpLang("frmCmpAnalyse", 51, 7, 2, False, "", False), rpLang("frmCmpAnalyse", 51, 7, 3, False, "", False), rpLang("frmCmpAnalyse", 51, 7, 4, False, "", False), rpLang("frmCmpAnalyse", 51, 7, 5, False, "", False), rpLang("frmCmpAnalyse", 51, 7, 6, False, "", False), rpLang("frmCmpAnalyse", 51, 7, 7, False, "", False), rpLang("frmCmpAnalyse", 51, 7, 8, False, "", False)})
        txtResult.Text = rpLang("frmCmpAnalyse", 51, 8, 1, False, "", False)
        Label1.Text = rpLang("frmCmpAnalyse", 51, 9, 1, False, "", False)
        lblAnalyseList.Text = rpLang("frmCmpAnalyse", 51, 10, 1, False, "", False)
        Me.Text = rpLang("frmCmpAnalyse", 51, 11, 1, False, "", False)

        mobjAnalyse.XDSLoaded = False
        SetDocList()

        ' Each assignment raises its SelectedIndexChanged handler, which runs DoAnalyse too. Index
        ' 7 is ShowNoncomplStopReasons.
        cmbAnalyseList.SelectedIndex = 7
        cmbDocList.SelectedIndex = 0
        DoAnalyse()

    End Sub

    Private Sub SetDocList()

        cmbDocList.Items.Clear()
        ' The placeholder at index 0 keeps each document at index n matched to the nth element of
        ' GetDocList.
        cmbDocList.Items.Add(rpLang("frmCmpAnalyse", 1, 3, 1, False, "", False))

        Dim reli As IXMLDOMNodeList = mobjAnalyse.GetDocList
        Dim eli As IXMLDOMElement
        For Each eli In reli
            cmbDocList.Items.Add(rpU.GetChildNdText(eli, "name"))
        Next

    End Sub

	Private Sub frmCmpAnalyse_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Suppresses errors such as a negative size when the form is made very small.
        On Error Resume Next
        txtResult.Width = Me.Width - 13 * rpData.PanelIndexW10
        txtResult.Height = Me.Height - 67 * rpData.PanelIndexW10
    End Sub

	Private Sub frmCmpAnalyse_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub chkIncludeServices_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkIncludeServices.CheckStateChanged
        DoAnalyse()
    End Sub

    Private Sub txtResult_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtResult.Click
        Dim i As Integer ' Zacatek "reference"
        Dim k As Integer ' Konec "reference"

        cmdOpenRef.Visible = False

        ' pokus o start od zacatku
        For i = txtResult.SelectionStart To 2 Step -1
            If Mid(txtResult.Text, i, 5) = "/XDS/" Then Exit For
            If Mid(txtResult.Text, i, 2) = vbCrLf Then Exit Sub

        Next

        ' The For loop leaves i at 1 when it finishes without a hit, or at SelectionStart when
        ' that is below 2. A reference starting at the first character is therefore never found.
        If i <= 1 Then Exit Sub

        ' i je start reference

        ' Nacist konec
        For k = Math.Max(i, txtResult.SelectionStart - 1) To Len(txtResult.Text) - 1
            Select Case Mid(txtResult.Text, k, 1)
                Case """", " " ' A zaroven i mezera
                    Exit For
                Case Else
                    If Mid(txtResult.Text, k, 2) = vbCrLf Then Exit For
            End Select
        Next

        ' K je "konec" reference
        If k >= Len(txtResult.Text) Then Exit Sub

        mstrSelRef = Mid(txtResult.Text, i, k - i) ' Protoze chci do mstrSelRef ulozit navraceny retezec

        cmdOpenRef.Visible = True

    End Sub

    Private Sub chkFatalOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkFatalOnly.CheckedChanged
        If mblnNoDrivs Then Exit Sub ' Osetreni prvniho pokusu o nastaveni priznaku
        ' Only user toggles get here, since the programmatic tick is filtered out above.
        mblnFatalChkChanged = True
        DoAnalyse()
    End Sub

End Class
