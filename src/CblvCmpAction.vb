' Completes one action element of an XML definition tree, acting as a child through the
' _CblvCmpChild interface. SetEl must be called first: it stores the element and its parent and
' reads the persisted xcompleted marker. Complete then records the segment context and skips
' elements already marked. Otherwise it fills derived attributes through the shared
' CblvCmpSpecFuns helpers, stamps xcompleted="true" on success and processes the param children.
' Helper errors are copied into this object's CError, which callers read through RpError, and
' Option Compare Text makes every string comparison here case-insensitive, so "TRUE" or "Document"
' also match.
Option Compare Text

#Region "Imports"

Imports MSXML2

#End Region

Friend Class CblvCmpAction
    Implements _CblvCmpChild

#Region "Fields"

    ''' <summary>
    ''' The action element being completed; every read and write targets it, and Node exposes it.
    ''' </summary>
    Private mobjActionElm As IXMLDOMElement

    ''' <summary>
    ''' Parent of the action element, captured in SetEl; GetParentAttribute chooses where inherited
    ''' values come from by its node name.
    ''' </summary>
    Private mobjParentElement As IXMLDOMElement

    ''' <summary>
    ''' Error object owned by this instance, filled from the helper's error when completion fails
    ''' and returned through RpError.
    ''' </summary>
    Private mobjError As CError

    ''' <summary>
    ''' mblnWasSet guards Complete against running before SetEl, mblnIsComplete mirrors the
    ''' xcompleted marker, and mblnWasAnythingCompleted tells whether the last Complete call
    ''' computed attributes itself.
    ''' </summary>
    Private mblnWasSet,
                mblnIsComplete,
                mblnWasAnythingCompleted As Boolean

    ''' <summary>
    ''' Context passed to the latest Complete call; "service" skips attribute completion, and only
    ''' "document" adds the label, icon, trigger, validation, main and appear-if steps.
    ''' </summary>
    Private mstrSegmentContext As String

    ''' <summary>
    ''' Helper set taken from rpCompleting in the constructor; its RpError is checked after each
    ''' helper call.
    ''' </summary>
    Private mobjSpecFuns As CblvCmpSpecFuns

#End Region

