' Builds the CXD structure fragment for one segment. It reads the segment's source XML element
' (mobjSegmElm) and the class properties, inserts a cxd element named after SegmentType under the
' given parent, and fills it with child nodes in a fixed order: access rules, actions, controls,
' repetition, data source, form modification and style. For "element" segments it also adds a data
' type reference and an input control. Option Compare Text makes every =, <>, Select Case and Left
' comparison here case-insensitive, so keywords such as "~kwinput" match in any case. The type
' step reads and extends the types section of the ancestor document, so later segments reuse types
' that earlier segments created.
Option Compare Text
Imports VB = Microsoft.VisualBasic

Partial Friend Class CblvCrpXDSSegment

    ''' <summary>
    ''' Creates the segment node under objTempCxdStrucParElem and returns it so the caller can keep
    ''' building beneath it. The parameter is passed ByRef but is never reassigned here. Besides the
    ''' new subtree, the method can append a cxd:type, and a cxd:types container if none exists,
    ''' under the ancestor document element.
    ''' </summary>
    Private Function ReflectInCxdStructTemp(ByRef objTempCxdStrucParElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        Dim objTempCxdStrucSegmT As MSXML2.IXMLDOMElement = Nothing
        Dim objNewStyle As MSXML2.IXMLDOMElement
        Dim objNewOption As MSXML2.IXMLDOMElement
        Dim objNewAction As MSXML2.IXMLDOMElement
        Dim objNewParam As MSXML2.IXMLDOMElement
        Dim objNewControl As MSXML2.IXMLDOMElement
        Dim objNewType As MSXML2.IXMLDOMElement
        Dim objNewComp As MSXML2.IXMLDOMElement
        Dim colActDefNds As MSXML2.IXMLDOMNodeList
        Dim colSitDefNds As MSXML2.IXMLDOMNodeList
        Dim colOptionDefNds As MSXML2.IXMLDOMNodeList
        Dim colCountLevelNds As MSXML2.IXMLDOMNodeList
        Dim objCountLevelNd As MSXML2.IXMLDOMElement
        ' Accumulates the repetition influence references joined by ";". Starting empty lets the
        ' IIf at the join skip the separator before the first entry.
        Dim strClbInflValue As String = ""
        Dim strDataTypeRefName As String
        Dim objOwnDefNd As MSXML2.IXMLDOMElement
        Dim strClbInfYdSources As String = ""
        Dim intIdx As Short
        Dim intSub As Short
        Dim strDadId As String 'data-area discriminator
        Dim strSegmDadId As String
        Dim strXdsRef As String
        Dim strAppear As String
        Dim strGetType As String
        Dim strCheckSegms() As String
        Dim objAppearIfNd As MSXML2.IXMLDOMElement
        Dim objAccessNd As MSXML2.IXMLDOMElement
        Dim objActNd As MSXML2.IXMLDOMElement
        Dim objSourceNd As MSXML2.IXMLDOMElement
        ' While patterned types are searched, counts the existing candidates; it is set to -1 once
        ' an exact pattern match is found.
        Dim lngInitial As Long
        Dim objOptionNd As MSXML2.IXMLDOMElement
        Dim objCalculateNd As MSXML2.IXMLDOMElement
        Dim objTypeDefsNd As MSXML2.IXMLDOMElement
        Dim colTypeNds As MSXML2.IXMLDOMNodeList
        Dim objTypeNd As MSXML2.IXMLDOMElement
        ' Holds the longest static option caption length, which is used to size a dropdown when no
        ' explicit input length is given.
        Dim lng As Long
        Dim objModificationWithParamDefNds As MSXML2.IXMLDOMNodeList
        Dim objModificationWithParamDefNd As MSXML2.IXMLDOMElement
        Dim objModificationWithParamNd As MSXML2.IXMLDOMElement
        Dim objModificationNd As MSXML2.IXMLDOMElement
        Dim objWithParamNd As MSXML2.IXMLDOMElement
        Dim objActParNd As MSXML2.IXMLDOMElement
        Dim objSitParNd As MSXML2.IXMLDOMElement
        ' Starts as Nothing so the element branch can tell whether a cxd:style node was created
        ' for this segment.
        Dim objStyleNd As MSXML2.IXMLDOMElement = Nothing

        'Append new cxd segment to the clipboard:
        '----------------------------------------
        'ref. to :objectTemp\...\*\cxd-structur:
        objTempCxdStrucSegmT = rpU.InsertElm(objTempCxdStrucParElem, "cxd:" & SegmentType)
        ' Everything inside this With block addresses the new segment node, so bare .setAttribute
        ' and .selectNodes calls act on it.
        With objTempCxdStrucSegmT
            .setAttribute("name", Name)
            ' Text segments get only the name, concept, initial and access data. Identity, short
            ' name, data-area id, label-by and tab are written for all other segment kinds.
            If Not (mobjSegmElm.nodeName = "text") Then
                .setAttribute("xds-id", Id)
                .setAttribute("short", Short_Renamed)
                strDadId = rXdU.GetDADId(mobjSegmElm.parentNode)
                strSegmDadId = rXdU.GetDADId(mobjSegmElm)
                ' The data-area id is written only when it differs from the parent's and is not
                ' empty, so segments that inherit their parent's area carry no dad-id.
                If strSegmDadId <> strDadId And strSegmDadId <> "" Then .setAttribute("dad-id", strSegmDadId)
                If Not (LabelBy = "") Then .setAttribute("label-by", LabelBy)
                ' The tab attribute is kept only for "area" segments; for other kinds any FormTab
                ' value is ignored.
                If Not (FormTab = "") And mobjSegmElm.nodeName = "area" Then .setAttribute("tab", FormTab)
            End If
            ' "block" is the implied concept, so it is omitted and any other concept is written.
            If Not Concept = "block" Then .setAttribute("concept", Concept)
            SetNonEmptyAtt(objTempCxdStrucSegmT, "initial", Initial)
            ' An access node is needed only when something departs from the defaults: non-editable
            ' access, an influence list, an edit-if condition, or an appear-if other than the
            ' input keyword, which means always visible.
            If Access <> "editable" Or InfluenceCxd <> "" Or (AppearIf <> "" And AppearIf <> "~kwinput") Or EditIf <> "" Then
                objAccessNd = rpU.InsertElm(objTempCxdStrucSegmT, "cxd:access") 'Insert ref. to 'access' node in CXD structure:
                ' Only the first character of the access mode is stored; for example "editable"
                ' becomes "e".
                objAccessNd.setAttribute("mode", VB.Left(Access, 1))
                If Not (mobjSegmElm.nodeName = "text") Then
                    SetNonEmptyAtt(objAccessNd, "influence", InfluenceCxd) 'Create influence attribute:
                End If
                If EditIf <> "" Then  'Insert condition (value) of edit-if attr. 
                    objAppearIfNd = rpU.InsertElm(objAccessNd, "cxd:edit-if")
                    Select Case EditIf ' (ConvertToCxdCommonExpression)
                        Case "~kwnone", "~vf"
                            'Construction of the condition value (edit-if attr. in CXD)
                            'where expression is always false ("constraint fr030111_23" from basic-contractor)
                            objAppearIfNd.setAttribute("content", "false")
                        Case Else
                            ' Any other edit-if text is treated as an expression and translated
                            ' into child nodes, with the segment's reference in the document
                            ' supplied as context.
                            rpU.TranslateExpressToCxdNodes(EditIf, objAppearIfNd, , , , rXdU.GetSegmentReferenceInDocument(mobjSegmElm))
                    End Select
                End If
                If AppearIf <> "" Then
                    ' The appear-if node is created before the Select. For the "~kwinput" case it
                    ' stays empty, because the outer test can still be true through Access,
                    ' influence or edit-if.
                    objAppearIfNd = rpU.InsertElm(objAccessNd, "cxd:appear-if")
                    Select Case AppearIf '(ConvertToCxdCommonExpression)
                        Case "~kwinput", ""
                            'Don't make any note (constraint fr030111_21)
                        Case "~kwoutput", "~kwnone", "~vf"
                            'Never appear:
                            'Construction of the condition value (appear-if attr. in CXD)
                            'where expression is always false ("constraint fr030111_23" from basic-contractor)
                            objAppearIfNd.setAttribute("content", "false")
                        Case Else
                            rpU.TranslateExpressToCxdNodes(AppearIf, objAppearIfNd, , , , rXdU.GetSegmentReferenceInDocument(mobjSegmElm))
                    End Select
                End If
            End If

            'Part of CXD structure that describes the auxiliary events under the element.
            colActDefNds = ActionNdList 'Event list from SVC
            If colActDefNds.length > 0 Then
                objActNd = rpU.InsertElm(objTempCxdStrucSegmT, "cxd:actions") 'create a common container for the triggers
                For intIdx = 0 To colActDefNds.length - 1
                    objNewAction = rpU.InsertElm(objActNd, "cxd:action")
                    objNewAction.setAttribute("name", rpU.GetAttribute(colActDefNds(intIdx), "name"))
                    objNewAction.setAttribute("trigger", rpU.GetAttribute(colActDefNds(intIdx), "trigger"))
                    ' An empty or missing trigger is written first and then replaced, so every
                    ' action ends with a trigger, and "button" is the fallback.
                    If objNewAction.getAttribute("trigger") = "" Then
                        objNewAction.setAttribute("trigger", "button") 'Copying 'button' as a default value
                    End If

                    If Not (rpU.GetAttribute(colActDefNds(intIdx), "icon") = "") Then
                        objNewAction.setAttribute("icon", rpU.GetAttribute(colActDefNds(intIdx), "icon"))
                    End If
                    ' The XPath keeps only param children whose name attribute is present and not
                    ' empty; unnamed params are dropped.
                    colCountLevelNds = colActDefNds(intIdx).selectNodes("param[@name[.!='']]")
                    For Each objActParNd In colCountLevelNds
                        objNewParam = rpU.InsertElm(objNewAction, "cxd:param")
                        objNewParam.setAttribute("name", objActParNd.getAttribute("name"))
                        objNewParam.setAttribute("value", rpU.GetAttribute(objActParNd, "value"))
                        ' Type spellings are normalised. An empty type writes nothing, the short
                        ' and long number or boolean forms map to "number" or "boolean", and every
                        ' other non-empty value, including typos, becomes "string".
                        Select Case Trim(rpU.GetAttribute(objActParNd, "type")) 'Create "type" attr. for "param" CXD node
                            Case "" 'Set no "type" attributes (write nothing) -"string" is a default value!
                            Case "number", "numb", "n"
                                objNewParam.setAttribute("type", "number")
                            Case "boolean", "bool", "b"
                                objNewParam.setAttribute("type", "boolean")
                            Case Else '"string","str","s","constraint fr070125_1"
                                objNewParam.setAttribute("type", "string")
                        End Select
                        'Set "key" attibute if "key" parameter exists in "action" DEF node:
                        If Trim(rpU.GetAttribute(objActParNd, "key")) <> "" Then
                            objNewParam.setAttribute("key", Trim(rpU.GetAttribute(objActParNd, "key")))
                        End If
                    Next
                    ' The action's own appear-if follows the same mapping as the segment's: empty
                    ' or "~kwinput" adds nothing, the never-visible keywords give content "false",
                    ' and any other text is translated as an expression.
                    strAppear = Trim(rpU.GetAttribute(colActDefNds(intIdx), "appear-if"))
                    If strAppear <> "" And strAppear <> "~kwinput" Then
                        objAppearIfNd = rpU.InsertElm(objNewAction, "cxd:appear-if")
                        Select Case strAppear 'ConvertToCxdCommonExpression
                            Case "~kwoutput", "~kwnone", "~vf"
                                'Construction of the condition value (appear-if attr. in CXD)
                                'where expression is always false ("constraint fr030111_23" from basic-contractor)
                                objAppearIfNd.setAttribute("content", "false")
                            Case Else
                                rpU.TranslateExpressToCxdNodes(strAppear, objAppearIfNd, , , , rXdU.GetSegmentReferenceInDocument(mobjSegmElm))
                        End Select
                    End If
                Next
            End If


            'Part that describes the controls in CXD structure:
            colSitDefNds = mobjSegmElm.selectNodes("control[@name!='']") 'LINKS "setting_control_init_value.htm" fr070125_2
            If colSitDefNds.length > 0 Then
                For intIdx = 0 To colSitDefNds.length - 1
                    objNewControl = rpU.InsertElm(objTempCxdStrucSegmT, "cxd:control")
                    objNewControl.setAttribute("name", rpU.GetAttribute(colSitDefNds(intIdx), "name"))
                    colCountLevelNds = colSitDefNds(intIdx).selectNodes("param[@name[.!='']]")
                    For Each objSitParNd In colCountLevelNds
                        InsCxdControlValue(objNewControl, objSitParNd)
                    Next
                    ' Each control's appear-if uses the same keyword mapping as actions and
                    ' options.
                    strAppear = Trim(rpU.GetAttribute(colSitDefNds(intIdx), "appear-if"))
                    If strAppear <> "" And strAppear <> "~kwinput" Then
                        objAppearIfNd = rpU.InsertElm(objNewControl, "cxd:appear-if")
                        Select Case strAppear 'ConvertToCxdCommonExpression
                            Case "~kwoutput", "~kwnone", "~vf"
                                'Construction of the condition value (appear-if attr. in CXD)
                                'where expression is always false ("constraint fr030111_23" from basic-contractor)
                                objAppearIfNd.setAttribute("content", "false")
                            Case Else
                                rpU.TranslateExpressToCxdNodes(strAppear, objAppearIfNd, , , , rXdU.GetSegmentReferenceInDocument(mobjSegmElm))
                        End Select
                    End If
                Next
            End If


            'Part of CXD structure that describes the repetition of the element.
            '----------------------------------------------------------------
            If Repeatable Then
                objNewStyle = rpU.InsertElm(objTempCxdStrucSegmT, "cxd:repetition")
                ' Appending "(" guarantees that the delimiter exists, so a Repeat value without
                ' brackets passes through whole as the rule, while "rule(3)" yields "rule".
                objNewStyle.setAttribute("rule", rpU.SubstrBefore(Repeat & "(", "("))
                ' The bracketed number in Repeat becomes the visible count after conversion to a
                ' Long; for "rule(3)" this writes "3".
                objNewStyle.setAttribute("visible", CStr(rpU.ConvStrToLng(rpU.PickUpFromBackets(Repeat, False))))

                ' Collects this segment and every descendant that carries a count-infl list,
                ' because counts inside a repeated block can depend on segments elsewhere.
                colCountLevelNds = mobjSegmElm.selectNodes("descendant-or-self::*[@count-infl]")

                ' The variable now holds the segment's document reference instead of its data-area
                ' id. The prefix test below needs it.
                strSegmDadId = rXdU.GetSegmentReferenceInDocument(mobjSegmElm) 'fr030111_18 [ var.: influence relative]
                For Each objCountLevelNd In colCountLevelNds
                    ' Each count-infl entry is split on ";" and only the part before ":" is kept
                    ' as the referenced segment.
                    strCheckSegms = Split(objCountLevelNd.getAttribute("count-infl"), ";")
                    For intIdx = 0 To UBound(strCheckSegms)
                        strCheckSegms(intIdx) = rpU.SubstrBefore(strCheckSegms(intIdx), ":")
                        ' References that begin with this segment's own reference lie inside the
                        ' repeated block and are skipped. Only outside references are rewritten
                        ' relative to the parent and collected.
                        If VB.Left(strCheckSegms(intIdx), Len(strSegmDadId)) <> strSegmDadId Then
                            strCheckSegms(intIdx) = rXdU.GetRelRefBetween(mobjSegmElm.parentNode, Nothing, , strCheckSegms(intIdx))
                            ' A reference is appended only if the accumulated text does not
                            ' already contain it (case-insensitive), so repeated targets appear
                            ' once in the influence list.
                            If InStr(1, strClbInflValue, strCheckSegms(intIdx), VB.CompareMethod.Text) = 0 Then 'constraint fr030111_19
                                strClbInflValue = strClbInflValue & IIf(strClbInflValue = "", "", ";") & strCheckSegms(intIdx)
                            End If
                        End If
                    Next
                Next
                SetNonEmptyAtt(objNewStyle, "influence", strClbInflValue)

                'Filter can only be calculated at server runtime
                strAppear = Trim(rpU.GetWordValue(rpU.GetAttribute(mobjSegmElm, "repeat-behaviour"), "filter"))
                If strAppear <> "" Then
                    objAppearIfNd = rpU.InsertElm(objNewStyle, "cxd:filter")
                    rpU.TranslateExpressToCxdNodes(strAppear, objAppearIfNd, , , , rXdU.GetSegmentReferenceInDocument(mobjSegmElm))
                End If
                ' The remaining repetition settings are single words taken from RepeatBehaviour.
                ' Several are renamed on the way, for example init-count becomes init-amount and
                ' max-count becomes max-occurs.
                SetNonEmptyAtt(objNewStyle, "table-caption", rpU.GetWordValue(RepeatBehaviour, "table-face-caption"))
                SetNonEmptyAtt(objNewStyle, "noneinsertable", rpU.GetWordValue(RepeatBehaviour, "noneinsertable"))
                SetNonEmptyAtt(objNewStyle, "irremovable", rpU.GetWordValue(RepeatBehaviour, "irremovable"))
                SetNonEmptyAtt(objNewStyle, "init-amount", rpU.GetWordValue(RepeatBehaviour, "init-count"))
                SetNonEmptyAtt(objNewStyle, "table-face", rpU.GetWordValue(RepeatBehaviour, "table-face"))
                SetNonEmptyAtt(objNewStyle, "slim-face", rpU.GetWordValue(RepeatBehaviour, "slim-face"))
                SetNonEmptyAtt(objNewStyle, "max-occurs", rpU.GetWordValue(RepeatBehaviour, "max-count"))
                SetNonEmptyAtt(objNewStyle, "min-occurs", rpU.GetWordValue(RepeatBehaviour, "min-count"))
                SetNonEmptyAtt(objNewStyle, "joinable", rpU.GetWordValue(RepeatBehaviour, "joinable"))
                SetNonEmptyAtt(objNewStyle, "unique-elements", UniqueElements)
                SetNonEmptyAtt(objNewStyle, "area-label-by", AreaLabelBy)
            End If

            '"cxd:source" attributes generate here
            strClbInfYdSources = rpU.GetAttribute(mobjSegmElm, "count-infl")
            ' A source node is needed when the value is not purely own data ("own::"), or when a
            ' non-text segment has a count-infl list to attach as a calculation influence.
            If Source <> "own::" Or (strClbInfYdSources <> "" And Not (mobjSegmElm.nodeName = "text")) Then
                objSourceNd = rpU.InsertElm(objTempCxdStrucSegmT, "cxd:source") 'Insert a section of the clipboard for/with cxd:source children
                ' Reset so the influence step below knows whether the "count" branch already
                ' created a cxd:calculate to reuse; it also keeps one left over from an earlier
                ' use of the variable from being reused.
                objCalculateNd = Nothing
                ' The mechanism is the text of Source before its first ":". Prefixes other than
                ' foreign, initial and count leave the source node without a mechanism attribute.
                Select Case rpU.SubstrBefore(Source, ":")
                    Case "foreign", "initial"
                        objSourceNd.setAttribute("mechanism", rpU.SubstrBefore(Source, ":"))
                        ' Document name and path come from the xsource-way attribute. The part
                        ' after "/content/" is converted to a reference and made absolute by the
                        ' leading "/".
                        objSourceNd.setAttribute("document", rXdU.GetDocumentNameFromXDSPath(rpU.GetAttribute(mobjSegmElm, "xsource-way")))
                        objSourceNd.setAttribute("xpath-ref", "/" & rXdU.ConvertXDSPathToReference(rpU.SubstrAfter(rpU.GetAttribute(mobjSegmElm, "xsource-way"), "/content/")))
                        SetNonEmptyAtt(objSourceNd, "select-on-change", rpU.GetAttribute(mobjSegmElm, "xsel-on-chng"))
                        SetNonEmptyAtt(objSourceNd, "save-draft-on-open", rpU.GetWordValue(SourceBehaviour, "save-draft-on-open"))
                        SetNonEmptyAtt(objSourceNd, "save-on-open", rpU.GetWordValue(SourceBehaviour, "save-on-open"))
                        SetNonEmptyAtt(objSourceNd, "number", SelectNumStr, True)
                        SetNonEmptyAtt(objSourceNd, "sub-number", SpecificNumStr, True)
                        SetNonEmptyAtt(objSourceNd, "edit-tools", BrimeriaSrcButtons)
                    Case "count"
                        objSourceNd.setAttribute("mechanism", "count")
                        objCalculateNd = rpU.InsertElm(objSourceNd, "cxd:calculate")
                        SetNonEmptyAtt(objCalculateNd, "at", rpU.GetWordValue(SourceBehaviour, "count-at"))
                        ' For counting sources the calculation expression is the part of Source
                        ' after "::", and the count level is written as text.
                        objCalculateNd.setAttribute("level", CStr(CountLevel))
                        'Part to describe calculation rule of distance counting:
                        rpU.TranslateExpressToCxdNodes(rpU.SubstrAfter(Source, "::"), objCalculateNd, , , , rXdU.GetSegmentReferenceInDocument(mobjSegmElm))
                        SetNonEmptyAtt(objSourceNd, "edit-tools", BrimeriaSrcButtons)
                End Select
                If Not (strClbInfYdSources = "") Then
                    If objCalculateNd Is Nothing Then objCalculateNd = rpU.InsertElm(objSourceNd, "cxd:calculate")
                    strXdsRef = rXdU.GetSegmentReferenceInDocument(mobjSegmElm) 'fr030111_18 - 'influence relative
                    strCheckSegms = Split(strClbInfYdSources, ";")
                    ' Each influence entry is rewritten into a path relative to this segment.
                    ' Entries marked as package-root references become upward paths; the others go
                    ' through GetRelRefBetweenGnrl.
                    For intIdx = 0 To UBound(strCheckSegms) 'Remove reference to Package root
                        If rpU.SubstrBetween(strCheckSegms(intIdx), ":") = "/" Then
                            ' Mid from position 2 drops the first character (the leading "/") of
                            ' the part before ":".
                            strCheckSegms(intIdx) = VB.Mid(rpU.SubstrBefore(strCheckSegms(intIdx), ":"), 2)
                            ' One "../" is prepended for each path step below the first. A segment
                            ' reference "a/b/c" splits into three parts, giving two prefixes, so
                            ' "/total" becomes "../../total".
                            For intSub = 2 To strXdsRef.Split("/").Length
                                strCheckSegms(intIdx) = "../" & strCheckSegms(intIdx) 'Target: concept fr030111_20
                            Next
                        Else
                            strCheckSegms(intIdx) = rpU.GetRelRefBetweenGnrl(strXdsRef, rpU.SubstrBefore(strCheckSegms(intIdx), ":"))
                        End If
                    Next
                    ' Entries are rejoined in their original order; unlike the repetition
                    ' influence, duplicates are not removed here.
                    objCalculateNd.setAttribute("influence", Join(strCheckSegms, ";")) 'fr030111_18 [ var.: influence relative]
                End If
                'generate attributes "keys" and "key-ref"
                If Not IsDBNull(mobjSegmElm.getAttribute("select-node")) Then
                    ' Maps the select-node mode to a key code: "select" becomes "fdk", "specify"
                    ' becomes "fsk", and "both" is kept. Other values write no keys attribute, but
                    ' the steps after the Select still run.
                    Select Case rpU.GetAttribute(mobjSegmElm, "select-node")
                        Case "select"
                            objSourceNd.setAttribute("keys", "fdk")
                        Case "specify"
                            objSourceNd.setAttribute("keys", "fsk")
                        Case "both"
                            objSourceNd.setAttribute("keys", "both")
                    End Select
                    SetNonEmptyAtt(objSourceNd, "key-ref", SourceKey)
                    SetNonEmptyAtt(objSourceNd, "key-influence", CreateSourceKeys(";"))
                    ' For a view, the xds-id is taken from the id of the node found at the ViewOf
                    ' path inside the content of the document named by the view-of definition.
                    If Not (ViewOf = "") Then objSourceNd.setAttribute("xds-id", rpU.GetAttribute(mobjSegmElm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & rpU.GetChildNdText(OwnDocDefNd, "view-of") & "']/content" & rXdU.ConvertSimpRefToXDSPath(ViewOf)), "id"))
                    ' The text between the colons of Source names the foreign document definition;
                    ' its short name and the select-node child feed the SQL query builder.
                    strGetType = rpU.GetChildNdText(GetDocDefElm(rpU.SubstrBetween(Source, ":")), "short")
                    BuildCxdSqlQueryBySelectNode(objSourceNd, mobjSegmElm.selectSingleNode("select-node"), rpU.SubstrBetween(Source, ":"), strGetType)

                End If
            End If 'The clipboard with "cxd:source" children (source_own:: or count process with options).

            'Part of the cxd:modification node describing layout changing implemented with the form modification.
            objModificationWithParamNd = mobjSegmElm.selectSingleNode("modification[contains(@range, 'form:true')]")
            If Not (objModificationWithParamNd Is Nothing) Then
                objModificationNd = rpU.InsertElm(objTempCxdStrucSegmT, "cxd:modification")
                objModificationNd.setAttribute("type", "brimeria.document.form." & objModificationWithParamNd.getAttribute("name"))
                'Handling a "modification" child of the region node for any valid parameter.
                objModificationWithParamDefNds = mobjSegmElm.selectNodes("modification/param")
                For Each objModificationWithParamDefNd In objModificationWithParamDefNds
                    objWithParamNd = rpU.InsertElm(objModificationNd, "cxd:with-param")
                    objWithParamNd.setAttribute("name", objModificationWithParamDefNd.getAttribute("name"))
                    rpU.TranslateExpressToCxdNodes(objModificationWithParamDefNd.getAttribute("select"), objWithParamNd)
                Next
            End If

            'Part that describes the style in CXD structure:
            'In the version: style-custom-group || class-of-label-custom-group:
            If Not (StyleCustom = "") Or Not (StyleOfLabelCustom = "") Or Not (InputStyleClassCustom = "") Or Not (InputStyleClassOfLabelCustom = "") Or Not (InputStyleClassOfValueCustom = "") Then
                objStyleNd = rpU.InsertElm(objTempCxdStrucSegmT, "cxd:style")
                rpU.SetFullAttribute(objStyleNd, "class-of-label", StyleOfLabelCustom)
                rpU.SetFullAttribute(objStyleNd, "class", StyleCustom)
                ' CSS text is looked up in the application style settings by the class name, for
                ' the label and for the segment itself.
                rpU.SetFullAttribute(objStyleNd, "css-of-label", rpSettings.AppSettings.StylesGetValueByName(StyleOfLabelCustom))
                rpU.SetFullAttribute(objStyleNd, "css", rpSettings.AppSettings.StylesGetValueByName(StyleCustom))
            End If

            'The clipboard with "cxd:input" child, Control-form transform:
            If mobjSegmElm.nodeName = "element" Then
                ' The input-specific classes are merged into the same style node. It exists
                ' whenever any Input class is set, because those values are part of the creation
                ' test above.
                If Not objStyleNd Is Nothing Then
                    rpU.SetFullAttribute(objStyleNd, "class-of-label", InputStyleClassOfLabelCustom, , True)
                    rpU.SetFullAttribute(objStyleNd, "class-of-value", InputStyleClassOfValueCustom)
                    rpU.SetFullAttribute(objStyleNd, "class", InputStyleClassCustom, , True)
                    rpU.SetFullAttribute(objStyleNd, "css-of-label", rpSettings.AppSettings.StylesGetValueByName(InputStyleClassOfLabelCustom), , True, 0)
                    rpU.SetFullAttribute(objStyleNd, "css-of-value", rpSettings.AppSettings.StylesGetValueByName(InputStyleClassOfValueCustom))
                    rpU.SetFullAttribute(objStyleNd, "css", rpSettings.AppSettings.StylesGetValueByName(InputStyleClassCustom), , True, 0)
                End If
                ' Builds the type reference name from the data-type parts and facets. Examples:
                ' varc 50 with MinLength 2 gives "varc_50_mnl_2", and numb 10 2 with MinInclusive
                ' 0 gives "numb_10_2_mni_0". Any other base maps to a built-in "brimeria." type.
                Select Case DTypePart0
                    Case "char", "varc", "text"
                        strDataTypeRefName = DTypePart0 & "_" & DTypePart1
                        If MinLength <> "" Then strDataTypeRefName = strDataTypeRefName & "_mnl_" & MinLength
                    Case "numb", "curr"
                        strDataTypeRefName = DTypePart0 & "_" & DTypePart1 & "_" & DTypePart2
                        If MinInclusive <> "" Then strDataTypeRefName = strDataTypeRefName & "_mni_" & MinInclusive
                        If MinExclusive <> "" Then strDataTypeRefName = strDataTypeRefName & "_mne_" & MinExclusive
                        If MaxInclusive <> "" Then strDataTypeRefName = strDataTypeRefName & "_mxi_" & MaxInclusive
                        If MaxExclusive <> "" Then strDataTypeRefName = strDataTypeRefName & "_mxe_" & MaxExclusive
                    Case Else
                        'Only for brimeria.dateTime!:
                        strDataTypeRefName = "brimeria." & DTypePart0
                        ' Only a date whose DataType is "date-time", and dttm, map to
                        ' brimeria.dateTime. Plain dates stay brimeria.date.
                        If DTypePart0 = "date" Then
                            If DataType = "date-time" Then
                                strDataTypeRefName = "brimeria.dateTime"
                            End If
                        ElseIf DTypePart0 = "dttm" Then
                            strDataTypeRefName = "brimeria.dateTime"
                        End If
                End Select

                ' Names starting with "brimeria." are built-in types and never get a types entry.
                If VB.Left(strDataTypeRefName, 6) <> "brimeria." Then
                    'Use a defined "types/type" node or create the one which hasn't been yet defined:
                    If Pattern <> "" Then
                        objNewType = Nothing
                        lngInitial = 0
                        ' With a pattern, the type name gets a "_p" suffix. Every existing type
                        ' whose name starts with the base name plus "_p" and that has a pattern is
                        ' counted, and the first one with an identical pattern is reused.
                        colTypeNds = .selectNodes("ancestor::*[local-name()='document']/*[local-name()='types']/*[local-name()='type' and starts-with(@name, '" _
                            & strDataTypeRefName & "_p') and @pattern]")
                        For Each objTypeNd In colTypeNds 'Check if the pattern is in the XHTML "types"
                            lngInitial = lngInitial + 1
                            If objTypeNd.getAttribute("pattern") = Pattern Then
                                strDataTypeRefName = objTypeNd.getAttribute("name")
                                objNewType = objTypeNd
                                lngInitial = -1
                                Exit For
                            End If
                        Next
                        ' When no pattern matched, the next free suffix is numbered. With two
                        ' earlier patterned types for "varc_50" the name becomes "varc_50_p3". The
                        ' + is evaluated before &, so the number is added first.
                        If Not lngInitial < 0 Then strDataTypeRefName = strDataTypeRefName & "_p" & lngInitial + 1 'new
                    Else
                        ' Without a pattern, an existing type is reused only on an exact name
                        ' match.
                        objNewType = .selectSingleNode("ancestor::*[local-name()='document']/*[local-name()='types']/*[local-name()='type' and @name = '" & strDataTypeRefName & "']")
                    End If

                    If objNewType Is Nothing Then
                        ' A missing types container is created directly under the ancestor
                        ' document element before the new type is appended.
                        objTypeDefsNd = .selectSingleNode("ancestor::*[local-name()='document']/*[local-name()='types']")
                        If objTypeDefsNd Is Nothing Then
                            objTypeDefsNd = rpU.InsertElm(.selectSingleNode("ancestor::*[local-name()='document']"), "cxd:types")
                        End If
                        objNewType = rpU.InsertElm(objTypeDefsNd, "cxd:type")
                        objNewType.setAttribute("name", strDataTypeRefName)
                        With objNewType

                            ' The base always carries the raw first data-type part; length facets
                            ' depend on the kind: fixed length for char, maximum and optional
                            ' minimum length for varc and text.
                            .setAttribute("base", "brimeria." & DTypePart0)
                            Select Case DTypePart0
                                Case "char"
                                    .setAttribute("length", DTypePart1)
                                Case "varc", "text"
                                    .setAttribute("max-length", DTypePart1)
                                    If MinLength <> "" Then .setAttribute("min-length", MinLength)
                                Case "numb", "curr"
                                    ' Total digits is the sum of the two numeric parts, so numb 10
                                    ' 2 gives total-digits 12 and fraction-digits 2. CLng raises
                                    ' an error if either part is not numeric.
                                    .setAttribute("total-digits", CStr(CLng(DTypePart1) + CLng(DTypePart2)))

                                    If CLng(DTypePart2) > 0 Then .setAttribute("fraction-digits", DTypePart2)

                                    If MinInclusive <> "" Then .setAttribute("min-inclusive", MinInclusive)
                                    If MinExclusive <> "" Then .setAttribute("min-exclusive", MinExclusive)
                                    If MaxInclusive <> "" Then .setAttribute("max-inclusive", MaxInclusive)
                                    If MaxExclusive <> "" Then .setAttribute("max-exclusive", MaxExclusive)
                            End Select
                        
                            If Pattern <> "" Then .setAttribute("pattern", Pattern)
                        End With
                    End If
                    '-------------------------------
                End If
                               
                ' The resolved type name is written on the segment node itself, whether it names a
                ' built-in, an existing or a newly created type.
                .setAttribute("type", strDataTypeRefName)
                objNewComp = rpU.InsertElm(objTempCxdStrucSegmT, "cxd:input")
                With objNewComp

                    ' The first form-type part selects the input widget; each case sets the form
                    ' and the size attributes that widget uses.
                    Select Case FTypePart0
                        Case "txf"
                            Select Case InputType
                                Case "radiobutton"
                                    .setAttribute("form", "radiobutton")
                                Case Else
                                    .setAttribute("form", "field")
                            End Select
                            .setAttribute("length", FTypePart1)
                            SetNonEmptyAtt(objNewComp, "nature", Nature, , , True)
                            SetNonEmptyAtt(objNewComp, "mask", Mask)
                            ' For currency data the fourth data-type part supplies the currency
                            ' attribute.
                            If DTypePart0 = "curr" Then .setAttribute("currency", DTypePart3)

                            If Not (QuickOffer = "") Then

                                ' The quick-offer node reuses objCalculateNd, which may already
                                ' hold a calculate node from the source step; from here on that
                                ' variable refers to the new node.
                                objCalculateNd = rpU.InsertElm(objNewComp, "cxd:quick-offer") 'Insert ref. to 'quick-offer' node in CXD structure
                                If rpU.SubstrBefore(Source, ":") = "foreign" Or rpU.SubstrBefore(Source, ":") = "initial" Then
                                    ' For foreign or initial sources, the key segment is the
                                    ' content node whose select-num matches SelectNumStr and whose
                                    ' select-node is "select" or "both", expressed relative to
                                    ' this segment.
                                    SetNonEmptyAtt(objCalculateNd, "key-segment-ref", rXdU.GetRelRefBetween(mobjSegmElm, OwnDocDefNd.selectSingleNode("content//*[@select-num='" & SelectNumStr & "' and (@select-node='select' or @select-node='both')]")))
                                End If

                                ' The add-list uses commas in the definition but semicolons in
                                ' CXD, so "a,b" becomes "a;b".
                                SetNonEmptyAtt(objCalculateNd, "another-fields", Replace(rpU.GetWordValue(QuickOffer, "add-list"), ",", ";"))

                                SetNonEmptyAtt(objCalculateNd, "set-another-fields", IIf(rpU.ConvStrToBln(rpU.GetWordValue(QuickOffer, "fill-adds")), "true", ""))

                                SetNonEmptyAtt(objCalculateNd, "min-chars", rpU.GetWordValue(QuickOffer, "min-chars"))
                                If rpU.ConvStrToBln(rpU.GetWordValue(QuickOffer, "pure-field")) Then objCalculateNd.setAttribute("pure-field", "true")
                                ' The query is built against the foreign document definition named
                                ' in Source when the quick offer's own source is "foreign", and
                                ' against this segment's own document definition otherwise.
                                If rpU.GetWordValue(QuickOffer, "source") = "foreign" Then
                                    objOwnDefNd = GetDocDefElm(rpU.SubstrBetween(Source, ":"))
                                Else
                                    objOwnDefNd = OwnDocDefNd
                                End If
                                BuildCxdSqlQueryBySelectNode(objCalculateNd, mobjSegmElm.selectSingleNode("qko-select-node"), rpU.GetChildNdText(objOwnDefNd, "name"), rpU.GetChildNdText(objOwnDefNd, "short"))
                            End If
                        Case "drd"
                            If InputType = "radiobutton" Then
                                .setAttribute("form", "radiobuttons")
                                ' Only the "cubes" and "small" layouts are passed through for
                                ' radio-button groups; any other layout is dropped.
                                If InputLayout = "cubes" Or InputLayout = "small" Then .setAttribute("layout", InputLayout)
                            Else
                                .setAttribute("form", "dropdown")
                            End If
                            If DTypePart0 = "curr" Then .setAttribute("currency", DTypePart3)
                            lng = 0
                            ' Static options are used when a select child has option children, and
                            ' only the first select's options are copied; otherwise the list is
                            ' built from LinkedOffer.
                            If Not (mobjSegmElm.selectSingleNode("select[option]") Is Nothing) Then
                                'Case when the drop down menu is statically defined:
                                colOptionDefNds = mobjSegmElm.selectNodes("select[1]/option")
                                For Each objOptionNd In colOptionDefNds
                                    objNewOption = rpU.InsertElm(objNewComp, "cxd:option")
                                    objNewOption.setAttribute("value", objOptionNd.getAttribute("value"))
                                    ' Tracks the longest option caption so the dropdown can be
                                    ' sized when no explicit length is given.
                                    If Len(objOptionNd.getAttribute("content")) > lng Then lng = Len(objOptionNd.getAttribute("content"))
                                    If Not (rpU.GetAttribute(objOptionNd, "icon") = "") Then
                                        ' Icons prefixed "colorable:" become colorable SVGs:
                                        ' "colorable:flags/red.png" gives the icon
                                        ' "flags/red.svg".
                                        If VB.Left(objOptionNd.getAttribute("icon"), 10) = "colorable:" Then
                                            objNewOption.setAttribute("colorable", "true")
                                            objNewOption.setAttribute("icon", rpU.SubstrBeforeLast(rpU.SubstrAfter(objOptionNd.getAttribute("icon"), ":"), ".") & ".svg")
                                        Else
                                            objNewOption.setAttribute("icon", objOptionNd.getAttribute("icon"))
                                        End If
                                    End If
                                    strAppear = Trim(rpU.GetAttribute(objOptionNd, "appear-if"))
                                    If strAppear <> "" And strAppear <> "~kwinput" Then
                                        objAppearIfNd = rpU.InsertElm(objNewOption, "cxd:appear-if")
                                        Select Case strAppear 'ConvertToCxdCommonExpression
                                            Case "~kwoutput", "~kwnone", "~vf"
                                                'Construction of the condition value (appear-if attr. in CXD)
                                                'where expression is always false ("constraint fr030111_23" from basic-contractor)
                                                objAppearIfNd.setAttribute("content", "false")
                                            Case Else
                                                rpU.TranslateExpressToCxdNodes(strAppear, objAppearIfNd, , , , rXdU.GetSegmentReferenceInDocument(mobjSegmElm))
                                        End Select
                                    End If
                                Next
                            Else 'LINKED
                                InsCxdLinkedSel(objNewComp, LinkedOffer)
                            End If
                            ' An explicit positive length in the input attribute wins. Otherwise
                            ' the longest static caption sets the width: over 75 caps at 60, 21 to
                            ' 75 is scaled to 80% (30 gives 24), and 20 or fewer stays as is.
                            If rpU.ConvertToLng(rpU.GetWordValue(rpU.GetAttribute(mobjSegmElm, "input"), "length")) > 0 Then
                                .setAttribute("length", CStr(rpU.ConvertToLng(rpU.GetWordValue(rpU.GetAttribute(mobjSegmElm, "input"), "length"))))
                            Else
                                ' Linked dropdowns leave lng at 0, so without an explicit length
                                ' they get no length attribute.
                                If lng > 0 Then
                                    If lng > 75 Then
                                        lng = 60
                                    ElseIf lng > 20 Then
                                        lng = Int(0.8 * lng)
                                    End If
                                    .setAttribute("length", CStr(lng))
                                End If
                            End If
                        Case "txa"
                            .setAttribute("form", "textarea")
                            .setAttribute("length", FTypePart1)
                            SetNonEmptyAtt(objNewComp, "mask", Mask)
                            ' A line count of "-1" means the textarea grows with its content and
                            ' is written as "flexible".
                            .setAttribute("lines", IIf(FTypePart2 = "-1", "flexible", FTypePart2))
                            SetNonEmptyAtt(objNewComp, "nature", Nature, , , True)
                        Case "chb"
                            If InputType = "radiobutton" Then
                                .setAttribute("form", "radiobutton")
                            Else
                                .setAttribute("form", "checkbox")
                            End If
                        Case "chd"
                            .setAttribute("form", "checkdouble")
                        Case "img", "vid"
                            ' Image and video share their handling; the second and third form-type
                            ' parts give width and height.
                            .setAttribute("form", IIf(FTypePart0 = "img", "image", "video"))
                            .setAttribute("width", FTypePart1)
                            .setAttribute("height", FTypePart2)
                        Case "fil"
                            .setAttribute("form", "file")
                    End Select
                End With
                ' next-on-line is written only for inputs that do not start a new line, so the
                ' default is to begin a line.
                If Not FirstOnLine Then objNewComp.setAttribute("next-on-line", "true")
                If CheckInfl Then objNewComp.setAttribute("check-on-change", "true")

                'Setting the automatic identity flag:
                If Not (GetPropertyValue("autoidentity") = "") Then
                    objTempCxdStrucSegmT.setAttribute("auto-id", "true")
                End If
                'Setting the allowing for the CXD Disclosure function flag:
                If LCase(GetPropertyValue("disclonable")) = "true" Then
                    objTempCxdStrucSegmT.setAttribute("disclonable", "true")
                End If

                SetNonEmptyAtt(objTempCxdStrucSegmT, "required", RequiredBipolar, , True)

                If (DTypePart0 = "imag" Or DTypePart0 = "imag" Or DTypePart0 = "file" Or Name = "reference") Then
                    SetNonEmptyAtt(objTempCxdStrucSegmT, "view-of-xid", ViewOfId, True)
                End If
            End If ' The clipboard with "cxd:input" child
        End With

        ' The new segment node is returned so the caller can nest child segments under it.
        Return objTempCxdStrucSegmT
    End Function

End Class
