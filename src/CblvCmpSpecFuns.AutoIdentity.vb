' Validates a segment's autoidentity attribute and rewrites it in a normalized, composed form, and
' also offers a small digit filter for a head-width attribute. CreateStrAutoidentity parses the
' attribute into named parts through CblvCompositeProperty and splits any pattern into letter runs
' with ParseIdentityPatternString. It then checks each part against the segment's d-type, the
' uuid/pattern exclusions and the elements the parts refer to, fills in defaults, and composes the
' result. Failures are written to the shared mobjError object. Option Compare Text makes the "="
' tests and Select Case string matches below case-insensitive, so "CHAR(40)" and "True" pass the
' same tests as their lower-case forms.
Option Compare Text

Partial Friend Class CblvCmpSpecFuns

#Region "create string autoidentity"
    '   The argument of an autoidentity concerning its acceptable syntaxes are:
    '       non key segment -> d-type = "char(x)"                   (optional)
    '                       -> d-type = "varchar(x)"                (optional)
    '                       -> d-type = "text"                      (optional)
    '   This is syntax: No nexus between this argument and the preceding one  (the function of this nexus is carried out by the column "is-nexus-null")
    '   ---------------
    '       a.(comp) -> uuid-method = [0-4]                        (optional                               (see note 1)
    '                -> start-at = +int                            (optional | prohibited if uuid-method)  (see note 2)
    '                -> step-size = +int                           (optional | prohibited if uuid-method)  (see note 2)
    '
    '           (decl)     condition-ref = string                 (optional)
    '                      condition-value = string
    '                -> pattern = char string                      (optional | not dependant)
    '                -> pattern-id-placement = +int                (optional | requires pattern)
    '                -> pattern-refs = string                      (optional | requires pattern)
    '                -> pattern-nulls = [true|false][,...]         (optional)
    '
    '   NOTES:
    '   -----
    '       It is an error to specify both uuid-method and pattern parts in an single autoidentity
    '       (1) Values 2 and 3 are historical but discarded in favor of 0 and 1
    '       (2) It is an error to specify any of the parts start-at or step-size or condition-value if uuid-method part is set

    Public Function CreateStrAutoidentity(ByRef objSegmentElm As MSXML2.IXMLDOMElement) As String

        ' objCProperty holds the parsed parts; every SetPartValue and RemovePart below edits it,
        ' and ComposeContent at the end serializes whatever it then holds.
        Dim objCProperty As New CblvCompositeProperty
        Dim objElement As MSXML2.IXMLDOMElement
        Dim strTokens(-1) As String
        Dim strId As String
        Dim booHasPattern As Boolean
        Dim booHasUuId As Boolean
        Dim booHasTrue As Boolean
        Dim strError As String = ""
        Dim strKeys() As String
        ' Upper limit on the character length of numeric part values; an 18-digit string always
        ' fits in a 64-bit Long.
        Dim lngMaxLength As Long = 18
        Dim strParts() As String
        Dim intLong As Long
        Dim lngCounter As Long

        CreateStrAutoidentity = ""

        ' The function value doubles as the working copy of the trimmed attribute; a missing or
        ' blank attribute returns "" with no error recorded.
        CreateStrAutoidentity = Trim(RpTransfer.rpU.GetAttribute(objSegmentElm, "autoidentity"))
        If CreateStrAutoidentity = "" Then
            Exit Function
        End If

        'verificar si tengo que parsear el valor de esta propiedad
        If Not objCProperty.ReadContent("autoidentity", CreateStrAutoidentity) Then
            ' A parse failure copies the property's error into mobjError and leaves before any
            ' check; at this point the function value still holds the trimmed attribute.
            mobjError.AdoptContent(objCProperty.RpError)
            Exit Function
        End If

        booHasPattern = objCProperty.ExistPart("pattern")

        If booHasPattern Then

            'en este caso hay que mirar el contenido del patron. Debe constar
            'de una palabra sin espacios
            strTokens = ParseIdentityPatternString(objCProperty.GetPartValue("pattern"))
            ' An empty token array means ParseIdentityPatternString rejected the pattern: it was
            ' blank, over 50 characters, reused a letter, or held a character that is neither a
            ' letter nor a digit.
            If strTokens.Length = 0 Then

                strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 13)
                GoTo HandleErr
            End If


            ' Without pattern-id-placement, the last token must reach 3 characters, the same
            ' minimum that placement later applies to the token it names; for example "AAA00BB"
            ' ends in "BB" and is rejected.
            If Not objCProperty.ExistPart("pattern-id-placement") Then

                If Not strTokens(UBound(strTokens)).Length >= 3 Then

                    strError = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 9)
                    GoTo HandleErr

                End If

            End If


        End If


        booHasUuId = objCProperty.ExistPart("uuid-method")

        If booHasUuId Then

            'es tipo uuid. Comprobaciones:
            If booHasPattern Then

                strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 16)
                GoTo HandleErr

            Else

                ' Only the first four characters are compared, so "char(...)", "varchar(...)"
                ' (seen as "varc") and "text" pass, and anything else is rejected.
                Select Case Left(RpTransfer.rpU.GetAttribute(objSegmentElm, "d-type"), 4)
                    Case "char", "varc", "text"
                Case Else

                    strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 18)
                    GoTo HandleErr
                End Select


                ' This takes the first number inside the parentheses of d-type. For example,
                ' "varchar(40)" gives 40 and "char(36,2)" gives 36. It must be at least 36, the
                ' length of a UUID written as text with hyphens. A text d-type has no length and
                ' is not checked.
                If Left(RpTransfer.rpU.GetAttribute(objSegmentElm, "d-type"), 4) <> "text" AndAlso RpTransfer.rpU.ConvertToLngLng(RpTransfer.rpU.SubstrBefore(RpTransfer.rpU.SubstrBefore(RpTransfer.rpU.SubstrAfter(RpTransfer.rpU.GetAttribute(objSegmentElm, "d-type"), "("), ")") & ",", ",")) < 36 Then
                    strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 18)
                    GoTo HandleErr
                End If
            End If

        Else

            'deben ser nkey

            If Left(RpTransfer.rpU.GetAttribute(objSegmentElm, "d-type"), 4) <> "nkey" Then
                ' Without uuid-method, the segment's d-type must start with "nkey".
                strError = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 5)
                GoTo HandleErr
            End If

        End If

        ' Each entry is "name:value" and the loop dispatches on the name; names not listed here
        ' pass unchecked. booHasPattern and booHasUuId are set before the loop, so the exclusion
        ' checks do not depend on the order of the parts.
        strParts = objCProperty.GetPartList
        For lngCounter = 0 To UBound(strParts, 1)

            Select Case RpTransfer.rpU.SubstrBefore(strParts(lngCounter), ":")
                Case "uuid-method"
                    ' A value longer than 18 characters is rejected before its content is
                    ' examined.
                    If lngMaxLength < Len(Trim(RpTransfer.rpU.SubstrAfter(strParts(lngCounter), ":"))) Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 8)
                        GoTo HandleErr

                    End If

                    Select Case Trim(RpTransfer.rpU.SubstrAfter(strParts(lngCounter), ":"))
                        ' Only 0, 1 and 4 are accepted; any other value, including an empty one,
                        ' leads to error 3,17.
                        Case "0", "1", "4"
                        Case Else
                            'numero no aceptado
                            strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 17)
                            GoTo HandleErr
                    End Select

                Case "start-at"

                    If lngMaxLength < Len(Trim(RpTransfer.rpU.SubstrAfter(strParts(lngCounter), ":"))) Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 8)
                        GoTo HandleErr

                    End If

                    ' uuid-method is already known here, so start-at is refused alongside it
                    ' whichever part comes first.
                    If booHasUuId Then
                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 16)
                        GoTo HandleErr
                    End If

                Case "step-size"

                    If booHasUuId Then
                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 16)
                        GoTo HandleErr
                    End If

                    If lngMaxLength < Len(Trim(RpTransfer.rpU.SubstrAfter(strParts(lngCounter), ":"))) Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 10)
                        GoTo HandleErr

                    End If

                Case "condition-value"

                    ' Single quotes are stripped in place, so a value written as 'abc' is stored
                    ' as abc.
                    objCProperty.SetPartValue("condition-value", Replace(objCProperty.GetPartValue("condition-value"), "'", ""))

                    If Not objCProperty.ExistPart("condition-ref") Then
                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 5)
                        GoTo HandleErr
                    End If

                    If booHasUuId Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 16)
                        GoTo HandleErr

                    End If

                Case "condition-ref"

                    If booHasUuId Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 16)
                        GoTo HandleErr

                    End If

                    ' The reference must begin with "." (relative) or "/" (absolute).
                    strId = RpTransfer.rpU.SubstrAfter(strParts(lngCounter), ":")

                    If Left(strId, 1) <> "." And Left(strId, 1) <> "/" Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 1)
                        GoTo HandleErr

                    End If

                    ' Any error raised while converting the path or selecting the node is
                    ' suppressed; the failing assignment is skipped and objElement keeps its
                    ' previous value.
                    On Error Resume Next

                    objElement = objSegmentElm.selectSingleNode(RpTransfer.rXdU.ConvertReferenceToXDSPath(strId))

                    On Error GoTo 0

                    ' The referenced element must carry xcompleted="true". Otherwise error 1000 is
                    ' recorded directly rather than through HandleErr, so it has no 149 wrapper,
                    ' and the function exits without composing.
                    If RpTransfer.rpU.GetAttribute(objElement, "xcompleted") <> "true" Then

                        With mobjError
                            .ClassName = "CblvCmpSpecFuns"
                            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 2, 1) & strId & RpTransfer.rpLang("CblvCmpSpecFuns", 3, 2, 2)
                            .Number = 1000
                            .ProcedureName = "CreateStrAutoidentity"
                        End With

                        Exit Function

                    End If

                    If objElement.nodeName <> "element" Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 3, 1) & objElement.nodeName & RpTransfer.rpLang("CblvCmpSpecFuns", 3, 3, 2)
                        GoTo HandleErr

                    End If

                    ' A relative reference is replaced by the reference that
                    ' GetSegmentReferenceInDocument builds for the found element; a reference
                    ' starting with "/" is stored as written.
                    If Left(strId, 1) <> "/" Then

                        strId = RpTransfer.rXdU.GetSegmentReferenceInDocument(objElement)
                        objCProperty.SetPartValue("condition-ref", strId)

                    End If
                    'Se obtiene el valor de la condicon condition-value
                    With objCProperty
                        If Not .ExistPart("condition-value") Then

                            strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 5)
                            GoTo HandleErr

                        End If
                        ' condition-value is validated against the d-type of the referenced
                        ' element, not the segment's own d-type.
                        strId = objCProperty.GetPartValue("condition-value")
                        'aqui se hace la comprovacion de la condicion con el tipo de dato.
                        Select Case Left(RpTransfer.rpU.GetAttribute(objElement, "d-type"), 4)
                            ' Date and time element types cannot serve as conditions at all.
                            Case "date", "time", "dttm"

                                strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 6)
                                GoTo HandleErr

                            Case "nkey", "numb", "curr"
                                ' For numeric types, the value must come back unchanged from
                                ' SelectOnlyDigits with these flags.
                                If strId <> RpTransfer.rpU.SelectOnlyDigits(strId, True, True, False) Then
                                    strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 7)
                                    GoTo HandleErr
                                End If

                            Case "bool"
                                ' Booleans are normalized and written back: "1" becomes "true" and
                                ' "0" becomes "false", while "yes" is rejected. Other d-types,
                                ' such as char, accept the value as it is.
                                If strId = "true" Or strId = "1" Then
                                    strId = "true"
                                Else
                                    If strId = "false" Or strId = "0" Then
                                        strId = "false"
                                    Else
                                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 8)
                                        GoTo HandleErr
                                    End If
                                End If
                                .SetPartValue("condition-value", strId)
                        End Select
                    End With

                Case "pattern-id-placement"

                    If Not booHasPattern Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 14)
                        GoTo HandleErr
                    End If

                    ' For example, with tokens AAA, BB and CCC, placement 2 selects "BB", which
                    ' fails the 3-character minimum; placement 4 is out of range and is reported
                    ' as error 3,15 with 3 and 4 in the text.
                    intLong = RpTransfer.rpU.ConvertToLngLng(RpTransfer.rpU.SubstrAfter(strParts(lngCounter), ":"))
                    If Not intLong >= 1 Or intLong > strTokens.Length Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 15, 1) & strTokens.Length & RpTransfer.rpLang("CblvCmpSpecFuns", 3, 15, 2) & intLong
                        GoTo HandleErr

                    End If

                    ' no se alcanzara el minimo
                    If Not strTokens(intLong - 1).Length >= 3 Then
                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 9)
                        GoTo HandleErr

                    End If

                Case "pattern-refs"

                    If Not booHasPattern Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 4)
                        GoTo HandleErr
                    End If

                    strId = ""
                    strKeys = RpTransfer.rpU.SplitVB6(RpTransfer.rpU.SubstrAfter(strParts(lngCounter), ":"), ",")
                    ' There must be exactly one reference fewer than there are tokens; for
                    ' example, three tokens AAA, BB and CCC need two references such as ".a,.b".
                    If UBound(strTokens, 1) <> UBound(strKeys, 1) + 1 Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 7)
                        GoTo HandleErr

                    End If

                    For intLong = 0 To UBound(strKeys, 1)
                        If Trim(strKeys(intLong)) = "" Then

                            strError = RpTransfer.rpLang("CblvCmpSpecFuns", 7, 10, 1) & "pattern-refs" & RpTransfer.rpLang("CblvCmpSpecFuns", 7, 10, 2)
                            GoTo HandleErr

                        End If
                        If Not Left(Trim(strKeys(intLong)), 1) = "." Then

                            strError = RpTransfer.rpLang("CblvCmpSpecFuns", 7, 11, 1) & "pattern-refs" & RpTransfer.rpLang("CblvCmpSpecFuns", 7, 11, 2)
                            GoTo HandleErr

                        End If

                        ' Spaces are removed, so the rebuilt list holds none.
                        strKeys(intLong) = Replace(strKeys(intLong), " ", "")

                        objElement = objSegmentElm.selectSingleNode(RpTransfer.rXdU.ConvertReferenceToXDSPath(strKeys(intLong)))

                        ' Unlike condition-ref, an incomplete element records its reason on the
                        ' segment through SetStopReason and only sets Number 1000 before exiting.
                        If RpTransfer.rpU.GetAttribute(objElement, "xcompleted") <> "true" Then

                            RpTransfer.rXdU.SetStopReason(objSegmentElm, RpTransfer.rpLang("CblvCmpSpecFuns", 7, 12, 1) & strKeys(intLong) & RpTransfer.rpLang("CblvCmpSpecFuns", 7, 12, 2) & "pattern-refs" & RpTransfer.rpLang("CblvCmpSpecFuns", 7, 12, 3))
                            mobjError.Number = 1000
                            Exit Function

                        End If

                        If objElement.nodeName <> "element" Then

                            strError = RpTransfer.rpLang("CblvCmpSpecFuns", 7, 13, 1) & "pattern-refs" & RpTransfer.rpLang("CblvCmpSpecFuns", 7, 13, 2)
                            GoTo HandleErr

                        End If

                        ' The list is rebuilt comma-joined with no trailing comma; for example "
                        ' .a , .b" is stored as ".a,.b".
                        strId = strId & strKeys(intLong) & IIf(intLong < UBound(strKeys, 1), ",", "")

                    Next
                    objCProperty.SetPartValue("pattern-refs", strId)

                Case "pattern-nulls"

                    If Not booHasPattern Then

                        strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 4)
                        GoTo HandleErr
                    End If

                    strId = ""

                    booHasTrue = False
                    ' Lower-casing first lets "TRUE" and "Yes" match below.
                    strKeys = RpTransfer.rpU.SplitVB6(LCase(Trim(RpTransfer.rpU.SubstrAfter(strParts(lngCounter), ":"))), ",")

                    For intLong = 0 To UBound(strKeys, 1)
                        ' A blank entry before the last becomes "false", but a blank last entry is
                        ' kept, so "true," rebuilds as "true,".
                        If Trim(strKeys(intLong)) = "" Then
                            'se substituye por false
                            If intLong < UBound(strKeys, 1) Then strKeys(intLong) = "false"

                        Else
                            Select Case strKeys(intLong)
                                Case "true", "yes"
                                    strKeys(intLong) = "true"
                                    'Testing if has TRUE
                                    booHasTrue = True
                                Case "false", "no"
                                    strKeys(intLong) = "false"
                                Case Else
                                    strError = RpTransfer.rpLang("CblvCmpSpecFuns", 7, 15, 1)
                                    GoTo HandleErr
                            End Select
                        End If
                        strId = strId & strKeys(intLong) & IIf(intLong < UBound(strKeys, 1), ",", "")
                    Next

                    ' The part is stored and then dropped if no entry was true; for example,
                    ' "false,no" removes pattern-nulls entirely.
                    objCProperty.SetPartValue("pattern-nulls", strId)
                    'Only storing if HAS TRUE
                    If Not booHasTrue Then objCProperty.RemovePart("pattern-nulls")

            End Select
        Next

        ' A pattern is useless without pattern-refs, so its absence is checked only after every
        ' part has been processed.
        If booHasPattern Then

            'con patron tiene que haber pattern-refs. De otro modo quedara indefinida la referencia

            If Not objCProperty.ExistPart("pattern-refs") Then

                strError = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 4)
                GoTo HandleErr

            End If

        End If

        ' Counter defaults apply only without uuid-method; for example, "start-at:5" alone gains
        ' step-size 1 and continuous false.
        If Not booHasUuId Then
            'sin uuid: default start-at y step-size
            If Not objCProperty.ExistPart("start-at") Then
                objCProperty.SetPartValue("start-at", "1")
            End If

            If Not objCProperty.ExistPart("step-size") Then
                objCProperty.SetPartValue("step-size", "1")
            End If

            If (Not objCProperty.ExistPart("continuous")) And
               (Not objCProperty.ExistPart("gappy")) Then
                objCProperty.SetPartValue("continuous", "false")
            End If
        End If

        ' Only reached when every check passed; the result carries the normalized values and
        ' defaults written above.
        CreateStrAutoidentity = objCProperty.ComposeContent()

        Exit Function

