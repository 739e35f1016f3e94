Option Compare Text

Imports MSXML2

''' <summary>
''' Completes one area element: areas in documents and blocks, service areas and interface areas.
''' SetEl binds the element, Complete fills its attributes once (xatt-cmp) and then completes its
''' children on every pass until all of them are complete (xcompleted).
''' </summary>
Friend Class CblvCmpArea
    Implements _CblvCmpChild

    ''' <summary>
    ''' This is the bound area element, and every attribute read or write in this class goes to it.
    ''' </summary>
    Private mobjAreaElm As IXMLDOMElement
    ''' <summary>
    ''' The parent is taken once in SetEl. GetParentAttribute gives a value only when this parent is
    ''' an area, content or services element.
    ''' </summary>
    Private mobjParentElement As IXMLDOMElement
    Private mobjError As CError
    ''' <summary>
    ''' This stays False until SetEl runs. Complete and CompleteForInterface do nothing without it.
    ''' </summary>
    Private mblnWasSet As Boolean
    Private mblnIsComplete As Boolean
    ''' <summary>
    ''' This is cleared at the start of each Complete. It is set when attributes or xcompleted are
    ''' written, or when any child reports progress, and it is exposed through WasAnythingCompleted.
    ''' </summary>
    Private mblnWasAnythingCompleted As Boolean
    ''' <summary>
    ''' The context and the view source document name are passed unchanged to every child in
    ''' CompleteChildren.
    ''' </summary>
    Private mstrSegmentContext As String
    Private mstrViewSrcDocName As String
    Private mobjSpecFuns As CblvCmpSpecFuns

    Public Sub ClearServiceAttributes(ByRef blnClearUncommmon As Boolean,
                                      ByRef blnClearCommon As Boolean,
                                      ByRef blnClearTakeFrom As Boolean,
                                      Optional ByRef blnClearInheritService As Boolean = False) _
                                      Implements _CblvCmpChild.ClearServiceAttributes
        ' A failing removal is ignored and the remaining removals still run.
        On Error Resume Next
        ' The bookkeeping marks are always removed. Without xatt-cmp and xcompleted, the next
        ' Complete fills the attributes again and works through all the children.
        With mobjAreaElm
            .removeAttribute("xatt-cmp")
            .removeAttribute("xcompleted")
            .removeAttribute("xinserted")
            .removeAttribute("xwritten-source")
            .removeAttribute("xwritten-view-of")
            .removeAttribute("xsource-way")
            .removeAttribute("xref-to-service")
            .removeAttribute("xtake-from-way")
            .removeAttribute("xjoin-from-way")
        End With
        ' The concept and source attributes go only when blnClearUncommmon is set. The common
        ' display and condition attributes go only when blnClearCommon is set.
        If blnClearUncommmon Then
            mobjAreaElm.removeAttribute("concept")
            mobjAreaElm.removeAttribute("source")
        End If
        If blnClearCommon Then
            With mobjAreaElm
                .removeAttribute("appear-if")
                .removeAttribute("edit-if")
                .removeAttribute("export-if")
                .removeAttribute("order")
                .removeAttribute("style")
            End With
        End If
        If blnClearTakeFrom Then
            mobjAreaElm.removeAttribute("take-from")
        End If
        ' Normal error handling comes back here, so errors after this sub are no longer ignored.
        On Error GoTo 0
    End Sub

    Public Sub Complete(ByRef strSegmentContext As String,
                        Optional ByRef strViewSrcDocName As String = "") _
                        Implements _CblvCmpChild.Complete

        'strSegmentContext "document", "block", "service"
        mstrSegmentContext = strSegmentContext
        ' The name is stored so that the attribute steps and CompleteChildren can pass it on. A
        ' non-empty value marks completion inside a view document.
        mstrViewSrcDocName = strViewSrcDocName
        ' This is cleared before the mblnWasSet check, so an unbound area never reports progress
        ' from an earlier call.
        mblnWasAnythingCompleted = False

        If Not mblnWasSet Then Exit Sub

        ' An area already marked completed is left untouched, children included.
        If mobjSpecFuns.WasSegmentCompleted(mobjAreaElm) Then
            ' An area that was already marked reports complete, but WasAnythingCompleted stays
            ' False because nothing was done on this pass.
            mblnIsComplete = True
            Exit Sub
        End If

        ' Attributes are completed once; xatt-cmp keeps later passes to the children.
        If rpU.GetAttribute(mobjAreaElm, "xatt-cmp") <> "true" Then
            ' A failing CompleteName is a hard error with the area's reference, and xatt-cmp stays
            ' unset.
            If Not mobjSpecFuns.CompleteName(mobjAreaElm) Then
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjAreaElm)
                mblnIsComplete = False
                Exit Sub
            End If
            ' Document areas get their id through CreateStrIdTemp, as document elements do.
            If mstrSegmentContext = "document" Then
                mobjAreaElm.setAttribute("id", mobjSpecFuns.CreateStrIdTemp(GetSegmentAttribute("id")))
            End If
            ' A not-ready result leaves a stop reason with mobjError clear, while a hard error
            ' fills mobjError. In either case xatt-cmp stays unset, so the attributes are tried
            ' again on the next call.
            If Not CompleteAttributes() Then
                mblnIsComplete = False
                Exit Sub
            End If
            mobjAreaElm.setAttribute("xatt-cmp", "true")
            mblnWasAnythingCompleted = True
        End If

        ' Children are completed on the same pass in which the attributes are first written, and
        ' on every later pass until all of them are done.
        If Not CompleteChildren() Then
            mblnIsComplete = False
            Exit Sub
        End If

        ' The xcompleted mark is written only when every child is complete. From then on
        ' WasSegmentCompleted makes Complete return at once.
        mobjAreaElm.setAttribute("xcompleted", "true")
        mblnIsComplete = True
        mblnWasAnythingCompleted = True

    End Sub

    ''' <summary>
    ''' Children are made by node name and completed in the area's context. An EmptyRequiredResult
    ''' error ("not ready") lets the others go on; any other error stops at once. Returns True only
    ''' when every child is complete.
    ''' </summary>
    Private Function CompleteChildren() As Boolean
        Dim objChildElm As IXMLDOMElement
        Dim objChild As _CblvCmpChild
        Dim blnAllComplete As Boolean = True

        ' Only direct children with these four names are handled, and any other child element is
        ' passed over.
        For Each objChildElm In mobjAreaElm.selectNodes("*[name()='element' or name()='area' or name()='text' or name()='action']")
            Select Case objChildElm.nodeName
                Case "element" : objChild = New CblvCmpElement
                Case "area" : objChild = New CblvCmpArea
                Case "text" : objChild = New CblvCmpText
                ' The selection allows only four names, so the remaining case is always an action.
                Case Else : objChild = New CblvCmpAction
            End Select
            ' SetEl has to run before Complete, because Complete exits when no element is bound.
            objChild.SetEl(objChildElm)
            objChild.Complete(mstrSegmentContext, mstrViewSrcDocName)
            If objChild.RpError.Number <> 0 Then
                mobjError.AdoptContent(objChild.RpError)
                If mobjError.Number <> eErrors.EmptyRequiredResult Then
                    ' A child that set no reference of its own gets the child element's XDS way,
                    ' so the report points at the segment that failed.
                    If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(objChildElm)
                    Return False
                End If
                ' The not-ready error stays in mobjError. This area's own RpError therefore
                ' carries EmptyRequiredResult to a parent area, which treats it the same way and
                ' goes on with its other children.
                blnAllComplete = False
            Else
                ' A child's progress is passed up, so a pass that changed only a deep child still
                ' counts as progress for this area.
                If objChild.WasAnythingCompleted Then mblnWasAnythingCompleted = True
                If Not objChild.IsComplete Then blnAllComplete = False
            End If
        Next
        Return blnAllComplete
    End Function

    ''' <summary>
    ''' Service areas get take-from and xtake-from-way only. Other areas get their template, source
    ''' and segment attributes; appear-if, edit-if and the mapping checks only in documents.
    ''' </summary>
    Private Function CompleteAttributes() As Boolean
        Dim strAttr As String
        Dim strBasedOn As String

        ' Service areas return early, so they skip the template, source, document-only and
        ' language steps.
        If mstrSegmentContext = "service" Then
            strAttr = "take-from"
            rpU.SetFullAttribute(mobjAreaElm, "take-from", mobjSpecFuns.CreateStrTakeFrom(mobjAreaElm))
            If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler
            strAttr = "xtake-from-way"
            If Not mobjSpecFuns.CreateAttrXTakeFormWay(mobjAreaElm) Then GoTo Error_handler
            Return True
        End If

        '--- based-on: the area template gives attributes, children, mapping and lang
        strBasedOn = rpU.GetAttribute(mobjAreaElm, "based-on")
        ' Under Option Compare Text this comparison ignores case, so any spelling of x_common in a
        ' different case is also skipped.
        If strBasedOn <> "" And strBasedOn <> "x_common" Then
            With rpCompleting.AreaTemplates
                .CompleteAreaAttributes(mobjAreaElm)
                If .RpError.Number <> 0 Then
                    mobjError.AdoptContent(.RpError)
                    Return False
                End If
                ' BaseAreaChildrenOn and BaseMappToOn run one after the other, and a single error
                ' check follows both. BaseLangOn has no error check after it here.
                .BaseAreaChildrenOn(mobjAreaElm, strBasedOn)
                .BaseMappToOn(mobjAreaElm, strBasedOn)
                If .RpError.Number <> 0 Then
                    mobjError.AdoptContent(.RpError)
                    Return False
                End If
                .BaseLangOn(mobjAreaElm, strBasedOn)
            End With
        End If

        ' When SetSourceReference returns False, this method returns without going to
        ' Error_handler, so the stop reason or error set inside it is kept as it is.
        If Not SetSourceReference() Then Return False

        strAttr = "concept"
        rpU.SetFullAttribute(mobjAreaElm, "concept", mobjSpecFuns.CreateStrConcept(mobjAreaElm, ""))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        strAttr = "label"
        ' IsDBNull is True when the label attribute is absent, which lets CreateStrLabel tell a
        ' missing label from an empty one.
        rpU.SetFullAttribute(mobjAreaElm, "label", mobjSpecFuns.CreateStrLabel(GetSegmentAttribute("label"), "", IsDBNull(mobjAreaElm.getAttribute("label"))))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        strAttr = "short"
        rpU.SetFullAttribute(mobjAreaElm, "short", mobjSpecFuns.CreateStrShort(GetSegmentAttribute("short"), GetSegmentAttribute("name")))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler
        ' The check reads the short value that was just written. When it fails, Error_handler acts
        ' on whatever RpError holds at that moment.
        If Not mobjSpecFuns.IsShortValid(GetSegmentAttribute("short")) Then GoTo Error_handler

        strAttr = "descr"
        rpU.SetFullAttribute(mobjAreaElm, "descr", mobjSpecFuns.CreateStrDescr(GetSegmentAttribute("descr"), "area", GetSegmentAttribute("label"), ""))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        strAttr = "icon"
        rpU.SetFullAttribute(mobjAreaElm, "icon", mobjSpecFuns.CreateStrIcon(mobjAreaElm, GetSegmentAttribute("icon"), "", "", ""))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        strAttr = "repetition"
        ' The second argument is True only while completing inside a view document, that is, when
        ' mstrViewSrcDocName is not empty.
        rpU.SetFullAttribute(mobjAreaElm, "repetition", mobjSpecFuns.CreateStrRepetition(mobjAreaElm, (mstrViewSrcDocName <> ""), False, GetSegmentAttribute("source"), False, True))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        strAttr = "export-if"
        rpU.SetFullAttribute(mobjAreaElm, "export-if", mobjSpecFuns.CreateStrExportIf(GetParentAttribute("export-if"), GetSegmentAttribute("export-if"), "", mstrSegmentContext), , , mobjSpecFuns.RpError.Number)
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        ' secrecy-lev is written before section, which reads the new value.
        strAttr = "secrecy-lev"
        rpU.SetFullAttribute(mobjAreaElm, "secrecy-lev", mobjSpecFuns.CreateStrSecrecyLev(GetParentAttribute("secrecy-lev"), GetSegmentAttribute("secrecy-lev"), "", "", "", ""))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        strAttr = "section"
        rpU.SetFullAttribute(mobjAreaElm, "section", mobjSpecFuns.CreateStrSection(GetParentAttribute("section"), GetSegmentAttribute("section"), "", GetSegmentAttribute("secrecy-lev"), "", "", "", False, "", "", "", ""))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        strAttr = "style"
        rpU.SetFullAttribute(mobjAreaElm, "style", mobjSpecFuns.CreateStrStyle(GetSegmentAttribute("style"), ""))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        strAttr = "custom-temp"
        rpU.SetFullAttribute(mobjAreaElm, "custom-temp", mobjSpecFuns.CreateStrFieldTemp(GetSegmentAttribute("custom-temp"), "", True))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        strAttr = "form-tab"
        rpU.SetFullAttribute(mobjAreaElm, "form-tab", mobjSpecFuns.CreateStrFormTab(GetSegmentAttribute("form-tab")))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        strAttr = "custom-elements"
        rpU.SetFullAttribute(mobjAreaElm, "custom-elements", mobjSpecFuns.CreateStrCustomElems(GetSegmentAttribute("custom-elements")))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        ' Switching, the mapping and modification checks, appear-if and edit-if apply only to
        ' areas in documents.
        If mstrSegmentContext = "document" Then
            strAttr = "switch-by-element"
            rpU.SetFullAttribute(mobjAreaElm, "switch-by-element", mobjSpecFuns.CreateStrSwitchByElem(mobjAreaElm))
            If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

            strAttr = "mapp-to"
            mobjSpecFuns.CheckMappToElements(mobjAreaElm)
            If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

            strAttr = "modification"
            mobjSpecFuns.CheckModificationElements(mobjAreaElm)
            If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

            strAttr = "appear-if"
            rpU.SetFullAttribute(mobjAreaElm, "appear-if", mobjSpecFuns.CreateStrAppearIf(GetSegmentAttribute("appear-if"), mobjAreaElm, mstrSegmentContext), , , mobjSpecFuns.RpError.Number)
            If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

            strAttr = "edit-if"
            rpU.SetFullAttribute(mobjAreaElm, "edit-if", mobjSpecFuns.CreateStrEditIf(GetSegmentAttribute("edit-if"), mobjAreaElm, mstrSegmentContext), , , mobjSpecFuns.RpError.Number)
            If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler
        End If

        If mstrSegmentContext <> "service" Then
            If Not mobjSpecFuns.CheckLangSubstructures(mobjAreaElm, Nothing) Then GoTo Error_handler
        End If

        Return True

