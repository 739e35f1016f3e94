' Converts a tilde-separated token expression into a tree of cxd:value and cxd:call-method
' elements under a caller-supplied owner element. TranslateExpressToCxdNodes walks the tokens and
' keeps a current insertion element that brackets and function calls move down and up. Operator
' tokens go to SolveCxdOperator, which reshapes the tree by operator level, and reference tokens
' go to SolveCxdReference, which builds a call-method node with an xpath argument. SetCxdDataType
' fills data-type on the insertion element. After the walk, single-child bracket wrappers are
' unwrapped, a lone value child is folded into the owner, and the temporary bracket markers are
' removed. Option Compare Text makes the string tests, Select Case labels and InStr calls here
' case-insensitive, so "R" and "r" select the same branch.
Option Compare Text

Partial Friend Class CReplicUtilities

    ''' <summary>
    ''' Builds the tree by appending to objCxdExitElm, the current insertion element, which starts
    ''' as the owner. The ByRef helpers can replace that element. strIdList is extended in place
    ''' with ids collected from absolute references, and the result is True whenever no exception
    ''' escapes.
    ''' </summary>
    Public Function TranslateExpressToCxdNodes(ByRef strExpress As String, ByRef objCxdOwnerElem As MSXML2.IXMLDOMElement _
                          , Optional ByRef strOwnerDocName As String = "" _
                          , Optional ByRef strRelNamePrefix As String = "" _
                          , Optional ByRef strAbsRefPrefix As String = "" _
                          , Optional ByRef strAbsRefToRelInContext As String = "" _
                          , Optional ByVal blnSkipSingleChildOptimalization As Boolean = False _
                          , Optional ByRef objContentElem As MSXML2.IXMLDOMElement = Nothing _
                          , Optional ByRef strIdList As String = "") As Boolean
        Dim blnChainedNext As Boolean = False
        Dim blnBracketSingleArgFn As Boolean = False
        Dim strLastDataType As String = ""
        Dim arrParts() As String
        Dim strPartElm As String
        Dim strAbsRefPrefixForAbsRef As String = "." '-> ne legyen üres, mert itt még viszonylag assembly gyökeréhez képesti utat tartalmaz
        Dim lngPC, lngArrUB As Long
        Dim intBracketLevel As Short 'aktuális zárójel szint
        Dim objCxdExitElm, objCxdContextElem, objFnMethodSignElem As MSXML2.IXMLDOMElement _
            , objTheFunctionElm As MSXML2.IXMLDOMElement
        Dim objSyblingElem As MSXML2.IXMLDOMNode
        Dim objSubCxdElements() As MSXML2.IXMLDOMElement
        Dim objNdList As MSXML2.IXMLDOMNodeList
        Dim strURICalledMtd As String
        Dim strDocXpath As String
        Dim strSingleBracketXpath As String
        Dim strTrgTmp As String
        Dim strDstIdTmp As String

        'Relatív útvonal számítása a strAbsRefToRelInContext -ből
        If strAbsRefToRelInContext <> "" And Left(strAbsRefToRelInContext, 1) = "/" Then
            ' A leading "/" makes every path segment add one "..". For example, "/a/b" splits into
            ' three parts with an upper bound of 2, so "." becomes "./.." and then "./../..".
            arrParts = Split(strAbsRefToRelInContext, "/")
            lngArrUB = UBound(arrParts)
            For lngPC = 1 To lngArrUB
                strAbsRefPrefixForAbsRef = strAbsRefPrefixForAbsRef & IIf(strAbsRefPrefixForAbsRef = "", "", "/") & ".."
            Next lngPC
        Else
            strAbsRefPrefixForAbsRef = strAbsRefPrefix
        End If
        ' When StartsWith reports a "./." start, Mid drops the first two characters, so "./../.."
        ' becomes "../..".
        If StartsWith(strAbsRefPrefixForAbsRef, "./.") Then strAbsRefPrefixForAbsRef = Mid(strAbsRefPrefixForAbsRef, 3)

        ' The loop starts at index 1, so any text before the first "~" is ignored.
        arrParts = Split(strExpress, "~")
        objCxdExitElm = objCxdOwnerElem
        For lngPC = 1 To UBound(arrParts)
            strPartElm = arrParts(lngPC)

            'Lookup: következő eleme chained kiértékelt hivatkozás -e
            If UBound(arrParts) > lngPC + 1 Then
                blnChainedNext = (arrParts(lngPC + 1) = "ce" _
                             Or arrParts(lngPC + 1) = "cf") _
                             And arrParts(lngPC + 2) = "ve"
            Else
                blnChainedNext = False
            End If

            ' Each token is classified by its first character. For references and literals, the
            ' second character is the data-type character and the rest is the payload.
            Select Case Left(strPartElm, 1)
                Case "c", "l", "m", "j" 'azaz compare, logical, maths, join
                    ' The operator code is the first two characters, such as "ce", and the rest of
                    ' the token is not used.
                    SolveCxdOperator(objCxdExitElm, Left(strPartElm, 2))
                Case "r" 'relatív hivatkozás
                    ' Strips the kind and type characters, so "rnfoo/@x" gives "foo/@x".
                    strDocXpath = Mid(strPartElm, 3, Len(strPartElm) - 2)
                    ' With a non-empty prefix, a path such as "../y" loses only its first
                    ' character and becomes "./y" without the prefix. Any other path gets the
                    ' prefix prepended.
                    If Left(strDocXpath, 3) = "../" And strRelNamePrefix <> "" Then
                        strDocXpath = Mid(strDocXpath, 2)
                    Else
                        strDocXpath = strRelNamePrefix & strDocXpath
                    End If
                    If InStr(strDocXpath, "@fdkey", CompareMethod.Text) > 0 Then
                        strDocXpath = Replace(strDocXpath, "@fdkey", "@fdk", , , CompareMethod.Text)
                    End If
                    ' The type character is passed so that "t" and "d" references can choose
                    ' serial methods. blnBracketSingleArgFn is reset by the callee after this one
                    ' use.
                    objCxdContextElem = SolveCxdReference(objCxdExitElm, strDocXpath, Mid(strPartElm, 2, 1), blnBracketSingleArgFn, blnChainedNext)
                    ' The data type goes on the insertion element, not on the new reference node,
                    ' and only if that element has none yet.
                    Call SetCxdDataType(objCxdExitElm, strPartElm)
                Case "a" 'abszolút hivatkozás
                    strDocXpath = Mid(strPartElm, 3, Len(strPartElm) - 2)
                    If InStr(strDocXpath, "@fdkey", CompareMethod.Text) > 0 Then
                        strDocXpath = Replace(strDocXpath, "@fdkey", "@fdk", , , CompareMethod.Text)
                    End If
                    objCxdContextElem = SolveCxdReference(objCxdExitElm, strAbsRefPrefixForAbsRef & strDocXpath, Mid(strPartElm, 2, 1), blnBracketSingleArgFn, blnChainedNext)
                    ' With a content element supplied, the node that the path addresses in it is
                    ' looked up and its id is added to strIdList.
                    If objContentElem IsNot Nothing Then
                        Try
                            ' Appending "/@fdk" first means the marker is always present in the
                            ' string that SubstrBefore receives.
                            strTrgTmp = RpTransfer.rpU.SubstrBefore(strDocXpath & "/@fdk", "/@fdk")
                            objFnMethodSignElem = objContentElem.selectSingleNode("." & RpTransfer.rXdU.ConvertReferenceToXDSPath(strTrgTmp))
                            strDstIdTmp = RpTransfer.rpU.GetAttribute(objFnMethodSignElem, "id")
                            ' Both sides are wrapped in commas, so id "1" is not found inside
                            ' "3,12" but is found in "3,1".
                            If strDstIdTmp <> "" And InStr("," & strIdList & ",", "," & strDstIdTmp & ",", CompareMethod.Text) = 0 Then
                                strIdList = strIdList & IIf(strIdList = "", "", ",") & strDstIdTmp
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    Call SetCxdDataType(objCxdExitElm, strPartElm)
                ' Literal tokens become a cxd:value child. An unknown second character still adds
                ' the element, but without content.
                Case "v"
                    'value típusú elem tartalmának kezelése
                    objCxdContextElem = InsertElm(objCxdExitElm, "cxd:value")
                    Call SolveCxdAliasAttribute(objCxdContextElem, objCxdExitElm)
                    Select Case Left(strPartElm, 2) 'vs=string;value, vn=numeric;value, vt=true, vf=false
                        Case "vs", "vn"
                            objCxdContextElem.setAttribute("content", Mid(strPartElm, 3, Len(strPartElm) - 2))
                        Case "vt"
                            objCxdContextElem.setAttribute("content", "true")
                        Case "vf"
                            objCxdContextElem.setAttribute("content", "false")
                        Case "ve"
                            objCxdContextElem.setAttribute("content", "")
                    End Select
                    Call SetCxdDataType(objCxdExitElm, strPartElm)
                ' "$name" yields a value with a property attribute set to everything after the "$"
                ' and no content.
                Case "$" 'property value ként jelenik meg: csak property attribútum jelenik meg, tartalom nem
                    objCxdContextElem = InsertElm(objCxdExitElm, "cxd:value")
                    Call SolveCxdAliasAttribute(objCxdContextElem, objCxdExitElm)
                    objCxdContextElem.setAttribute("property", Mid(strPartElm, 2, Len(strPartElm) - 1))
                    Call SetCxdDataType(objCxdExitElm, strPartElm)
                Case "@"
                    ' Attribute tokens are passed unchanged as the path, with the numeric type
                    ' character and without the relative or absolute prefixes.
                    Select Case strPartElm
                        Case "@fdkey", "@fskey"
                            objCxdContextElem = SolveCxdReference(objCxdExitElm, strPartElm, "n", blnBracketSingleArgFn, blnChainedNext)
                        Case Else
                            objCxdContextElem = SolveCxdReference(objCxdExitElm, strPartElm, "n", blnBracketSingleArgFn, blnChainedNext)
                    End Select
                Case "b" '-> "bl", "br" zárójelek
                    Select Case Left(strPartElm, 2)
                        Case "bl"
                            ' A "bl" right after a "p" token opens no node and only sets the level
                            ' to 1. Nested brackets then count the level up from 1, while brackets
                            ' outside such a group leave it at 0.
                            If Left(arrParts(lngPC - 1), 1) = "p" Then
                                intBracketLevel = 1
                            Else
                                ' Descends into a new bracketed value. The bracket attribute is
                                ' what the matching "br" searches for.
                                objCxdExitElm = InsertElm(objCxdExitElm, "cxd:value")
                                Call SolveCxdAliasAttribute(objCxdExitElm, objCxdExitElm.parentNode)
                                objCxdExitElm.setAttribute("bracket", "")
                                If intBracketLevel > 0 Then intBracketLevel = intBracketLevel + 1
                            End If

                        Case "br"
                            ' At level 1 this "br" closes the group opened after "p", so the tree
                            ' is not moved.
                            If intBracketLevel = 1 Then
                                intBracketLevel = 0
                            Else
                                ' Climbs to the parent of the nearest bracketed value or
                                ' call-method, the element that a "bl" or "fn" created. Without
                                ' one it climbs a single level.
                                objCxdContextElem = objCxdExitElm.selectSingleNode("ancestor-or-self::*[(local-name()='value' or local-name()='call-method') and @bracket][1]")
                                If objCxdContextElem Is Nothing Then
                                    objCxdExitElm = objCxdExitElm.parentNode
                                Else
                                    objCxdExitElm = objCxdContextElem.parentNode
                                End If

                                ' A closed group with no data type takes the type implied by the
                                ' operator of a child that carries one.
                                If GetAttribute(objCxdExitElm, "data-type") = "" Then
                                    strLastDataType = GetCxdOperDataType(GetChildNdAttr(objCxdExitElm, "*[@operator]", "operator"))
                                    If strLastDataType <> "" Then
                                        objCxdExitElm.setAttribute("data-type", strLastDataType)
                                    End If
                                End If
                                If intBracketLevel > 0 Then intBracketLevel = intBracketLevel - 1
                            End If
                    End Select

                ' A "p" token clears any bracket counting that is in progress.
                Case "p"
                    intBracketLevel = 0

                Case Else
                    Select Case Left(strPartElm, 2)
                        Case "fn"
                            objCxdContextElem = InsertElm(objCxdExitElm, "cxd:call-method", , , , False)
                            Call SolveCxdAliasAttribute(objCxdContextElem, objCxdExitElm)
                            ' Mid from 3 with a length of 256 takes the function name after "fn",
                            ' up to 256 characters.
                            objCxdContextElem.setAttribute("run", Mid(strPartElm, 3, 256))
                            objTheFunctionElm = RpTransfer.rpData.FnListElem
                            ' Without a function list, or when the function has no
                            ' "brimeria-modifier", the target falls back to "special".
                            If objTheFunctionElm Is Nothing Then
                                strURICalledMtd = "special"
                            Else
                                'dataType-nak a function node return-type propertyjét adjuk át
                                objFnMethodSignElem = objTheFunctionElm.selectSingleNode("*[local-name()='function' and @name='" & Mid(strPartElm, 3, 256) & "']")
                                strURICalledMtd = RpTransfer.rpU.GetAttribute(objFnMethodSignElem, "brimeria-modifier")
                                If strURICalledMtd = "" Then strURICalledMtd = "special"
                                objCxdContextElem.setAttribute("data-type", GetAttribute(objFnMethodSignElem, "return-type"))
                            End If

                            ' The target is always the common functions namespace plus either the
                            ' brimeria-modifier value or "special".
                            objCxdContextElem.setAttribute("target", "brimeria.global.functions:common." & strURICalledMtd)
                            ' If the function is among the last two tokens, nothing is skipped and
                            ' the insertion element stays where it is.
                            If UBound(arrParts) > lngPC + 1 Then
                                ' The token after "fn" is expected to be "bl", so the one after
                                ' that is either "br" or the first argument.
                                If arrParts(lngPC + 2) <> "br" Then
                                    blnBracketSingleArgFn = False 'single 'r' or 'a' path after 'fn'
                                    Select Case Left(arrParts(lngPC + 2), 1)
                                        Case "a", "r"
                                            If UBound(arrParts) > lngPC + 2 Then
                                                ' A lone "a" or "r" argument immediately closed by
                                                ' "br" sets the flag that keeps its time or date
                                                ' reference as getDocValue.
                                                If arrParts(lngPC + 3) = "br" Then blnBracketSingleArgFn = True
                                            End If
                                        Case Else

                                    End Select
                                    objCxdContextElem.setAttribute("operator", "object")
                                    ' The bracket marker lets the closing "br" climb back out of
                                    ' this call-method.
                                    objCxdContextElem.setAttribute("bracket", "")
                                    objCxdExitElm = objCxdContextElem 'majd jönnek az argumentumok
                                    ' Skips the "bl" so it does not open an extra bracketed value
                                    ' inside the call.
                                    lngPC = lngPC + 1
                                Else '(mint: "bl~br": a function with no args)
                                    ' Skips both "bl" and "br", so a call with no arguments stays
                                    ' a leaf and the insertion element does not move.
                                    lngPC = lngPC + 2
                                End If
                            End If

                        Case "dc"
                            SolveCxdOperator(objCxdExitElm, "dc")

                        ' "kw" and any other unmatched token leave the tree unchanged.
                        Case "kw" 'azaz "keep whitespace"
                    End Select

            End Select
        Next

        'Az egyetlen gyermeket tartalmazó, operátor nélküli zárójeles value node-ok feloldása
        strSingleBracketXpath = ".//*[local-name()='value' and @bracket and not(@operator) and count(*)=1]"
        ' The query is rerun after each change because the DOM is modified. Each pass removes one
        ' wrapper, so the loop ends.
        objCxdContextElem = objCxdOwnerElem.selectSingleNode(strSingleBracketXpath)
        While Not objCxdContextElem Is Nothing
            ' insertBefore moves the single child out to the wrapper's position, which keeps the
            ' sibling order, and then the wrapper is removed.
            objCxdContextElem.parentNode.insertBefore(objCxdContextElem.selectSingleNode("*"), objCxdContextElem)
            objCxdContextElem.parentNode.removeChild(objCxdContextElem)
            objCxdContextElem = objCxdOwnerElem.selectSingleNode(strSingleBracketXpath)
        End While

        If Not blnSkipSingleChildOptimalization Then
            ' Repeats while the owner has no operator and exactly one value child that has
            ' children. Each pass lifts that child's children into the owner, so nested single
            ' wrappers collapse one level at a time.
            While GetAttribute(objCxdOwnerElem, "operator") = "" And objCxdOwnerElem.selectNodes("*[local-name()='value' and *]").length = 1
                objCxdContextElem = objCxdOwnerElem.selectSingleNode("*")
                objSubCxdElements = GetElementArray("*", objCxdContextElem)
                For lngPC = 0 To UBound(objSubCxdElements)
                    ' appendChild moves these nodes after the owner's existing children. The
                    ' owner's other children remain in place.
                    objCxdOwnerElem.appendChild(objSubCxdElements(lngPC))
                Next
                objCxdOwnerElem.setAttribute("operator", GetAttribute(objCxdContextElem, "operator"))
                ' The owner keeps its own alias and takes the child's alias only when it has none.
                If GetAttribute(objCxdOwnerElem, "alias") = "" And GetAttribute(objCxdContextElem, "alias") <> "" Then objCxdOwnerElem.setAttribute("alias", GetAttribute(objCxdContextElem, "alias"))
                objCxdOwnerElem.removeChild(objCxdContextElem)
            End While
        End If

        'a végén töröljük az összes bracket attributumot
        objNdList = objCxdOwnerElem.selectNodes(".//@bracket")
        For Each objSyblingElem In objNdList
            ' An attribute node's parentNode is null in the DOM, so the owning element is obtained
            ' through GetParentElement.
            GetParentElement(objSyblingElem).removeAttributeNode(objSyblingElem)
        Next

        TranslateExpressToCxdNodes = True
    End Function

    ''' <summary>
    ''' XPath position() is 1-based, so argument 1 is the first argument element. If FnListElem is
    ''' Nothing, selectSingleNode throws and the Catch returns an empty string.
    ''' </summary>
    Public Function GetFunctionArgProperty(strFnName As String, lngArgumentPosition As Long, strArgPropertyName As String) As String
        Try
            GetFunctionArgProperty = Me.GetAttribute(RpTransfer.rpData.FnListElem.selectSingleNode("*[local-name()='function' and @name='" & strFnName & "']/*[local-name()='argument'][position()=" & lngArgumentPosition & "]"), strArgPropertyName)
        Catch ex As Exception
            GetFunctionArgProperty = ""
        End Try
    End Function

    Public Sub SetCxdDataType(ByRef objToContextElem As MSXML2.IXMLDOMElement, ByRef strExpPart As String, Optional strTypeChar As String = "") 'meghatározza az aktuálisan beállított mapping mód szerinti változó típusát
        ' The first data type set wins, and later tokens never overwrite it.
        If objToContextElem Is Nothing Then Exit Sub
        If Len(strExpPart) < 2 Then Exit Sub
        If GetAttribute(objToContextElem, "data-type") <> "" Then Exit Sub
        If strTypeChar = "" Then
            Select Case Left(strExpPart, 2)
                Case "vt", "vf"
                    strTypeChar = "b"
                Case Else
                    ' For tokens other than vt and vf, the second character is the type, so
                    ' "rdfoo" gives "d".
                    strTypeChar = Mid(strExpPart, 2, 1)
            End Select
        End If
        ' n, t and d map to number, b maps to boolean, and anything else maps to text. "N" also
        ' matches because of the text comparison mode.
        objToContextElem.setAttribute("data-type", IIf(strTypeChar = "n" Or strTypeChar = "t" Or strTypeChar = "d", "number", IIf(strTypeChar = "b", "boolean", "text")))
    End Sub

    ''' <summary>
    ''' Inserts an operator into the tree. objToContextElem is ByRef, so when it is moved up or
    ''' down, the caller's insertion element moves too. A smaller level binds more loosely: a looser
    ''' operator climbs above the current group, while a tighter one wraps only the last operand.
    ''' </summary>
    Private Function SolveCxdOperator(ByRef objToContextElem As MSXML2.IXMLDOMElement, ByVal strRcgOperCode As String) As Boolean
        Dim objNewParent As MSXML2.IXMLDOMElement
        Dim objValueElements() As MSXML2.IXMLDOMElement 'a jelenleg vizsgált blokkelemek tömbje
        Dim strAlias As String
        Dim lngAC As Long
        Dim bytMlvOld, bytMlvNew As Short 'ezekben tároljuk az operátorok érvényességi szintjét
        Dim strCxdOper As String

        Dim blnOperationRotateNecessary As Boolean = False
        Dim strOldOper As String

        strCxdOper = ConvRcgToCxdOper(strRcgOperCode)
        ' The first operator in a group is simply stored, and an identical later operator leaves
        ' the group flat, as in a+b+c.
        If objToContextElem.getAttributeNode("operator") Is Nothing Then
            objToContextElem.setAttribute("operator", strCxdOper)
        Else
            strOldOper = Me.GetAttribute(objToContextElem, "operator")
            'Ha ugyanaz a parent operátor, nincs mit tenni
            If strCxdOper <> strOldOper Then
                'A szinteket lekérdezzük és egyeztetjük
                bytMlvOld = GetOperatorLevel(Me.ConvCxdOperToRcg(strOldOper))
                bytMlvNew = GetOperatorLevel(strRcgOperCode)

                ' The children are captured before InsertElm adds the new node, so the new node is
                ' never moved into itself.
                objValueElements = GetElementArray("*", objToContextElem)
                If bytMlvNew < bytMlvOld Then
                    'felfelé lépünk addig, amíg a szülő value operátora magasabb szintű
                    While objToContextElem.baseName = "value" And objToContextElem.getAttributeNode("bracket") Is Nothing And bytMlvNew < GetOperatorLevel(Me.ConvCxdOperToRcg(Me.GetAttribute(objToContextElem, "operator")))
                        objToContextElem = objToContextElem.parentNode
                        strOldOper = Me.GetAttribute(objToContextElem, "operator")
                        blnOperationRotateNecessary = True
                    End While
                    ' The recursion restarts at the ancestor it climbed to. If no climb happened,
                    ' the loop falls through as if the levels were equal.
                    If blnOperationRotateNecessary Then Return SolveCxdOperator(objToContextElem, strRcgOperCode)
                    bytMlvNew = bytMlvOld
                End If
                If bytMlvNew = bytMlvOld Then
                    'Az eredeti ceElem operator elemét módosítjuk
                    objToContextElem.setAttribute("operator", strCxdOper)
                    objNewParent = InsertElm(objToContextElem, "cxd:value")
                    Call SetNoneEmptyAttribute(objNewParent, "data-type", Me.GetAttribute(objToContextElem, "data-type"))
                    Call SetNoneEmptyAttribute(objToContextElem, "data-type", GetCxdOperDataType(strCxdOper))
                    Call SolveCxdAliasAttribute(objNewParent, objToContextElem)
                    objNewParent.setAttribute("operator", strOldOper)

                    For lngAC = 0 To UBound(objValueElements)
                        objValueElements(lngAC) = objNewParent.appendChild(objValueElements(lngAC))
                        ' The moved children lose their alias attributes.
                        If Not objValueElements(lngAC).getAttributeNode("alias") Is Nothing Then objValueElements(lngAC).removeAttribute("alias")
                    Next

                Else
                    ' For a tighter operator, only the last child moves into a new value with the
                    ' new operator, and that value becomes the insertion element. For a+b*c, b is
                    ' moved under "*" and c then joins it.
                    objNewParent = InsertElm(objToContextElem, "cxd:value")
                    objNewParent.setAttribute("operator", strCxdOper)
                    ' The alias of the last operand moves up to the new wrapper.
                    strAlias = Me.GetAttribute(objValueElements(UBound(objValueElements)), "alias")
                    If strAlias <> "" Then
                        objNewParent.setAttribute("alias", strAlias)
                        objValueElements(UBound(objValueElements)).removeAttribute("alias")
                    End If
                    objValueElements(UBound(objValueElements)) = objNewParent.appendChild(objValueElements(UBound(objValueElements)))
                    objToContextElem = objNewParent
                End If
            End If
        End If
        SolveCxdOperator = True
    End Function

    ''' <summary>
    ''' Returns the node that represents the reference. blnOneFnArg is ByRef and is cleared at the
    ''' end, so a single-argument flag affects only one reference.
    ''' </summary>
    Private Function SolveCxdReference(ByRef objContextElem As MSXML2.IXMLDOMElement, ByRef strDocXpath As String, strDTypeChar As String _
                                , ByRef blnOneFnArg As Boolean, blnEmptyComparePart As Boolean) As MSXML2.IXMLDOMElement
        Dim objNewParent, objReturnElm As MSXML2.IXMLDOMElement
        Dim objNewElement As MSXML2.IXMLDOMElement
        Dim blnNewAliasCreated As Boolean
        Dim strRunMethod As String

        objNewParent = InsertElm(objContextElem, "cxd:call-method")
        ' When SolveCxdAliasAttribute reports a newly created alias, the call-method is discarded
        ' and replaced by a plain value carrying that alias and the path as content.
        Call SolveCxdAliasAttribute(objNewParent, objContextElem, blnNewAliasCreated)
        If blnNewAliasCreated Then
            objReturnElm = InsertElm(objContextElem, "cxd:value")
            objReturnElm.setAttribute("alias", Me.GetAttribute(objNewParent, "alias"))
            objReturnElm.setAttribute("content", strDocXpath)
            objContextElem.removeChild(objNewParent)
        Else
            objReturnElm = objNewParent
            Select Case strDTypeChar
                Case "t"
                    ' Time and date references use serial methods unless they are the lone
                    ' argument of a function or are compared with an empty value.
                    strRunMethod = IIf(blnOneFnArg Or blnEmptyComparePart, "getDocValue", "getDocTimeSerial")
                Case "d"
                    strRunMethod = IIf(blnOneFnArg Or blnEmptyComparePart, "getDocValue", "getDocDateSerial")
                Case Else
                    strRunMethod = "getDocValue"
            End Select
            objReturnElm.setAttribute("run", strRunMethod)

            objReturnElm.setAttribute("operator", "object")

            ' The path is passed as the call's argument, as a child value aliased "xpath".
            objNewElement = InsertElm(objReturnElm, "cxd:value")
            objNewElement.setAttribute("alias", "xpath")
            objNewElement.setAttribute("content", strDocXpath)
            objNewElement = Nothing
        End If

        blnOneFnArg = False
        SolveCxdReference = objReturnElm

    End Function

End Class
