' Picks which Quick-Offer completion list to show for the property value being edited in one of
' the form's property text boxes, or hides the list. SetValueQkoList reads the caret offset and
' text, finds the property's schema node, and resolves a sub-property part name for particular
' properties. It then has mobjDsg.GetCursorSituation classify the caret's context. That kind,
' together with the property's content type, picks where the candidates come from before they go
' to ShowQuickOffer: schema keyword lists, mobjDsg definition lists, application settings or
' application mappings. It also keeps two pieces of shared state in step with the list: the
' pctPropGoToRef picture and mobjDsg.DefReference.
Option Compare Text

Imports MSXML2

Partial Friend Class frmXdsDesigner
    Inherits System.Windows.Forms.Form

#Region "XDS Elements and Attributes textbox control"


    ' Set values to the XDS properties with possible Quick Offer. Is called on SelectionChanged of a property-items text-box,
    ' on Leave of the text-box and from the Quick-Offer function.
    ' Parameters: intIndex as short, blnGray is true if the event is only a SelectionChanged event  
    Private Sub SetValueQkoList(ByRef intIndex As Short,
                                Optional ByRef blnGray As Boolean = False) ' blnGray is a Parameter to check it the event is Click or SelectioChanged.
        ' Filled by mobjDsg.SchmGetPropElem for the property and part name; when it is Nothing no
        ' list is offered, and the reference and keyword branches read their candidates from it.
        Dim elmSelectedProp As MSXML2.IXMLDOMElement '  - the XDS-element for the actual property.
        Dim elmKeyWordsNdList As MSXML2.IXMLDOMNodeList ' - the list of key-words-option of the actual property.
        Dim selProp As IXMLDOMNode

        ' Stays empty except in the area template branch, where it becomes x_common; so in the
        ' expression and count branches the IIf adds nothing and the extra keyword text is exactly
        ' "and;or;not;true;false;emptyValue;dkey;fdkey; - ".
        Dim strKeyWord As String = "" ' Valid KeyWord denotation (dkey, fdkey and ...
        Dim strPartName As String = "" ' PartName of the actual property
        Dim strDefType As String
        Dim strDefPart As String
        ' shtApChar holds the 0-based caret offset, so a caret after the third character of "own"
        ' gives 3; shtIntPP is used only in the instr1 type:external branch.
        Dim shtApChar, shtIntPP As Short
        ' Element 0 is the context kind matched by the outer Select Case; element 1 is read only
        ' when element 0 is none, where it is tested for word.
        Dim strOfProp As String() ' Array for the return-values of GetCursorSituation() function
        Dim strAdditionalHelp As String
        Dim strTxtValue As String
        ' Remains empty unless the instr1 type:external branch finds a name directly before the
        ' current one, so purpose lookups pass an empty name.
        Dim strIncQName As String = ""
        Dim strMappApp As String

        ' Only indexes 0 through 17 are served, because every later step indexes TxtPropValue with
        ' this value; any other index returns before a text box is touched.
        If intIndex < 0 Or intIndex > 17 Then Exit Sub ' - first controls whether the index is acceptable.

        ServeInputMissing(intIndex) ' - to set the text-box value to String.Empty, if it is the " " value.

        ' Read after ServeInputMissing so that the classification and every GetActualQName call
        ' below work on the cleaned text with this same caret offset.
        shtApChar = TxtPropValue(intIndex).SelectionStart
        strTxtValue = TxtPropValue(intIndex).Text
        ' Cleared on entry so a reference left by an earlier property or caret position is never
        ' kept; only the def-name branches give it a value again.
        mobjDsg.DefReference = ""
        UseQkoItemStatus = blnGray ' ItemStatus in the List of Quick-Offer is GrayText in case of SelectionChange.
        ' Without a schema node for this box there is nothing to offer, so the list is hidden and
        ' no further lookups run.
        selProp = GetPropertyNode(intIndex)
        If selProp Is Nothing Then
            HideQuickOffer()
            Exit Sub
        End If

        ' Handling the [particular] property.
        With mobjDsg
            ' A particular property holds several named sub-properties in one value, and the part
            ' name around the caret decides which one is being edited. When no part name is found
            ' there, the caret is not inside a part yet, so the names of the sub-properties are
            ' offered in selectSubPropName mode and nothing else is done.
            If .SchmIsThePropertyParticular(selProp, "") Then
                strPartName = rpU.GetPartNameByPos(strTxtValue, shtApChar, True)
                If strPartName = "" Then
                    ShowQuickOffer(intIndex, False, mobjDsg.SchmGetKeyWordNdLst(selProp, ""), True, "selectSubPropName",
                                   rpU.GetActualQName(strTxtValue, shtApChar, False, True, False), True, False, "", False)
                    Exit Sub
                End If
            End If
        End With

        ' For a particular property the part name selects the sub-property's element; for other
        ' properties strPartName is still empty here.
        elmSelectedProp = mobjDsg.SchmGetPropElem(selProp, strPartName)
        If elmSelectedProp Is Nothing Then
            HideQuickOffer()
            Exit Sub
        End If

        ' The two flags tell GetCursorSituation whether the value is a CSV or Scsv list, so it can
        ' locate the item around shtApChar; its first result decides every branch below.
        strOfProp = mobjDsg.GetCursorSituation(strTxtValue, shtApChar, strPartName, mobjDsg.SchmIsItCsvProperty(selProp, ""),
                                               mobjDsg.SchmIsItScsvProperty(selProp, ""))

        ' Option Compare Text makes these string Case tests ignore case, so a kind returned as
        ' Text would also hide the list.
        Select Case strOfProp(0)
            Case "text"
                HideQuickOffer()
                Exit Sub
            Case "none"
                ' Within the none context only expression, type:source and type:psource properties
                ' can get a list; every other content type hides it.
                strDefType = mobjDsg.SchmGetPropRegardingParType("content", selProp, strPartName)
                Select Case strOfProp(1)
                    ' On a plain word only expression properties get the allowed-function list
                    ' together with the boolean keywords.
                    Case "word"
                        pctPropGoToRef.Visible = False
                        Select Case strDefType
                            Case "expression"
                                ShowQuickOffer(intIndex, False, mobjDsg.SchmGetAllowedFnNdLst(selProp, strPartName), False, "selectKeyWord",
                                               rpU.GetActualQName(strTxtValue, shtApChar, False, True, True), True, False,
                                               "and;or;not;true;false;emptyValue;dkey;fdkey; - " & IIf(strKeyWord = "", "", ";") & strKeyWord, True)
                            Case Else
                                HideQuickOffer()
                                Exit Sub
                        End Select
                    Case Else

                        ' A source or psource value gets the function list only when it begins
                        ' with count after trimming and lowercasing, e.g. "  Count(a" becomes
                        ' "count(a" and its first five characters match. Any other value calls
                        ' neither ShowQuickOffer nor HideQuickOffer, so the list keeps its current
                        ' state.
                        Select Case strDefType
                            Case "type:source"
                                If Strings.Left(Trim(LCase(TxtPropValue(intIndex).Text)), 5) = "count" Then
                                    ShowQuickOffer(intIndex, False, mobjDsg.SchmGetAllowedFnNdLst(selProp, strPartName), False, "selectKeyWord",
                                                   rpU.GetActualQName(strTxtValue, shtApChar, False, True, False), True, False,
                                                   "and;or;not;true;false;emptyValue;dkey;fdkey; - " & IIf(strKeyWord = "", "", ";") & strKeyWord, True)
                                End If

                            Case "type:psource"
                                If Strings.Left(Trim(LCase(TxtPropValue(intIndex).Text)), 5) = "count" Then
                                    ShowQuickOffer(intIndex, False, mobjDsg.SchmGetAllowedFnNdLst(selProp, strPartName), False, "selectKeyWord",
                                                   rpU.GetActualQName(strTxtValue, shtApChar, False, True, True), True, False,
                                                   "and;or;not;true;false;emptyValue;dkey;fdkey; - " & IIf(strKeyWord = "", "", ";") & strKeyWord, True)
                                End If
                            Case Else
                                HideQuickOffer()
                                Exit Sub
                        End Select
                End Select
            Case "reference"
                ' Candidates come from GetBranchOffer, which gets the text, caret, property
                ' element, the parent element of the property node and the part name.
                ShowQuickOffer(intIndex, False, mobjDsg.GetBranchOffer(strTxtValue, shtApChar, elmSelectedProp,
                    rpU.GetParentElement(selProp), selProp, strPartName),
                    False, "selectRefStep", rpU.GetActualQName(strTxtValue, shtApChar, False, True, False), True, False, "", False)
                ' The go-to-reference picture appears only when ShowQuickOffer actually left the
                ' list visible, and the same check recurs in the def-name branches below.
                If lstQuickOffer.Visible = True Then pctPropGoToRef.Visible = True
            Case "start", "next" ' strOfProp(0)
                ' The picture is hidden first, and only the def-name branches turn it on again
                ' once a list is visible.
                pctPropGoToRef.Visible = False
                strDefType = mobjDsg.SchmGetPropRegardingParType("content", selProp, strPartName)
                Select Case strDefType
                    ' The candidate definitions are looked up from the content attribute of the
                    ' property element, not from strDefType, while DefReference below is built
                    ' from strDefType and the name under the caret.
                    Case "def-name:no-view-doc", "def-name:final-doc", "def-name:db-doc" '[def-name:final-doc] 
                        '- The defined flag is shown for this property.
                        ShowQuickOffer(intIndex, False, mobjDsg.GetDefNodeList(rpU.SubstrAfter(rpU.GetAttribute(elmSelectedProp, "content"), ":"), ""),
                                       False, "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, "", False)

                        If lstQuickOffer.Visible = True Then pctPropGoToRef.Visible = True
                        mobjDsg.DefReference = rpU.SubstrAfter(strDefType, ":") & ":" & rpU.GetActualQName(strTxtValue, shtApChar, False, False, False)

                    Case "def-name:doc-groups" '[def-name:doc-group]
                        ' Document groups have their own fixed definition list, and DefReference
                        ' is prefixed with doc-groups so the referenced group can be found by
                        ' name.
                        elmKeyWordsNdList = mobjDsg.GetDefNodeList("doc-groups", "")
                        strDefPart = "ElementDef"
                        ShowQuickOffer(intIndex, False, elmKeyWordsNdList, False, "selectKeyWord",
                                       rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)
                        If lstQuickOffer.Visible = True Then pctPropGoToRef.Visible = True
                        mobjDsg.DefReference = "doc-groups:" & rpU.GetActualQName(strTxtValue, shtApChar, False, False, False)

                    Case "name-list:icons"
                        ' Icon and section candidates use the schema's qko-add-ons value as the
                        ' second argument of GetDefNodeList; like styles and branches, these
                        ' branches clear both the picture and DefReference.
                        elmKeyWordsNdList = mobjDsg.GetDefNodeList("icons", mobjDsg.SchmGetPropRegardingParType("qko-add-ons", selProp, strPartName))
                        ShowQuickOffer(intIndex, False, elmKeyWordsNdList,
                                       False, "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)
                        pctPropGoToRef.Visible = False
                        mobjDsg.DefReference = ""

                    Case "name-list:sections"
                        elmKeyWordsNdList = mobjDsg.GetDefNodeList("sections", mobjDsg.SchmGetPropRegardingParType("qko-add-ons", selProp, strPartName))
                        ShowQuickOffer(intIndex, False, elmKeyWordsNdList,
                                       False, "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)
                        pctPropGoToRef.Visible = False
                        mobjDsg.DefReference = ""

                    Case "name-list:styles"
                        ' Style and branch-code candidates come straight from application settings
                        ' rather than from the designer document.
                        elmKeyWordsNdList = rpSettings.AppSettings.StylesNodeList
                        ShowQuickOffer(intIndex, False, elmKeyWordsNdList,
                                       False, "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)
                        pctPropGoToRef.Visible = False
                        mobjDsg.DefReference = ""

                    Case "name-list:branches"
                        elmKeyWordsNdList = rpSettings.AppSettings.BranchCodeAttNodeList
                        ShowQuickOffer(intIndex, False, elmKeyWordsNdList,
                                       False, "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)
                        pctPropGoToRef.Visible = False
                        mobjDsg.DefReference = ""

                    Case "def-name:temp"
                        ' The kind of element now displayed decides which template list applies,
                        ' and any other element hides the list. For area elements x_common is
                        ' passed as an extra keyword.
                        Select Case mobjDsg.DisplElm.nodeName
                            Case "element", "ElementDef"
                                elmKeyWordsNdList = mobjDsg.GetDefNodeList("element-temp", "")
                                strDefPart = "ElementDef"
                            Case "area", "AreaDef"
                                elmKeyWordsNdList = mobjDsg.GetDefNodeList("area-temp", "")
                                strDefPart = "AreaDef"
                                strKeyWord = "x_common"
                            Case "DocumentDef"
                                elmKeyWordsNdList = mobjDsg.GetDefNodeList("doc-temp", "")
                                strDefPart = "DocumentDef"
                            Case Else
                                HideQuickOffer()
                                Exit Sub
                        End Select
                        ShowQuickOffer(intIndex, False, elmKeyWordsNdList, False,
                                       "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)
                        If lstQuickOffer.Visible = True Then pctPropGoToRef.Visible = True
                        ' Unlike the other def-name branches, this one uses the whole text rather
                        ' than the name under the caret, e.g. AreaDef with text Header gives
                        ' temp-AreaDef:Header.
                        mobjDsg.DefReference = "temp-" & strDefPart & ":" & TxtPropValue(intIndex).Text

                    Case "type:app-name"
                        ShowQuickOffer(intIndex, False, rpSettings.AppSettings.ApplicationNdList, False,
                                       "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)
                    Case "type:app-type"
                        strMappApp = rpU.GetAttribute(mobjDsg.DisplElm, "application")
                        ' When the displayed element has no application attribute, the one on its
                        ' parent is used instead, so the app types list follows the nearest
                        ' declared application.
                        If strMappApp = "" Then strMappApp = rpU.GetAttribute(mobjDsg.DisplElm.parentNode, "application")
                        ShowQuickOffer(intIndex, False, rpSettings.AppSettings.GetAppTypesTypeNdLst(strMappApp), False,
                                       "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)
                    Case "type:doc-app-ref"
                        ' Here only the displayed element's own application attribute is read,
                        ' with no fallback to the parent.
                        ShowQuickOffer(intIndex, False, rpSettings.AppSettings.GetAppTypesTypeNdLst(rpU.GetAttribute(mobjDsg.DisplElm, "application")),
                                       False, "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)

                    Case "keyword", "function"
                        ' The XPath keeps every key-words option except one whose text is exactly
                        ' {number}, so that entry is never offered as a keyword.
                        ShowQuickOffer(intIndex, False, elmSelectedProp.selectNodes("key-words/option[.!='{number}']"),
                                       False, "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, True, False), True, False, "", False)
                        pctPropGoToRef.Visible = False

                    Case "type:external"
                        elmKeyWordsNdList = rXdU.GetMappToAppAttribNdLst("", mobjDsg.DisplElm, "")
                        ' When the displayed element maps to no application attributes, the offer
                        ' falls back to the full application list from settings.
                        If elmKeyWordsNdList.length = 0 Then elmKeyWordsNdList = rpSettings.AppSettings.ApplicationNdList
                        ShowQuickOffer(intIndex, False, elmKeyWordsNdList, False,
                                       "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)

                    Case "type:source"
                        ' Source and psource properties offer their schema keywords; the extra
                        ' words differ per type, with own, foreign, initial, lexicon and count for
                        ' source and bound, select and count for psource.
                        ShowQuickOffer(intIndex, False, mobjDsg.SchmGetKeyWordNdLst(selProp, strPartName), False,
                                       "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, True, False), False, False,
                                       "own;foreign;initial;lexicon;count", False)

                    Case "type:psource"
                        ShowQuickOffer(intIndex, False, mobjDsg.SchmGetKeyWordNdLst(selProp, strPartName), False, "selectKeyWord",
                                       rpU.GetActualQName(strTxtValue, shtApChar, False, True, False), False, False, "bound;select;count", False)

                    Case "expression"
                        ShowQuickOffer(intIndex, False, mobjDsg.SchmGetAllowedFnNdLst(selProp, strPartName), False,
                                       "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, True, False), True, False, strKeyWord, False)
                    Case Else
                        HideQuickOffer()
                        Exit Sub
                End Select
            Case "instr1-desc"
                ' Bug # 1565041.
                ShowQuickOffer(intIndex, False, mobjDsg.GetSrcDocOffer(""), False, "selectKeyWord",
                               rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, "", False)
                pctPropGoToRef.Visible = False
            Case "instr1" '--- but there are still some other conditions for QuckOffer disabling
                ' The instr1 context offers source documents or applications, depending on the
                ' property's content type.
                Select Case mobjDsg.SchmGetPropRegardingParType("content", selProp, strPartName)
                    Case "type:source"
                        ' Only the first three lowercased characters are compared, so Own and
                        ' count both match; for these values the method returns without showing or
                        ' hiding the list.
                        Select Case Strings.Left(Trim(LCase(TxtPropValue(intIndex).Text)), 3)
                            Case "own", "cou"
                                Exit Sub
                            Case Else
                                ShowQuickOffer(intIndex, False, mobjDsg.GetSrcDocOffer(""), False,
                                               "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, "", False)
                        End Select
                    Case "type:psource"
                        ShowQuickOffer(intIndex, False, mobjDsg.GetSrcDocOffer(""), False,
                                       "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, "", False)
                    Case "type:external"
                        ' The below second condition is added to prevent the words "patient, doctor..."
                        ' to create a crash due to the second condition which we need to execute listing of
                        ' related application only
                        shtIntPP = rpU.GetStartQNamePosition(strTxtValue, shtApChar, True)
                        ' This steps back to the character before the name start. Mid is 1-based
                        ' and rejects a start below 1, so a position of 1 (nothing before it) gives 0 and is not checked.
                        If shtIntPP > 1 Then shtIntPP = shtIntPP - 1 Else shtIntPP = 0
                        ' When the character before the current name is a name character, the name
                        ' there is used as a document and its applications are looked up in
                        ' document mode; otherwise purpose mode is used with an empty name. The
                        ' AndAlso keeps Mid from being called with a position of 0.
                        If shtIntPP > 0 AndAlso rpU.IsItQNameChar(Mid(strTxtValue, shtIntPP, 1), 0, True, True, False) Then
                            strAdditionalHelp = "document"
                            strIncQName = rpU.GetActualQName(strTxtValue, shtIntPP, False, True, False)
                        Else
                            strAdditionalHelp = "purpose"
                        End If
                        ' returns the attached application(s) of the document, if "element"
                        elmKeyWordsNdList = rXdU.GetMappToAppAttribNdLst(strAdditionalHelp, mobjDsg.DisplElm, strIncQName)
                        ' Only document mode falls back, and it uses the app types of that
                        ' document name when no mapped attributes are found; purpose mode may pass
                        ' an empty list on to ShowQuickOffer.
                        If elmKeyWordsNdList.length = 0 And strAdditionalHelp = "document" Then elmKeyWordsNdList = rpSettings.AppSettings.GetAppTypesTypeNdLst(strIncQName)
                        ShowQuickOffer(intIndex, False, elmKeyWordsNdList, False, "selectKeyWord",
                                       rpU.GetActualQName(strTxtValue, shtApChar, False, False, False), True, False, strKeyWord, False)
                    Case Else
                        HideQuickOffer()
                        Exit Sub
                End Select
            Case "instr2"
                ' The instr2 context mirrors the count rule of the none context: source and
                ' psource values starting with count get the function list, and other content
                ' types hide it.
                strDefType = mobjDsg.SchmGetPropRegardingParType("content", selProp, strPartName)
                Select Case strDefType
                    Case "type:source"

                        If Strings.Left(Trim(LCase(TxtPropValue(intIndex).Text)), 5) = "count" Then
                            ShowQuickOffer(intIndex, False, mobjDsg.SchmGetAllowedFnNdLst(selProp, strPartName), False,
                                           "selectKeyWord", rpU.GetActualQName(strTxtValue, shtApChar, False, True, False), True, False,
                                           "and;or;not;true;false;emptyValue;dkey;fdkey; - " & IIf(strKeyWord = "", "", ";") & strKeyWord, True)
                        End If
                    Case "type:psource"
                        ' Show the boolean keywords and expressions for property instr2.
                        If Strings.Left(Trim(LCase(TxtPropValue(intIndex).Text)), 5) = "count" Then
                            ShowQuickOffer(intIndex, False, mobjDsg.SchmGetAllowedFnNdLst(selProp, strPartName), False, "selectKeyWord",
                                           rpU.GetActualQName(strTxtValue, shtApChar, False, True, False), True, False,
                                           "and;or;not;true;false;emptyValue;dkey;fdkey; - " & IIf(strKeyWord = "", "", ";") & strKeyWord, True)
                        End If
                    Case Else
                        HideQuickOffer()
                        Exit Sub
                End Select
            Case Else
                ' Any other context only hides the go-to-reference picture and leaves the list as
                ' it is.
                pctPropGoToRef.Visible = False
                Exit Sub

                ' If there is no explenation for the Property on Xds-document no Quick-Offer will show up.

        End Select
    End Sub


#End Region

End Class
