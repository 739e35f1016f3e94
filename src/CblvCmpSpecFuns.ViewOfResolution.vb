' Resolves which segment of a named database document a view segment is a view of. It writes the
' resolved reference back onto the view element and copies source-related attributes from the
' database segment onto it. GetDbSegmentByViewOf does the lookup: it either reuses a reference
' written by an earlier call, or finds an anchor under the database document's services, completes
' that anchor when needed, and follows its xtake-from-way into content. It then calls
' PrepareSourceByXSrcWay to rebuild the view's source from its xsource-way, and it reports
' failures through mobjError. Option Compare Text makes every "=" and "<>" string test here
' case-insensitive, including the "x_common", "count", "own" and "true" checks.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class CblvCmpSpecFuns

    ''' <summary>
    ''' Returns the content segment of strDBDocName that objSegmElem views, or Nothing on failure.
    ''' As side effects it writes xwritten-view-of and view-of on objSegmElem and adopts source
    ''' attributes from the found segment.
    ''' </summary>
    Function GetDbSegmentByViewOf(ByRef objSegmElem As MSXML2.IXMLDOMElement, ByRef strDBDocName As String) As MSXML2.IXMLDOMElement
        Dim strViewOf As String = ""
        Dim elemDbAnchor As MSXML2.IXMLDOMElement
        Dim elemDB As MSXML2.IXMLDOMElement
        Dim sourceArr() As String
        Dim strErrDescr As String = ""
        Dim child As _CblvCmpChild
        Dim sXref As String
        Dim blnHasToBeComplete As Boolean

        GetDbSegmentByViewOf = Nothing

        ' An empty document name returns Nothing without filling mobjError.
        If strDBDocName = "" Then
            Exit Function
        End If
        ' An xwritten-view-of attribute, even an empty one, marks a segment resolved by an earlier
        ' call. This branch prefers view-of and falls back to xwritten-view-of, and on success
        ' returns without touching source attributes. No handler is active yet, so a runtime error
        ' here goes to the caller.
        If Not (objSegmElem.getAttributeNode("xwritten-view-of") Is Nothing) Then
            Dim strDbViewOfVal As String
            strDbViewOfVal = rpU.GetAttribute(objSegmElem, "view-of")
            If strDbViewOfVal = "" Then
                strDbViewOfVal = rpU.GetAttribute(objSegmElem, "xwritten-view-of")
            End If
            GetDbSegmentByViewOf = objSegmElem.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strDBDocName & "']/content" & rXdU.ConvertReferenceToXDSPath(strDbViewOfVal, False, False))
            If GetDbSegmentByViewOf Is Nothing Then
                strErrDescr = "" & rpLang("CblvCmpSpecFuns", 43, 3, 1, False, "", False) & strDbViewOfVal & rpLang("CblvCmpSpecFuns", 43, 3, 2, False, "", False) & strDBDocName & rpLang("CblvCmpSpecFuns", 43, 3, 3, False, "", False) & ""
                GoTo ErrorHandler
            Else
                Exit Function
            End If
        End If

        ' From here on, runtime errors jump to ErrorHandler, which keeps strErrDescr when a
        ' message was prepared. Each message below is therefore set just before the steps it
        ' describes.
        On Error GoTo ErrorHandler

        elemDB = rXdU.GetDocElemByName(strDBDocName, objSegmElem, False, "")
        ' Without a view-of there are two cases. Under an area, the same-named child is sought
        ' beneath the parent's written view-of path. Otherwise a top-level services area carrying
        ' the segment's own name is sought. strViewOf is set only in that second case.
        If Trim(rXdU.GetNoColonsViewOf(objSegmElem)) = "" Then
            If objSegmElem.parentNode.nodeName = "area" Then
                elemDbAnchor = elemDB.selectSingleNode("./services" & rXdU.ConvertReferenceToXDSPath(rpU.GetAttribute(objSegmElem.parentNode, "xwritten-view-of"), False, False) & "/*[@name='" & rpU.GetAttribute(objSegmElem, "name") & "']")
            Else
                strViewOf = rpU.GetAttribute(objSegmElem, "name")
                elemDbAnchor = elemDB.selectSingleNode("./services/area[@name='" & strViewOf & "']")
            End If
        Else
            elemDbAnchor = elemDB.selectSingleNode("./services" & rXdU.ConvertReferenceToXDSPath(rXdU.GetNoColonsViewOf(objSegmElem), False, False))
        End If

        ' Segments named x_common, or whose parent or grandparent is x_common, skip the anchor and
        ' are matched by their own position in the content.
        If strViewOf <> "x_common" And rpU.GetAttribute(objSegmElem.parentNode, "name") <> "x_common" And rpU.GetAttribute(objSegmElem.parentNode.parentNode, "name") <> "x_common" Then
            If elemDbAnchor Is Nothing Then
                sourceArr = Split(rpU.GetAttribute(objSegmElem.parentNode, "source"), ":")
                ' An extra line is added when the parent's source starts with initial or foreign.
                ' For example, "foreign:abc" splits to ["foreign","abc"], so item 0 is "foreign".
                strErrDescr = "" & rpLang("CblvCmpSpecFuns", 43, 4, 1, False, "", False) & strDBDocName & rpLang("CblvCmpSpecFuns", 43, 4, 2, False, "", False) & IIf(rpU.GetArrItemText(sourceArr, 0) = "initial" Or rpU.GetArrItemText(sourceArr, 0) = "foreign", vbNewLine & rpLang("CblvCmpSpecFuns", 43, 4, 3, False, "", False), "")
                GoTo ErrorHandler
            End If
            ' The anchor must be the same kind of element as the view, for example area to area.
            If objSegmElem.nodeName <> elemDbAnchor.nodeName Then
                strErrDescr = "" & rpLang("CblvCmpSpecFuns", 43, 5, 1, False, "", False) & ""
                GoTo ErrorHandler
            End If
            ' Written before the content lookup, so the next call on this element takes the early
            ' branch above.
            objSegmElem.setAttribute("xwritten-view-of", rXdU.GetSegmentReferenceInDocument(elemDbAnchor))
            sXref = rpU.GetAttribute(elemDbAnchor, "xtake-from-way")
            ' Prepared here so that any failure while completing the anchor reports the anchor's
            ' path and the document name.
            strErrDescr = "" & rpLang("CblvCmpSpecFuns", 43, 6, 1, False, "", False) & "" & rXdU.GetSegmentWayInDocument(elemDbAnchor) & "" & rpLang("CblvCmpSpecFuns", 43, 6, 2, False, "", False) & "" & strDBDocName & "" & rpLang("CblvCmpSpecFuns", 43, 6, 3, False, "", False) & ""
            ' An anchor with no xtake-from-way is wrapped in a compile object of its kind and
            ' completed in "service" mode, after which the attribute is read again. An unknown
            ' kind, an incomplete result or a still-empty value all go to ErrorHandler.
            If sXref = "" Then
                If elemDbAnchor.nodeName = "area" Then
                    child = New CblvCmpArea
                ElseIf elemDbAnchor.nodeName = "action" Then
                    child = New CblvCmpAction
                ElseIf elemDbAnchor.nodeName = "element" Then
                    child = New CblvCmpElement
                ElseIf elemDbAnchor.nodeName = "text" Then
                    child = New CblvCmpText
                Else
                    GoTo ErrorHandler
                End If
                child.SetEl(elemDbAnchor)
                child.Complete("service", "")
                If Not child.IsComplete Then
                    GoTo ErrorHandler
                End If
                sXref = rpU.GetAttribute(elemDbAnchor, "xtake-from-way")
                If sXref = "" Then
                    GoTo ErrorHandler
                End If
            End If
            ' xtake-from-way is a path relative to the database document's content node.
            GetDbSegmentByViewOf = elemDB.selectSingleNode("content" & sXref)

        Else
            ' The x_common case uses the view's own path in the document. Setting xwritten-view-of
            ' to an empty string still creates the attribute, so a later call takes the early
            ' branch through view-of.
            GetDbSegmentByViewOf = elemDB.selectSingleNode("content" & rXdU.GetSegmentWayInDocument(objSegmElem))
            objSegmElem.setAttribute("xwritten-view-of", "")
            blnHasToBeComplete = True

        End If

        If GetDbSegmentByViewOf Is Nothing Then
            GoTo ErrorHandler
        End If
        ' Covers failures in the attribute copying that follows.
        strErrDescr = "" & rpLang("CblvCmpSpecFuns", 43, 7, 1, False, "", False) & rXdU.GetSegmentReferenceInDocument(GetDbSegmentByViewOf) & rpLang("CblvCmpSpecFuns", 43, 7, 2, False, "", False)
        ' view-of is replaced by the canonical reference of the segment actually found.
        objSegmElem.setAttribute("view-of", rXdU.GetSegmentReferenceInDocument(GetDbSegmentByViewOf))

        'If the XDS element has the "count()" value of the "source" attribute or the "own::" value and the view element has another value in that attribute AND is not complete yet (because of the source error)...
        Dim strSource As String = Trim(LCase(rpU.GetAttribute(objSegmElem, "source")))

        ' The view's source is compared with the found segment's source. View not count or own,
        ' database count: the view becomes "count::" plus the database's xwritten-count. View own,
        ' database count: the view is reset to "own::" and returns. View count, database not
        ' count: an error is recorded but the segment is still returned. Both count: only d-type
        ' is copied. Any other case copies the source attributes.
        If Not (Left(strSource, 5) = "count" Or Left(strSource, 3) = "own") And Left(rpU.GetAttribute(GetDbSegmentByViewOf, "source"), 5) = "count" Then
            'If this value was taken from the XDS and it's "count::..." then this element must be visible on the next running of the replicator and the value must be taken from the updated XDS.
            'Thus, the "xwritten-count" attribute in the flexdoc engine'll be ever updated and can not be a problem
            objSegmElem.setAttribute("source", "count::" & rpU.GetAttribute(GetDbSegmentByViewOf, "xwritten-count"))
            rpU.AdoptAttribute("d-type", GetDbSegmentByViewOf, objSegmElem, False, "", False)
        ElseIf Left(strSource, 3) = "own" And Left(rpU.GetAttribute(GetDbSegmentByViewOf, "source"), 5) = "count" Then
            objSegmElem.setAttribute("source", "own::")
            objSegmElem.setAttribute("source-behaviour", "")
            objSegmElem.setAttribute("source-filter", "")
            objSegmElem.setAttribute("source-key", "")
            On Error GoTo 0
            Exit Function

        ElseIf Left(strSource, 5) = "count" And Left(rpU.GetAttribute(GetDbSegmentByViewOf, "source"), 5) <> "count" Then
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = "" & rpLang("CblvCmpSpecFuns", 43, 8, 1, False, "", False) & rpU.GetAttribute(objSegmElem, "name") & rpLang("CblvCmpSpecFuns", 43, 8, 2, False, "", False) & ""
                ' blnHasToBeComplete is set only on the x_common path, so the extra line appears
                ' only for an x_common label.
                If blnHasToBeComplete And rpU.GetAttribute(objSegmElem, "name") = "label" Then
                    .Description = .Description & vbNewLine & "" & rpLang("CblvCmpSpecFuns", 43, 9, 1, False, "", False) & ""
                End If
                .Number = 166
                .ProcedureName = "GetDbSegmentByViewOf"
                .Reference = rXdU.GetSegmentWayInXDS(objSegmElem)
            End With
            Exit Function

        ElseIf Not (Left(Trim(rpU.GetAttribute(objSegmElem, "source")), 5) = "count" And Left(rpU.GetAttribute(GetDbSegmentByViewOf, "source"), 5) = "count") Then
            Call rpU.AdoptAttribute("source", GetDbSegmentByViewOf, objSegmElem, False, "", False)
            Call rpU.AdoptAttribute("xwritten-source", GetDbSegmentByViewOf, objSegmElem, False, "", False)
            Call rpU.AdoptAttribute("xref-to-service", GetDbSegmentByViewOf, objSegmElem, False, "", False)
            Call rpU.AdoptAttribute("xsource-way", GetDbSegmentByViewOf, objSegmElem, False, "", False)
        Else
            Call rpU.AdoptAttribute("d-type", GetDbSegmentByViewOf, objSegmElem, False, "", False)

        End If
        ' These three attributes are adopted in every branch that reaches this point.
        Call rpU.AdoptAttribute("source-key", GetDbSegmentByViewOf, objSegmElem, True, "", False)
        Call rpU.AdoptAttribute("source-filter", GetDbSegmentByViewOf, objSegmElem, True, "", False)
        Call rpU.AdoptAttribute("source-behaviour", GetDbSegmentByViewOf, objSegmElem, True, "", False)
        ' Must follow the adoption above, because PrepareSourceByXSrcWay reads the xsource-way and
        ' source just copied.
        objSegmElem.setAttribute("source", PrepareSourceByXSrcWay(objSegmElem))

        On Error GoTo 0
        Exit Function
' The function returns whatever it holds at this point. A failure after the lookup succeeded still
' returns the found segment, with mobjError filled.
ErrorHandler:
        If strErrDescr = "" Then strErrDescr = Err.Description
        On Error GoTo 0
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = "" & rpLang("CblvCmpSpecFuns", 43, 10, 1, False, "", False) & "" + strErrDescr + vbNewLine & "" & rpLang("CblvCmpSpecFuns", 43, 10, 2, False, "", False) & "" & rXdU.GetSegmentReferenceInDocument(objSegmElem) & "" & rpLang("CblvCmpSpecFuns", 43, 10, 3, False, "", False) & "" & rXdU.GetOwnerDefName(objSegmElem, "") & "" & rpLang("CblvCmpSpecFuns", 43, 10, 4, False, "", False) & ""
            .Number = 115
            .ProcedureName = "GetDbSegmentByViewOf"
        End With

    End Function
    ''' <summary>
    ''' Builds the compact source string. "own" gives "own::" and a count source is kept as is.
    ''' Otherwise the result uses the document prefix of the current source, the document named in
    ''' xsource-way, and the part of xsource-way after "/content/". That split fails at run time
    ''' when "/content/" is absent.
    ''' </summary>
    Function PrepareSourceByXSrcWay(ByRef objSegmentElm As MSXML2.IXMLDOMElement) As String
        Dim sSource As String = ""
        Dim blnSrcWayDiff As Boolean
        Dim arrSourceW, strSrcDocName, arrXSrcWay As String
        Dim elemAnchor As MSXML2.IXMLDOMElement
        Dim arrSourceW2() As String
        Dim arrXSrcWay2() As String
        Dim xSrcDocName As String
        Dim indx As Int16

        'If count in the definition then...
        If Left(Trim(rpU.GetAttribute(objSegmentElm, "source")), 3) = "own" Then
            sSource = "own::"
        ElseIf Left(Trim(rpU.GetAttribute(objSegmentElm, "source")), 5) = "count" Then
            sSource = rpU.GetAttribute(objSegmentElm, "source")
        Else
            arrXSrcWay = rpU.GetAttribute(objSegmentElm, "xsource-way")
            xSrcDocName = rXdU.GetDocumentNameFromXDSPath(arrXSrcWay)
            strSrcDocName = Split(rpU.GetAttribute(objSegmentElm, "source"), ":")(0)
            elemAnchor = objSegmentElm.parentNode
            ' A full reference "doc:xsrcdoc:ref" is used outside an area, and also when the area's
            ' source names a different document.
            If elemAnchor.nodeName <> "area" Then
                sSource = strSrcDocName & ":" & xSrcDocName & ":" & rXdU.ConvertXDSPathToReference("/" & Split(arrXSrcWay, "/content/")(1))
            Else
                arrSourceW = rpU.GetAttribute(elemAnchor, "xsource-way")
                If xSrcDocName <> rpU.SubstrBetween(rpU.GetAttribute(elemAnchor, "source"), ":") Then
                    sSource = strSrcDocName & ":" & xSrcDocName & ":" & rXdU.ConvertXDSPathToReference("/" & Split(arrXSrcWay, "/content/")(1))
                Else
                    ' Relative form, compared segment by segment with the parent area's way. For
                    ' example, with parent [a,b] and own [a,c,d], index 0 matches and gives "/-",
                    ' index 1 differs and gives "/c", and then "d" is appended, giving
                    ' "doc::/-/c/d". After the first difference, every later segment is written
                    ' out.
                    arrSourceW2 = Split(rXdU.ConvertXDSPathToReference(Split(arrSourceW, "/content/")(1)), "/")
                    arrXSrcWay2 = Split(rXdU.ConvertXDSPathToReference(Split(arrXSrcWay, "/content/")(1)), "/")
                    For indx = 0 To UBound(arrXSrcWay2) - 1 '& if the indx attribute doesn't persist in the source too then whole path
                        If rpU.GetArrItemText(arrSourceW2, indx) <> arrXSrcWay2(indx) Then blnSrcWayDiff = True
                        If blnSrcWayDiff Then
                            sSource = sSource & "/" & arrXSrcWay2(indx)
                        Else
                            sSource = sSource & "/-"
                        End If
                    Next
                    sSource = strSrcDocName & "::" & sSource & "/" & arrXSrcWay2(UBound(arrXSrcWay2))
                End If
            End If
        End If
        PrepareSourceByXSrcWay = sSource
    End Function
    ''' <summary>
    ''' blnAllCompl True returns True without inspecting the element.
    ''' </summary>
    Function WasSegmentCompleted(ByRef objSegmentElm As MSXML2.IXMLDOMElement, Optional ByRef blnAllCompl As Boolean = False) As Boolean
        If blnAllCompl Then
            WasSegmentCompleted = True
            Exit Function
        End If
        'If a definition has already existed in the XDS: we should NOT return "True" (default), but...
        On Error GoTo L0
        ' Called only as a probe: when the element is Nothing the call fails and L0 returns False.
        objSegmentElm.hasChildNodes()
        On Error GoTo 0
        ' A missing attribute comes back as a null variant and gives False. Only a value equal to
        ' "true" gives True.
        If IsDBNull(objSegmentElm.getAttribute("xcompleted")) Then
            WasSegmentCompleted = False
        ElseIf objSegmentElm.getAttribute("xcompleted") = "true" Then
            WasSegmentCompleted = True
        Else
            WasSegmentCompleted = False
        End If
        Exit Function
