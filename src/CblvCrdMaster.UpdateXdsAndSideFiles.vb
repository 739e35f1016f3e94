Option Compare Text

Imports MSXML2

Partial Friend Class CblvCrdMaster
	Implements _CMainCLASS

    '16.5.07
    '******************************************************************************
    'Purpose: Build USERS-REG-DEF for saving in devl-urd.xds
    '-Take one input parameter, that is complete XDS containing all data prepared before
    'Inputs:  objXDS      as CdatXDS              - intput xds containing all data for CD with content in one file
    '***
    'Returns  :  Boolean    - True                 - USERS-REG-DEF has been
    '           successfuly created and saved 
    '           False       - something was wrong 
    '                           during USERS-REG-DEF build
    '23.2.05
    Private Function PrepareURD(ByRef objXds As CdatXDS) As Boolean
        Dim objNewXML As CdatXML 'New object of CdatXML type - manages administrator USERS-REG-DEF xds file
        Dim objURDXdsElm As IXMLDOMElement 'XDSU element

        objNewXML = New CdatXML

        'initiate default return value
        PrepareURD = False

        'add administrator USERS-REG-DEF xds file elements
        With objNewXML
            .AppendNewDocElement("users-reg-def")
        End With

        'get only mandatory parts of XDS - user and registration definitions
        With objXds
            ' Only the first final document definition flagged users-register='true' is taken.
            objURDXdsElm = .selectSingleNode(rXdU.XdsFinalDocRef & "" &
    "[users-register='true']")
        End With

        'if some of user registration definitions has not been found return error message and exit function 
        If objURDXdsElm Is Nothing Then
            'prepare error object and add error message to start messages list
            With mobjError
                .ClassName = "CblvCmpDocumentDefs"
                .Description = rpLang("CblvCmpDocumentDefs", 3, 2, 1)
                .Number = 75
                .ProcedureName = "Complete"
            End With
            ' The caller receives False; unlike the save failure, nothing is added to the wizard
            ' list here.
            Exit Function
        Else
            'add it to the new BLVDEV user-registration-definition xds file
            objNewXML.DocumentElement.appendChild(objURDXdsElm.cloneNode(True))
            'save new, BLVDEV user-registration-definition xds file
            With objNewXML
                ' The node was deep-cloned before appending, so the source XDS keeps its
                ' definition whether or not this save succeeds.
                If Not .Save("devl-urd", "", "", 0, "", False) Then
                    mobjError.AdoptContent(objNewXML.RpError)

                    frmMain.WizardAddDoneItem(mobjError.Description)

                    Exit Function
                Else
                    'set return value indication everything is ok
                    PrepareURD = True
                End If
            End With
        End If

    End Function

    '30.4.07
    '******************************************************************************
    'Purpose: 
    'build and save WORK_TABLE_BUTTONS_XDD.xslt file, which contains xslt for
    '         add/edit doc_attached file buttons on pre-prepared work table
    '-Take one input parameter, that is complete XDS containing all data prepared before
    'Inputs:  objXDS      as CdatXDS              - intput xds containing all data for CD with content in one file 
    '***
    'Returns  :  Boolean    - True                 - file have been
    '           successfuly created and saved 
    '           False       - something was wrong 
    '                           during file build
    '30.4.07
    Private Function PrepareWTB(ByRef objXds As CdatXDS) As Boolean
        Dim objNewXML As CdatXML 'New object of CdatXML type - manages administrator xslt file
        Dim objWTBXslElms As MSXML2.IXMLDOMNodeList
        Dim objCallIcoLabElm As IXMLDOMElement 'call-template element
        Dim strDocType As String = ""
        Dim objArrayLineElm As IXMLDOMElement 'DOM element representing lines of arrays

        'creating objNewXML class instance
        objNewXML = New CdatXML

        'initiate default return value
        PrepareWTB = False

        'load administrator buttons xslt file
        With objNewXML
            If Not .Load("sh-wtb") Then
                mobjError.AdoptContent(objNewXML.RpError)
                Exit Function
            End If
        End With

        'First select nodes in xsl,
        'which make enabled the doc_att buttons 

        objNewXML.DOM.setProperty("SelectionNamespaces", "xmlns:xsl='" & rpData.NsXslt & "'")
        With objNewXML
            ' Only calls whose arrayId is still 0 are selected. Each rewrite below sets arrayId to
            ' a dad-id, so after saving, a later run picks up only the calls that are still unset.
            objWTBXslElms = .SelectNodes("/xsl:stylesheet" &
                                   "/xsl:template[contains(@name, '_xc_attf')]" &
                                   "/xsl:call-template" &
                                   "[starts-with(@name, 'iconAndLabelOfFile')" &
                                    " and xsl:with-param[@name='arrayId' and @select=0]]")
        End With

        If objWTBXslElms Is Nothing Then
            mobjError.AdoptContent(objNewXML.RpError)
            Exit Function
        End If

        For Each objCallIcoLabElm In objWTBXslElms

            'get object documentType
            strDocType = Trim(rpU.SubstrBetween(rpU.GetAttribute(CType(objCallIcoLabElm.selectSingleNode("xsl:with-param[@name='docType']" _
                                   ), IXMLDOMElement), "select"), "'"))

            ' Calls without a usable doc type are left unchanged.
            If strDocType = "" Then
                'any meaning to work with this template - hasnt presented object type
                Continue For
            End If

            'get new line from array
            objArrayLineElm = rXdU.SelectFinalSegment(objXds.DocumentElement,
                strDocType, "/content" & rXdU.ConvertSimpRefToXDSPath("/x_common/addition/reference", False))

            ' Doc types without the addition/reference array keep their template as loaded.
            If objArrayLineElm Is Nothing Then
                'probably probably current DT hasnt got document attached array
                Continue For
            End If

            ' With a parent id of 12, arrayKey becomes ../@S12, an attribute path, while
            ' arrayKeyAtt further down becomes 'S12', a quoted string literal.
            rpU.SetAttribute(CType(objCallIcoLabElm.selectSingleNode("xsl:with-param[@name='arrayKey']"), IXMLDOMElement), "select",
                           "../@S" & rpU.GetAttribute(CType(objArrayLineElm.parentNode, IXMLDOMElement), "id"))

            ' The caption id comes from the sibling element named caption of the array line,
            ' giving ../@E plus that id.
            rpU.SetAttribute(CType(objCallIcoLabElm.selectSingleNode("xsl:with-param[@name='fileLabel']"), IXMLDOMElement), "select",
                           "../@E" & rpU.GetAttribute(CType(objArrayLineElm.selectSingleNode("../element[@name='caption']"), IXMLDOMElement), "id"))
            rpU.SetAttribute(CType(objCallIcoLabElm.selectSingleNode("xsl:with-param[@name='arrayId']"), IXMLDOMElement), "select",
                           rpU.GetAttribute(objArrayLineElm, "dad-id"))
            rpU.SetAttribute(CType(objCallIcoLabElm.selectSingleNode("xsl:with-param[@name='fieldId']"), IXMLDOMElement), "select",
                           rpU.GetAttribute(objArrayLineElm, "id"))
            rpU.SetAttribute(CType(objCallIcoLabElm.selectSingleNode("xsl:with-param[@name='arrayKeyAtt']"), IXMLDOMElement), "select",
                           "'S" & rpU.GetAttribute(CType(objArrayLineElm.parentNode, IXMLDOMElement), "id") & "'")
            rpU.SetAttribute(CType(objCallIcoLabElm.selectSingleNode("xsl:with-param[@name='fileLabelAtt']"), IXMLDOMElement), "select",
                           "'E" & rpU.GetAttribute(CType(objArrayLineElm.selectSingleNode("../element[@name='caption']"), IXMLDOMElement), "id") & "'")

        Next

        'save new WORK_TABLE_BUTTONS_XDD.xslt
        With objNewXML
            ' The file is saved under the same name it was loaded from, so the rewritten calls
            ' replace the stored template.
            If Not .Save("sh-wtb", "", "", 0, "", False) Then
                mobjError.AdoptContent(objNewXML.RpError)

                frmMain.WizardAddDoneItem(mobjError.Description)

                Exit Function
            Else
                'set return value indication everything is ok
                PrepareWTB = True
            End If
        End With

    End Function

    ''' <summary>
    ''' Three passes run in order: update-condition elements from the complete XDS, then every
    ''' interface definition, then array types from the input DOM. The result is saved only after
    ''' all three, and a failed pattern load returns False before any change.
    ''' </summary>
    Private Function SetDADsToUpdateXDS(ByRef objCompleteXDS As CdatXDS,
        objInputXdsDomForUpdate As DOMDocument60) As Boolean
        'Purpose: set XDS to be updated
        '  - Copy pdk-dad-path to this XDS from complete XDS,
        '       only for elements for which to-update=true in complete XDS
        'Input: Complete XDS, XDS new data for update 
        'Return: True, if went OK 
        '3.12.2015
        '***
        Dim objToUpdXdsInfo As CdatXDS 'XDS containing selected elements from complete XDS
        Dim objUpdateCnd As IXMLDOMNodeList '16.3.2017
        Dim objCmpAreaElm As IXMLDOMElement, objCmpElementElm As IXMLDOMElement,
            objToUpdElementElm As IXMLDOMElement, objToUpdAreaElm As IXMLDOMElement

        'default result:
        SetDADsToUpdateXDS = False

        objToUpdXdsInfo = New CdatXDS

        'load pattern of form not requiring dictionary
        With objToUpdXdsInfo
            If Not .Load("to-update") Then
                mobjError.AdoptContent(objToUpdXdsInfo.RpError)
                Exit Function
            End If
        End With


        '17.5.2017: get all updated elements definition classifications (previously retyped to update in compy) 
        '   from the complete XDS - only update="true" elements are required
        With objCompleteXDS
            ' The selecting condition comes from the version settings, and the same condition is
            ' applied later to the input DOM.
            objUpdateCnd = .SelectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition)
        End With

        'for each element to be updated add pdk-dad-path to new XDS for updates 
        For Each objCmpElementElm In objUpdateCnd
            With objToUpdXdsInfo
                objToUpdElementElm = CType(.SelectSingleNode(
                          rXdU.XdsFinalDocRef & "" &
                          "[name='" & rpU.GetChildNdText(objCmpElementElm, "name") & "']"), IXMLDOMElement)
            End With
            ' Complete elements that have no same-named counterpart in the to-update pattern are
            ' skipped.
            If Not objToUpdElementElm Is Nothing Then

                rpU.AdoptAttribute("pdk-dad-path", objCmpElementElm, objToUpdElementElm)

                '23.8.2017: add view attribute for elements having alternative view - GoodsAtReq
                If rpU.GetChildNdText(objToUpdElementElm, "view-of") <> "" Then
                    rpU.AdoptAttribute("view", objCmpElementElm, objToUpdElementElm)
                End If

                Call SetDADsToUpdateXdsSegment(CType(objCmpElementElm.selectSingleNode("content"), IXMLDOMElement), CType(objToUpdElementElm.selectSingleNode("content"), IXMLDOMElement))
            End If

        Next

        'Go through all classifications|fields and areas and set 
        'to-update documentation elements   

        With objCompleteXDS
            ' Interface definitions are not filtered by the update condition; every one with a
            ' same-named counterpart is processed.
            objUpdateCnd = .SelectNodes("/XDS/Interface_Definitions/Interface_Defs_Group" & "" &
         "/InterfaceDef")
        End With

        'for each interface definition set dads in the new xds for updates 
        For Each objCmpAreaElm In objUpdateCnd
            With objToUpdXdsInfo
                objToUpdAreaElm = CType(.SelectSingleNode(
                          "/XDS/Interface_Definitions/Interface_Defs_Group" & "" &
                          "/InterfaceDef[name='" & rpU.GetChildNdText(objCmpAreaElm, "name") & "']"), IXMLDOMElement)
            End With
            If Not objToUpdAreaElm Is Nothing Then
                Call SetDADsToUpdateXdsSegment(CType(objCmpAreaElm.selectSingleNode("content"), IXMLDOMElement), CType(objToUpdAreaElm.selectSingleNode("content"), IXMLDOMElement))
            End If

        Next

        '17.5.2017: get all updated elements definition classifications (previously retyped to update in compy) 
        '   from the input XDS - only update="true" elements are required
        objUpdateCnd = objInputXdsDomForUpdate.selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition)

        'for each element to be updated set array types in new XDS for updates 
        For Each objCmpElementElm In objUpdateCnd
            With objToUpdXdsInfo
                objToUpdElementElm = CType(.SelectSingleNode(
                          rXdU.XdsFinalDocRef & "" &
                          "[name='" & rpU.GetChildNdText(objCmpElementElm, "name") & "']"), IXMLDOMElement)
            End With
            If Not objToUpdElementElm Is Nothing Then
                ' This pass reads the input DOM rather than the complete XDS and passes True, so
                ' only own-array and foreign-array are copied.
                Call SetDADsToUpdateXdsSegment(CType(objCmpElementElm.selectSingleNode("content"), IXMLDOMElement), CType(objToUpdElementElm.selectSingleNode("content"), IXMLDOMElement), True)
            End If
        Next

        'save xds containing dads for update
        With objToUpdXdsInfo
            If Not .Save() Then
                mobjError.AdoptContent(objToUpdXdsInfo.RpError)
                Exit Function
            End If
        End With

        'so, everything is ok
        SetDADsToUpdateXDS = True

    End Function

    ''' <summary>
    ''' Copies dad-related attributes from a complete segment onto the matching update segment, then
    ''' recurses through nested areas and elements.
    ''' </summary>
    Private Sub SetDADsToUpdateXdsSegment(ByRef objCmpSegmElm As IXMLDOMElement, ByRef objUpdSegmElm As IXMLDOMElement, Optional ByVal blnArrayTypes As Boolean = False)
        'Purpose:
        '1. collect from complete xds (objCmpSegmElm) all dads needed for update 
        '   (for all areas and elements in segment or nested segments: read:
        '         own-area attribute for areas/rows and 
        '         element-area attribute for elements/fields
        '          only if dad-id exists) 
        '2. set to fully update XDS (inputXds) dpk-dad-id calculated as
        '   concatenation of "D" + dad and similarly pdf-dpk-dad-id, file-pdk-dad-id for field elements
        'Inputs:
        'objCmpSegmElm - current segment in XDS with complete data including dads
        'objUpdSegmElm - current segment in update XDS without detailed info, which is to be added
        'blnArrayTypes - are there any array classifications?
        '2.4.2010
        '***
        'Locals:
        'obj*Lst* - related node list
        'obj*Elm* - an xml element
        'lngDadcount - count of processed Dads
        Dim objCmpAreaLst As MSXML2.IXMLDOMNodeList, objCmpAreaElm As MSXML2.IXMLDOMElement
        Dim objToUpdAreaLst As MSXML2.IXMLDOMNodeList, objToUpdAreaElm As MSXML2.IXMLDOMElement
        Dim blnResult As Boolean
        Dim lngDadCount As Long = 0

        ' A missing counterpart on either side quietly skips that whole branch.
        If objCmpSegmElm Is Nothing Or objUpdSegmElm Is Nothing Then
            Exit Sub
        End If

        'act segment with data for update
        If objCmpSegmElm.nodeName <> "content" Then
            ' In the array pass only the array type attributes are copied. The dad attributes were
            ' set by the earlier passes over the complete XDS.
            If blnArrayTypes Then
                'array segment is without data for update, but with a type, type needs to be copied
                rpU.AdoptAttribute("own-array", objCmpSegmElm, objUpdSegmElm)
                rpU.AdoptAttribute("foreign-array", objCmpSegmElm, objUpdSegmElm)
            Else
                'the rest of segments except content 
                'content element havent got dad related information
                rpU.AdoptAttribute("dad-id", objCmpSegmElm, objUpdSegmElm)
                rpU.AdoptAttribute("dad-path", objCmpSegmElm, objUpdSegmElm)
                rpU.AdoptAttribute("key-dad-path", objCmpSegmElm, objUpdSegmElm)
                rpU.AdoptAttribute("psk-dad-path", objCmpSegmElm, objUpdSegmElm)
                rpU.AdoptAttribute("foreign-dad-path", objCmpSegmElm, objUpdSegmElm)

                '3.6.2015: multiple value or NOT classification
                rpU.AdoptAttribute("select-node", objCmpSegmElm, objUpdSegmElm)
                rpU.AdoptAttribute("select-num", objCmpSegmElm, objUpdSegmElm)
                rpU.AdoptAttribute("specific-num", objCmpSegmElm, objUpdSegmElm)
                rpU.AdoptAttribute("multi-specific", objCmpSegmElm, objUpdSegmElm)

            End If
        End If

        'if current segment produced update info got to the end
        'then read all nested areas to which the init segment was produced:
        If objCmpSegmElm.nodeName <> "element" Then
            'the rest: areas
            With objCmpSegmElm
                ' Only area and element children are walked, in document order. An element's own
                ' children are never visited because of the check above.
                objCmpAreaLst = .selectNodes("*[name()='area' or name()='element']")
            End With
            With objUpdSegmElm
                objToUpdAreaLst = .selectNodes("*[name()='area' or name()='element']")
            End With

            'read all nested areas and elements for which the current segment/area produces update info
            For Each objCmpAreaElm In objCmpAreaLst
                ' Children are paired by position first: the nth area or element in the complete
                ' segment is tried against the nth one in the update segment. The pair is accepted
                ' only when both the node name and the name attribute match.
                If lngDadCount < objToUpdAreaLst.length Then
                    'record exists in complete xds and in update xds?
                    objToUpdAreaElm = objToUpdAreaLst(CInt(lngDadCount))
                    ' Both operands of And are evaluated, so reading name on each side never
                    ' depends on the node name check.
                    blnResult = objCmpAreaElm.nodeName = objToUpdAreaElm.nodeName _
                        And objCmpAreaElm.getAttribute("name") = objToUpdAreaElm.getAttribute("name")
                Else
                    objToUpdAreaElm = Nothing
                    blnResult = False
                End If

                'if record doesnt exist for complete and update xds
                If Not blnResult Then
                    'try to find the same record in update xds
                    'only with the same name
                    objToUpdAreaElm = objUpdSegmElm.selectSingleNode(objCmpAreaElm.nodeName & "[@name='" & objCmpAreaElm.getAttribute("name") & "']")
                End If

                'recursively update nested segment of the element of an area
                Call SetDADsToUpdateXdsSegment(objCmpAreaElm, objToUpdAreaElm, blnArrayTypes)

                ' The counter advances on every complete child, even when the name lookup was
                ' used. After one extra or missing child, later positional checks are shifted and
                ' depend on the name lookup.
                lngDadCount += 1
            Next
        End If

    End Sub
End Class
