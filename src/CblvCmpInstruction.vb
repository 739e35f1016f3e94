' Validates and rewrites one instruction element of an XML tree, then checks each of its element
' children the same way. SetContent must run first to bind the node, the context segment and the
' interface and document names. CheckInstr then checks the instruction name and attributes, and
' handles "select" in one of two ways: it redirects it through an interface area, or it scans it
' and completes it. It also prepares the "count", "test" and "db-select" expressions and stores
' script translations in "_js" attributes. Failures fill the CError object exposed by RpError and
' make CheckInstr return False, and errors from the SpecFuns helper are adopted into it. Option
' Compare Text makes the string comparisons here case-insensitive.
Option Compare Text

Friend Class CblvCmpInstruction
	Private mobjError As CError 'contains information about last error in this object

    '-=<ContentObjXce>=-
	Dim mobjInstrNode As MSXML2.IXMLDOMNode
	Dim mobjInstrElement As MSXML2.IXMLDOMElement
	Dim mstrInstrName As String
	Dim mblnWasSet As Boolean
	''' <summary>
	''' Expression helper taken from rpCompleting in the constructor; after each call its
	''' RpError.Number is checked and, when nonzero, adopted into mobjError.
	''' </summary>
	Dim mobjSpecFuns As CblvCmpSpecFuns
	''' <summary>
	''' When non-empty, select attributes are redirected through the matching services area instead
	''' of being scanned by CheckSelect.
	''' </summary>
	Private mstrInterfaceName As String
	''' <summary>
	''' Picks the document element in absolute lookups and is passed on to the SpecFuns calls.
	''' </summary>
	Private mstrDocumentName As String
	''' <summary>
	''' Context element that relative paths are resolved against; CheckInstr replaces it for
	''' with-context and for-each, so their children are checked in the new context.
	''' </summary>
	Private mobjMatchSegm As MSXML2.IXMLDOMElement
    '-=<ContentObjXce>=-

    Public Sub SetContent(ByRef objInstNode As MSXML2.IXMLDOMNode, _
                          ByRef objMatchSegm As MSXML2.IXMLDOMElement, _
                          ByRef strInterfaceName As String, _
                          ByRef strDocumentName As String)

        ' Precondition: objInstNode must be an element, because the same object is also stored
        ' through the element interface below; CheckInstr only passes element children.
        mobjInstrNode = objInstNode
        mobjInstrElement = objInstNode
        mobjMatchSegm = objMatchSegm

        mstrInterfaceName = strInterfaceName
        mstrDocumentName = strDocumentName

        ' The node name selects every branch in CheckInstr and is matched case-insensitively.
        mstrInstrName = objInstNode.nodeName

        mblnWasSet = True

    End Sub

	''' <summary>
	''' Returns True when this instruction and all its element descendants pass. Paths that jump
	''' straight to CheckInstrEnd never set the function value, so they return False as well.
	''' Attributes are rewritten in place as the checks go, so a failing check may leave earlier
	''' rewrites on the node.
	''' </summary>
	Public Function CheckInstr() As Boolean
        Dim strDelType As String = ""
        Dim objLowerInstr As CblvCmpInstruction
        Dim CblvCblvCmpInstruction As CblvCmpInstruction
        Dim objChildNode As MSXML2.IXMLDOMNode
		Dim strExpress As String
        Dim strRefName As String

        Select Case mstrInstrName

            ' Only these names are accepted; any other element name is reported with error 82.
            Case "call-action", "choose", "end", "for", "for-each", "exit-for", "function", "if", _
                "return-value", "set-value", "value-of", "variable", "with-context", "then", "else", _
                "argument", "when", "otherwise"
            Case Else
                strRefName = rpLang("CblvCmpInstruction", 1, 1, 1, False, "", False) + mstrInstrName + rpLang("CblvCmpInstruction", 1, 1, 2, False, "", False)
                GoTo EndWithError
        End Select

        ' A variable attribute must name the variable without a leading "$"; leading spaces are
        ' ignored by Trim.
        If Left(Trim(rpU.GetAttribute(mobjInstrElement, "variable")), 1) = "$" Then
            strRefName = rpLang("CblvCmpInstruction", 1, 2, 1, False, "", False)
            GoTo EndWithError
        End If

        Select Case mstrInstrName
            Case "with-context", "for-each"
                If mstrInterfaceName <> "" Then
                    ' RedirectSelect reports failure only through mobjError; an empty select
                    ' yields "" without error and is written back unchanged.
                    strExpress = RedirectSelect()
                    If mobjError.Number Then GoTo CheckInstrEnd
                    mobjInstrElement.setAttribute("select", strExpress)
                End If

                ' Children are checked against the node this select points to; an empty select
                ' keeps the current context.
                mobjMatchSegm = GetNewContextNode
                If mobjError.Number Then GoTo CheckInstrEnd
                
            Case Else
                ' With an interface name the select is redirected; otherwise it is scanned and
                ' completed by CheckSelect, which may also set d-type-char.
                If HasAttribute("select") And mstrInterfaceName <> "" Then
                    strExpress = RedirectSelect()
                    If mobjError.Number Then
                        CheckInstr = False
                        GoTo CheckInstrEnd
                    End If
                    mobjInstrElement.setAttribute("select", strExpress)
                Else
                    If HasAttribute("select") Then
                        If CheckSelect() = False Then
                            CheckInstr = False
                            GoTo CheckInstrEnd
                        End If
                    End If
                End If
        End Select

		Select Case mstrInstrName

            Case "variable", "argument"
                ' The first letter of the name gives the type used for the count expression below;
                ' e.g. a name "nTotal" gives "n", and "NTotal" also passes because comparison is
                ' case-insensitive. Any other first letter fails with error 82.
                strRefName = Left(mobjInstrElement.getAttribute("name"), 1)
                Select Case strRefName
                    Case "s", "n", "b", "d", "t"
                        strDelType = strRefName
                    Case Else
                        strRefName = rpLang("CblvCmpInstruction", 1, 3, 1, False, "", False) & _
                                        IIf(mstrInstrName = "variable", rpLang("CblvCmpInstruction", 1, 3, 2, False, "", False), rpLang("CblvCmpInstruction", 1, 3, 3, False, "", False)) & _
                                        mobjInstrElement.getAttribute("name") & _
                                        rpLang("CblvCmpInstruction", 1, 3, 4, False, "", False)
                        GoTo EndWithError
                End Select
			Case "set-value"
				' d-type-char comes from CheckSelect, which ran in the step above for selects
				' without an interface name; for non-local selects CheckSelect requires it to be
				' present already.
				If Not mobjInstrElement.getAttributeNode("select") Is Nothing Then
					strDelType = mobjInstrElement.getAttribute("d-type-char")
				End If

			Case "for"
                ' Missing init and step default to 0 and 1, whereas a missing test or variable is
                ' an error.
                If rpU.GetAttribute(mobjInstrElement, "init") = "" Then
                    mobjInstrElement.setAttribute("init", "0")
                End If
                If rpU.GetAttribute(mobjInstrElement, "step") = "" Then
                    mobjInstrElement.setAttribute("step", "1")
                End If

                If rpU.GetAttribute(mobjInstrElement, "test") = "" Then
                    strRefName = rpLang("CblvCmpInstruction", 1, 4, 1, False, "", False)
                    GoTo EndWithError
                End If

                If rpU.GetAttribute(mobjInstrElement, "variable") = "" Then
                    strRefName = rpLang("CblvCmpInstruction", 1, 5, 1, False, "", False)
                    GoTo EndWithError
                End If
            Case "function"
                ' CheckFunctionInstr fills mobjError itself, so no further text is added here.
                If CheckFunctionInstr() = False Then
                    GoTo CheckInstrEnd
                End If
			
		End Select

        ' count is prepared against the type from the name prefix or d-type-char (empty for other
        ' instructions), test against boolean; both also get a _js script copy when present.
        If SetScriptExpress("count", strDelType) = False Then GoTo EndWithExprError
        If SetScriptExpress("test", "boolean") = False Then GoTo EndWithExprError

        ' db-select is only prepared, with brackets inserted, and gets no script copy.
        If CompleteAttrExpression("db-select", True, True, "boolean") = False Then GoTo EndWithExprError

        If mobjInstrNode.childNodes.length > 0 Then
            ' One child checker is created and rebound with SetContent for each element child;
            ' text, comment and other non-element children are skipped.
            CblvCblvCmpInstruction = New CblvCmpInstruction
            For Each objChildNode In mobjInstrNode.childNodes
                If objChildNode.nodeType = MSXML2.DOMNodeType.NODE_ELEMENT Then
                    objLowerInstr = CblvCblvCmpInstruction
                    objLowerInstr.SetContent(objChildNode, mobjMatchSegm, mstrInterfaceName, mstrDocumentName)
                    If objLowerInstr.CheckInstr = False Then
                        ' The child's error is copied into this object, so each caller up the tree
                        ' sees the deepest failure through RpError.
                        mobjError.AdoptContent(objLowerInstr.RpError)
                        CheckInstr = False
                        GoTo CheckInstrEnd
                    End If
                End If
            Next objChildNode
        End If

        CheckInstr = True
        GoTo CheckInstrEnd

' Reached when a helper already filled mobjError; this appends a general note and the
' instruction's location to its description and keeps its number.
EndWithExprError:
        mobjError.Description = mobjError.Description + vbCrLf + rpLang("CblvCmpInstruction", 1, 6, 1, False, "", False) + _
                vbCrLf + rXdU.GetInstructionWayInXDS(mobjInstrNode)
        GoTo CheckInstrEnd

' Local validation failures: strRefName carries the specific reason text, and the error is
' numbered 82.
EndWithError:
        with mobjError
            .ClassName = "CblvCmpInstruction"
            .Description = rpLang("CblvCmpInstruction", 1, 7, 1, False, "", False) + mstrInstrName + _
            "." + vbCrLf + strRefName + vbCrLf + rpLang("CblvCmpInstruction", 1, 7, 2, False, "", False) + _
            vbCrLf + rXdU.GetInstructionWayInXDS(mobjInstrNode)
            .Number = 82

            .ProcedureName = "CheckInstr"
            .Reference = rXdU.GetSegmentWayInXDS(mobjInstrNode)
        End with

        CheckInstr = False
CheckInstrEnd:
    End Function

    ''' <summary>
    ''' Checks a function instruction against its definition, found by name through rpData. It fails
    ''' with error 133 when the name is unknown, or when an argument marked required='true' in the
    ''' definition has no child argument element of the same name. Extra arguments are not checked.
    ''' </summary>
    Private Function CheckFunctionInstr() As Boolean
        Dim strFunctionName As String
        Dim strMissingArg As String
        Dim nodFunctionDef As MSXML2.IXMLDOMElement
        Dim nodListRequiredArguments As MSXML2.IXMLDOMNodeList
        Dim nodRequiredArgument As MSXML2.IXMLDOMElement
        Dim nodArgument As MSXML2.IXMLDOMElement

        strFunctionName = mobjInstrElement.getAttribute("name")

        nodFunctionDef = rpData.FnGetFunctionDefElem(strFunctionName)
        If nodFunctionDef Is Nothing Then
            strMissingArg = rpLang("CblvCmpInstruction", 1, 8, 1, False, "", False)
            GoTo EndWithError
        End If

        nodListRequiredArguments = nodFunctionDef.selectNodes("./fns:argument[@required='true']")
        For Each nodRequiredArgument In nodListRequiredArguments
            ' Matching is by the name attribute only; argument order and values are not compared.
            nodArgument = mobjInstrElement.selectSingleNode("./argument[@name='" & nodRequiredArgument.getAttribute("name") & "']")
            If nodArgument Is Nothing Then
                strMissingArg = rpLang("CblvCmpInstruction", 1, 9, 1, False, "", False) & nodRequiredArgument.getAttribute("name") & _
                    "'."
                GoTo EndWithError                
            End If
        Next nodRequiredArgument

        Return True

