' Validates a data-type expression for an XML element, normalizes it and derives a compact type
' descriptor, which it writes into the element's d-type attribute. The expression comes from the
' segment attribute, the element's xcnt-d-type attribute or the import source attribute, in that
' order. It is parsed into a CblvCompositeProperty, checked part by part for its type, and
' recomposed as the return value. The element's select/option values are then checked against the
' resulting type and rewritten in normalized form. Option Compare Text makes every string
' comparison here, including the Select Case labels, case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvCmpSpecFuns

	''' <summary>
	''' Returns the recomposed expression on success. On any failure it returns strSegmentAttribute
	''' unchanged and reports the failure only through mobjError, with number 88 and a localized
	''' description. strSourceAttribute is ByRef and is reset to an empty string when it is Nothing.
	''' </summary>
	Public Function CreateStrDataToDType(ByRef strSegmentAttribute As String, _
																 Optional ByRef strSourceAttribute As String = "", _
																 Optional ByRef objElmElm As MSXML2.IXMLDOMElement = Nothing) As String
		Const cnstFctName As String = "CreateStrDataToDType"

		Dim strCntExprTyp As String
		Dim strCntPtExpr As String
		Dim strCntDtw As String
		Dim objStdCntPt As New CblvCompositeProperty
		Dim objExtCntPt As New CblvCompositeProperty
        Dim strExclGrammar As String
		Dim objNodLstOptions As IXMLDOMNodeList
		Dim objElmOption As IXMLDOMElement
        Dim strOptValue As String

		Dim strCntType As String
		Dim intDigit As Short
        Dim intTotDigit As Short
        Dim intDecDigit As Short
		Dim lngMinLng As Long
		Dim lngMaxLng As Long
		Dim intMinOperator As Short
        Dim intMaxOperator As Short

        Dim strExceptTypeValue As String
        Dim strCntDataType As String

        Dim strDatSrceValue As String
		' The element's xorig-data attribute is parsed later only as a second expression. A parse
		' failure there aborts the call in the same way as a bad main expression.
		strDatSrceValue = RpTransfer.rpU.GetAttribute(objElmElm, "xorig-data") 'STRINGA FORMULA O COSTANTE

		strCntExprTyp = strSegmentAttribute

		If IsNothing(strSourceAttribute) Then strSourceAttribute = ""

		strCntDataType = RpTransfer.rpU.GetAttribute(objElmElm, "xcnt-d-type")

		' Picks the expression in a fixed order: the converted xcnt-d-type, then the source
		' attribute. If neither exists, an error is recorded but execution continues with an empty
		' expression, which then goes to ReadContent.
		If strCntExprTyp = "" Then
			If strCntDataType <> "" Then
				strCntExprTyp = "type:" & ConvertDtwToDataType(strCntDataType)
			ElseIf strSourceAttribute <> "" Then
				'l'espressione presa dal tracciato di import
				strCntExprTyp = strSourceAttribute
			Else
				With mobjError
					.ClassName = "CblvCmpSpecFuns"
					.Description = RpTransfer.rpLang("CblvCmpSpecFuns", 27, 10, 1)
					.Number = 88
					.ProcedureName = cnstFctName
				End With
			End If
        End If


        ' A parse failure adopts the parser's error and returns the original segment attribute, so
        ' the element's d-type is left untouched.
        If Not objStdCntPt.ReadContent("data", strCntExprTyp, False) Then
			mobjError.AdoptContent(objStdCntPt.RpError)
			strCntExprTyp = strSegmentAttribute
			Return strCntExprTyp
        End If

        ' A type part is mandatory, because every later branch is chosen by it.
        If Not objStdCntPt.ExistPart("type") Then
            strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 27, 10, 1)
            GoTo ErrorExit
        Else
            '*** controllo se la variabile è abilitata ai valori a NULL (true/false/yes/no)
            If objStdCntPt.ExistPart("nullable") Then
                ' Normalizes the nullable part to exactly true or false, accepting yes and no as
                ' synonyms. Any other value, including an empty one, is rejected.
                strExclGrammar = LCase(Trim(objStdCntPt.GetPartValue("nullable")))
                If strExclGrammar = "true" Or strExclGrammar = "yes" Then
                    objStdCntPt.SetPartValue("nullable", "true", False)
                ElseIf strExclGrammar = "false" Or strExclGrammar = "no" Then
                    objStdCntPt.SetPartValue("nullable", "false", False)
                Else
                    strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 27, 15, 1)
                    GoTo ErrorExit
                End If
            ElseIf RpTransfer.rpSettings.AppSettings.InitElemDatNullable Then
                objStdCntPt.SetPartValue("nullable", "true", False)
            End If
        End If

        strCntType = objStdCntPt.GetPartValue("type")

        ' The descriptor starts as the converted type name. The branches below may append a size
        ' suffix before it is written to d-type.
        strCntDtw = ConvertDataTypeToDtw(strCntType)

        '*** assegno la stringa al formato di import utente su oggetto di costanti esterne
        If strDatSrceValue <> "" Then
            If Not objExtCntPt.ReadContent("data", strDatSrceValue, False) Then
                mobjError.AdoptContent(objExtCntPt.RpError)
                strCntExprTyp = strSegmentAttribute
                Return strCntExprTyp
            End If
        End If

        ' Runs only when the element already declares an xcnt-d-type that differs from the
        ' computed descriptor. Its first four characters choose the rule. Numeric kinds record a
        ' stop reason on the element and pass only if the declared type is numb. Date and time
        ' kinds also pass only for numb. Bool always fails. Anything else clears the message and
        ' continues.
        If strCntDataType <> "" And strCntDataType <> strCntDtw Then
            strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 6, 6, 1)

            Select Case Left(strCntDtw, 4)
                Case "numb", "curr", "nkey"
                    RpTransfer.rXdU.SetStopReason(objElmElm, RpTransfer.rpLang("CblvCmpSpecFuns", 6, 7, 1), True, False, False)
                    If strCntDataType <> "numb" Then
                        strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 6, 8, 1)
                        GoTo ErrorExit
                    End If
                Case "date", "time"
                    If strCntDataType <> "numb" Then
                        strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 6, 9, 1) & strCntType & RpTransfer.rpLang("CblvCmpSpecFuns", 6, 9, 2) & strCntDataType
                        GoTo ErrorExit
                    End If
                Case "bool"
                    strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 6, 9, 1) & strCntType & RpTransfer.rpLang("CblvCmpSpecFuns", 6, 9, 2) & strCntDataType
                    GoTo ErrorExit
                Case Else
                    strExceptTypeValue = ""
            End Select

        End If

        ' Each supported type allows only a listed set of parts. Any unlisted part fails the call
        ' with a message naming the type.
        Select Case strCntType

            Case "char"
                ' Char must carry a length part, and only type, length, pattern and nullable are
                ' allowed.
                If Not objStdCntPt.ExistOnlyPartsIn("type,length,pattern,nullable") _
                                Or Not objStdCntPt.ExistPart("length") Then
                    strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 12, 1)
                    GoTo ErrorExit
                Else
                    objStdCntPt.SetPartValue("length", CStr(RpTransfer.rpSettings.AppSettings.InitElemStdCharLen), True)
                    ' A length that converts to zero or less is rejected. Otherwise the descriptor
                    ' becomes, for example, char(10) for a length of 10.
                    If RpTransfer.rpU.ConvStrToLng(objStdCntPt.GetPartValue("length")) <= 0 Then
                        strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 12, 2)
                        GoTo ErrorExit
                    Else
                        strCntDtw = "char(" & objStdCntPt.GetPartValue("length") & ")"
                    End If
                End If

            Case "varchar", "text"
                If Not objStdCntPt.ExistOnlyPartsIn("type,max-length,min-length,pattern,nullable") Then
                    strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 13, 1)
                    GoTo ErrorExit
                Else
                    ' The configured default depends on the type: text uses the text default
                    ' length and varchar uses the varchar default.
                    objStdCntPt.SetPartValue("max-length", CStr(IIf(strCntType = "text", RpTransfer.rpSettings.AppSettings.InitElemStdTextLen, RpTransfer.rpSettings.AppSettings.InitElemStdVarcLen)), True)
                    If RpTransfer.rpU.ConvStrToLng(objStdCntPt.GetPartValue("max-length")) <= 0 Then
                        strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 12, 2)
                        GoTo ErrorExit
                    Else
                        strCntDtw = strCntDtw & "(" & objStdCntPt.GetPartValue("max-length") & ")"
                    End If
                End If

            Case "date", "time", "date-time"
                If Not objStdCntPt.ExistOnlyPartsIn("type,nullable") Then
                    strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 13, 2)
                    GoTo ErrorExit
                Else
                    ' Applies only to elements that are not required and whose source does not
                    ' start with foreign. For those, nullable=false is allowed only when the
                    ' initial attribute is system, and an empty nullable becomes true.
                    If LCase(Trim(RpTransfer.rpU.GetAttribute(objElmElm, "required"))) <> "true" _
                                     And Not RpTransfer.rpU.StartsWith(RpTransfer.rpU.GetAttribute(objElmElm, "source"), "foreign") Then
                        strExclGrammar = objStdCntPt.GetPartValue("nullable")
                        If strExclGrammar = "false" Then
                            If RpTransfer.rpU.GetAttribute(objElmElm, "initial") <> "system" Then
                                strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 27, 15, 2)
                                GoTo ErrorExit
                            End If
                        ElseIf strExclGrammar = "" Then
                            objStdCntPt.SetPartValue("nullable", "true", False)
                        End If
                    End If
                End If

            Case "number", "currency", "key"

                ' Sets the allowed parts and default digit counts per numeric type. Number
                ' defaults to PagesNumberLength digits with 0 decimals. Currency adds the standard
                ' currency decimals to the total, so a length of 10 with 2 decimals gives 12 total
                ' and 2 fraction digits. Key takes no digit parts.
                Select Case strCntType
                    Case "key"
                        strCntPtExpr = "type,max-inclusive,max-exclusive,min-inclusive,min-exclusive,nullable"

                    Case "number"
                        intDecDigit = 0
                        intTotDigit = RpTransfer.rpSettings.AppSettings.PagesNumberLength
                        strCntPtExpr = "type,max-inclusive,max-exclusive,min-inclusive,min-exclusive,fraction-digits,total-digits,nullable"

                    Case "currency"

                        intDecDigit = RpTransfer.rpSettings.AppSettings.PagesStandCurrDecimLen
                        intTotDigit = RpTransfer.rpSettings.AppSettings.PagesNumberLength + intDecDigit
                        strCntPtExpr = "type,max-inclusive,max-exclusive,min-inclusive,min-exclusive,fraction-digits,total-digits,currency,nullable"

                End Select

                If Not objStdCntPt.ExistOnlyPartsIn(strCntPtExpr) Then
                    strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 26, 14, 1) & strCntType & RpTransfer.rpLang("CblvCmpSpecFuns", 26, 14, 2) & strCntPtExpr
                    GoTo ErrorExit
                Else

                    'se non è definita la lunghezza totale ma esistono i parametri di dimensione lo imposto a INIT
                    If Not objStdCntPt.ExistOneOfParts("total-digits,max-inclusive,max-exclusive") And strCntType <> "key" Then
                        objStdCntPt.SetPartValue("total-digits", CStr(intTotDigit), False)
                    End If
                    If strCntType <> "key" Then objStdCntPt.SetPartValue("fraction-digits", CStr(intDecDigit), True)

                    ' From here on, the digit counts come only from the parts, so the defaults
                    ' above no longer leak in.
                    intDecDigit = 0 : intTotDigit = 0

                    If objStdCntPt.ExistPart("total-digits") Then
                        intTotDigit = RpTransfer.rpU.ConvStrToInt(objStdCntPt.GetPartValue("total-digits"))
                        If intTotDigit <= 0 Then
                            strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 27, 12, 1)
                            GoTo ErrorExit
                        End If
                    End If
                    If objStdCntPt.ExistPart("fraction-digits") Then
                        intDecDigit = RpTransfer.rpU.ConvStrToInt(objStdCntPt.GetPartValue("fraction-digits"))
                        If intDecDigit < 0 Then
                            strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 27, 12, 2)
                            GoTo ErrorExit
                        End If
                    End If

                    ' Turns the total into an integer-digit count. For example, total-digits 10
                    ' with fraction-digits 2 leaves 8 integer digits. A result of zero or less,
                    ' such as 2 total with 2 fraction, is rejected.
                    If intTotDigit > 0 And intDecDigit > 0 Then
                        intTotDigit = intTotDigit - intDecDigit
                        If intTotDigit <= 0 Then
                            strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 27, 12, 1)
                            GoTo ErrorExit
                        End If
                    End If

                    '*** calcolo estensione del massimo valore del campo se fornita attraverso la tipologia "max" e "min"
                    If objStdCntPt.ExistPart("max-exclusive") And objStdCntPt.ExistPart("max-inclusive") _
                        Or objStdCntPt.ExistPart("min-exclusive") And objStdCntPt.ExistPart("min-inclusive") Then
                        strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 27, 13, 1)
                        GoTo ErrorExit
                    Else
                        If objStdCntPt.ExistPart("max-exclusive") Then
                            lngMaxLng = objStdCntPt.GetPartNumberVal("max-exclusive")
                            intMaxOperator = 1
                        End If
                        If objStdCntPt.ExistPart("max-inclusive") Then
                            lngMaxLng = objStdCntPt.GetPartNumberVal("max-inclusive")
                            intMaxOperator = -1
                        End If
                        If objStdCntPt.ExistPart("min-exclusive") Then
                            lngMinLng = objStdCntPt.GetPartNumberVal("min-exclusive")
                            intMinOperator = 1
                        End If
                        If objStdCntPt.ExistPart("min-inclusive") Then
                            lngMinLng = objStdCntPt.GetPartNumberVal("min-inclusive")
                            intMinOperator = -1
                        End If
                    End If

                    If intMaxOperator <> 0 And intMinOperator <> 0 Then
                        ' With both bounds present, min must be strictly below max. The digit
                        ' count is the longer absolute value: min -500 and max 1200 give
                        ' max(3,4)=4.
                        If lngMinLng >= lngMaxLng Then
                            strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 27, 12, 3)
                            GoTo ErrorExit
                        Else
                            intDigit = RpTransfer.rpU.MaxLng(Len(CStr(RpTransfer.rpU.AbsLng(lngMinLng))), Len(CStr(RpTransfer.rpU.AbsLng(lngMaxLng))))  'calcolo lunghezza valore assoluto numerico (escludendo segno "-")
                        End If
                    ElseIf intMaxOperator <> 0 Then
                        intDigit = Len(CStr(RpTransfer.rpU.AbsLng(lngMaxLng)))
                    ElseIf intMinOperator <> 0 Then
                        intDigit = Len(CStr(RpTransfer.rpU.AbsLng(lngMinLng)))
                    End If

                    ' If the bounds need more digits than the integer-digit count allows, the call
                    ' fails. For example, a max of 12345 (5 digits) with total 5 and fraction 2 (3
                    ' integer digits) fails. With bounds but no total, total-digits becomes the
                    ' bound digits plus the fraction digits. With only a total, total-digits is
                    ' stored back as integer plus fraction digits.
                    If intDigit > 0 And intTotDigit > 0 Then            'se è stabilita la lunghezza totale
                        If intDigit > intTotDigit Then
                            strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 27, 14, 1)
                            GoTo ErrorExit
                        End If
                    ElseIf intDigit > 0 Then
                        intTotDigit = intDigit
                        objStdCntPt.SetPartValue("total-digits", CStr(intDigit + intDecDigit), False)
                    ElseIf intTotDigit > 0 Then
                        objStdCntPt.SetPartValue("total-digits", CStr(intTotDigit + intDecDigit), True)
                    Else
                        ' Neither bounds nor a total: key keeps 0 digits. Number and currency fall
                        ' back to PagesNumberLength, with at least 1 digit. Only currency also
                        ' stores total-digits here.
                        Select Case strCntType
                            Case "key"
                                intTotDigit = 0
                            Case "number"
                                intTotDigit = RpTransfer.rpU.Max(RpTransfer.rpSettings.AppSettings.PagesNumberLength, 1)
                                objStdCntPt.SetPartValue("fraction-digits", "0", True)
                                intDecDigit = objStdCntPt.GetPartNumberVal("fraction-digits")

                            Case "currency"
                                intTotDigit = RpTransfer.rpU.Max(RpTransfer.rpSettings.AppSettings.PagesNumberLength, 1)

                                objStdCntPt.SetPartValue("fraction-digits", CStr(RpTransfer.rpSettings.AppSettings.PagesStandCurrDecimLen), True)
                                intDecDigit = objStdCntPt.GetPartNumberVal("fraction-digits")

                                objStdCntPt.SetPartValue("total-digits", CStr(intTotDigit + intDecDigit), False)

                        End Select
                    End If

                End If

                ' Appends the size suffix: integer and fraction digits, plus the quoted currency
                ' string for currency. Integer 8 and fraction 2 give (8,2) for number and
                ' (8,2,'X') for currency, where X is the currency string.
                If strCntType = "currency" Then
                    objStdCntPt.SetPartValue("currency", RpTransfer.rpSettings.AppSettings.PagesCurrencyString, True)
                    strCntDtw = strCntDtw & "(" & intTotDigit & "," & intDecDigit & ",'" & objStdCntPt.GetPartValue("currency") & "')"
                ElseIf strCntType = "number" Then
                    strCntDtw = strCntDtw & "(" & intTotDigit & "," & intDecDigit & ")"
                End If

            Case Else
                'sezione riservata ai tipi non supportati
        End Select

        ' The returned expression is rebuilt from the parts, so it includes every default and
        ' normalization applied above.
        strCntExprTyp = objStdCntPt.ComposeContent()

        If objElmElm IsNot Nothing Then objElmElm.setAttribute("d-type", strCntDtw)

        '*** assegno la lista dei possibili valori alla costante
        If objElmElm IsNot Nothing Then

            objNodLstOptions = objElmElm.selectNodes("select/option")

            If objNodLstOptions.length > 0 Then

                ' Options of image, file and video descriptors are not checked, and the method
                ' returns at once. Every other descriptor starts the option messages with a common
                ' prefix.
                Select Case strCntDtw
                    Case "image", "file", "video"
                        Return strCntExprTyp
                    Case Else
                        strExceptTypeValue = RpTransfer.rpLang("CblvCmpSpecFuns", 7, 5, 1)
                End Select

                ' Sets the length limit used for option values. Number and currency use
                ' total-digits, falling back to the longest bound. Char uses length and
                ' varchar/text use max-length. Other types use 0, which disables the length
                ' checks.
                Select Case strCntType
                    Case "number", "currency"
                        intDigit = objStdCntPt.GetPartNumberVal("total-digits")
                        If intDigit <= 0 Then intDigit = RpTransfer.rpU.MaxLng(RpTransfer.rpU.MaxLng(Len(objStdCntPt.GetPartNumberVal("max-enclusive")), Len(objStdCntPt.GetPartNumberVal("max-inclusive"))), RpTransfer.rpU.MaxLng(Len(objStdCntPt.GetPartNumberVal("min-enclusive")), Len(objStdCntPt.GetPartNumberVal("min-inclusive"))))
                    Case "char"
                        intDigit = objStdCntPt.GetPartNumberVal("length")
                    Case "varchar", "text"
                        intDigit = objStdCntPt.GetPartNumberVal("max-length")
                    Case Else
                        intDigit = 0
                End Select

                For Each objElmOption In objNodLstOptions
                    strOptValue = Trim(RpTransfer.rpU.GetAttribute(objElmOption, "value"))

                    If strOptValue = "" Then
                        strExceptTypeValue = strExceptTypeValue & RpTransfer.rpLang("CblvCmpSpecFuns", 6, 10, 1)
                        GoTo ErrorExit
                    Else
                        Select Case strCntType
                            Case "key"
                                ' A key option must read back unchanged after conversion to a long
                                ' integer. Any text whose converted form prints differently is
                                ' rejected.
                                If strOptValue <> CStr(RpTransfer.rpU.ConvStrToLngLng(strOptValue)) Then
                                    strExceptTypeValue = strExceptTypeValue & RpTransfer.rpLang("CblvCmpSpecFuns", 6, 11, 1) & strOptValue & RpTransfer.rpLang("CblvCmpSpecFuns", 6, 11, 2)
                                    GoTo ErrorExit
                                End If
                            Case "number", "currency"
                                ' With no fraction digits, options must be integers in the same
                                ' round-trip sense. Otherwise they are reformatted to the fixed
                                ' number of decimals, using a dot separator. With fraction-digits
                                ' 2, a value converting to 3.5 becomes 3.50.
                                If objStdCntPt.GetPartNumberVal("fraction-digits") = 0 Then
                                    If strOptValue <> CStr(RpTransfer.rpU.ConvStrToLngLng(strOptValue)) Then
                                        strExceptTypeValue = strExceptTypeValue & RpTransfer.rpLang("CblvCmpSpecFuns", 6, 12, 1) & strOptValue & RpTransfer.rpLang("CblvCmpSpecFuns", 6, 12, 2)
                                        GoTo ErrorExit
                                    End If
                                Else
                                    strOptValue = Replace(Format(RpTransfer.rpU.ConvStrToDbl(strOptValue), "#." & Left("000000000000000", CInt(objStdCntPt.GetPartValue("fraction-digits")))), ",", ".")
                                End If
                                ' Counts digits only, ignoring the sign and the dot. For example,
                                ' -3.50 counts 3 digits against the total-digits limit.
                                If Len(Replace(Replace(strOptValue, "-", ""), ".", "")) > intDigit Then
                                    strExceptTypeValue = strExceptTypeValue & RpTransfer.rpLang("CblvCmpSpecFuns", 7, 2, 1)
                                    GoTo ErrorExit
                                End If
                            Case "boolean"
                                strOptValue = LCase(strOptValue)
                                If strOptValue <> "true" And strOptValue <> "false" Then
                                    strExceptTypeValue = strExceptTypeValue & RpTransfer.rpLang("CblvCmpSpecFuns", 6, 13, 1) & strOptValue & RpTransfer.rpLang("CblvCmpSpecFuns", 6, 13, 2)
                                    GoTo ErrorExit
                                End If
                            Case "date"
                                ' Dates are normalized to yyyy-MM-dd. Time and date-time options
                                ' are read as OLE automation date numbers, so a value converting
                                ' to 0.5 becomes 12:00:00.
                                strOptValue = Format(RpTransfer.rpU.ConvStrToDte(strOptValue, False), "yyyy-MM-dd")
                            Case "time"
                                strOptValue = Format(DateTime.FromOADate(RpTransfer.rpU.ConvStrToDbl(strOptValue)), "HH:mm:ss")
                            Case "date-time"
                                strOptValue = Format(DateTime.FromOADate(RpTransfer.rpU.ConvStrToDbl(strOptValue)), "yyyy-MM-ddTHH:mm:ss")
                            Case Else
                                ' Applies to char, varchar, text and any other type. A limit of 0
                                ' skips the checks. Values longer than the limit fail, and char
                                ' additionally requires the exact length: with length 3, AB is
                                ' rejected.
                                If intDigit = 0 Then
                                ElseIf strOptValue = "" Then
                                    strExceptTypeValue = strExceptTypeValue & RpTransfer.rpLang("CblvCmpSpecFuns", 7, 1, 1)
                                    GoTo ErrorExit
                                ElseIf Len(strOptValue) > intDigit Then
                                    strExceptTypeValue = strExceptTypeValue & RpTransfer.rpLang("CblvCmpSpecFuns", 7, 2, 1)
                                    GoTo ErrorExit

                                ElseIf Len(strOptValue) <> intDigit And strCntType = "char" Then
                                    strExceptTypeValue = strExceptTypeValue & RpTransfer.rpLang("CblvCmpSpecFuns", 7, 3, 1)
                                    GoTo ErrorExit
                                End If
                        End Select
                    End If

                    ' A value that ends up empty after normalization is rejected. Otherwise the
                    ' normalized value replaces the option's value attribute.
                    If strOptValue = "" Then
                        strExceptTypeValue = strExceptTypeValue & RpTransfer.rpLang("CblvCmpSpecFuns", 7, 5, 1)
                        GoTo ErrorExit
                    Else
                        objElmOption.setAttribute("value", strOptValue)
                    End If

                Next

            End If
        End If

        Return strCntExprTyp

ErrorExit:

        ' Every GoTo lands here. The localized prefix plus the accumulated detail message becomes
        ' the error, and the original segment attribute is returned unchanged.
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 28, 1, 1) & strExceptTypeValue
            .ProcedureName = cnstFctName
            .Number = 88
        End With

        strCntExprTyp = strSegmentAttribute

        Return strCntExprTyp

    End Function

End Class
