' Lets the user edit and test-run a procedure, which is an XML list of action steps stored as a
' settings file inside each procedure folder under the actions transforms folder. The folder list
' chooses which settings file is loaded into the single in-memory DOM. Edits made through the step
' dialog and the label and notes boxes change that DOM and set a dirty flag, which CheckSaving
' consults before switching, closing or registering. Running a step (DoStep) gathers input XML
' from files, server queries or user prompts, writes numbered input and output files into the
' folder's developers subfolder, applies the step's XSLT template with stored variables bound, and
' marks the step done. mblnUseDrivers is cleared whenever code itself changes list or text
' controls, so their event handlers ignore those changes.
Option Compare Text
Option Strict Off
Option Explicit On

Friend Class frmActionTest
    Inherits System.Windows.Forms.Form

    '=====================  module Variables ============================

    Private mobjFileDOM As New MSXML2.DOMDocument60
    ''' <summary>
    ''' Holds the settings root while a document is open and Nothing when none could be opened;
    ''' EnableButtons and RefreshView test it to decide whether editing is possible.
    ''' </summary>
    Private mobjFileElm As MSXML2.IXMLDOMElement
    ''' <summary>
    ''' Dirty flag: set by every edit and by a completed step, cleared by a successful load or save;
    ''' CheckSaving and DoStep prompt on it.
    ''' </summary>
    Private mblnSettChanged As Boolean
    ''' <summary>
    ''' False for a document created in memory by SetFileAsNew or after a failed load; RefreshView
    ''' adds a title marker while it is False.
    ''' </summary>
    Private mblnFileExists As Boolean
    Private mintSelectedDoc As Short 'actual type is CommType
    ''' <summary>
    ''' Cleared while code fills lists and text boxes, so the SelectedIndexChanged and TextChanged
    ''' handlers skip those programmatic changes.
    ''' </summary>
    Private mblnUseDrivers As Boolean 'if the events should be processed
    ''' <summary>
    ''' Index in lstActions of the procedure whose settings are open; SelActDestin and SelActFolder
    ''' read this rather than the live selection, so it must be updated together with the selection.
    ''' </summary>
    Private mintSelectedAct As Short
    ''' <summary>
    ''' Last folder name entered in cmdNewProcedFolder_Click, offered again as the default after a
    ''' rejected or failed attempt.
    ''' </summary>
    Private mstrNewFld As String

    '---------------------------------
    Private Sub SetFileAsNew()
        '---------------------------------

        mobjFileDOM.loadXML("<?xml version='1.0' encoding='utf-8'?><action-steps label='' notes=''/>")
        ' A fresh document counts as unchanged and not yet on disk, so SaveFile will ask before
        ' creating the file.
        mblnSettChanged = False
        mblnFileExists = False
        mobjFileElm = mobjFileDOM.documentElement

    End Sub

    '---------------------------------
    Private Function OpenSelectedSettings() As Boolean
        '---------------------------------

        If SelActDestin = "" Then
            ' No procedure selected: the document reference is cleared so the edit buttons are
            ' disabled, and the function returns its default False.
            MsgBox(rpLang("frmActionTest", 1, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            mobjFileElm = Nothing
        Else
            ' An empty result from rpU.MyDir is treated as the settings file being absent; a new
            ' empty procedure is then started in memory, and this counts as a successful open.
            If rpU.MyDir(SelActDestin, FileAttribute.Normal) = "" Then
                SetFileAsNew()
                OpenSelectedSettings = True
            Else
                ' On a parse error the reason, line, position and source text are shown and no
                ' document is left open, so the result stays False.
                If mobjFileDOM.load(SelActDestin) = False Then
                    MsgBox(rpLang("frmActionTest", 1, 2, 1, False, "", False) & vbNewLine & mobjFileDOM.parseError.reason & rpLang("frmActionTest", 1, 2, 2, False, "", False) & mobjFileDOM.parseError.line & rpLang("frmActionTest", 1, 2, 3, False, "", False) & mobjFileDOM.parseError.linepos & ")" & vbNewLine & mobjFileDOM.parseError.srcText, MsgBoxStyle.OkOnly, rpData.Caption)
                    mblnFileExists = False
                    mobjFileElm = Nothing
                Else
                    mblnFileExists = True
                    mblnSettChanged = False
                    ' A successful load starts clean and marks the file as existing on disk.
                    mobjFileElm = mobjFileDOM.documentElement
                    OpenSelectedSettings = True
                End If
            End If
        End If

    End Function

    '---------------------------------
    Private Function CheckSaving() As Boolean
        '---------------------------------

        Dim objRes As Object
        ' Returns True when nothing is unsaved, when the user answers No, or when Yes is answered
        ' and SaveFile succeeds; Cancel or a failed save returns the default False, which makes
        ' every caller abort its close, switch or dialog.
        If mblnSettChanged Then
            objRes = MsgBox(rpLang("frmActionTest", 1, 3, 1, False, "", False), MsgBoxStyle.YesNoCancel, rpData.Caption)
            If objRes = objRes.Yes Then
                If SaveFile() = False Then Exit Function
            ElseIf objRes = objRes.Cancel Then
                Exit Function
            End If
        End If
        CheckSaving = True
    End Function
    '---------------------------------
    Private Function SaveFile() As Boolean
        '---------------------------------

        Dim strRes As String

        ' Returns the default False when no procedure is selected; otherwise it returns True only
        ' after rpU.SaveDOM gives back an empty string, and any other string is shown as the error
        ' text.
        If SelActDestin = "" Then
            Exit Function
        Else
            ' Writing a file that does not exist yet needs the user's OK first; Cancel leaves
            ' everything unsaved.
            If rpU.MyDir(SelActDestin, FileAttribute.Normal) = "" Then
                If MsgBox(rpLang("frmActionTest", 1, 4, 1, False, "", False), MsgBoxStyle.OkCancel, rpData.Caption) = MsgBoxResult.Cancel Then Exit Function
            End If
            strRes = rpU.SaveDOM(mobjFileDOM, SelActDestin, False)
            If strRes <> "" Then
                MsgBox(rpLang("frmActionTest", 1, 5, 1, False, "", False) & strRes, MsgBoxStyle.OkOnly, rpData.Caption)
            Else
                ' Only a successful write clears the dirty flag and marks the file as existing.
                mblnSettChanged = False
                mblnFileExists = True
                SaveFile = True
            End If
        End If

    End Function

    '=====================  module CommandClick ==============================

    '----------------------------------------
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        '----------------------------------------

        Dim objRes As MsgBoxResult
        Dim intIx As Short

        ' With a step selected, Yes inserts the new step before it, No appends it at the end and
        ' Cancel aborts; with no selection objRes keeps its default value, so the step is
        ' appended.
        If lstActSteps.SelectedIndex >= 0 Then
            objRes = MsgBox(rpLang("frmActionTest", 1, 6, 1, False, "", False), MsgBoxStyle.YesNoCancel, rpData.Caption)
            If objRes = MsgBoxResult.Cancel Then Exit Sub
            intIx = lstActSteps.SelectedIndex
        End If
        ' The step dialog receives the procedure folder and the whole settings document, and
        ' exposes the built element through StepElem once Confirmed is True.
        rpFrmLdr.ActStep.Folder = SelActFolder
        rpFrmLdr.ActStep.SettDoc = mobjFileDOM
        rpFrmLdr.ActStep.ShowDialog()
        ' A cancelled dialog leaves the document untouched.
        If rpFrmLdr.ActStep.Confirmed = False Then Exit Sub
        If objRes = MsgBoxResult.Yes Then
            ' intIx is a list index, which matches the child index because RefreshView fills
            ' lstActSteps with one line per child of the root, in order.
            mobjFileDOM.documentElement.insertBefore(rpFrmLdr.ActStep.StepElem, mobjFileDOM.documentElement.childNodes(intIx))
        Else
            mobjFileDOM.documentElement.appendChild(rpFrmLdr.ActStep.StepElem)
        End If
        mblnSettChanged = True
        Call RefreshView()

    End Sub

    '-------------------------------------
    Private Sub cmdDoNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDoNext.Click
        '-------------------------------------

        If lstActSteps.SelectedIndex < 0 Then
            MsgBox(rpLang("frmActionTest", 1, 7, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            ' Runs the selected step; the list is refreshed only when DoStep reports success,
            ' which also updates the done marker.
            If DoStep(mobjFileDOM.documentElement.childNodes(lstActSteps.SelectedIndex)) Then
                Call RefreshView()
            End If
        End If
    End Sub

    Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click

        Dim objElm As MSXML2.IXMLDOMElement

        If lstActSteps.SelectedIndex < 0 Then
            MsgBox(rpLang("frmActionTest", 1, 8, 1, False, "", False))
        Else
            ' The element at the list selection's index is handed to the step dialog for editing.
            objElm = mobjFileDOM.documentElement.childNodes(lstActSteps.SelectedIndex)
            rpFrmLdr.ActStep.StepElem = objElm
            rpFrmLdr.ActStep.SettDoc = mobjFileDOM
            rpFrmLdr.ActStep.Folder = SelActFolder
            rpFrmLdr.ActStep.ShowDialog()
            If rpFrmLdr.ActStep.Confirmed = False Then Exit Sub
            ' The confirmed element is inserted before the old one and the old one removed
            ' afterwards, so the step keeps its position; the insert must come first because
            ' objElm is its reference node.
            mobjFileDOM.documentElement.insertBefore(rpFrmLdr.ActStep.StepElem, objElm)
            mobjFileDOM.documentElement.removeChild(objElm)
            mblnSettChanged = True
            Call RefreshView()
        End If
    End Sub

    '----------------------------------------
    Private Sub cmdNewProcedFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewProcedFolder.Click
        '----------------------------------------

        Dim strRes As String
        ' The prompt proposes the last name typed, or a fixed default the first time; an empty
        ' answer, which Cancel also gives, ends without creating anything.
        If mstrNewFld = "" Then mstrNewFld = "nova-procedura"
        strRes = InputBox(rpLang("frmActionTest", 1, 9, 1, False, "", False), rpLang("frmActionTest", 1, 9, 2, False, "", False), mstrNewFld)
        If strRes = "" Then Exit Sub
        mstrNewFld = strRes
        ' Hyphens become underscores only for the validity check, so a name like new-proc is
        ' tested as new_proc but created with its hyphen; an invalid name shows a message and
        ' reopens the prompt by calling this handler again.
        If rpU.IsItValidQName(Replace(strRes, "-", "_"), False, False, False) = False Then
            MsgBox(rpLang("frmActionTest", 1, 10, 1, False, "", False) & mstrNewFld & rpLang("frmActionTest", 1, 10, 2, False, "", False))
            cmdNewProcedFolder_Click(cmdNewProcedFolder, New System.EventArgs())
            Exit Sub
        End If

        ' A failing MkDir, for example for a folder that already exists, jumps to err_Renamed.
        On Error GoTo err_Renamed
        MkDir(TfActionDefFolder & "\" & strRes)
        On Error GoTo 0

        ' The new folder appears once the list is re-read; RefreshFolderList keeps the current
        ' selection.
        Call RefreshFolderList()
        Exit Sub

err_Renamed:

        On Error GoTo 0
        ' After reporting the failure, the prompt reopens with the rejected name prefilled; an
        ' empty answer ends the retries.
        MsgBox(rpLang("frmActionTest", 1, 11, 1, False, "", False), , rpLang("frmActionTest", 1, 11, 2, False, "", False))
        cmdNewProcedFolder_Click(cmdNewProcedFolder, New System.EventArgs())
    End Sub
    '----------------------------------------
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        '----------------------------------------

        Dim objElm As MSXML2.IXMLDOMElement

        If lstActSteps.SelectedIndex < 0 Then
            MsgBox(rpLang("frmActionTest", 2, 1, 1, False, "", False))
        ElseIf MsgBox(rpLang("frmActionTest", 2, 2, 1, False, "", False), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            'no remove
        Else
            ' mobjFileElm is the same root as mobjFileDOM.documentElement while a document is
            ' open, so the list index addresses the same step.
            objElm = mobjFileElm.childNodes(lstActSteps.SelectedIndex)
            objElm.parentNode.removeChild(objElm)
            mblnSettChanged = True
            Call RefreshView()
        End If

    End Sub

    '----------------------------------------
    Private Sub cmdRemoveFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoveFolder.Click
        '----------------------------------------
        RemoveActFolder()
    End Sub

    '----------------------------------------
    Private Sub cmdToolSaveFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToolSaveFile.Click
        '----------------------------------------

        SaveFile()
        ' Refreshing after the save updates the title, which drops the unsaved marker when
        ' SaveFile succeeded.
        Call RefreshView()
    End Sub
    '----------------------------------------
    Private Sub cmdActRegister_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdActRegister.Click
        '----------------------------------------

        If CheckSaving() = False Then Exit Sub
        ' The register dialog opens only after unsaved edits were saved or discarded.
        rpFrmLdr.TransformsRegister.ShowDialog()
    End Sub

    '=====================  module Form ================================

    Private Sub frmActionTest_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is cancelled when the user chooses Cancel or the save fails.
        If CheckSaving() = False Then e.Cancel = True
    End Sub

    '----------------------------------
    Private Sub frmActionTest_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '----------------------------------

        ToolTip1.SetToolTip(lstActions, rpLang("frmActionTest", 51, 1, 1, False, "", False))
        cmdDoNext.Text = rpLang("frmActionTest", 51, 2, 1, False, "", False)
        cmdRemove.Text = rpLang("frmActionTest", 51, 3, 1, False, "", False)
        cmdChange.Text = rpLang("frmActionTest", 51, 4, 1, False, "", False)
        cmdAdd.Text = rpLang("frmActionTest", 51, 5, 1, False, "", False)
        cmdToolSaveFile.Text = rpLang("frmActionTest", 51, 6, 1, False, "", False)
        cmdRemoveFolder.Text = rpLang("frmActionTest", 51, 7, 1, False, "", False)
        cmdNewProcedFolder.Text = rpLang("frmActionTest", 51, 8, 1, False, "", False)
        cmdActRegister.Text = rpLang("frmActionTest", 51, 9, 1, False, "", False)
        cmdClose.Text = rpLang("frmActionTest", 51, 10, 1, False, "", False)
        lblNotes.Text = rpLang("frmActionTest", 51, 11, 1, False, "", False)
        Label3.Text = rpLang("frmActionTest", 51, 12, 1, False, "", False)
        Label1.Text = rpLang("frmActionTest", 51, 13, 1, False, "", False)
        lblActStepList.Text = rpLang("frmActionTest", 51, 14, 1, False, "", False)
        Me.Text = rpLang("frmActionTest", 51, 15, 1, False, "", False)
        ' Handlers are muted during setup so that filling lists and text boxes is not taken as a
        ' user edit or selection.
        mblnUseDrivers = False
        ' When rpU.MyDir does not return the folder name held in SfTransforms, the actions folder
        ' is created; if that fails, the form hides itself.
        If rpU.MyDir(TfActionDefFolder, FileAttribute.Directory) <> rpSettings.System_Renamed.SfTransforms Then
            If rpU.MakeFolderWay(TfActionDefFolder, False, False) = False Then
                MsgBox(rpLang("frmActionTest", 2, 3, 1, False, "", False))
                Hide()
                Exit Sub
            End If
        End If
        Call RefreshFolderList()

        ' With no procedure folders the user is asked to create one; the form hides when the list
        ' is still empty afterwards.
        If lstActions.Items.Count = 0 Then
            MsgBox(rpLang("frmActionTest", 2, 4, 1, False, "", False))
            cmdNewProcedFolder_Click(cmdNewProcedFolder, New System.EventArgs())
            Call RefreshFolderList()
            If lstActions.Items.Count = 0 Then
                Hide()
                Exit Sub
            End If
        End If

        ' Opens the settings of the procedure chosen by RefreshFolderList, which is the first one
        ' unless a selection already existed.
        OpenSelectedSettings()

        Call RefreshView()
        ' Handlers are enabled only after the first view is drawn.
        mblnUseDrivers = True
    End Sub

    '----------------------------------------------
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        '----------------------------------------------

        If CheckSaving() = False Then Exit Sub
        ' Closing with unsaved edits is refused the same way as in FormClosing; Hide keeps the
        ' form instance.
        Hide()
    End Sub

    ''' <summary>
    ''' Builds &lt;actions folder&gt;\&lt;procedure name&gt;\settings.&lt;FlxTestSuffix&gt; for the
    ''' procedure at mintSelectedAct; an index outside 0 to Count-1 yields an empty string, which
    ''' OpenSelectedSettings and SaveFile treat as no selection.
    ''' </summary>
    Private ReadOnly Property SelActDestin() As String
        Get
            SelActDestin = ""
            If mintSelectedAct < Me.lstActions.Items.Count And mintSelectedAct >= 0 Then
                SelActDestin = TfActionDefFolder & "\" & lstActions.Items(mintSelectedAct) & "\" & "settings." & rpSettings.System_Renamed.FlxTestSuffix
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same range check as SelActDestin; step templates named by temp-name are loaded from
    ''' this folder, and the developers subfolder is created inside it.
    ''' </summary>
    Private ReadOnly Property SelActFolder() As String
        Get
            SelActFolder = ""
            If mintSelectedAct < Me.lstActions.Items.Count And mintSelectedAct >= 0 Then
                SelActFolder = TfActionDefFolder & "\" & lstActions.Items(mintSelectedAct)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Runs the step selected in lstActSteps and returns True only when it completed or a skip-only
    ''' check skipped it; failures show a message and return the default False. Input-only steps
    ''' just record a variable. Other steps build an input document, save it as the numbered
    ''' step-input file, transform it with the step's template and save the numbered output.
    ''' </summary>
    Private Function DoStep(ByRef objElm As MSXML2.IXMLDOMElement) As Boolean
        Dim objParamDoc As New MSXML2.DOMDocument60
        Dim objInpDoc As New MSXML2.DOMDocument60
        Dim objSelNodes As MSXML2.IXMLDOMNodeList
        Dim objApplDoc As New MSXML2.DOMDocument60
        Dim objTfmDoc As New MSXML2.DOMDocument60
        Dim objStepElm As MSXML2.IXMLDOMElement
        Dim objVariablesElm As MSXML2.IXMLDOMElement
        Dim objVariableElm As MSXML2.IXMLDOMElement
        Dim objInpElm As MSXML2.IXMLDOMElement
        Dim strPath As String
        Dim strVariablesFil As String
        Dim strFileParts() As String
        Dim strFolder As String
        Dim strPdkList As String
        Dim strRes As String
        Dim strValInp As String
        Dim intDelr As Short
        Dim strKey As String
        Dim strOutData As String
        Dim objOutputReport As New MSXML2.DOMDocument60
        Dim objResult As Object

        ' Answering No cancels the run, so a step runs only on a saved document.
        If mblnSettChanged Then
            If MsgBox(rpLang("frmActionTest", 2, 5, 1, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then
                If SaveFile() = False Then Exit Function
            Else
                Exit Function
            End If
        End If

        ' The step is read again at the list's selected index.
        objStepElm = mobjFileDOM.documentElement.childNodes(lstActSteps.SelectedIndex)

        ' All helper documents load synchronously and use XPath for selectNodes, which the later
        ' queries with local-name() and predicates rely on.
        objInpDoc.async = False
        objInpDoc.setProperty("SelectionLanguage", "XPath")
        objParamDoc.async = False
        objParamDoc.setProperty("SelectionLanguage", "XPath")
        objApplDoc.async = False
        objApplDoc.setProperty("SelectionLanguage", "XPath")
        objTfmDoc.async = False
        objTfmDoc.setProperty("SelectionLanguage", "XPath")
        objOutputReport.async = False
        objOutputReport.setProperty("SelectionLanguage", "XPath")

        ' Every file a run produces goes to the developers subfolder, which is created here when
        ' needed.
        strFolder = SelActFolder & "\" & "developers"
        strVariablesFil = strFolder & "\" & "variables." & rpSettings.System_Renamed.FlxTestSuffix

        rpU.MakeFolderWay(strFolder, False, False)

        ' Steps flagged input-only or input-and-apply first ask for the value of the variable
        ' named by var-name and store it in the variables file; a missing file starts an empty
        ' variables list, and an unreadable one stops the run.
        If rpU.ConvAttrToBln(objStepElm, "input-only") Or rpU.ConvAttrToBln(objStepElm, "input-and-apply") Then
            If rpU.MyDir(strVariablesFil, FileAttribute.Normal) = "" Then
                objParamDoc.loadXML("<?xml version='1.0' encoding='utf-8'?><variables/>")
            Else
                If objParamDoc.load(strVariablesFil) = False Then
                    MsgBox(rpLang("frmActionTest", 2, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                    Exit Function
                End If
            End If
            ' Looks up an existing entry of that name and appends a new variable element when
            ' there is none.
            objVariableElm = objParamDoc.selectSingleNode("/*/variable[@name='" & objStepElm.getAttribute("var-name") & "']")
            If objVariableElm Is Nothing Then
                objVariableElm = objParamDoc.documentElement.appendChild(objParamDoc.createElement("variable"))
            End If
            If rpU.GetAttribute(objStepElm, "var-name") = "" Then
                MsgBox(rpLang("frmActionTest", 2, 7, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Function
            End If
            objVariableElm.setAttribute("name", rpU.GetAttribute(objStepElm, "var-name"))
            ' For a d-type beginning with doct, no value is typed and only a Yes confirmation is
            ' asked, so the stored value becomes an empty quoted string; other types prompt with
            ' the current value stripped of quotes, and an empty answer stops the run.
            If Microsoft.VisualBasic.Left(rpU.GetAttribute(objStepElm, "d-type"), 4) = "doct" Then
                If MsgBox(rpLang("frmActionTest", 2, 8, 1, False, "", False) & vbNewLine & vbNewLine & rpLang("frmActionTest", 2, 8, 2, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then Exit Function
                strRes = ""
            Else
                strRes = InputBox(rpLang("frmActionTest", 2, 9, 1, False, "", False) & objStepElm.getAttribute("var-name") & ":", rpLang("frmActionTest", 2, 9, 2, False, "", False), Replace(rpU.GetAttribute(objVariableElm, "value"), "'", ""))
                If strRes = "" Then
                    Exit Function
                End If
            End If
            objVariableElm.setAttribute("name", objStepElm.getAttribute("var-name"))
            ' Types beginning curr, numb or bool are stored bare and everything else in single
            ' quotes, so the value can go straight into an XPath select or a query text; typing
            ' abc stores 'abc', while typing 12 for a numb type stores 12.
            Select Case Microsoft.VisualBasic.Left(rpU.GetAttribute(objStepElm, "d-type"), 4)
                Case "curr", "numb", "bool"
                    objVariableElm.setAttribute("value", strRes)
                Case Else
                    objVariableElm.setAttribute("value", "'" & strRes & "'")
            End Select
            If rpU.SaveDOM(objParamDoc, strVariablesFil, False) <> "" Then
                MsgBox(rpLang("frmActionTest", 2, 10, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Function
            End If
            ' An input-only step is finished here and marked done; input-and-apply continues into
            ' the transform below.
            If rpU.ConvAttrToBln(objStepElm, "input-only") Then
                objStepElm.setAttribute("done", "true")
                mblnSettChanged = True
                DoStep = True
                Exit Function
            End If
        End If
        ' Each child element of the step names an input source, and all their content is appended
        ' under this single input root.
        objInpDoc.loadXML("<?xml version='1.0' encoding='utf-8'?><input/>")
        For Each objInpElm In objStepElm.childNodes
            ' Sources of type last-in or last-out read files of the previous step, so they are
            ' refused on the first step of the list.
            If Microsoft.VisualBasic.Left(rpU.GetAttribute(objInpElm, "type"), 5) = "last-" And objStepElm.previousSibling Is Nothing Then
                MsgBox(rpLang("frmActionTest", 2, 11, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Function
            End If
            Select Case rpU.GetAttribute(objInpElm, "type")
                Case "query-result"
                    ' query-result: the element text is query text with ## placeholders;
                    ' ##pdkList## takes the content of pdkList.txt (0 if empty) and ##userId## the
                    ' tester's user id before any other names are resolved.
                    strPath = objInpElm.text
                    If InStr(1, strPath, "##pdkList##", CompareMethod.Text) > 0 Then
                        strPdkList = rpU.LoadPlainText(strFolder & "\" & "pdkList.txt")
                        If strPdkList = "" Then strPdkList = "0"
                        strPath = Replace(strPath, "##pdkList##", strPdkList, , , CompareMethod.Text)
                    End If
                    If InStr(1, strPath, "##userId##", CompareMethod.Text) > 0 Then
                        strPath = Replace(strPath, "##userId##", rpFrmLdr.ActionTest_UserId, , , CompareMethod.Text)
                    End If
                    ' Each remaining ##name## is replaced by that variable's stored value. For
                    ' a##k##b the first ## is at 2, the next search from 3 finds 5, the key is
                    ' Mid(s, 4, 1) = k, and the text becomes a, then the value of k, then b; an
                    ' unknown name stops the run.
                    Do While InStr(1, strPath, "##", CompareMethod.Text) > 0
                        intDelr = InStr(1, strPath, "##", CompareMethod.Text)
                        strKey = Mid(strPath, intDelr + 2, InStr(intDelr + 1, strPath, "##", CompareMethod.Text) - intDelr - 2)
                        ' The variables document is loaded here only when the input step above did
                        ' not already load it.
                        If objParamDoc.documentElement Is Nothing Then
                            If objParamDoc.load(strVariablesFil) = False Then
                                MsgBox(rpLang("frmActionTest", 3, 1, 1, False, "", False) & strKey & ").", MsgBoxStyle.OkOnly, rpData.Caption)
                                Exit Function
                            End If
                        End If
                        objVariableElm = objParamDoc.selectSingleNode("/*/variable[@name='" & strKey & "']")
                        If objVariableElm Is Nothing Then
                            MsgBox(rpLang("frmActionTest", 3, 2, 1, False, "", False) & strKey & rpLang("frmActionTest", 3, 2, 2, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                            Exit Function
                        End If
                        strPath = Mid(strPath, 1, intDelr - 1) & rpU.GetAttribute(objVariableElm, "value") & Mid(strPath, InStr(intDelr + 2, strPath, "##", CompareMethod.Text) + 2)
                    Loop
                    ' The final query is wrapped in a request whose select type is query-name, or
                    ' input when that attribute is empty.
                    objApplDoc.loadXML("<?xml version='1.0'?><request><sql-query><select type='input'></select></sql-query></request>")
                    objApplDoc.selectSingleNode("//select").text = strPath
                    strValInp = rpU.GetAttribute(objInpElm, "query-name")
                    If strValInp = "" Then strValInp = "input"
                    rpU.SetAttribute(objApplDoc.selectSingleNode("//select"), "type", strValInp, "")
                    ' A copy of the request is saved next to the step input, named by inserting
                    ' -req-<type> before the extension: 005-step-input.X becomes
                    ' 005-step-input-req-input.X.
                    strFileParts = Split(GetStepInDest(strFolder, True), ".")
                    strFileParts(UBound(strFileParts) - 1) = strFileParts(UBound(strFileParts) - 1) & "-req-" & strValInp
                    rpU.SaveDOM(objApplDoc, Join(strFileParts, "."), False)
                    ' Server requests log in first when the client is offline; a refused login or
                    ' an empty reply ends the run.
                    If rpFrmLdr.FxnClient.Client.OnLine = False Then
                        If rpFrmLdr.FxnClient.Client.LoginToServer(True) = False Then Exit Function
                    End If
                    objVariableElm = rpFrmLdr.FxnClient.GetXMLFromServer(objApplDoc.documentElement)
                    If objVariableElm Is Nothing Then Exit Function
                    ' The reply element is appended under the input root.
                    rpU.AppendPart(objVariableElm, objInpDoc, False)
                ' last-in and last-out read the previous step's saved input or output, located by
                ' GetStepInDest and GetStepOutDest with blnThis False.
                Case "last-in"
                    If objApplDoc.load(GetStepInDest(strFolder, False)) = False Then
                        MsgBox(rpLang("frmActionTest", 3, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Function
                    End If
                    rpU.AppendPart(objApplDoc.documentElement, objInpDoc, False)
                Case "last-out"
                    If objApplDoc.load(GetStepOutDest(strFolder, False, False)) = False Then
                        MsgBox(rpLang("frmActionTest", 3, 4, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Function
                    End If
                    rpU.AppendPart(objApplDoc.documentElement, objInpDoc, False)
                ' pdk-list and doc-refs both read pdk-list.<FlxTestSuffix> from the developers
                ' folder.
                Case "pdk-list"
                    If objApplDoc.load(strFolder & "\" & "pdk-list." & rpSettings.System_Renamed.FlxTestSuffix) = False Then
                        MsgBox(rpLang("frmActionTest", 3, 5, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Function
                    End If
                    rpU.AppendPart(objApplDoc.documentElement, objInpDoc, False)
                Case "user-detail"
                    ' user-detail asks the server for the current user record.
                    objApplDoc.loadXML("<?xml version='1.0'?><request><get-user/></request>")
                    If rpFrmLdr.FxnClient.Client.OnLine = False Then
                        If rpFrmLdr.FxnClient.Client.LoginToServer(True) = False Then Exit Function
                    End If
                    objVariableElm = rpFrmLdr.FxnClient.GetXMLFromServer(objApplDoc.documentElement)
                    If objVariableElm Is Nothing Then Exit Function
                    rpU.AppendPart(objVariableElm, objInpDoc, False)
                Case "doc-refs"
                    If objApplDoc.load(strFolder & "\" & "pdk-list." & rpSettings.System_Renamed.FlxTestSuffix) = False Then
                        MsgBox(rpLang("frmActionTest", 3, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Function
                    End If
                    rpU.AppendPart(objApplDoc.documentElement, objInpDoc, False)
                Case "file"
                    'nastav objApplDoc, existuje i na serveru vyzadovany soubor? Priloha, atp
                    If rpU.GetAttribute(objInpElm, "in-file-name") = "" Then
                        MsgBox(rpLang("frmActionTest", 3, 7, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Function
                    End If
                    ' file: the named file is loaded from the server work folder after logging in;
                    ' a load failure stops the run only when file-required is true.
                    If rpFrmLdr.FxnClient.Client.OnLine = False Then
                        If rpFrmLdr.FxnClient.Client.LoginToServer(True) = False Then Exit Function
                    End If
                    If objApplDoc.load(rpSettings.AppSettings.BasicServerFoldersSrvName & "/work/" & rpU.GetAttribute(objInpElm, "in-file-name")) = False Then
                        If rpU.GetAttribute(objInpElm, "file-required") = "true" Then
                            MsgBox(rpLang("frmActionTest", 3, 8, 1, False, "", False) & rpU.GetAttribute(objInpElm, "in-file-name") & rpLang("frmActionTest", 3, 8, 2, False, "", False) & objApplDoc.parseError.reason, MsgBoxStyle.OkOnly, rpData.Caption)
                            Exit Function
                        End If
                    End If
                    rpU.AppendPart(objApplDoc.documentElement, objInpDoc, False)
            End Select
        Next

        ' The collected input is saved as this step's input file before the template named by
        ' temp-name is loaded from the procedure folder; either failure stops the run.
        If rpU.SaveDOM(objInpDoc, GetStepInDest(strFolder, True), False) <> "" Then
            MsgBox(rpLang("frmActionTest", 3, 9, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        ElseIf objTfmDoc.load(SelActFolder & "\" & objStepElm.getAttribute("temp-name")) = False Then
            MsgBox(rpLang("frmActionTest", 3, 10, 1, False, "", False) & objTfmDoc.parseError.reason & vbNewLine & rpLang("frmActionTest", 3, 10, 2, False, "", False) & objTfmDoc.parseError.line, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Function
        ElseIf rpU.MyDir(strVariablesFil, FileAttribute.Normal) <> "" Then
            If objApplDoc.load(strVariablesFil) = False Then
                MsgBox(rpLang("frmActionTest", 3, 11, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Function
            End If
            objSelNodes = objTfmDoc.selectNodes("/*/*[(local-name()='variable' or local-name()='param')]")
            For Each objVariablesElm In objSelNodes
                objVariableElm = objApplDoc.selectSingleNode("/*/variable[@name='" & rpU.GetAttribute(objVariablesElm, "name") & "']")
                If Not objVariableElm Is Nothing Then
                    objVariablesElm.setAttribute("select", rpU.GetAttribute(objVariableElm, "value"))
                End If
            Next
        End If
        ' A top-level pdkList variable or param is bound to the contents of pdkList.txt as a
        ' quoted string, with 0 used when the file is empty.
        objVariablesElm = objTfmDoc.selectSingleNode("/*/*[(local-name()='variable' or local-name()='param') and @name='pdkList']")
        If Not objVariablesElm Is Nothing Then
            strPdkList = rpU.LoadPlainText(strFolder & "\" & "pdkList.txt")
            If strPdkList = "" Then strPdkList = "0"
            objVariablesElm.setAttribute("select", "'" & strPdkList & "'")
        End If
        ' Checks on the input decide the path: 1 runs the transform, 0 stops, and 2 skips the
        ' transform but still marks the step done.
        objResult = CheckStepData("input", objStepElm, objInpDoc)  'this is IN type check
        Select Case objResult
            Case 1
                ' Runtime errors from here until the handler is reset jump to err_MsgResult, which
                ' shows Err.Description and leaves the result False.
                On Error GoTo err_MsgResult
                ' With save-as set to xml, the transform produces an XML report saved as this
                ' step's numbered output; otherwise the transform's text result is saved as a .txt
                ' output.
                If rpU.GetAttribute(objStepElm, "save-as") = "xml" Then
                    TransformDomToObject(objInpDoc, objTfmDoc, objOutputReport)
                    If objOutputReport.parseError.errorCode <> 0 Then
                        MsgBox(rpLang("frmActionTest", 3, 12, 1, False, "", False) & Replace(objOutputReport.parseError.reason, vbNewLine, "") & ").", MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Function
                    End If
                    If rpU.SaveDOM(objOutputReport, GetStepOutDest(strFolder, True, False), False) <> "" Then
                        MsgBox(rpLang("frmActionTest", 4, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Function
                    End If
                    ' With sent-to-server true, the report is sent as a request and the reply
                    ' replaces it, overwriting the same output file.
                    If rpU.GetAttribute(objStepElm, "sent-to-server") = "true" Then
                        If rpFrmLdr.FxnClient.Client.OnLine = False Then
                            If rpFrmLdr.FxnClient.Client.LoginToServer(True) = False Then Exit Function
                        End If
                        objVariableElm = rpFrmLdr.FxnClient.GetXMLFromServer(objOutputReport.documentElement)
                        If objVariableElm Is Nothing Then Exit Function
                        objOutputReport = objVariableElm.ownerDocument
                        If rpU.SaveDOM(objOutputReport, GetStepOutDest(strFolder, True, False), False) <> "" Then
                            MsgBox(rpLang("frmActionTest", 4, 2, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                            Exit Function
                        End If
                    End If
                    ' The result checks marked input run again on the report, and a stopping check
                    ' leaves the step not done.
                    If CheckStepData("input", objStepElm, objOutputReport) = 0 Then
                        Exit Function
                    End If
                Else
                    strOutData = TransformDom(objInpDoc, objTfmDoc)
                    If rpU.SavePlainText(GetStepOutDest(strFolder, True, True), strOutData) = False Then
                        MsgBox(rpLang("frmActionTest", 4, 3, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                        Exit Function
                    End If
                    ' Non-empty text is shown as an error or as information depending on whether
                    ' text-is-error is true or false; any other value shows nothing.
                    If strOutData <> "" And rpU.GetAttribute(objStepElm, "text-is-error") = "true" Then
                        MsgBox(rpLang("frmActionTest", 4, 4, 1, False, "", False) & vbNewLine & strOutData, MsgBoxStyle.OkOnly, rpData.Caption)
                    End If
                    If strOutData <> "" And rpU.GetAttribute(objStepElm, "text-is-error") = "false" Then
                        MsgBox(rpLang("frmActionTest", 4, 5, 1, False, "", False) & vbNewLine & strOutData, MsgBoxStyle.OkOnly, rpData.Caption)
                    End If
                End If
                On Error GoTo 0
            Case 0
                Exit Function
            Case 2    'skip
        End Select

        ' On success the step is marked done and the settings file saved, which clears the dirty
        ' flag when the save works.
        DoStep = True

        objStepElm.setAttribute("done", "true")
        mblnSettChanged = True
        SaveFile()
        Exit Function

err_MsgResult:
        ' Reached only through the error handler set in case 1.
        MsgBox(rpLang("frmActionTest", 4, 6, 1, False, "", False) & vbNewLine & Err.Description, MsgBoxStyle.OkOnly, rpData.Caption)
        On Error GoTo 0

    End Function
    ''' <summary>
    ''' Evaluates each result-check child of the step whose on attribute equals strOn by running its
    ''' xpath against objDataDoc, ignoring checks that match no nodes. info-count and info-text show
    ''' a message and continue, error-count and error-text show one and return the default 0, and
    ''' skip-only returns 2; a result of 1 means no check stopped the run.
    ''' </summary>
    Private Function CheckStepData(ByRef strOn As String, ByRef objStepElm As MSXML2.IXMLDOMElement, ByRef objDataDoc As MSXML2.DOMDocument60) As Short
        Dim objResElm As MSXML2.IXMLDOMElement
        Dim objRes As MSXML2.IXMLDOMNodeList

        For Each objResElm In objStepElm.selectNodes("result-check[@on='" & strOn & "']")
            On Error GoTo err_Renamed
            ' An invalid xpath raises an error that jumps to err_Renamed, which reports it and
            ' returns 0.
            objRes = objDataDoc.selectNodes(objResElm.getAttribute("xpath"))
            On Error GoTo 0
            If objRes.length > 0 Then
                Select Case objResElm.getAttribute("type")
                    Case "info-count"
                        MsgBox(objResElm.getAttribute("title") & " " & objRes.length, MsgBoxStyle.OkOnly, rpLang("frmActionTest", 4, 7, 1, False, "", False) & rpData.Caption)
                    Case "error-count"
                        MsgBox(objResElm.getAttribute("title") & " " & objRes.length, MsgBoxStyle.OkOnly, rpLang("frmActionTest", 4, 8, 1, False, "", False) & rpData.Caption)
                        Exit Function
                    Case "info-text"
                        ' Text checks show only the first matching node's text.
                        MsgBox(objResElm.getAttribute("title") & " " & objRes.item(0).text, MsgBoxStyle.OkOnly, rpLang("frmActionTest", 4, 9, 1, False, "", False) & rpData.Caption)
                    Case "error-text"
                        MsgBox(objResElm.getAttribute("title") & " " & objRes.item(0).text, MsgBoxStyle.OkOnly, rpLang("frmActionTest", 4, 10, 1, False, "", False) & rpData.Caption)
                        Exit Function
                    Case "skip-only"
                        Return 2
                End Select
            End If
        Next
        Return 1

err_Renamed:
        MsgBox(rpLang("frmActionTest", 4, 11, 1, False, "", False) & Err.Description, MsgBoxStyle.OkOnly, rpData.Caption)
        On Error GoTo 0
    End Function
    ''' <summary>
    ''' Path of a numbered input file, using the list index plus one when blnThis is True, padded to
    ''' three digits. With step index 4 selected, blnThis True gives 005-step-input and False gives
    ''' 004-step-input, the file written by the step before; numbers above 999 keep only their last
    ''' three digits.
    ''' </summary>
    Private Function GetStepInDest(ByRef strDevFld As String, Optional ByRef blnThis As Boolean = False) As String
        GetStepInDest = strDevFld & "\" & Microsoft.VisualBasic.Right("000" & lstActSteps.SelectedIndex + IIf(blnThis, 1, 0), 3) & "-step-input." & rpSettings.System_Renamed.FlxTestSuffix
    End Function

    ''' <summary>
    ''' Same numbering as GetStepInDest for output files, with a txt extension when blnAsText is
    ''' True.
    ''' </summary>
    Private Function GetStepOutDest(ByRef strDevFld As String, Optional ByRef blnThis As Boolean = False, Optional ByRef blnAsText As Boolean = False) As String
        GetStepOutDest = strDevFld & "\" & Microsoft.VisualBasic.Right("000" & lstActSteps.SelectedIndex + IIf(blnThis, 1, 0), 3) & "-step-output." & IIf(blnAsText, "txt", rpSettings.System_Renamed.FlxTestSuffix)
    End Function
    ''' <summary>
    ''' Root folder holding one subfolder per procedure, built from three configured parts.
    ''' </summary>
    Private ReadOnly Property TfActionDefFolder() As String
        Get
            TfActionDefFolder = rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfActions & "\" & rpSettings.System_Renamed.SfTransforms
        End Get
    End Property
    ''' <summary>
    ''' Deletes the selected procedure folder after a Yes answer, while No or Cancel keep it; a
    ''' failed removal is reported, and a successful one re-reads the folder list, which moves the
    ''' selection back into range.
    ''' </summary>
    Private Sub RemoveActFolder()
        If lstActions.SelectedIndex < 0 Then
            MsgBox(rpLang("frmActionTest", 5, 10, 1, False, "", False))
        ElseIf MsgBox(rpLang("frmActionTest", 5, 11, 1, False, "", False) & lstActions.Items.Item(lstActions.SelectedIndex) & rpLang("frmActionTest", 5, 11, 2, False, "", False), MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            'no remove
        ElseIf rpU.RemoveFolder(TfActionDefFolder & "\" & lstActions.Items.Item(lstActions.SelectedIndex)) = False Then
            MsgBox(rpLang("frmActionTest", 5, 12, 1, False, "", False) & lstActions.Items.Item(lstActions.SelectedIndex) & rpLang("frmActionTest", 5, 12, 2, False, "", False))
        Else
            RefreshFolderList()
        End If
    End Sub
    '======================  list events ====================================

    '--------------------------------------------------------------
    Private Sub lstActions_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstActions.SelectedIndexChanged
        '--------------------------------------------------------------
        If mblnUseDrivers = False Then Exit Sub
        ' When the user cancels or saving fails, the previous selection is restored with handlers
        ' muted, so this handler does not run again.
        If Me.CheckSaving = False Then
            mblnUseDrivers = False
            lstActions.SelectedIndex = mintSelectedAct
            mblnUseDrivers = True
            Exit Sub
        End If
        ' The list is re-read before the new index is taken, so a folder removed on disk is
        ' dropped; the selected procedure's settings are then opened.
        RefreshFolderList()
        mintSelectedAct = lstActions.SelectedIndex
        OpenSelectedSettings()
        RefreshView()

    End Sub

    Private Sub lstActSteps_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstActSteps.DoubleClick
        ' Double-clicking a step opens it for editing, the same as cmdChange.
        cmdChange_Click(cmdChange, New System.EventArgs())
    End Sub

    Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
        If mblnUseDrivers Then
            ' Typed text goes straight into the root label attribute; RefreshView mutes this
            ' handler so that loading a document does not mark it changed.
            mobjFileDOM.documentElement.setAttribute("label", txtLabel.Text)
            mblnSettChanged = True
        End If
    End Sub
    Private Sub txtNotes_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNotes.TextChanged
        If mblnUseDrivers Then
            ' Line breaks are stored as character 173 so the notes fit in a single attribute;
            ' RefreshView turns them back into line breaks.
            mobjFileDOM.documentElement.setAttribute("notes", Replace(txtNotes.Text, vbNewLine, ChrW(173)))
            mblnSettChanged = True
        End If
    End Sub

    '=====================  module Refreshing ===============================

    '----------------------------------
    Private Sub EnableButtons()
        '----------------------------------

        If mobjFileElm Is Nothing Then
            ' Without an open document every editing and run button is disabled; the folder
            ' buttons are left as they are.
            cmdAdd.Enabled = False
            cmdDoNext.Enabled = False
            cmdChange.Enabled = False
            cmdRemove.Enabled = False
            cmdToolSaveFile.Enabled = False
        Else
            cmdAdd.Enabled = True
            cmdDoNext.Enabled = True
            cmdChange.Enabled = True
            cmdRemove.Enabled = True
            cmdToolSaveFile.Enabled = True
        End If

    End Sub
    Private Sub RefreshFolderList()

        ' Keeps the current index across a reload of the folder names, falling back to 0 when
        ' nothing was selected and to the last item when the list shrank: index 2 in a list now
        ' holding two names selects index 1. The selection is set with handlers muted, and the
        ' previous mute state is restored afterwards.
        mintSelectedAct = lstActions.SelectedIndex
        rpU.RefreshSubFolderList(lstActions, TfActionDefFolder, False)
        If lstActions.Items.Count <> 0 Then
            If mintSelectedAct < 0 Then mintSelectedAct = 0
            Dim blnUseDrivers As Boolean = mblnUseDrivers
            mblnUseDrivers = False
            If mintSelectedAct >= lstActions.Items.Count Then
                lstActions.SelectedIndex = lstActions.Items.Count - 1
                mintSelectedAct = lstActions.Items.Count - 1
            Else
                lstActions.SelectedIndex = mintSelectedAct
            End If
            mblnUseDrivers = blnUseDrivers
        End If

    End Sub
    Private Sub RefreshView()
        '-----------------------------------

        Dim objStepElm As MSXML2.IXMLDOMElement
        Dim strLabel As String

        ' Handlers stay muted while labels and steps are rewritten, and they are turned back on
        ' only when a document is shown.
        mblnUseDrivers = False

        Call EnableButtons()

        If Not mobjFileElm Is Nothing Then
            'im in the document
            txtLabel.Text = rpU.GetAttribute(mobjFileDOM.documentElement, "label")
            txtNotes.Text = Replace(rpU.GetAttribute(mobjFileDOM.documentElement, "notes"), ChrW(173), vbNewLine)
            lstActSteps.Items.Clear()
            For Each objStepElm In mobjFileDOM.documentElement.childNodes
                ' Each line starts with o for a done step or x for one not yet run, followed by
                ' the step label and the template name in parentheses.
                If rpU.GetAttribute(objStepElm, "done") = "true" Then
                    strLabel = " o "
                Else
                    strLabel = " x "
                End If
                strLabel = strLabel & rpU.GetAttribute(objStepElm, "label") & "  (" & rpU.GetAttribute(objStepElm, "temp-name") & ")"
                lstActSteps.Items.Add(strLabel)
            Next
            ' The title gains markers for a file not yet on disk and for unsaved edits.
            Me.Text = rpLang("frmActionTest", 6, 1, 1, False, "", False)
            If mblnFileExists = False Then Me.Text = Me.Text & rpLang("frmActionTest", 6, 2, 1, False, "", False)
            If mblnSettChanged Then Me.Text = Me.Text & rpLang("frmActionTest", 6, 3, 1, False, "", False)
            mblnUseDrivers = True
        End If

    End Sub

    Private Sub btnSplitActionTester_Click(sender As System.Object, e As System.EventArgs) Handles btnSplitActionTester.Click
        ' Opens the other tester without blocking this form.
        My.Forms.frmSubstepsTester.Show()
    End Sub

    Private Sub cmdActAreas_Click(sender As System.Object, e As System.EventArgs) Handles cmdActAreas.Click
        ' The proposal save runs only after the modal sorting dialog is closed.
        My.Forms.dlgActionsSorting.ShowDialog()
        rpSettings.AppSettings.ActSortsProposalSave()
    End Sub
End Class
