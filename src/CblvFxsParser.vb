' Builds XML descriptions of one application document from a loaded structure (CdatXML). It
' produces either a DocumentDef element with mapping and data-format attributes, or a schema
' protocol document that is saved and registered in application settings. Both public entry points
' first call LoadFxStruct, which settles the application name and document type and loads the
' structure only when needed. They then walk the structure recursively, with
' AddSegmentNodeByElement building the definition and AddProtNodeByElement building the protocol.
' The loaded structure, the name and type, and the error object exposed by RpError are shared
' instance state across calls. Option Compare Text makes every string comparison here
' case-insensitive, including the Select Case tests on attribute codes.
Option Compare Text

Friend Class CblvFxsParser

   ''' <summary>
   ''' The structure being parsed. Each public call replaces it with the caller's object, or a new
   ''' one, so a caller that passes an already-loaded CdatXML lets LoadFxStruct skip reloading.
   ''' </summary>
   Private mobjFxStruct As New CdatXML

   Private mblnForProtocol As Boolean
   Private mobjError As New CError

   'Variables for document definition
   Private mobjDocDefElm As MSXML2.IXMLDOMElement
   Private mstrAppDocType As String

   'Variables for creating of protocol of schema
   Private mobjProtlElm As MSXML2.IXMLDOMElement
   ''' <summary>
   ''' The pd:elements container of the protocol document, where the element tree is rooted.
   ''' </summary>
   Private mobjProtElemsElm As MSXML2.IXMLDOMElement
   Private mstrRootType As String
   Private mstrAppName As String

   Private Const APP_PPS As String = "app"

   ''' <summary>
   ''' Returns the DocumentDef element, or Nothing if loading fails or any segment fails. Name, type
   ''' and structure are ByRef, so values resolved by LoadFxStruct or a newly created CdatXML reach
   ''' the caller. Without objSetInXdsElem the definition is returned unattached.
   ''' </summary>
   Public Function MakeDocumentDefBy( _
         Optional ByRef objFxStruct As CdatXML = Nothing, _
         Optional ByRef strAppName As String = "", _
         Optional ByRef strAppDocType As String = "", _
         Optional ByRef objMappToAppElm As MSXML2.IXMLDOMElement = Nothing, _
         Optional ByRef objSetInXdsElem As MSXML2.IXMLDOMElement = Nothing) _
      As MSXML2.IXMLDOMElement

      Dim objFxsElem As MSXML2.IXMLDOMElement
      Dim objXDefElm As MSXML2.IXMLDOMElement = Nothing

      mblnForProtocol = False

      If IsNothing(objFxStruct) Then objFxStruct = Nothing
      If IsNothing(objMappToAppElm) Then objMappToAppElm = Nothing

      '20101105
      If objFxStruct Is Nothing Then objFxStruct = New CdatXML
      mobjFxStruct = objFxStruct

      If Not LoadFxStruct(strAppName, strAppDocType, objMappToAppElm) Then GoTo EndWithError

      If Not InitParsing() Then GoTo EndWithError

      mobjDocDefElm = PrepareDocumetDef()
      If mobjDocDefElm Is Nothing Then GoTo EndWithError

      ' Takes the children of the first root child that has a v-of attribute. Each one becomes a
      ' top-level area or element under content, and a single failure abandons the whole
      ' definition.
      For Each objFxsElem In mobjFxStruct.SelectNodes("/*/*[@v-of][1]/*")
         If AddSegmentNodeByElement(objFxsElem, mobjDocDefElm.selectSingleNode("content")) Is Nothing Then
            GoTo EndWithError
         End If
      Next

      If Not objSetInXdsElem Is Nothing And Not mobjDocDefElm Is Nothing Then
         '20091119
         objXDefElm = objSetInXdsElem.selectSingleNode("External_Definitions")
         ' Creates missing levels in turn (External_Definitions, then External_Application for
         ' this app) so the final selection always finds a parent.
         If objXDefElm Is Nothing Then
            rpU.InsertElm(objSetInXdsElem, "External_Definitions")
         End If
         objXDefElm = objSetInXdsElem.selectSingleNode("External_Definitions/External_Application[@name='" & _
               mstrAppName & "']")

         If objXDefElm Is Nothing Then
            '20100210
            objXDefElm = rpU.InsertElm(objSetInXdsElem.selectSingleNode("External_Definitions"), "External_Application", False)
            objXDefElm.setAttribute("name", mstrAppName)
            ' A newly created application entry also gets an empty ns-collection child.
            rpU.InsertElm(objXDefElm, "ns-collection")
         End If

         ' Removing a DocumentDef whose name child equals the document type keeps one definition
         ' per type under each application.
         If Not objXDefElm.selectSingleNode("DocumentDef[name='" & mstrAppDocType & "']") Is Nothing Then
            objXDefElm.removeChild(objXDefElm.selectSingleNode("DocumentDef[name='" & mstrAppDocType & "']"))
         End If
         mobjDocDefElm = objXDefElm.appendChild(mobjDocDefElm)

      End If

      Return mobjDocDefElm

