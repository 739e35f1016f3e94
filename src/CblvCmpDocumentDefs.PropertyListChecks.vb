' Validates and normalizes the semicolon-separated "name:value" settings held in child elements of
' a document definition element, then writes the cleaned text back or removes an empty element.
' Each checker reads the child text with rpU.GetChildNdText, splits it on ";", and trims each name
' and value. It checks the name against a fixed set and the value against that name's rule, then
' rejoins the entries. On the first bad entry it fills the shared mobjError with class, procedure,
' number, message and the element's path from GetSegmentWayInXDS, then returns False; True means
' the element was accepted and possibly rewritten. CheckXcmnsParams chains the three xcommons
' checks in order, and Option Compare Text makes every Select Case and string comparison here
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvCmpDocumentDefs
	
	''' <summary>
	''' Returns False with mobjError filled when form-properties holds an entry with no name, no
	''' value, an unknown name or a bad width; a blank child is removed and counts as valid.
	''' </summary>
	Private Function CheckFormPropsParam(ByRef objDocumentDef As MSXML2.IXMLDOMElement) As Boolean
		
		Dim strFormProps As String
		Dim strErrDescr As String
		Dim arFormProps() As String
		Dim strPrp, strVal As String
		Dim intAtrVal As Short
		Dim intK As Short
		
		
		strFormProps = Trim(RpTransfer.rpU.GetChildNdText(objDocumentDef, "form-properties"))
		
		If strFormProps = "" Then
			If objDocumentDef.selectNodes("form-properties").length > 0 Then
				objDocumentDef.removeChild(objDocumentDef.selectSingleNode("form-properties"))
			End If

            Return True

        End If

		arFormProps = Split(strFormProps, ";")
		
		For intK = 0 To UBound(arFormProps)
			
			' Only the final split piece may be blank, so one trailing separator is allowed:
			' "color:red;" gives ["color:red", ""] and the loop stops at the second piece, while a
			' blank piece elsewhere, as in "a:b;;c:d", reaches the empty-name error.
			If intK = UBound(arFormProps) And Trim(arFormProps(intK)) = "" Then Exit For
			
			strPrp = Trim(RpTransfer.rpU.SubstrBefore(arFormProps(intK), ":"))
			strVal = Trim(RpTransfer.rpU.SubstrAfter(arFormProps(intK), ":"))
			
			If strPrp = "" Then
				strErrDescr = RpTransfer.rpLang("CblvCmpDocumentDefs", 11, 12, 2)
				GoTo error_

			ElseIf strVal = "" Then 

				strErrDescr = RpTransfer.rpLang("CblvCmpDocumentDefs", 11, 12, 3) & strPrp & "."
				GoTo error_
			End If 
			
			' Names match case-insensitively under Option Compare Text; color and sign-descr
			' accept any non-empty value.
			Select Case strPrp
				
				Case "color"

                Case "sign-descr"

                Case "width"
                    intAtrVal = RpTransfer.rpU.ConvStrToInt(strVal)

                    ' The round trip rejects text that is not the exact decimal form of the parsed
                    ' number, since CStr of a Short never has leading zeros or a plus sign: "800"
                    ' passes, "0800" or "+800" fails, and "400" or "6000" fails the 500 to 5000
                    ' range.
                    If CStr(intAtrVal) <> strVal Or (intAtrVal < 500 Or intAtrVal > 5000) Then
                        strErrDescr = strVal & RpTransfer.rpLang("CblvCmpDocumentDefs", 11, 13, 1)
                        GoTo error_
                    End If

                Case Else
                    strErrDescr = strPrp & RpTransfer.rpLang("CblvCmpDocumentDefs", 11, 13, 2)
                    GoTo error_
            End Select

            ' The entry is stored back trimmed, so " width : 800 " becomes "width:800" in the
            ' rewritten text.
            arFormProps(intK) = strPrp & ":" & strVal

        Next
		
		' The skipped trailing blank piece leaves a final ";" after Join, which the next step
		' strips.
		strFormProps = Replace(Join(arFormProps, ";"), ";;", ";")
		
		If Right(strFormProps, 1) = ";" Then _
			strFormProps = Mid(strFormProps, 1, Len(strFormProps) - 1)
		
		If strFormProps <> "" Then 
			RpTransfer.rpU.SetChildNdText(objDocumentDef, "form-properties", strFormProps)
		Else
			objDocumentDef.removeChild(objDocumentDef.selectSingleNode("form-properties"))
		End If 
		
		CheckFormPropsParam = True
		
		Exit Function
		
