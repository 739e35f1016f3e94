' Runs a wizard step of five substeps that installs the icon pack chosen in frmMain, through the
' _CStepCLASS interface. A caller asks PrepareStepFace, or GoBack, which only re-runs it, to build
' the page for a substep number. It then calls DoStep to mark that substep finished, so mstrStatus
' turns to "wait" on each build and to "done" on each DoStep. Substep 1 binds a choice to the
' on-line setting that decides whether substep 2 or substep 3 builds a page. Substep 5 hands a
' CblvInsMaster with Parameters "icons" to the wizard's doing page.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class CStepInstallIcons
	Implements _CStepCLASS
	
	
	''' <summary>
	''' Read through Status. It holds "wait" after construction and after every page build, and
	''' "done" after DoStep for any substep from 1 to 5.
	''' </summary>
	Private mstrStatus As String
	''' <summary>
	''' Only stored and returned by FirstSubStepAbsNo; nothing in this class reads it.
	''' </summary>
	Private mintFirstSubStepAbsNo As Short
	
	
	''' <summary>
	''' Returned by NoOfSubSteps, and matches the cases 1 to 5 that PrepareStepFace and DoStep
	''' handle.
	''' </summary>
	Private Const NO_OF_SUBSTEPS As Short = 5
	
	
	Private Sub Class_Initialize_Renamed()
		mstrStatus = "wait"
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	''' <summary>
	''' Returns True only when the chosen FaceSubStep built a page. Substep 4, whichever of 2 and 3
	''' is skipped, and any number outside 1 to 5 all give False, yet the wizard is still shown or
	''' refreshed in every case.
	''' </summary>
	Private Function _CStepCLASS_PrepareStepFace(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.PrepareStepFace
		Dim outClasseSavedUnderRoot As Boolean
		
		outClasseSavedUnderRoot = False
		
        RpTransfer.rpFrmLdr.Wizard.LangPreLoad()
		
		RpTransfer.rpFrmLdr.Wizard.lblMainCaption.Text = RpTransfer.rpLang("CStepInstallIcons", 1, 1, 1, False, "", False)
		' The window title is a localized prefix followed by the main caption set on the line
		' above, so that line must run first.
		RpTransfer.rpFrmLdr.Wizard.Text = RpTransfer.rpLang("CStepInstallIcons", 1, 2, 1, False, "", False) & RpTransfer.rpFrmLdr.Wizard.lblMainCaption.Text
		
		Select Case pNoOfStep
			Case 1
				outClasseSavedUnderRoot = FaceSubStep01
			Case 2
				outClasseSavedUnderRoot = FaceSubStep02
			Case 3
				outClasseSavedUnderRoot = FaceSubStep03
			Case 4
				outClasseSavedUnderRoot = FaceSubStep04
			Case 5
				outClasseSavedUnderRoot = FaceSubStep05
		End Select
		
		' Status is reset even when GoBack rebuilds a page, so a substep that was already done
		' reads "wait" again.
		mstrStatus = "wait"
		' A hidden wizard is opened with ShowDialog; one that is already visible only repaints its
		' caption.
		If Not RpTransfer.rpFrmLdr.Wizard.Visible Then
			RpTransfer.rpFrmLdr.Wizard.ShowDialog()
		Else
			RpTransfer.rpFrmLdr.Wizard.lblMainCaption.Refresh()
		End If
		
		_CStepCLASS_PrepareStepFace = outClasseSavedUnderRoot
	End Function
	
	
	''' <summary>
	''' Clears the links left by the previous page, then builds the introductory info page.
	''' </summary>
	Private Function FaceSubStep01() As Boolean
		RpTransfer.rpFrmLdr.Wizard.RemoveLinks()
		With RpTransfer.rpFrmLdr.Wizard.FormInfo
			.Create()
			' The pack name sits between » and « with four spaces on each side, between two
			' localized parts: part1 & "    »Name«    " & part2.
			.Text1 = RpTransfer.rpLang("CStepInstallIcons", 1, 3, 1, False, "", False) & "    »" & frmMain.SelectedIconPackToInstall & "«    " & RpTransfer.rpLang("CStepInstallIcons", 1, 3, 2, False, "", False)
			.Text2 = RpTransfer.rpLang("CStepInstallIcons", 1, 4, 1, False, "", False)
			.ChoiceACaption = RpTransfer.rpLang("CStepInstallIcons", 1, 5, 1, False, "", False)
			.Text3 = RpTransfer.rpLang("CStepInstallIcons", 1, 8, 1, False, "", False)
			' The BasicServerFoldersIsOnLine value bound here is the flag that substeps 2 and 3
			' test to decide which of them builds a page.
			Call .SetChoiceARef(RpTransfer.rpSettings.AppSettings.BasicServerFoldersIsOnLineNode)
			RpTransfer.rpFrmLdr.Wizard.cmdNext.Visible = True
		End With
		
		FaceSubStep01 = True
	End Function
	
	
	''' <summary>
	''' Returns False and builds nothing when the server folders are marked on-line. Otherwise it
	''' asks for the folder bound to BasicReplicFoldersUpdateNode.
	''' </summary>
	Private Function FaceSubStep02() As Boolean
		If RpTransfer.rpSettings.AppSettings.BasicServerFoldersIsOnLine Then
			Exit Function
		End If
		
		RpTransfer.rpFrmLdr.Wizard.RemoveLinks()
		With RpTransfer.rpFrmLdr.Wizard.FormFindFolder
			.Create()
			.Preface = RpTransfer.rpLang("CStepInstallIcons", 1, 9, 1, False, "", False)
			.FolderWayCaption = RpTransfer.rpLang("CStepInstallIcons", 1, 10, 1, False, "", False)
			.FolderType = RpTransfer.rpLang("CStepInstallIcons", 1, 11, 1, False, "", False)
			Call .SetFolderWayRef(RpTransfer.rpSettings.AppSettings.BasicReplicFoldersUpdateNode)
			.EndNotice = RpTransfer.rpLang("CStepInstallIcons", 1, 12, 1, False, "", False)
			' Both choice captions are set to empty strings, so this folder page shows no choice
			' text.
			.ChoiceACaption = ""
			.ChoiceBCaption = ""
			RpTransfer.rpFrmLdr.Wizard.cmdPrevious.Visible = True
			RpTransfer.rpFrmLdr.Wizard.cmdNext.Visible = True
		End With
		
		FaceSubStep02 = True
	End Function
	
	''' <summary>
	''' Mirrors substep 2: it builds a page only when the server folders are on-line, so for either
	''' flag value exactly one of the two returns True.
	''' </summary>
	Private Function FaceSubStep03() As Boolean
		If Not (RpTransfer.rpSettings.AppSettings.BasicServerFoldersIsOnLine) Then
			Exit Function
		End If
		
		RpTransfer.rpFrmLdr.Wizard.RemoveLinks()
		With RpTransfer.rpFrmLdr.Wizard.FormFindFolder
			.Create()
			.Preface = RpTransfer.rpLang("CStepInstallIcons", 1, 13, 1, False, "", False)
			.FolderWayCaption = RpTransfer.rpLang("CStepInstallIcons", 2, 1, 1, False, "", False)
			.FolderType = RpTransfer.rpLang("CStepInstallIcons", 2, 2, 1, False, "", False)
			Call .SetFolderWayRef(RpTransfer.rpSettings.AppSettings.BasicServerFoldersWebRootNode)
			.EndNotice = RpTransfer.rpLang("CStepInstallIcons", 2, 3, 1, False, "", False)
			.ChoiceACaption = ""
			.ChoiceBCaption = ""
			RpTransfer.rpFrmLdr.Wizard.cmdPrevious.Visible = True
			RpTransfer.rpFrmLdr.Wizard.cmdNext.Visible = True
		End With
		
		FaceSubStep03 = True
	End Function
	
	
	''' <summary>
	''' Has an empty body, so it returns False and nothing is cleared or built for substep 4.
	''' </summary>
	Private Function FaceSubStep04() As Boolean
	End Function
	
	''' <summary>
	''' A new CblvInsMaster is created on every call, so each visit to substep 5 gives the doing
	''' page a fresh object with Parameters "icons".
	''' </summary>
	Private Function FaceSubStep05() As Boolean
		Dim LMain As _CMainCLASS

        LMain = New CblvInsMaster
		LMain.Parameters = "icons"
		RpTransfer.rpFrmLdr.Wizard.RemoveLinks()
		With RpTransfer.rpFrmLdr.Wizard.FormDoing
			.Create()
			' The way back is blocked once the work starts, and Next is hidden because no substep
			' follows 5.
			.BlockWayBackOnStartDoing = True
			.HeadText = RpTransfer.rpLang("CStepInstallIcons", 2, 8, 1, False, "", False)
			' Reads ConfigVer.FoldersServerOnLine, a different setting from the AppSettings flag
			' tested in substeps 2 and 3. IIf evaluates both rpLang calls before choosing between
			' them.
			.StartButtonLabel = IIf(RpTransfer.rpSettings.ConfigVer.FoldersServerOnLine, RpTransfer.rpLang("CStepInstallIcons", 2, 10, 1, False, "", False), RpTransfer.rpLang("CStepInstallIcons", 2, 10, 2, False, "", False))
			Call .SetDoingConnection(LMain)
			RpTransfer.rpFrmLdr.Wizard.cmdPrevious.Visible = True
			RpTransfer.rpFrmLdr.Wizard.cmdNext.Visible = False
		End With
		
		FaceSubStep05 = True
	End Function
	
	''' <summary>
	''' Each test is independent; a number outside 1 to 5 matches none and leaves the status
	''' unchanged.
	''' </summary>
	Private Sub _CStepCLASS_DoStep(ByRef pNoOfStep As Short) Implements _CStepCLASS.DoStep
		If pNoOfStep = 1 Then DoSubStep01()
		If pNoOfStep = 2 Then DoSubStep02()
		If pNoOfStep = 3 Then DoSubStep03()
		If pNoOfStep = 4 Then DoSubStep04()
		If pNoOfStep = 5 Then DoSubStep05()
	End Sub
	
	''' <summary>
	''' Undoes nothing; it rebuilds the page for the given number, and that also resets the status
	''' to "wait".
	''' </summary>
	Private Function _CStepCLASS_GoBack(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.GoBack
        _CStepCLASS_GoBack = _CStepCLASS_PrepareStepFace(pNoOfStep)
    End Function

    ''' <summary>
    ''' No substep does any work here beyond setting the status to "done".
    ''' </summary>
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
	
	Private Sub DoSubStep04()
		mstrStatus = "done"
	End Sub
	
	Private Sub GoBackStep04()
	End Sub
	
	Private Sub DoSubStep05()
		mstrStatus = "done"
    End Sub

    Private Sub GoBackStep05()
    End Sub
    ''' <summary>
    ''' A negative error number is silently reset to zero, and zero is left alone. Any other number
    ''' is saved, shown in the error view, and then adopted into a new CError.
    ''' </summary>
    Private Sub ReadPossibleError(ByRef objError As CError)
        If objError.Number < 0 Then
            objError.Number = 0
        ElseIf objError.Number Then
            Call objError.Save(False)
            With RpTransfer.rpFrmLdr.ErrorView
                .Text = RpTransfer.rpData.Caption & RpTransfer.rpLang("frmMain", 2, 10, 1, False, "", False)
                .Descr = objError.Description
                .Class_Renamed = objError.ClassName
                .Procd = objError.ProcedureName
                .Numb = objError.Number
                .Ref = objError.Reference
                .lblStopReasonAtt.Visible = Not (RpTransfer.rpSettings.AppSettings.StopOnErrCumulation)
                ' The dialog opens only if the view is hidden. After that, a nonempty RefToShow is
                ' passed to frmMain.ShowXdsDsgRef.
                If Not .Visible Then .ShowDialog()
                If Not .RefToShow = vbNullString Then
                    frmMain.ShowXdsDsgRef(.RefToShow)
                End If
            End With
            Call (New CError).AdoptContent(objError)
        End If
        ' Cleared on every path, including zero and negative error numbers.
        RpTransfer.rpFrmLdr.WizardStopEvent = False
        Exit Sub
    End Sub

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
	''' Set by the caller and returned unchanged.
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
