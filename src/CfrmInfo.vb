' Drives the "info" page of the shared wizard form reached through RpTransfer.rpFrmLdr.Wizard.
' Create blanks and lays out labels, three checkboxes, a text box, a detail button and a settings
' list, scaling each position by PanelIndexW10. The properties read and write the wizard controls
' directly, so the class keeps no copies of their text. SetChoiceARef, SetChoiceBRef,
' SetChoiceCRef and SetTextBoxRef bind a control to an XML node: binding loads the node's text
' into the control, and DriverOn, fed a control name and an event name, writes later changes back
' into that node. RemoveLinks drops every binding, and SetDetailConnection supplies the object
' whose ShowDetails the detail button calls.
Option Compare Text

Friend Class CfrmInfo
    Implements _CfrmCLASS

    ''' <summary>
    ''' Each choice and the text box has a flag and a node reference; the Write*Change methods test
    ''' the flag, not the reference, so both must be set or cleared together, as the Set*Ref methods
    ''' and RemoveLinks do.
    ''' </summary>
    Private mblnChoiceARefSet As Boolean
    Private mobjChoiceASource As MSXML2.IXMLDOMNode
    Private mblnChoiceBRefSet As Boolean
    Private mobjChoiceBSource As MSXML2.IXMLDOMNode
    Private mblnChoiceCRefSet As Boolean
    Private mobjChoiceCSource As MSXML2.IXMLDOMNode
    ''' <summary>
    ''' Binding for Text1; set only by SetTextBoxRef and cleared only by RemoveLinks.
    ''' </summary>
    Private mblnTextBoxRefSet As Boolean
    Private mobjTextBoxSource As MSXML2.IXMLDOMNode

    Private cmdDetailButton As Button

    Private mstrDetailPgRef As String = ""

    ''' <summary>
    ''' Both are assigned in ClearTexts from the wizard's List4Courier and lblList4Caption, so
    ''' ClearTexts must run before ClearSettsList or AddInfoListItem; the constructor runs it.
    ''' </summary>
    Private lstSettsList As ListBox
    Private lblSettsList As Label

    ''' <summary>
    ''' Set by SetDetailConnection; ShowDetail forwards a detail button click to its ShowDetails.
    ''' </summary>
    Private mobjMainStep As _CMainCLASS

    '
    Private Sub ClearTexts()
        '
        With RpTransfer.rpFrmLdr.Wizard
            '
            .Label1.Text = ""
            .Label2.Text = ""
            .Label3.Text = ""
            ' Only captions are blanked; checkbox visibility is decided later by Create and the
            ' caption setters.
            .Check1.Text = ""
            .Check2.Text = ""
            .Check3.Text = ""
            ' Label4 is the text box caption; the text in Text1 itself is not cleared here.
            .Label4.Text = ""
            '
            lstSettsList = .List4Courier
            ' Fetched here, before ClearSettsList below uses them.
            lblSettsList = .lblList4Caption
            '
            .Check3.Enabled = True
            lblSettsList.Text = ""
            '
            ClearSettsList()
            '
        End With
        '
    End Sub
    '
    Public Sub ClearSettsList()
        '
        lstSettsList.Items.Clear()
        ' Emptying also disables and hides the list and its caption; AddInfoListItem makes both
        ' visible again but leaves Enabled as False.
        lstSettsList.Enabled = False
        lstSettsList.Visible = False
        lblSettsList.Visible = False
        '
    End Sub
    '
    Public Sub RemoveLinks()
        '
        mobjTextBoxSource = Nothing
        ' After this, control events no longer reach any XML node, while the controls keep
        ' whatever values they show.
        mblnTextBoxRefSet = False
        '
        mblnChoiceARefSet = False
        mobjChoiceASource = Nothing
        mblnChoiceBRefSet = False
        mobjChoiceBSource = Nothing
        mblnChoiceCRefSet = False
        mobjChoiceCSource = Nothing
        '
    End Sub
    '
    Public Overloads Sub Create() Implements _CfrmCLASS.Create
        '
        RpTransfer.rpFrmLdr.Wizard.ClearUpControls()
        '
        ClearTexts()
        '
        RpTransfer.rpFrmLdr.Wizard.TypeOfForm = "info"
        '
        With RpTransfer.rpFrmLdr.Wizard.Label1
            '
            .Top = CInt(47 * RpTransfer.rpData.PanelIndexW10)
            ' Each coordinate is a base value times PanelIndexW10, rounded by CInt, which sends
            ' halves to the even integer: with a factor of 1.5, 198 becomes 297 and 47 gives 70.5,
            ' which becomes 70.
            .Left = CInt(198 * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(67 * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(460 * RpTransfer.rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
            '
        End With
        With RpTransfer.rpFrmLdr.Wizard.Label2
            ' The % suffix only types the literal as Integer; the scaling and CInt rounding work
            ' as for the other controls.
            .Top = CInt(116% * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(198% * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(96% * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(460% * RpTransfer.rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With
        '
        With RpTransfer.rpFrmLdr.Wizard.Check1
            ' Check1, Check2 and Check3 stack at 178, 195 and 211 base units, each 17 high.
            .Top = CInt(178 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(213 * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(17 * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(267 * RpTransfer.rpData.PanelIndexW10)
            ' The checkboxes start hidden; the ChoiceACaption, ChoiceBCaption and ChoiceCCaption
            ' setters show them once they get a non-empty caption.
            .Visible = False
            .Refresh()
        End With
        '
        With RpTransfer.rpFrmLdr.Wizard.cmdDetail
            ' Only the position is set for the detail button; it stays hidden until
            ' SetDetailConnection gets an object.
            .Top = CInt(178 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(480 * RpTransfer.rpData.PanelIndexW10)
            .Visible = False
            .Refresh()
        End With
        '
        With RpTransfer.rpFrmLdr.Wizard.Check2
            .Top = CInt(195 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(213 * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(17 * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(267 * RpTransfer.rpData.PanelIndexW10)
            .Visible = False
            .Refresh()
        End With
        '
        With RpTransfer.rpFrmLdr.Wizard.Check3
            .Top = CInt(211 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(213 * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(17 * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(267 * RpTransfer.rpData.PanelIndexW10)
            .Visible = False
            ' ChoiceCEnabled is the only other place that changes this, so each Create starts with
            ' Check3 enabled.
            .Enabled = True
            .Refresh()
        End With
        '
        With RpTransfer.rpFrmLdr.Wizard.Label4
            .Top = CInt(225 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(204 * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(20 * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(92 * RpTransfer.rpData.PanelIndexW10)
            .Visible = False
            .Refresh()
        End With
        '
        With RpTransfer.rpFrmLdr.Wizard.Text1
            ' Text1 sits to the right of its caption Label4 on nearly the same row; both stay
            ' hidden until TextBoxValue or SetTextBoxRef shows them.
            .Top = CInt(221 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(293 * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(17 * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(100 * RpTransfer.rpData.PanelIndexW10)
            .Visible = False
            .Refresh()
        End With
        '
        With RpTransfer.rpFrmLdr.Wizard.Label3
            ' Label3 sits below the checkbox and text box rows, from 267 base units down.
            .Top = CInt(267 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(198 * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(60 * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(460 * RpTransfer.rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With
        With RpTransfer.rpFrmLdr.Wizard.List4Courier
            '
            .Top = CInt(110 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(390 * RpTransfer.rpData.PanelIndexW10)
            .Height = CInt(180 * RpTransfer.rpData.PanelIndexW10)
            .Width = CInt(270 * RpTransfer.rpData.PanelIndexW10)
            ' The list stays hidden while its caption is shown empty; AddInfoListItem reveals the
            ' list when an item is added.
            .Visible = False

            .Refresh()
            '
        End With
        With RpTransfer.rpFrmLdr.Wizard.lblList4Caption
            '
            .Top = CInt(95 * RpTransfer.rpData.PanelIndexW10)
            .Left = CInt(390 * RpTransfer.rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
            ' The caption is left visible but empty until TaskListCapt sets it.
            .Text = ""
            '
        End With

        ' DoEvents lets the form handle pending messages so the new layout is painted before the
        ' caller goes on.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    '
    Private Sub Destroy() Implements _CfrmCLASS.Destroy
        '
    End Sub
    '
    Private Sub DriverOn(ByVal strCommandName As String, ByVal strEventName As String) Implements _CfrmCLASS.DriverOn
        ' Under Option Compare Text these name matches ignore case; the tests are independent, and
        ' at most one matches since the names differ.
        If ((strCommandName = "Check1") And (strEventName = "Click")) Then
            WriteChoiceAChange()
        End If
        If ((strCommandName = "Check2") And (strEventName = "Click")) Then
            WriteChoiceBChange()
        End If
        If ((strCommandName = "Check3") And (strEventName = "Click")) Then
            WriteChoiceCChange()
        End If
        '
        If (strCommandName = "Text1" And strEventName = "Change") Then
            ' Each Change event rewrites the bound node with the whole current text of the box.
            WriteTextBoxChange()
        End If
        ' 
        If (strCommandName = "DetailButton" And strEventName = "Click") Then
            ' The button is matched by the name "DetailButton", not by the wizard control's name
            ' cmdDetail.
            ShowDetail()
        End If
        '
    End Sub
    Private Sub ShowDetail()
        mobjMainStep.ShowDetails()
    End Sub
    '
    '
    Private Sub WriteChoiceAChange()
        '
        If mblnChoiceARefSet Then
            ' The node stores the state as the strings "true" or "false"; an indeterminate state
            ' is not Checked and is written as "false".
            mobjChoiceASource.text = IIf(RpTransfer.rpFrmLdr.Wizard.Check1.CheckState = CheckState.Checked, "true", "false")
        End If
    End Sub
    '
    '
    Private Sub WriteChoiceBChange()
        '
        If mblnChoiceBRefSet Then
            mobjChoiceBSource.text = IIf(RpTransfer.rpFrmLdr.Wizard.Check2.CheckState = CheckState.Checked, "true", "false")
        End If
    End Sub
    '
    Public Sub AddInfoListItem(ByRef strItemText As String)
        '
        lstSettsList.Items.Add(strItemText)
        '
        lstSettsList.SelectedIndex = -1
        ' Every added item clears the selection and shows the list with its caption.
        lstSettsList.Visible = True
        lblSettsList.Visible = True
        lstSettsList.Refresh()
    End Sub
    '
    Private Sub WriteChoiceCChange()
        '
        If mblnChoiceCRefSet Then
            mobjChoiceCSource.text = IIf(RpTransfer.rpFrmLdr.Wizard.Check3.CheckState = CheckState.Checked, "true", "false")
        End If
    End Sub
    '
    '
    Private Sub WriteTextBoxChange()
        '
        If mblnTextBoxRefSet Then
            mobjTextBoxSource.text = RpTransfer.rpFrmLdr.Wizard.Text1.Text
        End If
    End Sub
    Public Sub New()
        MyBase.New()
        ' Runs ClearTexts at construction, so the wizard form must already be reachable through
        ' RpTransfer.rpFrmLdr when this object is created.
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Initialize_Renamed()
        cmdDetailButton = RpTransfer.rpFrmLdr.Wizard.cmdDetail
        ClearTexts()
    End Sub
    '
    Public Property Text1() As String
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
    Public Property Text2() As String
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
    Public Property Text3() As String
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.Label3.Text
        End Get
        '
        Set(ByVal Value As String)
            '
            RpTransfer.rpFrmLdr.Wizard.Label3.Text = Value
        End Set
    End Property
    '
    Public Property ChoiceA() As Boolean
        '
        Get
            '
            Return CBool(IIf(RpTransfer.rpFrmLdr.Wizard.Check1.CheckState = CheckState.Checked, True, False))
        End Get
        '
        Set(ByVal Value As Boolean)
            '
            RpTransfer.rpFrmLdr.Wizard.Check1.CheckState = CInt(IIf(Value, 1, 0))
        End Set
    End Property
    '
    Public Property TaskListCapt() As String
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.lblList4Caption.Text
        End Get
        '
        Set(ByVal Value As String)
            '
            RpTransfer.rpFrmLdr.Wizard.lblList4Caption.Text = Value
        End Set
    End Property
    '
    Public Property ChoiceACaption() As String
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.Check1.Text
        End Get
        '
        Set(ByVal Value As String)
            '
            RpTransfer.rpFrmLdr.Wizard.Check1.Text = Value
            '
            If Value = "" Then
                ' An empty caption hides the checkbox and a non-empty one shows it; the checked
                ' state is left as it is. Check2 and Check3 follow the same rule.
                RpTransfer.rpFrmLdr.Wizard.Check1.Visible = False
            Else
                RpTransfer.rpFrmLdr.Wizard.Check1.Visible = True
            End If
        End Set
    End Property
    '
    Public Property ChoiceB() As Boolean
        '
        Get
            '
            Return CBool(IIf(RpTransfer.rpFrmLdr.Wizard.Check2.CheckState = CheckState.Checked, True, False))
        End Get
        '
        Set(ByVal Value As Boolean)
            '
            RpTransfer.rpFrmLdr.Wizard.Check2.CheckState = CInt(IIf(Value, 1, 0))
        End Set
    End Property
    '
    '
    '
    Public Property ChoiceBCaption() As String
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.Check2.Text
        End Get
        '
        Set(ByVal Value As String)
            '
            RpTransfer.rpFrmLdr.Wizard.Check2.Text = Value
            '
            If Value = "" Then
                RpTransfer.rpFrmLdr.Wizard.Check2.Visible = False
            Else
                RpTransfer.rpFrmLdr.Wizard.Check2.Visible = True
            End If
        End Set
    End Property
    '
    Public Property ChoiceC() As Boolean
        '

        Get
            '
            Return CBool(IIf(RpTransfer.rpFrmLdr.Wizard.Check3.CheckState = CheckState.Checked, True, False))
        End Get
        '
        Set(ByVal Value As Boolean)
            '
            RpTransfer.rpFrmLdr.Wizard.Check3.CheckState = CInt(IIf(Value, 1, 0))
        End Set
    End Property

    ''' <summary>
    ''' Only choice C can be disabled; ClearTexts and Create both enable it again.
    ''' </summary>
    Public Property ChoiceCEnabled() As Boolean
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.Check3.Enabled
        End Get
        '
        Set(ByVal Value As Boolean)
            '
            RpTransfer.rpFrmLdr.Wizard.Check3.Enabled = Value
        End Set
    End Property
    '
    '
    '
    Public Property ChoiceCCaption() As String
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.Check3.Text
        End Get
        '
        Set(ByVal Value As String)
            '
            RpTransfer.rpFrmLdr.Wizard.Check3.Text = Value
            '
            If Value = "" Then
                RpTransfer.rpFrmLdr.Wizard.Check3.Visible = False
            Else
                RpTransfer.rpFrmLdr.Wizard.Check3.Visible = True
            End If
        End Set
    End Property
    '
    Public Property TextBoxCaption() As String
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.Label4.Text
        End Get
        '
        Set(ByVal Value As String)
            '
            RpTransfer.rpFrmLdr.Wizard.Label4.Text = Value
        End Set
    End Property
    '
    Public Property TextBoxValue() As String
        '
        Get
            '
            Return RpTransfer.rpFrmLdr.Wizard.Text1.Text
        End Get
        '
        Set(ByVal Value As String)
            '
            RpTransfer.rpFrmLdr.Wizard.Text1.Text = Value
            ' Setting any value, even an empty one, also shows the text box and its caption.
            RpTransfer.rpFrmLdr.Wizard.Text1.Visible = True
            RpTransfer.rpFrmLdr.Wizard.Label4.Visible = True
        End Set
    End Property
    '
    Public Sub SetChoiceARef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        '
        If (objSourceNode Is Nothing) Then
            ' Passing Nothing unbinds choice A, so later clicks are not written anywhere; the
            ' checkbox keeps its state.
            mobjChoiceASource = Nothing
            mblnChoiceARefSet = False
        Else
            mobjChoiceASource = objSourceNode
            ' Binding first loads the node's text into the checkbox through ConvertToBoolean, so
            ' the control shows the stored value before any write-back.
            With RpTransfer.rpFrmLdr.Wizard
                '
                .Check1.CheckState = CInt(IIf(RpTransfer.rpU.ConvertToBoolean(mobjChoiceASource.text), 1, 0))
            End With
            mblnChoiceARefSet = True
        End If
    End Sub
    '
    Public Sub SetChoiceBRef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        '
        If (objSourceNode Is Nothing) Then
            ' Same unbind rule as choice A.
            mobjChoiceBSource = Nothing
            mblnChoiceBRefSet = False
        Else
            mobjChoiceBSource = objSourceNode
            With RpTransfer.rpFrmLdr.Wizard
                '
                .Check2.CheckState = CInt(IIf(RpTransfer.rpU.ConvertToBoolean(mobjChoiceBSource.text), 1, 0))
            End With
            mblnChoiceBRefSet = True
        End If
    End Sub
    Public Sub SetChoiceCRef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        '
        If (objSourceNode Is Nothing) Then
            mobjChoiceCSource = Nothing
            mblnChoiceCRefSet = False
        Else
            mobjChoiceCSource = objSourceNode
            With RpTransfer.rpFrmLdr.Wizard
                '
                .Check3.CheckState = CInt(IIf(RpTransfer.rpU.ConvertToBoolean(mobjChoiceCSource.text), 1, 0))
            End With
            mblnChoiceCRefSet = True
        End If
    End Sub
    '
    Public Sub SetTextBoxRef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        '
        mobjTextBoxSource = objSourceNode
        ' The node must not be Nothing, since its text is read at once; RemoveLinks is how the
        ' text box is unbound.
        RpTransfer.rpFrmLdr.Wizard.Text1.Text = mobjTextBoxSource.text
        RpTransfer.rpFrmLdr.Wizard.Label4.Visible = True
        RpTransfer.rpFrmLdr.Wizard.Text1.Visible = True
        mblnTextBoxRefSet = True
    End Sub

    '
    Public Sub SetDetailConnection(ByRef objMain As _CMainCLASS)
        '
        mobjMainStep = objMain
        '
        RpTransfer.rpFrmLdr.Wizard.cmdDetail.Visible = Not mobjMainStep Is Nothing
    End Sub
    '

End Class
