' Runs a wizard step of twelve sub-steps that gathers the initial application settings into an
' app-init-temp XML document. The constructor loads an empty skeleton of that document, and each
' FaceSubStepNN fills one of the wizard's reused forms (info, file finder, file list, folder
' finder, progress) with texts from rpLang and hands it the XML nodes it edits through Set...Ref
' calls. The caller drives the step: PrepareStepFace builds a page for a sub-step number, DoStep
' marks a sub-step as done, and GoBack rebuilds an earlier page through PrepareStepFace. Several
' faces return False without touching the wizard when flags chosen on earlier pages (clone/@done,
' versions-folder/@separate, server/@on-line) are not "true", and the last page hands a
' CblvInitAppSettsMaster to the progress form. Option Compare Text makes those comparisons with
' "true" ignore case.
Option Compare Text

Friend Class CStepInitAppSetts
	Implements _CStepCLASS

	''' <summary>
	''' Holds "wait" from construction and after every PrepareStepFace, and "done" once DoStep has
	''' handled a sub-step; the caller reads it through Status.
	''' </summary>
	Private mstrStatus As String
	''' <summary>
	''' Only stored and returned through FirstSubStepAbsNo; nothing else in this class reads it.
	''' </summary>
	Private mintFirstSubStepAbsNo As Short
	
	''' <summary>
	''' Returned by NoOfSubSteps. PrepareStepFace has cases 1 to 12, but DoStep has cases only for 1
	''' to 11.
	''' </summary>
	Const NO_OF_SUBSTEPS As Short = 12
	
	''' <summary>
	''' Sets the starting status; New calls it before loading the XML skeleton.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mstrStatus = "wait"
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
        ' Every node the faces later select is created here, so those SelectSingleNode calls find
        ' their targets. The defaults matter: clone done='false' makes pages 2 to 4 return False
        ' until page 1's choice turns it on, server on-line='true' makes pages 10 and 11 apply
        ' unless page 9 clears it, and the empty web-site-folder and dad-roles-folder let those
        ' pages fill in defaults. The skeleton has no hist-file node for page 4.
        RpTransfer.rpSettings.AppInitTemp.DOM.loadXML("<?xml version='1.0' encoding='utf-8'?><app-init-temp><app-name/><work-folder/><clone done='false' xds-file='' xrl-file=''/><versions-folder separate='false'/><config-folders main='' data=''/><server on-line='true' confirm-termination='false' address='https://' web-site-folder='' dad-roles-folder=''/></app-init-temp>")
	End Sub
	
	''' <summary>
	''' Sets the window captions, builds the page for pNoOfStep, then shows the wizard modally if it
	''' is hidden, or only refreshes the caption if it is already visible.
	''' </summary>
	Private Function _CStepCLASS_PrepareStepFace(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.PrepareStepFace
		Dim rtnVal As Boolean
		
		rtnVal = False
		
		rpFrmLdr.Wizard.LangPreLoad()
        ' The main caption must be set first because the next line appends it to the window title.
        ' The title is a prefix text followed by the caption.
        rpFrmLdr.Wizard.lblMainCaption.Text = rpLang("CStepInitAppSetts", 1, 1, 1, False, "", False)
        rpFrmLdr.Wizard.Text = rpLang("CStepInitAppSetts", 1, 2, 1, False, "", False) & rpFrmLdr.Wizard.lblMainCaption.Text
		
		' A number outside 1 to 12 builds no page and leaves the result False, but the captions
		' and the show or refresh below still run.
		Select Case pNoOfStep
			Case 1
				rtnVal = FaceSubStep01
				
			Case 2
				rtnVal = FaceSubStep02
				
			Case 3
				rtnVal = FaceSubStep03
				
			Case 4
				rtnVal = FaceSubStep04
				
			Case 5
				rtnVal = FaceSubStep05
				
			Case 6
				rtnVal = FaceSubStep06
				
			Case 7
				rtnVal = FaceSubStep07
				
			Case 8
				rtnVal = FaceSubStep08
				
			Case 9
				rtnVal = FaceSubStep09
				
			Case 10
				rtnVal = FaceSubStep10
				
			Case 11
				rtnVal = FaceSubStep11
				
			Case 12
				rtnVal = FaceSubStep12
				
		End Select
		
		' The status is reset after every face, including faces that return False, so a sub-step
		' counts as "done" only after DoStep runs for it.
		mstrStatus = "wait"
		' ShowDialog blocks until the wizard closes, so the first call returns only then. Later
		' calls, made while the wizard is visible, return at once.
		If Not rpFrmLdr.Wizard.Visible Then
			rpFrmLdr.Wizard.ShowDialog()
		Else
			rpFrmLdr.Wizard.lblMainCaption.Refresh()
		End If
		
		_CStepCLASS_PrepareStepFace = rtnVal
	End Function
	
	Private Function FaceSubStep01() As Boolean
		Dim FormInfo As CfrmInfo
		
		' Each face that builds a page calls RemoveLinks before it touches a form. Faces that
		' return False exit before this call, so they leave the wizard as it was.
		rpFrmLdr.Wizard.RemoveLinks()

        FormInfo = rpFrmLdr.Wizard.FormInfo
        FormInfo.Create()
        FormInfo.Text1 = rpLang("CStepInitAppSetts", 1, 3, 1, False, "", False)
        FormInfo.Text2 = rpLang("CStepInitAppSetts", 1, 4, 1, False, "", False)
        ' Choice A edits clone/@done, the flag that decides whether pages 2, 3 and 4 build
        ' anything.
        FormInfo.SetChoiceARef(rpSettings.AppInitTemp.SelectSingleNode("/*/clone/@done"))
        ' This caption is a literal string, unlike the other captions, which come from rpLang.
        FormInfo.TextBoxCaption = "name: "
        FormInfo.ChoiceACaption = rpLang("CStepInitAppSetts", 3, 4, 1, False, "", False)
        FormInfo.ChoiceBCaption = ""
        ' The text box edits the text of the app-name element rather than an attribute.
        FormInfo.SetTextBoxRef(rpSettings.AppInitTemp.SelectSingleNode("/*/app-name"))

        ' Previous is hidden only on this first page; every later page shows it.
        rpFrmLdr.Wizard.cmdPrevious.Visible = False
		rpFrmLdr.Wizard.cmdNext.Visible = True
		' Only the local reference is cleared; the form itself is still reached through
		' rpFrmLdr.Wizard.FormInfo.
		FormInfo = Nothing
		
		FaceSubStep01 = True
	End Function
	
	Private Function FaceSubStep02() As Boolean
		Dim FindFile As CfrmFindFile
		
		' Any value but "true" (in any case), including an empty attribute, returns False at once.
		' So this page applies only when cloning was chosen on page 1.
		If rpU.GetChildAttrText(rpSettings.AppInitTemp.DocumentElement, "clone", "done") <> "true" Then
			FaceSubStep02 = False
			Exit Function
		End If

        rpFrmLdr.Wizard.RemoveLinks()

        FindFile = rpFrmLdr.Wizard.FormFindFile
        FindFile.Create()
        FindFile.Preface = rpLang("CStepInitAppSetts", 3, 5, 1, False, "", False)
        FindFile.FileWayCaption = rpLang("CStepInitAppSetts", 3, 6, 1, False, "", False)
        FindFile.FileTypeName = rpLang("CStepInitAppSetts", 3, 7, 1, False, "", False)
        ' The filter uses the label|pattern pair format of the file dialogs, and the .xds pair
        ' comes first.
        FindFile.FileFilter = "definitions (*.xds)|*.xds|XML files (*.xml)|*.xml|all files (*.*)|*.*"
        ' The chosen path is stored in clone/@xds-file.
        FindFile.SetFileNameRef(rpSettings.AppInitTemp.SelectSingleNode("/*/clone/@xds-file"))
        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = True
        FindFile.EndNotice = rpLang("CStepInitAppSetts", 3, 8, 1, False, "", False)
        FindFile.ChoiceACaption = ""
        FindFile.ChoiceBCaption = ""
        FindFile = Nothing

        FaceSubStep02 = True
    End Function
	
	Private Function FaceSubStep03() As Boolean
        Dim FindFile As CfrmFindFile

        ' Uses the same clone/@done gate as page 2.
        If rpU.GetChildAttrText(rpSettings.AppInitTemp.DocumentElement, "clone", "done") <> "true" Then
            FaceSubStep03 = False
            Exit Function
        End If

        rpFrmLdr.Wizard.RemoveLinks()

        FindFile = rpFrmLdr.Wizard.FormFindFile
        FindFile.Create()
        FindFile.Preface = rpLang("CStepInitAppSetts", 3, 9, 1, False, "", False)
        FindFile.FileWayCaption = rpLang("CStepInitAppSetts", 3, 10, 1, False, "", False)
        FindFile.FileTypeName = rpLang("CStepInitAppSetts", 3, 11, 1, False, "", False)
        FindFile.FileFilter = "role-list (*.xrl)|*.xrl|XML files (*.xml)|*.xml|all files (*.*)|*.*"
        ' The chosen path is stored in clone/@xrl-file.
        FindFile.SetFileNameRef(rpSettings.AppInitTemp.SelectSingleNode("/*/clone/@xrl-file"))
        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = True
        FindFile.EndNotice = rpLang("CStepInitAppSetts", 3, 12, 1, False, "", False)
        FindFile.ChoiceACaption = ""
        FindFile.ChoiceBCaption = ""
        FindFile = Nothing

        FaceSubStep03 = True
    End Function
	
	Private Function FaceSubStep04() As Boolean
        Dim FindFileList As CfrmFindFileList

        If rpU.GetChildAttrText(rpSettings.AppInitTemp.DocumentElement, "clone", "done") <> "true" Then
            FaceSubStep04 = False
            Exit Function
        End If

        rpFrmLdr.Wizard.RemoveLinks()

        FindFileList = rpFrmLdr.Wizard.FormFindFileList
        FindFileList.Create()
        ' The texts for this page are taken from the CStepCreateDAD section of the language table,
        ' not from this step's own section.
        FindFileList.FileListCaption = rpLang("CStepCreateDAD", 2, 2, 1, False, "", False)
        FindFileList.FileWayCaption = rpLang("CStepCreateDAD", 2, 1, 1, False, "", False)
        FindFileList.FileTypeName = rpLang("CStepCreateDAD", 2, 3, 1, False, "", False)
        FindFileList.FileFilter = "definitions (*.XDS)|*.xds|data arrays (*.DAD)|*.dad|all files (*.*)|*.*"
        FindFileList.FileName = ""
        ' The whole clone element is passed along with the name "hist-file", not a single node as
        ' on the other pages.
        FindFileList.SetFileListRef(rpSettings.AppInitTemp.SelectSingleNode("/*/clone"), "hist-file")
        FindFileList.EndNotice = rpLang("CStepCreateDAD", 2, 4, 1, False, "", False)
        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = True
        FindFileList = Nothing

        FaceSubStep04 = True
    End Function
	
	Private Function FaceSubStep05() As Boolean
		Dim FindFolder As CfrmFindFolder
		
		rpFrmLdr.Wizard.RemoveLinks()

        FindFolder = rpFrmLdr.Wizard.FormFindFolder
        FindFolder.Create()
        FindFolder.Preface = rpLang("CStepInitAppSetts", 1, 5, 1, False, "", False)
        FindFolder.FolderWayCaption = rpLang("CStepInitAppSetts", 1, 6, 1, False, "", False)
        ' The folder type uses entry 2 of the same text index (6) as the folder caption.
        FindFolder.FolderType = rpLang("CStepInitAppSetts", 1, 6, 2, False, "", False)
        FindFolder.SetFolderWayRef(rpSettings.AppInitTemp.SelectSingleNode("/*/work-folder"))
        ' The two notice texts are joined with two line breaks, which leaves a blank line between
        ' them.
        FindFolder.EndNotice = rpLang("CStepInitAppSetts", 1, 8, 1, False, "", False) & vbCrLf & vbCrLf & rpLang("CStepInitAppSetts", 1, 9, 2, False, "", False)
        FindFolder.ChoiceACaption = rpLang("CStepInitAppSetts", 1, 9, 1, False, "", False)
        FindFolder.ChoiceBCaption = ""
        ' Choice A edits versions-folder/@separate, which decides whether page 6 builds anything.
        FindFolder.SetChoiceARef(rpSettings.AppInitTemp.SelectSingleNode("/*/versions-folder/@separate"))
        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = True
        FindFolder = Nothing

        FaceSubStep05 = True
    End Function
	
	Private Function FaceSubStep06() As Boolean
		Dim FindFolder As CfrmFindFolder
		
		' Returns False unless separate versions were chosen on page 5.
		If rpU.GetChildAttrText(rpSettings.AppInitTemp.DocumentElement, "versions-folder", "separate") <> "true" Then
			FaceSubStep06 = False
			Exit Function
		End If

        rpFrmLdr.Wizard.RemoveLinks()

        FindFolder = rpFrmLdr.Wizard.FormFindFolder
        FindFolder.Create()
        FindFolder.Preface = rpLang("CStepInitAppSetts", 1, 10, 1, False, "", False)
        FindFolder.FolderWayCaption = rpLang("CStepInitAppSetts", 1, 11, 1, False, "", False)
        FindFolder.FolderType = rpLang("CStepInitAppSetts", 1, 11, 2, False, "", False)
        ' The folder path is stored as the text of the versions-folder element itself, while page
        ' 5's flag is an attribute of that same element.
        FindFolder.SetFolderWayRef(rpSettings.AppInitTemp.SelectSingleNode("/*/versions-folder"))

        FindFolder.EndNotice = rpLang("CStepInitAppSetts", 1, 8, 1, False, "", False)
        FindFolder.ChoiceACaption = ""
        FindFolder.ChoiceBCaption = ""
        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = True
        FindFolder = Nothing

        FaceSubStep06 = True
    End Function
	
	Private Function FaceSubStep07() As Boolean
		Dim FindFolder As CfrmFindFolder
		
		rpFrmLdr.Wizard.RemoveLinks()

        FindFolder = rpFrmLdr.Wizard.FormFindFolder
        FindFolder.Create()
        FindFolder.Preface = rpLang("CStepInitAppSetts", 1, 12, 1, False, "", False)
        ' The caption joins the shared prefix text 7/1 with 7/3. Page 8 joins the same prefix with
        ' 7/4.
        FindFolder.FolderWayCaption = rpLang("CStepInitAppSetts", 1, 7, 1, False, "", False) & rpLang("CStepInitAppSetts", 1, 7, 3, False, "", False)
        FindFolder.FolderType = rpLang("CStepInitAppSetts", 1, 7, 2, False, "", False)
        ' The chosen folder is stored in config-folders/@main.
        FindFolder.SetFolderWayRef(rpSettings.AppInitTemp.SelectSingleNode("/*/config-folders/@main"))

        FindFolder.EndNotice = rpLang("CStepInitAppSetts", 1, 8, 2, False, "", False)
        FindFolder.ChoiceACaption = ""
        FindFolder.ChoiceBCaption = ""
        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = True
        FindFolder = Nothing

        FaceSubStep07 = True
    End Function
	
	Private Function FaceSubStep08() As Boolean
		Dim FindFolder As CfrmFindFolder
		
		rpFrmLdr.Wizard.RemoveLinks()

        FindFolder = rpFrmLdr.Wizard.FormFindFolder
        FindFolder.Create()
        FindFolder.Preface = rpLang("CStepInitAppSetts", 1, 13, 1, False, "", False)
        FindFolder.FolderWayCaption = rpLang("CStepInitAppSetts", 1, 7, 1, False, "", False) & rpLang("CStepInitAppSetts", 1, 7, 4, False, "", False)
        FindFolder.FolderType = rpLang("CStepInitAppSetts", 1, 7, 2, False, "", False)
        ' The chosen folder is stored in config-folders/@data.
        FindFolder.SetFolderWayRef(rpSettings.AppInitTemp.SelectSingleNode("/*/config-folders/@data"))

        FindFolder.EndNotice = rpLang("CStepInitAppSetts", 1, 8, 2, False, "", False)
        FindFolder.ChoiceACaption = ""
        FindFolder.ChoiceBCaption = ""
        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = True
        FindFolder = Nothing

        FaceSubStep08 = True
    End Function
	
	Private Function FaceSubStep09() As Boolean
		Dim FormInfo As CfrmInfo
		
		rpFrmLdr.Wizard.RemoveLinks()

        FormInfo = rpFrmLdr.Wizard.FormInfo
        FormInfo.Create()
        FormInfo.Text1 = rpLang("CStepInitAppSetts", 1, 14, 1, False, "", False)
        ' Four texts are joined with a line break between each pair.
        FormInfo.Text2 = rpLang("CStepInitAppSetts", 2, 1, 1, False, "", False) & vbCrLf & rpLang("CStepInitAppSetts", 2, 1, 2, False, "", False) & vbCrLf & rpLang("CStepInitAppSetts", 2, 1, 3, False, "", False) & vbCrLf & rpLang("CStepInitAppSetts", 2, 1, 4, False, "", False)
        FormInfo.Text3 = rpLang("CStepInitAppSetts", 2, 2, 1, False, "", False)
        FormInfo.ChoiceACaption = rpLang("CStepInitAppSetts", 2, 3, 1, False, "", False)
        ' Choice A edits server/@on-line, which decides whether pages 10 and 11 build anything.
        FormInfo.SetChoiceARef(rpSettings.AppInitTemp.SelectSingleNode("/*/server/@on-line"))
        FormInfo.ChoiceBCaption = rpLang("CStepInitAppSetts", 2, 4, 1, False, "", False)
        ' Choice B edits server/@confirm-termination.
        FormInfo.SetChoiceBRef(rpSettings.AppInitTemp.SelectSingleNode("/*/server/@confirm-termination"))
        FormInfo.TextBoxCaption = rpLang("CStepInitAppSetts", 2, 5, 1, False, "", False)
        FormInfo.SetTextBoxRef(rpSettings.AppInitTemp.SelectSingleNode("/*/server/@address"))

        FormInfo = Nothing

        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = True

        FaceSubStep09 = True
    End Function
	
	Private Function FaceSubStep10() As Boolean
        Dim curNode As MSXML2.IXMLDOMNode

        ' Returns False when on-line mode is off, and leaves web-site-folder unchanged.
        If rpU.GetChildAttrText(rpSettings.AppInitTemp.DocumentElement, "server", "on-line") <> "true" Then
            FaceSubStep10 = False
            Exit Function
        End If

        curNode = rpSettings.AppInitTemp.SelectSingleNode("/*/server/@web-site-folder")
        If curNode.text = "" Then curNode.text = rpU.GetChildNdAttr(rpSettings.AppInitTemp.DocumentElement, "server", "address") & "/replic-update/web"

        rpFrmLdr.Wizard.RemoveLinks()

        Dim FindFolder As CfrmFindFolder
        FindFolder = rpFrmLdr.Wizard.FormFindFolder
        FindFolder.Create()
        FindFolder.Preface = rpLang("CStepInitAppSetts", 2, 6, 1, False, "", False)
        FindFolder.FolderWayCaption = rpLang("CStepInitAppSetts", 2, 7, 1, False, "", False)
        FindFolder.FolderType = rpLang("CStepInitAppSetts", 2, 8, 1, False, "", False)
        ' The same node that may have just received the default is passed on, so the form shows
        ' that default.
        FindFolder.SetFolderWayRef(curNode)
        FindFolder.EndNotice = rpLang("CStepInitAppSetts", 2, 9, 1, False, "", False)
        FindFolder.ChoiceACaption = ""
        FindFolder.ChoiceBCaption = ""
        FindFolder = Nothing
        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = True

        FaceSubStep10 = True
    End Function
	
	Private Function FaceSubStep11() As Boolean
        Dim curNode As MSXML2.IXMLDOMNode

        If rpU.GetChildAttrText(rpSettings.AppInitTemp.DocumentElement, "server", "on-line") <> "true" Then
            FaceSubStep11 = False
            Exit Function
        End If

        ' Same rule as page 10: the folder is filled from the address plus "/replic-update/dad"
        ' only while the attribute is empty.
        curNode = rpSettings.AppInitTemp.SelectSingleNode("/*/server/@dad-roles-folder")
        If curNode.text = "" Then curNode.text = rpU.GetChildNdAttr(rpSettings.AppInitTemp.DocumentElement, "server", "address") & "/replic-update/dad"

        rpFrmLdr.Wizard.RemoveLinks()

        Dim FindFolder As CfrmFindFolder
        FindFolder = rpFrmLdr.Wizard.FormFindFolder
        FindFolder.Create()
        FindFolder.Preface = rpLang("CStepInitAppSetts", 2, 10, 1, False, "", False)
        FindFolder.FolderWayCaption = rpLang("CStepInitAppSetts", 2, 11, 1, False, "", False)
        FindFolder.FolderType = rpLang("CStepInitAppSetts", 2, 12, 1, False, "", False)
        FindFolder.SetFolderWayRef(curNode)
        FindFolder.EndNotice = rpLang("CStepInitAppSetts", 2, 13, 1, False, "", False)
        FindFolder.ChoiceACaption = ""
        FindFolder.ChoiceBCaption = ""
        FindFolder = Nothing
        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = True

        FaceSubStep11 = True
    End Function
	
	Private Function FaceSubStep12() As Boolean
		Dim MainClass As _CMainCLASS
		
		' A new master object is made each time this page is built and is passed to the progress
		' form through SetDoingConnection.
		MainClass = New CblvInitAppSettsMaster
		rpFrmLdr.Wizard.RemoveLinks()

        Dim FormDoing As CfrmDoing
        FormDoing = rpFrmLdr.Wizard.FormDoing
        FormDoing.Create()
        FormDoing.HeadText = rpLang("CStepInitAppSetts", 2, 14, 1, False, "", False)
        FormDoing.FootText = rpLang("CStepInitAppSetts", 3, 1, 1, False, "", False)
        FormDoing.StartButtonLabel = rpLang("CStepInitAppSetts", 3, 2, 1, False, "", False)
        FormDoing.SetDoingConnection(MainClass)
        FormDoing = Nothing

        rpFrmLdr.Wizard.cmdPrevious.Visible = True
        rpFrmLdr.Wizard.cmdNext.Visible = False
        FaceSubStep12 = True
    End Function

    '==========================================================================================
    Private Sub _CStepCLASS_DoStep(ByRef pNoOfStep As Short) Implements _CStepCLASS.DoStep
        'Performs n-th substep actions.
        Select Case pNoOfStep
            ' Each handled case only sets the status to "done". A number outside 1 to 11,
            ' including 12, leaves it at the "wait" set by the last PrepareStepFace.
            Case 1
                DoSubStep01()
            Case 2
                DoSubStep02()
            Case 3
                DoSubStep03()
            Case 4
                DoSubStep04()
            Case 5
                DoSubStep05()
            Case 6
                DoSubStep06()
            Case 7
                DoSubStep07()
            Case 8
                DoSubStep08()
            Case 9
                DoSubStep09()
            Case 10
                DoSubStep10()
            Case 11
                DoSubStep11()

        End Select
    End Sub

    '------------------------------------------------------------------------------------------
    Private Function _CStepCLASS_GoBack(ByRef pNoOfStep As Short) As Boolean Implements _CStepCLASS.GoBack
        'Retruns to n-th substep and prepares its face.
        _CStepCLASS_GoBack = _CStepCLASS_PrepareStepFace(pNoOfStep)
    End Function

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep01()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep01()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep02()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep02()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep03()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep03()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep04()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep04()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep05()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep05()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep06()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep06()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep07()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep07()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep08()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep08()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep09()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep09()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep10()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep10()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub DoSubStep11()
        mstrStatus = "done"
    End Sub
    Private Sub GoBackStep11()
    End Sub

    '------------------------------------------------------------------------------------------
    Private Sub ReadPossibleError(ByRef objError As CError)
        ' A negative number is reset to zero and shows nothing. A zero number skips the whole
        ' branch. Only a positive number is saved and shown.
        If objError.Number < 0 Then
            objError.Number = 0
        ElseIf objError.Number <> 0 Then

            ' The error is saved before the dialog opens, so the record exists however the user
            ' closes the dialog.
            objError.Save(False)

            With rpFrmLdr.ErrorView
                ' The dialog title is the application caption followed by this step's error text.
                .Text = rpData.Caption & rpLang("CStepInitAppSetts", 3, 3, 1, False, "", False)
                .Descr = objError.Description
                .Class_Renamed = objError.ClassName
                .Procd = objError.ProcedureName
                .Numb = objError.Number
                .Ref = objError.Reference
                ' The attention label is shown only when errors are not set to stop on
                ' accumulation.
                .lblStopReasonAtt.Visible = Not rpSettings.AppSettings.StopOnErrCumulation
                ' The dialog is shown modally only when it is not already open. The reference
                ' check below runs in either case.
                If Not .Visible Then .ShowDialog()
                ' A non-empty RefToShow makes the main form show that definition reference.
                If .RefToShow <> "" Then _
                    frmMain.ShowXdsDsgRef(.RefToShow)
            End With

            Dim tmpError As New CError
            tmpError.AdoptContent(objError)

        End If

        ' The wizard stop flag is cleared on every path, including a zero error number.
        rpFrmLdr.WizardStopEvent = False
    End Sub

    ''' <summary>
    ''' Always returns 12, the count that PrepareStepFace handles.
    ''' </summary>
    Private ReadOnly Property NoOfSubSteps() As Short Implements _CStepCLASS.NoOfSubSteps
        Get
            NoOfSubSteps = NO_OF_SUBSTEPS
        End Get
    End Property

    Private ReadOnly Property Status() As String Implements _CStepCLASS.Status
        Get
            Status = mstrStatus
        End Get
    End Property

    ''' <summary>
    ''' The value is kept in mintFirstSubStepAbsNo and returned unchanged.
    ''' </summary>
    Private Property FirstSubStepAbsNo() As Short Implements _CStepCLASS.FirstSubStepAbsNo
        Get
            FirstSubStepAbsNo = mintFirstSubStepAbsNo
        End Get
        Set(ByVal Value As Short)
            mintFirstSubStepAbsNo = Value
        End Set
    End Property
End Class
