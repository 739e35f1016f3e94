' Post-processes the merged XDS document held in mobjDatMergeXDS through MSXML: it builds
' source-groups listings inside final document definitions, completes and checks interface areas,
' and copies interface sources into the interface definitions. All methods edit that one DOM in
' place and report failures through the shared mobjError, and several of them call
' SaveCompletedXDS before returning False. In InsertDocDefSrcGroups the xsrc-groups attribute
' written in the first loop is read back by a later query in the same loop, so those steps must
' keep their order. CheckInterfaces runs three phases: it appends interface areas, then adds
' sources to and checks each InterfaceDef, then converts data/input attributes, and it reports
' progress to the wizard form in each phase.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvCmpDocumentDefs
    '============ Stage 4: =================
    Public Function InsertDocDefSrcGroups() As Boolean
        Dim nodDocDefs As IXMLDOMNodeList
        Dim nodDocDef As IXMLDOMElement
        Dim nodContNds As IXMLDOMNodeList
        Dim nodContNd As IXMLDOMElement
        Dim elmSrcGroups As IXMLDOMElement
        Dim elmGroup As IXMLDOMElement
        Dim elmSegmRef As IXMLDOMElement
        Dim arrSrcGroups() As String
        Dim arrGroups() As String
        Dim arrGroupV As String
        Dim strAllGroups As String
        Dim lngTmpCounter As Long
        ' Selects the final document definitions, filtered by the update condition, that have at
        ' least one content descendant whose source-behaviour mentions 'group:'.
        nodDocDefs = mobjDatMergeXDS.DOM.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & RpTransfer.rpSettings.ConfigVer.UpdateCondition & "[content//*[contains(@source-behaviour, 'group:')]]")
        For Each nodDocDef In nodDocDefs
            ' Accumulates the distinct group names as a pipe-wrapped list, so after groups A and B
            ' it holds "|A|B|"; because every name sits between pipes, the lookup below matches
            ' whole names only, and "A" is not found inside "|AB|".
            strAllGroups = "|"
            ' Only nodes with a non-empty xsource-way are tagged, and the segment query further
            ' down uses the same filter, so nodes without it never appear in a group.
            nodContNds = nodDocDef.selectNodes("content//*[@xsource-way[.!=''] and contains(@source-behaviour, 'group:')]")
            For Each nodContNd In nodContNds
                arrGroupV = RpTransfer.rpU.GetWordValue(nodContNd.getAttribute("source-behaviour"), "group", False)
                If arrGroupV <> "" Then
                    ' The group value is a comma list, for example "A,B", which becomes one array
                    ' entry per group.
                    arrGroups = Split(arrGroupV, ",", , CompareMethod.Text)
                    For lngTmpCounter = 0 To UBound(arrGroups)
                        ' InStr with text comparison ignores case, so "a" and "A" are counted as
                        ' one group and the spelling seen first is kept.
                        If InStr(strAllGroups, "|" & arrGroups(lngTmpCounter) & "|", CompareMethod.Text) <= 0 Then
                            strAllGroups = strAllGroups & arrGroups(lngTmpCounter) & "|"
                        End If
                    Next lngTmpCounter
                    ' Stores the node's own groups in the same pipe-wrapped form, "A,B" giving
                    ' "|A|B|", which is the form the contains() query below relies on.
                    nodContNd.setAttribute("xsrc-groups", "|" & Join(arrGroups, "|") & "|")
                Else
                    ' Clearing the attribute keeps a value left from an earlier run from matching
                    ' the group query.
                    nodContNd.setAttribute("xsrc-groups", "")
                End If
            Next nodContNd
            ' Any existing source-groups element is dropped and rebuilt, so running this stage
            ' again does not duplicate groups.
            elmSrcGroups = nodDocDef.selectSingleNode("source-groups")
            If Not elmSrcGroups Is Nothing Then
                nodDocDef.removeChild(elmSrcGroups)
            End If
            elmSrcGroups = RpTransfer.rpU.InsertElm(nodDocDef, "source-groups")
            If strAllGroups <> "|" Then
                ' Splitting "|A|B|" gives "", "A", "B", "", so with UBound 3 the loop runs over
                ' indices 1 to 2 and skips the empty ends.
                arrSrcGroups = Split(strAllGroups, "|", , CompareMethod.Text)
                For lngTmpCounter = 1 To UBound(arrSrcGroups) - 1
                    elmGroup = RpTransfer.rpU.InsertElm(elmSrcGroups, "group")
                    elmGroup.setAttribute("name", arrSrcGroups(lngTmpCounter))
                    ' Finds every tagged node that belongs to this group by looking for the
                    ' pipe-wrapped name in xsrc-groups.
                    nodContNds = nodDocDef.selectNodes("content//*[@xsource-way[.!=''] and contains(@xsrc-groups, '|" & arrSrcGroups(lngTmpCounter) & "|') and contains(@source-behaviour, 'group:')]")
                    For Each nodContNd In nodContNds
                        elmSegmRef = RpTransfer.rpU.InsertElm(elmGroup, "segment")
                        elmSegmRef.setAttribute("ref", RpTransfer.rXdU.GetSegmentReferenceInDocument(nodContNd))
                        ' The src-doc document name is derived from the node's xsource-way path.
                        elmSegmRef.setAttribute("src-doc", RpTransfer.rXdU.GetDocumentNameFromXDSPath(nodContNd.getAttribute("xsource-way")))
                    Next nodContNd
                Next lngTmpCounter
            End If
        Next nodDocDef
        ' Second pass: definitions with content sourced by 'foreign:' or 'initial:' whose value
        ' does not start with the ':/' form, for example 'foreign:doc:...' but not
        ' 'foreign::/...'.
        nodDocDefs = mobjDatMergeXDS.DOM.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & RpTransfer.rpSettings.ConfigVer.UpdateCondition & "[content//*[(starts-with(@source, 'foreign:') and not(starts-with(@source, 'foreign::/'))) or (starts-with(@source, 'initial:') and not(starts-with(@source, 'initial::/')))]]")
        For Each nodDocDef In nodDocDefs
            elmSrcGroups = nodDocDef.selectSingleNode("source-groups")
            ' Reuses the source-groups element built in the first pass when there is one, or
            ' creates it.
            If elmSrcGroups Is Nothing Then
                elmSrcGroups = RpTransfer.rpU.InsertElm(nodDocDef, "source-groups")
            Else
                ' Removes an existing __all group so each definition ends with exactly one.
                If Not elmSrcGroups.selectSingleNode("group[@name='__all']") Is Nothing Then
                    elmSrcGroups.removeChild(elmSrcGroups.selectSingleNode("group[@name='__all']"))
                End If
            End If
            elmGroup = RpTransfer.rpU.InsertElm(elmSrcGroups, "group")
            elmGroup.setAttribute("name", "__all")
            ' Nodes with a non-empty source-key are left out of the __all group.
            nodContNds = nodDocDef.selectNodes("content//*[@xsource-way[.!=''] and not(@source-key[.!='']) and ((starts-with(@source, 'foreign:') and not(starts-with(@source, 'foreign::/'))) or (starts-with(@source, 'initial:') and not(starts-with(@source, 'initial::/'))))]")
            For Each nodContNd In nodContNds
                elmSegmRef = RpTransfer.rpU.InsertElm(elmGroup, "segment")
                elmSegmRef.setAttribute("ref", RpTransfer.rXdU.GetSegmentReferenceInDocument(nodContNd))
                ' Unlike the named groups, src-doc here is taken from the source attribute, split
                ' by ':' through SubstrBetween.
                elmSegmRef.setAttribute("src-doc", RpTransfer.rpU.SubstrBetween(nodContNd.getAttribute("source"), ":"))
            Next nodContNd
        Next nodDocDef
        ' This stage has no failure path and always reports success.
        InsertDocDefSrcGroups = True
    End Function

    ''' <summary>
    ''' Completes each interface area not yet marked xcompleted; translate maps T, R, U, E to lower
    ''' case and deletes spaces, so "TRUE", "True" and " true" all count as true. One CblvCmpArea
    ''' object is rebound with SetEl for each area.
    ''' </summary>
    Public Function FinishCompleteDocSvcIntrfaces() As Boolean
        Dim nodInterfaces As IXMLDOMNodeList
        Dim elmInterface As IXMLDOMElement
        Dim objTmpArea As New sellaVan.CblvCmpArea
        nodInterfaces = mobjDatMergeXDS.DOM.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & "/services/area[translate(@interface,'TRUE ','true')='true' and not(@xcompleted[.='true'])]")
        For Each elmInterface In nodInterfaces
            objTmpArea.SetEl(elmInterface)
            objTmpArea.CompleteForInterface()
            ' On the first failing area the error is copied, located by the area's XDS path if it
            ' has no reference, and the document is saved; the remaining areas are not processed.
            If objTmpArea.RpError.Number <> 0 Then
                mobjError.AdoptContent(objTmpArea.RpError)
                If mobjError.Reference = "" Then
                    mobjError.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(elmInterface)
                End If
                If Not SaveCompletedXDS() Then
                    Call MsgBox(RpTransfer.rpLang("CblvCmpDocumentDefs", 6, 2, 1), MsgBoxStyle.OkOnly, RpTransfer.rpData.Caption)
                End If
                Return False
            End If
        Next elmInterface
        Return True
    End Function

    ''' <summary>
    ''' Validates every interface area against its owner definition and appends it, then adds
    ''' sources and runs the repeat check for each InterfaceDef, then rewrites data/input
    ''' attributes.
    ''' </summary>
    Public Function CheckInterfaces() As Boolean
        '------------------------------------------------------
        '   Replicator opens final area got by interface's pattern;
        '   When finds updating interface, opens corresponding area in datamerge XDS;
        '   The areas must be same (e.g. the fields have same names, even order1 must be the same)
        '------------------------------------------------------
        Dim strAreaPtrn As String = "/services/area[translate(@interface,'TRUE ','true')='true']"
        Dim nodAreas As IXMLDOMNodeList
        Dim elmArea As IXMLDOMElement = Nothing
        Dim elmDocDef As IXMLDOMElement
        Dim objCurArea As CblvCmpArea
        Dim arrIntfNames() As String = {}
        Dim lngTmpCounter As Long

        ' The patterns below use XPath functions such as translate, which need MSXML's XPath
        ' selection language.
        mobjDatMergeXDS.DOM.setProperty("SelectionLanguage", "XPath")
        nodAreas = mobjDatMergeXDS.DOM.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & strAreaPtrn)
        Dim blnUpdating As Boolean
        For Each elmArea In nodAreas
            ' Builds the list of interface names that drives the main loop; the array starts
            ' empty, so UBound is -1 when there are no interface areas.
            RpTransfer.rpU.AddStringToArray(arrIntfNames, mobjSpecFuns.PrepareName(elmArea, True, , , 3), True, True)
        Next elmArea
        objCurArea = New sellaVan.CblvCmpArea
        Dim lngStepNumber As Long = 0
        Dim lngCurPercent As Long = 0
        Dim lngCurPrcntDone As Long
        Dim sngPrcntStep As Single
        ' Progress step per name: with 3 names it is 33.33, giving 33, 67 and 100; an empty list
        ' uses 100, which avoids a division by zero even though the loop then never runs.
        If UBound(arrIntfNames) + 1 = 0 Then
            sngPrcntStep = 100
        Else
            sngPrcntStep = 100 / (UBound(arrIntfNames) + 1)
        End If
        For lngTmpCounter = 0 To UBound(arrIntfNames)
            lngStepNumber = lngStepNumber + 1
            lngCurPrcntDone = CShort(Math.Round(sngPrcntStep * lngStepNumber, 0))
            ' The wizard line is updated only when the rounded percentage rises, so with 300 names
            ' the steps that round to the same value are skipped.
            If lngCurPercent < lngCurPrcntDone Then
                frmMain.WizardChangeLastItem(RpTransfer.rpLang("CblvCmpDocumentDefs", 6, 1, 1) & lngCurPrcntDone & "%")
                lngCurPercent = lngCurPrcntDone
            End If

            ' In creation/update-only mode, looks for the first area with this name inside a
            ' definition that lacks the updating attribute; otherwise Nothing forces the branch
            ' that checks every area.
            If RpTransfer.rpSettings.ConfigVer.CreationUpdateOnly = True Then
                elmDocDef = mobjDatMergeXDS.DOM.selectSingleNode(RpTransfer.rXdU.XdsFinalDocRef & "[not(@updating)]" & strAreaPtrn & "[@name='" & arrIntfNames(lngTmpCounter) & "'][1]")
            Else
                elmDocDef = Nothing
            End If
            If elmDocDef Is Nothing Then
                ' Checks every area with this name across all final definitions and treats the
                ' interface as updating.
                nodAreas = mobjDatMergeXDS.DOM.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & strAreaPtrn & "[@name='" & arrIntfNames(lngTmpCounter) & "']")
                For Each elmArea In nodAreas
                    objCurArea.SetEl(elmArea)
                    If Not objCurArea.CheckInterface(RpTransfer.rXdU.GetOwnerDefName(elmArea)) Then
                        GoTo ErrorExit
                    End If
                Next
                blnUpdating = True
            Else
                objCurArea.SetEl(elmDocDef)
                If Not objCurArea.CheckInterface(RpTransfer.rXdU.GetOwnerDefName(elmDocDef)) Then
                    ' Sets elmArea so ErrorExit reports the path of this definition; in the loops
                    ' the loop variable already holds the failing area.
                    elmArea = elmDocDef
                    GoTo ErrorExit
                End If
                blnUpdating = False

                ' After the area has passed, only areas in definitions matching the update
                ' condition are checked, and blnUpdating becomes True only if at least one exists.
                nodAreas = mobjDatMergeXDS.DOM.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & RpTransfer.rpSettings.ConfigVer.UpdateCondition & strAreaPtrn & "[@name='" & arrIntfNames(lngTmpCounter) & "']")
                For Each elmArea In nodAreas
                    objCurArea.SetEl(elmArea)
                    If Not objCurArea.CheckInterface(RpTransfer.rXdU.GetOwnerDefName(elmArea)) Then
                        GoTo ErrorExit
                    End If
                    blnUpdating = True
                Next elmArea
                ' Cleared so that the append step reselects all areas with this name instead of
                ' only the updating ones.
                nodAreas = Nothing
            End If
            ' Marks the matching InterfaceDef with an empty updating attribute and records the
            ' interface type as changed.
            If RpTransfer.rpSettings.ConfigVer.CreationUpdateOnly _
            And blnUpdating Then
                RpTransfer.rpU.SetAttribute(mobjDatMergeXDS.SelectSingleNode("/XDS/Interface_Definitions/" & _
                    "Interface_Defs_Group/InterfaceDef[name='" & arrIntfNames(lngTmpCounter) & "']"), "updating", "")
                RpTransfer.rpSettings.ConfigVer.AddChangedIntfType(arrIntfNames(lngTmpCounter))
            End If
            If nodAreas Is Nothing Then
                nodAreas = mobjDatMergeXDS.DOM.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & strAreaPtrn & "[@name='" & arrIntfNames(lngTmpCounter) & "']")
            End If
            For Each elmArea In nodAreas
                ' A failed append goes straight to NotOK, skipping the error copying and saving
                ' done at ErrorExit.
                If Not AppendInterface(elmArea) Then
                    GoTo NotOK
                End If
            Next
            ' DoEvents keeps the wizard responsive and lets a stop request arrive; on stop, error
            ' 007 is adopted and Exit Function returns the Boolean default False.
            System.Windows.Forms.Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007())
                Exit Function
            End If
        Next lngTmpCounter

        ' Second phase: each InterfaceDef that has services gets its sources appended and then the
        ' repeat check.
        nodAreas = mobjDatMergeXDS.DOM.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[services]")
        lngStepNumber = 0
        lngCurPercent = 0
        If nodAreas.length = 0 Then
            sngPrcntStep = 100
        Else
            sngPrcntStep = 100 / (nodAreas.length)
        End If
        For Each elmArea In nodAreas
            lngStepNumber = lngStepNumber + 1
            lngCurPrcntDone = CShort(Math.Round(sngPrcntStep * lngStepNumber, 0))
            If lngCurPercent < lngCurPrcntDone Then
                frmMain.WizardChangeLastItem(RpTransfer.rpLang("CblvCmpDocumentDefs", 6, 4, 1) & lngCurPrcntDone & "%")
                lngCurPercent = lngCurPrcntDone
            End If
            If Not AppendSources(elmArea) Then
                CheckInterfaces = False
                Exit Function
            End If
            If Not CheckIntfRepeats(elmArea) Then
                CheckInterfaces = False
                Exit Function
            End If
            System.Windows.Forms.Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007())
                Exit Function
            End If
        Next elmArea

        ' Third phase: elements that have both data and input inside updating InterfaceDefs get
        ' both attributes converted; here DoEvents and the stop check run only when the percentage
        ' changes.
        nodAreas = mobjDatMergeXDS.DOM.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef" & RpTransfer.rpSettings.ConfigVer.UpdateCondition & "//*[@data and @input]")
        lngStepNumber = 0
        lngCurPercent = 0
        If nodAreas.length = 0 Then
            sngPrcntStep = 100
        Else
            sngPrcntStep = 100 / (nodAreas.length)
        End If
        For Each elmArea In nodAreas
            lngStepNumber = lngStepNumber + 1
            lngCurPrcntDone = CShort(Math.Round(sngPrcntStep * lngStepNumber, 0))
            If lngCurPercent < lngCurPrcntDone Then
                frmMain.WizardChangeLastItem(RpTransfer.rpLang("CblvCmpDocumentDefs", 6, 5, 1) & lngCurPrcntDone & "%")
                lngCurPercent = lngCurPrcntDone
                System.Windows.Forms.Application.DoEvents()
                If RpTransfer.rpFrmLdr.WizardStopEvent Then
                    mobjError.AdoptContent(RpTransfer.bdGenerateError007())
                    Exit Function
                End If
            End If
            elmArea.setAttribute("data", mobjSpecFuns.CreateStrDataToDType(RpTransfer.rpU.GetAttribute(elmArea, "data"), , elmArea))
            elmArea.setAttribute("input", mobjSpecFuns.CreateStrInputToFType(RpTransfer.rpU.GetAttribute(elmArea, "input"), elmArea))

        Next elmArea

        Return True

