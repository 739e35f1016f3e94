' Prepares the check rules of the merged final XDS and writes them into a new "prepared-cba"
' document. CompleteCBA is the public entry and returns the result of CompleteChecks.
' CompleteChecks walks each check under a DocumentDef's cba element: it fills default attributes
' and validates required ones, rewrites database references in "match" and "test" through
' ConvertDbRefForTheSubstElm, compiles the test expression, and copies the finished check under
' its DocumentDef in the output. Any error goes into mobjError and ends the run with False before
' saving. With Option Compare Text, the = , <> and Select Case string comparisons below ignore
' case.
Option Compare Text

Imports sellaVan.RpTransfer

Partial Friend Class CblvCmpDocumentDefs

    ''' <summary>
    ''' Copies a service area element into a new "interface" element under the "interfaces" list of
    ''' its grandparent, creating that list if needed. It returns False with error 104 when an
    ''' interface with the same "name" already exists. The duplicate check runs only when the list
    ''' already exists, since a new list holds no interfaces.
    ''' </summary>
    Private Function AppendInterface(ByRef objServiceAreaElement As MSXML2.IXMLDOMElement) As Boolean
        ' Checks whether the XDocumentDef has an "interfaces" element
        ' If no, creates it
        Dim objInterfacesElement As MSXML2.IXMLDOMNode
        With objServiceAreaElement.selectSingleNode("../..")
            If .selectNodes("interfaces").length < 1 Then
                objInterfacesElement = .appendChild(objServiceAreaElement.ownerDocument.createElement("interfaces"))
            Else
                If .selectNodes("interfaces/interface[@name='" & objServiceAreaElement.getAttribute("name") & "']").length > 0 Then
                    With mobjError
                        .ClassName = "CblvCmpDocumentDefs"
                        .Description = RpTransfer.rpLang("CblvCmpDocumentDefs", 6, 8, 1, False, "", False) & vbCrLf & rXdU.GetSegmentWayInXDS(objServiceAreaElement)
                        .Number = 104
                        .ProcedureName = "AppendInterface"
                    End With
                    Return False
                End If
                objInterfacesElement = .selectSingleNode("interfaces")
            End If
        End With
        Dim objInterfaceElement As MSXML2.IXMLDOMElement
        Dim objAttributeNode As MSXML2.IXMLDOMAttribute
        Dim objNode As MSXML2.IXMLDOMNode
        ' Attributes and child nodes are deep-cloned, so the source element stays where it is.
        objInterfaceElement = objInterfacesElement.appendChild(objServiceAreaElement.ownerDocument.createElement("interface"))
        For Each objAttributeNode In objServiceAreaElement.attributes()
            objInterfaceElement.setAttributeNode(objAttributeNode.cloneNode(True))
        Next
        For Each objNode In objServiceAreaElement.childNodes
            objInterfaceElement.appendChild(objNode.cloneNode(True))
        Next
        ' Replicating is needed
        Dim objNodeList As MSXML2.IXMLDOMNodeList
        Dim objElement As MSXML2.IXMLDOMElement
        ' Each element in the copy, the interface itself included, that carries an "x"-prefixed
        ' way attribute gets the same value under the unprefixed name. The prefixed attribute is
        ' kept.
        objNodeList = objInterfaceElement.selectNodes("descendant-or-self::*[@xtake-from-way]")
        For Each objElement In objNodeList
            objElement.setAttribute("take-from-way", objElement.getAttribute("xtake-from-way"))
        Next
        objNodeList = objInterfaceElement.selectNodes("descendant-or-self::*[@xjoin-from-way]")
        For Each objElement In objNodeList
            objElement.setAttribute("join-from-way", objElement.getAttribute("xjoin-from-way"))
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when CompleteChecks succeeds. Otherwise the implicit default False is
    ''' returned.
    ''' </summary>
    Public Function CompleteCBA() As Boolean
        'Completion of the commands
        If CompleteChecks() Then
            CompleteCBA = True
        End If
    End Function

    ''' <summary>
    ''' Returns True only after every check has been processed and the output document has saved.
    ''' Each GoTo A101 skips the save and leaves the return value at False.
    ''' </summary>
    Private Function CompleteChecks() As Boolean


        'Completion of the commands
        Dim objCheck As MSXML2.IXMLDOMElement
        Dim objdataset As MSXML2.IXMLDOMElement
        Dim objConfigSpec As MSXML2.IXMLDOMElement
        Dim objcba As MSXML2.IXMLDOMElement
        Dim objdatasetlist As MSXML2.IXMLDOMNodeList
        Dim objnodelist1 As MSXML2.IXMLDOMNodeList
        Dim objnodelist2 As MSXML2.IXMLDOMNodeList
        Dim objXMLDoc As CdatXML
        Dim CurrText As String
        Dim CurrSelect As String
        Dim parentabsref As String = ""
        Dim MatchSegment As MSXML2.IXMLDOMNode
        Dim test_ExprElementsArray() As String
        Dim test_ElementType As String
        Dim test_RelativeRef As Boolean
        Dim test_I As Long
        Dim test_LetterForFactors As String
        Dim testString As String
        Dim Changed As Boolean
        Dim WasError As Boolean
        Dim ToRemove As Boolean
        Dim TestForNone As Boolean

        CompleteChecks = False
        TestForNone = False

        objXMLDoc = New CdatXML

        ' So far we will check the commands against the "final" XDS for the 70th version.


        ' We complete the SDs of only those commands that have not yet been transferred to the base level

        objdatasetlist = mobjDatMergeXDS.DOM.selectNodes(rXdU.XdsFinalDocRef & RpTransfer.rpSettings.ConfigVer.UpdateCondition & "/cba/check")


        ' The output document gets one DocumentDef per configuration spec, in XDS order, before
        ' any check is processed. Specs without checks therefore still appear, with only their
        ' name.
        objXMLDoc.SetAsNew("devl-prepared-cba", "", "", 0, "", False)
        objXMLDoc.AppendNewDocElement("prepared-cba")

        objnodelist1 = mobjDatMergeXDS.DOM.selectNodes(rXdU.XdsFinalDocRef & RpTransfer.rpSettings.ConfigVer.UpdateCondition)

        For Each objConfigSpec In objnodelist1
            rpU.InsertElm(objXMLDoc.AppendNewElement("DocumentDef"), "name", False, Nothing, "", False).text = rpU.GetChildNdText(objConfigSpec, "name")
        Next

        Dim AbsProgressPercent As Single
        Dim CurrProgressPercent As Short
        Dim I As Integer


        I = 0
        CurrProgressPercent = 0

        ' The progress step per check is 100 divided by the count. With 3 checks the percents are
        ' 33, 67 and 100. With 300 checks the first one rounds to 0, so the wizard line is updated
        ' only when the rounded value rises. A count of 0 skips the loop entirely.
        If objdatasetlist.length = 0 Then AbsProgressPercent = 100 Else AbsProgressPercent = 100 / objdatasetlist.length
        For Each objcba In objdatasetlist
            I = I + 1
            Dim tempProgressPercent As Short
            tempProgressPercent = Math.Round(AbsProgressPercent * I, 0)
            If CurrProgressPercent < tempProgressPercent Then
                frmMain.WizardChangeLastItem(rpLang("CblvCmpDocumentDefs", 6, 9, 1, False, "", False) & CStr(tempProgressPercent) & "%")
                CurrProgressPercent = tempProgressPercent
            End If
            TestForNone = False
            WasError = False
            ' Changed is True only when the check has an "xtransfered" attribute whose value is
            ' not "true". When the attribute is missing, the reference rewriting below is skipped,
            ' but the rest of the completion still runs.
            Changed = Not (objcba.getAttributeNode("xtransfered") Is Nothing)
            If Changed Then Changed = objcba.getAttribute("xtransfered") <> "true"
            ' CurrSelect is the name of the check's grandparent DocumentDef. It is used for the
            ' compilation context and for grouping in the output.
            CurrSelect = rpU.GetChildNdText(objcba, "../../name")
            ' 1) We form a tree fragment that we will begin to process.
            If rpU.GetAttribute(objcba, "label") = "" Then
                ' The default label is a localized prefix followed by the check's position among
                ' sibling checks. The third check gets 2 preceding siblings, so its label ends in
                ' "3". Here + binds tighter than &, so the count is added before the
                ' concatenation.
                objcba.setAttribute("label", rpLang("CblvCmpDocumentDefs", 6, 10, 1, False, "", False) & " " & objcba.selectNodes("preceding-sibling::check").length + 1)
            End If

            If rpU.GetAttribute(objcba, "descr") = "" Then
                objcba.setAttribute("descr", "")
            End If


            ' CompleteCheckTypes handles the "on-change" and "on-save" attributes. A False result
            ' from it aborts the whole run.
            If CompleteCheckTypes("on-change", objcba) = False Then GoTo A101
            If CompleteCheckTypes("on-save", objcba) = False Then GoTo A101

            If objcba.getAttribute("on-change") = "none" Then TestForNone = True '19.06.2015 for onsave

            ' A check with both "on-change" and "on-save" set to "none" never fires, so it is
            ' rejected with error 107.
            If TestForNone And objcba.getAttribute("on-save") = "none" Then
                With mobjError
                    .ClassName = "CblvCmpDocumentDefs"
                    .Description = rpLang("CblvCmpDocumentDefs", 6, 11, 1, False, "", False) _
                    & rXdU.GetOwnerDefName(objcba, "") & "'."
                    .Number = 107
                    .ProcedureName = "CompleteChecks"
                    .Reference = rXdU.GetSegmentWayInXDS(objcba)
                    If .Reference <> "" And Not (objcba.getAttributeNode("label") Is Nothing) Then
                        .Reference = .Reference & "[@label='" & objcba.getAttribute("label") + "']"
                    End If
                End With
                GoTo A101
            End If
            ' Blank "interface" and "match" attributes are normalized to empty strings, so later
            ' reads find the attributes present.
            If Trim(rpU.GetAttribute(objcba, "interface")) = "" Then
                objcba.setAttribute("interface", "")
            End If
            If Trim(rpU.GetAttribute(objcba, "match")) = "" Then
                objcba.setAttribute("match", "")
            End If

            '  Make sure the "test" attribute is available
            If Trim(rpU.GetAttribute(objcba, "test")) = "" Then
                With mobjError
                    .ClassName = "CblvCmpDocumentDefs"
                    .Description = rpLang("CblvCmpDocumentDefs", 7, 1, 1, False, "", False) _
                                   & rXdU.GetOwnerDefName(objcba, "") & "'."
                    .Number = 106
                    .ProcedureName = "CompleteChecks"
                    .Reference = rXdU.GetSegmentWayInXDS(objcba)
                    If .Reference <> "" And Not (objcba.getAttributeNode("label") Is Nothing) Then
                        .Reference = .Reference & "[@label='" & objcba.getAttribute("label") + "']"
                    End If
                End With
                GoTo A101
            End If

            ' Check the correctness of references in the work with the master tables
            ' (the correctness of references to the line from which the data are taken and to the area in which
            '     there is a pointer)

            If Changed Then
                Dim t_element As String
                t_element = objcba.getAttribute("match")
                parentabsref = ""


                ' 1) For a case of pointers (target element) in the condition (attribute "match")
                Const SubStrElm As String = "~a-"

                If t_element <> "" Then

                    ' RecognizeExpression turns the match condition into its "~"-tokenized form.
                    ' The text after the first "~a-" is taken as the absolute database reference
                    ' of the target element.
                    t_element = mobjSpecFuns.RecognizeExpression(t_element, "match", False, False, False)

                    If mobjSpecFuns.RpError.Number <> 0 Then
                        mobjError.AdoptContent(mobjSpecFuns.RpError)
                        mobjError.Reference = rXdU.GetSegmentWayInXDS(objcba)
                        GoTo A101
                    End If

                    t_element = rpU.SubstrAfter(t_element, SubStrElm)
                    ' The raw absolute reference is kept in parentabsref so that relative "~r"
                    ' references in the test can be resolved against it below.
                    parentabsref = t_element

                    ' On success, "match" is replaced by the segment reference in the document
                    ' returned by ConvertDbRefForTheSubstElm.
                    t_element = ConvertDbRefForTheSubstElm(objcba, t_element)
                    If t_element = "" Then
                        ' An empty result without an error means the check was removed. Processing
                        ' moves on to the next check, and the file is still saved below.
                        If mobjError.Number > 0 Then GoTo A101
                        Continue For
                    Else
                        objcba.setAttribute("match", t_element)
                    End If


                End If

                ' 2) For the case of factors and original data in the conditions (attribute "tests")
                testString = CStr(objcba.getAttribute("test"))

                ' A test that already begins with "~" is treated as tokenized and is not
                ' recognized again.
                If Not rpU.StartsWith(testString, "~") Then
                    testString = mobjSpecFuns.RecognizeExpression(testString, "test", False, False, False)

                    If mobjSpecFuns.RpError.Number <> 0 Then
                        mobjError.AdoptContent(mobjSpecFuns.RpError)
                        mobjError.Reference = rXdU.GetSegmentWayInXDS(objcba)
                        GoTo A101
                    End If
                End If


                ' Index 0 holds the text before the first "~", so only the later pieces can be
                ' references. A piece "a-REF" yields "REF" as an absolute reference. A piece
                ' starting with "r" is joined to parentabsref first. Any other leading letter
                ' leaves the piece untouched.
                test_ExprElementsArray = Split(testString, "~")
                For test_I = 1 To UBound(test_ExprElementsArray)
                    test_LetterForFactors = Left(test_ExprElementsArray(test_I), 1)
                    If test_LetterForFactors = "a" Then
                        test_ElementType = Mid(test_ExprElementsArray(test_I), 3)
                        test_RelativeRef = False
                    ElseIf test_LetterForFactors = "r" Then
                        test_ElementType = rpU.JoinRelRefToAbs(parentabsref, Mid(test_ExprElementsArray(test_I), 3))
                        test_RelativeRef = True
                    Else
                        test_ElementType = ""
                        test_RelativeRef = False
                    End If

                    If test_ElementType <> "" Then
                        ' If a reference has no view in the content, the check is handled like the
                        ' match case. On error the run aborts. Otherwise the check is marked
                        ' "xto-remove", the loop stops, and the steps guarded by WasError are
                        ' skipped for it.
                        test_ElementType = ConvertDbRefForTheSubstElm(objcba, test_ElementType)
                        If test_ElementType = "" Then
                            If mobjError.Number > 0 Then GoTo A101
                            objcba.setAttribute("xto-remove", "true")
                            WasError = True
                            ToRemove = True
                            Exit For
                        Else
                            If test_RelativeRef Then
                                ' Relative references are made relative again, now against the
                                ' converted match reference in t_element. This keeps the "r"
                                ' pieces consistent with the rewritten "match".
                                test_ElementType = rpU.GetRelRefBetweenGnrl(t_element, test_ElementType)
                            End If
                            ' The first two characters, the kind letter and its separator, are
                            ' kept in front of the converted reference.
                            test_ExprElementsArray(test_I) = Left(test_ExprElementsArray(test_I), 2) & test_ElementType
                        End If
                    End If
                Next
                If Not WasError Then
                    ' The test is rewritten only when every reference converted. A partly
                    ' converted token list is never stored.
                    objcba.setAttribute("test", rpU.TranslateExpress(Join(test_ExprElementsArray, "~"), True, True))
                End If

                testString = ""
            End If

            ' A check whose test references failed is left out of the output document, and
            ' processing continues with the next check.
            If Not WasError Then


                ' Make sure the "message" attribute is present
                If Trim(rpU.GetAttribute(objcba, "message")) = "" Then
                    With mobjError
                        .ClassName = "CblvCmpDocumentDefs"
                        .Description = rpLang("CblvCmpDocumentDefs", 7, 2, 1, False, "", False) _
                        & rXdU.GetOwnerDefName(objcba, "") & "'."
                        .Number = 108
                        .ProcedureName = "CompleteChecks"
                        .Reference = rXdU.GetSegmentWayInXDS(objcba)
                        If .Reference <> "" And Not (objcba.getAttributeNode("label") Is Nothing) Then
                            .Reference = .Reference & "[@label='" & objcba.getAttribute("label") + "']"
                        End If
                    End With
                    CompleteChecks = False
                    GoTo A101
                End If

                ' 2) Add the attributes "release-level" and "release-section" to the command element
                objcba.setAttribute("release-level", mobjSpecFuns.CreateStrSecrecyLev("", rpU.GetAttribute(objcba, "release-level"), "", "", "", ""))
                ' This runs after release-level has been rewritten, so CreateStrSection receives
                ' the normalized release-level value.
                objcba.setAttribute("release-section", mobjSpecFuns.CreateStrSection("", rpU.GetAttribute(objcba, "release-section"), "", rpU.GetAttribute(objcba, "release-level"), "", "", "", False, "", "", "", ""))

                ' 3) We determine the match_segment to build the command SS
                MatchSegment = GetMatchSegment(objcba)
                If mobjError.Number <> 0 Then GoTo A101


                ' The compiled test is produced in the context of the match segment, the check's
                ' interface and the DocumentDef name. The "check-infl" marker argument is passed
                ' only when on-change is not "none".
                CurrText = mobjSpecFuns.PrepareExpression(objcba.getAttribute("test"),
                                                          False, True, MatchSegment, "test", "", objcba.getAttribute("interface"), CurrSelect, "action", False,
                                                          IIf(TestForNone, "", "check-infl"), False, "boolean", False, False, False, False, False, False, "", False)
                If mobjSpecFuns.RpError.Number <> 0 Then
                    mobjError.AdoptContent(mobjSpecFuns.RpError)
                    If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(objcba)
                    If mobjError.Reference <> "" And Not (objcba.getAttributeNode("label") Is Nothing) Then
                        mobjError.Reference = mobjError.Reference & "[@label='" & objcba.getAttribute("label") + "']"
                    End If
                    CompleteChecks = False
                    GoTo A101
                End If

                If Not TestForNone Then
                    ' Content elements whose "check-infl" attribute is present and not "true" each
                    ' become a "match-id" child of the check, holding the element's id and its
                    ' reference relative to the match segment. Each one is then set to "true", so
                    ' later checks in the same DocumentDef do not list it again.
                    objnodelist2 = objcba.selectNodes("../../content//element[@check-infl[.!='true']]")
                    For Each objdataset In objnodelist2
                        objCheck = rpU.InsertElm(objcba, "match-id", False, Nothing, "", False)
                        objCheck.text = rpU.GetAttribute(objdataset, "id")
                        objCheck.setAttribute("rel-ref", rXdU.GetRelRefBetween(objdataset, MatchSegment, "", ""))
                        objdataset.setAttribute("check-infl", "true")
                    Next
                End If

                If Not mobjSpecFuns.CheckLangSubstructures(objcba, Nothing) Then
                    mobjError.AdoptContent(mobjSpecFuns.RpError)
                    CompleteChecks = False
                    GoTo A101
                End If

                ' The compiled test replaces the source expression only after the language
                ' substructure check has passed. A JavaScript form is stored next to it.
                objcba.setAttribute("test", CurrText)
                objcba.setAttribute("test_js", rpU.TranslateExprToJS(CurrText, "check", ""))


                ' 6) Forming the CBA file

                objConfigSpec = objXMLDoc.SelectSingleNode("/*/DocumentDef[name='" & CurrSelect & "']")
                ' If the DocumentDef was not among those created at the start, it is added here.
                ' Its single cba child is created on first use.
                If objConfigSpec Is Nothing Then
                    objConfigSpec = objXMLDoc.AppendNewElement("DocumentDef")
                    rpU.InsertElm(objConfigSpec, "name", False, Nothing, "", False).text = CurrSelect
                End If
                Dim objCBANode As MSXML2.IXMLDOMElement
                objCBANode = objConfigSpec.selectSingleNode("cba")
                If objCBANode Is Nothing Then
                    objCBANode = rpU.InsertElm(objConfigSpec, "cba", False, Nothing, "", False)
                End If
                ' A deep clone is appended, so the check element itself stays in the merged XDS.
                objCBANode.appendChild(objcba.cloneNode(True))

            End If

            ' DoEvents lets the form repaint progress and register a stop request. A stop aborts
            ' the run without saving.
            System.Windows.Forms.Application.DoEvents()
            If rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(bdGenerateError007()) : GoTo A101
            End If
        Next objcba

        ' The save result sets the return value. A failed save copies the document's error into
        ' mobjError.
        If Not objXMLDoc.Save("", "", "", 0, "", False) Then
            mobjError.AdoptContent(objXMLDoc.RpError)
            CompleteChecks = False
        Else
            CompleteChecks = True
        End If

