Option Compare Text
''' <summary>
''' Wizard page that builds a list of files and keeps it in step with the child elements of one XML
''' parent node. List box row i stands for node i of mobjSourceList. Deleting by index depends on
''' that match, so rows and nodes must always change together.
''' </summary>
Friend Class CfrmFindFileList
    Implements _CfrmCLASS

    '****************************************************** '
    '       OBJECT REFERENCES AND VARIABLE DECLARATIONS
    '****************************************************** '

    'WIZARD AND FORM CONTROL REFERENCES ***************** '

    'Form labels
    Private lblFileWayCaption As System.Windows.Forms.Label
    Private lblFileListCaption As System.Windows.Forms.Label
    Private lblEndNotice As System.Windows.Forms.Label

    'Form textboxes
    Private txtFileName As System.Windows.Forms.TextBox

    'Form buttons
    Private cmdBrowse As System.Windows.Forms.Button
    Private cmdAdd As System.Windows.Forms.Button
    Private cmdDelete As System.Windows.Forms.Button

    'Option Selection Lists
    Private lstFileList As System.Windows.Forms.ListBox

    'OTHER OBJECT VARIABLES ********************************** '

    'XML document node list object
    Private mobjXMLNodeList As MSXML2.IXMLDOMNodeList

    'File filter string value
    Private mstrFileFilter As String

    'File Type OR Name string value (used in text prompts and others)
    Private mstrFileTypeName As String

    'Link object reference flag
    Private mblnSourceSet As Boolean

    'Form Link Objects *********************************** '

    'Link to source xml document node list
    Private mobjSourceList As MSXML2.IXMLDOMNodeList

    'Link to source xml parent node item for the document node list
    Private mstrXMLItemNodeName As String
    Private mobjParentNode As MSXML2.IXMLDOMNode
    '****************************************************** '
    '       FORM OBJECT CLASS INSTANCIATION SUBROUTINE
    '****************************************************** '
    Private Sub Class_Initialize_Renamed()

        ' These are the same wizard controls that the folder page binds (Label1 to Label3, Text1,
        ' cmdBrowse). Whichever page ran Create last decides their layout and text.
        With rpFrmLdr.Wizard
            'Set the references to the label form controls placed on item 1 of the
            'wizard control
            lblFileWayCaption = .Label1
            lblFileListCaption = .Label2
            lblEndNotice = .Label3
            txtFileName = .Text1
            cmdBrowse = .cmdBrowse
            cmdAdd = .cmdAdd
            cmdDelete = .cmdRemove
            lstFileList = .List1
        End With

        'Clear the text properties for the wizard label controls
        ClearTexts()

        'Initialize the FileTypeName
        mstrFileTypeName = ""

        ' Nothing is written to XML until SetFileListRef has linked a parent node.
        mblnSourceSet = False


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

        lblFileWayCaption.Text = ""
        lblFileListCaption.Text = ""
        lblEndNotice.Text = ""

        txtFileName.Text = ""

        ' Emptying the list here does not unlink the XML. After Create, call SetFileListRef so the
        ' rows are reloaded and line up with the nodes again before Delete uses their indexes.
        lstFileList.Items.Clear()

        'Reset filters
        mstrFileFilter = ""
        ' The filter and type name are reset as well, so FileFilter and FileTypeName must be set
        ' after Create.
        mstrFileTypeName = ""

    End Sub
    '******************************************************  '
    '           REMOVE EXISTING LINKS SUBROUTINE
    '******************************************************  '
    Public Sub RemoveLinks()
        '--------------------------------------------------------------------------------------------- '
        ' This routine removes all of the current existing program references to move data from xml   '
        ' source objects to the form input fields.                                                    '
        '--------------------------------------------------------------------------------------------- '

        'Clear all link reference flags to source objects
        mblnSourceSet = False

        ' mobjParentNode and mstrXMLItemNodeName are kept. With the flag off, later Add and Delete
        ' change only the list box.
        mobjSourceList = Nothing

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

        'Set the type of wizard control active item
        rpFrmLdr.Wizard.TypeOfForm = "findfilelist"

        'Clear all objects placed on the active tabsheet page
        rpFrmLdr.Wizard.ClearUpControls()

        'Clear the text properties for the wizard label controls
        ClearTexts()

        'Re-arange the form labels to put them into place for this form
        With lblFileWayCaption
            ' Every position is a design value times rpData.PanelIndexW10, so the page scales as
            ' one. With a factor of 2 this label sits at Top 94, Left 396.
            .Top = (47 * rpData.PanelIndexW10)
            .Left = (198 * rpData.PanelIndexW10)
            .Height = (28 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        With lblFileListCaption
            .Top = (141 * rpData.PanelIndexW10)
            .Left = (198 * rpData.PanelIndexW10)
            .Height = (28 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        With lblEndNotice
            .Top = (306 * rpData.PanelIndexW10)
            .Left = (198 * rpData.PanelIndexW10)
            .Height = (28 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        With txtFileName
            .Top = (75 * rpData.PanelIndexW10)
            .Left = (198 * rpData.PanelIndexW10)
            .Height = (19 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        With cmdBrowse
            .Top = (96 * rpData.PanelIndexW10)
            .Left = (548 * rpData.PanelIndexW10)
            .Height = (28 * rpData.PanelIndexW10)
            .Width = (110 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        With cmdAdd
            .Top = (267 * rpData.PanelIndexW10)
            .Left = (430 * rpData.PanelIndexW10)
            .Height = (28 * rpData.PanelIndexW10)
            .Width = (110 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        With cmdDelete
            .Top = (267 * rpData.PanelIndexW10)
            .Left = (548 * rpData.PanelIndexW10)
            .Height = (28 * rpData.PanelIndexW10)
            .Width = (110 * rpData.PanelIndexW10)
            .Visible = True
            .Refresh()
        End With

        With lstFileList
            .Top = (159 * rpData.PanelIndexW10)
            .Left = (198 * rpData.PanelIndexW10)
            .Height = (95 * rpData.PanelIndexW10)
            .Width = (460 * rpData.PanelIndexW10)
            .Visible = True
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

        '*** Remove the form object variables ***

        'Clear the flag for the source link object
        mblnSourceSet = False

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

        'DRIVER *************** CMD SELECT FILE BUTTON CALLER '
        If strCommandName = "BrowseButton" And (strEventName = "Click") Then
            Call BrowseFile()
        End If

        'DRIVER *************** CMD ADD FILE ITEM BUTTON CALLER '
        If strCommandName = "AddButton" And (strEventName = "Click") Then
            Call AddFileItem()
        End If

        'DRIVER *************** CMD DELETE FILE ITEM BUTTON CALLER '
        If strCommandName = "DeleteButton" And (strEventName = "Click") Then
            Call DeleteFileItem()
        End If

        'DRIVER *************** FILE LIST LIST BOX CALLER '
        If strCommandName = "List1" And (strEventName = "Click") Then
            Call ShowFileItem()
        End If

    End Sub
    '****************************************************** '
    '           FORM CONTROL CODING WAY, NAME AND TYPE      '
    '           LIST ROUTINES                               '
    '****************************************************** '
    Private Sub BrowseFile()
        '-------------------------------------------------- '
        ' This routine is used to show a file selection    '
        ' window which lets the user choose a file. On     '
        ' file chosen the file wayname is moved into       '
        ' the file name control.                           '
        '-------------------------------------------------- '

        Dim strFullName(1) As String
        ' A cancelled dialog returns an empty string and leaves the text box unchanged. A chosen
        ' file only fills the box; it joins the list when Add is pressed.
        Dim strTempName As String

        'If the file name control already has a file wayname value, then extract the directory way and
        'file name from it and use those as the default values for the new file load dialog
        strFullName = rpU.GetFileNmAndWay((txtFileName.Text))

        'Show the new file load dialog to select the new file to be copied
        strTempName = My.Forms.frmMain.ChooseFile(rpLang("CfrmFindFileList", 1, 1, 1, False, "", False) & mstrFileTypeName, strFullName(0), strFullName(1), mstrFileFilter, False)

        'If the user pressed cancel then exit
        If strTempName = "" Then Exit Sub

        'Move the file name into the file name source texbox.
        txtFileName.Text = strTempName

    End Sub
    ''' <summary>
    ''' Returns False after a message when the entry is under three characters or either part from
    ''' RemoveFileName is empty. Nothing is added in that case. On success the row shows the display
    ''' form, while the new XML node stores the full input text.
    ''' </summary>
    Private Function AddFileItem(Optional ByRef strInputFolderAndFile As String = "") As Boolean
        '------------------------------------------------------------------------------------------------------- '
        ' This routine adds a new file item to the list of file items.                                          '
        '------------------------------------------------------------------------------------------------------- '

        Dim strInfoSec() As String
        Dim objNewNode As MSXML2.IXMLDOMNode

        'Use the current source textbox value as the new input if none is given
        If strInputFolderAndFile = "" Then strInputFolderAndFile = txtFileName.Text

        'Check to see if the file item is valid
        If Len(strInputFolderAndFile) < 3 Then
            MsgBox(rpLang("CfrmFindFileList", 1, 2, 1, False, "", False), , rpData.Caption)
            AddFileItem = False
            Exit Function
        End If

        'If this is a valid item record then extract the name and the wayname from the input folder and file
        strInfoSec = rpU.RemoveFileName(strInputFolderAndFile, True)

        ' Both parts must be present. An entry with no folder part or no file name is refused
        ' here.
        If strInfoSec(0) = "" Or strInfoSec(1) = "" Then
            MsgBox(rpLang("CfrmFindFileList", 1, 3, 1, False, "", False), , rpData.Caption)
            AddFileItem = False
            Exit Function
        End If

        'Move the user text input into the list
        lstFileList.Items.Add(strInfoSec(1) & "   (" & strInfoSec(0) & ")")

        'Set the flag to indicate that the item has been added
        AddFileItem = True

        'Save/update the list into XML if source has been set
        If mblnSourceSet = True Then

            'Create and add in a new XML node with the passed text value
            objNewNode = mobjParentNode.ownerDocument.createElement(mstrXMLItemNodeName)

            'set the new node value
            objNewNode.text = strInputFolderAndFile

            'add the new node to document
            mobjParentNode.appendChild(objNewNode)

            'Update the reference
            Call SetSourceList()

        End If

    End Function
    ''' <summary>
    ''' The node is removed before the row, at the same SelectedIndex. RemoveAt changes the
    ''' selection, so reading the index afterwards would point at a different node or none.
    ''' </summary>
    Private Sub DeleteFileItem()
        '-------------------------------------------------------------------- '
        ' This routine deletes the selected file item from                   '
        ' the list box if an selection has been made.                        '
        '-------------------------------------------------------------------- '

        If lstFileList.SelectedIndex < 0 Then
            'No item to remove so show message and exit
            MsgBox(rpLang("CfrmFindFileList", 1, 4, 1, False, "", False), , rpData.Caption)
            Exit Sub
        End If

        'Update the XML if data is syncronized and Remove the selected item from the list
        If mblnSourceSet = True Then

            'Delete the XML Node if source has been set
            mobjParentNode.removeChild(mobjSourceList(lstFileList.SelectedIndex))

            'Update the reference
            Call SetSourceList()

        End If

        'Remove the item from the listbox
        lstFileList.Items.RemoveAt(lstFileList.SelectedIndex)

    End Sub
    ''' <summary>
    ''' Reverses the row format built in AddFileItem, element 1 &amp; "   (" &amp; element 0 &amp;
    ''' ")". A row "a.txt   (C:\dir)" gives "C:\dir\a.txt". The three-space separator must stay the
    ''' same in both places.
    ''' </summary>
    Private Sub ShowFileItem()
        '-------------------------------------------------------------------- '
        ' This routine lets you pick a file in the file list and             '
        ' echoes it out into the current source text controls to show you   '
        ' what you have selected.                                            '
        '-------------------------------------------------------------------- '

        Dim strInfoSec As String

        'Get the selected item from the list
        Try
            ' Items(-1) throws when nothing is selected, and the catch turns that into a silent
            ' return.
            strInfoSec = lstFileList.Items(lstFileList.SelectedIndex)
        Catch ex As Exception
            Exit Sub
        End Try

        'If this is an empty item then exit.
        If strInfoSec = "" Then Exit Sub

        'Extract the name and sub directory name from the current selected item
        txtFileName.Text = rpU.SubstrBefore(rpU.SubstrAfter(strInfoSec, "   ("), ")") & "\" & rpU.SubstrBefore(strInfoSec, "   (")

    End Sub
    Public Property FileWayCaption As String
        Get
            '*** FILE WAY CAPTION ***
            FileWayCaption = lblFileWayCaption.Text
        End Get
        Set(ByVal Value As String)
            lblFileWayCaption.Text = Value
        End Set
    End Property
    Public Property FileListCaption As String
        Get
            '*** FILE LIST CAPTION ***
            FileListCaption = lblFileListCaption.Text
        End Get
        Set(ByVal Value As String)
            lblFileListCaption.Text = Value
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
    Public Property FileName As String
        Get
            '*** SOURCE FILE NAME ***
            FileName = txtFileName.Text
        End Get
        Set(ByVal Value As String)
            txtFileName.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Passed as the filter to the browse dialog. Cleared by Create.
    ''' </summary>
    Public Property FileFilter As String
        Get
            '*** SOURCE FILE FILTER ***
            FileFilter = mstrFileFilter
        End Get
        Set(ByVal Value As String)
            mstrFileFilter = Value
        End Set
    End Property
    ''' <summary>
    ''' Appended to the browse dialog caption. Cleared by Create.
    ''' </summary>
    Public Property FileTypeName As String
        Get
            '*** SOURCE FILE TYPE OR NAME STRING ***
            FileTypeName = mstrFileTypeName
        End Get
        Set(ByVal Value As String)
            mstrFileTypeName = Value
        End Set
    End Property
    ''' <summary>
    ''' Items added or removed directly on this list box are not written to XML. They also shift the
    ''' row-to-node indexes that Delete relies on.
    ''' </summary>
    Public ReadOnly Property FileList As System.Windows.Forms.ListBox
        Get
            FileList = lstFileList
        End Get
    End Property



    '****************************************************** '
    '           XML LINKER ROUTINES                         '
    '****************************************************** '
    Public Sub SetFileListRef(ByRef objParentNode As MSXML2.IXMLDOMNode, ByRef strItemNodeName As String)
        '--------------------------------------------------------------------- '
        ' This routine links the passed XML document node that represents the '
        ' file list and it populates a list box object with                  '
        ' those items.                                                       '
        '--------------------------------------------------------------------- '

        Dim li As Short
        ' Counts the nodes removed so far; li - li2 is the current node's position in the
        ' re-queried list. With four nodes where the second fails, li = 1 removes it and li2
        ' becomes 1, so li = 2 then reads position 1, which holds the original third node.
        Dim li2 As Short
        Dim strFileItem As String
        Dim blnResult As Boolean

        'Set that the source references have not been set... in order to not force
        'overwrites when getting the text into the source list
        mblnSourceSet = False

        'Set the objects reference
        mobjParentNode = objParentNode

        mstrXMLItemNodeName = strItemNodeName

        'Create the node list object reference
        Call SetSourceList()

        'Clear out the list box
        lstFileList.Items.Clear()

        'loop through the node items and add them to the list
        li2 = 0
        ' The upper bound is taken once from the original count, so every original node is visited
        ' even as failures shrink the list. mblnSourceSet is False here, so AddFileItem fills only
        ' the list box and appends no duplicate node. The flag turns on only after the loop, and
        ' from then on each Add and Delete is written to XML.
        For li = 0 To (mobjSourceList.length - 1)

            'Get the item from the document
            strFileItem = mobjSourceList(li - li2).text

            'If the document item is null then set the update string to a space so that it won't be deleted
            If strFileItem = "" Then strFileItem = " "

            ' An empty node becomes a single space, which is under three characters. AddFileItem
            ' therefore rejects it, with its message, and the node is removed below like any other
            ' entry that fails the checks.
            blnResult = AddFileItem(strFileItem)

            'add the new item to the list
            If blnResult = False Then
                'Since the add routine did not succeed then probably the source data text
                'has changed, so remove the node object and udpate the nodelist object
                objParentNode.removeChild(mobjSourceList(li - li2))

                'Update the reference
                Call SetSourceList()

                'Increment back the indexing since we removed an element
                li2 = li2 + 1

            End If

        Next li

        'set that the source references have been set
        mblnSourceSet = True

    End Sub
    ''' <summary>
    ''' Re-queries the children named mstrXMLItemNodeName under the parent. It is called after every
    ''' append or removal so that mobjSourceList positions keep matching the list box rows.
    ''' </summary>
    Private Sub SetSourceList()
        mobjSourceList = mobjParentNode.selectNodes(mstrXMLItemNodeName)
    End Sub

End Class
