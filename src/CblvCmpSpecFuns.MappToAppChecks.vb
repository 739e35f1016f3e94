' Validates and normalizes the mapp-to-app children of a definition element, and resolves the
' service node that supplies mapping targets for a segment. CheckMappToApp runs one of two passes,
' chosen by blnFinish. The first pass checks required attributes, duplicate purposes and the
' referenced document definition, and rewrites security, parameter, mode and label attributes for
' DocumentDef owners. The finishing pass checks expressions, the root area, packs and joins. A
' failure either fills mobjError with a localized warning numbered 162 or returns False with
' mobjError already set by the callee, and Option Compare Text makes the string comparisons
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvCmpSpecFuns

#Region "Private data:"
#End Region

#Region "Public methods:"

#Region "事 CheckMappToApp"
    ''' <summary>
    ''' Returns True only when every mapp-to-app child passes the selected pass. The first failing
    ''' element ends the loop, so later elements are left unprocessed.
    ''' </summary>
    Public Function CheckMappToApp(ByRef objOwnerElem As IXMLDOMElement, ByRef objXsd As CblvXsdSchema, Optional ByRef blnFinish As Boolean = False) As Boolean
        Dim lobjMapptoappList As IXMLDOMNodeList
        Dim lobjMapptoappElem As IXMLDOMElement
        Dim lobjExternAppDefElem As IXMLDOMElement
        Dim lstrErrorMsg As String

        ' Created only when an FXS-based application needs a generated DocumentDef, then reused
        ' for the remaining elements of the loop.
        Dim lclsFxsParser As CblvFxsParser = Nothing

        lobjMapptoappList = objOwnerElem.selectNodes("mapp-to-app")
        For Each lobjMapptoappElem In lobjMapptoappList

            Dim lstrAppName, lstrDocDefName, lstrPurpose As String

            lstrAppName = rpU.GetAttribute(lobjMapptoappElem, "application")
            lstrDocDefName = rpU.GetAttribute(lobjMapptoappElem, "document")
            lstrPurpose = rpU.GetAttribute(lobjMapptoappElem, "purpose")

            If Not blnFinish Then
                ' The first pass requires all three attributes; any empty one ends the whole check
                ' with a warning.
                If lstrPurpose = "" Or lstrDocDefName = "" Or lstrAppName = "" Then
                    lstrErrorMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 12, 8)
                    GoTo Dispalywarning
                End If

                ' Only later duplicates are reported: for purposes A, B, A the first two elements
                ' find no preceding match, while the third counts one and gets a warning naming A.
                If lobjMapptoappList.length > 1 Then
                    Dim lintDups As Integer
                    lintDups = lobjMapptoappElem.selectNodes( _
                                    "preceding-sibling::mapp-to-app[@purpose='" _
                                     & lstrPurpose & "']").length
                    If lintDups <> 0 Then
                        lstrErrorMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 12, 9) _
                        & lstrPurpose & RpTransfer.rpLang("CblvCmpSpecFuns", 12, 9, 2)
                        GoTo Dispalywarning
                    End If
                End If

                ' Looks for a declared External_Application with this name whose DocumentDef has a
                ' matching name child. If none is found, the definition is generated from the
                ' mapping element and the enclosing XDS root: by the FXS parser when the settings
                ' mark this application and document pair as FXS-based, and by the schema object
                ' otherwise.
                lobjExternAppDefElem = objOwnerElem.selectSingleNode( _
                            "/XDS/External_Definitions/External_Application[@name='" _
                                    & lstrAppName & "']/DocumentDef[name='" & lstrDocDefName & "']")

                If lobjExternAppDefElem Is Nothing Then

                    If RpTransfer.rpSettings.AppSettings.IsTheAppTypeByFxs(lstrAppName, lstrDocDefName) Then
                        If lclsFxsParser Is Nothing Then lclsFxsParser = New CblvFxsParser

                        lobjExternAppDefElem = lclsFxsParser.MakeDocumentDefBy(Nothing, "", "", _
                                                        lobjMapptoappElem, objOwnerElem.selectSingleNode("ancestor::XDS[1]"))
                        If lobjExternAppDefElem Is Nothing Then
                            ' The parser's error is copied into mobjError so that the caller sees
                            ' its cause.
                            mobjError.AdoptContent(lclsFxsParser.RpError)
                            GoTo CheckMappToAppErr
                        End If
                    Else
                        lobjExternAppDefElem = objXsd.MakeDocumentDefBy(Nothing, "", "", _
                                                     lobjMapptoappElem, objOwnerElem.selectSingleNode("ancestor::XDS[1]"))
                        If lobjExternAppDefElem Is Nothing Then
                            mobjError.AdoptContent(objXsd.RpError)
                            GoTo CheckMappToAppErr
                        End If
                    End If
                End If

                ' The attribute normalization below runs only for DocumentDef owners; other owners
                ' get just the checks above.
                If objOwnerElem.nodeName = "DocumentDef" Then

                    If Not IsDBNull(lobjMapptoappElem.getAttribute("custom-x-common")) Then
                        Dim lstrTemp As String
                        Dim lblnCond As Boolean

                        ' The value is trimmed and lowercased first, so " Yes" becomes "yes" and
                        ' is stored as "true". The values "no", "false" and "0" remove the
                        ' attribute, so its absence means false; anything else is rejected.
                        lstrTemp = Trim(LCase(lobjMapptoappElem.getAttribute("custom-x-common")))
                        lblnCond = lstrTemp = "true" Or lstrTemp = "yes" Or lstrTemp = "1"
                        If lblnCond Then
                            lobjMapptoappElem.setAttribute("custom-x-common", "true")
                        Else
                            lblnCond = lstrTemp = "false" Or lstrTemp = "no" Or lstrTemp = "0"
                            If lblnCond Then
                                lobjMapptoappElem.removeAttribute("custom-x-common")
                            Else
                                lstrErrorMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 12, 10) _
                                   & lobjMapptoappElem.getAttribute("custom-x-common") _
                                   + RpTransfer.rpLang("CblvCmpSpecFuns", 12, 10, 2)
                                GoTo Dispalywarning
                            End If
                        End If

                    End If 'secrecy levels:
                    ' The effective level combines the owner's secrecy-lev child, the element's
                    ' own attribute and the configured default. It has to be written before the
                    ' section line, because that line reads the updated secrecy-lev attribute.
                    RpTransfer.rpU.SetFullAttribute(lobjMapptoappElem, "secrecy-lev", _
                        CreateStrSecrecyLev(rpU.GetChildNdText(objOwnerElem, "secrecy-lev"), rpU.GetAttribute(lobjMapptoappElem, "secrecy-lev"), RpTransfer.rpSettings.AppSettings.InitDocumentSecrecyLev, "", "", ""), False, False, 0)
                    RpTransfer.rpU.SetFullAttribute(lobjMapptoappElem, "section", _
                        CreateStrSection(rpU.GetChildNdText(objOwnerElem, "section"), rpU.GetAttribute(lobjMapptoappElem, "section"), RpTransfer.rpSettings.AppSettings.InitDocumentSection, rpU.GetAttribute(lobjMapptoappElem, "secrecy-lev"), "", "", "", False, "", "", "", ""), False, False, 0)
                    ' The builders report problems through mobjError, so a nonzero number here
                    ' covers both preceding calls.
                    If mobjError.Number <> 0 Then GoTo CheckMappToAppErr
                    ' Release values get no owner value or default. As with the section,
                    ' release-section reads release-level only after it has been rewritten.
                    RpTransfer.rpU.SetFullAttribute(lobjMapptoappElem, "release-level", _
                       CreateStrSecrecyLev("", rpU.GetAttribute(lobjMapptoappElem, "release-level"), "", "", "", ""), False, False, 0)
                    RpTransfer.rpU.SetFullAttribute(lobjMapptoappElem, "release-section", _
                        CreateStrSection("", rpU.GetAttribute(lobjMapptoappElem, "release-section"), "", rpU.GetAttribute(lobjMapptoappElem, "release-level"), "", "", "", False, "", "", "", ""), False, False, 0)
                    If mobjError.Number <> 0 Then GoTo CheckMappToAppErr
                    ' CreateStrMappParams is called with True for the output parameters and False
                    ' for the input parameters, each time receiving the mapping element as both
                    ' node arguments.
                    RpTransfer.rpU.SetFullAttribute(lobjMapptoappElem, "output-params", _
                        CreateStrMappParams(lobjMapptoappElem, lobjMapptoappElem, True), False, False, 0)
                    If mobjError.Number <> 0 Then GoTo CheckMappToAppErr
                    RpTransfer.rpU.SetFullAttribute(lobjMapptoappElem, "input-params", _
                        CreateStrMappParams(lobjMapptoappElem, lobjMapptoappElem, False), False, False, 0)
                    If mobjError.Number <> 0 Then GoTo CheckMappToAppErr
                    RpTransfer.rpU.SetFullAttribute(lobjMapptoappElem, "mode", CreateStrMappMode((rpU.GetAttribute(lobjMapptoappElem, "mode")), lobjMapptoappElem), False, False, 0)
                    If mobjError.Number <> 0 Then GoTo CheckMappToAppErr

                    ' An empty or missing label is replaced by localized text built from the
                    ' document name, application name and purpose.
                    If rpU.GetAttribute(lobjMapptoappElem, "label") = "" Then
                        lobjMapptoappElem.setAttribute("label", _
                        RpTransfer.rpLang("CblvCmpSpecFuns", 13, 1) & lstrDocDefName & RpTransfer.rpLang("CblvCmpSpecFuns", 13, 1, 2) & lstrAppName & RpTransfer.rpLang("CblvCmpSpecFuns", 13, 1, 3) & lstrPurpose & RpTransfer.rpLang("CblvCmpSpecFuns", 13, 1, 4))
                    End If

                End If
            Else

                ' The attribute is prepared as a bool expression in the context of the mapping's
                ' parent and owner definition. Only the resulting error state decides whether the
                ' pass continues.
                If Not IsDBNull(lobjMapptoappElem.getAttribute("pair-according-to")) Then
                    Dim lstrExpression As String
                    lstrExpression = PrepareExpression(CStr(lobjMapptoappElem.getAttribute("pair-according-to")), False, False, _
                                                     lobjMapptoappElem.parentNode, "pair-according-to", "", "", rXdU.GetOwnerDefName(lobjMapptoappElem, ""), "", False, "", False, "bool", False, False, False, False, True, False, "", False)
                    If mobjError.Number <> 0 Then GoTo CheckMappToAppErr
                End If

                Dim lstrRootArea As String
                lstrRootArea = Trim(LCase(rpU.GetAttribute(lobjMapptoappElem, "root-area")))

                ' The reference is resolved under the owner definition's content node. A missing
                ' node makes the nodeName access throw, and a node that is not an area raises
                ' explicitly; both reach the Catch and produce the warning.
                If lstrRootArea <> "" Then 'validate rootarea
                    Try
                        If rXdU.GetOwnerDefNode(lobjMapptoappElem, False).selectSingleNode( _
                                "content" & rXdU.ConvertReferenceToXDSPath(lstrRootArea, False, False)).nodeName <> "area" Then _
                        Err.Raise(0)
                    Catch ex As Exception
                        lstrErrorMsg = RpTransfer.rpLang("CblvCmpSpecFuns", 12, 11) _
                                      & lobjMapptoappElem.getAttribute("root-area") + RpTransfer.rpLang("CblvCmpSpecFuns", 12, 11, 2)
                        GoTo Dispalywarning
                    End Try
                End If
                ' Writes back the trimmed, lowercased form, even when it is empty.
                rpU.SetFullAttribute(lobjMapptoappElem, "root-area", lstrRootArea, False, False, 0)
                Dim i As Short, lobjPackElem As IXMLDOMElement
                Dim lobjPacksList As IXMLDOMNodeList
                lobjPacksList = lobjMapptoappElem.selectNodes("pack")
                ' Each pack goes through CheckPackElem; the first failure aborts with its error
                ' already in mobjError.
                For i = 0 To lobjPacksList.length - 1 'check packs
                    lobjPackElem = lobjPacksList(i)
                    If Not CheckPackElem(lobjPackElem) Then GoTo CheckMappToAppErr
                Next i

                ' Ensures at least one pack child, with an empty document attribute, exists after
                ' the finishing pass.
                If lobjPacksList.length = 0 Then 'insert one empty
                    rpU.InsertElm(lobjMapptoappElem, "pack", False, Nothing, "", False).setAttribute("document", "")
                End If

                Dim llistJoinMapps As IXMLDOMNodeList
                llistJoinMapps = lobjMapptoappElem.selectNodes("join-mapp")
                ' Join-mapp elements reuse the pack variable, and CheckJoinMappElem sets mobjError
                ' when it fails.
                For i = 0 To llistJoinMapps.length - 1 'check Joins
                    lobjPackElem = llistJoinMapps(i)
                    If Not CheckJoinMappElem(lobjPackElem) Then GoTo CheckMappToAppErr
                Next i

                ' input-on and output-on are recomputed only after all packs and joins have passed
                ' their checks.
                rpU.SetFullAttribute(lobjMapptoappElem, "input-on", _
                   CreateStrInputOn(lobjMapptoappElem, lobjMapptoappElem), False, False, 0)
                If mobjError.Number <> 0 Then GoTo CheckMappToAppErr
                rpU.SetFullAttribute(lobjMapptoappElem, "output-on", _
                CreateStrOutputOn(lobjMapptoappElem), False, False, 0)
                If mobjError.Number <> 0 Then GoTo CheckMappToAppErr

                ' The last check for the element; its failure also leaves mobjError set.
                If Not CheckUnmappedElements(lobjMapptoappElem) Then GoTo CheckMappToAppErr

            End If

        Next lobjMapptoappElem

        CheckMappToApp = True
        Exit Function

