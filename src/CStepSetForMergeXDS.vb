''' <summary>
''' Shows three wizard pages that collect the XDS definition files to merge: an info page, a file
''' picker bound to the main XDS setting with a choice bound to the "only main" flag, and a list
''' page for further XDS files. The driver calls PrepareStepFace to show a sub-step and DoStep when
''' Next is pressed. DoStep only sets the status to "done", and PrepareStepFace sets it back to
''' "wait", so each page must pass through DoStep before the driver moves on. When the "only main"
''' flag is set, sub-step 3 returns False and the driver skips it.
''' </summary>
Friend Class CStepSetForMergeXDS
    Implements _CStepCLASS
    Private mstrStatus As String
    Private mintFirstSubStepAbsNo As Short

    'proved this step
    Private Const NO_OF_SUBSTEPS As Short = 3

    Private Sub Class_Initialize_Renamed()
        mstrStatus = "wait"
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' A number outside 1 to 3 matches no case and returns False, which the driver treats as a page
    ''' to skip.
    ''' </summary>
    Private Function CStepCLASS_PrepareStepFace(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.PrepareStepFace
        Dim blnImRef As Boolean

        blnImRef = False

        rpFrmLdr.Wizard.LangPreLoad()

        rpFrmLdr.Wizard.lblMainCaption.Text = rpLang("CStepSetForMergeXDS", 1, 1, 1)
        rpFrmLdr.Wizard.Text = rpLang("CStepSetForMergeXDS", 1, 2, 1) & rpFrmLdr.Wizard.lblMainCaption.Text

        Select Case pNoOfStep
            Case 1
                blnImRef = FaceSubStep01()

            Case 2
                blnImRef = FaceSubStep02()

            Case 3
                blnImRef = FaceSubStep03()
        End Select

        ' Setting "wait" means that only a DoStep for the page just shown can let the driver
        ' advance.
        mstrStatus = "wait"

        ' The first call opens the wizard as a modal dialog; later calls only refresh the caption.
        If rpFrmLdr.Wizard.Visible = False Then
            rpFrmLdr.Wizard.ShowDialog()
        Else
            rpFrmLdr.Wizard.lblMainCaption.Refresh()
        End If

        CStepCLASS_PrepareStepFace = blnImRef
    End Function

    Private Function FaceSubStep01() As Boolean
        With rpFrmLdr.Wizard
            .RemoveLinks()
            With .FormInfo
                .Create()
                .Text1 = rpLang("CStepSetForMergeXDS", 1, 3, 1)
                .Text2 = rpLang("CStepSetForMergeXDS", 1, 4, 1)
                .Text3 = rpLang("CStepSetForMergeXDS", 1, 5, 1)
            End With

            .cmdNext.Visible = True
        End With

        FaceSubStep01 = True
    End Function

    Private Function FaceSubStep02() As Boolean
        With rpFrmLdr.Wizard
            .RemoveLinks()
            With .FormFindFile
                .Create()
                .Preface = rpLang("CStepSetForMergeXDS", 1, 6, 1)
                .FileWayCaption = rpLang("CStepSetForMergeXDS", 1, 7, 1)
                .FileTypeName = rpLang("CStepSetForMergeXDS", 1, 8, 1)
                ' Each label is paired with its pattern by "|", giving three choices: .xds, .xml
                ' or any file.
                .FileFilter = "definitions (*.xds)|*.xds|XML files (*.xml)|*.xml|all files (*.*)|*.*"
                .SetFileNameRef(rpSettings.ConfigVer.CreationInputsXDSMainNode)
                ' The choice box writes the "only main" flag that FaceSubStep03 tests to decide
                ' whether the list page appears.
                .SetChoiceARef(rpSettings.ConfigVer.CreationInputsXDSOnlyMainNode)
                .EndNotice = ""
                .ChoiceACaption = rpLang("CStepSetForMergeXDS", 1, 10, 1)
                .ChoiceBCaption = ""
            End With

            .cmdNext.Visible = True
            .cmdNext.Visible = True
        End With

        FaceSubStep02 = True
    End Function

    Private Function FaceSubStep03() As Boolean
        With rpFrmLdr.Wizard
            ' With only the main file wanted, no page is built and False is returned, so the
            ' driver's loop moves past this sub-step. Going forward, this passes the last sub-step
            ' of this step, and going back it lands on sub-step 2.
            If rpSettings.ConfigVer.CreationInputsXDSOnlyMain Then
                FaceSubStep03 = False
            Else
                .RemoveLinks()
                With .FormFindFileList
                    .Create()
                    .FileListCaption = rpLang("CStepSetForMergeXDS", 1, 11, 1)
                    .FileWayCaption = rpLang("CStepSetForMergeXDS", 2, 1, 1)
                    .FileTypeName = rpLang("CStepSetForMergeXDS", 2, 2, 1)
                    .FileFilter = "definitions (*.xds)|*.xds|XML files (*.xml)|*.xml|all files (*.*)|*.*"
                    ' The file name field starts empty each time the list page is built.
                    .FileName = ""
                    .SetFileListRef(rpSettings.ConfigVer.CreationInputsXDS, "additional")
                    .EndNotice = rpLang("CStepSetForMergeXDS", 2, 4, 1)
                End With

                .cmdNext.Visible = True
                .cmdNext.Visible = True

                FaceSubStep03 = True
            End If
        End With
    End Function

    ''' <summary>
    ''' Any number other than 1 to 3 leaves the status unchanged, so the driver does not advance.
    ''' </summary>
    Private Sub CStepCLASS_DoStep(ByRef pNoOfStep As Short) Implements _CStepCLASS.DoStep
        If pNoOfStep = 1 Then Call DoSubStep01()
        If pNoOfStep = 2 Then Call DoSubStep02()
        If pNoOfStep = 3 Then Call DoSubStep03()
    End Sub

    ''' <summary>
    ''' Going back only shows the requested page again and returns whether it was shown.
    ''' </summary>
    Private Function CStepCLASS_GoBack(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.GoBack
        CStepCLASS_GoBack = CStepCLASS_PrepareStepFace(pNoOfStep)
    End Function

    Private Sub DoSubStep01()
        mstrStatus = "done"
    End Sub

    Private Sub GoBackStep01()

    End Sub

    Private Sub DoSubStep02()
        mstrStatus = "done"
    End Sub

    Private Sub GoBackStep02()

    End Sub

    Private Sub DoSubStep03()
        mstrStatus = "done"
    End Sub

    Private Sub GoBackStep03()

    End Sub

    Private ReadOnly Property CStepCLASS_NoOfSubSteps() As Short Implements _CStepCLASS.NoOfSubSteps
        Get
            CStepCLASS_NoOfSubSteps = NO_OF_SUBSTEPS
        End Get
    End Property

    Private ReadOnly Property CStepCLASS_Status() As String Implements _CStepCLASS.Status
        Get
            CStepCLASS_Status = mstrStatus
        End Get
    End Property

    Private Property CStepCLASS_FirstSubStepAbsNo() As Short Implements _CStepCLASS.FirstSubStepAbsNo
        Get
            CStepCLASS_FirstSubStepAbsNo = mintFirstSubStepAbsNo
        End Get
        Set(ByVal Value As Short)
            mintFirstSubStepAbsNo = Value
        End Set
    End Property

End Class