#Region "_CblvCmpChild methods"

    ''' <summary>
    ''' The x-prefixed bookkeeping attributes, xcompleted among them, are always removed, so the
    ''' element is recomputed on its next completion; the flags additionally remove concept, the
    ''' common display attributes, or take-from.
    ''' </summary>
    Private Sub _CblvCmpChild_ClearServiceAttributes(ByRef blnClearUncommmon As Boolean,
                                                        ByRef blnClearCommon As Boolean,
                                                        ByRef blnClearTakeFrom As Boolean,
                                                        Optional ByRef blnClearInheritService As Boolean = False) _
                                                        Implements _CblvCmpChild.ClearServiceAttributes

        ' Errors from any single removal are ignored so the remaining removals still run.
        On Error Resume Next
        mobjActionElm.removeAttribute("xattr-completed")
        mobjActionElm.removeAttribute("xcompleted")
        mobjActionElm.removeAttribute("xinserted")
        mobjActionElm.removeAttribute("xparam-completed")
        mobjActionElm.removeAttribute("xreference-to-service")
        mobjActionElm.removeAttribute("xsource-way")
        mobjActionElm.removeAttribute("xwritten-source")
        mobjActionElm.removeAttribute("xwritten-view-of")
        mobjActionElm.removeAttribute("xtake-from-way")
        mobjActionElm.removeAttribute("xjoin-from-way")
        On Error GoTo 0

        If blnClearUncommmon Then
            On Error Resume Next

            mobjActionElm.removeAttribute("concept")

            On Error GoTo 0
        End If

        If blnClearCommon Then
            On Error Resume Next

            mobjActionElm.removeAttribute("appear-if")

            mobjActionElm.removeAttribute("edit-if")
            mobjActionElm.removeAttribute("export-if")
            mobjActionElm.removeAttribute("order")
            mobjActionElm.removeAttribute("style")

            On Error GoTo 0
        End If

        If blnClearTakeFrom Then

            On Error Resume Next

            mobjActionElm.removeAttribute("take-from")


            On Error GoTo 0

        End If


    End Sub

    Private Sub _CblvCmpChild_Complete(ByRef strSegmentContext As String,
                                                    Optional ByRef strNothing As String = "") _
                                                    Implements _CblvCmpChild.Complete

        ' Stored before the guard so CompleteAttributes sees the context of this call.
        mstrSegmentContext = strSegmentContext

        ' Without SetEl there is no element to work on, so nothing happens and IsComplete keeps
        ' its value.
        If Not mblnWasSet Then
            Exit Sub
        End If

        ' An element already marked is not recomputed; WasAnythingCompleted is set False to report
        ' that this call changed nothing.
        If Not IsDBNull(mobjActionElm.getAttribute("xcompleted")) Then

            If mobjActionElm.getAttribute("xcompleted") = "true" Then
                mblnIsComplete = True
                mblnWasAnythingCompleted = False
                Exit Sub
            End If
        End If

        ' The marker is written only when every attribute step succeeded; after a failure the
        ' element stays incomplete and can be retried on a later pass.
        If CompleteAttributes() Then
            mblnIsComplete = True
            mblnWasAnythingCompleted = True
            mobjActionElm.setAttribute("xcompleted", "true")
        End If

        ' Params are processed whether or not attribute completion succeeded; an error raised
        ' there is not caught here and leaves Complete.
        CompleteParams()

    End Sub

    ''' <summary>
    ''' Recomputes the derived attributes in a fixed order, each built by a SpecFuns helper and
    ''' written with rpU.SetFullAttribute; after each helper call a non-zero RpError number jumps to
    ''' Fail. Returns True when all steps pass or when the context is "service".
    ''' </summary>
    Private Function CompleteAttributes() As Boolean

        Dim objElement As IXMLDOMElement

        objElement = mobjActionElm.parentNode

        ' In the "service" context nothing is computed and the function returns True at once.
        If mstrSegmentContext <> "service" Then

            '### concept
            rpU.SetFullAttribute(mobjActionElm, "concept", mobjSpecFuns.CreateStrConcept(mobjActionElm, ""), False, False, 0)

            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Fail
            End If

            '### style
            rpU.SetFullAttribute(mobjActionElm, "style", mobjSpecFuns.CreateStrStyle(rpU.GetAttribute(mobjActionElm, "style"), ""), False, False, 0)

            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Fail
            End If

            '### secrecy-lev
            rpU.SetFullAttribute(mobjActionElm,
                "secrecy-lev",
                mobjSpecFuns.CreateStrSecrecyLev(
                    GetParentAttribute("secrecy-lev"),
                    GetSegmentAttribute("secrecy-lev"),
                    "",
                    "",
                    "",
                    ""
                ),
                False,
                False,
                0
            )

            ' Secrecy level combines the value inherited via GetParentAttribute with the action's
            ' own attribute; the section step below also receives the action's own secrecy-lev.
            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Fail
            End If

            '### section
            rpU.SetFullAttribute(mobjActionElm,
                "section",
                mobjSpecFuns.CreateStrSection(
                GetParentAttribute("section"),
                GetSegmentAttribute("section"),
                "",
                GetSegmentAttribute("secrecy-lev"),
                "",
                "",
                "",
                False,
                "",
                "",
                "",
                ""),
                False,
                False,
                0
            )

            If mobjSpecFuns.RpError.Number <> 0 Then
                GoTo Fail
            End If

            ' Label, icon, trigger, validation, main, the modification check and appear-if apply
            ' only in the "document" context.
            If mstrSegmentContext = "document" Then

                '### label
                rpU.SetFullAttribute(mobjActionElm, "label", mobjSpecFuns.CreateStrLabel(GetSegmentAttribute("label"), GetSegmentAttribute("file-name"), IsDBNull(mobjActionElm.getAttribute("label"))), False, False, 0)

                ' CreateStrLabel received the action's label and file-name attributes plus a flag
                ' telling whether the label attribute was absent.
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Fail
                End If

                '### icon
                rpU.SetFullAttribute(mobjActionElm, "icon", mobjSpecFuns.CreateStrIcon(mobjActionElm, GetSegmentAttribute("icon"), "", "", ""), False, False, 0)

                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Fail
                End If

                '### trigger
                rpU.SetFullAttribute(mobjActionElm, "trigger", mobjSpecFuns.CreateStrTrigger(GetSegmentAttribute("trigger")), False, False, 0)

                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Fail
                End If

                '### validation
                rpU.SetFullAttribute(mobjActionElm, "validation", IIf(rpU.ConvAttrToBln(mobjActionElm, "validation") = True, "true", ""), False, False, 0)

                '### main
                rpU.SetFullAttribute(mobjActionElm,
                    "main",
                    mobjSpecFuns.CreateStrMainAction(
                        GetSegmentAttribute("main"),
                        GetSegmentAttribute("trigger"),
                        GetSegmentAttribute("validation")
                    ),
                    False,
                    False,
                    0
                )

                ' Validation, just above, is reduced to "true" or an empty string; main is then
                ' derived from the action's main, trigger and validation attributes as written by
                ' the earlier steps.
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Fail
                End If

                ' Its outcome is read only through RpError.
                mobjSpecFuns.CheckModificationElements(mobjActionElm)

                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Fail
                End If

                'create appear-if
                rpU.SetFullAttribute(mobjActionElm, "appear-if",
                                     mobjSpecFuns.CreateStrAppearIf(GetSegmentAttribute("appear-if"),
                                                                    mobjActionElm.selectSingleNode("ancestor::*[name()='element' or name()='area' or name()='DocumentDef'][1]"),
                                                                    mstrSegmentContext, False, False), False, False, mobjSpecFuns.RpError.Number)


                ' The appear-if helper receives the nearest ancestor named element, area or
                ' DocumentDef; [1] on the ancestor axis selects the closest one.
                If mobjSpecFuns.RpError.Number <> 0 Then
                    GoTo Fail
                End If

            End If

        End If

        Return True

