' Runs a five-page wizard sequence that gathers XDS definition files and branch ranges into
' rpSettings.ConfigVer, then hands a CblvCmpMaster connection to a progress page. PrepareStepFace
' sets the captions and dispatches the page number to a FaceSubStepNN builder, which fills one
' sub-form of rpFrmLdr.Wizard and binds its controls to configuration nodes. Pages 3 and 4 return
' False when they do not apply. DoStep only marks the status "done", and GoBack simply rebuilds
' the page. mstrStatus is shared between these calls, and mstrLoadError passes a load failure from
' PrepareXdsBranches to SetRganges. Option Compare Text makes every string comparison here
' case-insensitive, including UpdateStatus = "complete" and str_Status = "available".
Option Compare Text

Partial Friend Class CStepCompleteXDS
    Implements _CStepCLASS

    ''' <summary>
    ''' Matches the five cases handled in PrepareStepFace and DoStep, and is reported through
    ''' NoOfSubSteps.
    ''' </summary>
    Const NO_OF_SUBSTEPS As Short = 5

    ''' <summary>
    ''' Set to "wait" whenever a page is built and to "done" when DoStep runs for pages 1 to 5, and
    ''' read back through Status.
    ''' </summary>
    Private mstrStatus As String
    ''' <summary>
    ''' Only stored and returned through FirstSubStepAbsNo; no other member of this class reads it.
    ''' </summary>
    Private mintFirstSubStepAbsNo As Short

    ''' <summary>
    ''' Cleared at the start of PrepareXdsBranches and filled when a definition fails to load, and
    ''' SetRganges shows it when the branch array comes back as Nothing.
    ''' </summary>
    Dim mstrLoadError As String

    '===========================================================================================
    'SUPPORT FUNCTIONS
    '===========================================================================================
    Private Sub Class_Initialize_Renamed()
        mstrStatus = "wait"
    End Sub
    Public Sub New()
        Call Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' The window title is the text from language item (1,2,1) followed by the main caption. A
    ''' builder returns False for a page that does not apply, which happens on page 3 or 4. A number
    ''' outside 1 to 5 runs no builder, so the result stays False, but the wizard is still shown or
    ''' refreshed.
    ''' </summary>
    Private Function _CStepCLASS_PrepareStepFace(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.PrepareStepFace
        Dim blnResult As Boolean = False

        rpFrmLdr.Wizard.LangPreLoad()
        rpFrmLdr.Wizard.lblMainCaption.Text = rpLang("CStepCompleteXDS", 1, 1, 1, False, "", False)
        rpFrmLdr.Wizard.Text = rpLang("CStepCompleteXDS", 1, 2, 1, False, "", False) & rpFrmLdr.Wizard.lblMainCaption.Text

        Select Case pNoOfStep
            Case 1
                blnResult = FaceSubStep01()
            Case 2
                blnResult = FaceSubStep02()
            Case 3
                blnResult = FaceSubStep03()
            Case 4
                blnResult = FaceSubStep04()
            Case 5
                blnResult = FaceSubStep05()
        End Select

        ' The status goes back to "wait" even when the builder reported that its page does not
        ' apply.
        mstrStatus = "wait"

        ' The first call opens the wizard modally and blocks until it closes. Later calls only
        ' refresh the caption of the open form, or do nothing once a later step has closed it
        ' (under Mono a closed modal form is no longer Visible while its dialog still runs).
        If Not rpFrmLdr.Wizard.Visible AndAlso Not rpFrmLdr.Wizard.Modal Then
            rpFrmLdr.Wizard.ShowDialog()
        Else
            rpFrmLdr.Wizard.lblMainCaption.Refresh()
        End If

        Return blnResult
    End Function
    ''' <summary>
    ''' Builds the opening info page with three choices bound to configuration nodes. Previous is
    ''' hidden because there is no earlier page. Choice C is bound only in two cases. When
    ''' UpdateStatus is "complete", update-only is forced to False and the choice is disabled. When
    ''' more than one version exists, the choice is bound and given a caption. Otherwise it stays
    ''' enabled with no reference or caption set here.
    ''' </summary>
    Private Function FaceSubStep01() As Boolean

        With rpFrmLdr.Wizard
            .RemoveLinks()

            With .FormInfo
                .Create()
                .Text1 = rpLang("CStepCompleteXDS", 1, 3, 1, False, "", False) & vbCrLf & vbCrLf & rpLang("CStepCompleteXDS", 1, 3, 2, False, "", False)
                .Text2 = rpLang("CStepCompleteXDS", 1, 4, 1, False, "", False) & vbCrLf &
                    rpLang("CStepCompleteXDS", 1, 4, 2, False, "", False) & vbCrLf &
                    rpLang("CStepCompleteXDS", 1, 4, 3, False, "", False) & vbCrLf &
                    rpLang("CStepCompleteXDS", 1, 4, 4, False, "", False)
                .Text3 = rpLang("CStepCompleteXDS", 1, 5, 1, False, "", False)

                .TaskListCapt = rpLang("CStepCompleteXDS", 1, 2, 2, False, "", False)

                .SetChoiceARef(rpSettings.ConfigVer.CreationAutoFinishNode)
                .ChoiceACaption = rpLang("CStepCompleteXDS", 1, 6, 1, False, "", False)

                .SetChoiceBRef(rpSettings.ConfigVer.CreationDoProtocolNode)
                .ChoiceBCaption = rpLang("CStepCompleteXDS", 1, 7, 1, False, "", False)

                .ChoiceCEnabled = True
                If rpSettings.UpdateStatus = "complete" Then
                    ' Cleared before the node is bound, so with an update already complete the
                    ' page can only show update-only as off.
                    rpSettings.ConfigVer.CreationUpdateOnly = False
                    .SetChoiceCRef(rpSettings.ConfigVer.CreationUpdateOnlyNode)
                    .ChoiceCEnabled = False

                ElseIf rpSettings.AppSettings.VersionsCount > 1 Then
                    .SetChoiceCRef(rpSettings.ConfigVer.CreationUpdateOnlyNode)
                    .ChoiceCCaption = rpLang("CStepCompleteXDS", 1, 8, 1, False, "", False)

                End If

            End With

            .cmdPrevious.Visible = False
            .cmdNext.Visible = True

            SetFirstStepInfoList()

        End With
        Return True
    End Function
    ''' <summary>
    ''' Builds the main XDS file picker. Choice A binds the "only main" flag, which FaceSubStep03
    ''' and PrepareXdsBranches read later. Choice B offers the update filter only when update-only
    ''' was chosen on page 1. Otherwise it is unbound with Nothing and an empty caption, so no
    ''' binding made on an earlier visit stays active.
    ''' </summary>
    Private Function FaceSubStep02() As Boolean
        With rpFrmLdr.Wizard
            .RemoveLinks()
            With .FormFindFile
                .Create()
                .Preface = rpLang("CStepCompleteXDS", 1, 9, 1, False, "", False)
                .FileWayCaption = rpLang("CStepCompleteXDS", 1, 10, 1, False, "", False)
                .FileTypeName = rpLang("CStepCompleteXDS", 1, 11, 1, False, "", False)
                .FileFilter = "definitions (*.xds)|*.xds|XML files (*.xml)|*.xml|all files (*.*)|*.*"
                .SetFileNameRef(rpSettings.ConfigVer.CreationInputsXDSMainNode)

                .SetChoiceARef(rpSettings.ConfigVer.CreationInputsXDSOnlyMainNode)
                .EndNotice = ""
                .ChoiceACaption = rpLang("CStepCompleteXDS", 1, 13, 1, False, "", False)

                If rpSettings.ConfigVer.CreationUpdateOnly Then
                    .ChoiceBCaption = rpLang("CStepCompleteXDS", 1, 13, 2, False, "", False)
                    .SetChoiceBRef(rpSettings.ConfigVer.CreationInputsLUpFilterOnNode)
                Else
                    .ChoiceBCaption = ""
                    .SetChoiceBRef(Nothing)
                End If

            End With
            .cmdPrevious.Visible = True
            .cmdNext.Visible = True

        End With
        Return True
    End Function
    ''' <summary>
    ''' Builds the list of additional XDS files bound to CreationInputsXDS under the "additional"
    ''' tag. It is skipped by returning False when only the main definition is used. FileName is
    ''' emptied so the entry box starts blank on each visit.
    ''' </summary>
    Private Function FaceSubStep03() As Boolean
        If rpSettings.ConfigVer.CreationInputsXDSOnlyMain Then
            Return False
        End If

        With rpFrmLdr.Wizard
            .RemoveLinks()
            With .FormFindFileList
                .Create()
                .FileListCaption = rpLang("CStepCompleteXDS", 1, 14, 1, False, "", False)
                .FileWayCaption = rpLang("CStepCompleteXDS", 2, 1, 1, False, "", False)
                .FileTypeName = rpLang("CStepCompleteXDS", 1, 11, 1, False, "", False)
                .FileFilter = "definitions (*.xds)|*.xds|XML files (*.xml)|*.xml|all files (*.*)|*.*"
                .FileName = ""
                .SetFileListRef(rpSettings.ConfigVer.CreationInputsXDS, "additional")
                .EndNotice = rpLang("CStepCompleteXDS", 2, 4, 1, False, "", False)
            End With
            .cmdPrevious.Visible = True
            .cmdNext.Visible = True
        End With
        Return True
    End Function
    Private Function FaceSubStep04() As Boolean
        ' Returns False and builds nothing when there are no branches.
        If rpSettings.AppSettings.BranchNodeList.length = 0 Then Return False

        With rpFrmLdr.Wizard
            .RemoveLinks()
            With .FormCheckList
                .Create()
                .HeadText = rpLang("CStepCompleteXDS", 2, 2, 1, False, "", False)
                .FootText = rpLang("CStepCompleteXDS", 2, 3, 1, False, "", False)

                SetRganges(.CheckList)

            End With
            .cmdPrevious.Visible = True
            .cmdNext.Visible = True
        End With
        Return True
    End Function
    ''' <summary>
    ''' Builds the progress page around a new CblvCmpMaster created on each call. It then reports
    ''' earlier progress to the main form from CreationStatus. A status of 5 adds one item, a status
    ''' of 1 to 4 adds two items, and 0 or less adds nothing.
    ''' </summary>
    Private Function FaceSubStep05() As Boolean
        Dim objConnection As _CMainCLASS = New CblvCmpMaster

        With rpFrmLdr.Wizard
            Call .RemoveLinks()
            With .FormDoing
                Call .Create()
                .HeadText = rpLang("CStepCompleteXDS", 2, 5, 1, False, "", False)
                .FootText = rpLang("CStepCompleteXDS", 2, 6, 1, False, "", False)
                .StartButtonLabel = rpLang("CStepCompleteXDS", 2, 7, 1, False, "", False)

                Call .SetDoingConnection(objConnection)

            End With
            .cmdPrevious.Visible = True
            .cmdNext.Visible = True
        End With

        If CShort(rpSettings.ConfigVer.CreationStatus) = 5 Then
            frmMain.WizardAddDoneItem(rpLang("CStepCompleteXDS", 2, 8, 1, False, "", False))

        ElseIf CShort(rpSettings.ConfigVer.CreationStatus) > 0 Then
            frmMain.WizardAddDoneItem(rpLang("CStepCompleteXDS", 2, 9, 1, False, "", False))
            frmMain.WizardAddDoneItem(rpLang("CStepCompleteXDS", 2, 10, 1, False, "", False))

        End If

        Return True
    End Function
    ''' <summary>
    ''' Rebuilds both the checklist and the configured ranges from scratch, starting with a fixed
    ''' checked default row. If the XDS branch codes cannot be read, the error is shown and only the
    ''' default row remains. Each branch gets a status checked in this order: "deleted" first, then
    ''' "available" when BranchGet finds it, then "disabled". Its source is "XDS" when the
    ''' definitions list its code. For example, a branch that is not deleted, is known to BranchGet
    ''' and is listed in the XDS is added as available, source XDS, and checked.
    ''' </summary>
    Private Sub SetRganges(ByRef lstCheckList As CheckedListBox)
        Dim objBranchs As MSXML2.IXMLDOMNodeList = rpSettings.AppSettings.BranchAllNodeList(True, True)
        Call lstCheckList.Items.Clear()
        Call rpSettings.ConfigVer.CreationRangesClear()
        Call lstCheckList.Items.Add("000  ✅ [default]", True)
        ' The list is disabled as soon as it is filled with the default row, and it stays disabled
        ' after the loop, so the user only sees the check states and cannot change them.
        lstCheckList.Enabled = False

        Dim objBranchBase As MSXML2.IXMLDOMElement
        Dim objBranchXds As MSXML2.IXMLDOMElement
        Dim objBranchGrp As MSXML2.IXMLDOMElement
        Dim strBranchGrpCode As String
        Dim lngBranchGrpCode As Long
        Dim bln_Deleted As Boolean
        Dim str_Status As String
        Dim str_Source As String

        Dim astrGrpCodes() As String = PrepareXdsBranches()
        If astrGrpCodes Is Nothing Then
            MsgBox(mstrLoadError, MsgBoxStyle.OkOnly, rpData.Caption)

            Exit Sub
        End If

        For Each objBranchGrp In objBranchs
            strBranchGrpCode = Trim(objBranchGrp.getAttribute("code"))
            If strBranchGrpCode = "" Then
                ' A branch with no code is handled under "---", which is also the value passed to
                ' the array lookup and to BranchGet.
                strBranchGrpCode = "---"
            End If

            ' A non-negative index means one of the loaded XDS definitions lists this code.
            lngBranchGrpCode = rpU.GetValueIndexInArray(astrGrpCodes, strBranchGrpCode)
            objBranchBase = rpSettings.AppSettings.BranchGet(strBranchGrpCode)

            bln_Deleted = rpU.GetAttribute(objBranchGrp, "deleted") = "true"
            ' A branch that is not deleted is always listed. A deleted branch appears only if the
            ' XDS still names it or BranchGet still finds it.
            If Not bln_Deleted Or lngBranchGrpCode >= 0 Or objBranchBase IsNot Nothing Then
                If bln_Deleted Then
                    str_Status = "deleted"
                ElseIf objBranchBase IsNot Nothing Then
                    str_Status = "available"
                Else
                    str_Status = "disabled"
                End If
                str_Source = IIf(lngBranchGrpCode >= 0, "XDS", "")

                objBranchXds = rpSettings.ConfigVer.CreationRangesSetItemNode(strBranchGrpCode, rpU.ConvAttrToLngLng(objBranchGrp, "no"), str_Status, str_Source)
                ' A row is added only when CreationRangesSetItemNode returns a node, and the
                ' node's text becomes the row caption. The row is checked only when the branch is
                ' both available and listed in the XDS.
                If objBranchXds IsNot Nothing Then
                    Call lstCheckList.Items.Add(objBranchXds.text, IIf(str_Status = "available" And lngBranchGrpCode >= 0, True, False))
                End If
            End If

        Next

    End Sub
    ''' <summary>
    ''' Collects branch codes from the "branches" attribute of the main definition and of each
    ''' additional one. The codes are merged through AddStringToArray. It returns Nothing on the
    ''' first failed load and an empty array when no codes are found. For example, "A1; B2,,C3"
    ''' becomes "A1,B2,,C3" and splits into A1, B2, "" and C3, and the empty entry is skipped.
    ''' </summary>
    Private Function PrepareXdsBranches() As String()
        Dim astrGrpCodesAdd() As String
        Dim astrGrpCodes(-1) As String

        Dim objDefinition As New CdatXDS
        Dim strBranchs As String
        Dim intMaxXDS As Short

        Dim intXDS As Short
        Dim intBranch As Short

        PrepareXdsBranches = Nothing
        mstrLoadError = ""
        With rpSettings
            ' With only-main off and 3 additional files, the loop runs 0 to 3. Index 0 loads the
            ' main file, and indexes 1 to 3 load additional entries 0 to 2. Otherwise only index 0
            ' runs.
            intMaxXDS = IIf(Not .ConfigVer.CreationInputsXDSOnlyMain And .ConfigVer.CreationInputsXDSAdditionalCount > 0, .ConfigVer.CreationInputsXDSAdditionalCount, 0)
            For intXDS = 0 To intMaxXDS
                If Not objDefinition.LoadSpec(IIf(intXDS = 0, .ConfigVer.CreationInputsXDSMain, .ConfigVer.GetAdditionalXDSWay(intXDS - 1))) Then
                    mstrLoadError = objDefinition.RpError.Description & rpLang("CblvCmpMaster", 3, 1, 1, False, "", False)

                    ' Leaves the function returning Nothing, the value set at its start, with
                    ' mstrLoadError holding the reason.
                    Exit Function
                End If
                strBranchs = Trim(rpU.GetAttribute(objDefinition.DocumentElement, "branches"))
                If strBranchs <> "" Then
                    astrGrpCodesAdd = strBranchs.Replace(";", ",").Replace(" ", "").Split(",")

                    For intBranch = 0 To UBound(astrGrpCodesAdd)
                        If Trim(astrGrpCodesAdd(intBranch)) <> "" Then
                            Call rpU.AddStringToArray(astrGrpCodes, Trim(astrGrpCodesAdd(intBranch)), True, True, False)
                        End If
                    Next
                End If
            Next
        End With

        PrepareXdsBranches = astrGrpCodes
    End Function

    ''' <summary>
    ''' Every valid page only marks the status "done". Any other number leaves the status unchanged.
    ''' </summary>
    Private Sub _CStepCLASS_DoStep(ByRef pNoOfStep As Short) Implements _CStepCLASS.DoStep
        If pNoOfStep = 1 Then Call DoSubStep01()
        If pNoOfStep = 2 Then Call DoSubStep02()
        If pNoOfStep = 3 Then Call DoSubStep03()
        If pNoOfStep = 4 Then Call DoSubStep04()
        If pNoOfStep = 5 Then Call DoSubStep05()
    End Sub
    ''' <summary>
    ''' Going back undoes nothing. It rebuilds the named page, which rebinds its controls and resets
    ''' the status to "wait".
    ''' </summary>
    Private Function _CStepCLASS_GoBack(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.GoBack
        Return _CStepCLASS_PrepareStepFace(pNoOfStep)
    End Function

    Private Sub DoSubStep01()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep01()
        'nothing
    End Sub

    Private Sub DoSubStep02()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep02()
        'nothing
    End Sub

    Private Sub DoSubStep03()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep03()
        'nothing
    End Sub

    Private Sub DoSubStep04()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep04()
        'nothing
    End Sub

    Private Sub DoSubStep05()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep05()
        'nothing
    End Sub

    ''' <summary>
    ''' A negative error number is silently reset to 0. A positive one is saved and shown in
    ''' ErrorView, whose dialog opens only if it is not already visible. If the user picked a
    ''' reference there, it is opened in the main form. The content is then copied into a new
    ''' CError. WizardStopEvent is cleared in every case.
    ''' </summary>
    Private Sub ReadPossibleError(ByRef objError As CError)
        If objError.Number < 0 Then
            objError.Number = 0

        ElseIf objError.Number <> 0 Then
            Dim objNewError As CError
            Call objError.Save(False)

            With rpFrmLdr.ErrorView
                .Text = rpData.Caption & rpLang("CStepCompleteXDS", 2, 11, 1, False, "", False)
                .Descr = objError.Description
                .Class_Renamed = objError.ClassName
                .Procd = objError.ProcedureName
                .Numb = CStr(objError.Number)
                .Ref = objError.Reference
                ' The stop-reason label shows only when the setting that stops on accumulated
                ' errors is off.
                .lblStopReasonAtt.Visible = Not rpSettings.AppSettings.StopOnErrCumulation
                If Not .Visible Then .ShowDialog()

                If .RefToShow <> "" Then
                    frmMain.ShowXdsDsgRef(.RefToShow)
                End If
            End With

            objNewError = New CError()
            objNewError.AdoptContent(objError)
        End If

        rpFrmLdr.WizardStopEvent = False
    End Sub

    ''' <summary>
    ''' Fills the first page's summary from two parallel arrays with nine entries each. Labels are
    ''' prefixed "(P)" or "(I)" and taken from other steps' language tables. Flags show the shared
    ''' yes text or "-", and other settings show their raw value.
    ''' </summary>
    Private Sub SetFirstStepInfoList()
        Dim strYes As String = rpLang("CReplicUtilities", 1, 2, 1, False, "", False)
        With rpFrmLdr.Wizard.FormInfo
            Dim astrFeatures() As String = {}
            Dim astrAnswers() As String = {}
            Dim strAnswer As String = "-"

            Call rpU.AddStringToArray(astrFeatures, "(P) " & rpLang("CStepCreatePages", 1, 6, 1, False, "", False), False, False, False)
            Call rpU.AddStringToArray(astrAnswers, IIf(rpSettings.ConfigVer.CreationForR01Only, strYes, strAnswer), False, False, False)
            Call rpU.AddStringToArray(astrFeatures, "(P) " & rpLang("CStepCreatePages", 1, 6, 2, False, "", False), False, False, False)
            Call rpU.AddStringToArray(astrAnswers, IIf(rpSettings.ConfigVer.CreationSetChecks, strYes, strAnswer), False, False, False)
            Call rpU.AddStringToArray(astrFeatures, "(P) " & rpLang("CStepCreatePages", 1, 7, 1, False, "", False), False, False, False)
            Call rpU.AddStringToArray(astrAnswers, CStr(rpSettings.ConfigVer.CreationForRoleNum), False, False, False)

            Call rpU.AddStringToArray(astrFeatures, "(I) " & rpLang("CStepInstallVersion", 1, 5, 1, False, "", False), False, False, False)
            Call rpU.AddStringToArray(astrAnswers, IIf(rpSettings.ConfigVer.FoldersServerOnLine, strYes, strAnswer), False, False, False)
            Call rpU.AddStringToArray(astrFeatures, "(I) " & rpLang("CStepInstallVersion", 1, 6, 2, False, "", False), False, False, False)
            Call rpU.AddStringToArray(astrAnswers, IIf(rpSettings.ConfigVer.FoldersServerMakeVerFusXcf, strYes, strAnswer), False, False, False)
            Call rpU.AddStringToArray(astrFeatures, "(I) " & rpLang("CStepInstallVersion", 1, 7, 1, False, "", False), False, False, False)
            Call rpU.AddStringToArray(astrAnswers, IIf(rpSettings.ConfigVer.CreationAskBeforeCloseVer, strYes, strAnswer), False, False, False)
            Call rpU.AddStringToArray(astrFeatures, "(I) " & rpLang("CStepInstallVersion", 1, 10, 2, False, "", False), False, False, False)
            Call rpU.AddStringToArray(astrAnswers, rpSettings.ConfigVer.FoldersInstallPrepare, False, False, False)
            Call rpU.AddStringToArray(astrFeatures, "(I) " & rpLang("CStepInstallVersion", 2, 1, 2, False, "", False), False, False, False)
            Call rpU.AddStringToArray(astrAnswers, rpSettings.ConfigVer.FoldersServerWebRoot, False, False, False)
            Call rpU.AddStringToArray(astrFeatures, "(I) " & rpLang("CStepInstallVersion", 2, 5, 2, False, "", False), False, False, False)
            Call rpU.AddStringToArray(astrAnswers, rpSettings.ConfigVer.FoldersServerDatabase, False, False, False)

            Dim lngFeature As Long
            ' Both arrays are indexed up to UBound(astrAnswers), so every feature added above
            ' needs a matching answer. Each label is padded or cut to 30 characters, so "(P)
            ' Roles" becomes 30 characters followed by " 3".
            For lngFeature = 0 To UBound(astrAnswers)
                Call .AddInfoListItem(Left(astrFeatures(lngFeature) & Space(30), 30) & " " & astrAnswers(lngFeature))
            Next
        End With
    End Sub

    '===========================================================================================
    'DATA PROPERTIES
    '===========================================================================================
    Private ReadOnly Property _CStepCLASS_NoOfSubSteps() As Short Implements _CStepCLASS.NoOfSubSteps
        Get
            _CStepCLASS_NoOfSubSteps = NO_OF_SUBSTEPS
        End Get
    End Property
    Private ReadOnly Property _CStepCLASS_Status() As String Implements _CStepCLASS.Status
        Get
            _CStepCLASS_Status = mstrStatus
        End Get
    End Property
    ''' <summary>
    ''' Kept for the caller through the interface; nothing in this class reads it.
    ''' </summary>
    Private Property _CStepCLASS_FirstSubStepAbsNo() As Short Implements _CStepCLASS.FirstSubStepAbsNo
        Get
            _CStepCLASS_FirstSubStepAbsNo = mintFirstSubStepAbsNo
        End Get
        Set(ByVal Value As Short)
            mintFirstSubStepAbsNo = Value
        End Set
    End Property
End Class
