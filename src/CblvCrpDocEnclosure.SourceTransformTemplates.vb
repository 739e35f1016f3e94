' Builds the temporary XSLT templates that transform source data for a document definition, and
' records which select and specific numbers occur. CreateSrcTransformTemps walks the content of
' mobjDocDefElement twice. The first pass takes nodes marked select or both and fills and saves
' one doc-dsn template for each. The second pass takes nodes marked specify or both and hands them
' to the single- or multi-specific builders. Both passes register numbers through AddSnItem in a
' shared doc-sn-list document, which is saved only after both finish. Option Compare Text makes
' the string tests here, such as the checks for "true", case-insensitive.
Option Compare Text

Partial Friend Class CblvCrpDocEnclosure

  '''<summary>creates temporary XSLTs for schema, header and body
  '''</summary>
  Public Sub CreateSrcTransformTemps(ByRef strRoleSubFolder As String)
    Dim objSlDat As New CdatXML
    Dim objDsDat As New CdatXML
    Dim objTmDat As New CdatXML
    Dim xelTStBody As MSXML2.IXMLDOMElement
    Dim xelTStHead As MSXML2.IXMLDOMElement
    Dim xelTStLastBodyTemp As MSXML2.IXMLDOMElement
    Dim xelTableHead As MSXML2.IXMLDOMElement
    Dim xelNbSelNd As MSXML2.IXMLDOMElement
    Dim xelRelElement As MSXML2.IXMLDOMElement
    Dim xnlNbSelNd As MSXML2.IXMLDOMNodeList
    Dim xnlRelElement As MSXML2.IXMLDOMNodeList


    Dim strNum As String
    Dim blnMulCol As Boolean
    Dim strSBName As String
    Dim strXSrcName As String
    ' When IsTheSameAsPrevRl is set, nothing is rebuilt and no list is written.
    If Me.IsTheSameAsPrevRl Then Exit Sub
    If Not objDsDat.SetAsNew("doc-sn-list", strRoleSubFolder, Name, 0, "", False) Then GoTo Err_DsLabel

    objDsDat.InsertDocumentElement("sn-list", "")

    xnlNbSelNd = mobjDocDefElement.selectNodes("./content//*[@select-node='select' or @select-node='both']")
    For Each xelNbSelNd In xnlNbSelNd
      strNum = xelNbSelNd.getAttribute("select-num")
      ' Each select-node gets its own doc-dsn file keyed by its numeric id; a failure jumps to
      ' Err_SlLabel and leaves the sn-list unsaved.
      If Not objSlDat.SetAsNew("doc-dsn", strRoleSubFolder, Name, rpU.ConvAttrToLng(xelNbSelNd, "id"), "", False) Then GoTo Err_SlLabel
      Call AddSnItem(objDsDat, "dsn", strNum, xelNbSelNd.getAttribute("id"))
      'template of the respective select-node
      xelTStBody = objSlDat.SelectSingleNode("/*/*[local-name()='template' and not(@name)]")
      'the sub-node of the template in body
      xelTStLastBodyTemp = objSlDat.SelectSingleNode("/*/*[@name='_body']").firstChild
      'the last sub-node of _body
      xelTableHead = objSlDat.DocumentElement.selectSingleNode("./*[@name='_body']").lastChild
      'goes out for head of table
      xelTStHead = objSlDat.SelectSingleNode("/*/*[@name='_head']/TABLE")

      strSBName = rXdU.GetDocumentNameFromXDSPath(rpU.GetAttribute(xelNbSelNd, "xsource-way"))
      ' The nameless template matches the source document name derived from xsource-way.
      xelTStBody.setAttribute("match", strSBName)
      strXSrcName = rpU.GetAttribute(xelNbSelNd, "redirect-ref")
      ' A redirected source takes its label from its interface definition: for redirect-ref "x/y"
      ' the InterfaceDef named "y" is used, so the value needs at least one "/".
      If strXSrcName <> "" Then
        xelTStHead.setAttribute("doclabel", "rozhraní " & xelNbSelNd.selectSingleNode("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name='" & Split(strXSrcName, "/")(1) & "']/label").text)
      Else
        xelTStHead.setAttribute("doclabel", rpU.GetChildNdText(xelNbSelNd.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strSBName & "']"), "label"))
      End If

      'read the xsd targeting to the cell defined for the select-num of the source
      Call objTmDat.Load("doc-new", strRoleSubFolder, Name, 0, "", False, False)
      ' From here the segment builders write into the _make_source template instead of the match
      ' template.
      xelTStBody = objSlDat.SelectSingleNode("/*/*[@name='_make_source']")

      Call CrTrasfTempForSegment(xelNbSelNd, xelTStBody, strNum, objTmDat, "")
      'goes out for the joint elements
      xnlRelElement = mobjDocDefElement.selectNodes("./content//*[@select-num='" & strNum & "' and not(contains(@source,'::')) and not(@select-node)]")
      For Each xelRelElement In xnlRelElement
        Call CrTrasfTempForSegment(xelRelElement, xelTStBody, strNum, objTmDat, "")
      Next
      ' Because of Option Compare Text, "TRUE" or "True" also turns on repeated columns; the last
      ' argument below is True only when redirect-ref is non-empty.
      blnMulCol = rpU.GetWordValue(rpU.GetAttribute(xelNbSelNd, "source-behaviour"), "show-repeats-on-select", False) = "true"
      Call CreateColsXSLT(xelTStLastBodyTemp, xelTableHead, xelTStHead, strNum, blnMulCol, rpU.GetWordValue(rpU.GetAttribute(xelNbSelNd, "source-behaviour"), "next-col-list", False), CBool(IIf(rpU.GetAttribute(xelNbSelNd, "redirect-ref") = "", False, True)))

      If Not objSlDat.Save("", "", "", 0, "", False) Then GoTo Err_SlLabel
    Next
    'goes out for the specific-nodes
    xnlNbSelNd = mobjDocDefElement.selectNodes("./content//*[@select-node='specify' or @select-node='both']")
    For Each xelNbSelNd In xnlNbSelNd
      ' Specific nodes use specific-num, so a node marked both is registered once as dsn and once
      ' as ssn.
      strNum = xelNbSelNd.getAttribute("specific-num")
      Call AddSnItem(objDsDat, "ssn", strNum, xelNbSelNd.getAttribute("id"))
      'some of specific nodes can be fulfilled from multiple sources
      If xelNbSelNd.getAttribute("multi-specific") = "true" Then
        ' A failed builder ends the sub without saving the sn-list and without adopting an error
        ' here.
        If Not CreateMultiSpecNdXSLT(xelNbSelNd, strRoleSubFolder, RpTransfer.rpCreatingPgs.WorkTableBodyXSL) Then Exit Sub
      Else
        If Not CreateSingleSpecNdXSLT(xelNbSelNd, strRoleSubFolder, RpTransfer.rpCreatingPgs.WorkTableBodyXSL) Then Exit Sub
      End If
    Next
    If Not objDsDat.Save("", "", "", 0, "", False) Then GoTo Err_DsLabel
    Exit Sub

Err_SlLabel:
    mobjError.AdoptContent(objSlDat.RpError)
    Exit Sub

Err_DsLabel:
    mobjError.AdoptContent(objDsDat.RpError)
  End Sub

  '''<summary>inserts sn element of the specific type for the specific number into  multinode name
  '''sn: e.g. <sn type='ssn' numb='9' id='idsp3408'></sn>
  '''</summary>
  Private Sub AddSnItem(ByRef objDat As CdatXML, ByRef strType As String, ByRef strNo As String, ByRef strID As String)
    Dim xelSN As MSXML2.IXMLDOMElement

    With objDat
      ' Only the first node for a given type and number is recorded; a later duplicate, such as a
      ' second ssn with numb 9, keeps the first id.
      If .SelectSingleNode("/sn-list/sn[@type='" & strType & "' and @numb='" & strNo & "']") Is Nothing Then
        xelSN = .AppendNewElement("sn")
        xelSN.setAttribute("type", strType)
        xelSN.setAttribute("numb", strNo)
        xelSN.setAttribute("id", strID)
      End If
    End With
  End Sub

End Class
