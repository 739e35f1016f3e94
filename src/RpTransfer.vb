''' <summary>
''' Globální obsahy tříd, jazyk, standardní chyby a XSLT transformace celého programu.
''' </summary>
Public Module RpTransfer
    Private Const NO_LANG_AVAIL = "Text is not available in current language. "
    '
    '   Typy application serveru (CDatClient.FxnServerType): 3 - FSS; 2 - Marshaller; 1 - solve.asp
    '
    Friend Const glbFxnClient As Short = 1
    Friend Const glbFxnMarshaller As Short = 2
    Friend Const glbFxnServer As Short = 3
    '
    '   Globální obsahy tříd
    '
    Friend rpU As New CReplicUtilities
    Friend rXdU As New CReplicXdsUtilities
    Friend rDdU As New CReplicDadUtilities
    Friend rpData As New CBlvData
    Friend rpSettings As New CblvSettings
    Friend rpFrmLdr As New frmLoader
    Friend rpUpdater As New CdatUpdater
    ' Master běžícího kroku (přiřazuje se při jeho vytvoření)
    Friend rpCompleting As CblvCmpMaster
    Friend rpCreatingPgs As CblvCrpMaster
    Friend rpCreatingDADs As CblvCrdMaster
    '
    '   Výčty
    '
    '''<summary>The customer instance subtype (CdatAppSets.BasicCustomerInstanceTypeNo)</summary>
    Friend Enum DatCustomerInstanceType
        DEV = 0
        CODE = 1
        TEST = 2
        PRE = 3
        PROD = 4
        SPEC = 5
        OTHER = 6
    End Enum
    '''<summary>Slots of frmXdsDesigner.SetTimeout / RunTimeoutedAction</summary>
    Friend Enum EnumTimerAction
        dsdDestroyDefPage = 8
    End Enum
    Friend Enum eErrors
        ' 1000: the source is not completed yet; cleared by the caller, not a failure
        EmptyRequiredResult = 1000
        SegmentNotCompleted = 1001
    End Enum
    '''<summary>Part of a language text (rpLang intPart)</summary>
    Friend Enum eLngComponent
        eMsg_ReplicManager = 1
    End Enum
    '''<summary>CDatClient.FxnServerType; the intranet runs on the marshaller</summary>
    Friend Enum eServerType
        _SvtIntranet = glbFxnMarshaller
    End Enum
    Friend Enum mo_error
        mode_error_ADO = 3001
    End Enum
    '
    '   Klávesy VB6 (frmXdsDesigner)
    '
    Friend Const vbKeyBack As Keys = Keys.Back
    Friend Const vbKeyReturn As Keys = Keys.Return
    Friend Const vbKeyShift As Keys = Keys.ShiftKey
    Friend Const vbKeyControl As Keys = Keys.ControlKey
    Friend Const vbKeyEscape As Keys = Keys.Escape
    Friend Const vbKeySpace As Keys = Keys.Space
    Friend Const vbKeyPageUp As Keys = Keys.PageUp
    Friend Const vbKeyPageDown As Keys = Keys.PageDown
    Friend Const vbKeyEnd As Keys = Keys.End
    Friend Const vbKeyHome As Keys = Keys.Home
    Friend Const vbKeyLeft As Keys = Keys.Left
    Friend Const vbKeyUp As Keys = Keys.Up
    Friend Const vbKeyRight As Keys = Keys.Right
    Friend Const vbKeyDown As Keys = Keys.Down
    Friend Const vbKeyDelete As Keys = Keys.Delete
    Friend Const vbKeyB As Keys = Keys.B
    Friend Const vbKeyF As Keys = Keys.F
    Friend Const vbKeyH As Keys = Keys.H
    Friend Const vbKeyJ As Keys = Keys.J
    Friend Const vbKeyO As Keys = Keys.O
    Friend Const vbKeyP As Keys = Keys.P
    Friend Const vbKeyS As Keys = Keys.S
    Friend Const vbKeyF1 As Keys = Keys.F1
    Friend Const vbKeyF12 As Keys = Keys.F12
    Friend Const vbCtrlMask As Short = 2
    Friend Const vbAltMask As Short = 4
    '
    '   Jazyk
    '
    ''' <summary>
    ''' Text ze zdroje v aktuálním jazyce (file/group/item/@part-n), s kódem jazyka strLangCode
    ''' z webových textů jazyka. Bez načteného jazyka vrátí náhradní text, s blnEmptyIfNoText "".
    ''' </summary>
    Friend Function rpLang(ByVal strFile As String, ByVal intGroup As Short, ByVal intItem As Short, Optional ByVal intPart As Short = 1, Optional ByVal blnNoTextIfMissing As Boolean = False, Optional ByVal strLangCode As String = "", Optional ByVal blnEmptyIfNoText As Boolean = False) As String
        Dim objLangElm As MSXML2.IXMLDOMElement
        Try
            If strLangCode = "" Then
                objLangElm = rpSettings.LangElem
            Else
                objLangElm = rpU.LangDynFile(strLangCode).DocumentElement
            End If
            ' A missing node yields Nothing, so getAttribute throws and the Catch supplies the fallback.
            Dim objItem As MSXML2.IXMLDOMElement = objLangElm.selectSingleNode("file[@name='" & strFile & "']/group[@no=" & intGroup & "]/item[@no=" & intItem & "]")
            rpLang = objItem.getAttribute("part-" & intPart)
        Catch eXmlError As Exception
            rpLang = ""
        End Try
        If rpLang = "" And Not (blnNoTextIfMissing Or blnEmptyIfNoText) Then rpLang = NO_LANG_AVAIL
        If blnNoTextIfMissing And rpLang <> "" Then rpLang &= " "
    End Function
    '
    '   Standardní chyby
    '
    Friend Function bdGenerateError(ByVal intNumber As Short, ByVal strDescription As String, ByVal strClassName As String, ByVal strProcedureName As String, ByVal strReference As String) As CError
        Dim objError As New CError
        With objError
            .ClassName = strClassName
            .Description = strDescription
            .Number = intNumber
            .ProcedureName = strProcedureName
            .Reference = strReference
        End With
        Return objError
    End Function
    ''' <summary>Load error: the language text, a line break and the detail given by the caller.</summary>
    Friend Function bdGenerateError001(ByVal strDescription As String) As CError
        Return bdGenerateError(1, rpLang("RpTransfer", 1, 1) & vbCrLf & strDescription, "RpTransfer", "bdGenerateError001", "")
    End Function
    ''' <summary>Save error: the description is given whole by the caller.</summary>
    Friend Function bdGenerateError006(ByVal strDescription As String) As CError
        Return bdGenerateError(6, strDescription, "RpTransfer", "bdGenerateError006", "")
    End Function
    ''' <summary>Interrupted by the user.</summary>
    Friend Function bdGenerateError007() As CError
        Return bdGenerateError(7, rpLang("RpTransfer", 1, 7), "RpTransfer", "bdGenerateError007", "")
    End Function
    '
    '   XSLT a vlastnosti DOM
    '
    Friend Function TransformDom(ByVal objXmlDom As MSXML2.DOMDocument60, ByVal objXslDom As MSXML2.DOMDocument60) As String
        Return objXmlDom.transformNode(objXslDom)
    End Function
    Friend Sub TransformDomToObject(ByVal objXmlDom As MSXML2.DOMDocument60, ByVal objXslDom As MSXML2.DOMDocument60, ByVal objOutDom As MSXML2.DOMDocument60)
        objXmlDom.transformNodeToObject(objXslDom, objOutDom)
    End Sub
    Friend Function TransformElem(ByVal objElem As MSXML2.IXMLDOMNode, ByVal objXslDom As MSXML2.DOMDocument60) As String
        Return objElem.transformNode(objXslDom)
    End Function
    Friend Sub TransformElemToObject(ByVal objElem As MSXML2.IXMLDOMNode, ByVal objXslDom As MSXML2.DOMDocument60, ByVal objOutDom As MSXML2.DOMDocument60)
        objElem.transformNodeToObject(objXslDom, objOutDom)
    End Sub
    ''' <summary>Binds the xsd prefix for XPath queries on a schema DOM.</summary>
    Friend Sub SetXsdDomProperties(ByVal objDom As MSXML2.DOMDocument60, Optional ByVal blnSkipOtherProps As Boolean = False)
        objDom.setProperty("SelectionNamespaces", "xmlns:xsd='" & rpData.NsXsd & "'")
        If blnSkipOtherProps Then Exit Sub
        objDom.setProperty("SelectionLanguage", "XPath")
        SetExternalsDomProps(objDom)
    End Sub
    ''' <summary>Lets a DOM resolve its external references.</summary>
    Friend Sub SetExternalsDomProps(ByVal objDom As MSXML2.DOMDocument60)
        objDom.setProperty("ResolveExternals", True)
    End Sub

End Module
