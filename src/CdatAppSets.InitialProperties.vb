Option Compare Text

Partial Friend Class CdatAppSets

#Region " Properties vars"

#Region "Initial properties"

#Region " Initial properties  --  Concept settings  --  Element"

#End Region

#End Region

#End Region

#Region " ... properties"

#Region " Initial properties"

#Region "Concept settings"

#Region " Element"

    ''' <summary>
    ''' Default description text for new text items. An empty or unreadable node falls back to
    ''' localized text.
    ''' </summary>
    Public Property InitTextDesc() As String
        Get

            'get value, when node is not present, get CdatAppSets "desc" attribut text
            On Error Resume Next
            ' A failure in the lookup is swallowed and leaves the result empty, so the localized
            ' fallback below applies.
            InitTextDesc = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/text/desc")
            On Error GoTo 0
            ' This is the same localized lookup as the element, area, action and document desc
            ' defaults, so all of them fall back to one shared text.
            If InitTextDesc = "" Then InitTextDesc = rpLang("CdatAppSets", 1, 8, 1, False, "", False)

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present, else throws ERR, when name changed by user and config file is being created
            On Error Resume Next
            ' Errors are suppressed, so a missing node means the value is silently dropped while
            ' Changed is still set below.
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/text/desc").text = Value
            On Error GoTo 0

            ' Runs whether or not the write above succeeded.
            Changed = True

        End Set
    End Property

    Public Property InitElemConcept() As String
        Get

            'get value, when node is not present, return default value
            InitElemConcept = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/concept")
            ' A missing node and empty text both map to the default. An empty value written
            ' through the setter therefore reads back as "block". The same holds for every
            ' property with a literal default.
            If InitElemConcept = "" Then InitElemConcept = "block"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/concept").text = Value
            ' Reached only when the write succeeded. There is no error handler here, so a missing
            ' node raises before the flag is set.
            Changed = True

        End Set
    End Property
    Public Property InitElemDType() As String
        Get

            'get value, when node is not present, return default value
            InitElemDType = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/d-type")
            If InitElemDType = "" Then InitElemDType = "type:varchar;"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/d-type").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemFType() As String
        Get

            'get value, when node is not present, return default value
            InitElemFType = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/f-type")
            If InitElemFType = "" Then InitElemFType = "type:field;"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/f-type").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemIconChar() As String
        Get

            'get value, when node is not present, return default value
            InitElemIconChar = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/icon-char")
            If InitElemIconChar = "" Then InitElemIconChar = "char.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/icon-char").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemIconVarc() As String
        Get

            'get value, when node is not present, return default value
            InitElemIconVarc = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/icon-varc")
            If InitElemIconVarc = "" Then InitElemIconVarc = "varc.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/icon-varc").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemIconText() As String
        Get

            'get value, when node is not present, return default value
            InitElemIconText = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/icon-text")
            If InitElemIconText = "" Then InitElemIconText = "text.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/icon-text").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemIconNum() As String
        Get

            'get value, when node is not present, return default value
            InitElemIconNum = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/icon-number")
            If InitElemIconNum = "" Then InitElemIconNum = "num.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/icon-number").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemIconCurr() As String
        Get

            'get value, when node is not present, return default value
            InitElemIconCurr = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/icon-currency")
            If InitElemIconCurr = "" Then InitElemIconCurr = "curr.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/icon-currency").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemIconDate() As String
        Get

            'get value, when node is not present, return default value
            InitElemIconDate = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/icon-date")
            If InitElemIconDate = "" Then InitElemIconDate = "date.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/icon-date").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemIconDrd() As String
        Get
            ' Reads and writes through the parent element with GetChildNdText and SetChildNdText
            ' instead of a full path to the child. InitActionConcept, InitActionTrigger and
            ' InitDocumentToolLevel follow the same pattern.
            With rpU

                'get value, when node is not present, return default value
                InitElemIconDrd = .GetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element"), MSXML2.IXMLDOMElement), "icon-drd")
                If InitElemIconDrd = "" Then InitElemIconDrd = "drd.png"

            End With
        End Get
        Set(ByVal Value As String)
            With rpU

                'set value no matter that node is present
                .SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element"), MSXML2.IXMLDOMElement), "icon-drd", Value)
                Changed = True

            End With
        End Set
    End Property
    Public Property InitElemIconTime() As String
        Get

            'get value, when node is not present, return default value
            InitElemIconTime = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/icon-time")
            If InitElemIconTime = "" Then InitElemIconTime = "time.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/icon-time").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemIconOpt() As String
        Get

            'get value, when node is not present, return default value
            InitElemIconOpt = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/icon-option")
            If InitElemIconOpt = "" Then InitElemIconOpt = "opt.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/icon-option").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemIconImg() As String
        Get

            'get value, when node is not present, return default value
            InitElemIconImg = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/icon-image")
            If InitElemIconImg = "" Then InitElemIconImg = "element-img.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/icon-image").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemIconFile() As String
        Get

            'get value, when node is not present, return default value
            InitElemIconFile = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/icon-file")
            If InitElemIconFile = "" Then InitElemIconFile = "element-file.png"

        End Get
        Set(ByVal Value As String)

            Changed = True

        End Set
    End Property
    Public Property InitElemDatNullable() As Boolean 'vbCrLf & "To indicate that NULL is allowed for element during builing of physical database."
        Get

            'get value
            InitElemDatNullable = rpU.ConvStrToBln(rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/data-nullable"))

        End Get
        Set(ByVal Value As Boolean)

            'set value
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/*/initial-properties/element"), MSXML2.IXMLDOMElement), "data-nullable", IIf(Value, "true", "false"))
            Changed = True

        End Set
    End Property
    ''' <summary>
    ''' No default is applied, so a missing or empty node yields "".
    ''' </summary>
    Public Property InitElemRepBeh() As String
        Get

            'get value, when node is not present, report no error
            InitElemRepBeh = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/repeat-beh")

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/repeat-beh").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemStdCharLen() As Short
        Get

            'get value, when node is not present or contains non-positive number, return default value
            InitElemStdCharLen = CShort("0" & mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/stand-char-len").text)
            ' Zero from an empty node is raised to 1, so the length read back is always at least
            ' 1. The same rule holds for the other three stand-*-len properties.
            If InitElemStdCharLen < 1 Then InitElemStdCharLen = 1

        End Get
        Set(ByVal Value As Short)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/stand-char-len").text = CStr(Value)
            Changed = True

        End Set
    End Property
    Public Property InitElemStdNumbLen() As Short
        Get

            'get value, when node is not present or contains non-positive number, return default value
            InitElemStdNumbLen = CShort("0" & mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/stand-numb-len").text)
            If InitElemStdNumbLen < 1 Then InitElemStdNumbLen = 1

        End Get
        Set(ByVal Value As Short)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/stand-numb-len").text = CStr(Value)
            Changed = True

        End Set
    End Property
    Public Property InitElemStdTextLen() As Short
        Get

            'get value, when node is not present or contains non-positive number, return default value
            InitElemStdTextLen = CShort("0" & mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/stand-text-len").text)
            If InitElemStdTextLen < 1 Then InitElemStdTextLen = 1

        End Get
        Set(ByVal Value As Short)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/stand-text-len").text = CStr(Value)
            Changed = True

        End Set
    End Property
    Public Property InitElemStdVarcLen() As Short
        Get

            'get value, when node is not present or contains non-positive number, return default value
            InitElemStdVarcLen = CShort("0" & mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/stand-varc-len").text)
            If InitElemStdVarcLen < 1 Then InitElemStdVarcLen = 1

        End Get
        Set(ByVal Value As Short)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/stand-varc-len").text = CStr(Value)
            Changed = True

        End Set
    End Property
    Public Property InitElemStyle() As String
        Get

            'get value, when node is not present, return default value
            InitElemStyle = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/style")
            If InitElemStyle = "" Then InitElemStyle = "element"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/style").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitElemStyleOfLabel() As String
        Get

            'get value, when node is not present, return default value
            InitElemStyleOfLabel = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/style-of-label")
            If InitElemStyleOfLabel = "" Then InitElemStyleOfLabel = "element_label"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/style-of-label").text = Value
            Changed = True

        End Set
    End Property
    ''' <summary>
    ''' Default description for new elements. Uses the same error suppression and localized fallback
    ''' as InitTextDesc.
    ''' </summary>
    Public Property InitElemDesc() As String
        Get

            'get value, when node is not present, get CdatAppSets "desc" attribut text
            On Error Resume Next
            InitElemDesc = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/element/desc")
            On Error GoTo 0
            If InitElemDesc = "" Then InitElemDesc = rpLang("CdatAppSets", 1, 8, 1, False, "", False)

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present, else throws ERR, when name changed by user and config file is being created
            On Error Resume Next
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/element/desc").text = Value
            On Error GoTo 0

            Changed = True

        End Set
    End Property

#End Region

#Region " Area"

    Public Property InitAreaConcept() As String
        Get

            'get value, when node is not present, return default value
            InitAreaConcept = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/area/concept")
            If InitAreaConcept = "" Then InitAreaConcept = "form"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/area/concept").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitAreaIcon() As String
        Get

            'get value, when node is not present, return default value
            InitAreaIcon = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/area/icon")
            If InitAreaIcon = "" Then InitAreaIcon = "area.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/area/icon").text = Value
            Changed = True

        End Set
    End Property
    ''' <summary>
    ''' No default is applied, so a missing or empty node yields "".
    ''' </summary>
    Public Property InitAreaRepBeh() As String
        Get

            'get value, when node is not present, report no error
            InitAreaRepBeh = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/area/repeat-beh")

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/area/repeat-beh").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitAreaStyle() As String
        Get

            'get value, when node is not present, return default value
            InitAreaStyle = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/area/style")
            If InitAreaStyle = "" Then InitAreaStyle = "area"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/area/style").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitAreaStyleOfLabel() As String
        Get

            'get value, when node is not present, return default value
            InitAreaStyleOfLabel = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/area/style-of-label")
            If InitAreaStyleOfLabel = "" Then InitAreaStyleOfLabel = "area_label"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/area/style-of-label").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitAreaDesc() As String ' vbCrLf & "Value:" & vbCrLf & "the string that indicates which desc will be attached to newly created area, which usually represents roles joined on that area."
        Get
            'get value, when node is not present, get CdatAppSets "desc" attribut text
            On Error Resume Next
            InitAreaDesc = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/area/desc")
            On Error GoTo 0
            If InitAreaDesc = "" Then InitAreaDesc = rpLang("CdatAppSets", 1, 8, 1, False, "", False)

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present, else throws ERR, when name changed by user and config file is being created
            On Error Resume Next
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/area/desc").text = Value
            On Error GoTo 0

            Changed = True
        End Set
    End Property

#End Region

#Region " Action"

    Public Property InitActionIcon() As String
        Get

            'get value, when node is not present, return default value
            InitActionIcon = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/action/icon")
            ' Shares its default icon with InitElemIconText.
            If InitActionIcon = "" Then InitActionIcon = "text.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/action/icon").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitActionConcept() As String
        Get
            With rpU

                'get value, when node is not present, return default value
                InitActionConcept = .GetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/action"), MSXML2.IXMLDOMElement), "concept")
                If InitActionConcept = "" Then InitActionConcept = "inline"

            End With
        End Get
        Set(ByVal Value As String)
            With rpU

                'set value no matter that node is present
                .SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/action"), MSXML2.IXMLDOMElement), "concept", Value)
                Changed = True

            End With
        End Set
    End Property
    Public Property InitActionDesc() As String
        Get

            'get value, when node is not present, get CdatAppSets "desc" attribut text
            On Error Resume Next
            InitActionDesc = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/action/desc")
            On Error GoTo 0
            If InitActionDesc = "" Then InitActionDesc = rpLang("CdatAppSets", 1, 8, 1, False, "", False)

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present, else throws ERR, when name changed by user and config file is being created
            On Error Resume Next
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/action/desc").text = Value
            On Error GoTo 0

            Changed = True
        End Set
    End Property
    Public Property InitActionTrigger() As String
        Get
            With rpU

                'get value, when node is not present, return default value
                InitActionTrigger = .GetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/action"), MSXML2.IXMLDOMElement), "trigger")
                If InitActionTrigger = "" Then InitActionTrigger = "button"

            End With
        End Get
        Set(ByVal Value As String)
            With rpU

                'set value no matter that node is present
                .SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/action"), MSXML2.IXMLDOMElement), "trigger", Value)
                Changed = True

            End With
        End Set
    End Property
#End Region

#Region " Document"

    ''' <summary>
    ''' No default is applied, so a missing or empty node yields "".
    ''' </summary>
    Public Property InitDocumentDadInfo() As String
        Get

            'get value, when node is not present, report no error
            InitDocumentDadInfo = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/document/dad-info")

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/dad-info").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitDocumentConcept() As String
        Get

            'get value, when node is not present, return default value
            InitDocumentConcept = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/document/concept")
            ' Shares its default with InitElemConcept.
            If InitDocumentConcept = "" Then InitDocumentConcept = "block"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/concept").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitDocumentColor() As String
        Get

            'get value, when node is not present, return default value
            InitDocumentColor = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/document/color")
            If InitDocumentColor = "" Then InitDocumentColor = "blue"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/color").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitDocumentGroup() As String
        Get

            'get value, when node is not present, return default value
            InitDocumentGroup = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/document/group")
            ' The fallback uses a different localized entry from the desc properties.
            If InitDocumentGroup = "" Then InitDocumentGroup = rpLang("CdatAppSets", 1, 7, 1, False, "", False)

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/group").text = Value
            Changed = True

        End Set
    End Property
    ''' <summary>
    ''' Reads .text directly, so the hdm node must exist. A missing node raises here instead of
    ''' producing a value.
    ''' </summary>
    Public Property InitDocumentHDM() As Boolean
        Get

            'get value, when node is not present, report no error
            InitDocumentHDM = rpU.ConvertToBoolean(mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/hdm").text)

        End Get
        Set(ByVal Value As Boolean)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/hdm").text = rpU.ConvertFromBoolean(Value)
            Changed = True

        End Set
    End Property
    Public Property InitDocumentIcon() As String
        Get

            'get value, when node is not present, return default value
            InitDocumentIcon = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/document/icon")
            If InitDocumentIcon = "" Then InitDocumentIcon = "document.png"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/icon").text = Value
            Changed = True

        End Set
    End Property
    ''' <summary>
    ''' Reads .text directly, so the gappy node must exist. A missing node raises here instead of
    ''' producing a value.
    ''' </summary>
    Public Property InitDocumentGappy() As Boolean
        Get

            'get value, when node is not present, report no error
            InitDocumentGappy = rpU.ConvertToBoolean(mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/gappy").text)

        End Get
        Set(ByVal Value As Boolean)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/gappy").text = rpU.ConvertFromBoolean(Value)
            Changed = True

        End Set
    End Property
    Public Property InitDocumentSecrecyLev() As String
        Get

            'get value, when node is not present, return default value
            InitDocumentSecrecyLev = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/document/secrecy-lev")
            ' The level is kept as text, and the default is the string "1".
            If InitDocumentSecrecyLev = "" Then InitDocumentSecrecyLev = "1"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/secrecy-lev").text = Value
            Changed = True

        End Set
    End Property
    ''' <summary>
    ''' No default is applied, so a missing or empty node yields "".
    ''' </summary>
    Public Property InitDocumentSection() As String
        Get

            'get value, when node is not present, report no error
            InitDocumentSection = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/document/section")

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/section").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitDocumentStyle() As String
        Get

            'get value, when node is not present, return default value
            InitDocumentStyle = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/document/style")
            If InitDocumentStyle = "" Then InitDocumentStyle = "document"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/style").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitDocumentStyleOfLabel() As String
        Get

            'get value, when node is not present, return default value
            InitDocumentStyleOfLabel = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/document/style-of-label")
            If InitDocumentStyleOfLabel = "" Then InitDocumentStyleOfLabel = "document_label"

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/style-of-label").text = Value
            Changed = True

        End Set
    End Property
    Public Property InitDocumentDesc() As String
        Get

            'get value, when node is not present, get CdatAppSets "desc" attribut text
            On Error Resume Next
            InitDocumentDesc = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/document/desc")
            On Error GoTo 0
            If InitDocumentDesc = "" Then InitDocumentDesc = rpLang("CdatAppSets", 1, 8, 1, False, "", False)

        End Get
        Set(ByVal Value As String)

            'set value no matter that node is present, else throws ERR, when name changed by user and config file is being created
            On Error Resume Next
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document/desc").text = Value
            On Error GoTo 0

            Changed = True

        End Set
    End Property
    Public Property InitDocumentToolLevel() As String
        Get
            With rpU

                ' Unlike the other helper-based properties, no default is applied to an empty
                ' result.
                InitDocumentToolLevel = .GetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document"), MSXML2.IXMLDOMElement), "tool-level")

            End With
        End Get
        Set(ByVal Value As String)
            With rpU

                .SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/document"), MSXML2.IXMLDOMElement), "tool-level", Value)
                Changed = True

            End With
        End Set
    End Property

#End Region

#End Region

#End Region

#Region "HTML pages"

    Public ReadOnly Property PagesDoNotUseOptimz() As Boolean
        Get
            Return CType(rpU.GetBoolAttr(CType(mobjXMLAppSets.selectSingleNode("/*/html-pages"), MSXML2.IXMLDOMElement), "do-not-use-pages-optimalizator"), Boolean)
        End Get
    End Property
    Public Property PagesFormsWidth() As Short
        Get

            'get value, when node is not present, return default value
            PagesFormsWidth = CShort("0" & rpU.GetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/html-pages/doc-form-details"), MSXML2.IXMLDOMElement), "forms-width"))
            ' Any value below 500 gives 700, not 500. This includes an empty node, which parses as
            ' 0. For example, a stored 450 reads back as 700, while 500 stays 500.
            If PagesFormsWidth < 500 Then PagesFormsWidth = 700

        End Get
        Set(ByVal Value As Short)
            With rpU

                'set value no matter that node is present
                If Value < 0 Then Value = 500
                .SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/html-pages/doc-form-details"), MSXML2.IXMLDOMElement), "forms-width", CStr(Value))
                Changed = True

            End With
        End Set
    End Property

    Public Property PagesMaxVisibleRepeats() As Short
        Get
            'get value, when node is not present, return default value
            PagesMaxVisibleRepeats = CShort("0" & mobjXMLAppSets.selectSingleNode("/application_settings/html-pages/doc-form-details/max-visible-repeats").text)
            ' An empty node parses as 0 and becomes 1. A stored 0, which the setter allows, also
            ' reads back as 1.
            If PagesMaxVisibleRepeats = 0 Then PagesMaxVisibleRepeats = 1
        End Get
        Set(ByVal Value As Short)

            'set value, when node is not present, return default value
            If Value < 0 Then Value = 1
            mobjXMLAppSets.selectSingleNode("/application_settings/html-pages/doc-form-details/max-visible-repeats").text = CStr(Value)
            Changed = True

        End Set
    End Property

    Public Property PagesInputDigitLength() As Short
        Get
            'get value, when node is not present, return default value
            PagesInputDigitLength = CShort("0" & mobjXMLAppSets.selectSingleNode("/application_settings/html-pages/doc-form-details/input-digit-length").text)
            ' Empty text or 0 gives 7. For example, "" becomes "0" and reads as 7.
            If PagesInputDigitLength <= 0 Then PagesInputDigitLength = 7
        End Get
        Set(ByVal Value As Short)

            'set value, when node is not present, return default value
            If Value < 0 Then Value = 7
            mobjXMLAppSets.selectSingleNode("/application_settings/html-pages/doc-form-details/input-digit-length").text = CStr(Value)
            Changed = True

        End Set
    End Property

#End Region

#End Region

End Class
