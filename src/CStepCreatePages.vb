' Runs a wizard stage with two sub-steps: sub-step 1 shows an options page tied to configuration
' nodes, and sub-step 2 drives a CblvCrpMaster connection through the progress panel. The step
' controller calls PrepareStepFace or GoBack with a sub-step number, then DoStep, which sets
' Status to "done". Under auto-finish, sub-step 1 advances the absolute step number and builds
' sub-step 2 at once, which starts the work and moves the wizard on. An error from that run is
' shown, turns auto-finish off in the saved configuration and makes both faces return False.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class CStepCreatePages
	Implements _CStepCLASS
	
	
	
	''' <summary>
	''' Reads "wait" after construction and after each PrepareStepFace call, and "done" once DoStep
	''' runs for either sub-step.
	''' </summary>
	Private mstrStatus As String ' default accessing property is DEFAULT
	Private mintFirstSubStepAbsNo As Short
	
	''' <summary>
	''' Reported through NoOfSubSteps, so the controller treats this stage as spanning sub-steps 1
	''' and 2.
	''' </summary>
	Private Const NO_OF_SUBSTEPS As Short = 2
	
	Private Sub Class_Initialize_Renamed()
		mstrStatus = "wait"
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	''' <summary>
	''' Numbers other than 1 or 2 run no face and return False.
	''' </summary>
	Private Function _CStepCLASS_PrepareStepFace(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.PrepareStepFace
		
		_CStepCLASS_PrepareStepFace = False
		rpFrmLdr.Wizard.LangPreLoad()
		rpFrmLdr.Wizard.lblMainCaption.Text = rpLang("CStepCreatePages", 1, 1, 1, False, "", False)
		rpFrmLdr.Wizard.Text = rpLang("CStepCreatePages", 1, 2, 1, False, "", False) & rpFrmLdr.Wizard.lblMainCaption.Text
		
		' Set before the sub-step face is built, so a step that auto-finish completes while
		' building it stays "done".
		mstrStatus = "wait"
		Select Case pNoOfStep
			Case 1
				_CStepCLASS_PrepareStepFace = FaceSubStep01()
			Case 2
				_CStepCLASS_PrepareStepFace = FaceSubStep02()
		End Select
		' A wizard a later step closed is not shown again.
		If Not rpFrmLdr.Wizard.Visible AndAlso Not rpFrmLdr.Wizard.Modal Then
			rpFrmLdr.Wizard.ShowDialog()
		Else
			rpFrmLdr.Wizard.lblMainCaption.Refresh()
		End If
	End Function
	
	''' <summary>
	''' The two choices and the text box are given configuration nodes rather than plain values,
	''' with captions loaded from the language table.
	''' </summary>
	Private Function FaceSubStep01() As Boolean
		
		With rpFrmLdr.Wizard
			.RemoveLinks()
			With .FormInfo
				.Create()
				.Text1 = rpLang("CStepCreatePages", 1, 3, 1, False, "", False)
				.Text2 = rpLang("CStepCreatePages", 1, 4, 1, False, "", False)
				.Text3 = rpLang("CStepCreatePages", 1, 5, 1, False, "", False)
				.SetChoiceARef(rpSettings.ConfigVer.CreationForR01OnlyNode)
				.SetChoiceBRef(rpSettings.ConfigVer.CreationSetChecksNode)
				.ChoiceACaption = rpLang("CStepCreatePages", 1, 6, 1, False, "", False)
				.ChoiceBCaption = rpLang("CStepCreatePages", 1, 6, 2, False, "", False)
				
				.SetTextBoxRef(rpSettings.ConfigVer.CreationForRoleNumNode)
				.TextBoxCaption = rpLang("CStepCreatePages", 1, 7, 1, False, "", False)
				
			End With
			.cmdPrevious.Visible = True
			.cmdNext.Visible = True
			
		End With
		' Under auto-finish the options page is passed over: the absolute step number is advanced
		' to match sub-step 2, whose face is built immediately, and its failure makes this face
		' fail too.
		If rpSettings.ConfigVer.CreationAutoFinish Then
			rpFrmLdr.Wizard.Steps.IncrementAbsStepNo()
			If Not FaceSubStep02() Then GoTo ErrorTrap
		End If
		FaceSubStep01 = True
		
		Exit Function
ErrorTrap: 
		FaceSubStep01 = False
	End Function
	
	''' <summary>
	''' The panel and the auto-run share one connection instance, so its RpError describes the run
	''' started here.
	''' </summary>
	Private Function FaceSubStep02() As Boolean
		Dim objError As CError
		Dim objConCrp As _CMainCLASS
		
		objConCrp = New CblvCrpMaster
		
		With rpFrmLdr.Wizard
			.RemoveLinks()
			With .FormDoing
				.Create()
				.HeadText = rpLang("CStepCreatePages", 1, 8, 1, False, "", False)
				.FootText = rpLang("CStepCreatePages", 1, 9, 1, False, "", False)
				.StartButtonLabel = rpLang("CStepCreatePages", 1, 10, 1, False, "", False)
				.SetDoingConnection(objConCrp)
			End With
			.cmdPrevious.Visible = True
			.cmdNext.Visible = True
			' BOOL PART IF AUTO EXECUTE
			If CShort(rpSettings.ConfigVer.CreationStatus) = 5 Then
				frmMain.WizardAddDoneItem(rpLang("CStepCreatePages", 1, 11, 1, False, "", False))
			ElseIf CShort(rpSettings.ConfigVer.CreationStatus) > 3 Then
				frmMain.WizardAddDoneItem(rpLang("CStepCreatePages", 2, 1, 1, False, "", False))
				frmMain.WizardAddDoneItem(rpLang("CStepCreatePages", 2, 2, 1, False, "", False))
			End If
			If rpSettings.ConfigVer.CreationAutoFinish Then
				objConCrp.StartDoing()
				' Any nonzero number, negative ones included, counts as failure; auto-finish is
				' switched off and saved before the face returns False.
				If objConCrp.RpError.Number Then
					objError = objConCrp.RpError
					ReadPossibleError(objError)
					rpSettings.ConfigVer.CreationAutoFinish = False
					rpSettings.ConfigVer.Save("", "")
					GoTo ErrorTrap
				Else
					.Steps.DoNext()
				End If
			End If
		End With
		FaceSubStep02 = True
		Exit Function
ErrorTrap: 
		FaceSubStep02 = False
	End Function
	
	''' <summary>
	''' Both sub-steps only mark the stage done, and any other number changes nothing.
	''' </summary>
	Private Sub _CStepCLASS_DoStep(ByRef pNoOfStep As Short) Implements _CStepCLASS.DoStep
		If pNoOfStep = 1 Then DoSubStep01()
		If pNoOfStep = 2 Then DoSubStep02()
	End Sub
	
	''' <summary>
	''' Rebuilding the face resets Status to "wait"; for sub-step 1 under auto-finish it also runs
	''' sub-step 2's work again.
	''' </summary>
	Private Function _CStepCLASS_GoBack(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.GoBack
		_CStepCLASS_GoBack = _CStepCLASS_PrepareStepFace(pNoOfStep)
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
	
	''' <summary>
	''' A negative number is reset to 0 silently, and zero does nothing. A positive one is saved,
	''' shown modally with this stage's caption unless the view is already open, and a reference
	''' chosen there is opened in the main form. The stop flag is cleared in every case.
	''' </summary>
	Private Sub ReadPossibleError(ByRef objError As CError)
		Dim frmErr As frmErrorView
		Dim objNewError As CError
		If objError.Number < 0 Then
			objError.Number = 0
		ElseIf objError.Number Then 
			objError.Save(False)
			frmErr = rpFrmLdr.ErrorView
			
			With frmErr
				.Text = rpData.Caption & rpLang("CStepCreatePages", 2, 3, 1, False, "", False)
				.Descr = objError.Description
				.Class_Renamed = objError.ClassName
				.Procd = objError.ProcedureName
				.Numb = CStr(objError.Number)
				.Ref = objError.Reference
				.lblStopReasonAtt.Visible = Not rpSettings.AppSettings.StopOnErrCumulation
				
				If Not .Visible Then .ShowDialog()
				If .RefToShow <> "" Then frmMain.ShowXdsDsgRef(.RefToShow)
			End With
			objNewError = New CError
			objNewError.AdoptContent(objError)
			
		End If
		rpFrmLdr.WizardStopEvent = False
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
	''' Kept only for the controller; this class never reads it otherwise.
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