EndWithError:
        with mobjError
            .ClassName = "CblvCmpInstruction"
            .Description = rpLang("CblvCmpInstruction", 1, 10, 1, False, "", False) + strMissingArg + _
            vbCrLf + rpLang("CblvCmpInstruction", 1, 10, 2, False, "", False) + _
            rXdU.GetInstructionWayInXDS(mobjInstrElement)
            .Number = 133

            .ProcedureName = "CheckFunctionInstr"
            .Reference = rXdU.GetSegmentWayInXDS(mobjInstrElement)
        End with

        CheckFunctionInstr = False

    End Function

    ''' <summary>
    ''' Prepares the attribute through CompleteAttrExpression, then, if the attribute exists, stores
    ''' a script translation next to it under the name plus "_js", e.g. test into test_js. A missing
    ''' attribute is accepted.
    ''' </summary>
    Private Function SetScriptExpress(ByRef strAttrName As String, ByRef strWantedType As String) As Boolean
        Dim strCodeExpress As String

        If CompleteAttrExpression(strAttrName, False, False, strWantedType) = False Then
            Return False

        End If

        If HasAttribute(strAttrName) = False Then 'definition of attribute is optional - e.g. "select"
            SetScriptExpress = True
            Exit Function
        End If

        strCodeExpress = rpU.TranslateExprToJS(rpU.GetAttribute(mobjInstrElement, strAttrName), "instr", "")
        mobjInstrElement.setAttribute(strAttrName + "_js", strCodeExpress)
        SetScriptExpress = True
    End Function

    ''' <summary>
    ''' Scans the select attribute character by character, drops spaces outside conditions, and
    ''' rejects characters not allowed in the current mode with error 83. Selects with no "//", "*"
    ''' or "{...}" count as local paths: they are completed through SpecFuns and the type character
    ''' of the result is stored in d-type-char. Other selects are left as scanned.
    ''' </summary>
    Private Function CheckSelect() As Boolean
        Dim strExpress As String
        Dim strXPath As String = ""
        Dim strSigleChar As String
        Dim intCharCode As Int16
        Dim strActChar As Int16
        Dim strLastChar As String
        Dim strActMode As String = "path"
        Dim strNextMode As String = "path"
        Dim blnIsLocalVar As Boolean = True
        Dim strErrWord As String

        If mobjInstrElement.getAttributeNode("select") Is Nothing Then
            Return True
        End If

        strExpress = mobjInstrElement.getAttribute("select")

        ' Three modes: path (names, "/", ".", "*"), condit after "[" (copied as is), and varName
        ' inside "{...}", which returns to the mode it was entered from. No character leaves
        ' condit mode, so a second "[" anywhere later in the string is rejected.
        For strActChar = 1 To Len(strExpress)
            strSigleChar = Mid(strExpress, strActChar, 1)

            intCharCode = Asc(strSigleChar)
            ' The last kept character is taken from the output, so dropped spaces do not separate
            ' characters: "a/ /b" becomes "a//b" and is marked non-local.
            strLastChar = Right(strXPath, 1)

            Select Case strActMode
                Case "path"
                    ' Spaces are dropped in path mode.
                    If intCharCode = 32 Then

                    ElseIf strSigleChar = "/" And strLastChar = "/" Then
                        blnIsLocalVar = False
                        strXPath = strXPath + strSigleChar

                    ElseIf intCharCode > 96 And intCharCode < 123 Or intCharCode > 47 And intCharCode < 58 Or intCharCode > 64 And intCharCode < 91 Or strSigleChar = "_" Then
                        strXPath = strXPath + strSigleChar

                    ElseIf strSigleChar = "*" Then
                        blnIsLocalVar = False
                        strXPath = strXPath + strSigleChar

                    ElseIf strSigleChar = "/" Or strSigleChar = "." Then
                        strXPath = strXPath + strSigleChar

                    ElseIf strSigleChar = "[" Then
                        strActMode = "condit"
                        strNextMode = "path"
                        strXPath = strXPath + strSigleChar

                    ElseIf strSigleChar = "{" Then
                        blnIsLocalVar = False
                        strActMode = "varName"
                        strNextMode = "path"
                        strXPath = strXPath + strSigleChar

                    Else
                        strErrWord = rpLang("CblvCmpInstruction", 1, 11, 1, False, "", False) + strSigleChar + _
                                rpLang("CblvCmpInstruction", 1, 11, 2, False, "", False) + CStr(strActChar) + rpLang("CblvCmpInstruction", 1, 11, 3, False, "", False)
                        GoTo EndWithError
                    End If
                Case "condit"
                    Select Case strSigleChar
                        ' A nested "[" inside a condition is an error.
                        Case "[" 
                            strErrWord = rpLang("CblvCmpInstruction", 2, 1, 1, False, "", False) + strSigleChar + _
                                    rpLang("CblvCmpInstruction", 2, 1, 2, False, "", False) + CStr(strActChar) + rpLang("CblvCmpInstruction", 2, 1, 3, False, "", False)
                            GoTo EndWithError
                        Case "{" 
                            strActMode = "varName"
                            strNextMode = "condit"
                            strXPath = strXPath + strSigleChar

                        Case Else 
                            strXPath = strXPath + strSigleChar
                    End Select

                Case "varName"
                    ' "$" is allowed only directly after the opening brace, e.g. "{$v}".
                    If strSigleChar = "$" And strLastChar = "{" Then
                        strXPath = strXPath + strSigleChar

                    ElseIf intCharCode > 96 And intCharCode < 123 Or intCharCode > 47 And intCharCode < 58 Or intCharCode > 64 And intCharCode < 91 Or strSigleChar = "_" Then
                        strXPath = strXPath + strSigleChar

                    ElseIf intCharCode = 32 Then

                    ElseIf strSigleChar = "}" Then
                        ' Returns to the mode that was active before the "{".
                        strActMode = strNextMode
                        strNextMode = "varName"
                        strXPath = strXPath + strSigleChar

                    Else
                        strErrWord = rpLang("CblvCmpInstruction", 2, 2, 1, False, "", False) + strSigleChar + _
                                rpLang("CblvCmpInstruction", 2, 2, 2, False, "", False) + CStr(strActChar) + rpLang("CblvCmpInstruction", 2, 2, 3, False, "", False)
                        GoTo EndWithError
                    End If
            End Select
        Next strActChar

        ' Worked example: "a / b[x = 1]" is stored as "a/b[x = 1]"; spaces before "[" are dropped,
        ' those inside the condition are kept, and the select stays local. An empty select stays
        ' empty and is also treated as local.
        mobjInstrElement.setAttribute("select", strXPath)

        If blnIsLocalVar Then
            strExpress = Trim(mobjSpecFuns.RemoveSqaresFromExpression(strXPath))
            If mobjSpecFuns.RpError.Number Then
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                mobjError.Description += vbCrLf + rpLang("CblvCmpInstruction", 2, 3, 1, False, "", False) + _
                        vbCrLf + rXdU.GetInstructionWayInXDS(mobjInstrNode)
                CheckSelect = False
                Exit Function
            End If

            ' A leading "/" marks an absolute path and gets the "~a-" prefix; anything else is
            ' relative to mobjMatchSegm and gets "~r-".
            If Left(strExpress, 1) = "/" Then 

                strExpress = mobjSpecFuns.CompleteXPathInExpression("~a-" & strExpress, mobjMatchSegm, "select", "", "", mstrDocumentName, "action", False, "", False, False, False, False, "", Nothing)
            Else
                strExpress = mobjSpecFuns.CompleteXPathInExpression("~r-" & strExpress, mobjMatchSegm, "select", "", "", mstrDocumentName, "action", False, "", False, False, False, False, "", Nothing)
            End If

            If mobjSpecFuns.RpError.Number Then
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                mobjError.Description += vbCrLf + rpLang("CblvCmpInstruction", 2, 4, 1, False, "", False) + _
                        vbCrLf + rXdU.GetInstructionWayInXDS(mobjInstrNode)

                CheckSelect = False
                Exit Function
            End If
            ' The third character of the completed expression is taken as the type character;
            ' CheckInstr reads it for set-value and passes it on to the count expression.
            mobjInstrElement.setAttribute("d-type-char", Mid(strExpress, 3, 1))

        Else 
            ' A set-value with a non-local select gets no type from completion, so d-type-char
            ' must already be on the element.
            If mstrInstrName = "set-value" And mobjInstrElement.getAttributeNode("d-type-char") Is Nothing Then
                strErrWord = rpLang("CblvCmpInstruction", 2, 5, 1, False, "", False)
                GoTo EndWithError
            End If
        End If

        CheckSelect = True 
        Exit Function

EndWithError:
        with mobjError
            .ClassName = "CblvCmpInstruction"
            .Description = rpLang("CblvCmpInstruction", 2, 6, 1, False, "", False) + mstrInstrName + _
            "." + vbCrLf + strErrWord + _
            vbCrLf + rpLang("CblvCmpInstruction", 2, 6, 2, False, "", False) + _
            vbCrLf + rXdU.GetInstructionWayInXDS(mobjInstrNode)
            .Number = 83
            .Reference = rXdU.GetSegmentWayInXDS(mobjInstrElement)
        End with

        CheckSelect = False
    End Function

	''' <summary>
	''' Rewrites an attribute, when present, with the form returned by PrepareExpression for the
	''' wanted type, passing blnInsertBrackets through. A missing attribute returns True unchanged;
	''' a SpecFuns error is adopted and returns False.
	''' </summary>
	Private Function CompleteAttrExpression(ByRef strAttributeName As String, ByRef blnInsertBrackets As Boolean, Optional ByRef blnSourceWordValid As Boolean = False, Optional ByRef strWantedType As String = "") As Boolean
        Dim strExpress As String
        Dim strPrepExpress As String

        If IsNothing(blnSourceWordValid) Then blnSourceWordValid = False
        If IsNothing(strWantedType) Then strWantedType = ""

        If HasAttribute(strAttributeName) Then

            strExpress = rpU.GetAttribute(mobjInstrElement, strAttributeName)

            strPrepExpress = mobjSpecFuns.PrepareExpression(strExpress, False, blnInsertBrackets, mobjMatchSegm, strAttributeName, "", mstrInterfaceName, mstrDocumentName, "", False, "", False, strWantedType, False, False, False, False, False, False, "", False)
            If mobjSpecFuns.RpError.Number Then
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                CompleteAttrExpression = False
                Exit Function
            End If

            mobjInstrElement.setAttribute(strAttributeName, strPrepExpress)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Resolves the select of with-context or for-each to the node the children will use as
    ''' context. An empty select keeps the current context. A path starting with "/" is looked up
    ''' from the content of the named document, and one starting with "." from the current context.
    ''' Any other start gives error 97 and no match gives 95 or 96; both return Nothing.
    ''' </summary>
    Private Function GetNewContextNode() As MSXML2.IXMLDOMNode
        Dim strSelAttr As String
        Dim strPrepExpress As String

        strSelAttr = Trim(mobjInstrElement.getAttribute("select"))
        If strSelAttr = "" Then 
            GetNewContextNode = mobjMatchSegm
            Exit Function
        End If

        strPrepExpress = mobjSpecFuns.RemoveSqaresFromExpression(strSelAttr)
        If mobjSpecFuns.RpError.Number Then
            mobjError.AdoptContent(mobjSpecFuns.RpError)

            With mobjError
                .ClassName = "CblvCmpInstruction"
                .Number = .Number
                .Description = .Description + vbCrLf + rpLang("CblvCmpInstruction", 2, 7, 1, False, "", False) + _
                        vbCrLf + rXdU.GetInstructionWayInXDS(mobjInstrNode)

                .ProcedureName = "GetNewContextNode"
                .Reference = rXdU.GetSegmentWayInXDS(mobjInstrNode)
            End With
            Exit Function
        End If

        ' The first character after square removal decides how the path is resolved.
        Select Case Left(strPrepExpress, 1)
            Case "/"

                GetNewContextNode = mobjMatchSegm.selectSingleNode(rXdU.XdsFinalDocRef + "[name='" + mstrDocumentName + "']/content" + rXdU.ConvertSimpRefToXDSPath(strPrepExpress, False))
                If GetNewContextNode Is Nothing Then
                    with mobjError
                        .ClassName = "CblvCmpInstruction"
                        .Description = rpLang("CblvCmpInstruction", 2, 8, 1, False, "", False) + strSelAttr + _
                            rpLang("CblvCmpInstruction", 2, 8, 2, False, "", False) + mstrInstrName + _
                            rpLang("CblvCmpInstruction", 2, 8, 3, False, "", False) + mstrDocumentName + _
                            rpLang("CblvCmpInstruction", 2, 8, 4, False, "", False) + vbCrLf + _
                            rpLang("CblvCmpInstruction", 2, 8, 5, False, "", False) + vbCrLf + _
                            rXdU.GetInstructionWayInXDS(mobjInstrNode)

                        .Number = 95 
                        .ProcedureName = "GetNewContextNode"
                        .Reference = rXdU.GetSegmentWayInXDS(mobjInstrNode)
                    End with
                    Exit Function
                End If

            Case "."
                GetNewContextNode = mobjMatchSegm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(strPrepExpress, False, False))
                If GetNewContextNode Is Nothing Then
                    with mobjError
                        .ClassName = "CblvCmpInstruction"
                        .Description = rpLang("CblvCmpInstruction", 2, 9, 1, False, "", False) + strSelAttr + _
                            rpLang("CblvCmpInstruction", 2, 9, 2, False, "", False) + mstrInstrName + _
                            rpLang("CblvCmpInstruction", 2, 9, 3, False, "", False) + mstrDocumentName + _
                            rpLang("CblvCmpInstruction", 2, 9, 4, False, "", False) + vbCrLf + _
                            rpLang("CblvCmpInstruction", 2, 9, 5, False, "", False) + vbCrLf + _
                            rXdU.GetInstructionWayInXDS(mobjInstrNode)

                        .Number = 96 
                        .Reference = rXdU.GetSegmentWayInXDS(mobjInstrNode)
                    End with
                    Exit Function
                End If


            Case Else
                with mobjError
                    .ClassName = "CblvCmpInstruction"
                    .Description = rpLang("CblvCmpInstruction", 2, 10, 1, False, "", False) + mstrInstrName + _
                        rpLang("CblvCmpInstruction", 2, 10, 2, False, "", False) + vbCrLf + _
                        rpLang("CblvCmpInstruction", 2, 10, 3, False, "", False) + vbCrLf + _
                        rXdU.GetInstructionWayInXDS(mobjInstrNode) + _
                        vbCrLf + rpLang("CblvCmpInstruction", 2, 10, 4, False, "", False) + vbCrLf + strSelAttr
                    .Number = 97
                    .ProcedureName = "GetNewContextNode"
                    .Reference = rXdU.GetSegmentWayInXDS(mobjInstrNode)
                End with

        End Select
    End Function

    ''' <summary>
    ''' Maps a select given in the interface's terms to the document path it stands for. The select
    ''' is resolved under the interface's services area when it starts with "/", or from the current
    ''' context when it starts with ".". The found node's xtake-from-way attribute is then converted
    ''' back to a reference. Conditions are refused (error 90), other first characters give 91, an
    ''' unmatched path gives 92 or 93, and every failure returns "".
    ''' </summary>
    Private Function RedirectSelect() As String
        Dim strExpress As String
        Dim nodSelect As MSXML2.IXMLDOMElement

        RedirectSelect = ""

        strExpress = mobjInstrElement.getAttribute("select")
        ' An empty select returns "" and sets no error.
        If strExpress = "" Then
            Exit Function
        End If

        strExpress = Trim(strExpress)

        If InStr(strExpress, "[") > 0 Then
            With mobjError
                .ClassName = "CblvCmpInstruction"
                .Description = rpLang("CblvCmpInstruction", 2, 11, 1, False, "", False) + vbCrLf + _
                    rpLang("CblvCmpInstruction", 2, 11, 2, False, "", False) + vbCrLf + _
                    rXdU.GetInstructionWayInXDS(mobjInstrNode) + vbCrLf + _
                    rpLang("CblvCmpInstruction", 2, 11, 3, False, "", False) + vbCrLf + _
                    strExpress

                .Number = 90 
                .ProcedureName = "RedirectSelect"
                .Reference = rXdU.GetSegmentWayInXDS(mobjInstrNode)
            End With

            RedirectSelect = ""
            Exit Function
        End If

        Select Case Left(strExpress, 1)
            Case "/"
                nodSelect = mobjMatchSegm.selectSingleNode(rXdU.XdsFinalDocRef + "[name='" + _
                    mstrDocumentName + "']/services/area[@name='" + mstrInterfaceName + "']" + _
                    rXdU.ConvertReferenceToXDSPath(strExpress, False, False))
                If nodSelect Is Nothing Then
                    with mobjError
                        .ClassName = "CblvCmpInstruction"
                        .Description = rpLang("CblvCmpInstruction", 3, 1, 1, False, "", False) + strExpress + _
                        rpLang("CblvCmpInstruction", 3, 1, 2, False, "", False) + mstrInterfaceName + _
                        rpLang("CblvCmpInstruction", 3, 1, 3, False, "", False) + mstrDocumentName + _
                        rpLang("CblvCmpInstruction", 3, 1, 4, False, "", False) + vbCrLf + _
                        rpLang("CblvCmpInstruction", 3, 1, 5, False, "", False) + vbCrLf + _
                        rXdU.GetInstructionWayInXDS(mobjInstrNode)

                        .Number = 92 
                        .ProcedureName = "RedirectSelect"
                        .Reference = rXdU.GetSegmentWayInXDS(mobjInstrNode)
                    End with
                    RedirectSelect = ""
                    Exit Function
                End If

            Case "."
                nodSelect = mobjMatchSegm.selectSingleNode( _
                    rXdU.ConvertReferenceToXDSPath(strExpress, False, False))
                If nodSelect Is Nothing Then
                    with mobjError
                        .ClassName = "CblvCmpInstruction"
                        .Description = rpLang("CblvCmpInstruction", 3, 2, 1, False, "", False) + strExpress + _
                        rpLang("CblvCmpInstruction", 3, 2, 2, False, "", False) + mstrInterfaceName + _
                        rpLang("CblvCmpInstruction", 3, 2, 3, False, "", False) + mstrDocumentName + _
                        rpLang("CblvCmpInstruction", 3, 2, 4, False, "", False) + vbCrLf + _
                        rpLang("CblvCmpInstruction", 3, 2, 5, False, "", False) + vbCrLf + _
                        rXdU.GetInstructionWayInXDS(mobjInstrNode)

                        .Number = 93 
                        .ProcedureName = "RedirectSelect"
                        .Reference = rXdU.GetSegmentWayInXDS(mobjInstrNode)
                    End with
                    RedirectSelect = ""
                    Exit Function
                End If

            Case Else
                with mobjError
                    .ClassName = "CblvCmpInstruction"
                    .Description = rpLang("CblvCmpInstruction", 3, 3, 1, False, "", False) + vbCrLf + _
                    rpLang("CblvCmpInstruction", 3, 3, 2, False, "", False) + vbCrLf + _
                    rXdU.GetInstructionWayInXDS(mobjInstrNode) + vbCrLf + _
                    rpLang("CblvCmpInstruction", 3, 3, 3, False, "", False) + vbCrLf + _
                    strExpress

                    .Number = 91
                    .ProcedureName = "RedirectSelect"
                    .Reference = rXdU.GetSegmentWayInXDS(mobjInstrNode)
                End with

                RedirectSelect = ""
                Exit Function
        End Select

        ' Reached only when nodSelect was found, since every other path exits above.
        RedirectSelect = rXdU.ConvertXDSPathToReference(nodSelect.getAttribute("xtake-from-way"))
    End Function

    ''' <summary>
    ''' True when the attribute exists, even if its value is empty.
    ''' </summary>
    Private Function HasAttribute(ByRef strAttributeName As String) As Boolean
        If mobjInstrNode.selectNodes("./@" + strAttributeName).length > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Read by callers after a False result; CheckInstr adopts a child's error from it.
    ''' </summary>
    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property

    Private Sub Class_Initialize_Renamed()
        mobjSpecFuns = rpCompleting.SpecFuns
    End Sub
    ''' <summary>
    ''' mobjError must exist before any check runs, since every failure path writes to it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mobjError = New CError
        Class_Initialize_Renamed()
    End Sub
End Class
