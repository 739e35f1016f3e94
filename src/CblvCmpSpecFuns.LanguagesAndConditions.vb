' Keeps the per-language "lang" child elements of XML segment elements in line with the
' application's languages, and works out the final values of segment attributes such as appear-if,
' edit-if, required-if, concept, descr and place-holder. CheckLangSubstructures is the entry point
' for languages. It can first copy lang children from a source segment through
' TransferLangSubStruct, then checks each lang child against the language list, and in
' owner-definition mode adds any that are missing through InsertLangSubStruct. Failures are
' written to the shared mobjError object, and the condition builders read its Number right after
' PrepareExpression. Option Compare Text makes every string "=" and Select Case here
' case-insensitive, so "None" matches "none".
Option Compare Text

Partial Friend Class CblvCmpSpecFuns
#Region "language specific substructure interfaces"
    Public Function CheckLangSubstructures(ByRef objSegmentElem As MSXML2.IXMLDOMElement, Optional ByRef objSrcSegmentElem As MSXML2.IXMLDOMElement = Nothing) As Boolean
        '09.10.2012

        Dim objOwnerElm As MSXML2.IXMLDOMElement
        Dim blnInXmlFiles As Boolean
        Dim objLangElms As MSXML2.IXMLDOMNodeList
        Dim strAppLangCodes() As String
        Dim strXmlFileLangCodes() As String
        Dim strErr As String
        Dim strOwnerDefType As String
        Dim lngLngElms As Long
        Dim lngLngElm As Long
        Dim strAppLangCode As String
        Dim lngUBound As Long
        Dim strLangCodes As String
        Dim lngCount As Long
        Dim strCommonDocumentElement As String
        Dim strCommonDocumentElements() As String


        ' A non-Nothing owner definition switches on XML-file mode. In that mode the language list
        ' comes from the owner's lang children, lang children with unknown codes are kept, and
        ' missing languages are added.
        objOwnerElm = CType(rXdU.GetOwnerDefNode(objSegmentElem, True), MSXML2.IXMLDOMElement)
        blnInXmlFiles = Not objOwnerElm Is Nothing

        ' Upper bound -1 stands for "no languages". The UBound checks further down rely on this.
        ReDim strAppLangCodes(-1)
        ReDim strXmlFileLangCodes(-1)
        strErr = ""
        CheckLangSubstructures = False

        If objSegmentElem Is Nothing Then GoTo err_label

        ' The copy runs before validation, so lang children taken from the source segment are
        ' checked like the segment's own.
        If Not objSrcSegmentElem Is Nothing Then Call TransferLangSubStruct(objSrcSegmentElem, objSegmentElem)
        If blnInXmlFiles Then
            objLangElms = objOwnerElm.selectNodes("lang")
            For lngLngElm = 0 To objLangElms.length - 1
                Call rpU.AddStringToArray(strAppLangCodes, rpU.GetAttribute(CType(objLangElms(lngLngElm), MSXML2.IXMLDOMElement), "code"), True, True, False)
            Next
        Else
            ' Outside XML-file mode the language list comes from the application settings instead
            ' of the owner definition.
            strAppLangCodes = rpSettings.AppSettings.BasicCustomerGetAppLangList(False)
        End If
        objLangElms = objSegmentElem.selectNodes("lang")
        ' With no application languages the check always succeeds. Outside XML-file mode every
        ' existing lang child is removed first. In XML-file mode they are left as they are.
        If UBound(strAppLangCodes) < 0 Then
            If Not blnInXmlFiles And objLangElms.length > 0 Then
                'delete all languages
                For lngLngElm = objLangElms.length - 1 To 0 Step -1
                    objSegmentElem.removeChild(objLangElms(lngLngElm))
                Next
            End If
            CheckLangSubstructures = True
            Exit Function
        End If
        ' Pipe delimiters let InStr match whole codes only. For example, the codes de and en give
        ' "|de|en|", which contains "|de|" but not "|e|".
        strLangCodes = "|" & Join(strAppLangCodes, "|") & "|"
        ' The loop runs backwards so that removing a child does not shift the indices of entries
        ' not yet visited.
        For lngLngElm = objLangElms.length - 1 To 0 Step -1
            strAppLangCode = LCase(Trim(rpU.GetAttribute(CType(objLangElms(lngLngElm), MSXML2.IXMLDOMElement), "code")))
            'check appearance of xml:lang attr in app lang settings file
            If Len(strAppLangCode) < 2 Or Len(strAppLangCode) > 3 Or Not rpU.IsItValidQName(strAppLangCode, True, False, False) Then 'data error
                strErr = rpLang("CblvCmpSpecFuns", 15, 3, 2, False, "", False)
                GoTo err_label
            End If
            'delete invalid options
            If InStr(strLangCodes, "|" & rpU.GetAttribute(CType(objLangElms(lngLngElm), MSXML2.IXMLDOMElement), "code") & "|") < 1 Then
                If Not blnInXmlFiles Then
                    objSegmentElem.removeChild(objLangElms(lngLngElm))
                End If
            Else
                ' The upper bound is saved before adding the code. If the array did not grow, the
                ' code counts as a repeated lang child and is reported with message 15/3/3.
                lngUBound = UBound(strXmlFileLangCodes)
                Call rpU.AddStringToArray(strXmlFileLangCodes, strAppLangCode, True, True, False)
                If lngUBound = UBound(strXmlFileLangCodes) Then 'lang substructure is only once : error
                    strErr = rpLang("CblvCmpSpecFuns", 15, 3, 3, False, "", False)
                    GoTo err_label
                End If
            End If
        Next
        ' In XML-file mode, a difference in count means some application languages have no lang
        ' child yet, so the missing ones are filled in here.
        If blnInXmlFiles And UBound(strAppLangCodes) <> UBound(strXmlFileLangCodes) Then 'not all available languages appear in appl. dict. or xml files
            strCommonDocumentElement = rXdU.GetSegmentReferenceInDocument(objSegmentElem)
            lngLngElms = 0
            ' Only segments whose reference path starts with "/x_common" can be filled in. Any
            ' other path fails with message 15/3/4.
            If rpU.StartsWith(strCommonDocumentElement, "/x_common") Then
                'x_common
                strCommonDocumentElements = New String() {"/x_common", _
                    "/x_common/label", "/x_common/view_type", "/x_common/author", _
                    "/x_common/initiator", "/x_common/division", "/x_common/createdate", _
                    "/x_common/createtime", "/x_common/changedate", "/x_common/changetime", _
                    "/x_common/source_key", "/x_common/to_process_nd", _
                    "/x_common/messenger", "/x_common/archival", "/x_common/deleted", _
                    "/x_common/docnote", _
                    "/x_common/addition", "/x_common/addition/add_type__", "/x_common/addition/author", _
                    "/x_common/addition/initiator", "/x_common/addition/icon", "/x_common/addition/caption", _
                    "/x_common/addition/private", "/x_common/addition/reference", _
                    "/x_common/addition/doctype", "/x_common/addition/dockey", "/x_common/addition/date", _
                    "/x_common/addition/time", "/x_common/addition/comment"}
                ' lngLngElms becomes the 1-based position of the path in this table, or stays 0 if
                ' the path is not listed. For example, "/x_common/label" gives 2. That number is
                ' then the second index passed to rpLang, with items 1 and 2 giving the label and
                ' descr text in each language.
                For lngLngElm = 0 To UBound(strCommonDocumentElements)
                    If strCommonDocumentElements(lngLngElm) = strCommonDocumentElement Then
                        lngLngElms = lngLngElm + 1
                        Exit For
                    End If
                Next
                'add lang substructure for each application language
                For lngLngElm = 0 To UBound(strAppLangCodes)
                    ' There are three sources for the new lang attributes: a table text for known
                    ' x_common paths, the content attribute for option elements, or else the
                    ' segment's name used as the label.
                    If lngLngElms > 0 Then
                        Call InsertLangSubStruct(objSegmentElem, strAppLangCodes(lngLngElm), _
                            rpLang("CblvCmpSpecFuns", 1, lngLngElms, 1, True, strAppLangCodes(lngLngElm), False), _
                            rpLang("CblvCmpSpecFuns", 1, lngLngElms, 2, True, strAppLangCodes(lngLngElm), False))
                    ElseIf objSegmentElem.nodeName = "option" Then
                        ' Option elements get their content attribute copied into the lang child's
                        ' content, and no label is set.
                        Call InsertLangSubStruct(objSegmentElem, strAppLangCodes(lngLngElm), _
                            , , rpU.GetAttribute(objSegmentElem, "content"))
                    Else
                        ' InsertLangSubStruct leaves an existing lang child's label alone when the
                        ' name is empty, because empty arguments are skipped.
                        Call InsertLangSubStruct(objSegmentElem, strAppLangCodes(lngLngElm), rpU.GetAttribute(objSegmentElem, "name"))
                    End If
                Next
            Else 'text error
                strErr = rpLang("CblvCmpSpecFuns", 15, 3, 4, False, "", False)
                GoTo err_label
            End If
        End If
        CheckLangSubstructures = True
        Exit Function

