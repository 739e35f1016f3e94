Option Compare Text
''' <summary>
''' Wizard page with a folder path box and up to three check boxes. Each input can be linked to its
''' own XML node. While linked, every edit reported through DriverOn is written straight into that
''' node's text. SetFolderWayRef has no Nothing case, unlike the choice links, so it must be given a
''' node; the path link is dropped only by RemoveLinks.
''' </summary>
Friend Class CfrmFindFolder
    Implements _CfrmCLASS

    '****************************************************** '
    '       OBJECT REFERENCES AND VARIABLE DECLARATIONS
    '****************************************************** '

    'WIZARD AND FORM CONTROL REFERENCES ***************** '

    'Form labels
    Private lblPreface As System.Windows.Forms.Label
    'NOTE: the folder selector control looks for the label for the form title caption to be declared as Label2
    Private lblFolderWayCaption As System.Windows.Forms.Label
    Private lblEndNotice As System.Windows.Forms.Label

    'Folderwayname form textbox
    'NOTE: The folder selector control looks for the folderway text className to be declared as Text1
    Private txtFolderWay As System.Windows.Forms.TextBox

    'Private that declares the type of folder selected
    Private mstrFolderType As String

    'Command buttons
    Private cmdBrowse As System.Windows.Forms.Button

    'Form checkboxes
    Private chkChoiceA As System.Windows.Forms.CheckBox
    Private chkChoiceB As System.Windows.Forms.CheckBox
    Private chkChoiceC As System.Windows.Forms.CheckBox


    'FORM WAY OBJECT LINK FLAGS AND OBJECT VARIABLES ************************************************ '
    'Flag that states if a source object has been referenced for the FolderWay source object
    Private mblnFolderWayRefSet As Boolean

    'Link to source xml FolderWay object
    Private mobjFolderWaySource As MSXML2.IXMLDOMNode

    'FORM CHOICE A OBJECT LINK FLAGS AND OBJECT VARIABLES ******************************************** '
    'Flag that states if a source object has been referenced for the main form Choice A object
    Private mblnChoiceARefSet As Boolean

    'Link to source xml Choice A object
    Private mobjChoiceASource As MSXML2.IXMLDOMNode

    'FORM CHOICE B OBJECT LINK FLAGS AND OBJECT VARIABLES ******************************************** '
    'Flag that states if a source object has been referenced for the main form object
    Private mblnChoiceBRefSet As Boolean

    'Link to source xml object
    Private mobjChoiceBSource As MSXML2.IXMLDOMNode

    'FORM CHOICE C OBJECT LINK FLAGS AND OBJECT VARIABLES ******************************************** '
    'Flag that states if a source object has been referenced for the main form object
    Private mblnChoiceCRefSet As Boolean

    'Link to source xml object
    Private mobjChoiceCSource As MSXML2.IXMLDOMNode

    '****************************************************** '
    '       FORM OBJECT CLASS INSTANCIATION SUBROUTINE
    '****************************************************** '
    Private Sub Class_Initialize_Renamed()

        ' These are the same wizard controls the file-list page binds. The NOTE comments above
        ' mark that the folder selector finds Label2 and Text1 by those names.
        With rpFrmLdr.Wizard
            lblPreface = .Label1
            lblFolderWayCaption = .Label2
            lblEndNotice = .Label3
            txtFolderWay = .Text1
            cmdBrowse = .cmdBrowse
            chkChoiceA = .Check1
            chkChoiceB = .Check2
            chkChoiceC = .Check3
        End With

        'Clear the texts from all of the form text and label objects
        ClearTexts()

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    '****************************************************** '
    '       CLEAR WIZARD ROUTINE
    '****************************************************** '
    Private Sub ClearTexts()
        '-------------------------------------------------------------------- '
        ' This routine resets all of the strings currently loaded            '
        ' into the wizard label object to empty.                             '
        '-------------------------------------------------------------------- '

        'Set the flags for referenced source objects to False
        mblnFolderWayRefSet = False
        mblnChoiceARefSet = False
        mblnChoiceBRefSet = False
        mblnChoiceCRefSet = False

        'Clear out the strings for the label and wizard objects
        lblPreface.Text = ""
        ' The link flags are cleared before the box is blanked. A Text1 Change raised by the
        ' blanking then finds the link off, and the linked node keeps its path.
        lblFolderWayCaption.Text = ""
        lblEndNotice.Text = ""
        txtFolderWay.Text = ""

        ' Captions are blanked here, but visibility is decided by Create and by the caption
        ' properties.
        chkChoiceA.Text = ""
        chkChoiceB.Text = ""
        chkChoiceC.Text = ""

        'set the 3rd option to enabled
        chkChoiceC.Enabled = True

    End Sub
    '******************************************************  '
    '           REMOVE EXISTING LINKS SUBROUTINE
    '******************************************************  '
    Public Sub RemoveLinks()
        '--------------------------------------------------------------------------------------------- '
        ' This routine removes all of the current existing program references to move data from xml   '
        ' source objects to the form input fields.                                                    '
        '--------------------------------------------------------------------------------------------- '

        'Clear the references to the previously USED windows XML FileWay object
        mobjFolderWaySource = Nothing

        'Set the flag to state that we have not established a new link
        mblnFolderWayRefSet = False

        'Clear all ChoiceA selection objects

        'Set the flag to state that we have not established a new link
        mblnChoiceARefSet = False

        'Clear the references to the previously USED windows XML Choice A object
        mobjChoiceASource = Nothing

        'Clear all links to Choice B objects

        'Set the flag to state that we have not established a new link
        mblnChoiceBRefSet = False

        'Clear the references to the previously USED windows XML Choice B object
        mobjChoiceBSource = Nothing

        'Clear all links to Choice C objects

        'Set the flag to state that we have not established a new link
        mblnChoiceCRefSet = False

        'Clear the references to the previously USED windows XML Choice C object
        mobjChoiceCSource = Nothing

    End Sub
    '****************************************************** '
    '       FORM CREATE FUNCTION 
    '****************************************************** '
    Public Sub Create()
        '--------------------------------------------------------------------------------------------------------------- '
        ' In order to re-size the wizard control, all of the text form objects are placed on its active page equal to  '
        ' the button form objects, not the wizard main form. The reason for this is that we can re-invoke the Z-order  '
        ' function of the VB wizard control to drop the object below sight onto the control active tabsheet page.      '
        '--------------------------------------------------------------------------------------------------------------- '

        'Clear all objects placed on the active tabsheet page
        rpFrmLdr.Wizard.ClearUpControls()

        'Clear the texts from all of the form text and label objects
        ClearTexts()

        'Set the type of wizard control active item
        rpFrmLdr.Wizard.TypeOfForm = "findfolder"

        'label 1
        With lblPreface
            ' Scaled like the file-list page. With a factor of 2 this preface box is 186 high,
            ' room for several lines where the captions get one.
            .Top = (47 * rpData.PanelIndexW10)
            .Left = (198 * rpData.PanelIndexW10)
            .Height = (93 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        With lblFolderWayCaption
            .Top = (141 * rpData.PanelIndexW10)
            .Left = (198 * rpData.PanelIndexW10)
            .Height = (28 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        With lblEndNotice
            .Top = (273 * rpData.PanelIndexW10)
            .Left = (198 * rpData.PanelIndexW10)
            .Height = (61 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        'Form folder way wizard text
        With txtFolderWay
            .Top = (174 * rpData.PanelIndexW10)
            .Left = (198 * rpData.PanelIndexW10)
            .Height = (19 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        'Form button location. Leave the width and height
        'as declared in the design view
        With cmdBrowse
            ' Width and height are not set here, so the button keeps whatever size it last had.
            ' The file-list page sets this same button to 110 by 28, scaled.
            .Top = (195 * rpData.PanelIndexW10)
            .Left = (510 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        'form option choice A
        With chkChoiceA
            ' All three boxes start hidden. Setting a non-empty caption after Create shows a box,
            ' so only captioned options appear.
            .Top = (225 * rpData.PanelIndexW10)
            .Left = (213 * rpData.PanelIndexW10)
            .Height = (19 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = False
            .Refresh()
        End With

        'form option choice B
        With chkChoiceB
            .Top = (243 * rpData.PanelIndexW10)
            .Left = (213 * rpData.PanelIndexW10)
            .Height = (19 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = False
            .Refresh()
        End With

        'form option choice C
        With chkChoiceC
            .Top = (261 * rpData.PanelIndexW10)
            .Left = (213 * rpData.PanelIndexW10)
            .Height = (19 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = False
            .Refresh()
        End With

        ' Lets pending paint messages run so the rearranged controls show before control returns.
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub _CfrmCLASS_Create() Implements _CfrmCLASS.Create

        '*** REMARKS: Call the main form object public create function ***
        Call Create()

    End Sub
    '****************************************************** '
    '       FORM DESTROY SUBROUTINE 
    '****************************************************** '
    Private Sub _CfrmCLASS_Destroy() Implements _CfrmCLASS.Destroy

        'Set the flags for linked source objects to False
        mblnFolderWayRefSet = False
        ' Only the flags are cleared here, and the node references stay until RemoveLinks or a new
        ' Set call. Nothing is written while the flags are off.
        mblnChoiceARefSet = False
        mblnChoiceBRefSet = False
        mblnChoiceCRefSet = False

    End Sub
    '****************************************************** '
    '       FORM APPLICATION EVENT DRIVER CONTROL 
    '****************************************************** '
    Private Sub _CfrmCLASS_DriverOn(ByVal strCommandName As String, ByVal strEventName As String) Implements _CfrmCLASS.DriverOn
        '--------------------------------------------------------------------- '
        ' ALL DRIVER ROUTINES CONTAINED WITHIN THIS SUB SHOULD ONLY BE THOSE  '
        ' REQUIRED TO SYNCRONIZE THIS FORM INPUTS WITH THOSE OF ITS LINKED    '
        ' DATA FORM SOURCE OBJECT.                                            '
        ' ALL COMMON ROUTINES NEEDED FOR OTHER PURPOSES SHOULD BE PLACED     '
        ' WITHIN A NON DRIVER CALLABLE SUB OR FUNCTION.                       '
        '--------------------------------------------------------------------- '

        'DRIVER *************** CMD BROWSE FOLDER BUTTON CALLER '
        If strCommandName = "BrowseButton" And (strEventName = "Click") Then
            ' Option Compare Text makes these name tests case-insensitive. Any other command or
            ' event name is ignored.
            Call BrowseFolder()
        End If


        'DRIVER *************** FOLDER WAY TEXT CHANGE CALLER '
        If strCommandName = "Text1" And (strEventName = "Change") Then
            ' Every Change writes the whole box text, including a path placed there by
            ' BrowseFolder, so the node mirrors the box while linked.
            Call WriteFolderWayChange()
        End If

        'DRIVER *************** CHOICE A CHANGE CALLER '
        If strCommandName = "Check1" And (strEventName = "Click") Then
            ' Each check box Click stores its new state at once, so no separate save step exists
            ' for the options.
            Call WriteChoiceAChange()
        End If

        'DRIVER *************** CHOICE B CHANGE CALLER '
        If strCommandName = "Check2" And (strEventName = "Click") Then
            Call WriteChoiceBChange()
        End If

        'DRIVER *************** CHOICE C CHANGE CALLER '
        If strCommandName = "Check3" And (strEventName = "Click") Then
            Call WriteChoiceCChange()
        End If

    End Sub
    ''' <summary>
    ''' Does nothing before SetFolderWayRef links a node, or after RemoveLinks, Destroy or Create's
    ''' ClearTexts turn the flag off.
    ''' </summary>
    Private Sub WriteFolderWayChange()
        '---------------------------------------------------------------------- '
        ' This routine is called by the data form delegate driver when any   '
        ' change occurs in form text box.                                    '
        '---------------------------------------------------------------------- '

        'Update corresponding node element with value in text box if flag is set in true
        If mblnFolderWayRefSet = True Then mobjFolderWaySource.text = txtFolderWay.Text

    End Sub

    ''' <summary>
    ''' Writes lowercase "true" or "false". An Indeterminate state is stored as "false".
    ''' </summary>
    Private Sub WriteChoiceAChange()
        '---------------------------------------------------------------------- '
        ' This routine is called by the data form delegate driver when any   '
        ' change occurs in form check box.                                   '
        '---------------------------------------------------------------------- '

        'Update corresponding node element with value in check box if flag is set in true
        If mblnChoiceARefSet = True Then mobjChoiceASource.text = IIf(chkChoiceA.CheckState = CheckState.Checked, "true", "false")

    End Sub
    ''' <summary>
    ''' Same rule as choice A, for the second box and its own node.
    ''' </summary>
    Private Sub WriteChoiceBChange()
        '---------------------------------------------------------------------- '
        ' This routine is called by the data form delegate driver when any   '
        ' change occurs in form check box.                                   '
        '---------------------------------------------------------------------- '

        'Update corresponding node element with value in check box if flag is set in true
        If mblnChoiceBRefSet = True Then mobjChoiceBSource.text = IIf(chkChoiceB.CheckState = CheckState.Checked, "true", "false")

    End Sub
    ''' <summary>
    ''' Same rule as choice A, for the third box and its own node.
    ''' </summary>
    Private Sub WriteChoiceCChange()
        '---------------------------------------------------------------------- '
        ' This routine is called by the data form delegate driver when any   '
        ' change occurs in form check box.                                   '
        '---------------------------------------------------------------------- '

        'Update corresponding node element with value in check box if flag is set in true
        If mblnChoiceCRefSet = True Then mobjChoiceCSource.text = IIf(chkChoiceC.CheckState = CheckState.Checked, "true", "false")

    End Sub
    ''' <summary>
    ''' The selector fills txtFolderWay. The XML node changes only through the Text1 Change route,
    ''' and only while linked.
    ''' </summary>
    Private Sub BrowseFolder()
        '-------------------------------------------------- '
        ' This routine is used to show a folder selection  '
        ' window which lets the user choose a folder. The  '
        ' folder selected is moved into the source control '
        ' text box.                                        '
        '-------------------------------------------------- '

        'Bind the folder selector control to the source text box
        rpData.FolderSelect.BindedTextBox = txtFolderWay

        'Set the folder selector caption information
        rpData.FolderSelect.Text = rpLang("CfrmFindFolder", 1, 1, 1, False, "", False) & mstrFolderType

        'Show the folder selector control
        rpData.FolderSelect.ShowSpec(False)


    End Sub
    Public Property Preface As String
        Get
            '*** PREFACE TEXT ***
            Preface = lblPreface.Text
        End Get
        Set(ByVal Value As String)
            lblPreface.Text = Value
        End Set
    End Property
    Public Property FolderWayCaption As String
        Get
            '*** FOLDER WAY TEXT BOX LABEL TEXT ***
            FolderWayCaption = lblFolderWayCaption.Text
        End Get
        Set(ByVal Value As String)
            lblFolderWayCaption.Text = Value
        End Set
    End Property
    Public Property EndNotice As String
        Get
            '*** END NOTICE TEXT ***
            EndNotice = lblEndNotice.Text
        End Get
        Set(ByVal Value As String)
            'End NoticeText
            lblEndNotice.Text = Value
        End Set
    End Property
    Public Property FolderWay As String
        Get
            '*** SOURCE FOLDER WAY TEXT ***
            FolderWay = txtFolderWay.Text
        End Get
        Set(ByVal Value As String)
            txtFolderWay.Text = Value
        End Set
    End Property
    Public Property FolderType As String
        Get
            '*** SOURCE FOLDER TYPE STRING ***
            FolderType = mstrFolderType
        End Get
        Set(ByVal Value As String)
            ' Not reset by ClearTexts, so it carries over between Creates until set again. It is
            ' appended to the folder selector caption.
            mstrFolderType = Value
        End Set
    End Property
    Public Property ChoiceA As Boolean
        Get
            ' An Indeterminate state reads as False. The setter can only give Checked or
            ' Unchecked.
            ChoiceA = IIf(chkChoiceA.CheckState = CheckState.Checked, True, False)
        End Get
        Set(ByVal Value As Boolean)
            chkChoiceA.CheckState = IIf(Value, CheckState.Checked, CheckState.Unchecked)
        End Set
    End Property
    Public Property ChoiceACaption As String
        Get
            ChoiceACaption = chkChoiceA.Text
        End Get
        Set(ByVal Value As String)
            chkChoiceA.Text = Value
            ' An empty caption hides the box and any other shows it. Captions must be set after
            ' Create, which hides all three.
            If Value = "" Then chkChoiceA.Visible = False Else chkChoiceA.Visible = True
        End Set
    End Property
    Public Property ChoiceB As Boolean
        Get
            ' An Indeterminate state reads as False, as for choice A.
            ChoiceB = IIf(chkChoiceB.CheckState = CheckState.Checked, True, False)
        End Get
        Set(ByVal Value As Boolean)
            chkChoiceB.CheckState = IIf(Value, CheckState.Checked, CheckState.Unchecked)
        End Set
    End Property
    Public Property ChoiceBCaption As String
        Get
            ChoiceBCaption = chkChoiceB.Text
        End Get
        Set(ByVal Value As String)
            chkChoiceB.Text = Value
            ' Same show and hide rule as choice A.
            If Value = "" Then chkChoiceB.Visible = False Else chkChoiceB.Visible = True
        End Set
    End Property

    Public Property ChoiceCCaption As String
        Get
            ChoiceCCaption = chkChoiceC.Text
        End Get
        Set(ByVal Value As String)
            chkChoiceC.Text = Value
            ' Same show and hide rule as choice A. This box is also re-enabled on every Create.
            If Value = "" Then chkChoiceC.Visible = False Else chkChoiceC.Visible = True
        End Set
    End Property
    Public Property ChoiceC As Boolean
        Get
            ChoiceC = IIf(chkChoiceC.CheckState = CheckState.Checked, True, False)
        End Get
        Set(ByVal Value As Boolean)
            chkChoiceC.CheckState = IIf(Value, CheckState.Checked, CheckState.Unchecked)
        End Set
    End Property
    '****************************************************** '
    '           XML LINKER ROUTINES                         '
    '****************************************************** '
    Public Sub SetFolderWayRef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        '--------------------------------------------------------------------- '
        ' This routine links the passed XML document node that              '
        ' represents the folder way.                                         '
        '--------------------------------------------------------------------- '

        'Write the reference and the text string value into the public variables
        mobjFolderWaySource = objSourceNode

        'Write the string value into the texbox
        txtFolderWay.Text = mobjFolderWaySource.text

        'Set the reference flag to True
        mblnFolderWayRefSet = True

    End Sub
    ''' <summary>
    ''' Passing Nothing unlinks and leaves the check box state as it is. Otherwise the node is
    ''' stored first, the box is loaded from its text through rpU.ConvertToBoolean, and the flag
    ''' turns on last. Any later write then goes to the new node.
    ''' </summary>
    Public Sub SetChoiceARef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        '--------------------------------------------------------------------- '
        ' This routine links the passed XML document node that              '
        ' represents the choice A option.                                    '
        '--------------------------------------------------------------------- '

        'If this routine is called without a passed source node then clear the link
        If objSourceNode Is Nothing Then
            'Clear the references to the source object
            mobjChoiceASource = Nothing

            'Set the flag to state that we have not established a new link
            mblnChoiceARefSet = False

            Exit Sub
        End If

        'Write the reference and the text string value into the public variables
        mobjChoiceASource = objSourceNode

        'Write the string value into the check box
        chkChoiceA.CheckState = IIf(rpU.ConvertToBoolean(mobjChoiceASource.text), CheckState.Checked, CheckState.Unchecked)

        'Set the reference flag to True
        mblnChoiceARefSet = True

    End Sub
    ''' <summary>
    ''' Same rules as SetChoiceARef, for option B.
    ''' </summary>
    Public Sub SetChoiceBRef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        '--------------------------------------------------------------------- '
        ' This routine links the passed XML document node that              '
        ' represents the choice B option.                                    '
        '--------------------------------------------------------------------- '

        'If this routine is called without a passed source node then clear the link
        If objSourceNode Is Nothing Then
            'Clear the references to the source object
            mobjChoiceBSource = Nothing

            'Set the flag to state that we have not established a new link
            mblnChoiceBRefSet = False

            Exit Sub
        End If

        'Write the reference and the text string value into the public variables
        mobjChoiceBSource = objSourceNode

        'Write the string value into the check box
        chkChoiceB.CheckState = IIf(rpU.ConvertToBoolean(mobjChoiceBSource.text), CheckState.Checked, CheckState.Unchecked)

        'Set the reference flag to True
        mblnChoiceBRefSet = True

    End Sub

    ''' <summary>
    ''' Same rules as SetChoiceARef, for option C.
    ''' </summary>
    Public Sub SetChoiceCRef(ByRef objSourceNode As MSXML2.IXMLDOMNode)
        '--------------------------------------------------------------------- '
        ' This routine links the passed XML document node that              '
        ' represents the choice C option.                                    '
        '--------------------------------------------------------------------- '

        'If this routine is called without a passed source node then clear the link
        If objSourceNode Is Nothing Then
            'Clear the references to the source object
            mobjChoiceCSource = Nothing

            'Set the flag to state that we have not established a new link
            mblnChoiceCRefSet = False

            Exit Sub
        End If

        'Write the reference and the text string value into the public variables
        mobjChoiceCSource = objSourceNode

        'Write the string value into the check box
        chkChoiceC.CheckState = IIf(rpU.ConvertToBoolean(mobjChoiceCSource.text), CheckState.Checked, CheckState.Unchecked)

        'Set the reference flag to True
        mblnChoiceCRefSet = True

    End Sub


End Class
