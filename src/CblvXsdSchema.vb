Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Xml
Imports MSXML2

Partial Friend Class CblvXsdSchema

   'PŘÍPRAVA A KONSTRUKCE
   Private mobjXsdMain As New CdatXML 'hlavni XSD dokument
   Private mblnForProtocol As Boolean 'příznak přípravy protokolu schématu, jinak jde o definici struktury
   Private mobjXsdImpt As New MSXML2.DOMDocument60 'Kolekce XSD souboru, pokud jich existuje vic jak jeden
   Private mobjXsEquiv As New CdatXML 'equivalentni, ekvivalentní XSD dokumenty, pokud jsou odchylky v prefixech, ale jinak jde o stej. NS
   Private mobjError As New CError 'pomocna chybova trida
   Private mstrInList() As String 'Private vars for lists
   Private mobjXsdImptNdL As MSXML2.IXMLDOMNodeList 'Xsd:schema v xsdImpt
   Private mstrImpdTgNsPx() As String ' TNS prefix of imp sch
   Private mstrImpdTgNs() As String ' TNS of imp sch
   Private mstrIptXsdPfx As String 'Actual XSD prefix of XsdImpt
   Private mblnWasAnyI As Boolean  'xsd one or many sources
   Private mobjDocDefElm As MSXML2.IXMLDOMElement
   Private mstrAppDocType As String 'Document Type of curr Application
   Private mobjProtlElm As IXMLDOMElement 'Element ktery je vkládán ke konstrukci do protokolu
   Private mobjProtElemsElm As IXMLDOMElement 'prvek elementu v protokolu
   Private mstrRootType As String
   Private mstrAppName As String
   Private mstrMainTgtNsNmCustm As String
   Private mstrMainTgtNsNm As String 'Jmenny prefix TNS hl Xsd dokumentu
   Private mstrMainTgtNS As String 'jmenny prostor hl Xsd dokumentu
   Private mlngIdCounter As Long = 0 'Pocitadlo vytvorenych elementu s ID
   Private mlngGrCounter As Long ' counter of new local group items
   Private mstrLastRef As String 'last focused reference in def
   Private mintCpxCnt As Short 'zamezení zacyklení

   Private Const APP_PPS As String = "app"
   Private Const XSL_ALS As String = "xsl"
   Private Const XSLREPL As String = "xsl2"


   Public Function MakeDocumentDefBy(Optional ByRef objSchema As CdatXML = Nothing,
               Optional ByRef strAppName As String = "", Optional ByRef strAppDocType As String = "",
               Optional ByRef objMappToAppElm As MSXML2.IXMLDOMElement = Nothing,
               Optional ByRef objSetInXdsElem As MSXML2.IXMLDOMElement = Nothing) As MSXML2.IXMLDOMElement
   'Výstup: mobjDocDefElm

      Dim objChContentSel As MSXML2.IXMLDOMNodeList
      Dim objChContNd As MSXML2.IXMLDOMElement
      Dim xeApps As MSXML2.IXMLDOMElement
      Dim objNewSpecElm As MSXML2.IXMLDOMElement
      Dim objEleSel As MSXML2.IXMLDOMElement
      Dim strErMess As String

      MakeDocumentDefBy = Nothing
      mblnForProtocol = False

      If IsNothing(objSchema) Then objSchema = Nothing
      If IsNothing(objMappToAppElm) Then objMappToAppElm = Nothing

      'Vstupni XSD Schema
      If objSchema Is Nothing Then objSchema = New CdatXML
      ' Because the parameter is ByRef, a caller that passed Nothing gets back the new CdatXML
      ' created above.
      mobjXsdMain = objSchema

      If Not LoadMainSchema(strAppName, strAppDocType, objMappToAppElm, "") Then Exit Function

      If Not InitParsing(False) Then Exit Function
      mobjDocDefElm = PrepareDocumetDef()
      If mobjDocDefElm Is Nothing Then Exit Function

      'Doplnění struktury Definice dokumentu
      objEleSel = mobjXsdMain.SelectSingleNode("/*/xsd:element[@name='" & mstrAppDocType & "']")
      objNewSpecElm = AddDefNodeByElement(objEleSel, mobjDocDefElm, "")
      If objNewSpecElm Is Nothing Then
         ' If no error was recorded, a generic one is adopted and its description cleared, so the
         ' appended localized text forms the whole message, ending in "app/doctype.".
         If mobjError.Number = 0 Then
            mobjError.AdoptContent(bdGenerateError001(""))
            mobjError.Description = ""
         End If
         mobjError.Description = mobjError.Description & rpLang("CblvXsdSchema", 1, 1, 1, False, "", False) & mstrLastRef _
                               & rpLang("CblvXsdSchema", 1, 1, 2, False, "", False) & mstrAppName & "/" & mstrAppDocType & "."
      Else

         objChContentSel = objNewSpecElm.selectNodes("*[name()='area' or name()='element']")

         For Each objChContNd In objChContentSel
            'proměnit contenu v area protokolu
            mobjDocDefElm.selectSingleNode("content").appendChild(objChContNd)
         Next

         ' externi definice jsou transferovány do MapFrom/App_Dok_Typ dok. defin.
         'Pokud došlo k vyjmutí z protokolu nastaven atribut extracted
         'Pak se nemoc promene nacte.

         mobjDocDefElm.removeChild(objNewSpecElm)

         'Úprava Protokolu ERP
         If Not objSetInXdsElem Is Nothing And Not mobjDocDefElm Is Nothing Then
            xeApps = objSetInXdsElem.selectSingleNode("External_Definitions")
            If xeApps Is Nothing Then
               ' The container is created first, so the next selection under it can succeed.
               Call rpU.InsertElm(objSetInXdsElem, "External_Definitions", False, Nothing, "", False)
            End If
            xeApps = objSetInXdsElem.selectSingleNode("External_Definitions/External_Application[@name='" & mstrAppName & "']")
            If xeApps Is Nothing Then
               xeApps = rpU.InsertElm(objSetInXdsElem.selectSingleNode("External_Definitions"), "External_Application", False, Nothing, "", False)
               xeApps.setAttribute("name", mstrAppName)
               ' A new application starts with an empty ns-collection, which CheckNsCollection
               ' then fills.
               Call rpU.InsertElm(xeApps, "ns-collection", False, Nothing, "", False)
            End If
            ' This matches the name child element written by PrepareDocumetDef, not an attribute.
            ' An earlier definition of the same document type is replaced, keeping one per type.
            If Not xeApps.selectSingleNode("DocumentDef[name='" & mstrAppDocType & "']") Is Nothing Then
               xeApps.removeChild(xeApps.selectSingleNode("DocumentDef[name='" & mstrAppDocType & "']"))
            End If
            'Vlozeni definice do externich definic v protokolu
            mobjDocDefElm = xeApps.appendChild(mobjDocDefElm)
            ' This must run after the definition is appended, because it may rewrite nsp
            ' attributes inside the appended node.
            CheckNsCollection(xeApps, mobjDocDefElm)
         End If

         ' Success is the only path that returns the definition. If objSetInXdsElem is Nothing, it
         ' stays detached.
         Return (mobjDocDefElm)
      End If

   End Function

   ''' <summary>
   ''' Merges the definition's xml-ns declarations into the application's ns-collection. A URI
   ''' already in the collection reuses that prefix; a new URI gets a free prefix and a copy of its
   ''' declaration is added.
   ''' </summary>
   Private Sub CheckNsCollection(ByRef objEAppElm As MSXML2.IXMLDOMElement, ByRef objDcDefElm As MSXML2.IXMLDOMElement)
      Dim objNsCollSel As MSXML2.IXMLDOMNodeList
      Dim objNsCollElm As MSXML2.IXMLDOMElement
      Dim objNsCollSer As MSXML2.IXMLDOMElement
      Dim objNsNdAttr As MSXML2.IXMLDOMAttribute
      Dim objNdNs As MSXML2.IXMLDOMElement
      Dim strCurrPrfx As String
      Dim strNewPrfx As String
      Dim strNsURI As String
      Dim lngSr As Short

      strNewPrfx = ""
      ' kontrola Namespaces
      objNsCollElm = objEAppElm.selectSingleNode("ns-collection")
      If objNsCollElm Is Nothing Then
         objNsCollElm = rpU.InsertElm(objEAppElm, "ns-collection", True, Nothing, "", False) 'Kolekce jmennych prostorů
      End If
      objNsCollSel = objDcDefElm.selectNodes("xml-ns") 'Všechny xml-s namespace
      For Each objNsCollSer In objNsCollSel 'Jednotlive namepace, ktere je treba zkontrolovat
         strCurrPrfx = rpU.GetAttribute(objNsCollSer, "name")
         strNsURI = rpU.GetAttribute(objNsCollSer, "uri")
         lngSr = 1
         strNewPrfx = strCurrPrfx
         objNdNs = objNsCollElm.selectSingleNode("xml-ns[@uri='" & strNsURI & "']")
         If objNdNs Is Nothing Then
            'Tento ns neexistuje, ale jeho jmenný prototyp ano
            'přejmenovat v xsd collection prefix ns-sekce a v následujících odkazech

            Do While objNsCollElm.selectSingleNode("xml-ns[@name='" _
                        & strCurrPrfx _
                        & IIf(lngSr = 1, "", CStr(lngSr)) & "']") IsNot Nothing
               lngSr += 1
            Loop
            If lngSr > 1 Then strNewPrfx = strCurrPrfx & CStr(lngSr)
            ' Application settings get the final say on the prefix for this URI, and the result is
            ' what gets compared against the original prefix.
            strNewPrfx = rpSettings.AppSettings.GetNsPrefix(strNsURI, strNewPrfx, False)
            If strCurrPrfx <> strNewPrfx Then
               objNsCollSer.setAttribute("name", strNewPrfx)
            End If
            ' The clone carries the possibly renamed prefix. The declaration itself stays in the
            ' definition.
            objNsCollElm.appendChild(objNsCollSer.cloneNode(True))
         Else
            'Dohledani jmenneho prefixu
            strNewPrfx = rpU.GetAttribute(objNdNs, "name")
            'Možná jiné?
            strNewPrfx = rpSettings.AppSettings.GetNsPrefix(strNsURI, strNewPrfx, False)
         End If

         ' A changed prefix is rewritten in every nsp attribute of the definition that still
         ' carries the old one, so references stay consistent with the collection.
         If strCurrPrfx <> strNewPrfx Then
            'bylo by treba prepsat odkazy na puvodní prefix na novy
            objNsCollSel = objDcDefElm.selectNodes(".//@nsp[.='" & strCurrPrfx & "']")
            For Each objNsNdAttr In objNsCollSel
               objNsNdAttr.value = strNewPrfx
            Next
            If Not objNdNs Is Nothing Then
               objNsCollSer.setAttribute("name", strNewPrfx)
            End If
         End If

      Next

   End Sub

   ''' <summary>
   ''' Builds the DocumentDef skeleton from label, name, mapp-to-app, content, services and an
   ''' optional xml-ns. It returns Nothing when the target namespace has no usable prefix name.
   ''' </summary>
   Private Function PrepareDocumetDef() As IXMLDOMElement
      'výstup : Element DocumentDef s jeho obsahem (nebo Nothing)
      'Vytvoření struktury rootElementu
      Dim objNewRootElm As IXMLDOMElement
      Dim objAppRoot As IXMLDOMElement
      Dim strTgtNS As String
      Dim strTgtNsNm As String

      objNewRootElm = mobjXsdMain.DOM.createElement("DocumentDef")

      rpU.InsertElm(objNewRootElm, "label", False, Nothing, "", False).text = mstrAppDocType
      rpU.InsertElm(objNewRootElm, "name", False, Nothing, "", False).text = mstrAppDocType

      objAppRoot = rpU.InsertElm(objNewRootElm, "mapp-to-app", False, Nothing, "", False)
      objAppRoot.setAttribute("application", mstrAppName)
      objAppRoot.setAttribute("document", mstrAppDocType)
      objAppRoot.setAttribute("purpose", APP_PPS)

      rpU.InsertElm(objNewRootElm, "content", False, Nothing, "", False)
      rpU.InsertElm(objNewRootElm, "services", False, Nothing, "", False)

      ' následuje prvek v xml-nsp
      strTgtNS = rpU.GetAttribute(mobjXsdMain.DocumentElement, "targetNamespace")
      ' A schema without a targetNamespace yields a definition with no nsp attribute and no xml-ns
      ' entry.
      If strTgtNS <> "" Then
         strTgtNsNm = GetNameSpaceName(strTgtNS, mobjXsdMain.DocumentElement, False, True)
         ' "[none]" means no prefix name could be resolved. The caller then stops without building
         ' a definition.
         If strTgtNsNm = "[none]" Then
            PrepareDocumetDef = Nothing
            Exit Function
         End If
         objNewRootElm.setAttribute("nsp", strTgtNsNm)
         objAppRoot = rpU.InsertElm(objNewRootElm, "xml-ns", False, Nothing, "", False)
         objAppRoot.setAttribute("name", strTgtNsNm)
         objAppRoot.setAttribute("uri", strTgtNS)
      End If

      Return (objNewRootElm)
   End Function


   ''' <summary>
   ''' The first schema is the main one, and the rest are deep-copied under one imported-schemas
   ''' root. It returns False for an empty array, an unloaded main schema or an unresolved target
   ''' namespace.
   ''' </summary>
   Public Function SetSchemaListToUse(ByRef objSchemas() As CdatXML, strAppName As String) As Boolean
      'Výstup : zda jsou test Schémata shodná
      'Initializace MADD z vice Schem

      Dim lngI As Long
      SetSchemaListToUse = False

      If UBound(objSchemas) < 0 Then Exit Function

      mstrMainTgtNsNm = ""
      mstrMainTgtNS = ""
      mstrMainTgtNsNmCustm = ""
      ' This is True only when more than one schema is supplied.
      mblnWasAnyI = (UBound(objSchemas) > 0)

      mobjXsdMain = objSchemas(0)
      If Not mobjXsdMain.Loaded Then Exit Function

      SetXsdSelectionPrefix(mobjXsdMain.DOM, False)
      'Proměnné pro hlavní dokument
      mstrAppDocType = "" 'Document name v App
      mstrAppName = strAppName 'App Name
      mstrMainTgtNS = rpU.GetAttribute(mobjXsdMain.DocumentElement, "targetNamespace")
      mstrMainTgtNsNm = GetNameSpaceName(mstrMainTgtNS, mobjXsdMain.DocumentElement, False, True)
      If mstrMainTgtNsNm = "[none]" Then Exit Function

      SetXsdSelectionPrefix(mobjXsdMain.DOM, False)

      mobjXsdImpt.async = False
      mobjXsdImpt.setProperty("SelectionLanguage", "XPath")
      mobjXsdImpt.loadXML("<?xml version='1.0' encoding='utf-8'?><imported-schemas " _
                         & "xmlns:xsd='" & rpData.NsXsd _
                         & "' xmlns:frp='" & rpData.NsRpl & "'/>")
      SetXsdSelectionPrefix(mobjXsdImpt, False)

      ' Index 0 is the main schema. Entries without a document element are skipped silently.
      For lngI = 1 To UBound(objSchemas)
         If Not objSchemas(lngI).DocumentElement Is Nothing Then
            ' Deep clones leave the source documents untouched.
            mobjXsdImpt.documentElement.appendChild(objSchemas(lngI).DocumentElement.cloneNode(True))
         End If
      Next
      ' Only copied roots that are xsd:schema elements enter this list.
      mobjXsdImptNdL = mobjXsdImpt.selectNodes("/*/xsd:schema")

      SetSchemaListToUse = True

   End Function


   Public Function MakeProtocolNdBy( _
                  ByRef objIntoParElm As MSXML2.IXMLDOMElement, _
                  ByRef strName As String, ByRef strNsUri As String, ByVal blnNameAsParType As Boolean, _
                  ByRef strAppName As String, _
                  Optional ByVal blnSkipTypeCounterReset As Boolean = False, _
                  Optional ByVal blnEnsureEmptyPrefix As Boolean = False _
               ) As MSXML2.IXMLDOMElement
   'Zde se dost aukratku fomruje celý protokol ke konkrétnímu xsd definovanému objektu

      Dim objRootTypeNode As MSXML2.IXMLDOMElement
      Dim objProtTypeElm As MSXML2.IXMLDOMElement
      Dim strErmess As String

      MakeProtocolNdBy = Nothing
      mblnForProtocol = True

      ' Both the name and the namespace are required. Either being empty returns Nothing without
      ' recording an error.
      If strName = "" Or strNsUri = "" Then Exit Function
      If objIntoParElm Is Nothing Then Exit Function

      If Not InitParsing(blnSkipTypeCounterReset) Then Exit Function
      If blnEnsureEmptyPrefix Then EnsureTargetNsName()
      'Zajiseni existence Protocolu  a jeho elementu.
      mobjProtElemsElm = objIntoParElm.selectSingleNode("/*/pd:elements")
      If mobjProtElemsElm Is Nothing Then
         mobjProtElemsElm = InsApdElm(objIntoParElm.ownerDocument.documentElement, "elements")
      End If

      mobjProtlElm = objIntoParElm

      ' A type name is tried as complexType first, then as simpleType. If neither exists,
      ' ConstructDefNodeByType raises error 165 and returns Nothing.
      If blnNameAsParType Then
         objProtTypeElm = GetRootDefinition("complexType", strName, strNsUri)
         If objProtTypeElm Is Nothing Then objProtTypeElm = GetRootDefinition("simpleType", strName, strNsUri)
         objRootTypeNode = ConstructDefNodeByType(objProtTypeElm, objIntoParElm)
      Else
         objProtTypeElm = GetRootDefinition("element", strName, strNsUri)
         objRootTypeNode = AddDefNodeByElement(objProtTypeElm, objIntoParElm, "")
      End If

      If mobjError.Number Then Exit Function
      If objRootTypeNode Is Nothing Then
         ' Reaching this point means mobjError.Number is 0, because the line above exits
         ' otherwise. So a generic error is always adopted here before the localized text is
         ' appended.
         If mobjError.Number = 0 Then
            mobjError.AdoptContent(bdGenerateError001(""))
            mobjError.Description = ""
         End If
         mobjError.Description = mobjError.Description & rpLang("CblvXsdSchema", 1, 1, 1, False, "", False) & mstrLastRef _
                        & rpLang("CblvXsdSchema", 1, 1, 2, False, "", False) & mstrAppName & "/" & mstrAppDocType & "."
      Else
         MakeProtocolNdBy = objRootTypeNode
      End If

   End Function


   Public Function MakeOnlySchemaProtocol(ByRef strAppName As String, ByRef strAppDocType As String, _
                              Optional ByRef objSchema As CdatXML = Nothing, _
                              Optional strFileName As String = "") As Boolean
      Dim objRootTypeNode As MSXML2.IXMLDOMElement
      Dim objProtTypeElm As MSXML2.IXMLDOMElement
      Dim strErmess As String
      Dim strSchemaName As String
      strSchemaName = strAppDocType
      Dim objSchemaPrt As New CdatXML
      Dim objRootDef As MSXML2.IXMLDOMElement

      MakeOnlySchemaProtocol = False
      On Error GoTo set_Label
      mblnForProtocol = True

      'Vstupni XSD Schema
      If objSchema Is Nothing Then objSchema = New CdatXML
      mobjXsdMain = objSchema

      If Not LoadMainSchema(strAppName, strAppDocType, Nothing, strFileName) Then Exit Function
      If Not InitParsing(False) Then Exit Function
      'v této metodě jen minimální vyplnění id
      EnsureTargetNsName()
      ' For this one target namespace, the protocol name comes from the type-name appinfo of the
      ' root element. It falls back to the document type when that text is empty.
      If rpU.GetAttribute(mobjXsdMain.DocumentElement, "targetNamespace") = "http://www.alvaro.com/actions/json" Then
         strSchemaName = rpU.GetChildNdText(mobjXsdMain.DocumentElement, "xsd:element[@name='root']/xsd:appinfo/*[local-name()='type-name']")
         If strSchemaName = "" Then
            strSchemaName = strAppDocType
         End If
      End If

      ' Raising error 226 routes the failure through set_Label, so it is recorded with this
      ' procedure's name and the function returns False.
      If Not objSchemaPrt.SetAsNew("prot-sch-protocol", strAppName, "", 0, strSchemaName, False) Then
         Err.Raise(226, , rpLang("CblvXsdSchema", 8, 1, 1, False, "", False) & objSchemaPrt.RpError.Description)
      End If

      With objSchemaPrt
         .DocumentElement.setAttribute("application-name", strAppName)
         .DocumentElement.setAttribute("element-name", strAppDocType)
         .DocumentElement.setAttribute("schema-name", strSchemaName)
         .DOM.setProperty("SelectionNamespaces", "xmlns:pd='" & rpData.NsActProtD & "'")
      End With

      mobjProtElemsElm = objSchemaPrt.SelectSingleNode("/*/pd:elements")
      If mobjProtElemsElm Is Nothing Then
         mobjProtElemsElm = InsApdElm(objSchemaPrt.DocumentElement, "elements")
      End If

      mobjProtlElm = mobjProtElemsElm
      objRootDef = GetRootDefinition("element", strAppDocType, mstrMainTgtNS)
      mobjProtlElm = AddDefNodeByElement(objRootDef, mobjProtlElm, "")

      If mobjError.Number > 0 Or mobjProtlElm Is Nothing Then Exit Function

      ' The protocol is registered in settings after the file is saved, so a failed save leaves
      ' it unregistered.
      If Not objSchemaPrt.Save("", "", "", 0, "", False) Then
         mobjError.AdoptContent(objSchemaPrt.RpError)
         Exit Function
      End If
      rpSettings.AppSettings.SetAppProtocol(strAppName, mobjXsdMain.FileName, strSchemaName, False, False, strAppDocType)
      MakeOnlySchemaProtocol = True


      Exit Function

