' Maintains an XML history document of arrays and fields alongside a new document and a working
' document. AddNewFKeyToHistArr copies a foreign-key field and its target array into a history
' array. It renumbers the array through RenumberOneArrId, places the array copy with
' AddArrayAtRightPositInHist and then gives the key a free name. The module counter mlngNewHistId
' is consumed by each new key, and FinishRnmbDADs later stores its last value and reconciles
' maximum-length attributes. The marking routines walk area and element trees recursively, writing
' select-num, specific-num and DAD-path attributes. Option Compare Text makes the string
' comparisons here case-insensitive.
Option Compare Text

Partial Class CblvCrdMaster
    Implements _CMainCLASS

#Region "Misc"
    ''' <summary>
    ''' Returns the cloned field now in objHistArrElm; the referenced array is renumbered to the
    ''' next history ID in both the field's document and the history document before the field is
    ''' named and cloned.
    ''' </summary>
    Private Function AddNewFKeyToHistArr(ByRef objHistArrElm As MSXML2.IXMLDOMElement,
                                ByRef objFKeyElem As MSXML2.IXMLDOMElement,
                                ByRef objWrkDocElem As MSXML2.IXMLDOMElement) _
                                As MSXML2.IXMLDOMElement
        ' add to hist array new element after KeyElem
        ' id = mlngNewHistId
        Dim objNewHistKeyElem As MSXML2.IXMLDOMElement
        Dim objNewHistKeyArr As MSXML2.IXMLDOMElement
        Dim objNewHistElem As MSXML2.IXMLDOMElement
        Dim objNewDadInfoElem As MSXML2.IXMLDOMElement
        Dim intFK_NoMax As Short
        Dim strNewId As String
        Dim strOldKey As String

        Dim strKeyBase As String

        Dim strNewKey As String

        Dim blnIsBasic As Boolean

        ' The current counter value becomes the new ID and the counter advances, so each call uses
        ' exactly one ID and FinishRnmbDADs can report mlngNewHistId - 1 as the largest issued.
        strNewId = CStr(mlngNewHistId)
        mlngNewHistId = mlngNewHistId + 1

        strOldKey = objFKeyElem.getAttribute("name")
        ' A key is basic when its owning array (the field's parent) has basic="True"; because of
        ' Option Compare Text, "true" matches as well.
        If rpU.GetAttribute(objFKeyElem.parentNode, "basic") = "True" Then
            blnIsBasic = True
        End If
        ' A) Renumbering
        ' 0) Get the key ID
        Dim strFromIdAttr As String
        strFromIdAttr = objFKeyElem.getAttribute("join")

        ' Renumbering must happen first: the next selectSingleNode finds the target array only by
        ' strNewId, so without it objNewHistKeyElem stays Nothing and the clone below fails.
        RenumberOneArrId(objFKeyElem.parentNode.parentNode, strFromIdAttr, strNewId, objWrkDocElem)
        ' 1) find new; its array's ID = strNewId
        objNewHistKeyElem = objFKeyElem.parentNode.parentNode.
            selectSingleNode("./array[@id='" & strNewId & "']")

        ' B) adding new array and key
        objNewHistKeyArr = AddArrayAtRightPositInHist(objHistArrElm.parentNode,
                    objNewHistKeyElem.cloneNode(True))
        ' The same old-to-new replacement is applied to the history document so its arrays, field
        ' joins and working-document references agree with the renumbered source.
        RenumberOneArrId(objHistArrElm.parentNode, strFromIdAttr, strNewId, objWrkDocElem)

        ' C) Creating or updating:
        strKeyBase = Left(objFKeyElem.getAttribute("name"), 3)

        ' The starting number comes from the foreign-key-no word in the dad-info attribute of the
        ' content node that the field's x-source points to.
        intFK_NoMax = rpU.ConvStrToInt(rpU.GetWordValue(
            rpU.GetAttribute(objWrkDocElem.selectSingleNode("content" &
            rXdU.ConvertSimpRefToXDSPath(rpU.GetAttribute(objFKeyElem, "x-source"), False)
            ), "dad-info"), "foreign-key-no", False))

        ' Fallback: count the history fields whose names share the three-character base, and never
        ' start below 1.
        If intFK_NoMax = 0 Then
            intFK_NoMax = objHistArrElm.
                selectNodes("./field[starts-with(@name,'" & strKeyBase & "')]").length
        End If
        If intFK_NoMax = 0 Then
            intFK_NoMax = 1
        End If

        ' Probe upward until the name is free; e.g. base "abc" starting at 2 with abc2 and abc3
        ' present yields abc4.
        Do While objHistArrElm.
            selectSingleNode("field[@name='" & strKeyBase & intFK_NoMax & "']") IsNot Nothing
            intFK_NoMax = intFK_NoMax + 1
        Loop

        strNewKey = Left(objFKeyElem.getAttribute("name"), 3) & intFK_NoMax

        ' Basic keys take the newly generated name; non-basic keys keep their old name on both the
        ' history array copy and the renumbered source array.
        objNewHistKeyArr.setAttribute("join-key", IIf(blnIsBasic, strNewKey, strOldKey))
        objNewHistKeyElem.setAttribute("join-key", IIf(blnIsBasic, strNewKey, strOldKey))

        objNewHistElem = objHistArrElm.appendChild(objFKeyElem.cloneNode(True))
        objNewHistElem.setAttribute("name", IIf(blnIsBasic, strNewKey, strOldKey))
        ' for dd and dd-start
        If strNewKey <> strOldKey And blnIsBasic Then
            For Each objNewDadInfoElem In objFKeyElem.selectNodes(
                rDdU.DadDocRef & "/array[@basic='False']/field[@key-order='" &
                rpU.GetAttribute(objFKeyElem, "key-order") & "']")
                objNewDadInfoElem.setAttribute("name", strNewKey)
            Next
            For Each objNewDadInfoElem In objHistArrElm.selectNodes(
                rDdU.DadDocRef & "/array[@basic='False']/field[@key-order='" &
                rpU.GetAttribute(objFKeyElem, "key-order") & "']")
                objNewDadInfoElem.setAttribute("name", strNewKey)
            Next
        End If

        rpU.MarkingOnlyFor(objNewHistElem, False)

        AddNewFKeyToHistArr = objNewHistElem

    End Function

    ''' <summary>
    ''' Keeps history arrays ordered by ascending distance: a clone is inserted after the last array
    ''' whose distance is less than or equal to its own, or first if none is. E.g. existing 0,1,3
    ''' and new 2 gives 0,1,2,3; equal distances go after the existing ones. At least one ./array
    ''' child must exist. The inserted clone is stamped with the current version code and returned.
    ''' </summary>
    Private Function AddArrayAtRightPositInHist(ByRef objHstDocElm As MSXML2.IXMLDOMElement,
                                    ByRef objNewArrayElm As MSXML2.IXMLDOMElement) _
                                    As MSXML2.IXMLDOMElement
        ' place is computed by distance
        Dim i As Short
        Dim shArrayDist As Short
        Dim objHistNodeList As MSXML2.IXMLDOMNodeList
        Dim objOldHistArray As MSXML2.IXMLDOMElement
        Dim objNewArray As MSXML2.IXMLDOMElement

        objNewArray = Nothing

        shArrayDist = CShort(objNewArrayElm.getAttribute("distance"))
        objHistNodeList = objHstDocElm.selectNodes("./array")
        objOldHistArray = objHistNodeList(objHistNodeList.length - 1)

        If shArrayDist >= CShort(objOldHistArray.getAttribute("distance")) Then
            objNewArray = objHstDocElm.appendChild(objNewArrayElm.cloneNode(True))
        Else
            For i = objHistNodeList.length - 2 To 0 Step -1
                objOldHistArray = objHistNodeList(i)
                If shArrayDist >= CShort(objOldHistArray.getAttribute("distance")) Then
                    objNewArray = objHstDocElm.insertBefore(objNewArrayElm.cloneNode(True),
                                       objHistNodeList(i + 1))
                    Exit For
                End If
            Next i
            ' No existing array has a smaller or equal distance, so the clone goes before the
            ' first one.
            If objNewArray Is Nothing Then
                objNewArray = objHstDocElm.insertBefore(objNewArrayElm.cloneNode(True),
                                   objHistNodeList(0))
            End If
        End If

        objNewArray.setAttribute("from-version", rpSettings.ConfigVer.WholeVersCode)
        rpU.MarkingOnlyFor(objNewArray, False)

        Return objNewArray

    End Function

    ''' <summary>
    ''' Replaces every occurrence of strOldId in array id, previous and key-prev attributes, in
    ''' field join attributes and, when a working document is given, in own-array and foreign-array
    ''' attributes of content areas and elements.
    ''' </summary>
    Private Sub RenumberOneArrId(ByRef objDocElem As MSXML2.IXMLDOMElement,
                                 ByRef strOldId As String,
                                 ByRef strNewID As String,
                                 ByRef objWrkDocElem As MSXML2.IXMLDOMElement)
        ' renumbers arrays and names of fields of their output

        Dim objOwnFldList As MSXML2.IXMLDOMNodeList
        Dim objAttrToChange As MSXML2.IXMLDOMNode

        ' Equal IDs mean nothing to change; AddNewFKeyToHistArr relies on this when a join already
        ' equals the new ID.
        If strOldId = strNewID Then Exit Sub

        objOwnFldList = objDocElem.selectNodes(
                "./array/@*[.='" & strOldId & "' and (name()='id' or name()='previous' or name()='key-prev')]")
        For Each objAttrToChange In objOwnFldList
            objAttrToChange.text = strNewID
        Next

        objOwnFldList = objDocElem.selectNodes(
                "./array/field/@*[.='" & strOldId & "' and name()='join']")
        For Each objAttrToChange In objOwnFldList
            objAttrToChange.text = strNewID
        Next
        ' With no working document only the two document-level passes run.
        If objWrkDocElem Is Nothing Then Exit Sub

        objOwnFldList = objWrkDocElem.selectNodes(
                "content//*[name()='area' or name()='element']/@*" &
                "[(name()='own-array' or name()='foreign-array') and .='" &
                strOldId & "']")
        For Each objAttrToChange In objOwnFldList
            objAttrToChange.text = strNewID
        Next

    End Sub

    ''' <summary>
    ''' Selects documents that carry an app-type or app-folder but have no distance-0 array ending
    ''' at the current version, and blanks their app-type, app-folder and sent-folder.
    ''' </summary>
    Private Sub CheckOldHistApps(ByRef objHstXdsElm As MSXML2.IXMLDOMElement)
        ' before C227_0006 there was not recorded deleting of app-folders for each date
        ' now we correct ensure about clear app-folder at the date where it's value
        ' differs from current

        Dim objDocList As MSXML2.IXMLDOMNodeList
        Dim objDocElm As MSXML2.IXMLDOMElement

        objDocList = objHstXdsElm.
            selectNodes("DocumentGroup/document[(@app-type!='' or @app-folder!='') and " &
            "not(array[@to-version='" & rpSettings.ConfigVer.WholeVersCode & "' and " &
            "@distance=0])]")

        For Each objDocElm In objDocList
            objDocElm.setAttribute("app-type", "")
            objDocElm.setAttribute("app-folder", "")
            objDocElm.setAttribute("sent-folder", "")
        Next
    End Sub
    ''' <summary>
    ''' Records the last issued history ID as the-biggest-id on both documents, then sets each
    ''' maxlen_* attribute on both sides to the larger of the two values (ties copy the history
    ''' value back). E.g. new 12 and history 10 gives 12 on both.
    ''' </summary>
    Private Sub FinishRnmbDADs(ByRef objNDocElm As MSXML2.IXMLDOMElement,
                        ByRef objHDocElm As MSXML2.IXMLDOMElement)
        objNDocElm.setAttribute("the-biggest-id", CStr(mlngNewHistId - 1))

        objHDocElm.setAttribute("the-biggest-id", CStr(mlngNewHistId - 1))
        If CInt(objNDocElm.getAttribute("maxlen_a_table")) >
                CInt(objHDocElm.getAttribute("maxlen_a_table")) Then
            objHDocElm.setAttribute("maxlen_a_table", objNDocElm.getAttribute("maxlen_a_table"))
        Else
            objNDocElm.setAttribute("maxlen_a_table", objHDocElm.getAttribute("maxlen_a_table"))
        End If
        If CInt(objNDocElm.getAttribute("maxlen_f_name")) > CInt(objHDocElm.getAttribute("maxlen_f_name")) Then
            objHDocElm.setAttribute("maxlen_f_name", objNDocElm.getAttribute("maxlen_f_name"))
        Else
            objNDocElm.setAttribute("maxlen_f_name", objHDocElm.getAttribute("maxlen_f_name"))
        End If
        If CInt(objNDocElm.getAttribute("maxlen_f_x-source")) >
                CInt(objHDocElm.getAttribute("maxlen_f_x-source")) Then
            objHDocElm.setAttribute("maxlen_f_x-source", objNDocElm.getAttribute("maxlen_f_x-source"))
        Else
            objNDocElm.setAttribute("maxlen_f_x-source", objHDocElm.getAttribute("maxlen_f_x-source"))
        End If

        Dim objElmList As MSXML2.IXMLDOMNodeList
        Dim objElem As MSXML2.IXMLDOMElement
        ' A path starting with // searches the whole owning document, so key-order is removed from
        ' every field in the document that holds objHDocElm, not only below it.
        objElmList = objHDocElm.selectNodes("//field[@key-order]")
        For Each objElem In objElmList
            objElem.removeAttribute("key-order")
        Next
    End Sub
#End Region

#Region "Marking"

    ''' <summary>
    ''' Writes the area's select-node ID as select-num on direct named areas and elements whose
    ''' source is neither own:: nor count:: and has nothing between colons, and recurses into such
    ''' areas only.
    ''' </summary>
    Private Sub MarkSelectNdNumbInChildren(ByRef objAreaElement As MSXML2.IXMLDOMElement,
                                           ByRef strSelNdId As String)
        ' strSelNdId is select-node ID of the Area
        Dim objDocElemNDL As MSXML2.IXMLDOMNodeList
        Dim objAreaElem As MSXML2.IXMLDOMElement
        Dim strElemSourceValue As String

        objDocElemNDL = objAreaElement.selectNodes("./*[@name and " &
                                        "(name()='area' or name()='element')]")
        For Each objAreaElem In objDocElemNDL
            strElemSourceValue = objAreaElem.getAttribute("source")
            If Left(strElemSourceValue, 5) <> "own::" And
                    Left(strElemSourceValue, 7) <> "count::" Then
                If rpU.SubstrBetween(strElemSourceValue, ":") = "" Then
                    rXdU.SetNonTextSegmAttr(objAreaElem, "select-num", strSelNdId)
                    If objAreaElem.nodeName = "area" Then
                        MarkSelectNdNumbInChildren(objAreaElem, strSelNdId)
                    End If
                End If
            End If
            ' Lets the UI process events on each child so the wizard's stop request can be seen;
            ' on stop an error is adopted and this level returns.
            System.Windows.Forms.Application.DoEvents()
            If rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(bdGenerateError007())
                Exit Sub
            End If
        Next objAreaElem
    End Sub
    ''' <summary>
    ''' Propagates strSpecNdId as specific-num to children already marked with strDocSelNum whose
    ''' source path, the third colon-separated part, begins with intSelNodeSrcRefStepCount "/-"
    ''' steps. Sources must contain at least two colons for Split(...)(2). E.g. count 2 compares the
    ''' first 4 characters with "/-/-"; each recursion level requires one more step. With
    ''' blnSkipLabelled an existing specific-num is kept.
    ''' </summary>
    Private Sub MarkSegSelectNdNumbInChildren(ByRef objAreaElement As MSXML2.IXMLDOMElement,
                                              ByRef strSpecNdId As String,
                                              ByRef strDocSelNum As String,
                                              ByRef intSelNodeSrcRefStepCount As Short,
                                              Optional ByRef blnSkipLabelled As Boolean = False)
        Dim objChildSegList As MSXML2.IXMLDOMNodeList
        Dim objChildSegElem As MSXML2.IXMLDOMElement
        Dim strChildSegSource As String
        If IsNothing(blnSkipLabelled) Then
            blnSkipLabelled = False
        End If
        objChildSegList = objAreaElement.selectNodes(
            "./*[@name and @select-num='" & strDocSelNum & "']")
        For Each objChildSegElem In objChildSegList
            strChildSegSource = objChildSegElem.getAttribute("source")
            strChildSegSource = Split(strChildSegSource, ":")(2)
            If Left(strChildSegSource, 2 * intSelNodeSrcRefStepCount) =
                                Left("/-/-/-/-/-/-/-/-/-/-/-/-/-/-/-/-/-/-/-/-/-/-", 2 * intSelNodeSrcRefStepCount) Then
                If blnSkipLabelled Then
                    If objChildSegElem.getAttributeNode("specific-num") Is Nothing Then
                        rXdU.SetNonTextSegmAttr(objChildSegElem, "specific-num", strSpecNdId)
                    End If
                Else
                    rXdU.SetNonTextSegmAttr(objChildSegElem, "specific-num", strSpecNdId)
                End If
                If objChildSegElem.nodeName = "area" Then
                    MarkSegSelectNdNumbInChildren(objChildSegElem, strSpecNdId, strDocSelNum,
                                                  intSelNodeSrcRefStepCount + 1,
                                                  blnSkipLabelled)
                End If
            End If
        Next objChildSegElem
    End Sub
    ''' <summary>
    ''' For an interface segment with select-node, looks up the same-named segment under each listed
    ''' document's interfaces, follows its take-from-way into content and joins the key-dad-path and
    ''' foreign-dad-path values there with commas in list order. Elements gather dad-path the same
    ''' way; areas recurse with an extended way. Returns False with mobjError filled on the first
    ''' failure, leaving earlier siblings already updated.
    ''' </summary>
    Private Function MarkDADInChildIntf(ByRef objIntfSegElement As MSXML2.IXMLDOMElement,
                ByRef strParentIntfWay As String,
                ByRef strDocList() As String) As Boolean

        MarkDADInChildIntf = True

        Dim strNewKDAD, strNewFDAD As String
        Dim strChildrenIntfWay As String
        Dim objChildList As MSXML2.IXMLDOMNodeList
        Dim objChildElem As MSXML2.IXMLDOMElement
        Dim objSegElem As MSXML2.IXMLDOMElement
        Dim i As Integer

        If objIntfSegElement.getAttributeNode("select-node") IsNot Nothing Then
            strNewFDAD = ""
            strNewKDAD = ""

            For i = 0 To UBound(strDocList)
                ' find source segment in each section
                objSegElem = objIntfSegElement.
                    selectSingleNode(rXdU.XdsFinalDocRef &
                    "[name='" & strDocList(i) & "']/interfaces" & strParentIntfWay &
                    "/*[@name='" & objIntfSegElement.getAttribute("name") & "']")
                If objSegElem Is Nothing Then
                    GoTo lblMarkDADInChildIntf_CanNotFindSource
                End If
                ' and each select node
                objSegElem = objIntfSegElement.selectSingleNode(
                    rXdU.XdsFinalDocRef & "[name='" & strDocList(i) &
                    "']/content" & objSegElem.getAttribute("take-from-way"))
                If objSegElem Is Nothing Then
                    GoTo lblMarkDADInChildIntf_CanNotFindSource
                End If
                ' The content source of an interface segment carrying select-node must itself
                ' carry select-node; otherwise error 133 is reported with both locations.
                If objSegElem.getAttributeNode("select-node") Is Nothing Then
                    mobjError.ClassName = "CblvCrdMaster"
                    With mobjError
                        .Description = rpLang("CblvCrdMaster", 6, 7, 1, False, "", False) &
                            strDocList(i) &
                            rpLang("CblvCrdMaster", 6, 7, 2, False, "", False) &
                            rXdU.GetSegmentWayInDocument(objSegElem) &
                            rpLang("CblvCrdMaster", 6, 7, 3, False, "", False) & strParentIntfWay &
                            rpLang("CblvCrdMaster", 6, 7, 4, False, "", False)
                        .Number = 133
                        .ProcedureName = "MarkDADInChildIntf"
                        .Reference = rXdU.GetSegmentWayInXDS(objSegElem)
                    End With
                    Return False
                Else
                    If i = 0 Then
                        ' The variable names are crossed, but key-dad-path values end up in
                        ' key-dad-path and foreign-dad-path values in foreign-dad-path when
                        ' written below; e.g. two documents with key paths p1 and p2 give "p1,p2".
                        strNewFDAD = objSegElem.getAttribute("key-dad-path")
                        strNewKDAD = objSegElem.getAttribute("foreign-dad-path")
                    Else
                        strNewFDAD = strNewFDAD & "," &
                            objSegElem.getAttribute("key-dad-path")
                        strNewKDAD = strNewKDAD & "," &
                            objSegElem.getAttribute("foreign-dad-path")
                    End If
                End If
            Next i
            rXdU.SetNonTextSegmAttr(objIntfSegElement,
                                    "key-dad-path", strNewFDAD)
            rXdU.SetNonTextSegmAttr(objIntfSegElement,
                                    "foreign-dad-path", strNewKDAD)
        End If

        If objIntfSegElement.nodeName = "area" Then
            objChildList = objIntfSegElement.selectNodes("*[@name]") ' only areas and elements of interface
            strChildrenIntfWay = strParentIntfWay & "/area[@name='" _
                 & objIntfSegElement.getAttribute("name") & "']"
            For Each objChildElem In objChildList
                ' Any failing child stops the walk and the False propagates up through every
                ' recursion level.
                If Not MarkDADInChildIntf(objChildElem, strChildrenIntfWay, strDocList) Then
                    Return False
                End If
            Next
        ElseIf objIntfSegElement.nodeName = "element" Then
            strNewFDAD = ""

            For i = 0 To UBound(strDocList)
                ' find source segment in each section
                objSegElem = objIntfSegElement.
                    selectSingleNode(rXdU.XdsFinalDocRef &
                    "[name='" & strDocList(i) & "']/interfaces" & strParentIntfWay &
                    "/element[@name='" & objIntfSegElement.getAttribute("name") &
                    "']")
                If objSegElem Is Nothing Then
                    GoTo lblMarkDADInChildIntf_CanNotFindSource
                End If
                ' and each select node
                objSegElem = objIntfSegElement.selectSingleNode(
                    rXdU.XdsFinalDocRef & "[name='" & strDocList(i) &
                    "']/content" & objSegElem.getAttribute("take-from-way"))
                If objSegElem Is Nothing Then
                    GoTo lblMarkDADInChildIntf_CanNotFindSource
                End If
                ' Element sources are not checked for select-node; only their dad-path values are
                ' joined.
                If i = 0 Then
                    strNewFDAD = objSegElem.getAttribute("dad-path")
                Else
                    strNewFDAD = strNewFDAD & "," & objSegElem.getAttribute("dad-path")
                End If
            Next i
            objIntfSegElement.setAttribute("dad-path", strNewFDAD)
        End If

        Exit Function

' Shared failure exit for a missing interface segment or content source (error 132); i still holds
' the index of the document being searched, so the message names it.
lblMarkDADInChildIntf_CanNotFindSource:
        mobjError.ClassName = "CblvCrdMaster"
        With mobjError
            .Description = rpLang("CblvCrdMaster", 6, 8, 1, False, "", False) &
                        strDocList(i) &
                        rpLang("CblvCrdMaster", 6, 8, 2, False, "", False) &
                        strParentIntfWay & "/*[@name='" &
                        objIntfSegElement.getAttribute("name") &
                        "']."
            .Number = 132
            .ProcedureName = "MarkDADInChildIntf"
            .Reference = rXdU.XdsFinalDocRef & "[name='" & strDocList(i) & "']"
        End With
        Return False

    End Function
#End Region
End Class
