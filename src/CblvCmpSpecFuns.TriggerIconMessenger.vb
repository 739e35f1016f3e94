' Turns attribute values read from segment elements into canonical strings: wait, trigger, icon,
' temporary id, index, messenger and typical flags. None of these functions throws to its caller.
' On bad input they fill the shared mobjError with class, description, number and procedure, then
' return either an empty string or the raw attribute, so callers must check mobjError after each
' call. Option Compare Text makes the string comparisons, Select Case branches and InStr searches
' here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class CblvCmpSpecFuns
	
	''' <summary>
	''' Returns the composed wait text, or an empty string both when there is no wait attribute and
	''' on error. Only the error case sets mobjError, so an empty result alone does not tell which
	''' happened.
	''' </summary>
	Public Function CreateStrWait(ByRef objSegmentElm As MSXML2.IXMLDOMElement) As String
		
		Dim objComposite As CblvCompositeProperty

		Dim strThisErr As String
		Dim objError As Object
		Dim strWait As String
		Dim strWaitFor As String
		Dim blnTimeOk As Boolean
		
		objComposite = New CblvCompositeProperty
		
		CreateStrWait = ""
		
		With rpU
		    strWait = Trim(.GetAttribute(objSegmentElm, "wait"))
		End With
		
		If strWait = "" Then Exit Function
		
		' A wait attribute is accepted only on action elements, so any other node name goes
		' straight to the error block.
		If objSegmentElm.nodeName <> "action" Then
			strThisErr = rpLang("CblvCmpSpecFuns", 15, 7, 1, False, "", False)
		Else
			With objComposite
				' ReadContent parses the attribute into named parts. If parsing fails, its own
				' error description becomes the detail text.
				If Not .ReadContent("wait", strWait, False) Then
					strThisErr = .RpError.Description
				Else
					strWaitFor = .GetPartValue("for")
					' fix-time must be positive exactly when "for" is "fix-time". For example, for
					' "fix-time" with fix-time 0 fails, and any other "for" with fix-time 10 also
					' fails.
					If strWaitFor = "fix-time" Then
						blnTimeOk = objComposite.GetPartNumberVal("fix-time") > 0
					Else
						blnTimeOk = Not (objComposite.GetPartNumberVal("fix-time") > 0)
					End If
					If Not blnTimeOk Then
						strThisErr = rpLang("CblvCmpSpecFuns", 15, 9, 1, False, "", False)
					' Both fix-time and max-time are capped at 120. A value of 121 in either part
					' is rejected.
					ElseIf .GetPartNumberVal("fix-time") > 120 Or .GetPartNumberVal("max-time") > 120 Then
						strThisErr = rpLang("CblvCmpSpecFuns", 15, 11, 1, False, "", False)
					Else
						CreateStrWait = .ComposeContent
						Exit Function
					End If
				End If
			End With
		End If
		
		' Every failure path above reaches here with strThisErr set. The message wraps that detail
		' with the attribute name "wait" and uses number 167.
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = rpLang("CblvCmpSpecFuns", 3, 9, 1, False, "", False) & "wait" & rpLang("CblvCmpSpecFuns", 3, 9, 2, False, "", False) & strThisErr
			.Number = 167
			.ProcedureName = "CreateStrWait"
		End With
		
		CreateStrWait = ""
		
	End Function
	
	''' <summary>
	''' Spaces are removed and the text is lowercased before matching, so "On Change" becomes
	''' "onchange" and then maps to "on-change". An empty value defaults to "button".
	''' </summary>
	Public Function CreateStrTrigger(ByRef strSegmentAttribute As String) As String
		
		Dim strTrigger As String
		
		' First treat the null case
		strTrigger = LCase(Replace(strSegmentAttribute, " ", ""))
		If strTrigger = "" Then strTrigger = "button" 'Default
		
		' Then treat all allowed values.
		Select Case strTrigger
			' Aliases without hyphens, and menu-item forms, are mapped to the canonical hyphenated
			' names.
			Case "menuitem", "menu-item"
				strTrigger = "menu"
			Case "repetitionbutton"
				strTrigger = "repetition-button"
			Case "repetitionmenu"
				strTrigger = "repetition-menu"
			Case "repetitiontool"
				strTrigger = "repetition-tool"
			Case "onchange"
				strTrigger = "on-change"
			Case "onselect"
				strTrigger = "on-select"
			Case "onsave"
				strTrigger = "on-save"
			Case "onnew"
				strTrigger = "on-new"
			Case "onopen"
				strTrigger = "on-open"
			Case "onclose"
				strTrigger = "on-close"
			' Values that are already canonical pass through unchanged.
			Case "button", "menu", "tool", "repetition-button", "repetition-tool", "repetition-menu", "on-change", "on-select", "on-open", "on-save", "on-new", "on-close", "on-before-save", "on-before-close" 'OK
			' An unknown trigger sets error 186 but returns the original attribute unmodified, not
			' the stripped and lowercased text.
			Case Else 'An unknown trigger
				With mobjError
					.ClassName = "CblvCmpSpecFuns"
					.Description = rpLang("CblvCmpSpecFuns", 9, 3, 1, False, "", False) & strTrigger & rpLang("CblvCmpSpecFuns", 9, 3, 2, False, "", False)
					.Number = 186
					.ProcedureName = "CreateStrTrigger"
				End With
				strTrigger = strSegmentAttribute
		End Select
		
		CreateStrTrigger = strTrigger
		
	End Function
	
	''' <summary>
	''' An empty icon attribute falls back to the source attribute, or else to a default chosen from
	''' application settings by node name and data type.
	''' </summary>
	Public Function CreateStrIcon(ByRef objSegmentElm As MSXML2.IXMLDOMElement, ByRef strSegmentAttribute As String, Optional ByRef strSourceAttribute As String = "", Optional ByRef strDType As String = "", Optional ByRef strFType As String = "") As String
		
		Dim strIcon As String
		Dim strSourceTitle As String

		' These guards stop the optional ByRef strings from being Nothing before the comparisons
		' below.
		If IsNothing(strSourceAttribute) Then strSourceAttribute = ""
		If IsNothing(strDType) Then strDType = ""

		strIcon = rpU.RemoveAllSpaces(strSegmentAttribute)
		
		If strIcon = "" Then
			If strSourceAttribute = "" Then
				If objSegmentElm.nodeName = "element" Then
					' strDType is ByRef, so the normalized type is written back to the caller. If
					' VariableType sets mobjError, the empty icon is returned at once.
					strDType = VariableType(strDType, True, True)
					If mobjError.Number <> 0 Then
						CreateStrIcon = strIcon
						Exit Function
					End If
					' A form type starting with "dr" overrides the data type choice.
					If Left(Trim(strFType), 2) = "dr" Then
						strIcon = rpSettings.AppSettings.InitElemIconDrd
					Else
						' Each single-letter type code picks its own icon setting, and any other
						' code gets the char icon.
						Select Case strDType
							Case "s"
								strIcon = rpSettings.AppSettings.InitElemIconVarc
							Case "x"
								strIcon = rpSettings.AppSettings.InitElemIconText
							Case "i"
								strIcon = rpSettings.AppSettings.InitElemIconImg
							Case "f"
								strIcon = rpSettings.AppSettings.InitElemIconFile
							Case "n"
								strIcon = rpSettings.AppSettings.InitElemIconNum
							Case "d"
								strIcon = rpSettings.AppSettings.InitElemIconDate
							Case "t"
								strIcon = rpSettings.AppSettings.InitElemIconTime
							Case "c"
								strIcon = rpSettings.AppSettings.InitElemIconCurr
							Case "b"
								strIcon = rpSettings.AppSettings.InitElemIconOpt
							Case Else
								strIcon = rpSettings.AppSettings.InitElemIconChar
						End Select
					End If
				ElseIf objSegmentElm.nodeName = "area" Then 
					strIcon = rpSettings.AppSettings.InitAreaIcon
				ElseIf objSegmentElm.nodeName = "action" Then 
					strIcon = rpSettings.AppSettings.InitActionIcon
				End If
			Else
				strIcon = strSourceAttribute
			End If

			With rpU
				' Appending "::" guarantees at least three parts, so index 1 always exists. For
				' example "a:b" gives "b", and "a" gives "".
				strSourceTitle = Split(.GetAttribute(objSegmentElm, "source") & "::", ":")(1)
				' An area still using the default area icon, with the setting enabled, takes the
				' icon-as-foreign child text of the referenced node named by the source.
				If strSourceTitle <> "" And _
					objSegmentElm.nodeName = "area" And _
					strIcon = rpSettings.AppSettings.InitAreaIcon And _
					rpSettings.AppSettings.SyntaxOtherIconsBySource Then
					strIcon = .GetChildNdText(CType(objSegmentElm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strSourceTitle & "']"), MSXML2.IXMLDOMElement), "icon-as-foreign")
				End If
			End With
			
			' Ensures a non-empty result even when the lookup above returned nothing.
			If strIcon = "" Then strIcon = rpSettings.AppSettings.InitAreaIcon
		Else
			' For pipe forms, a "colorable" prefix is kept and an empty prefix is dropped. Any
			' other prefix discards the given icon and recomputes the default by a recursive call
			' with an empty attribute. That call cannot recurse again, because the empty branch
			' never reaches this code.
			If InStr(strSegmentAttribute, "|") > 0 Then
				Select Case Trim(LCase(rpU.SubstrBefore(strIcon, "|")))
					Case "colorable"
						strIcon = "colorable|" & rpU.SubstrAfterLast(strIcon, "|")
					Case ""
						strIcon = rpU.SubstrAfterLast(strIcon, "|")
					Case Else
						strIcon = CreateStrIcon(objSegmentElm, "", strSourceAttribute, strDType, strFType)
				End Select
			End If
		End If
		
		CreateStrIcon = strIcon
		
	End Function
	
	''' <summary>
	''' An empty attribute gets a fresh id from a counter that is incremented before use. A counter
	''' at 41 returns "42" and stays at 42. Which counter is used depends on AtTheFirstVersion. A
	''' non-empty attribute is returned as is and uses up no id.
	''' </summary>
	Public Function CreateStrIdTemp(ByRef strSegmentAttribute As String) As String
		If strSegmentAttribute = "" Then
			If rpSettings.AppSettings.AtTheFirstVersion Then
				rpSettings.ConfigVer.CreationMaxXDSID = rpSettings.ConfigVer.CreationMaxXDSID + 1
				CreateStrIdTemp = CStr(rpSettings.ConfigVer.CreationMaxXDSID)
			Else
				rpCompleting.MaxTempXId = rpCompleting.MaxTempXId + 1
				CreateStrIdTemp = CStr(rpCompleting.MaxTempXId)
			End If
		Else
			CreateStrIdTemp = strSegmentAttribute
		End If
	End Function
	
	''' <summary>
	''' "yes" and "true" give "true". Anything else, including empty or unknown text, gives "false".
	''' </summary>
	Public Function CreateStrIndex(ByRef strSegmentAttribute As String) As String
		CreateStrIndex = LCase(Trim(strSegmentAttribute))
		If CreateStrIndex = "yes" Then CreateStrIndex = "true"
		If CreateStrIndex <> "true" Then CreateStrIndex = "false"
	End Function
	
	''' <summary>
	''' Validates a semicolon-separated list of command:value pairs and returns the canonical form.
	''' For example "send:yes" gives "send:true;avoid-join:false".
	''' </summary>
	Public Function CreateStrMessenger(ByRef strSegmentAttribute As String, ByRef strSegmentDTypeRcg As String) As String
		
		Dim strMessenger As String
		
		Dim strSend As String
		Dim strAvoidJoin As String
		Dim lngDStop As Long
		Dim lngDelim As Long
		Dim i As Short
		Dim j As Short
		Dim objError As Object
		Dim strChar As String
		Dim blnMsg As Boolean
		
		Dim strCommand As String
		Dim strParmvalue As String
		Dim strParms() As String
		Dim blnSend As Boolean
		Dim blnAvoidJoin As Boolean
		
		blnMsg = False
		blnSend = False
		blnAvoidJoin = False
		
		strMessenger = LCase(Trim(strSegmentAttribute))
		If strMessenger = "" Then
			CreateStrMessenger = strMessenger
			Exit Function
		End If
		
		' Separate commands
		strParms = Split(strMessenger, ";")
		
		' Each Err.Raise below jumps to the handler, which records the message in mobjError
		' instead of propagating it.
		On Error GoTo Err_Renamed
		For i = 0 To UBound(strParms)
			
			' <command>:<parameter>
			lngDStop = InStr(1, strParms(i), ":")
			' A piece without a colon is tolerated only as the empty tail after a trailing
			' semicolon, as in "send:yes;".
			If lngDStop < 1 Then
				If i = UBound(strParms) And Trim(strParms(i)) = "" Then
					Exit For
				Else
					Err.Raise(vbObjectError + 1, New System.Diagnostics.StackTrace(True).GetFrame(0).GetMethod.DeclaringType.Name, rpLang("CblvCmpSpecFuns", 9, 4, 1, False, "", False))
				End If
			End If
			
			strParmvalue = LCase(Trim(rpU.SubstrAfter(strParms(i), ":")))
			strCommand = LCase(Trim(Left(strParms(i), lngDStop - 1)))
			
			' No redefinition
			For j = 0 To i - 1
				If strCommand = LCase(Trim(Left(strParms(j), InStr(1, strParms(j), ":") - 1))) Then
					Err.Raise(vbObjectError + 3, New System.Diagnostics.StackTrace(True).GetFrame(0).GetMethod.DeclaringType.Name, rpLang("CblvCmpSpecFuns", 9, 5, 1, False, "", False) & strCommand & rpLang("CblvCmpSpecFuns", 9, 5, 2, False, "", False))
				End If
			Next 
			
			Select Case strCommand
				
				Case "send"
					Select Case strParmvalue
						Case "true", "yes"
							blnSend = True
						' "false" and "no" leave the flag at its default of False.
						Case "false", "no"
						Case Else
							blnMsg = True
					End Select
					
				Case "avoid-join"
					Select Case strParmvalue
						Case "true", "yes"
							blnAvoidJoin = True
						Case "false", "no"
						Case Else
							blnMsg = True
					End Select
					
				Case Else
					Err.Raise(vbObjectError + 5, New System.Diagnostics.StackTrace(True).GetFrame(0).GetMethod.DeclaringType.Name, rpLang("CblvCmpSpecFuns", 9, 6, 1, False, "", False) & strCommand & rpLang("CblvCmpSpecFuns", 9, 6, 2, False, "", False))
			End Select
			
			If blnMsg Then Err.Raise(vbObjectError + 7, New System.Diagnostics.StackTrace(True).GetFrame(0).GetMethod.DeclaringType.Name, rpLang("CblvCmpSpecFuns", 9, 7, 1, False, "", False) & strCommand & rpLang("CblvCmpSpecFuns", 9, 7, 2, False, "", False) & strParmvalue & rpLang("CblvCmpSpecFuns", 9, 7, 3, False, "", False))
			
		Next 
		
		' The output always lists both keys, whatever subset the input gave.
		strMessenger = "send:" & IIf(blnSend, "true", "false") & ";avoid-join:" & IIf(blnAvoidJoin, "true", "false")
		
		' avoid-join is allowed only together with send.
		If blnAvoidJoin And Not blnSend Then
			Err.Raise(vbObjectError + 8, New System.Diagnostics.StackTrace(True).GetFrame(0).GetMethod.DeclaringType.Name, rpLang("CblvCmpSpecFuns", 9, 8, 1, False, "", False))
		End If
		
		' send needs a data type recognition starting with "nkey".
		If blnSend And Left(strSegmentDTypeRcg, 4) <> "nkey" Then
			Err.Raise(vbObjectError + 9, New System.Diagnostics.StackTrace(True).GetFrame(0).GetMethod.DeclaringType.Name, rpLang("CblvCmpSpecFuns", 9, 9, 1, False, "", False))
		End If
		
		On Error GoTo 0
		
		CreateStrMessenger = strMessenger
		Exit Function
		
' Error 455 wraps the raised description, and the raw attribute is returned unchanged.
Err_Renamed: 
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = rpLang("CblvCmpSpecFuns", 9, 10, 1, False, "", False) & Err.Description
			.Number = 455
			.ProcedureName = "CreateStrMessenger"
		End With
		
		On Error GoTo 0
		CreateStrMessenger = strSegmentAttribute 'Will raise error at nestedData creation
		
	End Function
	
	''' <summary>
	''' Same mapping as CreateStrIndex: only "yes" or "true" give "true".
	''' </summary>
	Public Function CreateStrTypical(ByRef strSegmentAttribute As String) As String
		CreateStrTypical = LCase(Trim(strSegmentAttribute))
		If CreateStrTypical = "yes" Then CreateStrTypical = "true"
		If CreateStrTypical <> "true" Then CreateStrTypical = "false"
	End Function
End Class