' strAttr still names the last attribute step that was started, so the stop reason tells which
' attribute was not ready.
Error_handler:
        ' EmptyRequiredResult means "not ready yet": the area gets a stop reason naming the attribute
        ' and is tried again on the next pass.
        If mobjSpecFuns.RpError.Number = eErrors.EmptyRequiredResult Then
            ' The shared error is cleared so that the next segment's steps, which test the same
            ' SpecFuns RpError, do not see this not-ready result.
            mobjSpecFuns.RpError.Number = 0
            rXdU.SetStopReason(mobjAreaElm, rpLang("CblvCmpElement", 2, 10, 1) & strAttr & rpLang("CblvCmpElement", 2, 10, 2), True)
            Return False
        End If
        ' Any other error is copied to this area, and the area's own XDS way is added when
        ' SpecFuns gave no reference.
        mobjError.AdoptContent(mobjSpecFuns.RpError)
        If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjAreaElm)
        Return False
    End Function

    ''' <summary>
    ''' The area's source is what its children's sources are built on. In a view document the area
    ''' is bound to its database segment instead.
    ''' </summary>
    Private Function SetSourceReference() As Boolean
        Dim strSource As String
        Dim objSourceElm As IXMLDOMElement

        ' Only areas in documents get a source, while block and service areas pass this step.
        If mstrSegmentContext <> "document" Then Return True

        If mstrViewSrcDocName <> "" Then
            ' A view document binds the area through GetDbSegmentByViewOf, and no source
            ' attributes are written here.
            mobjSpecFuns.GetDbSegmentByViewOf(mobjAreaElm, mstrViewSrcDocName)
            If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler
            Return True
        End If

        ' An own source needs no lookup, so fixed values are written. An existing xwritten-source
        ' is kept, so the first written value stays.
        If rXdU.HasSegmentOwnSource(mobjAreaElm) Then
            mobjAreaElm.setAttribute("source", "own::")
            If IsDBNull(mobjAreaElm.getAttribute("xwritten-source")) Then mobjAreaElm.setAttribute("xwritten-source", "own::")
            mobjAreaElm.setAttribute("xsource-way", "none")
            mobjAreaElm.setAttribute("xref-to-service", "none")
            Return True
        End If

        strSource = mobjSpecFuns.CreateStrSource(mobjAreaElm)
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler
        ' CreateStrSource returns "not-completed" when the source is not ready. The area gets a
        ' stop reason, mobjError stays clear and the source is tried again on the next pass.
        If strSource = "not-completed" Then
            rXdU.SetStopReason(mobjAreaElm, rpLang("CblvCmpElement", 1, 4, 1), True)
            Return False
        End If
        mobjAreaElm.setAttribute("source", strSource)

        ' At this point xsource-way holds an XPath that the next lookup resolves relative to the
        ' area.
        mobjAreaElm.setAttribute("xsource-way", mobjSpecFuns.GetSegmentSourceWay(mobjAreaElm))
        If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

        ' The source area must be completed first, as for elements.
        objSourceElm = mobjAreaElm.selectSingleNode(rpU.GetAttribute(mobjAreaElm, "xsource-way"))
        If objSourceElm Is Nothing Then
            rXdU.SetStopReason(mobjAreaElm, rpLang("CblvCmpElement", 1, 6, 1) & Mid(rpU.GetAttribute(mobjAreaElm, "xsource-way"), 40) & rpLang("CblvCmpElement", 1, 6, 2))
            Return False
        End If
        ' When the source area has no completion mark yet, this area stops with a reason and waits
        ' for a later pass.
        If Not mobjSpecFuns.WasSegmentCompleted(objSourceElm) Then
            rXdU.SetStopReason(mobjAreaElm, rpLang("CblvCmpElement", 1, 9, 1))
            Return False
        End If
        ' The XPath is replaced by the found element's XDS way, so a finished area holds a direct
        ' reference to its source.
        mobjAreaElm.setAttribute("xsource-way", rXdU.GetSegmentWayInXDS(objSourceElm))
        Return True

