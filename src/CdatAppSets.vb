Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CdatAppSets
	
  Private mstrFolderAndFile As String
	
	Private mobjStyles As CdatXML
	Private mobjLsvRegs As CdatXML
	Private mobjActSorts As CdatXML
	Private mblnLsvRegsChgd As Boolean
	Private mblnLoaded As Boolean
	Private mblnChanged As Boolean
	Private mobjInfoDom As CdatXML
	
	Public Function SetAsNew() As Boolean
		'Is used when PROTOCOL (document) is created, because
		'document is processed by application_settings too (via default values from exported intra-settings-file in ParseNewProtocol class)
		
		Dim blnSettsSectLoaded As Boolean
		Dim objConfirmXml As New CdatXML
		
		blnSettsSectLoaded = False
    '
    'Try to get application_settings from default system intra-settings
    'Do not load version-list settings from standard default settings file, because
    'it should have new versionGUID - so, we need to load its default settings from intra-settings-file
    If objConfirmXml.Load("est-settings", "", "", 0, "", False, False) Then
      If objConfirmXml.DocumentElement.nodeName = "application_settings" Then
        mobjXMLAppSets = objConfirmXml.DOM
        blnSettsSectLoaded = True
      End If
    End If
		If Not blnSettsSectLoaded Then
			
			'So, app-sets are from intra-file
			mobjXMLAppSets.loadXML("<?xml version='1.0' encoding='utf-8'?>" & "<application_settings>" & "<basic>" & "<customer><name/><division/><address/><web-uri>" & "http:" & "//" & "www.." & "</web-uri></customer>" & "<replicator-folders>" & "<system created='false'/>" & "<app-syst created='false'/>" & "<versions created='false'/>" & "<actions created='false'/>" & "</replicator-folders>" & "<server-folders on-line='true'>" & "<web-root created='true'/>" & "<database created='true'/>" & "<program created='false'/>" & "<ask-before-close-ver>false</ask-before-close-ver>" & "<enforce-password>false</enforce-password>" & "</server-folders>" & "</basic>" & "<versions view-only-last='false' cloned='false'/>" & "<initial-properties>" & "<text>" & "<icon>text.png</icon>" & "<style>text</style>" & "<desc> - nepopsáno - </desc>" & "<concept>inline</concept>" & "</text>" & "<element>" & "<concept>block</concept>" & "<d-type>type:varchar;</d-type>" & "<f-type>type:field;</f-type>" & "<repeat-beh/>" & "<icon-char>element-code.png</icon-char>" & "<icon-varc>element-varc.png</icon-varc>" & "<icon-text>element-text.png</icon-text>" & "<icon-number>element-no.png</icon-number>" & "<icon-currency>element-curr.png</icon-currency>" & "<icon-date>element-date.png</icon-date>" & "<icon-time>element-time.png</icon-time>" & "<icon-option>element-opt.png</icon-option>" & "<icon-image>element-img.png</icon-image>" & "<icon-drd>element-drd.png</icon-drd>" & "<mask/>" & "<stand-char-len>5</stand-char-len>" & "<stand-curr-len>10</stand-curr-len>" & "<stand-numb-len>10</stand-numb-len>" & "<stand-text-len>2000</stand-text-len>" & "<stand-varc-len>150</stand-varc-len>" & "<style>element</style>" & "<desc> - nepopsáno - </desc>" & "<style-of-label>element_label</style-of-label>" & "</element>" & "<area>" & "<concept>block</concept>" & "<icon>area.png</icon>" & "<repeat-beh/>" & "<style>area</style>" & "<desc> - nepopsáno - </desc>" & "<style-of-label>area_label</style-of-label>" & "</area>" & "<document>" & "<dad-info/>" & "<concept>block</concept>" & "<color>blue</color>" & "<group>obecna</group>" & "<hdm>true</hdm>" & "<icon>document.png</icon>" & "<gappy>true</gappy>" & "<secrecy-lev>2</secrecy-lev>" & "<section/>" & "<style>document</style>" & "<style-of-label>document_label</style-of-label>" & "<desc> - nepopsáno - </desc>" & "<tool-level></tool-level>" & "</document>" & "<action>" & "<desc> - nepopsáno - </desc>" & "<icon>action.png</icon>" & "</action>" & "</initial-properties>" & "<clone/>" & "<stop-on>" & "<empty-basedon>false</empty-basedon>" & "<error-cumulation>false</error-cumulation>" & "<dtw-change>true</dtw-change>" & "<duplicate-sec-code>true</duplicate-sec-code>" & "<duplicate-short>false</duplicate-short>" & "<non-text-operator>false</non-text-operator>" & "<unvalid-order>true</unvalid-order>" & "<unvalid-select>true</unvalid-select>" & "<special-service>false</special-service>" & "<inherit-missing>false</inherit-missing>" & "<non-sandwich-src>true</non-sandwich-src>" & "<dtw-change>true</dtw-change>" & "<id-overwriting>false</id-overwriting>" & "</stop-on>" & "<syntax>" & "<names>" & "<capital-letters>false</capital-letters>" & "<dash-valid>false</dash-valid>" & "<underscore-valid>true</underscore-valid>" & "<min-length>3</min-length>" & "<max-length>255</max-length>" & "<xsd-recs-level>1</xsd-recs-level>" & "</names>" & "<other>" & "<start-xds-id>10000000</start-xds-id>" & "<icons-by-source>true</icons-by-source>" & "<dynamic-icons>true</dynamic-icons>" & "</other>" & "</syntax>" & "<app-types/>" & "<creating-dad>" & "<start-number>100000</start-number>" & "<max-char-length>40</max-char-length>" & "<max-varc-length>899</max-varc-length>" & "<max-db-name-length>120</max-db-name-length>" & "<max-text-length>4000</max-text-length>" & "<ins-bef-tab-name>dbo.</ins-bef-tab-name>" & "<ins-aft-tab-name>-!-</ins-aft-tab-name>" & "<fxn-server-type>2</fxn-server-type>" & "</creating-dad>" & "<html-pages>" & "<access>" & "<number-of-levels>5</number-of-levels>" & "</access>" & "<doc-form-details>" & "<forms-width>700</forms-width>" & "<max-visible-repeats>4</max-visible-repeats>" & "<input-char-length>8</input-char-length>" & "<input-digit-length>7</input-digit-length>" & "<stand-field-length>15</stand-field-length>" & "<stand-textarea-length>50</stand-textarea-length>" & "<stand-textarea-height>10</stand-textarea-height>" & "<stand-img-size>100</stand-img-size>" & "<label-char-length>6,5</label-char-length>" & "<max-label-rows>4</max-label-rows>" & "<first-label-length>80</first-label-length>" & "<max-drop-down-size>8</max-drop-down-size>" & "<auto-txa-char-len>1</auto-txa-char-len>" & "<stand-checkdouble-yes>ano</stand-checkdouble-yes>" & "<stand-checkdouble-no>ne</stand-checkdouble-no>" & "</doc-form-details>" & "<number-details>" & "<thousand-separator/>" & "<currency-string>EUR</currency-string>" & "<stand-currency-decim-len>2</stand-currency-decim-len>" & "<number-length>10</number-length>" & "</number-details>" & "</html-pages>" & "<ns-register/>" & "<server-config/>" & "<custom-updaters/>" & mstrIntraSettsXML & "</application_settings>")
			
		End If
		
		BranchAllDomInit()
		ActSortsInit()
		LsvRegsInit()
		StylesInit()
		
		mblnLoaded = True
		mstrFolderAndFile = ""
		
		Changed = False
		
		BasicReplicFoldersSystem = rpTransfer.rpData.WorkFolder
		
    SetAsNew = True
    '
	End Function
  
  Public Function GetNsPrefix(ByRef strUri As String, Optional ByVal strProposalName As String = "", Optional ByVal blnSkipRegistration As Boolean = False) As String
    'Returns and registers a ns-prefix. If no ns-prefix is passed in strProposalName,
    'Then register is not edited.
    Dim objNsNode As IXMLDOMElement
    Dim strNsPrefix As String
    Dim arrSplitValues() As String
    Dim i As Long
    i = 1
    '
    strNsPrefix = ""
    '
    strUri = Trim(Replace(strUri, "'", ""))
    '
    If strUri = "" Or Not mblnLoaded Then
      GoTo EndFunction
    End If
    '
    If mobjXMLAppSets.selectSingleNode("/*/ns-register") Is Nothing Then
      With rpTransfer.rpU
        .InsertElm(mobjXMLAppSets.documentElement, "ns-register", False, Nothing, "", False)
      End With
    End If
    '
    objNsNode = mobjXMLAppSets.selectSingleNode("/*/ns-register/ns[@name[.!=''] and @uri='" & strUri & "']")
    '
    If Not objNsNode Is Nothing Then
      'It exists, yet - incoming proposal prefix is ignored then
      strNsPrefix = objNsNode.getAttribute("name")
      GoTo EndFunction
    Else
      strProposalName = Trim(strProposalName)
      If Not strProposalName = "" Then
        If LCase(strProposalName) = "tns" Then
          strProposalName = ""
        ElseIf LCase(strProposalName) = "quavarel" Then
          strProposalName = "quavarel2"
        Else
          If Not rpTransfer.rpU.IsItValidQName(strProposalName, False, False, True) Then
            strProposalName = ""
          End If
        End If
      End If
      If strProposalName = "" Then
        '
        arrSplitValues = Split(strUri, "/")
        '
        If UBound(arrSplitValues) < 2 Then
          If rpTransfer.rpU.SubstrAfter(strUri, ":") = "" Then
            strProposalName = "ns"
          Else
            strProposalName = Left(rpTransfer.rpU.SubstrAfter(strUri, ":"), 10)
          End If
        Else
          '
          arrSplitValues = Split(arrSplitValues(2), ".")
          '
          Select Case UBound(arrSplitValues)
          Case 1
            strProposalName = arrSplitValues(0)
          Case 2
            strProposalName = arrSplitValues(1)
          Case Else
            strProposalName = Left(rpTransfer.rpU.SubstrAfter(strUri, ":"), 10)
          End Select
          '
        End If
        '
        strProposalName = rpTransfer.rpU.ConvertToQName(strProposalName, False, False, False, False, 0, False)
        '
        If Not Len(strProposalName) > 1 Then
          strProposalName = "ns"
        End If
        '
        If Len(strProposalName) > 3 Then
          strProposalName = rpTransfer.rXdU.ShortDownText(strProposalName)
        End If
        '
      End If
      If Len(strProposalName) > 10 Then
        '
        strProposalName = Left(strProposalName, 10)
        '
      End If
      '
      Do
        If mobjXMLAppSets.selectSingleNode("/*/ns-register/ns[@name[.='" & strProposalName & _
        IIf(i > 1, CStr(i), "") & _
        "'] and @uri]") Is Nothing Then
          Exit Do
        End If
        i = i + 1
      Loop
      '
      strProposalName = strProposalName & IIf(i > 1, CStr(i), "")
      '
      'Insert new ns element and make it as plain CdatXMLElement (alfa is name, beta is uri)
      If Not blnSkipRegistration Then 'Skip for status_... and other internals
        With rpTransfer.rpU
          objNsNode = .InsertElm(mobjXMLAppSets.selectSingleNode("/*/ns-register"), "ns", False, Nothing, "", False)
        End With
        '
        objNsNode.setAttribute("name", strProposalName)
        objNsNode.setAttribute("uri", strUri)
      End If
      '
      strNsPrefix = strProposalName
      '
    End If
    '
