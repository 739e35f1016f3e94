' Connects the tools form's controls to the fTools object. Numbered lookup functions turn a
' 1-based index into the matching label, text box, combo, check box, list or button. Event
' handlers pass each user action to fTools as a control kind, an index, an event name and a value
' string. Every handler that forwards to fTools first checks mblnDrivers, which stays False until
' the first Activated event has run fTools.Init; the server-list handler clears it while it
' reloads. Load must run before Activated, because Load creates fTools and computes the panel
' scale factors, while selector buttons are addressed by three-digit codes that convert to and
' from a text form such as "A3:file-ref". Option Compare Text makes every string comparison in
' this file case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Friend Class frmTools
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the tool label for 1 to 12. Any other number leaves the function result at its
    ''' default, Nothing, so callers must check for that before using it.
    ''' </summary>
    Function SelectToolLbl(ByRef intNo As Short) As Label

        Select Case intNo
            Case 1 : SelectToolLbl = lblTool01
            Case 2 : SelectToolLbl = lblTool02
            Case 3 : SelectToolLbl = lblTool03
            Case 4 : SelectToolLbl = lblTool04
            Case 5 : SelectToolLbl = lblTool05
            Case 6 : SelectToolLbl = lblTool06
            Case 7 : SelectToolLbl = lblTool07
            Case 8 : SelectToolLbl = lblTool08
            Case 9 : SelectToolLbl = lblTool09
            Case 10 : SelectToolLbl = lblTool10
            Case 11 : SelectToolLbl = lblTool11
            Case 12 : SelectToolLbl = lblTool12
        End Select

    End Function


    ''' <summary>
    ''' Same pattern for the 14 option text boxes. The range 1 to 14 matches the upper bound that
    ''' SetSelectorTxtBoxNo accepts for a linked text box.
    ''' </summary>
    Function SelectTxt(ByRef intNo As Short) As TextBox

        Select Case intNo
            Case 1 : SelectTxt = txtOption01
            Case 2 : SelectTxt = txtOption02
            Case 3 : SelectTxt = txtOption03
            Case 4 : SelectTxt = txtOption04
            Case 5 : SelectTxt = txtOption05
            Case 6 : SelectTxt = txtOption06
            Case 7 : SelectTxt = txtOption07
            Case 8 : SelectTxt = txtOption08
            Case 9 : SelectTxt = txtOption09
            Case 10 : SelectTxt = txtOption10
            Case 11 : SelectTxt = txtOption11
            Case 12 : SelectTxt = txtOption12
            Case 13 : SelectTxt = txtOption13
            Case 14 : SelectTxt = txtOption14
        End Select

    End Function


    ''' <summary>
    ''' Takes the selector number, which is the tens digit, from a code in 100 to 299. For example,
    ''' 132 gives 3 and 241 gives 4. Codes below 100 or from 300 up return 0, and so do codes 100 to
    ''' 109, which no selector lookup accepts.
    ''' </summary>
    Private Function GetSelectorNoFromCode(ByRef intCode As Short) As Short

        GetSelectorNoFromCode = 0

        If intCode < 100 Then Exit Function
        ' The division is done in Decimal and then floored, so the units digit is dropped rather
        ' than rounded: 159 gives (159-100)/10 = 5.9, which becomes 5, not 6.
        If intCode < 200 Then _
            GetSelectorNoFromCode = System.Math.Floor(CDec(intCode - 100) / 10) : Exit Function
        If intCode < 300 Then _
            GetSelectorNoFromCode = System.Math.Floor(CDec(intCode - 200) / 10) : Exit Function

    End Function
    ''' <summary>
    ''' Resolves a code to a selector button, using bank A for 100-199 and bank B for 200-299. For
    ''' example, 132 gives cmdSelectorA3 and 241 gives cmdSelectorB4. Codes below 100 or from 300 up
    ''' give Nothing, and so do codes whose tens digit is outside 1-4, such as 150.
    ''' </summary>
    Function SelectTxS(ByRef intCode As Short) As Button

        If intCode < 100 Then Exit Function
        If intCode < 200 Then SelectTxS = SelectTSA(GetSelectorNoFromCode(intCode)) : Exit Function
        If intCode < 300 Then SelectTxS = SelectTSB(GetSelectorNoFromCode(intCode)) : Exit Function

    End Function
    ''' <summary>
    ''' Bank A selectors 1 to 4. Any other number gives Nothing.
    ''' </summary>
    Function SelectTSA(ByRef intNo As Short) As Button

        Select Case intNo
            Case 1 : SelectTSA = cmdSelectorA1
            Case 2 : SelectTSA = cmdSelectorA2
            Case 3 : SelectTSA = cmdSelectorA3
            Case 4 : SelectTSA = cmdSelectorA4
        End Select

    End Function
    ''' <summary>
    ''' Bank B counterpart of SelectTSA, with the same range 1 to 4.
    ''' </summary>
    Function SelectTSB(ByRef intNo As Short) As Button

        Select Case intNo
            Case 1 : SelectTSB = cmdSelectorB1
            Case 2 : SelectTSB = cmdSelectorB2
            Case 3 : SelectTSB = cmdSelectorB3
            Case 4 : SelectTSB = cmdSelectorB4
        End Select

    End Function
    ''' <summary>
    ''' Labels paired with the 14 option text boxes, numbered the same way as SelectTxt.
    ''' </summary>
    Function SelectTxtLbl(ByRef intNo As Short) As Label

        Select Case intNo
            Case 1 : SelectTxtLbl = lblOptionTxt01
            Case 2 : SelectTxtLbl = lblOptionTxt02
            Case 3 : SelectTxtLbl = lblOptionTxt03
            Case 4 : SelectTxtLbl = lblOptionTxt04
            Case 5 : SelectTxtLbl = lblOptionTxt05
            Case 6 : SelectTxtLbl = lblOptionTxt06
            Case 7 : SelectTxtLbl = lblOptionTxt07
            Case 8 : SelectTxtLbl = lblOptionTxt08
            Case 9 : SelectTxtLbl = lblOptionTxt09
            Case 10 : SelectTxtLbl = lblOptionTxt10
            Case 11 : SelectTxtLbl = lblOptionTxt11
            Case 12 : SelectTxtLbl = lblOptionTxt12
            Case 13 : SelectTxtLbl = lblOptionTxt13
            Case 14 : SelectTxtLbl = lblOptionTxt14
        End Select

    End Function
    ''' <summary>
    ''' Three txa text boxes numbered 1 to 3. Any other number gives Nothing.
    ''' </summary>
    Function SelectTxa(ByRef intNo As Short) As TextBox

        Select Case intNo
            Case 1 : SelectTxa = txaOption01
            Case 2 : SelectTxa = txaOption02
            Case 3 : SelectTxa = txaOption03
        End Select

    End Function
    ''' <summary>
    ''' Labels for the three txa boxes, using the same numbering as SelectTxa.
    ''' </summary>
    Function SelectTxaLbl(ByRef intNo As Short) As Label

        Select Case intNo
            Case 1 : SelectTxaLbl = lblOptionTxa01
            Case 2 : SelectTxaLbl = lblOptionTxa02
            Case 3 : SelectTxaLbl = lblOptionTxa03
        End Select

    End Function


    ''' <summary>
    ''' Five combo boxes, numbered the same as the indexes their SelectedIndexChanged handlers pass
    ''' to DriverOn.
    ''' </summary>
    Function SelectCmb(ByRef intNo As Short) As ComboBox

        Select Case intNo
            Case 1 : SelectCmb = cmbOption01
            Case 2 : SelectCmb = cmbOption02
            Case 3 : SelectCmb = cmbOption03
            Case 4 : SelectCmb = cmbOption04
            Case 5 : SelectCmb = cmbOption05
        End Select

    End Function
    ''' <summary>
    ''' Fourteen check boxes, numbered the same as the indexes their CheckStateChanged handlers
    ''' send.
    ''' </summary>
    Function SelectChk(ByRef intNo As Short) As CheckBox

        Select Case intNo
            Case 1 : SelectChk = chkOption01
            Case 2 : SelectChk = chkOption02
            Case 3 : SelectChk = chkOption03
            Case 4 : SelectChk = chkOption04
            Case 5 : SelectChk = chkOption05
            Case 6 : SelectChk = chkOption06
            Case 7 : SelectChk = chkOption07
            Case 8 : SelectChk = chkOption08
            Case 9 : SelectChk = chkOption09
            Case 10 : SelectChk = chkOption10
            Case 11 : SelectChk = chkOption11
            Case 12 : SelectChk = chkOption12
            Case 13 : SelectChk = chkOption13
            Case 14 : SelectChk = chkOption14
        End Select

    End Function
    ''' <summary>
    ''' Labels for the five combo boxes, numbered as in SelectCmb.
    ''' </summary>
    Function SelectCmbLbl(ByRef intNo As Short) As Label

        Select Case intNo
            Case 1 : SelectCmbLbl = lblOptionCmb01
            Case 2 : SelectCmbLbl = lblOptionCmb02
            Case 3 : SelectCmbLbl = lblOptionCmb03
            Case 4 : SelectCmbLbl = lblOptionCmb04
            Case 5 : SelectCmbLbl = lblOptionCmb05
        End Select

    End Function
    ''' <summary>
    ''' Two list boxes. Any number other than 1 or 2 gives Nothing.
    ''' </summary>
    Function SelectLst(ByRef intNo As Short) As ListBox

        Select Case intNo
            Case 1 : SelectLst = lstOption01
            Case 2 : SelectLst = lstOption02
        End Select

    End Function
    Function SelectLstLbl(ByRef intNo As Short) As Label

        Select Case intNo
            Case 1 : SelectLstLbl = lblOptionLst01
            Case 2 : SelectLstLbl = lblOptionLst02
        End Select

    End Function
    ''' <summary>
    ''' Five option buttons, numbered the same as the indexes their Click handlers send as
    ''' "command".
    ''' </summary>
    Function SelectCmd(ByRef intNo As Short) As Button

        Select Case intNo
            Case 1 : SelectCmd = cmdOption01
            Case 2 : SelectCmd = cmdOption02
            Case 3 : SelectCmd = cmdOption03
            Case 4 : SelectCmd = cmdOption04
            Case 5 : SelectCmd = cmdOption05
        End Select

    End Function


    ''' <summary>
    ''' Forwards a combo selection to fTools as ("combo", 1, "click", value), where GetListValue
    ''' supplies the value from the combo number and the selected index. SelectedIndex is passed
    ''' unchanged, so it is -1 when the selection is cleared. The other four combo handlers differ
    ''' only in the number.
    ''' </summary>
    Private Sub cmbOption01_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles cmbOption01.SelectedIndexChanged

        ' Stops forwarding before initialisation and while the form is changing controls itself.
        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("combo", 1, "click", GetListValue("combo", 1, cmbOption01.SelectedIndex))

    End Sub
    Private Sub cmbOption02_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles cmbOption02.SelectedIndexChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("combo", 2, "click", GetListValue("combo", 2, cmbOption02.SelectedIndex))

    End Sub
    Private Sub cmbOption03_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles cmbOption03.SelectedIndexChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("combo", 3, "click", GetListValue("combo", 3, cmbOption03.SelectedIndex))

    End Sub
    Private Sub cmbOption04_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles cmbOption04.SelectedIndexChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("combo", 4, "click", GetListValue("combo", 4, cmbOption04.SelectedIndex))

    End Sub
    Private Sub cmbOption05_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles cmbOption05.SelectedIndexChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("combo", 5, "click", GetListValue("combo", 5, cmbOption05.SelectedIndex))

    End Sub
    ''' <summary>
    ''' Switches the server only in single mode, which is also the only mode in which Load makes the
    ''' list visible.
    ''' </summary>
    Private Sub cmbServerList_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles cmbServerList.SelectedIndexChanged

        If Not frmMain.ToolsSingleMode Then Exit Sub
        If Not mblnDrivers Then Exit Sub
        ' SelectedIndex is -1 when nothing is selected, and Items(-1) would throw.
        If cmbServerList.SelectedIndex < 0 Then Exit Sub

        ' Clearing the flag while SelectServerDriver runs keeps any control updates it makes from
        ' firing the DriverOn handlers. The flag is set back to True afterwards.
        mblnDrivers = False

        fTools.SelectServerDriver(cmbServerList.Items(cmbServerList.SelectedIndex))

        mblnDrivers = True

    End Sub

    ''' <summary>
    ''' All four task buttons follow one pattern. The button is disabled while the driver call runs
    ''' so it cannot be started a second time, then re-enabled, and then SelectLastInsertedTask is
    ''' called.
    ''' </summary>
    Private Sub cmdAddTask_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdAddTask.Click

        If Not mblnDrivers Then Exit Sub

        cmdAddTask.Enabled = False

        fTools.TaskAddDriver()

        cmdAddTask.Enabled = True

        ' This runs after the button is re-enabled. The same call follows duplicate, remove and
        ' rename as well.
        SelectLastInsertedTask()

    End Sub
    Private Sub cmdDuplicateTask_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdDuplicateTask.Click

        If Not mblnDrivers Then Exit Sub

        cmdDuplicateTask.Enabled = False

        fTools.TaskDuplicateDriver()

        cmdDuplicateTask.Enabled = True

        SelectLastInsertedTask()

    End Sub
    Private Sub cmdRemoveTask_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdRemoveTask.Click

        If Not mblnDrivers Then Exit Sub

        cmdRemoveTask.Enabled = False

        fTools.TaskRemoveDriver()

        cmdRemoveTask.Enabled = True

        SelectLastInsertedTask()

    End Sub
    Private Sub cmdRenameTask_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdRenameTask.Click

        If Not mblnDrivers Then Exit Sub

        cmdRenameTask.Enabled = False

        fTools.TaskRenameDriver()

        cmdRenameTask.Enabled = True

        SelectLastInsertedTask()

    End Sub
    ''' <summary>
    ''' Saves in two steps: first the current tool task through ActualToolTaskSave, then all
    ''' settings through Settings.Save. If the first step reports failure, the second is skipped,
    ''' and the button is re-enabled on every path.
    ''' </summary>
    Private Sub cmdSaveTask_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdSaveTask.Click

        If Not mblnDrivers Then Exit Sub

        cmdSaveTask.Enabled = False

        If Not fTools.data.Settings.ActualToolTaskSave() _
            Then cmdSaveTask.Enabled = True : Exit Sub

        If Not fTools.data.Settings.Save() _
            Then cmdSaveTask.Enabled = True : Exit Sub

        cmdSaveTask.Enabled = True

    End Sub


    ''' <summary>
    ''' Handles every activation of this form. Initialisation happens only on the first activation,
    ''' because mblnOpened guards it.
    ''' </summary>
    Private Sub frmMain_Activated(eventSender As Object, eventArgs As EventArgs) Handles Me.Activated

        If Not mblnOpened Then

            ' A failed Init ends the whole application with End, not just this form.
            If Not fTools.Init() Then End

            ' The label shows the program version and year, plus PanIdxW10 and PanIdxH10 rounded
            ' to three decimals, so 1.23456 is shown as 1.235.
            lblPrgVersion.Text = "verze: " & fTools.data.PrgVersion & " / " & fTools.data.PrgYear _
                      & "   (X-" & System.Math.Round(PanIdxW10, 3) & "/Y-" & System.Math.Round(PanIdxH10, 3) & ")"

            ' The drivers are switched on only after Init has succeeded. Because of this, no
            ' handler reaches fTools before it is initialised.
            mblnDrivers = True
            mblnOpened = True

        End If

        ' Outside single mode, the server address is refreshed on every activation. A changed
        ' frmMain.ToolsServerAddress therefore appears the next time the form is activated.
        If Not frmMain.ToolsSingleMode Then
            lblServerAddr.Text = frmMain.ToolsServerAddress
        End If

    End Sub
    ''' <summary>
    ''' Handles the close of this form, which has already happened at this point.
    ''' frmMain.ToolsTerminate is called only when CloseChangedTaskCheck(False) returns True.
    ''' </summary>
    Private Sub frmMain_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed

        If Not fTools.CloseChangedTaskCheck(False) Then Exit Sub
        frmMain.ToolsTerminate()

    End Sub

    ''' <summary>
    ''' Turns a code into the form "letter digit:kind". The sign is dropped and shorter numbers are
    ''' padded on the left with 1s. For example, 4 becomes "114", giving "A1:folder-ref"; 23 becomes
    ''' "123", giving "A2:doc-type"; and 241 gives "B4:folder-ref".
    ''' </summary>
    Private Function GetSelectorType(ByVal intCode As Short) As String
        Dim strTmp As String
        Dim chrA As String

        strTmp = CStr(System.Math.Abs(intCode))
        Select Case Len(strTmp)
            Case 1 : strTmp = "11" & strTmp
            Case 2 : strTmp = "1" & strTmp
            Case 3 ' // beze zmen
            ' Codes with four or five digits become an empty string, so every Mid below returns ""
            ' and the result is "X:xxxxx".
            Case Else : strTmp = ""
        End Select

        chrA = Mid(strTmp, 1, 1)
        If chrA = "1" Then
            GetSelectorType = "A"
        ElseIf chrA = "2" Then
            GetSelectorType = "B"
        Else
            ' A hundreds digit other than 1 or 2 gives the letter X; for example, 341 gives
            ' "X4:branch-id".
            GetSelectorType = "X"
        End If
        GetSelectorType = GetSelectorType & Mid(strTmp, 2, 1)

        chrA = Mid(strTmp, 3, 1)
        If chrA = "1" Then
            GetSelectorType = GetSelectorType & ":branch-id"
        ElseIf chrA = "2" Then
            GetSelectorType = GetSelectorType & ":file-ref"
        ElseIf chrA = "3" Then
            GetSelectorType = GetSelectorType & ":doc-type"
        ElseIf chrA = "4" Then
            GetSelectorType = GetSelectorType & ":folder-ref"
        Else
            ' A units digit of 0 or 5-9 gives the kind xxxxx; for example, 130 gives "A3:xxxxx".
            GetSelectorType = GetSelectorType & ":xxxxx"
        End If


    End Function
    ''' <summary>
    ''' This is the inverse of GetSelectorType: "A3:file-ref" gives 100 + 3*10 + 2 = 132. Any
    ''' leading letter other than A or B gives a base of 900, and a kind outside the four names adds
    ''' 0. Under Option Compare Text, "a3:File-Ref" gives 132 as well.
    ''' </summary>
    Private Function GetSelectorCode(ByVal strType As String) As Short
        Dim strTmp As String
        Dim chrA As String

        If strType = "" Then Return 0

        chrA = Mid(strType, 1, 1)
        If chrA = "A" Then
            GetSelectorCode = 100
        ElseIf chrA = "B" Then
            GetSelectorCode = 200
        Else
            GetSelectorCode = 900
        End If

        ' The second character is converted by rpU.ConvStrToInt and weighted by 10, so it becomes
        ' the tens digit of the code.
        GetSelectorCode = GetSelectorCode + rpU.ConvStrToInt(Mid(strType, 2, 1)) * 10

        ' The text after the colon is compared against the same four kind names that
        ' GetSelectorType writes.
        strTmp = rpU.SubstrAfter(strType, ":")

        If strTmp = "branch-id" Then
            GetSelectorCode = GetSelectorCode + 1
        ElseIf strTmp = "file-ref" Then
            GetSelectorCode = GetSelectorCode + 2
        ElseIf strTmp = "doc-type" Then
            GetSelectorCode = GetSelectorCode + 3
        ElseIf strTmp = "folder-ref" Then
            GetSelectorCode = GetSelectorCode + 4
        Else
            GetSelectorCode = GetSelectorCode + 0
        End If

    End Function
    ''' <summary>
    ''' Returns the number of the text box linked to selector intNo in bank A or B. strType is
    ''' compared as a whole, so only "A" or "B" match; a full type such as "A3:file-ref" gives 0.
    ''' Selector numbers outside 1-4 also give 0.
    ''' </summary>
    Function GetSelectorTxtBoxNo(ByVal strType As String, ByVal intNo As Short) As Short
        Dim chrA As String

        GetSelectorTxtBoxNo = 0
        If intNo <= 0 Or intNo > 4 Then Exit Function

        chrA = strType
        If chrA = "A" Then
            GetSelectorTxtBoxNo = mintTxtForSelcA(intNo)
        ElseIf chrA = "B" Then
            GetSelectorTxtBoxNo = mintTxtForSelcB(intNo)
        End If

    End Function
    ''' <summary>
    ''' Stores the link that GetSelectorTxtBoxNo reads back. A selector number outside 1-4 is
    ''' ignored, and a bank other than A or B stores nothing.
    ''' </summary>
    Sub SetSelectorTxtBoxNo(ByVal strType As String, ByVal intNo As Short, ByVal intTxtNo As Short)
        Dim chrA As String


        If intNo <= 0 Or intNo > 4 Then Exit Sub

        ' A text box number outside 0-14 is stored as 0, so 15 becomes 0. The range 1-14 matches
        ' the boxes that SelectTxt can return.
        If intTxtNo < 0 Or intTxtNo > 14 Then intTxtNo = 0

        chrA = strType
        If chrA = "A" Then
            mintTxtForSelcA(intNo) = intTxtNo
        ElseIf chrA = "B" Then
            mintTxtForSelcB(intNo) = intTxtNo
        End If

    End Sub

    ''' <summary>
    ''' Sends "true" only when the box is Checked; Unchecked and Indeterminate both send "false".
    ''' The other 13 check handlers differ only in the number.
    ''' </summary>
    Private Sub chkOption01_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption01.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 1, "click", IIf(chkOption01.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption02_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption02.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 2, "click", IIf(chkOption02.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption03_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption03.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 3, "click", IIf(chkOption03.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption04_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption04.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 4, "click", IIf(chkOption04.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption05_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption05.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 5, "click", IIf(chkOption05.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption06_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption06.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 6, "click", IIf(chkOption06.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption07_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption07.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 7, "click", IIf(chkOption07.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption08_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption08.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 8, "click", IIf(chkOption08.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption09_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption09.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 9, "click", IIf(chkOption09.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption10_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption10.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 10, "click", IIf(chkOption10.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption11_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption11.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 11, "click", IIf(chkOption11.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption12_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption12.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 12, "click", IIf(chkOption12.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption13_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption13.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 13, "click", IIf(chkOption13.CheckState = CheckState.Checked, "true", "false"))

    End Sub
    Private Sub chkOption14_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkOption14.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.DriverOn("check", 14, "click", IIf(chkOption14.CheckState = CheckState.Checked, "true", "false"))

    End Sub

    ''' <summary>
    ''' Option buttons send an empty value. Each button is disabled while DriverOn runs and
    ''' re-enabled afterwards, the same as the task buttons.
    ''' </summary>
    Private Sub cmdOption01_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdOption01.Click

        If Not mblnDrivers Then Exit Sub

        cmdOption01.Enabled = False

        fTools.DriverOn("command", 1, "click", "")

        cmdOption01.Enabled = True

    End Sub
    Private Sub cmdOption02_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdOption02.Click

        If Not mblnDrivers Then Exit Sub

        cmdOption02.Enabled = False

        fTools.DriverOn("command", 2, "click", "")

        cmdOption02.Enabled = True

    End Sub
    Private Sub cmdOption03_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdOption03.Click

        If Not mblnDrivers Then Exit Sub

        cmdOption03.Enabled = False

        fTools.DriverOn("command", 3, "click", "")

        cmdOption03.Enabled = True

    End Sub
    Private Sub cmdOption04_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdOption04.Click

        If Not mblnDrivers Then Exit Sub

        cmdOption04.Enabled = False

        fTools.DriverOn("command", 4, "click", "")

        cmdOption04.Enabled = True

    End Sub
    Private Sub cmdOption05_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdOption05.Click

        If Not mblnDrivers Then Exit Sub

        cmdOption05.Enabled = False

        fTools.DriverOn("command", 5, "click", "")

        cmdOption05.Enabled = True

    End Sub
    ''' <summary>
    ''' Runs before the first Activated event and creates fTools, which Activated then initialises.
    ''' </summary>
    Private Sub frmMain_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        fTools = New CblvTlsMaster

        ' W is the picture width divided by W10WIDTH. H = W - (W-1)/2 = (W+1)/2, so H moves only
        ' half as far from 1 as W does. For example, a width twice W10WIDTH gives W = 2 and H =
        ' 1.5, and an equal width gives 1 for both.
        fTools.data.PanelIndexW10 = pctForm.Size.Width / W10WIDTH
        fTools.data.PanelIndexH10 = fTools.data.PanelIndexW10 - (fTools.data.PanelIndexW10 - 1) / 2

        ' Single mode shows the settings button and the server list and hides the address label;
        ' the other mode does the reverse.
        lblServerAddr.Visible = Not frmMain.ToolsSingleMode

        cmdGenSettings.Visible = frmMain.ToolsSingleMode
        cmbServerList.Visible = frmMain.ToolsSingleMode

    End Sub
    ''' <summary>
    ''' CBool on CheckState gives False for Unchecked (0) and True for both Checked (1) and
    ''' Indeterminate (2).
    ''' </summary>
    Private Sub chkWriteProtocolFile_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkWriteProtocolFile.CheckStateChanged

        If Not mblnDrivers Then Exit Sub

        fTools.ToWriteProtocolRequest(CBool(chkWriteProtocolFile.CheckState))

    End Sub

    ''' <summary>
    ''' Each tool label click selects the tool with that label's number through ToolSelectDriver.
    ''' The handlers in this part cover labels 1 to 11.
    ''' </summary>
    Private Sub lblTool01_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool01.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(1)
    End Sub
    Private Sub lblTool02_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool02.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(2)
    End Sub
    Private Sub lblTool03_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool03.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(3)
    End Sub
    Private Sub lblTool04_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool04.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(4)
    End Sub
    Private Sub lblTool05_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool05.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(5)
    End Sub
    Private Sub lblTool06_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool06.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(6)
    End Sub
    Private Sub lblTool07_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool07.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(7)
    End Sub
    Private Sub lblTool08_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool08.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(8)
    End Sub
    Private Sub lblTool09_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool09.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(9)
    End Sub
    Private Sub lblTool10_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool10.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(10)
    End Sub
    Private Sub lblTool11_Click(eventSender As Object, eventArgs As EventArgs) Handles lblTool11.Click
        If Not mblnDrivers Then Exit Sub
        ToolSelectDriver(11)
    End Sub

End Class
