' Part of the class that works on the XDS definition data held in mobjDat and on expression text
' typed by the user. CheckBranchByFromElm either finds a child segment or copies missing children
' into a segment. Each copy is marked with a "pseudo" attribute, added to the shared mobjPsdSgmArr
' and flagged in mblnAnyPsdSgmInArray. GetSourceName reads a schema property holding ";"-separated
' alternatives and hands each one to SelectRefTextBySchemaSpecif until one gives text.
' GetCursorSituation scans backwards from a cursor position to classify it. Option Compare Text
' makes every "=", "<>" and Select Case string test here case-insensitive.
Option Compare Text
Option Explicit On
Option Infer Off
Imports System.Windows.Forms

Partial Friend Class CblvDesignXDS

    '''21.09.2018, Called from:
    '=== 21.09.2018
    Private Function CheckBranchByFromElm(ByRef objMatchSegm As MSXML2.IXMLDOMElement, ByRef objFromElm As MSXML2.IXMLDOMElement _
                                          , Optional ByRef strWantedItem As String = "") As MSXML2.IXMLDOMElement
        ' Holds the names of the existing children as "(name)" tokens, so a membership test can
        ' look for a whole name.
        Dim strSegm As String = ""
        Dim objPsdSgm As MSXML2.IXMLDOMElement
        CheckBranchByFromElm = Nothing
        Dim objNodLst As MSXML2.IXMLDOMNodeList = objMatchSegm.selectNodes("*")
        ' With a wanted item, the function returns the matching child, existing or newly copied.
        ' Without one, it copies every missing child and leaves the result Nothing.
        If strWantedItem <> "" Then
            For Each objNod As MSXML2.IXMLDOMElement In objNodLst
                Select Case strWantedItem
                    ' A computed Case: the child matches when its GetSegmentName result equals
                    ' strWantedItem, ignoring case under Option Compare Text.
                    Case GetSegmentName(objNod, True, False, False, False)
                        CheckBranchByFromElm = objNod
                        Exit Function
                End Select
            Next
            'If some items should be copied ON 21.09.2018 till ==========================
            If objFromElm Is Nothing Then Exit Function
            ' Reached only when no existing child matched, so the first matching child of
            ' objFromElm is deep-cloned into objMatchSegm instead.
            objNodLst = objFromElm.selectNodes("*")
            For Each objNod As MSXML2.IXMLDOMElement In objNodLst
                Select Case strWantedItem
                    Case GetSegmentName(objNod, True, False, False, False)
                        objPsdSgm = objMatchSegm.appendChild(objNod.cloneNode(True))
                        ' Marks the clone as copied and records it in the shared array and flag,
                        ' the same way as the other branch.
                        objPsdSgm.setAttribute("pseudo", "")
                        rpU.AddElementToArray(mobjPsdSgmArr, objPsdSgm, False, False)
                        mblnAnyPsdSgmInArray = True
                        CheckBranchByFromElm = objPsdSgm
                        Exit Function
                End Select
            Next
            '=== 21.09.2018
        Else
            If objFromElm Is Nothing Then Exit Function
            For Each objNod As MSXML2.IXMLDOMElement In objNodLst
                ' Children A and B give "(A)(B)". The parentheses stop "A" from matching inside a
                ' longer name such as "AB".
                strSegm = strSegm & "(" & GetSegmentName(objNod, False, False, False, False) & ")"
            Next
            objNodLst = objFromElm.selectNodes("*")
            For Each objNod As MSXML2.IXMLDOMElement In objNodLst
                Dim strWord As String = GetSegmentName(objNod, False, False, False, False)
                ' vbTextCompare keeps this test case-insensitive, like the Select Case above.
                If InStr(1, strSegm, "(" & strWord & ")", vbTextCompare) = 0 Then
                    objPsdSgm = objMatchSegm.appendChild(objNod.cloneNode(True))
                    objPsdSgm.setAttribute("pseudo", "")
                    rpU.AddElementToArray(mobjPsdSgmArr, objPsdSgm, False, False)
                    mblnAnyPsdSgmInArray = True
                    ' Adding the copied name here means a name repeated among objFromElm's
                    ' children is copied only once.
                    strSegm = strSegm & "(" & strWord & ")"
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Maps a type keyword to an XPath query over mobjDat. "sections" and "icons" are answered by
    ''' helpers that take strAddonNames; every other keyword ignores it.
    ''' </summary>
    Public Function GetDefNodeList(Optional ByRef strType As String = "", Optional ByVal strAddonNames As String = "") _
                                  As MSXML2.IXMLDOMNodeList
        Select Case strType
            Case "", "final-doc"     'default 
                Return mobjDat.SelectNodes("/*/XDS/Final_Definitions/*/DocumentDef", False)
            Case "no-view-doc"
                Return mobjDat.SelectNodes("/*/XDS/Final_Definitions/*/DocumentDef[not(view-of)]", False)
            Case "db-doc"
                ' Keeps documents whose view-of is missing or empty and whose pseudo is missing,
                ' empty or "none". GetSrcDocOffer uses the same filter, limited to
                ' Definition_Group.
                Return mobjDat.SelectNodes("/*/XDS/Final_Definitions/*" _
                        & "/DocumentDef[not(view-of[.!='']) and not(pseudo[.!='none' and .!=''])]", False)
            Case "element-temp"
                Return mobjDat.SelectNodes("/*/XDS/Element_Templates/*/ElementDef", False)
            Case "area-temp"
                Return mobjDat.SelectNodes("/*/XDS/Area_Templates/*/AreaDef", False)
            Case "doc-temp"
                Return mobjDat.SelectNodes("/*/XDS/Document_Templates/*/DocumentDef", False)
            Case "doc-groups"
                ' "//" finds DocGroup elements at any depth below Group_Definitions, not only
                ' direct children.
                Return mobjDat.SelectNodes("/*/XDS/Group_Definitions//DocGroup", False)

            Case "sections"
                Return mobjDat.SectionNdLstByRoles(strAddonNames)
            Case "icons"
                Return mobjDat.XdsIconNodeList(strAddonNames)
            Case Else
                Return mobjDat.SelectNodes("/xxx", False) 'gives empty node list
        End Select
    End Function  'GetDefNodeList


    '''20.03.2020, Called from
    '''29.05.2019, Called from
    Public Function GetExternalAppDocDefNode(ByRef strAppName As String _
                                , ByRef strAppDocName As String _
                                , ByRef strAlias As String _
                                , ByRef objMatchSegm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        GetExternalAppDocDefNode = Nothing
        Dim objXDS As MSXML2.IXMLDOMElement
        ' Without a segment, the XDS element under the document root is used. Otherwise an XDS
        ' ancestor of the segment is used.
        If objMatchSegm Is Nothing Then
            objXDS = mobjDat.SelectSingleNode("/*/XDS", False)
        Else
            objXDS = objMatchSegm.selectSingleNode("ancestor::XDS")
        End If
        ' No XDS element: the result stays Nothing and mobjSpecFuns is not called.
        If objXDS Is Nothing Then Exit Function
        GetExternalAppDocDefNode = mobjSpecFuns.GetExternalAppDocDefNode(strAppName _
                                                       , strAppDocName _
                                                       , strAlias _
                                                       , objMatchSegm _
                                                       , objXDS _
                                                       , True)
        ' Builds a localized message from four rpLang texts with the app, document, alias and
        ' error details, and asks a Yes/No question. Yes calls SetXsdTypeAsDenied.
        If mobjSpecFuns.RpError.Number <> 0 Then
            Dim answ As MsgBoxResult = MsgBox(RpTransfer.rpLang("CblvDesignXDS", 4, 6, 1, False, "", False) _
                   & strAppName & ":" & strAppDocName & "/" & strAlias & rpLang("CblvDesignXDS", 4, 6, 2, False, "", False) _
                   & vbCrLf & mobjSpecFuns.RpError.Description & "; #: " & mobjSpecFuns.RpError.Number _
                   & vbCrLf & RpTransfer.rpLang("CblvDesignXDS", 4, 6, 3, False, "", False) _
                   & mobjSpecFuns.RpError.ClassName & "." & mobjSpecFuns.RpError.ProcedureName _
                   & vbCrLf & vbCrLf & RpTransfer.rpLang("CblvDesignXDS", 4, 6, 4, False, "", False) _
                   , MsgBoxStyle.YesNo, RpTransfer.rpData.Caption)
            If answ = MsgBoxResult.Yes Then
                mobjSpecFuns.SetXsdTypeAsDenied()
            End If
            ' Clearing the error number keeps a later check of the same error object from
            ' reporting this failure again.
            mobjSpecFuns.RpError.Number = 0
        End If
    End Function
    'GetExternalAppDocDefNode

    '''29.02.2020, Called from
    Private Function IsItInCurrentUserFunction(ByRef strExpress As String, ByRef intPos As Short, ByRef strRef As String) As Boolean
        ' Starts at 0. The loop walks back from intPos until it reaches a "/" or position 1.
        Dim shExcPos As Short
        'The function 'currentUser()' is extracted 
        Do While Mid(strExpress, intPos - shExcPos, 1) <> "/" And intPos - shExcPos > 1
            shExcPos = shExcPos + 1
        Loop
        ' With strExpr "currentUser(/abc)", intPos 16 and a one-character strRef, the loop stops
        ' on the "/" at 13 with shExcPos 3. Adding 1 makes 4, so the space skip starts at position
        ' 12, the "(".
        shExcPos = shExcPos + Len(strRef)
        shExcPos = intPos - rpU.SkipSpacesBack(strExpress, intPos - shExcPos)
        ' Mid raises an error when its start is below 1, for example when fewer than 11 characters
        ' come before the "(". That error is caught here and the result stays False.
        On Error GoTo ErrHand
        If Mid(strExpress, intPos - shExcPos, 1) = "(" _
        AndAlso LCase(Mid(strExpress, intPos - shExcPos - 11, 11)) = "currentuser" Then
            IsItInCurrentUserFunction = True
        End If