EndFunction:

    GetNsPrefix = strNsPrefix
    '
  End Function
  
  Public Function GetUriByPrefix(strNsPrefix As String) As String
    '
    Try
      Return rpTransfer.rpU.GetAttribute(mobjXMLAppSets.selectSingleNode("/*/ns-register/ns[@uri[.!=''] and @name='" & strNsPrefix & "']"), "uri")
    Catch ex As Exception
      Return ""
    End Try
    '
  End Function
  
  Public Function GetWebDirBySetts(Optional blnByVersion As Boolean = False) As String
    '
    GetWebDirBySetts = ""
    '
    If BasicServerFoldersSrvName <> "" And IIf(blnByVersion, rpTransfer.rpSettings.ConfigVer.FoldersServerOnLine, BasicServerFoldersIsOnLine) Then
      If BasicServerFoldersWebDirBln And Trim(BasicServerFoldersWebDirVal) <> "" Then
        GetWebDirBySetts = BasicServerFoldersWebDirVal
      End If
    End If
    '
  End Function
  
  Public Sub ConsolidNSsInProtocol(ByRef objProtocolDom As DOMDocument60)
    Dim objNs As IXMLDOMNodeList
    Dim objNsDug As IXMLDOMNodeList
    Dim objNode As IXMLDOMElement
    Dim objAttr As IXMLDOMElement
    Dim strNsPrefix As String
    Dim strNewNsPrefix As String
    Dim strUri As String
    '
    If objProtocolDom Is Nothing Then
      GoTo ConsolNSsInProtocol_Exit
    End If
    '
    If objProtocolDom.documentElement Is Nothing Then
      GoTo ConsolNSsInProtocol_Exit
    End If
    '
    'Consolidate ns-registers in document (Protocol)
    objNs = objProtocolDom.selectNodes("//*[@ns[.!='']]")
    '
    For Each objNode In objNs
      '
      strNsPrefix = rpTransfer.rpU.GetAttribute(objNode, "ns-prefix")
      '
      strUri = CStr(objNode.getAttribute("ns"))
      strNewNsPrefix = GetNsPrefix(strUri, strNsPrefix, False)
      '
      If strNsPrefix <> strNewNsPrefix And strNewNsPrefix <> "" Then
        '
        'Rename ns-prefix of objQueryView and all underlying components
        objNsDug = objProtocolDom.selectNodes("//*[@ns-prefix='" & strNsPrefix & "']")
        For Each objAttr In objNsDug
          objAttr.setAttribute("ns-prefix", strNewNsPrefix)
        Next
        '
      End If
      '
    Next
    '