' Every failure path arrives here with the return value still False. mobjError receives number
' 655, the general message plus the specific one, and the segment's path.
err_label:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 15, 3, 1, False, "", False) & " " & strErr
            .Number = 655
            .ProcedureName = "CheckLangSubstructures"
            .Reference = rXdU.GetSegmentWayInXDS(objSegmentElem)
        End With
    End Function
    ''' <summary>
    ''' Finds or creates the lang child for a code and sets only the non-empty arguments, so an
    ''' empty argument never clears an existing value. Returns Nothing if the segment is Nothing or
    ''' the code length is outside 2 to 3.
    ''' </summary>
    Public Function InsertLangSubStruct(ByRef objSegmentElm As MSXML2.IXMLDOMElement, strCode As String, Optional ByRef strLabel As String = "", Optional ByRef strDescr As String = "", Optional ByRef strContent As String = "", Optional ByRef strMessage As String = "", Optional ByRef strInput As String = "", Optional ByRef strPlHld As String = "", Optional ByRef strSuccss As String = "", Optional ByRef strCnfrm As String = "") As MSXML2.IXMLDOMElement
        Dim objLangElm As MSXML2.IXMLDOMElement


        If objSegmentElm Is Nothing Then Exit Function
        ' The code is trimmed and lower-cased before the lookup, so "EN " and "en" resolve to the
        ' same lang child.
        strCode = Trim(LCase(strCode))
        If Len(strCode) < 2 Or Len(strCode) > 3 Then Exit Function
        objLangElm = CType(objSegmentElm.selectSingleNode("lang[@code='" & strCode & "']"), MSXML2.IXMLDOMElement)
        If objLangElm Is Nothing Then
            ' A new lang child gets its code attribute here; an existing one keeps the attributes
            ' it already has.
            objLangElm = rpU.InsertElm(objSegmentElm, "lang", False, Nothing, "", False)
            Call objLangElm.setAttribute("code", strCode)
        End If
        With objLangElm
            If strLabel <> "" Then Call .setAttribute("label", strLabel)
            If strDescr <> "" Then Call .setAttribute("descr", strDescr)
            If strContent <> "" Then Call .setAttribute("content", strContent)
            If strMessage <> "" Then Call .setAttribute("message", strMessage)
            If strInput <> "" Then Call .setAttribute("input", strInput)
            If strPlHld <> "" Then Call .setAttribute("place-holder", strPlHld)
            If strCnfrm <> "" Then Call .setAttribute("confirm", strCnfrm)
            If strSuccss <> "" Then Call .setAttribute("success", strSuccss)
        End With
        InsertLangSubStruct = objLangElm
    End Function
    ''' <summary>
    ''' Appends deep clones of the source's lang children that have a non-empty code and no matching
    ''' code in the target. Lang children already in the target win. Returns False only when either
    ''' element is Nothing.
    ''' </summary>
    Public Function TransferLangSubStruct(ByRef objFromSegmentElm As MSXML2.IXMLDOMElement, ByRef objToSegmentElm As MSXML2.IXMLDOMElement) As Boolean
        Dim objLangElms As MSXML2.IXMLDOMNodeList
        Dim objLangElm As MSXML2.IXMLDOMElement
        Dim strCode2Clone As String

        TransferLangSubStruct = False
        If objFromSegmentElm Is Nothing Or objToSegmentElm Is Nothing Then Exit Function
        objLangElms = objFromSegmentElm.selectNodes("lang[@code[.!='']]")
        For Each objLangElm In objLangElms
            ' Apostrophes are removed so the code can be placed inside the single-quoted XPath
            ' literal below. The lookup uses the lower-cased code, while the clone keeps the code
            ' as it is written in the source.
            strCode2Clone = Replace(Trim(LCase(objLangElm.getAttribute("code"))), "'", "")
            If objToSegmentElm.selectSingleNode("lang[@code='" & strCode2Clone & "']") Is Nothing Then
                Call objToSegmentElm.appendChild(objLangElm.cloneNode(True))
            End If
        Next
        TransferLangSubStruct = True
    End Function
