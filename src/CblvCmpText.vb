Option Compare Text

Friend Class CblvCmpText
    Implements _CblvCmpChild

    Private mobjTextElm As MSXML2.IXMLDOMElement
    Private mobjParentElement As MSXML2.IXMLDOMElement
    Private mobjError As CError
    Private mblnWasSet As Boolean
    Private mblnIsComplete As Boolean
    Private mblnWasAnythingCompleted As Boolean
    Private mstrSegmentContext As String
    Private mobjSpecFuns As CblvCmpSpecFuns
    ''' <summary>
    ''' The listed service attributes are removed regardless of the flags. On Error Resume Next lets
    ''' a failed removal pass without stopping the others.
    ''' </summary>
    Private Sub _CblvCmpChild_ClearServiceAttributes(ByRef blnClearUncommmon As Boolean, ByRef blnClearCommon As Boolean, ByRef blnClearTakeFrom As Boolean, Optional ByRef blnClearInheritService As Boolean = False) Implements _CblvCmpChild.ClearServiceAttributes
        'Clears service attributes in block attribute MSXML2.IXMLDOMElement.
        On Error Resume Next
        'regardless of parametres values, these attributes should be propagated form lower level element 
        'to higher level block:
        mobjTextElm.removeAttribute("xattr-completed")
        mobjTextElm.removeAttribute("xcompleted")
        mobjTextElm.removeAttribute("xinserted")
        mobjTextElm.removeAttribute("xparam-completed")
        mobjTextElm.removeAttribute("xreference-to-service")
        mobjTextElm.removeAttribute("xsource-way")
        mobjTextElm.removeAttribute("xwritten-source")
        mobjTextElm.removeAttribute("xwritten-view-of")
        mobjTextElm.removeAttribute("xtake-from-way")
        mobjTextElm.removeAttribute("xjoin-from-way")
        On Error GoTo 0
        If blnClearUncommmon Then
            On Error Resume Next
            mobjTextElm.removeAttribute("concept")
            On Error GoTo 0
        End If
        If blnClearCommon Then
            On Error Resume Next
            mobjTextElm.removeAttribute("appear-if")
            mobjTextElm.removeAttribute("edit-if")
            mobjTextElm.removeAttribute("export-if")
            mobjTextElm.removeAttribute("order")
            mobjTextElm.removeAttribute("style")
            On Error GoTo 0
        End If
        If blnClearTakeFrom Then
            On Error Resume Next
            mobjTextElm.removeAttribute("take-from")
            On Error GoTo 0
        End If
    End Sub
    Private Sub _CblvCmpChild_Complete(ByRef strSegmentContext As String, Optional ByRef strNothing As String = "") Implements _CblvCmpChild.Complete
        'strSegmentContext "document", "block", "service"
        'strNothing = not used, rudiment
        mstrSegmentContext = strSegmentContext
        ' Complete does nothing until SetEl has supplied the element, so IsComplete stays at its
        ' earlier value.
        If mblnWasSet = False Then Exit Sub
        ' Checking for DBNull first matters because getAttribute returns DBNull when the attribute
        ' is absent, and comparing that to "true" would fail. An item already marked completed
        ' counts as complete, but WasAnythingCompleted is False because this call changed nothing.
        If IsDBNull(mobjTextElm.getAttribute("xcompleted")) Then
        ElseIf mobjTextElm.getAttribute("xcompleted") = "true" Then
            mblnIsComplete = True
            mblnWasAnythingCompleted = False
            Exit Sub
        End If
        '''''''''''''''''''''''''''''''''''
        If mstrSegmentContext <> "service" Then
            'checks whether updating of language substructures 
            'on substructure elements will be or not allowed
            If Not mobjSpecFuns.CheckLangSubstructures(mobjTextElm, Nothing) Then
                'If returns True then updating is verified and can be carried out for such kind of elements;
                'if returns False then updating is disabled and no further actions will be allowed.
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                ' Here xcompleted is left unset, so a later Complete call will run the whole check
                ' again.
                mblnIsComplete = False
                Exit Sub
            End If
        End If
        '''''''''''''''''''''''''''''''''''
        If CompleteAttributes() = True Then
            mblnIsComplete = True
            mblnWasAnythingCompleted = True
            ' Writing xcompleted makes any later Complete call on this element return early at the
            ' check above.
            mobjTextElm.setAttribute("xcompleted", "true")
        End If
    End Sub
    Private Function CompleteAttributes() As Boolean
        Const PR_COMPLETE_ATTRIBUTES As String = "CompleteAttributes"
        Dim objTextElmRelatedSegment As MSXML2.IXMLDOMElement
        Dim strSecrecyLevAttr As String

        objTextElmRelatedSegment = mobjTextElm.parentNode

        ''''''''''''''''''''''''''''''''''''''''''''''''
        'name:
        mobjSpecFuns.CompleteName(mobjTextElm)

        ''''''''''''''''''''''''''''''''''''''''''''''''
        If mstrSegmentContext = "service" Then
            'take form way:
            rpU.SetFullAttribute(mobjTextElm, "take-from", mobjSpecFuns.CreateStrTakeFrom(mobjTextElm), False, False, 0)
            ' Each step checks the shared error number, so the first failure skips every attribute
            ' after it.
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo catch0
            End If
            'join form way:
            If mobjSpecFuns.CreateAttrXTakeFormWay(mobjTextElm) = False Then
                'sets internal leading to "node(s) with multiple objects [multiNode(1)]" error 
                'or no actions appropriate [sets nothing]:
                GoTo catch0
            End If
        Else
            'concept:
            rpU.SetFullAttribute(mobjTextElm, "concept", mobjSpecFuns.CreateStrConcept(mobjTextElm, ""), False, False, 0)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo catch0
            End If
            'secrecy-lev:
            strSecrecyLevAttr = rpU.GetAttribute(mobjTextElm, "secrecy-lev")
            ' secrecy-lev must be written before section, because the section step reads the
            ' element's own secrecy-lev through GetSegmentAttribute, and that is the value set
            ' here.
            rpU.SetFullAttribute(mobjTextElm, "secrecy-lev", mobjSpecFuns.CreateStrSecrecyLev(GetParentAttribute("secrecy-lev"), GetSegmentAttribute("secrecy-lev"), "", "", "", ""), False, False, 0)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo catch0
            End If
            'section
            rpU.SetFullAttribute(mobjTextElm, "section", mobjSpecFuns.CreateStrSection(GetParentAttribute("section"), GetSegmentAttribute("section"), "", GetSegmentAttribute("secrecy-lev"), "", "", "", False, "", "", "", ""), False, False, 0)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo catch0
            End If
            'style:
            rpU.SetFullAttribute(mobjTextElm, "style", mobjSpecFuns.CreateStrStyle(GetSegmentAttribute("style"), ""), False, False, 0)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo catch0
            End If
            'appear-if:
            If mstrSegmentContext = "document" Then
                'work with appear-if performed for document only
                mobjSpecFuns.CheckModificationElements(mobjTextElm)
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo catch0
                End If
                rpU.SetFullAttribute(mobjTextElm, "appear-if", mobjSpecFuns.CreateStrAppearIf(GetSegmentAttribute("appear-if"), mobjTextElm, mstrSegmentContext, False, False), False, False, mobjSpecFuns.RpError.Number)
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo catch0
                End If
            End If
            'content:
            If rpU.GetAttribute(mobjTextElm, "content") = "" Then
                'verifies whether content attribute is available:
                With mobjError
                    .ClassName = "CblvCmpText"
                    .Description = rpLang("CblvCmpText", 1, 2, eLngComponent.eMsg_ReplicManager, False, "", False)
                    .Reference = rXdU.GetSegmentWayInXDS(mobjTextElm)
                    .ProcedureName = PR_COMPLETE_ATTRIBUTES
                    .Number = eErrors.SegmentNotCompleted
                End With
                ' The return value is still at its default of False.
                Exit Function
            End If
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''' 
        CompleteAttributes = True
        Exit Function
catch0:
        ' EmptyRequiredResult is cleared on the shared SpecFuns and is not copied into mobjError.
        ' The item still ends up incomplete, but without an error being reported.
        If mobjSpecFuns.RpError.Number = eErrors.EmptyRequiredResult Then
            'error set by rpCompleting.XXXX; 
            'done as standard step (sets node.text to ""):
            mobjSpecFuns.RpError.Number = 0
        Else
            With mobjError
                .AdoptContent(mobjSpecFuns.RpError)
                .Reference = rXdU.GetSegmentWayInXDS(mobjTextElm)
            End With
        End If
        CompleteAttributes = False
    End Function
    ''' <summary>
    ''' This reads the attribute from the text element itself and returns "" when it is absent.
    ''' </summary>
    Private Function GetSegmentAttribute(ByRef strAttributeName As String) As String
        'this proc. returns a value of attribute for line to processed or ""
        'attribute is assumed as one of segment attributes - these are:
        '"appear-if", "concept", "section", "secrecy-lev", "style".

        If IsDBNull(mobjTextElm.getAttribute(strAttributeName)) Then
            GetSegmentAttribute = ""
        Else
            GetSegmentAttribute = mobjTextElm.getAttribute(strAttributeName)
        End If
    End Function
    Private Function GetParentAttribute(ByRef strAttributeName As String) As String
        'parentElement = Area: reads only area(level1) or service element (in sharings)
        'height which the searching of services may be related to:
        If mobjParentElement.nodeName = "area" Then

            If IsDBNull(mobjParentElement.getAttribute(strAttributeName)) Then
                'less then minimal requirement: area block returned:
                GetParentAttribute = ""
            Else
                'reads value of attribute (string expression):
                GetParentAttribute = mobjParentElement.getAttribute(strAttributeName)
            End If

            'parentElement = Content or Service element:
        ElseIf (mobjParentElement.nodeName = "content") Or (mobjParentElement.nodeName = "service") Then

            ' For content or service parents, the value comes from an element named after the
            ' attribute under the grandparent. If there are several, only the first one's text is
            ' used.
            If mobjParentElement.selectNodes("../" & strAttributeName).length > 0 Then
                'first obj.:
                GetParentAttribute = mobjParentElement.selectNodes("../" & strAttributeName)(0).text
            Else
                'segment not exist: this is possible only in sharings.
                'In sharings: search of services alowed even if "service block" not available:
                GetParentAttribute = ""
            End If
        Else
            'undefined CONTEXT
            GetParentAttribute = ""
        End If
    End Function
    ''' <summary>
    ''' Sets an initial value only when the attribute is absent. An empty initial value leaves the
    ''' attribute absent, so secrecy-lev and section are never written here.
    ''' </summary>
    Private Sub SetOneTextAttribute(ByRef objText As MSXML2.IXMLDOMElement, ByRef strAttributeName As String)
        Dim strValue As String
        Dim objTmp As CdatAppSets

        If IsDBNull(objText.getAttribute(strAttributeName)) Then
            'initialize attribute to its init. value:
            objTmp = rpSettings.AppSettings
            strValue = ""
            If strAttributeName = "concept" Then strValue = objTmp.InitTextConcept
            If strAttributeName = "secrecy-lev" Then strValue = "" 'value,,"" was set before call
            If strAttributeName = "section" Then strValue = ""     'value,,"" was set before call
            If strAttributeName = "style" Then strValue = objTmp.InitTextStyle
            objTmp = Nothing
            If strValue = "" Then
                Exit Sub
            Else
                'attribute is initialized to its init. value:
                objText.setAttribute(strAttributeName, strValue)
            End If
        End If
    End Sub
    Private Sub _CblvCmpChild_CompleteFromBase(ByRef objBaseSegmentElement As MSXML2.IXMLDOMElement) Implements _CblvCmpChild.CompleteFromBase
        Dim attrib As MSXML2.IXMLDOMAttribute

        ' Only a base element named "text" is used. Any other base leaves this element unchanged.
        If objBaseSegmentElement.nodeName <> "text" Then Exit Sub

        'UPDATE attribute:
        mobjSpecFuns.SetUpdateAttrib(mobjTextElm, rpU.GetAttribute(objBaseSegmentElement, "update"))

        'All other attributes:
        For Each attrib In objBaseSegmentElement.attributes
            ' Attributes already on this element win, and only the ones it is missing are copied
            ' from the base.
            If IsDBNull(mobjTextElm.getAttribute(attrib.name)) Then
                mobjTextElm.setAttribute(attrib.name, attrib.text)
            End If
        Next attrib
    End Sub
    Private ReadOnly Property _CblvCmpChild_RpError() As CError Implements _CblvCmpChild.RpError
        Get
            _CblvCmpChild_RpError = mobjError
        End Get
    End Property
    Private ReadOnly Property _CblvCmpChild_IsComplete() As Boolean Implements _CblvCmpChild.IsComplete
        Get
            _CblvCmpChild_IsComplete = mblnIsComplete
        End Get
    End Property
    Private ReadOnly Property _CblvCmpChild_Node() As MSXML2.IXMLDOMNode Implements _CblvCmpChild.Node
        Get
            _CblvCmpChild_Node = mobjTextElm
        End Get
    End Property
    Private ReadOnly Property _CblvCmpChild_WasAnythingCompleted() As Boolean Implements _CblvCmpChild.WasAnythingCompleted
        Get
            _CblvCmpChild_WasAnythingCompleted = mblnWasAnythingCompleted
        End Get
    End Property
    Private Sub _CblvCmpChild_SetEl(ByRef objElement As MSXML2.IXMLDOMElement) Implements _CblvCmpChild.SetEl
        mobjTextElm = objElement
        ' The parent is captured once here, and GetParentAttribute relies on it. If the element is
        ' moved afterwards, the old parent is still used.
        mobjParentElement = objElement.parentNode
        mblnWasSet = True
        ' Any xcompleted value other than "true" counts as not complete.
        If IsDBNull(objElement.getAttribute("xcompleted")) Then
            mblnIsComplete = False
        ElseIf objElement.getAttribute("xcompleted") = "true" Then
            mblnIsComplete = True
        Else
            mblnIsComplete = False
        End If
    End Sub
    Private Sub Class_Initialize_Renamed()
        ' SpecFuns comes from rpCompleting, and its RpError is the shared error state that every
        ' completion step tests.
        mobjSpecFuns = rpCompleting.SpecFuns
    End Sub
    Public Sub New()
        MyBase.New()
        mobjError = New CError
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        mobjError = Nothing
        mobjTextElm = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
