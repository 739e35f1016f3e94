' Completes one element node of the XML specification in place. A caller first hands the node to
' SetEl, then calls Complete with a segment context ("document", "service" or another value) and
' an optional view-source document name, and afterwards reads IsComplete, WasAnythingCompleted and
' RpError. Complete runs its steps in a fixed order: pseudo-source and source resolution,
' select-list merging, attribute derivation, language checks, select registration, XSLT template
' generation and child actions. It stops at the first step that fails, either recording an error
' in the shared CError or writing a stop reason onto the element. A successful run stamps
' xcompleted="true", which later calls and dependent elements test before relying on the node.
' Option Compare Text makes every =, <>, Like and default InStr comparison in this class
' case-insensitive; XPath predicates are not affected.
Option Compare Text

''' <summary>
''' Every interface member is implemented as Private, so outside code reaches this class only
''' through _CblvCmpChild. The fields below carry state from one private step to the next within a
''' single Complete call.
''' </summary>
Class CblvCmpElement
    Implements _CblvCmpChild

    ''' <summary>
    ''' Both fields point at the same DOM object, assigned together in SetEl. The element-typed
    ''' field is used for attribute access, and the node-typed one is passed to helpers whose
    ''' parameters take IXMLDOMNode.
    ''' </summary>
    Private mobjElementElm As MSXML2.IXMLDOMElement
    Private mobjElementNode As MSXML2.IXMLDOMNode

    ''' <summary>
    ''' Created in the constructor and handed out by the RpError property. Failing steps copy a
    ''' helper's error into it with AdoptContent and usually overwrite Reference with this element's
    ''' XDS path, so the caller sees where the failure happened.
    ''' </summary>
    Private mobjError As CError
    ''' <summary>
    ''' Set to True only after SetEl succeeded in completing the name. While it is False, Complete
    ''' returns at once and leaves every other state untouched.
    ''' </summary>
    Private mblnWasSet As Boolean
    Private mblnIsComplete As Boolean
    ''' <summary>
    ''' Differs from mblnIsComplete. It is True only when the current Complete call did the full
    ''' work itself, and False when the element was already marked complete on entry or when the
    ''' call stopped early.
    ''' </summary>
    Private mblnWasAnythingCompleted As Boolean
    ''' <summary>
    ''' Compared against "document" and "service" throughout. Any other value takes the non-document
    ''' branches, which skip view sources, pseudo-sources, metadata and XSLT generation.
    ''' </summary>
    Private mstrElementContext As String
    ''' <summary>
    ''' Taken from rpCompleting.SpecFuns in the constructor. After nearly every call its
    ''' RpError.Number is tested, and a nonzero value is treated as failure of that call.
    ''' </summary>
    Private mobjSpecFuns As CblvCmpSpecFuns

    ''' <summary>
    ''' Set by SetSourceReference and read by GetSourceAttribute, CompleteSelectBySource and
    ''' CreateStrInitial. It is True only when a real source element was found, so own and count
    ''' sources leave it False.
    ''' </summary>
    Private mblnExistSourceSegment As Boolean
    Private mblnExistPSourceSegment As Boolean
    ''' <summary>
    ''' Holds either the relative XPath from GetSegmentSourceWay or, once the source is found, that
    ''' source's absolute XDS path from GetSegmentWayInXDS. The absolute form is what gets written
    ''' back to xsource-way.
    ''' </summary>
    Private mstrElementSourceWay As String
    Private mstrElementPSourceWay As String
    Private mobjSourceElm As MSXML2.IXMLDOMElement   'source element
    ''' <summary>
    ''' Text before the first colon of the pseudo-source string, for example "bound" from "bound:x".
    ''' Only "bound" and "select" cause mapp-to insertion in InsertMappTosBySrcService.
    ''' </summary>
    Private mstrPSourceMechanism As String
    ''' <summary>
    ''' Defaults to "own" in the constructor. Otherwise it is the part before the first colon of the
    ''' source string, and CreateStrRequired, CreateStrSecrecyLev and CreateStrSection take it as an
    ''' argument.
    ''' </summary>
    Private mstrSourceMechanism As String
    Private mobjParentElement As MSXML2.IXMLDOMElement
    ''' <summary>
    ''' Looked up only when the context is "document" and a view-source document name was given.
    ''' CompleteAttributes then copies attributes and the select list from it.
    ''' </summary>
    Private mobjViewSrcElm As MSXML2.IXMLDOMElement
    Private mstrViewSrcDocName As String
    ''' <summary>
    ''' Reset to Nothing at the start of every SetPsSourceRef call. A non-Nothing value means a
    ''' pseudo-source element was found, and CompleteAttributes copies from it.
    ''' </summary>
    Private mobjPsSrcElm As MSXML2.IXMLDOMElement

    ''' <summary>
    ''' Strips attributes in groups. The x-prefixed bookkeeping attributes, xcompleted among them,
    ''' are always removed, so the next Complete call redoes the whole chain. The other groups go
    ''' only when their flag is True, and ReduceMappToChildren runs in every case.
    ''' </summary>
    Private Sub _CblvCmpChild_ClearServiceAttributes( _
            ByRef blnClearUncommmon As Boolean, _
            ByRef blnClearCommon As Boolean, _
            ByRef blnClearTakeFrom As Boolean, _
            Optional ByRef blnClearInheritService As Boolean = False) _
            Implements _CblvCmpChild.ClearServiceAttributes
        ' Resume Next lets each removeAttribute run even if an earlier one raises an error. Error
        ' trapping is switched off again after each block.
        On Error Resume Next
        With mobjElementElm
            .removeAttribute("xatt-cmp")
            .removeAttribute("xcompleted")
            .removeAttribute("xinserted")
            .removeAttribute("xprm-cmp")
            .removeAttribute("xref-to-service")
            .removeAttribute("xwritten-source")
            .removeAttribute("xwritten-view-of")
            .removeAttribute("xsource-way")
            .removeAttribute("xpsource-way")
            .removeAttribute("xtake-from-way")
            .removeAttribute("xjoin-from-way")
        End With
        On Error GoTo 0
        ' Only an exact True triggers each optional group; any other value keeps those attributes.
        If blnClearUncommmon = True Then
            On Error Resume Next
            With mobjElementElm
                .removeAttribute("short")
                .removeAttribute("concept")
                .removeAttribute("data")
                .removeAttribute("icon")
                .removeAttribute("index")
                .removeAttribute("typical")
                .removeAttribute("initial")
                .removeAttribute("linked-offer")
                .removeAttribute("dad-info")
                .removeAttribute("required")
                .removeAttribute("source")
                .removeAttribute("messenger")
                .removeAttribute("source-behaviour")
                .removeAttribute("source-filter")
                .removeAttribute("view-of-filter")
            End With
            On Error GoTo 0
        End If
        If blnClearCommon = True Then
            On Error Resume Next
            With mobjElementElm
                .removeAttribute("label")
                .removeAttribute("label-for-table")
                .removeAttribute("label-by")
                .removeAttribute("appear-if")
                .removeAttribute("descr")
                .removeAttribute("place-holder")
                .removeAttribute("edit-if")
                .removeAttribute("export-if")
                .removeAttribute("order")
                .removeAttribute("repetition")
                .removeAttribute("style")
                .removeAttribute("style-of-label")
            End With
            On Error GoTo 0
        End If
        If blnClearTakeFrom = True Then
            On Error Resume Next
            mobjElementElm.removeAttribute("take-from")
            On Error GoTo 0
        End If
        ' Runs whatever flags were passed, after all removals.
        mobjSpecFuns.ReduceMappToChildren(mobjElementElm)
    End Sub

    ''' <summary>
    ''' The order matters. SetSourceReference fills mobjSourceElm, mobjPsSrcElm and mobjViewSrcElm,
    ''' which later steps read. The select checks run after BaseSelectsOn and CompleteSelectBySource
    ''' have merged options in. CompleteXSLT runs after CompleteAttributes and reads d-type, f-type,
    ''' input, data and linked-offer as they stand at that point.
    ''' </summary>
    Private Sub _CblvCmpChild_Complete( _
            ByRef strSegmentContext As String, _
            Optional ByRef strViewSrcDocName As String = "") _
            Implements _CblvCmpChild.Complete

        ' When SetEl failed or was never called, mobjError keeps the name error from SetEl and
        ' IsComplete stays False.
        If Not mblnWasSet Then
            Exit Sub
        End If
        ' Both arguments are stored in fields because the private steps read the fields rather
        ' than taking parameters.
        mstrElementContext = strSegmentContext
        mstrViewSrcDocName = strViewSrcDocName

        ' getAttribute returns DBNull for a missing attribute, so the IsDBNull guard must come
        ' before the string comparison. An element that is already complete reports IsComplete
        ' True but WasAnythingCompleted False, which tells the caller that nothing was done in
        ' this call.
        If Not IsDBNull(mobjElementElm.getAttribute("xcompleted")) Then
            If mobjElementElm.getAttribute("xcompleted") = "true" Then
                mblnIsComplete = True
                mblnWasAnythingCompleted = False
                Exit Sub
            End If
        End If

        '--- Name complete
        If Not mobjSpecFuns.CompleteName(mobjElementElm) Then
           Exit Sub
        End If

        ' In document context the id is rebuilt on every run from the current id. A missing id
        ' reaches CreateStrIdTemp as "", because GetSegmentAttribute maps DBNull to "".
        If mstrElementContext = "document" Then
           mobjElementElm.setAttribute("id", mobjSpecFuns.CreateStrIdTemp(GetSegmentAttribute("id")))
        End If

        '--- source definition
        If Not SetSourceReference() Then
            mblnIsComplete = False
            mblnWasAnythingCompleted = False
            Exit Sub
        End If

        '--- Complete Select Names
        rpCompleting.ElementTemplates.CompleteSelectNames(mobjElementNode)
        If rpCompleting.ElementTemplates.RpError.Number <> 0 Then
            mobjError.AdoptContent(rpCompleting.ElementTemplates.RpError)
            mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
            Exit Sub
        End If

        ' BaseSelectsOn returns True when there is no based-on link, so only a wrong link or a
        ' template failure stops the chain here.
        If Not BaseSelectsOn() Then '24.1.2010
            mblnIsComplete = False
            Exit Sub
        End If


        If Not InsertMappTosBySrcService() Then
            mblnIsComplete = False
            Exit Sub
        End If

        ' CompleteSelectBySource returns True on every path shown, so this branch only guards the
        ' call.
        If Not CompleteSelectBySource() Then '8.12.2010
            mblnIsComplete = False
            Exit Sub
        End If

        ' This runs after both select merges above, so it checks the merged option list.
        If Not mobjSpecFuns.CheckUniqueValuesInSelect(mobjElementElm) Then '17.10.2010
            mobjError.AdoptContent(mobjSpecFuns.RpError)
            mblnIsComplete = False
            Exit Sub
        End If

        '--- 15.4.2010 Zamena redosleda metodov
        If Not CompleteAttributes() Then
            mblnIsComplete = False
            Exit Sub
        End If

        '11.10.2010 completing MetaDoc

        If mstrElementContext = "document" Then
            ' A metadata failure exits without changing mblnIsComplete.
            If Not mobjSpecFuns.CompleteMetaData(mobjElementElm) Then
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                Exit Sub
            End If
        End If

        ' Service elements skip language checks entirely. The element itself is checked against
        ' its source element, which may be Nothing, and each option is checked with Nothing as the
        ' source.
        If mstrElementContext <> "service" Then

            If Not mobjSpecFuns.CheckLangSubstructures(mobjElementElm, mobjSourceElm) Then '24.11.2009
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                mblnIsComplete = False
                Exit Sub
            End If


            '--- 25.6.2012: Проверяем корректность языковых структур в элементах множест
            Dim objNodes As MSXML2.IXMLDOMNodeList = mobjElementElm.selectNodes("select/option")
            ' An empty option list gives length 0, and the loop body never runs.
            For i As Long = 0 To objNodes.length - 1
                If Not mobjSpecFuns.CheckLangSubstructures(objNodes(i), Nothing) Then
                    mobjError.AdoptContent(mobjSpecFuns.RpError)
                    mblnIsComplete = False
                    Exit Sub
                End If
            Next i
            '--- End Added 

        End If

        If mstrElementContext = "document" Then
            ' RegisterProposalSelect returns no status, so no error from it can stop the chain.
            RegisterProposalSelect() '9.3.2010
        End If

        If Not CompleteXSLT() Then '9.3.2010
            mblnIsComplete = False
            Exit Sub
        End If

        ' The original arguments are forwarded so that child actions complete in the same context
        ' and view-source document.
        If Not CompleteSubActions(strSegmentContext, strViewSrcDocName) Then
            mblnIsComplete = False
            Exit Sub
        End If

        ' Reached only when every step succeeded. Later calls and dependent elements read this
        ' stamp.
        mobjElementElm.setAttribute("xcompleted", "true")
        mblnIsComplete = True
        mblnWasAnythingCompleted = True

    End Sub

    ''' <summary>
    ''' Wraps each direct &lt;action&gt; child in a new CblvCmpAction and completes it. Error number
    ''' 1000 is adopted and the loop moves on. Any other error gets this element's path as Reference
    ''' and returns False at once, the default value. For example, with action A failing with 1000
    ''' and action B succeeding, the result is False and mobjError still holds A's error without a
    ''' path override.
    ''' </summary>
    Private Function CompleteSubActions(ByRef strSegmentContext As String, ByRef strViewSrcDocName As String) As Boolean
        Dim blnServiceError As Boolean
        For Each objEl As MSXML2.IXMLDOMElement In mobjElementElm.selectNodes("action")
            Dim objCmpAction As _CblvCmpChild = New CblvCmpAction
            objCmpAction.SetEl(objEl)
            objCmpAction.Complete(strSegmentContext, strViewSrcDocName)
            If objCmpAction.RpError.Number <> 0 Then
                mobjError.AdoptContent(objCmpAction.RpError)
                If mobjError.Number = 1000 Then
                    blnServiceError = True
                Else
                    mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                    Exit Function
                End If
            End If
        Next
        ' True only when no child reported error 1000 and no other error caused an early exit.
        Return Not blnServiceError
    End Function

    ''' <summary>
    ''' Has two independent parts. The pseudo-source part runs for "bound" or "select" mechanisms.
    ''' The source part runs for "initial" or "foreign" mechanisms, and only in document context
    ''' without a view-source document. Either failure adopts the SpecFuns error, sets the path and
    ''' returns False by default.
    ''' </summary>
    Private Function InsertMappTosBySrcService() As Boolean
        If mstrPSourceMechanism = "bound" Or mstrPSourceMechanism = "select" Then

            ' The service reference is read straight from getAttribute, not through
            ' GetSegmentAttribute, so a missing xref-to-pservice is passed on exactly as
            ' getAttribute returns it.
            If Not mobjSpecFuns.InsertMappTosBySrcService(mobjElementElm, _
                                                          mstrElementPSourceWay, _
                                                          mobjElementElm.getAttribute("xref-to-pservice")) Then '9.12.2010
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                Exit Function
            End If
        End If
        If mstrSourceMechanism = "initial" Or mstrSourceMechanism = "foreign" Then
            If mstrViewSrcDocName = "" And mstrElementContext = "document" Then
                If Not mobjSpecFuns.InsertMappTosBySrcService(mobjElementElm, _
                                                              mstrElementSourceWay, _
                                                              mobjElementElm.getAttribute("xref-to-service")) Then '9.12.2010
                    mobjError.AdoptContent(mobjSpecFuns.RpError)
                    mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                    Exit Function
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Resolves the pseudo-source first, then the normal source. Outside document context there is
    ''' never a source segment. With a view-source name, the view branch returns directly and skips
    ''' the completion check at the end. Otherwise HasSegmentOwnSource chooses between computing a
    ''' source and marking the element "own::". When a source segment exists, it must already carry
    ''' xcompleted="true"; if not, a stop reason is written and the result is False.
    ''' </summary>
    Private Function SetSourceReference() As Boolean

        '--- the pseudo-source definition
        If Not SetPsSourceRef() Then
            Exit Function
        End If

        If mstrElementContext = "document" Then
            If mstrViewSrcDocName <> "" Then
                ' The element's counterpart in the view-source document. Attribute copying and
                ' GetViewSourceAttrib later rely on this lookup.
                mobjViewSrcElm = mobjSpecFuns.GetDbSegmentByViewOf(mobjElementElm, mstrViewSrcDocName)
                If mobjSpecFuns.RpError.Number <> 0 Then
                    mobjError.AdoptContent(mobjSpecFuns.RpError)
                    mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                    Exit Function
                End If
                Dim strViewOfFilt As String = mobjSpecFuns.CreateStrViewOfFilter(mobjElementElm, mstrViewSrcDocName)
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Error_handler
                End If
                ' An empty filter string leaves any existing view-of-filter attribute unchanged.
                If strViewOfFilt <> "" Then
                    mobjElementElm.setAttribute("view-of-filter", strViewOfFilt)
                End If
                '--- 3.11.2010 A add
                If Left(rpU.GetAttribute(mobjElementElm, "source"), 5) = "count" Then
                    mblnExistSourceSegment = False
                    mstrSourceMechanism = "count"
                    mstrElementSourceWay = ""
                    mobjSourceElm = Nothing
                    Dim strSource As String = _
                        mobjSpecFuns.CreateStrSource(mobjElementNode)
                    If mobjSpecFuns.RpError.Number <> 0 Then
                        GoTo Error_handler
                    End If
                    ' CreateStrSource signals an unfinished source with the sentinel
                    ' "not-completed". The CreateStrSourceFilter calls below use a different
                    ' sentinel, "Source Not Completed".
                    If strSource = "not-completed" Then
                        SetSourceReference = False
                        mblnIsComplete = False
                        ' The second message part is appended only when the element has a
                        ' non-empty view-of attribute.
                        rXdU.SetStopReason(mobjElementElm, _
                                           rpLang("CblvCmpElement", 1, 2, 1) & _
                                           IIf(GetSegmentAttribute("view-of") <> "", rpLang("CblvCmpElement", 1, 2, 2), ""))
                        Exit Function
                    Else
                        mobjElementElm.setAttribute("source", strSource)
                    End If
                    '--- End 3.11.2010

                Else 'A old

                    If rpU.GetAttribute(mobjElementElm, "source") = "own::" Then
                        mblnExistSourceSegment = False
                        mstrSourceMechanism = "own"
                        mstrElementSourceWay = ""
                        mobjSourceElm = Nothing
                    Else

                        '--- Define the source element
                        mblnExistSourceSegment = True
                        ' Takes the text before the first colon. For example, "foreign:doc:x"
                        ' gives "foreign", and a string with no colon gives the whole string.
                        mstrSourceMechanism = Split(rpU.GetAttribute(mobjElementElm, "source"), ":")(0)
                        ' In the view branch the source way is not recomputed. It relies on an
                        ' xsource-way already on the element, and selectSingleNode evaluates it
                        ' relative to the element.
                        mstrElementSourceWay = mobjElementElm.getAttribute("xsource-way")
                        mobjSourceElm = mobjElementElm.selectSingleNode(mstrElementSourceWay)

                        '--- Define the source-filter
                        Dim strSource = mobjSpecFuns.CreateStrSourceFilter(mobjElementNode, (mstrViewSrcDocName <> ""))
                        If mobjSpecFuns.RpError.Number <> 0 Then
                            GoTo Error_handler
                        End If
                        If strSource = "Source Not Completed" Then
                            SetSourceReference = False
                            mstrElementSourceWay = ""
                            mblnIsComplete = False
                            rXdU.SetStopReason(mobjElementElm, _
                                               rpLang("CblvCmpElement", 1, 3, 1), _
                                               True)
                            Exit Function
                        Else
                            mobjElementElm.setAttribute("source-filter", strSource)
                        End If

                    End If

                End If
                ' Returns without reaching the xcompleted check on the source element at the end
                ' of the function.
                SetSourceReference = True
                Exit Function
            End If

            ' Elements without their own source get a computed source string, source filter,
            ' mechanism and source way. Both sentinel results become stop reasons, not errors.
            If Not rXdU.HasSegmentOwnSource(mobjElementNode) Then

                '--- Define the source
                Dim strSource As String = mobjSpecFuns.CreateStrSource(mobjElementNode)
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Error_handler
                End If
                If strSource = "not-completed" Then
                    SetSourceReference = False
                    mstrElementSourceWay = ""
                    mblnIsComplete = False
                    rXdU.SetStopReason(mobjElementElm, _
                                       rpLang("CblvCmpElement", 1, 4, 1) & _
                                       IIf(GetSegmentAttribute("view-of") <> "", rpLang("CblvCmpElement", 1, 4, 2), ""), _
                                       True)
                    Exit Function
                Else
                    mobjElementElm.setAttribute("source", strSource)
                End If

                '--- Define the source-filter
                Dim strSourceFilter = mobjSpecFuns.CreateStrSourceFilter(mobjElementNode, (mstrViewSrcDocName <> ""))
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Error_handler
                End If
                If strSourceFilter = "Source Not Completed" Then
                    SetSourceReference = False
                    mstrElementSourceWay = ""
                    mblnIsComplete = False
                    rXdU.SetStopReason(mobjElementElm, _
                                       rpLang("CblvCmpElement", 1, 5, 1), _
                                       True)
                    Exit Function
                Else
                    mobjElementElm.setAttribute("source-filter", strSourceFilter)
                End If

                ' Split with limit 2 keeps only the mechanism. For example, "initial::a/b" gives
                ' "initial".
                mstrSourceMechanism = Split(strSource, ":", 2)(0)

                mstrElementSourceWay = mobjSpecFuns.GetSegmentSourceWay(mobjElementNode)
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Error_handler
                End If
                ' The relative way is written before the source element is validated. After
                ' successful validation it is replaced by the absolute path.
                mobjElementElm.setAttribute("xsource-way", mstrElementSourceWay)

                '--- Define the Source element
                If strSource <> "own::" And Not strSource Like "count::*" Then
                    mobjSourceElm = mobjElementElm.selectSingleNode(mstrElementSourceWay)
                    ' A missing source element is treated as not ready, not as an error. Only a
                    ' stop reason is written, and mobjError stays clear.
                    If mobjSourceElm Is Nothing Then
                        SetSourceReference = False
                        mblnExistSourceSegment = False
                        rXdU.SetStopReason(mobjElementElm, _
                                           rpLang("CblvCmpElement", 1, 6, 1) & _
                                                  Mid(mstrElementSourceWay, 40) & _
                                                  rpLang("CblvCmpElement", 1, 6, 2) _
                        )
                        Exit Function
                    End If
                    ' A source that resolves to a non-element node is a hard error with number
                    ' 11112.
                    If mobjSourceElm.nodeName <> "element" Then
                        With mobjError
                            .ClassName = "CblvCmpElement"
                            .Description = rpLang("CblvCmpElement", 1, 7, 1) & mobjSourceElm.nodeName & rpLang("CblvCmpElement", 1, 7, 2)
                            .Number = 11112
                            .ProcedureName = "SetSourceReference"
                            .Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                        End With
                        mblnExistSourceSegment = False
                        SetSourceReference = False
                        Exit Function
                    End If
                    mstrElementSourceWay = rXdU.GetSegmentWayInXDS(mobjSourceElm)
                    mblnExistSourceSegment = True
                Else
                    mblnExistSourceSegment = False
                End If

            Else
                '--- completing own sources
                mobjElementElm.setAttribute("source", "own::")
                ' Keeps an existing xwritten-source; the other three own-source markers are
                ' overwritten.
                SetAttributeIfNotExist("xwritten-source", "own::")
                mobjElementElm.setAttribute("xsource-way", "none")
                mobjElementElm.setAttribute("xref-to-service", "none")
                mblnExistSourceSegment = False

            End If

        Else
            mblnExistSourceSegment = False
        End If

        ' The default result is set to True first, so only the two incomplete-source branches
        ' below turn it to False.
        SetSourceReference = True
        If mblnExistSourceSegment Then
            ' A source element without xcompleted has not been completed yet. This element waits,
            ' with WasAnythingCompleted False, until a later call finds the source stamped.
            If IsDBNull(mobjSourceElm.getAttribute("xcompleted")) Then
                mblnIsComplete = False
                mblnWasAnythingCompleted = False
                rXdU.SetStopReason(mobjElementElm, rpLang("CblvCmpElement", 1, 8, 1))
                Return False
            End If
            If mobjSourceElm.getAttribute("xcompleted") <> "true" Then
                mblnIsComplete = False
                mblnWasAnythingCompleted = False
                rXdU.SetStopReason(mobjElementElm, _
                                   rpLang("CblvCmpElement", 1, 9, 1) _
                )
                Return False
            Else
                mobjElementElm.setAttribute("xsource-way", mstrElementSourceWay)
            End If
        End If
        Exit Function