' The success path also ends here, and error handling is switched off again.
ErrHand:
        On Error GoTo 0
    End Function  'IsItInCurrentUserFunction

    'used in UserItem expression (e.g.  $r$) to extract "boiling out" value 
    '''04.12.2020, 08.09.2021, Called from: Edit1ItemMejxMenuItemActivate, EditTgUserItemEnter
    Private Function GetUserDocName() As String
        ' translate maps the letters of TRUE/FALSE to lower case and drops spaces, so " True " and
        ' "TRUE" both match. The first matching DocumentDef in document order is used.
        Dim objUserRegistDef As MSXML2.IXMLDOMElement = mobjDat.SelectSingleNode(
                        "/*/XDS/Final_Definitions/Definition_Group/DocumentDef[translate(users-register, 'TRUEFALS ', 'truefals')='true']", False)
        GetUserDocName = rpU.GetChildNdText(objUserRegistDef, "name")
    End Function 'GetUserDocName


    '''29.07.2022, Called from: constructors of CDsgRecordDR and CVarDocDR 
    'strPartName: e.g. start-tag
    Public Function GetSourceName(ByRef objPropNd As MSXML2.IXMLDOMNode, Optional ByRef strPartName As String = "" _
                               , Optional ByRef blnApplication As Boolean = False _
                               , Optional ByRef intFromAlternNo As Short = 0 _
                               , Optional ByRef blnBoundRef As Boolean = False) As String
        GetSourceName = ""
        If objPropNd Is Nothing Then Exit Function
        ' Property name is "src-app-ref" when blnApplication is set, otherwise "src-name-ref". Its
        ' value holds alternatives separated by ";".
        Dim strAnAltern As String = "src-" & IIf(blnApplication, "app", "name") & "-ref"
        Dim strLanguage As String = SchmGetPropRegardingParType(strAnAltern, objPropNd, strPartName)
        If strLanguage = "" Then Exit Function

        Dim strAlterns() As String = Split(strLanguage, ";")
        ' Tries the alternatives from intFromAlternNo on and returns the first non-empty result.
        ' An index past the last alternative skips the loop and returns "".
        For shCnt As Short = intFromAlternNo To UBound(strAlterns)
            ' The property node's parent element is the element the alternative is resolved
            ' against. No selection suffix is passed.
            GetSourceName = SelectRefTextBySchemaSpecif(rpU.GetParentElement(objPropNd), strAlterns(shCnt), "", blnApplication, blnBoundRef)
            If GetSourceName <> "" Then Exit For
        Next
    End Function   'GetSourceName

    ' To select the value satisfying the condition. The longer form is considered.
    '''29.07.2022, Called from: GetSourceName, only
    Private Function SelectRefTextBySchemaSpecif(ByRef objMatchElm As MSXML2.IXMLDOMElement _
                                , ByRef strAnAltern As String _
                                , Optional ByRef strSelectSpecif As String = "" _
                                , Optional ByRef blnApplication As Boolean = False _
                                , Optional ByRef blnBoundRef As Boolean = False) As String
        Dim strType As String
        Dim strPropVal As String = ""
        Dim objNeighbElm As MSXML2.IXMLDOMElement
        SelectRefTextBySchemaSpecif = ""
        If objMatchElm Is Nothing Then Exit Function
        If strAnAltern = "" Then Exit Function
        ' An alternative must have exactly three "~" fields, as in "owner~name/start-tag~instr":
        ' anchor, property (optionally "/part") and mode. Any other count gives "".
        Dim strElmPath() As String = Split(strAnAltern, "~")
        If UBound(strElmPath) <> 2 Then Exit Function
        Select Case strElmPath(0)
            Case "this"
                objNeighbElm = objMatchElm
            Case "parent"
                objNeighbElm = CType(objMatchElm.parentNode, MSXML2.IXMLDOMElement)
            ' Climbs to the nearest segment or definition, starting with the element itself, then
            ' climbs past it to the next one above. Meeting a structure on the way gives "".
            Case "parent-sgm"
                objNeighbElm = objMatchElm
                strType = SchmGetType(objNeighbElm.nodeName, False)
                Do While strType <> "segment" And strType <> "definition"
                    objNeighbElm = CType(objNeighbElm.parentNode, MSXML2.IXMLDOMElement)
                    strType = SchmGetType(objNeighbElm.nodeName, False)
                    If strType = "structure" Then Exit Function
                Loop
                objNeighbElm = CType(objNeighbElm.parentNode, MSXML2.IXMLDOMElement)
                strType = SchmGetType(objNeighbElm.nodeName, False)
                If strType = "structure" Then Exit Function
                Do While strType <> "segment" And strType <> "definition"
                    objNeighbElm = CType(objNeighbElm.parentNode, MSXML2.IXMLDOMElement)
                    strType = SchmGetType(objNeighbElm.nodeName, False)
                    If strType = "structure" Then Exit Function
                Loop
            Case "owner"
                objNeighbElm = rXdU.GetOwnerDefNode(objMatchElm, False)
            Case "mapp"
                strPropVal = rpU.GetAttribute(objMatchElm, "purpose")
                objNeighbElm = rXdU.GetOwnerDefNode(objMatchElm, False)
                If objNeighbElm Is Nothing Then Exit Function
                ' Picks the owner's mapp-to-app child whose purpose equals the match element's own
                ' purpose attribute.
                objNeighbElm = objNeighbElm.selectSingleNode("mapp-to-app[@purpose='" & strPropVal & "']")
            Case Else
                Exit Function
        End Select
        If objNeighbElm Is Nothing Then Exit Function
        ' Appending "/" and "//" lets "name" and "name/start-tag" both split. The part is "" when
        ' none is given.
        Dim strNodeName As String = rpU.SubstrBefore(strElmPath(1) & "/", "/")
        Dim strPartName As String = rpU.SubstrBetween(strElmPath(1) & "//", "/")
        If strNodeName = "" Then Exit Function

        ' The property is read as a child element or an attribute, whichever the schema reports.
        ' Otherwise the text of a child named property plus strSelectSpecif is used; GetSourceName
        ' passes an empty suffix, so that path gives "" there.
        Select Case SchmHasPropertyLike(objNeighbElm, strNodeName)
            Case "element"
                strPropVal = rpU.GetChildNdText(objNeighbElm, strNodeName)
            Case "attribute"
                strPropVal = rpU.GetAttribute(objNeighbElm, strNodeName)
            Case Else
                strPropVal = ""
                If strSelectSpecif <> "" Then
                    strPropVal = rpU.GetChildNdText(objNeighbElm, strNodeName & strSelectSpecif)
                End If
                If strPropVal = "" Then Exit Function
        End Select

        If strPropVal = "" Then Exit Function

        If strPartName <> "" Then
            ' Narrows the value to the named word, for example the start-tag part. An empty result
            ' ends with "".
            strPropVal = rpU.GetWordValue(strPropVal, strPartName, False)
            If strPropVal = "" Then Exit Function
        End If

        ' "all" and "parts" return the value unchanged. An unknown mode returns "".
        Select Case strElmPath(2)
            Case "all", "parts"
                SelectRefTextBySchemaSpecif = strPropVal
            Case "instr"
                ' For applications, "App1:Doc" gives "App1". For bound references, the value is
                ' ignored and the "of" word of the owner's pseudo parameter is used. Otherwise the
                ' SubstrBetween text for ":" is used.
                If blnApplication Then
                    SelectRefTextBySchemaSpecif = Trim(rpU.SubstrBefore(strPropVal, ":"))
                Else
                    If blnBoundRef Then
                        SelectRefTextBySchemaSpecif = Trim(rpU.GetWordValue(rXdU.GetOwnerDefParametr(objMatchElm, "pseudo", ""), "of", False))
                    Else
                        SelectRefTextBySchemaSpecif = Trim(rpU.SubstrBetween(strPropVal, ":"))
                    End If
                End If
            Case Else
        End Select
    End Function  'SelectRefTextBySchemaSpecif

    ''' <summary>
    ''' <para>To provide access of all segments required as annexes</para>
    ''' </summary>
    Public Function GetSrcDocOffer(Optional ByRef strCondition As String = "") As MSXML2.IXMLDOMNodeList
        ' strCondition is appended as-is, so it has to be valid XPath continuing the DocumentDef
        ' step, such as a further predicate.
        GetSrcDocOffer = mobjDat.SelectNodes("/*/XDS/Final_Definitions/Definition_Group" _
                        & "/DocumentDef[not(view-of[.!='']) and not(pseudo[.!='none' and .!=''])]" & strCondition, False)
    End Function
    'GetSrcDocOffer

    ''' <summary>
    ''' <para>Get informations about cursor situation in string, 
    ''' information is in string(collection) named GetCursorSituation, item(0).
    ''' Item(0) is "word" if cursor is before "word" characters or after.
    ''' Item(0) is "reference" if cursor is before or after "/"
    ''' Item(0) is "var" if cursor is in variable name
    ''' Item(0) is "text" if cursor is in 'text'
    ''' Item(0) is "none" if cursor isn't in word, but somewhere in expression
    ''' Item(0) is "start" if cursor is at the beginning of expression
    ''' </para>
    ''' </summary>
    '''<remarks>Copied from CblvDsSignDtvl</remarks>
    Public Function GetCursorSituation( _
                        ByRef strExpr As String _
                        , ByRef intPos As Short _
                        , Optional ByRef strPartName As String = "" _
                        , Optional ByRef blnCommaAsNext As Boolean = False _
                        , Optional ByRef blnSemiColAsNext As Boolean = False _
                        ) As String()
        ' The returned array has three slots: item 0 the situation, item 1 "word" or "none", item
        ' 2 "var" or "other", set during the backward scan.
        Dim blnWord As Boolean
        Dim shQuotePs As Short, blnMixConstCont As Boolean
        Dim ch As String, ch2 As String

        'get situation about cursor position related to characters; are there generally "word" characters?
        Dim astrSituation(2) As String
        With rpU
            astrSituation(2) = "other"       'just house keeping
            ' intPos counts characters before the cursor: 0 is the start and Len is the end.
            ' Outside that range item 1 stays unset.
            If intPos >= 0 And intPos <= Len(strExpr) Then
                If intPos > 0 Then blnWord = .IsItQNameChar(Mid(strExpr, intPos, 1), 0, True, True, True)
                If Not blnWord Then
                    ' No name character before the cursor, so the one after it is tested; a "$"
                    ' there also counts as word.
                    If Not (intPos > Len(strExpr)) Then blnWord = .IsItQNameChar(Mid(strExpr, intPos + 1, 1), 0, True, True, True)
                    If Not blnWord And intPos <= Len(strExpr) Then blnWord = IIf(Mid(strExpr, intPos + 1, 1) = "$", True, blnWord)
                End If
                astrSituation(1) = IIf(blnWord, "word", "none")
            End If

            'get situation about cursor position related to qutation mark; is cursor within constant text?
            shQuotePs = InStr(1, strExpr, "'")
            ' Toggles once for every quote at or before intPos. An odd count puts the cursor
            ' inside quoted text: with "a='xy'" and intPos 4, only the quote at 3 is counted.
            Do While shQuotePs > 0 And shQuotePs <= intPos
                shQuotePs = InStr(shQuotePs + 1, strExpr, "'")
                blnMixConstCont = Not blnMixConstCont
            Loop
            If blnMixConstCont Then
                astrSituation(0) = "text"
                ' Clone gives a copy typed as Object, converted back to a String array under
                ' non-strict typing.
                GetCursorSituation = astrSituation.Clone
                Exit Function
            Else
                ' Walks back from the character before the cursor. Name characters are skipped
                ' until a separator decides the result.
                For shChar As Short = intPos To 1 Step -1
                    ch = Mid(strExpr, shChar, 1)
                    If .IsItQNameChar(ch, 0, True, False, False) Then
                        ' A name character before an already seen "$", as in "a$b" scanned back
                        ' from "b", means the "$" is not at the start of a variable name, so the
                        ' result is "none".
                        If astrSituation(2) = "var" Then
                            astrSituation(0) = "none"
                            GetCursorSituation = astrSituation.Clone
                            Exit Function
                        End If
                    ElseIf ch = "$" Then
                        astrSituation(2) = "var"
                    Else
                        Select Case ch
                            Case "/"
                                ' if this character is "/", the preceding word is reference
                                astrSituation(0) = "reference"
                                GetCursorSituation = astrSituation.Clone
                                Exit Function
                            Case ":"
                                'if this character is ":", add a Propertyname regardind the preceding word, 
                                'except if it is a Namespace 
                                ch2 = GetColonPurpose(strExpr, shChar, strPartName)
                                ' A namespace-prefix colon is treated like a name character, and
                                ' the scan goes on.
                                If ch2 <> "ns-prefix" Then
                                    astrSituation(0) = ch2
                                    GetCursorSituation = astrSituation.Clone
                                    Exit Function
                                End If
                            Case ","
                                astrSituation(0) = IIf(blnCommaAsNext, "next", "none")
                                GetCursorSituation = astrSituation.Clone
                                Exit Function
                            Case ";"
                                astrSituation(0) = IIf(blnSemiColAsNext, "next", "none")
                                GetCursorSituation = astrSituation.Clone
                                Exit Function
                            Case " "
                                ' Jumps back over the run of spaces. Only the first non-space
                                ' character decides the result, and no such character means
                                ' "start".
                                shChar = .SkipSpacesBack(strExpr, shChar)
                                If shChar >= 1 Then
                                    'if another char is found after spaces
                                    astrSituation(0) = "none"
                                    If Mid(strExpr, shChar, 1) = ":" Then
                                        ' After spaces a colon's purpose is used as it comes, even
                                        ' "ns-prefix".
                                        astrSituation(0) = GetColonPurpose(strExpr, shChar, strPartName)
                                    ElseIf Mid(strExpr, shChar, 1) = "," And blnCommaAsNext Then
                                        astrSituation(0) = "next"
                                    ElseIf Mid(strExpr, shChar, 1) = ";" And blnSemiColAsNext Then
                                        astrSituation(0) = "next"
                                    End If
                                Else
                                    astrSituation(0) = "start"
                                End If
                                GetCursorSituation = astrSituation.Clone
                                Exit Function
                            ' Any other character, for example an operator or bracket, gives
                            ' "none".
                            Case Else
                                astrSituation(0) = "none"
                                GetCursorSituation = astrSituation.Clone
                                Exit Function
                        End Select
                    End If
                Next
                ' The scan reached position 1 without a separator, so the cursor is within the
                ' first word or at the start.
                astrSituation(0) = "start"
                GetCursorSituation = astrSituation.Clone
            End If
        End With
    End Function  'GetCursorSituation


End Class
