' Builds a completed definition set (XDS) from configured input XDS documents while a wizard shows
' each stage as a progress item. StartDoing runs either the full CompleteXDS pipeline or, when
' Parameters selects separate-actions mode, only recompiles actions from the saved "complete"
' result. CompleteXDS builds the merged DOM, keeps it in mobjMergeXDS and passes that shared DOM
' to the template, interface and document completers, which reach back through rpCompleting.
' Update-only runs first precomplete a clone to find the changed definitions. Every stage reports
' failure through mobjError, and the pipeline stops at the first failure.
Option Compare Text
Imports MSXML2

''' <summary>
''' Implements the wizard's _CMainCLASS contract. ShowDetails does nothing, StartDoing runs the
''' work, and RpError exposes the single CError that every stage writes into. The constructor
''' publishes the instance as rpCompleting, so template and precompletion code reach
''' ElementTemplates, AreaTemplates and RpError of the most recently constructed instance.
''' </summary>
Friend Class CblvCmpMaster
    Implements _CMainCLASS

    'Const> _CMainCLASS Interface Implementation

    Private Sub _CMainCLASS_ShowDetails() Implements _CMainCLASS.ShowDetails

    End Sub
    ''' <summary>
    ''' Picks the path from mblnSeparActCompMode, which only the Parameters setter changes. Neither
    ''' path throws; both leave their errors in mobjError. A non-zero Number is then copied as one
    ''' protocol line, but only when creation protocolling is on.
    ''' </summary>
    Private Sub _CMainCLASS_StartDoing() Implements _CMainCLASS.StartDoing
        'This is the main class function. It manage other classes.

        If mblnSeparActCompMode Then
            SeparActionsCompile()
        Else
            ' Stamps the latest version's create-time with the local clock in a sortable
            ' year-month-day T hour:minute:second form, with no zone offset. The separate-actions
            ' path leaves it unchanged.
            rpSettings.AppSettings.VersionsLastVersionSetProperty("create-time", Format(Now, "yyyy-MM-ddTHH:mm:ss"))
            CompleteXDS()
        End If

        If mobjError.Number <> 0 And rpSettings.ConfigVer.CreationDoProtocol Then _
            rpFrmLdr.Wizard.FormDoing.ProtocolObj.AddLine(mobjError.Description, False, "")
    End Sub

    'Const> Public integrate procedures

    Public Sub CompleteXDS()

        Dim objProtocol As New CDatTxtProtocol
        Dim strResult As String 'Only for avoid warning
        Dim objErrorSource As CError

        ' The protocol flag is copied before the id range check, so it is current even when that
        ' check stops the run.
        rpFrmLdr.Wizard.FormDoing.DoProtocol = rpSettings.ConfigVer.CreationDoProtocol

        ' Accepts a start XDS id from 10000000 to 89999999 inclusive. For example, 9999999 and
        ' 90000000 both stop here with error 50, whose description embeds the rejected value
        ' between two language texts. Nothing has been loaded or changed before this check.
        If rpSettings.AppSettings.SyntaxOtherStartXdsId < 10000000 _
            Or rpSettings.AppSettings.SyntaxOtherStartXdsId > 89999999 Then

            ' objErrorSource is just another reference to mobjError, so setting its fields fills
            ' the class error. Setting the local to Nothing afterwards leaves mobjError intact.
            objErrorSource = mobjError
            With objErrorSource
                .ClassName = "CblvCmpMaster"
                .Description = rpLang("CblvCmpMaster", 1, 1, 1, False, "", False) _
                    & rpSettings.AppSettings.SyntaxOtherStartXdsId _
                    & rpLang("CblvCmpMaster", 1, 1, 2, False, "", False)
                .Number = 50
                .ProcedureName = "CompleteXDS"
            End With
            objErrorSource = Nothing
            Exit Sub

        End If

        ' Without protocolling, Destination keeps whatever the new object holds. The object is
        ' still installed on FormDoing, so later AddLine calls always go to this run's protocol.
        If rpSettings.ConfigVer.CreationDoProtocol Then _
            objProtocol.Destination = rpSettings.ConfigVer.FoldersDevelopment _
                & "\" & rpSettings.System_Renamed.FlDevlProtocol
        rpFrmLdr.Wizard.FormDoing.ProtocolObj = objProtocol

        ' Language texts must load dynamically before any further progress message can be built.
        ' On failure, the error comes from bdGenerateError001 with a language text as its message.
        If Not rpU.LangDynLoad Then
            objErrorSource = mobjError
            objErrorSource.AdoptContent(bdGenerateError001(rpLang("CblvCmpMaster", 5, 3, 1, False, "", False)))
            Exit Sub
        End If

        ' The changed-type lists are emptied on every run. Only MakeXdsToUpdateOnly refills them,
        ' so they stay empty in a full run.
        With rpSettings.ConfigVer
            .ClearChangedIntfTypeList()
            .ClearChangedDocTypeList()
        End With

        ' Update-only runs need the previous version's configuration in ConfigVerLbo. Its load
        ' error is adopted and prefixed with a language text.
        If rpSettings.ConfigVer.CreationUpdateOnly Then
            If Not rpSettings.ConfigVerLbo.Load("", "", True) Then
                objErrorSource = mobjError
                objErrorSource.AdoptContent(rpSettings.ConfigVerLbo.RpError)
                objErrorSource.Description = rpLang("CblvCmpMaster", 1, 2, 1, False, "", False) & mobjError.Description
                Exit Sub
            End If

            ' When the filter is enabled, the user may edit it. An empty answer, which is also
            ' what InputBox returns on Cancel, ends the run without setting any error. The
            ' accepted text is later used as an XPath predicate in MakeXdsToUpdateOnly.
            If rpSettings.ConfigVer.CreationInputsLUpFilterOn Then
                strResult = InputBox(rpLang("CblvCmpMaster", 5, 10, 1, False, "", False) _
                    , rpData.Caption, rpSettings.ConfigVer.CreationInputsLUpFilter)
                If strResult = "" Then Exit Sub
                rpSettings.ConfigVer.CreationInputsLUpFilter = strResult
            End If
        End If

        ' The server login is checked only when all five hold: server folders online, a server
        ' name set, auto-finish on, CreationForR01Only off, and no prompt before closing the
        ' version. A failed login relabels the progress item and stops without setting mobjError.
        If rpSettings.ConfigVer.FoldersServerOnLine _
            And rpSettings.AppSettings.BasicServerFoldersSrvName <> "" _
            And rpSettings.ConfigVer.CreationAutoFinish _
            And Not rpSettings.ConfigVer.CreationForR01Only _
            And Not rpSettings.ConfigVer.CreationAskBeforeCloseVer Then

            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 3, 1, False, "", False))
            If rpU.CheckServerLogin(False, "", "", "should-be", False) Then
                frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 1, 4, 1, False, "", False))
            Else
                frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 1, 5, 1, False, "", False))
                Exit Sub
            End If

        End If

        ' Status is prepared with "0"; SetStatusDone("1") at the very end marks success. From here
        ' on the wizard accepts interruption, which the DoEvents checks in later steps pick up.
        rpSettings.PrepareCreateStatus("0")
        rpFrmLdr.Wizard.AllowInterupt()
        rpFrmLdr.CmpAnalyse.Reload = True

        ' Section names must be collected before anything calls IsSectionNameDefined or
        ' GetSectionsDerivedFrom, because both read the string built here.
        If Not ColectSectionsNames() Then Exit Sub
        ' PrepareMergeXDS reports failure only through mobjError and can return without storing a
        ' new DOM. That is why Number is tested before anything uses mobjMergeXDS.
        PrepareMergeXDS(blnSetDoneInfo:=True)

        If mobjError.Number <> 0 Then ' Cannot add some files
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        Else
            ' Unnamed area, element and text nodes are named before CheckReservedNames, so
            ' generated names are checked too. A PrepareName result of x_common is never written,
            ' so it cannot trip that check.
            If Not CompleteNamesInMergeXds() Then
                frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                    & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
                Exit Sub
            End If
        End If

        If Not CheckReservedNames() Then Exit Sub

        ' A cloned setup with at most one version selects its merge documents by history before
        ' any templates load.
        If rpSettings.AppSettings.VersionsCount <= 1 And rpSettings.AppSettings.VersionsCloned Then
            If Not rXdU.SelectClonedMergeDocsByHistory(mobjMergeXDS.DocumentElement) Then
                frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                    & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
                Exit Sub
            End If
        End If

        ' Update-only runs compare the fresh merged DOM with the saved merge copy. If
        ' MarkChangesInMerged fails without its own error number, a generic error 900 is set so
        ' the run never stops silently.
        If rpSettings.ConfigVer.CreationUpdateOnly Then
            If Not MarkChangesInMerged() Then
                If mobjError.Number = 0 Then
                    objErrorSource = mobjError
                    With objErrorSource
                        .ClassName = "CblvCmpMaster"
                        .Description = rpLang("CblvCmpMaster", 1, 8, 1, False, "", False)
                        .Number = 900
                        .ProcedureName = "CompleteXDS"
                    End With
                    objErrorSource = Nothing
                End If
                Exit Sub
            End If
        End If

        ' The element XSLT layer starts from the sh-wtb data. InsertOwnColTemps later adds
        ' templates to it and EndOfCompletation saves it. The four custom template layers that
        ' follow are only loaded here and are exposed through the Own*Temps properties.
        If Not mobjElemXSLTDat.SetAsNew("sh-wtb", "", "", 0, "", False) Then
            mobjError.AdoptContent(mobjElemXSLTDat.RpError)
            Exit Sub
        End If

        If Not mobjOwnColTDat.Load("temps-custom-cols", "", "", 0, "", False, False) Then
            mobjError.AdoptContent(mobjOwnColTDat.RpError)
            Exit Sub
        End If

        If Not mobjInputTDat.Load("temps-custom-inputs", "", "", 0, "", False, False) Then
            mobjError.AdoptContent(mobjInputTDat.RpError)
            Exit Sub
        End If

        If Not mobjPrintTDat.Load("temps-custom-sgm-prints", "", "", 0, "", False, False) Then
            mobjError.AdoptContent(mobjPrintTDat.RpError)
            Exit Sub
        End If

        If Not mobjMappsTDat.Load("temps-custom-mapps", "", "", 0, "", False, False) Then
            mobjError.AdoptContent(mobjMappsTDat.RpError)
            Exit Sub
        End If

        ' Group labels and descriptions get their defaults after the layers load. CompleteGroups
        ' signals failure only through mobjError.
        CompleteGroups()
        If mobjError.Number <> 0 Then Exit Sub

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 9, 1, False, "", False))
        ' Lexicon sources are rewritten as initial sources before template and document
        ' completion, so later steps see only initial: references.
        SolveLexiconSources()

        ' Element templates and then area templates must be ready before MakeXdsToUpdateOnly.
        ' Precompletion reads them through rpCompleting.ElementTemplates and AreaTemplates, and
        ' SetAppTypeXCommnAsTemp writes into the area template DOM.
        mobjElementTemps = New CblvCmpElmTempDefs
        mobjElementTemps.LoadAndComplete()
        If mobjElementTemps.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjElementTemps.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 11, 1, False, "", False))

        mobjAreaTemps = New CblvCmpAreaTempDefs
        mobjAreaTemps.LoadAndComplete()
        If mobjAreaTemps.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjAreaTemps.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If
        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 13, 1, False, "", False))

        ' Only update-only runs narrow the DOM to changed definitions. A False result without its
        ' own error number becomes error 11902, carrying the collected precompletion message and,
        ' when known, the segment path as Reference. Both message fields are reset either way, so
        ' the next precompletion starts empty.
        If rpSettings.ConfigVer.CreationUpdateOnly Then
            If Not MakeXdsToUpdateOnly() Then
                objErrorSource = mobjError
                If mobjError.Number <= 0 Then
                    With objErrorSource
                        .ClassName = "CblvCmpMaster"
                        .Description = rpLang("CblvCmpMaster", 1, 14, 1, False, "", False) & mstrPrecompError
                        .Number = 11902
                        .ProcedureName = "CompleteXDS"
                        If mstrPrecErrorRef <> "" Then .Reference = mstrPrecErrorRef
                    End With
                End If
                objErrorSource = Nothing
                mstrPrecErrorRef = ""
                mstrPrecompError = ""
                Exit Sub
            End If
        End If

        ' Interface parameters and services are completed before any document pass, and the run
        ' stops on the first interface that fails.
        CompleteInterfacesParams()
        If mobjError.Number <> 0 Then Exit Sub

        ' Three fresh CblvCmpDocumentDefs instances run Complete with the flag pairs (False,
        ' False), (True, False) and (False, True), in that order. Only the third stays in
        ' mobjDocuments; it serves every later document step and the DocumentDefs property.
        mobjDocuments = New CblvCmpDocumentDefs
        mobjDocuments.Complete(False, False)
        ' 75 only carries the users-register compatibility text: it is shown and the completion goes on.
        If mobjDocuments.RpError.Number = 75 Then
            frmMain.WizardAddDoneItem(mobjDocuments.RpError.Description)
            mobjDocuments.RpError.Number = 0
        End If
        If mobjDocuments.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjDocuments.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If

        mobjDocuments = New CblvCmpDocumentDefs
        mobjDocuments.Complete(True, False)
        If mobjDocuments.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjDocuments.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If

        mobjDocuments = New CblvCmpDocumentDefs
        mobjDocuments.Complete(False, True)
        If mobjDocuments.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjDocuments.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If

        frmMain.WizardChangeLastButOneItem(rpLang("CblvCmpMaster", 2, 3, 1, False, "", False))

        ' The remaining document steps run on that same instance in a fixed order: history
        ' comparison, service interfaces, source groups, then CBA. Each failure stops the run with
        ' the shared failure item carrying the error number.
        mobjDocuments.CompareXDSWithHistory()
        If mobjDocuments.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjDocuments.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If

        mobjDocuments.FinishCompleteDocSvcIntrfaces()
        If mobjDocuments.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjDocuments.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If

        mobjDocuments.InsertDocDefSrcGroups()
        If mobjDocuments.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjDocuments.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 2, 11, 1, False, "", False) & "...")
        mobjDocuments.CompleteCBA()
        If mobjDocuments.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjDocuments.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 2, 13, 1, False, "", False))

        ' The precompleted DOM is saved as "to-update" after the document passes and before the
        ' interface and plan checks. MakeXdsToUpdateOnly in a later update-only run loads this
        ' save.
        If Not SavePreCompletedXDS() Then
            mobjError.Description = rpLang("CblvCmpMaster", 2, 5, 1, False, "", False) _
                & mobjError.Description
            Exit Sub
        End If

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 2, 6, 1, False, "", False))

        mobjDocuments.CheckInterfaces()
        If mobjDocuments.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjDocuments.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If

        frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 2, 8, 1, False, "", False))

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 2, 9, 1, False, "", False))

        mobjDocuments.CheckDocsCountPlans()
        If mobjDocuments.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjDocuments.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 1, 6, 2, False, "", False))
            Exit Sub
        End If

        ' Any update error recorded in settings stops the run with error 497, even when every step
        ' above succeeded.
        If rpSettings.FusAnyUpdateError Then
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False))
            mobjError.AdoptContent( _
                bdGenerateError(497, rpLang("CblvCmpMaster", 5, 12, 2, False, "", False) _
                , "CblvCmpMaster", "CompleteXDS", ""))
            Exit Sub
        End If

        ' EndOfCompletation saves the "complete" result. MakeDadInputXDS then strips the same DOM
        ' in place, so it must be the last step that uses mobjMergeXDS.
        EndOfCompletation()
        If mobjError.Number <> 0 Then Exit Sub

        ' If MakeDadInputXDS fails without its own error, the document completer's error is
        ' adopted instead.
        If Not MakeDadInputXDS() Then
            If mobjError.Number = 0 Then mobjError.AdoptContent(mobjDocuments.RpError)
            Exit Sub
        End If

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 2, 14, 1, False, "", False))

        ' Status "1" is written only after the wash output is saved. A failure here is shown as a
        ' progress item only and leaves mobjError untouched.
        If Not rpSettings.SetStatusDone("1") Then
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 6, 1, False, "", False) _
                & " " & rpLang("CblvCmpMaster", 2, 14, 2, False, "", False))
            Exit Sub
        End If

        If rpSettings.ConfigVer.CreationAutoFinish Then rpFrmLdr.Wizard.Steps.DoNext()

    End Sub
    ''' <summary>
    ''' Builds the merged DOM. The saved system XDS goes under Final_Definitions, then the groups of
    ''' the main input (mark "m") and of each additional input (marks "0", "1", and so on) are
    ''' appended. Discarded or instance-excluded parts are removed, unnamed documents are named, and
    ''' the result is saved as "merge" and stored in mobjMergeXDS. Any early exit leaves
    ''' mobjMergeXDS as it was.
    ''' </summary>
    Public Sub PrepareMergeXDS(Optional ByVal blnSetDoneInfo As Boolean = False)

        Dim objSavedXds As New CdatXDS
        Dim objXdsElement As CdatXDS
        Dim objMainXds As CdatXDS
        Dim objSrcElem As IXMLDOMElement
        Dim objEachXDSElem As IXMLDOMElement
        Dim objXdsFilesNode As IXMLDOMNodeList
        Dim objMergedXdsElm As CdatXDS

        Dim strAutoIdent As String
        Dim objXDS As CdatXDS
        Dim intNo As Short

        If blnSetDoneInfo Then frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 2, 15, 1, False, "", False))
        objMainXds = New CdatXDS
        With rpSettings
            ' The main input is tried with its normal spec and then with the remake spec. The
            ' first error is cleared, so only the second failure is reported, with a language
            ' suffix.
            If Not objMainXds.LoadSpec(.ConfigVer.CreationInputsXDSMain) Then
                objMainXds.RpError.Number = 0
                If Not objMainXds.LoadSpec(.ConfigVer.CreationInputXDSMainRemake) Then
                    mobjError.AdoptContent(objMainXds.RpError)
                    mobjError.Description = mobjError.Description _
                        & rpLang("CblvCmpMaster", 3, 1, 1, False, "", False)
                    Exit Sub
                End If
            End If
        End With

        If Not objSavedXds.Load("system", False) Then
            mobjError.AdoptContent(objSavedXds.RpError)
            mobjError.Description = mobjError.Description _
                & rpLang("CblvCmpMaster", 3, 2, 1, False, "", False)
            Exit Sub
        End If
        ' Two elements of the saved shared item are patched. The autoidentity of auto_id gets its
        ' start-at word set to the configured initial id. The origin element, when present, gets
        ' the customer instance type number as its initial value. The code expects auto_id to
        ' exist.
        objSrcElem = objSavedXds.
            SelectSingleNode("/*/*[name='x_item_shared']/content/area[@name='general']/element[@name='auto_id']")
        strAutoIdent = rpU.GetAttribute(objSrcElem, "autoidentity")
        rpU.SetWordValue(strAutoIdent, "start-at", CStr(rpSettings.AppSettings.PagesOtherInitXItmShId), False)
        rpU.SetAttribute(objSrcElem, "autoidentity", strAutoIdent, "")
        objSrcElem = objSavedXds.
            SelectSingleNode("/*/*[name='x_item_shared']/content/area[@name='general']/element[@name='origin']")
        If Not objSrcElem Is Nothing Then rpU.SetAttribute(objSrcElem, "initial" _
            , CStr(rpSettings.AppSettings.BasicCustomerInstanceTypeNo), "")
        objMergedXdsElm = New CdatXDS
        ' DoEvents lets the wizard process a stop request. WizardStopEvent then aborts with the
        ' bdGenerateError007 error. The same check follows each input.
        Application.DoEvents()
        If rpFrmLdr.WizardStopEvent Then
            mobjError.AdoptContent(bdGenerateError007())
            Exit Sub
        End If

        objMergedXdsElm.SetAsNew("")
        objMergedXdsElm.
            SelectSingleNode("/XDS/Final_Definitions").appendChild(objSavedXds.DocumentElement)

        ' Complete it with input XDSs:
        AddFromXDSFile("m", objMainXds.DOM.documentElement _
            , objMergedXdsElm.DOM.documentElement, objMainXds)
        Application.DoEvents()
        If rpFrmLdr.WizardStopEvent Then
            mobjError.AdoptContent(bdGenerateError007())
            Exit Sub
        End If

        ' OnlyMain skips every additional input, but the cleanup after Update_End still runs.
        If rpSettings.ConfigVer.CreationInputsXDSOnlyMain Then GoTo Update_End
        ' One CdatXDS instance is reused for every additional input; objXDS is only another
        ' reference to it. A load error stops the run with the zero-based input index in the
        ' message.
        objXdsElement = New CdatXDS
        For intNo = 0 To rpSettings.ConfigVer.CreationInputsXDSAdditionalCount - 1
            objXDS = objXdsElement
            objXDS.LoadSpec(rpSettings.ConfigVer.GetAdditionalXDSWay(intNo))
            If objXdsElement.RpError.Number <> 0 Then
                mobjError.AdoptContent(objXdsElement.RpError)
                mobjError.Description = mobjError.Description _
                    & rpLang("CblvCmpMaster", 3, 3, 1, False, "", False) _
                    & intNo & rpLang("CblvCmpMaster", 3, 3, 2, False, "", False)
                Exit Sub
            End If

            AddFromXDSFile(CStr(intNo), objXdsElement.DOM.documentElement _
                , objMergedXdsElm.DOM.documentElement, objXdsElement)
            Application.DoEvents()
            If rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(bdGenerateError007())
                Exit Sub
            End If

        Next intNo

