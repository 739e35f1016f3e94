' Exposes the settings held in the MSXML document mobjXMLAppSets as typed properties. These cover
' layout and number formats for generated HTML pages, the stop-on and syntax switches, and the
' versions section. Getters read the text of one node or attribute, convert it and, for most
' numeric and some string values, replace an empty or out-of-range result with a built-in default.
' Setters write the node back and set Changed, which lets the owning class tell that the document
' was modified. Option Compare Text makes the = and <> string tests here case-insensitive, and the
' two functions at the end return Nothing until mblnLoaded is set.
Option Compare Text

Partial Friend Class CdatAppSets

#Region " Patterns and Pages properties "

    ''' <summary>
    ''' Reads and writes input-char-length under doc-form-details; the getter never returns less
    ''' than 1.
    ''' </summary>
    Public Property PagesInputChatLength() As Short
        Get
            ' Prefixing "0" lets an empty node text convert to 0 instead of failing, and a stored
            ' "12" still reads as 12 because "012" converts to 12. The node must exist, since
            ' selectSingleNode yields Nothing when no node matches and .text would then fail.
            PagesInputChatLength = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/input-char-length").text, Short)
            ' Zero, which is also what an empty node yields, reads as 8: text "" becomes "0",
            ' converts to 0 and is returned as 8.
            If PagesInputChatLength <= 0 Then PagesInputChatLength = 8
        End Get
        Set(ByVal intNewValue As Short)
            ' A negative value is stored as 7, which the getter returns as is because it is above
            ' zero, so Set -3 then Get gives 7 rather than the getter's own fallback of 8. Zero
            ' passes through, is stored as "0" and later reads as 8.
            If intNewValue < 0 Then intNewValue = 7
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/input-char-length").text = _
                            CStr(intNewValue)
            ' Marks the settings as modified through the Changed property, which raises
            ' mblnChanged; the other setters repeat this step after writing.
            Changed = True
        End Set
    End Property
    ''' <summary>
    ''' PagesFieldLength further down reads and writes this same stand-field-length node but falls
    ''' back to 20, where this property falls back to 15, so an empty or zero node reads differently
    ''' through the two.
    ''' </summary>
    Public Property PagesStandFieldLength() As Short
        Get
            PagesStandFieldLength = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/stand-field-length").text, Short)
            If PagesStandFieldLength <= 0 Then PagesStandFieldLength = 15
        End Get
        Set(ByVal intNewValue As Short)
            ' Negative input is stored as 12, and the getter returns 12 unchanged because it is
            ' positive.
            If intNewValue < 0 Then intNewValue = 12
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/stand-field-length").text = _
                            CStr(intNewValue)
            Changed = True
        End Set
    End Property
    Public Property PagesStandTextareaLength() As Short
        Get
            PagesStandTextareaLength = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/stand-textarea-length").text, Short)
            ' Empty or zero text reads as 50, the same value the setter substitutes for a negative
            ' input.
            If PagesStandTextareaLength <= 0 Then PagesStandTextareaLength = 50
        End Get
        Set(ByVal intNewValue As Short)
            If intNewValue < 0 Then intNewValue = 50
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/stand-textarea-length").text = _
                            CStr(intNewValue)
            Changed = True
        End Set
    End Property
    Public Property PagesStandTextareaHeight() As Short
        Get
            PagesStandTextareaHeight = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/stand-textarea-height").text, Short)
            ' Empty or zero height reads as 5 rows, matching the setter's substitute for negative
            ' input.
            If PagesStandTextareaHeight <= 0 Then PagesStandTextareaHeight = 5
        End Get
        Set(ByVal intNewValue As Short)
            If intNewValue < 0 Then intNewValue = 5
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/stand-textarea-height").text = _
                            CStr(intNewValue)
            Changed = True
        End Set
    End Property

    ''' <summary>
    ''' Reads through rpU.GetRootChildNdText with a path that omits the root element name, unlike
    ''' the absolute paths used by the numeric properties above.
    ''' </summary>
    Public Property PagesStandCheckDoubleYes() As String
        Get
            PagesStandCheckDoubleYes = _
                rpU.GetRootChildNdText( _
                mobjXMLAppSets, "html-pages/doc-form-details/stand-checkdouble-yes")
            ' Storing an empty string through the setter therefore reads back as "yes"; any other
            ' text is returned as stored.
            If PagesStandCheckDoubleYes = "" Then PagesStandCheckDoubleYes = "yes"
        End Get
        Set(ByVal strNewValue As String)
            rpU.SetChildNdText(CType( _
                mobjXMLAppSets.selectSingleNode("/*/html-pages/doc-form-details"), MSXML2.IXMLDOMElement), _
                    "stand-checkdouble-yes", strNewValue)
            Changed = True
        End Set
    End Property
    Public Property PagesStandCheckDoubleNo() As String
        Get
            PagesStandCheckDoubleNo = _
                rpU.GetRootChildNdText( _
                mobjXMLAppSets, "html-pages/doc-form-details/stand-checkdouble-no")
            ' Same rule as the yes text: empty text reads as "no".
            If PagesStandCheckDoubleNo = "" Then PagesStandCheckDoubleNo = "no"
        End Get
        Set(ByVal strNewValue As String)
            rpU.SetChildNdText(CType( _
                mobjXMLAppSets.selectSingleNode("/*/html-pages/doc-form-details"), MSXML2.IXMLDOMElement), _
                    "stand-checkdouble-no", strNewValue)
            Changed = True
        End Set
    End Property

    Public Property PagesStandImgSize() As Short
        Get
            PagesStandImgSize = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/stand-img-size").text, Short)
            ' Empty or zero image size reads as 100, which is also what the setter stores for a
            ' negative input.
            If PagesStandImgSize <= 0 Then PagesStandImgSize = 100
        End Get
        Set(ByVal intNewValue As Short)
            If intNewValue < 0 Then intNewValue = 100
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/stand-img-size").text = _
                            CStr(intNewValue)
            Changed = True
        End Set
    End Property
    Public Property PagesThousandSeparator() As String
        Get
            PagesThousandSeparator = rpU.GetRootChildNdText( _
                    mobjXMLAppSets, "html-pages/number-details/thousand-separator")
            ' Only a single-character value is accepted: empty text, or a value such as "..",
            ' reads as one space, while "," or "." is returned as stored.
            If Len(PagesThousandSeparator) <> 1 Then PagesThousandSeparator = " "
        End Get
        Set(ByVal strNewValue As String)
            ' The string is stored unchecked, so a two-character separator stays in the document
            ' even though the getter will report a space for it.
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/number-details/thousand-separator").text = strNewValue
            Changed = True
        End Set
    End Property
    Public Property PagesCurrencyString() As String
        Get
            PagesCurrencyString = rpU.GetRootChildNdText( _
                    mobjXMLAppSets, "html-pages/number-details/currency-string")
            ' Empty currency text reads as "EUR"; the setter stores whatever it is given,
            ' including an empty string.
            If PagesCurrencyString = "" Then PagesCurrencyString = "EUR"
        End Get
        Set(ByVal strNewValue As String)
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/number-details/currency-string").text = strNewValue
            Changed = True
        End Set
    End Property
    Public Property PagesNumberLength() As Short
        Get
            PagesNumberLength = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/number-details/number-length").text, Short)
            ' The test is < 1 rather than <= 0; for a Short the two agree, so an empty or zero
            ' node reads as 10.
            If PagesNumberLength < 1 Then PagesNumberLength = 10
        End Get
        Set(ByVal intNewValue As Short)
            If intNewValue < 0 Then intNewValue = 10
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/number-details/number-length").text = _
                            CStr(intNewValue)
            Changed = True
        End Set
    End Property
    ''' <summary>
    ''' Shares the stand-field-length node with PagesStandFieldLength. A stored 0 reads as 20 here
    ''' and 15 there, any positive value reads the same through both, and writing through either one
    ''' changes what both return.
    ''' </summary>
    Public Property PagesFieldLength() As Short
        Get
            PagesFieldLength = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/stand-field-length").text, Short)
            If PagesFieldLength < 1 Then PagesFieldLength = 20
        End Get
        Set(ByVal intNewValue As Short)
            If intNewValue < 0 Then intNewValue = 20
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/stand-field-length").text = _
                            CStr(intNewValue)
            Changed = True
        End Set
    End Property
    Public Property PagesStandCurrDecimLen() As Short
        Get
            PagesStandCurrDecimLen = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/number-details/stand-currency-decim-len").text, Short)
            ' An empty or zero decimal length reads as 2, so the getter never reports zero
            ' decimals, even after the setter has stored 0.
            If PagesStandCurrDecimLen < 1 Then PagesStandCurrDecimLen = 2
        End Get
        Set(ByVal intNewValue As Short)
            If intNewValue < 0 Then intNewValue = 2
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/number-details/stand-currency-decim-len").text = _
                            CStr(intNewValue)
            Changed = True
        End Set
    End Property
    Public Property PagesLabelCharLength() As Single
        Get
            ' CStr in the setter and this conversion to Single both follow the current culture, so
            ' a value written and read under the same culture round-trips; "0" prefixed to "6.5"
            ' still gives 6.5.
            PagesLabelCharLength = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/label-char-length").text, Single)
            ' Values under 1, such as a stored 0.5, read as 6.5; values from 1 upward, fractional
            ' or not, are returned unchanged.
            If PagesLabelCharLength < 1 Then PagesLabelCharLength = 6.5
        End Get
        Set(ByVal sngNewValue As Single)
            If sngNewValue < 0 Then sngNewValue = 6.5
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/label-char-length").text = _
                            CStr(sngNewValue)
            Changed = True
        End Set
    End Property
    Public Property PagesMaxLabelRows() As Short
        Get
            PagesMaxLabelRows = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/max-label-rows").text, Short)
            ' Empty or zero text reads as 4 rows.
            If PagesMaxLabelRows < 1 Then PagesMaxLabelRows = 4
        End Get
        Set(ByVal intNewValue As Short)
            If intNewValue < 0 Then intNewValue = 4
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/max-label-rows").text = _
                            CStr(intNewValue)
            Changed = True
        End Set
    End Property
    Public Property PagesFirstLabelLength() As Short
        Get
            PagesFirstLabelLength = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/first-label-length").text, Short)
            ' Empty or zero text reads as 80.
            If PagesFirstLabelLength < 1 Then PagesFirstLabelLength = 80
        End Get
        Set(ByVal intNewValue As Short)
            If intNewValue < 0 Then intNewValue = 80
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/first-label-length").text = _
                            CStr(intNewValue)
            Changed = True
        End Set
    End Property
    Public Property PagesMaxDropdownSize() As Short
        Get
            PagesMaxDropdownSize = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/max-drop-down-size").text, Short)
            ' The threshold here is 2, not 1: a stored 1 or 0 both read as 8, so the getter always
            ' reports a size of at least 2.
            If PagesMaxDropdownSize < 2 Then PagesMaxDropdownSize = 8
        End Get
        Set(ByVal intNewValue As Short)
            ' A negative value is stored as 8, but 0 and 1 are stored as given and then read back
            ' as 8.
            If intNewValue < 0 Then intNewValue = 8
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/html-pages/doc-form-details/max-drop-down-size").text = _
                            CStr(intNewValue)
            Changed = True
        End Set
    End Property

    Public Property PagesAutoTxaCharLen() As Short
        Get
            ' Goes through rpU.GetChildNdText with the doc-form-details element as parent and the
            ' child name separately, yet still prefixes the result with "0" before converting to
            ' Short.
            PagesAutoTxaCharLen = _
                CType("0" & rpU.GetChildNdText( _
                    CType( _
                        mobjXMLAppSets.selectSingleNode("/application_settings/html-pages/doc-form-details"), MSXML2.IXMLDOMElement), _
                            "auto-txa-char-len"), Short)
            ' Anything under 1, including the 0 an empty node gives, reads as 1.
            If PagesAutoTxaCharLen < 1 Then PagesAutoTxaCharLen = 1
        End Get
        Set(ByVal sngNewValue As Short)
            ' Negative input is stored as 1, matching the getter's floor; the parameter is a Short
            ' despite its sng prefix.
            If sngNewValue < 0 Then sngNewValue = 1
            rpU.SetChildNdText(CType( _
                mobjXMLAppSets.selectSingleNode("/application_settings/html-pages/doc-form-details"), MSXML2.IXMLDOMElement), _
                    "auto-txa-char-len", CStr(sngNewValue))
            Changed = True
        End Set
    End Property

