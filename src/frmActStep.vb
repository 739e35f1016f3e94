' Edits one action-step XML element in a dialog. On load the form works on a deep copy of the
' element given through StepElem, or on a fresh element built from SettDoc. Every control change
' then writes straight into that copy's attributes or into its apply-to children. RefreshView
' copies the element back into the controls, and EnableControls switches control groups according
' to the input-only, input-and-apply and save-as choices. The mblnUseDrivers flag is shared by all
' handlers: it is cleared while code sets controls, so their change events do not write back.
' Option Compare Text makes the string tests here case-insensitive, so an attribute value "TRUE"
' also counts as "true".
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports MSXML2
''' <summary>
''' SettDoc has to be assigned before the form loads, because the load path creates elements from it
''' and cmdOpenQuery searches it. StepElem must also be set beforehand if an existing step is to be
''' edited, since Load chooses between copying it and building a new element.
''' </summary>
Friend Class frmActStep
    Inherits System.Windows.Forms.Form
	'XML objekt reprezentující dokument nastavení operací!
    Private mobjSettDoc As DOMDocument60
    'XML objekt action-step reprezentující tuto akci
    Private mobjStepElem As IXMLDOMElement
    ''' <summary>
    ''' Working copy that receives all edits, built in Load; the element passed in through StepElem
    ''' is never modified by this form.
    ''' </summary>
    Private mobjTmprStpElm As IXMLDOMElement
    ''' <summary>
    ''' True only after OK; it is reset on each Load and by Cancel.
    ''' </summary>
    Private mblnConfirmed As Boolean
    'Pracovní adresář aplikace
    Private mstrWorkFolder As String
    Private mstrApplyTo(0, 3) As String
    ''' <summary>
    ''' Guard read by the change handlers: while it is False they skip their writes to the XML.
    ''' RefreshView holds it False while it fills the controls and sets it True at the end, so it
    ''' stays False until the first RefreshView. Handlers that flip a partner checkbox clear it for
    ''' that one assignment.
    ''' </summary>
    Private mblnUseDrivers As Boolean
    ''' <summary>
    ''' Folder searched for *.xsl templates by cmdChooseTemp_Click.
    ''' </summary>
    Private mstrFolder As String
    ''' <summary>
    ''' After the append, RefreshView rebuilds the list and keeps the old selection. Selecting the
    ''' last entry then fires SelectedIndexChanged with the guard on, which refreshes again and
    ''' shows the new apply-to element.
    ''' </summary>
    Private Sub cmdAddInput_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddInput.Click
        If mblnUseDrivers Then
            AppendApplyToElm()
            RefreshView()
            lstInputIndex.SelectedIndex = lstInputIndex.Items.Count - 1
        End If
    End Sub
    ''' <summary>
    ''' Both check buttons open the same dialog on the working copy; only OnType differs, "input"
    ''' here and "output" for the result button.
    ''' </summary>
    Private Sub cmdCheckInpSett_Click(sender As Object, e As EventArgs) Handles cmdCheckInpSett.Click
        rpFrmLdr.ActResCheckSett.TmprStepElm = mobjTmprStpElm
        rpFrmLdr.ActResCheckSett.OnType = "input"
        rpFrmLdr.ActResCheckSett.ShowDialog()
    End Sub
    Private Sub cmdCheckResSett_Click(sender As Object, e As EventArgs) Handles cmdCheckResSett.Click
        rpFrmLdr.ActResCheckSett.TmprStepElm = mobjTmprStpElm
        rpFrmLdr.ActResCheckSett.OnType = "output"
        rpFrmLdr.ActResCheckSett.ShowDialog()
    End Sub
    ''' <summary>
    ''' Lists the *.xsl files of Folder, joined with "|" for frmMain.ChooseValue. No files or an
    ''' empty choice leave the template name as it was. A chosen name goes into txtTempName, whose
    ''' TextChanged handler writes temp-name to the step.
    ''' </summary>
    Private Sub cmdChooseTemp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseTemp.Click
        Dim strFile() As String = {}
        Dim strNameOriginal As String = ""
        ' Lets pending paint messages run before the file listing starts.
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()
        strFile = rpU.GetFileList(mstrFolder, "*.xsl")
        If strFile.Length = 0 Then
            Exit Sub
        End If
        strNameOriginal = frmMain.ChooseValue(Join(strFile, "|"), "")
        If strNameOriginal = "" Then
            Exit Sub
        Else
            txtTempName.Text = strNameOriginal
        End If
    End Sub
    ''' <summary>
    ''' Opens the query editor for the selected apply-to element and writes the three values it
    ''' leaves in rpData back into that element. TempString1 becomes query-name, TempString2 the
    ''' element's text and TempString3 query-note. The write-back runs however the dialog was
    ''' closed.
    ''' </summary>
    Private Sub cmdOpenQuery_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenQuery.Click

        Dim objVarNodes As IXMLDOMNodeList
        Dim objVarElem As IXMLDOMElement
        Dim strVarNames As String = ""
        Dim strSeparator As String = ""
        'Aktualizace prislusneho action-step elementu
        objVarNodes = mobjSettDoc.selectNodes("/action-steps/action-step[(@input-only='true' or @input-and-apply='true') and @var-name and @var-name!='']")
        For Each objVarElem In objVarNodes
            strVarNames = strVarNames & (strSeparator + objVarElem.getAttribute("var-name"))
            strSeparator = ","
        Next
        rpFrmLdr.Query.SetContent(rpU.GetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "query-name"), ApplyToNodes(lstInputIndex.SelectedIndex).text, rpU.GetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "query-note"), strVarNames)
        rpFrmLdr.Query.ShowDialog()
        rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "query-name", rpData.TempString1, "")
        ApplyToNodes(lstInputIndex.SelectedIndex).text = rpData.TempString2
        rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "query-note", rpData.TempString3, "")
    End Sub
    Private Sub cmdOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOptions.Click
        ' Options can be edited only for indices 0 to 5 and 7, which cmbDType_SelectedIndexChanged
        ' maps to text, date, time, numb, decn, bool and doct. For the other types a message is
        ' shown instead.
        If cmbDType.SelectedIndex > 5 And cmbDType.SelectedIndex <> 7 Then
            MsgBox(rpLang("frmActStep", 1, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            rpFrmLdr.ActVarOptions.Options = rpU.GetAttribute(mobjTmprStpElm, "var-options")
            ' DocRefType is True just when the step's d-type is "doct". The dialog's current
            ' options and dropdown flag are read from the working copy.
            rpFrmLdr.ActVarOptions.DocRefType = IIf(rpU.GetAttribute(mobjTmprStpElm, "d-type") = "doct", True, False)
            rpFrmLdr.ActVarOptions.UseOpts = rpU.ConvertToBoolean(rpU.GetAttribute(mobjTmprStpElm, "var-dropdown"))
            rpFrmLdr.ActVarOptions.ShowDialog()
            ' Only a confirmed dialog writes the options back, with var-dropdown stored as "true"
            ' or "false".
            If rpFrmLdr.ActVarOptions.ResOK = True Then
                mobjTmprStpElm.setAttribute("var-options", rpFrmLdr.ActVarOptions.Options)
                mobjTmprStpElm.setAttribute("var-dropdown", IIf(rpFrmLdr.ActVarOptions.UseOpts = True, "true", "false"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' With no selection a message appears, but the method carries on. The element count then
    ''' decides the outcome. With no apply-to elements at all, one is added instead. With exactly
    ''' one, a message is shown and the element is kept. With two or more, the selected one is
    ''' removed, and RefreshView clamps the selection: with three elements and the last (index 2)
    ''' removed, index 2 is no longer valid and becomes 1.
    ''' </summary>
    Private Sub cmdRemoveInput_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoveInput.Click
        If mblnUseDrivers Then
            If lstInputIndex.SelectedIndex < 0 Then
                MsgBox(rpLang("frmActStep", 1, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            End If
            Select Case ApplyToNodes.length
                Case 0
                    cmdAddInput_Click(cmdAddInput, New System.EventArgs())
                Case 1
                    MsgBox(rpLang("frmActStep", 1, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Case Else
                    mobjTmprStpElm.removeChild(ApplyToNodes(lstInputIndex.SelectedIndex))
                    RefreshView()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' The click itself does not decide the state. The box is first set back to whether
    ''' open-doc-set exists, with the guard off so this does not re-enter. The user then edits the
    ''' value in an input box. An empty answer, which InputBox also returns on Cancel, removes the
    ''' attribute, so RefreshView shows the box unchecked; any other text keeps the box checked.
    ''' </summary>
    Private Sub chkOpenDocSet_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOpenDocSet.CheckStateChanged
        If mblnUseDrivers Then
            Dim objApplyToElm As IXMLDOMElement
            Dim strValue As String

            objApplyToElm = ApplyToNodes(lstInputIndex.SelectedIndex)
            strValue = rpU.GetAttribute(objApplyToElm, "open-doc-set")
            mblnUseDrivers = False
            chkOpenDocSet.CheckState = IIf(strValue = "", CheckState.Unchecked, CheckState.Checked)
            mblnUseDrivers = True
            strValue = InputBox(rpLang("frmActStep", 1, 4, 1, False, "", False), rpData.Caption, strValue)
            objApplyToElm.setAttribute("open-doc-set", strValue)
            If strValue = "" Then
                objApplyToElm.removeAttribute("open-doc-set")
            End If
            RefreshView()
        End If
    End Sub
    ''' <summary>
    ''' Maps the index to a d-type code. The order must match the items added in Load and the
    ''' reverse mapping in RefreshView, and any index outside 0 to 10 falls back to "text".
    ''' </summary>
    Private Sub cmbDType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDType.SelectedIndexChanged
        If mblnUseDrivers Then
            Select Case cmbDType.SelectedIndex
                Case 0
                    mobjTmprStpElm.setAttribute("d-type", "text")
                Case 1
                    mobjTmprStpElm.setAttribute("d-type", "date")
                Case 2
                    mobjTmprStpElm.setAttribute("d-type", "time")
                Case 3
                    mobjTmprStpElm.setAttribute("d-type", "numb")
                Case 4
                    mobjTmprStpElm.setAttribute("d-type", "decn")
                Case 5
                    mobjTmprStpElm.setAttribute("d-type", "bool")
                Case 6
                    mobjTmprStpElm.setAttribute("d-type", "area")
                Case 7
                    mobjTmprStpElm.setAttribute("d-type", "doct")
                Case 8
                    mobjTmprStpElm.setAttribute("d-type", "fatt")
                Case 9
                    mobjTmprStpElm.setAttribute("d-type", "file")
                Case 10
                    mobjTmprStpElm.setAttribute("d-type", "dttm")
                Case Else
                    mobjTmprStpElm.setAttribute("d-type", "text")
            End Select
        End If
    End Sub
    ''' <summary>
    ''' A new apply-to element defaults to type query-result with empty query and file names, and
    ''' the query button is shown to match that type. appendChild returns the appended node, so the
    ''' element set up here is the one now inside the working copy.
    ''' </summary>
    Private Sub AppendApplyToElm()
        Dim objApplyToElm As IXMLDOMElement = mobjTmprStpElm.appendChild(mobjSettDoc.createElement("apply-to"))
        objApplyToElm.setAttribute("type", "query-result")
        objApplyToElm.setAttribute("query-name", "")
        objApplyToElm.setAttribute("in-file-name", "")
        cmdOpenQuery.Visible = True
    End Sub
    ''' <summary>
    ''' Cancel leaves the working copy as edited; only Confirmed tells the two outcomes apart.
    ''' Clearing mobjStepElem makes a later Load without a new StepElem build a fresh element.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        mblnConfirmed = False
        mobjStepElem = Nothing
        Me.Hide()
    End Sub
    ''' <summary>
    ''' OK marks the working copy done="false" before hiding. Like Cancel it clears the reference to
    ''' the original, so the next Load starts from a new element unless StepElem is set again.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        mblnConfirmed = True
        mobjTmprStpElm.setAttribute("done", "false")
        mobjStepElem = Nothing
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Builds a default step from SettDoc with one apply-to child, so the apply-to list of a new
    ''' step is never empty. The element is created but not inserted into the document.
    ''' </summary>
    Private Sub CreateNewTemporary()
        mobjTmprStpElm = mobjSettDoc.createElement("action-step")
        With mobjTmprStpElm
            .setAttribute("done", "false")
            .setAttribute("input-only", "false")
            .setAttribute("input-and-apply", "false")
            .setAttribute("label", "")
            .setAttribute("d-type", "text")
            .setAttribute("temp-name", "")
            .setAttribute("save-as", "xml")
            .setAttribute("sent-to-server", "false")
            .setAttribute("use-in-form", "false")
            .setAttribute("text-is-error", "false")
            .setAttribute("notes", "")
            .setAttribute("done", "false")
            .setAttribute("done", "false")
        End With
        AppendApplyToElm()
    End Sub
    Public Property WorkFolder() As String
        Set(ByVal Value As String)
            mstrWorkFolder = Value
        End Set
        Get
            WorkFolder = mstrWorkFolder
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the working copy, not the element given to the setter. Before Load it
    ''' returns whatever copy the previous Load left.
    ''' </summary>
    Public Property StepElem() As IXMLDOMElement
        Get
            StepElem = mobjTmprStpElm
        End Get
        Set(ByVal Value As IXMLDOMElement)
            mobjStepElem = Value
        End Set
    End Property
    Public Property SettDoc() As DOMDocument60
        Get
            SettDoc = mobjSettDoc
        End Get
        Set(ByVal Value As DOMDocument60)
            mobjSettDoc = Value
        End Set
    End Property
    Public ReadOnly Property Confirmed() As Boolean
        Get
            Confirmed = mblnConfirmed
        End Get
    End Property
    Public Property Folder() As String
        Get
            Folder = mstrFolder
        End Get
        Set(ByVal Value As String)
            mstrFolder = Value
        End Set
    End Property
    ''' <summary>
    ''' Queried anew on each use, so it always reflects adds and removes. Only direct apply-to
    ''' children of the working copy count, and index n here is entry n+1 in lstInputIndex.
    ''' </summary>
    Private ReadOnly Property ApplyToNodes() As IXMLDOMNodeList
        Get
            ApplyToNodes = mobjTmprStpElm.selectNodes("apply-to")
        End Get
    End Property
    Private Sub frmActStep_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '' Define Form Controls Texts here:
        ToolTip1.SetToolTip(chkFileRequired, rpLang("frmActStep", 51, 1, 1, False, "", False))
        chkOpenDocSet.Text = rpLang("frmActStep", 51, 2, 1, False, "", False)
        ToolTip1.SetToolTip(Me.chkOpenDocSet, rpLang("frmActStep", 51, 3, 1, False, "", False))
        chkInputAndApply.Text = rpLang("frmActStep", 51, 4, 1, False, "", False)
        ToolTip1.SetToolTip(Me.chkInputAndApply, rpLang("frmActStep", 51, 5, 1, False, "", False))
        ToolTip1.SetToolTip(Me.txtInDocRefs, rpLang("frmActStep", 51, 6, 1, False, "", False))
        ToolTip1.SetToolTip(Me.txtInFile, rpLang("frmActStep", 51, 7, 1, False, "", False))
        ToolTip1.SetToolTip(Me.txtVarName, rpLang("frmActStep", 51, 8, 1, False, "", False))
        ' The combo gets "text" plus ten localized names. Their positions 0 to 10 are the indices
        ' used by both d-type mappings.
        With Me.cmbDType.Items
            .AddRange(New Object() {"text", rpLang("frmActStep", 51, 9, 1, False, "", False), rpLang("frmActStep", 51, 9, 2, False, "", False), rpLang("frmActStep", 51, 9, 3, False, "", False), _
                                   rpLang("frmActStep", 51, 9, 4, False, "", False), rpLang("frmActStep", 51, 9, 5, False, "", False), rpLang("frmActStep", 51, 9, 6, False, "", False), _
                                   rpLang("frmActStep", 51, 9, 7, False, "", False), rpLang("frmActStep", 51, 9, 8, False, "", False), rpLang("frmActStep", 51, 9, 9, False, "", False), _
                                   rpLang("frmActStep", 51, 9, 10, False, "", False)})
        End With
        ToolTip1.SetToolTip(Me.cmbDType, rpLang("frmActStep", 51, 10, 1, False, "", False))
        chkInputOnly.Text = rpLang("frmActStep", 51, 11, 1, False, "", False)
        ToolTip1.SetToolTip(Me.chkInputOnly, rpLang("frmActStep", 51, 12, 1, False, "", False))
        chkTextIsError.Text = rpLang("frmActStep", 51, 13, 1, False, "", False)
        ToolTip1.SetToolTip(Me.chkTextIsError, rpLang("frmActStep", 51, 14, 1, False, "", False))

        cmdCheckResSett.Text = rpLang("frmActStep", 51, 15, 1, False, "", False)
        cmdCheckInpSett.Text = rpLang("frmActStep", 51, 16, 1, False, "", False)
        cmdAddInput.Text = rpLang("frmActStep", 51, 17, 1, False, "", False)
        cmdRemoveInput.Text = rpLang("frmActStep", 51, 18, 1, False, "", False)
        cmdOptions.Text = rpLang("frmActStep", 51, 19, 1, False, "", False)
        cmdCancel.Text = rpLang("frmActStep", 51, 20, 1, False, "", False)
        chkSendToServer.Text = rpLang("frmActStep", 51, 21, 1, False, "", False)
        cmdOpenQuery.Text = rpLang("frmActStep", 51, 22, 1, False, "", False)
        optApplyOnUserDetail.Text = rpLang("frmActStep", 51, 23, 1, False, "", False)
        optApplyOnDocRefs.Text = rpLang("frmActStep", 51, 24, 1, False, "", False)
        optApplyOnFile.Text = rpLang("frmActStep", 51, 25, 1, False, "", False)
        optApplyOnBeforeOut.Text = rpLang("frmActStep", 51, 26, 1, False, "", False)
        optApplyOnBeforeIn.Text = rpLang("frmActStep", 51, 27, 1, False, "", False)
        optApplyOnPdkList.Text = rpLang("frmActStep", 51, 28, 1, False, "", False)
        optApplyOnQueryResult.Text = rpLang("frmActStep", 51, 29, 1, False, "", False)
        chkUseInForm.Text = rpLang("frmActStep", 51, 30, 1, False, "", False)
        fraSaveAs.Text = rpLang("frmActStep", 51, 31, 1, False, "", False)
        optSaveXml.Text = rpLang("frmActStep", 51, 32, 1, False, "", False)
        optSaveTxt.Text = rpLang("frmActStep", 51, 33, 1, False, "", False)
        cmdOK.Text = rpLang("frmActStep", 51, 34, 1, False, "", False)
        lblResult.Text = rpLang("frmActStep", 51, 35, 1, False, "", False)
        lblApplyTo.Text = rpLang("frmActStep", 51, 36, 1, False, "", False)
        lblVarName.Text = rpLang("frmActStep", 51, 37, 1, False, "", False)
        lblDType.Text = rpLang("frmActStep", 51, 38, 1, False, "", False)
        lblNotes.Text = rpLang("frmActStep", 51, 39, 1, False, "", False)
        Label2.Text = rpLang("frmActStep", 51, 40, 1, False, "", False)
        lblTempName.Text = rpLang("frmActStep", 51, 41, 1, False, "", False)

        Me.Text = rpLang("frmActStep", 51, 42, 1, False, "", False)

        ' Each opening starts unconfirmed. An existing step is deep-copied (cloneNode True also
        ' copies its apply-to children), so editing followed by Cancel leaves the original
        ' untouched.
        mblnConfirmed = False
        If mobjStepElem Is Nothing Then
            CreateNewTemporary()
        Else
            mobjTmprStpElm = mobjStepElem.cloneNode(True)
        End If
        ' RefreshView also arms the guard, so the handlers only start writing after this point.
        RefreshView()
        txtLabel.Focus()
    End Sub
    ''' <summary>
    ''' Writes "true" or "false" to the selected apply-to element. The two conditions together cover
    ''' every check state, with Indeterminate stored as "false".
    ''' </summary>
    Private Sub chkFileRequired_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFileRequired.CheckStateChanged
        If mblnUseDrivers Then
            If chkFileRequired.CheckState = CheckState.Checked Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "file-required", "true", "")
            If chkFileRequired.CheckState <> CheckState.Checked Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "file-required", "false", "")
        End If
    End Sub
    ''' <summary>
    ''' Input-and-apply and input-only exclude each other. The attribute is first reset to "false",
    ''' so unchecking needs no separate branch. When this box is checked, a checked input-only box
    ''' is cleared both in the XML and in the control, with the guard saved and restored so that
    ''' handler skips its own logic.
    ''' </summary>
    Private Sub chkInputAndApply_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkInputAndApply.CheckStateChanged
        If mblnUseDrivers Then
            ' Ak je nastavene (nikdy to nie je nastavene pri vyvolani formulara s upravou; to je mozne len, ak je ponuka medzi [ Vystupom z predch. akcie ] [ Sumarizatorom dlhov. aktivit ] [ Sub dokumentom ])
            mobjTmprStpElm.setAttribute("input-and-apply", "false")
            If chkInputAndApply.CheckState = CheckState.Checked Then
                ' Je to len s vystupom skriptu. realizovat vstup a skript sa aplikuje nezavisle
                mobjTmprStpElm.setAttribute("input-and-apply", "true")
                If chkInputOnly.CheckState = CheckState.Checked Then
                    ' Nastavene nemoze byt input-only
                    mobjTmprStpElm.setAttribute("input-only", "false")
                    Dim mblnLastDriver As Boolean = mblnUseDrivers
                    mblnUseDrivers = False
                    chkInputOnly.CheckState = CheckState.Unchecked
                    mblnUseDrivers = mblnLastDriver
                End If
            End If
            EnableControls()
        End If
    End Sub
    ''' <summary>
    ''' Mirror of chkInputAndApply_CheckStateChanged: checking input-only clears input-and-apply.
    ''' Either way EnableControls then switches which field groups can be edited.
    ''' </summary>
    Private Sub chkInputOnly_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkInputOnly.CheckStateChanged
        If mblnUseDrivers Then
            ' Ak je nastavene (nikdy to nie je nastavene pri vyvolani formulara s upravou; to je mozne len, ak je ponuka medzi [ Vystupom z predch. akcie ] [ Sumarizatorom dlhov. aktivit ] [ Sub dokumentom ])
            mobjTmprStpElm.setAttribute("input-only", "false")
            If chkInputOnly.CheckState = CheckState.Checked Then
                ' Je to len s vystupom skriptu. realizovat vstup aj skript
                mobjTmprStpElm.setAttribute("input-only", "true")
                If chkInputAndApply.CheckState = CheckState.Checked Then
                    ' Nastavene nemoze byt input-and-apply
                    mobjTmprStpElm.setAttribute("input-and-apply", "false")
                    mblnUseDrivers = False
                    chkInputAndApply.CheckState = CheckState.Unchecked
                    mblnUseDrivers = True
                End If
            End If
            EnableControls()
        End If
    End Sub
    ''' <summary>
    ''' Send-to-server and use-in-form exclude each other in the same way. Unchecking only resets
    ''' sent-to-server and leaves use-in-form alone.
    ''' </summary>
    Private Sub chkSendToServer_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSendToServer.CheckStateChanged
        If mblnUseDrivers Then
            mobjTmprStpElm.setAttribute("sent-to-server", "false")
            If chkSendToServer.CheckState = CheckState.Checked Then
                mobjTmprStpElm.setAttribute("sent-to-server", "true")
                If chkUseInForm.CheckState = CheckState.Checked Then
                    ' Nezmysel ukladat na server a vkladat do formulara zaroven
                    mobjTmprStpElm.setAttribute("use-in-form", "false")
                    mblnUseDrivers = False
                    chkUseInForm.CheckState = CheckState.Unchecked
                    mblnUseDrivers = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same reset-then-set pattern for text-is-error.
    ''' </summary>
    Private Sub chkTextIsError_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkTextIsError.CheckStateChanged
        If mblnUseDrivers Then
            mobjTmprStpElm.setAttribute("text-is-error", "false")
            If chkTextIsError.CheckState = CheckState.Checked Then mobjTmprStpElm.setAttribute("text-is-error", "true")
        End If
    End Sub
    Private Sub chkUseInForm_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseInForm.CheckStateChanged
        If mblnUseDrivers Then
            mobjTmprStpElm.setAttribute("use-in-form", "false")
            If chkUseInForm.CheckState = CheckState.Checked Then
                mobjTmprStpElm.setAttribute("use-in-form", "true")
                If chkSendToServer.CheckState = CheckState.Checked Then
                    ' Nezmysel ukladat na server a vkladat do formulara zaroven
                    mobjTmprStpElm.setAttribute("sent-to-server", "false")
                    mblnUseDrivers = False
                    chkSendToServer.CheckState = CheckState.Unchecked
                    mblnUseDrivers = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only selection changes made with the guard on refresh the view; the changes RefreshView
    ''' makes itself happen with the guard off.
    ''' </summary>
    Private Sub lstInputIndex_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInputIndex.SelectedIndexChanged
        If mblnUseDrivers Then
            RefreshView()
        End If
    End Sub
    Private Sub optApplyOnBeforeIn_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optApplyOnBeforeIn.CheckedChanged
        ' CheckedChanged also fires for the button being unchecked, so only the newly checked one
        ' acts; eventSender.Checked is resolved late-bound under Option Strict Off. The type is
        ' written only with the guard on. The query button's visibility is updated even inside
        ' RefreshView, so it follows the displayed type.
        If eventSender.Checked Then
            If mblnUseDrivers Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "type", "last-in", "")
            cmdOpenQuery.Visible = False
        End If
    End Sub
    Private Sub optApplyOnBeforeOut_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optApplyOnBeforeOut.CheckedChanged
        If eventSender.Checked Then
            If mblnUseDrivers Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "type", "last-out", "")
            cmdOpenQuery.Visible = False
        End If
    End Sub
    Private Sub optApplyOnFile_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optApplyOnFile.CheckedChanged
        If eventSender.Checked Then
            If mblnUseDrivers Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "type", "file", "")
            cmdOpenQuery.Visible = False
        End If
    End Sub
    Private Sub optApplyOnPdkList_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optApplyOnPdkList.CheckedChanged
        If eventSender.Checked Then
            If mblnUseDrivers Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "type", "pdk-list", "")
            cmdOpenQuery.Visible = False
        End If
    End Sub
    Private Sub optApplyOnDocRefs_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optApplyOnDocRefs.CheckedChanged
        If eventSender.Checked Then
            If mblnUseDrivers Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "type", "doc-refs", "")
            cmdOpenQuery.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Query-result is the only apply-on type that shows the query button.
    ''' </summary>
    Private Sub optApplyOnQueryResult_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optApplyOnQueryResult.CheckedChanged
        If eventSender.Checked Then
            If mblnUseDrivers Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "type", "query-result", "")
            cmdOpenQuery.Visible = True
        End If
    End Sub
    Private Sub optApplyOnUserDetail_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optApplyOnUserDetail.CheckedChanged
        If eventSender.Checked Then
            If mblnUseDrivers Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "type", "user-detail", "")
            cmdOpenQuery.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The choice between text and XML output changes which output options EnableControls allows.
    ''' </summary>
    Private Sub optSaveTxt_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSaveTxt.CheckedChanged
        If eventSender.Checked Then
            If mblnUseDrivers Then
                mobjTmprStpElm.setAttribute("save-as", "txt")
                EnableControls()
            End If
        End If
    End Sub
    Private Sub optSaveXml_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSaveXml.CheckedChanged
        If eventSender.Checked Then
            If mblnUseDrivers Then
                mobjTmprStpElm.setAttribute("save-as", "xml")
                EnableControls()
            End If
        End If
    End Sub
    ''' <summary>
    ''' With the guard on, the apply-to text boxes write to the selected element on every change;
    ''' RefreshView fills them with the guard off.
    ''' </summary>
    Private Sub txtInFile_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInFile.TextChanged
        If mblnUseDrivers Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "in-file-name", txtInFile.Text, "")
    End Sub
    Private Sub txtInDocRefs_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInDocRefs.TextChanged
        If mblnUseDrivers Then rpU.SetAttribute(ApplyToNodes(lstInputIndex.SelectedIndex), "in-doc-refs", txtInDocRefs.Text, "")
    End Sub
    ''' <summary>
    ''' Step-level text fields write straight to the working copy's attributes.
    ''' </summary>
    Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
        If mblnUseDrivers Then mobjTmprStpElm.setAttribute("label", txtLabel.Text)
    End Sub
    Private Sub txtNotes_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNotes.TextChanged
        If mblnUseDrivers Then mobjTmprStpElm.setAttribute("notes", txtNotes.Text)
    End Sub
    Private Sub txtTempName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTempName.TextChanged
        If mblnUseDrivers Then mobjTmprStpElm.setAttribute("temp-name", txtTempName.Text)
    End Sub
    Private Sub txtVarName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtVarName.TextChanged
        If mblnUseDrivers Then mobjTmprStpElm.setAttribute("var-name", txtVarName.Text)
    End Sub
    ''' <summary>
    ''' Reads only control states, never the XML, so it must run after the check boxes and save-as
    ''' options reflect the step. Input-only enables just the data type and variable name and
    ''' disables all apply-to and output settings. Otherwise the apply-to and output settings are
    ''' enabled, and the data type and variable name only with input-and-apply.
    ''' </summary>
    Private Sub EnableControls()

        If chkInputOnly.CheckState <> CheckState.Unchecked Then
            lblDType.Enabled = True
            cmbDType.Enabled = True
            lblVarName.Enabled = True
            txtVarName.Enabled = True
            lblTempName.Enabled = False
            txtTempName.Enabled = False
            lblApplyTo.Enabled = False
            lstInputIndex.Enabled = False
            fraApplyOn.Enabled = False
            optApplyOnQueryResult.Enabled = False
            optApplyOnBeforeIn.Enabled = False
            optApplyOnBeforeOut.Enabled = False
            optApplyOnPdkList.Enabled = False
            optApplyOnFile.Enabled = False
            optApplyOnDocRefs.Enabled = False
            optApplyOnUserDetail.Enabled = False
            fraSaveAs.Enabled = False
            optSaveTxt.Enabled = False
            optSaveXml.Enabled = False
            chkSendToServer.Enabled = False
            chkUseInForm.Enabled = False
            chkTextIsError.Enabled = False
            txtInFile.Enabled = False
            txtInDocRefs.Enabled = False
            chkFileRequired.Enabled = False
        Else
            If chkInputAndApply.CheckState <> CheckState.Unchecked Then
                lblDType.Enabled = True
                cmbDType.Enabled = True
                lblVarName.Enabled = True
                txtVarName.Enabled = True
            Else
                lblDType.Enabled = False
                cmbDType.Enabled = False
                lblVarName.Enabled = False
                txtVarName.Enabled = False
            End If
            lblTempName.Enabled = True
            txtTempName.Enabled = True
            lblApplyTo.Enabled = True
            lstInputIndex.Enabled = True
            fraApplyOn.Enabled = True
            optApplyOnQueryResult.Enabled = True
            optApplyOnBeforeIn.Enabled = True
            optApplyOnBeforeOut.Enabled = True
            optApplyOnPdkList.Enabled = True
            optApplyOnFile.Enabled = True
            optApplyOnDocRefs.Enabled = True
            optApplyOnUserDetail.Enabled = True
            fraSaveAs.Enabled = True
            optSaveTxt.Enabled = True
            optSaveXml.Enabled = True
            ' XML output allows sending to the server or use in a form; text output allows only
            ' the text-is-error flag.
            If optSaveXml.Checked Then
                chkSendToServer.Enabled = True
                chkUseInForm.Enabled = True
                chkTextIsError.Enabled = False
            Else
                chkSendToServer.Enabled = False
                chkUseInForm.Enabled = False
                chkTextIsError.Enabled = True
            End If
            txtInFile.Enabled = True
            txtInDocRefs.Enabled = True
            chkFileRequired.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Copies the working copy into the controls with the guard off, so no handler writes back. It
    ''' then restores the selection, enables controls and re-arms the guard.
    ''' </summary>
    Private Sub RefreshView()
        ' The selection is read before the list is cleared, since Clear resets it; no selection
        ' counts as the first element.
        Dim lngIdx As Short = CShort(lstInputIndex.SelectedIndex)
        If lngIdx < 0 Then lngIdx = 0
        Dim lngApply As Short

        mblnUseDrivers = False

        '' Define Form Controls here:
        txtLabel.Text = rpU.GetAttribute(mobjTmprStpElm, "label")
        chkInputOnly.CheckState = CheckState.Unchecked
        ' Any value other than "true", compared case-insensitively, leaves the box unchecked.
        If rpU.GetAttribute(mobjTmprStpElm, "input-only") = "true" Then chkInputOnly.CheckState = CheckState.Checked
        chkInputAndApply.CheckState = CheckState.Unchecked
        If rpU.GetAttribute(mobjTmprStpElm, "input-and-apply") = "true" Then chkInputAndApply.CheckState = CheckState.Checked
        ' Only the first four characters are compared, so a value such as "textual" also selects
        ' index 0; unknown codes fall back to text.
        Select Case VB.Left(rpU.GetAttribute(mobjTmprStpElm, "d-type"), 4)
            Case "text" : cmbDType.SelectedIndex = 0
            Case "date" : cmbDType.SelectedIndex = 1
            Case "time" : cmbDType.SelectedIndex = 2
            Case "numb" : cmbDType.SelectedIndex = 3
            Case "decn" : cmbDType.SelectedIndex = 4
            Case "bool" : cmbDType.SelectedIndex = 5
            Case "area" : cmbDType.SelectedIndex = 6
            Case "doct" : cmbDType.SelectedIndex = 7
            Case "fatt" : cmbDType.SelectedIndex = 8
            Case "file" : cmbDType.SelectedIndex = 9
            Case "dttm" : cmbDType.SelectedIndex = 10
            Case Else : cmbDType.SelectedIndex = 0
        End Select
        txtVarName.Text = rpU.GetAttribute(mobjTmprStpElm, "var-name")
        txtTempName.Text = rpU.GetAttribute(mobjTmprStpElm, "temp-name")

        lstInputIndex.Items.Clear()
        ' Entries are labeled 1 to n, one per apply-to element.
        For lngApply = 1 To ApplyToNodes.length
            lstInputIndex.Items.Add(CStr(lngApply))
        Next
        ' Clamps the kept index to the last element, for example after the last of three elements
        ' was removed.
        If lngIdx >= ApplyToNodes.length Then
            lngIdx = CShort(ApplyToNodes.length - 1)
        End If

        ' An unknown or missing type matches no case and leaves the previously checked radio
        ' button as it is.
        Select Case rpU.GetAttribute(ApplyToNodes(lngIdx), "type")
            Case "query-result" : optApplyOnQueryResult.Checked = True
            Case "last-in" : optApplyOnBeforeIn.Checked = True
            Case "last-out" : optApplyOnBeforeOut.Checked = True
            Case "file" : optApplyOnFile.Checked = True
            Case "pdk-list" : optApplyOnPdkList.Checked = True
            Case "doc-refs" : optApplyOnDocRefs.Checked = True
            Case "user-detail" : optApplyOnUserDetail.Checked = True
        End Select

        txtInFile.Text = rpU.GetAttribute(ApplyToNodes(lngIdx), "in-file-name")
        chkFileRequired.CheckState = IIf(rpU.GetAttribute(ApplyToNodes(lngIdx), "file-required") = "true", CheckState.Checked, CheckState.Unchecked)
        txtInDocRefs.Text = rpU.GetAttribute(ApplyToNodes(lngIdx), "in-doc-refs")
        ' Checked means open-doc-set has a non-empty value.
        chkOpenDocSet.CheckState = IIf(rpU.GetAttribute(ApplyToNodes(lngIdx), "open-doc-set") = "", CheckState.Unchecked, CheckState.Checked)
        txtNotes.Text = rpU.GetAttribute(mobjTmprStpElm, "notes")
        ' Anything but "txt" shows XML, matching the "xml" default.
        If rpU.GetAttribute(mobjTmprStpElm, "save-as") = "txt" Then
            optSaveTxt.Checked = True
        Else
            optSaveXml.Checked = True
        End If
        chkTextIsError.CheckState = CheckState.Unchecked
        If rpU.GetAttribute(mobjTmprStpElm, "text-is-error") = "true" Then chkTextIsError.CheckState = CheckState.Checked
        chkSendToServer.CheckState = CheckState.Unchecked
        If rpU.GetAttribute(mobjTmprStpElm, "sent-to-server") = "true" Then chkSendToServer.CheckState = CheckState.Checked
        chkUseInForm.CheckState = CheckState.Unchecked
        If rpU.GetAttribute(mobjTmprStpElm, "use-in-form") = "true" Then chkUseInForm.CheckState = CheckState.Checked

        '' Enable Controls
        lstInputIndex.SelectedIndex = lngIdx
        EnableControls()

        mblnUseDrivers = True
    End Sub
End Class