' All aborts jump here. CompleteChecks keeps the False value it was given at the start.
A101:

    End Function

    ''' <summary>
    ''' Looks up the element in the content of the nearest DocumentDef ancestor whose "view-of"
    ''' equals the given database reference. For a "check" element it returns that element's segment
    ''' reference. When nothing matches, "to-view-types" decides the outcome. "enabled" or empty
    ''' removes the element from its parent and returns "". "disabled" returns the reference
    ''' unchanged. Any other value sets error 977 and returns "". Callers tell removal from error by
    ''' checking mobjError.Number.
    ''' </summary>
    Public Function ConvertDbRefForTheSubstElm(ByRef objSubstrElement As MSXML2.IXMLDOMElement, ByRef strDbAbsRef As String) As String

        Dim objTargetElement As MSXML2.IXMLDOMElement

        ConvertDbRefForTheSubstElm = ""
        objTargetElement = objSubstrElement.selectSingleNode("ancestor::DocumentDef[1]/content//*[@view-of='" & strDbAbsRef & "']")

        If objTargetElement Is Nothing Then
            Select Case rpU.GetAttribute(objSubstrElement, "to-view-types")
                Case "enabled", ""
                    ' Because the parameter is ByRef, the caller's variable is given the node
                    ' returned by removeChild. It still refers to the now detached element.
                    objSubstrElement = objSubstrElement.parentNode.removeChild(objSubstrElement)
                    Exit Function
                Case "disabled"
                    ConvertDbRefForTheSubstElm = strDbAbsRef
                    Exit Function
                Case Else
                    With mobjError
                        .ClassName = "CblvCmpDocumentDefs"
                        .Description = rpLang("CblvCmpDocumentDefs", 7, 16, 1, False, "", False) _
                        & objSubstrElement.parentNode.nodeName & "/" & objSubstrElement.nodeName _
                        & rpLang("CblvCmpDocumentDefs", 7, 16, 2, False, "", False) & strDbAbsRef
                        .Number = 977
                        .ProcedureName = "CompleteChecks"
                        .Reference = rXdU.GetSegmentWayInXDS(objSubstrElement)
                        If .Reference <> "" And Not (objSubstrElement.getAttributeNode("label") Is Nothing) Then
                            .Reference = .Reference & "[@label='" & objSubstrElement.getAttribute("label") + "']"
                        End If
                    End With
                    Exit Function
            End Select
        End If
        ' When a target is found but the element is not a "check", the result stays "", just as in
        ' the removal case.
        If objSubstrElement.nodeName = "check" Then
            ConvertDbRefForTheSubstElm = rXdU.GetSegmentReferenceInDocument(objTargetElement)
        End If
    End Function

End Class
