' Mirrors one segment node of a definition, and recursively its area, element and text children,
' into several parallel output trees. These include a template filled with initial values
' (ReflectInNewTemp), an XSLT that copies an existing document's values (ReflectInAsNewTemp) and a
' save XSLT that picks editable element values by id (ReflectInSaveElems). ReflectInTemplate asks
' each ReflectIn helper to add this segment's node under the parent it was given. It then recurses
' with those new nodes as the parents for the children, so every output tree follows the segment
' tree. The skey counter mintActualSkey is passed into each child and read back afterwards, so
' repeatable instances are numbered in walk order. The first error stops the walk.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class CblvCrpXDSSegment


    ''' <summary>
    ''' Entry point for one segment: the parent arguments are the current insertion points in each
    ''' output tree, and strParentNameWay is the slash-joined path of ancestor names used by the
    ''' print template.
    ''' </summary>
    Public Sub ReflectInTemplate(ByRef objTempNewParElem As MSXML2.IXMLDOMElement,
                                 ByRef objTempStrucParElem As MSXML2.IXMLDOMElement, _
                                 ByRef objTempCxdStParElem As MSXML2.IXMLDOMElement, _
                                 ByRef objTempCxdLngParElems() As MSXML2.IXMLDOMElement, _
                                 ByRef objPrintTmpParentTempNode As MSXML2.IXMLDOMElement, _
                                 ByRef objDocAsNewParElm As MSXML2.IXMLDOMElement, _
                                 ByRef objDcVldtDrParElm As MSXML2.IXMLDOMElement, _
                                 ByRef intActualSkey As Short, _
                                 ByRef strParentNameWay As String, _
                                 ByRef blnInTableArea As Boolean, _
                                 ByRef blnIsItXCommon As Boolean, _
                                 Optional ByRef objSchmParElm As MSXML2.IXMLDOMElement = Nothing, _
                                 Optional ByRef objSvElmsParElm As MSXML2.IXMLDOMElement = Nothing)

        Dim objTempNewElm As MSXML2.IXMLDOMElement = Nothing
        Dim objTempStrucElm As MSXML2.IXMLDOMElement = Nothing
        Dim objTempCxdStElm As MSXML2.IXMLDOMElement = Nothing
        Dim objDocSmElm As MSXML2.IXMLDOMElement = Nothing
        Dim objTempCxdLngElms() As MSXML2.IXMLDOMElement = Nothing
        Dim objPrintTmpElm As MSXML2.IXMLDOMElement = Nothing
        Dim objDocAsNewElm As MSXML2.IXMLDOMElement = Nothing
        Dim objDcVldtDrElm As MSXML2.IXMLDOMElement = Nothing
        Dim objSaveElm As MSXML2.IXMLDOMElement = Nothing
        Dim intMaxI As Short
        Dim objChildSgmts As MSXML2.IXMLDOMNodeList = Nothing
        Dim i As Short

        ' The table flag and the skey counter are taken over before the early exits, so even a
        ' skipped segment reports the counter it received.
        InTableArea = blnInTableArea

        mintActualSkey = intActualSkey

        If Not mblnWasSet Then Exit Sub
        If Meta Then Exit Sub

        ' Text segments get no node in these four templates or the schema, so their objTemp
        ' variables stay Nothing; they still reach the cxd, save and print templates below.
        If mobjSegmElm.nodeName <> "text" Then

            ' Each returned node becomes the parent passed to the children; a helper returning
            ' Nothing (for example ReflectInNewTemp for AppTypeMeta) hands Nothing down to the
            ' whole subtree.
            objTempNewElm = ReflectInNewTemp(objTempNewParElem)
            objDocAsNewElm = ReflectInAsNewTemp(objDocAsNewParElm)
            objDcVldtDrElm = ReflectInAsValdtDr(objDcVldtDrParElm)
            objTempStrucElm = ReflectInStructTemp(objTempStrucParElem)

            If Not objSchmParElm Is Nothing Then
                objDocSmElm = ReflectInDocSchema(objSchmParElm)
            End If

        End If

        If Not objTempCxdStParElem Is Nothing Then
            objTempCxdStElm = ReflectInCxdStructTemp(objTempCxdStParElem)
        End If

        If Not objTempCxdLngParElems Is Nothing Then
            objTempCxdLngElms = ReflectInCxdLangTemps(objTempCxdLngParElems)
        End If

        ' Checked after the template helpers so a failure there stops the walk before save, print
        ' or child output is written.
        If mobjError.Number <> 0 Then Exit Sub

        ' When ReflectInSaveElems returns Nothing, children receive Nothing here, so the save
        ' output of the whole subtree is skipped.
        If Not objSvElmsParElm Is Nothing Then
            objSaveElm = Me.ReflectInSaveElems(objSvElmsParElm)
        End If

        If Not blnIsItXCommon Then
            objPrintTmpElm = ReflectInPrintTemp(objPrintTmpParentTempNode, strParentNameWay)
        End If

        If IsSegmentArea() Then
            ' Only area, element and text children take part, and any child flagged
            ' rep-meta='true' or rep-view='true' is left out of every template.
            objChildSgmts = mobjSegmElm.selectNodes("./*" & _
                "[name()='area' or name()='element' or name()='text']" & _
                "[not(@rep-meta[.='true']) and not(@rep-view[.='true'])]")
            ' One child object is reused for all children; SetContent reloads it with the next
            ' node before each call.
            Dim oText As CblvCrpXDSSegment
            oText = New CblvCrpXDSSegment
            intMaxI = objChildSgmts.length - 1
            For i = 0 To intMaxI
                oText.SetContent(objChildSgmts(i))
                ' The child is placed in a table area when this segment is a table-face area, and
                ' its name path is this path plus "/" and this segment's name.
                oText.ReflectInTemplate(objTempNewElm, _
                                         objTempStrucElm, _
                                         objTempCxdStElm, _
                                         objTempCxdLngElms, _
                                         objPrintTmpElm, _
                                         objDocAsNewElm, _
                                         objDcVldtDrElm, _
                                         mintActualSkey, _
                                         strParentNameWay & "/" & Me.Name, _
                                         Me.IsItTableFaceArea, _
                                         blnIsItXCommon, _
                                         objDocSmElm, _
                                         objSaveElm)
                ' A child error is copied into this segment's error and the remaining siblings are
                ' not processed.
                If oText.RpError.Number <> 0 Then
                    mobjError.AdoptContent(oText.RpError)
                    Exit Sub
                End If
                ' Reading the child's counter back keeps skey numbers increasing across siblings
                ' and their descendants.
                mintActualSkey = oText.ActualSkey
            Next
        End If
        'check Repeat-Count
        If mobjSegmElm.nodeName <> "text" Then
            ' Runs after the children so the clones it makes copy the fully built subtree.
            CheckRepeatInitCount(objTempNewElm)
        End If

    End Sub
    ''' <summary>
    ''' Adds this segment's node to the initial-value template and marks the attributes the runtime
    ''' needs for repeats, key selection, visibility and changed values.
    ''' </summary>
    Private Function ReflectInNewTemp(ByRef objTempNewParElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement

        Dim objTempNewElm As MSXML2.IXMLDOMElement = Nothing
        Dim objMdsElm As MSXML2.IXMLDOMElement
        Dim strChgMd As String

        ' For AppTypeMeta nothing is inserted and Nothing is returned.
        Select Case Me.AppTypeMeta
            Case True
            Case Else

                objTempNewElm = RpTransfer.rpU.InsertElm(objTempNewParElem, Me.Name, False, Nothing, "", False)

                If Me.Repeatable Then
                    mintActualSkey = mintActualSkey + 1
                    ' The skey is the counter plus 10000 cut to its last four digits: counter 7
                    ' gives "10007" and "#0007"; counters above 9999 keep only four digits.
                    objTempNewElm.setAttribute("skey", "#" & Right(CStr(mintActualSkey + 10000), 4))
                    If RpTransfer.rpU.GetWordValue(Me.RepeatBehaviour, "preserve-empty", False) <> "true" Then
                        ' Unless preserve-empty is "true", the repeat is marked empty="0" when
                        ' init-count is "0", otherwise empty is set to an empty string.
                        objTempNewElm.setAttribute("empty", IIf(RpTransfer.rpU.GetWordValue(Me.RepeatBehaviour, "init-count", False) = "0", "0", ""))
                    End If
                End If

                If Left(Me.Source, 7) = "count::" Then
                    objTempNewElm.setAttribute("manual", "false")
                End If

                If Not mobjSegmElm.getAttributeNode("select-node") Is Nothing Then
                    ' The start-fdk word of source-behaviour is the initial key; when it is
                    ' non-empty the node is flagged as having a changed key once.
                    strChgMd = RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(mobjSegmElm, "source-behaviour"), "start-fdk", False)
                    Select Case mobjSegmElm.getAttribute("select-node")
                        Case "select"
                            objTempNewElm.setAttribute("fdk", strChgMd)
                            If strChgMd <> "" Then
                                objTempNewElm.setAttribute("change-key", "true")
                                objTempNewElm.setAttribute("kchangcnt", "1")
                            End If
                        Case "specify"
                            objTempNewElm.setAttribute("fsk", "")
                        Case "both"
                            objTempNewElm.setAttribute("fdk", strChgMd)
                            objTempNewElm.setAttribute("fsk", "")
                            If strChgMd <> "" Then
                                objTempNewElm.setAttribute("change-key", "true")
                                objTempNewElm.setAttribute("kchangcnt", "1")
                            End If
                    End Select
                End If

                If Me.IsSegmentArea Then
                    ' Areas start hidden unless the segment is opened.
                    objTempNewElm.setAttribute("chhidden", IIf(Me.Opened, "false", "true"))
                End If

                If Me.IsSegmentElement Then
                    objTempNewElm.text = Me.Initial
                    ' An element is flagged changed when its initial value differs from the
                    ' initial attribute of the node that its xsource-way path points to.
                    If Left(Me.Source, 7) = "foreign" And Me.Initial <> "" Then
                        objMdsElm = mobjSegmElm.selectSingleNode(mobjSegmElm.getAttribute("xsource-way"))
                        If RpTransfer.rpU.GetAttribute(objMdsElm, "initial") <> Me.Initial Then
                            objTempNewElm.setAttribute("changed", "true")
                            objTempNewElm.setAttribute("changcnt", "1")
                        End If
                    End If
                    If Me.ViewOf <> "" And Me.Initial <> "" Then
                        ' For a view element the compared node is looked up in the document that
                        ' the owner definition's view-of names, under its content at the converted
                        ' ViewOf path.
                        objMdsElm = mobjSegmElm.selectSingleNode(RpTransfer.rXdU.XdsFinalDocRef & _
                                "[name='" & _
                                    RpTransfer.rpU.GetChildNdText(RpTransfer.rXdU.GetOwnerDefNode(mobjSegmElm, False), "view-of") & _
                                        "']/content" & _
                                            RpTransfer.rXdU.ConvertReferenceToXDSPath(Me.ViewOf, False, False))
                        If RpTransfer.rpU.GetAttribute(objMdsElm, "initial") <> Me.Initial Then
                            objTempNewElm.setAttribute("changed", "true")
                            objTempNewElm.setAttribute("changcnt", "1")
                        End If
                    End If
                End If

        End Select

        ReflectInNewTemp = objTempNewElm

    End Function
    ''' <summary>
    ''' Expands a repeatable node to init-count copies and writes init-value entries into them.
    ''' </summary>
    Private Sub CheckRepeatInitCount(ByRef objTempElm As MSXML2.IXMLDOMElement)
        Dim objTempParentElm As MSXML2.IXMLDOMElement
        Dim intRptinit As Short
        Dim objTempCurElm As MSXML2.IXMLDOMElement
        Dim strInitValue() As String
        Dim strNodePath As String
        Dim i As Short


        If Me.AppTypeMeta Then Exit Sub

        ' Nothing to do for meta segments, non-repeatable segments, or when no template node was
        ' created.
        If Me.Repeatable = False Or objTempElm Is Nothing Then Exit Sub

        ' Clones go under the same parent as the original, after its existing children.
        objTempParentElm = objTempElm.parentNode

        intRptinit = RpTransfer.rpU.ConvertToInt(RpTransfer.rpU.GetWordValue(Me.RepeatBehaviour, "init-count", False))

        ' An init-count below 2 means the original node alone is enough.
        If intRptinit < 2 Then Exit Sub

        For i = 2 To intRptinit
            ' Deep clones carry the children already built into the original; each clone then gets
            ' the next skey, e.g. with the counter at 5 and init-count 3 the clones get "#0006"
            ' and "#0007".
            objTempCurElm = objTempParentElm.appendChild(objTempElm.cloneNode(True))
            mintActualSkey = mintActualSkey + 1
            objTempCurElm.setAttribute("skey", "#" & Right(CStr(mintActualSkey + 10000), 4))
        Next

        ' Without init-value the clones keep the content copied from the original.
        If Trim(RpTransfer.rpU.GetWordValue(Me.RepeatBehaviour, "init-value", False)) = "" Then Exit Sub

        strInitValue = CblvCmpSpecFuns.SplitInitValues(RpTransfer.rpU.GetWordValue(Me.RepeatBehaviour, "init-value", False))

        For i = 0 To UBound(strInitValue)
            objTempCurElm = Nothing
            On Error Resume Next
            ' The text before "=" is appended to the node name as a path, e.g. "[2]" selects
            ' "row[2]"; a path MSXML rejects leaves the node Nothing and the entry is skipped.
            objTempCurElm = objTempParentElm.selectSingleNode(objTempElm.nodeName & _
                    Trim(RpTransfer.rpU.SubstrBefore(strInitValue(i), "=")))
            On Error GoTo 0
            If Not objTempCurElm Is Nothing Then
                ' Single quotes are removed from the value; a comma inside a quoted value stays in it.
                strNodePath = Replace(Trim(RpTransfer.rpU.SubstrAfter(strInitValue(i), "=")), "'", "")
                ' Only real differences are written and flagged changed.
                If objTempCurElm.text <> strNodePath Then
                    objTempCurElm.text = strNodePath
                    objTempCurElm.setAttribute("changed", "true")
                    objTempCurElm.setAttribute("changcnt", "1")
                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' Adds an XSLT branch that writes this segment into the save output, guarded by a test for the
    ''' editable element ids found in or below it.
    ''' </summary>
    Private Function ReflectInSaveElems(ByRef objTempNewParElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement

        Dim objTempNewElm As MSXML2.IXMLDOMElement = Nothing
        Dim objChDocVars As MSXML2.IXMLDOMNodeList
        Dim objDocVarElm As MSXML2.IXMLDOMElement
        Dim objDocVarElmIfElm As MSXML2.IXMLDOMElement
        Dim objDocVarElmIfSrElm As MSXML2.IXMLDOMElement
        Dim lngI As Long
        Dim strIfStmt As String = ""
        Dim strIfConn As String = ""

        ' Editable elements with a positive id, including the segment itself, count only when no
        ' ancestor area repeats.
        objChDocVars = mobjSegmElm.selectNodes("descendant-or-self::element" & _
                    "[@id>0 and @access='editable' and not(ancestor::area[@repeat[not(.='none')]])]")
        ' Returning Nothing here, for a repeatable segment or one without such elements, cuts the
        ' save output off for all its children.
        If objChDocVars.length = 0 _
                    Or Me.Repeatable() Then
            Exit Function
        End If
        objDocVarElmIfElm = objTempNewParElem
        With objChDocVars
            For lngI = 0 To objChDocVars.length - 1
                objDocVarElm = objChDocVars(lngI)
                strIfStmt = strIfStmt & strIfConn & "@id=" & objDocVarElm.getAttribute("id")
                ' Ids 3 and 7 give the test "@id=3 or @id=7"; the connector is set only after the
                ' first id.
                If lngI = 0 Then strIfConn = " or "
            Next
        End With
        ' The node is emitted only when the input holds at least one matching element.
        objDocVarElmIfSrElm = RpTransfer.rpU.InsertXSLIf(objDocVarElmIfElm, "element[" & strIfStmt & "]", False, Nothing)
        objTempNewElm = RpTransfer.rpU.InsertElm(objDocVarElmIfSrElm, Me.Name, False, Nothing, "", False)
        ' Areas produce only a wrapper; elements copy their value and are always marked changed.
        If Not Me.IsSegmentArea() Then
            objTempNewElm.setAttribute("changed", "true")
            If Me.DataType = "file" Then
                strIfStmt = "element[@id=" & Me.Id & "]/@source"
                ' File elements also get a source attribute taken from the input element's
                ' @source.
                RpTransfer.rpU.InsertXSLValueOf(RpTransfer.rpU.InsertXSLChooseAndWhen(RpTransfer.rpU.InsertXSLAttribute(objTempNewElm, "source", False), strIfStmt, True, False, "", "_"), strIfStmt, False)
            End If
            RpTransfer.rpU.InsertXSLValueOf(objTempNewElm, "element[@id=" & Me.Id & "]/@value", False)
        End If
        ' The returned node is the save parent for the children.
        ReflectInSaveElems = objTempNewElm
    End Function
    ''' <summary>
    ''' Builds the copy-as-new XSLT node for this segment, copying key, manual and value data from
    ''' the source document, and building a source reference for file and image values.
    ''' </summary>
    Private Function ReflectInAsNewTemp(ByRef objTempNewParElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement

        Dim objTempNewElm As MSXML2.IXMLDOMElement
        Dim objElmCldnrElm As MSXML2.IXMLDOMElement
        Dim objChScmNdsMdsElm As MSXML2.IXMLDOMElement
        Dim strFdkFork As String
        Dim strChgMd As String
        Dim blnIsItXCAdds As Boolean = False
        'IF IS ADDITION: EXTRA got add-type 'sign' and 'action' - in Declaration created elements to provide constructer-behaviour
        objElmCldnrElm = objTempNewParElem

        If Me.Repeatable Then
            If Me.Name = "addition" Then
                ' The x_common addition array also drops rows whose add_type__ is 'sign' or
                ' 'action'.
                blnIsItXCAdds = RpTransfer.rXdU.GetSegmentReferenceInDocument(mobjSegmElm) = "/x_common/addition"
            End If
            ' Repeatable segments loop over every source instance that is not marked deleted;
            ' inside the loop paths are relative to the current instance.
            objElmCldnrElm = RpTransfer.rpU.InsertXSLForEach(objElmCldnrElm, Me.GetAsCopyValRef(objElmCldnrElm, True) & "[" & IIf(blnIsItXCAdds, "add_type__!='sign' and add_type__!='action' and ", "") & "(@deleted!='true' or not(@deleted))]", False)
            objTempNewElm = RpTransfer.rpU.InsertElm(objElmCldnrElm, Me.Name, False, Nothing, "", False)
            ' The attribute value template renumbers copies by position, so the third copy gets
            ' "#01003".
            objTempNewElm.setAttribute("skey", "#0100{position()}")
            strFdkFork = "."
        Else
            objTempNewElm = RpTransfer.rpU.InsertElm(objElmCldnrElm, Me.Name, False, Nothing, "", False)
            ' Non-repeatable segments read their values through a path to the matching source
            ' node.
            strFdkFork = Me.GetAsCopyValRef(objTempNewElm, False)
        End If

        If Left(Me.Source, 7) = "count::" Then
            ' The manual flag is copied from the source node at transform time.
            objTempNewElm.setAttribute("manual", "{" & strFdkFork & "/@manual}")
        End If

        ' Key attributes are copied only for segments that are not read-only; select copies fdk,
        ' specify copies fsk, both copies both.
        If Not mobjSegmElm.getAttributeNode("select-node") Is Nothing _
                    And Me.Access <> "read-only" Then
            strChgMd = mobjSegmElm.getAttribute("select-node")
            If strChgMd = "select" Or strChgMd = "both" Then
                objTempNewElm.setAttribute("fdk", "{" & strFdkFork & "/@fdk}")
                objTempNewElm.setAttribute("change-key", "true")
            End If
            If strChgMd = "specify" Or strChgMd = "both" Then
                objTempNewElm.setAttribute("fsk", "{" & strFdkFork & "/@fsk}")
                objTempNewElm.setAttribute("change-key", "true")
            End If
        End If

        ' The reference element of x_common's addition gets a source attribute only for rows with
        ' add_type__='file'.
        If Me.IsSegmentElement _
                    And Me.Name = "reference" _
                    And RpTransfer.rpU.GetAttribute(mobjSegmElm.parentNode, "name") = "addition" _
                    And RpTransfer.rpU.GetAttribute(mobjSegmElm.parentNode.parentNode, "name") = "x_common" Then
            objElmCldnrElm = RpTransfer.rpU.InsertXSLIf(objTempNewElm, "add_type__='file'", False, Nothing)
            objChScmNdsMdsElm = RpTransfer.rpU.InsertXSLAttribute(objElmCldnrElm, "source", False)
            RpTransfer.rpU.InsertXSLValueOf(RpTransfer.rpU.InsertXSLIf(objChScmNdsMdsElm, "reference/@source", False, Nothing), "reference/@source", False)
            objElmCldnrElm = RpTransfer.rpU.InsertXSLIf(objChScmNdsMdsElm, "not(reference/@source)", False, Nothing)
            ' Without a source on the input, the reference is built as type, key from the
            ' grandparent's dkey, arrayid, arraykey from @skey and fieldid, joined by "~".
            RpTransfer.rpU.ApndTextNd(objElmCldnrElm, "type=" & RpTransfer.rXdU.GetDbOwnerDefName(mobjSegmElm, "") & "~key=")
            RpTransfer.rpU.InsertXSLValueOf(objElmCldnrElm, "../../@dkey", False)
            RpTransfer.rpU.ApndTextNd(objElmCldnrElm, "~arrayid=" & Me.DADId & "~arraykey=")
            RpTransfer.rpU.InsertXSLValueOf(objElmCldnrElm, "@skey", False)
            RpTransfer.rpU.ApndTextNd(objElmCldnrElm, "~fieldid=" & Me.DADFieldId)
        End If

        ' Image and file elements with a non-empty value get the same source attribute; here the
        ' key comes from the nearest ancestor with a dkey.
        If Me.IsSegmentElement _
                    And (Me.DTypePart0 = "imag" Or Me.DTypePart0 = "file") Then
            objElmCldnrElm = RpTransfer.rpU.InsertXSLIf(objTempNewElm, strFdkFork & "!=''", True, Nothing)
            objChScmNdsMdsElm = RpTransfer.rpU.InsertXSLAttribute(objElmCldnrElm, "source", False)
            RpTransfer.rpU.InsertXSLValueOf(RpTransfer.rpU.InsertXSLIf(objChScmNdsMdsElm, strFdkFork & "/@source", False, Nothing), strFdkFork & "/@source", False)
            objElmCldnrElm = RpTransfer.rpU.InsertXSLIf(objChScmNdsMdsElm, "not(" & strFdkFork & "/@source)", False, Nothing)
            RpTransfer.rpU.ApndTextNd(objElmCldnrElm, "type=" & RpTransfer.rXdU.GetDbOwnerDefName(mobjSegmElm, "") & "~key=")
            RpTransfer.rpU.InsertXSLValueOf(objElmCldnrElm, "ancestor::*[@dkey][1]/@dkey", False)
            RpTransfer.rpU.ApndTextNd(objElmCldnrElm, "~arrayid=" & Me.DADId)
            'If the parent node is also an element and has a DADField-Id then it's repeatable array so its DA-key must be concatenated 
            RpTransfer.rpU.ApndTextNd(objElmCldnrElm, "~fieldid=" & Me.DADFieldId)
            ' The arraykey part is added only when this segment or an enclosing area or element
            ' repeats, and it comes after fieldid.
            If mobjSegmElm.selectSingleNode("ancestor-or-self::*[@repeat[.!='none'] and (name()='area' or name()='element')][1]") IsNot Nothing Then
                RpTransfer.rpU.ApndTextNd(objElmCldnrElm, "~arraykey=")
                RpTransfer.rpU.InsertXSLValueOf(objElmCldnrElm, "@skey", False)
            End If
        End If

        If Me.IsSegmentElement Then
            ' Values are copied only for cloneable, non-auto-identity, editable, non-foreign
            ' elements; others stay empty in the copy.
            If Me.GetPropertyValue("disclonable") <> "true" _
                        And Me.GetPropertyValue("autoidentity") = "" _
                        And Me.Access <> "read-only" _
                        And RpTransfer.rpU.SubstrBefore(Me.Source, ":") <> "foreign" Then
                ' For image and file the changed flag is set only when a value exists, others are
                ' always flagged changed.
                If Me.DTypePart0 = "imag" Or Me.DTypePart0 = "file" Then
                    RpTransfer.rpU.InsertXSLAttribute(RpTransfer.rpU.InsertXSLIf(objTempNewElm, strFdkFork & "!=''", True, Nothing), "changed", False).text = "true"
                Else
                    objTempNewElm.setAttribute("changed", "true")
                End If
                RpTransfer.rpU.InsertXSLValueOf(objTempNewElm, strFdkFork, False)
            End If
        End If


        ReflectInAsNewTemp = objTempNewElm

    End Function

End Class