EndWithError:
      Return Nothing
   End Function

   ''' <summary>
   ''' Returns True only after the protocol document is saved and registered. Every early exit
   ''' returns the default False, and raised errors are recorded in RpError by the handler below.
   ''' </summary>
   Public Function MakeSchemaProtocol(ByRef strAppName As String, _
         ByRef strAppDocType As String, _
         Optional ByRef objFxStruct As CdatXML = Nothing, _
         Optional ByVal strFileName As String = "" _
         ) As Boolean

      Dim objProtDts As New CdatXML
      Dim objSegmElm As MSXML2.IXMLDOMElement

      On Error GoTo ErrorHandler

      mblnForProtocol = True

      If objFxStruct Is Nothing Then objFxStruct = New CdatXML
      mobjFxStruct = objFxStruct

      If Not LoadFxStruct(strAppName, strAppDocType, _
            Nothing, strFileName) Then Exit Function

      If Not InitParsing() Then Exit Function

      With objProtDts
         ' A failed SetAsNew is turned into error 626, which the handler below records with the
         ' protocol's own error text appended.
         If Not .SetAsNew("prot-sch-protocol", strAppName, "", 0, strAppDocType) Then
            Err.Raise(626, , rpLang("CblvFxsParser", 1, 3, 0) & _
                  objProtDts.RpError.Description)
         End If
         .DocumentElement.setAttribute("application-name", strAppName)
         .DocumentElement.setAttribute("schema-name", strAppDocType)
         .DocumentElement.setAttribute("by-fxs", "true")

         ' Binds the pd prefix to the protocol namespace so the pd:elements query can resolve.
         ' Without it the prefixed XPath would fail.
         .DOM.setProperty("SelectionNamespaces", "xmlns:pd='" & rpData.NsActProtD & "'")

         mobjProtElemsElm = .SelectSingleNode("/*/pd:elements")
         ' A new document without an elements container gets one created in the pd namespace.
         If mobjProtElemsElm Is Nothing Then _
            mobjProtElemsElm = InsApdElm(.DocumentElement, "elements")
      End With

      mobjProtlElm = mobjProtElemsElm

      ' Unlike the definition, the protocol starts from the segment element itself under
      ' /document-set. The segment becomes one top-level element with its children nested inside
      ' it.
      objSegmElm = mobjFxStruct.SelectSingleNode("/document-set/*[@v-of]")
      mobjProtlElm = AddProtNodeByElement(objSegmElm, mobjProtlElm)
      ' Stops on either a recorded error number or a Nothing result from the recursive build.
      If mobjError.Number > 0 Or mobjProtlElm Is Nothing Then Exit Function

      ' Registration comes after saving, so a failed save leaves the protocol unregistered.
      If Not objProtDts.Save() Then
         mobjError.AdoptContent(objProtDts.RpError)
         Exit Function
      End If

      ' The protocol is registered under the application and document type together with the
      ' structure's file name.
      rpSettings.AppSettings.SetAppProtocol(strAppName, mobjFxStruct.FileName, strAppDocType)

      Return True

