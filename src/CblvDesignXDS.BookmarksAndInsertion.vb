' Builds toolbar state and navigation HTML for an XML definition designer, and edits the MSXML
' document held by mobjDat. Bookmarks are kept in an x-bookmark attribute and open tree folders in
' br-opened. EdtInsertTag checks a tag against the schema, chooses a parent, inserts the element,
' restores segment/substructure order, records the change and history step, creates initial
' children by calling itself, and can make the new element the displayed one. EdtCloneNode
' deep-copies an element and passes the copy to EdtInsertTag as a prepared element, so clones
' follow the same checks. Bookmark methods report failures through mstrErr, which RpError returns.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvDesignXDS

    Public ReadOnly Property ChgNdLst() As IXMLDOMNodeList
        Get
            ' Returns Nothing when the displayed-node check fails, because Exit Property leaves
            ' the default value.
            If Not CheckDisplNd() Then
                Exit Property
            End If
            With rpU
                ' Because of Option Compare Text, the setting matches "true" in any letter case.
                ' When it matches, only elements exactly three levels below an XDS/action child
                ' are returned, and only if they or a descendant carry x-chngs; otherwise every
                ' element at any depth that carries x-chngs itself.
                If .GetChildNdText(mobjDat.SettsElm, "window/other/@only-def-chngs") = "true" Then
                    ChgNdLst = mobjDat.SelectNodes( _
                            "/*/*[name()='XDS' or name()='action']/*/*/*[.//@x-chngs]", False)
                Else
                    ChgNdLst = mobjDat.SelectNodes( _
                         "/*/*[name()='XDS' or name()='action']//*[@x-chngs]", False)
                End If
            End With
        End Get
    End Property

    Public ReadOnly Property ToolBackwardVsbl() As Boolean
        Get
            ' Backward navigation is offered only once the current navigation code is above
            ' 1000000.
            If Me.mobjDat.NvgActualCode > 1000000 Then
                ToolBackwardVsbl = True
            End If
        End Get
    End Property

    Public ReadOnly Property ToolForwardVsbl() As Boolean
        Get
            ' Forward is offered while the current code is below the last recorded code, meaning
            ' steps were taken back.
            If Me.mobjDat.NvgActualCode < Me.mobjDat.NvgLastCode Then
                ToolForwardVsbl = True
            End If
        End Get
    End Property

    Public ReadOnly Property ToolUndoTitle() As String
        Get
            ' The tooltip is a localized prefix followed by the info attribute of the step that
            ' undo would revert.
            ToolUndoTitle = rpLang("CblvDesignXDS", 2, 3, 1, False, "", False) & _
                        rpU.GetAttribute(Me.mobjDat.ChngUndoStepElm, "info")
        End Get
    End Property

    Public ReadOnly Property ToolRedoTitle() As String
        Get
            ToolRedoTitle = rpLang("CblvDesignXDS", 2, 4, 1, False, "", False) & _
                        rpU.GetAttribute(Me.mobjDat.ChngRedoStepElm, "info")
        End Get
    End Property

    Public ReadOnly Property ToolUndoVsbl() As Boolean
        Get
            ' Undo is available while some recorded changes remain that have not been undone. For
            ' example, 5 changes with 2 undone gives 3, so undo is shown.
            If Me.mobjDat.ChngCount - Me.mobjDat.ChngUndoMove > 0 Then
                ToolUndoVsbl = True
            End If
        End Get
    End Property

    Public ReadOnly Property ToolRedoVsbl() As Boolean
        Get
            ' Any undone step can be redone, so a positive undo move count shows redo.
            If Me.mobjDat.ChngUndoMove > 0 Then
                ToolRedoVsbl = True
            End If
        End Get
    End Property

    Public ReadOnly Property XdsExistAnyUnsaved() As Boolean
        Get
            XdsExistAnyUnsaved = mobjDat.AnyUnsavedChange
        End Get
    End Property

    Public ReadOnly Property XdsNoDestinationNdLst(Optional ByVal blnOnlyChanged As Boolean = False) As MSXML2.IXMLDOMNodeList
        Get
            Return mobjDat.NoDestinationXdsNdLst(blnOnlyChanged)
        End Get
    End Property

    Public ReadOnly Property XdsNodeList(Optional ByVal blnOnlyChanged As Boolean = False) As MSXML2.IXMLDOMNodeList
        Get
            Return mobjDat.XdsNodeList(blnOnlyChanged)
        End Get
    End Property

    Public ReadOnly Property RpError() As String
        Get
            RpError = mstrErr
        End Get
    End Property

    Public Property DefReference() As String
        Get
            DefReference = mstrDefRef
        End Get
        Set(ByVal Value As String)
            mstrDefRef = Value
        End Set
    End Property

    Public Property OpenOnAdd() As Boolean
        Get
            OpenOnAdd = Me.mblnOpenOnAdd
        End Get
        Set(ByVal blnValue As Boolean)
            mblnOpenOnAdd = blnValue
        End Set
    End Property

    Public Function NvgGetDefListHtml(ByVal intWidth As Short) As String
        With rpU
            ' The width is written into the shared stylesheet DOM before the transform, so it also
            ' stays in place for later transforms of that stylesheet.
            .SetChildNdAttr(mobjDat.DefsStyleDom.documentElement, _
                    "*[@name='allTabWidth' and @select]", "select", intWidth, True)
        End With
        NvgGetDefListHtml = RpTransfer.TransformElem(mobjDat.DocumentElement, _
                                                        mobjDat.DefsStyleDom)
    End Function

    Public Function NvgGetDefHtml(ByRef strDefRef As String, _
                                    ByVal intWidth As Short) As String
        Dim objElm As IXMLDOMElement

        objElm = Me.NvgGetElemByRef(strDefRef)
        ' An unresolved reference yields a localized heading and paragraph instead of Nothing, so
        ' callers always receive displayable HTML.
        If objElm Is Nothing Then
            NvgGetDefHtml = "<H3>" & rpLang("CDatDesignedXDS", 4, 15, 1, False, "", False) & _
                "</H3><P>" & rpLang("CDatDesignedXDS", 4, 16, 1, False, "", False) & "</P>"
            Exit Function
        End If
        'create properly html code
        With rpU
            .SetChildNdAttr(Me.mobjDat.DefActStyleDom.documentElement, _
                    "*[@name='allTabWidth' and @select]", "select", intWidth, True)
        End With
        NvgGetDefHtml = RpTransfer.TransformElem(objElm, Me.mobjDat.DefActStyleDom)
    End Function

    Public Sub NvgSetAllFoldersHidden()
        Dim objNdLst As IXMLDOMNodeList
        Dim objElm As IXMLDOMElement

        ' Removing br-opened from every element in the document collapses the whole tree.
        objNdLst = Me.mobjDat.SelectNodes("//*[@br-opened]", False)
        For Each objElm In objNdLst
            objElm.removeAttribute("br-opened")
        Next
    End Sub

    Public Sub NvgSetAllFoldersShowen( _
                    Optional ByRef blnSingleDefPanel As Boolean = False)
        Dim objNdLst As IXMLDOMNodeList
        Dim objElm As IXMLDOMElement
        Dim objDefElm As IXMLDOMElement

        ' In single-panel mode, only elements that have child elements and lie within the
        ' definition owning the displayed element are opened. The call does nothing if that
        ' element has no owning definition.
        If blnSingleDefPanel Then
            objDefElm = rXdU.GetOwnerDefNode(Me.mobjDisplElm)
            If objDefElm Is Nothing Then
                Exit Sub
            End If
            objNdLst = objDefElm.selectNodes(".//*[*]")
            For Each objElm In objNdLst
                objElm.setAttribute("br-opened", "")
            Next
        Else
            ' Outside single-panel mode, the XDS elements and the two levels below them are
            ' opened; deeper levels keep their state.
            objNdLst = Me.mobjDat.SelectNodes("/*/XDS")
            For Each objElm In objNdLst
                objElm.setAttribute("br-opened", "")
            Next
            objNdLst = Me.mobjDat.SelectNodes("/*/XDS/*")
            For Each objElm In objNdLst
                objElm.setAttribute("br-opened", "")
            Next
            objNdLst = Me.mobjDat.SelectNodes("/*/XDS/*/*")
            For Each objElm In objNdLst
                objElm.setAttribute("br-opened", "")
            Next
        End If
    End Sub

    Public Function BkmBookByNdList(ByRef objNdLst As IXMLDOMNodeList) As Boolean
        Dim objElm As IXMLDOMElement

        mstrErr = ""

        ' An empty list sets an error and returns False. The result is True only if at least one
        ' element received a new bookmark; elements already bookmarked keep their existing type
        ' value.
        If objNdLst.length = 0 Then
            mstrErr = rpLang("CblvDesignXDS", 2, 5, 1, False, "", False)
            Exit Function
        End If
        For Each objElm In objNdLst
            If objElm.getAttributeNode("x-bookmark") Is Nothing Then
                BkmBookByNdList = True
                objElm.setAttribute("x-bookmark", "")
            End If
        Next
    End Function

    Public Function BkmBookElm(ByRef objElm As IXMLDOMElement, _
                                       Optional ByVal strBookType As String = "", _
                                       Optional ByVal blnUniqueType As Boolean = False) As Boolean
        Dim objNdLst As IXMLDOMNodeList
        Dim objTheElm As IXMLDOMElement

        mstrErr = ""

        If objElm Is Nothing Then
            Exit Function
        End If
        ' Re-booking with the same type is an error. For example, an element with x-bookmark=""
        ' booked again with the default "" fails, while booking it with "A" replaces the type.
        If Not objElm.getAttributeNode("x-bookmark") Is Nothing Then
            If objElm.getAttribute("x-bookmark") = strBookType Then
                mstrErr = rpLang("CblvDesignXDS", 2, 6, 1, False, "", False)
                Exit Function
            End If
        End If
        ' A unique type is first removed from every element below the second document level,
        ' objElm included, so afterwards exactly one element carries it.
        If blnUniqueType And strBookType <> "" Then
            objNdLst = objElm.selectNodes( _
                            "/*/*//*[@x-bookmark='" & strBookType & "']")
            For Each objTheElm In objNdLst
                objTheElm.removeAttribute("x-bookmark")
            Next
        End If
        objElm.setAttribute("x-bookmark", strBookType)
        BkmBookElm = True
    End Function

    Public Function BkmUnbookNdList(ByRef objNdLst As IXMLDOMNodeList) As Boolean
        Dim objElm As IXMLDOMElement

        mstrErr = ""

        ' A missing list is an error, but an empty list just returns False with no error. True
        ' means at least one bookmark was removed.
        If objNdLst Is Nothing Then
            mstrErr = rpLang("CblvDesignXDS", 2, 7, 1, False, "", False)
            Exit Function
        End If
        If objNdLst.length = 0 Then
            Exit Function
        End If
        For Each objElm In objNdLst
            If Not objElm.getAttributeNode("x-bookmark") Is Nothing Then
                BkmUnbookNdList = True
                objElm.removeAttribute("x-bookmark")
            End If
        Next
    End Function

    Public Function BkmUnbookElm(ByRef objElm As IXMLDOMElement) As Boolean

        If objElm Is Nothing Then
            Exit Function
        End If
        ' Returns True only when a bookmark existed and was removed.
        If objElm.getAttributeNode("x-bookmark") Is Nothing Then
            Exit Function
        End If
        objElm.removeAttribute("x-bookmark")
        BkmUnbookElm = True
    End Function

    Public Function EdtInsertTag(ByRef strName As String, _
                               Optional ByRef blnSkipShow As Boolean = False, _
                               Optional ByRef objIntoElm As IXMLDOMElement = Nothing, _
                               Optional ByRef intAtPosition As Short = 0, _
                               Optional ByRef blnSkipHistory As Boolean = False, _
                               Optional ByRef objNewElm As IXMLDOMElement = Nothing, _
                               Optional ByRef blnDoNotUseCurrent As Boolean = False) As IXMLDOMElement
        Dim objParElm As IXMLDOMElement
        Dim objTagSchmElm As IXMLDOMElement
        Dim objNdElm As IXMLDOMElement
        Dim objNdLst As IXMLDOMNodeList
        Dim objCloneSchmElm As IXMLDOMElement
        Dim objPosElm As IXMLDOMElement
        Dim phIdx As Short

        objParElm = Nothing
        EdtInsertTag = Nothing
        If IsNothing(objNewElm) Then
            objNewElm = Nothing
        End If
        ' A prepared element's own name overrides strName, and the caller sees the new name
        ' because strName is ByRef.
        If Not objNewElm Is Nothing Then
            strName = objNewElm.nodeName
        End If
        ' The tag is looked up by name three levels down in the schema document. An unknown tag
        ' shows a message and returns Nothing.
        objTagSchmElm = Me.mobjDat.SchemaDoc.selectSingleNode( _
                        "/*/*/*[name()='" & strName & "']")
        If objTagSchmElm Is Nothing Then
            MsgBox(rpLang("CblvDesignXDS", 2, 8, 1, False, "", False) & strName & _
                        rpLang("CblvDesignXDS", 2, 8, 2, False, "", False), , rpData.Caption)
            Exit Function
        End If
        ' Without an explicit target, blnDoNotUseCurrent forbids using the displayed element, so
        ' nothing is inserted and Nothing is returned.
        If objIntoElm Is Nothing And blnDoNotUseCurrent Then
            'selection does not deside
            GoTo ChooseElm
        End If
        'check selection
        If Not objIntoElm Is Nothing Then
            ' A rejected explicit target aborts the insert with a message; it does not fall back
            ' to the displayed element.
            If SchmPossibleAsParent(objIntoElm, objTagSchmElm, False) Then
                objParElm = objIntoElm
            Else
                MsgBox(rpLang("CblvDesignXDS", 2, 9, 1, False, "", False) & strName & _
                            rpLang("CblvDesignXDS", 2, 9, 2, False, "", False) & objIntoElm.nodeName & _
                            rpLang("CblvDesignXDS", 2, 9, 3, False, "", False), _
                      , rpData.Caption)
                GoTo ChooseElm
            End If
        Else
            If SchmPossibleAsParent(Me.mobjDisplElm, objTagSchmElm, False) Then
                objParElm = Me.mobjDisplElm
            Else
                ' The first ancestor in the returned list that the schema accepts as a parent is
                ' used.
                objNdLst = Me.mobjDisplElm.selectNodes("ancestor::*")
                For Each objNdElm In objNdLst
                    If SchmPossibleAsParent(objNdElm, objTagSchmElm, False) Then
                        objParElm = objNdElm
                        Exit For
                    End If
                Next objNdElm
            End If
        End If
        ' Fallback when no parent is found: search the XDS that contains the displayed element, or
        ' else the first XDS in the document. For each child-of entry of the tag (as element, or
        ' with no as), in order, the first descendant with that name becomes the parent.
        If objParElm Is Nothing Then 'does not decided by ancestors
            objNdElm = Me.mobjDisplElm.selectSingleNode( _
                        "ancestor-or-self::XDS")
            If objNdElm Is Nothing Then
                objNdElm = Me.mobjDat.DOM.selectSingleNode("/*/XDS")
                If objNdElm Is Nothing Then
                    MsgBox(rpLang("CblvDesignXDS", 2, 10, 1, False, "", False) & strName & _
                                rpLang("CblvDesignXDS", 2, 10, 2, False, "", False), , rpData.Caption)
                    GoTo ChooseElm
                End If
            End If
            objNdLst = objTagSchmElm.selectNodes("child-of[@as='element' or not(@as)]")
            For Each objCloneSchmElm In objNdLst
                objParElm = objNdElm.selectSingleNode( _
                            ".//*[name()='" & objCloneSchmElm.text & "']")
                If Not objParElm Is Nothing Then
                    Exit For
                End If
            Next objCloneSchmElm
        End If
        ' The element inserted into (or, with none found, the displayed one) must not be external.
        If SchmNotExternalDefinition(If(objParElm, Me.mobjDisplElm), True) Then
            ' No parent at all means a message only; nothing is inserted and Nothing is returned.
            If objParElm Is Nothing Then
                MsgBox(rpLang("CblvDesignXDS", 2, 11, 1, False, "", False) & strName & _
                        rpLang("CblvDesignXDS", 2, 11, 2, False, "", False), , rpData.Caption)
            Else
                ' A tag not marked multi may appear only once under its parent; a second one is
                ' refused before anything is changed.
                If rpU.GetAttribute(objTagSchmElm, "multi") <> "true" Then
                    'tag name must not be multiple, check if already exist
                    If rpU.HasReferedNode(objParElm, "*[name()='" & strName & "']") Then
                        MsgBox(rpLang("CblvDesignXDS", 3, 1, 1, False, "", False) & strName & _
                                rpLang("CblvDesignXDS", 3, 1, 2, False, "", False), , rpData.Caption)
                        GoTo ChooseElm
                    End If
                End If
                ' A prepared element, as from EdtCloneNode, is appended as is; otherwise a new
                ' empty element named strName is created.
                If Not objNewElm Is Nothing Then
                    'a prepare clone node inserted at the end
                    EdtInsertTag = objParElm.appendChild(objNewElm)
                Else
                    EdtInsertTag = rpU.InsertElm(objParElm, strName, False, Nothing, "", False)
                End If
                ' Under a definition element, parameter order is handled by CheckParametersOrder
                ' and intAtPosition is ignored.
                If SchmGetType(objParElm.nodeName, False) = "definition" Then
                    mobjSpecFuns.CheckParametersOrder(objParElm)
                Else
                    objNdLst = objParElm.selectNodes("./*")
                    ' intAtPosition is 1-based and counts the new element, which sits last. With 4
                    ' children including the new one, position 2 inserts it before the second
                    ' child. Positions of 0 or at least the child count leave it appended.
                    If intAtPosition > 0 And objNdLst.length > 1 _
                                         And intAtPosition < objNdLst.length Then
                        EdtInsertTag = objParElm.insertBefore(EdtInsertTag, _
                                                                 objNdLst(intAtPosition - 1))
                    End If
                    ' Restores the required order of segments and substructures, which may move
                    ' the new element and changes the reference returned.
                    EdtInsertTag = Me.EdtCheckSgmSubstructPosition(EdtInsertTag)
                End If
                Me.EdtSetDefVersChg(EdtInsertTag, False)
                mobjDat.ChngIncrementSgmCounter(EdtInsertTag)
                ' Initial children and attributes come from the schema and are added only to
                ' freshly created elements; a clone already carries its content.
                If objNewElm Is Nothing Then
                    'initial child nodes
                    objNdLst = objTagSchmElm.selectNodes("init-children/element")
                    For Each objCloneSchmElm In objNdLst
                        ' The recursive call inserts into the new element without showing it or
                        ' recording history, and stops at the first child that cannot be inserted.
                        If EdtInsertTag(objCloneSchmElm.text, True, EdtInsertTag, 0, True, Nothing, False) _
                                                 Is Nothing Then
                            Exit For
                        End If
                    Next objCloneSchmElm
                    objNdLst = objTagSchmElm.selectNodes("init-children/attribute")
                    For Each objPosElm In objNdLst
                        EdtInsertTag.setAttribute(objPosElm.text, "")
                    Next objPosElm
                End If
                ' The recorded position is 1-based among the element's siblings, taken after all
                ' reordering.
                phIdx = EdtInsertTag.selectNodes("preceding-sibling::*").length + 1
                If Not blnSkipHistory Then
                    mobjDat.ChngAddAStepElm("add", EdtInsertTag, "", "", 0, phIdx)
                End If
                If blnSkipShow = False Then
                    Me.mobjDisplElm = EdtInsertTag
                End If
            End If
        End If

    ChooseElm:
    End Function

    ''' <summary>
    ''' Keeps substructures before segments among siblings by moving the given element and returns
    ''' its final node.
    ''' </summary>
    Private Function EdtCheckSgmSubstructPosition(ByRef objNodeElm As IXMLDOMElement) As IXMLDOMElement
        Dim objParElm As IXMLDOMElement
        Dim objNewElm As IXMLDOMElement

        EdtCheckSgmSubstructPosition = objNodeElm
        If objNodeElm Is Nothing Then
            Exit Function
        End If
        objParElm = objNodeElm.parentNode
        Select Case SchmGetTypeByNd(EdtCheckSgmSubstructPosition, True)
            Case "substructure"
                'move before possible preceding segments
                objNewElm = EdtCheckSgmSubstructPosition.selectSingleNode("preceding-sibling::*[1]")
                Do While SchmGetTypeByNd(objNewElm, True) = "segment"
                    EdtCheckSgmSubstructPosition = objParElm.insertBefore(EdtCheckSgmSubstructPosition, objNewElm)
                    objNewElm = EdtCheckSgmSubstructPosition.selectSingleNode("preceding-sibling::*[1]")
                Loop
            Case "segment"
                'move element after the possible following substructure
                objNewElm = EdtCheckSgmSubstructPosition.selectSingleNode("following-sibling::*[1]")
                Do While SchmGetTypeByNd(objNewElm, True) = "substructure"
                    ' A segment is moved forward by placing each following substructure before it;
                    ' nextSibling then points back to the segment for the next check.
                    EdtCheckSgmSubstructPosition = objParElm.insertBefore(objNewElm, EdtCheckSgmSubstructPosition)
                    EdtCheckSgmSubstructPosition = EdtCheckSgmSubstructPosition.nextSibling
                    objNewElm = EdtCheckSgmSubstructPosition.selectSingleNode("following-sibling::*[1]")
                Loop
        End Select
    End Function

    Public Function EdtCloneNode(Optional ByRef objOrigElm As IXMLDOMElement = Nothing, _
                               Optional ByRef blnSkipShow As Boolean = False, _
                               Optional ByRef blnDoNotUseCurrent As Boolean = False) As Boolean
        Dim objNewElm As IXMLDOMElement
        Dim objNdLst As IXMLDOMNodeList
        Dim phIdx As Short

        If IsNothing(objOrigElm) Then
            objOrigElm = Nothing
        End If
        ' With no element given and the current one forbidden, nothing is cloned and False is
        ' returned.
        If objOrigElm Is Nothing And blnDoNotUseCurrent Then
            Exit Function
        End If
        If objOrigElm Is Nothing Then
            objOrigElm = mobjDisplElm
        End If
        If objOrigElm Is Nothing Then
            Exit Function
        End If
        ' External definitions are never cloned.
        If Not SchmNotExternalDefinition(objOrigElm, True) Then
            Exit Function
        End If
        objNewElm = objOrigElm.cloneNode(True)
        ' Only the clone's own nvg-ids and x- attributes are removed, such as its bookmark and
        ' change markers; descendants keep theirs.
        objNdLst = objNewElm.selectNodes("./@*[name()='nvg-ids' " & _
                             "or starts-with(name(),'x-')]")
        For phIdx = 0 To objNdLst.length - 1
            rpU.GetParentElement(objNdLst(phIdx)).removeAttributeNode( _
                        objNdLst(phIdx))
        Next
        ' Passing the original's preceding-sibling count plus 2 places the clone directly after
        ' the original. If the original is last, the position equals the child count, so the clone
        ' stays appended, which is also right after it.
        objNewElm = Me.EdtInsertTag("", blnSkipShow, objOrigElm.parentNode, _
                                objOrigElm.selectNodes("preceding-sibling::*").length + 2, _
                                False, objNewElm, False)
        ' Returns True when EdtInsertTag accepted and inserted the clone.
        If Not objNewElm Is Nothing Then
            EdtCloneNode = True
        End If
    End Function
End Class