' An EmptyRequiredResult error is cleared and swallowed, leaving the element incomplete without
' reporting anything; any other error is copied into mobjError, and its description is extended
' with a localized text and the element's path from GetSegmentWayInXDS.
Fail:


        If mobjSpecFuns.RpError.Number = eErrors.EmptyRequiredResult Then
            mobjSpecFuns.RpError.Number = 0
        Else
            With mobjError
                .AdoptContent(mobjSpecFuns.RpError)
                .ClassName = mobjError.ClassName
                .Description = mobjError.Description & vbNewLine & _
                                rpLang("CblvCmpAction", 1, 1, 1, False, "", False) & _
                                rXdU.GetSegmentWayInXDS(mobjActionElm) & "'."
                .Number = mobjError.Number
                .ProcedureName = mobjError.ProcedureName
            End With
        End If

        Return False

    End Function

    ''' <summary>
    ''' Reads the attribute from the action element itself; a missing attribute (DBNull) yields "".
    ''' </summary>
    Private Function GetSegmentAttribute(ByRef strAttributeName As String) As String

        If IsDBNull(mobjActionElm.getAttribute(strAttributeName)) Then

            'return nothing
            Return ""

        Else

            Return mobjActionElm.getAttribute(strAttributeName)


        End If

    End Function

    ''' <summary>
    ''' The inherited value depends on the parent kind. Under "area" it is that element's attribute.
    ''' Under "content", "service" or "cba" it is the text of the first child with that name under
    ''' the grandparent, so "section" resolves via XPath "../section". Any other parent gives "".
    ''' </summary>
    Private Function GetParentAttribute(ByRef strAttributeName As String) As String

        If mobjParentElement.nodeName = "area" Then

            If IsDBNull(mobjParentElement.getAttribute(strAttributeName)) Then

                'return nothing
                Return ""

            Else

                Return mobjParentElement.getAttribute(strAttributeName)


            End If

        ElseIf mobjParentElement.nodeName = "content" Or mobjParentElement.nodeName = "service" Or mobjParentElement.nodeName = "cba" Then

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
    ''' Empty: actions take nothing from a base segment.
    ''' </summary>
    Private Sub _CblvCmpChild_CompleteFromBase(ByRef objBaseSegmentElement As IXMLDOMElement) Implements _CblvCmpChild.CompleteFromBase

    End Sub

    ''' <summary>
    ''' Checks and normalizes each param child in document order.
    ''' </summary>
    Private Function CompleteParams() As Boolean

        Dim objParams As IXMLDOMNodeList,
                objParam As IXMLDOMElement,
                strName As String

        objParams = mobjActionElm.selectNodes("param")

        For Each objParam In objParams

            'if it's not a valid XML qname then an error was raised
            With rpU
                ' The position in the message is 1-based: the third param has two preceding param
                ' siblings, so it reports 3. The raised error is not caught in this function.
                If Not .IsItValidQName(.GetAttribute(objParam, "name"), False, False, False) Then
                    Err.Raise(1, , rpLang("CblvCmpSpecFuns", 12, 15, 1, False, "", False) & " " & CStr(objParam.selectNodes("preceding-sibling::param").length + 1))
                End If

                strName = .GetAttribute(objParam, "select")

                ' select and value are exclusive: a param with a select must have an empty value.
                If strName <> "" Then

                    If .GetAttribute(objParam, "value") <> "" Then
                        Err.Raise(1, , rpLang("CblvCmpSpecFuns", 12, 16, 1, False, "", False))
                    End If

                    ' The select attribute is replaced with the prepared form returned by
                    ' PrepareExpression.
                    strName = mobjSpecFuns.PrepareExpression(rpU.GetAttribute(objParam, "select"), False, False, mobjActionElm, "select",
                                                             "", "", "", "", False, "", False, "", False, False, False, False, False, False, "", False)

                    If mobjSpecFuns.RpError.Number <> 0 Then
                        mobjError.AdoptContent(mobjSpecFuns.RpError)
                        mobjError.Description = rpLang("CblvCmpSpecFuns", 12, 12, 1, False, "", False) & " " & mobjError.Description
                        GoTo Fail
                    End If

                    objParam.setAttribute("select", strName)
                Else
                    ' Without select, the value is written back as read through rpU.GetAttribute,
                    ' so the param carries a value attribute afterwards.
                    objParam.setAttribute("value", rpU.GetAttribute(objParam, "value"))
                End If

            End With
        Next objParam

' Reached after the loop as well as on a failed expression; Complete ignores the returned value.
Fail:
        Return False

    End Function

    Private ReadOnly Property _CblvCmpChild_RpError As CError Implements _CblvCmpChild.RpError
        Get
            Return mobjError
        End Get
    End Property

    Private ReadOnly Property _CblvCmpChild_IsComplete As Boolean Implements _CblvCmpChild.IsComplete
        Get
            Return mblnIsComplete
        End Get
    End Property

    Private ReadOnly Property _CblvCmpChild_Node As IXMLDOMNode Implements _CblvCmpChild.Node
        Get
            Return mobjActionElm
        End Get
    End Property

    ''' <summary>
    ''' Set True when Complete computes attributes successfully and False when it finds them already
    ''' marked complete.
    ''' </summary>
    Private ReadOnly Property _CblvCmpChild_WasAnythingCompleted As Boolean Implements _CblvCmpChild.WasAnythingCompleted
        Get
            Return mblnWasAnythingCompleted
        End Get
    End Property

    ''' <summary>
    ''' Must precede Complete: stores the element and its parent and sets IsComplete from the
    ''' persisted xcompleted marker, where only "true", in any case, counts.
    ''' </summary>
    Private Sub _CblvCmpChild_SetEl(ByRef objElement As IXMLDOMElement) _
                                Implements _CblvCmpChild.SetEl

        'set element
        mobjActionElm = objElement

        mobjParentElement = objElement.parentNode

        mblnWasSet = True

        'set is complete flag
        If IsDBNull(objElement.getAttribute("xcompleted")) Then
            mblnIsComplete = False
        Else
            If objElement.getAttribute("xcompleted") = "true" Then
                mblnIsComplete = True
            Else
                mblnIsComplete = False
            End If
        End If

    End Sub

#End Region

#Region "Constructor/Destructor"

    Private Sub Class_Initialize_Renamed()

        ' The helper set comes from rpCompleting instead of being created per action.
        mobjSpecFuns = rpCompleting.SpecFuns

    End Sub

    Public Sub New()
        MyBase.New()

        ' Created before any completion so RpError has an object to return from construction on.
        mobjError = New CError
        Class_Initialize_Renamed()

    End Sub

    ''' <summary>
    ''' Releases the error object and the element reference.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()

        mobjError = Nothing
        mobjActionElm = Nothing

    End Sub

#End Region

End Class
