' Validates and prepares the document definitions of the merged XDS. It pairs definitions in a
' history XDS with current ones, looks for cycles in count expressions, checks the elements mapped
' to user fields in the users-register document, and refreshes ids kept in a semicolon-separated
' attribute. The recursive walks report failure by returning False and leave the details in
' mobjError, which RpError exposes. CheckMappToUser sets an xuser-map marker through
' OneCheckMappToUser and then relies on it. Option Compare Text makes every string comparison here
' case-insensitive, including the Select Case tests on node names and expression prefixes.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2


Partial Class CblvCmpDocumentDefs

    ''' <summary>
    ''' Returns the error object that InitializeOnlyForInstace and CheckCountRefsCycl fill when they
    ''' return False.
    ''' </summary>
    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property
    ''' <summary>
    ''' Walks the source tree and the history tree side by side, level by level, XDS to DocumentDef
    ''' to area to area or element. Each source node is matched to the history node with the same
    ''' name and passed to rpU.MarkingOnlyFor with False. It returns True only when every source
    ''' node at every level found a match.
    ''' </summary>
    Private Function InitializeOnlyForInstace(ByRef objLastButOneParElement As MSXML2.IXMLDOMElement, ByRef objHstParElement As MSXML2.IXMLDOMElement) As Boolean
        '-----------------------------------------------------------------------------------------------
        ' function inherit the request to Document element for every his child in Definition XDS
        '-----------------------------------------------------------------------------------------------
        Dim blnMarkOnlyFor As Boolean
        Dim objLastButOneNodeLis As MSXML2.IXMLDOMNodeList
        Dim objLastButOneSourceElm As MSXML2.IXMLDOMElement
        Dim objHstTargElm As MSXML2.IXMLDOMElement
        Dim blnReturn As Boolean
        Dim strLstBtnXpath As String
        Dim strKeyAtrName As String
        Dim strKeyAtrValue As String = ""
        Dim datPurgeDefXDS As CdatXDS
        blnReturn = False
        ' A Nothing source means a top-level call: the source is the root of a freshly loaded XDS,
        ' tried first as "ver-hist" and then as "history".
        If objLastButOneParElement Is Nothing Then
            datPurgeDefXDS = New CdatXDS
            blnReturn = datPurgeDefXDS.Load("ver-hist", True)
            If Not blnReturn Then blnReturn = datPurgeDefXDS.Load("history", False)
            If Not blnReturn Then
                ' If neither XDS loads, the history parent itself is passed to MarkingOnlyFor with
                ' True, and the load error is copied into mobjError.
                rpU.MarkingOnlyFor(objHstParElement, True)
                mobjError.AdoptContent(datPurgeDefXDS.RpError)
                GoTo ExitProc
            End If
            objLastButOneParElement = datPurgeDefXDS.DocumentElement
        End If
        Select Case objLastButOneParElement.nodeName
            Case "XDS"
                strLstBtnXpath = "Final_Definitions/Definition_Group/DocumentDef"
                strKeyAtrName = "name"
                ' At the XDS level the key is a child element, not an attribute. blnMarkOnlyFor
                ' drops the "@" from the XPath, giving "DocumentDef[name]" and not
                ' "DocumentDef[@name]".
                blnMarkOnlyFor = True
            Case "DocumentDef"
                strLstBtnXpath = "content/area"
                strKeyAtrName = "name"
            Case "area"
                strLstBtnXpath = "*[name()='area' or name()='element']"
                strKeyAtrName = "name"
            ' Any other node type returns False.
            Case Else
                GoTo ExitProc
        End Select
        ' Only source nodes that carry the key are visited.
        objLastButOneNodeLis = objLastButOneParElement.selectNodes(strLstBtnXpath & "[" & IIf(blnMarkOnlyFor, "", "@") & strKeyAtrName & "]")
        For Each objLastButOneSourceElm In objLastButOneNodeLis
            If Not blnMarkOnlyFor Then
                strKeyAtrValue = objLastButOneSourceElm.getAttribute(strKeyAtrName)
            Else
                strKeyAtrValue = objLastButOneSourceElm.selectSingleNode(strKeyAtrName).text
            End If
            ' The same path is used in the history tree with a key filter. For a DocumentDef named
            ' Orders this gives "content/area[@name='Orders']".
            objHstTargElm = objHstParElement.selectSingleNode(strLstBtnXpath & "[" & IIf(blnMarkOnlyFor, "", "@") & strKeyAtrName & "='" & strKeyAtrValue & "']")
            ' The first unmatched node stops the walk and returns False, so later siblings are
            ' never marked.
            If objHstTargElm Is Nothing Then GoTo ExitProc
            rpU.MarkingOnlyFor(objHstTargElm, False)
            ' Recursion only continues through containers; element nodes are leaves.
            If objLastButOneSourceElm.nodeName = "DocumentDef" Or objLastButOneSourceElm.nodeName = "area" Then
                If Not InitializeOnlyForInstace(objLastButOneSourceElm, objHstTargElm) Then GoTo ExitProc
            End If
        Next
        blnReturn = True