' Shared exit for problems detected here: the description puts the owner's name child in front of
' the specific message.
Dispalywarning:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 13, 2) & rpU.GetChildNdText(objOwnerElem, "name") & ". " & lstrErrorMsg
            .Number = 162
            .ProcedureName = "CheckMappToApp"
        End With
        CheckMappToApp = False
        Exit Function

' Exit for failures reported by called methods, which have already filled mobjError.
CheckMappToAppErr:
        CheckMappToApp = False 'RError is set.
    End Function
#End Region

#Region "事 InsertMappTosBySrcService"
    'Description: Inserts a destination areas of mapping available for a particular source service or subservice
    Public Function InsertMappTosBySrcService(ByRef objSegmElm As IXMLDOMElement, ByRef strSourceWay As String, ByRef strXRefToSvc As String) As Boolean
        ' Returns False, the default, on every early exit. strXRefToSvc comes in as a simple
        ' service reference and is overwritten with the full XPath built from it, which the caller
        ' can read back through ByRef.
        If objSegmElm Is Nothing Then Exit Function

        Dim objMappToSrcSvc As IXMLDOMElement
        Dim objSubService As IXMLDOMElement
        Dim strDocumentName As String
        Dim strCurServiceRef As String

        strCurServiceRef = rpU.GetAttribute(objSegmElm, "redirect-ref")
        ' With a redirect-ref, the services are taken from the InterfaceDef whose name
        ' SubstrBetween extracts from that reference.
        If strCurServiceRef <> "" Then
            strXRefToSvc = ("/XDS/Interface_Definitions/Interface_Defs_Group/" & _
                            "InterfaceDef[name='" & rpU.SubstrBetween(strCurServiceRef, "/") & _
                            "']/services") & rXdU.ConvertSimpRefToXDSPath(strXRefToSvc)
        Else
            ' Without a usable source way, the document name comes from xwritten-source; a missing
            ' attribute or an empty name means there is nothing to insert.
            If strSourceWay = "" Or strSourceWay = "none" Then
                If IsDBNull(objSegmElm.getAttribute("xwritten-source")) Then Exit Function
                On Error Resume Next 'if  xwritten-source = "Init." then rpU.SubstrBetween returns ""
                strDocumentName = rpU.SubstrBetween(CStr(objSegmElm.getAttribute("xwritten-source")), ":")
                On Error GoTo 0
                If strDocumentName = "" Then Exit Function
            Else
                ' Otherwise the document name is taken from the source-way path.
                strDocumentName = rXdU.GetDocumentNameFromXDSPath(strSourceWay)
            End If

            strXRefToSvc = rXdU.XdsFinalDocRef & "[name='" & strDocumentName & _
                            "']/services" & rXdU.ConvertSimpRefToXDSPath(strXRefToSvc)
        End If

        ' The full path is tried directly first; if nothing is found, the fallback below walks it
        ' one segment at a time.
        objMappToSrcSvc = objSegmElm.selectSingleNode(strXRefToSvc)
        If objMappToSrcSvc Is Nothing Then

            Dim larrSubNames As Object

            ' For a path of the form prefix/services/a/b this gives the prefix and "a/b", which
            ' are then walked as "a" and then "b". Any other number of "/services/" occurrences
            ' ends the call.
            larrSubNames = Split(strXRefToSvc, "/services/")

            If Not UBound(larrSubNames) = 1 Then Exit Function

            objMappToSrcSvc = objSegmElm.selectSingleNode(larrSubNames(0) & "/services")

            If Not UBound(larrSubNames) = 1 Or larrSubNames(1) = "" Or objMappToSrcSvc Is Nothing Then Exit Function

            larrSubNames = Split(larrSubNames(1), "/")

            Dim i As Short
            For i = 0 To UBound(larrSubNames)

                ' Names on the current branch are completed before each step, so the next segment
                ' is selected from a completed branch; a failed completion or a missing child ends
                ' the call with False.
                If Not CompleteNamesOnBranch(objMappToSrcSvc) Then Exit Function

                objSubService = objMappToSrcSvc.selectSingleNode(larrSubNames(i))

                If objSubService Is Nothing Then Exit Function

                objMappToSrcSvc = objSubService

            Next i

        End If

        ' The resolved service node and the segment are passed to InheritMappToChildren, whose
        ' result becomes the return value.
        InsertMappTosBySrcService = InheritMappToChildren(objMappToSrcSvc, objSegmElm)

    End Function
#End Region

#End Region

End Class
