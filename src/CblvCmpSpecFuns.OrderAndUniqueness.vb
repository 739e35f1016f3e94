Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Friend Class CblvCmpSpecFuns

    'Variables for completion

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Summary: This function sorts all children of an element, using the attribute
    '          'order', which can be issued for any child. The final order is 
    '          determined by this attribute, than the node on which the
    '          function is applied. For the elements belonging to it, their
    '          definitions will be used.
    Public Function SortChildrenByOrder(ByRef objParentNode As MSXML2.IXMLDOMNode) As Boolean
        Dim objNode As MSXML2.IXMLDOMNode
        Dim objAct As MSXML2.IXMLDOMElement
        Dim objActOld As MSXML2.IXMLDOMElement
        Dim objNewNode As MSXML2.IXMLDOMElement = Nothing
        Dim objActSelectOld As MSXML2.IXMLDOMElement
        Dim objActSelect As MSXML2.IXMLDOMElement
        Dim objRequestNodeList As MSXML2.IXMLDOMNodeList
        Dim objRequestNodeOrdListOld() As MSXML2.IXMLDOMElement
        Dim strOrderPosOld() As String
        Dim i As Short
        Dim strAttributeName As String
        Dim lngListEndOfAct As Long
        Dim lngItem As Long
        Dim intLevel As Short
        Dim blnSortingRest As Boolean
        Dim blnAtLeastOneBehindList As Boolean
        Dim lngCountChildren As Long

        ' A missing node, or a branch with no order attributes, counts as success, and names are
        ' then neither completed nor checked.
        If objParentNode Is Nothing Then
            SortChildrenByOrder = True
            Exit Function
        End If

        ' The count includes every child node, not only elements. It sets the number of slots.
        lngCountChildren = objParentNode.childNodes.length
        objRequestNodeList = objParentNode.selectNodes("./*[@order]")

        If objRequestNodeList.length > 0 Then
            ' A False result here leaves the error that the called check recorded in mobjError.
            ' This function then returns its default False.
            If CompleteNamesOnBranch(objParentNode) = False Then Exit Function
            If CheckUniqueNamesOnBranch(objParentNode) = False Then Exit Function

            'Redim for Sort of existing list
            ReDim strOrderPosOld(lngCountChildren - 1)
            blnAtLeastOneBehindList = False
            intLevel = 0
            'Find act in order-node, if order-node is on higher position 
            For Each objActSelectOld In objRequestNodeList
                strAttributeName = CStr(objActSelectOld.getAttribute("order"))
                ' An order value must be numeric, shorter than 5 characters and between 1 and
                ' 1023. Orders are 1-based, while the slots in strOrderPosOld are 0-based.
                If (IsNumeric(strAttributeName) And Len(strAttributeName) < 5) Then
                    i = CShort(strAttributeName)
                    If i > 0 And i < 1024 Then
                        If i - 1 > UBound(strOrderPosOld) Then ReDim Preserve strOrderPosOld(i - 1)
                        If strOrderPosOld(i - 1) = "" Then
                            strOrderPosOld(i - 1) = CStr(objActSelectOld.getAttribute("name"))
                        Else
                            strOrderPosOld(i - 1) = strOrderPosOld(i - 1) & "," & objActSelectOld.getAttribute("name")
                        End If
                        ' xinserted marks elements that already have a slot, so the fill pass
                        ' below does not pick them a second time.
                        objActSelectOld.setAttribute("xinserted", "")
                        objActSelectOld.removeAttribute("order")
                        If i > lngCountChildren Then blnAtLeastOneBehindList = True
                    Else
                        ' StopOnUnvalidOrder decides how a bad order value is handled. Either it
                        ' aborts with error 57, or the attribute is dropped and the element is
                        ' sorted like an unordered one.
                        If RpTransfer.rpSettings.AppSettings.StopOnUnvalidOrder Then
                            GoTo InvalidOrder
                        Else
                            objActSelectOld.removeAttribute("order")
                        End If
                    End If
                Else
                    If RpTransfer.rpSettings.AppSettings.StopOnUnvalidOrder Then
                        GoTo InvalidOrder
                    Else
                        objActSelectOld.removeAttribute("order")
                    End If
                End If
            Next
            If blnAtLeastOneBehindList = True Then
                'if at least one act is from the list behind the List, than move acts to the End of the List
                'due to that find start Of actions to be moved
                For i = lngCountChildren To UBound(strOrderPosOld)
                    If strOrderPosOld(i) <> "" Then
                        ' Order values beyond the child count are folded into the last slot,
                        ' keeping their relative order. Example: with 3 children, order 5 and
                        ' order 7 both end up in slot 2, after anything already there.
                        If strOrderPosOld(lngCountChildren - 1) = "" Then
                            strOrderPosOld(lngCountChildren - 1) = strOrderPosOld(i)
                        Else
                            strOrderPosOld(lngCountChildren - 1) = strOrderPosOld(lngCountChildren - 1) & "," & strOrderPosOld(i)
                        End If
                    End If
                Next
            End If

            ReDim objRequestNodeOrdListOld(lngCountChildren - 1)

            'Fill object Array
            For lngItem = 0 To lngCountChildren - 1
                If strOrderPosOld(lngItem) = "" Then
                    'When there is no element with this order, find elements without signing or with unmatching signing
                    blnSortingRest = False
                    lngListEndOfAct = lngCountChildren - 1
                    For i = 0 To lngCountChildren - 1
                        ' An empty slot takes the first element child, in document order, that has
                        ' not yet been marked with xinserted. This keeps unordered elements in
                        ' their original relative order.
                        If objParentNode.childNodes(i).nodeType = MSXML2.DOMNodeType.NODE_ELEMENT Then
                            If (IsDBNull(CType(objParentNode.childNodes(i), MSXML2.IXMLDOMElement).getAttribute("xinserted"))) Then
                                'Cannot be sorted yet
                                blnSortingRest = True
                                lngListEndOfAct = i
                                Exit For
                            End If
                        End If
                    Next
                    If blnSortingRest = True Then
                        ' lngItem - intLevel is the target index. intLevel rises by one for a slot
                        ' and falls by one per name placed, so k names for one order fill k
                        ' consecutive indices and push later slots back k-1. An empty slot with no
                        ' elements left pulls later slots forward. Example with 3 children, A and
                        ' B both order 1 and C unordered: A goes to 0, B to 1, and C goes to
                        ' 1-(-1)=2.
                        objRequestNodeOrdListOld(lngItem - intLevel) = CType(objParentNode.childNodes(lngListEndOfAct), MSXML2.IXMLDOMElement)
                        CType(objParentNode.childNodes(lngListEndOfAct), MSXML2.IXMLDOMElement).setAttribute("xinserted", "")
                    Else
                        'Nothing more to find, leave the loop
                        intLevel = intLevel + 1
                    End If
                Else
                    'At least one item with this order, starting filling here:
                    intLevel = intLevel + 1
                    ' Names sharing one order value are placed in the order their order attributes
                    ' were read. Example: "A,B" gives A then B.
                    Dim ac() As String = Split(strOrderPosOld(lngItem), ",")
                    For i = 0 To UBound(ac)
                        ' The lookup by name finds exactly one element only because
                        ' CheckUniqueNamesOnBranch has already rejected duplicate names on this
                        ' branch.
                        objActSelect = CType(objParentNode.selectSingleNode("./*[@name='" & ac(i) & "']"), MSXML2.IXMLDOMElement)
                        intLevel = intLevel - 1
                        objRequestNodeOrdListOld(lngItem - intLevel) = objActSelect
                        objActSelect.setAttribute("xinserted", "")
                    Next
                End If
            Next

            'Now read all acts from list in objRequestNodeOrdListOld
            For i = 0 To UBound(objRequestNodeOrdListOld)
                'prepare new act here
                objActOld = objRequestNodeOrdListOld(i)
                If objActOld Is Nothing Then Continue For
                ' appendChild always adds at the end, so appending the clones in array order and
                ' removing each original leaves the elements in the sorted order after any
                ' remaining non-element children. The temporary xinserted marker is removed from
                ' each clone.
                objNode = objActOld.cloneNode(True)
                objParentNode.appendChild(objNode)
                objParentNode.removeChild(objActOld)
                objNewNode = CType(objNode, MSXML2.IXMLDOMElement)
                objNewNode.removeAttribute("xinserted")
            Next
        End If
        SortChildrenByOrder = True

        Exit Function

        '--------------------------------- InvalidOrder -------------------------
