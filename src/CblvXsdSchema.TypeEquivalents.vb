' Maps XML Schema type facts onto target elements and loads the main application schema.
' UseEquivalentAndFacets writes a "data" attribute holding a type, a length or digit counts and a
' pattern, plus optional select/option children. GetPredefinedEquivElm resolves an XML Schema type
' reference to an element in mobjXsEquiv. SolveUsingRootTypeNd numbers type elements and limits
' their recursive nesting. InitParsing must run first: it fails when LoadXsEquivalents fails, and
' it resets mlngIdCounter, which SolveUsingRootTypeNd increments. Option Compare Text makes every
' string comparison here case-insensitive, so "VarChar" matches "varchar".
Option Compare Text

Partial Friend Class CblvXsdSchema

#Region "Declarations"

#End Region
#Region "Methods"
    ''' <summary>
    ''' Fills objElemElm from the facets in pckFctCh. The data type comes from strDataType or, if
    ''' that is empty, from the nearest ancestor-or-self of xsdTypeEqivElm with a data-type
    ''' attribute. Enumerations become select/option children and also supply the longest length and
    ''' digit counts. The Select Case then writes the data attribute. pckFctCh is ByRef, so facet
    ''' changes made here (Length, maxLength, enumerationSet, maxInclusive) reach the caller.
    ''' </summary>
    Private Sub UseEquivalentAndFacets(ByRef pckFctCh As fasetsAndChildren,
                                       ByRef objElemElm As MSXML2.IXMLDOMElement,
                                       ByRef pckSpecif As segmentProps,
                                       Optional ByRef strDataType As String = "")
        '#########################################################################

        '<xse:patterns>, <xse:Length>, <xse:max-length> and decimal point
        '#################################################################
        Dim intDigitsInt As Integer
        ' The digit and length maxima start at zero, and zero later means "no enumeration data",
        ' which sends the code to facets or attributes instead.
        Dim intDigitsDec As Integer
        Dim intCharsLenght As Integer
        Dim strPtrn As String = ""
        Dim strTemp As String

        ' Nothing is written when there is no equivalent element or no target element.
        If pckFctCh.xsdTypeEqivElm Is Nothing Or objElemElm Is Nothing Then Exit Sub

        '*** Only for internal purposes: boolean is needed, but enumerations of true/false are allowed (man:autoinstance attribute)
        If strDataType = "" Then strDataType = rpU.GetAttribute(pckFctCh.xsdTypeEqivElm.selectSingleNode("ancestor-or-self::*[@data-type][1]"), "data-type")
        ' Exactly two enumeration values, true and false in either order and any letter case, turn
        ' a varchar into a boolean. Clearing enumerationSet stops any select list from being
        ' built.
        If strDataType = "varchar" And pckFctCh.enumerationSet Then
            If UBound(pckFctCh.enumeration) = 1 Then
                ' And binds tighter than Or, so this reads (true And false) Or (false And true).
                If pckFctCh.enumeration(0) = "true" And pckFctCh.enumeration(1) = "false" Or
                    pckFctCh.enumeration(0) = "false" And pckFctCh.enumeration(1) = "true" Then _
                    pckFctCh.enumerationSet = False : strDataType = "boolean"
            End If
        End If

        ' splt is skipped here because each split part re-enters this method with its own data
        ' type and builds its own list there.
        If pckFctCh.enumerationSet And strDataType <> "splt" Then
            Dim objChoElm As MSXML2.IXMLDOMElement = rpU.InsertElm(objElemElm, "select", False, Nothing, "", False)
            For i As Short = 0 To UBound(pckFctCh.enumeration)
                rpU.InsertElm(objChoElm, "option", False, Nothing, "", False).setAttribute("value", pckFctCh.enumeration(i))
                ' The option text is the enumeration description when one exists, otherwise the
                ' value itself; enumerDescr must be indexable for every enumeration index.
                If Not pckFctCh.enumerDescr(i) = "" Then
                    rpU.SetAttribute(objChoElm.lastChild, "content", pckFctCh.enumerDescr(i), "")
                Else
                    rpU.SetAttribute(objChoElm.lastChild, "content", pckFctCh.enumeration(i), "")
                End If
                ' Numeric enumerations track the widest integer part and the widest decimal part
                ' over all options. Appending ".." makes sure a dot exists even for whole numbers
                ' such as "7".
                If strDataType = "number" Or strDataType = "currency" Or strDataType = "key" Then
                    '*** if it is a number, then the maximum number of integer and decimals in enumerations is extracted: strDataType.. is key in order to cope with varchar numeric keys.
                    strTemp = rpU.SubstrBetween(pckFctCh.enumeration(i) & "..", ".")
                    If intDigitsDec < Len(strTemp) Then intDigitsDec = Len(strTemp)
                    strTemp = rpU.SubstrBefore(pckFctCh.enumeration(i) & "..", ".")
                    If intDigitsInt < Len(strTemp) Then intDigitsInt = Len(strTemp)
                Else
                    ' Non-numeric enumerations track only the longest value. Later this can shrink
                    ' the declared length or stand in for a missing one.
                    If intCharsLenght < Len(pckFctCh.enumeration(i)) Then intCharsLenght = Len(pckFctCh.enumeration(i))
                End If
            Next i
        End If

        If pckFctCh.patternsSet Then
            ' All patterns join into one entry separated by "\~" and are appended to every data
            ' attribute below. The entry is empty when there are no patterns.
            strPtrn = " pattern:" & Join(pckFctCh.patterns, "\~") & ";"
        End If

        ' A data type matching none of the cases leaves objElemElm without a data attribute.
        Select Case strDataType
            Case "splt"
                '*** In splt the inline segmented is inserted as a child of first level
                Dim uSegRefs As segmentProps = pckSpecif
                Dim strConcept As String
                ' split-to is a "|" list. Example: "date|time" on an element named "start" renames
                ' it "start_date" with concept left-break, then adds a sibling "start_time"
                ' labelled "(time)" with concept inline.
                Dim astrSplt() As String = Split(rpU.GetAttribute(pckFctCh.xsdTypeEqivElm.selectSingleNode("ancestor-or-self::*[@data-type][1]"), "split-to"), "|")
                Dim objInlineElm As MSXML2.IXMLDOMElement

                Dim pckFctChNx As fasetsAndChildren

                pckFctChNx = pckFctCh
                strConcept = rpU.GetAttribute(objElemElm, "name")
                objElemElm.setAttribute("concept", "left-break")
                ' An element without a name gets one derived from its label, so the part names
                ' still have a stem.
                If strConcept = "" Then strConcept = rpU.ConvertToQName(rpU.GetAttribute(objElemElm, "label"), False, False, False, False, 0, False)
                objElemElm.setAttribute("name", strConcept & "_" & astrSplt(0))
                ' Passing the part type explicitly skips the data-type lookup, so this call does
                ' not land in the splt case again.
                UseEquivalentAndFacets(pckFctChNx, objElemElm, pckSpecif, astrSplt(0))

                For i As Short = 1 To UBound(astrSplt)
                    uSegRefs.type = "element"
                    uSegRefs.Name = strConcept & "_" & astrSplt(i)
                    uSegRefs.Label = "(" & astrSplt(i) & ")"
                    uSegRefs.Node = "next-part"

                    ' Each later part is inserted under the original element's parent, making it a
                    ' sibling of the first part.
                    objInlineElm = InsertSegmentBy(uSegRefs, objElemElm.parentNode)
                    objInlineElm.setAttribute("concept", "inline")
                    UseEquivalentAndFacets(pckFctCh, objInlineElm, uSegRefs, astrSplt(i))
                Next i

            Case "char", "varchar", "text"
                If pckFctCh.lengthSet Then
                    ' A shorter longest enumeration value replaces the declared length; for
                    ' example, Length 50 with options at most 8 long becomes 8.
                    If intCharsLenght < pckFctCh.Length And intCharsLenght <> 0 Then pckFctCh.Length = intCharsLenght
                    ' Lengths up to 255 give a fixed-length char, and longer ones give a varchar
                    ' with max-length; for example, 300 becomes "type:varchar;max-length:300;".
                    If pckFctCh.Length <= 255 Then
                        strDataType = "char"
                        objElemElm.setAttribute("data", "type:char;length:" & CStr(pckFctCh.Length) & ";" & strPtrn)
                    Else
                        strDataType = "varchar"
                        objElemElm.setAttribute("data", "type:varchar;max-length:" & CStr(pckFctCh.Length) & ";" & strPtrn)
                    End If
                ElseIf pckFctCh.maxLengthSet Then
                    If intCharsLenght < rpU.ConvertToLng(pckFctCh.maxLength) And intCharsLenght <> 0 Then pckFctCh.maxLength = intCharsLenght
                    ' Only char is reclassified here: 900 or more becomes text and anything less
                    ' becomes varchar. varchar and text keep their type.
                    If strDataType = "char" And pckFctCh.maxLength >= 900 Then
                        strDataType = "text"
                    ElseIf strDataType = "char" Then
                        strDataType = "varchar"
                    End If
                    objElemElm.setAttribute("data", "type:" & strDataType & ";max-length:" & CStr(pckFctCh.maxLength) & ";" & strPtrn)
                Else
                    ' Without length facets, the longest enumeration value sets the size: as a
                    ' fixed length for char, otherwise as max-length.
                    If intCharsLenght <> 0 Then
                        If strDataType = "char" Then
                            objElemElm.setAttribute("data", "type:" & strDataType & ";length: " & CStr(intCharsLenght) & ";" & strPtrn)
                        Else
                            objElemElm.setAttribute("data", "type:" & strDataType & ";max-length: " & CStr(intCharsLenght) & ";" & strPtrn)
                        End If
                    Else
                        ' With no enumerations either, the nearest ancestor-or-self with a
                        ' non-zero length attribute sets the size, and 15 is used when none
                        ' exists.
                        intCharsLenght = rpU.ConvAttrToLng(
                            pckFctCh.xsdTypeEqivElm.selectSingleNode("ancestor-or-self::*[@length[.!='0']][1]"), "length")
                        If intCharsLenght = 0 Then intCharsLenght = 15
                        If strDataType = "char" Then
                            objElemElm.setAttribute("data", "type:" & strDataType & ";length: " & CStr(intCharsLenght) & ";" & strPtrn)
                        Else
                            objElemElm.setAttribute("data", "type:" & strDataType & ";max-length: " & CStr(intCharsLenght) & ";" & strPtrn)
                        End If
                    End If
                End If

            Case "number", "currency"
                Dim intDigI As Integer
                Dim intDigD As Integer
                'The higher number of digits from the range... wins
                If Not pckFctCh.totalDigitsSet Then
                    ' Only maxExclusive present: it becomes maxInclusive as |value| - 1, so 1000
                    ' gives 999 and therefore 3 integer digits.
                    If pckFctCh.maxExclusiveSet And Not pckFctCh.maxInclusiveSet Then
                        pckFctCh.maxInclusiveSet = True
                        pckFctCh.maxInclusive = CStr(Math.Abs(rpU.ConvertToDouble(pckFctCh.maxExclusive)) - 1)
                    End If
                    If pckFctCh.maxInclusiveSet Then
                        ' The integer digit count is the length of the text before the first dot,
                        ' and the appended "." makes whole numbers count fully; "999.5" gives 3.
                        intDigI = Len(rpU.SubstrBefore(CStr(pckFctCh.maxInclusive) & ".", "."))
                    Else
                        ' Without range facets, the enumeration maxima are used first, then the
                        ' nearest non-zero length attribute.
                        If intDigitsInt > 0 Or intDigitsDec > 0 Then
                            intDigI = intDigitsInt
                        Else
                            intDigI = rpU.ConvAttrToLng(pckFctCh.xsdTypeEqivElm.selectSingleNode("ancestor-or-self::*[@length!=0][1]"), "length")
                        End If
                    End If
                    'Total digits set directly
                Else
                    ' An explicit totalDigits already includes the fraction, so it is removed
                    ' here; totalDigits 7 and fractionDigits 2 give 5 integer digits.
                    intDigI = pckFctCh.totalDigits - pckFctCh.fractionDigits
                End If

                If pckFctCh.fractionDigitsSet Then
                    intDigD = pckFctCh.fractionDigits
                Else
                    If intDigitsInt > 0 Or intDigitsDec > 0 Then
                        intDigD = intDigitsDec
                    Else
                        ' Without fractionDigits or enumerations, the nearest ancestor-or-self
                        ' decimals attribute gives the fraction length.
                        intDigD = rpU.ConvAttrToLng(pckFctCh.xsdTypeEqivElm.selectSingleNode("ancestor-or-self::*[@decimals][1]"), "decimals")
                    End If
                End If

                ' total-digits adds the two parts back together; 5 integer and 2 fraction digits
                ' give "type:number;total-digits:7;fraction-digits:2;".
                objElemElm.setAttribute("data", "type:" & strDataType & ";total-digits:" _
                                        & CStr(intDigI + intDigD) & ";fraction-digits:" & CStr(intDigD) & ";" & strPtrn)

            ' These types carry no size, only the type name and any pattern.
            Case "boolean", "date", "time", "date-time", "key"
                '*** "key" type can be char or numeric type: => "number"... but 'key' typ MUST be allways str (even if it numeric)
                objElemElm.setAttribute("data", "type:" & strDataType & ";" & strPtrn)

        End Select

    End Sub

    ''' <summary>
    ''' Returns the XS equivalent or predefined schema element, its name is at xst:{mappToXs.Template.xsd}mapp-to-xs/xse:*
    ''' </summary>
    ''' <param name="objXsdElement">The element (or att) from XML Schema with type attribute or xs:type attribute.
    ''' If Nothing a Nothing object is returned</param>
    ''' <param name="strTypeAttName">The att that contains the name: 'type' or 'enum-type'. Default 'type'.</param>
    ''' <returns>A MSXML2.IXMLDOMElement or Nothing.</returns>
    Public Function GetPredefinedEquivElm(ByRef objXsdElement As MSXML2.IXMLDOMElement,
                                          Optional ByRef strTypeAttName As String = "") As MSXML2.IXMLDOMElement
        Dim strPrfx As String = "" '**** predef prfx = namespace or native xml data type (just the same)

        Dim strTypeRef As String
        Dim strXsdNmSp As String
        ' Nothing is the result for a missing element, a missing type attribute, or a type outside
        ' the XML Schema namespace.
        GetPredefinedEquivElm = Nothing

        If objXsdElement Is Nothing Then Exit Function
        If strTypeAttName = "" Then strTypeAttName = "type"

        '*** Type Namespace Prefix and Type Name
        '########################################
        If IsDBNull(objXsdElement.getAttribute(strTypeAttName)) Then Exit Function
        '...get name and Namespace
        strTypeRef = Trim(objXsdElement.getAttribute(strTypeAttName))
        ' A prefixed reference such as "xs:string" splits into prefix "xs" and name "string"; an
        ' unprefixed one keeps an empty prefix.
        If InStr(1, strTypeRef, ":") > 0 Then
            strPrfx = rpU.SubstrBefore(strTypeRef, ":")
            strTypeRef = rpU.SubstrAfter(strTypeRef, ":")
        End If

        ' A reference with an empty name, such as "xs:", raises error 195 instead of returning.
        If strTypeRef = "" Then
            Err.Raise(195, "", rpLang("CblvXsdSchema", 6, 8, 1, False, "", False) & strTypeAttName)
        End If


        '*** First chance it is looked int (xml)xsd schema
        '########################################

        strXsdNmSp = GetXsdNmSpName(objXsdElement, False)
        ' "[none]" means no prefix for the XML Schema namespace was found, and it raises error
        ' 191.
        If strXsdNmSp = "[none]" Then
            Err.Raise(191, "", rpLang("CblvXsdSchema", 6, 9, 1, False, "", False))
        End If

        ' Only references in the XML Schema namespace are looked up. An unprefixed name matches
        ' when that namespace's prefix is also empty, and any other prefix leaves the result
        ' Nothing.
        If strXsdNmSp = strPrfx Then
            ' The first xse element with that local name anywhere in the equivalents document is
            ' returned; if none exists, error 194 is raised.
            GetPredefinedEquivElm = mobjXsEquiv.SelectSingleNode("//xse:" & strTypeRef & "")
            If GetPredefinedEquivElm Is Nothing Then
                Err.Raise(194, "", rpLang("CblvXsdSchema", 6, 10, 1, False, "", False))
            End If
        End If

    End Function

    ''' <summary>
    ''' Gives objTypeElm a numeric frp-id the first time it is met, taking the next mlngIdCounter
    ''' value. On a later visit, it looks for an ancestor-or-self of the context segment carrying
    ''' the same id, which marks recursive nesting. Each such nesting raises frp-level by one until
    ''' SyntaxNamesXsdRecsLevel is reached, and then recursRestrt is set; with a limit of 2, an
    ''' ancestor at level 1 lets the type go to level 2, and an ancestor at level 2 stops it.
    ''' </summary>
    Private Sub SolveUsingRootTypeNd(ByRef objTypeElm As MSXML2.IXMLDOMElement,
                                     ByRef objContextSegmElm As MSXML2.IXMLDOMElement,
                                     ByRef pckSpecf As segmentProps)
        Dim objAncestorElm As MSXML2.IXMLDOMElement

        pckSpecf.frpId = rpU.ConvAttrToLng(objTypeElm, "frp-id")
        If pckSpecf.frpId = 0 Then
            mlngIdCounter = mlngIdCounter + 1
            objTypeElm.setAttribute("frp-id", CStr(mlngIdCounter))
            pckSpecf.frpId = mlngIdCounter
        Else
            If Not mblnForProtocol Then
                ' The recursion check is skipped for protocol output, where only rootType is
                ' needed.
                objAncestorElm = objContextSegmElm.selectSingleNode("ancestor-or-self::*[@frp-id=" & CStr(pckSpecf.frpId) & "]")
                If objAncestorElm IsNot Nothing Then
                    If rpSettings.AppSettings.SyntaxNamesXsdRecsLevel > rpU.ConvAttrToLngLng(objAncestorElm, "frp-level") Then
                        objTypeElm.setAttribute("frp-level", CStr(rpU.ConvAttrToLngLng(objAncestorElm, "frp-level") + 1))
                    Else
                        pckSpecf.recursRestrt = True
                    End If
                End If
            End If
        End If

        ' For protocol output, rootType combines id and name; id 3 for a type named "Address"
        ' gives "t3-Address".
        If mblnForProtocol Then pckSpecf.rootType = "t" & CStr(pckSpecf.frpId) & "-" & objTypeElm.getAttribute("name")
    End Sub

    ''' <summary>
    ''' Returns False without touching any counter when LoadXsEquivalents fails. Passing True keeps
    ''' mlngIdCounter running, so new frp-id values carry on from those already issued.
    ''' </summary>
    Private Function InitParsing(Optional ByVal blnSkipTypeCounterReset As Boolean = False) As Boolean
        If Not LoadXsEquivalents() Then Exit Function

        mlngGrCounter = 0
        mintCpxCnt = 0
        If Not blnSkipTypeCounterReset Then mlngIdCounter = 0

        InitParsing = True
    End Function

    ''' <summary>
    ''' Just to carry out the processes of <xsd:schema targetNamespace="">
    ''' </summary>
    ''' <param name="strAppName">As per mapp-to-cv/@application NIEF name.  </param>
    ''' <param name="strElemType">As per mapp-to-cv/{@document} - Type Element Name </param>
    ''' <param name="objMappToAppElm">mapp-to-app element form the corresponding tmap (appGen.. Map). Leave it as Nothing if @NiefName  is provided</param>
    ''' <remarks>Used when reserved names are needed to be determined 1st</remarks>
    Private Function LoadMainSchema(ByRef strAppName As String,
        ByRef strElemType As String,
        ByRef objMappToAppElm As MSXML2.IXMLDOMElement,
        Optional ByVal strFileName As String = "") As Boolean

        '########################################################################

        Const mstrThisProcName As String = "LoadMainSchema"
        Dim vErrDesc As String


        ' Target namespace fields and mblnWasAnyI are cleared first, so an early exit leaves none
        ' of the previous schema's values.
        mstrMainTgtNsNm = ""
        mstrMainTgtNS = ""
        mstrMainTgtNsNmCustm = ""
        mblnWasAnyI = False


        ' Application and document names are only needed when no schema is loaded yet. The missing
        ' ones come from the mapp-to-app element's application and document attributes, and
        ' because the parameters are ByRef, the caller receives them.
        If Not mobjXsdMain.Loaded Then
            If strAppName = "" Or strElemType = "" Then
                If objMappToAppElm Is Nothing Then

                    vErrDesc = rpLang("CblvXsdSchema", 6, 11, 1, False, "", False)
                    GoTo mhError
                End If
                strAppName = Trim(rpU.GetAttribute(objMappToAppElm, "application"))
                strElemType = Trim(rpU.GetAttribute(objMappToAppElm, "document"))
                ' The element must really be mapp-to-app and must supply both names; otherwise the
                ' error path runs.
                If Not objMappToAppElm.baseName = "mapp-to-app" Or strAppName = "" Or strElemType = "" Then
                    vErrDesc = rpLang("CblvXsdSchema", 7, 1, 1, False, "", False)
                    GoTo mhError
                End If
            End If
        End If


        ' Without an explicit file, settings resolve the name from the key "application:document".
        If strFileName = "" Then strFileName = rpSettings.AppSettings.GetAppTypeFileName(strAppName & ":" & strElemType)

        ' The loaded schema is reused only when the file name matches and the last folder segment
        ' equals the application name (case-insensitive); otherwise it is reloaded.
        If Not mobjXsdMain.Loaded Or mobjXsdMain.FileName <> strFileName Or
            rpU.SubstrAfterLast(mobjXsdMain.Folder, "\") <> strAppName Then

            If Not mobjXsdMain.Load("input-app-schema", strAppName, strElemType, 0, strFileName, False, False) Then
                vErrDesc = mobjXsdMain.RpError.Description
                GoTo mhError
            End If
        End If

        mstrAppDocType = strElemType
        mstrAppName = strAppName


        mstrMainTgtNS = rpU.GetAttribute(mobjXsdMain.DocumentElement, "targetNamespace")
        mstrMainTgtNsNm = GetNameSpaceName(mstrMainTgtNS, Nothing, False, True)

        '#### An absolute must
        If mstrMainTgtNsNm = "[none]" And mstrMainTgtNS <> "" Then
            ' A non-empty target namespace without a known name returns False.
            Exit Function
        End If

        '############################################
        'configure classes and variables for includes
        SetXsdSelectionPrefix(mobjXsdMain.DOM, False)
        ' The import DOM is loaded synchronously and queried with XPath. It is reset to an empty
        ' container that declares the xsd prefix, which drops schemas imported by an earlier call.
        mobjXsdImpt.async = False
        mobjXsdImpt.setProperty("SelectionLanguage", "XPath")

        mobjXsdImpt.loadXML("<?xml version='1.0' encoding='utf-8'?>" _
                                   & "<imported-schemas xmlns:xsd='" & rpData.NsXsd & "'/>")

        SetXsdSelectionPrefix(mobjXsdImpt, False)
        ' The list is taken from the container that PutInNextSchemas then fills.
        mobjXsdImptNdL = mobjXsdImpt.selectNodes("/*/xsd:schema")
        '(If there are any, put on the namespace DOM array: mobjXsdImpt.
        If Not PutInNextSchemas(mobjXsdMain.DOM, "include", "", False) Then Exit Function
        If Not PutInNextSchemas(mobjXsdMain.DOM, "", "", False) Then Exit Function

        LoadMainSchema = True
        On Error GoTo 0
        Exit Function
' Every failure routed here records class, procedure, number 139 and a message naming
' application/document, the specific reason and any pending Err text, then returns False.
mhError:
        With mobjError
            .ClassName = "CblvXsdSchema"
            .Description = rpLang("CblvXsdSchema", 7, 3, 1, False, "", False) + strAppName + "/" + strElemType + rpLang("CblvXsdSchema", 7, 3, 2, False, "", False) & vErrDesc & Err.Description
            .Number = 139
            .ProcedureName = mstrThisProcName
        End With
    End Function

#End Region
End Class
