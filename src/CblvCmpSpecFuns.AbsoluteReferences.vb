' Validates the references written in an expression against the XML segment definitions held in
' MSXML DOM documents. CheckOneAbsRef resolves one absolute reference, either through the
' "/services" part (following redirect-ref or xtake-from-way into "/content") or directly under
' "/content". It appends a tagged token to the caller's strResult and returns the source segment's
' XDS path. TryToGetDType supplies the element data type that this token needs.
' CheckXPathInFnArguments walks a "~"-separated token stream, finds sum, count and existNode
' calls, and completes the XPath argument of each call against the referenced source node. All
' three report failure through the shared mobjError, so callers test mobjError.Number after each
' call.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class CblvCmpSpecFuns
	
    ''' <summary>
    ''' Returns "" when strRef does not start with "/" and on any error set in mobjError. Returns
    ''' "Source Not Completed " &amp; strRef, with mobjError.Number 1000, when the source is not
    ''' ready yet. Otherwise it returns the source path. strResult is ByRef and is extended in place
    ''' with the token for this reference.
    ''' </summary>
    Private Function CheckOneAbsRef(ByRef strRef As String, ByRef strResult As String, ByRef objMatchSegm As MSXML2.IXMLDOMElement, ByRef strRefDocName As String, ByRef strAttribName As String, ByRef blnIntf As Boolean, ByRef blnIsAreaCorect As Boolean, ByRef blnAllCompl As Boolean, ByRef strContext As String, ByRef strInfluenceAttrNm As String, ByRef blnUseServices As Boolean, Optional ByRef blnMakeLblList As Boolean = False, Optional ByRef objInfluencedSegmElm As MSXML2.IXMLDOMElement = Nothing) As String
        ' Checking  one absoluteWay  reference: redirect already completed!
        Dim objRefDoc As MSXML2.IXMLDOMElement
        Dim objTakeFromSegm As MSXML2.IXMLDOMElement
        Dim objReferedSegm As MSXML2.IXMLDOMElement
        Dim strNewRef As String
        Dim strErrMessage As String = ""
        Dim strDtaType As String
        Dim strDtp As String
        Dim strRefFkeyAttrName As String = ""
        Dim strSegmentReference As String = ""
        Dim blnAreaError As Boolean
        ' This default is what the caller gets on every early exit and on the SetError path.
        CheckOneAbsRef = ""
        '-- blnUseServices - if False used only XD data
        '-- IF AN ABSOLUTE WAY:
        If Left(strRef, 1) <> "/" Then Exit Function
        'Check is it a key reference
        If IsItKeyRef(strRef, blnIsAreaCorect) Then strRefFkeyAttrName = rpU.SubstrAfterLast(strRef, "/@")
        ' IsItKeyRef can set mobjError; stopping here keeps strResult untouched.
        If mobjError.Number Then Exit Function
        '-- Search for the source segment
        '-- Search in the main source of replication
        ' ---If this is a reference to xmessage-info
        If blnUseServices Then
            ' These three references are accepted without any definition lookup and are appended
            ' with the "an" tag.
            If strRef = "/@dkey" Or strRef = "/x_common/author" Or strRef = "/x_common/initiator" Then
                strResult = strResult & "~an" & strRef
                CheckOneAbsRef = strRef
                Exit Function
            End If
            ' The reference, without its key name, is turned into an XDS path under "/services" of
            ' strRefDocName.
            objRefDoc = GetDocDefForXPathChk(objMatchSegm, strRefDocName, "/services" & rXdU.ConvertSimpRefToXDSPath(RemoveKeyName(strRef), False))
            ' Readable trail of the lookup hops, used only in the SetError message; each branch
            ' below extends it.
            strSegmentReference = strRefDocName & "(services)" & strRef
            If objRefDoc Is Nothing Then
                ' In action context a missing services definition is hard error 163. Elsewhere it
                ' means the source is not completed yet.
                If strContext = "action" Then
                    mobjError.ClassName = "CblvCmpSpecFuns"
                    mobjError.Description = rpLang("CblvCmpSpecFuns", 35, 3, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 35, 3, 2, False, "", False) & IIf(strContext = "action", "action/check", strContext) & rpLang("CblvCmpSpecFuns", 35, 3, 3, False, "", False) & strRefDocName & rpLang("CblvCmpSpecFuns", 35, 3, 4, False, "", False) & IIf(objMatchSegm Is Nothing, "", vbCrLf & rpLang("CblvCmpSpecFuns", 35, 3, 5, False, "", False) & rXdU.GetSegmentWayInXDS(objMatchSegm))
                    mobjError.ProcedureName = "CheckOneAbsRef"
                    mobjError.Number = 163
                Else
                    GoTo SourceNotCompleted
                End If
                Exit Function
            End If
            'Search completion of the segment
            If Not WasSegmentCompleted(objRefDoc, blnAllCompl) Then GoTo SourceNotCompleted
            ' Interface case: follow redirect-ref to the referred services segment, then follow
            ' its xtake-from-way into content. objReferedSegm (the type source) and
            ' objTakeFromSegm (marked and returned) are then different nodes.
            If blnIntf Then
                strNewRef = objRefDoc.getAttribute("redirect-ref")
                strSegmentReference = strSegmentReference & " > interface > " & strNewRef
                objReferedSegm = GetDocDefForXPathChk(objRefDoc, strRefDocName, "/services" & rXdU.ConvertReferenceToXDSPath(strNewRef, False, False))
                ' If the redirect target is not found, objTakeFromSegm stays Nothing and is
                ' handled as a missing source below.
                If Not objReferedSegm Is Nothing Then objTakeFromSegm = GetDocDefForXPathChk(objRefDoc, strRefDocName, "/content" & objReferedSegm.getAttribute("xtake-from-way"))
            Else
                ' xtake-from-way points straight into content. strNewRef is then replaced by that
                ' segment's document reference, so the token names the real source.
                strNewRef = objRefDoc.getAttribute("xtake-from-way")
                objTakeFromSegm = GetDocDefForXPathChk(objRefDoc, strRefDocName, "/content" & strNewRef)
                strNewRef = rXdU.GetSegmentReferenceInDocument(objTakeFromSegm)
                strSegmentReference = strSegmentReference & " > take-from > " & strNewRef
                objReferedSegm = objTakeFromSegm
            End If
        Else
            ' Without services the reference is looked up directly under "/content" of the same
            ' document.
            strNewRef = strRef
            objTakeFromSegm = GetDocDefForXPathChk(objMatchSegm, strRefDocName, "/content" & rXdU.ConvertSimpRefToXDSPath(RemoveKeyName(strRef), False))
            objReferedSegm = objTakeFromSegm
        End If
        ' Missing source: in action context this is an error; otherwise it is treated as not yet
        ' completed.
        If objTakeFromSegm Is Nothing Then
            strErrMessage = "" & rpLang("CblvCmpSpecFuns", 35, 4, 1, False, "", False) & strRef & rpLang("CblvCmpSpecFuns", 35, 4, 2, False, "", False)
            If strContext <> "action" Then GoTo SourceNotCompleted
            GoTo SetError
        End If
        ' -get data type (eq sum, count, data and etc)
        strDtaType = TryToGetDType(objReferedSegm, False)
        'mark that reference is found
        AddFKeyCheckMark(objTakeFromSegm, strRefFkeyAttrName, strAttribName, strRef)
        ' if it is not Fay Key
        If objTakeFromSegm.nodeName = "content" And strRefFkeyAttrName = "" Then
            blnAreaError = True
        ElseIf (objTakeFromSegm.nodeName = "area") And Not blnIsAreaCorect And strRefFkeyAttrName = "" Then
            blnAreaError = True
        Else
            '-obtain reference for result
            If objTakeFromSegm.nodeName = "area" Or objTakeFromSegm.nodeName = "content" Then
                ' Area and content tokens carry no variable type.
                strResult = strResult & GetResultRef(strNewRef, strRefFkeyAttrName, "", False)
            ElseIf objTakeFromSegm.nodeName = "element" Then
                '-if it is not valid type of data
                If strDtaType = "" Then GoTo SourceNotCompleted
                ' set variable type
                strDtp = VariableType(strDtaType, False, False)
                If strDtp = "" Then GoTo SourceNotCompleted
                'if quavarel key then the variable type is normal
                If strRefFkeyAttrName <> "" Then strDtp = "n"
                ' Example: strNewRef "/svc/a/b" gives strDtaType "svc". The token is built for
                ' Mid(..., 5) = "/a/b", and then the piece before the last "~" in strResult is
                ' overwritten with "insvc".
                If blnIntf And blnUseServices Then
                    strDtaType = Split(strNewRef, "/")(1)
                    strResult = strResult & GetResultRef(Mid(strNewRef, Len(strDtaType) + 2), strRefFkeyAttrName, strDtp, False)
                    Dim arrStRes As String() = Split(strResult, "~")
                    arrStRes(UBound(arrStRes) - 1) = "in" & strDtaType
                    strResult = Join(arrStRes, "~")
                Else
                    strResult = strResult & GetResultRef(strNewRef, strRefFkeyAttrName, strDtp, False)
                End If
                ' redo for "for-each" situation
                If strRefFkeyAttrName = "" Then
                    If objInfluencedSegmElm Is Nothing Then
                        SetInfluanceAttribute(strInfluenceAttrNm, objMatchSegm, objTakeFromSegm, "")
                    Else
                        SetInfluanceAttribute(strInfluenceAttrNm, objInfluencedSegmElm, objTakeFromSegm, "")
                    End If
                End If
            Else
                ' Any other node kind is rejected.
                blnAreaError = True
                GoTo SetError
            End If
            ' For a key reference "/@" plus the key name is appended to the segment path.
            CheckOneAbsRef = rXdU.GetSegmentWayInXDS(objTakeFromSegm) & IIf(strRefFkeyAttrName = "", "", "/@" & strRefFkeyAttrName)
            ' Label collection is optional and happens only on success.
            If blnMakeLblList Then AddElemLbl(objTakeFromSegm, blnUseServices)
            Exit Function
        End If
