Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
''' <summary>
''' Runs one settings-update tool. It reads its options from task inputs, fetches IDs with a server
''' query, then saves, transforms and optionally uploads each ID's settings.
''' </summary>
Friend Class CblvToolSettsUpdate
	Implements _CblvToolCLASS
	'---
	'Primary Object which will do the processing of one tool
	'---
	
	'local variable to hold the error object
	Private mobjError As New CError
	
	''' <summary>
	''' These flags and the root type are refreshed on each UpdateSettings call from the task
	''' inputs.
	''' </summary>
	Private mblnBackMtch As Boolean
	''' <summary>
	''' The template is loaded once per run and reused for every ID.
	''' </summary>
	Private mobjTemp As New CdatTlsXML
	Private mblnToFile As Boolean
	Private mblnInOnly As Boolean
	Private mblnPack As Boolean
    Private mstrRoot As String

    Public Function OpenToolDriver() As Boolean Implements _CblvToolCLASS.OpenToolDriver
        'Not really used here.
        Return True
    End Function

    Public Function OpenTaskDriver() As Boolean Implements _CblvToolCLASS.OpenTaskDriver
        'Not really used here.
        Return True
    End Function

    Public Sub ReadyToolDriver() Implements _CblvToolCLASS.ReadyToolDriver
    End Sub

    Public Sub ReadyTaskDriver() Implements _CblvToolCLASS.ReadyTaskDriver
    End Sub


    Public Function RunToolMainDriver() As Boolean Implements _CblvToolCLASS.RunToolMainDriver
        '******************************************************************************************
        'Given the appropriate number of settings records for replication/sync variable settings,
        'adjust those settings and turn them on.
        '******************************************************************************************
        Return UpdateSettings
    End Function

    ''' <summary>
    ''' Acts only on the command "update-settings". Every other input returns True untouched. The ID
    ''' values come from the task inputs, not from strInputValue.
    ''' </summary>
    Public Function InputDriver(ByRef strInputType As String, ByRef strInputName As String, ByRef strEventName As String, Optional ByRef strInputValue As String = "") As Boolean Implements _CblvToolCLASS.InputDriver
        '******************************************************************************************
        'Mirrors a single interface with Form2
        '******************************************************************************************


        If strInputType = "command" And strInputName = "update-settings" Then
            'strInputValue = the settings ID
            If Not UpdateSettings() Then
                ' Shows the recorded error, and the function then returns False.
                ftTransfer.fTools.ShowPossibleError(mobjError)
                Exit Function
            End If
        End If

        Return True
    End Function


    Public Function CloseToolDriver() As Boolean Implements _CblvToolCLASS.CloseToolDriver
        'Not really used here.
        Return True
    End Function

    Public Function CloseTaskDriver() As Boolean Implements _CblvToolCLASS.CloseTaskDriver
        'Not really used here.
        Return True
    End Function

    Public Function AddTaskDriver(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.AddTaskDriver
        'Not really used here.
        Return True
    End Function

    Public Function DuplicateTaskRequest(ByRef strName As String, ByRef strLabel As String) As Boolean Implements _CblvToolCLASS.DuplicateTaskRequest
        'Not really used here.
        Return True
    End Function

    Public Function RemoveTaskDriver() As Boolean Implements _CblvToolCLASS.RemoveTaskDriver
        'Not really used here.
        Return True
    End Function

    Private ReadOnly Property _CblvToolCLASS_Error_Renamed() As CError Implements _CblvToolCLASS.Error_Renamed
        Get
            _CblvToolCLASS_Error_Renamed = mobjError
        End Get
    End Property
    Public ReadOnly Property Settings() As CdatTlsXML Implements _CblvToolCLASS.Settings
        '****************************************************************************
        'Not called and has no meaning here.
        '****************************************************************************
        Get
            Return Nothing
        End Get
    End Property
    Private ReadOnly Property Uts() As CToolUtilities
        Get
            Return ftTransfer.fTools.Utils()
        End Get
    End Property
    ReadOnly Property Error_Renamed() As CError
        '***************************************************************************
        'Absurd to call here
        '***************************************************************************
        Get
            Return mobjError
        End Get
    End Property
    Function GetToolSetting(ByRef strType As String, ByRef strName As String) As String Implements _CblvToolCLASS.GetToolSetting
        '*****************************************************************************************
        'Absurd to call here
        '*****************************************************************************************
        Return ""

    End Function
    Function UpdateSettings() As Boolean
        '***********************************************************************
        'Given the appropriate number of settings records for replication/sync variable settings,
        'adjust those settings and turn them on.
        '***********************************************************************
        Dim allMySettings As MSXML2.IXMLDOMNodeList
        Dim eachMySetting As IXMLDOMElement
        Dim strId As String
        Dim strTempName As String
        Dim strSelect As String
        '***********************************************************************

        strTempName = Trim(InpValue("temp-name"))

        'REM: Store as a member variable:
        mstrRoot = Trim(InpValue("root-type"))
        strSelect = Trim(InpValue("select"))

        ' Option Compare Text makes these "true" comparisons case-insensitive, so "True" also
        ' switches a flag on.
        mblnBackMtch = (InpValue("backup-found") = "true")
        mblnToFile = CBool(IIf(InpValue("to-file-only") = "true", True, False))
        mblnInOnly = CBool(IIf(InpValue("only-input") = "true", True, False))
        ' Pack is true only when pack-file and to-file-only are both "true".
        mblnPack = CBool(IIf(InpValue("pack-file") = "true", IIf(mblnToFile, True, False), False))
        ' Template name is required unless to-file-only or only-input is set; select and root-type
        ' are always required. Exit Function here returns False.
        If (strTempName = "" And Not mblnToFile And Not mblnInOnly) Or strSelect = "" Or mstrRoot = "" Then
            alert(ftLang("CblvToolSettsUpdate", 1, 1, 1, False)) 'ERROR. messages.xml #1455
            Exit Function
        End If
        ' only-input is accepted only together with to-file-only, because it produces files and
        ' nothing else.
        If Not mblnToFile And mblnInOnly Then
            alert(ftLang("CblvToolSettsUpdate", 1, 2, 1, False)) 'ERROR. messages.xml #1456
            Exit Function
        End If

        'Get a copy of the template which we will use as a source for making the settings objects:
        If Not mblnInOnly Then
            If Not mobjTemp.Load("tool-temp", "", "", 0, strTempName, False) Then
                mobjError.AdoptContent(mobjTemp.Error_Renamed)
                Exit Function
            End If
        End If

        'Insert some values:
        SetTempParam("rootType", "'" & mstrRoot & "'")

        'Go connecting to the server to find all the "sub-ids" of the main-ids being selected:
        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolSettsUpdate", 1, 3, 1, False), False) 'Connecting to server. messages.xml #1457
        ' Task settings are saved before logging in; a failure at either step returns False with
        ' no message here.
        If Not ftTransfer.fTools.data.Settings.ActualToolTaskSave() Then Exit Function
        If Not ftTransfer.fTools.ServerLogin() Then Exit Function

        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolSettsUpdate", 1, 4, 1, False), False) 'Getting settings. messages.xml #1458
        allMySettings = ftTransfer.fTools.Client.GetFxnSqlQryResultNdLst(strSelect, "id-list", True, False)
        ' The server call does not signal failure by its return value, so the client's error
        ' string is checked afterwards.
        If HasTheClientError(ftLang("CblvToolSettsUpdate", 1, 5, 1, False)) Then Exit Function 'Error getting the IDs to operate on. messages.xml #1459

        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolSettsUpdate", 1, 6, 1, False) & allMySettings.length, False) 'IDs found messages.xml #1460
        ' Stops at the first ID that fails; files saved and uploads sent for earlier IDs stay in
        ' place. An empty list skips the loop and returns True.
        For Each eachMySetting In allMySettings
            strId = RpTransfer.rpU.GetAttribute(eachMySetting, "id")
            If Not UpdateOneId(strId) Then
                Exit Function
            End If
        Next eachMySetting

        ftTransfer.fTools.AddFormInfo(ftLang("CblvToolSettsUpdate", 1, 7, 1, False), False) 'Done. messages.xml #1461

        Return True
    End Function
	
	Private Function UpdateOneId(ByRef strId As String) As Boolean
		'*******************************************************************************************
		'Go replace, upload, and/or launch jobs for all the sub-settings of the ID, excluding Id itself
		'*******************************************************************************************
		Dim strUserNo As String
		Dim resultSetVariablesForm As IXMLDOMElement
		Dim uploadSaver As New CdatTlsXML
		'*******************************************************************************************

		ftTransfer.fTools.AddFormInfo(ftLang("CblvToolSettsUpdate", 1, 8, 1, False) & strId, False) 'Pulling setting. messages.xml #1462
		
		' An empty ID returns False, which ends the whole run in UpdateSettings.
		If strId = "" Then Exit Function
		
		If InpValue("user-id") = "true" Then
			strUserNo = ftTransfer.fTools.Client.UserNo
		Else
			strUserNo = ""
		End If
		' The shared template is re-parameterised for every ID before its transform. Values are
		' wrapped in single quotes so the select attribute reads as an XPath string literal.
		SetTempParam("userId", "'" & strUserNo & "'")
		SetTempParam("tableId", "'" & strId & "'")
		' For example, root "user", ID "42" and user number "7" give "s_user_t-42_u-7.xml". With
		' no user number it ends in "_u-.xml".
		uploadSaver.SetAsNew("task-spec-file", "", "", 0, "s_" & mstrRoot & "_t-" & strId & "_u-" & strUserNo & ".xml", False)
		' The third argument is False only when the root type is "user".
		resultSetVariablesForm = ftTransfer.fTools.Client.GetSetting_Renamed(mstrRoot & "-table", strId, (mstrRoot <> "user"), strUserNo, True, uploadSaver.DOM, True)
		If HasTheClientError(ftLang("CblvToolSettsUpdate", 1, 9, 1, False) & strId) Then Exit Function 'Error getting settings before upload. messages.xml #1463

		'uploadSaver now contains the template MINUS the current settings and MINUS any altered settings
		If Not uploadSaver.Save("task-spec-file", "", "", 0, strId & "-input.xml", False, False) Then
			mobjError.AdoptContent(uploadSaver.Error_Renamed)
			Exit Function
		End If

		'resultSetVariablesForm now contains the template PLUS the new variable settings which were selected to be sent:
		If Not mblnInOnly Then
			'Try ignoring weird characters all the time to avoid the Form_Load junk that won't fix:
			On Error GoTo ErrorCode
			' A fresh object keeps the transform output apart from the input document that was
			' just saved.
			uploadSaver = New CdatTlsXML
			' A transform failure jumps to ErrorCode, which records the error with the ID, and the
			' function returns False.
			resultSetVariablesForm.transformNodeToObject(mobjTemp.DOM, uploadSaver.DOM)
			On Error GoTo 0
			If Not uploadSaver.Save("task-spec-file", "", "", 0, strId & "-output.xml", False, False) Then
				mobjError.AdoptContent(uploadSaver.Error_Renamed)
				Exit Function
			End If
			
			'Send up the new settings
			If Not mblnToFile Then
				' Upload happens only when not to-file-only. Only the client's error string is
				' checked, not the returned element.
				resultSetVariablesForm = ftTransfer.fTools.Client.GetXMLFromServer(uploadSaver.DocumentElement, "", True, False, False, Nothing, False, "")
				If HasTheClientError(ftLang("CblvToolSettsUpdate", 2, 1, 1, False) & strId) Then 'Error uploading. messages.xml #1464
					Exit Function
				End If
			End If
			
		End If
		Return True
		
' Reached only from the transform. The return value stays False.
ErrorCode:
		MakeError(ftLang("CblvToolSettsUpdate", 2, 2, 1, False) & strId & vbNewLine & Err.Description)
		
	End Function
	
	Private Sub SetTempParam(ByRef strVarName As String, ByRef strVarValue As String)
		Dim varSet As IXMLDOMElement
		
		' Matches only direct children of the template's root element that are named variable or
		' param and whose name attribute equals strVarName.
		varSet = CType(mobjTemp.SelectSingleNode("/*/*[(local-name()='variable' or local-name()='param') and @name='" & strVarName & "']"), MSXML2.IXMLDOMElement)
		RpTransfer.rpU.SetAttribute(varSet, "select", strVarValue, "")
		
	End Sub
	
	Private Function HasTheClientError(Optional ByRef strDescr As String = "") As Boolean
		' An empty client error string means success and returns False. Any text is recorded with
		' number 1000.
		If ftTransfer.fTools.Client.sError = "" Then Exit Function
		
		With mobjError
			.ClassName = "CblvToolRecounter"
			.Description = strDescr & IIf(strDescr = "", "", vbNewLine) & ftLang("CblvToolSettsUpdate", 2, 3, 1, False) & ftTransfer.fTools.Client.sError 'Error reported by the server: . messages.xml #1465
			.Number = 1000
			.ProcedureName = "unknown"
		End With
		HasTheClientError = True
		
	End Function
	
	Private Sub MakeError(Optional ByRef strDescr As String = "", Optional ByRef strProcedure As String = "", Optional ByRef intNo As Short = 0)
		With mobjError
			.ClassName = "CblvToolAddAttachs"
			.Description = ftLang("CblvToolSettsUpdate", 2, 4, 1, False) & strDescr 'Settings Update Error:  messages.xml #1466
			' Zero falls back to 2000, and an empty procedure name falls back to "unknown".
			.Number = CShort(IIf(intNo = 0, 2000, intNo))
			.ProcedureName = CStr(IIf(strProcedure = "", "unknown", strProcedure))
			ftTransfer.fTools.AddFormInfo(.ProcedureName & ": " & .Description, False)
		End With
		
	End Sub
	
	
	''' <summary>
	''' Returns the raw task input value. Callers trim it or compare it with "true".
	''' </summary>
	Private Function InpValue(ByRef strName As String) As String
		'*****************************************************************************
		' Local name for FtTools.Interrogate()
		'*****************************************************************************
		InpValue = ftTransfer.fTools.data.GetTaskInpValue(strName)
		
	End Function
	
End Class
