' Fills the task form's selector controls (text boxes, text areas, combos, lists and checkboxes)
' from XML value elements or plain strings, and converts between a list position and the value
' stored for it in the per-box XML node lists. Each routine that writes into controls saves
' mblnDrivers, clears it, and restores it afterwards, so handlers gated on that flag, such as the
' selector button clicks at the end, do nothing meanwhile. Tool labels, the watch-folder setup
' that starts a polling timer, and hiding tools when ToolsOpened becomes False are also handled
' here. Under Option Compare Text every string comparison below, including box-type cases and
' value matching, ignores case.
Option Compare Text

Partial Friend Class frmTools
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads "source-no" and "source-type" from the value element and shows its text in the
    ''' matching selector; nothing is done when no tool task element is active.
    ''' </summary>
    Public Sub ReadTaskFormSingleValue(ByRef objValElm As MSXML2.IXMLDOMElement)
        Dim intNo As Short
        Dim blnDrivers As Boolean

        ' This return comes before the flag is touched, so there is nothing to restore.
        If ftTransfer.fTools.data.Settings.ActualToolTaskElem Is Nothing Then Return

        blnDrivers = mblnDrivers
        mblnDrivers = False

        ' A failing lookup or assignment only skips that statement, so the final restore of
        ' mblnDrivers still runs.
        On Error Resume Next
        'set source no as integer
        intNo = rpU.ConvAttrToInt(objValElm, "source-no")
        'depennding on node type show the value in appropriate selector
        Select Case objValElm.getAttribute("source-type")
            Case "text"
                SelectTxt(intNo).Text = objValElm.text
            Case "textarea"
                ' XML parsing turns line breaks into LF alone, while a multiline TextBox needs
                ' CRLF to show separate lines.
                SelectTxa(intNo).Text = Replace(objValElm.text, vbLf, vbCrLf)
            Case "combo"
                ' GetListIndex gives -1 when the text is not found, which clears the selection.
                SelectCmb(intNo).SelectedIndex = GetListIndex("combo", intNo, objValElm.text)
            Case "list"
                SelectLst(intNo).SelectedIndex = GetListIndex("list", intNo, objValElm.text)
            Case "check"
                ' "true" in any case checks the box; any other text unchecks it.
                SelectChk(intNo).CheckState = IIf(objValElm.text = "true", 1, 0)
        End Select
        mblnDrivers = blnDrivers
    End Sub


    ''' <summary>
    ''' Same dispatch as ReadTaskFormSingleValue, but takes type, number and value from the caller,
    ''' and text-area values are assigned without line-end conversion.
    ''' </summary>
    Public Sub SetBoxValue(ByRef strBoxType As String, ByRef intNo As Short, ByRef strValue As String)
        Dim blnDrivers As Boolean

        blnDrivers = mblnDrivers
        mblnDrivers = False

        On Error Resume Next
        ' An unknown box type leaves every control unchanged.
        Select Case strBoxType
            Case "text"
                SelectTxt(intNo).Text = strValue
            Case "textarea"
                SelectTxa(intNo).Text = strValue
            Case "combo"
                SelectCmb(intNo).SelectedIndex = GetListIndex(strBoxType, intNo, strValue)
            Case "list"
                SelectLst(intNo).SelectedIndex = GetListIndex(strBoxType, intNo, strValue)
            Case "check"
                SelectChk(intNo).CheckState = IIf(strValue = "true", 1, 0)
        End Select
        mblnDrivers = blnDrivers

    End Sub

    ''' <summary>
    ''' Shows at most 12 tools, one per call, and records each tool's name in the slot with the
    ''' label's number so ToolSelectDriver can find it from that number.
    ''' </summary>
    Private Sub ShowToolLblAsNextBy(ByRef objToolElm As MSXML2.IXMLDOMElement)
        'if visible count is less than max
        If mintVisibleToolCount >= 12 Or objToolElm Is Nothing Then Return
        'increase visible tools count
        mintVisibleToolCount = mintVisibleToolCount + 1
        ' The counter is raised first, so the first tool fills label 1; with three shown, the next
        ' goes to label 4.
        With SelectToolLbl(mintVisibleToolCount)
            .Visible = True
            'show label
            .Text = rpU.GetAttribute(objToolElm, "label")
            'show name on list
            mstrToolNameList(mintVisibleToolCount) = rpU.GetAttribute(objToolElm, "name")
        End With
    End Sub

    ''' <summary>
    ''' Returns the zero-based position of strValue in the node list of combo 1-5 or list 1-2, or
    ''' -1. If type slot 0 is "element" and slot 1 holds a name other than "[text]", that attribute
    ''' is compared, e.g. slot 1 "id" matches nodes by their id attribute; otherwise node text is
    ''' compared.
    ''' </summary>
    Private Function GetListIndex(ByRef strBoxType As String, ByRef intNo As Short, ByRef strValue As String) As Integer
        Dim strAttr As String
        Dim lngIndex As Integer
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim objNdNam As MSXML2.IXMLDOMNode

        strAttr = ""
        lngIndex = -1

        ' An empty value or a number below 1 means no selection.
        If strValue = "" Then Return lngIndex
        If intNo < 1 Then Return lngIndex

        'get attribute name and node list object
        Select Case strBoxType
            Case "combo"
                ' Numbers above 5 for combos, and above 2 for lists, are rejected before the
                ' arrays are indexed.
                If intNo > 5 Then Return lngIndex
                objNdLst = mobjNdLstCmb(intNo)
                If mobjNdLstTypeCmb(intNo, 0) = "element" And
                    mobjNdLstTypeCmb(intNo, 1) <> "[text]" And
                    mobjNdLstTypeCmb(intNo, 1) <> "" Then strAttr = mobjNdLstTypeCmb(intNo, 1)
            Case "list"
                If intNo > 2 Then Return lngIndex
                objNdLst = mobjNdLstLst(intNo)
                If mobjNdLstTypeLst(intNo, 0) = "element" And
                    mobjNdLstTypeLst(intNo, 1) <> "[text]" And
                    mobjNdLstTypeLst(intNo, 1) <> "" Then strAttr = mobjNdLstTypeLst(intNo, 1)
        End Select

        ' A box type other than "combo" or "list" never sets the node list, so it ends here with
        ' -1.
        If objNdLst Is Nothing Then Return lngIndex

        ' The index is raised before comparing, so the first node yields 0, the value assigned to
        ' SelectedIndex.
        For Each objNdNam In objNdLst
            lngIndex = lngIndex + 1
            If strAttr = "" Then
                If objNdNam.text = strValue Then Return lngIndex
            Else
                If rpU.GetAttribute(objNdNam, strAttr) = strValue Then Return lngIndex
            End If
        Next objNdNam
        'nie znalazłem, zwroc -1
        Return -1
    End Function


    ''' <summary>
    ''' Reverse of GetListIndex: gives the stored value for a list position, falling back to the
    ''' item text shown in the box.
    ''' </summary>
    Private Function GetListValue(ByRef strBoxType As String, ByRef intNo As Short, ByRef lngIndex As Integer) As String
        'zwraca wartosc z listy na zadanym miejscu
        Dim strAttr As String
        Dim strBoxText As String
        Dim cmbBox As ComboBox
        Dim lstBox As ListBox
        Dim lstSort(2) As String
        Dim objNdLst As MSXML2.IXMLDOMNodeList

        GetListValue = ""
        GetListValue = ""
        ' Negative positions, such as -1 for no selection, give an empty string.
        If lngIndex < 0 Then Return GetListValue

        Select Case strBoxType
            Case "combo"
                cmbBox = SelectCmb(intNo)
                If cmbBox Is Nothing Then Return GetListValue
                ' A position beyond the box's current SelectedIndex gives an empty string.
                If cmbBox.SelectedIndex < lngIndex Then Return GetListValue
                strBoxText = cmbBox.Items(lngIndex)
                objNdLst = mobjNdLstCmb(intNo)
                lstSort(0) = mobjNdLstTypeCmb(intNo, 0)
                lstSort(1) = mobjNdLstTypeCmb(intNo, 1)
                lstSort(2) = mobjNdLstTypeCmb(intNo, 2)
            Case "list"
                lstBox = SelectLst(intNo)
                If lstBox Is Nothing Then Return GetListValue
                If lstBox.SelectedIndex < lngIndex Then Return GetListValue
                strBoxText = lstBox.Items(lngIndex)
                objNdLst = mobjNdLstLst(intNo)
                lstSort(0) = mobjNdLstTypeLst(intNo, 0)
                lstSort(1) = mobjNdLstTypeLst(intNo, 1)
                lstSort(2) = mobjNdLstTypeLst(intNo, 2)
            Case Else
                Return GetListValue
        End Select
        'ominiecie sytuacji, gdy zapisalismy liste podczas wybor z kodu
        If objNdLst Is Nothing Then Return strBoxText
        If lngIndex >= objNdLst.length Then Return strBoxText

        ' Element lists take slot 1 first: "[text]" gives node text, another name gives that
        ' attribute; if slot 1 is empty, slot 2 is tried the same way. E.g. slot 1 "" and slot 2
        ' "code" returns the node's code attribute. Any empty result is replaced by the shown item
        ' text.
        If lstSort(0) = "element" Then
            If lstSort(1) = "[text]" Then
                GetListValue = objNdLst(lngIndex).text
            ElseIf lstSort(1) <> "" Then
                GetListValue = rpU.GetAttribute(objNdLst(lngIndex), lstSort(1))
            Else
                If lstSort(2) = "[text]" Then
                    GetListValue = objNdLst(lngIndex).text
                ElseIf lstSort(2) <> "" Then
                    GetListValue = rpU.GetAttribute(objNdLst(lngIndex), lstSort(2))
                End If
            End If

        Else
            GetListValue = objNdLst(lngIndex).text
        End If
        'jesli zwróciliśmy pusty tekst, to zróbmy sobie fallback na wstawianą wartość
        If GetListValue = "" And strBoxText <> "" Then GetListValue = strBoxText
    End Function

    ''' <summary>
    ''' Requests activation of the tool whose name ShowToolLblAsNextBy stored for this label;
    ''' numbers outside 0-12 are ignored.
    ''' </summary>
    Private Sub ToolSelectDriver(ByRef intLblNo As Short)
        If intLblNo < 0 Or intLblNo > 12 Then Return
        'store name in task
        ftTransfer.fTools.ActivateToolRequest(mstrToolNameList(intLblNo))
    End Sub


    ''' <summary>
    ''' The timer is off while CheckWatchFolder runs, so ticks cannot start another check before it
    ''' ends.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        If ftTransfer.fTools.WatchFolder = "" Then Return
        Timer1.Enabled = False
        ftTransfer.fTools.CheckWatchFolder()
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Steps run in order: default folder, folder dialog, folder preparation, "request-backup"
    ''' subfolder, server login; any failure returns before the timer starts, and only the first two
    ''' show a message.
    ''' </summary>
    Private Sub cmdWatchFolder_Click(sender As Object, e As System.EventArgs) Handles cmdWatchFolder.Click
        'ustaw domyslny folder
        If ftTransfer.fTools.WatchFolder = "" Then ftTransfer.fTools.WatchFolder = ftTransfer.fTools.data.Settings.GenWatchFolder
        frmMain.ToolsFolderSelect.SelectedFolder = ftTransfer.fTools.WatchFolder

        ' Cancelling still leaves WatchFolder holding the default set above.
        If frmMain.ToolsFolderSelect.ShowSpec(True) = False Then Return

        ftTransfer.fTools.WatchFolder = frmMain.ToolsFolderSelect.SelectedFolder

        If rpU.PrepareFolder(ftTransfer.fTools.WatchFolder) = False Then
            MyMsgBox(ftLang("frmALL", 2, 1, 1, False), vbOKOnly, "")
            Return
        End If
        'sprawdz / zrób podkatalog "request-backup"
        If rpU.MakeFolderWay(ftTransfer.fTools.WatchFolder & "\request-backup", False, False) = False Then
            MyMsgBox(ftLang("frmALL", 2, 2, 1, False), vbOKOnly, "")
            Return
        End If
        '3 - zaloguj sie na serwerach
        If ftTransfer.fTools.ServerLogin() = False Then Return
        '4 - wl. timer
        Timer1.Enabled = True
        '5 - wyse opis, ze narzedzia czytaja z podfolderow "request" i "request-backup"
        lblStartInstruction.Text = ftLang("frmALL", 2, 3, 1, False)
        ' Shows a caption with the watch folder path on the next line.
        lblWatchFld.Text = ftLang("frmALL", 2, 4, 1, False) & vbCrLf & ftTransfer.fTools.WatchFolder
        lblWatchFld.Visible = True
    End Sub


    ''' <summary>
    ''' Reads the value from the shared data object on every access.
    ''' </summary>
    Private ReadOnly Property PanIdxW10() As Double
        'bufor przechowujacy rzeczywiste wartosci szerokosci i wysokosci panelu
        Get
            PanIdxW10 = ftTransfer.fTools.data.PanelIndexW10
        End Get
    End Property
    Private ReadOnly Property PanIdxH10() As Double
        Get
            PanIdxH10 = ftTransfer.fTools.data.PanelIndexH10
        End Get
    End Property

    Private Sub btnMinimalize_Click(sender As Object, e As System.EventArgs) Handles btnMinimalize.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnClose_Click(sender As Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resets the visible-tool counter so the next ShowToolLblAsNextBy begins at label 1, clears
    ''' the active tool name, and hides all options with driver handling suspended.
    ''' </summary>
    Private Sub HideTools()

        Dim blnDrivers As Boolean

        blnDrivers = mblnDrivers
        mblnDrivers = False

        mintVisibleToolCount = 0
        ftTransfer.fTools.data.Settings.ActualToolName = ""
        HideAllOptions()
        lblInfo.Text = ""

        mblnDrivers = blnDrivers

    End Sub

    ''' <summary>
    ''' Setting False also hides the tools; setting True only stores the flag.
    ''' </summary>
    Friend Property ToolsOpened() As Boolean
        Get
            ToolsOpened = mblnOpened
        End Get
        Set(ByVal value As Boolean)
            mblnOpened = value
            If mblnOpened = False Then HideTools()
        End Set
    End Property


    ''' <summary>
    ''' Selector buttons A1-A4 and B1-B4 forward their group and number to DriverOn only while
    ''' mblnDrivers is True, so clicks during value loading are ignored.
    ''' </summary>
    Private Sub cmdSelectorA1_Click(sender As Object, e As System.EventArgs) Handles cmdSelectorA1.Click
        If mblnDrivers = False Then Return
        ftTransfer.fTools.DriverOn("selector:A", 1, "click", "")
    End Sub

    Private Sub cmdSelectorA2_Click(sender As Object, e As System.EventArgs) Handles cmdSelectorA2.Click
        If mblnDrivers = False Then Return
        ftTransfer.fTools.DriverOn("selector:A", 2, "click", "")
    End Sub

    Private Sub cmdSelectorA3_Click(sender As Object, e As System.EventArgs) Handles cmdSelectorA3.Click
        If mblnDrivers = False Then Return
        ftTransfer.fTools.DriverOn("selector:A", 3, "click", "")
    End Sub

    Private Sub cmdSelectorA4_Click(sender As Object, e As System.EventArgs) Handles cmdSelectorA4.Click
        If mblnDrivers = False Then Return
        ftTransfer.fTools.DriverOn("selector:A", 4, "click", "")
    End Sub

    Private Sub cmdSelectorB1_Click(sender As Object, e As System.EventArgs) Handles cmdSelectorB1.Click
        If mblnDrivers = False Then Return
        ftTransfer.fTools.DriverOn("selector:B", 1, "click", "")
    End Sub

    Private Sub cmdSelectorB2_Click(sender As Object, e As System.EventArgs) Handles cmdSelectorB2.Click
        If mblnDrivers = False Then Return
        ftTransfer.fTools.DriverOn("selector:B", 2, "click", "")
    End Sub

    Private Sub cmdSelectorB3_Click(sender As Object, e As System.EventArgs) Handles cmdSelectorB3.Click
        If mblnDrivers = False Then Return
        ftTransfer.fTools.DriverOn("selector:B", 3, "click", "")
    End Sub

    Private Sub cmdSelectorB4_Click(sender As Object, e As System.EventArgs) Handles cmdSelectorB4.Click
        If mblnDrivers = False Then Return
        ftTransfer.fTools.DriverOn("selector:B", 4, "click", "")
    End Sub

End Class
