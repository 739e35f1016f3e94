' Provides the status-message log and the reset helpers of the tools form, along with more of its
' control fields. AddInfo appends one line per message to lblInfo, keeping a rolling window
' through the shared mintInfoCnt and mstrLastInfo fields, and can also copy each message into the
' protocol. HideAllOptions and ClearAllLists return the option area to a blank state: the first
' hides every option control, and the second drops the stored list and combo objects with their
' type strings. Option Compare Text makes the string = comparisons below case-insensitive.
Option Compare Text

Partial Friend Class frmTools
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles bind to these controls, and assigning a new
    ''' control to a field moves those handlers to it.
    ''' </summary>
    Public WithEvents cmdDuplicateTask As System.Windows.Forms.Button
    Public WithEvents cmdRemoveTask As System.Windows.Forms.Button
    Public WithEvents cmdRenameTask As System.Windows.Forms.Button
    Public WithEvents cmdAddTask As System.Windows.Forms.Button
    Public WithEvents chkOption13 As System.Windows.Forms.CheckBox
    Public WithEvents chkOption14 As System.Windows.Forms.CheckBox
    Public WithEvents cmdWatchFolder As System.Windows.Forms.Button
    Public WithEvents lblWatchFld As System.Windows.Forms.Label
    Public WithEvents lblTopBig As System.Windows.Forms.Label
    Public WithEvents lblServerAddr As System.Windows.Forms.Label
    Public WithEvents lblTool10 As System.Windows.Forms.Label
    Public WithEvents lblTool11 As System.Windows.Forms.Label
    Public WithEvents lblTool12 As System.Windows.Forms.Label
    Public WithEvents lblTool07 As System.Windows.Forms.Label
    Public WithEvents lblTool08 As System.Windows.Forms.Label
    Public WithEvents lblTool09 As System.Windows.Forms.Label
    Public WithEvents lblTool04 As System.Windows.Forms.Label
    Public WithEvents lblTool05 As System.Windows.Forms.Label
    Public WithEvents lblTool06 As System.Windows.Forms.Label
    Public WithEvents lblTool03 As System.Windows.Forms.Label
    Public WithEvents lblTool02 As System.Windows.Forms.Label
    Public WithEvents lblTool01 As System.Windows.Forms.Label
    Public WithEvents cmdSelectorA4 As System.Windows.Forms.Button
    Public WithEvents cmdSelectorA3 As System.Windows.Forms.Button
    Public WithEvents cmdSelectorA2 As System.Windows.Forms.Button
    Public WithEvents cmdSelectorA1 As System.Windows.Forms.Button
    Public WithEvents cmdSelectorB1 As System.Windows.Forms.Button
    Public WithEvents cmdSelectorB4 As System.Windows.Forms.Button
    Public WithEvents cmdSelectorB3 As System.Windows.Forms.Button
    Public WithEvents cmdSelectorB2 As System.Windows.Forms.Button
    Public WithEvents txtOption14 As System.Windows.Forms.TextBox
    Public WithEvents txtOption13 As System.Windows.Forms.TextBox
    Public WithEvents lblOptionTxt14 As System.Windows.Forms.Label
    Public WithEvents lblOptionTxt13 As System.Windows.Forms.Label

    ''' <summary>
    ''' Adds one status line. The same message twice in a row is ignored, and under Option Compare
    ''' Text two messages that differ only in case count as the same. strText is not changed here
    ''' despite being ByRef.
    ''' </summary>
    Public Sub AddInfo(ByRef strText As String)
        If mstrLastInfo = strText Then Exit Sub
        ' Cuts the message to 150 characters and, through SubstrBefore, to the text ahead of the
        ' first line break. The appended CrLf makes sure a break always exists. A separator CrLf
        ' is only inserted when the label already holds text.
        lblInfo.Text = lblInfo.Text + IIf(lblInfo.Text = "", "", ControlChars.CrLf) & RpTransfer.rpU.SubstrBefore(Strings.Left(strText, 150) & ControlChars.CrLf, ControlChars.CrLf)
        mintInfoCnt = mintInfoCnt + 1
        mstrLastInfo = strText
        ' Keeps at most eight lines. The ninth message lifts mintInfoCnt to 9, the oldest line is
        ' cut, and the count returns to 8. Only one line is dropped per call.
        If mintInfoCnt > 8 Then
            ' The +2 skips both characters of CrLf, so the remaining text starts at the second
            ' line.
            lblInfo.Text = Mid(lblInfo.Text, InStr(1, lblInfo.Text, ControlChars.CrLf, CompareMethod.Text) + 2)
            mintInfoCnt = mintInfoCnt - 1
        End If
        If ftTransfer.fTools.data.Settings.GenWriteProtocol Then
            ' The protocol receives the full message, not the shortened label line.
            ftTransfer.fTools.data.AddProtLine(strText, False)
        End If
        ' Refresh and DoEvents let the label repaint and pending window messages run, so messages
        ' appear even while the caller is busy on the UI thread. Other events can also fire before
        ' AddInfo returns.
        lblInfo.Refresh()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Makes every option label, text box, selector button, text area, list, combo, checkbox and
    ''' command button invisible. Any control needed afterwards has to be made visible again.
    ''' </summary>
    Public Sub HideAllOptions()
        lblOptionTxt01.Visible = False
        lblOptionTxt02.Visible = False
        lblOptionTxt03.Visible = False
        lblOptionTxt04.Visible = False
        lblOptionTxt05.Visible = False
        lblOptionTxt06.Visible = False
        lblOptionTxt07.Visible = False
        lblOptionTxt08.Visible = False
        lblOptionTxt09.Visible = False
        lblOptionTxt10.Visible = False
        lblOptionTxt11.Visible = False
        lblOptionTxt12.Visible = False
        lblOptionTxt13.Visible = False
        lblOptionTxt14.Visible = False
        lblOptionTxa01.Visible = False
        lblOptionTxa02.Visible = False
        lblOptionTxa03.Visible = False
        lblOptionLst01.Visible = False
        lblOptionLst02.Visible = False
        lblOptionCmb01.Visible = False
        lblOptionCmb02.Visible = False
        lblOptionCmb03.Visible = False
        lblOptionCmb04.Visible = False
        lblOptionCmb05.Visible = False
        txtOption01.Visible = False
        txtOption02.Visible = False
        txtOption03.Visible = False
        txtOption04.Visible = False
        txtOption05.Visible = False
        txtOption06.Visible = False
        txtOption07.Visible = False
        txtOption08.Visible = False
        txtOption09.Visible = False
        txtOption10.Visible = False
        txtOption11.Visible = False
        txtOption12.Visible = False
        txtOption13.Visible = False
        txtOption14.Visible = False
        cmdSelectorA1.Visible = False
        cmdSelectorA2.Visible = False
        cmdSelectorA3.Visible = False
        cmdSelectorA4.Visible = False
        cmdSelectorB1.Visible = False
        cmdSelectorB2.Visible = False
        cmdSelectorB3.Visible = False
        cmdSelectorB4.Visible = False
        txaOption01.Visible = False
        txaOption02.Visible = False
        txaOption03.Visible = False
        lstOption01.Visible = False
        lstOption02.Visible = False
        cmbOption01.Visible = False
        cmbOption02.Visible = False
        cmbOption03.Visible = False
        cmbOption04.Visible = False
        cmbOption05.Visible = False
        chkOption01.Visible = False
        chkOption02.Visible = False
        chkOption03.Visible = False
        chkOption04.Visible = False
        chkOption05.Visible = False
        chkOption06.Visible = False
        chkOption07.Visible = False
        chkOption08.Visible = False
        chkOption09.Visible = False
        chkOption10.Visible = False
        chkOption11.Visible = False
        chkOption12.Visible = False
        chkOption13.Visible = False
        chkOption14.Visible = False
        cmdOption01.Visible = False
        cmdOption02.Visible = False
        cmdOption03.Visible = False
        cmdOption04.Visible = False
        cmdOption05.Visible = False
    End Sub
    ''' <summary>
    ''' Empties the per-slot storage behind the combo and list options: six combo slots (0 to 5) and
    ''' three list slots (0 to 2). Each slot loses its object reference and all three of its type
    ''' strings.
    ''' </summary>
    Public Sub ClearAllLists()
        Dim intX As Short
        For intX = 0 To 5
            mobjNdLstCmb(intX) = Nothing
            mobjNdLstTypeCmb(intX, 0) = ""
            mobjNdLstTypeCmb(intX, 1) = ""
            mobjNdLstTypeCmb(intX, 2) = ""
        Next
        For intX = 0 To 2
            mobjNdLstLst(intX) = Nothing
            mobjNdLstTypeLst(intX, 0) = ""
            mobjNdLstTypeLst(intX, 1) = ""
            mobjNdLstTypeLst(intX, 2) = ""
        Next
    End Sub

End Class