' Shared exit for SpecFuns failures. It copies SpecFuns' error and points Reference at this
' element.
Error_handler:
        With mobjError
            .AdoptContent(mobjSpecFuns.RpError)
            .Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
        End With
        Return False

    End Function

    ''' <summary>
    ''' Works only in document context with a non-empty pseudo parameter from the owner definition;
    ''' otherwise it returns True with no pseudo-source. It writes the pseudo-source and
    ''' pseudo-select attributes, finds the pseudo-source element unless the source is counted, and
    ''' validates that element. It then copies its source attributes onto this element and requires
    ''' it to be complete before setting pseudo-subarea-no.
    ''' </summary>
    Private Function SetPsSourceRef() As Boolean
        Dim strPseudoSource As String
        Dim strPSourceBehaviour As String
        Dim strPSource As String
        Dim strFromSegmFig As String
        ' Cleared on every call so that CompleteAttributes never copies from an element found in
        ' an earlier call.
        mobjPsSrcElm = Nothing
        mblnExistPSourceSegment = False

        strPseudoSource = rXdU.GetOwnerDefParametr(mobjElementElm, "pseudo")
        If mstrElementContext <> "document" Or strPseudoSource = "" Then
            Return True
        End If
        strPSource = mobjSpecFuns.CreateStrPsSource(mobjElementNode, strPseudoSource)
        If mobjSpecFuns.RpError.Number <> 0 Then
            GoTo Error_handler
        End If
        If strPSource = "not-completed" Then
            SetPsSourceRef = False
            mstrElementPSourceWay = ""
            mblnIsComplete = False
            rXdU.SetStopReason(mobjElementElm, _
                               rpLang("CblvCmpElement", 1, 11, 1))
            Exit Function
        Else
            mobjElementElm.setAttribute("pseudo-source", strPSource)
        End If

        ' The "of" word is read before the next line replaces strPseudoSource with its
        ' parameter-list form. GetSegmentSourceWay receives it later as the starting segment.
        strFromSegmFig = Trim(rpU.GetWordValue(strPseudoSource, "of"))
        strPseudoSource = rXdU.ConvertPseudoToParamList(strPseudoSource)

        strPSourceBehaviour = mobjSpecFuns.CreateStrPseudoSelect(mobjElementNode, strPseudoSource)
        If mobjSpecFuns.RpError.Number <> 0 Then
            GoTo Error_handler
        End If
        If strPSourceBehaviour = "Source Not Completed" Then
            SetPsSourceRef = False
            mstrElementPSourceWay = ""
            mblnIsComplete = False
            rXdU.SetStopReason(mobjElementElm, _
                               rpLang("CblvCmpElement", 2, 1, 1), _
                               True)
            Exit Function
        Else
            mobjElementElm.setAttribute("pseudo-select", strPSourceBehaviour)
        End If

        ' Text before the first colon of the pseudo-source string. InsertMappTosBySrcService tests
        ' it for "bound" or "select".
        mstrPSourceMechanism = Split(strPSource, ":", 2)(0)

        mstrElementPSourceWay = mobjSpecFuns.GetSegmentSourceWay(mobjElementNode, True, strFromSegmFig)
        If mobjSpecFuns.RpError.Number <> 0 Then
            GoTo Error_handler
        End If
        mobjElementElm.setAttribute("xpsource-way", mstrElementPSourceWay)
        ' xps-ref is written only for an absolute way, one that starts with "/". It is built from
        ' the text after "/content/", with a leading slash put back.
        If Left(mstrElementPSourceWay, 1) = "/" Then
            mobjElementElm.setAttribute("xps-ref", rXdU.ConvertXDSPathToReference( _
                        "/" & rpU.SubstrAfter(mstrElementPSourceWay, "/content/")))
        End If

        ' A counted pseudo-source has no element to look up, and every later check is skipped.
        If Not strPSource Like "count::*" Then
            mobjPsSrcElm = mobjElementElm.selectSingleNode(mstrElementPSourceWay)
            ' A missing pseudo-source element only writes a stop reason and returns False, so
            ' mobjError stays clear.
            If mobjPsSrcElm Is Nothing Then
                SetPsSourceRef = False
                mblnExistPSourceSegment = False
                rXdU.SetStopReason(mobjElementElm, _
                                   rpLang("CblvCmpElement", 2, 2, 1) & _
                                          Mid(mstrElementPSourceWay, 40) & _
                                          rpLang("CblvCmpElement", 2, 2, 2) _
                )
                Exit Function
            End If
            If mobjPsSrcElm.nodeName <> "element" Then
                With mobjError
                    .ClassName = "CblvCmpElement"
                    .Description = rpLang("CblvCmpElement", 2, 3, 1) & mobjPsSrcElm.nodeName & rpLang("CblvCmpElement", 2, 3, 2)
                    .Number = 10112
                    .ProcedureName = "SetPsSourceRef"
                    .Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                End With
                mblnExistPSourceSegment = False
                SetPsSourceRef = False
                Exit Function
            End If
            ' When the part between colons is non-empty, the pseudo-source's repeat segment must
            ' be the content node itself; any other result is error 181.
            If rpU.SubstrBetween(strPSource, ":") <> "" Then
                If rXdU.GetSourceRepeatSegm(mobjPsSrcElm, True).nodeName <> "content" Then
                    With mobjError
                        .ClassName = "CblvCmpElement"
                        .Description = rpLang("CblvCmpElement", 2, 4, 1)
                        .Number = 181
                        .ProcedureName = "SetPsSourceRef"
                        .Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                    End With
                    mblnExistPSourceSegment = False
                    SetPsSourceRef = False
                    Exit Function
                End If
            End If

            ' When the pseudo-source is itself counted, this element becomes an own source.
            ' Otherwise it takes the pseudo-source's four source attributes, so the source branch
            ' of SetSourceReference sees them.
            If rpU.GetAttribute(mobjPsSrcElm, "source") Like "count::*" Then
                mobjElementElm.setAttribute("source", "own::")
                mobjElementElm.setAttribute("xwritten-source", "own::")
                mobjElementElm.setAttribute("xref-to-service", "none")
                mobjElementElm.setAttribute("xsource-way", "none")
            Else
                rpU.AdoptAttribute("source", mobjPsSrcElm, mobjElementElm)
                rpU.AdoptAttribute("xwritten-source", mobjPsSrcElm, mobjElementElm)
                rpU.AdoptAttribute("xref-to-service", mobjPsSrcElm, mobjElementElm)
                rpU.AdoptAttribute("xsource-way", mobjPsSrcElm, mobjElementElm)
            End If

            mstrElementPSourceWay = rXdU.GetSegmentWayInXDS(mobjPsSrcElm)
            mblnExistPSourceSegment = True
        Else
            mblnExistPSourceSegment = False
        End If

        SetPsSourceRef = True
        If mblnExistPSourceSegment Then
            ' As with normal sources, an unstamped or unfinished pseudo-source element holds this
            ' element back with a stop reason, not an error.
            If IsDBNull(mobjPsSrcElm.getAttribute("xcompleted")) Then
                mblnIsComplete = False
                mblnWasAnythingCompleted = False
                rXdU.SetStopReason(mobjElementElm, _
                                    rpLang("CblvCmpElement", 2, 5, 1) _
                )
                SetPsSourceRef = False
                Exit Function
            End If

            If mobjPsSrcElm.getAttribute("xcompleted") <> "true" Then
                mblnIsComplete = False
                mblnWasAnythingCompleted = False
                rXdU.SetStopReason(mobjElementElm, _
                                     rpLang("CblvCmpElement", 2, 6, 1) _
                )
                SetPsSourceRef = False
                Exit Function
            Else
                mobjElementElm.setAttribute("xpsource-way", mstrElementPSourceWay)
                ' pseudo-subarea-no is computed only if it is still missing. The error test after
                ' it reads whatever SpecFuns holds, even when the call was skipped.
                If IsDBNull(mobjElementElm.getAttribute("pseudo-subarea-no")) Then
                    mobjSpecFuns.SetPseudoSubAreaNo(mobjElementElm, mobjPsSrcElm)
                End If
                If mobjSpecFuns.RpError.Number <> 0 Then
                    mobjError.AdoptContent(mobjSpecFuns.RpError)
                    SetPsSourceRef = False
                    Exit Function
                End If
            End If
        End If


        Exit Function

' Copies the SpecFuns error and points Reference at this element.
Error_handler:
        mobjError.AdoptContent(mobjSpecFuns.RpError)
        mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
        Return False

    End Function

    ''' <summary>
    ''' Derives the element's attributes in stages: name check, based-on template defaults, copies
    ''' from the view source, copies from the pseudo-source, then opened, export-if, source-key and
    ''' head-width-infl. After that comes either the service pair take-from/xtake-from-way or the
    ''' long per-attribute chain. strSource tracks the attribute being built, so that the error
    ''' handler's stop reason can name it.
    ''' </summary>
    Private Function CompleteAttributes() As Boolean
        Dim strElementName As String
        Dim objSubElm As MSXML2.IXMLDOMElement
        Dim strSource As String
        Dim strSecrecyLev As String

        ' Every early Exit Function therefore reports failure.
        CompleteAttributes = False
        '--- name

        strElementName = GetSegmentAttribute("name")
        If Not mobjSpecFuns.IsNameValid(strElementName) Then
            mobjError.AdoptContent(mobjSpecFuns.RpError)
            ' The element's short, its label and its parent's name are appended to the adopted
            ' message to help locate the bad name.
            mobjError.Description = mobjError.Description & vbCrLf & _
                    "(short: " & rpU.GetAttribute(mobjElementElm, "short") & ", label: " & rpU.GetAttribute(mobjElementElm, "label") & _
                     rpLang("CblvCmpElement", 2, 8, 1) & rpU.GetAttribute(mobjElementElm.parentNode, "name")
            Exit Function
        End If


        ' TestBaseOnLink is evaluated again for each branch test, and each "Wrong" result can
        ' write its own error into mobjError.
        If TestBaseOnLink() = "Usable" Then
            If mstrElementContext <> "service" Then
                ' BaseOneElementAttributeOn fills only attributes that are still missing, so
                ' values written on the element win over template values.
                Dim strBasedOn As String = Trim(GetSegmentAttribute("based-on"))
                BaseOneElementAttributeOn("label")
                BaseOneElementAttributeOn("label-for-table")
                BaseOneElementAttributeOn("short")
                BaseOneElementAttributeOn("concept")
                BaseOneElementAttributeOn("autoidentity")
                BaseOneElementAttributeOn("descr")
                BaseOneElementAttributeOn("place-holder")
                BaseOneElementAttributeOn("disclonable")
                BaseOneElementAttributeOn("data")
                BaseOneElementAttributeOn("input")
                BaseOneElementAttributeOn("quick-offer")
                BaseOneElementAttributeOn("character")
                BaseOneElementAttributeOn("icon")
                BaseOneElementAttributeOn("initial")
                BaseOneElementAttributeOn("custom-temp")
                BaseOneElementAttributeOn("index")
                BaseOneElementAttributeOn("messenger")
                BaseOneElementAttributeOn("typical")
                BaseOneElementAttributeOn("dad-info")
                BaseOneElementAttributeOn("secrecy-lev")
                BaseOneElementAttributeOn("section")
                BaseOneElementAttributeOn("style")
                BaseOneElementAttributeOn("style-of-label")
                BaseOneElementAttributeOn("unique")

                ' Template mapping is checked for errors, while the language structures on the
                ' next line are not.
                rpCompleting.ElementTemplates.BaseMappToOn(mobjElementElm, strBasedOn)
                If rpCompleting.ElementTemplates.RpError.Number <> 0 Then
                    mobjError.AdoptContent(rpCompleting.ElementTemplates.RpError)
                    mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                    Exit Function
                End If
                '--- Lang structures
                rpCompleting.ElementTemplates.BaseLangOn(mobjElementElm, strBasedOn)
            End If
        ElseIf TestBaseOnLink() = "Wrong" Then
            CompleteAttributes = False
            rXdU.SetStopReason(mobjElementElm, _
                               rpLang("CblvCmpElement", 2, 9, 1), _
                               True)
            Exit Function
        End If

        ' Copies attributes from the view-source element. "data" keeps its listed parts through
        ' AdoptAttributeWithPartsProtection, "section" is recomputed only when missing, and the
        ' select list is cloned only when the element has none. Some copies pass True as a fourth
        ' argument; "short", "index", "opened", "messenger", "typical" and "unique" do not.
        If mstrViewSrcDocName <> "" Then
            rpU.AdoptAttribute("label", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("label-for-table", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("short", mobjViewSrcElm, mobjElementElm)
            rpU.AdoptAttribute("concept", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("descr", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("place-holder", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("disclonable", mobjViewSrcElm, mobjElementElm, True) '5.10.2010
            rpU.AdoptAttribute("icon", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("repetition", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("secrecy-lev", mobjViewSrcElm, mobjElementElm, True) '15.10.2014
            rpU.AdoptAttribute("style", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("style-of-label", mobjViewSrcElm, mobjElementElm, True)
            rXdU.AdoptAttributeWithPartsProtection("data", _
                mobjViewSrcElm, mobjElementElm, _
                "currency,min-length,max-exclusive,max-inclusive,min-exclusive,min-inclusive,pattern")
            rpU.AdoptAttribute("autoidentity", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("input", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("index", mobjViewSrcElm, mobjElementElm)    'Потянуть в element в любом случае
            rpU.AdoptAttribute("opened", mobjViewSrcElm, mobjElementElm)
            rpU.AdoptAttribute("messenger", mobjViewSrcElm, mobjElementElm)
            rpU.AdoptAttribute("typical", mobjViewSrcElm, mobjElementElm)
            rpU.AdoptAttribute("quick-offer", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("character", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("initial", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("custom-temp", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("dad-info", mobjViewSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("unique", mobjViewSrcElm, mobjElementElm)
            If GetSegmentAttribute("section") = "" Then
                rpU.SetFullAttribute(mobjElementElm, "section", mobjSpecFuns.CreateStrSection( _
                    GetParentAttribute("section"), GetSegmentAttribute("section"), _
                    "", GetSegmentAttribute("secrecy-lev"), GetViewSourceAttrib("section"), GetViewSourceAttrib("secrecy-lev"), "foreign"))
            End If

            ' This uses And, not AndAlso, so both selectNodes queries run every time.
            If mobjElementElm.selectNodes("select").length = 0 And mobjViewSrcElm.selectNodes("select").length > 0 Then
                mobjElementElm.appendChild(mobjViewSrcElm.selectSingleNode("select").cloneNode(True))
            End If
            mobjSpecFuns.TransferLangSubStruct(mobjViewSrcElm, mobjElementElm)
        End If

        ' Mirrors the view-source copy, with "required" added, for a pseudo-source found in
        ' SetPsSourceRef.
        If Not mobjPsSrcElm Is Nothing Then
            rpU.AdoptAttribute("label", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("label-for-table", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("short", mobjPsSrcElm, mobjElementElm)
            rpU.AdoptAttribute("concept", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("descr", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("place-holder", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("disclonable", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("icon", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("repetition", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("secrecy-lev", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("style", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("style-of-label", mobjPsSrcElm, mobjElementElm, True)
            rXdU.AdoptAttributeWithPartsProtection("data", _
                                                    mobjPsSrcElm, mobjElementElm, _
                                                    "currency,min-length,max-exclusive,max-inclusive,min-exclusive,min-inclusive,pattern")
            rpU.AdoptAttribute("autoidentity", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("input", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("index", mobjPsSrcElm, mobjElementElm)    'Потянуть в element в любом случае
            rpU.AdoptAttribute("opened", mobjPsSrcElm, mobjElementElm)
            rpU.AdoptAttribute("messenger", mobjPsSrcElm, mobjElementElm)
            rpU.AdoptAttribute("typical", mobjPsSrcElm, mobjElementElm)
            rpU.AdoptAttribute("quick-offer", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("character", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("initial", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("custom-temp", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("dad-info", mobjPsSrcElm, mobjElementElm, True)
            rpU.AdoptAttribute("required", mobjPsSrcElm, mobjElementElm)
            rpU.AdoptAttribute("unique", mobjPsSrcElm, mobjElementElm)
            If GetSegmentAttribute("section") = "" Then
                rpU.SetFullAttribute(mobjElementElm, "section", mobjSpecFuns.CreateStrSection( _
                    GetParentAttribute("section"), GetSegmentAttribute("section"), _
                    "", GetSegmentAttribute("secrecy-lev"), rpU.GetAttribute(mobjPsSrcElm, "section"), _
                    rpU.GetAttribute(mobjPsSrcElm, "secrecy-lev"), "foreign"))
            End If

            If mobjElementElm.selectNodes("select").length = 0 And mobjPsSrcElm.selectNodes("select").length > 0 Then
                mobjElementElm.appendChild(mobjPsSrcElm.selectSingleNode("select").cloneNode(True))
            End If
            mobjSpecFuns.TransferLangSubStruct(mobjPsSrcElm, mobjElementElm)
        End If

        ' strSource is updated before each step so that a handler reached from that step names the
        ' attribute.
        strSource = "opened"
        rpU.SetFullAttribute(mobjElementElm, "opened", _
            mobjSpecFuns.CreateStrOpened(GetSegmentAttribute(strSource), _
            GetSourceAttribute(strSource)))
        If mobjSpecFuns.RpError.Number <> 0 Then
            GoTo Error_handler
        End If


        strSource = "export-if"
        rpU.SetFullAttribute(mobjElementElm, _
            "export-if", mobjSpecFuns.CreateStrExportIf( _
                               GetParentAttribute("export-if"), _
                               GetSegmentAttribute("export-if"), _
                               GetSourceAttribute("export-if"), _
                               mstrElementContext), , , mobjSpecFuns.RpError.Number)

        If mobjSpecFuns.RpError.Number <> 0 Then
            GoTo Error_handler
        End If

        ' source-key is computed here for every context, and again further down for document
        ' elements.
        strSource = "source-key"
        rpU.SetFullAttribute(mobjElementElm, "source-key", _
                mobjSpecFuns.CreateStrSourceKey(mobjElementNode), , , mobjSpecFuns.RpError.Number)

        If mobjSpecFuns.RpError.Number <> 0 Then
            GoTo Error_handler
        End If

        strSource = "head-width-infl"
        rpU.SetFullAttribute(mobjElementElm, "head-width-infl", _
            mobjSpecFuns.CreateStrHeadWidthInfl( _
                GetSegmentAttribute("head-width-infl")))

        If mobjSpecFuns.RpError.Number <> 0 Then
            GoTo Error_handler
        End If

        ' Service elements get take-from and xtake-from-way, then lose their source attribute. A
        ' False from CreateAttrXTakeFormWay goes to the handler, which reads SpecFuns' error.
        If mstrElementContext = "service" Then
            '--- take-from
            strSource = "take-from"
            rpU.SetFullAttribute(mobjElementElm, _
                        "take-from", mobjSpecFuns.CreateStrTakeFrom(mobjElementNode))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If
            strSource = "xtake-from-way"
            If Not mobjSpecFuns.CreateAttrXTakeFormWay(mobjElementNode) Then
                GoTo Error_handler
            End If
            rpU.RemoveAttribute(mobjElementNode, "source")
        Else

            '--- repetition
            strSource = "repetition"
            ' CreateStrRepetition learns whether a view source and a pseudo-source are present,
            ' and gets the current source text.
            rpU.SetFullAttribute(mobjElementElm, "repetition", _
                    mobjSpecFuns.CreateStrRepetition(mobjElementElm, _
                                                     (mstrViewSrcDocName <> ""), False, _
                                                     GetSegmentAttribute("source"), _
                                                     Not mobjPsSrcElm Is Nothing, _
                                                     True))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- label
            strSource = "label"
            rpU.SetFullAttribute(mobjElementElm, "label", _
                    mobjSpecFuns.CreateStrLabel(GetSegmentAttribute("label"), _
                                                GetSourceAttribute("label"), IsDBNull(mobjElementElm.getAttribute("label"))))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- short
            strSource = "short"
            rpU.SetFullAttribute(mobjElementElm, "short", _
                mobjSpecFuns.CreateStrShort(GetSegmentAttribute("short"), strElementName))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If
            ' Validates the value just written. A False result routes to the handler, which adopts
            ' whatever error SpecFuns holds.
            If Not mobjSpecFuns.IsShortValid(GetSegmentAttribute("short")) Then
                GoTo Error_handler
            End If

            '--- concept
            strSource = "concept"
            rpU.SetFullAttribute(mobjElementElm, "concept", _
                mobjSpecFuns.CreateStrConcept(mobjElementElm, GetSourceAttribute("concept")))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- descr
            strSource = "descr"
            rpU.SetFullAttribute(mobjElementElm, "descr", _
                mobjSpecFuns.CreateStrDescr( _
                        GetSegmentAttribute("descr"), "element", GetSegmentAttribute("label"), GetSourceAttribute("descr")))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- place-holder
            strSource = "place-holder"
            rpU.SetFullAttribute(mobjElementElm, "place-holder", _
                mobjSpecFuns.CreateStrPlaceHolder(GetSegmentAttribute("place-holder"), GetSourceAttribute("place-holder")))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- data
            strSource = "data"
            rpU.SetFullAttribute(mobjElementElm, "data", _
                mobjSpecFuns.CreateStrDataToDType(GetSegmentAttribute("data"), GetSourceAttribute("data"), mobjElementElm))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- input
            strSource = "input"
            rpU.SetFullAttribute(mobjElementElm, "input", _
                mobjSpecFuns.CreateStrInputToFType(GetSegmentAttribute("input"), mobjElementElm, GetSourceAttribute("input")))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- custom-temp
            strSource = "custom-temp"
            rpU.SetFullAttribute(mobjElementElm, "custom-temp", _
                mobjSpecFuns.CreateStrFieldTemp(GetSegmentAttribute("custom-temp"), GetSourceAttribute("custom-temp"), False))

            '22.3.2015
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If
            '--- quick-offer
            strSource = "quick-offer"
            rpU.SetFullAttribute(mobjElementElm, "quick-offer", _
                mobjSpecFuns.CreateStrQuickOffer(GetSegmentAttribute("quick-offer"), mobjElementElm))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- label-by
            strSource = "label-by"
            rpU.SetFullAttribute(mobjElementElm, "label-by", _
                    mobjSpecFuns.CreateStrLabelBy(GetSegmentAttribute("label-by"), mobjElementElm), , , mobjSpecFuns.RpError.Number)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If


            '--- autoidentity
            strSource = "autoidentity"
            rpU.SetFullAttribute(mobjElementElm, "autoidentity", _
                    mobjSpecFuns.CreateStrAutoidentity(mobjElementElm))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If


            '--- icon
            strSource = "icon"
            rpU.SetFullAttribute(mobjElementElm, "icon", _
                mobjSpecFuns.CreateStrIcon(mobjElementElm, GetSegmentAttribute("icon"), GetSourceAttribute("icon"), GetSegmentAttribute("d-type"), GetSegmentAttribute("f-type")))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- messenger
            strSource = "messenger"
            rpU.SetFullAttribute(mobjElementElm, "messenger", _
                    mobjSpecFuns.CreateStrMessenger(GetSegmentAttribute(strSource), GetSegmentAttribute("d-type")), True)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- typical
            strSource = "typical"
            rpU.SetFullAttribute(mobjElementElm, "typical", _
                mobjSpecFuns.CreateStrTypical(GetSegmentAttribute("typical")), True)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- initial
            strSource = "initial"
            ' CreateStrInitial learns whether a real source segment exists, and gets the source's
            ' initial value.
            rpU.SetFullAttribute(mobjElementElm, "initial", _
                mobjSpecFuns.CreateStrInitial(mobjElementElm, mblnExistSourceSegment, GetSourceAttribute("initial")), , True)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- required
            strSource = "required"
            rpU.SetFullAttribute(mobjElementElm, "required", _
                mobjSpecFuns.CreateStrRequired( _
                     GetParentAttribute("required"), GetSegmentAttribute("required"), GetSourceAttribute("required"), _
                     GetViewSourceAttrib("required"), mstrSourceMechanism), True)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- secrecy-lev
            strSource = "secrecy-lev"
            ' The pre-recomputation secrecy level is kept so that CreateStrSection below receives
            ' both the new value and this original one.
            strSecrecyLev = rpU.GetAttribute(mobjElementElm, "secrecy-lev")
            rpU.SetFullAttribute(mobjElementElm, "secrecy-lev", _
                    mobjSpecFuns.CreateStrSecrecyLev( _
                        GetParentAttribute("secrecy-lev"), _
                        strSecrecyLev, "", GetSourceAttribute("secrecy-lev"), _
                        mstrSourceMechanism, GetViewSourceAttrib("secrecy-lev")))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- section
            strSource = "section"
            rpU.SetFullAttribute(mobjElementElm, "section", _
                mobjSpecFuns.CreateStrSection( _
                        GetParentAttribute("section"), GetSegmentAttribute("section"), "", GetSegmentAttribute("secrecy-lev"), _
                        GetSourceAttribute("section"), GetSourceAttribute("secrecy-lev"), mstrSourceMechanism, , _
                        strSecrecyLev, , _
                        GetViewSourceAttrib("section"), GetViewSourceAttrib("secrecy-lev")))

            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- style
            strSource = "style"
            rpU.SetFullAttribute(mobjElementElm, "style", _
                    mobjSpecFuns.CreateStrStyle(GetSegmentAttribute(strSource), GetSourceAttribute(strSource)))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- style-of-label
            strSource = "style-of-label"
            rpU.SetFullAttribute(mobjElementElm, "style-of-label", _
                mobjSpecFuns.CreateStrStyleOfLabel(GetSegmentAttribute(strSource), GetSourceAttribute(strSource)))
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- unique 18.1.2010
            strSource = "unique"
            rpU.SetFullAttribute(mobjElementElm, "unique", _
                           mobjSpecFuns.CreateStrUnique(GetParentAttribute("unique"), GetSegmentAttribute("unique")), _
                                                        True)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- disclonable
            strSource = "disclonable"
            rpU.SetFullAttribute(mobjElementElm, "disclonable", _
                    mobjSpecFuns.CreateStrDisclonable(GetSegmentAttribute("disclonable")), True)
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Error_handler
            End If

            '--- linked-offer
            If mstrElementContext = "document" Then
                strSource = "linked-offer"
                rpU.SetFullAttribute(mobjElementElm, "linked-offer", mobjSpecFuns.CreateStrLinkedOffer(mobjElementNode), , , mobjSpecFuns.RpError.Number)
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Error_handler
                End If

                strSource = "mapp-to"
                mobjSpecFuns.CheckMappToElements(mobjElementElm)
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Error_handler
                End If

                strSource = "modification"
                mobjSpecFuns.CheckModificationElements(mobjElementElm)
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Error_handler
                End If

                '--- dad-info
                strSource = "dad-info"
                rpU.SetFullAttribute(mobjElementElm, "dad-info", _
                    mobjSpecFuns.CreateStrDadInfo(mobjElementElm))
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Error_handler
                End If

                '--- character
                strSource = "character"
                rpU.SetFullAttribute(mobjElementElm, "character", _
                    mobjSpecFuns.CreateStrCharacter(mobjElementElm))
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Error_handler
                End If

                '--- index
                strSource = "index"
                rpU.SetFullAttribute(mobjElementElm, _
                    "index", mobjSpecFuns.CreateStrIndex(GetSegmentAttribute("index")), True)
                If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                strSource = "source-key"
                rpU.SetFullAttribute(mobjElementElm, "source-key", _
                                     mobjSpecFuns.CreateStrSourceKey(mobjElementNode), , , mobjSpecFuns.RpError.Number)
                If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                '--- source-behaviour
                strSource = "source-behaviour"
                rpU.SetFullAttribute(mobjElementElm, "source-behaviour", _
                    mobjSpecFuns.CreateStrSourceBehaviour( _
                        GetSegmentAttribute(strSource), mobjElementElm))
                If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                strSource = "pseudo-behaviour"
                rpU.SetFullAttribute(mobjElementElm, "pseudo-behaviour", _
                    mobjSpecFuns.CreateStrPseudoBehaviour(mobjElementElm))
                If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                strSource = "starting-specification"
                rpU.SetFullAttribute(mobjElementElm, "starting-specification", _
                    mobjSpecFuns.CreateStrStartingSpecification( _
                        mobjElementNode, mobjSourceElm))
                If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                strSource = "appear-if"
                rpU.SetFullAttribute(mobjElementElm, "appear-if", _
                    mobjSpecFuns.CreateStrAppearIf( _
                        GetSegmentAttribute("appear-if"), mobjElementElm, mstrElementContext), , , _
                        mobjSpecFuns.RpError.Number)
                If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                strSource = "edit-if"
                rpU.SetFullAttribute(mobjElementElm, "edit-if", _
                    mobjSpecFuns.CreateStrEditIf( _
                        GetSegmentAttribute("edit-if"), mobjElementElm, mstrElementContext), , , _
                        mobjSpecFuns.RpError.Number)
                If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                strSource = "required-if"
                rpU.SetFullAttribute(mobjElementElm, "required-if", _
                    mobjSpecFuns.CreateStrRequiredIf( _
                        GetSegmentAttribute("required-if"), mobjElementElm, mstrElementContext), , , _
                        mobjSpecFuns.RpError.Number)
                If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                Dim strElemSecrecy As String = rpU.GetAttribute(mobjElementElm, "secrecy-lev")
                Dim strElemSection As String = rpU.GetAttribute(mobjElementElm, "section")
                ' Each select option gets its own appear-if, secrecy-lev and section. Secrecy uses
                ' fixed "1" arguments, and section uses no parent or source values. An option
                ' without a content attribute stops completion with error 450, built from the
                ' CblvCmpText message table.
                For Each objSubElm In mobjElementElm.selectNodes("select/option")
                    strSource = "appear-if"
                    rpU.SetFullAttribute(objSubElm, "appear-if", _
                        mobjSpecFuns.CreateStrAppearIf( _
                            rpU.GetAttribute(objSubElm, "appear-if"), mobjElementElm, mstrElementContext, False, True), , , _
                            mobjSpecFuns.RpError.Number)
                    If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                    strSource = "secrecy-lev"
                    rpU.SetFullAttribute(objSubElm, "secrecy-lev", _
                            mobjSpecFuns.CreateStrSecrecyLev( _
                                "1", _
                                rpU.GetAttribute(objSubElm, "secrecy-lev"), "1", "", "", ""))
                    If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                    strSource = "section"
                    rpU.SetFullAttribute(objSubElm, "section", _
                        mobjSpecFuns.CreateStrSection( _
                                "", rpU.GetAttribute(objSubElm, "section"), _
                                "", rpU.GetAttribute(objSubElm, "secrecy-lev"), _
                                "", "", "", , _
                                "", , _
                                ""))
                    If mobjSpecFuns.RpError.Number <> 0 Then GoTo Error_handler

                    strSource = "content"
                    If rpU.GetAttribute(objSubElm, "content") = "" Then
                        With mobjError
                            .ClassName = "CblvCmpElement"
                            .Description = rpLang("CblvCmpText", 1, 2, 1) & _
                                           "  <option value='" & rpU.GetAttribute(objSubElm, "value") & "'..."
                            .Reference = rXdU.GetSegmentWayInXDS(mobjElementElm)
                            .ProcedureName = "CompleteAttributes"
                            .Number = 450
                        End With
                        CompleteAttributes = False
                        Exit Function
                    End If
                Next
            End If
        End If

        CompleteAttributes = True
        Exit Function

Error_handler:
        ' An empty result for a required attribute is downgraded. The SpecFuns error number is
        ' reset to 0 and a stop reason naming the attribute in strSource is written, so the
        ' function returns False with mobjError untouched.
        If mobjSpecFuns.RpError.Number = eErrors.EmptyRequiredResult Then
            '--- completing error
            mobjSpecFuns.RpError.Number = 0
            rXdU.SetStopReason(mobjElementElm, _
                               rpLang("CblvCmpElement", 2, 10, 1) & strSource & rpLang("CblvCmpElement", 2, 10, 2), True)
            Exit Function
        End If
        ' Any other failure is copied and located at this element.
        mobjError.AdoptContent(mobjSpecFuns.RpError)
        mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
        Exit Function
    End Function

    ''' <summary>
    ''' Sets the attribute when it is missing. When it is present but empty, it is replaced only if
    ''' blnReplaceEmptyAttributes is True; a non-empty value is never overwritten.
    ''' </summary>
    Private Sub SetAttributeIfNotExist( _
                    ByRef strName As String, _
                    ByRef strValue As Object, _
                    Optional ByRef blnReplaceEmptyAttributes As Boolean = False)
        If IsNothing(blnReplaceEmptyAttributes) Then _
                                               blnReplaceEmptyAttributes = False
        If IsDBNull(mobjElementElm.getAttribute(strName)) Then
            mobjElementElm.setAttribute(strName, strValue)
        ElseIf mobjElementElm.getAttribute(strName) = "" And _
               blnReplaceEmptyAttributes = True Then
            mobjElementElm.setAttribute(strName, strValue)
        End If
    End Sub

    ''' <summary>
    ''' Turns the DBNull that getAttribute returns for a missing attribute into "", so callers can
    ''' compare with "".
    ''' </summary>
    Private Function GetSegmentAttribute( _
                        ByRef strAttributeName As String) As String
        If IsDBNull(mobjElementElm.getAttribute(strAttributeName)) Then
            Return ""
        Else
            Return mobjElementElm.getAttribute(strAttributeName)
        End If
    End Function

    ''' <summary>
    ''' Returns "" outside document context or when no source segment exists, so the CreateStr*
    ''' helpers get no source value for own, counted or service elements.
    ''' </summary>
    Private Function GetSourceAttribute( _
                        ByRef strAttributeName As String) As String
        If mstrElementContext = "document" And mblnExistSourceSegment Then
            Return rpU.GetAttribute(mobjSourceElm, strAttributeName)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns a value only in document context, with a view-source name and a view-source element
    ''' found; otherwise it returns "".
    ''' </summary>
    Private Function GetViewSourceAttrib( _
                        ByRef strAttributeName As String) As String
        If mstrElementContext = "document" And mstrViewSrcDocName <> "" And Not mobjViewSrcElm Is Nothing Then
            If IsDBNull(mobjViewSrcElm.getAttribute(strAttributeName)) Then
                Return ""
            Else
                Return mobjViewSrcElm.getAttribute(strAttributeName)
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' For an "area" parent it reads the parent's attribute. For a "content" or "service" parent it
    ''' reads the text of the first child element named strAttributeName under the grandparent. For
    ''' example, a content parent and "required" evaluate "../required". Any other parent yields "".
    ''' </summary>
    Private Function GetParentAttribute( _
                        ByRef strAttributeName As String) As String

        If mobjParentElement.nodeName = "area" Then
            If IsDBNull(mobjParentElement.getAttribute(strAttributeName)) Then
                Return ""
            Else
                Return mobjParentElement.getAttribute(strAttributeName)
            End If
        ElseIf mobjParentElement.nodeName = "content" Or mobjParentElement.nodeName = "service" Then
            If mobjParentElement.selectNodes("../" & strAttributeName).length > 0 Then
                Return mobjParentElement.selectNodes("../" & strAttributeName)(0).text
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Copies one attribute from the based-on template, only when the element lacks it and the
    ''' template defines it.
    ''' </summary>
    Private Sub BaseOneElementAttributeOn(ByRef strAttributeName As String)
        Dim strBasedon As String = Trim(mobjElementElm.getAttribute("based-on"))
        If IsDBNull(mobjElementElm.getAttribute(strAttributeName)) Then
            If rpCompleting.ElementTemplates.HasDefinedS(strBasedon, strAttributeName) Then
                mobjElementElm.setAttribute(strAttributeName, rpCompleting.ElementTemplates.GetParameterValue(strBasedon, strAttributeName))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Maps the based-on test to a result. "Usable" merges the template's select and succeeds
    ''' unless ElementTemplates reports an error. "Wrong" writes a stop reason and fails. "NotExist"
    ''' succeeds without changes.
    ''' </summary>
    Private Function BaseSelectsOn() As Boolean
        If TestBaseOnLink() = "Usable" Then
            rpCompleting.ElementTemplates.BaseSelectOn(mobjElementElm)
            If rpCompleting.ElementTemplates.RpError.Number = 0 Then
                Return True
            Else
                mobjError.AdoptContent(rpCompleting.ElementTemplates.RpError)
                mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                Return False
            End If
        ElseIf TestBaseOnLink() = "Wrong" Then
            rXdU.SetStopReason(mobjElementElm, _
                               rpLang("CblvCmpElement", 3, 1, 1), _
                               True)
            Return False
        ElseIf TestBaseOnLink() = "NotExist" Then
            Return True
        Else
            rXdU.SetStopReason(mobjElementElm, _
                               rpLang("CblvCmpElement", 3, 2, 1), _
                               True)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns "NotExist", "Wrong" or "Usable". A name mismatch from the template lookup counts as
    ''' an unknown template, error 24, unless based-on is blank. A blank value is error 23 only when
    ''' the StopOnEmptyBasedon setting is on, and otherwise counts as no link. A known template that
    ''' is not yet stamped complete returns "Wrong" without setting an error.
    ''' </summary>
    Private Function TestBaseOnLink() As String
        If IsDBNull(mobjElementElm.getAttribute("based-on")) Then
            Return "NotExist"
        End If

        Dim strBasedon As String = Trim(mobjElementElm.getAttribute("based-on"))

        '--- included into def.of other elements
        If rpCompleting.ElementTemplates.GetParameterValue(strBasedon, "name") <> strBasedon Then
            If strBasedon = "" And rpSettings.AppSettings.StopOnEmptyBasedon Then
                With mobjError
                    .ClassName = "CblvCmpElement"
                    .Description = rpLang("CblvCmpElement", 3, 3, 1) & mobjElementElm.getAttribute("name") & rpLang("CblvCmpElement", 3, 3, 2)
                    .Number = 23
                    .ProcedureName = "TestBaseOnLink"
                    .Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                End With
                Return "Wrong"
            ElseIf strBasedon = "" Then
                Return "NotExist"
            End If
            With mobjError
                .ClassName = "CblvCmpElement"
                .Description = rpLang("CblvCmpElement", 3, 4, 1) & _
                               mobjElementElm.getAttribute("name") & rpLang("CblvCmpElement", 3, 4, 2) & _
                               strBasedon & rpLang("CblvCmpElement", 3, 4, 4)
                .Number = 24
                .ProcedureName = "TestBaseOnLink"
                .Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
            End With
            Return "Wrong"
        End If

        If rpCompleting.ElementTemplates.GetParameterValue(strBasedon, "xcompleted") <> "true" Then
            Return "Wrong"
        Else
            Return "Usable"
        End If

    End Function


    ''' <summary>
    ''' Ignores base nodes that are not &lt;element&gt;. It applies the base's update value, then
    ''' copies every base attribute the element does not already have, so existing values are kept.
    ''' The base's select is merged last.
    ''' </summary>
    Private Sub _CblvCmpChild_CompleteFromBase(ByRef objBaseSegmentElement As MSXML2.IXMLDOMElement) Implements _CblvCmpChild.CompleteFromBase
        If objBaseSegmentElement.nodeName <> "element" Then Exit Sub

        mobjSpecFuns.SetUpdateAttrib(mobjElementElm, rpU.GetAttribute(objBaseSegmentElement, "update"))

        For Each objAttr As MSXML2.IXMLDOMAttribute In objBaseSegmentElement.attributes
            If IsDBNull(mobjElementElm.getAttribute(objAttr.name)) Then
                mobjElementElm.setAttribute(objAttr.name, objAttr.text)
            End If
        Next

        mobjSpecFuns.BaseOnElementSelect(mobjElementElm, objBaseSegmentElement)
    End Sub

    Private ReadOnly Property _CblvCmpChild_IsComplete() As Boolean Implements _CblvCmpChild.IsComplete
        Get
            Return mblnIsComplete
        End Get
    End Property

    Private ReadOnly Property _CblvCmpChild_Node() As MSXML2.IXMLDOMNode Implements _CblvCmpChild.Node
        Get
            Return mobjElementNode
        End Get
    End Property

    Private ReadOnly Property _CblvCmpChild_RpError() As CError Implements _CblvCmpChild.RpError
        Get
            Return mobjError
        End Get
    End Property

    Private ReadOnly Property _CblvCmpChild_WasAnythingCompleted() As Boolean Implements _CblvCmpChild.WasAnythingCompleted
        Get
            Return mblnWasAnythingCompleted
        End Get
    End Property

    ''' <summary>
    ''' The parent is captured here because GetParentAttribute reads it later. IsComplete is
    ''' initialised from xcompleted: True only for "true", compared without regard to case, and
    ''' False when the attribute is missing or holds any other value.
    ''' </summary>
    Private Sub _CblvCmpChild_SetEl(ByRef objElement As MSXML2.IXMLDOMElement) Implements _CblvCmpChild.SetEl
        mobjElementElm = objElement
        mobjElementNode = mobjElementElm
        mobjParentElement = objElement.parentNode

        '<name>
        If Not mobjSpecFuns.CompleteName(mobjElementElm) Then
            mobjError.AdoptContent(mobjSpecFuns.RpError)
            mobjError.Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
            Exit Sub
        End If

        mblnWasSet = True
        If IsDBNull(objElement.getAttribute("xcompleted")) Then
            mblnIsComplete = False
            Exit Sub
        End If
        If objElement.getAttribute("xcompleted") = "true" Then
            mblnIsComplete = True
        Else
            mblnIsComplete = False
        End If


    End Sub

    ''' <summary>
    ''' Copies the source element's first select list onto document elements that have a real source
    ''' segment and no select of their own. In every other case it returns True without changes.
    ''' </summary>
    Private Function CompleteSelectBySource() As Boolean
        If mstrElementContext = "service" Then
            Return True
        End If
        If Not mblnExistSourceSegment Then
            Return True
        End If
        If mobjElementNode.selectNodes("./select").length > 0 Then
            Return True
        End If
        Dim objSelectElm As MSXML2.IXMLDOMElement = mobjSourceElm.selectSingleNode("./select")
        If objSelectElm Is Nothing Then
            Return True
        End If
        mobjElementElm.appendChild(objSelectElm.cloneNode(True))
        Return True
    End Function

    ''' <summary>
    ''' When the element's select has a name but no options, it is replaced in place by a clone of
    ''' the first matching defined select. Element templates are searched first, then area
    ''' templates, then the final document. The select is then registered in DrdRegister by name. If
    ''' a different select already holds that name, "_" is appended and registration is retried, so
    ''' "colors" can become "colors_", then "colors__", until a free or identical name is found.
    ''' </summary>
    Private Sub RegisterProposalSelect()
        Dim objDefSelt As MSXML2.IXMLDOMElement
        Dim objProposal As MSXML2.IXMLDOMElement
        Dim objSelect As MSXML2.IXMLDOMElement = mobjElementElm.selectSingleNode("./select")
        If objSelect Is Nothing Then
            Exit Sub
        End If

        ' A select that already has options, or has no name, is registered as it stands.
        If objSelect.selectSingleNode("option") Is Nothing And rpU.GetAttribute(objSelect, "name") <> "" Then
            objDefSelt = mobjElementElm.ownerDocument.selectSingleNode( _
                                    "/XDS/Element_Templates/Element_Defs_Group" & _
                                    "/ElementDef/select[option and (@name='" & rpU.GetAttribute(objSelect, "name") & _
                                                                 "' or (@name='' and ../name='" & rpU.GetAttribute(objSelect, "name") & "'))]")
            If objDefSelt Is Nothing Then
                objDefSelt = mobjElementElm.ownerDocument.selectSingleNode( _
                                            "/XDS/Area_Templates/Area_Defs_Group/AreaDef/content//element[@name!='']/select" & _
                                            "[option and (@name='" & rpU.GetAttribute(objSelect, "name") & _
                                                                "' or (@name='' and ../@name='" & rpU.GetAttribute(objSelect, "name") & "'))]")
            End If
            If objDefSelt Is Nothing Then
                objDefSelt = mobjElementElm.ownerDocument.selectSingleNode( _
                                        rXdU.XdsFinalDocRef & _
                                        "/content//element[@name!='']/select" & _
                                        "[option and (@name='" & rpU.GetAttribute(objSelect, "name") & _
                                                                "' or (@name='' and ../@name='" & rpU.GetAttribute(objSelect, "name") & "'))]")
            End If
            If Not objDefSelt Is Nothing Then
                ' Inserting the clone before the old select and then removing the old one keeps
                ' the select at the same position among the element's children.
                objDefSelt = objSelect.parentNode.insertBefore(objDefSelt.cloneNode(True), objSelect)
                objSelect.parentNode.removeChild(objSelect)
                objSelect = objDefSelt
                objDefSelt = Nothing
            End If
        End If


        objProposal = rpCompleting.DrdRegister.SelectSingleNode( _
                                                "/*/select[@name='" & _
                                                    objSelect.getAttribute("name") & "']")
        If objProposal Is Nothing Then
            rpCompleting.DrdRegister.DocumentElement. _
                                        appendChild(objSelect.cloneNode(True))
        Else
            ' Whitespace is ignored, so a select that differs only in formatting counts as the
            ' same entry and is not renamed.
            If rpU.RemoveAllWhiteChars(objProposal.xml) <> _
                        rpU.RemoveAllWhiteChars(objSelect.xml) Then
                objSelect.setAttribute("name", _
                                        objSelect.getAttribute("name") & "_")
                RegisterProposalSelect()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only document elements get an xslt attribute naming a display template in the shared
    ''' rpCompleting.ElementXSLT document. Generated templates are created only when no template
    ''' with that name exists yet, and later elements reuse them. The branch depends on f-type
    ''' starting with "drd", a special reference element, or the first four characters of d-type.
    ''' Unmatched types get no xslt and still return True.
    ''' </summary>
    Private Function CompleteXSLT() As Boolean
        Dim strShort As String
        Dim strPrefix As String
        Dim objElm As MSXML2.IXMLDOMElement
        Dim objTemplate As MSXML2.IXMLDOMElement
        Dim objChoose As MSXML2.IXMLDOMElement
        Dim objWhen As MSXML2.IXMLDOMElement
        Dim objOption As MSXML2.IXMLDOMElement
        Dim objNodes As MSXML2.IXMLDOMNodeList
        Dim strOptionAdd As String
        Dim objNode As MSXML2.IXMLDOMNode
        Dim strXSLTName As String
        Dim objXSLT As MSXML2.DOMDocument60
        Dim strNameAtt() As String
        Dim strValue As String
        Dim strDocName As String
        Dim blnScale As Boolean

        CompleteXSLT = True

        If mstrElementContext <> "document" Then
            Exit Function
        End If

        objXSLT = rpCompleting.ElementXSLT
        strShort = GetSegmentAttribute("d-type")
        ' drd selects without linked-offer get a template named after the select. This lookup
        ' needs a select child with a name attribute.
        If Left(GetSegmentAttribute("f-type"), 3) = "drd" _
                    And rpU.GetAttribute(mobjElementElm, "linked-offer") = "" Then
            '--- linked-offer
            strValue = mobjElementElm.selectSingleNode("select/@name").text
            ' Names ending in "_tops" are rejected because the companion template generated below
            ' is named by appending "_tops".
            If Right(strValue, 5) = "_tops" Then
                With mobjError
                    .ClassName = "CblvCmpElement"
                    .Description = rpLang("CblvCmpElement", 3, 5, 1) & strValue & rpLang("CblvCmpElement", 3, 5, 2)
                    .Number = 125
                    .ProcedureName = "CompleteXSLT"
                    .Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                End With
                CompleteXSLT = False
                Exit Function
            End If
            objTemplate = objXSLT.selectSingleNode("/*/*[@name='" & strValue & "']")
            If objTemplate Is Nothing Then
                objTemplate = objXSLT.documentElement.appendChild(objXSLT.createElement("xsl:template"))
                objTemplate.setAttribute("name", strValue)
                rpU.InsertXSLParam(objTemplate, "value", ".")
                objChoose = objTemplate.appendChild(objXSLT.createElement("xsl:choose"))
                ' Options whose appear-if is "~kwnone" or "~kwinput" get no xsl:when branch. Fixed
                ' branches follow for an empty value and for any other value.
                For Each objOption In mobjElementElm.selectNodes("select/option")
                    strOptionAdd = rpU.GetAttribute(objOption, "appear-if")
                    If strOptionAdd = "~kwnone" Or strOptionAdd = "~kwinput" Then
                        GoTo next_option
                    End If
                    objWhen = rpU.InsertElm(objChoose, "xsl:when")
                    objWhen.setAttribute("test", "$value='" & objOption.getAttribute("value") & "'")
                    objWhen.text = rpU.GetAttribute(objOption, "content")
next_option:
                Next
                objWhen = rpU.InsertElm(objChoose, "xsl:when")
                objWhen.setAttribute("test", "$value=''")
                objWhen.text = rpLang("CblvCmpElement", 3, 6, 1)
                rpU.InsertXSLOtherwise(objChoose).text = rpLang("CblvCmpElement", 3, 7, 1)
                objTemplate = objXSLT.documentElement. _
                                    appendChild(objXSLT.selectSingleNode( _
                                            "/*/*[@name='drd-tops-temp']").cloneNode(True))
                ' The cloned drd-tops-temp is renamed. The first name attribute equal to
                ' "drd-tops-temp" in document order becomes the select name plus "_tops", and any
                ' later ones become the bare select name. For example, with "colors", the first
                ' becomes "colors_tops" and the rest "colors".
                objNodes = objTemplate.selectNodes(".//@name[.='drd-tops-temp']")
                strXSLTName = "_tops"
                For Each objNode In objNodes
                    objNode.text = strValue & strXSLTName
                    strXSLTName = ""
                Next
            End If
            mobjElementElm.setAttribute("xslt", strValue)
            Exit Function
        End If

        ' An element named "reference" with short "ref", inside an "addition" parent under
        ' "x_common" and without a pseudo owner, gets two templates named "<doc>_xc_attf" and
        ' "<doc>_xc_attf_tops". These call iconAndLabelOfFile and iconAndLabelOfFile_tops.
        If GetSegmentAttribute("short") = "ref" And _
           GetSegmentAttribute("name") = "reference" Then
            '--- reference 16.11.2011
            If rpU.GetAttribute(mobjElementElm.parentNode.parentNode, "name") = "x_common" And _
               rpU.GetAttribute(mobjElementElm.parentNode, "name") = "addition" And _
                  rXdU.GetOwnerDefParametr(mobjElementElm, "pseudo") = "" Then
                ' The document type is the owner's view-of value, falling back to the owner
                ' definition's name.
                strDocName = rXdU.GetOwnerDefParametr(mobjElementElm, "view-of")
                If strDocName = "" Then
                    strDocName = rXdU.GetOwnerDefName(mobjElementElm)
                End If
                strValue = strDocName & "_xc_attf"
                objTemplate = objXSLT.selectSingleNode("/*/*[@name='" & strValue & "']")
                If objTemplate Is Nothing Then

                    objTemplate = rpU.InsertElm(objXSLT.documentElement, "xsl:template")
                    objTemplate.setAttribute("name", strValue)
                    rpU.InsertXSLParam(objTemplate, "value", ".")

                    rpU.InsertXSLParam(objTemplate, "docKey", "concat(../@dkey,../@pdk)")

                    rpU.InsertXSLParam(objTemplate, "fieldId", "substring(name($value),2,8)")

                    rpU.InsertXSLParam(objTemplate, "size", "24")

                    objChoose = rpU.InsertXSLCallTemplate(objTemplate, "iconAndLabelOfFile")
                    rpU.InsertXSLWithParam(objChoose, "docKey", "$docKey")
                    rpU.InsertXSLWithParam(objChoose, "docType", "'" & strDocName & "'")
                    rpU.InsertXSLWithParam(objChoose, "refValue", "$value")
                    rpU.InsertXSLWithParam(objChoose, "arrayKey", "../@S")
                    rpU.InsertXSLWithParam(objChoose, "refAttName", "name($value)")
                    rpU.InsertXSLWithParam(objChoose, "fileLabel", "../@E")
                    rpU.InsertXSLWithParam(objChoose, "arrayId", "0")
                    rpU.InsertXSLWithParam(objChoose, "fieldId", "0")
                    rpU.InsertXSLWithParam(objChoose, "pxSize", "$size")
                End If

                objTemplate = objXSLT.selectSingleNode("/*/*[@name='" & strValue & "_tops']")
                If objTemplate Is Nothing Then

                    objTemplate = rpU.InsertElm(objXSLT.documentElement, "xsl:template")
                    objTemplate.setAttribute("name", strValue & "_tops")
                    rpU.InsertXSLParam(objTemplate, "value", ".")

                    rpU.InsertXSLParam(objTemplate, "docKey", "concat(../@dkey,../@pdk)")

                    rpU.InsertXSLParam(objTemplate, "fieldId", "substring(name($value),2,8)")

                    rpU.InsertXSLParam(objTemplate, "size", "24")

                    objChoose = rpU.InsertXSLCallTemplate(objTemplate, "iconAndLabelOfFile_tops")
                    rpU.InsertXSLWithParam(objChoose, "docKey", "$docKey")
                    rpU.InsertXSLWithParam(objChoose, "docType", "'" & strDocName & "'")
                    rpU.InsertXSLWithParam(objChoose, "refValue", "$value")
                    rpU.InsertXSLWithParam(objChoose, "refAttName", "name($value)")
                    rpU.InsertXSLWithParam(objChoose, "arrayKeyAtt", "'S'")
                    rpU.InsertXSLWithParam(objChoose, "fileLabelAtt", "'E'")
                    rpU.InsertXSLWithParam(objChoose, "arrayId", "0")
                    rpU.InsertXSLWithParam(objChoose, "fieldId", "0")
                    rpU.InsertXSLWithParam(objChoose, "pxSize", "$size")

                End If
                mobjElementElm.setAttribute("xslt", strValue)
                Exit Function
            End If
        End If

        ' Template choice goes by the first four characters of d-type; with Option Compare Text,
        ' "VARC" matches "varc".
        strPrefix = Left(strShort, 4)
        If strPrefix = "varc" Or strPrefix = "text" Then
            '--- varchar, text
            If rpU.GetWordValue(GetSegmentAttribute("input"), "nature") = "richtext" Then
                mobjElementElm.setAttribute("xslt", "_rhtg")
            Else
                mobjElementElm.setAttribute("xslt", "_" & Left(strShort, 4))
            End If
            Exit Function
        ElseIf strPrefix = "date" Then
            '--- date
            mobjElementElm.setAttribute("xslt", _
                IIf(rpU.GetWordValue(rpU.GetAttribute(mobjElementElm, "data"), "type") = "date-time", "_dttm", "_date"))
            Exit Function
        ElseIf strPrefix = "char" Or strPrefix = "time" Or strPrefix = "bool" Or strPrefix = "imag" Or strPrefix = "file" Or strPrefix = "dttm" Then
            '--- char, bool, time, imag, dttm
            mobjElementElm.setAttribute("xslt", "_" & Left(strShort, 4))
            Exit Function
        ElseIf strPrefix = "curr" Then
            '--- curr
            strNameAtt = Split(strShort, ",")
            strValue = "curr_" & strNameAtt(1) & "_" & rpU.ConvertToQName(rpU.PickUpFromApostrophes(strNameAtt(2)), False, False, True, False, 0, False)
            If Not mobjSpecFuns.IsNameValid(strValue) Then
                With mobjError
                    .ClassName = "CblvCmpElement"
                    .Description = rpLang("CblvCmpElement", 3, 8, 1)
                    .Number = 125
                    .ProcedureName = "CompleteXSLT"
                    .Reference = rXdU.GetSegmentWayInXDS(mobjElementNode)
                End With
                CompleteXSLT = False
                Exit Function
            End If
            strValue = "_" & strValue

            ' An f-type containing ",true)" adds "_s" to the template name and a "# ##" prefix to
            ' the format-number pattern, so the pattern starts "# ##0".
            blnScale = (InStr(1, mobjElementElm.getAttribute("f-type"), ",true)") > 0)
            If blnScale Then strValue = strValue & "_s"

            objTemplate = objXSLT.selectSingleNode("/*/*[@name='" & strValue & "']")
            If objTemplate Is Nothing Then
                objTemplate = objXSLT.documentElement.appendChild(objXSLT.createElement("xsl:template"))
                objTemplate.setAttribute("name", strValue)
                rpU.InsertXSLParam(objTemplate, "value", ".")
                objElm = objTemplate.appendChild(objXSLT.createElement("xsl:value-of"))
                ' The pattern is "0" when the decimal count is "0". Otherwise "0," is followed by
                ' GetNulls of that count, and the currency text is appended after a space through
                ' concat.
                objElm.setAttribute("select", _
                    "concat(format-number($value,'" & _
                       IIf(blnScale, "# ##", "") & "0" & _
                       IIf(strNameAtt(1) = "0", "", "," & rpU.GetNulls(CShort(strNameAtt(1)))) & _
                       "'),' " & _
                       rpU.PickUpFromApostrophes(strNameAtt(2)) & "')")
            End If
            mobjElementElm.setAttribute("xslt", strValue)
            Exit Function
        ElseIf strPrefix = "numb" Then

            '--- 8.11.2014

            strNameAtt = Split(rpU.PickUpFromBackets(strShort), ",")
            strValue = "_numb_" & strNameAtt(1)

            blnScale = (InStr(1, mobjElementElm.getAttribute("f-type"), ",true)") > 0)
            If blnScale Then strValue = strValue & "_s"


            objTemplate = objXSLT.selectSingleNode("/*/*[@name='" & strValue & "']")
            If objTemplate Is Nothing Then
                objTemplate = objXSLT.documentElement.appendChild(objXSLT.createElement("xsl:template"))
                objTemplate.setAttribute("name", strValue)
                rpU.InsertXSLParam(objTemplate, "value", ".")
                objElm = objTemplate.appendChild(objXSLT.createElement("xsl:value-of"))
                objElm.setAttribute("select", _
                    "format-number($value,'" & _
                       IIf(blnScale, "# ##", "") & "0" & _
                       IIf(strNameAtt(1) = "0", "", "," & rpU.GetNulls(CShort(strNameAtt(1)))) & _
                       "')")
            End If
            mobjElementElm.setAttribute("xslt", strValue)
            Exit Function

        ElseIf strPrefix = "nkey" Then
            '--- nkey
            strNameAtt = Split(rpU.PickUpFromBackets(strShort), ",")
            ' nkey uses a single shared template name, "_nkey" or "_nkey_s", and its pattern never
            ' has decimals.
            strValue = "_nkey"
            blnScale = (InStr(1, mobjElementElm.getAttribute("f-type"), ",true)") > 0)
            If blnScale Then strValue = strValue & "_s"

            objTemplate = objXSLT.selectSingleNode("/*/*[@name='" & strValue & "']")
            If objTemplate Is Nothing Then
                objTemplate = objXSLT.documentElement.appendChild(objXSLT.createElement("xsl:template"))
                objTemplate.setAttribute("name", strValue)
                rpU.InsertXSLParam(objTemplate, "value", ".")
                objElm = objTemplate.appendChild(objXSLT.createElement("xsl:value-of"))
                objElm.setAttribute("select", _
                    "format-number($value,'" & _
                       IIf(blnScale, "# ##", "") & "0" & _
                       "')")
            End If
            mobjElementElm.setAttribute("xslt", strValue)
            Exit Function

        End If
        CompleteXSLT = True
    End Function

    ''' <summary>
    ''' Every instance starts with the "own" mechanism and uses the shared SpecFuns instance from
    ''' rpCompleting.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mstrSourceMechanism = "own"
        mobjSpecFuns = rpCompleting.SpecFuns
    End Sub

    Public Sub New()
        MyBase.New()
        ' The error object must exist before anything else, because SetEl and Complete write into
        ' it without checking for Nothing.
        mobjError = New CError
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        mobjError = Nothing
        mobjElementElm = Nothing
    End Sub

End Class