' Reached only through raised errors. It records a fixed message prefix plus Err.Description, and
' the function returns False.
ErrorHandler:
      With mobjError
         .ClassName = "CblvFxsParser"
         .Description = "Tvorba protokolu schematu se nezdařila. " & Err.Description
         .Number = Err.Number
         .ProcedureName = "MakeSchemaProtocol"
      End With

   End Function


   '20080207
   Private Function InitParsing(Optional ByVal blnSkipTypeCounterReset As Boolean = False) As Boolean

      Return True

   End Function

   '20080207
   Private Function LoadFxStruct(ByRef strAppName As String, _
         ByRef strElemType As String, _
         ByRef objMappToAppElm As MSXML2.IXMLDOMElement, _
         Optional ByVal strFileName As String = "") _
         As Boolean
      Dim strErrDescr As String

      If Not mobjFxStruct.Loaded Then

         If strAppName = "" Or strElemType = "" Then

            If objMappToAppElm Is Nothing Then
               strErrDescr = rpLang("CblvFxsParser", 1, 1, 1)
               GoTo ErrorHandler
            Else
               strAppName = Trim(rpU.GetAttribute(objMappToAppElm, "application"))
               strElemType = Trim(rpU.GetAttribute(objMappToAppElm, "document"))

               ' The element must really be mapp-to-app, compared case-insensitively, and both
               ' attributes must be non-empty after trimming.
               If objMappToAppElm.baseName <> "mapp-to-app" Or _
                     strAppName = "" Or strElemType = "" Then

                  strErrDescr = rpLang("CblvFxsParser", 1, 2, 1)
                  GoTo ErrorHandler
               End If

            End If

         End If

      End If

      If strFileName = "" Then
         ' The settings key joins name and type with a colon, so application "Shop" with type
         ' "Order" looks up "Shop:Order".
         strFileName = rpSettings.AppSettings.GetAppTypeFileName(strAppName & _
               ":" & strElemType)
      End If


      ' A loaded structure is reused only when its file name matches and the folder test matches
      ' the application name. Any mismatch forces a reload.
      If Not mobjFxStruct.Loaded Or mobjFxStruct.FileName <> strFileName Or _
            rpU.SubstrAfterLast(mobjFxStruct.Folder, "\") <> strAppName Then

         If Not mobjFxStruct.Load("input-app-fxstruct", strAppName, strElemType, , _
               strFileName, , False) Then

            strErrDescr = mobjFxStruct.RpError.Description
            '20090224
            GoTo ErrorHandler

         End If

      End If

      ' Stored only after success, because PrepareDocumetDef and the External_Application lookup
      ' read these fields.
      mstrAppDocType = strElemType
      '20090122
      mstrAppName = strAppName
      LoadFxStruct = True

      On Error GoTo 0
      Exit Function

' Reached only by GoTo. The description combines localized text, name/type and the load error
' text.
ErrorHandler:
      With mobjError
         .ClassName = "CblvFxsParser"
         .Description = rpLang("CblvFxsParser", 1, 4, 1) & strAppName & "/" & _
               strElemType & rpLang("CblvFxsParser", 1, 4, 2) & _
               strErrDescr & Err.Description
         .Number = 139   '139 = A specified item could not be found
         .ProcedureName = "LoadFxStruct"
      End With

   End Function

   ''' <summary>
   ''' Adds one area or element under the context node and copies the short, lbl and icn attributes.
   ''' It then adds repetition, dad-info, source and a mapping reference. Areas recurse into their
   ''' children, while leaves get a data format string. Returns the new node, or Nothing when a
   ''' descendant fails.
   ''' </summary>
   Private Function AddSegmentNodeByElement(ByRef objFxsElem As MSXML2.IXMLDOMElement, _
         ByRef objContextSegmElm As MSXML2.IXMLDOMElement) _
         As MSXML2.IXMLDOMElement
      Dim objNewElm As MSXML2.IXMLDOMElement
      Dim objRefElm As MSXML2.IXMLDOMElement
      Dim blnIsArea As Boolean = rpU.GetAttribute(objFxsElem, "type") = "a"
      Dim objFxsChldElm As MSXML2.IXMLDOMElement
      Dim strDadInfo As String
      Dim strData As String

      If objFxsElem Is Nothing Or objContextSegmElm Is Nothing Then Exit Function

      objNewElm = rpU.InsertElm(objContextSegmElm, CStr(IIf(blnIsArea, "area", "element")))
      objNewElm.setAttribute("name", objFxsElem.nodeName)
      '20090722
      objNewElm.setAttribute("short", objFxsElem.getAttribute("short"))
      '20100330
      objNewElm.setAttribute("label", objFxsElem.getAttribute("lbl"))
      '20100914
      objNewElm.setAttribute("icon", objFxsElem.getAttribute("icn"))

      ' Repetition is written only for a positive rptbl. For example, rptbl="3" and tb-face="grid"
      ' give "type:user;visible:3;table-face:grid".
      If rpU.ConvAttrToLng(objFxsElem, "rptbl") > 0 Then
         objNewElm.setAttribute("repetition", _
               "type:user" & ";visible:" & objFxsElem.getAttribute("rptbl") & _
               ";table-face:" & objFxsElem.getAttribute("tb-face"))
      End If

      ' For example, dad-id="7" and xds-id="12" give "array:7;xds-id:12". The select-node part is
      ' appended whenever that attribute exists, even if it is empty.
      strDadInfo = "array:" & objFxsElem.getAttribute("dad-id") & _
            ";xds-id:" & objFxsElem.getAttribute("xds-id")
      If Not objFxsElem.getAttributeNode("select-node") Is Nothing Then
         strDadInfo = strDadInfo & ";select-node:" & objFxsElem.getAttribute("select-node")
      End If
      objNewElm.setAttribute("dad-info", strDadInfo)

      ' Maps the one-letter source codes o, c, i and f. Any other or missing code leaves the node
      ' without a source attribute.
      Select Case objFxsElem.getAttribute("src-m")
         Case "o"
            objNewElm.setAttribute("source", "own::")
         Case "c"
            objNewElm.setAttribute("source", "count::")
         Case "i"
            objNewElm.setAttribute("source", "initial::/")
         Case "f"
            objNewElm.setAttribute("source", "foreign::/")
      End Select

      If Not objFxsElem.getAttributeNode("src-keys") Is Nothing Then _
         objNewElm.setAttribute("source-key", objFxsElem.getAttribute("src-keys"))


      objRefElm = rpU.InsertElm(objNewElm, "mapp-to")
      ' The mapping reference is the element's path from GetWayAttrib, prefixed with ":app:".
      objRefElm.setAttribute("ref", ":app:" & rpU.GetWayAttrib(objFxsElem))
      '20080221

      If blnIsArea Then
         ' Only children carrying xds-id become nested nodes. Other children are ignored.
         For Each objFxsChldElm In objFxsElem.selectNodes("*[@xds-id]")
            If AddSegmentNodeByElement(objFxsChldElm, objNewElm) Is Nothing Then
               objNewElm = Nothing
               GoTo EndWithError
            End If
         Next
      Else
         'Format data...
         '20100914
         Select Case objFxsElem.getAttribute("dtw")
            Case "char"
               strData = "type:char" & ";length:" & objFxsElem.getAttribute("dcl")
            Case "varc"
               strData = "type:varchar" & ";max-length:" & objFxsElem.getAttribute("dcl")
            Case "text"
               strData = "type:text" & ";max-length:" & objFxsElem.getAttribute("dcl")
               '20101022
            Case "nkey"
               strData = "type:key"
            Case "numb"
               ' Total digits are the integer plus fraction places. For example, dpl=5 and dsl=2
               ' give "type:number;total-digits:7;fraction-digits:2".
               strData = "type:number" & ";total-digits:" & _
                     (rpU.ConvAttrToLng(objFxsElem, "dpl") + rpU.ConvAttrToLng(objFxsElem, "dsl")) & _
                     ";fraction-digits:" & rpU.ConvAttrToLng(objFxsElem, "dsl")
            Case "curr"
               strData = "type:currency" & ";total-digits:" & _
                     (rpU.ConvAttrToLng(objFxsElem, "dpl") + rpU.ConvAttrToLng(objFxsElem, "dsl")) & _
                     ";fraction-digits:" & rpU.ConvAttrToLng(objFxsElem, "dsl") & _
                     ";currency:" & rpU.GetAttribute(objFxsElem, "dcs")
            Case "bool"
               strData = "type:boolean"
               '20110816
            Case "vide"
               strData = "type:video"
               '20140128
            Case "imag"
               strData = "type:image"
            Case "dttm"
               strData = "type:datetime"
            ' Unrecognized dtw codes pass through unchanged as "type:" plus the code.
            Case Else
               strData = "type:" & objFxsElem.getAttribute("dtw")
         End Select
         objNewElm.setAttribute("data", strData)
         If rpU.GetAttribute(objFxsElem, "init") <> "" Then
            objNewElm.setAttribute("initial", objFxsElem.getAttribute("init"))
         End If
         '20080221
         If rpU.GetAttribute(objFxsElem, "rqd") = "y" Then
            objNewElm.setAttribute("required", "true")
         End If
      End If

      Return objNewElm

EndWithError:
   End Function

   ''' <summary>
   ''' Mirrors AddSegmentNodeByElement for the protocol. Every node is named element, its label
   ''' comes from the label attribute rather than lbl, and repetition becomes multiplicity
   ''' attributes. Returns Nothing if a descendant fails.
   ''' </summary>
   Private Function AddProtNodeByElement(ByRef objFxsElem As MSXML2.IXMLDOMElement, _
         ByRef objContextProtElm As MSXML2.IXMLDOMElement) _
         As MSXML2.IXMLDOMElement
      Dim objNewElm As MSXML2.IXMLDOMElement
      Dim blnIsArea As Boolean = rpU.GetAttribute(objFxsElem, "type") = "a"
      Dim objFxsChldElm As MSXML2.IXMLDOMElement

      If objFxsElem Is Nothing Or objContextProtElm Is Nothing Then Exit Function
      objNewElm = rpU.InsertElm(objContextProtElm, "element")
      objNewElm.setAttribute("name", objFxsElem.nodeName)
      objNewElm.setAttribute("label", objFxsElem.getAttribute("label"))
      ' For example, rptbl="2", min-r="1" and max-r="5" give multiple="true", multiple-min="1" and
      ' multiple-max="5". multiple-max is omitted when max-r is empty or absent.
      If rpU.ConvAttrToLng(objFxsElem, "rptbl") > 0 Then
         objNewElm.setAttribute("multiple", "true")
         objNewElm.setAttribute("multiple-min", rpU.ConvAttrToLng(objFxsElem, "min-r"))
         If rpU.GetAttribute(objFxsElem, "max-r") <> "" Then _
               objNewElm.setAttribute("multiple-max", rpU.GetAttribute(objFxsElem, "max-r"))
      End If

      If blnIsArea Then

         For Each objFxsChldElm In objFxsElem.selectNodes("*[@xds-id]")
            If AddProtNodeByElement(objFxsChldElm, objNewElm) Is Nothing Then
               objNewElm = Nothing
               GoTo EndWithError
            End If
         Next

      Else

         With objNewElm
            '20120811
            Select Case objFxsElem.getAttribute("dtw")
               Case "char"
                  .setAttribute("content-value", "string")
                  .setAttribute("length", objFxsElem.getAttribute("dcl"))
               Case "varc", "text"
                  .setAttribute("content-value", "string")
                  .setAttribute("max-length", objFxsElem.getAttribute("dcl"))
                  '20121008
               Case "nkey"
                  .setAttribute("content-value", "number")
                  ' A key records only dpl as its digit count, with no fraction digits.
                  .setAttribute("total-digits", CStr(rpU.ConvAttrToLng(objFxsElem, "dpl")))
               ' Currency shares the number mapping, so the currency code that the definition
               ' records is not kept here.
               Case "numb", "curr"
                  .setAttribute("content-value", "number")
                  '20120416
                  .setAttribute("total-digits", _
                        CStr(rpU.ConvAttrToLng(objFxsElem, "dpl") + rpU.ConvAttrToLng(objFxsElem, "dsl")))
                  .setAttribute("fraction-digits", CStr(rpU.ConvAttrToLng(objFxsElem, "dsl")))
               Case "bool"
                  .setAttribute("content-value", "boolean")
                  '20140128
               Case "imag", "vide"
                  .setAttribute("content-value", "string")
               Case "dttm"
                  .setAttribute("content-value", "datetime")
               Case Else
                  .setAttribute("content-value", objFxsElem.getAttribute("dtw"))
            End Select
         End With
         ' The default value goes into init here, whereas the definition uses an attribute named
         ' initial.
         If rpU.GetAttribute(objFxsElem, "init") <> "" Then
            objNewElm.setAttribute("init", objFxsElem.getAttribute("init"))
         End If
         If rpU.GetAttribute(objFxsElem, "rqd") = "y" Then
            objNewElm.setAttribute("required", "true")
         End If

      End If

      Return objNewElm

EndWithError:
   End Function


   '20080114
   Private Function PrepareDocumetDef() As MSXML2.IXMLDOMElement
      Dim objDocDefElm As MSXML2.IXMLDOMElement
      Dim objMapsToElm As MSXML2.IXMLDOMElement

      objDocDefElm = mobjFxStruct.DOM.createElement("DocumentDef")

      rpU.InsertElm(objDocDefElm, "label").text = mstrAppDocType
      rpU.InsertElm(objDocDefElm, "name").text = mstrAppDocType
      objMapsToElm = rpU.InsertElm(objDocDefElm, "mapp-to-app")
      objMapsToElm.setAttribute("application", mstrAppName)
      objMapsToElm.setAttribute("document", mstrAppDocType)
      objMapsToElm.setAttribute("purpose", APP_PPS)

      rpU.InsertElm(objDocDefElm, "content")
      rpU.InsertElm(objDocDefElm, "services")

      Return objDocDefElm

   End Function

   ''' <summary>
   ''' Inserts a child with the pd prefix under the given parent. An empty local name returns
   ''' Nothing without inserting.
   ''' </summary>
   Private Function InsApdElm(ByRef objParElm As MSXML2.IXMLDOMElement, _
         ByRef strLocalName As String) _
         As MSXML2.IXMLDOMElement

      If strLocalName = "" Then Exit Function

      With rpU
         Return .InsertElm(objParElm, "pd:" & strLocalName, False, , , True)
      End With

   End Function

   '20080609
   Public ReadOnly Property RpError() As CError
      Get
         Return mobjError
      End Get
   End Property

   '20080609
   Private Sub SetModuleError(ByVal lngNo As Long, _
         ByVal strDescr As String, _
         ByVal strProcNm As String)

      If strDescr = "" Then strDescr = "Schema error."
      With mobjError
         .ClassName = "CblvFxsParser"
         .Description = strDescr
         .Number = lngNo
         .ProcedureName = strProcNm
      End With

   End Sub

End Class
