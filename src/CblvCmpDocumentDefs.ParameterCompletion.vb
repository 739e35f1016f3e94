' Fills in the missing parameters of one document definition held as an XML DOM node, checks them,
' and marks the definition complete so that later calls return at once. CompleteDocumentParameters
' reads the document name and checks the label. It writes defaults from application settings
' through SetParameterValue, then runs a fixed chain of Check functions, and any failure ends it
' with False. When the definition names a view-of document, SubstuctsViewTransfer copies that
' document's checks and output nodes into it. The view-of document also limits the secrecy level,
' section and open-lock values. Option Compare Text makes the string comparisons with = and <>
' here case-insensitive.
Option Compare Text

Partial Friend Class CblvCmpDocumentDefs

#Region " Declarations"
'================================================
'          Functions of complecting and checking 
'================================================

#End Region

#Region " Complete document parameters"
    ''' <summary>
    ''' Returns True only when the definition was already complete or every step passed; each early
    ''' exit leaves the default False. Errors raised here go into mobjError with number 134 for a
    ''' label mismatch or 152 through GetBaseError, and errors from mobjSpecFuns are adopted in
    ''' place.
    ''' </summary>
    Private Function _
        CompleteDocumentParameters( _
            ByRef objDocumentDef As MSXML2.IXMLDOMNode) _
    As Boolean
        Dim strId As String
        Dim strName As String
        Dim strViewOfName As String
        Dim objViewOfDef As MSXML2.IXMLDOMElement = Nothing
        Dim strErr As String
        With rpU
            strName = _
                .GetChildNdText(objDocumentDef, "name")
        End With
        ' A missing id element would raise on .text; the error is suppressed so strId stays empty,
        ' and it only seeds the temporary id created further down.
        On Error Resume Next
        strId = objDocumentDef.selectSingleNode("./id").text
        On Error GoTo 0
        ' The xprm-cmp marker is written only as the last step of a successful run, so a
        ' definition that passed once skips every default and check on later calls.
        If HasDefined(objDocumentDef, "xprm-cmp") Then
            If objDocumentDef.selectSingleNode("./xprm-cmp").text = "true" Then
                CompleteDocumentParameters = True
                Exit Function
            End If
        End If
        If HasDefined(objDocumentDef, "label") Then
            ' An explicit label must turn into the same qualified name as the document name;
            ' otherwise error 134 is set and the function returns False without writing any
            ' defaults.
            If strName <> rpU.ConvertToQName(objDocumentDef.selectSingleNode("./label").text, False, False, False, False, 0, False) Then
                With mobjError
                    .ClassName = "CblvCmpDocumentDefs"
                    .Description = rpLang("CblvCmpDocumentDefs", 8, 6, 1, False, "", False) & _
                        objDocumentDef.selectSingleNode("./label").text & _
                        rpLang("CblvCmpDocumentDefs", 8, 6, 2, False, "", False) & strName & "'."
                    .Number = 134
                    .ProcedureName = "CompleteDocumentParameters"
                    .Reference = rXdU.GetSegmentWayInXDS(objDocumentDef)
                End With
                Exit Function
            End If
        Else
            ' With no label, one is derived from the name, e.g. "Sales_Order" gives the label
            ' "Sales Order".
            SetParameterValue(strName, "label", Replace(strName, "_", " "), False)
        End If
        With rpSettings.AppSettings
            ' Each default below is written only when the child's text is empty, so values already
            ' given in the definition are kept; cba is tested with HasDefined instead, so an
            ' existing but empty cba is left alone.
            If rpU.GetChildNdText(objDocumentDef, "short") = "" Then
                SetParameterValue(strName, "short", rXdU.ShortDownText(strName), False)
            End If
            'gets dad snippets
            If rpU.GetChildNdText(objDocumentDef, "dad-info") = "" Then
                SetParameterValue(strName, "dad-info", Trim(.InitDocumentDadInfo), False)
            End If

            If Not HasDefined(objDocumentDef, "cba") Then
                SetParameterValue(strName, "cba", "", False)
            End If
            If rpU.GetChildNdText(objDocumentDef, "concept") = "" Then
                SetParameterValue(strName, "concept", .InitDocumentConcept, False)
            End If
            If rpU.GetChildNdText(objDocumentDef, "descr") = "" Then
                SetParameterValue(strName, "descr", "", False)
            End If

            If rpU.GetChildNdText(objDocumentDef, "gappy") = "" Then
                ' The Boolean setting is turned into the text "true" or "false", the same forms
                ' the gappy check further down accepts.
                SetParameterValue(strName, "gappy", IIf(.InitDocumentGappy, "true", "false"), False)
            End If

            'gets group snippet
            If rpU.GetChildNdText(objDocumentDef, "group") = "" Then
                SetParameterValue(strName, "group", .InitDocumentGroup, False)
            End If

            'gets icon snippets
            If rpU.GetChildNdText(objDocumentDef, "icon") = "" Then
                SetParameterValue(strName, "icon", .InitDocumentIcon, False)
            End If
            ' This is read after the icon step, so icon-as-foreign takes whatever icon holds at
            ' this point.
            If rpU.GetChildNdText(objDocumentDef, "icon-as-foreign") = "" Then
                SetParameterValue(strName, "icon-as-foreign", rpU.GetChildNdText(objDocumentDef, "icon"), False)
            End If

            If rpU.GetChildNdText(objDocumentDef, "id") = "" Then
                SetParameterValue(strName, "id", mobjSpecFuns.CreateStrIdTemp(strId), False)
            End If
            'gets lock snippets
            If rpU.GetChildNdText(objDocumentDef, "open-lock") = "" Then
                SetParameterValue(strName, "open-lock", "false", False)
            End If
            'gets tool snippets
            If rpU.GetChildNdText(objDocumentDef, "tool-level") = "" Then
                SetParameterValue(strName, "tool-level", "", False)
            End If
            If rpU.GetChildNdText(objDocumentDef, "tool-section") = "" Then
                SetParameterValue(strName, "tool-section", "", False)
            End If

            'gets secrecy snippets
            If rpU.GetChildNdText(objDocumentDef, "secrecy-lev") = "" Then
                SetParameterValue(strName, "secrecy-lev", .InitDocumentSecrecyLev, False)
            End If

            'gets document section
            If rpU.GetChildNdText(objDocumentDef, "section") = "" Then
                SetParameterValue(strName, "section", .InitDocumentSection, False)
            End If
            'gets document style
            If rpU.GetChildNdText(objDocumentDef, "style") = "" Then
                SetParameterValue(strName, "style", .InitDocumentStyle, False)
            End If
            'gets document style of label
            If rpU.GetChildNdText(objDocumentDef, "style-of-label") = "" Then
                SetParameterValue(strName, "style-of-label", .InitDocumentStyleOfLabel, False)
            End If

            If rpU.GetChildNdText(objDocumentDef, "view-of") = "" Then
                SetParameterValue(strName, "view-of", "", False)
            End If

            ' The view-of value is read after its empty default is ensured; a non-empty name must
            ' resolve to another document definition, else the shared error exit runs. With no
            ' view-of, objViewOfDef stays Nothing and is passed to the lookups below as such.
            strViewOfName = rpU.GetChildNdText(objDocumentDef, "view-of")
            If strViewOfName <> "" Then
                objViewOfDef = rXdU.GetDocElemByName(strViewOfName, objDocumentDef, False, "")
                If objViewOfDef Is Nothing Then
                    strErr = rpLang("CblvCmpDocumentDefs", 6, 6, 1, False, "", False)
                    GoTo GetBaseError
                End If
            End If

        End With
        
        ' The checks run in this order and the first one returning False stops completion; only
        ' the language check's error is copied here from mobjSpecFuns.
        If Not CheckPrintTempsStruct(strName) Then Exit Function

        If Not CheckGroupParam(objDocumentDef) Then
            Exit Function
        End If

        If Not CheckViewOfParam(objDocumentDef) Then
            Exit Function
        End If

        If Not CheckPseudoParam(objDocumentDef) Then
            Exit Function
        End If
        
        If Not CheckDadInfo(objDocumentDef) Then
            Exit Function
        End If
        
        If Not CheckUsersRegister(objDocumentDef) Then
            Exit Function
        End If

        If Not CheckXcmnsParams(objDocumentDef) Then
            Exit Function
        End If

        If Not CheckFormPropsParam(objDocumentDef) Then
            Exit Function
        End If

        If Not CheckSchemasParam(objDocumentDef) Then
            Exit Function
        End If

        If Not CheckFunctnltyParam(objDocumentDef) Then
            Exit Function
        End If

        If Not mobjSpecFuns.CheckLangSubstructures(objDocumentDef, Nothing) Then
            mobjError.AdoptContent(mobjSpecFuns.RpError)
            Exit Function
        End If

        ' Copies checks and output nodes from the view-of document only when one was named and
        ' resolved above.
        If strViewOfName <> "" Then SubstuctsViewTransfer(objDocumentDef, objViewOfDef)

        'initial checks
        If (strViewOfName <> "") And (rpU.GetChildNdText(objDocumentDef, "pseudo") <> "") Then
            strErr = rpLang("CblvCmpDocumentDefs", 8, 7, 1, False, "", False)
            GoTo GetBaseError
        End If

        ' The secrecy level is rebuilt from the document's own value, the settings default and the
        ' view-of document's level.
        SetParameterValue(strName, "secrecy-lev", _
            mobjSpecFuns.CreateStrSecrecyLev( _
                "", rpU.GetChildNdText(objDocumentDef, "secrecy-lev"), _
                rpSettings.AppSettings.InitDocumentSecrecyLev, "", "", _
                rpU.GetChildNdText(objViewOfDef, "secrecy-lev")), False)

        ' The section is computed after the secrecy level, so the secrecy-lev text read here is
        ' the value just rebuilt above.
        SetParameterValue(strName, "section", _
            mobjSpecFuns.CreateStrSection( _
            "", objDocumentDef.selectSingleNode("section").text, _
            rpSettings.AppSettings.InitDocumentSection, _
            objDocumentDef.selectSingleNode("secrecy-lev").text, _
            "", "", "", True, "", "", _
            rpU.GetChildNdText(objViewOfDef, "section"), rpU.GetChildNdText(objViewOfDef, "secrecy-lev")), False)

        ' Normalises removable: empty becomes "false", and the five known values, matched without
        ' regard to case or surrounding spaces, are rewritten in lower case. Any other value is
        ' left unchanged and raises no error here.
        Select Case Trim(LCase(rpU.GetChildNdText(objDocumentDef, "removable")))
            Case "", "false"
                SetParameterValue(strName, "removable", "false", False)
            Case "true"
                SetParameterValue(strName, "removable", "true", False)
            Case "act-check"
                SetParameterValue(strName, "removable", "act-check", False)
            Case "hist-check"
                SetParameterValue(strName, "removable", "hist-check", False)
            Case "trash-only"
                SetParameterValue(strName, "removable", "trash-only", False)
        End Select

        ' Errors from the secrecy and section builders collect in mobjSpecFuns.RpError and are
        ' checked once here, with the document name appended to the description.
        If mobjSpecFuns.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjSpecFuns.RpError)
            mobjError.Description = mobjError.Description & vbCrLf & rpLang("CblvCmpDocumentDefs", 8, 8, 1, False, "", False) & strName & "."
            Exit Function
        End If

        If Not mobjSpecFuns.CheckMappToApp(objDocumentDef, mobjXsd, False) Then
            mobjError.AdoptContent(mobjSpecFuns.RpError)
            Exit Function
        End If


        ' Tool level and tool section are rebuilt only when a tool level is given; tool-section is
        ' left as it stands otherwise.
        If Trim(rpU.GetChildNdText(objDocumentDef, "tool-level")) <> "" Then
            SetParameterValue(strName, "tool-level", mobjSpecFuns.CreateStrToolLevel(rpU.GetChildNdText(objDocumentDef, "tool-level"), strName), False)
            SetParameterValue(strName, "tool-section", mobjSpecFuns.CreateStrToolSection(rpU.GetChildNdText(objDocumentDef, "tool-section"), strName), False)
        End If
        ' Accepts true/yes and false/no in any case after trimming and stores them as "true" or
        ' "false"; any other text is an error.
        Select Case LCase(Trim(rpU.GetChildNdText(objDocumentDef, "gappy")))
            Case "true", "yes"
                SetParameterValue(strName, "gappy", "true", False)
            Case "false", "no"
                SetParameterValue(strName, "gappy", "false", False)
            Case Else
                strErr = rpLang("CblvCmpDocumentDefs", 8, 9, 1, False, "", False) & _
                    rpU.GetChildNdText(objDocumentDef, "gappy") & _
                    rpLang("CblvCmpDocumentDefs", 8, 9, 2, False, "", False)
                GoTo GetBaseError
        End Select

        ' A value other than true/yes becomes "false", but is then raised to "true" when the
        ' view-of document is open-locked. For example, own "no" with view-of "true" gives "true".
        ' An own "true" is kept only if the view-of document, when named, is also "true", else it
        ' is an error.
        If LCase(Trim(rpU.GetChildNdText(objDocumentDef, "open-lock"))) <> "true" _
            And LCase(Trim(rpU.GetChildNdText(objDocumentDef, "open-lock"))) <> "yes" Then
            SetParameterValue(strName, "open-lock", "false", False)
            If strViewOfName <> "" Then
                If rpU.GetChildNdText(objViewOfDef, "open-lock") = "true" Then
                    SetParameterValue(strName, "open-lock", "true", False)
                End If
            End If
        Else
            SetParameterValue(strName, "open-lock", "true", False)
            If strViewOfName <> "" Then
                If rpU.GetChildNdText(objViewOfDef, "open-lock") <> "true" Then
                    strErr = rpLang("CblvCmpDocumentDefs", 8, 10, 1, False, "", False)
                    GoTo GetBaseError
                End If
            End If
        End If
        ' Catches errors left by the tool-level and tool-section builders before the definition is
        ' marked complete.
        If mobjSpecFuns.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjSpecFuns.RpError)
            Exit Function
        End If
        ' Set last, so a definition that failed any step is fully processed again on the next
        ' call.
        SetParameterValue(strName, "xprm-cmp", "true", False)
        CompleteDocumentParameters = True
        Exit Function