' ErrorExit falls through into NotOK, so the function returns False after saving.
ErrorExit:
        mobjError.AdoptContent(objCurArea.RpError)
        If mobjError.Reference = "" Then
            mobjError.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(elmArea)
        End If
        If Not SaveCompletedXDS() Then
            Call MsgBox(RpTransfer.rpLang("CblvCmpDocumentDefs", 6, 3, 1), MsgBoxStyle.OkOnly, RpTransfer.rpData.Caption)
        End If
NotOK:
        Return False

    End Function
    ''' <summary>
    ''' Finds the final definition holding the interface area of this InterfaceDef's name, adds a
    ''' sources element, and puts into it a deep copy of each same-named service found there,
    ''' reduced by PrepareIntfSrc; with no such definition nothing is added and the result is True.
    ''' </summary>
    Private Function AppendSources(ByRef objIntfDefElm As IXMLDOMElement) As Boolean
        'checks if there are foreign sources; if yes, new sources must be inserted in datamerge sources'
        Dim nodAreas As IXMLDOMNodeList
        Dim elmArea As IXMLDOMElement
        Dim elmNewArea As IXMLDOMElement
        Dim elmFinalDef As IXMLDOMElement = objIntfDefElm.selectSingleNode(RpTransfer.rXdU.XdsFinalDocRef & "[services/area[@name='" & RpTransfer.rpU.GetChildNdText(objIntfDefElm, "name") & "' and translate(@interface,'TRUE','true') = 'true']]")
        Dim elmIntfSource As IXMLDOMElement
        If elmFinalDef Is Nothing Then 'It appears, when final docdef is "assembly" and there are external sources there.
            Return True
        End If
        elmIntfSource = RpTransfer.rpU.InsertElm(objIntfDefElm, "sources")
        nodAreas = objIntfDefElm.selectNodes("services/*[@name]")
        For Each elmArea In nodAreas
            elmNewArea = elmFinalDef.selectSingleNode("services/*[@name='" & elmArea.getAttribute("name") & "']")
            If Not elmNewArea Is Nothing Then
                ' The clone is appended, so the final definition itself is left unchanged, and the
                ' appended copy is the one that gets reduced.
                elmNewArea = elmIntfSource.appendChild(elmNewArea.cloneNode(True))
                If Not PrepareIntfSrc(elmNewArea) Then
                    GoTo NotOK
                End If
            End If
        Next elmArea
        Return True
NotOK:
        Return False
    End Function
    ''' <summary>
    ''' Locates the interface area of this InterfaceDef inside the final definitions and returns
    ''' CheckIntfRepsInSgm's result for it; when no definition holds the area, it returns True.
    ''' </summary>
    Private Function CheckIntfRepeats(ByRef objIntfDefElm As IXMLDOMElement) As Boolean
        Dim elmDocDef As IXMLDOMElement = objIntfDefElm.selectSingleNode(("/XDS/Final_Definitions" & RpTransfer.rXdU.XdsFinalDocRef & "[services/area[@name='" & RpTransfer.rpU.GetChildNdText(objIntfDefElm, "name") & "' and translate(@interface,'TRUE','true') = 'true']]"))
        Dim elmArea As IXMLDOMElement
        If elmDocDef Is Nothing Then
            Return True
        End If
        elmArea = elmDocDef.selectSingleNode("services/area[@name='" _
        & RpTransfer.rpU.GetChildNdText(objIntfDefElm, "name") & "' and translate(@interface,'TRUE','true') = 'true']")
        Return CheckIntfRepsInSgm(elmArea, elmDocDef)
    End Function

    Private Function CheckIntfRepsInSgm(ByRef objSegmElm As IXMLDOMElement, ByRef objDocDefElm As IXMLDOMElement) As Boolean

        Return True
    End Function
    ''' <summary>
    ''' Reduces a copied service element to only its name and a ref built from redirect-ref, and
    ''' does the same recursively for element and area children of areas. A missing redirect-ref
    ''' sets error 155 and returns False.
    ''' </summary>
    Private Function PrepareIntfSrc(ByRef objSvcElm As IXMLDOMElement) As Boolean
        Dim nodAtts As IXMLDOMNodeList
        Dim nodAtt As IXMLDOMNode
        Dim strName As String
        Dim strRef As String
        strName = RpTransfer.rpU.GetAttribute(objSvcElm, "name")
        strRef = RpTransfer.rpU.GetAttribute(objSvcElm, "redirect-ref")
        If strRef = "" Then
            mobjError.ClassName = "CblvCmpDocumentDefs"
            mobjError.Description = (RpTransfer.rpLang("CblvCmpDocumentDefs", 6, 7, 1) & RpTransfer.rXdU.GetSegmentWayInXDS(objSvcElm) _
            & RpTransfer.rpLang("CblvCmpDocumentDefs", 6, 7, 2))
            mobjError.Number = 155
            mobjError.ProcedureName = "PrepareIntfSrc"
            GoTo NotOK
        Else
            ' Keeps the text from the first "/" at or after position 2, so "X/Y/Z" becomes "/Y/Z"
            ' and "/doc/a" becomes "/a".
            strRef = Mid(strRef, InStr(2, strRef, "/", CompareMethod.Text))
        End If
        ' Removes every attribute, and only name and ref are restored below; child nodes other
        ' than element and area are left as they are.
        nodAtts = objSvcElm.selectNodes("./@*")
        For Each nodAtt In nodAtts
            objSvcElm.removeAttribute(nodAtt.nodeName)
        Next
        objSvcElm.setAttribute("name", strName)
        objSvcElm.setAttribute("ref", strRef)
        ' Recursion goes only through area elements, so an element child is reduced but its own
        ' children are not visited.
        If objSvcElm.nodeName = "area" Then
            nodAtts = objSvcElm.selectNodes("./*[name()='element' or name()='area']")
            For Each nodAtt In nodAtts
                If Not PrepareIntfSrc(nodAtt) Then
                    GoTo NotOK
                End If
            Next
        End If

        Return True
' Reaching NotOK ends the function without setting a result, so it returns False.
NotOK:
    End Function
End Class
