' Checks a document definition's segment tree against a history tree and records each segment in
' that history under a stable id. CompareSegmWithHistory walks areas and elements recursively and
' matches each one to a history child of the current history parent. Where no match exists,
' PrepareForHistoryXDS trims a deep clone down to the attributes and children kept in history,
' gives it a new number from the shared CreationMaxXDSID counter, and appends it. A failed check
' stops the walk, fills mobjError and returns False. Option Compare Text makes every = and <>
' string test here case-insensitive.
Option Compare Text
Imports MSXML2
Partial Friend Class CblvCmpDocumentDefs

    ''' <summary>
    ''' Returns True when this segment and all its descendants agree with the history. On success
    ''' the history element is updated and the segment takes over the history id. Outside view mode
    ''' it rejects changes to short, name, repeat, source kind and data type or size.
    ''' </summary>
    Private Function CompareSegmWithHistory(ByRef objSegmElem As IXMLDOMElement, _
             ByRef objHistParentElem As IXMLDOMElement, _
             ByRef blnInViewDoc As Boolean) As Boolean

        Dim objHistElem As IXMLDOMElement
        Dim objChildElem As IXMLDOMElement
        Dim objChildNotes As IXMLDOMNodeList
        Dim arrDatNew() As String
        Dim arrDatOld() As String
        Dim strErrMess As String
        Dim strDifference As String
        Dim strDatNew As String
        Dim strDatOld As String
        Dim strWay As String
        Dim aobjElem As IXMLDOMElement
        Dim blnTypChanged As Boolean

        'check availability relevant historiacal segment:
        If blnInViewDoc Then
            ' In view mode segments are matched by name; otherwise by short, with name used only
            ' to detect a renamed short.
            objHistElem = objHistParentElem.selectSingleNode( _
                       "./*[@name=" & rpU.XPathLiteral(objSegmElem.getAttribute("name")) & "]")
        Else
            objHistElem = objHistParentElem.selectSingleNode( _
                       "./*[@short=" & rpU.XPathLiteral(objSegmElem.getAttribute("short")) & "]")
        End If
        ' When the short lookup fails, a match by name means the short changed on a segment that
        ' already has history, and that is reported as an error.
        If objHistElem Is Nothing Then
            'maybe, name was changed, but definition not:
            If Not blnInViewDoc Then
                objHistElem = objHistParentElem.selectSingleNode( _
                             "./*[@name=" & rpU.XPathLiteral(objSegmElem.getAttribute("name")) & "]")
            End If
            ' Finding nothing at all, in either mode, means the segment is new to history; a
            ' prepared deep clone is appended so the segment itself is left as it is.
            If Not objHistElem Is Nothing Then
                'yes, name was changed, but definition not:
                If Not blnInViewDoc Then
                    strDifference = rpLang("CblvCmpDocumentDefs", 4, 3, 1, False, "", False) & vbCrLf & _
                                    rpLang("CblvCmpDocumentDefs", 4, 3, 2, False, "", False) & _
                                    (objSegmElem.getAttribute("short") + rpLang("CblvCmpDocumentDefs", 4, 3, 3, False, "", False)) & _
                                    objHistElem.getAttribute("short")
                    GoTo ErrorExit
                End If
            Else
                'add this historical segment in the current definition history:
                objHistElem = objHistParentElem.appendChild(PrepareForHistoryXDS( _
                             CType(objSegmElem.cloneNode(True), IXMLDOMElement)))
            End If
        End If

        ' View mode skips every consistency check below and only synchronises id and attributes.
        If Not blnInViewDoc Then
            ' The message is built before the test because the ErrorExit block reads
            ' strDifference.
            strDifference = rpLang("CblvCmpDocumentDefs", 4, 4, 1, False, "", False) & _
                            rpLang("CblvCmpDocumentDefs", 4, 4, 2, False, "", False) & _
                            rpLang("CblvCmpDocumentDefs", 4, 4, 3, False, "", False) & vbCrLf & _
                            rpLang("CblvCmpDocumentDefs", 4, 4, 4, False, "", False) & _
                            (objSegmElem.getAttribute("name") + rpLang("CblvCmpDocumentDefs", 4, 4, 5, False, "", False)) & _
                             objHistElem.getAttribute("name")
            If objSegmElem.getAttribute("name") <> objHistElem.getAttribute("name") Then GoTo ErrorExit

            strDifference = rpLang("CblvCmpDocumentDefs", 4, 5, 1, False, "", False)
            ' Only the first four characters of repeat are compared, so values that differ after
            ' that position still pass.
            If Left(rpU.GetAttribute(objHistElem, "repeat"), 4) <> Left(rpU.GetAttribute(objSegmElem, "repeat"), 4) Then
                GoTo ErrorExit
            End If

            'source:
            If objHistElem.getAttribute("source") <> objSegmElem.getAttribute("source") Then
                'check for modifications:
                strErrMess = rpU.SubstrBefore(CStr(objHistElem.getAttribute("source")), ":")
                ' strErrMess is reused here for the old source kind and strWay for the new one,
                ' each taken as the text before the first colon.
                strWay = rpU.SubstrBefore(CStr(objSegmElem.getAttribute("source")), ":")
                ' count, lexicon and initial with lex-key="true" all count as "own", so a switch
                ' between these kinds, such as lexicon to count, is accepted.
                If strErrMess = "count" Or strErrMess = "lexicon" Or (strErrMess = "initial" And rpU.GetAttribute(objHistElem, "lex-key") = "true") Then strErrMess = "own"
                If strWay = "count" Or strWay = "lexicon" Or (strWay = "initial" And rpU.GetAttribute(objSegmElem, "lex-key") = "true") Then strWay = "own"
                If strErrMess <> strWay Then
                    strDifference = rpLang("CblvCmpDocumentDefs", 4, 6, 1, False, "", False) & vbCrLf & _
                                    rpLang("CblvCmpDocumentDefs", 4, 6, 2, False, "", False) & _
                                    objHistElem.getAttribute("source") & _
                                    rpLang("CblvCmpDocumentDefs", 4, 6, 3, False, "", False) & _
                                    objSegmElem.getAttribute("source") & vbCrLf
                    GoTo ErrorExit
                Else
                    ' For foreign sources, same kind is not enough: any difference in the full
                    ' source value is rejected.
                    If strWay = "foreign" Then
                        strDifference = rpLang("CblvCmpDocumentDefs", 4, 7, 1, False, "", False) & vbCrLf & _
                                        rpLang("CblvCmpDocumentDefs", 4, 7, 2, False, "", False) & _
                                        objHistElem.getAttribute("source") & _
                                        rpLang("CblvCmpDocumentDefs", 4, 7, 3, False, "", False) & _
                                        objSegmElem.getAttribute("source") & vbCrLf
                        GoTo ErrorExit
                    Else
                        ' For a plain initial source, only the part taken between the colons has
                        ' to stay the same.
                        If strWay = "initial" Then
                            If rpU.SubstrBetween(CStr(objHistElem.getAttribute("source")), ":") <> _
                               rpU.SubstrBetween(CStr(objSegmElem.getAttribute("source")), ":") Then
                                strDifference = rpLang("CblvCmpDocumentDefs", 4, 8, 1, False, "", False) & vbCrLf & _
                                                rpLang("CblvCmpDocumentDefs", 4, 8, 2, False, "", False) & _
                                                objHistElem.getAttribute("source") & _
                                                rpLang("CblvCmpDocumentDefs", 4, 8, 3, False, "", False) & _
                                                objSegmElem.getAttribute("source") & vbCrLf
                                GoTo ErrorExit
                            End If
                        End If
                    End If
                End If
            End If

            'change at type or attributes "size" and "decimal-places"
            If objSegmElem.nodeName = "element" And Not IsDBNull(objSegmElem.getAttribute("d-type")) And Not IsDBNull(objHistElem.getAttribute("d-type")) Then
                ' Only elements that carry d-type on both sides are checked; a missing attribute
                ' comes back from getAttribute as DBNull.
                If objSegmElem.getAttribute("d-type") <> objHistElem.getAttribute("d-type") Then
                    'there is a change at data format:
                    strDifference = rpLang("CblvCmpDocumentDefs", 4, 9, 1, False, "", False) & _
                                    (objHistElem.getAttribute("d-type") + rpLang("CblvCmpDocumentDefs", 4, 9, 2, False, "", False)) & _
                                    (objSegmElem.getAttribute("d-type") + rpLang("CblvCmpDocumentDefs", 4, 9, 3, False, "", False))
                    ' As used below, index 0 holds the type code, 1 the size and 2 the decimal
                    ' places.
                    arrDatNew = rXdU.ReadDType(CStr(objSegmElem.getAttribute("d-type")))
                    arrDatOld = rXdU.ReadDType(CStr(objHistElem.getAttribute("d-type")))

                    'check type-change:
                    If arrDatOld(0) <> arrDatNew(0) And rpSettings.AppSettings.StopDtwChange Then
                        ' strDatNew holds the old type code here and is used only as the selector.
                        strDatNew = arrDatOld(0)
                        ' Allowed type moves: varc to text and back, numb to curr and back, numb
                        ' or curr to nkey only when the old decimal places are "0", imag or vide
                        ' to file, and file to imag or vide. Any other change sets blnTypChanged.
                        Select Case strDatNew
                            Case "varc"
                                If arrDatNew(0) <> "text" Then
                                    blnTypChanged = True
                                End If
                            Case "text"
                                If arrDatNew(0) <> "varc" Then
                                    blnTypChanged = True
                                End If
                            Case "numb"
                                If Not (arrDatNew(0) = "curr" Or _
                                        (arrDatNew(0) = "nkey" And arrDatOld(2) = "0")) _
                                  Then
                                    blnTypChanged = True
                                End If
                            Case "curr"
                                If Not (arrDatNew(0) = "numb" Or _
                                        (arrDatNew(0) = "nkey" And arrDatOld(2) = "0")) _
                                  Then
                                    blnTypChanged = True
                                End If
                            Case "imag"
                                If arrDatNew(0) <> "file" Then blnTypChanged = True
                            Case "vide"
                                If arrDatNew(0) <> "file" Then blnTypChanged = True
                            Case "file"
                                If arrDatNew(0) <> "imag" And arrDatNew(0) <> "vide" Then blnTypChanged = True
                            ' Any other old type, char for example, may not change type at all
                            ' when StopDtwChange is on.
                            Case Else
                                blnTypChanged = True
                        End Select
                        ' A type change that is allowed falls through to the size and decimal
                        ' checks below.
                        If blnTypChanged Then
                            'type changed:
                            strDifference = strDifference & rpLang("CblvCmpDocumentDefs", 4, 10, 1, False, "", False) & _
                                            arrDatOld(0) & rpLang("CblvCmpDocumentDefs", 4, 10, 2, False, "", False) & _
                                            arrDatNew(0) & "."
                            GoTo ErrorExit
                        End If
                    End If

                    ' Shrinking is rejected: an old size of 100 and a new size of 50 fail because
                    ' 100 > 50. Growing or keeping the size passes.
                    Select Case arrDatNew(0)
                        Case "char", "varc", "text", "numb", "curr"
                            If rpU.ConvStrToInt(arrDatOld(1)) > rpU.ConvStrToInt(arrDatNew(1)) Then
                                'there is a change at size:

                                strErrMess = rXdU.GetSegmentReferenceInDocument(objSegmElem)
                                ' For these two document paths a shrink is undone instead of
                                ' rejected: the segment takes back the old d-type and a text data
                                ' rule with the old size as max-length.
                                If strErrMess = "/x_common/docnote" Or strErrMess = "/x_common/addition/comment" Then
                                    objSegmElem.setAttribute("d-type", rpU.GetAttribute(objHistElem, "d-type"))
                                    objSegmElem.setAttribute("data", "type:text;max-length:" & arrDatOld(1))
                                Else
                                    strDifference = strDifference & rpLang("CblvCmpDocumentDefs", 4, 11, 1, False, "", False)
                                    GoTo ErrorExit
                                End If
                            End If
                    End Select
                    ' Decimal places may grow but not shrink for numeric types, e.g. old 2 and new
                    ' 1 fails.
                    Select Case arrDatNew(0)
                        Case "numb", "curr"
                            If rpU.ConvStrToInt(arrDatOld(2)) > rpU.ConvStrToInt(arrDatNew(2)) Then
                                'there is a change at decimal places:
                                strDifference = strDifference & rpLang("CblvCmpDocumentDefs", 4, 12, 1, False, "", False)
                                GoTo ErrorExit
                            End If
                    End Select
                    ' The history adopts the segment's d-type. After the undo above, this is the
                    ' old d-type again.
                    objHistElem.setAttribute("d-type", objSegmElem.getAttribute("d-type"))
                End If
            End If
        End If

        ' The history id is the lasting identity. It is copied only after the history element has
        ' been found or created, so new segments get the number just given out by
        ' PrepareForHistoryXDS.
        objSegmElem.setAttribute("id", objHistElem.getAttribute("id"))
        rpU.MarkingOnlyFor(objHistElem, False)
        ' Secrecy level and section are copied from the current definition into history on each
        ' pass, even in view mode.
        objHistElem.setAttribute("secrecy-lev", rpU.GetAttribute(objSegmElem, "secrecy-lev"))
        objHistElem.setAttribute("section", rpU.GetAttribute(objSegmElem, "section"))
        ' A history clone marked not-used is switched to used once a definition segment matches
        ' it.
        If rpU.GetAttribute(objHistElem, "clone") = "not-used" Then
            objHistElem.setAttribute("clone", "used")
        End If
        ' Marks the history entry as touched by the current configuration version.
        objHistElem.setAttribute("updated-at", rpSettings.ConfigVer.WholeVersCode)

        ' A segment found again in the definition must not stay marked off in history.
        If Not objHistElem.getAttributeNode("off") Is Nothing Then
            objHistElem.removeAttribute("off")
        End If

        'recursion:
        If objSegmElem.nodeName = "area" Then
            'AREAS:
            objChildNotes = objSegmElem.selectNodes( _
                            "./*[name()='area' or name()='element']")
            ' Children are matched against the children of this segment's history element, so the
            ' two trees are walked in step.
            For Each aobjElem In objChildNotes
                'recursive step:
                If Not CompareSegmWithHistory(aobjElem, objHistElem, blnInViewDoc) Then
                    ' The failing inner call has already filled mobjError; the default False
                    ' return passes the failure up without overwriting it.
                    Exit Function
                End If
            Next    'element in area
        ElseIf objSegmElem.nodeName = "element" Then
            'ELEMENTS:
            objHistElem.setAttribute("initial", rpU.GetAttribute(objSegmElem, "initial"))
            'leaf ok - one call more back
        End If
        CompareSegmWithHistory = True
        Exit Function

' This is reached only in the call whose own check failed. The function value is never set here,
' so it returns False.
ErrorExit:
        'the recursion remains here at its first start
        With mobjError
            .ClassName = "CblvCmpDocumentDefs"
            ' The message combines the segment name, the collected difference text and the history
            ' id of the matched element.
            .Description = rpLang("CblvCmpDocumentDefs", 4, 14, 1, False, "", False) & objSegmElem.getAttribute("name") & _
                           rpLang("CblvCmpDocumentDefs", 4, 14, 2, False, "", False) & strDifference & _
                           rpLang("CblvCmpDocumentDefs", 4, 14, 3, False, "", False) & rpU.GetAttribute(objHistElem, "id") & "]."
            .Number = 147
            .ProcedureName = "CompareSegmWithHistory"
            ' Reference segment:
            .Reference = rXdU.GetSegmentWayInXDS(objSegmElem)
        End With

    End Function


    ' Called for segments and documents cloning as H-SEG or D-SEG in the history pot.
    Public Function PrepareForHistoryXDS(ByRef objSegmElem As IXMLDOMElement) _
                    As IXMLDOMElement

        ' Changes the given element in place and returns it. Disallowed attributes and children
        ' are removed, a new id and from-version are set on DocumentDef, area and element nodes,
        ' and each kept child is handled the same way.
        Dim objChildElem As IXMLDOMElement
        Dim objChildNotes As IXMLDOMNodeList
        Dim objAttrlist As IXMLDOMNodeList
        Dim objAnyNode As IXMLDOMNode
        Dim strConservedNodes As String
        Dim lngTheCurrentId As Long = 0


        ' This predicate both selects the children to keep and selects the children to recurse
        ' into after pruning.
        strConservedNodes = "name()='Final_Definitions' or name()='Definition_Group' or " & _
                            "name()='DocumentDef' or " & _
                            "name()='content' or " & _
                            "name()='area' or name()='element' or " & _
                            "name()='name' or name()='short' or " & _
                            "name()='id' or name()='section' or " & _
                            "name()='secrecy-lev' or " & _
                            "name()='xsource-way' or " & _
                            "name()='view-of' or name()='pseudo'"

        ' 9.71.7.2
        ' Determine the max XDSID used in the working file
        ' ================================================
        If (mlngTheBigistId = 0) Then
            ' Runs once per instance while mlngTheBigistId is 0. It raises the configured maximum
            ' to the largest id found, so new numbers cannot collide with ids already in the file.
            mlngTheBigistId = rpSettings.ConfigVer.CreationMaxXDSID
            ' The // path searches the whole document holding the element, not only this subtree,
            ' for id elements and then id attributes above the current maximum.
            objAttrlist = objSegmElem.selectNodes("//id[.>" & mlngTheBigistId & "]")
            For Each objAnyNode In objAttrlist
                If CInt(objAnyNode.text) > mlngTheBigistId Then
                    mlngTheBigistId = CInt(objAnyNode.text)
                End If
            Next
            objAttrlist = objSegmElem.selectNodes("//@id[.>" & mlngTheBigistId & "]")
            For Each objAnyNode In objAttrlist
                If CInt(objAnyNode.text) > mlngTheBigistId Then
                    mlngTheBigistId = CInt(objAnyNode.text)
                End If
            Next
            ' The counter in the settings is shared by all later calls, which take their numbers
            ' from it.
            rpSettings.ConfigVer.CreationMaxXDSID = mlngTheBigistId
        End If

        'set new current XDSID for the element :

        ' 7.9.4.0
        ' When forced by the user the xds-id, we respect it only if the xds-id is not already used
        ' ========================================================================================
        ' Get the forced xds-id if any
        lngTheCurrentId = rpU.ConvStrToLngLng(rpU.GetWordValue( _
                             rpU.GetAttribute(objSegmElem, "character"), _
                             "force-id", False))
        ' A forced id counts only when it has eight digits (10000000 to 99999999) and no xds-id
        ' under the final document content already uses it. A free forced id leaves the counter
        ' unchanged.
        If lngTheCurrentId >= 10000000 And lngTheCurrentId <= 99999999 Then
            ' Test whether the xds-id is already used by a segment
            If Not objSegmElem.selectSingleNode(rXdU.XdsFinalDocRef & _
                                                "/content//*[@xds-id=" & lngTheCurrentId & "]") Is Nothing Then
                ' The forced xds-id si not possible, use the standard way
                lngTheCurrentId = rpSettings.ConfigVer.CreationMaxXDSID + 1
                ' A forced id that is taken falls back to the next counter value, as if nothing
                ' had been forced.
                rpSettings.ConfigVer.CreationMaxXDSID = lngTheCurrentId
            End If
        Else
            ' No xds-id forced, go directly the standard way
            lngTheCurrentId = rpSettings.ConfigVer.CreationMaxXDSID + 1
            ' With CreationMaxXDSID at 500, this call gets 501 and the counter becomes 501. This
            ' branch runs for every call without a forced id, whatever the node name.
            rpSettings.ConfigVer.CreationMaxXDSID = lngTheCurrentId
        End If

        'remove nodes:
        objAttrlist = objSegmElem.selectNodes("./@*[not(name()='name' or name()='short' or" & _
                                              " name()='source' or name()='source-key' or" & _
                                              " name()='repeat' or name()='id' or" & _
                                               " name()='d-type' or" & _
                                              " name()='select-node' or" & _
                                              " name()='select-num' or name()='specific-num' or" & _
                                              " name()='dad-id' or name()='initial' or" & _
                                              " name()='required' or name()='unique' or" & _
                                              " name()='autoidentity' or" & _
                                              " name()='starting-specification' or" & _
                                              " name()='section' or" & _
                                              " name()='secrecy-lev' or" & _
                                              " name()='xsource-way' or" & _
                                              " name()='view-of' or name()='pseudo' or" & _
                                              " name()='only-for')]")
        ' Only the attributes in the list above survive in history; all others are removed from
        ' the element.
        For Each objAnyNode In objAttrlist
            objSegmElem.removeAttributeNode(CType(objAnyNode, IXMLDOMAttribute))
        Next
        objChildNotes = objSegmElem.selectNodes("./*[not(" & strConservedNodes & ")]")
        ' Child elements outside the conserved list are removed before the recursion, so only kept
        ' children get ids.
        For Each objAnyNode In objChildNotes
            objSegmElem.removeChild(objAnyNode)
        Next

        'change id:
        Select Case objSegmElem.nodeName
            ' A DocumentDef keeps its id as a child element's text, while areas and elements keep
            ' it as an attribute.
            Case "DocumentDef"
                objSegmElem.selectSingleNode("id").text = CStr(lngTheCurrentId)
                objSegmElem.setAttribute("from-version", rpSettings.ConfigVer.WholeVersCode)
            Case "area", "element"
                objSegmElem.setAttribute("id", CStr(lngTheCurrentId))
                objSegmElem.setAttribute("from-version", rpSettings.ConfigVer.WholeVersCode)
        End Select

        'recursion:
        objChildNotes = objSegmElem.selectNodes("./*[" & strConservedNodes & "]")
        ' Each kept child is pruned and renumbered the same way; the return value is not needed
        ' because the child is changed in place.
        For Each objChildElem In objChildNotes
            'recursive step:
            PrepareForHistoryXDS(objChildElem)
            'recursion end ok
        Next    'child in parent

        'leaf ok - one call more back
        PrepareForHistoryXDS = objSegmElem

    End Function


End Class