set_Label:
      With mobjError
         .ClassName = "CblvXsdSchema"
         .Description = "Tvorba protokolu schematu se nezdařila. " & Err.Description
         ' Only the low 16 bits of Err.Number are kept, so large codes such as HRESULTs fit in a
         ' Short.
         .Number = BitConverter.ToInt16(BitConverter.GetBytes(Err.Number), 0)
         .ProcedureName = "MakeOnlySchemaProtocol"
      End With

   End Function

   Public Function MakeOnlySchemaProtocolDoc(ByRef objSchema As CdatXML, _
                  ByRef strDocType As String, ByRef strRoleSubFld As String, _
                  Optional strFileName As String = "") As Boolean
   'Protokol pro práci s dokumenty (seznamy) založen na
   'dokumentačním protokolu v reg firmy customers
      Dim objRootTypeNode As MSXML2.IXMLDOMElement
      Dim objProtTypeElm As MSXML2.IXMLDOMElement
      Dim strErmess As String
      Dim objSchemaPrt As New CdatXML

      MakeOnlySchemaProtocolDoc = False
      On Error GoTo set_Label
      mblnForProtocol = True

      'Vstupni XSD Schema
      If objSchema Is Nothing Then objSchema = New CdatXML
      mobjXsdMain = objSchema

      ' Unlike MakeOnlySchemaProtocol, nothing is loaded here. The schema must already be loaded
      ' by the caller.
      If Not objSchema.Loaded Then Exit Function
      If Not InitParsing(False) Then Exit Function
      'v této metodě jen minimální vyplnění id

      mstrMainTgtNsNmCustm = "svc"
      mstrMainTgtNS = rpSettings.AppSettings.BasicCustomerWebURI

      If Not objSchemaPrt.SetAsNew("doc-act-prot", strRoleSubFld, strDocType, 0, "", False) Then
         Err.Raise(226, , rpLang("CblvXsdSchema", 8, 1, 1, False, "", False) & objSchemaPrt.RpError.Description)
      End If

      With objSchemaPrt
         .DocumentElement.setAttribute("application-name", "")
         .DocumentElement.setAttribute("schema-name", strDocType)
         .DOM.setProperty("SelectionNamespaces", "xmlns:pd='" & rpData.NsActProtD & "'")
      End With
      SetXsdDomProperties(objSchema.DOM, False)

      mobjProtElemsElm = objSchemaPrt.SelectSingleNode("/*/pd:elements")
      If mobjProtElemsElm Is Nothing Then
         mobjProtElemsElm = InsApdElm(objSchemaPrt.DocumentElement, "elements")
      End If

      mobjProtlElm = mobjProtElemsElm
      Dim objRootDef As MSXML2.IXMLDOMElement = GetRootDefinition("element", strDocType, mstrMainTgtNS)
      mobjProtlElm = AddDefNodeByElement(objRootDef, mobjProtlElm, "")

      If mobjError.Number > 0 Or mobjProtlElm Is Nothing Then Exit Function

      If Not objSchemaPrt.Save("", "", "", 0, "", False) Then
         mobjError.AdoptContent(objSchemaPrt.RpError)
         Exit Function
      End If
      MakeOnlySchemaProtocolDoc = True

      Exit Function

