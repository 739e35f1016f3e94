Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Partial Class CblvCmpDocumentDefs
	
	
	''' <summary>
	''' Normalises the check-type attribute named strAttrName on objCheckElm and writes it back. On
	''' any rejected value it fills mobjError, returns False and leaves the attribute unchanged.
	''' </summary>
	Private Function CompleteCheckTypes(ByRef strAttrName As String, ByRef objCheckElm As MSXML2.IXMLDOMElement) As Boolean
		Dim mstrCheckType As String
		Dim marrCheckAttr() As String
		
		mstrCheckType = RpTransfer.rpU.GetAttribute(objCheckElm, strAttrName)
		' The appended ":" guarantees at least two elements, so index 1 exists even without a
		' colon. For example, "stop" gives ("stop", "") and "action:x" gives ("action", "x", "").
		marrCheckAttr = VB.Split(mstrCheckType & ":", ":")
		marrCheckAttr(0) = Trim(VB.LCase(marrCheckAttr(0)))
		marrCheckAttr(1) = Trim(marrCheckAttr(1))
        Dim lcall As String = ""
        Select Case marrCheckAttr(0)
            Case ""
                mstrCheckType = "none"
            Case "none", "stop", "ask-stop", "ask-continue"
                mstrCheckType = marrCheckAttr(0)
            Case "info"
                mstrCheckType = marrCheckAttr(0)
            Case "action"
                If marrCheckAttr(1) = "" Then
                    lcall = RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 3, 1)
                    GoTo GenerateError
                Else
                    ' The target must be a sibling action whose name or file-name matches and
                    ' whose match is empty or absent. GetActionDocElm sets match to "" on actions
                    ' owned by the cba itself.
                    If objCheckElm.selectSingleNode("../action[(@name='" + marrCheckAttr(1) + "' or @file-name='" & marrCheckAttr(1) & "') and (@match='' or not(@match))]") Is Nothing Then
                        lcall = RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 4, 1)
                        GoTo GenerateError
                    Else
                        mstrCheckType = marrCheckAttr(0) & ":" & marrCheckAttr(1)
                    End If
                End If
            Case Else
                lcall = RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 5, 1)
                GoTo GenerateError
        End Select
        'Put value where it was read from
        objCheckElm.setAttribute(strAttrName, mstrCheckType)
        CompleteCheckTypes = True
        Exit Function