InvalidOrder:

        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 42, 8) ' "Error in the order-attributes (usually double uses)"
            .Number = 57
            .ProcedureName = "SortChildrenByOrder"
        End With
        SortChildrenByOrder = False
        Exit Function

    End Function

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Summary: This function returns false if an element with the same name
    '          appears more than once in a branch.
    Public Function CheckUniqueNamesOnBranch(ByRef objParentNode As MSXML2.IXMLDOMNode) As Boolean

        Dim objRequestNodeList As MSXML2.IXMLDOMNodeList
        Dim objActSelect As MSXML2.IXMLDOMElement
        Dim strName As String

        ' Only child elements that have at least one attribute are checked. The action, check,
        ' mapp-to-app, mapp-to and lang elements are excluded.
        objRequestNodeList = objParentNode.selectNodes("*[@* and name()!='action' and name()!='check' and name()!='mapp-to-app' and name()!='mapp-to' and name()!='lang']")
        For Each objActSelect In objRequestNodeList
            ' CompleteName runs before the name is read, so the check compares the completed
            ' names.
            If CompleteName(objActSelect) = False Then Exit Function
            strName = CStr(objActSelect.getAttribute("name"))
            ' The check stops at the first duplicate name, so only one name is reported per call.
            If objParentNode.selectNodes("./*[@name='" & strName & "']").length > 1 Then
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 42, 9) & strName & RpTransfer.rpLang("CblvCmpSpecFuns", 42, 9, 2) & vbCrLf & RpTransfer.rpLang("CblvCmpSpecFuns", 42, 9, 3) & vbCrLf & RpTransfer.rpLang("CblvCmpSpecFuns", 42, 9, 4) & RpTransfer.rXdU.GetSegmentWayInXDS(objParentNode)
                    ' "The name : '" & strName & "' appears more than once in the context described in: " & vbCrLf & "appears more than once in XDS segment specified above"
                    '"Der Name: '" & strName & "' taucht mehrmals bei der unter angegebenen xds-Definition auf."
                    .Number = 57
                    .ProcedureName = "CheckUniqueNamesOnBranch"
                End With
                CheckUniqueNamesOnBranch = False
                Exit Function
            End If
        Next

        CheckUniqueNamesOnBranch = True
    End Function

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Summary: This function returns false if the select of the element has options
    '          with identical values
    Public Function CheckUniqueValuesInSelect(ByRef objElemElem As MSXML2.IXMLDOMNode) As Boolean
        Dim objRequestNodeList As MSXML2.IXMLDOMNodeList
        Dim objRequestNode As MSXML2.IXMLDOMElement
        Dim strValue As String
        Dim strDoubleUsed As String = ""

        objRequestNodeList = objElemElem.selectNodes("select/option[@value]")
        For Each objRequestNode In objRequestNodeList
            strValue = CStr(objRequestNode.getAttribute("value"))
            If objElemElem.selectNodes("select/option[@value='" & strValue & "']").length > 1 Then
                ' Every occurrence of a duplicated value is appended, so a value used twice
                ' appears twice in the list. Example: "a;a".
                strDoubleUsed = strDoubleUsed & (VB.IIf(strDoubleUsed = "", "", ";") & strValue)
            End If
        Next
        If strDoubleUsed <> "" Then
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 42, 12) & strDoubleUsed & RpTransfer.rpLang("CblvCmpSpecFuns", 42, 12, 2) & vbCrLf & RpTransfer.rpLang("CblvCmpSpecFuns", 42, 12, 3) & vbCrLf & RpTransfer.rpLang("CblvCmpSpecFuns", 42, 12, 4) & RpTransfer.rXdU.GetSegmentWayInXDS(objElemElem)
                .Number = 57
                .ProcedureName = "CheckUniqueValuesInSelect"
            End With
            CheckUniqueValuesInSelect = False
        Else
            CheckUniqueValuesInSelect = True
        End If
    End Function

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Summary: This function returns false if an element with the same short
    '          appears more than once in a branch.
    Public Function CheckUniqueShortOnBranch(ByRef objParentNode As MSXML2.IXMLDOMNode) As Boolean
        Dim objActSelect As MSXML2.IXMLDOMElement
        Dim strShort As String
        ' This index is a Short, so it only covers child lists of up to 32767 nodes.
        Dim lngItem As Short
        Dim strNewShort As String

        For lngItem = 0 To objParentNode.childNodes.length - 1
            If objParentNode.childNodes(lngItem).nodeType = MSXML2.DOMNodeType.NODE_ELEMENT Then
                objActSelect = CType(objParentNode.childNodes(lngItem), MSXML2.IXMLDOMElement)
                ' An element child without a short attribute is skipped.
                ' Children after it are still examined.
                If IsDBNull(objActSelect.getAttribute("short")) Then
                    ' nothing to compare for this child
                Else
                    strShort = CStr(objActSelect.getAttribute("short"))
                    If objParentNode.selectNodes("./*[@short='" & strShort & "']").length > 1 Then
                        'here an error is shown when 2 or more same short names are found in the scope of an element
                        If RpTransfer.rpSettings.AppSettings.StopOnDuplicateShort Then
                            With mobjError
                                .ClassName = "CblvCmpSpecFuns"
                                .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 42, 10) & strShort & RpTransfer.rpLang("CblvCmpSpecFuns", 42, 10, 2) & vbCrLf & RpTransfer.rpLang("CblvCmpSpecFuns", 42, 10, 3) & vbCrLf & RpTransfer.rpLang("CblvCmpSpecFuns", 42, 10, 4) & RpTransfer.rXdU.GetSegmentWayInXDS(objParentNode)
                                .Number = 75
                                .ProcedureName = "CheckUniqueShortOnBranch"
                            End With
                            Return False
                        Else
                            ' Instead of raising an error, the duplicate is renamed by appending
                            ' "x" and its child index until the name is unused. Example: "ab" at
                            ' index 3 becomes "abx3", or "abx3x3" if that is taken. Because only
                            ' the current element is renamed, the later duplicate keeps the
                            ' original short name.
                            strNewShort = objActSelect.getAttribute("short") & "x" & CStr(lngItem)
                            While objParentNode.selectNodes("./*[@short='" & strNewShort & "']").length > 0
                                strNewShort = strNewShort & "x" & CStr(lngItem)
                            End While
                            objActSelect.setAttribute("short", strNewShort)
                        End If
                    End If
                End If
            End If
        Next
        Return True
    End Function

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Summary: This sub adds the complete label (parent label / element label) of an
    '          element to the label list, or to the source label list if blnFrgn is set
    Private Sub AddElemLbl(ByRef objElm As MSXML2.IXMLDOMElement, Optional ByRef blnFrgn As Boolean = False)

        Dim strComplLbl As String

        ' The full label has the form "parent label / element label". Example: "Order / Date".
        strComplLbl = RpTransfer.rpU.GetAttribute(CType(objElm.parentNode, MSXML2.IXMLDOMElement), "label") & " / " & RpTransfer.rpU.GetAttribute(objElm, "label")
        If blnFrgn Then
            RpTransfer.rpU.AddStringToArray(mstrSrcLblList, strComplLbl, True, True)
        Else
            RpTransfer.rpU.AddStringToArray(mstrLblList, strComplLbl, True, True)
        End If
    End Sub

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function GetAndCheckSectNm(ByRef strSectionCode As String) As String
        Dim strSectionName As String

        strSectionName = RpTransfer.rXdU.GetSectionName(strSectionCode)

        ' "___di___" is returned unchanged without being validated.
        If strSectionName <> "___di___" Then
            If IsNameValid(strSectionName) = False Then
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 42, 11) & strSectionName & RpTransfer.rpLang("CblvCmpSpecFuns", 42, 11, 2)
                    '"Der letzte Name vor dem Sectioncode: '" & strSectionName & "' ist eine reservierter Name und kann daher nicht als Name der Section verwendet werden."
                    ' The last name before the sectioncode: '" & strSectionName & "' is a reserved name if replicator and cannot be used as sectionname"
                    .Number = 161
                    .ProcedureName = "GetAndCheckSectNm"
                End With
                ' On an invalid or undefined section name the result is the empty string and error
                ' 161 is set. Callers detect the failure through the empty result.
                strSectionName = ""
            Else
                If RpTransfer.rpCompleting.IsSectionNameDefined(strSectionName) = False Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 43, 1, 1) & strSectionName & RpTransfer.rpLang("CblvCmpSpecFuns", 43, 1, 2)
                        .Number = 161
                        .ProcedureName = "GetAndCheckSectNm"
                    End With
                    strSectionName = ""
                Else
                End If
            End If
        End If

        GetAndCheckSectNm = strSectionName

    End Function

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Summary: This function returns false if the element is not complete
    Public Function CompleteService(ByRef objServiceRootElement As MSXML2.IXMLDOMElement, ByRef blnGenerateError As Boolean) As Boolean
        Dim objServiceArea As _CblvCmpChild
        Dim strSegWay As String

        ' A segment that is already completed is not completed again and counts as complete.
        If WasSegmentCompleted(objServiceRootElement) Then
            CompleteService = True
            Exit Function
        End If

        objServiceArea = New CblvCmpArea
        objServiceArea.SetEl(objServiceRootElement)
        objServiceArea.Complete("service", "")
        ' Errors raised while completing the area are copied into the shared error object so the
        ' caller sees them.
        If objServiceArea.RpError.Number <> 0 Then
            mobjError.AdoptContent(objServiceArea.RpError)
            CompleteService = False
            Exit Function
        End If

        If objServiceArea.IsComplete = False Then
            ' When blnGenerateError is False, an incomplete service returns False without
            ' recording an error. This lets callers test completeness quietly.
            If blnGenerateError Then
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 43, 2, 1) & objServiceRootElement.getAttribute("name") & RpTransfer.rpLang("CblvCmpSpecFuns", 43, 2, 2) & RpTransfer.rXdU.GetOwnerDefName(objServiceRootElement) & RpTransfer.rpLang("CblvCmpSpecFuns", 43, 2, 3)
                    .Number = 103
                    .ProcedureName = "CompleteService"
                End With
            End If
            CompleteService = False
        Else
            CompleteService = True
        End If
    End Function

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Summary: Gets the segment by reference
    Public Function GetSegmentByReference(ByVal strReference As String, ByRef objStartSegmentElement As MSXML2.IXMLDOMElement, Optional ByVal strContext As String = "") As MSXML2.IXMLDOMElement
        Dim objObjectElement As MSXML2.IXMLDOMElement

        ' A missing or empty context is treated as "document".
        If IsNothing(strContext) Then strContext = "document"
        If strContext = "" Then strContext = "document"
        strReference = VB.Trim(strReference)
        ' A reference with a leading "/" is resolved inside the final document entry whose name
        ' matches the owner definition. It goes under content for the document context and under
        ' services for any other context.
        If Left(strReference, 1) = "/" Then 'Simplified call
            'Set strContext which cares the first absolute location
            If strContext = "document" Then
                strContext = "content"
            Else
                strContext = "services"
            End If
            objObjectElement = CType(objStartSegmentElement.selectSingleNode(RpTransfer.rXdU.XdsFinalDocRef & "[name='" & RpTransfer.rXdU.GetOwnerDefName(objStartSegmentElement) & "']/" & strContext & RpTransfer.rXdU.ConvertSimpRefToXDSPath(strReference)), MSXML2.IXMLDOMElement)
        Else
            objObjectElement = CType(objStartSegmentElement.selectSingleNode(RpTransfer.rXdU.ConvertReferenceToXDSPath(strReference)), MSXML2.IXMLDOMElement)
        End If
        ' This returns Nothing when the path matches no element.
        Return objObjectElement
    End Function


End Class