' The function value is never set on this path, so callers get False.
error_: 
		
		With mobjError
			.ClassName = "CblvCmpDocumentDefs"
			.Description = RpTransfer.rpLang("CblvCmpDocumentDefs", 11, 12, 1) & " " & strErrDescr
			.Number = 203
			.ProcedureName = "CheckFormPropsParam"
			.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objDocumentDef)
		End With
		On Error GoTo 0
	End Function
	
	''' <summary>
	''' An absent or blank functionality child is accepted; otherwise the trimmed text must pass
	''' rpU.IsItValidQName, or error 204 is recorded and False returned. The child text itself is
	''' never rewritten.
	''' </summary>
	Private Function CheckFunctnltyParam(ByRef objDocumentDef As MSXML2.IXMLDOMElement) As Boolean
		
		Dim strFntnlty As String
		
		
		strFntnlty = Trim(RpTransfer.rpU.GetChildNdText(objDocumentDef, "functionality"))
		
		CheckFunctnltyParam = False
		
		If strFntnlty <> "" Then 
			If Not RpTransfer.rpU.IsItValidQName(strFntnlty) Then 
				
				With mobjError
					.ClassName = "CblvCmpDocumentDefs"
					.Description = RpTransfer.rpLang("CblvCmpDocumentDefs", 12, 5, 1) & " " & "'" & strFntnlty & "' " & RpTransfer.rpLang("CblvCmpDocumentDefs", 12, 5, 2)
					.Number = 204
					.ProcedureName = "CheckFunctnltyParam"
					.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objDocumentDef)
				End With
				
				Exit Function
			End If 
		End If 
		
		CheckFunctnltyParam = True
		
	End Function
	
	''' <summary>
	''' Uses the same parsing, trailing-separator and write-back rules as CheckFormPropsParam,
	''' applied to the schemas child, with error number 204.
	''' </summary>
	Private Function CheckSchemasParam(ByRef objDocumentDef As MSXML2.IXMLDOMElement) As Boolean
		
		Dim strSchms As String
		Dim strErrDescr As String
		Dim arSchms() As String
		Dim strAtr, strVal As String
		Dim intK As Short
		
		
		strSchms = Trim(RpTransfer.rpU.GetChildNdText(objDocumentDef, "schemas"))
		
		
		If strSchms = "" Then
			If objDocumentDef.selectNodes("schemas").length > 0 Then
				objDocumentDef.removeChild(objDocumentDef.selectSingleNode("schemas"))
			End If

            Return True

        End If

		arSchms = Split(strSchms, ";")
		
		For intK = 0 To UBound(arSchms)
			
			If intK = UBound(arSchms) And Trim(arSchms(intK)) = "" Then Exit For
			
			strAtr = Trim(RpTransfer.rpU.SubstrBefore(arSchms(intK), ":"))
			strVal = Trim(RpTransfer.rpU.SubstrAfter(arSchms(intK), ":"))
			
			If strAtr = "" Then
				strErrDescr = RpTransfer.rpLang("CblvCmpDocumentDefs", 8, 12, 2)
				GoTo error_

			ElseIf strVal = "" Then 

				strErrDescr = RpTransfer.rpLang("CblvCmpDocumentDefs", 8, 12, 3) & strAtr & "."
				GoTo error_
			End If 
			
			Select Case strAtr
				
				' xsd-type accepts one of four modes and stores it in lowercase, so "Complete" is
				' written back as "complete".
				Case "xsd-type"

                    Select Case LCase(strVal)
                        Case "", "none"
                            strVal = "none"
                        Case "no-meta"
                            strVal = "no-meta"
                        Case "key-meta"
                            strVal = "key-meta"
                        Case "complete"
                            strVal = "complete"
                        Case Else
                            strErrDescr = RpTransfer.rpLang("CblvCmpDocumentDefs", 8, 12, 3) & strAtr & ": " & strVal
                            GoTo error_
                    End Select
				
				' These keys are flags: yes or true becomes "true" and no or false becomes
				' "false", so "protocol-on:Yes" is rewritten as "protocol-on:true".
				Case "brimeria-form-off", "brimeria-form-lang-off", "xsd-type", "protocol-on"
					
					
					Select Case LCase(strVal)
						
						Case "yes", "true"
						strVal = "true"
						
						Case "no", "false"
						strVal = "false"
						
						Case Else
						strErrDescr = RpTransfer.rpLang("CblvCmpDocumentDefs", 8, 12, 3) & strAtr & ": " & strVal
						GoTo error_

                    End Select

                ' Any other key fails, and the message is built around the offending key name.
                Case Else
                    strErrDescr = RpTransfer.rpLang("CblvCmpDocumentDefs", 8, 13, 1) & strAtr & RpTransfer.rpLang("CblvCmpDocumentDefs", 8, 13, 2)
                    GoTo error_

            End Select

            arSchms(intK) = strAtr & ":" & strVal

        Next
		
		strSchms = Replace(Join(arSchms, ";"), ";;", ";")
		
		If Right(strSchms, 1) = ";" Then _
			strSchms = Mid(strSchms, 1, Len(strSchms) - 1)
		
		If strSchms <> "" Then 
			RpTransfer.rpU.SetChildNdText(objDocumentDef, "schemas", strSchms)
		Else
			objDocumentDef.removeChild(objDocumentDef.selectSingleNode("schemas"))
		End If 
		
		CheckSchemasParam = True
		
		Exit Function
		
error_: 
		
		With mobjError
			.ClassName = "CblvCmpDocumentDefs"
			.Description = RpTransfer.rpLang("CblvCmpDocumentDefs", 8, 12, 1) & " " & strErrDescr
			.Number = 204
			.ProcedureName = "CheckSchemasParam"
			.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objDocumentDef)
		End With
		On Error GoTo 0
	End Function
	
	''' <summary>
	''' Checks xcommons-init, then xcommons-index, then xcommons-adds, stopping at the first that
	''' returns False so mobjError keeps that parameter's error; the result is True only when all
	''' three pass.
	''' </summary>
	Private Function CheckXcmnsParams(ByRef objDocumentDef As MSXML2.IXMLDOMElement) As Boolean
		
		CheckXcmnsParams = CheckOneXcmnsParam(objDocumentDef, "xcommons-init")
		If Not CheckXcmnsParams Then Exit Function
		
		CheckXcmnsParams = CheckOneXcmnsParam(objDocumentDef, "xcommons-index")
		If Not CheckXcmnsParams Then Exit Function
		
		CheckXcmnsParams = CheckOneXcmnsParam(objDocumentDef, "xcommons-adds")
		If Not CheckXcmnsParams Then Exit Function
	End Function
	
	''' <summary>
	''' Unlike the other checkers, failures are signalled with Err.Raise and routed by On Error to
	''' error_, so any runtime error raised inside, including from the helper calls, also ends in
	''' the error record with Err.Description appended.
	''' </summary>
	Private Function CheckOneXcmnsParam(ByRef objDocumentDef As MSXML2.IXMLDOMElement, ByVal strParamName As String) As Boolean
		On Error GoTo error_
		
		Dim strXcmnsParam As String
		Dim strXcmnsName, strXcmnsVal As String
		Dim arXcmns() As String
		Dim intK As Short
		
		
		strXcmnsParam = Trim(RpTransfer.rpU.GetChildNdText(objDocumentDef, strParamName))
		
		
		' A blank parameter skips validation and goes straight to the write-back and removal
		' below.
		If strXcmnsParam <> "" Then
		
		arXcmns = Split(strXcmnsParam, ";")
		
		For intK = 0 To UBound(arXcmns)
			
			If intK = UBound(arXcmns) And Trim(arXcmns(intK)) = "" Then Exit For
			
			strXcmnsName = Trim(RpTransfer.rpU.SubstrBefore(arXcmns(intK), ":"))
			strXcmnsVal = Trim(RpTransfer.rpU.SubstrAfter(arXcmns(intK), ":"))
			
			' Empty name or value is checked per entry; the trailing blank piece was already
			' skipped above.
			If strXcmnsName = "" Or strXcmnsVal = "" Then Err.Raise(1, "", RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 1, 1))
			
			' The allowed names depend on which parameter is being checked; xcommons-index and
			' xcommons-init have overlapping but different fixed lists.
			Select Case strParamName
				
				Case "xcommons-index"
					
					Select Case strXcmnsName
						
						Case "label", "view_type", "author", "initiator", "division", "createdate", "createtime", "changedate", "changetime", "folder", "to_process_nd", "source_key", "messenger", "archival", "deleted", "score", "addition-add_type__", "addition-author", "addition-initiator", "addition-icon", "addition-caption", "addition-private", "addition-reference", "addition-doctype", "addition-dockey", "addition-date", "addition-time"
                            
                        Case Else
                            Err.Raise(1, "", RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 1) & strXcmnsName & RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 2))
                    End Select
				
				Case "xcommons-init"
					
					Select Case strXcmnsName
						
						Case "label", "view_type", "initiator", "division", "folder", "to_process_nd", "messenger", "source_key", "archival", "deleted", "docnote", "score", "addition-add_type__", "addition-initiator", "addition-icon", "addition-caption", "addition-private", "addition-reference", "addition-doctype", "addition-dockey", "addition-comment"
                            
                        Case Else
                            Err.Raise(1, "", RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 1) & strXcmnsName & RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 2))
                    End Select
				
				Case "xcommons-adds"
					
					Select Case strXcmnsName
						
						' Numeric limits use rpU.ConvStrToInt: these names need 0 to 500 and the
						' number names 0 to 20, so "add-number:25" fails while "add-type:25"
						' passes.
						Case "type", "add-type", "name", "add-name", "add-questionnaire"
							
							If RpTransfer.rpU.ConvStrToInt(strXcmnsVal) < 0 Or RpTransfer.rpU.ConvStrToInt(strXcmnsVal) > 500 Then Err.Raise(1, "", RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 1) & strXcmnsName & RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 2))
                            
                        Case "number", "add-number"
                            
                            If RpTransfer.rpU.ConvStrToInt(strXcmnsVal) < 0 Or RpTransfer.rpU.ConvStrToInt(strXcmnsVal) > 20 Then Err.Raise(1, "", RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 1) & strXcmnsName & RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 2))
                            
                        ' Flag names need true or false in any case; unlike schemas, the value is
                        ' kept as written, not rewritten to lowercase.
                        Case "option", "add-option", "date", "add-date", "key", "add-key", "last_author", "add-last_author"
                            
                            If Trim(LCase(strXcmnsVal)) <> "true" And Trim(LCase(strXcmnsVal)) <> "false" Then Err.Raise(1, "", RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 1) & strXcmnsName & RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 2))
                            
                        Case Else
                            Err.Raise(1, "", RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 1) & strXcmnsName & RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 2))
                    End Select
				
				Case Else
					Err.Raise(1, "", RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 1) & strXcmnsName & RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 2, 2))
			End Select
			
			arXcmns(intK) = strXcmnsName & ":" & strXcmnsVal

        Next

        ' Entries are rejoined without collapsing ";;"; a trailing blank piece leaves a final ";"
        ' that the next step removes.
        strXcmnsParam = Join(arXcmns, ";")

        If Right(strXcmnsParam, 1) = ";" Then _
            strXcmnsParam = Mid(strXcmnsParam, 1, Len(strXcmnsParam) - 1)

		End If

        ' The result is written even when empty, and then the child is removed, so no empty
        ' parameter element stays.
        RpTransfer.rpU.SetChildNdText(objDocumentDef, strParamName, strXcmnsParam)

        If strXcmnsParam = "" Then
            objDocumentDef.removeChild(objDocumentDef.selectSingleNode(strParamName))
        End If

        CheckOneXcmnsParam = True

        On Error GoTo 0
        Exit Function

error_:

		With mobjError
			.ClassName = "CblvCmpDocumentDefs"
			' strXcmnsParam still holds the original trimmed text here because entries are
			' rewritten only in arXcmns until the join; the message also names the definition by
			' its name child.
			.Description = RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 3, 1) & strXcmnsParam & RpTransfer.rpLang("CblvCmpDocumentDefs", 9, 3, 2) & RpTransfer.rpU.GetChildNdText(objDocumentDef, "name") & "." & vbCrLf & Err.Description
            .Number = 202
            .ProcedureName = "CheckOneXcmnsParam"
            .Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objDocumentDef)
        End With
		On Error GoTo 0
	End Function
End Class