Update_End:
        ' Removes nodes that carry discarted='true' or match the instance-only condition. The list
        ' is walked backwards, and a node is removed only when no ancestor also matches. For
        ' example, if an area and an element inside it both match, only the area is detached, and
        ' the element goes with it.
        objXdsFilesNode = objMergedXdsElm.SelectNodes( _
            "/XDS//*[@discarted='true' or " & rpSettings.AppSettings _
            .BasicCustomerInstanceOnlyForCondition(False) & "]")
        For intNo = objXdsFilesNode.length - 1 To 0 Step -1
            objEachXDSElem = objXdsFilesNode(intNo)
            If objEachXDSElem.selectSingleNode( _
                "ancestor::*[@discarted='true' or " & rpSettings.AppSettings _
                .BasicCustomerInstanceOnlyForCondition(False) & "]") Is Nothing Then
                objEachXDSElem.parentNode.removeChild(objEachXDSElem)
            End If
        Next

        ' A second pass removes whole *Def entries three levels under /XDS whose discarted child
        ' element is 'true' or that meet the condition built with True. The first pass tests a
        ' discarted attribute; this one tests a child element.
        objXdsFilesNode = objMergedXdsElm.SelectNodes(
            "/XDS/*/*/*[contains(name(), 'Def') and (discarted = 'true' or " _
            & rpSettings.AppSettings.BasicCustomerInstanceOnlyForCondition(True) & ")]")
        For intNo = objXdsFilesNode.length - 1 To 0 Step -1
            objXdsFilesNode(intNo).parentNode.removeChild(objXdsFilesNode(intNo))
        Next

        ' Empty-named DocumentDefs are named before saving, so the "merge" save never holds
        ' unnamed documents.
        CompleteDocDefNames(objMergedXdsElm.DocumentElement)

        objMergedXdsElm.Save("merge")
        mobjMergeXDS = objMergedXdsElm
        If blnSetDoneInfo Then frmMain.WizardChangeLastItem( _
                rpLang("CblvCmpMaster", 3, 4, 1, False, "", False))
    End Sub
    ''' <summary>
    ''' Names every area, element and text node in the merged DOM whose name is missing or empty,
    ''' using PrepareName with the same flags used elsewhere for names. An empty result stops with
    ''' the error PrepareName left in SpecFuns.
    ''' </summary>
    Private Function CompleteNamesInMergeXds() As Boolean

        Dim objNamAtts As IXMLDOMNodeList
        Dim objEachElm As IXMLDOMElement
        Dim intDone As Long
        Dim intNewDone As Long
        Dim fltStep As Single
        Dim strNewName As String
        Dim intStepNo As Long

        objNamAtts = mobjMergeXDS.SelectNodes("//*[(name()='area' or name()='element' or name()='text') and not(@name[.!=''])]")
        intDone = 0
        intNewDone = 0
        intStepNo = 0
        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 3, 5, 1, False, "", False))
        ' Worked example: with 8 nodes the step is 12.5, so nodes 1, 2 and 3 give Math.Round
        ' values 12, 25 and 38, because midpoints round to even. The text changes only when the
        ' value grows. With no nodes, the loop body never runs.
        If objNamAtts.length = 0 Then fltStep = 100 _
            Else fltStep = 100 / objNamAtts.length

        For Each objEachElm In objNamAtts
            intStepNo = intStepNo + 1
            intNewDone = CShort(Math.Round(fltStep * intStepNo, 0))
            If intDone < intNewDone Then
                frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 3, 6, 1, False, "", False) _
                    & intNewDone & "%")
                intDone = intNewDone
            End If

            strNewName = mobjSpecFuns.PrepareName(objEachElm, False, False, False, 3)
            If strNewName = "" Then
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                Return False
            End If
            If strNewName <> "x_common" Then objEachElm.setAttribute("name", strNewName)
        Next objEachElm

        frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 3, 7, 1, False, "", False))

        Return True
    End Function
    ''' <summary>
    ''' Path for separate-actions mode. It checks that compiling may start, reloads the "complete"
    ''' save written by EndOfCompletation, completes the actions on it and generates action files
    ''' from the same object. Each failure shows a progress item with the error number.
    ''' </summary>
    Public Sub SeparActionsCompile()

        Dim objDocumentDefs As New CblvCmpDocumentDefs
        Dim objInstTmp As New CDatInstall
        Dim objMergeXds As New CdatXDS
        Dim objSavedXds As CdatXDS

        If Not rpSettings.IsPossibleToStartCompiling Then Exit Sub

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 3, 8, 1, False, "", False))
        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 3, 9, 1, False, "", False))
        ' objSavedXds and objMergeXds are one object, so the loaded content is what
        ' CompleteActions and MakeActionFiles receive.
        objSavedXds = objMergeXds
        If Not objSavedXds.Load("complete", False) Then
            mobjError.AdoptContent(objSavedXds.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 3, 10, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 3, 10, 2, False, "", False))
            Exit Sub
        End If

        frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 3, 11, 1, False, "", False))
        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 3, 12, 1, False, "", False))
        If Not objDocumentDefs.CompleteActions(objMergeXds, True) Then
            mobjError.AdoptContent(objDocumentDefs.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 3, 13, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 3, 13, 2, False, "", False))
            Exit Sub
        End If

        frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 3, 14, 1, False, "", False))

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 3, 15, 1, False, "", False))
        If Not objInstTmp.MakeActionFiles(objMergeXds) Then
            mobjError.AdoptContent(objInstTmp.RpError)
            frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 3, 16, 1, False, "", False) _
                & mobjError.Number & rpLang("CblvCmpMaster", 3, 16, 2, False, "", False))
            Exit Sub
        End If

        frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 3, 17, 1, False, "", False))

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 3, 18, 1, False, "", False))

    End Sub
    ''' <summary>
    ''' Appends one input's six kinds of top groups under the matching section of the merged DOM:
    ''' document groups, element, area and document templates, final definitions and interface
    ''' definitions. Each appended group is tagged with file=&lt;mark&gt;. The input is first saved
    ''' separately under that mark; if that fails, nothing is added. The XPath paths start at the
    ''' root, so they read the input's whole document, and every target section must already exist
    ''' in the merged DOM.
    ''' </summary>
    Private Sub AddFromXDSFile(ByRef strFileMark As String, ByRef objFileElm As IXMLDOMElement _
        , ByRef objMergeXDSElm As IXMLDOMElement, ByRef objSavedXds As CdatXDS)

        Dim objGroups As IXMLDOMNodeList
        Dim objTargetElm As IXMLDOMElement
        Dim objEachGroup As IXMLDOMElement

        If Not objSavedXds.SaveOrigSeparFile(strFileMark) Then
            mobjError.AdoptContent(objSavedXds.RpError)
            Exit Sub
        End If

        objGroups = objFileElm.selectNodes("/XDS/Group_Definitions/DocGroup")
        For Each objEachGroup In objGroups
            objTargetElm = objMergeXDSElm.selectSingleNode("/XDS/Group_Definitions")
            objEachGroup = objTargetElm.appendChild(objEachGroup)
            objEachGroup.setAttribute("file", strFileMark)
        Next

        objGroups = objFileElm.selectNodes("/XDS/Element_Templates/Element_Defs_Group")
        For Each objEachGroup In objGroups
            objTargetElm = objMergeXDSElm.selectSingleNode("/XDS/Element_Templates")
            objEachGroup = objTargetElm.appendChild(objEachGroup)
            objEachGroup.setAttribute("file", strFileMark)
        Next

        objGroups = objFileElm.selectNodes("/XDS/Area_Templates/Area_Defs_Group")
        For Each objEachGroup In objGroups
            objTargetElm = objMergeXDSElm.selectSingleNode("/XDS/Area_Templates")
            objEachGroup = objTargetElm.appendChild(objEachGroup)
            objEachGroup.setAttribute("file", strFileMark)
        Next

        objGroups = objFileElm.selectNodes("/XDS/Document_Templates/Document_Defs_Group")
        For Each objEachGroup In objGroups
            objTargetElm = objMergeXDSElm.selectSingleNode("/XDS/Document_Templates")
            objEachGroup = objTargetElm.appendChild(objEachGroup)
            objEachGroup.setAttribute("file", strFileMark)
        Next

        objGroups = objFileElm.selectNodes("/XDS/Final_Definitions/Definition_Group")
        For Each objEachGroup In objGroups
            objTargetElm = objMergeXDSElm.selectSingleNode("/XDS/Final_Definitions")
            objEachGroup = objTargetElm.appendChild(objEachGroup)
            objEachGroup.setAttribute("file", strFileMark)
        Next

        objGroups = objFileElm.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group")
        For Each objEachGroup In objGroups
            objTargetElm = objMergeXDSElm.selectSingleNode("/XDS/Interface_Definitions")
            objEachGroup = objTargetElm.appendChild(objEachGroup)
            objEachGroup.setAttribute("file", strFileMark)
        Next

    End Sub
    ''' <summary>
    ''' Compares the fresh merged DOM with the copy returned by Load("merge", True) and lets
    ''' CblvXdsComparator mark the differences. Stale update attributes are stripped first, so every
    ''' update mark afterwards comes from this comparison.
    ''' </summary>
    Private Function MarkChangesInMerged() As Boolean

        Dim objComparator As New CblvXdsComparator
        Dim objUpdated As IXMLDOMNodeList
        Dim objLastXds As New CdatXDS
        Dim objEachElm As IXMLDOMElement

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 3, 19, 1, False, "", False))
        objLastXds = New CdatXDS
        If Not objLastXds.Load("merge", True) Then
            mobjError.AdoptContent(objLastXds.RpError)
            Return False
        End If

        objUpdated = mobjMergeXDS.SelectNodes("//*[@update]")
        For Each objEachElm In objUpdated
            objEachElm.removeAttribute("update")
        Next

        If Not objComparator.MarkChangesInMergeXds(mobjMergeXDS, objLastXds, False, True) Then
            mobjError.AdoptContent(objComparator.RpError)
            Return False
        End If

        frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 4, 1, 1, False, "", False))
        Return True

    End Function
    ''' <summary>
    ''' Precompletes a clone of the merged DOM, which resolves based-on, source, view-of,
    ''' pseudo-source and take-from references and spreads update marks. It then registers the
    ''' documents and interfaces that carry an update mark. Finally it rebuilds mobjMergeXDS from
    ''' the earlier "to-update" save plus the changed definitions. It returns False on any failure,
    ''' on user interruption, or when nothing changed.
    ''' </summary>
    Private Function MakeXdsToUpdateOnly() As Boolean

        Dim objCopyDom As New MSXML2.DOMDocument60
        Dim objIntfNames As IXMLDOMNodeList
        Dim objDocDefs As IXMLDOMNodeList
        Dim objEachDef As IXMLDOMElement
        Dim objGroupsElm As IXMLDOMElement
        Dim strFilter As String = ""
        Dim intDone As Short = 0
        Dim intNewDone As Short = 0
        Dim fltStep As Single = 0
        Dim intStepNo As Integer = 0
        Dim objCompleteXds As CdatXDS
        Dim lngNo As Long

        MakeXdsToUpdateOnly = False
        ' Precompletion writes its precomp, name, source and update attributes into this
        ' synchronous XPath clone, not into mobjMergeXDS.
        objCopyDom.async = False
        objCopyDom.setProperty("SelectionLanguage", "XPath")
        objCopyDom.appendChild(mobjMergeXDS.DocumentElement.cloneNode(True))
        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 5, 8, 1, False, "", False))
        ' Cumulation comes from settings. When on, precompletion failures are stamped on elements
        ' as stop reasons and the loops go on. When off, the first failure ends the function with
        ' False.
        mblnErrCumulation = rpSettings.AppSettings.StopOnErrCumulation
        mstrPrecompError = ""
        mstrPrecErrorRef = ""
        mblnAnyHidenError = False

        ' Documents
        objDocDefs = objCopyDom.selectNodes(rXdU.XdsFinalDocRef & "[not(view-of[.!='']) and not(pseudo[.!=''])]")
        intDone = 0
        intNewDone = 0
        intStepNo = 0
        If objDocDefs.length = 0 Then fltStep = 100 Else fltStep = 100 / objDocDefs.length
        For Each objEachDef In objDocDefs
            intStepNo = intStepNo + 1
            intNewDone = CShort(Math.Round(fltStep * intStepNo, 0))
            If intDone < intNewDone Then
                frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 5, 8, 1, False, "", False) _
                    & rpLang("CblvCmpMaster", 5, 8, 2, False, "", False) & " " & intNewDone & "%")
                If HasUserInteruptedCmp() Then Exit Function
                intDone = intNewDone
            End If
            ' And does not short-circuit, so PrecompleteOneDocDef runs for every document. A False
            ' result ends the function only when cumulation is off.
            If Not PrecompleteOneDocDef(objEachDef) And Not mblnErrCumulation Then Exit Function
        Next

        ' Views
        objDocDefs = objCopyDom.selectNodes(rXdU.XdsFinalDocRef & "[view-of[.!=''] and not(pseudo[.!=''])]")
        intDone = 0
        intNewDone = 0
        intStepNo = 0
        If objDocDefs.length = 0 Then fltStep = 100 Else fltStep = 100 / objDocDefs.length
        For Each objEachDef In objDocDefs
            intStepNo = intStepNo + 1
            intNewDone = CShort(Math.Round(fltStep * intStepNo, 0))
            If intDone < intNewDone Then
                frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 5, 8, 1, False, "", False) _
                    & rpLang("CblvCmpMaster", 5, 8, 3, False, "", False) & " " & intNewDone & "%")
                If HasUserInteruptedCmp() Then Exit Function
                intDone = intNewDone
            End If
            If Not PrecompleteOneDocDef(objEachDef) And Not mblnErrCumulation Then Exit Function
        Next

        ' Pseudo documents
        objDocDefs = objCopyDom.selectNodes(rXdU.XdsFinalDocRef & "[pseudo[.!='']]")
        intDone = 0
        intNewDone = 0
        intStepNo = 0
        If objDocDefs.length = 0 Then fltStep = 100 Else fltStep = 100 / objDocDefs.length
        For Each objEachDef In objDocDefs
            intStepNo = intStepNo + 1
            intNewDone = CShort(Math.Round(fltStep * intStepNo, 0))
            If intDone < intNewDone Then
                frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 5, 8, 1, False, "", False) _
                    & rpLang("CblvCmpMaster", 5, 8, 4, False, "", False) & " " & intNewDone & "%")
                If HasUserInteruptedCmp() Then Exit Function
                intDone = intNewDone
            End If
            If Not PrecompleteOneDocDef(objEachDef) And Not mblnErrCumulation Then Exit Function
        Next

        ' With cumulation on and at least one stamped error, the clone with its stop-reason marks
        ' is saved as "complete" and error 903 is set. A save error is adopted first but then
        ' overwritten by 903.
        If mblnErrCumulation And mblnAnyHidenError Then
            objCompleteXds = New CdatXDS
            objCompleteXds.SetContent(objCopyDom, "complete", False)
            If Not objCompleteXds.Save("") Then
                mobjError.AdoptContent(objCompleteXds.RpError)
            End If
            With mobjError
                .ClassName = "CblvCmpMaster"
                .Description = rpLang("CblvCmpDocumentDefs", 2, 8, 1, False, "", False) _
                    & vbCrLf & rpLang("CblvCmpDocumentDefs", 2, 8, 2, False, "", False)
                .Number = 903
                .ProcedureName = "MakeXdsToUpdateOnly"
                .Reference = ""
            End With
            MakeXdsToUpdateOnly = False
        Else
            ' The user filter becomes an extra XPath predicate. For example, a filter of
            ' name='Orders' selects ...[name='Orders'][.//@update]/name. A malformed filter makes
            ' selectNodes raise, and the exception text is returned through mstrPrecompError.
            If rpSettings.ConfigVer.CreationInputsLUpFilter <> "" And rpSettings.ConfigVer.CreationInputsLUpFilterOn Then _
                strFilter = "[" & rpSettings.ConfigVer.CreationInputsLUpFilter & "]"
            Try
                objDocDefs = objCopyDom.selectNodes(rXdU.XdsFinalDocRef & strFilter & "[.//@update]/name")
            Catch ex As Exception
                mstrPrecompError = rpLang("CblvCmpMaster", 5, 6, 2, False, "", False) & vbCrLf & ex.Message
                Exit Function
            End Try

            ' If no document changed, the function returns False with a message, which CompleteXDS
            ' turns into error 11902.
            If objDocDefs.length = 0 Then
                mstrPrecompError = rpLang("CblvCmpMaster", 5, 6, 1, False, "", False)
            Else
                For lngNo = 0 To objDocDefs.length - 1
                    rpSettings.ConfigVer.AddChangedDocType(objDocDefs(lngNo).text)
                Next
                objIntfNames = objCopyDom.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[.//@update]/name")
                For lngNo = 0 To objIntfNames.length - 1
                    rpSettings.ConfigVer.AddChangedIntfType(objIntfNames(lngNo).text)
                Next

                frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 5, 9, 2, False, "", False) _
                    & objDocDefs.length & rpLang("CblvCmpMaster", 5, 9, 3, False, "", False) & objIntfNames.length)
                frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 5, 9, 1, False, "", False))

                ' Update marks are now cleared in mobjMergeXDS itself, not in the clone, and only
                ' inside *Def entries carrying update-ref outside Group_Definitions. Then
                ' update-ref is removed and the template layers clear their own marks.
                objDocDefs = mobjMergeXDS.SelectNodes("/XDS/*[name()!='Group_Definitions']/*/*[contains(name(), 'Def') and @update-ref]/descendant-or-self::*[@update]")
                For Each objEachDef In objDocDefs
                    objEachDef.removeAttribute("update")
                Next
                objDocDefs = mobjMergeXDS.SelectNodes("/XDS/*[name()!='Group_Definitions']/*/*[@update-ref]")
                For Each objEachDef In objDocDefs
                    objEachDef.removeAttribute("update-ref")
                Next
                mobjElementTemps.ClearUpdateAttibutes()
                mobjAreaTemps.ClearUpdateAttibutes()

                ' A fresh clone of the now-cleared merged DOM becomes the source that definitions
                ' are moved from.
                objCopyDom = New MSXML2.DOMDocument60
                objCopyDom.appendChild(mobjMergeXDS.DocumentElement.cloneNode(True))

                ' mobjMergeXDS is replaced by the "to-update" save. In this run,
                ' SavePreCompletedXDS writes that save only later, so this load reads what an
                ' earlier run left. The changed documents and interfaces are then moved into it
                ' from the clone.
                If Not mobjMergeXDS.Load("to-update", True) Then
                    mstrPrecompError = rpLang("CblvCmpMaster", 5, 6, 1, False, "", False) _
                        & " " & mobjMergeXDS.RpError.Description
                Else
                    If Not rXdU.MoveUpdatedDocsToXds(objCopyDom, mobjMergeXDS.DOM, False) Then Exit Function
                    If Not rXdU.MoveUpdatedIntfssToXds(objCopyDom, mobjMergeXDS.DOM) Then Exit Function
                    rpSettings.ConfigVer.SetNoneUpdatingDbTypesOfUpdViews(mobjMergeXDS.DOM)

                    ' The saved Group_Definitions are replaced by the clone's, inserted as the
                    ' root's first child.
                    objGroupsElm = mobjMergeXDS.SelectSingleNode("/XDS/Group_Definitions")
                    If Not objGroupsElm Is Nothing Then mobjMergeXDS.DocumentElement.removeChild(objGroupsElm)
                    objGroupsElm = objCopyDom.selectSingleNode("/XDS/Group_Definitions")
                    If Not objGroupsElm Is Nothing Then _
                        mobjMergeXDS.DocumentElement.insertBefore(objGroupsElm, mobjMergeXDS.DocumentElement.firstChild)

                    ' The shown count is UBound plus one of the registered changed document types.
                    frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 5, 9, 2, False, "", False) _
                        & (UBound(rpSettings.ConfigVer.ChangedDocTypes) + 1))
                    MakeXdsToUpdateOnly = True
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Chooses the context from the definition: pseudo wins over view, and view wins over content.
    ''' For a view, a change in the target's cba check is marked first. x_common is then put at the
    ''' top of content; being a content/area, it is precompleted with the other top-level areas,
    ''' which recurse into their children.
    ''' </summary>
    Private Function PrecompleteOneDocDef(ByRef objDocDefElm As IXMLDOMElement) As Boolean

        Dim objAreas As IXMLDOMNodeList
        Dim objEachArea As IXMLDOMElement
        Dim strContext As String = "content"

        PrecompleteOneDocDef = False
        If rpU.GetChildNdText(objDocDefElm, "view-of") <> "" Then strContext = "view"
        If rpU.GetChildNdText(objDocDefElm, "pseudo") <> "" Then strContext = "pseudo"
        If strContext = "view" AndAlso Not CbaCheckPretransfering(objDocDefElm) Then Exit Function

        objEachArea = PrecompInsertXCommonElm(objDocDefElm.selectSingleNode("content"))

        objAreas = objDocDefElm.selectNodes("content/area")
        For Each objEachArea In objAreas
            If Not PrecompleteSegment(objEachArea, strContext, False) And Not mblnErrCumulation Then Exit Function
        Next

        PrecompleteOneDocDef = True

    End Function
    ''' <summary>
    ''' Returns True on every path. Its only effect is a properties update mark on a view whose
    ''' target document has an updated cba check.
    ''' </summary>
    Private Function CbaCheckPretransfering(ByRef objDocDefElm As IXMLDOMElement) As Boolean

        Dim strViewOf As String

        strViewOf = Trim(rpU.GetChildNdText(objDocDefElm, "view-of"))
        If strViewOf = "" Then Return True

        If Not objDocDefElm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strViewOf _
            & "']/cba/check[.//@update]") Is Nothing Then mobjSpecFuns.SetUpdateAttrib(objDocDefElm, "properties")
        Return True

    End Function
    ''' <summary>
    ''' Uses the precomp attribute as a visit marker. Absent becomes "1"; a second entry while "1"
    ''' becomes "2"; any other value except "true" is a recursion error; "true" means done and
    ''' returns at once. A segment can therefore be re-entered once while in progress, which
    ''' SelectPrecompSegment can do when a path leads back into it.
    ''' </summary>
    Private Function PrecompleteSegment(ByRef objSegmElm As IXMLDOMElement, ByVal strContext As String _
        , Optional ByVal blnSkipChildren As Boolean = False) As Boolean

        Dim objSourceElm As IXMLDOMElement = Nothing
        Dim blnNeedChildren As Boolean = False
        Dim objChildren As IXMLDOMNodeList
        Dim strUpdateInService As String = ""
        Dim intNo As Short

        PrecompleteSegment = False

        If Not IsDBNull(objSegmElm.getAttribute("precomp")) Then
            ' Under Option Compare Text these tests ignore case, so "TRUE" also counts as done.
            If objSegmElm.getAttribute("precomp") = "true" Then
                PrecompleteSegment = True
                Exit Function
            End If
            If objSegmElm.getAttribute("precomp") = "1" Then
                objSegmElm.setAttribute("precomp", "2")
            Else
                mstrPrecompError = rpLang("CblvCmpMaster", 4, 4, 1, False, "", False)
                mstrPrecErrorRef = rXdU.GetSegmentWayInXDS(objSegmElm)
                CheckForStopReason(objSegmElm, "")
                Exit Function
            End If
        Else
            objSegmElm.setAttribute("precomp", "1")
        End If

        ' based-on templates are applied before references are resolved, so inherited children
        ' exist when the source is looked up.
        If Not PrecompSegmByBasedOn(objSegmElm, strContext) Then Exit Function

        ' services segments resolve take-from; the other contexts resolve source, view-of or
        ' pseudo-source. GetDbTypeSegment returns the content segment its service takes from in
        ' objSourceElm, and that service's update mark in strUpdateInService. Any other context
        ' skips resolution.
        Select Case strContext
            Case "services"
                If Not PrecompSegmByTakeFrom(objSegmElm, blnNeedChildren) Then Exit Function
            Case "content"
                If Not GetDbTypeSegment(objSegmElm, "", "source", strContext, objSourceElm, strUpdateInService) Then Exit Function
            Case "view"
                If Not GetDbTypeSegment(objSegmElm, rXdU.GetOwnerDefParametr(objSegmElm, "view-of", "DocumentDef") _
                    , "view-of", strContext, objSourceElm, strUpdateInService) Then Exit Function
            Case "pseudo"
                If Not GetDbTypeSegment(objSegmElm, "", "pseudo-source", strContext, objSourceElm, strUpdateInService) Then Exit Function
        End Select

        mobjSpecFuns.SetUpdateAttrib(objSegmElm, strUpdateInService)
        mobjSpecFuns.SetUpdateAttrib(objSegmElm, rpU.GetAttribute(objSourceElm, "update"))
        objSegmElm.setAttribute("precomp", "true")

        ' Only areas recurse. Services areas recurse only when PrecompSegmByTakeFrom asked for it,
        ' and blnSkipChildren, set for intermediate path steps by SelectPrecompSegment, blocks it.
        ' The children are read after the copies above, so inherited and copied children are
        ' precompleted too.
        If objSegmElm.nodeName = "area" And (strContext <> "services" Or blnNeedChildren) And Not blnSkipChildren Then
            objChildren = objSegmElm.selectNodes("*[name()='element' or name()='area']")
            For intNo = 0 To objChildren.length - 1
                If Not PrecompleteSegment(objChildren(intNo), strContext, False) And Not mblnErrCumulation Then Exit Function
            Next
        End If

        PrecompleteSegment = True

    End Function
    ''' <summary>
    ''' Applies a based-on template. With none, an unnamed segment is named x_common and nothing
    ''' more happens. Elements take an element template, reject x_common, and gain only update
    ''' marks. Areas take an area template, or the x_common layer when based on x_common, and get
    ''' its content children copied in. Other node names pass unchanged.
    ''' </summary>
    Private Function PrecompSegmByBasedOn(ByRef objSegmElm As IXMLDOMElement, ByVal strContext As String) As Boolean

        Dim strBasedOn As String
        Dim objTempElm As IXMLDOMElement
        Dim objContentElm As IXMLDOMElement
        Dim strLinkAttribs As String

        strBasedOn = rpU.GetAttribute(objSegmElm, "based-on")
        strLinkAttribs = ""
        PrecompSegmByBasedOn = False

        If strBasedOn = "" Then
            If rpU.GetAttribute(objSegmElm, "name") = "" Then objSegmElm.setAttribute("name", "x_common")
            PrecompSegmByBasedOn = True
            Exit Function
        End If

        Select Case objSegmElm.nodeName
            Case "element"
                If strBasedOn = "x_common" Then
                    mstrPrecompError = rpLang("CblvCmpMaster", 4, 5, 2, False, "", False) & strBasedOn
                    mstrPrecErrorRef = rXdU.GetSegmentWayInXDS(objSegmElm)
                    CheckForStopReason(objSegmElm, "")
                    Exit Function
                End If
                objTempElm = rpCompleting.ElementTemplates.GetTempElm(strBasedOn)
            Case "area"
                If strBasedOn = "x_common" Then
                    objTempElm = GetAppTypeXCommnNd(objSegmElm.selectSingleNode("ancestor::DocumentDef[1]"))
                    If objSegmElm.getAttributeNode("name") Is Nothing Then objSegmElm.setAttribute("name", "x_common")
                Else
                    objTempElm = rpCompleting.AreaTemplates.GetTempElm(strBasedOn)
                End If
            Case Else
                PrecompSegmByBasedOn = True
                Exit Function
        End Select

        ' An unknown template name stops the segment, with the name appended to the message.
        If objTempElm Is Nothing Then
            mstrPrecompError = rpLang("CblvCmpMaster", 4, 5, 1, False, "", False) & strBasedOn
            mstrPrecErrorRef = rXdU.GetSegmentWayInXDS(objSegmElm)
            CheckForStopReason(objSegmElm, "")
            Exit Function
        End If

        If Not IsDBNull(objTempElm.getAttribute("update")) Then _
            mobjSpecFuns.SetUpdateAttrib(objSegmElm, CStr(objTempElm.getAttribute("update")))

        ' An element template only passes update marks: its own update value, plus properties when
        ' any node inside it carries update.
        If objSegmElm.nodeName = "element" Then
            If Not objTempElm.selectSingleNode(".//*[@update]") Is Nothing Then _
                mobjSpecFuns.SetUpdateAttrib(objSegmElm, "properties")
            PrecompSegmByBasedOn = True
            Exit Function
        End If

        ' Area templates copy from their content child, or from the root when there is none, as
        ' with the x_common layer. Outside services, matching existing children also get source,
        ' view-of and pseudo-source copied from the template where missing.
        objContentElm = objTempElm.selectSingleNode("content")
        If objContentElm Is Nothing Then objContentElm = objTempElm
        mobjSpecFuns.SetUpdateAttrib(objSegmElm, rpU.GetAttribute(objContentElm, "update"))
        If strContext <> "services" Then strLinkAttribs = "source,view-of,pseudo-source"
        If Not PreSetChildrenFromDefault(objContentElm, objSegmElm, False, "", "", strLinkAttribs) Then Exit Function

        PrecompSegmByBasedOn = True

    End Function
    ''' <summary>
    ''' Resolves a services segment's take-from into a path and precompletes the segment it names.
    ''' An empty value inherits the parent's path plus this segment's name; a leading "/-" borrows
    ''' names from the parent. Example: parent take-from "/orders" and name "qty" give
    ''' "/orders/qty". The resolved path is written back, and blnNeedToPrecompChildren asks the
    ''' caller to recurse.
    ''' </summary>
    Private Function PrecompSegmByTakeFrom(ByRef objSegmElm As IXMLDOMElement, ByRef blnNeedToPrecompChildren As Boolean) As Boolean

        Dim objSourceSgm As IXMLDOMElement
        Dim strTakeFrom As String
        Dim strSource As String
        Dim strSourceType As String

        PrecompSegmByTakeFrom = False
        strTakeFrom = Trim(rpU.GetAttribute(objSegmElm, "take-from"))

        If strTakeFrom = "" Then
            strTakeFrom = rpU.GetAttribute(objSegmElm.parentNode, "take-from") & "/" & rpU.GetAttribute(objSegmElm, "name")
        ElseIf Left(strTakeFrom, 2) = "/-" Then
            strTakeFrom = AddNamesInsteadOfDashes(rpU.GetAttribute(objSegmElm.parentNode, "take-from"), strTakeFrom)
            If strTakeFrom = "" Then
                mstrPrecErrorRef = rXdU.GetSegmentWayInXDS(objSegmElm)
                CheckForStopReason(objSegmElm, "")
                Exit Function
            End If
        End If

        ' The source is looked up first in the owning document's content, then in the owning
        ' interface's content, and is precompleted along the way.
        objSourceSgm = SelectPrecompSegment(objSegmElm.selectSingleNode("ancestor::DocumentDef/content"), strTakeFrom, "")
        If objSourceSgm Is Nothing Then
            objSourceSgm = SelectPrecompSegment(objSegmElm.selectSingleNode("ancestor::InterfaceDef/content"), strTakeFrom, "")
        End If

        If objSourceSgm Is Nothing Then
            ' Example: "/orders" is unresolved but has no slash from position 2, so unless
            ' StopOnSpecialService is set the segment becomes a special service (spec-svc) and any
            ' message is cleared. "/orders/qty" has a slash at 8, so it is an error.
            If InStr(2, strTakeFrom, "/") > 0 Or rpSettings.AppSettings.StopOnSpecialService Then
                mstrPrecompError = rpLang("CblvCmpMaster", 4, 6, 1, False, "", False) & " (" _
                    & rXdU.GetOwnerDefName(objSegmElm, "") & ") " & strTakeFrom _
                    & rpLang("CblvCmpMaster", 4, 6, 2, False, "", False)
                mstrPrecErrorRef = rXdU.GetSegmentWayInXDS(objSegmElm)
                CheckForStopReason(objSegmElm, "")
                Exit Function
            End If
            objSegmElm.setAttribute("spec-svc", "true")
            mstrPrecompError = ""
            blnNeedToPrecompChildren = True
        Else
            If objSegmElm.nodeName = "area" Then
                ' inherit-structure copies children only from a source whose source, or
                ' orig-source, kind is initial, foreign or pre. Any other kind is an error naming
                ' the owning document's services path.
                If Trim(LCase(rpU.GetAttribute(objSegmElm, "inherit-structure"))) = "true" Then
                    strSource = rpU.GetAttribute(objSourceSgm, "source")
                    If strSource = "" Then strSource = rpU.GetAttribute(objSourceSgm, "orig-source")
                    strSourceType = LCase(Trim(rpU.SubstrBefore(strSource, ":")))
                    If strSourceType = "initial" OrElse strSourceType = "foreign" OrElse strSourceType = "pre" Then
                        If Not PreSetChildrenFromDefault(objSourceSgm, objSegmElm, False, "", "take-from", "") Then Exit Function
                        blnNeedToPrecompChildren = True
                    Else
                        mstrPrecompError = rpLang("CblvCmpMaster", 5, 7, 1, False, "", False) _
                            & rXdU.GetOwnerDefName(objSegmElm, "") & "/services/" _
                            & rXdU.GetSegmentReferenceInDocument(objSegmElm) _
                            & rpLang("CblvCmpMaster", 5, 7, 2, False, "", False) _
                            & " (take-from=" & strTakeFrom & ")"
                        mstrPrecErrorRef = rXdU.GetSegmentWayInXDS(objSegmElm)
                        CheckForStopReason(objSegmElm, "")
                        Exit Function
                    End If
                End If
            End If
            objSegmElm.setAttribute("take-from", strTakeFrom)
        End If

        PrecompSegmByTakeFrom = True

    End Function
    ''' <summary>
    ''' Resolves a reference in the form kind:document:/path, rewrites it as pre:document:/path,
    ''' finds the named document or interface, then finds or builds the matching services segment
    ''' and copies its children. objSourceElm returns the content segment that service takes from.
    ''' strUpdateInService receives the service's update mark if it was empty. Errors jump to
    ''' ErrExit, which builds the message and stamps a stop reason.
    ''' </summary>
    Private Function GetDbTypeSegment(ByRef objSegmElm As IXMLDOMElement, ByVal strDbDocName As String _
        , ByVal strRefType As String, ByVal strContext As String, ByRef objSourceElm As IXMLDOMElement _
        , ByRef strUpdateInService As String) As Boolean

        Dim objDbDocDef As IXMLDOMElement
        Dim objServiceElm As IXMLDOMElement
        Dim strParSrcRef As String = ""
        Dim blnSkipChildren As Boolean = False
        Dim strReference As String
        Dim strRefKind As String
        Dim strPath As String
        Dim strTakeFrom As String

        GetDbTypeSegment = False
        objSourceElm = Nothing

        If objSegmElm Is Nothing Or strRefType = "" Or strContext = "" Then GoTo ErrExit

        strReference = Trim(rpU.GetAttribute(objSegmElm, strRefType))
        If strRefType = "view-of" And rpU.GetAttribute(objSegmElm, "name") = "x_common" _
            And strReference = "" And objSegmElm.parentNode.nodeName = "content" Then
            strReference = ":" & strDbDocName & ":/x_common"
        ElseIf strReference = "" And objSegmElm.parentNode.nodeName = "area" Then
            ReadParentRef(objSegmElm, strRefType, strParSrcRef)
            If strParSrcRef = "" Then
                GetDbTypeSegment = True
                Exit Function
            End If
            strReference = strParSrcRef & "/" & rpU.GetAttribute(objSegmElm, "name")
        ElseIf strReference = "" Then
            If strRefType = "view-of" Then
                strReference = "::/" & rpU.GetAttribute(objSegmElm, "name")
            Else
                GetDbTypeSegment = True
                Exit Function
            End If
        End If

        ' own and count references are local, so they need no service.
        strRefKind = Trim(LCase(rpU.SubstrBefore(strReference, ":")))
        If strRefKind = "own" Or strRefKind = "count" Then
            GetDbTypeSegment = True
            Exit Function
        End If

        ' The document name is the middle colon part. If it is empty, bind pseudo-sources take the
        ' of word of the owning DocumentDef's pseudo parameter. Others take the name from the
        ' parent's pre: reference, and bound falls back to the pseudo parameter of any owner.
        If strDbDocName = "" Then
            strDbDocName = Trim(rpU.SubstrBetween(strReference, ":"))
            If strDbDocName = "" And strRefType = "pseudo-source" And strRefKind = "bind" Then
                strDbDocName = Trim(LCase(rpU.GetWordValue(rXdU.GetOwnerDefParametr(objSegmElm, "pseudo", "DocumentDef"), "of", False)))
                If strDbDocName = "" Then GoTo ErrExit
            ElseIf strDbDocName = "" Then
                ReadParentRef(objSegmElm, strRefType, strParSrcRef)
                strDbDocName = Trim(rpU.SubstrBetween(strParSrcRef, ":"))
                If strDbDocName = "" And strRefKind = "bound" Then
                    strDbDocName = Trim(LCase(rpU.GetWordValue(rXdU.GetOwnerDefParametr(objSegmElm, "pseudo", ""), "of", False)))
                End If
                If strDbDocName = "" Then GoTo ErrExit
            End If
        End If

        ' Example: "pre:Orders:/items/qty" gives kind pre, document Orders and path /items/qty.
        ' The path must start with "/". A leading "/-" borrows names from the parent's path, as in
        ' AddNamesInsteadOfDashes.
        strPath = Trim(rpU.SubstrAfterLast(strReference, ":"))
        If strPath = "" Then GoTo ErrExit
        If Left(strPath, 1) <> "/" Then GoTo ErrExit
        If Left(strPath, 2) = "/-" Then
            ReadParentRef(objSegmElm, strRefType, strParSrcRef)
            strPath = AddNamesInsteadOfDashes(rpU.SubstrAfterLast(strParSrcRef, ":"), strPath)
            If strPath = "" Then GoTo ErrExit
        End If

        ' The attribute is rewritten before any lookup, so child segments reading it through
        ' ReadParentRef can build on the resolved form.
        objSegmElm.setAttribute(strRefType, "pre:" & strDbDocName & ":" & strPath)

        objDbDocDef = objSegmElm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strDbDocName & "']")
        If objDbDocDef Is Nothing Then
            objDbDocDef = objSegmElm.selectSingleNode("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name='" & strDbDocName & "']")
            If objDbDocDef Is Nothing Then GoTo ErrExit
        End If

        ' The services child is created when the target lacks one. Nested precompletion may leave
        ' mstrPrecompError set, and the function then returns False without overwriting it.
        objServiceElm = SelectPrecompSegment(rpU.GetOrInsertChildElm(objDbDocDef, "services", ""), strPath, "services")
        If mstrPrecompError <> "" Then Exit Function
        If objServiceElm Is Nothing Then
            ' A missing /x_common service is created by inserting the x_common layer into services
            ' and pointing it at /x_common.
            If Left(strPath, 9) = "/x_common" Then
                PrecompInsertXCommonElm(rpU.GetOrInsertChildElm(objDbDocDef, "services", ""))
                objServiceElm = SelectPrecompSegment(rpU.GetOrInsertChildElm(objDbDocDef, "services", ""), strPath, "services")
                If objServiceElm Is Nothing Then GoTo ErrExit
                objServiceElm.setAttribute("take-from", "/x_common")
            Else
                GoTo ErrExit
            End If
        End If

        If strUpdateInService = "" Then strUpdateInService = rpU.GetAttribute(objServiceElm, "update")

        strTakeFrom = rpU.GetAttribute(objServiceElm, "take-from")
        ' A service without take-from is special. It must sit directly under services, and
        ' StopOnSpecialService must be off. Its children are copied in special mode, and the
        ' segment's source is moved to orig-source and blanked.
        If strTakeFrom = "" Then
            If objServiceElm.parentNode.nodeName <> "services" Or rpSettings.AppSettings.StopOnSpecialService Then GoTo ErrExit
            PreSetChildrenFromDefault(objServiceElm, objSegmElm, True, strReference, "take-from,view-of,pseudo-source", "")
            objSegmElm.setAttribute("orig-source", rpU.GetAttribute(objSegmElm, "source"))
            objSegmElm.setAttribute("source", "")
        Else
            objSourceElm = objDbDocDef.selectSingleNode("content" & rXdU.ConvertSimpRefToXDSPath(strTakeFrom, False))
            If objSourceElm Is Nothing Then
                objSourceElm = SelectPrecompSegment(objDbDocDef.selectSingleNode("content"), strTakeFrom, "content")
                If objSourceElm Is Nothing Then GoTo ErrExit
            End If
        End If

        ' Only areas copy the service's children. Enumerating segments (enum-pseudo-src or
        ' enumerate-source) and views matched through view-of keep their own children.
        If objSegmElm.nodeName <> "element" Then
            If strContext = "pseudo" And strRefType = "pseudo-source" Then _
                blnSkipChildren = CBool(rpU.GetBoolAttr(objSegmElm, "enum-pseudo-src"))
            If strContext = "content" And strRefType = "source" Then _
                blnSkipChildren = CBool(rpU.GetBoolAttr(objSegmElm, "enumerate-source"))
            If strContext = "view" And strRefType = "source" Then _
                blnSkipChildren = CBool(rpU.GetBoolAttr(objSegmElm, "enumerate-source"))
            If strContext = "view" And strRefType = "view-of" Then blnSkipChildren = True
            If Not blnSkipChildren Then
                If Not PreSetChildrenFromDefault(objServiceElm, objSegmElm, False, "", "take-from,source,view-of,pseudo-source", "") Then Exit Function
            End If
        End If

        GetDbTypeSegment = True
        Exit Function

' Shared error exit. The message names the reference type, and the segment path becomes
' mstrPrecErrorRef.
ErrExit:
        mstrPrecompError = rpLang("CblvCmpMaster", 4, 7, 1, False, "", False) & strRefType _
            & rpLang("CblvCmpMaster", 4, 7, 2, False, "", False)
        mstrPrecErrorRef = rXdU.GetSegmentWayInXDS(objSegmElm)
        CheckForStopReason(objSegmElm, "")
        GetDbTypeSegment = False
    End Function
    ''' <summary>
    ''' Replaces leading "-" steps of a path with the parent's names at the same positions. Example:
    ''' parent "/a/b/c" with "/-/-/d" gives "/a/b/d", because the first non-dash step ends the
    ''' replacement. An empty or dash parent name at a needed position sets the message and returns
    ''' "".
    ''' </summary>
    Private Function AddNamesInsteadOfDashes(ByRef strParentSrcRef As String, ByRef strSgmSrcRef As String) As String

        Dim strParentParts() As String
        Dim strSgmParts() As String
        Dim strItem As String
        Dim intNo As Short

        ' Appending "/" to the parent means a missing trailing step reads as an empty item rather
        ' than running past the array.
        strParentParts = Split(strParentSrcRef & "/", "/")
        strSgmParts = Split(strSgmSrcRef, "/")

        For intNo = 1 To UBound(strSgmParts)
            If strSgmParts(intNo) = "-" Then
                strItem = rpU.GetArrItemText(strParentParts, intNo)
                If strItem = "" Or strItem = "-" Then
                    mstrPrecompError = rpLang("CblvCmpMaster", 4, 8, 1, False, "", False)
                    Return ""
                End If
                strSgmParts(intNo) = strParentParts(intNo)
            Else
                Exit For
            End If
        Next

        Return Join(strSgmParts, "/")

    End Function
    Private Function SelectPrecompSegment(ByRef objRootElem As IXMLDOMElement, ByVal strReference As String _
        , Optional ByVal strContext As String = "") As IXMLDOMElement

        Dim strParts() As String
        Dim lngNo As Long = 1

        SelectPrecompSegment = Nothing
        If objRootElem Is Nothing Then Exit Function
        If strReference = "" Then Exit Function

        ' Without a given context, it comes from the root: content under a view-of or pseudo owner
        ' becomes view or pseudo; otherwise it is the root's own node name.
        If strContext = "" Then
            strContext = objRootElem.nodeName
            If strContext = "content" Then
                If rpU.GetChildNdText(objRootElem.parentNode, "view-of") <> "" Then
                    strContext = "view"
                ElseIf rpU.GetChildNdText(objRootElem.parentNode, "pseudo") <> "" Then
                    strContext = "pseudo"
                End If
            End If
        End If

        ' If the converted path is invalid XPath, selectSingleNode raises and On Error jumps to
        ' L0, which returns Nothing.
        On Error GoTo L0
        SelectPrecompSegment = objRootElem.selectSingleNode("." & rXdU.ConvertSimpRefToXDSPath(strReference, False))
        On Error GoTo 0

        If Not SelectPrecompSegment Is Nothing Then
            If rpU.GetAttribute(SelectPrecompSegment, "precomp") <> "true" Then SelectPrecompSegment = Nothing
        End If

        If SelectPrecompSegment Is Nothing Then
            SelectPrecompSegment = objRootElem
            strParts = Split(strReference, "/")
            For lngNo = 1 To UBound(strParts)
                SelectPrecompSegment = SelectPrecompSegment.selectSingleNode("*[@name='" & strParts(lngNo) & "']")
                If SelectPrecompSegment Is Nothing Then Exit Function
                If rpU.GetAttribute(SelectPrecompSegment, "precomp") <> "true" Then
                    If Not PrecompleteSegment(SelectPrecompSegment, strContext, Not (lngNo = UBound(strParts))) Then Exit Function
                End If
            Next
        End If

L0:
    End Function
    Private Function PreSetChildrenFromDefault(ByRef objDfltElem As IXMLDOMElement, ByRef objSgmElem As IXMLDOMElement _
        , Optional ByVal blnSpecServiceMode As Boolean = False, Optional ByVal strParSourceSpec As String = "" _
        , Optional ByRef strAttribsToClear As String = "", Optional ByRef strAddLinkAttribs As String = "") As Boolean

        Dim objDfltChildren As IXMLDOMNodeList
        Dim objSgmChild As IXMLDOMElement
        Dim objDfltChild As IXMLDOMElement
        Dim objAttribs As IXMLDOMNodeList
        Dim objEachAtt As IXMLDOMNode
        Dim blnKeepAtt As Boolean = False

        PreSetChildrenFromDefault = False
        If objDfltElem Is Nothing Or objSgmElem Is Nothing Then
            PreSetChildrenFromDefault = True
            Exit Function
        End If

        objDfltChildren = objDfltElem.selectNodes("*" & IIf(blnSpecServiceMode, "[name()='area' or name()='element']", ""))
        For Each objDfltChild In objDfltChildren
            Select Case objDfltChild.nodeName
                Case "element", "area"
                    ' Unnamed default children are named in the default itself, so every later
                    ' copy of that default shares the same generated name.
                    If objDfltChild.getAttributeNode("name") Is Nothing Then _
                        objDfltChild.setAttribute("name", mobjSpecFuns.PrepareName(objDfltChild, True, False, False, 3))

                    objSgmChild = objSgmElem.selectSingleNode(objDfltChild.nodeName & "[@name='" _
                        & rpU.GetAttribute(objDfltChild, "name") & "']")
                    If objSgmChild Is Nothing Then
                        objSgmChild = objSgmElem.appendChild(objDfltChild.cloneNode(True))
                        ' A clone under an ancestor with deep-chng='true' is marked as a
                        ' properties update.
                        If Not objSgmChild.selectSingleNode("ancestor::*[@deep-chng='true']") Is Nothing Then _
                            mobjSpecFuns.SetUpdateAttrib(objSgmChild, "properties")
                        If blnSpecServiceMode Then _
                            strAttribsToClear = strAttribsToClear & IIf(strAttribsToClear = "", "", ",") & "take-from"
                        ' strAttribsToClear is ByRef and only grows. After a clone it also holds
                        ' precomp, plus take-from in special mode. Those attributes are then
                        ' stripped from this child's subtree, from later siblings and from
                        ' recursive calls, and the caller sees the longer list.
                        strAttribsToClear = strAttribsToClear & IIf(strAttribsToClear = "", "", ",") & "precomp"
                    Else
                        If strAddLinkAttribs <> "" Then
                            objAttribs = objDfltChild.selectNodes("@*[name()='" & Replace(strAddLinkAttribs, ",", "' or name()='") & "']")
                            For Each objEachAtt In objAttribs
                                If objSgmChild.getAttributeNode(objEachAtt.nodeName) Is Nothing Then _
                                    objSgmChild.setAttribute(objEachAtt.nodeName, objEachAtt.text)
                            Next
                        End If
                        mobjSpecFuns.SetUpdateAttrib(objSgmChild, rpU.GetAttribute(objDfltChild, "update"))
                        If objDfltChild.nodeName = "area" Then
                            If Not PreSetChildrenFromDefault(objDfltChild, objSgmChild, blnSpecServiceMode _
                                , IIf(strParSourceSpec = "", "", strParSourceSpec & "/" & rpU.GetAttribute(objDfltChild, "name")) _
                                , strAttribsToClear, strAddLinkAttribs) Then Exit Function
                        End If
                    End If

                    If strAttribsToClear <> "" Then
                        objAttribs = objSgmChild.selectNodes(".//@*[name()='" & Replace(strAttribsToClear, ",", "' or name()='") & "']")
                        For Each objEachAtt In objAttribs
                            If objEachAtt.nodeName = "source" Then
                                ' source values that begin with own or cou (count) are kept, and
                                ' any other listed attribute is removed. Example: with source in
                                ' the list, source="own:x" stays and source="pre:Doc:/a" is
                                ' removed.
                                Select Case Left(LCase(Trim(objEachAtt.text)), 3)
                                    Case "own", "cou"
                                        blnKeepAtt = True
                                End Select
                            End If
                            If Not blnKeepAtt Then rpU.GetParentElement(objEachAtt).removeAttributeNode(objEachAtt)
                            blnKeepAtt = False
                        Next
                    End If

                    If blnSpecServiceMode Then
                        If objSgmChild.getAttributeNode("source") Is Nothing Then _
                            objSgmChild.setAttribute("source", strParSourceSpec & "/" & rpU.GetAttribute(objDfltChild, "name"))
                    End If
                Case Else
                    If Not objDfltChild.selectSingleNode(".//@update") Is Nothing Then
                        objSgmChild = objSgmElem.selectSingleNode(objDfltChild.nodeName & "[.//@update]")
                        If objSgmChild Is Nothing Then
                            objSgmChild = objSgmElem.appendChild(objDfltChild.cloneNode(True))
                            If Not objSgmChild.selectSingleNode("ancestor::*[@deep-chng='true']") Is Nothing Then _
                                mobjSpecFuns.SetUpdateAttrib(objSgmChild, "properties")
                        End If
                    End If
            End Select
        Next

        PreSetChildrenFromDefault = True

    End Function
    ''' <summary>
    ''' Puts a copy of the owning document's x_common layer first under objIntoRootElm and names it
    ''' x_common. It returns Nothing when the root is missing or an equivalent area is already
    ''' there: one named x_common, based on x_common, or unnamed with take-from /x_common. When the
    ''' layer cannot be obtained, the error is adopted with the segment path as Reference.
    ''' </summary>
    Private Function PrecompInsertXCommonElm(ByRef objIntoRootElm As IXMLDOMElement) As IXMLDOMElement

        Dim objXCommonElm As IXMLDOMElement = Nothing

        If objIntoRootElm Is Nothing Then Return objXCommonElm
        If objIntoRootElm.selectNodes("./area[@name='x_common' or @based-on='x_common' or (@take-from='/x_common' and not(@name[.!='']))]").length > 0 Then _
            Return objXCommonElm

        objXCommonElm = GetAppTypeXCommnNd(objIntoRootElm.selectSingleNode("ancestor::DocumentDef[1]"))
        If objXCommonElm Is Nothing Then
            mobjError.AdoptContent(rpCompleting.RpError)
            mobjError.Reference = rXdU.GetSegmentWayInXDS(objIntoRootElm)
        Else
            If IsDBNull(objIntoRootElm.firstChild) Then
                objXCommonElm = objIntoRootElm.appendChild(objXCommonElm.cloneNode(True))
            Else
                objXCommonElm = objIntoRootElm.insertBefore(objXCommonElm.cloneNode(True), objIntoRootElm.firstChild)
            End If
            objXCommonElm.setAttribute("name", "x_common")
        End If

        Return objXCommonElm

    End Function
    Private Function CompleteWtbXslts() As Boolean

        Dim objTemplates As IXMLDOMNodeList
        Dim objExisting As IXMLDOMElement
        Dim objEachTmp As IXMLDOMElement
        Dim objUsingElm As IXMLDOMElement
        Dim objWtbLoader As New CdatXML
        Dim strTmpName As String

        If Not objWtbLoader.Load("sh-wtb", "", "", 0, "", False, True) Then
            mobjError.AdoptContent(objWtbLoader.RpError)
            Return False
        End If

        objTemplates = objWtbLoader.SelectNodes("/*/*[local-name()='template' and @name[.!='']]")
        For Each objEachTmp In objTemplates
            strTmpName = CStr(objEachTmp.getAttribute("name"))
            objExisting = mobjElemXSLTDat.SelectSingleNode("/*/*[local-name()='template' and @name='" & strTmpName & "']")
            If objExisting Is Nothing Then
                objUsingElm = mobjMergeXDS.SelectSingleNode("/XDS/*[name()='Final_Definitions' or name()='Interface_Definitions']/*/*/content//element[@xslt[.!=''] and (@xslt='" _
                    & strTmpName & "' or @xslt='" & rpU.SubstrBefore(strTmpName, "_tops") & "')][1]")
                If Not objUsingElm Is Nothing Then objExisting = mobjElemXSLTDat.DocumentElement.appendChild(objEachTmp.cloneNode(True))
            End If
        Next

        Return True

    End Function
    ''' <summary>
    ''' Fills strParSrcRef from the parent's attribute only if it is still empty, and keeps it only
    ''' in the pre: form written by GetDbTypeSegment. Parents are precompleted before their
    ''' children, so an unresolved parent yields "".
    ''' </summary>
    Private Sub ReadParentRef(ByRef objSegmElm As IXMLDOMElement, ByRef strRefType As String, ByRef strParSrcRef As String)

        If strParSrcRef <> "" Then Exit Sub
        If strParSrcRef = "" Then strParSrcRef = Trim(rpU.GetAttribute(objSegmElm.parentNode, strRefType))
        If strParSrcRef = "" Then Exit Sub
        If Left(strParSrcRef, 4) <> "pre:" Then strParSrcRef = ""

    End Sub
    ''' <summary>
    ''' Reduces the merged DOM in place to input for the dad step. It keeps only Final_Definitions,
    ''' drops views and pseudo documents whose pseudo value is not none, trims each document to
    ''' whitelisted children, and cleans content attributes recursively. It then saves as "wash" and
    ''' replaces mobjMergeXDS with a newly constructed CdatXDS. An interruption or save error
    ''' returns False.
    ''' </summary>
    Public Function MakeDadInputXDS() As Boolean

        Dim objNode As IXMLDOMElement
        Dim objDocDefs As IXMLDOMNodeList
        Dim objEachElm As IXMLDOMElement
        Dim objToRemove As IXMLDOMNodeList

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 2, 17, 1, False, "", False) & "... ")
        MakeDadInputXDS = False

        objNode = mobjMergeXDS.DOM.selectSingleNode("/XDS")
        objToRemove = objNode.selectNodes("*[not(name() = 'Final_Definitions')]")
        For Each objEachElm In objToRemove
            objNode.removeChild(objEachElm)
        Next

        objToRemove = mobjMergeXDS.DOM.selectNodes(rXdU.XdsFinalDocRef & "[view-of[.!=''] or pseudo[.!='none' and .!='']]")
        For Each objEachElm In objToRemove
            objEachElm.parentNode.removeChild(objEachElm)
        Next

        objDocDefs = mobjMergeXDS.DOM.selectNodes(rXdU.XdsFinalDocRef)
        For Each objNode In objDocDefs
            objToRemove = objNode.selectNodes("*[not(name() = 'name' or name() = 'short' or name() = 'id' or name() = 'group' or name() = 'content' or name() = 'gappy' or name() = 'dad-info' or name() = 'removable' or name() = 'users-register')]")
            For Each objEachElm In objToRemove
                objNode.removeChild(objEachElm)
            Next
            MakeDadInputContent(objNode.selectSingleNode("content"))
            Application.DoEvents()
            If rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(bdGenerateError007())
                Exit Function
            End If
        Next

        mobjMergeXDS.Save("wash")
        If mobjMergeXDS.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjMergeXDS.RpError)
            Exit Function
        End If

        mobjMergeXDS = New CdatXDS
        frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 2, 17, 1, False, "", False) _
            & ". " & rpLang("CblvCmpMaster", 2, 17, 2, False, "", False))
        MakeDadInputXDS = True

    End Function
    ''' <summary>
    ''' Keeps only the whitelisted attributes on this node, removes every non-area and non-element
    ''' child, and recurses into the remaining areas and elements. lex-key, set by
    ''' SolveLexiconSources, is on the kept list.
    ''' </summary>
    Private Sub MakeDadInputContent(ByRef Parent As IXMLDOMElement)

        Dim objChild As IXMLDOMElement
        Dim objChildren As IXMLDOMNodeList
        Dim objAtt As IXMLDOMAttribute
        Dim objAtts As IXMLDOMNodeList = Parent.selectNodes("@*[not(name()='name' or name()='short' or name()='meta' or name()='source' or name()='source-key' or name()='repeat' or name()='repeat-behaviour' or name()='id' or name()='index' or name()='d-type' or name()='data' or name()='character' or name()='dad-info' or name()='mapp-to-user' or name()='select-node' or name()='select-num' or name()='specific-num' or name()='dad-id' or name()='initial' or name()='required' or name()='unique' or name()='autoidentity' or name()='redirect-ref' or name()='messenger' or name()='messenger-avoid-join' or name()='own-array' or name()='foreign-array' or name()='lex-key')]")

        For Each objAtt In objAtts
            Parent.removeAttributeNode(objAtt)
        Next

        objChildren = Parent.selectNodes("*[not(name()='area' or name()='element')]")
        For Each objChild In objChildren
            Parent.removeChild(objChild)
        Next

        objChildren = Parent.selectNodes("*[(name()='area' or name()='element')]")
        For Each objChild In objChildren
            MakeDadInputContent(objChild)
        Next

    End Sub
    ''' <summary>
    ''' Tests membership in the bar-delimited section list, so "71" matches only a whole "|71|"
    ''' entry. It is False for an empty name or before ColectSectionsNames has run.
    ''' </summary>
    Public Function IsSectionNameDefined(ByRef strSectName As String) As Boolean

        If strSectName = "" Then Return False
        If InStr(1, mstrSections, "|" & strSectName & "|") < 1 Then Return False
        Return True

    End Function
    ''' <summary>
    ''' Returns every section whose name starts with the given name plus "_", joined by ";".
    ''' Example: with "|71|71_a|71_b|72|", the name "71" gives "71_a;71_b", each taken up to the
    ''' next bar. No match gives "".
    ''' </summary>
    Public Function GetSectionsDerivedFrom(ByRef strSectName As String) As String

        Dim intPos As Integer = 1
        Dim strSeparator As String = ""
        Dim strDerived As String

        strDerived = ""
        If strSectName = "" Then Return strDerived

        intPos = InStr(intPos, mstrSections, "|" & strSectName & "_")
        Do While intPos > 0
            strDerived = strDerived & strSeparator & rpU.SubstrBefore(Mid(mstrSections, intPos + 1), "|")
            intPos = InStr(intPos + 1, mstrSections, "|" & strSectName & "_")
            strSeparator = ";"
        Loop

        Return strDerived

    End Function
    ''' <summary>
    ''' Builds mstrSections as "|" followed by each distinct trimmed section name from the existing
    ''' roles, each ending in "|". Empty names are skipped and duplicates are stored once.
    ''' </summary>
    Private Function ColectSectionsNames() As Boolean

        Dim objSections As IXMLDOMNodeList
        Dim objEachSect As IXMLDOMElement
        Dim objRolesDat As New CdatXML
        Dim strSectName As String

        If Not objRolesDat.Load("syst-exist-roles", "", "", 0, "", False, False) Then
            mobjError.AdoptContent(objRolesDat.RpError)
            Return False
        End If

        mstrSections = "|"
        objSections = objRolesDat.SelectNodes("/Roles/role/sections/section")
        For Each objEachSect In objSections
            strSectName = Trim(objEachSect.text)
            If strSectName <> "" Then
                If InStr(1, mstrSections, "|" & strSectName & "|") < 1 Then mstrSections = mstrSections & strSectName & "|"
            End If
        Next

        Return True

    End Function

    'Const> Properties of this class

    Public ReadOnly Property ElementXSLT() As MSXML2.DOMDocument60
        Get
            Return mobjElemXSLTDat.DOM
        End Get
    End Property
    Public ReadOnly Property OwnColTemps() As MSXML2.DOMDocument60
        Get
            Return mobjOwnColTDat.DOM
        End Get
    End Property
    Public ReadOnly Property OwnInputTemps() As MSXML2.DOMDocument60
        Get
            Return mobjInputTDat.DOM
        End Get
    End Property
    Public ReadOnly Property OwnPrintTemps() As MSXML2.DOMDocument60
        Get
            Return mobjPrintTDat.DOM
        End Get
    End Property
    Public ReadOnly Property OwnMappTemps() As MSXML2.DOMDocument60
        Get
            Return mobjMappsTDat.DOM
        End Get
    End Property
    ''' <summary>
    ''' RpError and the private _CMainCLASS_RpError both return the same mobjError instance.
    ''' </summary>
    Public ReadOnly Property RpError() As CError Implements _CMainCLASS.RpError
        Get
            Return mobjError
        End Get
    End Property
    Private ReadOnly Property _CMainCLASS_RpError() As CError
        Get
            Return mobjError
        End Get
    End Property
    ''' <summary>
    ''' The setter switches the mode on only for the exact word separ-actions-compile, compared
    ''' case-insensitively under Option Compare Text; any other value switches it off. The getter
    ''' reports that word or "".
    ''' </summary>
    Public Property Parameters() As String Implements _CMainCLASS.Parameters
        'Use for start only in special compile mode. 
        Get
            Parameters = ""
            If mblnSeparActCompMode Then Parameters = "separ-actions-compile"
        End Get
        Set(ByVal Value As String)
            If Value = "separ-actions-compile" Then
                mblnSeparActCompMode = True
            Else
                mblnSeparActCompMode = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' ElementTemplates, AreaTemplates and DocumentDefs hold Nothing until CompleteXDS creates
    ''' them, and are replaced on every run.
    ''' </summary>
    Public ReadOnly Property ElementTemplates() As CblvCmpElmTempDefs
        Get
            Return mobjElementTemps
        End Get
    End Property
    Public ReadOnly Property AreaTemplates() As CblvCmpAreaTempDefs
        Get
            Return mobjAreaTemps
        End Get
    End Property
    Public ReadOnly Property DocumentDefs() As CblvCmpDocumentDefs
        Get
            Return mobjDocuments
        End Get
    End Property
    ''' <summary>
    ''' After MakeDadInputXDS succeeds, this returns the newly constructed CdatXDS, not the
    ''' completed DOM.
    ''' </summary>
    Public ReadOnly Property MergeXDS() As CdatXDS
        Get
            Return mobjMergeXDS
        End Get
    End Property
    Public ReadOnly Property DrdRegister() As CdatXML
        Get
            Return mobjDrdRegs
        End Get
    End Property
    Public ReadOnly Property SpecFuns() As CblvCmpSpecFuns
        Get
            Return mobjSpecFuns
        End Get
    End Property
    ''' <summary>
    ''' Starts at 10000 from initialization. Only external callers change it.
    ''' </summary>
    Public Property NewSelectNumber() As Short
        Get
            Return mintNewSelectNumber
        End Get
        Set(ByVal Value As Short)
            mintNewSelectNumber = Value
        End Set
    End Property
    Public Property MaxTempXId() As Integer
        Get
            Return mlngTempXId
        End Get
        Set(ByVal Value As Integer)
            mlngTempXId = Value
        End Set
    End Property

    'Special> Private methods for class only

    Private Sub CompleteGroups()

        Dim objDocGroups As IXMLDOMNodeList
        Dim objEachDocGr As IXMLDOMElement
        Dim objSourceError As CError

        ' A DocGroup without label gets its name as label, and one without descr gets a language
        ' text. The interruption check runs on each group.
        objDocGroups = mobjMergeXDS.DOM.selectNodes("/XDS/Group_Definitions//DocGroup")

        For Each objEachDocGr In objDocGroups
            If objEachDocGr.getAttributeNode("label") Is Nothing Then
                objEachDocGr.setAttribute("label", objEachDocGr.getAttribute("name"))
            End If
            If objEachDocGr.getAttributeNode("descr") Is Nothing Then
                objEachDocGr.setAttribute("descr", rpLang("CblvCmpMaster", 4, 10, 1, False, "", False))
            End If

            Application.DoEvents()
            If rpFrmLdr.WizardStopEvent Then
                objSourceError = mobjError
                objSourceError.AdoptContent(bdGenerateError007())
                Exit Sub
            End If

            If Not mobjSpecFuns.CheckLangSubstructures(objEachDocGr, Nothing) Then
                objSourceError = mobjError
                objSourceError.AdoptContent(mobjSpecFuns.RpError)
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each source that starts with lexicon: after removing spaces is rewritten to initial: plus
    ''' the text after the first colon, and lex-key="true" is set. Example: "lexicon:words" becomes
    ''' "initial:words".
    ''' </summary>
    Private Sub SolveLexiconSources()

        Dim objSrcAtts As IXMLDOMNodeList
        Dim objEachElm As IXMLDOMElement

        objSrcAtts = mobjMergeXDS.DOM.selectNodes( _
            "/XDS//*[(name()='element' or name()='area') and @source[starts-with(translate(., ' ', ''), 'lexicon:')]]")

        For Each objEachElm In objSrcAtts
            objEachElm.setAttribute("source", "initial:" _
                & rpU.SubstrAfter(CStr(objEachElm.getAttribute("source")), ":"))
            objEachElm.setAttribute("lex-key", "true")
        Next

    End Sub
    ''' <summary>
    ''' x_common is reserved for generated areas. Any area with that name, or any AreaDef named
    ''' x_common, fails with error 53. The Reference points at the first area or, if there is none,
    ''' at the first AreaDef.
    ''' </summary>
    Private Function CheckReservedNames() As Boolean

        Dim objInstances As IXMLDOMNodeList
        Dim objDefinitions As IXMLDOMNodeList

        'x_common:
        objInstances = mobjMergeXDS.SelectNodes("//area[@name='x_common']")
        objDefinitions = mobjMergeXDS.SelectNodes("/XDS/Area_Templates/Area_Defs_Group/AreaDef[name='x_common']")
        If objInstances.length > 0 Or objDefinitions.length > 0 Then
            With mobjError
                .ClassName = "CblvCmpMaster"
                .Description = rpLang("CblvCmpMaster", 4, 11, 1, False, "", False)
                .Number = 53
                .ProcedureName = "CheckReservedNames"
                If objInstances.length > 0 Then
                    .Reference = rXdU.GetSegmentWayInXDS(objInstances(0))
                Else
                    .Reference = rXdU.GetSegmentWayInXDS(objDefinitions(0))
                End If
            End With
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' One CblvCmpInterfaceDef is reused for each interface via SetContentNode. Parameters are
    ''' completed before services, and the first failure adopts the completer's error.
    ''' </summary>
    Private Sub CompleteInterfacesParams()

        Dim objInterFaces As IXMLDOMNodeList
        Dim objEachInterf As IXMLDOMNode
        Dim objDefCompleter As New CblvCmpInterfaceDef

        objInterFaces = mobjMergeXDS.DOM.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef")

        For Each objEachInterf In objInterFaces
            objDefCompleter.SetContentNode(objEachInterf)
            If Not objDefCompleter.CompleteInterfaceParams("") Then GoTo ErrExit

            If Not objDefCompleter.CompleteServices() Then GoTo ErrExit

            Application.DoEvents()
            If rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(bdGenerateError007())
                Exit Sub
            End If
        Next

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 1, 15, 1, False, "", False))
        Exit Sub

ErrExit:
        mobjError.AdoptContent(objDefCompleter.RpError)
    End Sub
    ''' <summary>
    ''' Only DocumentDefs with no name, or an empty one, get a generated name through
    ''' SetDefParameter. A Nothing root is ignored.
    ''' </summary>
    Public Sub CompleteDocDefNames(ByRef objMergeXdsElem As IXMLDOMElement)
        'Complete names of all DocumentDefs with empty name (gappy documents)
        'Used when are loaded gappy instances from other XDS (in Merge file)
        ' and when are documents created as new in Insert mode
        Dim objDocDefs As IXMLDOMNodeList
        Dim objEachDef As IXMLDOMElement

        If objMergeXdsElem Is Nothing Then Exit Sub
        objDocDefs = objMergeXdsElem.selectNodes(rXdU.XdsFinalDocRef & "[not(name[.!=''])]")
        For Each objEachDef In objDocDefs
            mobjSpecFuns.SetDefParameter(objEachDef, "name", mobjSpecFuns.PrepareName(objEachDef, True, False, False, 3) _
                , False, False, Nothing)
        Next

    End Sub
    Private Sub EndOfCompletation()

        Dim objDadInput As IXMLDOMElement
        Dim objElements As IXMLDOMNodeList

        frmMain.WizardAddDoneItem(rpLang("CblvCmpMaster", 2, 16, 1, False, "", False) & "...")

        ' The dkey and skey elements are dropped before saving.
        objElements = mobjMergeXDS.DOM.selectNodes("//element[@name='dkey' or @name='skey']")
        For Each objDadInput In objElements
            objDadInput.parentNode.removeChild(objDadInput)
        Next

        ' A missing Document_Templates makes removeChild raise, and Resume Next skips that case.
        On Error Resume Next
        mobjMergeXDS.DOM.selectSingleNode("/XDS") _
            .removeChild(mobjMergeXDS.DOM.selectSingleNode("/XDS/Document_Templates"))
        On Error GoTo 0

        'All parameter for cleaning in merged XDS
        ClearAssistantParameters("services")
        ' Helper elements and attributes added during completion are removed everywhere in the DOM
        ' before the "complete" save.
        ClearAssistantParameters("xprm-cmp")
        ClearAssistantParameters("xcompleted")
        ClearAssistantParameters("xattr-cleared")
        'All attributes for cleaning in merged XDS
        ClearAssistantAttribute("xatt-cmp")
        ClearAssistantAttribute("xcompleted")
        ClearAssistantAttribute("xwritten-concept")
        ClearAssistantAttribute("xwritten-source")
        ClearAssistantAttribute("xwritten-view-of")
        ClearAssistantAttribute("xinserted")
        ClearAssistantAttribute("xprm-cmp")

        ClearAssistantAttribute("xref-to-pservice")
        ClearAssistantAttribute("xref-to-services")
        ClearAssistantAttribute("xtake-from-way")
        ClearAssistantAttribute("xjoin-from-way")
        ClearAssistantAttribute("xinterf-way")

        ClearAssistantAttribute("stop-reason")

        ClearAssistantAttribute("xinserted")
        ClearAssistantAttribute("inherit-structure")

        ' The completed result is saved as "complete", which SeparActionsCompile reloads. Failures
        ' get a language prefix.
        If Not SaveCompletedXDS() Then
            If mobjError.Number = 0 Then mobjError.AdoptContent(mobjDocuments.RpError)
            mobjError.Description = rpLang("CblvCmpMaster", 5, 1, 1, False, "", False) _
                & mobjError.Description
            Exit Sub
        End If

        rpSettings.AppSettings.SetUpdatesList()

        ' The element XSLT layer is finished and saved only after the completed DOM is saved. Its
        ' failure leaves the error set by InsertOwnColTemps or the save.
        If Not InsertOwnColTemps() Then Exit Sub

        If Not mobjElemXSLTDat.Save("", "", "", 0, "", False) Then
            mobjError.AdoptContent(mobjElemXSLTDat.RpError)
            Exit Sub
        End If

        mobjDocuments.SetRolesToCreateFiles()

        frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 2, 16, 1, False, "", False) _
            & ". " & rpLang("CblvCmpMaster", 2, 16, 2, False, "", False))

    End Sub
    ''' <summary>
    ''' Appends to the element XSLT layer each named custom column template it lacks. In update-only
    ''' runs it also adds the used WTB templates. It returns False, the default, on a load error or
    ''' a CompleteWtbXslts failure.
    ''' </summary>
    Private Function InsertOwnColTemps() As Boolean

        Dim objToAddTmps As IXMLDOMNodeList
        Dim objEchAdd As IXMLDOMElement
        Dim objLoader As New CdatXML

        If Not objLoader.Load("temps-custom-cols", "", "", 0, "", False, False) Then
            mobjError.AdoptContent(objLoader.RpError)
            mobjError.Description = rpLang("CblvCmpMaster", 5, 2, 1, False, "", False) _
                & mobjError.Description
            Exit Function
        End If

        objToAddTmps = objLoader.SelectNodes("/*/*[local-name() = 'template' and @name]")
        For Each objEchAdd In objToAddTmps
            If mobjElemXSLTDat.SelectSingleNode("/*/*[local-name() = 'template' and @name='" _
                & objEchAdd.getAttribute("name") + "']") Is Nothing Then
                mobjElemXSLTDat.DocumentElement.appendChild(objEchAdd)
            End If
        Next

        ' Only update: copy WTB's from updated layer, where element still exists
        If rpSettings.ConfigVer.CreationUpdateOnly Then
            If Not CompleteWtbXslts() Then GoTo ExitPoint
        End If

        Return True