L0:
        On Error GoTo 0
        WasSegmentCompleted = False
        Exit Function

    End Function
    ''' <summary>
    ''' Orders child elements by xdsParamNdPosition using an insertion sort. Each child is moved
    ''' back before its previous sibling while that sibling ranks higher.
    ''' </summary>
    Sub CheckParametersOrder(ByRef objSegmElm As MSXML2.IXMLDOMElement)
        Dim objSegmElmChildList As MSXML2.IXMLDOMNodeList
        Dim objSegmElmChild As MSXML2.IXMLDOMNode

        If objSegmElm Is Nothing Then
            Exit Sub
        End If

        objSegmElmChildList = objSegmElm.selectNodes("./*")
        If objSegmElmChildList.length < 2 Then
            Exit Sub
        End If

        For Each objSegmElmChild In objSegmElmChildList
            Dim objPreviousSibling As MSXML2.IXMLDOMNode

            objPreviousSibling = objSegmElmChild

            Do While xdsParamNdPosition(objPreviousSibling.previousSibling) > xdsParamNdPosition(objPreviousSibling)
                ' insertBefore returns the moved node, so the loop keeps following the same child
                ' as it moves back.
                objPreviousSibling = objSegmElm.insertBefore(objPreviousSibling, objPreviousSibling.previousSibling)
            Loop
        Next objSegmElmChild
    End Sub

    ''' <summary>
    ''' Builds a stylesheet that rewrites the element it matches. It emits label, name and short
    ''' first in that order, then the other attributes sorted by name. Element children are
    ''' deep-copied unchanged, so their attributes keep their order and text children of the matched
    ''' element are dropped.
    ''' </summary>
    Private Function GetAttrPropsSortXslt() As MSXML2.DOMDocument60
        Dim xslStr As New System.Text.StringBuilder()
        xslStr.Append("<?xml version=""1.0"" encoding=""utf-8""?><xsl:stylesheet version=""1.0"" xmlns:xsl=""" & rpData.NsXslt & """><xsl:output method=""xml""/>")
        xslStr.Append("  <xsl:template match=""node()"">")
        xslStr.Append("    <xsl:element name=""{name()}"">")
        xslStr.Append("      <xsl:if test=""@label"">")
        xslStr.Append("        <xsl:attribute name=""label"">")
        xslStr.Append("          <xsl:value-of select=""@label""/>")
        xslStr.Append("        </xsl:attribute>")
        xslStr.Append("      </xsl:if>")
        xslStr.Append("      <xsl:if test=""@name"">")
        xslStr.Append("        <xsl:attribute name=""name"">")
        xslStr.Append("          <xsl:value-of select=""@name""/>")
        xslStr.Append("        </xsl:attribute>")
        xslStr.Append("      </xsl:if>")
        xslStr.Append("      <xsl:if test=""@short"">")
        xslStr.Append("        <xsl:attribute name=""short"">")
        xslStr.Append("          <xsl:value-of select=""@short""/>")
        xslStr.Append("        </xsl:attribute>")
        xslStr.Append("      </xsl:if>")
        xslStr.Append("      <xsl:for-each select=""@*[name()!='label' and name()!='name' and name()!='short']"">")
        xslStr.Append("        <xsl:sort select=""name()""/>")
        xslStr.Append("        <xsl:attribute name=""{name()}"">")
        xslStr.Append("          <xsl:value-of select="".""/>")
        xslStr.Append("        </xsl:attribute>")
        xslStr.Append("      </xsl:for-each>")
        xslStr.Append("      <xsl:for-each select=""./*"">")
        xslStr.Append("        <xsl:copy-of select="".""/>")
        xslStr.Append("      </xsl:for-each>")
        xslStr.Append("    </xsl:element>")
        xslStr.Append("  </xsl:template>")
        xslStr.Append("</xsl:stylesheet>")

        GetAttrPropsSortXslt = New MSXML2.DOMDocument60()
        ' async False makes loadXML finish parsing before the document is returned.
        GetAttrPropsSortXslt.async = False
        GetAttrPropsSortXslt.loadXML(xslStr.ToString())
    End Function
End Class
