' Validates short identifiers and derives name attributes for the elements of an MSXML tree.
' IsShortValid and the naming functions report failures by filling mobjError and returning False
' or an empty string, rather than raising. CompleteNamesOnBranch runs CompleteName over the
' attributed children of an element. CompleteName and InsertXName both call PrepareName, which
' picks a name from the element's child elements or attributes by a fixed priority, and then write
' it to "name" or "xnm". The two GetXdsNodePotencial functions query the schema document held in
' rpSettings for the property or substructure element names that list a given node in their
' child-of children.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports MSXML2

Partial Friend Class CblvCmpSpecFuns

	''' <summary>
	''' Error details are written here by each failing function, and nothing in this class clears
	''' them when a call succeeds.
	''' </summary>
	Private mobjError As CError 'Error object
	Private mstrSrcLblList() As String 'List of the labels belonging to the current DB
	Private mstrLblList() As String
	Private mstrDeniedSchms() As String
	Private mstrLastAppType As String

    ''' <summary>
    ''' The surrounding pipes make the InStr test in CompleteName match whole entries only:
    ''' "|action|" is found, but a node named "act" would not match inside "action".
    ''' </summary>
    Const MSTR_PRESERVE_UCASE_PROPS As String = "|action|call-action|argument|function|modification|variable|with-param|"
    ''' <summary>
    ''' Accepts 2 to 20 characters, a lowercase ASCII first letter, lowercase letters or digits
    ''' after it, and none of six reserved prefixes. Each rule sets its own error Number (62, 63,
    ''' 64, 65, 77), so "ab1" passes, "1ab" fails with 64 and "fdkx" fails with 77.
    ''' </summary>
    Public Function IsShortValid(ByRef strShort As String) As Boolean
        Dim strChar As String

        'Minimal and maximal length restrictions
        If Len(strShort) < 2 Then
            IsShortValid = False
            With mobjError
                .ClassName = "CblvCmplSpecFuns"
                .Description = "Short '" & strShort & rpLang("CblvCmpSpecFuns", 1, 1, 1, False, "", False)
                .Number = 62
                .ProcedureName = "IsShortValid"
            End With
            Exit Function
        ElseIf Len(strShort) > 20 Then
            IsShortValid = False
            With mobjError
                .ClassName = "CblvCmplSpecFuns"
                .Description = "Short '" & strShort & rpLang("CblvCmpSpecFuns", 1, 2, 1, False, "", False)
                .Number = 63
                .ProcedureName = "IsShortValid"
            End With
            Exit Function
        End If

        Dim intIndex As Short
        Dim intAsc As Short

        strChar = VB.Mid(strShort, 1, 1)
        ' Asc compares character codes, so the range test is case-sensitive even under Option
        ' Compare Text, and "Ab" is rejected.
        intAsc = Asc(strChar)

        If intAsc >= 97 And intAsc <= 122 Then '"a" - "z"

        Else
            IsShortValid = False
            With mobjError
                .ClassName = "CblvCmplSpecFuns"
                .Description = "Short '" & strShort & rpLang("CblvCmpSpecFuns", 1, 3, 1, False, "", False)
                .Number = 64
                .ProcedureName = "IsShortValid"
            End With
            Exit Function
        End If


        'Following symbols "0"..."9" or "a"..."z"
        For intIndex = 2 To Len(strShort)
            strChar = VB.Mid(strShort, intIndex, 1)
            intAsc = Asc(strChar)

            ' And binds tighter than Or, so this reads as digit or lowercase letter; "a_b" fails
            ' at index 2 with Number 65.
            If intAsc >= 48 And intAsc <= 57 Or intAsc >= 97 And intAsc <= 122 Then
            Else
                IsShortValid = False
                With mobjError
                    .ClassName = "CblvCmplSpecFuns"
                    .Description = "Short '" & strShort & rpLang("CblvCmpSpecFuns", 1, 4, 1, False, "", False)
                    .Number = 65
                    .ProcedureName = "IsShortValid"
                End With
                Exit Function
            End If

        Next


        'Checking Denied schemas
        Dim strDeniedSch As String

        strDeniedSch = "fdk"
        ' Only strings of three or more characters can match a prefix, so the two-character short
        ' "fd" passes while "fdk" itself is denied.
        If VB.Left(strShort, Len(strDeniedSch)) = strDeniedSch Then GoTo ThisNameIsDeniedSch

        strDeniedSch = "fsk"
        If VB.Left(strShort, Len(strDeniedSch)) = strDeniedSch Then GoTo ThisNameIsDeniedSch

        ''2001-10-02
        strDeniedSch = "psk"
        If VB.Left(strShort, Len(strDeniedSch)) = strDeniedSch Then GoTo ThisNameIsDeniedSch

        ''2005-03-01
        strDeniedSch = "pdk"
        If VB.Left(strShort, Len(strDeniedSch)) = strDeniedSch Then GoTo ThisNameIsDeniedSch

        'Transaction activities 2005-08-01
        strDeniedSch = "tak"
        If VB.Left(strShort, Len(strDeniedSch)) = strDeniedSch Then GoTo ThisNameIsDeniedSch

        'Document transactions 2005-08-01
        strDeniedSch = "tdk"
        If VB.Left(strShort, Len(strDeniedSch)) = strDeniedSch Then GoTo ThisNameIsDeniedSch

        ' Reaching this point means none of the reserved prefixes matched.
        GoTo ThisNameIsGood

ThisNameIsGood:
        IsShortValid = True
        Exit Function

ThisNameIsDeniedSch:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 1, 5, 1, False, "", False) & strShort & rpLang("CblvCmpSpecFuns", 1, 5, 2, False, "", False)
            .Number = 77
            .ProcedureName = "IsShorValid"
        End With
        IsShortValid = False

    End Function


    ''' <summary>
    ''' Returns False without changing anything when given Nothing (error 198). Otherwise it stops
    ''' at the first child whose name cannot be prepared, leaving the earlier children already
    ''' renamed. Only direct children are visited, not deeper descendants.
    ''' </summary>
    Public Function CompleteNamesOnBranch(ByRef objParentNode As MSXML2.IXMLDOMElement) As Boolean
        Dim objCurElmList As MSXML2.IXMLDOMNodeList
        Dim objCurElm As MSXML2.IXMLDOMElement

        If objParentNode Is Nothing Then
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = rpLang("CblvCmpSpecFuns", 1, 6, 1, False, "", False) 'Nothing receivies into CompleteNamesOnBranch()
                .Number = 198
                .ProcedureName = "CompleteNamesOnBranch"
            End With
            Exit Function
        End If

        ' The predicate keeps element children that carry at least one attribute and drops
        ' mapp-to, mapp-to-app and lang elements, so children without attributes never get a name.
        objCurElmList = objParentNode.selectNodes("*[@* and name()!='mapp-to' and name()!='mapp-to-app' and name()!='lang']") 'select all elements with attributes

        For Each objCurElm In objCurElmList
            If Not CompleteName(objCurElm) Then Exit Function
        Next objCurElm

        CompleteNamesOnBranch = True
    End Function
    ''' <summary>
    ''' When blnAsAttributeOnly is set, the as='attribute' filter is used even if blnAsElementOnly
    ''' is also True. With neither flag, every property listing the node is returned.
    ''' </summary>
    Public Function GetXdsNodePotencialPropertyList(ByVal strNodeName As String, _
                                                Optional ByVal blnAsAttributeOnly As Boolean = False, Optional ByVal blnAsElementOnly As Boolean = False) As String()

        Dim objXnode As MSXML2.IXMLDOMNodeList
        Dim lngIndx As Long
        Dim strSubStructures() As String
        ' A bound of -1 yields a zero-length array, so callers get UBound = -1 rather than Nothing
        ' when nothing matches.
        ReDim strSubStructures(-1)

        objXnode = rpSettings.SchemaDsgDocumentElem.selectNodes("properties/*[child-of[.='" & strNodeName & "'" & _
                                                                                VB.IIf(blnAsAttributeOnly Or blnAsElementOnly, " and @as=" & VB.IIf(blnAsAttributeOnly, "'attribute'", "'element'"), "") & "]]")

        If objXnode.length > 0 Then ReDim strSubStructures(objXnode.length - 1)

        For lngIndx = 0 To objXnode.length - 1
            strSubStructures(lngIndx) = objXnode(lngIndx).nodeName
        Next

        GetXdsNodePotencialPropertyList = strSubStructures
    End Function
    ''' <summary>
    ''' Same lookup as the property list, but under substructures and without the attribute/element
    ''' filter.
    ''' </summary>
    Public Function GetXdsNodePotencialSubstructureList(ByVal strNodeName As String) As String()
        Dim objXnode As MSXML2.IXMLDOMNodeList
        Dim lngIndx As Long

        Dim strSubStructures() As String
        ReDim strSubStructures(-1)

        objXnode = rpSettings.SchemaDsgDocumentElem.selectNodes("substructures/*[child-of[.='" & strNodeName & "']]")

        If objXnode.length > 0 Then ReDim strSubStructures(objXnode.length - 1)

        For lngIndx = 0 To objXnode.length - 1
            strSubStructures(lngIndx) = objXnode(lngIndx).nodeName
        Next

        GetXdsNodePotencialSubstructureList = strSubStructures
    End Function

    ''' <summary>
    ''' Uses PrepareName's defaults: case is not preserved, errors are reported, and nameless
    ''' elements fail instead of getting segm_N.
    ''' </summary>
    Public Function InsertXName(ByRef objSegmentElm As IXMLDOMElement) As Boolean

        Dim strNewShort As String
        Dim blnSkipError, blnPreserveUCase As Boolean

        strNewShort = PrepareName(objSegmentElm, blnSkipError, blnPreserveUCase)
        If strNewShort = "" Then
            Exit Function
        End If
        objSegmentElm.setAttribute("xnm", strNewShort)

        InsertXName = True
    End Function
    Public Function CompleteName(ByRef objSegmentElm As IXMLDOMElement) As Boolean

        Dim strNewShort As String
        Dim blnSkipError As Boolean = False
        ' Names are converted with case preserved only for the node types listed in
        ' MSTR_PRESERVE_UCASE_PROPS, for example action or variable.
        Dim blnPreserveUCase As Boolean = InStr(MSTR_PRESERVE_UCASE_PROPS, "|" & objSegmentElm.nodeName & "|", VB.CompareMethod.Text) > 0
        ' With False, an element that has nothing to derive a name from records error 126 and
        ' makes CompleteName return False.
        Dim blnUseTemporNames As Boolean = False

        strNewShort = PrepareName(objSegmentElm, blnSkipError, blnPreserveUCase, blnUseTemporNames)
        If strNewShort = "" Then
            Exit Function
        End If
        objSegmentElm.setAttribute("name", strNewShort)

        CompleteName = True
    End Function
    ''' <summary>
    ''' Returns "" when no name can be derived. Non-empty results shorter than lngMinLen are padded
    ''' with underscores, except label and based-on results from the Def branch, which return before
    ''' padding.
    ''' </summary>
    Public Function PrepareName(ByRef objSegmentElm As IXMLDOMElement, Optional ByRef blnSkipError As Boolean = False, Optional ByRef blnPreserveUCase As Boolean = False, Optional ByRef blnUseTemporNames As Boolean = False, Optional ByVal lngMinLen As Short = 3) As String
        Dim arrName() As String
        Dim boolHaveBasedOn, boolHaveRefOf, blnHaveLabel, blnHavePurpose As Boolean
        Dim blnHaveSourceData As Boolean
        Dim blnHavePseudoSourceData, blnHaveRefData As Boolean
        Dim blnHaveTakeFromData As Boolean
        Dim blnHaveDocument As Boolean
        Dim blnHaveValue As Boolean
        Dim blnHaveTextNames As Boolean
        Dim lngTextIndex As Short
        Dim blnHaveLangCode As Boolean
        Dim blnHaveFileName As Boolean

        Dim strSpecName As String = ""
        PrepareName = ""
        ' This minimum from the application settings is passed to every ConvertToQName call that
        ' uses it; the file-name conversion passes 0 instead.
        lngTextIndex = rpSettings.AppSettings.SyntaxNamesMinLength
        If objSegmentElm Is Nothing Then
            Exit Function
        End If
        'If not my scheme - then do nothing for preventing the problem with advanced extended schemes
        If InStr(1, objSegmentElm.nodeName, "Def", VB.CompareMethod.Text) > 0 And InStr(1, objSegmentElm.nodeName, "_Group", VB.CompareMethod.Text) = 0 And objSegmentElm.nodeName <> "DocGroup" Then
            ' Applies to node names containing "Def" in any case, but not "_Group" and not
            ' "DocGroup", so "FieldDef" qualifies and "Def_Group" does not. This branch reads
            ' child element text, not attributes, in the order name, then label, then based-on.
            If rpU.GetChildNdText(objSegmentElm, "name") = "" Then
                If rpU.GetChildNdText(objSegmentElm, "label") <> "" Then
                    PrepareName = rpU.ConvertToQName(rpU.GetChildNdText(objSegmentElm, "label"), False, False, False, False, lngTextIndex, False)
                    Exit Function
                ElseIf rpU.GetChildNdText(objSegmentElm, "based-on") <> "" Then
                    PrepareName = rpU.ConvertToQName(rpU.GetChildNdText(objSegmentElm, "based-on"), False, False, False, False, lngTextIndex, False)
                    Exit Function
                End If
            Else
                PrepareName = rpU.GetChildNdText(objSegmentElm, "name")
            End If
            ' Pads with underscores to lngMinLen: "ab" with the default 3 becomes "ab_". The
            ' ten-underscore tail covers lengths up to 12.
            If PrepareName <> "" And Len(PrepareName) < lngMinLen Then PrepareName = VB.Left(PrepareName & "__________", lngMinLen)
            Exit Function
        End If

        ' Label, based-on, purpose and view-of are tested independently. Source through text form
        ' an ElseIf chain, so only the first one present is considered.
        If rpU.GetAttribute(objSegmentElm, "name") = "" Then
            If Trim(rpU.GetAttribute(objSegmentElm, "label")) <> "" Then blnHaveLabel = True
            If Trim(rpU.GetAttribute(objSegmentElm, "based-on")) <> "" Then boolHaveBasedOn = True
            If Trim(rpU.GetAttribute(objSegmentElm, "purpose")) <> "" Then blnHavePurpose = True
            If Trim(rpU.GetAttribute(objSegmentElm, "view-of")) <> "" Then boolHaveRefOf = True
            If Trim(rpU.GetAttribute(objSegmentElm, "source")) <> "" Then
                ' A source beginning with "own" or "cou" sets no flag, and because of the ElseIf
                ' chain it also stops take-from, ref and the rest from being examined.
                If VB.Left(objSegmentElm.getAttribute("source"), 3) <> "own" And VB.Left(objSegmentElm.getAttribute("source"), 3) <> "cou" Then
                    blnHaveSourceData = True
                End If
            ElseIf Trim(rpU.GetAttribute(objSegmentElm, "take-from")) <> "" Then
                blnHaveTakeFromData = True
            ElseIf Trim(rpU.GetAttribute(objSegmentElm, "pseudo-source")) <> "" Then
                blnHavePseudoSourceData = True
            ElseIf Trim(rpU.GetAttribute(objSegmentElm, "ref")) <> "" Then
                blnHaveRefData = True
            ElseIf Trim(rpU.GetAttribute(objSegmentElm, "document")) <> "" Then
                blnHaveDocument = True
            ElseIf objSegmentElm.nodeName = "option" And Trim(rpU.GetAttribute(objSegmentElm, "value")) <> "" Then
                blnHaveValue = True
            ElseIf objSegmentElm.nodeName = "lang" And Trim(rpU.GetAttribute(objSegmentElm, "code")) <> "" Then
                blnHaveLangCode = True
            ElseIf objSegmentElm.nodeName = "action" And Trim(rpU.GetAttribute(objSegmentElm, "file-name")) <> "" Then
                blnHaveFileName = True
            ElseIf objSegmentElm.nodeName = "text" Then
                ' Text elements are numbered by position among their text siblings: the third text
                ' child becomes "text3".
                strSpecName = "text" & CStr(objSegmentElm.selectNodes("preceding-sibling::text").length + 1)
                blnHaveTextNames = True
            End If

            If boolHaveBasedOn = False And boolHaveRefOf = False And blnHaveLabel = False And blnHaveSourceData = False And blnHaveTakeFromData = False And blnHaveRefData = False And blnHavePurpose = False And blnHaveDocument = False And blnHaveValue = False And blnHaveLangCode = False And blnHaveFileName = False And blnHaveTextNames = False And blnHavePseudoSourceData = False Then
                If blnUseTemporNames Then
                    ' & has lower precedence than +, so the sibling count is incremented before
                    ' concatenation; four preceding siblings give "segm_5".
                    PrepareName = "segm_" & objSegmentElm.selectNodes("preceding-sibling::*").length + 1
                Else
                    If Not blnSkipError Then
                        With mobjError
                            .ClassName = "CblvCmpElem"
                            .Description = rpLang("CblvCmpSpecFuns", 1, 7, 1, False, "", False) & rXdU.GetSegmentWayInXDS(objSegmentElm.parentNode) & "/" & objSegmentElm.nodeName
                            .Number = 126
                            .ProcedureName = "PrepareName"
                        End With
                    End If
                End If
                ' Jumping past the padding step is harmless here, since "segm_N" is always at
                ' least six characters long.
                GoTo Ex_BreakSetup
            ElseIf blnHavePurpose Then
                PrepareName = Trim(objSegmentElm.getAttribute("purpose"))
            ElseIf blnHaveFileName Then
                ' Appending "." ensures the string passed to SubstrBefore always contains the
                ' separator, even for a file name with no extension.
                PrepareName = rpU.ConvertToQName(rpU.SubstrBefore(objSegmentElm.getAttribute("file-name") & ".", "."), False, False, False, False, 0, False)
            ElseIf blnHaveLabel Then
                PrepareName = rpU.ConvertToQName(objSegmentElm.getAttribute("label"), False, False, True, False, lngTextIndex, False)
            ElseIf boolHaveRefOf Then
                ' Only the last path segment is kept and trimmed: "a/b/ c" yields "c". A value
                ' with no slash splits into one element and is used whole.
                arrName = Split(objSegmentElm.getAttribute("view-of"), "/")
                PrepareName = Trim(arrName(UBound(arrName)))
            ElseIf blnHaveSourceData Then
                arrName = Split(objSegmentElm.getAttribute("source"), "/")
                PrepareName = Trim(arrName(UBound(arrName)))
            ElseIf blnHavePseudoSourceData Then
                arrName = Split(objSegmentElm.getAttribute("pseudo-source"), "/")
                PrepareName = Trim(arrName(UBound(arrName)))
            ElseIf blnHaveTakeFromData Then
                arrName = Split(objSegmentElm.getAttribute("take-from"), "/")
                PrepareName = Trim(arrName(UBound(arrName)))
            ElseIf blnHaveRefData Then
                arrName = Split(objSegmentElm.getAttribute("ref"), "/")
                PrepareName = Trim(arrName(UBound(arrName)))
            ElseIf blnHaveDocument Then
                PrepareName = objSegmentElm.getAttribute("document")
            ElseIf blnHaveValue Then
                PrepareName = objSegmentElm.getAttribute("value")
            ElseIf blnHaveLangCode Then 'Name is taken from the language code
                PrepareName = objSegmentElm.getAttribute("code")
            ElseIf boolHaveBasedOn Then
                PrepareName = objSegmentElm.getAttribute("based-on")
            ElseIf blnHaveTextNames Then
                PrepareName = strSpecName
            End If
        Else
            ' An existing name is still normalised, with the same case-preservation flag passed in
            ' both case-related positions.
            PrepareName = rpU.ConvertToQName(objSegmentElm.getAttribute("name"), blnPreserveUCase, False, False, False, lngTextIndex, blnPreserveUCase)
        End If

        ' Derived names are padded the same way: a language code "en" becomes "en_" with the
        ' default minimum.
        If PrepareName <> "" And Len(PrepareName) < lngMinLen Then PrepareName = VB.Left(PrepareName & "__________", lngMinLen)
        Exit Function

' Reached only when nothing could be derived, so the result is "" or a segm_N temporary name.
Ex_BreakSetup:
    End Function
End Class