#End Region

    ''' <summary>
    ''' An empty value, or one already starting with "~", is returned unchanged. With blnReCheck, a
    ''' "~" value is instead run through CompleteXPathInExpression again so errors show up. The
    ''' keywords none, input and output become "~kwnone", "~kwinput" and "~kwoutput". Any other text
    ''' is prepared as a boolean expression.
    ''' </summary>
    Public Function CreateStrAppearIf(ByVal strSegmentAttribute As String, ByRef objSegmentElm As MSXML2.IXMLDOMElement, ByRef strSegmentContext As String, Optional ByRef blnInViewDoc As Boolean = False, Optional ByRef blnReCheck As Boolean = False) As String
        '02.12.2013 - appear-infl of action
        '17.07.2013 - inserting appear-infl= of document-level
        '12.10.2012 - just recheck the attribute (strSegmentAttribute), if it's an xpath 

        Dim strTmp As String

        If strSegmentAttribute = "" Or Left(strSegmentAttribute, 1) = "~" Then
            If strSegmentAttribute <> "" And blnReCheck Then 'just recheck, if it's an xpath, for errors
                CreateStrAppearIf = CompleteXPathInExpression(strSegmentAttribute, objSegmentElm, "appear-if", "", "", "", strSegmentContext, False, "appear-infl", False, False, False, True, "", Nothing)
            Else
                CreateStrAppearIf = strSegmentAttribute
            End If
        Else
            ' strSegmentAttribute is ByVal here, so the trim does not reach the caller. On error
            ' the trimmed text is what gets returned.
            strSegmentAttribute = Trim(strSegmentAttribute)
            If strSegmentAttribute = "none" Then
                CreateStrAppearIf = "~kwnone"
            ElseIf strSegmentAttribute = "input" Then
                CreateStrAppearIf = "~kwinput"
            ElseIf strSegmentAttribute = "output" Then
                CreateStrAppearIf = "~kwoutput"
            Else
                strTmp = strSegmentAttribute
                ' In document context, "appear-infl" is passed along to PrepareExpression. In any
                ' other context an empty string is passed.
                CreateStrAppearIf = PrepareExpression(strTmp, False, True _
                    , objSegmentElm, "appear-if", "", "", "", strSegmentContext _
                    , False, IIf(strSegmentContext = "document", "appear-infl", "") _
                    , False, "boolean", False, False, False, False, False, False, "", False)
                ' A non-zero error number after PrepareExpression counts as failure, and the raw
                ' attribute is returned instead of the prepared expression.
                If mobjError.Number Then
                    CreateStrAppearIf = strSegmentAttribute
                Else


                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Works like CreateStrAppearIf without the recheck path or the input and output keywords. Only
    ''' "none" is mapped, and the check for it ignores surrounding spaces.
    ''' </summary>
    Public Function CreateStrEditIf(ByRef strSegmentAttribute As String, ByRef objSegmentElm As MSXML2.IXMLDOMElement, ByRef strSegmentContext As String, Optional ByRef blnInViewDoc As Boolean = False _
    ) As String
        '02.12.2013 - edit-infl of action
        '17.07.2013 - inserting edit-infl= of document-level
        Dim strXPathSegmentAttribute As String

        If strSegmentAttribute = "" Or Left(strSegmentAttribute, 1) = "~" Then
            CreateStrEditIf = strSegmentAttribute
        Else
            If Trim(strSegmentAttribute) = "none" Then
                CreateStrEditIf = "~kwnone"
            Else
                ' PrepareExpression gets a local copy, so the fallback returns the caller's text
                ' exactly as it was passed.
                strXPathSegmentAttribute = strSegmentAttribute
                CreateStrEditIf = PrepareExpression(strXPathSegmentAttribute, False, False _
                    , objSegmentElm, "edit-if", "", "", "", strSegmentContext _
                    , False, IIf(strSegmentContext = "document", "edit-infl", "") _
                    , False, "boolean", False, False, False, False, False, False, "", False)
                If mobjError.Number Then
                    CreateStrEditIf = strSegmentAttribute
                Else

                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Has no keywords at all: every value that is not empty and not "~" goes to PrepareExpression.
    ''' "req-infl" is passed in document context.
    ''' </summary>
    Public Function CreateStrRequiredIf(ByRef strSegmentAttribute As String, ByRef objSegmentElm As MSXML2.IXMLDOMElement, ByRef strSegmentContext As String, Optional ByRef blnInViewDoc As Boolean = False _
    ) As String
        '20.04.2014 - prepare expression for relaxng doc (isdocument(../..))
        '17.07.2013 - inserting req-infl= of document-level

        Dim strXPathSegmentAttribute As String


        If strSegmentAttribute = "" Or Left(strSegmentAttribute, 1) = "~" Then
            CreateStrRequiredIf = strSegmentAttribute
        Else
            strXPathSegmentAttribute = strSegmentAttribute
            CreateStrRequiredIf = PrepareExpression(strXPathSegmentAttribute, False, False, objSegmentElm, "required-if" _
                , "", "", "", strSegmentContext, False, IIf(strSegmentContext = "document", "req-infl", "") _
                , False, "boolean", False, False, False, False, False, False, "", False)
            If mobjError.Number Then
                CreateStrRequiredIf = strSegmentAttribute
            Else
            End If
        End If

    End Function
    ''' <summary>
    ''' Resolves the layout concept in this order: the segment's own concept, the parent area's
    ''' xwritten-concept, strSourceAttribute, the parent's concept, then "block". For example, an
    ''' empty concept under an area whose xwritten-concept is "inline" gives "inline".
    ''' </summary>
    Public Function CreateStrConcept(ByRef objSegmentElm As MSXML2.IXMLDOMElement, Optional ByRef strSourceAttribute As String = "") As String
        '20.07.2016 - if ns is set in concept, must be set in parent structure as well
        '20.12.2013 - for pre-5 version fix maximum permitted concept
        Dim strConcept As String
        Dim strConceptParent As String
        Dim strXWrittenConcept As String = ""
        Dim strLayout As String

        ' Optional ByRef strings may arrive as Nothing, so they are turned into "" before the
        ' comparisons.
        If IsNothing(strSourceAttribute) Then strSourceAttribute = ""
        strConcept = rpU.GetAttribute(objSegmentElm, "concept")
        strLayout = rpU.GetAttribute(objSegmentElm, "layout")
        ' A parent area supplies its concept and xwritten-concept attributes. Any other parent
        ' makes the method read the text of the grandparent's concept child, with no
        ' xwritten-concept fallback.
        If objSegmentElm.parentNode.nodeName = "area" Then
            strConceptParent = rpU.GetAttribute(objSegmentElm.parentNode, "concept")
            strXWrittenConcept = rpU.GetAttribute(objSegmentElm.parentNode, "xwritten-concept")
        Else
            strConceptParent = rpU.GetChildNdText(objSegmentElm.parentNode.parentNode, "concept")
        End If

        ' A concept and a layout that are both set and differ raise error 76, but the concept is
        ' still resolved and returned.
        If strConcept <> "" And strLayout <> "" _
        And strConcept <> strLayout Then
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = rpLang("CblvCmpSpecFuns", 3, 12, 1, False, "", False)
                .Number = 76
                .ProcedureName = "CreateStrConcept"
            End With
        End If
        ' Written only once, so later calls see the concept as originally written (possibly empty)
        ' rather than a derived one.
        If objSegmentElm.getAttributeNode("xwritten-concept") Is Nothing Then
            Call objSegmentElm.setAttribute("xwritten-concept", strConcept)
        End If

        If strConcept <> "" Then
            CreateStrConcept = strConcept
        ElseIf strXWrittenConcept <> "" Then
            CreateStrConcept = strXWrittenConcept
        ElseIf strSourceAttribute <> "" Then
            CreateStrConcept = strSourceAttribute
        ElseIf strConceptParent <> "" Then
            CreateStrConcept = strConceptParent
        Else
            CreateStrConcept = "block"
        End If
        ' The unhyphenated spellings are turned into the hyphenated forms before validation.
        If CreateStrConcept = "leftbreak" Then
            CreateStrConcept = "left-break"
        End If
        If CreateStrConcept = "rightbreak" Then
            CreateStrConcept = "right-break"
        End If
        ' Any value other than the four known concepts raises error 76 with the value inside the
        ' message. Because of Option Compare Text, "Block" passes and is returned as written.
        If CreateStrConcept <> "block" And CreateStrConcept <> "inline" _
        And CreateStrConcept <> "left-break" And CreateStrConcept <> "right-break" Then
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = rpLang("CblvCmpSpecFuns", 3, 10, 1, False, "", False) & _
                    CreateStrConcept & rpLang("CblvCmpSpecFuns", 3, 10, 2, False, "", False)
                .Number = 76
                .ProcedureName = "CreateStrConcept"
            End With
        End If

    End Function
    ''' <summary>
    ''' The segment's own descr wins. Otherwise the source descr is copied, except for areas, which
    ''' never inherit it. Failing both, a per-type default from the application settings is used,
    ''' and unknown types take the document default.
    ''' </summary>
    Public Function CreateStrDescr(ByRef strSegmentAttribute As String, ByRef strSegmentType As String, ByRef strSegmentLabel As String, Optional ByRef strSourceAttribute As String = "") As String
        If IsNothing(strSourceAttribute) Then strSourceAttribute = ""
        '.........................................................................
        'if no "description" attribute in the segment, but "description"
        'in the source segment: replicate the description to the segment
        '.........................................................................
        If strSegmentAttribute = "" Then
            If strSourceAttribute = "" Or strSegmentType = "area" Then
                Select Case strSegmentType
                    Case "document"
                        CreateStrDescr = rpSettings.AppSettings.InitDocumentDesc
                    Case "area"
                        CreateStrDescr = rpSettings.AppSettings.InitAreaDesc
                    Case "element"
                        CreateStrDescr = rpSettings.AppSettings.InitElemDesc
                    Case "text"
                        CreateStrDescr = rpSettings.AppSettings.InitTextDesc
                    Case "action"
                        CreateStrDescr = rpSettings.AppSettings.InitActionDesc
                    Case Else
                        CreateStrDescr = rpSettings.AppSettings.InitDocumentDesc
                End Select
            Else
                CreateStrDescr = strSourceAttribute
            End If
        Else
            CreateStrDescr = strSegmentAttribute
        End If
    End Function

    ''' <summary>
    ''' Returns the segment's own place-holder, else the source's, else an empty string; no default
    ''' from settings applies.
    ''' </summary>
    Public Function CreateStrPlaceHolder(ByRef strSegmentAttribute As String, Optional ByRef strSourceAttribute As String = "") As String
        If IsNothing(strSourceAttribute) Then strSourceAttribute = ""
        '.........................................................................
        'if no "place-holder" attribute in the segment, but "place-holder"
        'in the source segment: replicate the place-holder to the segment
        '.........................................................................
        If strSegmentAttribute = "" Then
            If strSourceAttribute = "" Then
                CreateStrPlaceHolder = ""
            Else
                CreateStrPlaceHolder = strSourceAttribute
            End If
        Else
            CreateStrPlaceHolder = strSegmentAttribute
        End If
    End Function
End Class
