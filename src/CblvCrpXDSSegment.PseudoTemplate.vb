' Builds the pseudo-data parts of an XSLT template for one segment of an XDS tree and recurses
' into its element and area children. With blnSave False it emits a select query, an xsl:for-each
' over the pseudo result rows and the value and key attributes that load pseudo data into the
' form. With blnSave True it emits the template that writes form values back, matching segments by
' pseudo-area-no and xps-ref. CreateSegmentEmptyTemp builds an empty placeholder structure, and
' CreateOnePsdSaveSegm builds the save output for one matched segment. Option Compare Text makes
' every string "=" and the InStr checks on strUsedVars case-insensitive.
Option Compare Text

Imports MSXML2

Partial Class CblvCrpXDSSegment

    ''' <summary>
    ''' Recursive entry point: each child segment gets a new CblvCrpXDSSegment and the same call,
    ''' with the built element as its parent. strUsedVars is shared ByRef across the whole recursion
    ''' so each XSL variable is declared only once per template. A child error is adopted into
    ''' mobjError and stops the walk.
    ''' </summary>
    Public Sub ReflectInPseudoTmp(ByRef objGetPsdQryElem As IXMLDOMElement, ByRef objPsdTempParElm As IXMLDOMElement, ByVal strParRepeatCond As String, _
                                    ByRef strUsedVars As String, ByRef blnSave As Boolean, Optional ByRef objPsdTypeRootSgmElm As IXMLDOMElement = Nothing, _
                                    Optional ByVal strDbParRef As String = "", Optional ByVal strPsdContextRef As String = "")
        Dim objNewSegmElm As IXMLDOMElement = Nothing
        Dim objPseudoSelNodeElm As IXMLDOMElement
        Dim objPseudoSelServElm As IXMLDOMElement = Nothing
        Dim objVarSelElm As IXMLDOMElement = Nothing
        Dim objSameSegmElm As IXMLDOMElement = Nothing
        Dim objSameSegmElms As IXMLDOMNodeList
        Dim objLoopSegmElm As IXMLDOMElement = Nothing
        Dim objSgmNods As IXMLDOMNodeList
        Dim objRepeatCondNods As IXMLDOMNodeList
        Dim objSelectElement As IXMLDOMElement
        Dim objChooseElm As IXMLDOMElement
        Dim objRepeatAttriElm As IXMLDOMElement
        Dim objChildSegmElm As IXMLDOMElement
        Dim objChildSegment As CblvCrpXDSSegment
        Dim blnNewByChoose As Boolean = False
        Dim objParentSegmElm As IXMLDOMElement
        Dim blnOnlyCanNeewIfAnyRepetionExists As Boolean
        Dim strRepeatCond As String = ""
        Dim strComplextName As String
        Dim strCrpName As String
        Dim strComplexCrpName As String
        Dim strAreaNo As String
        Dim strSubareaNo As String
        Dim arrSteps() As String
        Dim arrComplPath() As String
        Dim strStepRefSgm As String
        Dim lngVarNo As Integer
        Dim strTak As String
        Dim lngTakIdx As Integer

        Dim strInput As String
        Dim blnNewPsdByChoose As Boolean
        Dim blnBrowse As Boolean
        Dim lngMaxInputIdx As Integer
        Dim strRefSource As String
        Dim strRefBehaviour As String
        Dim strReference As String
        Dim strSgmRef As String
        Dim strSourceName As String
        Dim strPsdDbRef As String
        Dim strPathTemp As String
        Dim blnMultSourcList As Boolean
        Dim lngIdx As Integer
        Dim lngPos As Integer
        Dim strRefPsdSuffix As String

        Dim strRefSgmId As String
        Dim strDTypePart0 As String
        Dim strSegText As String
        Dim lngMaxCondIdx As Integer
        Dim objChooseCndElm As IXMLDOMElement
        Dim objWhenExprElm As IXMLDOMElement
        Dim objOtherwiseElm As IXMLDOMElement
        Dim objChooseAxsElm As IXMLDOMElement
        Dim strSelCondNodeAttr As String
        Dim strSpecifCondNodeAttr As String
        Dim strSelSelector As String
        Dim objSelectSgmElm As IXMLDOMElement
        Dim objSelSgmElm As IXMLDOMElement
        Dim objPsdSelChooseElm As IXMLDOMElement
        Dim objSpecifSgmElm As IXMLDOMElement
        Dim objSpecSgmElm As IXMLDOMElement
        Dim objPsdSpecChooseElm As IXMLDOMElement
        Dim objPsdExistChooseElm As IXMLDOMElement
        Dim strAxsRef As String
        Dim strAccess As String
        Dim lngBypassOpsNo As Integer
        Const clngBypassOpsNo As Integer = 8

        ' Load mode, which builds the read side of the template.
        If Not blnSave Then
            ' A non-empty select-string marks this segment as the one that opens its own pseudo
            ' query; otherwise it inherits its parent's repeat condition.
            objPseudoSelNodeElm = mobjSegmElm.selectSingleNode("pseudo-select-node[@select-string!='']")
            If Not objPseudoSelNodeElm Is Nothing Then
                objVarSelElm = rpU.InsertElm(objGetPsdQryElem, "select", False, Nothing, "", False)
                objVarSelElm.setAttribute("type", "pseudo-" & Me.Id)
                ' Even pieces are literal query text and odd pieces are parameter names, so
                ' "a##b##c" gives text "a", a getParam call for 'b', then text "c".
                arrSteps = Split(objPseudoSelNodeElm.getAttribute("select-string"), "##")
                For lngIdx = 0 To UBound(arrSteps)
                    If lngIdx Mod 2 <> 0 Then
                        Call rpU.InsertXSLCallTemplate( _
                                   objVarSelElm, "getParam", "name", "'" & arrSteps(lngIdx) & "'", "", "", False, False, False)
                    Else
                        ' XML-Kontext ist oberen CREATE_PSD
                        Call objVarSelElm.appendChild( _
                            objVarSelElm.ownerDocument.createTextNode(arrSteps(lngIdx)))
                    End If
                Next
            End If

            ' The serving element is found relative to this segment through the xpsource-way XPath
            ' and supplies the id used in the fdk/fsk attribute names.
            strRefSource = rpU.GetAttribute(mobjSegmElm, "xpsource-way")
            If Not strRefSource = "" Then
                objPseudoSelServElm = mobjSegmElm.selectSingleNode(strRefSource)
            End If
            ' Without a serving element, a segment that has its own query or sits inside a parent
            ' query produces nothing at all.
            If objPseudoSelServElm Is Nothing Then
                If Not objPseudoSelNodeElm Is Nothing Or strParRepeatCond <> "" Then
                    Exit Sub
                End If
            End If
            ' Past the exit above, objPseudoSelServElm is never Nothing inside this branch, so its
            ' parentNode can be read below.
            If Not objPseudoSelNodeElm Is Nothing Then
                If strParRepeatCond <> "" Then
                    ' Under a parent loop the context is a row of the parent result, so "../../"
                    ' climbs back up to reach this query's result.
                    strRepeatCond = "../../"
                End If
                strRepeatCond = strRepeatCond & _
                    "result[@type='pseudo-" & Me.Id & "']/row"

                ' Test, with variable key of complex part (for redundant segment fields)
                blnOnlyCanNeewIfAnyRepetionExists = rpU.SubstrBetween(Me.PseudoSource, ":") = ""
                ' Restricts rows to the current pdk key and declares the pdk variable only if
                ' strUsedVars does not yet hold its "[pdkN]" marker.
                If blnOnlyCanNeewIfAnyRepetionExists Then
                    ' only with specified source and variable keys of next higher repeatable part
                    strSubareaNo = rpU.GetAttribute(mobjSegmElm, "pseudo-subarea-no")
                    strAreaNo = rpU.GetAttribute(mobjSegmElm, "pseudo-area-no")

                    If InStr(strUsedVars, "[pdk" & strAreaNo & "]") <= 0 Then
                        Call rpU.InsertXSLVariable(objPsdTempParElm, _
                            "pdk" & strAreaNo, "@pdk", False, False)
                        strUsedVars = strUsedVars & "[pdk" & strAreaNo & "]"
                    End If
                    strRepeatCond = strRepeatCond & "[@pdk = $pdk" & strAreaNo

                    ' Scans the source path right to left starting at the second-to-last step;
                    ' each "-" step moves one segment up, and any other step stops the scan.
                    arrComplPath = Split(rpU.SubstrAfter(Me.PseudoSource, ":/"), "/")
                    objParentSegmElm = objPseudoSelServElm.parentNode
                    For lngIdx = (UBound(arrComplPath) - 1) To 0 Step -1
                        If arrComplPath(lngIdx) <> "-" Then Exit For
                        ' The first repeatable ancestor reached also ties the row's @tak to that
                        ' level's psk variable, and then the scan ends.
                        If RpTransfer.rXdU.IsSegmentRepeatable(objParentSegmElm) Then
                            If InStr(strUsedVars, "[psk" & strSubareaNo & "]") <= 0 Then
                                Call rpU.InsertXSLVariable(objPsdTempParElm, _
                                    "psk" & strSubareaNo, "@psk", False, False)
                                strUsedVars = strUsedVars & "[psk" & strSubareaNo & "]"
                            End If
                            strRepeatCond = strRepeatCond & " and @tak = $psk" & strSubareaNo
                            Exit For
                        End If


                        objParentSegmElm = objParentSegmElm.parentNode
                    Next lngIdx

                    ' Closes the predicate opened with "[@pdk = ", so with area 3 and subarea 7
                    ' the result ends in "[@pdk = $pdk3 and @tak = $psk7]".
                    strRepeatCond = strRepeatCond & "]"
                End If

                ' The pseudo-assignment is a "~"-separated expression; index 0 is never rewritten
                ' because the loop starts at 1.
                arrSteps = rpU.SplitVB6(rpU.GetWordValue(Me.RepeatBehaviour, "pseudo-assignment", False), "~")
                For lngVarNo = 1 To UBound(arrSteps)
                    ' A step beginning with "r" is a segment reference from its third character
                    ' on, and it is replaced by the E attribute of that segment's id.
                    If Left(arrSteps(lngVarNo), 1) = "r" Then
                        objParentSegmElm = mobjSegmElm.selectSingleNode( _
                             RpTransfer.rXdU.ConvertReferenceToXDSPath( _
                                                    Mid(arrSteps(lngVarNo), 3), False, False))

                        If Not objParentSegmElm Is Nothing Then
                            strTak = objParentSegmElm.getAttribute("id")
                            ' A reference starting with ".." points outside the current row, so it
                            ' is read from a variable declared at template level rather than from
                            ' the row attribute.
                            If Mid(arrSteps(lngVarNo), 3, 2) = ".." Then
                                If InStr(strUsedVars, "[E" & strTak & "]") <= 0 Then
                                    Call rpU.InsertXSLVariable(objPsdTempParElm, _
                                           "E" & strTak, "@E" & strTak, False, False)
                                    strUsedVars = strUsedVars & "[E" & strTak & "]"
                                End If
                                arrSteps(lngVarNo) = "$E" & strTak
                            Else
                                arrSteps(lngVarNo) = "@E" & strTak
                            End If
                        Else
                            ' An unresolvable reference becomes the literal "vs".
                            arrSteps(lngVarNo) = "vs"
                        End If
                    End If
                Next
                If UBound(arrSteps) > -1 Then
                    strRepeatCond = strRepeatCond & "[" & _
                                    rpU.TranslateExpressForXSLT(Join(arrSteps, "~"), "", "", "", "", "") & "]"
                End If

                ' A non-repeatable segment takes only the first matching row.
                If Not Me.Repeatable Then
                    strRepeatCond = strRepeatCond & "[1]"
                End If

                ' new-on-edit applies only when the source does carry a variable key, that is,
                ' when the pdk branch above was not used.
                blnNewByChoose = IIf(Not blnOnlyCanNeewIfAnyRepetionExists And _
                    rpU.GetWordValue(Me.PseudoBehaviour, "new-on-edit", False) = "true", True, False)

                ' Keeps only the text before the first "[" and appends "[1]", so every predicate
                ' built so far is dropped.
                If blnNewByChoose And Not Me.Repeatable Then
                    strRepeatCond = rpU.SubstrBefore(strRepeatCond, "[") & "[1]"
                End If

                ' The segment element sits inside the for-each, so its context is one result row
                ' and the key attribute value templates read that row.
                objSelectElement = rpU.InsertElm(rpU.InsertXSLForEach(objPsdTempParElm, strRepeatCond, False), Me.Name, False, Nothing, "", False)
                If blnOnlyCanNeewIfAnyRepetionExists Then
                    objSelectElement.setAttribute("psk", "{@psk}")
                Else
                    objSelectElement.setAttribute("pdk", "{@pdk}")
                End If
            Else
                ' Without its own query the element is written straight under the parent, and
                ' children reuse the parent's repeat condition.
                objSelectElement = rpU.InsertElm(objPsdTempParElm, Me.Name, False, Nothing, "", False)
                strRepeatCond = strParRepeatCond
            End If
            ' A non-repeatable new-on-edit segment gets an empty skeleton with an empty pdk
            ' instead of row values.
            If blnNewByChoose And Not Me.Repeatable Then
                Call Me.CreateSegmentEmptyTemp(objSelectElement, True, True)
            Else
                If Me.Repeatable Then
                    ' Id minus 10000000 gives the key suffix, so Id 10000042 on the third row
                    ' yields skey "#342".
                    objSelectElement.setAttribute("skey", "#{position()}" & CStr(CLng(Me.Id) - 10000000))
                End If

                If Not objPseudoSelServElm Is Nothing Then
                    ' The same select-node attribute drives both checks: "both" sets fdk and fsk,
                    ' "select" only fdk, and "specify" only fsk.
                    strSelCondNodeAttr = rpU.GetAttribute(objPseudoSelServElm, "select-node")
                    If strSelCondNodeAttr = "both" OrElse strSelCondNodeAttr = "select" Then
                        objSelectElement.setAttribute("fdk", "{@f" & rpU.GetAttribute(objPseudoSelServElm, "id") & "}")
                    End If
                    strSpecifCondNodeAttr = rpU.GetAttribute(objPseudoSelServElm, "select-node")
                    If strSpecifCondNodeAttr = "both" OrElse strSpecifCondNodeAttr = "specify" Then
                        objSelectElement.setAttribute("fsk", "{@k" & rpU.GetAttribute(objPseudoSelServElm, "id") & "}")
                    End If

                    ' For a "count" source a manual attribute is computed from @man plus Id,
                    ' passing "true" and "false" for its two outcomes.
                    If rpU.SubstrBefore(rpU.GetAttribute(objPseudoSelServElm, "source"), ":") = "count" Then
                        Call rpU.InsertXSLChooseAndWhen(rpU.InsertXSLAttribute(objSelectElement, "manual", False), _
                                    "@man" & Me.Id & "[.=1]", True, False, "true", "false")
                    End If
                End If
                If mobjSegmElm.nodeName = "area" Then

                    ' Only direct element and area children are visited, in document order.
                    objSgmNods = mobjSegmElm.selectNodes("*[name()='element' or name()='area']")
                    For Each objChildSegmElm In objSgmNods
                        objChildSegment = New CblvCrpXDSSegment
                        objChildSegment.SetContent(objChildSegmElm)
                        Call objChildSegment.ReflectInPseudoTmp( _
                                      objGetPsdQryElem, objSelectElement, strRepeatCond, _
                                      strUsedVars, False)

                        If objChildSegment.RpError.Number <> 0 Then Call mobjError.AdoptContent(objChildSegment.RpError) : Exit Sub
                    Next
                    ' The addition area is always marked empty.
                    If Me.NameWay = "/x_common/addition" Then
                        objSelectElement.setAttribute("empty", "")
                    End If
                Else
                    If Not objPseudoSelServElm Is Nothing Then
                        ' A leaf reads its value from the row attribute E plus its own Id.
                        strSelSelector = "@E" & Me.Id
                        Select Case Me.DTypePart0
                            Case "date"
                                ' Date and time are taken from either side of "T", so a value
                                ' "aaaTbbb" gives "aaa" for date and "bbb" for time.
                                Call rpU.InsertXSLValueOf(objSelectElement, "substring-before(" & strSelSelector & ", 'T')", False)
                            Case "time"
                                Call rpU.InsertXSLValueOf(objSelectElement, "substring-after(" & strSelSelector & ", 'T')", False)
                            ' A source value of 1 becomes "true" and anything else becomes
                            ' "false".
                            Case "bool"
                                ' values convertion from source database to simulater form
                                objChooseAxsElm = rpU.InsertXSLChooseAndWhen( _
                                      objSelectElement, strSelSelector & "[.=1]", False, False, "", "")
                                objChooseAxsElm.text = "true"
                                rpU.InsertXSLOtherwise(objChooseAxsElm.parentNode).text = "false"
                            Case Else
                                Call rpU.InsertXSLValueOf(objSelectElement, strSelSelector, False)
                        End Select
                    End If
                End If
                'Instruction of create a paging-node if necessary
                If blnNewByChoose And Me.Repeatable Then
                    ' The grandparent of the element is the template parent outside the for-each,
                    ' so one empty paging node follows all repeated rows.
                    Call Me.CreateSegmentEmptyTemp(objSelectElement.parentNode.parentNode, False, True)
                End If
            End If
        Else
            ' Save mode: read-only segments write nothing back.
            If Me.Access = "read-only" Then Exit Sub

            ' The parent's database reference plus this segment's name is the xps-ref that
            ' matching segments must carry.
            strRefPsdSuffix = strDbParRef & "/" & Me.Name
            strAreaNo = rpU.GetAttribute(objPsdTypeRootSgmElm, "pseudo-area-no")
            ' The prefix query checks whether anything in this subtree maps to the reference; if
            ' nothing does, the whole branch is skipped.
            objSameSegmElms = objPsdTypeRootSgmElm.selectNodes( _
                "descendant-or-self::*[@pseudo-area-no = '" & strAreaNo & "' and starts-with(@xps-ref, '" & strRefPsdSuffix & "')]")
            If objSameSegmElms.length = 0 Then Exit Sub
            ' The second query needs an exact xps-ref and the same node name as this segment.
            objSameSegmElms = objPsdTypeRootSgmElm.selectNodes( _
                  "descendant-or-self::" & Me.mobjSegmElm.nodeName & _
                  "[@pseudo-area-no = '" & strAreaNo & "' and @xps-ref = '" & strRefPsdSuffix & "']")
            ' Repeatable segments get one save block per match, and non-repeatable ones use only
            ' the first match.
            If Me.Repeatable Then

                For Each objSameSegmElm In objSameSegmElms
                    Call Me.CreateOnePsdSaveSegm(objSameSegmElm, objPsdTempParElm, strPsdContextRef, objPsdTypeRootSgmElm, strRefPsdSuffix)
                Next
            Else
                If objSameSegmElms.length > 0 Then
                    Call Me.CreateOnePsdSaveSegm(objSameSegmElms(0), objPsdTempParElm, strPsdContextRef, objPsdTypeRootSgmElm, strRefPsdSuffix)
                Else
                    ' A non-repeatable area with no exact match is still built, because the prefix
                    ' query showed that a descendant maps.
                    If Me.mobjSegmElm.nodeName = "area" Then
                        Call Me.CreateOnePsdSaveSegm(Nothing, objPsdTempParElm, strPsdContextRef, objPsdTypeRootSgmElm, strRefPsdSuffix)
                    End If
                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' Builds an empty placeholder for this segment and all of its descendants, either into
    ''' objIntoElm itself or into a new child element named after the segment.
    ''' </summary>
    Public Sub CreateSegmentEmptyTemp(ByVal objIntoElm As IXMLDOMElement, _
            Optional ByVal blnIntoAsSegment As Boolean = False, Optional ByVal blnSetEmptPdk As Boolean = False)
        Dim objSseeNods As IXMLDOMNodeList
        Dim objChildSegmElm As IXMLDOMElement
        Dim objChildSegment As CblvCrpXDSSegment
        Dim objSelectElement As IXMLDOMElement

        If blnIntoAsSegment Then
            objSelectElement = objIntoElm
        Else
            objSelectElement = rpU.InsertElm(objIntoElm, Me.Name, False, Nothing, "", False)
        End If

        ' Key attributes are created empty so the placeholder carries the same attribute set as a
        ' loaded segment.
        If Me.IsSegmSelectNode(Nothing, False) Then
            objSelectElement.setAttribute("fdk", "")
        End If
        If Me.IsSegmSpecifNode(Nothing) Then
            objSelectElement.setAttribute("fsk", "")
        End If
        ' The "#00" prefix with the Id gives the empty row a fixed key, for example "#0010000042".
        If Me.Repeatable Then
            objSelectElement.setAttribute("skey", "#00" & Me.Id)
        End If
        ' Only the top call can set pdk, because children are always called with blnSetEmptPdk
        ' False.
        If blnSetEmptPdk Then
            objSelectElement.setAttribute("pdk", "")
        End If
        If Me.Repeatable Then
            objSelectElement.setAttribute("empty", "")
        End If

        If mobjSegmElm.nodeName = "area" Then
            objSseeNods = mobjSegmElm.selectNodes("*[name()='element' or name()='area']")
            For Each objChildSegmElm In objSseeNods
                objChildSegment = New CblvCrpXDSSegment
                objChildSegment.SetContent(objChildSegmElm)
                Call objChildSegment.CreateSegmentEmptyTemp(objSelectElement, False, False)
                If objChildSegment.RpError.Number <> 0 Then Call mobjError.AdoptContent(objChildSegment.RpError) : Exit Sub
            Next
        Else
            ' A leaf gets its initial value as text.
            objSelectElement.text = Me.Initial
        End If

    End Sub

    ''' <summary>
    ''' Emits the save output for one matched segment, with objMtchElm Nothing only for a
    ''' non-repeatable area. Values are read at a path relative to strPsdContextRef, and strSgmDbRef
    ''' is passed on as the database reference for the children.
    ''' </summary>
    Private Sub CreateOnePsdSaveSegm(ByRef objMtchElm As IXMLDOMElement, ByRef objPsdTempParElm As IXMLDOMElement, _
                    ByVal strPsdContextRef As String, ByRef objPsdTypeRootSgmElm As IXMLDOMElement, ByRef strSgmDbRef As String)
        Dim objChildSegmElm As IXMLDOMElement
        Dim objSseeNods As IXMLDOMNodeList
        Dim objChildSegm As IXMLDOMElement
        Dim objChildSegment As CblvCrpXDSSegment
        Dim objSegmElm As IXMLDOMElement
        Dim objSelectElement As IXMLDOMElement
        Dim objChangedIfElm As IXMLDOMElement
        Dim objPathAttriElm As IXMLDOMElement
        Dim objRepeatAttriElm As IXMLDOMElement
        Dim objChooseElm As IXMLDOMElement
        Dim strRelRefBetweenGnrl As String = ""
        Dim strSgmDbContextRef As String = ""

        ' Without a match the relative reference stays empty, and it is used only for the
        ' non-repeatable area case.
        If Not objMtchElm Is Nothing Then
            strSgmDbContextRef = rXdU.GetSegmentReferenceInDocument(objMtchElm)
            strRelRefBetweenGnrl = rpU.GetRelRefBetweenGnrl(strPsdContextRef, strSgmDbContextRef)
        End If

        ' A repeatable segment loops over the matched nodes; inside the loop each node is the
        ' context, so the reference becomes ".".
        If Me.Repeatable Then
            objSelectElement = rpU.InsertXSLForEach(objPsdTempParElm, strRelRefBetweenGnrl, False)
            strRelRefBetweenGnrl = "."
        Else
            objSelectElement = objPsdTempParElm
        End If

        objSegmElm = rpU.InsertElm(objSelectElement, Me.Name, False, Nothing, "", False)
        ' fdk, fsk and change-key are copied from the matched node only when it exists, and
        ' change-key is added whenever either key is present.
        If Not objMtchElm Is Nothing Then
            If Me.IsSegmSelectNode(Nothing, False) Then
                objSegmElm.setAttribute("fdk", "{" & strRelRefBetweenGnrl & "/@fdk}")
            End If
            If Me.IsSegmSpecifNode(Nothing) Then
                objSegmElm.setAttribute("fsk", "{" & strRelRefBetweenGnrl & "/@fsk}")
            End If
            If Me.IsSegmSelectNode(Nothing, False) Or Me.IsSegmSpecifNode(Nothing) Then
                objSegmElm.setAttribute("change-key", "{" & strRelRefBetweenGnrl & "/@change-key}")
            End If
        End If
        ' skey takes @psk when it is non-empty and "#1" otherwise.
        If Me.Repeatable Then
            objRepeatAttriElm = rpU.InsertXSLChooseAndWhen( _
                        rpU.InsertXSLAttribute(objSegmElm, "skey", False), "@psk[.!='']", True, False, "", "#1")
            Call rpU.InsertXSLValueOf(objRepeatAttriElm, "@psk", False)
        End If

        If mobjSegmElm.nodeName = "area" Then
            objSseeNods = mobjSegmElm.selectNodes("*[name()='element' or name()='area']")
            For Each objChildSegm In objSseeNods
                objChildSegment = New CblvCrpXDSSegment
                objChildSegment.SetContent(objChildSegm)
                ' Children run in save mode without a query element; a repeatable parent becomes
                ' the new context, since its for-each moved the XSLT context to the match.
                Call objChildSegment.ReflectInPseudoTmp(Nothing, objSegmElm, "", _
                                            "", True, objPsdTypeRootSgmElm, strSgmDbRef, _
                                            IIf(Me.Repeatable, strSgmDbContextRef, strPsdContextRef))
                If objChildSegment.RpError.Number <> 0 Then Call mobjError.AdoptContent(objChildSegment.RpError) : Exit Sub
            Next
        Else
            ' The changed attribute must be emitted before the value text, because XSLT cannot add
            ' an attribute after child content has been written.
            objChangedIfElm = rpU.InsertXSLIf( _
                  objSegmElm, strRelRefBetweenGnrl & "/@changed[.='true']", False, Nothing)
            rpU.InsertXSLAttribute(objChangedIfElm, "changed", False).text = "true"
            Call rpU.InsertXSLValueOf(objSegmElm, strRelRefBetweenGnrl, False)
        End If
    End Sub

End Class