ExitPoint:
    End Function
    ''' <summary>
    ''' An empty name is ignored, and removing the attribute from every element that has it is a
    ''' no-op when none do.
    ''' </summary>
    Private Sub ClearAssistantAttribute(ByRef strAttributName As String)
        'Remove the given attribute from all nodes in MergeXDS

        Dim objToClear As IXMLDOMNodeList
        Dim objEchFind As IXMLDOMElement

        If strAttributName = "" Then Exit Sub
        objToClear = mobjMergeXDS.DOM.selectNodes("//*[@" & strAttributName & "]")
        For Each objEchFind In objToClear
            objEchFind.removeAttribute(strAttributName)
        Next
    End Sub
    ''' <summary>
    ''' Uses the name as an XPath step under //, so every element with that name is removed wherever
    ''' it sits.
    ''' </summary>
    Private Sub ClearAssistantParameters(ByRef strParameterName As String)
        'Remove the given element from all nodes in MergeXDS

        Dim objToClearElm As IXMLDOMNodeList
        Dim objEchE As IXMLDOMNode

        If strParameterName = "" Then Exit Sub

        objToClearElm = mobjMergeXDS.DOM.selectNodes("//" & strParameterName)
        For Each objEchE In objToClearElm
            objEchE.parentNode.removeChild(objEchE)
        Next

    End Sub
    ''' <summary>
    ''' Returns the root of the x_common layer for the document's suffix. An empty suffix means the
    ''' main layer loaded at construction. Otherwise the shared app-specific layer is reloaded, so
    ''' its root is only valid until the next call and callers clone it. If that load fails, the
    ''' error is recorded and the main layer is returned.
    ''' </summary>
    Public Function GetAppTypeXCommnNd(ByRef objDocDefElm As IXMLDOMElement) As IXMLDOMElement
        ' Check whether is, or not the root area of this document the application specified layer
        ' We are reading new definition and only always or newly applicated layer is possible
        ' So any check against inconsistence is necessary to do

        Dim strAppType As String

        strAppType = mobjSpecFuns.GetXCmmonnSuffix(objDocDefElm)
        If strAppType = "" Then
            ' main layer
            Return mobjXCommonDat.DocumentElement
        End If
        If mobjXCommAppDat.SetAsNew("sh-x-common", "", "", 0, strAppType, False) Then
            Return mobjXCommAppDat.DocumentElement
        Else
            mobjError.AdoptContent(mobjXCommAppDat.RpError)
            Return mobjXCommonDat.DocumentElement
        End If

    End Function
    ''' <summary>
    ''' Registers an x_common layer as an AreaDef in the area templates and returns its name.
    ''' Example: "web:init base" gives "x_common-web"; "none" or "" gives "x_common". An existing
    ''' AreaDef with that name is reused unchanged. Otherwise the layer root's attributes become
    ''' child elements, and its area and element children are cloned into content.
    ''' </summary>
    Public Function SetAppTypeXCommnAsTemp(ByRef strAppType As String) As String
        ' Check whether is, or not the root area of this document the application specified layer
        ' We are reading new definition and only always or newly applicated layer is possible
        ' So any check against inconsistence is necessary to do

        Dim objXCmmTemp As IXMLDOMElement
        Dim objCmmnContent As IXMLDOMElement
        Dim objCmnTmplNd As IXMLDOMElement
        Dim objAttribs As IXMLDOMNodeList
        Dim objOneAtt As IXMLDOMNode
        Dim strInitFrom As String = ""
        Dim blnInitialized As Boolean

        ' strAppType is parameter and output for init specific temps; Init from for wrappers
        If InStr(1, Trim(strAppType), ":") > 0 Then strInitFrom = Trim(Split(Trim(strAppType), ":")(1))
        strAppType = Split(Trim(strAppType) & ":", ":")(0)
        If strAppType = "none" Then strAppType = ""
        If Left(LCase(strInitFrom), 5) = "init " Then blnInitialized = True

        SetAppTypeXCommnAsTemp = "x_common" _
            & IIf(strAppType = "", "", "-" & strAppType)

        ' Check old
        objXCmmTemp = mobjAreaTemps.DOM.selectSingleNode("/*/Area_Defs_Group/AreaDef[name='" _
            & SetAppTypeXCommnAsTemp & "']")
        If Not objXCmmTemp Is Nothing Then Exit Function

        If strAppType = "" Then
            objCmnTmplNd = mobjXCommonDat.DocumentElement
        Else
            strAppType = LCase(Split(Trim(strAppType) & ":", ":")(0))
            If mobjXCommAppDat.SetAsNew("sh-x-common", "", "", 0, strAppType, False) Then
                objCmnTmplNd = mobjXCommAppDat.DocumentElement
            Else
                objCmnTmplNd = mobjXCommonDat.DocumentElement
            End If
        End If

        objXCmmTemp = mobjAreaTemps.DOM.selectSingleNode("/*/Area_Defs_Group")
        If objXCmmTemp Is Nothing Then _
            objXCmmTemp = rpU.InsertElm(mobjAreaTemps.DOM.documentElement, "Area_Defs_Group", False, Nothing, "", False)
        objXCmmTemp = rpU.InsertElm(objXCmmTemp, "AreaDef", False, Nothing, "", False)
        ' Copy attribs and children without noname, and not temp elements
        objAttribs = objCmnTmplNd.selectNodes("@*")
        For Each objOneAtt In objAttribs
            rpU.InsertElm(objXCmmTemp, objOneAtt.nodeName, False, Nothing, "", False).text = objOneAtt.text
        Next

        rpU.SetChildNdText(objXCmmTemp, "name", SetAppTypeXCommnAsTemp)

        objCmmnContent = rpU.InsertElm(objXCmmTemp, "content", False, Nothing, "", False)
        For Each objOneAtt In objCmnTmplNd.selectNodes("*[name()='element' or name()='area']")
            objCmmnContent.appendChild(objOneAtt.cloneNode(True))
        Next
    End Function
    ''' <summary>
    ''' The counters start at 10000, so the first call to either returns 10001, and each call
    ''' advances only its own counter.
    ''' </summary>
    Public Function GetNewPseudoAreaNo() As Integer
        mlngPsdArNo += 1
        Return mlngPsdArNo
    End Function
    Public Function GetNewPseudoSubAreaNo() As Integer
        mlngPsdSbArNo += 1
        Return mlngPsdSbArNo
    End Function
    ''' <summary>
    ''' The main x_common layer is loaded once here, and its failure is kept in mobjError. The DRD
    ''' register is opened and then replaced with an empty drd-register document.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mobjSpecFuns = New CblvCmpSpecFuns
        mintNewSelectNumber = 10000
        mlngPsdArNo = 10000
        mlngPsdSbArNo = 10000
        If Not mobjXCommonDat.SetAsNew("sh-x-common", "", "", 0, "", False) Then _
            mobjError.AdoptContent(mobjXCommonDat.RpError)
        mobjDrdRegs.SetAsNew("devl-drd-register", "", "", 0, "", False)
        mobjDrdRegs.DOM.loadXML("<?xml version='1.0' encoding='utf-8'?><drd-register/>")
    End Sub
    ''' <summary>
    ''' rpCompleting is set before initialization, so it points at this instance from construction
    ''' on.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        rpCompleting = Me
        Class_Initialize_Renamed()
    End Sub

    ' --- promote variables to class scope to avoid passing as arguments in CompleteXDS. ---
    Private mobjMergeXDS As CdatXDS
    Private mobjDatCompleteXDS As CdatXDS
    Private mobjDatCompleteXDSLbo As CdatXDS
    Private mstrValidPropertieNames As String
    Private mobjElementTemps As CblvCmpElmTempDefs
    Private mobjAreaTemps As CblvCmpAreaTempDefs
    Private mobjDocuments As CblvCmpDocumentDefs
    ''' <summary>
    ''' The one error object for the whole pipeline. Steps copy failures into it with AdoptContent,
    ''' and StartDoing reads it at the end.
    ''' </summary>
    Private mobjError As New CError
    Private mobjSpecFuns As CblvCmpSpecFuns
    Private mblnSeparActCompMode As Boolean 'To limit completing only into action
    Private mintNewSelectNumber As Short
    ''' <summary>
    ''' Reset from sh-wtb in CompleteXDS, extended by InsertOwnColTemps, and saved in
    ''' EndOfCompletation.
    ''' </summary>
    Private mobjElemXSLTDat As New CdatXML ' Datalayer to temps-custom-elems
    ''' <summary>
    ''' Reloaded on each app-specific request, so its content belongs to the most recent
    ''' GetAppTypeXCommnNd or SetAppTypeXCommnAsTemp call.
    ''' </summary>
    Private mobjXCommAppDat As New CdatXML ' Data layer to temps-custom-units, specific appl.
    Private mobjXCommonDat As New CdatXML ' Data layer to temps-custom-units
    Private mobjOwnColTDat As New CdatXML ' Data layer to temps-custom-cols
    Private mobjInputTDat As New CdatXML ' Data layer to temps-custom-inputs
    Private mobjMappsTDat As New CdatXML ' Data layer to temps-custom-mapps
    Private mobjPrintTDat As New CdatXML ' Data layer to temps-custom-sgm-prints
    Private mobjDrdRegs As New CdatXML ' Data layer to devl-drd-register

    ' --- pseudo area and subarea -> pseudo area
    Private mlngPsdSbArNo As Integer
    ' --- global string of sections - such as "|7100_|7110_|7200_|8000_|8100_|8101_|8200_|8300_|8400_|"
    Private mstrSections As String
    ' --- global number of pseudo area for application only nodes
    Private mlngPsdArNo As Integer
    ''' <summary>
    ''' Exposed only through MaxTempXId.
    ''' </summary>
    Private mlngTempXId As Integer
    Private mstrDeepChangeProps As String
    ''' <summary>
    ''' While true, precompletion failures are stamped as stop reasons and the passes continue.
    ''' HasUserInteruptedCmp clears it.
    ''' </summary>
    Private mblnErrCumulation As Boolean
    ''' <summary>
    ''' Set when any stop reason is stamped. With cumulation on, it makes MakeXdsToUpdateOnly save
    ''' the marked clone and fail with 903.
    ''' </summary>
    Private mblnAnyHidenError As Boolean
    ''' <summary>
    ''' Last precompletion message and the path of its segment. CompleteXDS puts them into error
    ''' 11902 and then clears them.
    ''' </summary>
    Private mstrPrecompError As String
    Private mstrPrecErrorRef As String

    ''' <summary>
    ''' Acts only under cumulation and when a message exists. It stamps that message on the element
    ''' as a stop reason and flags mblnAnyHidenError. Callers still return False, but the loops go
    ''' on because of cumulation.
    ''' </summary>
    Private Function CheckForStopReason(ByRef objContentElm As IXMLDOMElement, Optional ByRef strErrorDescription As String = "") As Boolean

        CheckForStopReason = False

        If Not mblnErrCumulation Then Exit Function

        If strErrorDescription = "" Then strErrorDescription = mstrPrecompError
        If strErrorDescription = "" Then Exit Function

        rXdU.SetStopReason(objContentElm, strErrorDescription, False, False, True)
        CheckForStopReason = True
        mblnAnyHidenError = True

    End Function
    ''' <summary>
    ''' Records CreationMaxXDSID as the-biggest-id on the root before saving "to-update". This is
    ''' the save that MakeXdsToUpdateOnly reloads in an update-only run.
    ''' </summary>
    Private Function SavePreCompletedXDS() As Boolean
        ' just save untill the doc into save file. Names of mobjDatCompleteXDS reflects name of completed TEMP XDS file
        ' result into the to save XDS without "save"

        frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 5, 11, 1, False, "", False))

        mobjMergeXDS.DOM.documentElement.setAttribute("the-biggest-id", CStr(rpSettings.ConfigVer.CreationMaxXDSID))
        mobjMergeXDS.Save("to-update")

        If mobjMergeXDS.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjMergeXDS.RpError)
            Return False
        Else
            SavePreCompletedXDS = True
            frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 5, 11, 2, False, "", False))
        End If

    End Function
    ''' <summary>
    ''' Saves the same way under "complete", after EndOfCompletation has removed the helper markup.
    ''' </summary>
    Private Function SaveCompletedXDS() As Boolean
        ' Save XDS file according to name from /XDS/@name
        ' result into the save file

        mobjMergeXDS.DOM.documentElement.setAttribute("the-biggest-id", CStr(rpSettings.ConfigVer.CreationMaxXDSID))
        mobjMergeXDS.Save("complete")

        If mobjMergeXDS.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjMergeXDS.RpError)
            Return False
        End If

        Return True

    End Function

    'Special> Private methods for class only
    Private Function HasUserInteruptedCmp() As Boolean

        ' On a stop request it records the bdGenerateError007 error and clears cumulation, so
        ' CheckForStopReason stamps nothing more.
        Application.DoEvents()
        If rpFrmLdr.WizardStopEvent Then
            HasUserInteruptedCmp = True
            mobjError.AdoptContent(bdGenerateError007())
            mblnErrCumulation = False
        Else
            HasUserInteruptedCmp = False
        End If

    End Function

End Class