GenerateError:
        With mobjError
            .ClassName = "CblvCmpDocumentDefs"
            ' On every error path mstrCheckType still holds the raw value read from the attribute,
            ' so the message shows what the user wrote.
            .Description = RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 6, 1) + mstrCheckType +
            RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 6, 2) + strAttrName +
            RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 6, 3) + lcall +
            RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 6, 4)
            .Number = 147
            .ProcedureName = "CompleteCheckTypes"
        End With
    End Function

	
    ''' <summary>
    ''' Loads and completes every action referenced by file-name, checks argument lists, checks name
    ''' uniqueness per cba, then checks each instruction. It returns False with mobjError filled on
    ''' failure or when the wizard is stopped.
    ''' </summary>
    Public Function CompleteActions(ByRef objWithXds As CdatXDS, Optional ByRef blnReloadFiles As Boolean = False) As Boolean
        Dim objInstruction As CblvCmpInstruction

        Dim objActionList As MSXML2.IXMLDOMNodeList
        Dim objCbaList As MSXML2.IXMLDOMNodeList
        Dim objCbaElm As MSXML2.IXMLDOMNode
        Dim objActionElm As MSXML2.IXMLDOMElement
        Dim objActionDocElm As MSXML2.IXMLDOMElement
        Dim objInstruction_Element As MSXML2.IXMLDOMNode
        Dim strInterfaceValue As String
        Dim strDocName As String
        Dim objMatchNode As MSXML2.IXMLDOMNode

        Dim marrArguments(-1) As String
        Dim mstrError As String
        Dim marrDocArguments() As String
        Dim mblnArguments As Boolean
        Dim mintArguments As Short

        'If necessary, delete all actions not owned by other script file (action node has no owner-cba attribute).
        If blnReloadFiles Then
            ' On reload, only actions copied in for links elsewhere (cba-owner not "true") are
            ' dropped. GetActionDocElm then finds no element with children and reloads them from
            ' file.
            objActionList = objWithXds.SelectNodes(RpTransfer.rXdU.XdsFinalDocRef & "/cba/action[not(@cba-owner[.='true'])]")
            For Each objActionElm In objActionList
                objActionElm.parentNode.removeChild(objActionElm)
            Next
        End If

        'Add calls to other documents and completade the contents in all actions.
        objActionList = objWithXds.SelectNodes(RpTransfer.rXdU.XdsFinalDocRef & "/*[name()='content' or name()='cba']//action[@file-name]")
        For Each objActionElm In objActionList
            ' objActionElm is passed ByRef. When the link sits directly in a cba, it comes back as
            ' the loaded definition element, and later reads and error locations use that element.
            objActionDocElm = Me.GetActionDocElm(objActionElm)
            'Complete the action-defining document (where the action is defined but not used)
            If mobjError.Number <> 0 Then GoTo CompleteActionExit
            frmMain.WizardChangeLastItem(RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 7, 1) + RpTransfer.rXdU.GetOwnerDefName(objActionDocElm, ""))
            'Properly name the label and desc attributes if the action description is not complete
            If RpTransfer.rpU.GetAttribute(objActionDocElm, "label") = "" Then objActionDocElm.setAttribute("label", RpTransfer.rpU.GetAttribute(objActionElm, "label"))
            ' This must follow the label default above, because the description is built from the
            ' label that may have just been filled.
            If RpTransfer.rpU.GetAttribute(objActionDocElm, "descr") = "" Then objActionDocElm.setAttribute("descr", RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 8, 1) & RpTransfer.rpU.GetAttribute(objActionDocElm, "label"))
            'Add default icon value
            If RpTransfer.rpU.GetAttribute(objActionDocElm, "icon") = "" Then objActionDocElm.setAttribute("icon", RpTransfer.rpSettings.AppSettings.InitActionIcon)
            'Add note-edit-histiory attribute if it has not been specified
            If RpTransfer.rpU.GetAttribute(objActionDocElm, "note-edit-histiory") = "" Then
                objActionDocElm.setAttribute("note-edit-histiory", "true")
            End If
            'Add trigger attribute if it has not been specified
            If RpTransfer.rpU.GetAttribute(objActionDocElm, "trigger") = "" Then objActionDocElm.setAttribute("trigger", "button")
            'Add secrecy-lev attribute if it has not been specified
            If RpTransfer.rpU.GetAttribute(objActionDocElm, "secrecy-lev") = "" Then objActionDocElm.setAttribute("secrecy-lev", "")
            'Add icon attribute if it has not been specified
            If RpTransfer.rpU.GetAttribute(objActionDocElm, "icon") = "" Then objActionDocElm.setAttribute("icon", "action.png")
            'Add section attribute if it has not been specified
            If RpTransfer.rpU.GetAttribute(objActionDocElm, "section") = "" Then objActionDocElm.setAttribute("section", "")
            'Check that list of arguments in link and in referenced file are equivalent.
            If Trim(RpTransfer.rpU.GetAttribute(objActionDocElm, "arguments")) = "" Then
                'Won´t need any arguments
                If RpTransfer.rpU.GetAttribute(objActionElm, "arguments") <> "" Then
                    'Arguments inexistent in definition and existent in link. Arguments lack.
                    mstrError = RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 9, 1)
                    GoTo CompleteActionError
                Else
                    'Doesn´t need arguments. Nothing else to put.
                End If
            Else
                If RpTransfer.rpU.GetAttribute(objActionElm, "arguments") = "" Then
                    'Doesn´t have any argument in link
                    mblnArguments = False
                Else
                    ' Link arguments are separated by "~x" and definition arguments by ",". The
                    ' first letter of each entry gives its type.
                    marrArguments = VB.Split(RpTransfer.rpU.GetAttribute(objActionElm, "arguments"), "~x")
                    mblnArguments = True
                End If
                'Splitting at the action declaration file
                marrDocArguments = VB.Split(RpTransfer.rpU.GetAttribute(objActionDocElm, "arguments"), ",")
                ' When the link has no arguments, neither list is checked or rewritten.
                If mblnArguments Then
                    ' For example, link "s~va~xn~vn1" has UBound 1 and definition "sName" has
                    ' UBound 0, so this is rejected.
                    If UBound(marrArguments) > UBound(marrDocArguments) Then
                        'There are more arguments in the link than in the document
                        mstrError = RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 10, 1)
                        GoTo CompleteActionError
                    End If
                    For mintArguments = 0 To UBound(marrDocArguments)
                        'An empty value is not allowed
                        marrDocArguments(mintArguments) = Trim(marrDocArguments(mintArguments))
                        If marrDocArguments(mintArguments) = "" Then
                            'An argument of a value of type s is needed. s, n, d, t or b following the q-name must be specified.
                            mstrError = RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 11, 1)
                            GoTo CompleteActionError
                        End If
                        'Check that value is a valid q-name
                        If Not RpTransfer.rpU.IsItValidQName(marrDocArguments(mintArguments), False, False, False) Then
                            'ERROR: Argument {0} is not a valid q-name. In action {1}.
                            mstrError = RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 12, 1) & marrDocArguments(mintArguments) & RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 12, 2) & objActionElm.getAttribute("file-name") + RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 12, 3)
                            GoTo CompleteActionError
                        End If
                        ' Option Compare Text makes this case-insensitive, so "Sname" is accepted
                        ' as type s.
                        Select Case VB.Left(marrDocArguments(mintArguments), 1)
                            Case "s", "n", "d", "t", "b"
                                'Argument can be specified by a previous document
                            Case Else
                                'Argument of unsupported type. s, n, d, t or b following the q-name must be specified.
                                mstrError = RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 13, 1) & marrDocArguments(mintArguments) & RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 13, 2) & objActionElm.getAttribute("file-name") + RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 13, 3)
                                GoTo CompleteActionError
                        End Select
                        ' Missing trailing link values get defaults. With definition
                        ' "sName,nCount" and link "s~vabc", index 1 becomes "n~vn0", and the link
                        ' is written back as "s~vabc~xn~vn0".
                        If UBound(marrArguments) < mintArguments Then
                            'There is no value in the link for this argument in the argument definition file
                            'Check that the rest of the arguments can be filled
                            ReDim Preserve marrArguments(mintArguments)
                            Select Case VB.Left(marrDocArguments(mintArguments), 1)
                                Case "n" : marrArguments(mintArguments) = "n~vn0"
                                Case "b" : marrArguments(mintArguments) = "b~vf"
                                Case Else : marrArguments(mintArguments) = VB.Left(marrDocArguments(mintArguments), 1) & "~vs"
                            End Select
                        Else
                            'Both link and definition file have an argument in this position. Check that they are of the same type
                            If VB.Left(marrDocArguments(mintArguments), 1) <> VB.Left(marrArguments(mintArguments), 1) Then
                                mstrError = RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 14, 1) & marrDocArguments(mintArguments) & "."
                                GoTo CompleteActionError
                            End If
                        End If
                    Next mintArguments
                    ' Both lists are written back: the link with its defaults filled in, and the
                    ' definition with its names trimmed.
                    objActionElm.setAttribute("arguments", Join(marrArguments, "~x"))
                    objActionDocElm.setAttribute("arguments", Join(marrDocArguments, ","))
                End If
            End If

            objActionDocElm.setAttribute("trigger", Trim(VB.LCase(RpTransfer.rpU.GetAttribute(objActionDocElm, "trigger"))))
            objActionDocElm.setAttribute("note-edit-histiory", Trim(VB.LCase(RpTransfer.rpU.GetAttribute(objActionDocElm, "note-edit-histiory"))))
        Next

        'Check that all actions are unique in the same branch
        objCbaList = objWithXds.SelectNodes(RpTransfer.rXdU.XdsFinalDocRef & "/cba")
        For Each objCbaElm In objCbaList
            ' This runs after all definitions have been appended, so loaded actions take part in
            ' the uniqueness check.
            If mobjSpecFuns.CheckUniqueNamesOnBranch(objCbaElm) = False Then
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                CompleteActions = False
                GoTo CompleteActionExit
            End If
        Next objCbaElm

        For Each objActionDocElm In objWithXds.SelectNodes(RpTransfer.rXdU.XdsFinalDocRef & "/cba/action")
            strInterfaceValue = GetAttribute(objActionDocElm, "interface")
            ' Each cba's parent must have a name child; otherwise .text is read from Nothing.
            strDocName = objActionDocElm.selectSingleNode("../../name").text
            frmMain.WizardChangeLastItem(RpTransfer.rpLang("CblvCmpDocumentDefs", 7, 15, 1) + strDocName)
            'When an error ocurres inside de sub, return is exit sub (not GoTo line)
            objMatchNode = GetMatchSegment(objActionDocElm)
            If mobjError.Number <> 0 Then GoTo CompleteActionExit
            ' One instruction object is reused for all child elements of this action through
            ' SetContent.
            objInstruction = New CblvCmpInstruction
            For Each objInstruction_Element In objActionDocElm.childNodes
                If objInstruction_Element.nodeType = MSXML2.DOMNodeType.NODE_ELEMENT Then
                    objInstruction.SetContent(objInstruction_Element, objMatchNode, strInterfaceValue, strDocName)
                    If Not objInstruction.CheckInstr() Then
                        mobjError.AdoptContent(objInstruction.RpError)
                        CompleteActions = False
                        GoTo CompleteActionExit
                    End If
                End If
            Next objInstruction_Element
            ' This lets the wizard's stop request be processed. Stopping is only checked between
            ' actions, and it leaves the result False.
            System.Windows.Forms.Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                GoTo CompleteActionExit
            End If
        Next
        frmMain.WizardChangeLastItem(RpTransfer.rpLang("CblvCmpDocumentDefs", 8, 1, 1))
        CompleteActions = True
        GoTo CompleteActionExit

CompleteActionError:
        With mobjError
            .ClassName = "CblvCmpDocumentDefs"
            .Description = RpTransfer.rpLang("CblvCmpDocumentDefs", 8, 2, 1) + mstrError +
            vbCrLf + RpTransfer.rpLang("CblvCmpDocumentDefs", 8, 2, 2) + RpTransfer.rXdU.GetSegmentReferenceInDocument(objActionElm)
            .ProcedureName = "CompleteActions"
            .Number = 187
        End With
CompleteActionExit:
    End Function

	
	''' <summary>
	''' Returns the action-defining element in the owner branch's cba, loading it from file if
	''' needed, and marks how it is linked. On a load failure it sets mobjError and returns Nothing.
	''' </summary>
	Private Function GetActionDocElm(ByRef objActionElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
		Dim objBranchElm As MSXML2.IXMLDOMElement
		Dim objActionDocElm As MSXML2.IXMLDOMElement
		Dim objBContentList As MSXML2.IXMLDOMElement
		Dim mstrFileName As String
		Dim mstrCbaName As String
		Dim mobjWizardDocs As New CdatXML
		Dim n As MSXML2.IXMLDOMNode
		
		objBranchElm = RpTransfer.rXdU.GetOwnerDefNode(objActionElm, False)
		mstrFileName = objActionElm.getAttribute("file-name")
		' Public actions load from "_independent"; others load from the branch named by the
		' owner's name child.
		mstrCbaName = "_independent"
		If Trim(VB.LCase(RpTransfer.rpU.GetAttribute(objActionElm, "public"))) <> "true" Then
			mstrCbaName = RpTransfer.rpU.GetChildNdText(objBranchElm, "name")
		End If
		'Check if the action was necessary in a previous use and is not available
		objActionDocElm = objBranchElm.selectSingleNode("cba/action[@name='" & mstrFileName & "' and ./*]")
		If objActionDocElm Is Nothing Then
			objBContentList = objBranchElm.selectSingleNode("cba")
			If objBContentList Is Nothing Then
				objBContentList = RpTransfer.rpU.InsertElm(objBranchElm, "cba", False, Nothing, "", False)
			End If
			If Not mobjWizardDocs.Load("sh-doc-action", "", mstrCbaName, , mstrFileName, False) Then
				mobjError.AdoptContent(mobjWizardDocs.RpError)
				GoTo GetActionElmError
			End If
			' The loaded document's root element becomes a child of this branch's cba.
			objActionDocElm = objBContentList.appendChild(mobjWizardDocs.DocumentElement)
		End If
		' A link placed directly in a cba is merged into the definition: its attributes other than
		' file-name are copied over and the link itself is removed. The element is then marked as
		' owned (cba-owner "true") so a reload keeps it.
		If objActionElm.parentNode.nodeName = "cba" Then
			For Each n In objActionElm.selectNodes("@*[name()!='file-name']")
				objActionDocElm.setAttribute(n.nodeName, n.text)
			Next n
			objActionElm.parentNode.removeChild(objActionElm)
			objActionElm = objActionDocElm
			objActionDocElm.setAttribute("match", "")
			objActionDocElm.setAttribute("public", VB.IIf(mstrCbaName = "_independent", "true", "false"))
			objActionDocElm.setAttribute("cba-owner", "true")
		ElseIf RpTransfer.rpU.GetAttribute(objActionDocElm, "cba-owner") <> "true" Then
			' A link inside content keeps its own node. A definition the cba does not own records
			' the link's parent as match and is marked not owned, so a reload removes it.
			objActionDocElm.setAttribute("match", RpTransfer.rXdU.GetSegmentReferenceInDocument(objActionElm.parentNode))
			objActionDocElm.setAttribute("public", VB.IIf(RpTransfer.rpU.ConvertToBoolean(RpTransfer.rpU.GetAttribute(objActionElm, "public")), "true", "false"))
			objActionDocElm.setAttribute("cba-owner", "false")
		End If
		' Setting name to the file name lets the lookup above find this definition for later
		' links.
		objActionDocElm.setAttribute("name", mstrFileName)
GetActionElmError:
		GetActionDocElm = objActionDocElm
	End Function
	
	
End Class
