' These functions translate data-type names between a four-letter short form and full names, and
' build or check attribute values for segment and element nodes of an MSXML document. The
' quick-offer builder does most of the work. It checks a semicolon-separated name:value string
' against a fixed table of allowed names and values, fills in defaults and normalises values. It
' then adjusts the source entry against the element's own attributes and rejects conflicting
' combinations. Problems are reported by filling fields of the shared mobjError object rather than
' by raising. Option Compare Text makes the = comparisons and Select Case branches here
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports MSXML2

Partial Friend Class CblvCmpSpecFuns

	''' <summary>
	''' Only the first four characters decide the result, so "varchar" and "varc" both give
	''' "varchar", while "numeric" gives "number". An unknown type comes back cut to four
	''' characters.
	''' </summary>
	Public Function ConvertDtwToDataType(ByRef strDType As String) As String
		'
		'    '********************************************************************************************
		'    'Description:
		'    '   Converteert een DTW DataType naar zijn uiteindelijke vorm.
		'    'Parameters:
		'    '   Word Value
		'    'Returns:
		'    '   DataType
		'    'Created: 10-aug-00
		'    '********************************************************************************************
		'
		Select Case VB.Left(strDType, 4)
			Case "varc"
				ConvertDtwToDataType = "varchar"
			' "key" is only three characters long, so it matches only when the whole input is
			' "key" (in any letter case).
			Case "numk", "nkey", "key"
				ConvertDtwToDataType = "key"
			Case "numb"
				ConvertDtwToDataType = "number"
			Case "curr"
				ConvertDtwToDataType = "currency"
			Case "bool"
				ConvertDtwToDataType = "boolean"
			Case "vide"
				ConvertDtwToDataType = "video"
			Case "imag"
				ConvertDtwToDataType = "image"
			' An unmatched type returns its own first four characters, e.g. "date" gives "date"
			' and "datetime" gives "date".
			Case Else
				ConvertDtwToDataType = VB.Left(strDType, 4)
		End Select
	End Function
	
	''' <summary>
	''' This is the reverse of ConvertDtwToDataType: a full name is cut to four characters, e.g.
	''' "varchar" becomes "varc", which ConvertDtwToDataType maps back to "varchar".
	''' </summary>
	Public Function ConvertDataTypeToDtw(ByRef strDataType As String) As String
		'
		'    '********************************************************************************************
		'    'Description:
		'    '   Converteert het datatype uit het lom naar het dtw datatype.
		'    'Parameters:
		'    '   Word Value
		'    'Returns:
		'    '   DataType
		'    'Created: 10-aug-2000
		'    '********************************************************************************************
		'
		If VB.Left(strDataType, 4) = "key" Then
			' Only an input that is exactly "key" gets here. "keyword" is cut to "keyw" and takes
			' the Else branch.
			ConvertDataTypeToDtw = "nkey"
		Else
			ConvertDataTypeToDtw = VB.Left(strDataType, 4)
		End If
	End Function
	
	''' <summary>
	''' The result is an empty string for every combination of arguments.
	''' </summary>
	Public Function CreateStrExportIf(ByRef strParentsAttribute As String, ByRef strSegmentAttribute As String, Optional ByRef strSourceAttribute As String = "", Optional ByRef strContext As String = "") As String
		''
		''    '********************************************************************************************
		''    'Description:
		''    '   Bouwt df export-if attribuut op.
		''    'Created: 23-dec-02
		''********************************************************************************************
		'
		CreateStrExportIf = ""
		
	End Function
	
	''' <summary>
	''' The value is trimmed and lowercased before matching, so " Yes " and "ALWAYS" both give
	''' "true", and a blank or all-space value gives "".
	''' </summary>
	Public Function CreateStrOpened(ByRef strSegmentAttribute As String, Optional ByRef strSourceAttribute As String = "") As String
		'    '********************************************************************************************
		'    'Description:
		'    '   Dit attribuut moet de strSegmentAttributename bevatten wat betreft het verwijzen naar
		'    '   door de alias gedefinieerde attributen. Verschillende strSegmentAttributes worden gesplit
		'    '   door een ";". Bij waarden wordt de waarde na een ":" geplaatst.
		'    'Parameters:
		'    '   strSegmentAttribute name
		'    '   strSourceAttribute key
		'    '   strSegmentAttribute opened
		'    'Returns:
		'    '   strOpened
		'    'Created: 03-jan-2003
		'    '********************************************************************************************
        
		Dim strOpened As String

		Select Case VB.Trim(VB.LCase(strSegmentAttribute))
			Case "new", "true", "always", "yes"
				strOpened = "true"
			' A missing opened attribute is not an error and gives an empty result.
			Case ""
				strOpened = ""
			' An unrecognised value is passed through untouched. Error 253 is still recorded on
			' mobjError so the caller can see the problem.
			Case Else
				strOpened = strSegmentAttribute
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = rpLang("CblvCmpSpecFuns", 28, 2, 1, False, "", False) & strSegmentAttribute  'Unknow 'opened'-attribute
                    .ProcedureName = "CreateStrOpened"
                    .Number = 253
                End With
		End Select
		CreateStrOpened = strOpened
		
	End Function

	''' <summary>
	''' The passed value is only tested for emptiness and is then replaced by the element's own
	''' trimmed label-by attribute. Once a content ancestor exists, the result is that attribute
	''' string whether or not its path resolves. A failed lookup only records error 1000.
	''' </summary>
	Public Function CreateStrLabelBy(ByVal strSegmentAttribute As String, ByRef objSegmentElm As IXMLDOMElement) As String
		''    '********************************************************************************************
		''    'Description:
		''    '   Bouwt df-attribuutwaarde label-by op.
		''    '   Het geheel is een reeks van stukken bestaande uit een pad naar de bronelement en een bronattribuut,
		''    '   gescheiden door "|"
		''    'Parameters:
		''    '   strSegmentAttribute
		''    'Returns:
		''    '   Label-by
		''    'Created: 23-dec-02
		''********************************************************************************************
		'
		Dim strLabelByValue As String
        ' This starts as the enclosing content element and is then replaced by the node the
        ' label-by path points to. It is kept only to test whether the path resolves.
        Dim ObjContentElm As IXMLDOMElement
        Dim strOriginalawb As String
		
		strOriginalawb = ""
		strLabelByValue = ""
		
		' An empty argument short-circuits, so the label-by attribute itself is never read.
		If strSegmentAttribute = "" Then
			CreateStrLabelBy = strLabelByValue
			Exit Function
		End If

        ' From here on, strSegmentAttribute holds the attribute read from the node, not the value
        ' the caller passed.
        strSegmentAttribute = VB.Trim(rpTransfer.rpU.GetAttribute(objSegmentElm, "label-by"))
		'get het content element waar hij van is
		ObjContentElm = objSegmentElm.selectSingleNode("ancestor::content")
		' A segment outside any content element gives an empty result and no error.
		If ObjContentElm Is Nothing Then
            CreateStrLabelBy = strLabelByValue
			Exit Function
		End If

        strLabelByValue = strSegmentAttribute

		' An absolute path such as "/a/b" is prefixed with "." to become "./a/b", so it is
		' resolved below the content element rather than from the document root.
		If VB.Left(strSegmentAttribute, 1) = "/" Then
			strOriginalawb = "."
		ElseIf VB.Left(strSegmentAttribute, 1) = "." Then 
            ' A path starting with "." is relative to the segment itself, so the search starts
            ' from the segment element instead of the content element.
            ObjContentElm = objSegmentElm
			strOriginalawb = ""
        Else

            ' Any other first character, including an empty label-by attribute, is rejected. The
            ' unchecked attribute text is still returned.
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = rpLang("CblvCmpSpecFuns", 26, 6, 1) & strSegmentAttribute & rpLang("CblvCmpSpecFuns", 26, 6, 2) & "label-by" & rpLang("CblvCmpSpecFuns", 26, 6, 3) 'Unknow 'source-key'-attribute
                .Number = 1000
                .ProcedureName = "CreateStrSourceKey"
            End With
            CreateStrLabelBy = strLabelByValue
            Exit Function
		End If

        ' The converted path may not be a valid XPath expression. A selectSingleNode failure is
        ' therefore treated the same as a path that finds no node.
        On Error Resume Next
        ObjContentElm = ObjContentElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(strOriginalawb & strSegmentAttribute))
        If Err.Number <> 0 Then ObjContentElm = Nothing

        On Error GoTo 0


        ' A path that finds nothing is reported here, but the return value below stays the same.
        If ObjContentElm Is Nothing Then
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = rpLang("CblvCmpSpecFuns", 26, 6, 1) & strSegmentAttribute & rpLang("CblvCmpSpecFuns", 26, 6, 2) & "label-by" & rpLang("CblvCmpSpecFuns", 26, 6, 3) 'Unknow 'source-key'-attribute
                .Number = 1000
                .ProcedureName = "CreateStrSourceKey"
            End With
        Else
        End If

        CreateStrLabelBy = strLabelByValue

	End Function
	
	''' <summary>
	''' This builds the normalised quick-offer string for an element that has a quick-offer
	''' attribute. Every allowed name appears in a fixed order, using either the given value or the
	''' table default. For example, "sort-by:order;top-restrict:20" begins
	''' "test:expression;sort-by:order;fill-adds:no;…;top-restrict:20;…;source:no-value;…" before
	''' the source rules run. On any validation failure the trimmed input is returned and mobjError
	''' is filled in.
	''' </summary>
	Public Function CreateStrQuickOffer(ByVal strSegmAttrib As String, ByRef objElemElm As IXMLDOMElement) As String
        '    '********************************************************************************************
        '    'Description:
        '    '   Create a quick offer condition for searching.
        '    'Parameters:
        '    '   strSegmentAttribute quick-offer
        '    '   objElemElm
        '    'Returns:
        '    '   Quick-Offer condition
        '    'Created: 28-dec-02
        '    '********************************************************************************************
        Dim objPotentialSourceElm As IXMLDOMElement
        Dim arrVariables() As String
        Dim strRestValue As String
        Dim strOtherObjects As String
        Dim arrAttrs() As String
        Dim strAllowedValuesinXML As String
        Dim intCount As Short
        Dim intCount2 As Short
        Dim intCount3 As Short
        Dim arrPartsVariables() As String
        Dim strAttributeName As String
        Dim strSource As String
        Dim arrAllowedValues() As String
        Dim lngValue As Long
        Dim blnFound As Boolean
		
		'UPGRADE_NOTE: string was upgraded to stringp_Err.
		Dim stringp_Err As String
		
		' The result string is built by appending to the function's own return value, so it must
		' start empty.
		CreateStrQuickOffer = ""
		
		stringp_Err = ""
		
		' A missing quick-offer attribute leaves the result empty and records no error.
		If IsDBNull(objElemElm.getAttribute("quick-offer")) Then
			
		Else
            ' List of possible attributes
            strAllowedValuesinXML = "test;sort-by;fill-adds;division-restrict;archive-restrict;author-restrict;initiator-restrict;bin-restrict;age-restrict;top-restrict;pdk-restrict;source;add-list;pure-field;min-chars;collate-set;collate-case;collate-accent"
            ' arrAttrs and arrAllowedValues are parallel: entry n of the second lists, separated
            ' by "/", the values allowed for name n. The first value is the default, "#" means a
            ' free value checked below, and an empty first value gives an empty default.
            arrAttrs = Split(strAllowedValuesinXML, ";")
            arrAllowedValues = Split("expression/words/fulltext;value/value-desc/add-value/add-value-desc/order/favourite;no/yes;no/yes;no/yes;no/yes;no/yes;yes/no;no/#;no/#;no/#;no-value/used/selected/foreign/own/all;#;no/yes;#;/Latin1_General/Czech/Slovak/Polish/French/Modern_Spanish/Croatian/Slovenian/Lithuanian/Latvian/Estonian/Finnish_Swedish;/insensitive/sensitive;/sensitive/insensitive", ";")
            ' Wrapping the list in semicolons lets InStr match only whole names. For example,
            ' ";source;" is found, but ";sour;" and an empty name (";;") are not.
            strAllowedValuesinXML = ";" & strAllowedValuesinXML & ";"
            strSegmAttrib = VB.Trim(strSegmAttrib)

            ' A single trailing semicolon is dropped, so "a:1;" is not split into an empty last
            ' entry. A double semicolon elsewhere still yields an empty name and is rejected.
            If VB.Right(strSegmAttrib, 1) = ";" Then
                strSegmAttrib = VB.Mid(strSegmAttrib, 1, VB.Len(strSegmAttrib) - 1)

            End If

            arrVariables = rpTransfer.rpU.SplitVB6(strSegmAttrib, ";")
            For intCount = 0 To UBound(arrVariables)
                ' Appending ":" first guarantees that Split returns an element 0 even for an entry
                ' without a colon, so "test" alone is checked as the name "test".
                If InStr(1, strAllowedValuesinXML, ";" & LCase(VB.Trim(Split(arrVariables(intCount) & ":", ":")(0))) & ";") = 0 Then
                    stringp_Err = rpLang("CblvCmpSpecFuns", 7, 6, 1, False, "", False) & VB.Trim(Split(arrVariables(intCount) & ":", ":")(0)) & "."
                    GoTo Err_107
                End If
            Next intCount

            ' This walks the allowed names in table order rather than the input order, which is
            ' why the output has a fixed sequence and includes a default for every name the user
            ' left out.
            For intCount = 0 To UBound(arrAttrs)
				arrPartsVariables = Split(arrAllowedValues(intCount), "/")
				
				' true and false are accepted as synonyms and mapped to yes and no, so they can
				' match the no/yes tables.
				strAttributeName = VB.LCase(VB.Trim(rpTransfer.rpU.GetWordValue(strSegmAttrib, arrAttrs(intCount), False)))
				If VB.LCase(strAttributeName) = "true" Then
					strAttributeName = "yes"
				End If
				If VB.LCase(strAttributeName) = "false" Then
					strAttributeName = "no"
				End If
				If arrAttrs(intCount) = "trash-restrict" Then
					arrAttrs(intCount) = "bin-restrict"
				End If
				' strOtherObjects is empty only before the first entry is written, so separators
				' go between entries and never before the first one.
				If strAttributeName = "" Then
					' A "#" default (add-list, min-chars) means the name is left out entirely when
					' no value is given.
					If arrPartsVariables(0) <> "#" Then
						CreateStrQuickOffer = CreateStrQuickOffer & strOtherObjects & arrAttrs(intCount) & ":" & arrPartsVariables(0)
					End If
					strOtherObjects = ";"
				Else
					' Attribute found.
					blnFound = False
                    ' Listed values are tried in order. For age-restrict, top-restrict and
                    ' pdk-restrict, "no" sits before "#", so the literal "no" matches first, and
                    ' any other value falls to the "#" branch.
                    For intCount2 = 0 To UBound(arrPartsVariables)
                        If arrPartsVariables(intCount2) = "#" Then
                            CreateStrQuickOffer = CreateStrQuickOffer & strOtherObjects & arrAttrs(intCount) & ":"
                            strOtherObjects = ";"
                            ' "name:" is already written at this point. Each case below must
                            ' append a value or jump to Err_107.
                            Select Case arrAttrs(intCount)
                                Case "age-restrict"
                                    ' Zero or no digits is rejected. Otherwise the first letter
                                    ' after the leading digits picks the unit: if SelectOnlyDigits
                                    ' yields "3" for "3 months", the rest " months" trims to "m",
                                    ' giving "3 month".
                                    If rpTransfer.rpU.ConvertToInt(rpTransfer.rpU.SelectOnlyDigits(strAttributeName, False, False, False)) <= 0 Then
                                        stringp_Err = rpLang("CblvCmpSpecFuns", 7, 7, 1, False, "", False) & " 'age-restrict'."
                                        GoTo Err_107
                                    Else
                                        strRestValue = VB.Left(VB.Trim(VB.Mid(strAttributeName, VB.Len(rpTransfer.rpU.SelectOnlyDigits(strAttributeName, False, False, False)) + 1)), 1)
                                        Select Case strRestValue
                                            Case "d"
                                                CreateStrQuickOffer = CreateStrQuickOffer & rpTransfer.rpU.SelectOnlyDigits(strAttributeName, False, False, False) & " day"
                                                blnFound = True
                                            Case "w"
                                                CreateStrQuickOffer = CreateStrQuickOffer & rpTransfer.rpU.SelectOnlyDigits(strAttributeName, False, False, False) & " week"
                                                blnFound = True
                                            Case "m"
                                                CreateStrQuickOffer = CreateStrQuickOffer & rpTransfer.rpU.SelectOnlyDigits(strAttributeName, False, False, False) & " month"
                                                blnFound = True
                                            Case "q"
                                                CreateStrQuickOffer = CreateStrQuickOffer & rpTransfer.rpU.SelectOnlyDigits(strAttributeName, False, False, False) & " quarter"
                                                blnFound = True
                                            Case "y"
                                                CreateStrQuickOffer = CreateStrQuickOffer & rpTransfer.rpU.SelectOnlyDigits(strAttributeName, False, False, False) & " year"
                                                blnFound = True
                                            Case Else
                                                stringp_Err = rpLang("CblvCmpSpecFuns", 7, 8, 1, False, "", False)
                                                GoTo Err_107
                                        End Select
                                    End If

                                ' The number must read back exactly as typed, so "05", "5x" or
                                ' "+5" fail even when their digits are 0 to 10. Only plain values
                                ' 0 through 10 pass.
                                Case "min-chars"
                                    lngValue = rpTransfer.rpU.ConvStrToLngLng(rpTransfer.rpU.SelectOnlyDigits(strAttributeName, False, False, False))

                                    If CStr(lngValue) <> strAttributeName Then
                                        stringp_Err = rpLang("CblvCmpSpecFuns", 7, 7, 1, False, "", False) & " '" & arrAttrs(intCount) & "'."
                                        GoTo Err_107
                                    Else
                                        If lngValue < 0 Or lngValue > 10 Then
                                            stringp_Err = rpLang("CblvCmpSpecFuns", 7, 7, 1, False, "", False) & " '" & arrAttrs(intCount) & "'."
                                            GoTo Err_107
                                        Else
                                            CreateStrQuickOffer = CreateStrQuickOffer & lngValue
                                            blnFound = True
                                        End If
                                    End If

                                ' Non-digit characters are ignored, so only a positive count is
                                ' accepted. top-restrict below follows the same rule.
                                Case "pdk-restrict"
                                    lngValue = rpTransfer.rpU.ConvStrToLngLng(rpTransfer.rpU.SelectOnlyDigits(strAttributeName, False, False, False))


                                    If lngValue <= 0 Then
                                        stringp_Err = rpLang("CblvCmpSpecFuns", 7, 7, 1, False, "", False) & " '" & arrAttrs(intCount) & "'."
                                        GoTo Err_107
                                    Else
                                        CreateStrQuickOffer = CreateStrQuickOffer & lngValue
                                        blnFound = True
                                    End If

                                Case "top-restrict"
                                    lngValue = rpTransfer.rpU.ConvStrToLngLng(rpTransfer.rpU.SelectOnlyDigits(strAttributeName, False, False, False))

                                    If lngValue <= 0 Then
                                        stringp_Err = rpLang("CblvCmpSpecFuns", 7, 7, 1, False, "", False) & " '" & arrAttrs(intCount) & "'."
                                        GoTo Err_107
                                    Else
                                        CreateStrQuickOffer = CreateStrQuickOffer & lngValue
                                        blnFound = True
                                    End If

                                Case "add-list"
                                    ' arrVariables is reused for the comma-separated paths. This
                                    ' is possible because the input-name check that used it has
                                    ' already finished.
                                    arrVariables = rpTransfer.rpU.SplitVB6(strAttributeName, ",")

                                    For intCount3 = 0 To UBound(arrVariables)
                                        If VB.Trim(arrVariables(intCount3)) = "" Then
                                            stringp_Err = rpLang("CblvCmpSpecFuns", 7, 10, 1, False, "", False) & "add-list" & rpLang("CblvCmpSpecFuns", 7, 10, 2, False, "", False)
                                            GoTo Err_107
                                        Else
                                            ' Each path must start with "." so that it resolves
                                            ' relative to this element. Spaces are removed before
                                            ' lookup, and the space-free form is what goes into
                                            ' the result.
                                            If VB.Left(VB.Trim(arrVariables(intCount3)), 1) <> "." Then
                                                stringp_Err = rpLang("CblvCmpSpecFuns", 7, 11, 1, False, "", False) & "add-list" & rpLang("CblvCmpSpecFuns", 7, 11, 2, False, "", False)
                                                GoTo Err_107
                                            Else
                                                arrVariables(intCount3) = Replace(arrVariables(intCount3), " ", "")

                                                objPotentialSourceElm = objElemElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(arrVariables(intCount3), False, False))

                                                ' A path that finds no node is handled apart from
                                                ' Err_107. The element gets a stop reason,
                                                ' mobjError.Number becomes 1000 and the input string
                                                ' is returned at once.
                                                If objPotentialSourceElm Is Nothing Then
                                                    rXdU.SetStopReason(objElemElm, rpLang("CblvCmpSpecFuns", 7, 12, 1, False, "", False) & arrVariables(intCount3) & rpLang("CblvCmpSpecFuns", 7, 12, 2, False, "", False) & "add-list" & rpLang("CblvCmpSpecFuns", 7, 12, 3, False, "", False), False, False, False)
                                                    mobjError.Number = 1000
                                                    CreateStrQuickOffer = strSegmAttrib
                                                    Exit Function
                                                Else
                                                    ' Only nodes named "element" may be listed. Valid
                                                    ' paths are joined with commas and no trailing
                                                    ' comma.
                                                    If objPotentialSourceElm.nodeName <> "element" Then
                                                        stringp_Err = rpLang("CblvCmpSpecFuns", 7, 13, 1, False, "", False) & "add-list" & rpLang("CblvCmpSpecFuns", 7, 13, 2, False, "", False)
                                                        GoTo Err_107
                                                    Else
                                                        CreateStrQuickOffer = CreateStrQuickOffer & arrVariables(intCount3) & IIf(intCount3 < UBound(arrVariables), ",", "")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next intCount3
                                    blnFound = True
                            End Select
                            ' The "#" branch always ends the value search, so a later entry in the
                            ' table could never be reached.
                            Exit For
                        Else
                            ' strAttributeName is lowercased, but thanks to Option Compare Text it
                            ' still matches mixed-case entries such as "Latin1_General". The table
                            ' spelling is the one written out.
                            If strAttributeName = arrPartsVariables(intCount2) Then
                                CreateStrQuickOffer = CreateStrQuickOffer & strOtherObjects & arrAttrs(intCount) & ":" & arrPartsVariables(intCount2)
                                strOtherObjects = ";"
                                blnFound = True
                                Exit For
                            End If
                        End If
                    Next intCount2


                    ' A value that matched nothing in the table, for example "fill-adds:maybe", is
                    ' reported with the name it was given for.
                    If Not blnFound Then
                        stringp_Err = rpLang("CblvCmpSpecFuns", 7, 14, 1, False, "", False) & arrAttrs(intCount) & rpLang("CblvCmpSpecFuns", 7, 14, 2, False, "", False)
                        GoTo Err_107
                    End If
                End If
            Next intCount
			
			'Source may be handled separately
            strSource = Split(rpTransfer.rpU.GetAttribute(objElemElm, "source"), ":")(0)
            ' strSource is the part of the element's own source attribute before any ":". It can
            ' override the source entry just built.
            strAttributeName = rpTransfer.rpU.GetWordValue(CreateStrQuickOffer, "source", False)

            ' The default "no-value" is resolved here: it becomes foreign when the element's
            ' source is foreign or initial, and used otherwise.
            Select Case strAttributeName
                Case "no-value"
                    Select Case strSource
                        Case "foreign", "initial"
                            CreateStrQuickOffer = Replace(CreateStrQuickOffer, "source:no-value", "source:foreign")
                        Case Else
                            CreateStrQuickOffer = Replace(CreateStrQuickOffer, "source:no-value", "source:used")
                    End Select

            End Select

            ' The source value is read again because the step above may have changed it.
            strAttributeName = rpTransfer.rpU.GetWordValue(CreateStrQuickOffer, "source", False)

            ' An element sourced "own" or "count" forces source:own whatever was asked. A
            ' "foreign" element narrows "all" to foreign.
            Select Case strSource
                Case "own", "count"
                    If strAttributeName <> "own" Then CreateStrQuickOffer = Replace(CreateStrQuickOffer, "source:" & strAttributeName, "source:own")
                Case "foreign"
                    If strAttributeName = "all" Then CreateStrQuickOffer = Replace(CreateStrQuickOffer, "source:all", "source:foreign")
            End Select

            ' These checks run on the final normalised string, so a source changed by the rules
            ' above can still trigger them. Favourite sorting is not allowed with a foreign
            ' source, and selected or used sources are not allowed when the element has a
            ' redirect-ref.
            If rpTransfer.rpU.GetWordValue(CreateStrQuickOffer, "sort-by", False) = "favourite" And rpTransfer.rpU.GetWordValue(CreateStrQuickOffer, "source", False) = "foreign" Then
                stringp_Err = rpLang("CblvCmpSpecFuns", 8, 1, 1, False, "", False)
                GoTo Err_107
            ElseIf (rpTransfer.rpU.GetWordValue(CreateStrQuickOffer, "source", False) = "selected" Or rpTransfer.rpU.GetWordValue(CreateStrQuickOffer, "source", False) = "used") And rpTransfer.rpU.GetAttribute(objElemElm, "redirect-ref") <> "" Then 
                stringp_Err = rpLang("CblvCmpSpecFuns", 8, 2, 1, False, "", False)
                GoTo Err_107
			End If
			
			' On success the built string is returned, and mobjError is not touched.
			Exit Function
			
' Every validation failure ends here. Error 184 is recorded with the specific message collected in
' stringp_Err.
Err_107: 
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = rpLang("CblvCmpSpecFuns", 8, 3, 1, False, "", False) & stringp_Err
                .Number = 184
                .ProcedureName = "CreateStrQuickOffer"
            End With
			' The caller gets back its own trimmed input, without a trailing semicolon, instead of
			' a partly built result.
			CreateStrQuickOffer = strSegmAttrib

        End If
    End Function
	
End Class
