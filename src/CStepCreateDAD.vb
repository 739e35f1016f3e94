' Runs a wizard stage with one sub-step, which drives a CblvCrdMaster connection through the
' wizard's progress panel. The step controller calls PrepareStepFace, or GoBack, which reuses it,
' to set the captions and build the panel. It then calls DoStep, after which Status reports "done"
' instead of "wait". When the configuration asks for auto-finish, building the panel also starts
' the work and advances the wizard. An error from that run is shown through ReadPossibleError and
' switches auto-finish off in the saved configuration.
Option Compare Text
Option Strict Off
Option Explicit On

Friend Class CStepCreateDAD
	Implements _CStepCLASS
	
	
	''' <summary>
	''' Holds "wait" from construction and after every PrepareStepFace call, until DoStep sets it to
	''' "done"; the controller reads it through Status.
	''' </summary>
	Private mstrStatus As String 'default accessing property is DEFAULT
	''' <summary>
	''' Only stored and returned through FirstSubStepAbsNo; nothing in this class uses the value
	''' itself.
	''' </summary>
	Private mintFirstSubStepAbsNo As Short
	
	Private Const NO_OF_SUBSTEPS As Short = 1
	
	
	Private Sub Class_Initialize_Renamed()
		mstrStatus = "wait"
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	''' <summary>
	''' The result comes from the sub-step face, so any pNoOfStep other than 1 returns False,
	''' although the captions are still set.
	''' </summary>
	Private Function _CStepCLASS_PrepareStepFace(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.PrepareStepFace
		_CStepCLASS_PrepareStepFace = False
		mstrStatus = "wait"
		rpFrmLdr.Wizard.LangPreLoad()
		rpFrmLdr.Wizard.lblMainCaption.Text = rpLang("CStepCreateDAD", 1, 1, 1, False, "", False)
		rpFrmLdr.Wizard.Text = rpLang("CStepCreateDAD", 1, 2, 1, False, "", False) & rpFrmLdr.Wizard.lblMainCaption.Text
		Select Case pNoOfStep
			Case 1
				_CStepCLASS_PrepareStepFace = FaceSubStep01()
		End Select
		' ShowDialog is modal, so the first call blocks here until the wizard closes. Later calls
		' only repaint the caption; a wizard a later step closed is not shown again.
		If Not rpFrmLdr.Wizard.Visible AndAlso Not rpFrmLdr.Wizard.Modal Then
			rpFrmLdr.Wizard.ShowDialog()
		Else
			rpFrmLdr.Wizard.lblMainCaption.Refresh()
		End If
	End Function
	
	''' <summary>
	''' The connection object is handed to the progress panel, and the same instance is started here
	''' under auto-finish, so its RpError reflects that run.
	''' </summary>
	Private Function FaceSubStep01() As Boolean
		Dim objError As CError
		Dim objConCD As _CMainCLASS = New CblvCrdMaster  'crd MASTER CONNECTION CLASS
		
		With rpFrmLdr.Wizard
			.RemoveLinks()
			With .FormDoing
				.Create()
				.HeadText = rpLang("CStepCreateDAD", 1, 3, 1, False, "", False)
				.FootText = rpLang("CStepCreateDAD", 1, 4, 1, False, "", False)
				.StartButtonLabel = rpLang("CStepCreateDAD", 1, 5, 1, False, "", False)
				.SetDoingConnection(objConCD)
			End With
			.cmdPrevious.Visible = True
			.cmdNext.Visible = True
			' BOOL PART IF AUTO EXECUTE
			If CShort(rpSettings.ConfigVer.CreationStatus) = 5 Then
				frmMain.WizardAddDoneItem(rpLang("CStepCreateDAD", 1, 6, 1, False, "", False))
			ElseIf CShort(rpSettings.ConfigVer.CreationStatus) > 1 Then
				frmMain.WizardAddDoneItem(rpLang("CStepCreateDAD", 1, 7, 1, False, "", False))
				frmMain.WizardAddDoneItem(rpLang("CStepCreateDAD", 1, 8, 1, False, "", False))
				frmMain.WizardAddDoneItem(rpLang("CStepCreateDAD", 1, 9, 1, False, "", False))
			End If
			' Under auto-finish the work starts while the face is built and, on success, the
			' wizard moves on without waiting for the user.
			If rpSettings.ConfigVer.CreationAutoFinish Then
				objConCD.StartDoing()
				' Any nonzero number counts as failure, including a negative one that
				' ReadPossibleError then clears without showing; auto-finish is turned off and
				' saved, so the next pass waits for the user.
				If objConCD.RpError.Number Then
					objError = objConCD.RpError
					ReadPossibleError(objError)
					rpSettings.ConfigVer.CreationAutoFinish = False
					rpSettings.ConfigVer.Save("", "")
					GoTo ErrorTrap
				Else
					.Steps.DoNext()
				End If
			End If
		End With
		FaceSubStep01 = True
		Exit Function
ErrorTrap: 
		FaceSubStep01 = False
	End Function
	
	
	''' <summary>
	''' Only sub-step 1 exists, so other numbers leave Status unchanged.
	''' </summary>
	Private Sub _CStepCLASS_DoStep(ByRef pNoOfStep As Short) Implements _CStepCLASS.DoStep
		If pNoOfStep = 1 Then DoSubStep01()
	End Sub
	
	''' <summary>
	''' Going back rebuilds the face, which resets Status to "wait" and, under auto-finish, runs the
	''' work again.
	''' </summary>
	Private Function _CStepCLASS_GoBack(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.GoBack
		_CStepCLASS_GoBack = _CStepCLASS_PrepareStepFace(pNoOfStep)
	End Function
	
	
	Private Sub DoSubStep01()
		mstrStatus = "done"
	End Sub
	
	Private Sub GoBackStep01()
	End Sub
	
	''' <summary>
	''' A negative number is reset to 0 without being shown, and zero does nothing. A positive
	''' number is saved and shown in the modal error view unless that view is already open, and any
	''' reference picked there is opened in the main form. In every case the wizard stop flag is
	''' cleared afterwards.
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
				.Text = rpData.Caption & rpLang("CStepCreateDAD", 1, 10, 1, False, "", False)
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
	
	Private Property _CStepCLASS_FirstSubStepAbsNo() As Short Implements _CStepCLASS.FirstSubStepAbsNo
		Get
			_CStepCLASS_FirstSubStepAbsNo = mintFirstSubStepAbsNo
		End Get
		Set(ByVal Value As Short)
			mintFirstSubStepAbsNo = Value
		End Set
	End Property
End Class
