' Two jobs are done here, merging changes into an XDS definition and offering a branch for a
' reference. XdsChangesCompare clones the XDS element stored for a destination and loads the spec
' for the same destination. It lets the comparator mark the differences, shows the changed
' definitions in a checklist dialog and splices the chosen ones into the stored element in two
' passes. GetBranchOffer reads the reference at a cursor position and picks a document and segment
' kind from its first character. It then resolves each join-separated part through
' GetSegmentBySingleRef and returns the selectable children of the final segment, recording it in
' mstrSrcRef. The remaining members only delegate to mobjDat.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class CblvDesignXDS


    '----------------------------------------------------------------------
    Public Function XdsChangesCompare(ByVal strConflictDestin As String) As Boolean
        Dim blnAns As Boolean
        Dim cmp As CblvXdsComparator

        ' The result stays False on every early exit, so only the two completed paths below report
        ' success.
        blnAns = False
        cmp = New CblvXdsComparator
        ' These three arrays run in parallel: index i holds the chosen changed element, the anchor
        ' element in the stored XDS and the action string that the second pass applies.
        Dim tmpXdsDomSources() As MSXML2.IXMLDOMElement = {}
        Dim tmpXdsDomDestins() As MSXML2.IXMLDOMElement = {}
        Dim tmpSources As New CdatXDS
        Dim tmpDestins As New CdatXDS
        Dim outEntries() As String = {}
        Dim tmpXdsDom As New MSXML2.DOMDocument60
        ' When no XDS element is stored for this destination, nothing can be merged and False is
        ' returned.
        Dim objOldXdsElem As MSXML2.IXMLDOMElement = mobjDat.GetSingleXdsElmByDestin(strConflictDestin)
        If objOldXdsElem Is Nothing Then Return blnAns
        tmpXdsDom.setProperty("SelectionLanguage", "XPath")
        tmpXdsDom.async = False
        ' A deep clone is used so the comparison works on a copy, while objOldXdsElem stays in
        ' place as the target of the later splicing.
        tmpXdsDom.appendChild(objOldXdsElem.cloneNode(True))
        tmpSources.SetContent(tmpXdsDom, "", False)
        Dim objXdsElemForSavings As MSXML2.IXMLDOMElement
        Dim objUpdElList, objChildList As MSXML2.IXMLDOMNodeList
        Dim objXdsElem, objXdsElem1 As MSXML2.IXMLDOMElement
        Dim objDestinElem As String
        Dim intUpNum, intCpNum, i, j As Short
        Dim blnFound As Boolean

        If tmpDestins.LoadSpec(strConflictDestin) = False Then Return blnAns

        'compare single definitions
        If cmp.MarkChangesInMergeXds(tmpDestins, tmpSources, True, False) = False Then
            mstrErr = rpLang("frmXdsDesigner", 6, 4, 1, False, "", False) & vbNewLine & vbNewLine & cmp.RpError.Description
        Else

            ' This picks third-level elements under XDS whose name contains Def or equals
            ' DocGroup, and which carry an update attribute themselves or in any descendant; for
            ' example /XDS/Section/Group/AreaDef qualifies through a nested @update.
            objChildList = tmpDestins.SelectNodes("/XDS/*/*/*[(contains(name(), 'Def') or name()='DocGroup') and .//@update]")

            ' With no marked definitions the user is told so, the timestamp is refreshed and the
            ' call counts as a success.
            If objChildList.length = 0 Then
                MsgBox(rpLang("CblvDesignXDS", 5, 8, 1, False, "", False), vbOKOnly, rpData.Caption)
                mobjDat.RefreshTimeStampOfXds(strConflictDestin)
                blnAns = True
            Else
                With dlgSelectDefs.lstCheckDefList
                    .Items.Clear()
                    j = 0
                    For Each objXdsElemForSavings In objChildList
                        j = j + 1
                        .Items.Add(j & ") " & objXdsElemForSavings.parentNode.parentNode.nodeName & ": " _
                        & IIf(rpU.GetAttribute(objXdsElemForSavings, "update") = "new", "+ ", "* ") _
                        & objXdsElemForSavings.nodeName & " - " & rpU.GetAttribute(objXdsElemForSavings, "name") _
                        & rpU.GetChildNdText(objXdsElemForSavings, "name"))
                    Next
                End With

                If dlgSelectDefs.ShowDialog() = Windows.Forms.DialogResult.OK And dlgSelectDefs.lstCheckDefList.CheckedItems.Count > 0 Then

                    For intUpNum = 0 To dlgSelectDefs.lstCheckDefList.CheckedItems.Count - 1
                        blnFound = False
                        Dim strChecked As String = dlgSelectDefs.lstCheckDefList.CheckedItems.Item(intUpNum)
                        intCpNum = CShort(rpU.SubstrBefore(strChecked, ")")) - 1
                        Dim strRep As String = rpU.GetAttribute(objChildList.Item(intCpNum), "update-ref")
                        Dim strVal As String = rpU.GetAttribute(objChildList.Item(intCpNum), "update")
                        ' The source is always added first. Each branch below then either adds one
                        ' destination and one action or exits, which keeps the three arrays
                        ' aligned index by index.
                        rpU.AddElementToArray(tmpXdsDomSources, objChildList.Item(intCpNum), False, False)
                        Select Case rpU.GetAttribute(objChildList.Item(intCpNum), "update")

                            Case "new"
                                objDestinElem = rpU.GetElementPosRef(objChildList.Item(intCpNum))
                                ' The position path after "/XDS" is re-rooted at the stored
                                ' element with ".", so the same position is looked up in the old
                                ' definition.
                                objXdsElem = objOldXdsElem.selectSingleNode("." & rpU.SubstrAfter(objDestinElem, "/XDS"))
                                ' When the lookup returns Nothing, reading nodeName raises an
                                ' error. The empty Catch turns that into the not-found case, and
                                ' the new element is then inserted before an existing element of
                                ' the same name.
                                Try
                                    If objXdsElem.nodeName = objChildList.Item(intCpNum).nodeName Then
                                        rpU.AddElementToArray(tmpXdsDomDestins, objXdsElem, False, False)
                                        rpU.AddStringToArray(outEntries, "before", False, False, False)
                                        blnFound = True
                                    End If
                                Catch
                                End Try
                                ' Otherwise the path string itself becomes the action, and the
                                ' second pass walks it, creating any missing steps. An empty path
                                ' ends the function with False.
                                If blnFound = False Then
                                    If objDestinElem = "" Then Exit Function
                                    rpU.AddElementToArray(tmpXdsDomDestins, objXdsElem, False, False)
                                    rpU.AddStringToArray(outEntries, objDestinElem, False, False, False)
                                End If

                            Case Else
                                ' Changed (non-new) definitions locate their counterpart through
                                ' the path stored in update-ref.
                                objXdsElem = objOldXdsElem.selectSingleNode("." & rpU.SubstrAfter(strRep, "/XDS"))
                                Try
                                    If objXdsElem.nodeName = objChildList.Item(intCpNum).nodeName Then
                                        rpU.GetChildNdText(objXdsElem, "name")
                                        ' A replacement is accepted only when both node names
                                        ' match and both prepared names are equal. Any mismatch or
                                        ' lookup error returns False, and because nothing has been
                                        ' spliced yet, the stored XDS is left untouched.
                                        If mobjSpecFuns.PrepareName(objXdsElem, True, True, False, 3) = mobjSpecFuns.PrepareName(objChildList.Item(intCpNum), True, True, False, 3) Then
                                            rpU.AddElementToArray(tmpXdsDomDestins, objXdsElem, False, False)
                                            rpU.AddStringToArray(outEntries, "replace", False, False, False)
                                            blnFound = True
                                        Else
                                            Exit Function
                                        End If
                                    Else
                                        Exit Function
                                    End If
                                Catch
                                    Exit Function
                                End Try

                        End Select

                    Next
                    ' This second pass applies the collected actions only after every checked item
                    ' has been matched, so a failed match never leaves a half-merged definition.
                    For i = 0 To UBound(outEntries)
                        Select Case outEntries(i)
                            Case "replace"
                                ' Inserting the new element before the old one and then removing
                                ' the old one keeps the original position among its siblings.
                                objXdsElem1 = tmpXdsDomDestins(i).parentNode.insertBefore(tmpXdsDomSources(i), tmpXdsDomDestins(i))
                                tmpXdsDomDestins(i).parentNode.removeChild(tmpXdsDomDestins(i))
                            Case "before"
                                objXdsElem1 = tmpXdsDomDestins(i).parentNode.insertBefore(tmpXdsDomSources(i), tmpXdsDomDestins(i))
                            Case "add"
                                objXdsElem1 = tmpXdsDomDestins(i).parentNode.appendChild(tmpXdsDomSources(i))
                            Case ""
                                objXdsElem1 = Nothing
                            Case Else
                                objXdsElem = objOldXdsElem
                                ' Mid drops the leading "/" and index 0 is the XDS root, while the
                                ' last step is the element itself. For
                                ' "/XDS/Section/Group/AreaDef" the loop walks only Section and
                                ' Group, creating any that are missing.
                                Dim arLines() As String = Split(Mid(outEntries(i), 2), "/")
                                For j = 1 To UBound(arLines) - 1
                                    objXdsElem1 = objXdsElem.selectSingleNode(arLines(j))
                                    If objXdsElem1 Is Nothing Then
                                        ' Appending "[" ensures that SubstrBefore finds a match,
                                        ' so "Group[2]" and "Group" both yield the element name
                                        ' Group for creation.
                                        objXdsElem = rpU.InsertElm(objXdsElem, rpU.SubstrBefore(arLines(j) & "[", "["), False, Nothing, "", False)
                                    Else
                                        objXdsElem = objXdsElem1
                                    End If
                                Next
                                objXdsElem1 = objXdsElem.appendChild(tmpXdsDomSources(i))
                        End Select
                        ' The merge markers are stripped from the inserted subtree: update-ref and
                        ' update on the element itself, update and deep-chng on its descendants,
                        ' and the name attribute of area elements named x_common.
                        If Not objXdsElem1 Is Nothing Then
                            If Not objXdsElem1.getAttributeNode("update-ref") Is Nothing Then
                                objXdsElem1.removeAttribute("update-ref")
                            End If
                            If Not objXdsElem1.getAttributeNode("update") Is Nothing Then
                                objXdsElem1.removeAttribute("update")
                            End If
                            objUpdElList = objXdsElem1.selectNodes(".//*[@update]")
                            For j = 0 To objUpdElList.length - 1
                                rpU.GetIElem(objUpdElList.item(j)).removeAttribute("update")
                            Next
                            objUpdElList = objXdsElem1.selectNodes(".//*[@deep-chng]")
                            For j = 0 To objUpdElList.length - 1
                                rpU.GetIElem(objUpdElList.item(j)).removeAttribute("deep-chng")
                            Next
                            objUpdElList = objXdsElem1.selectNodes(".//area[@name='x_common']")
                            For j = 0 To objUpdElList.length - 1
                                rpU.GetIElem(objUpdElList.item(j)).removeAttribute("name")
                            Next
                        End If
                    Next
                End If

                ' The timestamp is refreshed whether or not any definition was actually merged.
                mobjDat.RefreshTimeStampOfXds(strConflictDestin)
                blnAns = True
            End If
        End If

        Return blnAns
    End Function
    '----------------------------------------------------------------------
    Public Sub XdsSetDestination(ByRef objXdsElem As MSXML2.IXMLDOMElement,
                                   ByRef strDestin As String)
        ' Pure delegation to mobjDat, which owns the XDS data.
        Call mobjDat.SetXdsDestination(objXdsElem, strDestin)
    End Sub


    '----------------------------------------------------------------------
    Public Function XdsMakeInitDir() As String
        XdsMakeInitDir = mobjDat.XdsMakeInitDir()
    End Function


    '----------------------------------------------------------------------
    Public ReadOnly Property XdsFolderForView() As String
        Get
            XdsFolderForView = mobjDat.XdsFolderForView()
        End Get
    End Property
    '------------------------------------------------------------------------------
    '@since 03.12.2009
    Public Function GetBranchOffer(ByRef strExpress As String,
                                   ByVal intPos As Short,
                                   ByRef objPropSchmElem As MSXML2.IXMLDOMElement,
                                   ByRef objMatchSegmElm As MSXML2.IXMLDOMElement,
                                   ByRef objPropNd As MSXML2.IXMLDOMNode,
                                   ByRef strPartName As String) _
                    As MSXML2.IXMLDOMNodeList

        Const cnsExtRel As String = "ext-rel"
        Const cnsAbsRef As String = "absolute"
        Const cnsRelRef As String = "relative"
        Const cnsFrgnRef As String = "foreign"
        Const cnsExtRef As String = "external"
        Const cnsOwnToExt As String = "owntoext"
        Const cnsFrgJoin As String = "frg-join"
        Dim IsExtRefUsed As Boolean
        Dim blRefDefs As Boolean
        Dim blRefAbs As Boolean
        Dim blRefRel As Boolean
        Dim blRefFrg As Boolean
        Dim blRefExtGeneral As Boolean
        Dim blRefOwnExt As Boolean
        Dim blFrgJoinRef As Boolean
        Dim blRefMetas As Boolean
        Dim blExtSource As Boolean
        Dim blIsDoubleGrRef As Boolean
        Dim strOwnerName As String
        Dim strOwnerAppType As String
        Dim strDocName As String
        Dim strOwnerParameter As String
        Dim strRef As String = "" 'source reference
        Dim strActSourceName As String = ""
        Dim strDstinRef As String
        Dim strActExpress As String
        Dim strArReferences() As String
        Dim i As Short
        Dim strSegmProp As String
        Dim objChldDestin As MSXML2.IXMLDOMElement
        Dim objChldMatch As MSXML2.IXMLDOMElement
        Dim objSegmElm As MSXML2.IXMLDOMElement
        Dim strAbsBase As String = ""


        GetBranchOffer = mobjDat.SelectNodes("/*/xxx", False)
        strOwnerParameter = ""
        ' strOwnerParameter starts out empty before the owner lookups and is later compared with
        ' AreaDef to choose the segment kind.
        strOwnerName = rXdU.GetOwnerDefName(objMatchSegmElm, strOwnerParameter)
        strOwnerAppType = rXdU.GetOwnerDefParametr(objMatchSegmElm, "app-type", strOwnerParameter)
        ' Before the Select overwrites it, only the value "type:source" of strSegmProp is
        ' examined.
        strSegmProp = SchmGetPropRegardingParType("content", objPropNd, strPartName)
        strDstinRef = rpU.GetAttribute(objPropSchmElem, "refs")

        ' The flags come from case-insensitive substring tests on the schema refs attribute, so a
        ' value like "absolute relative" sets both blRefAbs and blRefRel.
        If InStr(1, strDstinRef, "definition", vbTextCompare) > 0 Then blRefDefs = True
        If InStr(1, strDstinRef, "meta-elems", vbTextCompare) > 0 Then blRefMetas = True
        If InStr(1, strDstinRef, cnsRelRef, vbTextCompare) > 0 Then blRefRel = True
        If InStr(1, strDstinRef, cnsAbsRef, vbTextCompare) > 0 Then blRefAbs = True
        If InStr(1, strDstinRef, cnsExtRef, vbTextCompare) > 0 Then blRefExtGeneral = True
        If InStr(1, strDstinRef, cnsOwnToExt, vbTextCompare) > 0 Then blRefOwnExt = True
        If InStr(1, strDstinRef, cnsFrgJoin, vbTextCompare) > 0 Then blFrgJoinRef = True
        If InStr(1, strDstinRef, cnsFrgnRef, vbTextCompare) > 0 Then blRefFrg = True
        If InStr(1, strDstinRef, cnsExtRel, vbTextCompare) > 0 Then IsExtRefUsed = True

        ' The reference under the cursor is trimmed, and an empty reference returns the initial
        ' result.
        strActExpress = Trim(rpU.GetActualReference(strExpress, intPos, False, strPartName))
        If strActExpress = "" Then Exit Function
        ' Joins and braced foreign references are allowed only when the schema permits frg-join.
        If Not blFrgJoinRef Then
            If InStr(1, strActExpress, " join ") > 0 Or InStr(1, strActExpress, "{") > 0 Then Exit Function
        End If
        If strSegmProp = "type:source" Then 'Using a document branch belonging to source text  
            ' For a count over a source branch, every prefix up to the last colon is dropped, so
            ' "a:b:/x" becomes "b:/x" and then "/x".
            If Left(Trim(LCase(objPropNd.text)), 5) = "count" Then
                While InStr(1, strActExpress, ":", vbTextCompare) > 0
                    strActExpress = rpU.SubstrAfter(strActExpress, ":")
                End While
            End If
        End If
        objSegmElm = objMatchSegmElm
        ' The first character decides the kind of reference: "." is relative to the owner, "/" is
        ' absolute, ":" is external or foreign, and "{" is a braced foreign reference. Any other
        ' character ends with the initial result.
        Select Case Left(strActExpress, 1)
            Case "."
                strDocName = strOwnerName
                strSegmProp = "content"
                If strOwnerParameter = "AreaDef" Then
                    strSegmProp = "AreaDef"
                End If
                If objMatchSegmElm.selectSingleNode("ancestor-or-self::services") IsNot Nothing Then
                    strSegmProp = "services"
                End If
                ' A relative path proceeds only if the schema allows relative references.
                If blRefRel = False Then GoTo Exp
            Case "/"

                ' An absolute path inside the current user function resolves against the user
                ' document's services.
                If IsItInCurrentUserFunction(strExpress, intPos, strActExpress) Then
                    strDocName = GetUserDocName()
                    strSegmProp = "services"
                Else
                    If blRefOwnExt Then
                        strDocName = GetSourceName(objPropNd, strPartName, False, 1, False)
                        strActSourceName = GetSourceName(objPropNd, strPartName, True, 1, False)
                        blExtSource = True

                    Else


                        strDocName = strOwnerName
                        strSegmProp = "content"
                        blExtSource = False
                    End If

                End If
                ' Inside a services subtree the services kind is kept, except when the schema
                ' element is take-from.
                If objMatchSegmElm.selectSingleNode("ancestor-or-self::services") IsNot Nothing And objPropSchmElem.nodeName <> "take-from" Then
                    strSegmProp = "services"
                End If

                If blRefAbs = False And blRefOwnExt = False Then GoTo Exp
            Case ":" 'external reference
                ' For ":Doc:./items" the text after the second colon begins with ".", which marks
                ' an external relative reference; its absolute base must resolve to a segment
                ' first.
                If Left(Trim(rpU.SubstrAfter(rpU.SubstrAfter(strActExpress, ":"), ":")), 1) = "." Then

                    If IsExtRefUsed = False Then GoTo Exp
                    strAbsBase = GetAbsBaseForExternalRelRef(objPropNd, strPartName, objPropSchmElem)
                    If strAbsBase = "" Then GoTo Exp
                    strDocName = GetSourceName(objPropNd, strPartName, False, 0, False)
                    strActSourceName = GetSourceName(objPropNd, strPartName, True, 0, False)
                    objSegmElm = GetSegmentBySingleRef(strAbsBase, "content",
                                                                        strDocName,
                                                                        rpU.GetParentElement(objPropNd),
                                                                        "", True, strActSourceName)
                    If objSegmElm Is Nothing Then
                        GoTo Exp
                    End If


                    If strOwnerParameter = "AreaDef" Then
                        strSegmProp = "AreaDef"
                    End If

                    ' Only the relative part after the second colon is resolved further, starting
                    ' from the base segment.
                    strActExpress = Trim(rpU.SubstrAfter(rpU.SubstrAfter(strActExpress, ":"), ":"))
                    blExtSource = True

                Else

                    ' The document name sits between the colons. When it is empty or "[bound]", it
                    ' falls back to the source name, and the last argument is True only for
                    ' "[bound]".
                    strDocName = rpU.SubstrBetween(strActExpress, ":")
                    strSegmProp = "services"


                    If Trim(strDocName) = "" Or strDocName = "[bound]" Then
                        strDocName = GetSourceName(objPropNd, strPartName, False, 0, strDocName = "[bound]")
                    End If
                    ' For general external references, both the source name and the document name
                    ' come from GetSourceName.
                    If blRefExtGeneral = True Then
                        strActSourceName = GetSourceName(objPropNd, strPartName, True, 0, False)
                    End If
                    If blRefExtGeneral = True Then
                        strDocName = GetSourceName(objPropNd, strPartName, False, 0, False)
                    End If
                    ' Mid drops the leading colon and SubstrAfter removes the document name, so
                    ' ":Doc:/a/b" leaves "/a/b".
                    strActExpress = rpU.SubstrAfter(Mid(strActExpress, 2), ":")

                    ' A colon reference needs at least one of the foreign, external or frg-join
                    ' permissions.
                    If blRefFrg = False And blRefExtGeneral = False And Not blFrgJoinRef Then
                        GoTo Exp
                    End If
                    blExtSource = blRefExtGeneral
                End If
            Case "{"
                ' In the braced form, the document name is taken between the colons and the path
                ' is taken after the closing brace.
                strDocName = rpU.SubstrBetween(strActExpress, ":")
                strActExpress = rpU.SubstrAfter(strActExpress, "}")
                strSegmProp = "services"
                If blRefFrg = False And blFrgJoinRef = False Then GoTo Exp
            Case Else
                GoTo Exp
        End Select

        ' And binds tighter than Or, so this exits when the document name is empty, when a
        ' non-external expression is empty, or when the segment kind is empty.
        If strDocName = "" Or strActExpress = "" And blExtSource = False Or strSegmProp = "" Then GoTo Exp
        ' Each joined part is resolved starting from the segment found for the previous part.
        strArReferences = Split(strActExpress, " join ")
        For i = 0 To UBound(strArReferences)
            strAbsBase = ""
            ' An author or initiator path under x_common that is followed by another part is not
            ' resolved itself; it only switches the document to the user document.
            blIsDoubleGrRef = i < UBound(strArReferences) And (strArReferences(i) = "/x_common/author" Or strArReferences(i) = "/x_common/initiator")

            If blIsDoubleGrRef = False Then
                objSegmElm = GetSegmentBySingleRef(strArReferences(i), strSegmProp, strDocName,
                                  objSegmElm, strAbsBase, blExtSource, strActSourceName)
                If objSegmElm Is Nothing Then GoTo Exp
            End If


            ' Between parts, the next document comes from a source attribute, taken as the text
            ' between its colons, so a source like ":Customers:/..." yields Customers. Every later
            ' part is then resolved as services.
            If i < UBound(strArReferences) Then
                If blIsDoubleGrRef = True Then
                    strDocName = GetUserDocName()
                ElseIf strSegmProp = "services" Then
                    objChldDestin = rXdU.GetOwnerDefNode(objSegmElm, False)
                    strDocName = rpU.GetAttribute(GetSegmentBySingleRef(
                    strAbsBase, "content",
                 rpU.GetChildNdText(objChldDestin, "name"), rpU.GetChildElem(objChldDestin, "content"), "", False, ""), "source")
                    strDocName = Trim(rpU.SubstrBetween(strDocName, ":"))


                Else
                    strDocName = Trim(rpU.SubstrBetween(rpU.GetAttribute(objSegmElm, "source"), ":"))
                End If


                If strDocName = "" Then GoTo Exp

                strSegmProp = "services"
            End If
        Next

        If objSegmElm Is Nothing Then GoTo Exp
        ' mstrSrcRef records the resolved segment, and it is narrowed to a matching child when the
        ' qualified name under the cursor is found.
        mstrSrcRef = rpU.GetNodeIndexRef(objSegmElm)
        strRef = rpU.GetActualQName(strExpress, intPos, False, False, False)
        objChldMatch = GetChildItem(objSegmElm, strRef, Nothing)
        If Not objChldMatch Is Nothing Then
            mstrSrcRef = rpU.GetNodeIndexRef(objChldMatch)
        End If
        ' Pseudo entries are completed only for branches that are not external.
        If blExtSource = False Then
            CompleteBranchByPseudo(objSegmElm, "", strAbsBase, blRefMetas)
        End If


        ' The offer lists element and area children, plus meta-data when the schema allows it. It
        ' leaves out children marked discarted="true", those matched by the settings condition,
        ' and those named "___".
        GetBranchOffer = objSegmElm.selectNodes(
                                  "*[(name()= 'element' or name() = 'area'" & IIf(blRefMetas, " or name()='meta-data'", "") _
                                  & ") and not(@discarted[.='true'] or " & rpSettings.AppSettings.BasicCustomerInstanceOnlyForCondition(False) _
                                  & ") and not(@name[.='___'])]")
' This is the shared exit, which returns whatever GetBranchOffer holds at that point.
Exp:
    End Function

End Class