' Reached by GoTo or by falling out of the If block when blnAreaError is set.
SetError:
        mobjError.ClassName = "CblvCmpSpecFuns"
        mobjError.Description = "" & rpLang("CblvCmpSpecFuns", 35, 5, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 35, 5, 2, False, "", False) & IIf(blnAreaError, rpLang("CblvCmpSpecFuns", 35, 5, 3, False, "", False), "") & vbCrLf & strErrMessage & vbCrLf & rpLang("CblvCmpSpecFuns", 35, 5, 4, False, "", False) & strSegmentReference
        mobjError.ProcedureName = "CheckOneAbsRef"
        mobjError.Number = 145
        Exit Function
' Number 1000 marks "not completed" rather than a hard error. The stop reason is stored on
' objMatchSegm except in action context.
SourceNotCompleted:
        CheckOneAbsRef = "Source Not Completed " & strRef
        If strContext <> "action" Then rXdU.SetStopReason(objMatchSegm, rpLang("CblvCmpSpecFuns", 35, 6, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 35, 6, 2, False, "", False) & strRef & rpLang("CblvCmpSpecFuns", 35, 6, 3, False, "", False), False, False, False)
        mobjError.Number = 1000
    End Function

    ''' <summary>
    ''' Lookup order: the d-type attribute is used as is. Failing that, the "type" word of the data
    ''' attribute is used. Failing that, the "type" word of the data child of the template named by
    ''' based-on is used. The latter two are trimmed, lower-cased and passed through
    ''' ConvertDataTypeToDtw. Nothing or a non-element node gives "", and blnConvertToDtpChar maps
    ''' the result through VariableType.
    ''' </summary>
    Private Function TryToGetDType(ByRef objSegmElem As MSXML2.IXMLDOMElement, Optional ByVal blnConvertToDtpChar As Boolean = False) As String
        'Check is there d-type
        TryToGetDType = ""
        If objSegmElem Is Nothing Then
            Exit Function
        ElseIf objSegmElem.nodeName <> "element" Then
            Exit Function
        End If
        TryToGetDType = rpU.GetAttribute(objSegmElem, "d-type")
        If TryToGetDType = "" Then
            TryToGetDType = Trim(LCase(rpU.GetWordValue(rpU.GetAttribute(objSegmElem, "data"), "type", False)))
            If TryToGetDType = "" Then
                TryToGetDType = Trim(LCase(rpU.GetWordValue(rpU.GetChildNdText(rpCompleting.ElementTemplates.GetTempElm(rpU.GetAttribute(objSegmElem, "based-on")), "data"), "type", False)))
            End If
            TryToGetDType = ConvertDataTypeToDtw(TryToGetDType)
        End If
        If blnConvertToDtpChar Then TryToGetDType = VariableType(TryToGetDType, False, False)
    End Function

    ''' <summary>
    ''' Returns strExpression unchanged when every tracked call is well formed. Syntax errors give
    ''' error 10402 and "". A missing source node gives error 105 in action context and a "Source
    ''' Not Completed" result otherwise.
    ''' </summary>
    Private Function CheckXPathInFnArguments(ByRef strExpression As String, ByRef objMatchSegm As MSXML2.IXMLDOMElement, ByRef strAttribName As String, Optional ByRef strOwnerDocName As String = "", Optional ByRef strContext As String = "", Optional ByRef blnIsAreaCorect As Boolean = False, Optional ByRef strInfluenceAttrNm As String = "", Optional ByRef blnAllCompl As Boolean = False) As String
        'Check Xpathes in fn:sum, fn:count and fn:existNode arguments
        Dim objSourceElem As MSXML2.IXMLDOMElement
        Dim strElem As String, strRef As String
        Dim strLastRef As String = "", strLastArg As String = "", strErrMessage As String = "", strLastFn As String = ""
        Dim strCompletedExpr As String
        'Ya znau chto eto uzhasno, no hotel bistro
        CheckXPathInFnArguments = ""
        ' Each token is a two-character kind followed by its value. The loop starts at index 1, so
        ' the text before the first "~" is skipped.
        Dim arrExpr() As String = Split(strExpression, "~")
        ' intOpenBrackets is 0 or 1 inside the tracked call.
        Dim intI As Short, intOpenBrackets As Short
        For intI = 1 To UBound(arrExpr)
            strElem = Left(arrExpr(intI), 2)
            strRef = Mid(arrExpr(intI), 3, Len(arrExpr(intI)) - 2)
            Select Case strElem
                Case "fn"
                    ' Only one tracked call is open at a time, so any fn token inside it is an
                    ' error. Other functions outside a tracked call are ignored.
                    If strLastFn = "" Then
                        Select Case strRef
                            Case "sum", "count", "existNode"
                                strLastFn = strRef
                                intOpenBrackets = 0
                            Case Else
                        End Select
                    Else
                        strErrMessage = rpLang("CblvCmpSpecFuns", 44, 1, 1, False, "", False) & strLastFn & rpLang("CblvCmpSpecFuns", 44, 1, 2, False, "", False)
                        GoTo SetError
                    End If
                ' A "bl" token sets the counter to 1 inside a tracked call; a second "bl" before a
                ' "br" is an error.
                Case "bl"
                    If strLastFn <> "" Then
                        If intOpenBrackets <= 0 Then
                            intOpenBrackets = 1
                        Else
                            strErrMessage = rpLang("CblvCmpSpecFuns", 44, 2, 1, False, "", False) & strLastFn & rpLang("CblvCmpSpecFuns", 44, 2, 2, False, "", False)
                            GoTo SetError
                        End If
                    End If
                ' A "br" token closes the tracked call only if the counter is 1 and a reference
                ' token has been seen.
                Case "br"
                    If strLastFn <> "" Then
                        If intOpenBrackets <> 1 Then
                            strErrMessage = rpLang("CblvCmpSpecFuns", 44, 3, 1, False, "", False) & strLastFn
                            GoTo SetError
                        Else
                            intOpenBrackets = 0
                            If strLastRef = "" Then
                                strErrMessage = rpLang("CblvCmpSpecFuns", 44, 3, 2, False, "", False) & strLastFn
                                GoTo SetError
                            Else
                                'Complete xpath in arguments
                                If strLastArg <> "" Then
                                    Try
                                        ' References whose token starts with "r" resolve from
                                        ' objMatchSegm; the others resolve under "content" of the
                                        ' owner definition node.
                                        If Left(strLastRef, 1) = "r" Then
                                            objSourceElem = objMatchSegm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(Mid(strLastRef, 3), False, False))
                                        Else
                                            objSourceElem = rXdU.GetOwnerDefNode(objMatchSegm, False).selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(Mid(strLastRef, 3), False, False))
                                        End If
                                        ' Raising here sends a missing node into the Catch block
                                        ' and so to ErrorHandler.
                                        If objSourceElem Is Nothing Then Err.Raise(0)
                                    Catch Ex As Exception
                                        GoTo ErrorHandler
                                    End Try
                                    ' Double quotes become single quotes before parsing. The
                                    ' parsed argument is then completed against objSourceElem, so
                                    ' the paths inside it resolve from the referenced source.
                                    strCompletedExpr = RecognizeExpression(strLastArg.Replace("""", "'"), strAttribName, True, False, False)
                                    If mobjError.Number Then Exit Function
                                    strCompletedExpr = CompleteXPathInExpression(strCompletedExpr, objSourceElem, strAttribName, "", "", strOwnerDocName, strContext, blnIsAreaCorect, strInfluenceAttrNm, blnAllCompl, False, False, False, "", objMatchSegm)
                                    ' Passes the not-completed marker from the nested completion
                                    ' back to the caller.
                                    If Left(strCompletedExpr, 20) = "Source Not Completed" Then
                                        CheckXPathInFnArguments = strCompletedExpr
                                        Exit Function
                                    ElseIf mobjError.Number Then
                                        Exit Function
                                    End If
                                End If
                                ' Clearing all three lets the next tracked call start clean.
                                strLastArg = ""
                                strLastRef = ""
                                strLastFn = ""
                            End If
                        End If
                    End If
                Case Else
                    If strLastFn <> "" Then
                        ' Inside a call, an "a…" or "r…" token sets the reference. "dc" after a
                        ' reference is skipped, and "vs" after a reference keeps the argument
                        ' text. Any other token is an error.
                        If Left(strElem, 1) = "a" Or Left(strElem, 1) = "r" Then
                            strLastRef = arrExpr(intI)
                        ElseIf strElem = "dc" And strLastRef <> "" Then
                            Continue For
                        ElseIf strElem = "vs" And strLastRef <> "" Then
                            strLastArg = strRef
                        Else
                            strErrMessage = rpLang("CblvCmpSpecFuns", 44, 4, 1, False, "", False) & strLastFn & rpLang("CblvCmpSpecFuns", 44, 4, 2, False, "", False)
                            GoTo SetError
                        End If
                    End If
            End Select
        Next
        CheckXPathInFnArguments = strExpression
        Exit Function
SetError:
        mobjError.ClassName = "CblvCmpSpecFuns"
        mobjError.Description = rpLang("CblvCmpSpecFuns", 44, 12, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 44, 12, 2, False, "", False) & vbCrLf & strErrMessage
        mobjError.ProcedureName = "CheckXPathInFnArguments"
        mobjError.Number = 10402
        Exit Function
' Reached only when an argument's source node cannot be found. In action context error 105 names
' CompleteXPathInExpression as the procedure.
ErrorHandler:
        If strContext = "action" Then
            mobjError.ClassName = "CblvCmpSpecFuns"
            mobjError.Description = rpLang("CblvCmpSpecFuns", 35, 1, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 35, 1, 2, False, "", False) & IIf(strContext = "action", "action/check", strContext) & rpLang("CblvCmpSpecFuns", 35, 1, 3, False, "", False) & strOwnerDocName & IIf(objMatchSegm Is Nothing, "", vbCrLf & rpLang("CblvCmpSpecFuns", 35, 1, 4, False, "", False) & rXdU.GetSegmentWayInXDS(objMatchSegm))
            mobjError.Number = 105
            mobjError.ProcedureName = "CompleteXPathInExpression"
        Else
            CheckXPathInFnArguments = "Source Not Completed " & strLastRef
            rXdU.SetStopReason(objMatchSegm, rpLang("CblvCmpSpecFuns", 35, 2, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 35, 2, 2, False, "", False) & rpLang("CblvCmpSpecFuns", 35, 2, 3, False, "", False) & strLastRef & rpLang("CblvCmpSpecFuns", 35, 2, 4, False, "", False), False, False, False)
        End If
    End Function

End Class