set_Label:
      With mobjError
         .ClassName = "CblvXsdSchema"
         .Description = "Tvorba protokolu schematu se nezdařila. " & Err.Description
         .Number = CShort(Err.Number)
         .ProcedureName = "MakeOnlySchemaProtocolDoc"
      End With

   End Function


   Private Function ConstructDefNodeByType(ByRef objXsdTypeNd As MSXML2.IXMLDOMElement, _
                     ByRef objContextSegmElm As MSXML2.IXMLDOMElement) _
                                       As MSXML2.IXMLDOMElement
      'čte definici objektu (Complex type) přidává do objContextSegmElm
      'vrací kontext přidanéholm element (např. area) do něhož udělán obal
      'který se přidává jako obal hodnot pro vyvolané rekurze, element pak mate chybný
      'odkaz na parent.

      'Identifikuje, jaký druh docilovaného objektu je požadován
      'přidává jednu vrstvu dané struktury (bez rozpadu kontextu, krom preklenmovného builtIn  typu)
      'Výstupem je object (xsdTypeEqivElm) a typ {element|parent|collection|area}

      Dim structType As fasetsAndChildren
      Dim strGrName As String
      Dim objSgPr As segmentProps

      Dim strErmess As String
      Dim strItValue As String
      Dim strRootAppInfo As String

      ConstructDefNodeByType = Nothing
      On Error GoTo set_Label
      ' A missing type raises error 165, which set_Label turns into a recorded error and a Nothing
      ' result.
      If objXsdTypeNd Is Nothing Then Err.Raise(165, "", rpLang("CblvXsdSchema", 1, 2, 1, False, "", False))


      If objXsdTypeNd.baseName = "complexType" Then
         If Not ParseComplexTypeNd(objXsdTypeNd, structType, objSgPr) Then Exit Function
      ElseIf objXsdTypeNd.baseName = "simpleType" Then
         If Not ParseComplexTypeNd(objXsdTypeNd, structType, objSgPr) Then Exit Function
      Else
         Err.Raise(128, , "Neplatný typ pro doplnění uzlu dle typu.")
      End If

      'vygeneerování definice elemetu prozatím, nejen kvuli vloženým defaults
      objSgPr.type = "element"
      objSgPr.Name = "[skip]"
      objSgPr.Node = "parent"
      ' The wrapper becomes an area only when the type has no equivalent type element and declares
      ' elements, attributes, any or anyAttribute. Otherwise it stays an element.
      If structType.xsdTypeEqivElm Is Nothing And (structType.elementsSet _
                     Or structType.attributesSet Or structType.hasChildAny _
                     Or structType.hasChdAnyAtt) Then objSgPr.type = "area"

      ' The node is added before its contents, so the nested calls below have their context
      ' parent.
      ConstructDefNodeByType = AddDefNodeBySpecification(objSgPr, objContextSegmElm, structType)

      'Rozsireni o obsahy
      'Pokud na nasledujici razvrsene sekvenci dojde k chybe
      'Je opuštěn uzel, ze kterého se jinak exituje z funkce
      'Potlečení stop, které v uzlu definic nadělaly vložené uzly
      If objSgPr.type = "area" And Not structType.skipContent Then
         ' On failure set_node removes the partly built node from objContextSegmElm and returns
         ' Nothing.
         If Not AddDefNodesByArrays(structType, ConstructDefNodeByType, objSgPr.mappToRef) Then GoTo set_node
      End If

      If objSgPr.extdType <> "" Then
         If Not AddDefNodesByExtensionBase(objXsdTypeNd, structType, objSgPr, _
               ConstructDefNodeByType) Then GoTo set_node
      End If
      Exit Function

set_Label:
      mobjError.ClassName = "CblvXsdSchema"
      With mobjError
         .Description = RpTransfer.rpLang("CblvXsdSchema", 1, 10, 1, False, "", False) + objSgPr.Name _
                        + vbCrLf + Err.Description + ". "
         .Number = CShort(Err.Number)
         .ProcedureName = "AddDefNodeByElement"
      End With
      ConstructDefNodeByType = Nothing
      Exit Function

set_node:
      objContextSegmElm.removeChild(ConstructDefNodeByType)
      ConstructDefNodeByType = Nothing

   End Function

End Class