Error_handler:
        mobjError.AdoptContent(mobjSpecFuns.RpError)
        If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjAreaElm)
        Return False
    End Function

    Private Function GetSegmentAttribute(ByRef strAttributeName As String) As String
        Return rpU.GetAttribute(mobjAreaElm, strAttributeName)
    End Function

    ''' <summary>
    ''' An area parent gives its attribute; a content or services parent gives the text of the
    ''' definition's child element of that name.
    ''' </summary>
    Private Function GetParentAttribute(ByRef strAttributeName As String) As String
        ' An area parent gives the attribute straight from its own attributes.
        If mobjParentElement.nodeName = "area" Then
            Return rpU.GetAttribute(mobjParentElement, strAttributeName)
        ElseIf mobjParentElement.nodeName = "content" Or mobjParentElement.nodeName = "services" Then
            ' From a content or services element, "../name" looks for a sibling child of the
            ' definition. For example, a sibling <section>S1</section> makes
            ' GetParentAttribute("section") return "S1". Any other parent, or no match, gives "".
            If mobjParentElement.selectNodes("../" & strAttributeName).length > 0 Then
                Return mobjParentElement.selectNodes("../" & strAttributeName)(0).text
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Only area bases apply: missing attributes are copied, the update mark is taken over.
    ''' </summary>
    Public Sub CompleteFromBase(ByRef objBaseSegmentElement As IXMLDOMElement) Implements _CblvCmpChild.CompleteFromBase
        Dim objAttr As IXMLDOMAttribute

        ' A base of any other node type is ignored, and neither the update mark nor any attributes
        ' are copied from it.
        If objBaseSegmentElement.nodeName <> "area" Then Exit Sub

        mobjSpecFuns.SetUpdateAttrib(mobjAreaElm, rpU.GetAttribute(objBaseSegmentElement, "update"))

        ' IsDBNull is True only for absent attributes, so an attribute the area already has wins
        ' even when it is empty. For example, a base with style="b" and order="2" fills only the
        ' ones the area lacks.
        For Each objAttr In objBaseSegmentElement.attributes
            If IsDBNull(mobjAreaElm.getAttribute(objAttr.name)) Then
                mobjAreaElm.setAttribute(objAttr.name, objAttr.text)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Completes an interface service area as a service and reports error 103 when it stays
    ''' incomplete.
    ''' </summary>
    Public Sub CompleteForInterface()
        If Not mblnWasSet Then Exit Sub
        ' The area is completed as a service with the interface flag True, and a failure is
        ' reported with the area's XDS way when SpecFuns gave none.
        If Not mobjSpecFuns.CompleteService(mobjAreaElm, True) Then
            mobjError.AdoptContent(mobjSpecFuns.RpError)
            If mobjError.Reference = "" Then mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjAreaElm)
        End If
        ' IsComplete follows the completion mark alone, whether or not an error was recorded
        ' above.
        mblnIsComplete = mobjSpecFuns.WasSegmentCompleted(mobjAreaElm)
    End Sub

    ''' <summary>
    ''' The interface area of a document must have the structure of its InterfaceDef of the same
    ''' name.
    ''' </summary>
    Public Function CheckInterface(ByVal strOwnerDefName As String) As Boolean
        Dim objIntfDef As New CblvCmpInterfaceDef

        ' The InterfaceDef is looked up by the area's own name attribute. A failed lookup returns
        ' False with the lookup's error before any structure check.
        If Not objIntfDef.SetContent(rpU.GetAttribute(mobjAreaElm, "name"), True) Then
            mobjError.AdoptContent(objIntfDef.RpError)
            Return False
        End If
        If Not objIntfDef.IsStructureSameAs(mobjAreaElm, strOwnerDefName) Then
            mobjError.AdoptContent(objIntfDef.RpError)
            Return False
        End If
        Return True
    End Function

    Public ReadOnly Property RpError() As CError Implements _CblvCmpChild.RpError
        Get
            Return mobjError
        End Get
    End Property

    Public ReadOnly Property IsComplete() As Boolean Implements _CblvCmpChild.IsComplete
        Get
            Return mblnIsComplete
        End Get
    End Property

    Public ReadOnly Property WasAnythingCompleted() As Boolean Implements _CblvCmpChild.WasAnythingCompleted
        Get
            Return mblnWasAnythingCompleted
        End Get
    End Property

    Public ReadOnly Property Node() As IXMLDOMNode Implements _CblvCmpChild.Node
        Get
            Return mobjAreaElm
        End Get
    End Property

    Public Sub SetEl(ByRef objElement As IXMLDOMElement) Implements _CblvCmpChild.SetEl
        mobjAreaElm = objElement
        mobjParentElement = objElement.parentNode
        mblnWasSet = True
        mblnWasAnythingCompleted = False
        ' IsComplete starts from any existing mark, so an already finished area reports complete
        ' even before Complete runs.
        mblnIsComplete = mobjSpecFuns.WasSegmentCompleted(objElement)
    End Sub

    Public Sub New()
        MyBase.New()
        ' Each area creates its own error object, while the SpecFuns helper below is shared with
        ' every other segment.
        mobjError = New CError
        ' SpecFuns comes from rpCompleting; its RpError is the shared state every step tests.
        mobjSpecFuns = rpCompleting.SpecFuns
    End Sub

End Class
