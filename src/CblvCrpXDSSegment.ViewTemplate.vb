Option Compare Text

Partial Friend Class CblvCrpXDSSegment

  '  object which is segment in the document content definition

  Public Sub ReflectInViewTmp(ByRef objParTempElm As MSXML2.IXMLDOMElement,
                          ByRef objFacingDocDefElm As MSXML2.IXMLDOMElement, ByRef strFacingDocName As String,
                          ByVal strParTmpMatch As String, ByRef blnSave As Boolean, ByRef strAbsParRef As String,
                          Optional ByRef objFacingParentElm As MSXML2.IXMLDOMElement = Nothing)

    'DESCRIPTION:
    'this can be a segment
    'or an area
    'this is a step in inserting segment information
    'into the ultimate view / definition of the view
    'the information about segments is stored in temp
    '  segments and inserted into the view
    'in the same session, information can be recorded
    ' in the segment in temp
    'when a next segment is found, the object knows whether
    ' there is information from a previous segment and inserts
    ' it in the view
    'ASSUMPTIONS:
    '- element in mobjSegElm is a segment
    '- the segment is the last segment 

    Dim strElmName As String = mobjSegmElm.nodeName

    'list of segments corresponding to selected segment in temp doc the one in replicdoc
    Dim objFacingSegmlist As MSXML2.IXMLDOMNodeList = Nothing

    ' This keeps the parent match, because strParTmpMatch is overwritten in each pass of the loop.
    Dim strXPathMatch As String = strParTmpMatch

    Dim objParViewTmpElm As MSXML2.IXMLDOMElement
    Dim objElmVtmp As MSXML2.IXMLDOMElement
    Dim objConSegmTmpElm As MSXML2.IXMLDOMElement
    Dim objSegmList As MSXML2.IXMLDOMNodeList
    Dim objConViewTmpElm As MSXML2.IXMLDOMElement
    Dim objSegmElm As MSXML2.IXMLDOMElement
    Dim objConSegm As CblvCrpXDSSegment
    Dim objFacingSegm As MSXML2.IXMLDOMElement

    Dim strRelSegmMatch As String
    Dim strFilterExpr As String
    Dim strRoleUserString As String = ""
    Dim astrArray() As String
    Dim strQnryRef As String = ""
    Dim astrQnryRefsSplit() As String = {}
    Dim astrQnryRefs() As String = {}

    ' objElmVtmp keeps the parent template element so that each pass can start from it again.
    objParViewTmpElm = objParTempElm
    objElmVtmp = objParTempElm

    'for each document in the set:
    'for each segment in the document
    '-add segment element in view template
    '  with repetition etc
    '  -for each area and for each child of the segment:
    '  add element in view template

    Dim blnSegmRepeatable As Boolean
    Dim blnFacingIsQnry As Boolean
    Dim strTmpTemplTextExpr As String
    Dim strViewOfST As String
    Dim strTmpTemplSelectExpr As String
    Dim astrEmbeddedDocName() As String
    Dim strSegmId As String
    Dim lngArI, lngSortI As Long

    'define expression for the view-of element in the replication document
    If blnSave Then
      'facing view-of name is the description (without "'"s) of the
      '  questionnaire segment within the questionnaire container in the
      '  facing document, preceded by the representation of the questionnaire document
      '  which is abbr(label). ("+"+abbr(lbl),0) should then be added before
      '  so that the select is always 1 level deeper than the questionnaire document.
      'e.g. concat("/content/homemake/seg_name",0)
      blnFacingIsQnry = (rpU.GetWordValue(Repetition, "questionnaire-by", False) <> "")
      strQnryRef = strAbsParRef + "/" + Name
      ' A questionnaire facing side is dropped when a facing segment with the same view-of has
      ' questionnaire-off:true in its repetition.
      If blnFacingIsQnry Then _
        blnFacingIsQnry = (objFacingDocDefElm.selectSingleNode("content//" & _
          mobjSegmElm.nodeName & "[@view-of='" & strQnryRef & _
          "' and contains(@repetition, 'questionnaire-off:true')]") Is Nothing)
      ' The ";" after strQnryRef keeps a longer sibling name with the same prefix from matching.
      ' In the other form, [1] applies per parent under "//", so several nodes can still be
      ' returned.
      strViewOfST = IIf(blnFacingIsQnry, "*[starts-with(@qnry-refs, '" & _
                        strQnryRef & ";')]", mobjSegmElm.nodeName & "[@view-of='" & _
                        strQnryRef & "'][1]")
      If objFacingParentElm Is Nothing Then
        objFacingSegmlist = objFacingDocDefElm.selectNodes("content//" & strViewOfST)
      Else
        objFacingSegmlist = objFacingParentElm.selectNodes(".//" & strViewOfST)
      End If
      ' With no facing segment, elements and repeatable segments produce nothing. Any other
      ' segment gets one empty entry, so its element is still created, but without content because
      ' strRelSegmMatch stays empty.
      If objFacingSegmlist.length = 0 Then
        If SegmentType = "element" Or Repeatable Then
          Exit Sub
        Else
          ReDim Preserve astrArray(0)
          ReDim Preserve astrQnryRefsSplit(0)
          astrArray(0) = ""
          astrQnryRefsSplit(0) = ""
        End If
      Else
        ' One entry per facing segment. The node name is appended to qnry-refs so that Split gives
        ' the path at 0, the attribute name at 1 and the node name at 2; index 2 is the node name
        ' only when qnry-refs holds exactly one ";".
        ReDim Preserve astrArray(objFacingSegmlist.length - 1)
        ReDim Preserve astrQnryRefsSplit(objFacingSegmlist.length - 1)
        For lngSortI = 0 To UBound(astrArray)
          astrArray(lngSortI) = "/document-set/" & strFacingDocName & _
             rXdU.GetSegmentReferenceInDocument(CType(objFacingSegmlist(lngSortI), MSXML2.IXMLDOMElement))
          astrQnryRefsSplit(lngSortI) = rpU.GetAttribute(CType(objFacingSegmlist(lngSortI), MSXML2.IXMLDOMElement),
                                                         "qnry-refs")
          If astrQnryRefsSplit(lngSortI) <> "" Then _
            astrQnryRefsSplit(lngSortI) = astrQnryRefsSplit(lngSortI) & ";" & objFacingSegmlist(lngSortI).nodeName
        Next
      End If
    Else
      'value is slightly different if a facing segment cannot be found
      '  then the segment would not be included in the replication scheme
      ReDim Preserve astrQnryRefsSplit(0)
      ' In view mode there is exactly one entry, built from this segment's own view-of and
      ' qnry-refs.
      astrQnryRefsSplit(0) = rpU.GetAttribute(mobjSegmElm, "qnry-refs")
      If astrQnryRefsSplit(0) <> "" Then astrQnryRefsSplit(0) = astrQnryRefsSplit(0) & ";" & strElmName
      ReDim Preserve astrArray(0)
      astrArray(0) = "/document-set/" & strFacingDocName & ViewOf
    End If

    For lngSortI = 0 To UBound(astrArray)
      If astrQnryRefsSplit(lngSortI) <> "" Then astrQnryRefs = astrQnryRefsSplit(lngSortI).Split(";"c)

      strTmpTemplTextExpr = ""
      ' These are reset for each facing segment because the repetition branch rebinds them to a
      ' new template.
      objParViewTmpElm = objElmVtmp
      strParTmpMatch = strXPathMatch 'doc-set/@id
      blnSegmRepeatable = Repeatable

      'make relative path match for template in the
      '  replication doc.
      'a match at segment level can be facing a plain match
      '  or one with selecting of a segment
      If astrArray(lngSortI) <> "" Then
        strRelSegmMatch = rpU.MakeRelPathFromAToB(strParTmpMatch, astrArray(lngSortI), False, False)
      Else
        'this is the case if the segment also occurs
        'in the master document for replication in the
        'view (the segment is therefore repeatable; this is
        'tested in the initial checks)
        ' Also, if a facing segment cannot be found then the
        ' match in strRelSegmMatch will be ""; therefore, use the
        ' found segment for the representation because the found segment
        ' is repeatable (this is checked in the initial checks)
        strRelSegmMatch = ""
      End If
      If astrQnryRefsSplit(lngSortI) <> "" Then
        ' The facing node name replaces this element's name and decides the area or element branch
        ' below.
        strElmName = astrQnryRefs(2)
        If blnSave Then
          blnSegmRepeatable = rXdU.IsSegmentRepeatable(CType(objFacingSegmlist(lngSortI), MSXML2.IXMLDOMElement))
        Else
          ' The view match first goes to the questionnaire document, filtered on the attribute
          ' named in qnry-refs equal to Name, and then down to the segment.
          strTmpTemplTextExpr = "/document-set/" & strFacingDocName & astrQnryRefs(0)
          strRelSegmMatch = rpU.MakeRelPathFromAToB(strTmpTemplTextExpr, astrArray(lngSortI), True, False)
          strRoleUserString = "[" & astrQnryRefs(1) & "='" & Name & "']"
          strRelSegmMatch = rpU.MakeRelPathFromAToB(strParTmpMatch, strTmpTemplTextExpr, False, True) & strRoleUserString & "/" & strRelSegmMatch
        End If
      End If
      If (Repeatable And blnSegmRepeatable) Then
        ' Exit Sub leaves the whole method, so later entries in astrArray are not processed
        ' either.
        If strRelSegmMatch = "" Then
          'if the match expression is empty, repetition is skipped
          'this is the case when nothing is found at the facing side,
          'or, for the save template, when data is repeated from the
          'tmp definition is stored in the temp instance
          Exit Sub
        End If
        'insert an apply templates in objParViewTmpElm
        '  and start a lower level template level (when appropriate)
        objConSegmTmpElm = rpU.InsertElm(objParViewTmpElm, "xsl:apply-templates", False, Nothing, "", False)

        ' In save mode the mode name uses the facing segment id, so the templates for different
        ' facing segments get different modes.
        strSegmId = Id
        If blnSave Then
          strSegmId = rpU.GetAttribute(CType(objFacingSegmlist(lngSortI), MSXML2.IXMLDOMElement), "id")
        End If
        'in the save template, any key will be changed if the content of another segment sequence changed; therefore,
        '  the key is added to the segm_id, because otherwise, the element/area
        '  would be combined with the element/area of the same other segment sequence
        'In the view template, the content of a segment sequence is selected
        '  based on select statements; the keys may be processed if they are
        '  used in a select statement.
        If Not blnSave And ViewOfFilter <> "" Then
          ' The view-of filter is only applied to view templates; save templates get no filter.
          strFilterExpr = "[" & rpU.TranslateExpressForXSLT(ViewOfFilter, "", "", "", "", ViewOf) & "]"
        Else
          strFilterExpr = ""
        End If
        objConSegmTmpElm.setAttribute("select", strRelSegmMatch & strFilterExpr)
        objConSegmTmpElm.setAttribute("mode", "id" & strSegmId)
        ' Repetition templates are added at the stylesheet root as top-level templates, not
        ' nested.
        objParViewTmpElm = rpU.InsertElm(objParViewTmpElm.ownerDocument.documentElement, _
                                         "xsl:template", False, Nothing, "", False)

        'the match is gotten from the doc-set attribute
        objParViewTmpElm.setAttribute("match", IIf(rpU.StartsWith(astrArray(lngSortI), "/document-set/"),
                                                   Mid(astrArray(lngSortI), 15), Mid(astrArray(lngSortI), 2)))
        objParViewTmpElm.setAttribute("mode", "id" & strSegmId)
        ' Inside the new template the facing segment is the context, so later paths are built from
        ' its absolute path and the match becomes ".".
        strParTmpMatch = astrArray(lngSortI)
        strRelSegmMatch = "."
      End If

      'create segment element
      objConSegmTmpElm = rpU.InsertElm(objParViewTmpElm, Name, False, Nothing, "", False)
      ' Children get this segment's absolute path as their parent reference unless the facing
      ' view-of replaces it below.
      strViewOfST = strQnryRef

      If strRelSegmMatch <> "" Then
        If Repeatable Then
          'the segment is also included in the Master document for replication
          'split the structure into its components
          'only the first ancestor container with multiplicity one or higher
          'will be part of the first part, the local structure will contain
          'the remaining ancestors and the segment itself
          If blnSave And blnFacingIsQnry And Not blnSegmRepeatable Then
            ' With initial="null" on the facing segment, the segment is only written when some
            ' descendant has @changed='true'.
            If rpU.GetAttribute(CType(objFacingSegmlist(lngSortI), MSXML2.IXMLDOMElement),
                                "initial") = "null" Then _
              objConSegmTmpElm = CType(rpU.InsertXSLIf(CType(objConSegmTmpElm.parentNode, MSXML2.IXMLDOMElement),
                                                       strRelSegmMatch & "//@changed[.='true']", False, objConSegmTmpElm) _
                                         .appendChild(objConSegmTmpElm), MSXML2.IXMLDOMElement)
            ' The skey attribute takes @qnry-key when it is not empty; the node after the returned
            ' xsl:when gets "#1", which is used otherwise.
            objConViewTmpElm = CType(rpU.InsertXSLChooseAndWhen _
              (rpU.InsertXSLAttribute(objConSegmTmpElm, "skey", False),
               strRelSegmMatch & "/@qnry-key[.!='']", True, False, "", ""), MSXML2.IXMLDOMElement)
            rpU.InsertXSLValueOf(objConViewTmpElm, strRelSegmMatch & "/@qnry-key", False)
            objConViewTmpElm.nextSibling.text = "#1"
          Else
            'previously was added only if not .blnSave --> 20121205 this is illogical, because
            '  a skey and deleted indicator are alwasy saved for each segment.
            objConSegmTmpElm.setAttribute("skey", "{@skey}")
            'a copy of the entire segment should be saved because otherwise delete indicator information
            '  would not be transferred
            rpU.InsertXSLValueOf(rpU.InsertXSLAttribute(rpU.InsertXSLIf(objConSegmTmpElm,
                                                                        "@deleted", False, Nothing), "deleted", False),
                                 "@deleted", False)
          End If
        End If

        If blnSave And blnFacingIsQnry Then
          strViewOfST = rpU.GetAttribute(CType(objFacingSegmlist(lngSortI), MSXML2.IXMLDOMElement), "view-of")
          If strElmName = "element" Then
            'data type of the section in the data set segment on the facing side
            MakeQnryNameSaveTempSegment(objConSegmTmpElm,
                                        CType(objFacingSegmlist(lngSortI), MSXML2.IXMLDOMElement), astrQnryRefs(1))
            strTmpTemplSelectExpr = rpU.MakeRelPathFromAToB(astrQnryRefs(0), strViewOfST, True, False)
            ' If no relative path results, the view-of without its last step is used; Substring(1)
            ' drops its first character, the leading "/".
            If strTmpTemplSelectExpr = "" Then
              strTmpTemplSelectExpr = rpU.RemoveLastStep(strViewOfST, "/").Substring(1)
            End If
            'replace refs by elm names
            astrEmbeddedDocName = Split(strTmpTemplSelectExpr, "/")
            For lngArI = 0 To UBound(astrEmbeddedDocName)
              'add elements at the current level (possibly XSL level)
              objConSegmTmpElm = CType(rpU.InsertElm _
                (objConSegmTmpElm, astrEmbeddedDocName(lngArI), False, Nothing, "", False), MSXML2.IXMLDOMElement)
            Next
          End If

        End If

        ' Values in braces are attribute value templates, so XSLT fills them from the matched
        ' segment.
        If HasSelectPossbltRegardlessOfAccess Then objConSegmTmpElm.setAttribute("fdk", "{" & strRelSegmMatch & "/@fdk}")
        If HasSpecifyPossbltRegardlessOfAccess Then objConSegmTmpElm.setAttribute("fsk", "{" & strRelSegmMatch & "/@fsk}")
        If (HasSelectPossibility Or HasSpecifyPossibility) And blnSave Then _
          objConSegmTmpElm.setAttribute("change-key", "{" & strRelSegmMatch & "/@change-key}")
        ' In view mode the key comes from @skey of the questionnaire-document entry matched above.
        If astrQnryRefsSplit(lngSortI) <> "" And Not blnSave Then _
          objConSegmTmpElm.setAttribute(CStr(IIf(Repeatable, "skey", "qnry-key")),
                                        "{" & rpU.MakeRelPathFromAToB(strParTmpMatch, strTmpTemplTextExpr, False, True) &
                                        strRoleUserString & "/@skey}")
      End If

      If strElmName = "area" Then
        'ignore the elements
        'that have rep-meta or rep-view (after stripping) set to "true"
        ' 20160427 There are 3 instances where meta elements are included in the definitions,
        '  doc_index, endorsement, mode. This is due to an experiment in 2002 with the llcad approach (100%+ definitions in the
        '  document definitions)
        objSegmList =
          mobjSegmElm.selectNodes(
            "./*[name()='element' or name()='area'][not(@rep-meta[.='true']) and not(@rep-view[.='true']) and not(@meta[.='true'])]")

        For Each objSegmElm In objSegmList
          objConSegm = New CblvCrpXDSSegment
          objConSegm.SetContent(objSegmElm)
          'use data in temp documents for the segment containers which are the
          '  same as the ones in the view template to insert data
          If blnSave And (blnFacingIsQnry Or Not objFacingParentElm Is Nothing) Then
            ' The facing segment becomes the child's facing parent, so the child searches only
            ' inside it.
            objFacingSegm = objFacingSegmlist(lngSortI)
          Else
            objFacingSegm = Nothing
          End If
          objConSegm.ReflectInViewTmp(objConSegmTmpElm, objFacingDocDefElm, _
                                      strFacingDocName, strParTmpMatch, blnSave, _
                                      strViewOfST, objFacingSegm)

          ' The first child error is copied into this segment and stops the remaining children.
          If objConSegm.RpError.Number <> 0 Then
            mobjError.AdoptContent(objConSegm.RpError)
            Exit Sub
          End If
        Next
        ' The questionnaire name is written after the children, which reuses the element at that
        ' path if one already exists.
        If blnSave And (blnFacingIsQnry Or Not objFacingParentElm Is Nothing) And astrQnryRefsSplit(lngSortI) <> "" Then
          MakeQnryNameSaveTempSegment(objConSegmTmpElm,
                                      CType(objFacingSegmlist(lngSortI), MSXML2.IXMLDOMElement), astrQnryRefs(1))

        End If
      Else 'element
        'condition added if segment tested
        If strRelSegmMatch <> "" Then
          'save temp segm and view temp definition
          If Left(Source, 5) = "count" Then
            If blnSave Then
              'manual indicator
              rpU.InsertXSLValueOf(rpU.InsertXSLAttribute(rpU.InsertXSLIf _
                (objConSegmTmpElm, strRelSegmMatch & _
                 "/@manual[.!='']", False, Nothing), "manual", False), _
                strRelSegmMatch & "/@manual", False)
            Else
              objConSegmTmpElm.setAttribute("manual", "{" & strRelSegmMatch & "/@manual}")
            End If
          End If

          '20090203 changed indicator is saved in seq of occurrence areas in
          '  the temp doc
          If blnSave Then objConSegmTmpElm.setAttribute("changed", _
                "{" & strRelSegmMatch & "/@changed}")

          'source indicator for a reference in a common addition, and for image and file data
          If blnSave And (Name = "reference" _
              And rpU.GetAttribute(CType(mobjSegmElm.parentNode, _
                  MSXML2.IXMLDOMElement), "name") = "addition" _
              And rpU.GetAttribute(CType(mobjSegmElm.parentNode.parentNode, MSXML2.IXMLDOMElement), _
                                   "name") = "x_common" Or DTypePart0 = "imag" Or DTypePart0 = "file") Then
            rpU.InsertXSLValueOf(rpU.InsertXSLAttribute(rpU.InsertXSLIf _
              (objConSegmTmpElm, strRelSegmMatch & "/@source", False, Nothing), "source", False), _
              strRelSegmMatch & "/@source", False)
          End If
          ' The value-of is appended after every xsl:attribute above, because XSLT only accepts
          ' attributes on an element before its child content is written.
          rpU.InsertXSLValueOf(objConSegmTmpElm, strRelSegmMatch, False)
        End If

      End If
    Next

  End Sub

  ''' <summary>
  ''' This finds or creates the element path strQnrySubRef under objSegmTmpElm, sets its text to the
  ''' facing segment's name and marks it changed="true".
  ''' </summary>
  Private Sub MakeQnryNameSaveTempSegment(ByRef objSegmTmpElm As MSXML2.IXMLDOMElement,
                                          ByRef objFacingSegmElm As MSXML2.IXMLDOMElement, ByRef strQnrySubRef As String)

    Dim objConSegmTmpElm As MSXML2.IXMLDOMElement
    Dim lngArrayI As Long
    Dim strArray() As String = Split(strQnrySubRef, "/")

    'data type of the section in the data set segment on the facing side
    Try
      ' An XPath that selectSingleNode rejects is treated the same as a missing node.
      objConSegmTmpElm = CType(objSegmTmpElm.selectSingleNode(strQnrySubRef),
                               MSXML2.IXMLDOMElement)
    Catch Exc As Exception
      objConSegmTmpElm = Nothing
    End Try
    If objConSegmTmpElm Is Nothing Then
      'add elements if not existing
      objConSegmTmpElm = objSegmTmpElm

      ' One nested element is created per "/" step, so "a/b" gives a with a child b.
      For lngArrayI = 0 To UBound(strArray)
        'add elements at the current level (possibly XSL level)
        objConSegmTmpElm = CType _
          (rpU.InsertElm _
             (objConSegmTmpElm, strArray(lngArrayI), False, Nothing, "", False), MSXML2.IXMLDOMElement)
      Next
    End If
    objConSegmTmpElm.text = rpU.GetAttribute(objFacingSegmElm, _
         "name")
    objConSegmTmpElm.setAttribute("changed", "true")
  End Sub

End Class