' Shared error exit for the failures above: strErr plus the document label form the description
' under number 152, and the result stays False.
GetBaseError:
        With mobjError
            .ClassName = "CblvCmpDocumentDefs"
            .Description = strErr & vbCrLf & rpLang("CblvCmpDocumentDefs", 8, 11, 1, False, "", False) & _
                rpU.GetChildNdText(objDocumentDef, "label") & "."
            .Number = 152
            .ProcedureName = "CompleteDocumentParameters"
            .Reference = rXdU.GetSegmentWayInXDS(objDocumentDef)
        End With
    End Function


    ''' <summary>
    ''' Copies cba/check and form-output-process/node children from the view-of document
    ''' (objDbTypeDefElm) into the document, skipping any whose to-view-types attribute is
    ''' "disabled". Returns False, copying nothing, when either element is Nothing.
    ''' </summary>
    Private Function SubstuctsViewTransfer( _
        ByRef objDocumentDef As MSXML2.IXMLDOMElement, _
        ByRef objDbTypeDefElm As MSXML2.IXMLDOMElement) As Boolean

        Dim objCbaEl As MSXML2.IXMLDOMElement
        Dim objOutPrc As MSXML2.IXMLDOMElement
        Dim objDbCbaChk As MSXML2.IXMLDOMElement
        Dim objChild As MSXML2.IXMLDOMElement
        Dim objNds As MSXML2.IXMLDOMNodeList

        If (objDbTypeDefElm Is Nothing) Or (objDocumentDef Is Nothing) Then
            Exit Function
        End If
        ' Creates the target cba and form-output-process elements when absent so the copies below
        ' always have a parent.
        objCbaEl = objDocumentDef.selectSingleNode("cba")
        If objCbaEl Is Nothing Then
            objCbaEl = rpU.InsertElm(objDocumentDef, "cba", False, Nothing, "", False)
        End If

        objOutPrc = objDocumentDef.selectSingleNode("form-output-process")
        If objOutPrc Is Nothing Then
            objOutPrc = rpU.InsertElm(objDocumentDef, "form-output-process", False, Nothing, "", False)
        End If
        ' Copied nodes carry an xtransfered attribute; if any such check already exists, the whole
        ' check group is skipped, so repeated calls do not duplicate it.
        objDbCbaChk = objDocumentDef.selectSingleNode("cba/check[@xtransfered]")
        If objDbCbaChk Is Nothing Then
            objNds = objDbTypeDefElm.selectNodes("cba/check[not(@to-view-types[.=" & Chr(39) & "disabled" & Chr(39) & "])]")
            For Each objChild In objNds
                ' Deep clones keep the source document's nodes untouched, and the marker is set on
                ' the copy only.
                objDbCbaChk = objCbaEl.appendChild(objChild.cloneNode(True))
                objDbCbaChk.setAttribute("xtransfered", "")
            Next
        End If
        ' Same guard for output-process nodes, tested on its own so each group is transferred at
        ' most once.
        objDbCbaChk = objDocumentDef.selectSingleNode("form-output-process/node[@xtransfered]")
        If objDbCbaChk Is Nothing Then
            objNds = objDbTypeDefElm.selectNodes("form-output-process/node[not(@to-view-types[.=" & Chr(39) & "disabled" & Chr(39) & "])]")
            For Each objChild In objNds
                objDbCbaChk = objOutPrc.appendChild(objChild.cloneNode(True))
                objDbCbaChk.setAttribute("xtransfered", "")
            Next
        End If

        SubstuctsViewTransfer = True
    End Function
#End Region

End Class
