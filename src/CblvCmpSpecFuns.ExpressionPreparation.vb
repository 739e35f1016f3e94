Option Compare Text
Option Strict Off
Option Explicit On
Imports MSXML2
Partial Friend Class CblvCmpSpecFuns

#Region " Variables "

#End Region ' Variables

#Region " Initialize "

#Region " Check syntax "
#Region " GetCheckXPAth "
    ''' <summary>
    ''' Ověří v daném elementu zadávajícím uzel řetězce jeho atribut, jehož jméno je zadané parametrem.
    ''' Z uzlu se ověří na existenci atributu "join-from". Je-li tak provede kontrolu
    ''' a oprava jeho correktnosti.
    ''' 1) Pokud nemá uzel atribut "join-from", pokud je jeho hodnota prázdná nebo pouze
    '''    z mezer, pak se provádění ukončí a odstraní se případný atribut.
    ''' 2) Jeho hodnota se zkontroluje jako prázdný a nesmí začínat a končit apostrofem
    '''    v případě, že končí apostrofem, pak se ověří, že v jeho vnitřním textu není žádný
    '''    další apostrof. Apostrofovaný text se ponechává beze zminy. U ostatních pak
    '''    se odstraní mezery a jsou-li ve správných mezích, tak se udržuje beze změny.
    '''    Pokud neprojde kontrola, pak vrací funkce chybu.
    ''' 3) Atribut "join-from" v Replic-XML může mít jen jednu hodnotu, takže se na něj
    '''    vztahuje stejná kontrola jako na zdroj v uváděcím řádku.
    '''    
    ''' Předpoklady:
    ''' Ve správném implementačním případě lze volat tuto metodu (a i ostatní tímto způsobem)
    ''' jen pro segment typu "join-from".
    ''' </summary>
    ''' <param name="objSegmentElm"> Segment s daným atributem provádějící a vracející
    '''                              veškeré úpravy v tomto std parametru. </param>
    ''' <remarks> Metoda původní pojmenování CheckXPath CChecksum.doc 05.12.2008 </remarks>
    ''' 
    Private Function CheckJoinFrom(ByRef objSegmentElm As IXMLDOMElement) As Boolean

        ' When the attribute is not present, there's no need for the rest of the function
        Dim blnIsDBNull As Boolean = IsDBNull(objSegmentElm.getAttribute("join-from"))

        ' An element that already carries xjoin-from-way has been normalized by an earlier call,
        ' so it is returned unchanged. This makes a second call on the same segment a no-op.
        If blnIsDBNull = True Or rpU.GetAttribute(objSegmentElm, "xjoin-from-way") <> "" Then 'Simply nothing needs to be checked
            Return True
        End If

        ' Declarations
        Dim strJoinFrom As String
        '... Prepare local processing variables for a modification
        Dim astrSources() As String
        Dim astrSrcWays() As String
        Dim iPos As Short
        Dim strCheckValue As String             ' First character of a check substring

        ' This stays empty unless the segment's parent is an "area" element.
        Dim strListParentSourceWay As String

        Dim strReplicFncError As String         ' A error details of a tested source of modification

        strJoinFrom = objSegmentElm.getAttribute("join-from")

        ' If the jion-from attribute is empty, then the checking procedure must be exited
        If Trim(strJoinFrom) = "" Then
            ' Remove the empty value attribute from the element
            objSegmentElm.removeAttribute("join-from")
            ' A join-from that is empty or only spaces is removed from the element, and this
            ' counts as success.
            Return True
        Else
            '... Replace the soft hyphens by dashes, then the non-apostrophed commas by the delimiter
            strJoinFrom = Replace(strJoinFrom, ChrW(&HAD), "-")
            ' Soft hyphens in the input are first turned into dashes, so that the only ChrW(&HAD)
            ' left is the delimiter. Commas inside apostrophed words stay intact, e.g. "'a,b', 5"
            ' splits into "'a,b'" and " 5".
            strJoinFrom = rpU.TranslateNonAposDelimter(strJoinFrom, ",", ChrW(&HAD))
            '... Separate prepared string into array
            astrSources = Split(strJoinFrom, ChrW(&HAD), , CompareMethod.Text)
            ' This is a second, separate split of the same string, so astrSrcWays has one entry
            ' per source. Ways are rewritten per item while astrSources keeps the normalized
            ' source text.
            astrSrcWays = Split(strJoinFrom, ChrW(&HAD), , CompareMethod.Text)
            strJoinFrom = ""
        End If

        ' Dashes in path items are resolved against the parent's xtake-from-way only when the
        ' parent is an "area" element. Otherwise an empty way is passed.
        If objSegmentElm.parentNode.nodeName = "area" Then
            strListParentSourceWay = rpU.GetAttribute(objSegmentElm.parentNode, "xtake-from-way")
        Else
            strListParentSourceWay = ""
        End If
        '... Loop over the atributte "join-from" values
        For iPos = 0 To UBound(astrSources)

            '... Test the atributte "join-from" values
            astrSources(iPos) = Trim(astrSources(iPos))
            ' The first character decides the kind of item: apostrophe means a word, a dash or
            ' digit a number, a slash a path, t or f a boolean. An empty item, e.g. from "a,,b",
            ' has no first character and ends in the unknown-value error.
            strCheckValue = Left(astrSources(iPos), 1)

            '...... Is the string a word
            If strCheckValue = "'" Then
                '   This is a word
                '   Does it end with the apostrof
                If Len(astrSources(iPos)) < 2 OrElse Right(astrSources(iPos), 1) <> "'" Then
                    ' A word that opens with an apostrophe must also close with one.
                    strReplicFncError = rpLang("CblvCmpSpecFuns", 30, 3, 1, False, "", False) & astrSources(iPos) _
                                        & rpLang("CblvCmpSpecFuns", 30, 3, 2, False, "", False)
                    GoTo GoToError
                End If
                ' If the internal string contain an apostrof err
                If InStr(1, Mid(astrSources(iPos), 2, Len(astrSources(iPos)) - 2), "'", CompareMethod.Text) > 0 Then
                    strReplicFncError = rpLang("CblvCmpSpecFuns", 30, 4, 1, False, "", False) & astrSources(iPos) _
                                        & rpLang("CblvCmpSpecFuns", 30, 4, 2, False, "", False)
                    GoTo GoToError
                End If
                astrSrcWays(iPos) = Trim(astrSrcWays(iPos))
                GoTo ValidationFinished 'This is a word and passes the verification
            End If

            '...... If attribute value is a number
            If _
                strCheckValue = "-" OrElse _
                strCheckValue = "0" OrElse _
                strCheckValue = "1" OrElse _
                strCheckValue = "2" OrElse _
                strCheckValue = "3" OrElse _
                strCheckValue = "4" OrElse _
                strCheckValue = "5" OrElse _
                strCheckValue = "6" OrElse _
                strCheckValue = "7" OrElse _
                strCheckValue = "8" OrElse _
                strCheckValue = "9" Then
                '
                ' This is math value check
                astrSources(iPos) = Replace(astrSources(iPos), " ", "")

                '======> Is the value menerical means convertable to a number
                If astrSources(iPos) <> CStr(rpU.ConvertToDouble(astrSources(iPos))) Then
                    strReplicFncError = rpLang("CblvCmpSpecFuns", 30, 5, 1, False, "", False) & astrSources(iPos) & ". "
                    GoTo GoToError
                End If

                astrSrcWays(iPos) = Trim(astrSrcWays(iPos))
                GoTo ValidationFinished 'This is a numerical value and passes the check
            End If

            '...... If a value is a Xpath expression, convert its way
            If strCheckValue = "/" Then
                astrSrcWays(iPos) = Trim(ReplaceDashesByNamesFromParentSourceWay(astrSources(iPos), strListParentSourceWay, "join-from"))
                astrSrcWays(iPos) = rXdU.ConvertReferenceToXDSPath(astrSrcWays(iPos), True, False)
                ' Only the first path item sets take-from, and only when that attribute is missing
                ' or empty.
                If rpU.GetAttribute(objSegmentElm, "take-from") = "" Then
                    objSegmentElm.setAttribute("take-from", astrSources(iPos))
                End If
                GoTo ValidationFinished 'This is a Xpath expression and passes the check
            End If


            '...... It this is a boolean expression it must have have a proper value
            If strCheckValue = "t" OrElse strCheckValue = "f" Then
                astrSources(iPos) = LCase(astrSources(iPos))
                If astrSources(iPos) <> "true" And astrSources(iPos) <> "false" Then
                    ' Conversion to boolean has detected an error
                    strReplicFncError = rpLang("CblvCmpSpecFuns", 30, 6, 1, False, "", False) & astrSources(iPos) _
                                        & "'. "
                    GoTo GoToError
                Else
                    astrSrcWays(iPos) = astrSources(iPos)
                    GoTo ValidationFinished 'This is a boolean expression and passes the verification
                End If

            Else
                ' A unknown value is the reason for an error
                strReplicFncError = rpLang("CblvCmpSpecFuns", 30, 7, 1, False, "", False) & _
                                        astrSources(iPos) & "'. "
                GoTo GoToError
            End If

