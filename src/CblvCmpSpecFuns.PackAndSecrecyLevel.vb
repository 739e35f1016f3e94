Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvCmpSpecFuns
	
	
	''' <summary>
	''' Returns True only when every check passes and all derived attributes are stored. On a raised
	''' error, mobjError gets number 245 and the result is False. A missing definition node also
	''' returns False.
	''' </summary>
	Public Function CheckPackElem(ByRef objPackElem As MSXML2.IXMLDOMElement) As Boolean
		Dim i As Short
		Dim objCheckDefNode As MSXML2.IXMLDOMElement
		Dim objNodeList As MSXML2.IXMLDOMNodeList
		Dim objNode As MSXML2.IXMLDOMNode
		Dim strMultiValue As String = ""
		Dim strParentValue As String = ""
		Dim strValues() As String
		Dim strValueArr() As String
		Dim strNdForceTxt As String
		Dim strParentNodeRefExpr As String = ""
		Dim strMultiNodeRef As String
		Dim appName As String
        Dim strParentAtt As String

        On Error GoTo ErrHandler

        mobjError.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objPackElem)
        If objPackElem Is Nothing Then
            Err.Raise(1, "", RpTransfer.rpLang("CblvCmpSpecFuns", 21, 11, 1, False, "", False))
        End If

        appName = RpTransfer.rpU.GetAttribute(objPackElem.parentNode, "application")
        strParentAtt = Trim(RpTransfer.rpU.GetAttribute(objPackElem, "document"))
        Dim sParentDoc As String = RpTransfer.rpU.GetAttribute(objPackElem.parentNode, "document")

        ' A blank document attribute is rewritten as empty, and the parent's document is used for
        ' the lookups. Lookups use the type key "application:document".
        If strParentAtt = "" Then
            objPackElem.setAttribute("document", "")
            strParentAtt = sParentDoc
        End If

        strNdForceTxt = RpTransfer.rpU.GetChildNdText(objPackElem.parentNode.parentNode, "name")
        If Not RpTransfer.rpSettings.AppSettings.AppTypesExistType(appName & ":" & strParentAtt) Then
            Err.Raise(1, "", RpTransfer.rpLang("CblvCmpSpecFuns", 22, 1, 1, False, "", False) & strParentAtt & RpTransfer.rpLang("CblvCmpSpecFuns", 22, 1, 2, False, "", False) & appName & RpTransfer.rpLang("CblvCmpSpecFuns", 22, 1, 3, False, "", False))
        End If
        objCheckDefNode = GetExternalAppDocDefNode(appName, strParentAtt, "", objPackElem.parentNode, Nothing, False)
        If objCheckDefNode Is Nothing Then Exit Function

        'first check parent-node-ref then multi-node-name and other source declarations than ones for multi page
        objNodeList = objPackElem.selectNodes("@*[name()='parent-node-ref' or name()='multi-node-ref' or name()='value-settings']")
        For Each objNode In objNodeList
            On Error GoTo ErrHandler
            'check attribute value must not be empty
            strMultiNodeRef = Trim(objNode.nodeValue)
            ' Empty attributes are removed from the element rather than validated.
            If strMultiNodeRef = "" Then
                'delete all empty attributes
                objPackElem.removeAttributeNode(objNode)
                GoTo nextPackElemAttrib
            End If
            With objNode
                strParentNodeRefExpr = .nodeValue
                Select Case .nodeName
                    Case "parent-node-ref", "multi-node-ref"
                        '1.1.2.2
                        'check whether source expression for parent node ref
                        'points to a free module line
                        'do not perform check for general value expression
                        If Left(.nodeValue, 1) <> "~" Then
                            'PrepareExpression is called by some other function too
                            'but only does check maximum source code security level
                            'for the standard application definitions. Therefore,
                            'display name of definition must be passed explicitely.
                            'In item to item transfer, it is the AppDocName, in
                            'package import, it is AppName:DocName of external appDefinitions.
                            'If user wants to print the exact value of a line, he would
                            'need to define the line in the application as write-protected,
                            'even if it is contained in the specific free user area. But
                            'when it is an entry property of the project combination without
                            'write-protected source field, the package author would lose control
                            'over what packages point to his combination.
                            'exactly this reason made us to implement the cmpSourceSecrecyLev
                            'parameter in the project-specific form definition
                            strParentNodeRefExpr = PrepareExpression(.nodeValue, True, False, objPackElem,
                                                                     .nodeName, appName & ":" & strParentAtt, "",
                                                                     strNdForceTxt, "document", True, "", False, "",
                                                                     False, True, False, False, False, False, "", False)
                            ' PrepareExpression reports failure through mobjError rather than
                            ' raising. Exiting here keeps its error instead of replacing it with
                            ' number 245.
                            If mobjError.Number <> 0 Then
                                On Error GoTo 0
                                Exit Function
                            End If
                            On Error GoTo ErrHandler
                            ' A prepared reference must split on "~" into exactly three parts,
                            ' begin with "~in", and have its second "~" followed by "aa". For
                            ' example "~inX~aaY" splits into "", "inX" and "aaY", so UBound is 2.
                            If UBound(Split(strParentNodeRefExpr, "~")) <> 2 OrElse
                               Left(strParentNodeRefExpr, 3) <> "~in" OrElse
                               Mid(strParentNodeRefExpr, InStr(2, strParentNodeRefExpr, "~"), 3) <> "~aa" Then
                                Err.Raise(1, "", RpTransfer.rpLang("CblvCmpSpecFuns", 22, 2, 1, False, "", False) & .nodeValue & RpTransfer.rpLang("CblvCmpSpecFuns", 22, 2, 2, False, "", False) & .nodeName & RpTransfer.rpLang("CblvCmpSpecFuns", 22, 2, 3, False, "", False))
                            End If
                        End If

                        ' Only the last prepared value of each kind is kept for the cross-check
                        ' below.
                        If .nodeName = "parent-node-ref" Then
                            strParentValue = strParentNodeRefExpr
                        Else
                            ' For multi-node-ref, the text after the second "~" and its "aa" is
                            ' resolved as a segment path. The repetition type of that segment must
                            ' be "user".
                            strMultiValue = strParentNodeRefExpr
                        End If

                        'further checks for multi-node-ref
                        If .nodeName = "multi-node-ref" Then
                            'check whether user defined or program defined multipage
                            If RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(RpTransfer.rXdU.SelectExternalSegment(
                                Mid(strParentNodeRefExpr, InStr(3, strParentNodeRefExpr, "~") + 3),
                                GetExternalAppDocDefNode(appName, strParentAtt, "", Nothing, Nothing, False),
                                objPackElem.parentNode, Nothing), "repetition"), "type", False) <> "user" Then
                                '1.1.2.2
                                Err.Raise(1, "", RpTransfer.rpLang("CblvCmpSpecFuns", 22, 3, 1, False, "", False))
                            End If
                        End If

                    Case "value-settings"
                        'check whether source expression for parent node ref
                        'points to a free module line
                        'do not perform check for general value expression
                        If Left(.nodeValue, 1) <> "~" Then
                            strValues = RpTransfer.rXdU.ApposSenseSplitingParts(strMultiNodeRef, ";", "")
                            ' Each ";"-separated part is prepared and checked on its own. The
                            ' parts are rejoined with "~~" afterwards.
                            For i = 0 To UBound(strValues)
                                strValues(i) = PrepareExpression(strValues(i), True, True, objPackElem,
                                                                 .nodeName, appName & ":" & strParentAtt, "",
                                                                 strNdForceTxt, "document", False, "", True, "",
                                                                 False, False, False, False, False, False, "", False)
                                ' Same as above, but the description gets a prefix first.
                                ' CheckPackElem stays False.
                                If mobjError.Number <> 0 Then
                                    mobjError.Description = RpTransfer.rpLang("CblvCmpSpecFuns", 22, 4, 1, False, "", False) & mobjError.Description
                                    Exit Function
                                End If
                                On Error GoTo ErrHandler
                                ' Each prepared part must begin with "~in" and split into at least
                                ' five fields, with field 2 starting with "a" and field 3 with
                                ' "eq". For example "~inX~aY~eqZ~W" gives UBound 4.
                                If strValues(i) = "" Or Left(strValues(i), 3) <> "~in" Then
                                    Err.Raise(1, "", RpTransfer.rpLang("CblvCmpSpecFuns", 22, 5, 1, False, "", False))
                                End If
                                strValueArr = Split(strValues(i), "~")
                                If UBound(strValueArr) < 4 Then
                                    Err.Raise(1, "", RpTransfer.rpLang("CblvCmpSpecFuns", 22, 6, 1, False, "", False))
                                End If
                                If Left(strValueArr(2), 1) <> "a" Then
                                    'appName
                                    Err.Raise(1, "", RpTransfer.rpLang("CblvCmpSpecFuns", 22, 7, 1, False, "", False))
                                End If
                                'equal sense by sense point
                                If Left(strValueArr(3), 2) <> "eq" Then
                                    Err.Raise(1, "", RpTransfer.rpLang("CblvCmpSpecFuns", 22, 8, 1, False, "", False))
                                End If
                            Next i
                            'join to single string again
                            strParentNodeRefExpr = Join(strValues, "~~")
                        End If

                End Select

                'assign value
                objPackElem.setAttribute(.nodeName, strParentNodeRefExpr)
            End With
nextPackElemAttrib:
        Next

        ' A multi-node-ref needs a parent-node-ref equal to it or starting with it. With multi
        ' "~inX~aaP", parent "~inX~aaP/Q" passes and "~inX~aaR" fails.
        If strMultiValue <> "" Then
            'check parent-node-ref
            If strParentValue = "" Then
                Err.Raise(1, "", RpTransfer.rpLang("CblvCmpSpecFuns", 22, 9, 1, False, "", False))
            ElseIf strParentValue <> strMultiValue And
                   Left(strParentValue, Len(strMultiValue)) <> strMultiValue Then
                Err.Raise(1, "", RpTransfer.rpLang("CblvCmpSpecFuns", 22, 10, 1, False, "", False))
            End If
        End If
        ' From here on errors are not caught locally. The Create functions report through
        ' mobjError, which is tested after each pair.
        On Error GoTo 0

        '1.1.2.2
        'like in item-to-item transfer, we do now establish the init section/secrecy and release section/secrecy
        'set package relevant secrecy level strings for segments found in package
        'set init-secrecy-lev and init-section and release-secrecy-lev and release-section in first append
        'loop (header segment normally first to be appended), so that missing
        'package values can be substituted from the header segment
        'otherwise they will be read as empty
        RpTransfer.rpU.SetFullAttribute(objPackElem, "secrecy-lev", CreateStrSecrecyLev(RpTransfer.rpU.GetChildNdText(objPackElem.parentNode, "secrecy-lev"), RpTransfer.rpU.GetAttribute(objPackElem, "secrecy-lev"), RpTransfer.rpSettings.AppSettings.InitDocumentSecrecyLev), False, False, 0)
        ' This must run after secrecy-lev is stored, because the section is built from the
        ' secrecy-lev attribute just written.
        RpTransfer.rpU.SetFullAttribute(objPackElem, "section", CreateStrSection(RpTransfer.rpU.GetChildNdText(objPackElem.parentNode, "section"), RpTransfer.rpU.GetAttribute(objPackElem, "section"), RpTransfer.rpSettings.AppSettings.InitDocumentSection, RpTransfer.rpU.GetAttribute(objPackElem, "secrecy-lev"), "", "", "", False, "", "", "", ""), False, False, 0)
        If mobjError.Number <> 0 Then Exit Function
        '1.1.1
        RpTransfer.rpU.SetFullAttribute(objPackElem, "release-level", CreateStrSecrecyLev("", RpTransfer.rpU.GetAttribute(objPackElem, "release-level"), ""), False, False, 0)
        ' Likewise, release-section reads the release-level written on the line before, so the two
        ' lines must stay in this order.
        RpTransfer.rpU.SetFullAttribute(objPackElem, "release-section", CreateStrSection("", RpTransfer.rpU.GetAttribute(objPackElem, "release-section"), "", RpTransfer.rpU.GetAttribute(objPackElem, "release-level"), "", "", "", False, "", "", "", ""), False, False, 0)
        If mobjError.Number <> 0 Then Exit Function
        RpTransfer.rpU.SetFullAttribute(objPackElem, "mode", CreateStrMappMode(RpTransfer.rpU.GetAttribute(objPackElem, "mode"), objPackElem), False, False, 0)
        ' The reference is cleared only on success, so a failure keeps it pointing at the failing
        ' segment.
        mobjError.Reference = ""

        CheckPackElem = True
        Exit Function

ErrHandler:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            ' The raised text is kept behind a fixed prefix so the inner cause stays visible.
            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 22, 11, 1, False, "", False) & Err.Description
            .Number = 245
            .ProcedureName = "CheckPackElem"
        End With
        On Error GoTo 0
    End Function
	
   
	''' <summary>
	''' Several ByRef arguments are changed for the caller. An empty parents attribute becomes "1".
	''' The segment attribute receives the combined levels. Source attribute and mechanism get their
	''' defaults.
	''' </summary>
	Public Function CreateStrSecrecyLev(ByRef strParentsAttribute As String, ByRef strSegmentAttribute As String, ByRef strInitValue As String, Optional ByRef strSourceAttribute As String = "", Optional ByRef strSourceMechanism As String = "", Optional strViewSrcAtt As String = "") As String
		'------------------------------------------------------------------------------------
		'this function is used to gather the secrecy-lev from package
		'elements and from document and section definitions in the app
		'definitions. It selects according to the hierarchy of elements.
		'as parameters you need to pass the segment attribute from
		'the segment in the package, the parent segment normally
		'identical to the segment element in the add instruction
		'and additionally init secrecy level at beginning of document
		'or at beginning of section. CreateStrSecrecyLev returns
		'maximum clearance levels
		'------------------------------------------------------------------------------------
		Dim strMaxClearanceLevels As String
		Dim strCreateStrSecLev As String
		Dim strSegAtt As String
		Dim isDocSecLev As Boolean

		'initialize return value
		strCreateStrSecLev = ""

		'1.0.3
		'set source attribute to none, if it did not contain any value,
		'set karma to own, if no source attribute is defined
		If IsNothing(strSourceAttribute) Then
			' Source defaults to "none" and mechanism to "own". Because "none" forces "own", the
			' source levels are merged only when a source is given with mechanism "foreign".
			strSourceAttribute = "none"
		End If

		If Trim(strSourceAttribute) = "" Then
			strSourceAttribute = "none"
		End If
		If IsNothing(strSourceMechanism) Then
			strSourceMechanism = "own"
		End If

		If Trim(strSourceMechanism) = "" Then
			strSourceMechanism = "own"
		End If
		If strSourceAttribute = "none" Then
			strSourceMechanism = "own"
		End If

		'a package attribute has not been passed to the function
		If strParentsAttribute = "" Then
			'in document initialization we need neither document definition
			'nor section definition
			isDocSecLev = True
			'set the secrecy level to 1,
			'that all other levels are considered from maxclearance levels
			strParentsAttribute = "1"
		End If

		'given maximum secrecy level of segment, if no package attribute
		'is defined, the strSegmentAttribute takes its place
		'with the parameter tracing of parents, this will
		'occur when the segment is one of the root
		strSegAtt = strSegmentAttribute
		' An empty segment attribute at document level takes the init value. Otherwise it takes
		' the parent's. If it is empty at document level with no init value, the result is "".
		Select Case strSegAtt
			Case ""
				If isDocSecLev Then
					If strInitValue <> "" Then
						strSegAtt = strInitValue
					Else
						'no command second parameter, no init secrecy
						'commandline second parameter, no parentsAttribute
						GoTo ExitFunction
					End If
				Else
					strSegAtt = strParentsAttribute
				End If
		End Select

		'2. this will occur, if the parent of the root segment
		'having time event "all"
		'this is not typical, used only for backward compatibility
		If strParentsAttribute = "" And strSegAtt = "" Then
			With mobjError
				.ClassName = "CblvCmpSpecFuns"
				.Description = RpTransfer.rpLang("CblvCmpSpecFuns", 23, 1, 1, False, "", False)
				.Number = 40
				.ProcedureName = "CreateStrSecrecyLev"
			End With
			Return strCreateStrSecLev
		End If


		' If SelectLevels fails, its error stays in mobjError. The segment attribute is then
		' returned unchanged and not written back.
		strMaxClearanceLevels = SelectLevels(strSegAtt, strParentsAttribute, False, False, 0)
		If mobjError.Number <> 0 Then
			strMaxClearanceLevels = strSegAtt
			'correct return value
		Else
			'reassign the segment attribute
			strSegmentAttribute = strMaxClearanceLevels

			'introduce the source information to the max clearance level
			If strSourceAttribute <> "none" And strSourceMechanism = "foreign" Then
				strMaxClearanceLevels = SelectLevels(strMaxClearanceLevels, strSourceAttribute, True, False, 0)
			End If
			'introduce "view source" attribute information
			If strViewSrcAtt <> "" Then
				' View-source levels are applied last, after any foreign source levels.
				strMaxClearanceLevels = SelectLevels(strMaxClearanceLevels, strViewSrcAtt, False, False, 0)
			End If
		End If

		Return strMaxClearanceLevels

ExitFunction:
		Return strCreateStrSecLev

	End Function
End Class
