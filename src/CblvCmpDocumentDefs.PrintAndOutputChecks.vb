' Validates and normalizes parts of a document definition inside the merged XDS DOM
' (mobjDatMergeXDS), which SaveCompletedXDS later writes out. CheckPrintTempsStruct makes sure a
' print-temps list with at least one print-temp exists and hands each entry to
' CheckPrintTempStruct. That function fills in and writes back type, name and label, and checks
' template files, map purposes, params and hiding flags. CheckFormOutputProcess rewrites and
' compiles the test of each form-output-process node, and PrepareViewExpress builds the view
' filter. Failures fill the shared mobjError, often copied from mobjSpecFuns.RpError, and the
' function returns False. SetRolesToCreateFiles clears the creation flags of every role in a
' separate roles store.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Imports System.Xml
Imports System.IO

Partial Class CblvCmpDocumentDefs
	
	
	Private Function CheckPrintTempsStruct(ByRef strDocName As String) As Boolean
		Dim objDocDef As MSXML2.IXMLDOMElement
		Dim objPrTms As MSXML2.IXMLDOMElement
		Dim objPrTmpElm As MSXML2.IXMLDOMElement
		Dim i As Integer
		CheckPrintTempsStruct = False
		
		' The definition is located by its name child; when no definition matches, the function
		' returns False without filling mobjError.
		objDocDef = mobjDatMergeXDS.DOM.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strDocName & "']")
		If objDocDef Is Nothing Then Exit Function
		
		objPrTms = objDocDef.selectSingleNode("print-temps")
		If objPrTms Is Nothing Then
			' print-temps element exists and has a default value # 16.12.2005
			SetParameterValue(strDocName, "print-temps", "")
			objPrTms = objDocDef.selectSingleNode("print-temps")
		End If
		Dim objPrTmps As MSXML2.IXMLDOMNodeList = objPrTms.selectNodes("print-temp")
		
		If objPrTmps.length = 0 Then
            ' An empty print-temp is added, so even a definition with no templates goes through
            ' CheckPrintTempStruct and gets a default generated template.
            rpU.InsertElm(objPrTms, "print-temp", False, Nothing, "", False)
            objPrTmps = objPrTms.selectNodes("print-temp")
		End If
		
		' Templates are checked in document order and the loop stops at the first failure. Each
		' checked template has its attributes written back, so the preceding-sibling checks in
		' CheckPrintTempStruct see normalized values.
		For Each objPrTmpElm In objPrTmps
			If Not CheckPrintTempStruct(objPrTmpElm, strDocName) Then Exit Function
		Next objPrTmpElm
		
		CheckPrintTempsStruct = True
	End Function
	
	Private Function CheckPrintTempStruct(ByRef objPrTmpElm As MSXML2.IXMLDOMElement, ByRef strDocName As String) As Boolean
		Dim objDOMtest As New MSXML2.DOMDocument60
		Dim objPrParams As MSXML2.IXMLDOMNodeList
		Dim objPrParam As MSXML2.IXMLDOMElement
		Dim strHiding As String = ""
		Dim blnFile As Boolean = False
		Dim blnMap As Boolean = False
		Dim strError As String
		Dim strSplHd() As String
		Dim strName As String = ""
		Dim strPurpose As String = ""
		Dim strTempType As String
		Dim strFileName As String = ""
		Dim strLabel As String
		Dim strCode As String
		Dim strValue As String
		Dim lngI As Long = 0
		CheckPrintTempStruct = False
		If objPrTmpElm Is Nothing Then Exit Function
		strName = Trim(rpU.GetAttribute(objPrTmpElm, "name"))
		strLabel = Trim(rpU.GetAttribute(objPrTmpElm, "label"))
		If strName = "" Then mobjSpecFuns.PrepareName(objPrTmpElm, True, False, False, 3)
		
		'temp-type is not mandatory - default value is "generated" # 30.11.2005
		If InStr(1, strLabel, "~", CompareMethod.Text) > 0 Then
			strError = rpLang("CblvCmpDocumentDefs", 11, 6, 1, False, "", False) & " (" & strLabel & ")"
			GoTo BasicError
		End If
		strTempType = LCase(Trim(rpU.GetAttribute(objPrTmpElm, "temp-type")))
		Select Case strTempType
			Case "", "generated"
				strTempType = "generated"
				' An earlier template with an empty temp-type already has temp-type="generated"
				' written back by this function, so this check catches a second generated template
				' even when neither one declared its type.
				If objPrTmpElm.selectSingleNode("preceding-sibling::print-temp[@temp-type='generated']") IsNot Nothing Then
					strError = rpLang("CblvCmpDocumentDefs", 8, 1, 1, False, "", False)
					GoTo BasicError
				End If
			Case "file" : blnFile = True
			Case "map" : blnFile = True : blnMap = True
			Case Else
				strError = rpLang("CblvCmpDocumentDefs", 11, 2, 1, False, "", False) & strTempType
				GoTo BasicError
		End Select
		' An unnamed template takes its normalized type as its name. For example, an unnamed map
		' template becomes "map", so a second unnamed map template fails the duplicate check
		' below.
		If strName = "" And strTempType <> "" Then strName = strTempType
		If strName = "" Then
			strError = rpLang("CblvCmpDocumentDefs", 11, 1, 1, False, "", False) & IIf(strLabel <> "", " (" & strLabel & ")", "")
			GoTo BasicError
		End If
		If Not objPrTmpElm.selectSingleNode("preceding-sibling::print-temp[@name='" & strName & "']") Is Nothing Then
			strError = rpLang("CblvCmpDocumentDefs", 9, 1, 1, False, "", False)
			GoTo BasicError
		End If
		If strLabel = "" Then
			If strTempType = "generated" Then
				strLabel = rpLang("CblvCmpDocumentDefs", 11, 7, 1, False, "", False)
			Else
				' Non-generated templates get a localized prefix plus their name with underscores
				' turned into spaces, e.g. "sales_report" gives "... sales report".
				strLabel = rpLang("CblvCmpDocumentDefs", 11, 7, 2, False, "", False) & Replace(strName, "_", " ")
			End If
		End If
		If blnFile Then
			strFileName = Trim(rpU.GetAttribute(objPrTmpElm, "file-name"))
			If strFileName = "" Then
				strError = rpLang("CblvCmpDocumentDefs", 11, 3, 1, False, "", False)
				GoTo BasicError
			End If
			' The file is looked for first in a subfolder named after the document under the
			' user-templates folder, then directly in that folder. The error message carries the
			' parse reason of the second load.
			If Not objDOMtest.load(rpSettings.ConfigVer.FoldersAppSyst & "\" & rpSettings.System_Renamed.SfUserTemps & "\" & strDocName & "\" & strFileName) Then
				If Not objDOMtest.load(rpSettings.ConfigVer.FoldersAppSyst & "\" & rpSettings.System_Renamed.SfUserTemps & "\" & strFileName) Then
					strError = rpLang("CblvCmpDocumentDefs", 11, 5, 1, False, "", False) & strFileName & rpLang("CblvCmpDocumentDefs", 11, 5, 2, False, "", False) & vbNewLine & rpLang("CblvCmpDocumentDefs", 11, 5, 3, False, "", False) & objDOMtest.parseError.reason
					GoTo BasicError
				End If
			End If
		End If
		If blnMap Then
			strPurpose = Trim(rpU.GetAttribute(objPrTmpElm, "purpose"))
			If strPurpose = "" Then
				strError = rpLang("CblvCmpDocumentDefs", 11, 4, 1, False, "", False)
				GoTo BasicError
			End If
			' A map template's purpose must match a mapp-to-app element of the enclosing
			' DocumentDef.
			If objPrTmpElm.selectSingleNode("ancestor::DocumentDef/mapp-to-app[@purpose='" & strPurpose & "']") Is Nothing Then
				strError = rpLang("CblvCmpDocumentDefs", 11, 14, 1, False, "", False) & strPurpose
				GoTo BasicError
			End If
		End If
		objPrTmpElm.setAttribute("temp-type", strTempType)
		objPrTmpElm.setAttribute("label", strLabel)
		objPrTmpElm.setAttribute("name", strName)
		If blnMap Then objPrTmpElm.setAttribute("purpose", strPurpose)
		' The validated file-name value is stored under the attribute "file", and file-name is
		' left as it was.
		If blnFile Then objPrTmpElm.setAttribute("file", strFileName)
		objPrParams = objPrTmpElm.selectNodes("param")
		
		For Each objPrParam In objPrParams
			If Not rpU.IsItValidQName(rpU.GetAttribute(objPrParam, "name"), False, False, False) Then
				' The reported parameter number is 1-based, counted from the preceding param
				' siblings.
				strError = rpLang("CblvCmpSpecFuns", 12, 15, 1, False, "", False) & " " & objPrParam.selectNodes("preceding-sibling::param").length + 1
				GoTo BasicError
			End If
			If rpU.GetAttribute(objPrParam, "select") <> "" Then
				strError = rpLang("CblvCmpSpecFuns", 12, 17, 1, False, "", False)
				GoTo BasicError
			End If
			' A missing value attribute is created empty, so later readers always find one.
			If objPrParam.getAttributeNode("value") Is Nothing Then objPrParam.setAttribute("value", "")
		Next objPrParam
		
		' hidings
		If strTempType = "generated" Then
			strHiding = rpU.GetAttribute(objPrTmpElm, "xcommons-hiding")
            If strHiding <> "" Then
                ' xcommons-hiding has the form "code:flag;code:flag". Each code is lowercased and
                ' must be one of the listed fields, and each flag is rewritten through
                ' ConvStrToBln as literal true or false.
                strSplHd = Split(strHiding, ";")
                strCode = ""
                With objPrTmpElm
                    For lngI = 0 To UBound(strSplHd)
                        ' Only a blank last segment, produced by a trailing ";", is dropped. The
                        ' Join below then ends in ";", which is cut off, e.g. "Label:x;" becomes
                        ' "label:true" or "label:false".
                        If lngI = UBound(strSplHd) And Trim(strSplHd(lngI)) = "" Then
                            strSplHd(lngI) = ""
                            Exit For
                        End If
                        strCode = Trim(LCase(rpU.SubstrBefore(strSplHd(lngI), ":")))
                        Select Case strCode
                            Case "dkey", "label", "author", "initiator", "createdate", "createtime", "changedate", "changetime", "folder", "to_process_nd", "archival", "deleted"
                                strSplHd(lngI) = strCode & ":" & IIf(rpU.ConvStrToBln(rpU.SubstrAfter(strSplHd(lngI), ":")), "true", "false")
                            Case Else
                                strError = rpLang("CblvCmpDocumentDefs", 11, 7, 3, False, "", False) & " - name: »" & strCode & "«."
                                GoTo BasicError
                        End Select
                    Next
                    strHiding = Join(strSplHd, ";")
                    If Right(strHiding, 1) = ";" Then strHiding = Mid(strHiding, 1, Len(strHiding) - 1)
                    .setAttribute("xcommons-hiding", strHiding)
                End With
            End If
        End If
		CheckPrintTempStruct = True
		Exit Function
		
BasicError: 
		With mobjError
			.ClassName = "CblvCmpDocumentDefs"
			.Description = rpLang("CblvCmpDocumentDefs", 11, 10, 1, False, "", False) & strDocName & "'. " & strError
			.Number = 140
			' The error is reported under the outer procedure name and points at the whole
			' document definition, not at the single template.
			.ProcedureName = "CheckPrintTempsStruct"
			.Reference = rXdU.XdsFinalDocRef & "[name='" & strDocName & "']"
		End With
		CheckPrintTempStruct = False
	End Function
	
	Private Function CheckFormOutputProcess(ByRef objDocDefElm As MSXML2.IXMLDOMElement) As Boolean
		Dim strName As String = ""
		Dim objContentElm As MSXML2.IXMLDOMElement
		Dim objFOProc As MSXML2.IXMLDOMElement
		Dim objFPnodeElm As MSXML2.IXMLDOMElement
		Dim blnFalseEx As Boolean = False
		Dim blnTransfered As Boolean = False
		Dim blnToRemove As Boolean = False
		Dim strError As String
		Dim strTest As String
		Dim strAddr As String
		Dim strSplEx() As String
		Dim strExpressCopy() As String
		Dim lngI As Long
		CheckFormOutputProcess = False
		If objDocDefElm Is Nothing Then Exit Function
		strName = rpU.GetChildNdText(objDocDefElm, "name")
		objContentElm = objDocDefElm.selectSingleNode("content")
		objFOProc = objDocDefElm.selectSingleNode("form-output-process")
		' A definition without a content element or without a form-output-process counts as valid
		' and nothing is changed.
		If objFOProc Is Nothing Or objContentElm Is Nothing Then
			CheckFormOutputProcess = True
			Exit Function
		End If
		
		With objFOProc
			For Each objFPnodeElm In objFOProc.selectNodes("node")
				
				' Each node's value must lie between 1 and 999999 inclusive. Zero, negative or
				' larger values stop the whole check.
				If rpU.ConvAttrToLngLng(objFPnodeElm, "value") <= 0 Or rpU.ConvAttrToLngLng(objFPnodeElm, "value") > 999999 Then
					strError = rpLang("CblvCmpDocumentDefs", 12, 3, 1, False, "", False)
					GoTo BasicError
				End If
				
				blnToRemove = False
				blnTransfered = objFPnodeElm.getAttributeNode("xtransfered") IsNot Nothing
				' Expressions are rewritten only for nodes whose xtransfered attribute is present
				' and not "true". Nodes without the attribute skip straight to the
				' on-insert/on-update checks.
				If blnTransfered Then blnTransfered = objFPnodeElm.getAttribute("xtransfered") <> "true"
				
				strTest = rpU.GetAttribute(objFPnodeElm, "test")
				If blnTransfered Then
					If strTest <> "" Then
						If Not rpU.StartsWith(strTest, "~") Then
							' A test not already in "~" form is first encoded by
							' RecognizeExpression. A failure there ends the function with False
							' and the adopted error.
							strTest = mobjSpecFuns.RecognizeExpression(strTest, "test", False, False, False)
							If mobjSpecFuns.RpError.Number <> 0 Then
								mobjError.AdoptContent(mobjSpecFuns.RpError)
								mobjError.Reference = rXdU.GetSegmentWayInXDS(objFPnodeElm)
								GoTo EndOfTheCheckFormOutputProcess
							End If
						End If
						strExpressCopy = Split(strTest, "~")
						For lngI = 1 To UBound(strExpressCopy)
							' After splitting on "~", a segment starting with "a" carries an
							' address after its first two characters, and a segment starting with
							' "r" is rejected. Resetting strAddr for other segments stops an
							' address from the previous segment being converted again.
							Select Case Left(strExpressCopy(lngI), 1)
								Case "a" : strAddr = Mid(strExpressCopy(lngI), 3)
								Case "r"
									strError = rpLang("CblvCmpDocumentDefs", 12, 2, 1, False, "", False) & Mid(strExpressCopy(lngI), 3)
									GoTo BasicError
								Case Else : strAddr = ""
							End Select
							If strAddr <> "" Then
								strAddr = ConvertDbRefForTheSubstElm(objFPnodeElm, strAddr)
								' An address that converts to empty, with no error recorded, marks
								' the node xto-remove="true" and skips all remaining checks for
								' it.
								If strAddr = "" Then
									If mobjError.Number > 0 Then GoTo EndOfTheCheckFormOutputProcess
									objFPnodeElm.setAttribute("xto-remove", "true")
									blnToRemove = True
									blnFalseEx = True
									Exit For
								End If
								' The two-character prefix is kept and only the address part is
								' replaced by the converted reference.
								strExpressCopy(lngI) = Left(strExpressCopy(lngI), 2) & strAddr
							End If
						Next lngI
						If Not blnToRemove Then objFPnodeElm.setAttribute("test", rpU.TranslateExpress(Join(strExpressCopy, "~"), True, True))
						strTest = rpU.GetAttribute(objFPnodeElm, "test")
					End If
				End If
				
				If blnToRemove Then GoTo EndOfTheLoop
				If rpU.ConvAttrToBln(objFPnodeElm, "on-insert") = False And rpU.ConvAttrToBln(objFPnodeElm, "on-update") = False Then
					strError = rpLang("CblvCmpDocumentDefs", 12, 4, 1, False, "", False)
					GoTo BasicError
				End If
				' release-level is normalized before release-section is built, because
				' CreateStrSection reads the updated release-level attribute.
				objFPnodeElm.setAttribute("release-level", mobjSpecFuns.CreateStrSecrecyLev("", rpU.GetAttribute(objFPnodeElm, "release-level"), "", "", "", ""))
				objFPnodeElm.setAttribute("release-section", mobjSpecFuns.CreateStrSection("", rpU.GetAttribute(objFPnodeElm, "release-section"), "", rpU.GetAttribute(objFPnodeElm, "release-level"), "", "", "", False, "", "", "", ""))
				' The test is compiled as a boolean expression against the content element. Both
				' the compiled form and its JavaScript translation are stored on the node.
				strTest = mobjSpecFuns.PrepareExpression(strTest, False, True, objContentElm, "test", "", "", strName, "action", False, "", False, "boolean", False, False, False, False, False, False, "", False)
				If mobjSpecFuns.RpError.Number <> 0 Then
					mobjError.AdoptContent(mobjSpecFuns.RpError)
					If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(objFPnodeElm)
					' The reference is narrowed to the failing node with a label predicate when
					' the node has a label.
					If mobjError.Reference <> "" And objFPnodeElm.getAttributeNode("label") IsNot Nothing Then mobjError.Reference = mobjError.Reference & "[@label='" & objFPnodeElm.getAttribute("label") + "']"
					CheckFormOutputProcess = False
					Exit Function
				End If
				objFPnodeElm.setAttribute("test", strTest)
				objFPnodeElm.setAttribute("test_js", rpU.TranslateExprToJS(strTest, "check", ""))
EndOfTheLoop: 
			Next objFPnodeElm
			CheckFormOutputProcess = True
			Exit Function
BasicError: 
			With mobjError
				.ClassName = "CblvCmpDocumentDefs"
				.Description = rpLang("CblvCmpDocumentDefs", 12, 1, 1, False, "", False) & strName & ". " & strError
				.Number = 400
				.ProcedureName = "CheckFormOutputProcess"
				.Reference = rXdU.XdsFinalDocRef & "[name='" & strName & "']"
			End With
			CheckFormOutputProcess = False
' Jumps here leave the function returning False with mobjError already filled from mobjSpecFuns or
' ConvertDbRefForTheSubstElm.
EndOfTheCheckFormOutputProcess: 
		End With
	End Function
	
	
	Private Function PrepareViewExpress(ByRef objDocumentDef As MSXML2.IXMLDOMElement, ByRef strNameOfDocument As String) As Boolean
		Dim strView As String
		' view type of document Filter      @view
		
		If Not mblnViewDoc Then PrepareViewExpress = True : Exit Function
		With objDocumentDef
			' The filter keeps records whose /x_common/view_type equals this definition's name,
			' checked against ./content/area as an admin-filter.
			strView = "/x_common/view_type='" + .selectSingleNode("name").text + "'"
			strView = mobjSpecFuns.PrepareExpression(strView, True, True, .selectSingleNode("./content/area"),
                                                     "admin-filter",
                                                     strNameOfDocument, "", strNameOfDocument, "document", False, "", False, "boolean",
                                                     False, False, False, False, False, False, "", False)
			If mobjSpecFuns.RpError.Number Then
				' An EmptyRequiredResult error records nothing, yet the function still returns
				' False and no view attribute is set.
				If mobjSpecFuns.RpError.Number <> eErrors.EmptyRequiredResult Then
					mobjError.AdoptContent(mobjSpecFuns.RpError)
					mobjError.Description = mobjError.Description & vbNewLine & rpLang("CblvCmpDocumentDefs", 11, 11, 1, False, "", False) & rpLang("CblvCmpDocumentDefs", 11, 11, 2, False, "", False) & .selectSingleNode("./label").text & "'."
					If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(objDocumentDef)
				End If
			Else
				.setAttribute("view", strView)
				PrepareViewExpress = True
			End If
		End With
	End Function
	
	Public Sub SetRolesToCreateFiles()
		Dim objDOM As New CdatXML
		Dim objPgBttns As MSXML2.IXMLDOMNodeList
		Dim intI As Short
		
		With objDOM
            ' If the roles store cannot be loaded, the sub quietly does nothing.
            If Not .Load("syst-exist-roles", "", "", 0, "", False, False) Then Exit Sub '  13  object error
			
			' Every role's xds-created and pages-created flags are set to "false" and the store is
			' saved, so creation is marked as pending again for all roles.
			objPgBttns = .SelectNodes("/Roles/role/@xds-created")
			For intI = 0 To objPgBttns.length - 1
				objPgBttns(intI).text = "false"
			Next intI
			
			objPgBttns = .SelectNodes("/Roles/role/@pages-created")
			For intI = 0 To objPgBttns.length - 1
				objPgBttns(intI).text = "false"
			Next intI
			
			.Save("", "", "", 0, "", False) ' 3 - Object error while saving XML object. Validation or saving error.
		End With
	End Sub
	
	
	Private Function SaveCompletedXDS() As Boolean
		' id counter added 10.11.2005
		mobjDatMergeXDS.DOM.documentElement.setAttribute("the-biggest-id", CStr(rpSettings.ConfigVer.CreationMaxXDSID))
		mobjDatMergeXDS.Save("complete")
		If mobjDatMergeXDS.RpError.Number Then mobjError.AdoptContent(mobjDatMergeXDS.RpError) : Exit Function
		SaveCompletedXDS = True
	End Function
	
	
	' ********************************************************************************
	' Description:  method called by various document functions
	'               for setting values of parameters
	' Parameters:   parameter name, parameter value
	'               whether function should not overwrite existing value of the parameter
	' ********************************************************************************
	Private Sub SetParameterValue(ByRef strDocument As String, strParameterName As String, strParameterValue As String, _
								  Optional ByVal blnDoNotReplaceExisting As Boolean = False)
		' The element changed is the one GetTempElm returns for the document name.
		' blnDoNotReplaceExisting is passed through, so by default an existing value is
		' overwritten.
		mobjSpecFuns.SetDefParameter(GetTempElm(strDocument), strParameterName, strParameterValue, blnDoNotReplaceExisting, False, Nothing)
	End Sub
	
End Class
