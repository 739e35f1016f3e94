' Exposes the field-level settings of one XML segment element (mobjSegmElm) as typed members. Most
' members read a named value through GetPropertyValue; compound values such as input, data and
' repetition are split into single words with rpU.GetWordValue. TypeDesc builds a localized
' description of an element's field and data type from FType, DType and the DType parts, joining
' text fragments fetched with rpLang. Some members look beyond the element: ConceptOfThePrevious
' and ConceptOfTheNext read neighbouring siblings, and RepeatableMidBranch climbs the ancestors,
' building on the value Repeatable caches. Option Compare Text makes the =, <> and Select Case
' string tests here case-insensitive.
Option Compare Text

Imports MSXML2

Partial Friend Class CblvCrpXDSSegment

    ''' <summary>
    ''' Builds the description by choosing rpLang fragments (class name plus numeric indices, in the
    ''' requested language) from the first three characters of FType and the first four of DType,
    ''' then concatenating them with values taken from the DType parts.
    ''' </summary>
    Private Function TypeDesc(Optional ByVal strForLangCode As String = "") As String
        'ret by ex. "character unbounded fixed line format"
        TypeDesc = ""
        ' Only "element" segments get a description; every other segment type returns the empty
        ' string set just above.
        If SegmentType <> "element" Then Exit Function

        ' An omitted or empty language code falls back to the customer default language from the
        ' application settings.
        If strForLangCode = "" Then _
             strForLangCode = rpSettings.AppSettings.BasicCustomerDefaultLang

        With Me
            ' Only the first three characters of FType are compared, so any f-type beginning with
            ' "drd", "img" and so on takes that branch; the comparison ignores case.
            Select Case Left(.FType, 3)
                Case "drd"
                    ' In the "drd" branch, only the broad data-type family picks the fragment;
                    ' sizes and decimals from the DType parts are not used.
                    Select Case Left(.DType, 4)
                        Case "char", "varc", "text"
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 1, 1, True, strForLangCode, False)
                        Case "date"
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 2, 1, True, strForLangCode, False)
                        Case "time"
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 3, 1, True, strForLangCode, False)
                        ' "dttm" uses the same fragment index (1,3,1) as "time".
                        Case "dttm"
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 3, 1, True, strForLangCode, False)
                        Case "numb", "curr", "nkey"
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 4, 1, True, strForLangCode, False)
                        Case "bool"
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 5, 1, True, strForLangCode, False)
                        Case Else
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 6, 1, True, strForLangCode, False)
                    End Select
                    ' The family fragment picked above is wrapped between the opening fragment
                    ' 1,7,1 and the closing fragment 1,7,2.
                    TypeDesc = _
                           rpLang("CblvCrpXDSSegment", 1, 7, 1, True, strForLangCode, False) & _
                           TypeDesc & _
                           rpLang("CblvCrpXDSSegment", 1, 7, 2, True, strForLangCode, False)

                ' "chb" and "chd" share a single fragment, and no data-type detail is added for
                ' them, nor for "img" and "vid".
                Case "chb", "chd"
                    TypeDesc = rpLang("CblvCrpXDSSegment", 1, 8, 1, True, strForLangCode, False)
                Case "img"
                    TypeDesc = rpLang("CblvCrpXDSSegment", 1, 9, 1, True, strForLangCode, False)
                Case "vid"
                    TypeDesc = rpLang("CblvCrpXDSSegment", 1, 10, 1, True, strForLangCode, False)
                ' Every f-type not matched above ends up here, "txa" included; its text is built
                ' from the DType parts and then given a prefix that depends on whether FType is
                ' "txa".
                Case Else
                    'f-type="txa" drd d-type="character,x,y,z" f-type="character,x,y,z"
                    Select Case Left(.DType, 4)
                        ' Each sized case appends the size from DTypePart1 and then chooses a
                        ' singular fragment when that part is exactly "1" and a plural one
                        ' otherwise.
                        Case "char"
                            TypeDesc = _
                                    rpLang("CblvCrpXDSSegment", 1, 11, 1, True, strForLangCode, False) & _
                                    .DTypePart1 & _
                                    IIf(.DTypePart1 = "1", _
                                             rpLang("CblvCrpXDSSegment", 1, 11, 2, True, strForLangCode, False), _
                                             rpLang("CblvCrpXDSSegment", 1, 11, 3, True, strForLangCode, False)) & _
                                    rpLang("CblvCrpXDSSegment", 1, 11, 4, True, strForLangCode, False)
                        Case "varc"
                            ' The size in DTypePart1 selects the leading word: under 11 gives
                            ' 12,1, from 11 up to 19 gives 12,2, above 100 gives the literal
                            ' "text", and 20 to 100 gives 12,3; for example "15" gives 12,2. IIf
                            ' evaluates all of its arguments, so every CDbl here runs and
                            ' DTypePart1 must be numeric.
                            TypeDesc = _
                                    IIf(CDbl(.DTypePart1) < 11, rpLang("CblvCrpXDSSegment", 1, 12, 1, True, strForLangCode, False), _
                                    IIf(CDbl(.DTypePart1) < 20, rpLang("CblvCrpXDSSegment", 1, 12, 2, True, strForLangCode, False), _
                                    IIf(CDbl(.DTypePart1) > 100, "text", rpLang("CblvCrpXDSSegment", 1, 12, 3, True, strForLangCode, False)))) + _
                                    rpLang("CblvCrpXDSSegment", 1, 12, 4, True, strForLangCode, False) & _
                                      .DTypePart1 & _
                                      IIf(.DTypePart1 = "1", rpLang("CblvCrpXDSSegment", 1, 12, 5, True, strForLangCode, False), _
                                                      rpLang("CblvCrpXDSSegment", 1, 12, 6, True, strForLangCode, False))
                        Case "text"
                            TypeDesc = _
                                    rpLang("CblvCrpXDSSegment", 1, 13, 1, True, strForLangCode, False) & _
                                    .DTypePart1 & _
                                    IIf(.DTypePart1 = "1", _
                                             rpLang("CblvCrpXDSSegment", 1, 13, 2, True, strForLangCode, False), _
                                             rpLang("CblvCrpXDSSegment", 1, 13, 3, True, strForLangCode, False))
                        Case "numb"
                            ' Example: with DTypePart1 "8" and DTypePart2 "2" the result is 14,2 &
                            ' "8" & 14,4 & 14,5 & "2" & 14,6. With DTypePart2 "0" the 14,1 prefix
                            ' is added and the decimal tail is left out. DTypePart2 must be
                            ' numeric, because CDbl runs whichever way IIf chooses.
                            TypeDesc = _
                                    IIf(.DTypePart2 = "0", rpLang("CblvCrpXDSSegment", 1, 14, 1, True, strForLangCode, False), "") & _
                                    rpLang("CblvCrpXDSSegment", 1, 14, 2, True, strForLangCode, False) & _
                                    .DTypePart1 & _
                                    IIf(.DTypePart1 = "1", _
                                             rpLang("CblvCrpXDSSegment", 1, 14, 3, True, strForLangCode, False), _
                                             rpLang("CblvCrpXDSSegment", 1, 14, 4, True, strForLangCode, False)) & _
                                    IIf(CDbl(.DTypePart2) > 0, _
                                            rpLang("CblvCrpXDSSegment", 1, 14, 5, True, strForLangCode, False) & _
                                            .DTypePart2 & _
                                            rpLang("CblvCrpXDSSegment", 1, 14, 6, True, strForLangCode, False) & _
                                            IIf(.DTypePart2 = "1", _
                                                     rpLang("CblvCrpXDSSegment", 1, 14, 7, True, strForLangCode, False), _
                                                     ""), _
                                            "")
                        Case "nkey"
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 15, 1, True, strForLangCode, False)
                        Case "curr"
                            ' Same layout as "numb", except that DTypePart3 is placed after the
                            ' opening fragment 16,1 and no prefix depends on a zero DTypePart2.
                            TypeDesc = _
                                    rpLang("CblvCrpXDSSegment", 1, 16, 1, True, strForLangCode, False) & _
                                    .DTypePart3 & _
                                    rpLang("CblvCrpXDSSegment", 1, 16, 2, True, strForLangCode, False) & _
                                    .DTypePart1 & _
                                    IIf(.DTypePart1 = "1", _
                                             rpLang("CblvCrpXDSSegment", 1, 16, 3, True, strForLangCode, False), _
                                             rpLang("CblvCrpXDSSegment", 1, 16, 4, True, strForLangCode, False)) & _
                                    IIf(CDbl(.DTypePart2) > 0, _
                                            rpLang("CblvCrpXDSSegment", 1, 16, 5, True, strForLangCode, False) & _
                                            .DTypePart2 & _
                                            rpLang("CblvCrpXDSSegment", 1, 16, 6, True, strForLangCode, False) & _
                                            IIf(.DTypePart2 = "1", _
                                                     rpLang("CblvCrpXDSSegment", 1, 16, 7, True, strForLangCode, False), _
                                                     ""), _
                                            "")
                        Case "date"
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 17, 1, True, strForLangCode, False)
                        Case "time"
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 18, 1, True, strForLangCode, False)
                        ' As in the "drd" branch, "dttm" reuses the "time" fragment index
                        ' (1,18,1).
                        Case "dttm"
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 18, 1, True, strForLangCode, False)
                        Case Else
                            TypeDesc = rpLang("CblvCrpXDSSegment", 1, 19, 1, True, strForLangCode, False)
                    End Select

                    ' The prefix depends on the full f-type family: "txa" gets fragment 20,1 and
                    ' any other unmatched f-type gets 21,1; both then end with a period.
                    If Left(.FType, 3) = "txa" Then
                        TypeDesc = rpLang("CblvCrpXDSSegment", 1, 20, 1, True, strForLangCode, False) & _
                                   TypeDesc & "."
                    Else
                        TypeDesc = rpLang("CblvCrpXDSSegment", 1, 21, 1, True, strForLangCode, False) & _
                                   TypeDesc & "."
                    End If

                    ' This extra fragment is added only in this branch, and only when appear-if is
                    ' exactly "~kwnone", ignoring case.
                    If .AppearIf = "~kwnone" Then _
                    TypeDesc &= rpLang("CblvCrpXDSSegment", 1, 22, 1, True, strForLangCode, False)
            End Select

            ' Runs after the outer Select for every element branch, so a source that starts with
            ' "count" adds fragment 23,1 whatever the f-type.
            If Left(.Source, 5) = "count" Then _
            TypeDesc &= rpLang("CblvCrpXDSSegment", 1, 23, 1, True, strForLangCode, False)
        End With
    End Function

    ''' <summary>
    ''' A "text" node always reports "readonly", whatever its access property says.
    ''' </summary>
    Public ReadOnly Property Access() As String
        Get
            If mobjSegmElm.nodeName = "text" Then
                Return "readonly"
            Else
                Return GetPropertyValue("access")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Relative XPath, so only direct child "action" elements that carry a name attribute are
    ''' returned.
    ''' </summary>
    Public ReadOnly Property ActionNdList() As IXMLDOMNodeList
        Get
            Return mobjSegmElm.selectNodes("action[@name]")
        End Get
    End Property

    ''' <summary>
    ''' Reads the access property directly, so unlike Access it does not apply the readonly override
    ''' for "text" nodes; an empty access value gives "".
    ''' </summary>
    Public ReadOnly Property AccessChar() As String
        Get
            Return Left(GetPropertyValue("access"), 1)
        End Get
    End Property

    ''' <summary>
    ''' The getter reads through GetPropertyValue and the setter writes through the class's
    ''' SetAttribute, whereas QuickOffer writes straight to mobjSegmElm.
    ''' </summary>
    Public Property Concept() As String
        Get
            Return GetPropertyValue("concept")
        End Get
        Set(ByVal Value As String)
            SetAttribute("concept", Value)
        End Set
    End Property

    Public ReadOnly Property ConceptOfThePrevious() As String
        Get
            ' Picks the nearest preceding sibling that is an area, element or text node and skips
            ' any other sibling names.
            Dim objElm As IXMLDOMElement = CType(mobjSegmElm.selectSingleNode("preceding-sibling::*[name()='area' or name()='element' or name()='text'][1]"), IXMLDOMElement)
            ' When no such sibling exists, or the nearest one is an area, the result is "block".
            ' Otherwise it is the sibling's own concept attribute, read with rpU.GetAttribute
            ' rather than GetPropertyValue.
            If objElm Is Nothing Then
                Return "block"
            ElseIf objElm.nodeName = "area" Then
                Return "block"
            Else
                Return rpU.GetAttribute(objElm, "concept")
            End If
        End Get
    End Property

    Public ReadOnly Property ConceptOfTheNext() As String
        Get
            ' Mirror of ConceptOfThePrevious, looking at the nearest following area, element or
            ' text sibling; it also returns "block" when none exists or that sibling is an area.
            Dim objElm As IXMLDOMElement = CType(mobjSegmElm.selectSingleNode("following-sibling::*[name()='area' or name()='element' or name()='text'][1]"), IXMLDOMElement)
            If objElm Is Nothing Then
                Return "block"
            ElseIf objElm.nodeName = "area" Then
                Return "block"
            Else
                Return rpU.GetAttribute(objElm, "concept")
            End If
        End Get
    End Property

    Public ReadOnly Property PlaceHolder() As String
        Get
            Return GetPropertyValue("place-holder")
        End Get
    End Property

    Public ReadOnly Property Descr() As String
        Get
            Return GetPropertyValue("descr")
        End Get
    End Property

    Public ReadOnly Property DADId() As String
        Get
            Return GetPropertyValue("dad-id")
        End Get
    End Property

    Public ReadOnly Property DADFieldId() As String
        Get
            ' Keeps the last eight characters of dad-path; a shorter path is returned whole.
            Return Right(GetPropertyValue("dad-path"), 8)
        End Get
    End Property

    Public ReadOnly Property ExportIf() As String
        Get
            Return GetPropertyValue("export-if")
        End Get
    End Property

    Public ReadOnly Property DType() As String
        Get
            Return GetPropertyValue("d-type")
        End Get
    End Property

    ''' <summary>
    ''' Each DTypePartN getter calls CheckDTypeParts before indexing mstrDTypeParts; the same
    ''' pattern holds for FTypePartN with CheckFTypeParts and mstrFTypeParts.
    ''' </summary>
    Public ReadOnly Property DTypePart0() As String
        Get
            CheckDTypeParts()
            Return mstrDTypeParts(0)
        End Get
    End Property

    Public ReadOnly Property DTypePart1() As String
        Get
            CheckDTypeParts()
            Return mstrDTypeParts(1)
        End Get
    End Property

    Public ReadOnly Property DTypePart2() As String
        Get
            CheckDTypeParts()
            Return mstrDTypeParts(2)
        End Get
    End Property

    Public ReadOnly Property DTypePart3() As String
        Get
            CheckDTypeParts()
            Return mstrDTypeParts(3)
        End Get
    End Property

    Public ReadOnly Property FType() As String
        Get
            Return GetPropertyValue("f-type")
        End Get
    End Property

    Public ReadOnly Property FTypePart0() As String
        Get
            CheckFTypeParts()
            Return mstrFTypeParts(0)
        End Get
    End Property

    Public ReadOnly Property FTypePart1() As String
        Get
            CheckFTypeParts()
            Return mstrFTypeParts(1)
        End Get
    End Property

    Public ReadOnly Property FTypePart2() As String
        Get
            CheckFTypeParts()
            Return mstrFTypeParts(2)
        End Get
    End Property

    Public ReadOnly Property FTypePart3() As String
        Get
            CheckFTypeParts()
            Return mstrFTypeParts(3)
        End Get
    End Property

    Public ReadOnly Property UseThSeparators() As Boolean
        Get
            On Error GoTo L0
            ' Example: an f-type of "num,x,true" has "true" as its third comma field, which gives
            ' True. With fewer than three fields the index raises an error, the handler jumps to
            ' L0, and the default False is returned.
            If Left(Split(FType, ",", -1, CompareMethod.Text)(2), 4) = "true" Then
                UseThSeparators = True
            End If
L0:
            On Error GoTo 0
        End Get
    End Property

    Public ReadOnly Property Meta() As Boolean
        Get
            Dim blnRet As Boolean
            ' The meta attribute is read directly from the node, not through GetPropertyValue; any
            ' exception during the read or the comparison gives False.
            Try
                blnRet = (mobjSegmElm.getAttribute("meta") = "true")
            Catch ex As Exception
                blnRet = False
            End Try
            Return blnRet
        End Get
    End Property

    Public ReadOnly Property Icon() As String
        Get
            Return rXdU.IconName(GetPropertyValue("icon"))
        End Get
    End Property

    ''' <summary>
    ''' Checks only for the "colorable:" prefix on the raw icon value; Icon and IconNameColorable
    ''' return names worked out by rXdU.
    ''' </summary>
    Public ReadOnly Property IconColorable() As Boolean
        Get
            Dim blnRet As Boolean = False
            If rpU.StartsWith(GetPropertyValue("icon"), "colorable:") Then blnRet = True
            Return blnRet
        End Get
    End Property

    Public ReadOnly Property IconNameColorable() As String
        Get
            Return rXdU.IconNameColorable(GetPropertyValue("icon"))
        End Get
    End Property

    Public ReadOnly Property Initial() As String
        Get
            Dim strRet As String
            strRet = GetPropertyValue("initial")
            ' The literal "null", in any letter case because of Option Compare Text, counts as no
            ' initial value.
            If strRet = "null" Then strRet = ""
            Return strRet
        End Get
    End Property

    Public ReadOnly Property CountLevel() As Short
        Get
            ' The integer from rpU.ConvertToInt is returned as a Short.
            Return rpU.ConvertToInt(GetPropertyValue("count-level"))
        End Get
    End Property

    Public ReadOnly Property LinkedOffer() As String
        Get
            Return GetPropertyValue("linked-offer")
        End Get
    End Property

    Public ReadOnly Property CheckInfl() As Boolean
        Get
            Dim blnRet As Boolean
            If Left(GetPropertyValue("check-infl"), 4) = "true" Then blnRet = True
            Return blnRet
        End Get
    End Property

    Public ReadOnly Property LexiconDefined() As Boolean
        Get
            ' True whenever xwritten-lex holds any non-empty text; its content is not checked.
            ' LinkedOfferDefined below applies the same test to linked-offer.
            Return CBool(IIf(GetPropertyValue("xwritten-lex") = "", False, True))
        End Get
    End Property

    Public ReadOnly Property LinkedOfferDefined() As Boolean
        Get
            Return CBool(IIf(GetPropertyValue("linked-offer") = "", False, True))
        End Get
    End Property

    Public Property QuickOffer() As String
        Get
            Return GetPropertyValue("quick-offer")
        End Get
        Set(ByVal Value As String)
            ' Writes straight to the XML element, unlike the Concept setter.
            mobjSegmElm.setAttribute("quick-offer", Value)
        End Set
    End Property

    Public ReadOnly Property Mask() As String
        Get
            ' Mask, InputType, InputLayout and Nature are single named words taken from the one
            ' compound "input" property.
            Return rpU.GetWordValue(GetPropertyValue("input"), "mask", False)
        End Get
    End Property

    Public ReadOnly Property InputType() As String
        Get
            Return rpU.GetWordValue(GetPropertyValue("input"), "type", False)
        End Get
    End Property

    Public ReadOnly Property InputLayout() As String
        Get
            Return rpU.GetWordValue(GetPropertyValue("input"), "layout", False)
        End Get
    End Property

    Public ReadOnly Property Pattern() As String
        Get
            ' Pattern, the min/max bounds, MinLength and DataType are named words inside the
            ' compound "data" property and are returned as strings without any parsing.
            Return rpU.GetWordValue(GetPropertyValue("data"), "pattern", False)
        End Get
    End Property

    Public ReadOnly Property MaxInclusive() As String
        Get
            Return rpU.GetWordValue(GetPropertyValue("data"), "max-inclusive", False)
        End Get
    End Property

    Public ReadOnly Property MaxExclusive() As String
        Get
            Return rpU.GetWordValue(GetPropertyValue("data"), "max-exclusive", False)
        End Get
    End Property

    Public ReadOnly Property MinInclusive() As String
        Get
            Return rpU.GetWordValue(GetPropertyValue("data"), "min-inclusive", False)
        End Get
    End Property

    Public ReadOnly Property MinLength() As String
        Get
            Return rpU.GetWordValue(GetPropertyValue("data"), "min-length", False)
        End Get
    End Property

    Public ReadOnly Property MinExclusive() As String
        Get
            Return rpU.GetWordValue(GetPropertyValue("data"), "min-exclusive", False)
        End Get
    End Property

    Public ReadOnly Property DataType() As String
        Get
            Return rpU.GetWordValue(GetPropertyValue("data"), "type", False)
        End Get
    End Property

    Public ReadOnly Property Nature() As String
        Get
            Return rpU.GetWordValue(GetPropertyValue("input"), "nature", False)
        End Get
    End Property

    Public ReadOnly Property MappTo() As String
        Get
            ' Reads the dad-info attribute directly from the element instead of going through
            ' GetPropertyValue.
            Return rpU.GetWordValue(rpU.GetAttribute(mobjSegmElm, "dad-info"), "mapp-to", False)
        End Get
    End Property

    Public ReadOnly Property Repetition() As String
        Get
            Return GetPropertyValue("repetition")
        End Get
    End Property

    Public ReadOnly Property BigRichTextElement() As Boolean
        Get
            ' True only when the repetition value's "joinable" word converts to true and the input
            ' nature is "richtext". The VB And operator does not short-circuit, so both sides are
            ' always evaluated.
            Return rpU.ConvStrToBln(rpU.GetWordValue(Repetition, "joinable", False)) And Nature = "richtext"
        End Get
    End Property

    Public ReadOnly Property Repeat() As String
        Get
            Return GetPropertyValue("repeat")
        End Get
    End Property

    Public ReadOnly Property RepeatBehaviour() As String
        Get
            Return GetPropertyValue("repeat-behaviour")
        End Get
    End Property

    ''' <summary>
    ''' Not repeatable gives "none". A repeatable table-face area uses the trimmed index-column word
    ''' of repeat-behaviour, or "position" when that word is blank. Any other repeatable segment
    ''' gives "position".
    ''' </summary>
    Public ReadOnly Property IndexColumn() As String
        Get
            Dim strRet As String
            If Repeatable Then
                If IsItTableFaceArea Then
                    strRet = Trim(rpU.GetWordValue(RepeatBehaviour, "index-column", False))
                    If strRet = "" Then strRet = "position"
                Else
                    strRet = "position"
                End If
            Else
                strRet = "none"
            End If
            Return strRet
        End Get
    End Property

    Public ReadOnly Property XSLTName() As String
        Get
            Return GetPropertyValue("xslt")
        End Get
    End Property

    Public ReadOnly Property Repeatable() As Boolean
        Get
            Dim blnRet As Boolean
            ' Until mblnWasSet is true the result is False and nothing is cached.
            If mblnWasSet Then
                ' mintRepeatable is a three-state cache: 0 means not yet computed, 1 means
                ' repeatable and -1 means not. rXdU.IsSegmentRepeatable runs at most once, and
                ' nothing in this file resets the value.
                If mintRepeatable = 0 Then
                    If rXdU.IsSegmentRepeatable(mobjSegmElm) Then
                        mintRepeatable = 1
                    Else
                        mintRepeatable = -1
                    End If
                End If
                If mintRepeatable = 1 Then blnRet = True
            End If
            Return blnRet
        End Get
    End Property

    ''' <summary>
    ''' Reports whether the segment, or any ancestor up to and including the main area, is
    ''' repeatable. A main area is an "area" element whose parent is not an "area"; blnSkipMainArea
    ''' leaves out that main area's own repeatability.
    ''' </summary>
    Private Function RepeatableMidBranch(Optional ByVal blnSkipMainArea As Boolean = False, Optional ByRef objSegElm As IXMLDOMElement = Nothing) As Boolean
        Dim blnRet As Boolean
        ' Segments that have not been set report False.
        If Not mblnWasSet Then Return blnRet

        blnRet = False
        ' First call only: objSegElm starts at this segment. Because the parameter is ByRef, a
        ' variable the caller passed as Nothing is left pointing at mobjSegmElm.
        If objSegElm Is Nothing Then
            objSegElm = mobjSegmElm
            blnRet = Repeatable
            If blnRet Then
                ' A repeatable segment whose parent is not an "area" sits directly under the main
                ' area's level, so with blnSkipMainArea it counts as not repeatable.
                If objSegElm.parentNode.nodeName <> "area" And blnSkipMainArea Then blnRet = False
                Return blnRet
            End If
        End If

        ' Example: an element in area A, which sits inside main area M. The element is not main,
        ' so its own test runs; A has an "area" parent, so it is not main either and is tested; M
        ' is main, and with blnSkipMainArea the climb stops there with False.
        Dim blnMainArea As Boolean = objSegElm.nodeName = "area" And objSegElm.parentNode.nodeName <> "area"
        If blnMainArea And blnSkipMainArea Then Return blnRet

        ' The first repeatable node found on the way up ends the climb with True.
        blnRet = rXdU.IsSegmentRepeatable(objSegElm)
        If blnRet Then Return blnRet
        If blnMainArea Then Return blnRet

        ' Recurses on the parent element; the climb ends at the first main area.
        blnRet = RepeatableMidBranch(blnSkipMainArea, CType(objSegElm.parentNode, IXMLDOMElement))
        Return blnRet
    End Function

    Public ReadOnly Property Required() As String
        Get
            Return GetPropertyValue("required")
        End Get
    End Property

    Public ReadOnly Property RequiredBipolar() As String
        Get
            Dim strRet As String
            ' Collapses required to two values: "mark" becomes "true", "true" in any letter case
            ' is returned as written, and anything else, including an empty value, becomes
            ' "false".
            strRet = GetPropertyValue("required")
            If strRet = "mark" Then
                strRet = "true"
            ElseIf strRet <> "true" Then
                strRet = "false"
            End If
            Return strRet
        End Get
    End Property
End Class