ExitProc:
        InitializeOnlyForInstace = blnReturn
    End Function
    ''' <summary>
    ''' Follows every reference in a count expression, recursing into referenced counts. It keeps a
    ''' comma-separated list of the ids already on the path and fails when an id repeats. On success
    ''' it returns True; on a cycle it fills mobjError.
    ''' </summary>
    Private Function CheckCountRefsCycl(ByRef strCountExpr As String, ByRef strParentCountIDs As String, ByRef objElement As MSXML2.IXMLDOMElement, ByRef objDocDefNode As MSXML2.IXMLDOMNode, Optional ByRef objStartingCntElm As MSXML2.IXMLDOMElement = Nothing, Optional ByRef intLevel As Short = 0) As Boolean
        Dim strCountID As String
        '--------------------------------------------------
        ' Recursive
        '--------------------------------------------------
        Dim objCERefElm As MSXML2.IXMLDOMElement
        Dim strCERefPath As String
        Dim strCERefID As String
        Dim strSource As String
        Dim strExpr As String
        Dim arrExpr() As String
        Dim shtCRF As Short
        'intLevel = 0 at beginning
        strCountID = objElement.getAttribute("id")
        ' The element of the outermost call receives the count-level attribute.
        If intLevel = 0 Then objStartingCntElm = objElement
        ' intLevel is ByRef, so nested calls raise the same counter and it is never lowered when
        ' they return. count-level ends up holding the total number of calls in the walk.
        intLevel += 1
        If intLevel >= rpU.ConvertToInt(rpU.GetAttribute(objStartingCntElm, "count-level")) Then
            objStartingCntElm.setAttribute("count-level", CStr(intLevel))
        End If
        ' The expression is a "~"-separated list of tokens. The first character picks the lookup;
        ' the reference starts at the third character.
        arrExpr = Split(strCountExpr, "~", , CompareMethod.Text)
        For shtCRF = 0 To UBound(arrExpr)
            Select Case Left(arrExpr(shtCRF), 1)
                Case "r"
                    'Проверка на неоднократную ссылку или цикл
                    strCERefPath = Mid(arrExpr(shtCRF), 3)
                    ' An "r" reference is resolved relative to the current element.
                    strCERefPath = rXdU.ConvertReferenceToXDSPath(strCERefPath, False, False)
                    objCERefElm = objElement.selectSingleNode(strCERefPath)
                    strCERefID = objCERefElm.getAttribute("id")
                    ' Commas are added on both sides so that id 4 does not match 14. With a parent
                    ' list ",12,40", id 40 is found in ",12,40,". An id is only found when a comma
                    ' comes before it.
                    If InStr(strParentCountIDs & ",", "," & strCERefID & ",", CompareMethod.Text) > 0 Then GoTo CycledExprError
                    strSource = objCERefElm.getAttribute("source")
                    If Left(strSource, 7) = "count::" Then
                        'Это Count у нас в обтекатещем сегменте или же ...
                        strExpr = Split(strSource, ":", 3, CompareMethod.Text)(2)
                        ' A failed inner call has already set mobjError, so the caller returns
                        ' False without overwriting it.
                        If Not CheckCountRefsCycl(strExpr, strParentCountIDs & "," & strCERefID, objCERefElm, objDocDefNode, objStartingCntElm, intLevel) Then GoTo LeaveFunction
                    End If
                Case "a"
                    'Проверка на неоднократную ссылку или цикл
                    strCERefPath = Mid(arrExpr(shtCRF), 3)
                    strCERefPath = rXdU.ConvertReferenceToXDSPath(strCERefPath, False, False)
                    ' An "a" reference is resolved from the content of the enclosing DocumentDef.
                    objCERefElm = objDocDefNode.selectSingleNode("./content" & strCERefPath)
                    strCERefID = objCERefElm.getAttribute("id")
                    If InStr(strParentCountIDs & ",", "," & strCERefID & ",", CompareMethod.Text) > 0 Then GoTo CycledExprError
                    strSource = objCERefElm.getAttribute("source")
                    If Left(strSource, 7) = "count::" Then
                        'У нас ссылка на другой Count в обтекаемом сегменте
                        strExpr = Split(strSource, ":", 3, CompareMethod.Text)(2)
                        If Not CheckCountRefsCycl(strExpr, strParentCountIDs & "," & strCERefID, objCERefElm, objDocDefNode, objStartingCntElm, intLevel) Then GoTo LeaveFunction
                    End If
            End Select
        Next shtCRF
        CheckCountRefsCycl = True
        Exit Function
' The message names the offending token and the path of the referenced element. Control then falls
' into LeaveFunction, so the result is False.
CycledExprError:
        mobjError.ClassName = "CblvCmpDocumentDefs"
        mobjError.Description = rpLang("CblvCmpDocumentDefs", 5, 1, 1, False, "", False) & mobjSpecFuns.TranslateRecognizedExpr(arrExpr(shtCRF)) & rpLang("CblvCmpDocumentDefs", 5, 1, 2, False, "", False) & vbNewLine & rXdU.GetSegmentWayInXDS(objCERefElm)
        mobjError.Number = 136
        mobjError.ProcedureName = "CheckCountRefsCycl"
LeaveFunction:
    End Function
    ''' <summary>
    ''' Returns an empty string when the user mapping is valid. Otherwise it returns the
    ''' concatenated messages of all failed checks.
    ''' </summary>
    Private Function CheckMappToUser() As String
        Dim strError As String
        Dim objUserRegElm As MSXML2.IXMLDOMElement
        Dim objNodeList As MSXML2.IXMLDOMNodeList
        Dim lngCnt As Long
        Dim arrNames() As String
        Dim arrNamesN() As String

        strError = ""
        objUserRegElm = mobjDatMergeXDS.DOM.selectSingleNode(rXdU.XdsFinalDocRef & "[users-register='true']")
        If objUserRegElm Is Nothing Then
            strError = rpLang("CblvCmpDocumentDefs", 5, 2, 1, False, "", False)
            GoTo LeaveFunction
        ElseIf objUserRegElm.getAttributeNode("updating") Is Nothing And rpSettings.ConfigVer.CreationUpdateOnly Then
            GoTo LeaveFunction
        End If
        ' The first seven fields are required. mail_profile must be a key into x_mail_profile, so
        ' its data type is not checked.
        strError = strError & OneCheckMappToUser(objUserRegElm, "userid", "varc")
        strError = strError & OneCheckMappToUser(objUserRegElm, "password", "varc")
        strError = strError & OneCheckMappToUser(objUserRegElm, "role", "numb")
        strError = strError & OneCheckMappToUser(objUserRegElm, "displayname", "varc")
        strError = strError & OneCheckMappToUser(objUserRegElm, "email", "varc")
        strError = strError & OneCheckMappToUser(objUserRegElm, "lang", "varc")
        strError = strError & OneCheckMappToUser(objUserRegElm, "mail_profile", "nkey", False, "", "x_mail_profile")
        arrNames = New String() {"address", "adduser", "assistant", "team", "function", "folder", "mobile", "notes", "phone", "sms_auth", "firstname", "lastname", "title", "degree", "intstr", "impersonate"}
        For lngCnt = 0 To UBound(arrNames)
            ' These optional fields accept either varc or text.
            strError = strError & OneCheckMappToUser(objUserRegElm, arrNames(lngCnt), "varc", True, "text")
        Next
        arrNamesN = New String() {"p_admin", "p_db", "p_doaction", "p_dorequest", "p_efiles", "p_export", "p_fimport", "p_guest", "p_impersonate", "p_import", "p_live", "p_manage", "p_power", "p_pubsaves", "p_publoads", "p_repeat", "p_stat", "p_unlock"}
        For lngCnt = 0 To UBound(arrNamesN)
            strError = strError & OneCheckMappToUser(objUserRegElm, arrNamesN(lngCnt), "bool", True)
        Next
        'Другие опциональные атрибуты пользователя ...
        strError = strError & OneCheckMappToUser(objUserRegElm, "add_role", "numb", True, "", "", True)
        strError = strError & OneCheckMappToUser(objUserRegElm, "division", "numb", True)
        strError = strError & OneCheckMappToUser(objUserRegElm, "intid", "nkey", True)
        strError = strError & OneCheckMappToUser(objUserRegElm, "oauth_profile", "nkey", True, "", "x_oauth_registr")
        strError = strError & OneCheckMappToUser(objUserRegElm, "oauth_scope", "nkey", True, "", "x_oauth_registr", True)
        strError = strError & OneCheckMappToUser(objUserRegElm, "oauth_negative", "bool", True, "", "", True)
        'Other mapped elements of the user record
        objNodeList = objUserRegElm.selectNodes("content//element[@mapp-to-user and not(@xuser-map)]")
        If objNodeList.length > 0 Then
            strError = strError & rpLang("CblvCmpDocumentDefs", 1, 12, 1, False, "", False) & vbNewLine
            For lngCnt = 0 To objNodeList.length - 1
                strError = strError & vbNewLine & rXdU.GetSegmentWayInDocument(objNodeList(lngCnt))
            Next lngCnt
        End If
LeaveFunction:
        CheckMappToUser = strError
    End Function
    ''' <summary>
    ''' Counts the nodes mapped to one user field and validates the single match. The match is then
    ''' marked xuser-map. Key fields search any node type; other fields search only element nodes.
    ''' </summary>
    Private Function OneCheckMappToUser(ByRef objDocElm As MSXML2.IXMLDOMElement, ByRef strName As String, ByRef strDType As String, Optional ByVal blnOptional As Boolean = False, Optional ByVal strAlterDType As String = "", Optional ByVal strByKeyToDocT As String = "", Optional ByVal blnRepeatable As Boolean = False) As String
        Dim objSegmElm As MSXML2.IXMLDOMElement
        Dim strElemPref As String
        Dim strError As String
        strElemPref = "*"
        OneCheckMappToUser = ""
        strError = ""
        If strByKeyToDocT = "" Then strElemPref = "element"
        Select Case objDocElm.selectNodes("content//" & strElemPref & "[@mapp-to-user='" & strName & "']").length
            Case 0
                ' A missing optional field returns the empty string set above.
                If blnOptional Then Exit Function
                strError = rpLang("CblvCmpDocumentDefs", 5, 3, 1, False, "", False) & strName & rpLang("CblvCmpDocumentDefs", 5, 3, 2, False, "", False) & strDType & ")." & vbCrLf
            Case 1
                objSegmElm = objDocElm.selectSingleNode("content//" & strElemPref & "[@mapp-to-user='" & strName & "']")
                If strByKeyToDocT <> "" Then
                    ' A key field passes if the target document name matches either the part of
                    ' source that SubstrBetween returns or the document named by xsource-way. The
                    ' match on source is lowercased and trimmed.
                    If strByKeyToDocT <> LCase(Trim(rpU.SubstrBetween(objSegmElm.getAttribute("source"), ":"))) And strByKeyToDocT <> rXdU.GetDocumentNameFromXDSPath(objSegmElm.getAttribute("xsource-way")) Then
                        OneCheckMappToUser = rpLang("CblvCmpDocumentDefs", 5, 12, 1, False, "", False) & strName & rpLang("CblvCmpDocumentDefs", 5, 12, 2, False, "", False) & strByKeyToDocT & rpLang("CblvCmpDocumentDefs", 5, 12, 3, False, "", False)
                        ' A key mismatch returns at once, so the node is not marked xuser-map and
                        ' is later reported as unrecognized.
                        Exit Function
                    End If
                Else
                    ' Only the first four characters of d-type are compared.
                    If Left(rpU.GetAttribute(objSegmElm, "d-type"), 4) <> strDType Then
                        If Not (strAlterDType <> "" And Left(rpU.GetAttribute(objSegmElm, "d-type"), 4) = strAlterDType) Then
                            strError = rpLang("CblvCmpDocumentDefs", 5, 4, 1, False, "", False) & rpU.GetAttribute(objSegmElm, "name") & rpLang("CblvCmpDocumentDefs", 5, 4, 2, False, "", False) & rpU.GetAttribute(objSegmElm, "d-type") & rpLang("CblvCmpDocumentDefs", 5, 4, 3, False, "", False) & strName & rpLang("CblvCmpDocumentDefs", 5, 4, 4, False, "", False) & strDType & "'." & vbCrLf
                        End If
                    End If
                    ' Each later failing check replaces strError, not appends to it, so only the
                    ' last failure in this branch is reported.
                    If rpU.SubstrBefore(rpU.GetAttribute(objSegmElm, "source"), ":") = "foreign" Then
                        strError = rpLang("CblvCmpDocumentDefs", 5, 4, 1, False, "", False) & rpU.GetAttribute(objSegmElm, "name") & rpLang("CblvCmpDocumentDefs", 5, 5, 2, False, "", False) & vbNewLine
                    End If
                    If blnRepeatable Then
                        ' A repeatable field needs exactly one user repeat on its ancestor-or-self
                        ' axis, and no other non-none repeat.
                        If objSegmElm.selectNodes("ancestor-or-self::*[starts-with(@repeat, 'user')]").length <> 1 Or objSegmElm.selectNodes("ancestor-or-self::*[@repeat[.!='none']]").length > 1 Then
                            strError = rpLang("CblvCmpDocumentDefs", 5, 4, 1, False, "", False) & rpU.GetAttribute(objSegmElm, "name") & rpLang("CblvCmpDocumentDefs", 5, 6, 1, False, "", False)
                        End If
                    Else
                        If objSegmElm.selectNodes("ancestor-or-self::*[@repeat[.!='none']]").length > 0 Then
                            strError = rpLang("CblvCmpDocumentDefs", 5, 4, 1, False, "", False) & rpU.GetAttribute(objSegmElm, "name") & rpLang("CblvCmpDocumentDefs", 5, 6, 2, False, "", False) & vbNewLine
                        End If
                    End If
                End If
                objSegmElm.setAttribute("xuser-map", "true")
            ' Two or more mappings to the same name are reported, and none of them is marked.
            Case Else
                strError = rpLang("CblvCmpDocumentDefs", 5, 7, 1, False, "", False) & strName & rpLang("CblvCmpDocumentDefs", 5, 7, 2, False, "", False) & strDType & ")." & vbCrLf
        End Select
        OneCheckMappToUser = strError
    End Function
    ''' <summary>
    ''' Rewrites a list attribute of the form "ref:x:id;ref:x:id". Each ref is resolved under the
    ''' enclosing DocumentDef's content, and the third field is replaced by the found element's
    ''' current id.
    ''' </summary>
    Private Sub ActualizeInflXdsId(ByRef objInflSegElm As MSXML2.IXMLDOMElement, ByRef strInflAttrName As String)
        Dim strInflAttrVal As String
        Dim objInflElm As MSXML2.IXMLDOMElement
        Dim objDocElm As MSXML2.IXMLDOMElement
        Dim arrInfl() As String
        Dim arrInflEl() As String
        Dim shtI As Short
        strInflAttrVal = rpU.GetAttribute(objInflSegElm, strInflAttrName)
        If strInflAttrVal = "" Then Exit Sub
        objDocElm = objInflSegElm.selectSingleNode("ancestor::DocumentDef[1]")
        If objDocElm Is Nothing Then Exit Sub
        ' Each entry whose reference resolves must have at least three colon-separated fields.
        ' Unresolved entries are written back unchanged.
        arrInfl = Split(strInflAttrVal, ";", , CompareMethod.Text)
        For shtI = 0 To UBound(arrInfl)
            arrInflEl = Split(arrInfl(shtI), ":", , CompareMethod.Text)
            objInflElm = objDocElm.selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(arrInflEl(0), False, False))
            If Not objInflElm Is Nothing Then
                ' For example, "P:k:7" whose P now resolves to an element with id 19 becomes
                ' "P:k:19".
                arrInflEl(2) = rpU.GetAttribute(objInflElm, "id")
            End If
            arrInfl(shtI) = Join(arrInflEl, ":")
        Next
        objInflSegElm.setAttribute(strInflAttrName, Join(arrInfl, ";"))
    End Sub
End Class
