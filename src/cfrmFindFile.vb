' Drives a shared wizard panel for choosing a file. It borrows labels, a text box, a combo, a
' browse button and two check boxes from rpFrmLdr.Wizard, and lays them out scaled by
' rpData.PanelIndexW10. Callers set captions, the file name, the filter and the combo list through
' properties. They can also bind XML nodes with the Set...Ref methods, which load each node's text
' into its control and raise a flag. DriverOn then sends control events to the Write... methods,
' which copy control values back into the bound nodes. Create clears texts and flags, so set
' properties and bindings only after calling it.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Friend Class CfrmFindFile
    Implements _CfrmCLASS

    'ON LOAD....
    'Preface is 93 twips high

    'convert the Form
    'All variables are scaled
    '100% TwipsPerPixelX is 15 for 96dpi,  This is a drawback....

    '125%   = 12
    '150% =10


    Dim lblPreface As Label      '3 lines - in same position always
    ''' <summary>
    ''' These fields point at the wizard's own control objects, so any text, layout or visibility
    ''' change here shows on the shared wizard panel.
    ''' </summary>
    Dim lblFileWayCaption As Label                 '1 line -
    Dim lblComboCaption As Label                   'Caption for Combo
    Dim lblEndNotice As Label
    Dim txtFileName As TextBox
    Dim cmbSelect As ComboBox
    Dim cmdBrowse As Button
    Dim chkChoiceA As CheckBox
    Dim chkChoiceB As CheckBox
    ''' <summary>
    ''' Passed unchanged to frmMain.ChooseFile as its filter argument when the user browses.
    ''' </summary>
    Dim mstrFileFilter As String
    ''' <summary>
    ''' Appended directly after the localized dialog title in BrowseFile, with no separator added
    ''' here.
    ''' </summary>
    Dim mstrFileTypeName As String                  'This should be concatenated at runtime with language "file"

    ''' <summary>
    ''' Each flag guards its node below: the Write methods touch a node only while its flag is True.
    ''' ClearTexts and Destroy drop the flags but keep the node references; only RemoveLinks, or a
    ''' ChoiceA/B bind call with Nothing, clears them.
    ''' </summary>
    Private mblnComboSelRefSet As Boolean
    Private mobjComboSelSource As MSXML2.IXMLDOMNode
    Private mblnFileNameRefSet As Boolean
    Private mobjFileNameSource As MSXML2.IXMLDOMNode
    Private mblnChoiceARefSet As Boolean
    Private mobjChoiceASource As MSXML2.IXMLDOMNode
    Private mblnChoiceBRefSet As Boolean
    Private mobjChoiceBSource As MSXML2.IXMLDOMNode

    ''' <summary>
    ''' Picks up the wizard controls once, when the object is constructed. It starts with the combo
    ''' and its caption hidden, so a combo only appears when Create lays it out or a caller sets a
    ''' caption or contents.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        With rpFrmLdr.Wizard
            lblPreface = .Label1
            lblComboCaption = .Label2
            lblFileWayCaption = .Label3
            lblEndNotice = .Label4
            txtFileName = .Text1
            cmbSelect = .Combo1
            cmdBrowse = .cmdBrowse
            chkChoiceA = .Check1
            chkChoiceB = .Check2
        End With
        lblComboCaption.Visible = False
        cmbSelect.Visible = False

        ClearTexts()
        mstrFileTypeName = ""
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' The flags are dropped before the controls are blanked, so any change handling that reaches
    ''' the Write methods during clearing leaves the bound nodes untouched.
    ''' </summary>
    Private Sub ClearTexts()
        mblnComboSelRefSet = False
        mblnFileNameRefSet = False
        mblnChoiceARefSet = False
        mblnChoiceBRefSet = False

        cmbSelect.Items.Clear()
        lblPreface.Text = ""
        lblComboCaption.Text = ""
        lblFileWayCaption.Text = ""
        lblEndNotice.Text = ""
        txtFileName.Text = ""
        chkChoiceA.Text = ""
        chkChoiceB.Text = ""
    End Sub

    ''' <summary>
    ''' Unlike ClearTexts and Destroy, this also releases the node references, so nothing stays
    ''' attached to the XML document.
    ''' </summary>
    Public Sub RemoveLinks()
        '9.02.004
        mobjComboSelSource = Nothing
        mblnComboSelRefSet = False
        mobjFileNameSource = Nothing
        mblnFileNameRefSet = False

        mblnChoiceARefSet = False
        mobjChoiceASource = Nothing
        mblnChoiceBRefSet = False
        mobjChoiceBSource = Nothing
    End Sub
    ''' <summary>
    ''' The order matters: the wizard's other controls are cleared first, then this panel's texts
    ''' and bindings, then the form type is recorded, and only then are the controls placed and
    ''' shown.
    ''' </summary>
    Public Sub Create()
        'First all off primaries, secondaries and indicators
        rpFrmLdr.Wizard.ClearUpControls()

        'Then, clear all text boxes etc
        ClearTexts()
        rpFrmLdr.Wizard.TypeOfForm = "findfile"         '30.07.2005

        'Then set up and display what we need
        With lblPreface
            ' Each coordinate is a base value multiplied by rpData.PanelIndexW10, so the whole
            ' panel scales by one factor. With a factor of 2, the preface would sit at 94 and be
            ' 186 high.
            .Top = 47 * rpData.PanelIndexW10
            .Left = 198 * rpData.PanelIndexW10
            ' At 93 high, starting at 47, the preface reaches 140 and covers the combo caption
            ' (84) and the combo (105). The ComboCaption and ComboContent setters shrink it to 31
            ' (47 + 31 = 78) when a combo is wanted.
            .Height = 93 * rpData.PanelIndexW10
            .Width = 460 * rpData.PanelIndexW10
            .Visible = True
            .Refresh()
        End With
        With lblComboCaption
            .Top = 84 * rpData.PanelIndexW10
            .Left = 198 * rpData.PanelIndexW10
            .Height = 21 * rpData.PanelIndexW10
            .Width = 460 * rpData.PanelIndexW10
            ' Create shows the combo caption and combo. A caller hides them again by setting
            ' ComboCaption to "" or ComboContent to an empty array.
            .Visible = True
            .Refresh()
        End With
        With cmbSelect
            .Top = 105 * rpData.PanelIndexW10
            .Left = 198 * rpData.PanelIndexW10
            .Width = 230 * rpData.PanelIndexW10
            .Visible = True
            .Refresh()
        End With

        With lblFileWayCaption
            .Top = 147 * rpData.PanelIndexW10
            .Left = 198 * rpData.PanelIndexW10
            .Height = 28 * rpData.PanelIndexW10
            .Width = 460 * rpData.PanelIndexW10
            .Visible = True
            .Refresh()
        End With
        With lblEndNotice
            .Top = 273 * rpData.PanelIndexW10
            .Left = 198 * rpData.PanelIndexW10
            .Height = 61 * rpData.PanelIndexW10
            .Width = 460 * rpData.PanelIndexW10
            .Visible = True
            .Refresh()
        End With
        With txtFileName
            .Top = 174 * rpData.PanelIndexW10
            .Left = 198 * rpData.PanelIndexW10
            .Height = 19 * rpData.PanelIndexW10
            .Width = 460 * rpData.PanelIndexW10
            .Visible = True
            .Refresh()
        End With
        With cmdBrowse
            .Top = 195 * rpData.PanelIndexW10
            .Left = 548 * rpData.PanelIndexW10
            .Height = 28 * rpData.PanelIndexW10
            .Width = 110 * rpData.PanelIndexW10
            .Visible = True
            .Refresh()
        End With
        With chkChoiceA
            .Top = 225 * rpData.PanelIndexW10
            .Left = 213 * rpData.PanelIndexW10
            .Height = 19 * rpData.PanelIndexW10
            .Width = 460 * rpData.PanelIndexW10
            ' The check boxes stay hidden until ChoiceACaption or ChoiceBCaption gets a non-empty
            ' text.
            .Visible = False
            .Refresh()
        End With
        With chkChoiceB
            .Top = 243 * rpData.PanelIndexW10
            .Left = 213 * rpData.PanelIndexW10
            .Height = 19 * rpData.PanelIndexW10
            .Width = 460 * rpData.PanelIndexW10
            .Visible = False
            .Refresh()
        End With
        ' Lets pending window messages run so the newly placed controls paint before Create
        ' returns.
        Application.DoEvents()
    End Sub

    Private Sub _CfrmCLASS_Create() Implements _CfrmCLASS.Create
        Create()
    End Sub
    ''' <summary>
    ''' Only the flags are cleared, so later events write nothing. The node references stay until
    ''' RemoveLinks or a new bind call.
    ''' </summary>
    Private Sub _CfrmCLASS_Destroy() Implements _CfrmCLASS.Destroy
        mblnComboSelRefSet = False
        mblnFileNameRefSet = False
        mblnChoiceARefSet = False
        mblnChoiceBRefSet = False
    End Sub
    ''' <summary>
    ''' Dispatches on the control name and event name the wizard reports. Option Compare Text makes
    ''' these comparisons ignore case. Any pair not listed here is ignored.
    ''' </summary>
    Private Sub _CfrmCLASS_DriverOn(ByVal strCommandName As String, ByVal strEventName As String) Implements _CfrmCLASS.DriverOn
        If strCommandName = "BrowseButton" And strEventName = "Click" Then
            BrowseFile()
        End If
        If strCommandName = "Text1" And strEventName = "Change" Then
            WriteFileNameChange()
        End If
        If strCommandName = "Combo1" And strEventName = "Change" Then

            WriteComboSelChange()
        End If
        If strCommandName = "Check1" And strEventName = "Click" Then
            WriteChoiceAChange()
        End If
        If strCommandName = "Check2" And strEventName = "Click" Then
            WriteChoiceBChange()
        End If

    End Sub

    Private Sub WriteFileNameChange()
        ' Runs on every text change, so the bound node follows each keystroke.
        If mblnFileNameRefSet Then mobjFileNameSource.text = txtFileName.Text
    End Sub
    Private Sub WriteComboSelChange()
        ' SelectedIndex is -1 when nothing in the list is selected, for example after
        ' SetComboSelRef only set the combo text. In that case nothing is written.
        If mblnComboSelRefSet And cmbSelect.SelectedIndex >= 0 Then
            mobjComboSelSource.text = CStr(cmbSelect.Items(cmbSelect.SelectedIndex))
        End If
    End Sub
    Private Sub WriteChoiceAChange()
        If mblnChoiceARefSet Then
            ' Stores the literal strings "true" or "false". SetChoiceARef reads them back through
            ' rpU.ConvertToBoolean.
            mobjChoiceASource.text = CStr(IIf(chkChoiceA.CheckState = System.Windows.Forms.CheckState.Checked, "true", "false"))
        End If
    End Sub
    Private Sub WriteChoiceBChange()
        If mblnChoiceBRefSet Then
            mobjChoiceBSource.text = CStr(IIf(chkChoiceB.CheckState = System.Windows.Forms.CheckState.Checked, "true", "false"))
        End If
    End Sub

    Private Sub BrowseFile()
        'Hopefully we now have a reliable (X-platform) browsing mech

        Dim strCurrentWay_FileName() As String
        Dim strNewFileName As String

        ' The current text is split by rpU.GetFileNmAndWay. The first two elements of the returned
        ' array are passed to the chooser as its starting point.
        strCurrentWay_FileName = rpU.GetFileNmAndWay((txtFileName.Text))
        strNewFileName = frmMain.ChooseFile(rpLang("CfrmFindFile", 1, 1, 1, False, "", False) & mstrFileTypeName, strCurrentWay_FileName(0), strCurrentWay_FileName(1), mstrFileFilter, False)

        ' An empty result from the chooser leaves the existing file name in place.
        If strNewFileName = "" Then Exit Sub
        txtFileName.Text = strNewFileName

    End Sub
    Public Property Preface() As String
        'This is the Preface Text, which is also a superheader
        'for each panel.
        Get
            Preface = lblPreface.Text
        End Get
        Set(ByVal Value As String)
            lblPreface.Text = Value
        End Set
    End Property
    Public Property FileWayCaption() As String          'New 6.5.2
        'This is the caption to appear just above the edit text with the file name in it.
        'It could be something like. "File containing the data to be exported."
        'or, in the case of a rep definition, "Replicator definition file name"
        'or, "Replicator definition file to load."
        Get
            FileWayCaption = lblFileWayCaption.Text
        End Get
        Set(ByVal Value As String)
            lblFileWayCaption.Text = Value
        End Set
    End Property
    Public Property ComboCaption() As String
        'This rtns the combo box startup text ("PickThis"),
        'only when a calling process wants a combo box.
        'Otherwise the caption text label is left alone and hidden.

        Get
            ComboCaption = lblComboCaption.Text
        End Get
        Set(ByVal Value As String)
            lblComboCaption.Text = Value

            ' An empty caption hides both the caption and the combo. Setting it to "" does not
            ' restore the preface height that a non-empty caption shrank to 31.
            If Value = "" Then
                lblComboCaption.Visible = False
                cmbSelect.Visible = False
            Else
                lblPreface.Height = 31 * rpData.PanelIndexW10
                lblComboCaption.Visible = True
                cmbSelect.Visible = True
            End If

        End Set
    End Property
    Public Property ComboContent() As String()         '9.02.010
        'This presents the dropdown contents of the combo box.
        'Option base 0

        Get
            Dim X As Short
            ' Starting from an empty array lets ReDim size it to Count - 1. With no items this
            ' gives Content(-1), an empty array rather than Nothing.
            Dim Content() As String = New String() {}    'This is to trick flexible initialization 

            ReDim Preserve Content(cmbSelect.Items.Count - 1)

            For X = 0 To cmbSelect.Items.Count - 1
                Content(X) = CStr(cmbSelect.Items(X))
            Next X

            ComboContent = Content

        End Get
        Set(ByVal Value As String())
            Dim X As Short

            ' UBound below 0 means an empty array. That case only hides the controls; items added
            ' by an earlier call stay in the list.
            If UBound(Value) < 0 Then
                lblComboCaption.Visible = False
                cmbSelect.Visible = False
            Else

                ' Same shrink as in ComboCaption: 47 + 31 ends at 78, above the combo caption at
                ' 84.
                lblPreface.Height = 31 * rpData.PanelIndexW10
                lblComboCaption.Visible = True
                cmbSelect.Visible = True

                'Put the contents in.
                cmbSelect.Items.Clear()
                For X = 0 To UBound(Value)
                    cmbSelect.Items.Add(Value(X))
                Next X
            End If
        End Set
    End Property
    Public Property EndNotice() As String
        Get
            EndNotice = lblEndNotice.Text
        End Get
        Set(ByVal Value As String)
            lblEndNotice.Text = Value
        End Set
    End Property
    Public Property FileName() As String
        Get
            FileName = txtFileName.Text
        End Get
        Set(ByVal Value As String)
            txtFileName.Text = Value
        End Set
    End Property

    Public Property ChoiceA() As Boolean
        Get
            ' Only Checked reads as True; an indeterminate box reads as False.
            ChoiceA = CBool(IIf(chkChoiceA.CheckState = System.Windows.Forms.CheckState.Checked, True, False))
        End Get
        Set(ByVal Value As Boolean)
            chkChoiceA.CheckState = CInt(IIf(Value = True, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))
        End Set
    End Property
    Public Property ChoiceACaption() As String
        Get
            ChoiceACaption = chkChoiceA.Text
        End Get
        Set(ByVal Value As String)
            chkChoiceA.Text = Value
            ' Visibility follows the caption, so a check box with no caption is never shown.
            If Value = "" Then
                chkChoiceA.Visible = False
            Else
                chkChoiceA.Visible = True
            End If
        End Set
    End Property
    Public Property ChoiceB() As Boolean
        Get
            ChoiceB = CBool(IIf(chkChoiceB.CheckState = System.Windows.Forms.CheckState.Checked, True, False))
        End Get
        Set(ByVal Value As Boolean)
            chkChoiceB.CheckState = CInt(IIf(Value = True, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))
        End Set
    End Property
    Public Property ChoiceBCaption() As String
        Get
            ChoiceBCaption = chkChoiceB.Text
        End Get
        Set(ByVal Value As String)
            chkChoiceB.Text = Value
            If Value = "" Then
                chkChoiceB.Visible = False
            Else
                chkChoiceB.Visible = True
            End If
        End Set
    End Property


    Public Property FileFilter() As String
        Get
            FileFilter = mstrFileFilter
        End Get
        Set(ByVal Value As String)
            mstrFileFilter = Value
        End Set
    End Property
    Public Property FileTypeName() As String            '20080827
        Get
            FileTypeName = mstrFileTypeName
        End Get
        Set(ByVal Value As String)
            mstrFileTypeName = Value
        End Set
    End Property


    Public Sub SetComboSelRef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        mobjComboSelSource = objSourceNode
        '9.71.34  removed .value, iff no objSourceNode:  .text= "" , not Nothing ....
        cmbSelect.Text = objSourceNode.text
        ' The flag is raised only after the control holds the node's value, so a change handled
        ' while loading is not written back.
        mblnComboSelRefSet = True
    End Sub
    Public Sub SetFileNameRef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        mobjFileNameSource = objSourceNode
        '9.71.34  removed .value, iff no objSourceNode:  .text= "" , not Nothing ....
        txtFileName.Text = mobjFileNameSource.text
        ' Raised after loading the text box for the same reason: a Text1 change during loading
        ' must not write back to the node.
        mblnFileNameRefSet = True
    End Sub
    Public Sub SetChoiceARef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        '9.71.02.23
        If objSourceNode Is Nothing Then
            mobjChoiceASource = Nothing
            mblnChoiceARefSet = False
        Else
            mobjChoiceASource = objSourceNode
            ' ConvertToBoolean turns the node text into a Boolean. It is mapped to 1 or 0, the
            ' values of CheckState.Checked and CheckState.Unchecked.
            chkChoiceA.CheckState = CInt(IIf(rpU.ConvertToBoolean(mobjChoiceASource.text) = True, 1, 0))

            mblnChoiceARefSet = True
        End If
    End Sub

    Public Sub SetChoiceBRef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        '9.71.02.23
        If objSourceNode Is Nothing Then
            mobjChoiceBSource = Nothing
            mblnChoiceBRefSet = False
        Else
            mobjChoiceBSource = objSourceNode
            chkChoiceB.CheckState = CInt(IIf(rpU.ConvertToBoolean(mobjChoiceBSource.text) = True, 1, 0))

            mblnChoiceBRefSet = True
        End If
    End Sub


End Class