ConsolNSsInProtocol_Exit:
    '
  End Sub
  
  Public Property CustUpdatersOff() As Boolean
    '
    Get
      '
      CustUpdatersOff = False
      '
      If Not mblnLoaded Then Exit Property
      '
      CustUpdatersOff = rpTransfer.rpU.GetBoolAttr(mobjXMLAppSets.documentElement.selectSingleNode("custom-updaters"), "off")
      '
    End Get
    '
    Set(newValue As Boolean)
      '
      If Not mblnLoaded Then Exit Property
      '
      rpTransfer.rpU.SetChildNdAttr(mobjXMLAppSets.documentElement, "custom-updaters", "off", IIf(newValue, "true", "false"), False)
       '
    End Set
    '
  End Property
  
  Public Property CustUpdatersBetaV() As Boolean
    '
    Get
      '
      'Get On/Off state of custom updaters
      '
      CustUpdatersBetaV = False
      '
      If Not mblnLoaded Then Exit Property
      '
      CustUpdatersBetaV = rpTransfer.rpU.GetBoolAttr(mobjXMLAppSets.documentElement.selectSingleNode("custom-updaters"), "beta")
      '
    End Get
    '
    Set(newValue As Boolean)
      '
      If Not mblnLoaded Then Exit Property
      '
      rpTransfer.rpU.SetChildNdAttr(mobjXMLAppSets.documentElement, "custom-updaters", "beta", IIf(newValue, "true", "false"), False)
      '
    End Set
    '
  End Property
  
  Public Function CustUpdaterNameIndex(strName As String) As Long
    '
    'Returns index (0-based order in list of updaters) of updater with given strName; if updater with such a name does not exist, returns -1
    CustUpdaterNameIndex = -1
    '
    If Not mblnLoaded Then Exit Function
    '
    CustUpdaterNameIndex = mobjXMLAppSets.documentElement.selectNodes("custom-updaters/updater[@name='" & strName & "']/preceding-sibling::updater").length
    '
  End Function
  
  Public Function CustUpdaterGetNodeList() As IXMLDOMNodeList
    '
    'Returns complete list of updaters
    CustUpdaterGetNodeList = Nothing
    '
    If Not mblnLoaded Then Exit Function
    '
    CustUpdaterGetNodeList = mobjXMLAppSets.documentElement.selectNodes("custom-updaters/updater")
    '
  End Function
  
  Public Function CustUpdaterGetElement(lngUpdaterIndex As Long) As IXMLDOMElement
    '
    Dim objNode As IXMLDOMElement
    '
    'Returns updater element; if no updater with such an index exists, returns nothing
    CustUpdaterGetElement = Nothing
    '
    If Not mblnLoaded Or lngUpdaterIndex < 0 Then Exit Function
    '
    objNode = mobjXMLAppSets.documentElement.selectSingleNode("custom-updaters")
    '
    If objNode Is Nothing Then
      objNode = rpTransfer.rpU.InsertElm(mobjXMLAppSets.documentElement, "custom-updaters", False, Nothing, "", False)
    End If
    '
    CustUpdaterGetElement = objNode.selectSingleNode("updater[position()=" & lngUpdaterIndex + 1 & "]")
    '
  End Function
  
  Public Function CustUpdaterGetProperty(lngUpdaterIndex As Long, ByRef strPropName As String) As String
    '
    'Returns value of property passed in strPropName for updater with index passed in lngUpdaterIndex
    Return rpTransfer.rpU.GetAttribute(CustUpdaterGetElement(lngUpdaterIndex), strPropName)
    '
  End Function
  
  Public Sub CustUpdaterSetProperty(lngUpdaterIndex As Long, ByRef strPropName As String, ByRef strPropValue As String)
    '
    'Sets property value passed in strPropValue for property with name passed in strPropName for updater with index passed in lngUpdaterIndex; switches changed on
    rpTransfer.rpU.SetAttribute(CustUpdaterGetElement(lngUpdaterIndex), strPropName, strPropValue, "")
    mblnChanged = True
    '
  End Sub
  
  Public Function CustUpdaterGetParamList(lngUpdaterIndex As Long) As IXMLDOMNodeList
    '
    Dim objUpdater As IXMLDOMElement
    '
    'Return complete list of parameters for passed updater index
    objUpdater = CustUpdaterGetElement(lngUpdaterIndex)
    CustUpdaterGetParamList = Nothing
    '
    If objUpdater Is Nothing Then
      Exit Function
    End If
    '
    CustUpdaterGetParamList = objUpdater.selectNodes("param")
    '
  End Function
  
  Public Function CustUpdaterAddUpdater() As IXMLDOMElement
    '
    Dim objCustUpdaters As IXMLDOMElement
    '
    'Add empty updater element; always exists (after existence of updaters-list is assured; switches change on
    CustUpdaterAddUpdater = Nothing
    '
    If Not mblnLoaded Then Exit Function
    '
    objCustUpdaters = mobjXMLAppSets.documentElement.selectSingleNode("custom-updaters")
    '
    If objCustUpdaters Is Nothing Then
      objCustUpdaters = rpTransfer.rpU.InsertElm(mobjXMLAppSets.documentElement, "custom-updaters", False, Nothing, "", False)
    End If
    '
    'Add updater element
    CustUpdaterAddUpdater = rpTransfer.rpU.InsertElm(objCustUpdaters, "updater", False, Nothing, "", False)
    With CustUpdaterAddUpdater

      .setAttribute("name", "")
      .setAttribute("area", "")
      .setAttribute("server", "")
      .setAttribute("target", "")
      .setAttribute("version", "")
      'Other atributes and child elements will be added when changes occur
      '
    End With
    '
    mblnChanged = True
    '
  End Function
  
  Public Sub CustUpdaterRemoveUpdater(lngUpdaterIndex As Long)
    '
    Dim objUpdater As IXMLDOMElement
    '
    'Remove updater element from custom updaters list if this updater passed in lngUpdaterIndex exists; switches changed on
    objUpdater = CustUpdaterGetElement(lngUpdaterIndex)
    '
    If objUpdater Is Nothing Then
      Exit Sub
    End If
    '
    objUpdater.parentNode.removeChild(objUpdater)
    '
    mblnChanged = True
    '
  End Sub
  
  Public Function CustUpdaterAddUpdaterParam(lngUpdaterIndex As Long) As IXMLDOMElement
    '
    'Add empty param element to updater passed in lngUpdaterIndex; switches changed on
    CustUpdaterAddUpdaterParam = rpTransfer.rpU.InsertElm(CustUpdaterGetElement(lngUpdaterIndex), "param", False, Nothing, "", False)
    mblnChanged = True
    '
  End Function
  
  Public Function CustUpdaterGetParamProp(lngUpdaterIndex As Long, lngParamIndex As Long, ByRef strParamPropName As String) As String
    '
    'Return value of param element property passed in strParamPropName for param element passed in lngParamIndex, which child of updater element with index passed in lngUpdaterIndex
    CustUpdaterGetParamProp = rpTransfer.rpU.GetChildNdAttr(CustUpdaterGetElement(lngUpdaterIndex), "param[position()=" & lngParamIndex + 1 & "]", strParamPropName)
    '
  End Function
  
  Public Sub CustUpdaterSetParamProp(lngUpdaterIndex As Long, lngParamIndex As Long, ByRef strParamPropName As String, ByRef strParamPropValue As String)
    '
    'Sets property passed in strParamPropName with a value pased in strParamPropValue in child param element with index passed in lngParamIndex of updater element with index passed in lngUpdaterIndex; switches changed on
    rpTransfer.rpU.SetChildNdAttr(CustUpdaterGetElement(lngUpdaterIndex), "param[position()=" & lngParamIndex + 1 & "]", strParamPropName, strParamPropValue, True)
    mblnChanged = True
    '
  End Sub
  
  Public Sub CustUpdaterRemoveUpdaterParam(lngUpdaterIndex As Long, lngParamIndex As Long)
    '
    Dim objUpdater As IXMLDOMElement
    Dim objParam As IXMLDOMElement
    '
    'Remove child param element with index passed in lngParamIndex of updater element with index passed in lngUpdaterIndex if it exists; switches changed on
    objUpdater = CustUpdaterGetElement(lngUpdaterIndex)
    '
    If objUpdater Is Nothing Then
      Exit Sub
    End If
    '
    objParam = objUpdater.selectSingleNode("param[position()=" & lngParamIndex + 1 & "]")
    '
    If objParam Is Nothing Then
      Exit Sub
    End If
    '
    objParam.parentNode.removeChild(objParam)
    '
    mblnChanged = True
    '
  End Sub
  
  Public Sub ReLoad()
    Dim strDestinFile As String
    '
    strDestinFile = rpTransfer.rpU.GetAttribute(mobjXMLAppSets.documentElement, "file-destin-tt")
    '
    If Not mblnLoaded Then Exit Sub 'for safety
    '
    If strDestinFile = "" Then
      Exit Sub
    End If
    '
    mblnLoaded = False 'force reload
    Load(strDestinFile, "")
    '
  End Sub
  Public Sub Load(ByRef strFolderAndFile As String, Optional strAlterWorkFolder As String = "")
    '
    If Not mobjXMLAppSets.load(strFolderAndFile) Then
			mobjError.AdoptContent(rpTransfer.bdGenerateError001(rpTransfer.rpLang("CdatAppSets", 1, 1, 1, False, "", False) & mobjXMLAppSets.parseError.reason & _
			strFolderAndFile & vbCrLf & _
			mobjXMLAppSets.parseError.srcText))
      GoTo EndOfLoad
    End If
    '
    If strAlterWorkFolder <> "" Then BasicReplicFoldersAppSyst = strAlterWorkFolder
    '
   	mobjXMLAppSets.documentElement.setAttribute("file-time-stamp", rpTransfer.rpU.GetFileDateTimeStr(strFolderAndFile, False))
		mobjXMLAppSets.documentElement.setAttribute("file-destin-tt", strFolderAndFile)
    mstrFolderAndFile = strFolderAndFile
    '
    'Load list of versions from system folder
    If Not LoadVersionList() Then
      If mobjError.Number > 0 Then
        GoTo EndOfLoad
      Else
        'No versions
        mblnLoaded = False
        Exit Sub
      End If
    End If
    '
    BranchAllDomInit()
    ActSortsInit()
    LsvRegsInit()
    StylesInit()
    '
    mblnLoaded = True
    BasicReplicFoldersSystem = rpTransfer.rpData.WorkFolder
    '
    Changed = False
    '
    Exit Sub
    '
EndOfLoad: 'Error when loading
    '
    mstrFolderAndFile = ""
    mblnLoaded = False
    '
  End Sub
  
End Class
