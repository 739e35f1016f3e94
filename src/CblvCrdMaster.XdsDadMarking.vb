' Fills the complete XDS document with paths and key markers taken from the DAD document, then
' saves both. The work runs as phases over a single XDS and DAD pair: element and document DAD
' paths, psk paths for user-repeated areas and elements, select, source and specific key
' numbering, a check of xchk markers, interface document lists, view documents, and copying onto
' pseudo documents. Each phase reports progress to the wizard in frmMain. After each processed
' item (except in the check pass) it yields to the message loop and stops if the wizard was
' cancelled. The phases must run in order because later ones read attributes written by earlier
' ones. With Option Compare Text, every string comparison below, including the Select Case
' branches, ignores case.
Option Compare Text

Imports MSXML2

Partial Friend Class CblvCrdMaster
  Implements _CMainCLASS

  ''' <summary>
  ''' Returns True only after every phase succeeds and both documents save; any failure fills
  ''' mobjError and exits. Where the code exits without assigning the result, the Boolean keeps its
  ''' default of False. The ByRef document is used only by SetDADsToUpdateXDS near the end.
  ''' </summary>
  Private Function MarkDADInXDS(ByRef objInputXdsDomForUpdate As DOMDocument60) As Boolean
    frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 2, 2, 1, False, "", False))
    ' Both documents are edited in memory and saved only at the very end, so an early exit writes
    ' neither file.
    Dim objXds As New CdatXDS
    objXds.Load("complete", False)
    Dim objDad As New CdatDAD
    objDad.Load("", False)
    Dim objSegmList As IXMLDOMNodeList
    Dim objSegm As IXMLDOMElement
    Dim objFld As IXMLDOMElement
    Dim objTarDoc As IXMLDOMElement
    Dim objFldSegmList As IXMLDOMNodeList
    Dim objFldSegm As IXMLDOMNodeList
    Dim objListWithRef As IXMLDOMNodeList
    Dim objRef As IXMLDOMElement
    Dim objSegmDoc As IXMLDOMElement
    Dim objXdsFld As IXMLDOMElement
    Dim objSegmAlt As IXMLDOMElement
    Dim objSegmAlt2 As IXMLDOMElement
    Dim objDocList As IXMLDOMNodeList
    Dim objIntfDef As IXMLDOMNode
    Dim objIntfDefList As IXMLDOMNodeList
    Dim objInChecks As IXMLDOMNodeList
    Dim objChkSegm As IXMLDOMElement
    Dim ArrDocs() As String
    Dim strDefList As String
    Dim strDADPaths As String
    Dim objDocAltList As IXMLDOMNodeList
    Dim strSourceKey As String
    Dim objSegmIntfList As IXMLDOMNodeList
    Dim objIntfSegm As IXMLDOMElement
    Dim strExpr As String
    Dim intSelNum As Integer
    Dim intSpecNum As Short
    Dim strSSNum As String
    Dim blnKeySelected As Boolean
    Dim strOwner As String
    Dim strKey As String
    Dim intPercent As Integer
    Dim intmax As Single
    Dim intPrevStepPerc As Short
    Dim intCurrStepPerc As Short
    Dim strDefName As String
    Dim strNames As String

    '---------------------------
    ' Elements: dad-id and dad-path
    '---------------------------
    objSegmList = objXds.DOM.selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[not(view-of[.!='']) and not(pseudo[.!='none' and .!=''])]/content//element[not(@dad-info[contains(., 'app-type-meta:true')])]")
    ' Every progress block follows the same scheme: intmax is the percent share of one item, and
    ' an empty list falls back to 100 so no division by zero happens.
    intPercent = 0
    intPrevStepPerc = 0
    If objSegmList.length = 0 Then
      intmax = 100
    Else
      intmax = 100 / objSegmList.length
    End If
    For Each objSegm In objSegmList
      intPercent = intPercent + 1

      ' Example with 3 items: intmax is 33.33, giving 33, 67 and 100. With 400 items each step is
      ' 0.25, so the label changes only when the rounded value rises. Math.Round rounds halves to
      ' even, so 0.5 becomes 0.
      intCurrStepPerc = CShort(Math.Round(intmax * intPercent, 0))

      If intPrevStepPerc < intCurrStepPerc Then
        frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 2, 3, 1, False, "", False) & intCurrStepPerc & "%")
        intPrevStepPerc = intCurrStepPerc
      End If

      'Looks for the field of the table
      objFld = objDad.DOM.selectSingleNode(rDdU.DadDocRef & "[@name='" & objSegm.selectSingleNode("ancestor::DocumentDef/name").text & "']/array/field[@xds-id='" & objSegm.getAttribute("id") & "']")
      ' Matches the element to the DAD document with the same name as its DocumentDef, and to the
      ' field whose xds-id equals the element id. A missing field stops the whole run with error
      ' 130.
      If objFld Is Nothing Then
        With mobjError
          .ClassName = "CblvCrdMaster"
          .Description = RpLang("CblvCrdMaster", 2, 4, 1, False, "", False) & objSegm.getAttribute("name") & RpLang("CblvCrdMaster", 2, 4, 2, False, "", False) & objSegm.getAttribute("id") & RpLang("CblvCrdMaster", 2, 4, 3, False, "", False)
          .Number = 130
          .ProcedureName = "MarkDADInXDS"
          .Reference = rXdU.GetSegmentWayInXDS(objSegm)
        End With
        MarkDADInXDS = False
        Exit Function
      End If

      ' dad-id is the id of the array holding the field. Example: element id 7 gives a dad-path
      ' made of the field's DAD path followed by "/e7".
      objSegm.setAttribute("dad-id", objFld.selectSingleNode("../@id").text)
      objSegm.setAttribute("dad-path", rDdU.GetFieldNodeDADPath(objFld) & "/e" & objSegm.getAttribute("id"))

      ' Lets the wizard repaint and accept a cancel. A cancel adopts error 007 and leaves the
      ' remaining phases undone.
      Application.DoEvents()
      If rpFrmLdr.WizardStopEvent Then
        mobjError.AdoptContent(bdGenerateError007)
        Exit Function
      End If
    Next

    '---------------------------
    ' Documents: pdk-dad-path
    '---------------------------
    frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 2, 5, 1, False, "", False))
    frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 2, 6, 1, False, "", False))

    objDocList = objXds.DOM.selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[not(view-of[.!='']) and not(pseudo[.!='none' and .!=''])]")
    For Each objSegmDoc In objDocList
      ' Uses the basic array whose previous attribute is 0. The next line reads its id, so each
      ' non-view, non-pseudo document needs such an array.
      objTarDoc = objDad.DOM.selectSingleNode(rDdU.DadDocRef & "[@name='" & objSegmDoc.selectSingleNode("name").text & "']/array[@basic='True' and @previous='0']")
      ' Pads the document id to 8 digits: id "42" with array id "12" gives "/12/p00000042". Right
      ' keeps only the last 8 characters, so a longer id would be cut.
      objSegmDoc.setAttribute("pdk-dad-path", "/" & objTarDoc.getAttribute("id") & "/p" & Right("00000000" & objSegmDoc.selectSingleNode("id").text, 8))

      Application.DoEvents()
      If rpFrmLdr.WizardStopEvent Then
        mobjError.AdoptContent(bdGenerateError007)
        Exit Function
      End If
    Next

    frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 2, 7, 1, False, "", False))
    frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 2, 8, 1, False, "", False))

    ' Sets the DAD DOM's query language to XPath before the psk and key lookups that follow.
    objDad.DOM.setProperty("SelectionLanguage", "XPath")

    '---------------------------
    ' Foreign keys for pseudo (areas)
    '---------------------------
    objSegmList = objXds.DOM.selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[not(pseudo[.!='none' and .!=''])]/content//area[starts-with(@repeat, 'user') and (starts-with(@source, 'o') or starts-with(@source, 'i')  or (starts-with(@source, 'f') and not(contains(@source, '::'))))]")             ' <-- can not be a pseudo none

    intPercent = 0
    If objSegmList.length = 0 Then
      intmax = 100
    Else
      intmax = 100 / objSegmList.length
    End If
    intPrevStepPerc = 0
    For Each objSegm In objSegmList
      intPercent = intPercent + 1

      intCurrStepPerc = CShort(Math.Round(intmax * intPercent, 0))

      If intPrevStepPerc < intCurrStepPerc Then
        frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 2, 9, 1, False, "", False) & intCurrStepPerc & "%")
        intPrevStepPerc = intCurrStepPerc
      End If

      ' A segment carrying view-of takes its key from the referenced segment in the document its
      ' DocumentDef is a view of. The owner becomes that base document, so the psk field is looked
      ' up there.
      strKey = rpU.GetAttribute(objSegm, "view-of")
      If strKey <> "" Then
        'The element of the view but does not know the doc-id
        objSegmAlt = objSegm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & objSegm.selectSingleNode("ancestor::DocumentDef/view-of").text & "']")
        strKey = rpU.GetAttribute(objSegmAlt.selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(strKey, False, False)), "id")
        strOwner = rpU.GetChildNdText(objSegmAlt, "name")
      Else
        strKey = objSegm.getAttribute("id")
        strOwner = rXdU.GetOwnerDefName(objSegm, "")
      End If

      ' The psk field must sit in the owner's basic array with xds-id 0 and an xjoin equal to the
      ' key. Otherwise the run stops with error 130.
      objFld = objDad.DOM.selectSingleNode(rDdU.DadDocRef & "[@name='" & strOwner & "']/array/field[@xds-id='0' and @xjoin='" & strKey & "' and @name='psk' and ../@basic='True']")
      If objFld Is Nothing Then
        With mobjError
          .ClassName = "CblvCrdMaster"
          .Description = RpLang("CblvCrdMaster", 2, 10, 1, False, "", False) & objSegm.getAttribute("name") & RpLang("CblvCrdMaster", 2, 10, 2, False, "", False) & objSegm.getAttribute("id") & RpLang("CblvCrdMaster", 2, 10, 3, False, "", False)
          .Number = 130
          .ProcedureName = "MarkDADInXDS"
          .Reference = rXdU.GetSegmentWayInXDS(objSegm)
        End With
        MarkDADInXDS = False
        Exit Function
      End If

      ' Example: key 15 gives the psk field's DAD path followed by "/p15".
      objSegm.setAttribute("psk-dad-path", rDdU.GetFieldNodeDADPath(objFld) & "/p" & strKey)

      Application.DoEvents()
      If rpFrmLdr.WizardStopEvent Then
        mobjError.AdoptContent(bdGenerateError007)
        Exit Function
      End If
    Next

    frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 2, 11, 1, False, "", False))
    frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 2, 8, 1, False, "", False))

    objDad.DOM.setProperty("SelectionLanguage", "XPath")

    '---------------------------
    ' Foreign keys for pseudo (elements)
    '---------------------------
    objSegmList = objXds.DOM.selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[not(pseudo[.!='none' and .!=''])]/content//element[starts-with(@repeat, 'user') and (starts-with(@source, 'o') or starts-with(@source, 'i')  or (starts-with(@source, 'f') and not(contains(@source, '::'))))]")             ' <-- can not be a pseudo none

    intPercent = 0
    If objSegmList.length = 0 Then
      intmax = 100
    Else
      intmax = 100 / objSegmList.length
    End If
    intPrevStepPerc = 0
    For Each objSegm In objSegmList
      intPercent = intPercent + 1

      intCurrStepPerc = CShort(Math.Round(intmax * intPercent, 0))

      If intPrevStepPerc < intCurrStepPerc Then
        frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 2, 9, 1, False, "", False) & intCurrStepPerc & "%")
        intPrevStepPerc = intCurrStepPerc
      End If

      strKey = rpU.GetAttribute(objSegm, "view-of")
      If strKey <> "" Then
        'The element of the view but does not know the doc-id
        objSegmAlt = objSegm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & objSegm.selectSingleNode("ancestor::DocumentDef/view-of").text & "']")
        strKey = rpU.GetAttribute(objSegmAlt.selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(strKey, False, False)), "id")
        strOwner = rpU.GetChildNdText(objSegmAlt, "name")
      Else
        strKey = objSegm.getAttribute("id")
        strOwner = rXdU.GetOwnerDefName(objSegm, "")
      End If

      objFld = objDad.DOM.selectSingleNode(rDdU.DadDocRef & "[@name='" & strOwner & "']/array/field[@xds-id='0' and @xjoin='" & strKey & "' and @name='psk' and ../@basic='True']")
      If objFld Is Nothing Then
        With mobjError
          .ClassName = "CblvCrdMaster"
          .Description = RpLang("CblvCrdMaster", 2, 10, 1, False, "", False) & objSegm.getAttribute("name") & RpLang("CblvCrdMaster", 2, 10, 2, False, "", False) & objSegm.getAttribute("id") & RpLang("CblvCrdMaster", 2, 10, 3, False, "", False)
          .Number = 130
          .ProcedureName = "MarkDADInXDS"
          .Reference = rXdU.GetSegmentWayInXDS(objSegm)
        End With
        MarkDADInXDS = False
        Exit Function
      End If

      objSegm.setAttribute("psk-dad-path", rDdU.GetFieldNodeDADPath(objFld) & "/p" & strKey)

      Application.DoEvents()
      If rpFrmLdr.WizardStopEvent Then
        mobjError.AdoptContent(bdGenerateError007)
        Exit Function
      End If
    Next

    frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 2, 11, 1, False, "", False))
    frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 3, 1, 1, False, "", False))

    objDad.DOM.setProperty("SelectionLanguage", "XPath")

    '---------------------------
    ' Select and specific keys
    '---------------------------
    objFldSegmList = objDad.DOM.selectNodes(rDdU.DadDocRef & rpSettings.ConfigVer.UpdateCondition & "/array[@basic='True']/field[starts-with(@name,'fdk')]")
    ' The fdk fields (select keys) and fsk fields (specific keys) come from the basic arrays of
    ' the DAD. objListWithRef holds the XDS segments whose source-key must borrow a select number.
    objFldSegm = objDad.DOM.selectNodes(rDdU.DadDocRef & rpSettings.ConfigVer.UpdateCondition & "/array[@basic='True']/field[starts-with(@name,'fsk')]")
    objListWithRef = objXds.DOM.selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[not(view-of[.!='']) and not(pseudo[.!='none' and .!=''])]/content//*[@source-key and @source-key!='']")

    ' Select numbers start at 20001 and are shared by select and specific keys. intSpecNum feeds
    ' the suffix used when a segment already has a specific-num.
    intSelNum = 20001
    intSpecNum = 10
    intPercent = 0
    intPrevStepPerc = 0
    ' One progress scale covers all three following loops. intPercent is not reset between them,
    ' so the percentage keeps rising through the source-key and specific-key passes.
    If objFldSegmList.length + objFldSegm.length + objListWithRef.length = 0 Then
      intmax = 100
    Else
      intmax = 100 / (objFldSegmList.length + objFldSegm.length + objListWithRef.length)
    End If

    For Each objFld In objFldSegmList
      intPercent = intPercent + 1

      intCurrStepPerc = CShort(Math.Round(intmax * intPercent, 0))

      If intPrevStepPerc < intCurrStepPerc Then
        frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 3, 2, 1, False, "", False) & intCurrStepPerc & "%")
        intPrevStepPerc = intCurrStepPerc
      End If

      ' The field's grandparent is the DAD document element, whose name is the XDS document name.
      ' The segment is found by matching its id to the field's xjoin.
      strOwner = rpU.GetAttribute(objFld.parentNode.parentNode, "name")
      objXdsFld = objXds.DOM.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strOwner & "']/content//*[@id='" & objFld.getAttribute("xjoin") & "']")
      If Not objXdsFld Is Nothing Then
        ' Marks the segment as a select key and gives it the next number, e.g. the first fdk found
        ' gets 20001 and the second 20002.
        rXdU.SetNonTextSegmAttr(objXdsFld, "select-node", "select")
        rXdU.SetNonTextSegmAttr(objXdsFld, "select-num", CStr(intSelNum))

        If objXdsFld.nodeName = "area" Then
          ' For an area, the same number is pushed down to its children by
          ' MarkSelectNdNumbInChildren.
          MarkSelectNdNumbInChildren(objXdsFld, CStr(intSelNum))
        End If
        intSelNum = intSelNum + 1

        ' key-dad-path uses the "/f" prefix for select keys. Specific keys later use "/k".
        ' foreign-dad-path is resolved from the segment id through GetForeignDADId.
        rXdU.SetNonTextSegmAttr(objXdsFld, "key-dad-path", rDdU.GetFieldNodeDADPath(objFld) & "/f" & objXdsFld.getAttribute("id"))
        rXdU.SetNonTextSegmAttr(objXdsFld, "foreign-dad-path", rDdU.GetElementDADPath(rDdU.GetForeignDADId(objXdsFld.getAttribute("id"))))
      Else
        ' An fdk field without a matching XDS segment ends the run with error 198.
        With mobjError
          .ClassName = "CblvCrdMaster"
          .Description = RpLang("CblvCrdMaster", 3, 3, 1, False, "", False) & objFld.getAttribute("xjoin") & RpLang("CblvCrdMaster", 3, 3, 2, False, "", False) & objFld.getAttribute("name") & RpLang("CblvCrdMaster", 3, 3, 3, False, "", False) & rpU.GetAttribute(objFld.parentNode, "id") & RpLang("CblvCrdMaster", 3, 3, 4, False, "", False) 'Field with XJoin "" and Name "" in "" does not exists in the XDS definition"
          .Number = 198
          .ProcedureName = "MarkDADInXDS"
        End With
        Exit Function
      End If

      Application.DoEvents()
      If rpFrmLdr.WizardStopEvent Then
        mobjError.AdoptContent(bdGenerateError007)
        Exit Function
      End If
    Next

    frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 3, 4, 1, False, "", False))

    '---------------------------
    ' Source keys
    '---------------------------
    intPrevStepPerc = 0
    ' Must run after the fdk pass, because each source-key copies the select-num that pass
    ' assigned to the referenced segment.
    For Each objXdsFld In objListWithRef
      intPercent = intPercent + 1

      intCurrStepPerc = CShort(Math.Round(intmax * intPercent, 0))

      If intPrevStepPerc < intCurrStepPerc Then
        frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 3, 5, 1, False, "", False) & intCurrStepPerc & "%")
        intPrevStepPerc = intCurrStepPerc
      End If

      strSourceKey = rpU.GetAttribute(objXdsFld, "source-key")
      ' A source-key starting with "/" is resolved from the content of the segment's own
      ' DocumentDef. Any other source-key is converted by ConvertReferenceToXDSPath and resolved
      ' from the segment itself.
      If Left(strSourceKey, 1) = "/" Then
        objRef = objXdsFld.selectSingleNode("ancestor::DocumentDef/content" & rXdU.ConvertSimpRefToXDSPath(strSourceKey, False))
      Else
        objRef = objXdsFld.selectSingleNode(rXdU.ConvertReferenceToXDSPath(strSourceKey, False, False))
      End If

      If Not objRef Is Nothing Then
        ' A referenced segment without a select-num is not a select key, which is error 197. A
        ' reference that resolves to nothing is skipped silently.
        If objRef.getAttributeNode("select-num") Is Nothing Then
          With mobjError
            .ClassName = "CblvCrdMaster"
            .Description = RpLang("CblvCrdMaster", 3, 6, 1, False, "", False) & vbCrLf & RpLang("CblvCrdMaster", 3, 6, 2, False, "", False) & vbCrLf & rXdU.GetSegmentWayInXDS(objXdsFld)
            .Number = 197
            .ProcedureName = "MarkDADInXDS"
            .Reference = rXdU.GetSegmentWayInXDS(objXdsFld)
          End With
          Exit Function
        End If

        ' The segment shares the referenced key's number, and an area passes it on to its
        ' children.
        rXdU.SetNonTextSegmAttr(objXdsFld, "select-num", objRef.getAttribute("select-num"))
        If objXdsFld.nodeName = "area" Then
          MarkSelectNdNumbInChildren(objXdsFld, objRef.getAttribute("select-num"))
        End If
      End If

      Application.DoEvents()
      If rpFrmLdr.WizardStopEvent Then
        mobjError.AdoptContent(bdGenerateError007)
        Exit Function
      End If
    Next

    frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 3, 7, 1, False, "", False))
    frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 3, 8, 1, False, "", False))

    '---------------------------
    ' Specific keys
    '---------------------------
    intPrevStepPerc = 0
    ' Specific keys are processed last, so the select-node values set by the fdk pass decide each
    ' segment's state.
    For Each objFld In objFldSegm
      intPercent = intPercent + 1

      intCurrStepPerc = CShort(Math.Round(intmax * intPercent, 0))

      If intPrevStepPerc < intCurrStepPerc Then
        frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 3, 9, 1, False, "", False) & intCurrStepPerc & "%")
        intPrevStepPerc = intCurrStepPerc
      End If

      'Search the segment in the final doc
      strOwner = rpU.GetAttribute(objFld.parentNode.parentNode, "name")
      objXdsFld = objXds.DOM.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strOwner & "']/content//*[@id='" & objFld.getAttribute("xjoin") & "']")

      If Not objXdsFld Is Nothing Then
        ' Transitions: no select-node becomes "specify" with a "/k" key-dad-path; "select" becomes
        ' "both"; a segment already "specify" or "both" is not renumbered and is flagged
        ' multi-specific.
        If objXdsFld.getAttributeNode("select-node") Is Nothing Then
          rXdU.SetNonTextSegmAttr(objXdsFld, "select-node", "specify")
          rXdU.SetNonTextSegmAttr(objXdsFld, "key-dad-path", rDdU.GetFieldNodeDADPath(objFld) & "/k" & objXdsFld.getAttribute("id"))
          blnKeySelected = True
        ElseIf objXdsFld.getAttribute("select-node") = "select" Then
          rXdU.SetNonTextSegmAttr(objXdsFld, "select-node", "both")
          blnKeySelected = True
        Else
          blnKeySelected = False
        End If

        If blnKeySelected Then
          ' A fresh specific-num takes the next shared number and resets the suffix counter to 10.
          ' If one already exists, a suffix is appended instead: "20005" becomes "20005_10", and
          ' the next such case gets "_11".
          If objXdsFld.getAttributeNode("specific-num") Is Nothing Then
            rXdU.SetNonTextSegmAttr(objXdsFld, "specific-num", CStr(intSelNum))
            If objXdsFld.nodeName = "area" Then
              ' For areas, the children receive the specific number together with the area's
              ' select-num, from the level given by GetFirstSpecificLevel.
              MarkSegSelectNdNumbInChildren(objXdsFld, CStr(intSelNum), objXdsFld.getAttribute("select-num"), rXdU.GetFirstSpecificLevel(objXdsFld), False)
            End If
            intSelNum = intSelNum + 1
            intSpecNum = 10
          Else
            'if already exist it forces to create a new one
            strSSNum = objXdsFld.getAttribute("specific-num") & "_" & intSpecNum
            rXdU.SetNonTextSegmAttr(objXdsFld, "specific-num", strSSNum)
            If objXdsFld.nodeName = "area" Then
              MarkSegSelectNdNumbInChildren(objXdsFld, strSSNum, objXdsFld.getAttribute("select-num"), rXdU.GetFirstSpecificLevel(objXdsFld), False)
            End If
            intSpecNum = intSpecNum + 1
          End If
          rXdU.SetNonTextSegmAttr(objXdsFld, "multi-specific", "false")
        Else
          ' Reached when a second fsk field maps to a segment that already has a specific key.
          rXdU.SetNonTextSegmAttr(objXdsFld, "multi-specific", "true")
        End If

      Else
        ' An fsk field without a matching XDS segment ends the run with error 199.
        With mobjError
          .ClassName = "CblvCrdMaster"
          .Description = RpLang("CblvCrdMaster", 3, 10, 1, False, "", False) & objFld.getAttribute("xjoin") & RpLang("CblvCrdMaster", 3, 10, 2, False, "", False) & objFld.getAttribute("name") & RpLang("CblvCrdMaster", 3, 10, 3, False, "", False) & rpU.GetAttribute(objFld.parentNode, "id") & RpLang("CblvCrdMaster", 3, 10, 4, False, "", False) 'Segment with XJoin "" and Name "" in "" does not exists in the XDS document"
          .Number = 199
          .ProcedureName = "MarkDADInXDS"
        End With
        Exit Function
      End If

      Application.DoEvents()
      If rpFrmLdr.WizardStopEvent Then
        mobjError.AdoptContent(bdGenerateError007)
        Exit Function
      End If
    Next

    '---------------------------
    ' Checks
    '---------------------------
    frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 3, 11, 1, False, "", False))
    frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 4, 1, 1, False, "", False))

    'check all checks in the final XDS in fdkeys or fskeys
    objInChecks = objXds.DOM.selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[not(view-of[.!='']) and not(pseudo[.!='none' and .!=''])]/content//*[@xchk-fdkey or @xchk-fskey]")  ' <-- can not be pseudo

    intPercent = 0
    strNames = ""
    intPrevStepPerc = 0
    If objInChecks.length = 0 Then
      intmax = 100
    Else
      intmax = 100 / objInChecks.length
    End If
    For Each objChkSegm In objInChecks
      intPercent = intPercent + 1

      intCurrStepPerc = CShort(Math.Round(intmax * intPercent, 0))

      If intPrevStepPerc < intCurrStepPerc Then
        frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 4, 2, 1, False, "", False) & intCurrStepPerc & "%")
        intPrevStepPerc = intCurrStepPerc
      End If
      ' MSXML returns null for a missing attribute, which arrives here as DBNull, so this test
      ' asks whether the marker exists. An fdk marker is satisfied by "select" or "both" and is
      ' then removed.
      If Not IsDBNull(objChkSegm.getAttribute("xchk-fdkey")) Then
        Select Case rpU.GetAttribute(objChkSegm, "select-node")
          Case "both", "select"
            objChkSegm.removeAttribute("xchk-fdkey")
          Case Else
            'Reports the problem on a notification
            strNames = strNames & vbCrLf & RpLang("CblvCrdMaster", 4, 3, 1, False, "", False) & "fdk - " & objChkSegm.getAttribute("xchk-fdkey")
        End Select
      End If
      ' An fsk marker is satisfied by "specify" or "both". Unsatisfied markers stay in place and
      ' their values are collected in strNames.
      If Not IsDBNull(objChkSegm.getAttribute("xchk-fskey")) Then
        Select Case rpU.GetAttribute(objChkSegm, "select-node")
          Case "both", "specify"
            objChkSegm.removeAttribute("xchk-fskey")
          Case Else
            'Reports the problem on a notification
            strNames = strNames & vbCrLf & RpLang("CblvCrdMaster", 4, 3, 1, False, "", False) & "fsk - " & objChkSegm.getAttribute("xchk-fskey")
        End Select
      End If
    Next objChkSegm

    ' Any unsatisfied marker records error 176 and skips every remaining phase and both saves.
    If strNames <> "" Then
      With mobjError
        .ClassName = "CblvCrdMaster"
        .Description = RpLang("CblvCrdMaster", 4, 4, 1, False, "", False) & vbCrLf & strNames
        .Number = 176
        .ProcedureName = "MarkDADInXDS"
      End With
    Else
      frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 4, 5, 1, False, "", False))
      frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 4, 6, 1, False, "", False))

      '---------------------------
      ' Interfaces
      '---------------------------
      objIntfDefList = objXds.DOM.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef" & rpSettings.ConfigVer.UpdateCondition)
      ' For each interface definition, collects the final non-pseudo documents that list it under
      ' interfaces, joining their names and DAD paths into matching comma-separated lists.
      For Each objIntfDef In objIntfDefList
        'Run all defs that need it
        objDocAltList = objXds.DOM.selectNodes(rXdU.XdsFinalDocRef & "[not(pseudo[.!='none' and .!=''])]/interfaces/interface[@name='" & objIntfDef.selectSingleNode("name").text & "']")
        strDefList = ""
        strDADPaths = ""
        For Each objSegmDoc In objDocAltList
          If strDefList <> "" Then
            strDefList = strDefList & ","
            strDADPaths = strDADPaths & ","
          End If
          strDefList = strDefList & objSegmDoc.selectSingleNode("../../name").text
          ' The path uses the id of the DAD document's first array and the document id padded to 8
          ' digits, in the same form as pdk-dad-path.
          strDADPaths = strDADPaths & "/" & objDad.DOM.selectSingleNode(rDdU.DadDocRef & "[@name='" & objSegmDoc.selectSingleNode("../../name").text & "']/array[1]/@id").text & "/p" & Right("00000000" & objSegmDoc.selectSingleNode("../../id").text, 8)
        Next objSegmDoc

        If strDefList <> "" Then
          'Runs through the segments on the XDS file of this Interface
          ArrDocs = Split(strDefList, ",")
          ' Only when at least one document uses the interface, each named top-level segment of
          ' its content is marked through MarkDADInChildIntf. The interface expression and the
          ' document names are passed along, and a failure ends the run.
          objSegmIntfList = objIntfDef.selectNodes("content/*[@name]")
          strExpr = "/interface[@name='" & objIntfDef.selectSingleNode("name").text & "']"
          For Each objIntfSegm In objSegmIntfList
            'Run through children to mark
            If Not MarkDADInChildIntf(objIntfSegm, strExpr, ArrDocs) Then
              MarkDADInXDS = False
              Exit Function
            End If
          Next
        End If

        ' Creates docs and dad-paths on the first run and overwrites their text on later runs. An
        ' interface used by no document gets empty lists.
        If objIntfDef.selectSingleNode("docs") Is Nothing Then
          objIntfDef.appendChild(objXds.DOM.createElement("docs")).text = strDefList
          objIntfDef.appendChild(objXds.DOM.createElement("dad-paths")).text = strDADPaths
        Else
          objIntfDef.selectSingleNode("docs").text = strDefList
          objIntfDef.selectSingleNode("dad-paths").text = strDADPaths
        End If

        Application.DoEvents()
        If rpFrmLdr.WizardStopEvent Then
          mobjError.AdoptContent(bdGenerateError007)
          Exit Function
        End If
      Next

      frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 4, 7, 1, False, "", False))

      '---------------------------
      ' Lines for views
      '---------------------------
      'search for all the docs that are view of something
      objDocList = objXds.DOM.selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[view-of[.!='']]")
      ' View documents were excluded from the earlier phases. Here they inherit DAD data from the
      ' document named in their view-of child.
      frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 4, 8, 1, False, "", False))

      intPercent = 0
      intmax = 100
      intPrevStepPerc = 0
      If objDocList.length > 0 Then intmax = 100 / objDocList.length
      For Each objSegmDoc In objDocList
        intPercent = intPercent + 1

        intCurrStepPerc = CShort(Math.Round(intmax * intPercent, 0))

        If intPrevStepPerc < intCurrStepPerc Then
          frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 4, 9, 1, False, "", False) & intCurrStepPerc & "%")
          intPrevStepPerc = intCurrStepPerc
        End If

        strDefName = rpU.GetChildNdText(objSegmDoc, "name")

        'The document the view is made of
        objSegmAlt = objXds.SelectSingleNode(rXdU.XdsFinalDocRef & "[name='" & rpU.GetChildNdText(objSegmDoc, "view-of") & "']")
        ' Copies the base document's pdk-dad-path onto the view, so the view points at the base
        ' document's storage.
        rpU.AdoptAttribute("pdk-dad-path", objSegmAlt, objSegmDoc, False, "", False)

        ' Builds a filter from the array id in pdk-dad-path. Example: "/12/p00000042" splits into
        ' "", "12", "p00000042", so a view named Orders gets "T12.xc_vwtp='Orders'".
        objSegmDoc.setAttribute("view", "T" & Split(objSegmDoc.getAttribute("pdk-dad-path"), "/")(1) & ".xc_vwtp='" & rpU.GetChildNdText(objSegmDoc, "name") & "'")

        objSegmIntfList = objSegmDoc.selectNodes("./content/area")

        For Each objIntfSegm In objSegmIntfList
          ' Each top-level area of the view takes its DAD properties from the base document
          ' through CopyDadPropsToViewDocSegm. A failure ends the run without saving.
          If Not CopyDadPropsToViewDocSegm(objIntfSegm, objSegmAlt, rpU.GetChildNdText(objSegmDoc, "id"), False) Then Exit Function
        Next

        ' Clears the tempor-view-id markers left on the base document, so the next view of the
        ' same base starts clean.
        rpU.RemoveAttributes(objSegmAlt.selectNodes(".//*[@tempor-view-id]"), "tempor-view-id")
      Next

      '---------------------------
      ' dad-path on pseudo
      '---------------------------
      'Select all the invocations of pseudo docs
      frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 4, 10, 1, False, "", False))

      ' Segments of pseudo documents hold in xpsource-way an XPath to their source segment in the
      ' XDS. This phase comes last so that the sources already carry every attribute set above.
      objSegmList = objXds.DOM.selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[pseudo!='']/content//*[@xpsource-way[.!='']]")

      frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 4, 11, 1, False, "", False))

      intPercent = 0
      intmax = 100
      intPrevStepPerc = 0
      If objSegmList.length > 0 Then intmax = 100 / objSegmList.length
      For Each objSegm In objSegmList
        intPercent = intPercent + 1

        intCurrStepPerc = CShort(Math.Round(intmax * intPercent, 0))

        If intPrevStepPerc < intCurrStepPerc Then
          frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 4, 12, 1, False, "", False) & intCurrStepPerc & "%")
          intPrevStepPerc = intCurrStepPerc
        End If

        objSegmAlt2 = objXds.SelectSingleNode(objSegm.getAttribute("xpsource-way"))

        ' Copies the eight DAD and key attributes listed here from the source segment to the
        ' pseudo segment.
        rpU.AdoptAttribute("dad-id", objSegmAlt2, objSegm, False, "", False)
        rpU.AdoptAttribute("dad-path", objSegmAlt2, objSegm, False, "", False)
        rpU.AdoptAttribute("key-dad-path", objSegmAlt2, objSegm, False, "", False)
        rpU.AdoptAttribute("foreign-dad-path", objSegmAlt2, objSegm, False, "", False)

        rpU.AdoptAttribute("select-node", objSegmAlt2, objSegm, False, "", False)
        rpU.AdoptAttribute("select-num", objSegmAlt2, objSegm, False, "", False)
        rpU.AdoptAttribute("specific-num", objSegmAlt2, objSegm, False, "", False)
        rpU.AdoptAttribute("multi-specific", objSegmAlt2, objSegm, False, "", False)
      Next

      frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 5, 1, 1, False, "", False))
      frmMain.WizardAddDoneItem(RpLang("CblvCrdMaster", 6, 9, 2, False, "", False)) 'Updating the XDS template file.....

      ' The three follow-up steps run in this order on the marked document, and any failure skips
      ' both saves.
      If Not SetDADsToUpdateXDS(objXds, objInputXdsDomForUpdate) Then
        MarkDADInXDS = False
        Exit Function
      End If

      If Not PrepareURD(objXds) Then
        MarkDADInXDS = False
        Exit Function
      End If

      If Not PrepareWTB(objXds) Then
        MarkDADInXDS = False
        Exit Function
      End If

      ' The XDS is saved first; the DAD is saved only if that save reports error number 0, and a
      ' failure on either is passed on through mobjError.
      objXds.Save("")
      If objXds.RpError.Number <> 0 Then
        mobjError.AdoptContent(objXds.RpError)
        MarkDADInXDS = False
      Else
        objDad.Save("")
        If objDad.RpError.Number <> 0 Then
          mobjError.AdoptContent(objDad.RpError)
          MarkDADInXDS = False
        Else
          frmMain.WizardChangeLastItem(RpLang("CblvCrdMaster", 6, 10, 2, False, "", False))

          MarkDADInXDS = True
        End If
      End If
    End If

  End Function

End Class
