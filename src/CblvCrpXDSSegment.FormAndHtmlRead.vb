Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class CblvCrpXDSSegment
	
	'The previous segm. on document
	
	'The temp. output structure ac element for reflection purpose
	
	'The temp. foxed documnet containing the final foxed form of document's xds info
	
	'The segment's xds element copy on temp. foxed doc
	
	
	'The class error object
	
	'Indicator if this segm. has a privious on its document.
	
	'The single parts of the full type of segments (sybtype ot etc.)
	'The Reflection segment level
   'Indicator if it is the first segment on form line area
	'(Do not set membership! Only Read)
	'Indicator if the segment occured on repeatable branch
	'(Do not set membership! Only Read)
	
	'Indicator if the doc reflection object has been set
	
	
	' ** Subroutine: SetRoleDocChecks
	'Purpose: Eliminates the db, lic, syst and exter checks not corresp.
	'         to the concerned role
	Sub SetRoleDocChecks(ByRef objRole As CblvCrpSingleRole)
		Dim objCbaReleSecs As MSXML2.IXMLDOMNodeList
		Dim objReleSec As MSXML2.IXMLDOMElement
		Dim strRelev As String
        Dim strSecNum As String
        objCbaReleSecs = mobjSegmElm.selectNodes("cba/check")
        For	Each objReleSec	In objCbaReleSecs
			With objReleSec
                strRelev = RpTransfer.rpU.GetAttribute(objReleSec, "release-level")
                strSecNum = RpTransfer.rpU.GetAttribute(objReleSec, "release-section")
                ' A check is kept only when the role's access is "none". Any other access value
                ' removes it.
                If (IdentifyAccesFor(objRole, strRelev, strSecNum, True)) <> "none" Then
                    .parentNode.removeChild(objReleSec)
				End If
			End With
		Next objReleSec 
	End Sub
	
	' ** Subroutine: SetRoleDocActions
	'Purpose: Eliminates the  main actions (with maximum extent of secrecy)
    '         corresp. to folowing actions (with smaller extents of secrecy)
    '         which are too weak for the conrned role's authorization
    Sub SetRoleDocActions(ByRef objRole As CblvCrpSingleRole)
        Dim objCbaReleSecs As MSXML2.IXMLDOMNodeList
        Dim objReleSec As MSXML2.IXMLDOMElement
        Dim strRelev As String
        Dim strSecNum As String
        Dim strAccRight As String
        objCbaReleSecs = mobjSegmElm.selectNodes("cba/action")
        For Each objReleSec In objCbaReleSecs
            With objReleSec
                strRelev = RpTransfer.rpU.GetAttribute(objReleSec, "secrecy-lev")  'get action extent
                strSecNum = RpTransfer.rpU.GetAttribute(objReleSec, "section") 'Added 23.08.07
                strAccRight = IdentifyAccesFor(objRole, strRelev, strSecNum, True)
                ' Unlike checks, an action is removed when access is "none". It is read from
                ' secrecy-lev and section, not from release-level and release-section.
                If strAccRight = "none" Then .parentNode.removeChild(objReleSec)
            End With
        Next objReleSec
    End Sub
	
	' ** Subroutine: SetRoleDocOutProcNds
	'Purpose: Eliminates the form output-process corresp.
	'         to folowing actions (with smaller extents of secrecy)
	'         which are too weak for the conrned role's authorization
    Sub SetRoleDocOutProcNds(ByRef objRole As CblvCrpSingleRole)
        Dim objCbaReleSecs As MSXML2.IXMLDOMNodeList
        Dim objReleSec As MSXML2.IXMLDOMElement
        Dim strRelev As String
        Dim strSecNum As String
        objCbaReleSecs = mobjSegmElm.selectNodes("form-output-process/node")
        For Each objReleSec In objCbaReleSecs
            With objReleSec
                strRelev = RpTransfer.rpU.GetAttribute(objReleSec, "release-level")
                strSecNum = RpTransfer.rpU.GetAttribute(objReleSec, "release-section")
                ' Same rule as for checks: a node is kept only when access is "none".
                If (IdentifyAccesFor(objRole, strRelev, strSecNum, True)) <> "none" Then
                    .parentNode.removeChild(objReleSec)
                End If
            End With
        Next objReleSec
    End Sub
	
	
	' ** Subroutine:  Sub SetDocDadAdminFilter(ByRef objRole As CblvCrpSingleRole, _
	'                                   ByRef objDAD As CdatDAD)
	'Purpose: constructs the adm-text condition on table column
	Sub SetDocDadAdminFilter(ByRef objRole As CblvCrpSingleRole, ByRef objDAD As CdatDAD, ByRef objVerDadDom As MSXML2.DOMDocument60)
        Dim strFilExpr As String = ""
        Dim strFilQuer As String = ""
        Dim strStoredQuer As String = ""

        Dim objAdmFilters As MSXML2.IXMLDOMNodeList
        Dim objAdmFilt As MSXML2.IXMLDOMElement
        Dim blnAllArrs As Boolean
        Dim objSelectStrNd As CblvCrpSelectNode

        Dim objArrBasCols As MSXML2.IXMLDOMNodeList
        Dim objArrBasCol As MSXML2.IXMLDOMElement
        Dim objFldOrVNewCol As MSXML2.IXMLDOMElement
        Dim strAliasParts() As String
        Dim strElemExpr As String
        Dim strFirstFieldXPath As String
        ' Segments with a ViewOf value never get an admin filter.
        If ViewOf <> "" Then Exit Sub 'Added 17.11.10

        objAdmFilters = mobjSegmElm.selectNodes("admin-filter[@filter-express[.!='']]")
        ' Only the first filter whose role access is "none" is used. Exit For skips the rest, so
        ' the order of the filters decides which one applies.
        For Each objAdmFilt In objAdmFilters
            With objAdmFilt
                'build filter expres. from the strings
                Select Case IdentifyAccesFor(objRole, .getAttribute("release-level"), .getAttribute("release-section"), True)
                    Case "none"
                        strFilExpr = RpTransfer.rpU.GetAttribute(objAdmFilt, "filter-express")
                        strFilQuer = RpTransfer.rpU.GetAttribute(objAdmFilt, "filter-query")
                        blnAllArrs = RpTransfer.rpU.ConvertToBoolean(RpTransfer.rpU.GetAttribute(objAdmFilt, "all-arrays"))
                        Exit For
                End Select
            End With
        Next
        ' No matching filter, or a matching filter with an empty expression, leaves the DAD
        ' unchanged.
        If strFilExpr = "" Then
            Exit Sub
        End If

        'assume now the attib set
        RpTransfer.rpU.SetAttrib(objDAD.SelectSingleNode(RpTransfer.rDdU.DadDocRef & "[@name='" & Name & "']"), _
                        "admin-filter", strFilExpr)
        'generate the filter values
        objSelectStrNd = New CblvCrpSelectNode
        strStoredQuer = strFilQuer
        ' Without all-arrays, only basic arrays at distance 0 get a filter.
        objArrBasCols = objDAD.SelectNodes(RpTransfer.rDdU.DadDocRef & "[@name='" & Name _
                                & "']/array[@basic = 'True'" & IIf(blnAllArrs, "", " and @distance = 0") & "]")
        For Each objArrBasCol In objArrBasCols
            'get array repr. string
            If objArrBasCol.getAttribute("distance") = "0" Then
                strFilQuer = strStoredQuer
                'get  col.-xpath
                strElemExpr = "/dp/" & (objArrBasCol.getAttribute("id") + "/p") _
                          & RpTransfer.rpU.GetAttribute(CType(objArrBasCol.selectSingleNode("field[@xds-id=0]"),  _
                                MSXML2.IXMLDOMElement), "xjoin")
            Else
                objFldOrVNewCol = objArrBasCol
                strElemExpr = ""
                strFirstFieldXPath = RpTransfer.rpU.GetAttribute(CType(objFldOrVNewCol.selectSingleNode("field[@xds-id=0]"),  _
                                                MSXML2.IXMLDOMElement), "xjoin")
                ' Walks the key-prev chain up to the distance-0 owner array, putting each id in
                ' front. For C (distance 2) with key-prev B and B's key-prev A, this gives "/B/C"
                ' and then "/dp/A/B/C/p" plus C's xjoin.
                While Not objFldOrVNewCol.getAttribute("distance") = "0"
                    strElemExpr = "/" & (objFldOrVNewCol.getAttribute("id") + strElemExpr)
                    'We assume that the array path starts, at max
                    'with the high level owner array!
                    objFldOrVNewCol = CType( _
                            objFldOrVNewCol.parentNode.selectSingleNode("array[@id='" _
                                    & RpTransfer.rpU.GetAttribute(objFldOrVNewCol, "key-prev") & "']"), MSXML2.IXMLDOMElement)
                    ' A broken key-prev link ends the whole routine, so this array and the ones
                    ' after it get no admin-select.
                    If objFldOrVNewCol Is Nothing Then Exit Sub
                End While
                strElemExpr = "/dp/" & (objFldOrVNewCol.getAttribute("id") + strElemExpr + "/p") _
                          & strFirstFieldXPath
                ' Nested arrays always build their own query. Distance-0 arrays start from the
                ' stored filter-query, and build their own query when it is empty.
                strFilQuer = ""
            End If
            If strFilQuer = "" Then
                'get te update cond from this expression
                strFilQuer = objSelectStrNd.PrepareSQLSelectStrBy(Name, _
                                            strElemExpr & ",key", strFilExpr, objVerDadDom, mobjSegmElm, True, True)
                ' On failure the error is copied and the loop stops. Arrays already handled keep
                ' the admin-select they were given.
                If objSelectStrNd.RpError.Number <> 0 Then
                    mobjError.AdoptContent(objSelectStrNd.RpError)
                    Exit Sub
                ElseIf strFilQuer <> "" Then 'replace the table alias by short alias!
                    ' The query must contain a '.', and the word just before the first '.' is
                    ' taken as the table alias. Every occurrence of that word is replaced by "tb",
                    ' e.g. "FROM t_doc d1 WHERE d1.x" gives "FROM t_doc tb WHERE tb.x".
                    strElemExpr = Mid(strFilQuer, 1, InStr(1, strFilQuer, ".", CompareMethod.Text) - 1)
                    strAliasParts = Split(strElemExpr, " ")
                    strElemExpr = strAliasParts(UBound(strAliasParts))
                    strFilQuer = Replace(strFilQuer, strElemExpr, "tb")
                End If
            End If
            objArrBasCol.setAttribute("admin-select", strFilQuer)
        Next objArrBasCol
    End Sub
	
	' ** Function: ReflectInForm
	'Purpose: Reflected the DE specific data of segm. into the form doc
	Function ReflectInForm(ByRef intParentLevel As Short, ByRef objDocument As CblvCrpDocEnclosure, ByRef blnExistPrevSegm As Boolean, ByRef blnOnRepBrn As Boolean, ByRef objReadTempParElem As MSXML2.IXMLDOMElement, ByRef strParentEditIf As String, Optional ByRef objPreviousSegment As CblvCrpXDSSegment = Nothing) As Boolean
		Dim lngSegmWidth As Long
		Dim strSelSpecScr As String
		
		' Returns False, with nothing reflected, until the reflection object has been set.
		If Not mblnWasSet Then Exit Function
		strSelSpecScr = ""
		mobjPreviousSegment = objPreviousSegment
		mblnExistPreviousSegment = blnExistPrevSegm
		
		
		' MaxDeep tracks the deepest segment level seen in the document.
		SegmentLevel = CShort(intParentLevel + 1)
		mobjDocument = objDocument
		If objDocument.MaxDeep < mintSegmentLevel Then
			objDocument.MaxDeep = mintSegmentLevel
		End If
		
		mobjReadTempParElem = objReadTempParElem
		mblnOnRepBrn = blnOnRepBrn
		'Exit if the segment is invalid!
		If Not IsSegmentValid() Then Exit Function
		If SegmentType = "text" Then
			mobjReadTempParElem = objReadTempParElem
			InsertTextSegmNd(objReadTempParElem)
			' id of the  bloc containing text
			SetFormLangNodes("content", "lg_" & RpTransfer.rpU.GetAttribute(CType(mobjSegmElm.parentNode, MSXML2.IXMLDOMElement), "id") & "_" & Name & "_cont", "", False)
			ReflectInForm = True
		Else
			If Not InTableArea And SegmentType = "element" Then
				CheckFTypeParts()
				lngSegmWidth = GetFieldWidth(mobjSegmElm, mstrFTypeParts)
				If HasSelectButton Then
					' Button widths: select adds 106, open 80, specify 82.
					lngSegmWidth = lngSegmWidth + 85 + 16 + 5
				End If

				If HasOpenButton Then
					lngSegmWidth = lngSegmWidth + 75 + 5
				End If

				If HasSpecifyButton Then
					lngSegmWidth = lngSegmWidth + 77 + 5
				End If
				If Not FirstOnLine Then
                    ' A segment that follows on the same line adds 60, plus 4 per label character,
                    ' plus 30. A width of 100 with a 10-character label gives 230.
                    lngSegmWidth = 60 + Len(Label) * 4 + lngSegmWidth + 30
                    ' If the segment does not fit within FormWidthSett, it wraps and starts a new
                    ' line.
                    If RpTransfer.rpCreatingPgs.FormWidthSett < RpTransfer.rpCreatingPgs.FormLineWidth + lngSegmWidth Then
                        RpTransfer.rpCreatingPgs.FormLineWidth = 0
                        mblnFirstOnLine = True
                    Else
                        RpTransfer.rpCreatingPgs.FormLineWidth = RpTransfer.rpCreatingPgs.FormLineWidth + lngSegmWidth
                    End If
				End If
                If FirstOnLine Then
                    ' A line start sets the width to 70 + 35 per level + segment width + 30. At
                    ' level 2 with width 230 this is 400. After a wrap, the width already includes
                    ' the label allowance.
                    RpTransfer.rpCreatingPgs.FormLineWidth = 70 + (mintSegmentLevel * 35) + lngSegmWidth + 30
                End If
            Else
                ' Table areas and non-element segments reset the line width, so layout does not
                ' carry across them.
                RpTransfer.rpCreatingPgs.FormLineWidth = 0
            End If
            SetFormLangNodes("label", "lg_" & Id & "_lbl", "", False)
            SetFormLangNodes("descr", "lg_" & Id & "_dsc", "", False)
            ' mobjReadTempParElem is replaced by the element returned for this segment before any
            ' area children are reflected.
            mobjReadTempParElem = ReflectInHTMLRead(objReadTempParElem, strParentEditIf)
            strSelSpecScr = strSelSpecScr & CreateScrForSelSpcNd()
            If SegmentType = "area" Then
                ' If the children fail, the function returns False and this segment's scripts are
                ' not added to FormScripts.
                If Not ReflectAreaChildrenInForm() Then
                    Exit Function
                End If
            End If
            If IsItTableFaceArea Then
                InsertConnerNode(mobjReadTempParElem)
                InsertSelSpNdButts(mobjReadTempParElem)
                InsertActButtons(mobjReadTempParElem)
            End If
            objDocument.FormScripts = objDocument.FormScripts & strSelSpecScr
            ReflectInForm = True
        End If
    End Function
	
	' ** Function: ReflectInHTMLRead
    'Purpose: Selects respectively to the segments repetition case
    '         the appropr. reflection function for HTML read of the form XML doc
    Private Function ReflectInHTMLRead(ByRef objParACElm As MSXML2.IXMLDOMElement, ByRef strParentEditIf As String) As MSXML2.IXMLDOMElement
        ' Repeatable and on a repeat branch gives a repeat on repeat. Repeatable only gives the
        ' first repeat. On a repeat branch only gives a non-repeatable element on a repeat branch.
        ' Neither gives the plain case.
        If (Not Repeatable And Not mblnOnRepBrn) Then 'The none repeatable elem.
            ReflectInHTMLRead = HTMLReadForNoneRepeat(objParACElm, strParentEditIf)
        ElseIf (Repeatable And mblnOnRepBrn) Then '2nd+ Repeats
            ReflectInHTMLRead = HTMLReadForRepeatOnRepeat(objParACElm, strParentEditIf)
        ElseIf Repeatable Then '1-st repeat.  01.11.04
            ReflectInHTMLRead = HTMLReadForFirstRepeat(objParACElm, strParentEditIf)
        Else
            ReflectInHTMLRead = HTMLReadForNoneRpOnRepeat(objParACElm, strParentEditIf)
        End If
	End Function
	
	' ** Function: HTMLReadNoneRep
	'Purpose: Inserts the SQL read struct. for none repeatable elam.
    Private Function HTMLReadForNoneRepeat(ByRef objParACElm As MSXML2.IXMLDOMElement, ByRef strParentEditIf As String) As MSXML2.IXMLDOMElement
        Dim objCoverElm As MSXML2.IXMLDOMElement
        Dim objTagElm As MSXML2.IXMLDOMElement

        Dim objParReadCallElem As MSXML2.IXMLDOMElement = Nothing


        ' With SbeManager there is no apply-templates call. objParReadCallElem stays Nothing, and
        ' the edit-if, appear-if and front-break steps are skipped.
        If Not SbeManager Then
            objParReadCallElem = RpTransfer.rpU.InsertElm(objParACElm, "xsl:apply-templates", False, Nothing, "", False)
            objParReadCallElem.setAttribute("select", Name)
        End If

        ' The template is added at the stylesheet root and matched by absolute path, not nested
        ' under the caller.
        objTagElm = RpTransfer.rpU.InsertRootChElm(objParACElm, "xsl:template")
        objTagElm.setAttribute("match", "/document-set/" & OwnDocName & NameWay)
        If Not SbeManager Then InsertEditIfArg(strParentEditIf, objParReadCallElem, objTagElm)
        objCoverElm = InsertCoverElem(objTagElm, False, False)
        If Not SbeManager Then objCoverElm = InsertAproposAppearIfNode(objCoverElm, False, False, False)
        'Now the appropriate variable case lines
        If Not SbeManager Then InsertAproposFrontBreak(objCoverElm)
        Select Case SegmentType
            Case "area"
                InsertAreaHdNodes(objCoverElm)
            Case "element"
                InsertElemNodes(objCoverElm, strParentEditIf)
            Case "text"
        End Select
        'Now adds the ch-hidd common case call
        HTMLReadForNoneRepeat = InsertChhiddHTMLReadForArea(objCoverElm, False)
    End Function
	
	' ** Function: HTMLReadFirstRep
	'Purpose: inserts the SQL read struct. for first repeatable elam.
	Private Function HTMLReadForFirstRepeat(ByRef objParACElm As MSXML2.IXMLDOMElement, ByRef strParentEditIf As String) As MSXML2.IXMLDOMElement
        Dim objParReadCallElem As MSXML2.IXMLDOMElement
        Dim objTagElm As MSXML2.IXMLDOMElement
        Dim objCoverElm As MSXML2.IXMLDOMElement

        objParReadCallElem = AddParReadCallForRep(objParACElm, False, strParentEditIf)
        objTagElm = RpTransfer.rpU.InsertRootChElm(objParACElm, "xsl:template")
        objTagElm.setAttribute("match", "/document-set/" & OwnDocName & NameWay)
        ' parCall defaults to 'no' when the template is reached without that parameter.
        RpTransfer.rpU.InsertXSLParam(objTagElm, "parCall", "'no'", False, False)
        InsertEditIfArg(strParentEditIf, objParReadCallElem, objTagElm)

        InsertRPosVar(objTagElm)
        objCoverElm = InsertCoverElem(objTagElm, False, False)
        objCoverElm = InsertAproposAppearIfNode(objCoverElm, False, False, False)
        'Now the appropriate variable case lines
        InsertAproposFrontBreak(objCoverElm)
        Select Case SegmentType
            Case "area"
                ' Table-face areas get no header nodes here. ReflectInForm adds their corner node
                ' and buttons instead.
                If Not IsItTableFaceArea Then
                    InsertAreaHdNodes(objCoverElm)
                End If
            Case "element"
                InsertElemNodes(objCoverElm, strParentEditIf)
            Case "text"
        End Select
        'Now adds the ch-hidd common case call
        HTMLReadForFirstRepeat = InsertChhiddHTMLReadForArea(objCoverElm, False)
	End Function
	
	' ** Function: HTMLReadNoneRpOnRep
	'Purpose: Inserts the SQL read struct. for none repeatable elem. placed
    '         em. on repeat. branch
    Private Function HTMLReadForNoneRpOnRepeat(ByRef objParACElm As MSXML2.IXMLDOMElement, ByRef strParentEditIf As String) As MSXML2.IXMLDOMElement
        Dim objCoverElm As MSXML2.IXMLDOMElement
        Dim objTagElm As MSXML2.IXMLDOMElement


        Dim objParReadCallElem As MSXML2.IXMLDOMElement = Nothing

        If Not SbeManager Then
            'Does an universal SQL select node set fetch
            objParReadCallElem = RpTransfer.rpU.InsertElm(objParACElm, "xsl:apply-templates", False, Nothing, "", False)
            objParReadCallElem.setAttribute("select", Name)
            ' Passes the current branch on as parBrn. The template falls back to $startParBrn when
            ' none is given.
            RpTransfer.rpU.InsertXSLWithParam(objParReadCallElem, "parBrn", "$segBrn", False, False)
        End If
        'create the reading template
        objTagElm = RpTransfer.rpU.InsertRootChElm(objParACElm, "xsl:template")
        objTagElm.setAttribute("match", "/document-set/" & OwnDocName & NameWay)
        RpTransfer.rpU.InsertXSLParam(objTagElm, "parBrn", "$startParBrn", False, False)
        If Not SbeManager Then InsertEditIfArg(strParentEditIf, objParReadCallElem, objTagElm)

        objCoverElm = InsertCoverElem(objTagElm, False, False)
        'Now the appropriate variable case lines According to the different seg. types
        objCoverElm = InsertAproposAppearIfNode(objCoverElm, False, False, False)
        InsertAproposFrontBreak(objCoverElm)
        Select Case SegmentType
            Case "area"
                InsertAreaHdNodes(objCoverElm)
            Case "element"
                InsertElemNodes(objCoverElm, strParentEditIf)
            Case "text"
        End Select
        'Now adds the ch-hidd common case call
        HTMLReadForNoneRpOnRepeat = InsertChhiddHTMLReadForArea(objCoverElm, True)
    End Function

	' * Function HTMLReadForRepeatOnRepeat
	'Purpose: Inserts the SQL read struct. for repeatable elam. placed
    '         on repeat. branch
    Private Function HTMLReadForRepeatOnRepeat(ByRef objParACElm As MSXML2.IXMLDOMElement, ByRef strParentEditIf As String) As MSXML2.IXMLDOMElement
        Dim objParReadCallElem As MSXML2.IXMLDOMElement
        Dim objTagElm As MSXML2.IXMLDOMElement
        Dim objCoverElm As MSXML2.IXMLDOMElement

        'Add the call to the read temp. of the segment
        objParReadCallElem = AddParReadCallForRep(objParACElm, True, strParentEditIf)
        'Create the reading template
        objTagElm = RpTransfer.rpU.InsertRootChElm(objParACElm, "xsl:template")
        objTagElm.setAttribute("match", "/document-set/" & OwnDocName & NameWay)
        RpTransfer.rpU.InsertXSLParam(objTagElm, "parBrn", "$startParBrn", False, False)
        InsertEditIfArg(strParentEditIf, objParReadCallElem, objTagElm)

        InsertRPosVar(objTagElm)
        objCoverElm = InsertCoverElem(objTagElm, False, False)
        objCoverElm = InsertAproposAppearIfNode(objCoverElm, False, False, False)
        'Now the appropriate variable case lines
        InsertAproposFrontBreak(objCoverElm)
        Select Case SegmentType
            Case "area"
                If Not IsItTableFaceArea Then
                    InsertAreaHdNodes(objCoverElm)
                End If
            Case "element"
                InsertElemNodes(objCoverElm, strParentEditIf)
            Case "text"
        End Select
        'Now adds the ch-hidd common case call
        HTMLReadForRepeatOnRepeat = InsertChhiddHTMLReadForArea(objCoverElm, True)
    End Function

    '* Function: GetRepeatFilter
    '* Purpose: return the  string of repeat filter for array copies view
    Private Function GetRepeatFilter() As String
        Dim strFilter As String

        strFilter = RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(mobjSegmElm, "repeat-behaviour"), _
                    "filter", False)
        ' With no filter word this returns Nothing, which concatenates as an empty string.
        ' Otherwise the result is a bracketed XPath predicate.
        If strFilter = "" Then Exit Function
        Return "[" & TranslateExpressForXSLT(strFilter, RpTransfer.rXdU.GetOwnerDefName(mobjSegmElm, ""), "", "", RpTransfer.rXdU.GetSegmentReferenceInDocument(mobjSegmElm)) _
                    & "]"

    End Function
	
End Class