#End Region

#Region " Syntax properties "

    ' The "stop-on" properties
    ' ------------------------
    Public Property StopOnEmptyBasedon() As Boolean
        Get
            ' Reads the node text directly and hands it to rpU.ConvertToBoolean. The empty-basedon
            ' node must exist, because selectSingleNode yields Nothing when nothing matches. The
            ' stop-on switches have no built-in default, unlike the page settings.
            StopOnEmptyBasedon = rpU.ConvertToBoolean( _
                    mobjXMLAppSets.selectSingleNode( _
                        "/application_settings/stop-on/empty-basedon").text)
        End Get
        Set(ByVal blnNewValue As Boolean)
            ' Stores the text produced by rpU.ConvertFromBoolean, the counterpart of the
            ' conversion the getter applies.
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/stop-on/empty-basedon").text = _
                            rpU.ConvertFromBoolean(blnNewValue)
            Changed = True
        End Set
    End Property
    Public Property StopOnIdOverwriting() As Boolean
        Get
            ' Passes the document element and the two-step path "stop-on/id-overwriting" to
            ' rpU.GetChildNdText, whereas the setter passes the stop-on element and the child name
            ' alone; both address the same node.
            StopOnIdOverwriting = rpU.ConvertToBoolean( _
                rpU.GetChildNdText( _
                        mobjXMLAppSets.documentElement, "stop-on/id-overwriting"))
        End Get
        Set(ByVal blnNewValue As Boolean)
            rpU.SetChildNdText( _
                    CType(mobjXMLAppSets.selectSingleNode("/application_settings/stop-on"), MSXML2.IXMLDOMElement), _
                        "id-overwriting", rpU.ConvertFromBoolean(blnNewValue))
            Changed = True
        End Set
    End Property
    Public Property StopOnErrCumulation() As Boolean
        Get
            ' Same read path as StopOnIdOverwriting, with error-cumulation as the child.
            StopOnErrCumulation = rpU.ConvertToBoolean(rpU.GetChildNdText( _
                    CType( _
                        mobjXMLAppSets.documentElement, MSXML2.IXMLDOMElement), "stop-on/error-cumulation"))
        End Get
        Set(ByVal blnNewValue As Boolean)
            ' The setter finds stop-on by absolute path, so it expects that element under an
            ' application_settings root.
            rpU.SetChildNdText( _
                    CType(mobjXMLAppSets.selectSingleNode("/application_settings/stop-on"), MSXML2.IXMLDOMElement), _
                        "error-cumulation", rpU.ConvertFromBoolean(blnNewValue))
            Changed = True
        End Set
    End Property
    Public Property StopOnInheritMissing() As Boolean
        Get
            StopOnInheritMissing = rpU.ConvertToBoolean(rpU.GetChildNdText( _
                    CType( _
                        mobjXMLAppSets.documentElement, MSXML2.IXMLDOMElement), "stop-on/inherit-missing"))
        End Get
        Set(ByVal blnNewValue As Boolean)
            rpU.SetChildNdText( _
                    CType(mobjXMLAppSets.selectSingleNode("/application_settings/stop-on"), MSXML2.IXMLDOMElement), _
                        "inherit-missing", rpU.ConvertFromBoolean(blnNewValue))
            Changed = True
        End Set
    End Property
    Public Property StopNonSandwichSrc() As Boolean
        Get
            StopNonSandwichSrc = rpU.ConvertToBoolean(rpU.GetChildNdText( _
                    CType( _
                        mobjXMLAppSets.documentElement, MSXML2.IXMLDOMElement), "stop-on/non-sandwich-src"))
        End Get
        Set(ByVal blnNewValue As Boolean)
            rpU.SetChildNdText( _
                    CType(mobjXMLAppSets.selectSingleNode("/application_settings/stop-on"), MSXML2.IXMLDOMElement), _
                        "non-sandwich-src", rpU.ConvertFromBoolean(blnNewValue))
            Changed = True
        End Set
    End Property
    Public Property StopDtwChange() As Boolean
        Get
            StopDtwChange = rpU.ConvertToBoolean(rpU.GetChildNdText( _
                    CType( _
                        mobjXMLAppSets.documentElement, MSXML2.IXMLDOMElement), "stop-on/dtw-change"))
        End Get
        Set(ByVal blnNewValue As Boolean)
            rpU.SetChildNdText( _
                    CType(mobjXMLAppSets.selectSingleNode("/application_settings/stop-on"), MSXML2.IXMLDOMElement), _
                        "dtw-change", rpU.ConvertFromBoolean(blnNewValue))
            Changed = True
        End Set
    End Property
    Public Property StopOnRepBehOnNoneRep() As Boolean
        Get
            StopOnRepBehOnNoneRep = rpU.ConvertToBoolean( _
                rpU.GetChildNdText( _
                    CType( _
                        mobjXMLAppSets.documentElement, MSXML2.IXMLDOMElement), "stop-on/rep-beh-on-none-rep"))
        End Get
        Set(ByVal blnNewValue As Boolean)
            rpU.SetChildNdText( _
                    CType(mobjXMLAppSets.selectSingleNode("/*/stop-on"), MSXML2.IXMLDOMElement), _
                        "rep-beh-on-none-rep", rpU.ConvertFromBoolean(blnNewValue))
            Changed = True
        End Set
    End Property
    Public Property StopOnNonTextOperator() As Boolean
        Get
            ' Here the getter, like the setter, starts at the stop-on element and passes only the
            ' child name.
            StopOnNonTextOperator = rpU.ConvertToBoolean(rpU.GetChildNdText( _
                    CType( _
                        mobjXMLAppSets.selectSingleNode("/application_settings/stop-on"), MSXML2.IXMLDOMElement), _
                            "non-text-operator"))
        End Get
        Set(ByVal blnNewValue As Boolean)
            rpU.SetChildNdText( _
                    CType(mobjXMLAppSets.selectSingleNode("/application_settings/stop-on"), MSXML2.IXMLDOMElement), _
                        "non-text-operator", rpU.ConvertFromBoolean(blnNewValue))
            Changed = True
        End Set
    End Property
    Public Property StopOnUnvalidOrder() As Boolean
        Get
            StopOnUnvalidOrder = rpU.ConvertToBoolean( _
                    mobjXMLAppSets.selectSingleNode( _
                        "/application_settings/stop-on/unvalid-order").text)
        End Get
        Set(ByVal blnNewValue As Boolean)
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/stop-on/unvalid-order").text = _
                            rpU.ConvertFromBoolean(blnNewValue)
            Changed = True
        End Set
    End Property
    Public Property StopOnUnvalidAttSelect() As Boolean
        Get
            ' The property name says AttSelect, but the node it reads and writes is
            ' unvalid-select.
            StopOnUnvalidAttSelect = rpU.ConvertToBoolean( _
                    mobjXMLAppSets.selectSingleNode( _
                        "/application_settings/stop-on/unvalid-select").text)
        End Get
        Set(ByVal blnNewValue As Boolean)
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/stop-on/unvalid-select").text = _
                            rpU.ConvertFromBoolean(blnNewValue)
            Changed = True
        End Set
    End Property
    Public Property StopOnSpecialService() As Boolean
        Get
            StopOnSpecialService = rpU.ConvertToBoolean( _
                    rpU.GetChildNdText( _
                        CType(mobjXMLAppSets.selectSingleNode("/application_settings/stop-on"), MSXML2.IXMLDOMElement), _
                            "special-service"))
        End Get
        Set(ByVal blnNewValue As Boolean)
            rpU.SetChildNdText( _
                    CType(mobjXMLAppSets.selectSingleNode("/application_settings/stop-on"), MSXML2.IXMLDOMElement), _
                        "special-service", rpU.ConvertFromBoolean(blnNewValue))
            Changed = True
        End Set
    End Property
    Public Property StopOnDuplicateSecCode() As Boolean
        Get
            ' Direct node access: duplicate-sec-code must already exist under stop-on for both get
            ' and set.
            StopOnDuplicateSecCode = rpU.ConvertToBoolean( _
                    mobjXMLAppSets.selectSingleNode( _
                        "/application_settings/stop-on/duplicate-sec-code").text)
        End Get
        Set(ByVal blnNewValue As Boolean)
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/stop-on/duplicate-sec-code").text = _
                            rpU.ConvertFromBoolean(blnNewValue)
            Changed = True
        End Set
    End Property
    Public Property StopOnDuplicateShort() As Boolean
        Get
            StopOnDuplicateShort = rpU.ConvertToBoolean( _
                    mobjXMLAppSets.selectSingleNode( _
                        "/application_settings/stop-on/duplicate-short").text)
        End Get
        Set(ByVal blnNewValue As Boolean)
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/stop-on/duplicate-short").text = _
                            rpU.ConvertFromBoolean(blnNewValue)
            Changed = True
        End Set
    End Property

    ' The "syntax/names" properties
    ' -----------------------------
    Public Property SyntaxNamesCapitalLetters() As Boolean
        Get
            ' Reads syntax/names/capital-letters directly, so that node must be present in the
            ' settings document.
            SyntaxNamesCapitalLetters = rpU.ConvertToBoolean( _
                    mobjXMLAppSets.selectSingleNode( _
                        "/application_settings/syntax/names/capital-letters").text)
        End Get
        Set(ByVal blnNewValue As Boolean)
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/syntax/names/capital-letters").text = _
                            rpU.ConvertFromBoolean(blnNewValue)
            Changed = True
        End Set
    End Property
    Public Property SyntaxNamesDashValid() As Boolean
        Get
            ' cannot yet be used
        End Get
        Set(ByVal blnNewValue As Boolean)
            ' cannot yet be used
        End Set
    End Property
    Public Property SyntaxNamesUnderscoreValid() As Boolean
        Get
            SyntaxNamesUnderscoreValid = rpU.ConvertToBoolean( _
                    mobjXMLAppSets.selectSingleNode( _
                        "/application_settings/syntax/names/underscore-valid").text)
        End Get
        Set(ByVal blnNewValue As Boolean)
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/syntax/names/underscore-valid").text = _
                            rpU.ConvertFromBoolean(blnNewValue)
            Changed = True
        End Set
    End Property
    Public Property SyntaxNamesMinLength() As Short
        Get
            ' Empty or zero min-length reads as 2.
            SyntaxNamesMinLength = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                        "/application_settings/syntax/names/min-length").text, Short)
            If SyntaxNamesMinLength <= 0 Then SyntaxNamesMinLength = 2
        End Get
        Set(ByVal intNewValue As Short)
            ' No range check on the way in: 0 is stored and then read back as 2.
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/syntax/names/min-length").text = CStr(intNewValue)
            Changed = True
        End Set
    End Property
    Public Property SyntaxNamesMaxLength() As Short
        Get
            SyntaxNamesMaxLength = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                        "/application_settings/syntax/names/max-length").text, Short)
            ' Empty or zero max-length reads as 255; min and max are read independently, and
            ' neither getter compares them.
            If SyntaxNamesMaxLength <= 0 Then SyntaxNamesMaxLength = 255
        End Get
        Set(ByVal intNewValue As Short)
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/syntax/names/max-length").text = CStr(intNewValue)
            Changed = True
        End Set
    End Property
    Public Property SyntaxNamesXsdRecsLevel() As Short
        Get
            SyntaxNamesXsdRecsLevel = _
                CType("0" & rpU.GetChildNdText( _
                        CType(mobjXMLAppSets.selectSingleNode("/application_settings/syntax/names"),  _
                            MSXML2.IXMLDOMElement), "xsd-recs-level"), Short)
            ' Only negative results are replaced here, so an empty or zero node reads as 0 rather
            ' than 1; the fallback of 1 applies only to a value below zero.
            If SyntaxNamesXsdRecsLevel < 0 Then SyntaxNamesXsdRecsLevel = 1
        End Get
        Set(ByVal sngNewValue As Short)
            ' Written through rpU.SetChildNdText on the names element, with no range check on the
            ' incoming value.
            rpU.SetChildNdText( _
                    CType(mobjXMLAppSets.selectSingleNode("/application_settings/syntax/names"),  _
                        MSXML2.IXMLDOMElement), "xsd-recs-level", CStr(sngNewValue))
            Changed = True
        End Set
    End Property

    ' The "syntax/other" properties
    ' -----------------------------
    Public Property SyntaxOtherStartXdsId() As Integer
        Get
            ' Declared as Integer, not Short, so values beyond 32767 fit; empty or non-positive
            ' text reads as 10000000.
            SyntaxOtherStartXdsId = CType("0" & _
                    mobjXMLAppSets.selectSingleNode( _
                        "/application_settings/syntax/other/start-xds-id").text, Integer)
            If SyntaxOtherStartXdsId <= 0 Then SyntaxOtherStartXdsId = 10000000
        End Get
        Set(ByVal intNewValue As Integer)
            mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/syntax/other/start-xds-id").text = CStr(intNewValue)
            Changed = True
        End Set
    End Property
    Public Property SyntaxOtherIconsBySource() As Boolean
        Get
            SyntaxOtherIconsBySource = rpU.ConvertToBoolean( _
                                            rpU.GetChildNdText( _
                                                CType( _
                                                mobjXMLAppSets.selectSingleNode("/application_settings/syntax/other"), _
                                                MSXML2.IXMLDOMElement), _
                                                "icons-by-source"))
        End Get
        Set(ByVal blnNewValue As Boolean)
            ' CStr of a Boolean gives "True" or "False", and LCase turns that into "true" or
            ' "false"; the stop-on setters use rpU.ConvertFromBoolean instead.
            rpU.SetChildNdText( _
                CType(mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/syntax/other"), MSXML2.IXMLDOMElement), _
                        "icons-by-source", LCase(CStr(blnNewValue)))
            Changed = True
        End Set
    End Property
    Public Property SyntaxOtherDynamicIcons() As Boolean
        Get
            SyntaxOtherDynamicIcons = rpU.ConvertToBoolean( _
                                            rpU.GetChildNdText( _
                                                CType( _
                                                mobjXMLAppSets.selectSingleNode("/application_settings/syntax/other"), _
                                                MSXML2.IXMLDOMElement), _
                                                "dynamic-icons"))
        End Get
        Set(ByVal blnNewValue As Boolean)
            ' Stored in the same lowercase "true"/"false" form as icons-by-source, then read back
            ' through rpU.ConvertToBoolean.
            rpU.SetChildNdText( _
                CType(mobjXMLAppSets.selectSingleNode( _
                    "/application_settings/syntax/other"), MSXML2.IXMLDOMElement), _
                        "dynamic-icons", LCase(CStr(blnNewValue)))
            Changed = True
        End Set
    End Property

#End Region

#Region " Versions section properties "

    Public ReadOnly Property ApplicationNdList() As MSXML2.IXMLDOMNodeList
        Get
            ApplicationNdList = Nothing
            If Not mblnLoaded Then Exit Property
            ' Lists the children named application of AppTypeElem; before loading the property
            ' returns Nothing, so callers must test for Nothing before using the list.
            ApplicationNdList = AppTypeElem.selectNodes("application")
        End Get
    End Property

    Public Property VersionsViewOnlyLast() As Boolean
        Get
            ' True only when the view-only-last attribute of the versions element equals "true".
            ' Option Compare Text makes the match case-insensitive, so "TRUE" also counts, and any
            ' other value gives False.
            VersionsViewOnlyLast = (rpU.GetChildAttrText( _
                                        mobjXMLAppSets.documentElement, _
                                            "versions", "view-only-last") = "true")
        End Get
        Set(ByVal blnNewValue As Boolean)
            ' IIf returns an Object, so CStr turns the chosen "true" or "false" back into a string
            ' for rpU.SetChildAndAttr.
            rpU.SetChildAndAttr( _
                    mobjXMLAppSets.documentElement, _
                        "versions", "view-only-last", CStr(IIf(blnNewValue, "true", "false")))
            Changed = True
        End Set
    End Property
    Public ReadOnly Property VersionsList() As MSXML2.IXMLDOMNodeList
        Get
            ' Uses an absolute path, so only version elements under an application_settings root
            ' are listed.
            VersionsList = mobjXMLAppSets.selectNodes("/application_settings/versions/version")
        End Get
    End Property
    Public ReadOnly Property AtTheFirstVersion() As Boolean
        Get
            ' Checks only for a second version element: with no version or a single one the result
            ' is True, and with two or more the property value is never assigned and stays False.
            If mobjXMLAppSets.selectSingleNode("/application_settings/versions/version[2]") Is Nothing Then
                AtTheFirstVersion = True
            End If
        End Get
    End Property
    Public Property VersionsCloned() As Boolean
        Get
            ' Same case-insensitive "true" test as VersionsViewOnlyLast, applied to the cloned
            ' attribute.
            VersionsCloned = (rpU.GetChildAttrText( _
                                    mobjXMLAppSets.documentElement, _
                                        "versions", "cloned") = "true")
        End Get
        Set(ByVal blnNewValue As Boolean)
            rpU.SetChildAndAttr( _
                    mobjXMLAppSets.documentElement, _
                        "versions", "cloned", CStr(IIf(blnNewValue, "true", "false")))
            Changed = True
        End Set
    End Property
    Public Property VersionsClonedXds() As String
        Get
            ' Returned as stored, with no default; the setter likewise writes the string
            ' unchanged.
            VersionsClonedXds = rpU.GetChildAttrText( _
                                    mobjXMLAppSets.documentElement, _
                                        "versions", "cloned-xds")
        End Get
        Set(ByVal strNewValue As String)
            rpU.SetChildAndAttr( _
                    mobjXMLAppSets.documentElement, _
                        "versions", "cloned-xds", strNewValue)
            Changed = True
        End Set
    End Property

    Public ReadOnly Property VersionsClonedAttNd() As MSXML2.IXMLDOMNode
        Get
            ' the following test (and setting) is here just to make sure that the
            ' "cloned" attribute exists
            rpU.SetChildAndAttr( _
                mobjXMLAppSets.documentElement, _
                    "versions", "cloned", CStr(IIf(VersionsCloned, "true", "false")))
            ' The attribute node belongs to the document itself, so assigning its value changes
            ' the settings without a setter and without setting Changed; the write just above also
            ' leaves Changed untouched.
            VersionsClonedAttNd = mobjXMLAppSets.selectSingleNode("/*/versions/@cloned")
        End Get
    End Property
    Public ReadOnly Property VersionsCount() As Short
        Get
            ' CShort raises an OverflowException if more than 32767 version elements are present;
            ' otherwise the count matches VersionsList.length.
            VersionsCount = CShort(mobjXMLAppSets.selectNodes("/application_settings/versions/version").length)
        End Get
    End Property

#End Region

#Region " Commun properties for classes "
    Public Property Changed() As Boolean
        Get
            ' Either flag makes this True, so a pending style change counts as a change even when
            ' no setter in this file has run.
            Changed = mblnChanged Or mblnStylesChgd
        End Get
        Set(ByVal NewValue As Boolean)
            ' Assigning True raises only mblnChanged, while assigning False clears both flags, so
            ' False is the one value through which this property resets mblnStylesChgd.
            mblnChanged = NewValue
            If Not NewValue Then
                mblnStylesChgd = NewValue
            End If
        End Set
    End Property
    Public ReadOnly Property DocumentElement() As MSXML2.IXMLDOMElement
        Get
            ' Changes made through the returned element modify the settings document without
            ' setting Changed.
            DocumentElement = mobjXMLAppSets.documentElement
        End Get
    End Property
    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property

#End Region

#Region " Get Element properties "

    ' method GetAppTypesTypeNdLst returns the "document" attribute node list of an application's types
    ' Note: the application name must be provided as parameters of the method
    ' version older than the 03010 use the "application" node list with "name" attribute
    Public Function GetAppTypesTypeNdLst(ByRef strForAppName As String) As MSXML2.IXMLDOMNodeList
        GetAppTypesTypeNdLst = Nothing
        If Not mblnLoaded Then Exit Function
        ' For strForAppName "Shop" the query is type[@application='Shop']/@document[.!=''], which
        ' returns the document attribute nodes of that application's type elements and skips empty
        ' ones. The name sits inside single quotes, so it must not contain a single quote.
        GetAppTypesTypeNdLst = AppTypeElem.selectNodes("type[@application='" & _
                        strForAppName & "']/@document[.!='']")
    End Function

    ' method GetAppTypeNdLst returns the  node list of an application documents
    ' Note: the application name must be provided as parameters of the method
    ' version older than the 03010 use the "application" node list with "name" attribute
    Public Function GetAppTypeNdLst(ByRef strForAppName As String) As MSXML2.IXMLDOMNodeList
        GetAppTypeNdLst = Nothing
        If Not mblnLoaded Then Exit Function
        ' Same filter, but the predicate keeps the type elements themselves: for "Shop" the query
        ' is type[@application='Shop' and @document[.!='']], giving each type element of that
        ' application whose document attribute is non-empty.
        GetAppTypeNdLst = AppTypeElem.selectNodes("type[@application='" & _
                        strForAppName & "' and @document[.!='']]")
    End Function

#End Region

End Class
