Option Compare Text

Partial Friend Class CblvCrpDocEnclosure

    ''' <summary>
    ''' Repeat-table segments from the linked documents are appended to this document's doc-new and
    ''' structure files. Each link gets fdk/fsk keys matching dkey/skey keys on the copied segments.
    ''' </summary>
    Public Sub CompleteDocTemplates(ByRef strRoleFolder As String)
        'Append repeat templates to the TOs documents and redefine the destinations of functional links
        'from document elements towards the appended template segments

        Dim objDocNewSource As New CdatXML
        Dim objDocNewOutput As New CdatXML
        Dim objForeignDoc As New CdatXML
        Dim objSelectNodes As MSXML2.IXMLDOMNodeList
        Dim objSelectSubNodes As MSXML2.IXMLDOMNodeList
        Dim objSelectNode As MSXML2.IXMLDOMElement
        Dim objSelectSubNode As MSXML2.IXMLDOMElement

        Dim objDocTempSegment As MSXML2.IXMLDOMElement
        Dim objForeignSourceSegment As MSXML2.IXMLDOMElement
        Dim objForeignSelectSegment As MSXML2.IXMLDOMElement
        Dim strXDSPath As String
        Dim strRoleSubFld As String
        Dim intTempKey As Short

        Dim strRoleContentDir As String
        strRoleContentDir = strRoleFolder & "\" & Name

        mstrRoleFolder = strRoleFolder

        ' The member is set only here. PutPrintTempsTogether uses it to name its files, so this
        ' method must run before that one.
        mstrRoleSubFld = rpU.RemoveFileName(strRoleFolder)(1)

        objSelectNodes = mobjDocDefElement.selectNodes("content//*[@select-node='select' or @select-node='both']")

        ' With nothing to select, no file is read or written and mobjError stays untouched.
        If objSelectNodes.length = 0 Then
            Exit Sub
        End If

        'Load the document new file of the document

        If Not objDocNewSource.Load("doc-new", mstrRoleSubFld, Name) Then
            mobjError.AdoptContent(objDocNewSource.RpError)
            Exit Sub
        End If

        'Try to load the document structure file

        If Not objDocNewOutput.Load(strRoleContentDir & "\" & rpSettings.System_Renamed.FlOutputRolesDocStructure) Then
            ' Load and save failures share one message and are told apart only by Number (413 and
            ' 414).
            GoTo ErrorLoad
        End If

        ' Keys are written as "#0" & key, for example 100 becomes "#0100". The select and source
        ' sides of one link must get the same number, so the counter only advances after both are
        ' stamped.
        intTempKey = 100

        'For all document elements in the PT whose content are a source of repeat tables..

        For Each objSelectNode In objSelectNodes

            'Load the 'doc-new' file of the corresponding document source element
            'and add it to the target document structure
            strXDSPath = objSelectNode.getAttribute("xsource-way")
            strRoleSubFld = rXdU.GetDocumentNameFromXDSPath(strXDSPath)
            If Not objForeignDoc.Load(strRoleFolder & "\" & strRoleSubFld & "\" & rpSettings.System_Renamed.FlOutputRolesDocNew) Then GoTo ErrorLoad
            objDocTempSegment = objForeignDoc.DocumentElement.firstChild.cloneNode(True)

            ' This dkey marks the cloned doc-new tree. The fdk set just below carries the same
            ' value so the functional link resolves to this copy.
            objDocTempSegment.setAttribute("dkey", "#0" & intTempKey)

            'Direct the functional link of the current document element towards the Select Node duplicate in the structure
            objForeignSelectSegment = objDocNewSource.DocumentElement.firstChild.selectSingleNode("." & rXdU.GetSegmentReferenceInDocument(objSelectNode))
            objForeignSelectSegment.setAttribute("fdk", "#0" & intTempKey)
            intTempKey += 1

            If objSelectNode.getAttribute("select-node") = "both" Then

                ' If it is the '*' symbol option and of type "both" then we need also
                'to copy the segment pointed to by the static path

                objForeignSelectSegment.setAttribute("fsk", "#0" & intTempKey)
                objForeignSourceSegment = GetSourceRepeatTmpSegm(objSelectNode, objDocTempSegment)
                objForeignSourceSegment.setAttribute("skey", "#0" & intTempKey)
                intTempKey += 1

            End If

            ' Only specify-children that share the parent's select-num count as its
            ' sub-alternatives.
            objSelectSubNodes = objSelectNode.selectNodes("./*[@select-node='specify' and @select-num='" & objSelectNode.getAttribute("select-num") & "']")

            'Sub alternative options..
            For Each objSelectSubNode In objSelectSubNodes

                ' there may be several segments which need to be copied
                objForeignSourceSegment = GetSourceRepeatTmpSegm(objSelectSubNode, objDocTempSegment)

                ' If the link falls in a segment selected for more than one subalternative
                ' we add a copy of the segment for each individual sub-selection
                ' (assuming no more than two subselections for any option)

                If Mid(objForeignSourceSegment.getAttribute("skey"), 3, 1) = "1" Then
                    ' insertBefore returns the inserted clone, so the new key below goes on the
                    ' copy, and the original keeps the skey an earlier sub-selection linked to.
                    objForeignSourceSegment = objForeignSourceSegment.parentNode.insertBefore(objForeignSourceSegment.cloneNode(True), objForeignSourceSegment)
                End If

                objForeignSourceSegment.setAttribute("skey", "#0" & intTempKey)

                'The Functional Link in the destination fragment needs to point to the corresponding copy
                objForeignSelectSegment = objDocNewSource.DocumentElement.firstChild.selectSingleNode("." & rXdU.GetSegmentReferenceInDocument(objSelectSubNode))
                objForeignSelectSegment.setAttribute("fsk", "#0" & intTempKey)

                intTempKey += 1

            Next

            ' The clone is appended only after all skeys were stamped into it. Reloading
            ' objForeignDoc below does not disturb it.
            objDocNewSource.DocumentElement.appendChild(objDocTempSegment)

            'If the document has not been copied to the structure which has accumulated so far,
            'the 'doc-temp-structure' file is read and added in a similar way to the repeat templates 'doc-new' tree

            If objDocNewOutput.SelectNodes("/document-set/" & strRoleSubFld).length = 0 Then
                If Not objForeignDoc.Load(strRoleFolder & "\" & strRoleSubFld & "\" & rpSettings.System_Renamed.FlOutputRolesDocStructure) Then GoTo ErrorLoad
                objDocNewOutput.DocumentElement.appendChild(objForeignDoc.DocumentElement.firstChild.cloneNode(True))
            End If

        Next

        'The final document_new with rep tables is written

        If Not objDocNewSource.Save(strRoleContentDir & "\" & rpSettings.System_Renamed.FlOutputRolesDocNew) Then
            GoTo ErrorSave
        End If

        ' Success is judged from the return value of Save and from the DOM parse error.
        If objDocNewSource.DOM.parseError.errorCode <> 0 Then
            GoTo ErrorSave
        End If

        'The final document_structure with rep tables is written

        If Not objDocNewOutput.Save(strRoleContentDir & "\" & rpSettings.System_Renamed.FlOutputRolesDocStructure) Then
            GoTo ErrorSave
        End If

        If objDocNewOutput.DOM.parseError.errorCode <> 0 Then
            GoTo ErrorSave
        End If

        Exit Sub

ErrorLoad:
        With mobjError
            .ClassName = "CblvCrpDocEnclosure"
            .Description = rpLang("CblvCrpDocEnclosure", 2, 1, 1) & Name & rpLang("CblvCrpDocEnclosure", 2, 1, 2) & strRoleContentDir & rpLang("CblvCrpDocEnclosure", 2, 1, 3)
            .Number = 413
            .ProcedureName = "CompleteDocTemplates"
        End With
        Exit Sub

ErrorSave:
        With mobjError
            .ClassName = "CblvCrpDocEnclosure"
            .Description = rpLang("CblvCrpDocEnclosure", 2, 1, 1) & Name & rpLang("CblvCrpDocEnclosure", 2, 1, 2) & strRoleContentDir & rpLang("CblvCrpDocEnclosure", 2, 1, 3)
            .Number = 414
            .ProcedureName = "CompleteDocTemplates"
        End With

    End Sub

    ''' <summary>
    ''' This returns False on any failure after adopting the error, because Exit Function leaves the
    ''' default value.
    ''' </summary>
    Private Function PutPrintTempsTogether(ByRef objAutomaticTemp As CdatXML) As Boolean
        'Date Last Modified:            2001-11-02
        'Description of Procedure:      Creates a new CxdX object for temp-list referring
        '                               to the latest obj.Print-Temps Element and uppons
        '                               that creates the doc-print-temp xml file for
        '                               the assigned role to the Document

        Dim objPrintTempNodes As MSXML2.IXMLDOMNodeList
        Dim objPrintTemp As MSXML2.IXMLDOMElement

        Dim strTempSource As String
        Dim strTempFileName As String

        Dim bolCdoc As Boolean

        Dim objTempList As New CdatXML
        Dim objInputPrintTemp As New CdatXML
        Dim objTemp As MSXML2.IXMLDOMElement

        Dim lngTempKey As Long

        lngTempKey = 0

        ' When the role matches the previous one, nothing is written and the existing list stands.
        If IsTheSameAsPrevRl Then
            Return True
        End If

        objTempList.SetAsNew("doc-temp-list", mstrRoleSubFld, Name)

        objTempList.InsertDocumentElement("temp-list")

        ' Without print temps, an empty temp-list file is still written.
        If PrintTempsElem Is Nothing Then
            If objTempList.Save() Then
                Return True
            Else
                mobjError.AdoptContent(objTempList.RpError)
                Exit Function
            End If
        End If

        objPrintTempNodes = PrintTempsElem.selectNodes("print-temp")

        For Each objPrintTemp In objPrintTempNodes

            Select Case rpU.GetAttribute(objPrintTemp, "temp-type")
                ' A missing temp-type is handled as a generated template.
                Case "", "generated"

                    ' automatic templates are generated on the fly on
                    'the basis of the output code and the template info
                    'we thus only need to check that the repeat templates
                    'required for the output are actually present in the
                    ' doc-add file
                    objAutomaticTemp.Save("doc-print-temp", mstrRoleSubFld, Name, lngTempKey)
                    If objAutomaticTemp.RpError.Number <> 0 Then
                        mobjError.AdoptContent(objAutomaticTemp.RpError)
                        Exit Function
                    End If

                    strTempFileName = objAutomaticTemp.FileName

                    bolCdoc = False
                    strTempSource = "automatic"

                Case "map"

                    objAutomaticTemp.Save("doc-print-temp", mstrRoleSubFld, Name, lngTempKey)
                    If objAutomaticTemp.RpError.Number <> 0 Then
                        mobjError.AdoptContent(objAutomaticTemp.RpError)
                        Exit Function
                    End If

                    strTempFileName = objAutomaticTemp.FileName
                    bolCdoc = False
                    strTempSource = "map"

                Case Else

                    ' First the document's own input template is tried. If it is not found, the
                    ' error is cleared and the template is loaded without the document name.
                    bolCdoc = objInputPrintTemp.Load("input-print-temp", , Name, lngTempKey, rpU.GetAttribute(objPrintTemp, "file-name"), , False)
                    If Not bolCdoc Then
                        ' The error is reset so the check after the retry only reflects the second
                        ' load.
                        objInputPrintTemp.RpError.Number = 0
                        objInputPrintTemp.Load("input-print-temp", , , lngTempKey, rpU.GetAttribute(objPrintTemp, "file-name"), , False)
                        If objInputPrintTemp.RpError.Number <> 0 Then
                            mobjError.AdoptContent(objInputPrintTemp.RpError)
                            Exit Function
                        End If
                    End If

                    objInputPrintTemp.Save("doc-print-temp", mstrRoleSubFld, Name, lngTempKey)
                    If objInputPrintTemp.RpError.Number <> 0 Then
                        mobjError.AdoptContent(objInputPrintTemp.RpError)
                        Exit Function
                    End If

                    strTempFileName = objInputPrintTemp.FileName
                    strTempSource = rpU.GetAttribute(objPrintTemp, "file-name")

            End Select

            'Inserting a temp element to document-print-temp
            objTemp = (objTempList.DocumentElement.appendChild(objTempList.CreateElement("temp")))

            ' role-file is written back onto the print-temp element because CreateDocPreviewCxd
            ' reads it for each method's file-name. This method must run first.
            objPrintTemp.setAttribute("role-file", strTempFileName)

            With objTemp
                ' Only the first template in the list is typed "first". All others are "next".
                .setAttribute("type", IIf(lngTempKey = 0, "first", "next"))
                .setAttribute("file", strTempFileName)
                .setAttribute("label", rpU.GetAttribute(objPrintTemp, "label"))
                .setAttribute("name", rpU.GetAttribute(objPrintTemp, "name"))
                .setAttribute("source", strTempSource)
                If rpU.GetAttribute(objPrintTemp, "temp-type") = "map" Then
                    .setAttribute("map-name", rpU.GetAttribute(objPrintTemp, "purpose"))
                End If
            End With

            lngTempKey = lngTempKey + 1

        Next

        ' write doc-temp-list file
        If Not objTempList.Save("", "", "") Then
            mobjError.AdoptContent(objTempList.RpError)
            Exit Function
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' This returns False without setting mobjError when no print temp qualifies or the DOM cannot
    ''' be built. Only a failed save records an error.
    ''' </summary>
    Private Function CreateDocPreviewCxd(ByVal strLangCode As String) As Boolean
        '   Date Last Modified        : 2003-06-03
        '   Description of Procedure  : Create the document preview file corresponding
        '                               to a CpmQ QuestionDocument object from the relevant
        '                               elements of its Docum. Context bound to the doc.

        Dim objPrintTemp As MSXML2.IXMLDOMElement
        Dim objParam As MSXML2.IXMLDOMElement

        Dim objSelectNodes As MSXML2.IXMLDOMNodeList
        Dim objParamNodes As MSXML2.IXMLDOMNodeList

        Dim completedDocCode As MSXML2.IXMLDOMElement
        Dim objMethod As MSXML2.IXMLDOMElement

        Dim bolDefaultOutput As Boolean

        Dim objDocPreviewCxd As New CdatXML

        CreateDocPreviewCxd = False

        If strLangCode = "" Then
            strLangCode = rpSettings.AppSettings.BasicCustomerDefaultLang
        End If

        ' Templates without any lang child qualify only for the default language. For default "en"
        ' the filter reads print-temp[lang[@code='en'] or not(lang)].
        bolDefaultOutput = IIf(rpSettings.AppSettings.BasicCustomerDefaultLang = strLangCode, True, False)

        objSelectNodes = PrintTempsElem.selectNodes("print-temp[lang[@code='" & strLangCode & "']" & IIf(bolDefaultOutput, " or not(lang)", "") & "]")

        ' When no template matches the language, the first print-temp is used.
        If objSelectNodes.length = 0 Then
            objSelectNodes = PrintTempsElem.selectNodes("print-temp[1]")
            'Me is the default output, or a test document lang is only tested
            'for the DD lang (mono-language documents)
        End If

        If objSelectNodes.length = 0 Then 'Temp Selection Failed
            Exit Function
        End If

        With objDocPreviewCxd

            If Not .SetAsNew("doc-brimeria-preview", RoleSubFolder, Name, , strLangCode) Then
                Exit Function
            End If

            ' loadXML replaces whatever content SetAsNew gave the DOM.
            If Not objDocPreviewCxd.DOM.loadXML("<?xml version='1.0' encoding='utf-8'?>" &
                                                "<cxd:definition " &
                                                "xmlns:cxd='" & rpData.NsBrimeriaDef & "'>" &
                                                "<cxd:document langs='mixed'>" &
                                                "<cxd:header><cxd:lang/><cxd:general/><cxd:document-features/></cxd:header>" &
                                                "<cxd:preview/></cxd:document>" &
                                                "</cxd:definition>") Then
                Exit Function
            End If

            ' The cxd prefix must be registered on the DOM before any XPath below can use it.
            objDocPreviewCxd.DOM.setProperty("SelectionNamespaces", "xmlns:cxd='" & rpData.NsBrimeriaDef & "'")

            completedDocCode = .SelectSingleNode("/cxd:definition/cxd:document")

            rpU.SetChildNdAttr(completedDocCode,
                               "cxd:header/cxd:general",
                               "icon", IconNameColorable
                               )

            completedDocCode.setAttribute("name", Name)

            With rpU.GetIElem(completedDocCode.selectSingleNode("cxd:header/cxd:document-features"))
                .setAttribute("short", Short_Renamed)
                .setAttribute("xds-id", Id)
                .setAttribute("dad-id", DadId)
                .setAttribute("key-xds-id", TypeId)
                If Color <> "" Then
                    .setAttribute("color", Color)
                End If
                If ViewOf <> "" Then
                    .setAttribute("view-of", ViewOf)
                End If
                If Pseudo <> "" Then
                    .setAttribute("pseudo", Pseudo)
                End If
            End With

            With rpU.GetIElem(completedDocCode.selectSingleNode("cxd:header/cxd:lang"))
                .setAttribute("code", strLangCode)
                .setAttribute("label", LabelForLang(strLangCode))
                .setAttribute("descr", DescrForLang(strLangCode))
            End With

            For Each objPrintTemp In objSelectNodes
                objMethod = rpU.InsertElm(completedDocCode.selectSingleNode("cxd:preview"), "cxd:method")
                objMethod.setAttribute("name", objPrintTemp.getAttribute("name"))
                objMethod.setAttribute("file-name", objPrintTemp.getAttribute("role-file"))

                Select Case rpU.GetAttribute(objPrintTemp, "temp-type")
                    Case "map"
                        ' The mapping stylesheet name comes from purpose. A purpose of "inv" gives
                        ' "mapp-get-inv.xsl".
                        objMethod.setAttribute("map-file-name", "mapp-get-" & objPrintTemp.getAttribute("purpose") & ".xsl")
                        objMethod.setAttribute("mapping", "true")
                    ' A missing temp-type counts as generated, matching PutPrintTempsTogether.
                    Case "generated", ""
                        objMethod.setAttribute("generated", "true")
                End Select

                With rpU.InsertElm(objMethod, "cxd:lang")
                    .setAttribute("code", strLangCode)
                    .setAttribute("label", rXdU.GetLangProperty(objPrintTemp, "label", strLangCode))
                End With
                objParamNodes = objPrintTemp.selectNodes("param")

                For Each objParam In objParamNodes
                    With rpU.InsertElm(objMethod, "cxd:with-param")
                        .setAttribute("name", objParam.getAttribute("name"))
                        .setAttribute("content", objParam.getAttribute("value"))
                        .setAttribute("phase", "preview")
                    End With
                Next
            Next

            CreateDocPreviewCxd = .Save()

            If Not CreateDocPreviewCxd Then
                mobjError.AdoptContent(.RpError)
            End If
        End With

    End Function

    ''' <summary>
    ''' The xsource-way part after "/content/" is resolved within the given segment. The walk then
    ''' climbs to the nearest ancestor-or-self that has an skey.
    ''' </summary>
    Private Function GetSourceRepeatTmpSegm(ByRef objSelectNodeElement As MSXML2.IXMLDOMElement, ByRef objForeignDocTempElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        ' Returns the repeat table template segment (the nearest element with a skey)
        'which matches with the xds-source path of the doc. element node
        'provided as input

        Dim objSelectSegm As MSXML2.IXMLDOMElement
        Dim strXPath As String

        ' "a/content/b/c" becomes "/b/c", a path relative to the template root.
        strXPath = "/" & rpU.SubstrAfter(objSelectNodeElement.getAttribute("xsource-way"), "/content/")
        objSelectSegm = objForeignDocTempElem.selectSingleNode("." & rXdU.ConvertXDSPathToReference(strXPath))

        While objSelectSegm.getAttributeNode("skey") Is Nothing
            objSelectSegm = objSelectSegm.parentNode
        End While

        Return objSelectSegm

    End Function

End Class
