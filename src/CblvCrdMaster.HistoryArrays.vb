' Merges one array element of a new configuration into its matching array in a history document,
' so the history tracks each field across configuration versions. GetThroughArray first copies
' array-level attributes and stamps the current version code. It then pairs each key field of the
' new array with a history field and gives the new field the history name. Last, it syncs plain
' fields attribute by attribute through CheckOnePropChng. On any mismatch it fills mobjError and
' returns False, and edits made before that point are kept. Option Compare Text makes the = and <>
' string tests here case-insensitive, so "True" equals "true".
Option Compare Text

Partial Class CblvCrdMaster
    Implements _CMainCLASS

    Private Function GetThroughArray(ByRef objNewArrElm As MSXML2.IXMLDOMElement, ByRef objHstArrElm As MSXML2.IXMLDOMElement, ByRef objWrkDocElem As MSXML2.IXMLDOMElement, Optional ByRef blnHistArrHasBnAdded As Boolean = False) As Boolean
        Dim objCldFldElm As MSXML2.IXMLDOMElement
        Dim objVerFieldList As MSXML2.IXMLDOMNodeList, objHstFldElm As MSXML2.IXMLDOMElement
        Dim objWrkDadFldElm As MSXML2.IXMLDOMElement, objVerDadFldElm As MSXML2.IXMLDOMElement
        Dim objHstFldList As MSXML2.IXMLDOMNodeList
        Dim objVerFldElm As MSXML2.IXMLDOMElement, strFldName As String
        Dim strHisJoinVal As String, strNewName As String
        Dim strFldPref As String
        Dim cbFieldList As MSXML2.IXMLDOMNodeList
        Dim cbField As MSXML2.IXMLDOMElement
        Dim siCount As Short
        Dim objHiddenFldElm As MSXML2.IXMLDOMElement = Nothing
        Dim strMessage As String

        '20090506
        If RpTransfer.rpU.GetAttribute(objNewArrElm, "user-reg-main") = "true" Then
            ' user-reg-main is mirrored: the history keeps it only while the new array has it as
            ' "true".
            objHstArrElm.setAttribute("user-reg-main", "true")
        Else
            ' MSXML getAttribute returns Null for a missing attribute, hence IsDBNull rather than
            ' a Nothing test.
            If Not IsDBNull(objHstArrElm.getAttribute("user-reg-main")) Then
                objHstArrElm.removeAttribute("user-reg-main")
            End If
        End If
        '*** 20080629 protection
        If RpTransfer.rpU.GetAttribute(objNewArrElm.selectSingleNode("field[@name='pdk' or @name='psk']"), "xjoin") <> RpTransfer.rpU.GetAttribute(objHstArrElm.selectSingleNode("field[@name='pdk' or @name='psk']"), "xjoin") Then
            ' Both arrays must give their pdk or psk field the same xjoin; otherwise the merge
            ' stops with only user-reg-main already changed.
            strMessage = RpTransfer.rpLang("CblvCrdMaster", 6, 1, 1, False, "", False)
            GoTo GetThroughArrayExit '20090331
        ElseIf RpTransfer.rpU.ConvAttrToBln(objNewArrElm, "lex-key") And Not RpTransfer.rpU.ConvAttrToBln(objHstArrElm, "lex-key") Then
            ' A new array marked lex-key cannot merge into a history array without it, but a
            ' history lex-key with no new lex-key passes.
            strMessage = RpTransfer.rpLang("CblvCrdMaster", 6, 14, 1, False, "", False)
            GoTo GetThroughArrayExit
        End If
        ' join-key is only recomputed when the history array already has one; it is taken from the
        ' field in the parent array (id in key-prev) whose join equals this array's id.
        If Not IsDBNull(objHstArrElm.getAttribute("join-key")) Then
            '20080714
            objWrkDadFldElm = objHstArrElm.selectSingleNode("../array[@id='" & objHstArrElm.getAttribute("key-prev") & "']")
            '*** 20080115
            '*** 20080714
            If objWrkDadFldElm Is Nothing Then
                ' The parent array named by key-prev is missing from the history document, so no
                ' join field can be found.
                strMessage = RpTransfer.rpLang("CblvCrdMaster", 6, 2, 1, False, "", False) & objHstArrElm.getAttribute("key-prev") & RpTransfer.rpLang("CblvCrdMaster", 6, 2, 2, False, "", False) & objHstArrElm.getAttribute("id") & "." & vbCrLf & RpTransfer.rpLang("CblvCrdMaster", 6, 2, 3, False, "", False)
                GoTo GetThroughArrayExit
            End If
            objVerDadFldElm = objWrkDadFldElm.selectSingleNode("field[@join='" & objHstArrElm.getAttribute("id") & "']")
            '*** 20080630 no nodes
            If objVerDadFldElm Is Nothing Then
                strMessage = RpTransfer.rpLang("CblvCrdMaster", 6, 3, 1, False, "", False) & objHstArrElm.getAttribute("key-prev") & RpTransfer.rpLang("CblvCrdMaster", 6, 3, 2, False, "", False) & objHstArrElm.getAttribute("id") & "."
                GoTo GetThroughArrayExit
            End If
            ' Both documents get the same join-key so later comparisons between them agree.
            objHstArrElm.setAttribute("join-key", objVerDadFldElm.getAttribute("name"))
            objNewArrElm.setAttribute("join-key", objVerDadFldElm.getAttribute("name"))   '*** 20100618
        End If
        If RpTransfer.rpU.GetAttribute(objNewArrElm, "source-doc") <> "" Then
            ' An empty source-doc in the new array leaves the history value untouched, unlike meta
            ' and procedure below, which are removed.
            objHstArrElm.setAttribute("source-doc", RpTransfer.rpU.GetAttribute(objNewArrElm, "source-doc"))   '*** 20090910
        End If
        ' Only "true" and "view" survive; any other or missing meta value removes the attribute
        ' from the history.
        Select Case LCase(RpTransfer.rpU.GetAttribute(objNewArrElm, "meta"))    '*** 20080708
            Case "true" : objHstArrElm.setAttribute("meta", "true")
            Case "view" : objHstArrElm.setAttribute("meta", "view")
            Case Else
                If Not IsDBNull(objHstArrElm.getAttribute("meta")) Then
                    objHstArrElm.removeAttribute("meta")
                End If
        End Select
        '*** 20080714
        If RpTransfer.rpU.GetAttribute(objNewArrElm, "procedure") <> "" Then '20080715 seems strange...
            objHstArrElm.setAttribute("procedure", RpTransfer.rpU.GetAttribute(objNewArrElm, "procedure"))
        Else
            If Not IsDBNull(objHstArrElm.getAttribute("procedure")) Then
                objHstArrElm.removeAttribute("procedure")
            End If
        End If
        RpTransfer.rpU.MarkingOnlyFor(objHstArrElm, False) '20090916
        '*** 20090518
        objHstArrElm.setAttribute("to-version", RpTransfer.rpSettings.ConfigVer.WholeVersCode)
        objHstArrElm.setAttribute("updated-at", RpTransfer.rpSettings.ConfigVer.WholeVersCode)
        ' XPath != is false when the attribute is absent, so fields lacking join or xjoin are left
        ' out along with those set to '0'.
        objVerFieldList = objNewArrElm.selectNodes("./field[@xds-id='0' and @join!='0' and @xjoin!='0']")
        '*** 20080819
        For Each objVerFldElm In objVerFieldList '*** 20080115 whole for-next
            strFldName = objVerFldElm.getAttribute("name")
            ' The three-character prefix limits candidates to the same key kind, e.g. a new
            ' "fdk12" can match history "fdk3" but not "fsk3".
            strFldPref = Left$(strFldName, 3)
            objHstFldList = objHstArrElm.selectNodes("field[@xjoin='" & objVerFldElm.getAttribute("xjoin") & "' and @join!=0 and @xds-id='0' and starts-with(@name, '" & strFldPref & "')]")       '*** 20080325 '*** 20100306 note xds-id
            '*** 20080703
            If objHstFldList.length > 1 Then
                '********************************************************************************************
                'gets the same field in the historical array with the same distance from the one in the DAD
                strNewName = RpTransfer.rpU.ConvertToInt(RpTransfer.rpU.GetAttribute(objNewArrElm.selectSingleNode("../array[@id=" + objVerFldElm.getAttribute("join") + "]"), "distance")) 'distance in the DAD
                ' With several candidates, the first whose joined array has the same distance as
                ' the new field's joined array wins; strNewName holds that distance here. If none
                ' match, objHstFldElm stays Nothing and a new key is added.
                objHstFldElm = Nothing
                For siCount = 0 To objHstFldList.length - 1
                    strHisJoinVal = RpTransfer.rpU.ConvertToInt(RpTransfer.rpU.GetAttribute(objHstArrElm.selectSingleNode("../array[@id=" & RpTransfer.rpU.GetAttribute(objHstFldList.item(siCount), "join") & "]"), "distance")) 'distance in the historical array
                    If strHisJoinVal = strNewName Then
                        objHstFldElm = objHstFldList.item(siCount)
                        Exit For
                    End If
                Next
            ElseIf objHstFldList.length = 0 Then
                '*** 20090426
                If Left$(strFldPref, 1) = "t" Then
                    ' No candidate for a prefix starting with "t" is fatal; other prefixes fall
                    ' through and get a new history key.
                    strMessage = RpTransfer.rpLang("CblvCrdMaster", 6, 4, 1, False, "", False) & strFldPref & RpTransfer.rpLang("CblvCrdMaster", 6, 4, 2, False, "", False) & RpTransfer.rpU.GetAttribute(objVerFldElm, "x-source") & RpTransfer.rpLang("CblvCrdMaster", 6, 4, 3, False, "", False) & RpTransfer.rpU.GetAttribute(objVerFldElm.parentNode.parentNode, "name") & "."
                    GoTo GetThroughArrayExit
                End If
                objHstFldElm = Nothing
            ElseIf blnHistArrHasBnAdded = True Then      '*** 20100306
                ' A freshly added history array has nothing to compare, so the first candidate is
                ' taken as is.
                objHstFldElm = objHstFldList.item(0) '*** 20090205
            Else
                ' A single candidate is reused when its joined array's distance equals the new one
                ' or is empty; e.g. new distance "2" against history "3" rejects it and a new key
                ' is added.
                strNewName = RpTransfer.rpU.ConvertToInt(RpTransfer.rpU.GetAttribute(objNewArrElm.selectSingleNode("../array[@id=" + objVerFldElm.getAttribute("join") + "]"), "distance"))  'distance in the DAD
                strHisJoinVal = Trim$(RpTransfer.rpU.GetAttribute(objHstArrElm.selectSingleNode("../array[@id=" & RpTransfer.rpU.GetAttribute(objHstFldList.item(0), "join") & "]"), "distance")) 'distance in the historical array
                If strHisJoinVal <> "" Then strHisJoinVal = RpTransfer.rpU.ConvertToInt(strHisJoinVal)
                If strHisJoinVal <> strNewName And strHisJoinVal <> "" Then
                    objHstFldElm = Nothing
                Else
                    objHstFldElm = objHstFldList.item(0) '*** 20090205
                End If
            End If
            If objHstFldElm Is Nothing Then
                ' The element returned by AddNewFKeyToHistArr stands in as the history field for
                ' the rest of the loop.
                objHstFldElm = AddNewFKeyToHistArr(objHstArrElm, objVerFldElm, objWrkDocElem)
            End If
            RpTransfer.rpU.MarkingOnlyFor(objHstFldElm, False)   '20090128
            '20070111
            If RpTransfer.rpU.GetAttribute(objHstFldElm, "clone") = "not-used" Then
                ' A reused field marked clone="not-used" is flagged as used.
                objHstFldElm.setAttribute("clone", "used")
            End If
            '*************************************************************************************************
            RenumberOneArrId(objNewArrElm.parentNode, objVerFldElm.getAttribute("join"), objHstFldElm.getAttribute("join"), objWrkDocElem)  '*** 20090227
            ' The same renumbering is applied to the history document's arrays as to the new
            ' document's, so both give the joined array the id the history field points to.
            RenumberOneArrId(objHstArrElm.parentNode, objVerFldElm.getAttribute("join"), objHstFldElm.getAttribute("join"), objWrkDocElem)  '*** 20090227
            'version
            strNewName = objHstFldElm.getAttribute("name") '*** 20071225 - problem with tdk and tak
            '20070103
            objVerFldElm.setAttribute("name", strNewName) '*** 20080801 moving here at cycle end
            ' The history name wins: the new field is renamed before its mapp-to-user is copied,
            ' which is the only property synced for key fields.
            CheckOnePropChng("mapp-to-user", objVerFldElm, objHstFldElm) '*** 20080805
            ' Nullability follows the name prefix: fdk and fsk keys become nullable, while tdk and
            ' tak keys lose the attribute.
            Select Case Left$(strNewName, 3)
                Case "fdk", "fsk" : objHstFldElm.setAttribute("nullable", "true") '*** 20080714
                Case "tdk", "tak" : If objHstFldElm.getAttributeNode("nullable") IsNot Nothing Then objHstFldElm.removeAttribute("nullable")
            End Select
            objHstFldElm.setAttribute("updated-at", RpTransfer.rpSettings.ConfigVer.WholeVersCode)          '*** 20080520
            '********************************************************************************************
            If strNewName <> strFldName And RpTransfer.rpU.GetAttribute(objHstFldElm.parentNode, "basic") = "True" Then '*** 20080624 not only DK; '*** 20090428 CheckBox
                For Each objCldFldElm In objNewArrElm.selectNodes(RpTransfer.rDdU.DadDocRef & "/array[@basic='False']/field[@key-order='" & RpTransfer.rpU.GetAttribute(objVerFldElm, "key-order") & "']") '*** 20080122
                    objCldFldElm.setAttribute("name", strNewName) '*** 20080802
                    RpTransfer.rpU.SetAttribute(objCldFldElm.selectSingleNode("../../array[@id=" & objCldFldElm.getAttribute("join") & "]"), "join-key", strNewName, "") '*** 20070802 join-key '*** 20080802 moved
                Next
                For Each objCldFldElm In objHstFldElm.selectNodes(RpTransfer.rDdU.DadDocRef & "/array[@basic='False']/field[@key-order='" & RpTransfer.rpU.GetAttribute(objVerFldElm, "key-order") & "']") '*** 20071224 '*** 20080122
                    objCldFldElm.setAttribute("name", strNewName) '*** 20080802
                    RpTransfer.rpU.SetAttribute(objCldFldElm.selectSingleNode("../../array[@id=" & objCldFldElm.getAttribute("join") & "]"), "join-key", strNewName, "") '*** 20070802 join-key '*** 20080802 moved
                Next
            End If
            ' A changed x-source stops the merge only when the history field already had a
            ' non-empty one; the new field has already been renamed at this point.
            If RpTransfer.rpU.GetAttribute(objVerFldElm, "x-source") <> RpTransfer.rpU.GetAttribute(objHstFldElm, "x-source") And RpTransfer.rpU.GetAttribute(objHstFldElm, "x-source") <> "" Then 'and nickname is changed
                strMessage = RpTransfer.rpLang("CblvCrdMaster", 6, 5, 1, False, "", False) & RpTransfer.rpU.GetAttribute(objVerFldElm, "x-source") & RpTransfer.rpLang("CblvCrdMaster", 6, 5, 2, False, "", False) & RpTransfer.rpU.GetAttribute(objVerFldElm.parentNode.parentNode, "name") & "."
                GoTo GetThroughArrayExit
            End If
        Next

        ' Plain fields are those with join '0' or an 8-character join; they are matched to history
        ' fields by name alone.
        If blnHistArrHasBnAdded = False Then
            cbFieldList = objNewArrElm.selectNodes("./field[@join='0' or string-length(@join)=8]")
            For Each cbField In cbFieldList
                objHiddenFldElm = objHstArrElm.selectSingleNode("./field[@name='" & cbField.getAttribute("name") & "']")
                If objHiddenFldElm Is Nothing Then
                    ' An unmatched field is cloned into the history and stamped with from-version,
                    ' while a matched one only gets updated-at.
                    objHiddenFldElm = objHstArrElm.appendChild(cbField.cloneNode(True))
                    objHiddenFldElm.setAttribute("from-version", RpTransfer.rpSettings.ConfigVer.WholeVersCode)   '*** 20080624
                Else
                    objHiddenFldElm.setAttribute("updated-at", RpTransfer.rpSettings.ConfigVer.WholeVersCode)          '*** 20080520
                End If
                RpTransfer.rpU.MarkingOnlyFor(objHiddenFldElm, False)   '20090128
                '20070111
                If RpTransfer.rpU.GetAttribute(objHiddenFldElm, "clone") = "not-used" Then
                    objHiddenFldElm.setAttribute("clone", "used")
                End If

                ' Each listed property is copied with change or removal stamps; attributes not
                ' listed keep their history values.
                CheckOnePropChng("d-type", cbField, objHiddenFldElm)
                CheckOnePropChng("default", cbField, objHiddenFldElm)
                CheckOnePropChng("unique", cbField, objHiddenFldElm)
                CheckOnePropChng("required", cbField, objHiddenFldElm)
                CheckOnePropChng("messenger", cbField, objHiddenFldElm)
                CheckOnePropChng("messenger-avoid-join", cbField, objHiddenFldElm)
                CheckOnePropChng("index", cbField, objHiddenFldElm)
                CheckOnePropChng("identity", cbField, objHiddenFldElm)
                CheckOnePropChng("dad-info", cbField, objHiddenFldElm)
                CheckOnePropChng("mapp-to-user", cbField, objHiddenFldElm)
                CheckOnePropChng("author-ref", cbField, objHiddenFldElm)
                CheckOnePropChng("inittr-ref", cbField, objHiddenFldElm)
                CheckOnePropChng("gappy", cbField, objHiddenFldElm)
                CheckOnePropChng("on-change", cbField, objHiddenFldElm)    '20060802
                CheckOnePropChng("mapp-to", cbField, objHiddenFldElm)    '*** 20090220
                '*** 20080801
                CheckOnePropChng("nullable", cbField, objHiddenFldElm)
                CheckOnePropChng("meta", cbField, objHiddenFldElm)
                CheckOnePropChng("erase", cbField, objHiddenFldElm)
                CheckOnePropChng("erase-value", cbField, objHiddenFldElm)
                CheckOnePropChng("input-post-process", cbField, objHiddenFldElm)
                CheckOnePropChng("output-post-process", cbField, objHiddenFldElm)
                ' A changed x-source on a plain field is fatal only when either array has
                ' select="True", and an empty history x-source never triggers it.
                If RpTransfer.rpU.GetAttribute(cbField, "x-source") <> RpTransfer.rpU.GetAttribute(objHiddenFldElm, "x-source") And RpTransfer.rpU.GetAttribute(objHiddenFldElm, "x-source") <> "" And (RpTransfer.rpU.GetAttribute(objNewArrElm, "select") = "True" Or RpTransfer.rpU.GetAttribute(objHstArrElm, "select") = "True") Then 'changed nickname
                    strMessage = RpTransfer.rpLang("CblvCrdMaster", 6, 6, 1, False, "", False) & RpTransfer.rpU.GetAttribute(cbField, "x-source") & RpTransfer.rpLang("CblvCrdMaster", 6, 6, 2, False, "", False) & RpTransfer.rpU.GetAttribute(cbField.parentNode.parentNode, "name") & "; " & vbCrLf & RpTransfer.rpLang("CblvCrdMaster", 6, 6, 3, False, "", False) & RpTransfer.rpU.GetAttribute(objHiddenFldElm, "x-source") & "; " & vbCrLf & RpTransfer.rpLang("CblvCrdMaster", 6, 6, 4, False, "", False)
                    GoTo GetThroughArrayExit    '*** 20090403
                End If
            Next
        End If
        ' Success path: the error block below is skipped.
        GetThroughArray = True
        Exit Function