' Every branch that accepts an item jumps here, so this label works as the continue of the loop.
ValidationFinished:
        Next

        ' Both attributes are written only when every item passed. They are joined with ","
        ' without spaces, because each item was trimmed. The two lists keep the same item order.
        objSegmentElm.setAttribute("join-from", Join(astrSources, ","))
        objSegmentElm.setAttribute("xjoin-from-way", Join(astrSrcWays, ","))
        Return True
' The error path falls through to End Function without a Return, so the function returns False.
' The caller must read mobjError for the details.
GoToError:
        With mobjError
            .ClassName = "CblnCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 30, 8, 1, False, "", False) & strReplicFncError
            .Number = 110
            .ProcedureName = "CheckJoinFrom"
        End With
    End Function ' CheckJoinFrom
#End Region ' GetCheckXPAth


#End Region ' Check syntax

#Region " GetCmNsuf "
    ''' <summary>
    ''' Najde a vrátí název datového prvku vnořeného v prvku "mapp-to-app", v kterém je
    ''' v atributu "purpose" uložena hodnota "true" nebo "yes" v atributu s názvem
    ''' "custom-x-common", a v atributu s názvem "purpose" pak vrací hodnotu názvu
    ''' transferovaného dokumentu, na který provádění dokončíme. 
    ''' </summary>
    ''' <param name="objDocDefElm"> Vstupní prvek má odpovídat adresovatelnému prvku,
    '''                             který je nositelem názvu dokumentu dle prvku
    '''                             "doc-def". </param>
    ''' <remarks> Metoda původní pojmenování GetCmNsuf (CComSpTa.doc 01.07.2009) </remarks>
    ''' 
    Public Function GetXCmmonnSuffix(ByRef objDocDefElm As MSXML2.IXMLDOMElement) As String

        ' XPath string comparison is case-sensitive, so only the exact values "true" and "yes" in
        ' custom-x-common select a mapp-to-app child.
        GetXCmmonnSuffix = rpU.GetChildNdAttr(objDocDefElm _
                                            , "mapp-to-app[@custom-x-common[.='true' or .='yes']]" _
                                            , "purpose")

    End Function
#End Region ' GetCmNsuf
#End Region ' Initialize

#Region " Unclassfied yet "

#Region " Validate expression "
#Region " PreEx///////////////////////////////////////////////////////////////// "
    ''' <summary>
    ''' Provádí kontrolu řetězce expression predstvovaného parametrem podle předpisu
    ''' XPath. Prepracovano (volana funkce RecognizeExpression) tak, ze vola funkce
    ''' CheckExpressSyntax a CheckXPathInFnArguments. Pokud je v poradku, tak daky vrati,
    ''' jinak vraci vysledek funkce RecognizeExpression. (Provadi take korekce, jako
    ''' CheckJoinFrom. Predtim se jmenovala CheckExpSs (CCheckSS.cls)). 
    ''' </summary>
    ''' <param name="strExpression"> Řetězec obsahující validovaný výraz jako samotný
    '''                              jeho prostý text nebo funkci a jím předávaný argument
    '''                              spolu se zavorkami textu nebo funkce po etapě RegCheck
    '''                              tak obsahující sledované cesty již v XSDPath. </param>
    ''' <param name="blnSourceWordValid"> Nastavovaný příznak pro řízení detekce chybějící
    '''                                   správné cesty pro zdroj v situaci, kdy jde o slovo
    '''                                   pro "take-from" atribut, a obsahuje tak apostrof,
    '''                                   ale syntaxe se bude testovat apostrofN, ktéréžto
    '''                                   slovO SYNTAXI NEMÁ, ALE NEMĚLO BY BÝT
    '''                                   OZNAČOVÁNO JAKO DEFEKTNÍ. </param>
    ''' <param name="blnInsertBrackets"> Pokud je true, proběhne preprocess s doplněním závorek. </param>
    ''' <param name="objMatchSegm"> Ukazatel na prohledávaný segment provádění. </param>
    ''' <param name="strAttribName"> Název atributu segmentu provádění, jehož strExpression
    '''                              je obsahem. </param>
    ''' <param name="strSourceDocName"> Nepovinný parametr, který se používá při kontrole
    '''                                 segmentu se source-filter a má obsahovat typ
    '''                                 (stară nebo nová gramatika) cěílového dokumentu
    '''                                 pro provádění v XJOIN transformaci, ktérý předáváme
    '''                                 funkcí CheckLocalNPreparePath a znázorňuje, zda
    '''                                 se má ověřit nová gramatika cesty prostřednictvím
    '''                                 ManagerDataSource nebo stará gramatika s využitím
    '''                                 DataManager. </param>
    ''' <param name="strInterfaceName"> Parametr s již guaranted unikátním názvem danácí
    '''                                 po xjoinu z particial interface documentName, ale
    '''                                 pro kompletaci cesty zdroje potřeba. </param>
    ''' <param name="strOwnerDocName"> Plný název dokumentu, kterého patří atribut
    '''                                provádění prospected </param>
    ''' <param name="strContext"> Prostředky pro zjištění, zda je cesta "take-from"
    '''                           atributu v Root it jiného dokumentu, atd.
    '''                           Pokud je tohoto typu musí musí být situována
    '''                           do kořenového elementu. Spadají do tryp context je
    '''                           pokud je height vyšší než 1. Another pripad naopak
    '''                           nastane pokud je height blnIsAreaCorect 2. </param>
    ''' <returns> Funkce vrací: Error....= Initial
    '''                         Return....= Vstupní strExpression korigován a doplněn
    '''                                     o definici modu adresace dat uvnitř závorek
    ''' <remarks> Metoda původní pojmenování PreEx (CCheckSS.cls 05.12.2008) </remarks>
    ''' 
    Public Function PrepareExpression( _
          ByVal strExpression As String _
        , ByRef blnSourceWordValid As Boolean _
        , ByRef blnInsertBrackets As Boolean _
        , ByRef objMatchSegm As MSXML2.IXMLDOMElement _
        , ByVal strAttribName As String _
        , Optional ByVal strSourceDocName As String = "" _
        , Optional ByVal strInterfaceName As String = "" _
        , Optional ByVal strOwnerDocName As String = "" _
        , Optional ByVal strContext As String = "" _
        , Optional ByRef blnIsAreaCorect As Boolean = False _
        , Optional ByVal strInfluenceAttrNm As String = "" _
        , Optional ByRef blnOneEqualAssignPossible As Boolean = False _
        , Optional ByVal strWantedType As String = "" _
        , Optional ByRef blnDTypeWOnResBeg As Boolean = False _
        , Optional ByRef blnAllCompl As Boolean = False _
        , Optional ByRef blnIntf As Boolean = False _
        , Optional ByRef blnMakeLblList As Boolean = False _
        , Optional ByRef blnSolitairsOnly As Boolean = False _
        , Optional ByRef blnLocalDenied As Boolean = False _
        , Optional ByRef strValidParams As String = "" _
        , Optional blnSkipDateTimeConv As Boolean = False) As String

        ' The return value
        PrepareExpression = ""
        Dim strDataType As String

        If IsNothing(blnOneEqualAssignPossible) Then blnOneEqualAssignPossible = False
        If IsNothing(strWantedType) Then strWantedType = ""
        If IsNothing(strSourceDocName) Then strSourceDocName = ""
        If IsNothing(strInterfaceName) Then strInterfaceName = ""
        If IsNothing(strOwnerDocName) Then strOwnerDocName = ""
        If IsNothing(strContext) Then strContext = ""
        If IsNothing(blnIsAreaCorect) Then blnIsAreaCorect = False
        If IsNothing(strInfluenceAttrNm) Then strInfluenceAttrNm = ""
        If IsNothing(blnIntf) Then blnIntf = False


        If strExpression = "" Then
            Exit Function
        End If


        Dim strCheckedExpression As String

        ' A length suffix is cut off before the type is mapped, e.g. "varc(20)" becomes "varc" and
        ' "numb(10,2)" becomes "numb".
        If InStr(1, strWantedType, "(") > 0 Then
            strWantedType = rpU.SubstrBefore(strWantedType, "(")
        End If

        Dim blnIsTime As Boolean
        Dim blnIsDate As Boolean
        Dim blnIsDateOrTime As Boolean

        If blnSkipDateTimeConv Then
            blnIsTime = False
            blnIsDate = False
            blnIsDateOrTime = False
        ElseIf strWantedType = "c" Or strWantedType = "dttm" Then
            blnIsDateOrTime = True
        ElseIf strWantedType = "t" Or strWantedType = "time" Then
            blnIsTime = True
        ElseIf strWantedType = "d" Or strWantedType = "date" Then
            blnIsDate = True
        End If

        ' Four-letter and one-letter codes are folded into the three result types; date, time and
        ' dttm count as number. A wanted type of any other length, e.g. "string" or "", passes
        ' unchanged. With Option Compare Text the Select Case matching is case-insensitive.
        If Len(strWantedType) = 4 Then
            Select Case strWantedType
                Case "numb", "nkey", "curr", "date", "time", "dttm"
                    strWantedType = "number"

                Case "char", "varc", "text", "imag", "file", "vide"
                    strWantedType = "string"

                Case "bool"
                    strWantedType = "boolean"

                Case Else
                    strDataType = rpLang("CblvCmpSpecFuns", 30, 9, 1, False, "", False)
                    GoTo GoToError
            End Select

        ElseIf Len(strWantedType) = 1 Then
            Select Case strWantedType
                Case "n", "d", "t", "c"
                    strWantedType = "number"

                Case "s"
                    strWantedType = "string"

                Case "b"
                    strWantedType = "boolean"

                Case Else
                    strDataType = rpLang("CblvCmpSpecFuns", 30, 10, 1, False, "", False)   'Not correct datatype
                    GoTo GoToError
            End Select

            'The else part is the result selection process without definition of required result
        End If

        Dim blnAdmissibleSingleExpression As Boolean
        Dim strSpace As String = ""

        ' Only these filter and select attributes accept a single expression.
        Select Case strAttribName
            Case "source-filter", "admin-filter", "db-select", "pseudo-select"
                blnAdmissibleSingleExpression = True
        End Select

        If blnMakeLblList Then
            rpU.AddStringToArray(mstrSrcLblList, strSpace, False, False, True)
            rpU.AddStringToArray(mstrLblList, strSpace, False, False, True)
        End If

        ' The error number is cleared here, and each later step is judged by whether it set a
        ' non-zero number. An empty expression returns "" before this point, leaving mobjError as
        ' it was.
        mobjError.Number = 0

        strCheckedExpression = RecognizeExpression( _
                                  strExpression _
                                , strAttribName _
                                , blnOneEqualAssignPossible _
                                , False _
                                , CBool(InStr(1, strSourceDocName, ":")) _
                                )
        If mobjError.Number <> 0 Then Exit Function

        '... Replace relative path representation by the absolute path representation

        '... Complet ckecked expression only if there was no errors at the check
        '    procedure CheckExpressSyntax
        '   -----
        ' The operation root, value of an attribute take-from-source etc. is needed
        ' at the checking process. And can be done only before
        '   -----
        strCheckedExpression = CompleteXPathInExpression _
                                  (strCheckedExpression _
                                 , objMatchSegm _
                                 , strAttribName _
                                 , strSourceDocName _
                                 , strInterfaceName _
                                 , strOwnerDocName _
                                 , strContext _
                                 , blnIsAreaCorect _
                                 , strInfluenceAttrNm _
                                 , blnAllCompl _
                                 , blnIntf _
                                 , blnMakeLblList _
                                 , False _
                                 , strValidParams _
                                 , Nothing _
                                  )

        ' "Source Not Completed" is 20 characters long, so Mid(..., 21) takes the detail text that
        ' follows it. Error number 1000 marks this case, and the stop reason is recorded on the
        ' segment itself.
        If Left(strCheckedExpression, 20) = "Source Not Completed" Then
            mobjError.Number = 1000
            rXdU.SetStopReason( _
               objMatchSegm _
               , rpLang("CblvCmpSpecFuns", 30, 11, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 30, 11, 2, False, "", False) & Mid(strCheckedExpression, 21) _
               , True, False, False)
            Exit Function
        ElseIf mobjError.Number <> 0 Then
            Exit Function
        End If

        Dim astrResultValues() As String
        ' In the solitairs mode the result type is always "boolean". Element 1 holds the checked
        ' expression, matching the layout CheckExpressSyntax returns.
        If blnSolitairsOnly Then
            ReDim astrResultValues(1)
            astrResultValues(0) = "boolean"
            astrResultValues(1) = CheckSolitairsSyntax(strCheckedExpression, strAttribName)
        Else
            astrResultValues = CheckExpressSyntax( _
                                        strCheckedExpression _
                                      , blnInsertBrackets _
                                      , strAttribName _
                                      , False _
                                      , Not blnSourceWordValid _
                                      , blnAdmissibleSingleExpression _
                                      , False _
                                      , blnOneEqualAssignPossible _
                                      , blnLocalDenied)
        End If

        '
        If mobjError.Number <> 0 Then
            Exit Function
        End If

        strCheckedExpression = CheckXPathInFnArguments(strCheckedExpression _
                                        , objMatchSegm, strAttribName, strOwnerDocName _
                                        , strContext, blnIsAreaCorect _
                                        , strInfluenceAttrNm, blnAllCompl)


        ' Check the context of place in a Replic_XML
        If Left(strCheckedExpression, 20) = "Source Not Completed" Then
            mobjError.Number = 1000
            rXdU.SetStopReason(objMatchSegm _
                               , rpLang("CblvCmpSpecFuns", 30, 11, 1, False, "", False) & strAttribName & rpLang("CblvCmpSpecFuns", 30, 11, 2, False, "", False) & Mid(strCheckedExpression, 21) _
                               , True, False, False)
            Exit Function
        ElseIf mobjError.Number <> 0 Then
            Exit Function
        End If

        ' Check the required and returned type

        If strWantedType <> astrResultValues(0) And strWantedType <> "" Then
            strDataType = rpLang("CblvCmpSpecFuns", 31, 1, 1, False, "", False) & strExpression _
                        & rpLang("CblvCmpSpecFuns", 31, 1, 2, False, "", False) & strWantedType _
                        & rpLang("CblvCmpSpecFuns", 31, 1, 3, False, "", False)
            GoTo GoToError

        ElseIf blnDTypeWOnResBeg Then
            Select Case astrResultValues(0)
                Case "string"
                    astrResultValues(1) = "varc" & astrResultValues(1)
                Case "number"
                    astrResultValues(1) = "numb" & astrResultValues(1)
                Case "boolean"
                    astrResultValues(1) = "bool" & astrResultValues(1)
                Case "date", "time", "dttm"
                Case Else
                    astrResultValues(1) = "    " & astrResultValues(1)
            End Select
        End If


        If blnMakeLblList Then
            ' Mid(..., 2) drops the first character of each joined list. For example, a list
            ' joined as "; a; b" is written as " a; b". Labels come before the "|" and source
            ' labels after it.
            objMatchSegm.setAttribute("expr-lbl-list", Mid(Join(mstrLblList, "; "), 2) & "|" & Mid(Join(mstrSrcLblList, "; "), 2))
        End If

        ' string attribute element value return or EXP! result value
        PrepareExpression = astrResultValues(1)
        Exit Function


' The return value is still "" here, so a failed check returns an empty string with error number
' 129.
GoToError:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 31, 2, 1, False, "", False) & strAttribName & "'). " _
                         & strDataType
            .Number = 129
            .ProcedureName = "PrepareExpression"
        End With

    End Function ' Predtim PreEx (CCheckss.doc)
#End Region ' PreEx
#End Region ' Validate expression

#End Region ' Unclassfied yet

#Region " Public properties "

#End Region ' Public properties

#Region " Private methods "

#End Region ' Private methods

End Class