' Every validation failure ends here with error 149, whose description wraps the specific message
' held in strError, and the function returns "".
HandleErr:

        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 3, 9, 1) & "autoidentity" & RpTransfer.rpLang("CblvCmpSpecFuns", 3, 9, 2) & strError
            .Number = 149
            .ProcedureName = "CreateStrAutoidentity"
        End With
        CreateStrAutoidentity = ""

    End Function


    ''' <summary>
    ''' Splits the pattern into runs of one repeated letter, with digit runs serving as separators
    ''' that are dropped; for example, "AAA00BB" gives AAA and BB. Any rejection returns an empty
    ''' array.
    ''' </summary>
    Private Function ParseIdentityPatternString(strPattern As String) As String()

        Dim strTokens(-1) As String
        Dim strChar As String
        Dim lngLastPos As Long = 0
        Dim lngOuterCounter As Long
        Dim lngInnerCounter As Long

        ' The value is preset to an empty array, so every GoTo Final returns empty.
        ParseIdentityPatternString = strTokens

        strPattern = Trim(strPattern)

        ' Patterns over 50 characters are rejected.
        If strPattern = "" Or strPattern.Length > 50 Then Exit Function

        strChar = strPattern.Substring(0, 1)

        For lngOuterCounter = 0 To strPattern.Length - 1

            ' String.Compare with ignoreCase False is not affected by Option Compare Text, so
            ' "aaAA" forms two separate runs.
            If String.Compare(strPattern.Substring(lngOuterCounter, 1), strChar, False) <> 0 Then

                If RpTransfer.rpU.IsCharacterLetter(strChar) Then

                    ' A letter may head only one run; "AABAA" reuses A and is rejected.
                    For lngInnerCounter = 0 To UBound(strTokens)
                        If String.Compare(strTokens(lngInnerCounter).Substring(0, 1), strChar, False) = 0 Then GoTo Final
                    Next

                    ReDim Preserve strTokens(UBound(strTokens) + 1)

                    strTokens(UBound(strTokens)) = strPattern.Substring(lngLastPos, lngOuterCounter - lngLastPos)
                    strChar = strPattern.Substring(lngOuterCounter, 1)
                    lngLastPos = lngOuterCounter

                Else

                    ' A digit run is not stored; only the start of the next run moves.
                    If RpTransfer.rpU.IsCharANumber(strChar) Then

                        strChar = strPattern.Substring(lngOuterCounter, 1)
                        lngLastPos = lngOuterCounter

                    Else

                        ' Any other character, as in "AA-BB", rejects the whole pattern.
                        GoTo Final

                    End If

                End If

            End If

        Next

        ' The final run is never closed by a character change, so it is handled after the loop;
        ' lngLastPos is always below the length here.
        If lngLastPos < strPattern.Length Then


            If RpTransfer.rpU.IsCharacterLetter(strChar) Then

                For lngInnerCounter = 0 To UBound(strTokens)
                    If String.Compare(strTokens(lngInnerCounter).Substring(0, 1), strChar, False) = 0 Then GoTo Final
                Next

                ReDim Preserve strTokens(UBound(strTokens) + 1)
                strTokens(UBound(strTokens)) = strPattern.Substring(lngLastPos, strPattern.Length - lngLastPos)

            Else

                If Not RpTransfer.rpU.IsCharANumber(strChar) Then GoTo Final

            End If

        End If

        ' Only reached when every run was accepted.
        ParseIdentityPatternString = strTokens

Final:

    End Function
#End Region

    Public Function CreateStrHeadWidthInfl(strSegmentAttribute As String) As String
        ' Returns the attribute passed through SelectOnlyDigits with all three flags False.
        CreateStrHeadWidthInfl = RpTransfer.rpU.SelectOnlyDigits(strSegmentAttribute, False, False, False)
    End Function

End Class
