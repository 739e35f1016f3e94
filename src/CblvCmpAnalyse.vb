Option Compare Text

Imports MSXML2

''' <summary>
''' Analysis of the XDS completion of the open version, behind frmCmpAnalyse and frmRefMaker. The
''' merge XDS gives the definitions for the reference maker; the complete XDS gives the reports,
''' read from the marks the completion leaves there (xcompleted, stop-reason, stop-reason-fatal).
''' Every report line that names a segment ends with its "/XDS/..." reference.
''' </summary>
Friend Class CblvCmpAnalyse

    ''' <summary>
    ''' Takes over the load error of the complete XDS through AdoptContent, and each report method
    ''' returns its Description instead of a report when LoadComplXDS fails.
    ''' </summary>
    Private mobjError As CError
    ''' <summary>
    ''' Becomes True only after the complete XDS loads successfully. While it is True, LoadComplXDS
    ''' returns at once and every report reuses the cached DOM and mblnAllComplete, so a changed
    ''' file is read again only after XDSLoaded is set to False.
    ''' </summary>
    Private mblnXDSLoaded As Boolean
    ''' <summary>
    ''' Every merge query reads whichever instance LoadMergeXDS last assigned, and that includes an
    ''' instance whose load failed.
    ''' </summary>
    Private mobjMergeXDS As New CdatXDS
    Private mobjComplXDS As New CdatXDS
    ''' <summary>
    ''' Fixed at load time. While it is True, IsDone answers True for every node, so the counts show
    ''' everything done and the uncompleted and non-completed lists hold only their headers.
    ''' </summary>
    Private mblnAllComplete As Boolean

    ''' <summary>
    ''' False makes the next report load the complete XDS again.
    ''' </summary>
    Public Property XDSLoaded() As Boolean
        Get
            Return mblnXDSLoaded
        End Get
        Set(ByVal Value As Boolean)
            mblnXDSLoaded = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the error text, "" on success.
    ''' </summary>
    Public Function LoadMergeXDS() As String
        ' The old instance is replaced before loading, so after a failure the merge queries no
        ' longer see the previously loaded definitions.
        mobjMergeXDS = New CdatXDS
        If Not mobjMergeXDS.Load("merge") Then
            Return mobjMergeXDS.RpError.Description
        End If
        Return ""
    End Function

    Public Sub ReLoadMergeXDS()
        Dim strError As String

        strError = LoadMergeXDS()
        ' The error is shown to the user in a message box under the application caption rather
        ' than returned to the caller.
        If strError <> "" Then MsgBox(strError, , rpData.Caption)
    End Sub

    Public Function GetMergeDocList() As IXMLDOMNodeList
        Return mobjMergeXDS.DOM.selectNodes(rXdU.XdsFinalDocRef)
    End Function

    Public Function GetMergeAreaTmpList() As IXMLDOMNodeList
        Return mobjMergeXDS.DOM.selectNodes("/XDS/Area_Templates/Area_Defs_Group/AreaDef")
    End Function

    Public Function GetDocDefElm(ByVal strName As String) As IXMLDOMElement
        ' The name is placed between single quotes in the XPath predicate, and selectSingleNode
        ' gives Nothing when no document definition carries that name.
        Return mobjMergeXDS.DOM.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strName & "']")
    End Function

    Public Function GetArTmpDefElm(ByVal strName As String) As IXMLDOMElement
        Return mobjMergeXDS.DOM.selectSingleNode("/XDS/Area_Templates/Area_Defs_Group/AreaDef[name='" & strName & "']")
    End Function

    ''' <summary>
    ''' Documents of the complete XDS; an empty list when it cannot be loaded.
    ''' </summary>
    Public Function GetDocList() As IXMLDOMNodeList
        ' The result of LoadComplXDS is not checked here, so the query runs on whatever
        ' mobjComplXDS holds after the attempt.
        LoadComplXDS()
        Return mobjComplXDS.DOM.selectNodes(rXdU.XdsFinalDocRef)
    End Function

    ''' <summary>
    ''' Loads the complete XDS when XDSLoaded is False. A finished completion (creation status past
    ''' "0") has cleared its marks, so then every segment counts as complete.
    ''' </summary>
    Private Function LoadComplXDS() As Boolean
        If mblnXDSLoaded Then Return True
        mobjComplXDS = New CdatXDS
        If Not mobjComplXDS.Load("complete") Then
            mobjError.AdoptContent(mobjComplXDS.RpError)
            Return False
        End If
        ' The check is a plain string comparison. For example, a status of "1" or "2" makes every
        ' node count as done, and "0" makes IsDone read the xcompleted marks.
        mblnAllComplete = (rpSettings.ConfigVer.CreationStatus <> "0")
        mblnXDSLoaded = True
        Return True
    End Function

    Public Function CountCompleteSegments(ByVal blnInclSvc As Boolean, ByVal strDoc As String) As String
        Dim strResult As String

        If Not LoadComplXDS() Then Return mobjError.Description
        ' Each line counts done against total for one kind, first documents and then area,
        ' element, text and action segments. When strDoc is "", every document is covered.
        strResult = CountLine(rpLang("CblvCmpAnalyse", 1, 1, 1), GetDocs(strDoc))
        strResult &= CountLine(rpLang("CblvCmpAnalyse", 1, 1, 2), GetSegments(blnInclSvc, strDoc, "area"))
        strResult &= CountLine(rpLang("CblvCmpAnalyse", 1, 1, 3), GetSegments(blnInclSvc, strDoc, "element"))
        strResult &= CountLine(rpLang("CblvCmpAnalyse", 1, 1, 4), GetSegments(blnInclSvc, strDoc, "text"))
        strResult &= CountLine(rpLang("CblvCmpAnalyse", 1, 1, 5), GetSegments(blnInclSvc, strDoc, "action"))
        Return strResult
    End Function

    ''' <summary>
    ''' blnWithCounts adds to each document the number of its uncompleted segments.
    ''' </summary>
    Public Function ShowUncompletedDocuments(ByVal blnInclSvc As Boolean, ByVal blnWithCounts As Boolean) As String
        Dim strResult As String
        Dim objDoc As IXMLDOMElement
        Dim strName As String
        Dim lngCount As Long

        If Not LoadComplXDS() Then Return mobjError.Description
        ' The header comes first, and then each document that is not done gets one line.
        strResult = rpLang("CblvCmpAnalyse", 1, 3, 1) & vbCrLf
        For Each objDoc In GetDocs("")
            If Not IsDone(objDoc) Then
                strName = rpU.GetChildNdText(objDoc, "name")
                strResult &= "  " & strName
                If blnWithCounts Then
                    ' The count is reset for each document, so a document's total covers only its
                    ' own segments and never includes the document itself.
                    lngCount = 0
                    ' Because GetSegments uses the descendant axis, areas, elements, texts and
                    ' actions nested inside areas are counted as well.
                    For Each strType As String In New String() {"area", "element", "text", "action"}
                        For Each objSegm As IXMLDOMElement In GetSegments(blnInclSvc, strName, strType)
                            If Not IsDone(objSegm) Then lngCount += 1
                        Next
                    Next
                    strResult &= rpLang("CblvCmpAnalyse", 1, 7, 1) & CStr(lngCount)
                End If
                ' Each document line ends with the document's XDS reference, after any count.
                strResult &= "   " & rXdU.GetSegmentWayInXDS(objDoc) & vbCrLf
            End If
        Next
        Return strResult
    End Function

    Public Function ShowUncompletedAreas(ByVal blnInclSvc As Boolean, ByVal strDoc As String) As String
        Return ShowUncompleted(blnInclSvc, strDoc, "area", rpLang("CblvCmpAnalyse", 1, 4, 1))
    End Function

    Public Function ShowUncompletedElements(ByVal blnInclSvc As Boolean, ByVal strDoc As String) As String
        Return ShowUncompleted(blnInclSvc, strDoc, "element", rpLang("CblvCmpAnalyse", 1, 4, 2))
    End Function

    Public Function ShowUncompletedTexts(ByVal blnInclSvc As Boolean, ByVal strDoc As String) As String
        Return ShowUncompleted(blnInclSvc, strDoc, "text", rpLang("CblvCmpAnalyse", 1, 4, 3))
    End Function

    Public Function ShowAllStopReasons(ByVal blnInclSvc As Boolean, ByVal strDoc As String, ByVal blnFatalsOnly As Boolean) As String
        Return ShowStopReasons(blnInclSvc, strDoc, blnFatalsOnly, False, rpLang("CblvCmpAnalyse", 1, 5, 1))
    End Function

    Public Function ShowNoncomplStopReasons(ByVal blnInclSvc As Boolean, ByVal strDoc As String, ByVal blnFatalsOnly As Boolean) As String
        Return ShowStopReasons(blnInclSvc, strDoc, blnFatalsOnly, True, rpLang("CblvCmpAnalyse", 1, 5, 2))
    End Function

    Private Function ShowUncompleted(ByVal blnInclSvc As Boolean, ByVal strDoc As String, ByVal strType As String, ByVal strHeader As String) As String
        Dim strResult As String
        Dim objSegm As IXMLDOMElement

        If Not LoadComplXDS() Then Return mobjError.Description
        strResult = strHeader & vbCrLf
        ' Each line holds two spaces of indent, the segment's name attribute, three spaces and the
        ' segment's XDS way.
        For Each objSegm In GetSegments(blnInclSvc, strDoc, strType)
            If Not IsDone(objSegm) Then
                strResult &= "  " & rpU.GetAttribute(objSegm, "name") & "   " & rXdU.GetSegmentWayInXDS(objSegm) & vbCrLf
            End If
        Next
        Return strResult
    End Function

    ''' <summary>
    ''' Documents and their segments carrying a stop-reason, each reference line followed by the
    ''' reason.
    ''' </summary>
    Private Function ShowStopReasons(ByVal blnInclSvc As Boolean, ByVal strDoc As String, ByVal blnFatalsOnly As Boolean, ByVal blnNoncomplOnly As Boolean, ByVal strHeader As String) As String
        Dim strResult As String
        Dim objDoc As IXMLDOMElement
        Dim objSegm As IXMLDOMElement
        Dim strFilter As String

        If Not LoadComplXDS() Then Return mobjError.Description
        strResult = strHeader & vbCrLf
        ' For example, blnFatalsOnly True gives "[@stop-reason and @stop-reason-fatal='true']",
        ' and False gives "[@stop-reason]".
        strFilter = "[@stop-reason" & IIf(blnFatalsOnly, " and @stop-reason-fatal='true'", "") & "]"
        For Each objDoc In GetDocs(strDoc)
            ' The union takes the document element itself, every descendant under content and,
            ' when blnInclSvc is set, every descendant under services. Each node appears once, in
            ' document order.
            For Each objSegm In objDoc.selectNodes("self::*" & strFilter & "|content//*" & strFilter & IIf(blnInclSvc, "|services//*" & strFilter, ""))
                ' When blnNoncomplOnly is False, every marked node is listed. When it is True,
                ' nodes that IsDone accepts are skipped.
                If Not (blnNoncomplOnly And IsDone(objSegm)) Then
                    ' nodeName names the kind of node, such as DocumentDef or area. The
                    ' stop-reason text follows on its own line, indented six spaces.
                    strResult &= "  " & objSegm.nodeName & " " & rpU.GetAttribute(objSegm, "name") & "   " & rXdU.GetSegmentWayInXDS(objSegm) & vbCrLf & _
                                 "      " & objSegm.getAttribute("stop-reason") & vbCrLf
                End If
            Next
        Next
        Return strResult
    End Function

    Private Function GetDocs(ByVal strDoc As String) As IXMLDOMNodeList
        ' An empty strDoc selects every document, and any other value selects only the documents
        ' with that name.
        Return mobjComplXDS.DOM.selectNodes(rXdU.XdsFinalDocRef & IIf(strDoc = "", "", "[name='" & strDoc & "']"))
    End Function

    Private Function GetSegments(ByVal blnInclSvc As Boolean, ByVal strDoc As String, ByVal strType As String) As IXMLDOMNodeList
        Dim strDocRef As String = rXdU.XdsFinalDocRef & IIf(strDoc = "", "", "[name='" & strDoc & "']")

        ' For example, strDoc "A", strType "text" and blnInclSvc True give the XdsFinalDocRef with
        ' [name='A']/content//text, joined by "|" to the same reference with /services//text.
        Return mobjComplXDS.DOM.selectNodes(strDocRef & "/content//" & strType & IIf(blnInclSvc, "|" & strDocRef & "/services//" & strType, ""))
    End Function

    ''' <summary>
    ''' A document carries its mark as the xcompleted parameter, a segment as the attribute.
    ''' </summary>
    Private Function IsDone(ByRef objNode As IXMLDOMElement) As Boolean
        If mblnAllComplete Then Return True
        ' Under Option Compare Text this comparison ignores case, so a mark of "True" also counts
        ' as done.
        If objNode.nodeName = "DocumentDef" Then Return rpU.GetChildNdText(objNode, "xcompleted") = "true"
        Return rpU.GetAttribute(objNode, "xcompleted") = "true"
    End Function

    Private Function CountLine(ByVal strLabel As String, ByVal objList As IXMLDOMNodeList) As String
        Dim objNode As IXMLDOMElement
        Dim lngDone As Long

        For Each objNode In objList
            If IsDone(objNode) Then lngDone += 1
        Next
        ' For example, 3 done out of 5 areas gives the area label, the first joining text, "3",
        ' the second joining text, "5" and a line break.
        Return strLabel & rpLang("CblvCmpAnalyse", 1, 2, 1) & CStr(lngDone) & rpLang("CblvCmpAnalyse", 1, 2, 2) & CStr(objList.length) & vbCrLf
    End Function

    Public Sub New()
        MyBase.New()
        ' The error object exists from construction, so report methods can hand it to AdoptContent
        ' before any load has been attempted.
        mobjError = New CError
    End Sub

End Class