' Every failure jumps here with strMessage set; the function value stays at its default False
' while mobjError records error 151 and a reference built from XdsFinalDocRef and the new array's
' parent name.
GetThroughArrayExit:
        With mobjError
            .ClassName = "CblvCrdMaster"
            .Description = strMessage
            .Number = 151 '*** 20060226
            .ProcedureName = "GetThroughArray" '*** 20070830
            .Reference = RpTransfer.rXdU.XdsFinalDocRef & "[name='" & RpTransfer.rpU.GetAttribute(objNewArrElm.parentNode, "name") & "']"
        End With
    End Function

    ''' <summary>
    ''' Copies one attribute from a new field to a history field and records the version in which it
    ''' changed or vanished. Example: new default="5" over history default="4" sets "5" and adds
    ''' default-change-in. If only the history has the attribute, it is removed and
    ''' default-removed-in is stamped. If neither has it, nothing happens.
    ''' </summary>
    Private Sub CheckOnePropChng(ByRef strPropName As String, ByRef objVerFldElm As MSXML2.IXMLDOMElement, ByRef objHstFldElm As MSXML2.IXMLDOMElement)
        '20080328
        If objVerFldElm.getAttributeNode(strPropName) Is Nothing Then
            If objHstFldElm.getAttributeNode(strPropName) Is Nothing Then
                Exit Sub
            End If
            objHstFldElm.removeAttribute(strPropName)
            objHstFldElm.setAttribute(strPropName & "-removed-in", RpTransfer.rpSettings.ConfigVer.WholeVersCode) '20080326
        Else
            If objHstFldElm.getAttributeNode(strPropName) Is Nothing Then
                ' An empty placeholder lets the comparison below run; a new value of "" then
                ' matches it, and no change-in stamp is written.
                objHstFldElm.setAttribute(strPropName, "")
            End If
            ' String.Compare with ignoreCase False is case-sensitive despite Option Compare Text,
            ' so "true" against "True" counts as a change.
            If String.Compare(RpTransfer.rpU.GetAttribute(objHstFldElm, strPropName), RpTransfer.rpU.GetAttribute(objVerFldElm, strPropName), False) <> 0 Then '*** 20080729 '*** 20090108
                objHstFldElm.setAttribute(strPropName, RpTransfer.rpU.GetAttribute(objVerFldElm, strPropName))
                '20080714
                objHstFldElm.setAttribute(strPropName & "-change-in", RpTransfer.rpSettings.ConfigVer.WholeVersCode)  '20080403
            End If
        End If
    End Sub

End Class
