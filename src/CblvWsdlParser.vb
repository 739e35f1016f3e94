' Reads a WSDL description into MSXML documents, gathers the XSD schemas it defines or imports,
' and turns each SOAP-over-HTTP service into a protocol XML document of request groups and
' request/response structures. Load parses the main WSDL, checks that its root is wsdl:definitions
' with a targetNamespace, and loads every wsdl:import recursively into mobjWsdlImps, wrapping bare
' XSD files in a wsdl:definitions shell. HarwestSchemasCopy copies the wsdl:types schemas of the
' main and imported WSDLs into mobjXsdSchemaList, merging includes and following xsd:import
' chains, and can save them as numbered files. MakeQuavarelWsProtocol gives that list to a new
' CblvXsdSchema and walks service, port, binding, portType and message elements down to
' SetElementByPartDef, which builds the structure nodes. Failures set mstrErr through inErr, which
' also writes to the mobjPP log, and Option Compare Text makes every string = and <> comparison
' here case-insensitive.
Option Compare Text

Imports sellaVan.RpTransfer
Imports MSXML2

''' <summary>
''' Calls are expected in the order Load, HarwestSchemasCopy, MakeQuavarelWsProtocol:
''' HarwestSchemasCopy returns False unless Load succeeded, and MakeQuavarelWsProtocol only passes
''' schemas to CblvXsdSchema when the list was filled first.
''' </summary>
Friend Class CblvWsdlParser


    ''' <summary>
    ''' Created anew on each MakeQuavarelWsProtocol call and fed the harvested schema list;
    ''' SetElementByPartDef uses it to turn element and type references into protocol nodes, so it
    ''' must exist before any binding is processed.
    ''' </summary>
    Private mobjXsdSchema As CblvXsdSchema
    ''' <summary>
    ''' Starts empty (UBound -1) and grows by ReDim Preserve. Index 0 is the first schema inserted,
    ''' normally the main WSDL's own schema, and is saved under the unsuffixed XsdFileName;
    ''' ImportSchemas and IsSchemaNsListed keep entries mostly unique by targetNamespace.
    ''' </summary>
    Private mobjXsdSchemaList() As CdatXML = {}
    ''' <summary>
    ''' Progress and error log; inErr and most failure paths write here, and its Destination is set
    ''' once in the constructor.
    ''' </summary>
    Private mobjPP As New CDatTxtProtocol

    ''' <summary>
    ''' Becomes True only at the very end of a successful Load, after all imports were read;
    ''' HarwestSchemasCopy refuses to run while it is False.
    ''' </summary>
    Private mblnLoaded As Boolean = False           'Åtení do DOM probìhlo
    ''' <summary>
    ''' Filled by ReadImports in load order and shared by its recursive calls, so a document
    ''' imported from several places is held once; every entry ends up with a wsdl:definitions root.
    ''' </summary>
    Private mobjWsdlImps() As CdatXML = {}          'Definice deklarované v rámci volaných sdílených WSDLs (import)
    Private mstrXsdFileName As String = ""          'Uses to store the outcome Xsd schema(s). Has to have an "app-token" to branch versions
    Private mstrXsdFolder As String = ""            'Uses to store the outcome Xsd schema(s) inside
    ''' <summary>
    ''' Set by Load from the main root; GetWsdlRootNodeByRef uses it to route references to the main
    ''' WSDL, and the "___" application name derives the service name from it.
    ''' </summary>
    Private mstrMainTgtNS As String = "" 'Target NameSpace správce þeska 
    Private mobjWsdl As New CdatXML                 'hlavní WSDL 

    ''' <summary>
    ''' Assigned only in MakeQuavarelWsProtocol; schemas created during HarwestSchemasCopy are
    ''' tagged with whatever value it holds at that moment.
    ''' </summary>
    Private mstrAppName As String                   'referenèní název aplikace
    ''' <summary>
    ''' Written through inErr (logged) or directly; it is never cleared by this class, and
    ''' MakeProtocolByServiceNode reads it to tell a real failure from a skipped binding.
    ''' </summary>
    Private mstrErr As String                       'description of last error
    ''' <summary>
    ''' These four namespace URIs start from the rpData defaults and can be replaced through the
    ''' NameSpaceUri* properties; the first three feed the XPath prefixes registered by
    ''' RefreshSelectionNSs.
    ''' </summary>
    Private mstrNsSoapEnv As String = rpData.NsSoapEnv
    Private mstrNsWsdlSoap As String = rpData.NsWsdlSoap
    Private mstrNsWsdl As String = rpData.NsWsdl
    Private mstrNsXsd As String = rpData.NsXsd
    ''' <summary>
    ''' The main WSDL DOM exists before anything is loaded, so the selection prefixes can be
    ''' registered on it here.
    ''' </summary>
    Public Sub New()
        ' The log path is the last version's location setting joined with two further settings by
        ' backslashes.
        mobjPP.Destination = rpSettings.AppSettings.VersionsLastVersionPropertyValue("location") & "\" & rpSettings.System_Renamed.SfDevelop & "\" & rpSettings.System_Renamed.FlDevlProtocol
        RefreshSelectionNSs()
    End Sub
    ''' <summary>
    ''' Returns True only when the file parses, its root is wsdl:definitions in the configured WSDL
    ''' namespace, it has a targetNamespace, and every wsdl:import could be loaded; any failure
    ''' leaves Loaded False and an error in sError.
    ''' </summary>
    Public Function Load(ByRef strPath As String) As Boolean
        mblnLoaded = False
        Load = False

        mobjPP.AddLine(rpLang("CblvWsdlParser", 1, 1) & strPath)
        If Not mobjWsdl.LoadDom(strPath) Then
            inErr = rpLang("CblvWsdlParser", 1, 2) & strPath & rpLang("CblvWsdlParser", 1, 2, 2) & mobjWsdl.RpError.Description
            GoTo ExitFunction
        End If
        Dim strNodeName As String
        strNodeName = mobjWsdl.DocumentElement.nodeName
        ' The prefix is stripped so any alias works, e.g. "wsdl:definitions" or "w:definitions"
        ' both give "definitions"; under Option Compare Text "Definitions" would match too.
        If InStr(strNodeName, ":") > 0 Then strNodeName = rpU.SubstrAfter(strNodeName, ":")

        ' Local name and namespace must both match; the error text includes the first 700
        ' characters of the document to show what was actually loaded.
        If strNodeName <> "definitions" Or mobjWsdl.DocumentElement.namespaceURI <> mstrNsWsdl Then
            inErr = rpLang("CblvWsdlParser", 1, 3) & mstrNsWsdl & "'. " & vbCrLf & vbCrLf & rpLang("CblvWsdlParser", 1, 3, 2) & vbCrLf & Left(mobjWsdl.DOM.xml, 700)
            GoTo ExitFunction
        End If
        ' TargetNsUri reads the root's targetNamespace; without it schemas and references could
        ' not be matched to this document later.
        If TargetNsUri = "" Then
            inErr = rpLang("CblvWsdlParser", 1, 4)
            GoTo ExitFunction
        End If

        mstrMainTgtNS = rpU.GetAttribute(mobjWsdl.DocumentElement, "targetNamespace")
        Dim strNsTgtElmAlias As String
        strNsTgtElmAlias = rpU.GetNsNameByUri(mobjWsdl.DocumentElement, mstrMainTgtNS)
        If strNsTgtElmAlias = "" Then strNsTgtElmAlias = "tns"

        ' With no arguments ReadImports walks the main DOM and resolves locations against the main
        ' WSDL's location.
        If Not ReadImports() Then GoTo ExitFunction
        mobjPP.AddLine(rpLang("CblvWsdlParser", 1, 5))

        ' The flag is set only after all imports were read, so a failing import leaves the parser
        ' unusable for HarwestSchemasCopy.
        mblnLoaded = True
        Load = True
ExitFunction:

    End Function
    ''' <summary>
    ''' Collects schemas from the main WSDL first and then from each imported document, so the main
    ''' one's own schema lands at index 0. With blnSaveItToFiles, XsdFileName and XsdFolder both set
    ''' and a non-empty list, it rewrites schemaLocation attributes to the saved file names and
    ''' writes every schema; otherwise it returns True without writing. Calling it twice appends to
    ''' the same list again, subject to the namespace checks.
    ''' </summary>
    Public Function HarwestSchemasCopy(Optional ByVal strAppName As String = "", Optional ByVal blnSaveItToFiles As Boolean = False, Optional ByVal blnMainSchemaAllreadyInserted As Boolean = False, Optional ByVal blnRegisterXsdsOnSave As Boolean = False) As Boolean
        HarwestSchemasCopy = False
        Dim strFileLocAr() As String
        Dim strTgtNSUri_NEEDED As String
        Dim lngI As Long, lngJ As Long
        Dim strXsdName As String
        mobjPP.AddLine(rpLang("CblvWsdlParser", 1, 6))
        If Not mblnLoaded Then
            GoTo ExitFunction
        End If
        'Fills mobjWsdlImps()
        If Not GetOneWsdlSchemas(mobjWsdl) Then GoTo ExitFunction
        ' With no imports UBound is -1 and the loop body never runs.
        For lngI = 0 To UBound(mobjWsdlImps)
            If Not GetOneWsdlSchemas(mobjWsdlImps(lngI)) Then GoTo ExitFunction
        Next

        If blnSaveItToFiles Then
            If XsdFileName <> "" And XsdFolder <> "" Then
                If UBound(mobjXsdSchemaList) >= 0 Then
                    'UloŽení do adresáøe:
                    For lngI = UBound(mobjXsdSchemaList) To 1 Step -1
                        strFileLocAr = Split(XsdFileName, ".")
                        ' "&" binds looser than "+", so the suffix is "-00" followed by lngI + 1:
                        ' for XsdFileName "app.xsd" and lngI 2 the split gives {"app","xsd"} and
                        ' the file name becomes "app-003.xsd"; a name without a dot, "schema",
                        ' becomes "schema-003".
                        strFileLocAr(0) = strFileLocAr(0) & "-00" & lngI + 1
                        strTgtNSUri_NEEDED = rpU.GetAttribute(mobjXsdSchemaList(lngI).DocumentElement, "targetNamespace")
                        For lngJ = 0 To UBound(mobjXsdSchemaList)
                            ' In every schema, including this one, the first xsd:import of this
                            ' schema's namespace gets schemaLocation set to the new file name, so
                            ' the saved set refers to itself rather than to the original
                            ' locations.
                            rpU.SetAttribute(mobjXsdSchemaList(lngJ).SelectSingleNode("/*/xsd:import[@namespace='" & strTgtNSUri_NEEDED & "']"), "schemaLocation", Join(strFileLocAr, "."), "")
                        Next
                        ' Files are written into XsdFolder joined by a backslash; a failed save
                        ' stops the whole run with the schema index in the error.
                        If Not mobjXsdSchemaList(lngI).SaveAs(XsdFolder & "\" & Join(strFileLocAr, ".")) Then
                            inErr = rpLang("CblvWsdlParser", 1, 7, 1) & lngI & rpLang("CblvWsdlParser", 1, 7, 2) & mobjXsdSchemaList(lngI).RpError.Description
                            GoTo ExitFunction
                        End If
                        If blnRegisterXsdsOnSave Then
                            ' Each saved file name is registered for strAppName in the application
                            ' settings when requested.
                            RpTransfer.rpSettings.AppSettings.SetAppSchema(strAppName, Join(strFileLocAr, "."))
                        End If
                    Next
                    'Master XSD
                    If Not mobjXsdSchemaList(0).SaveAs(XsdFolder & "\" & XsdFileName) Then
                        inErr = rpLang("CblvWsdlParser", 1, 7, 1) & lngI & rpLang("CblvWsdlParser", 1, 7, 2) & mobjXsdSchemaList(0).RpError.Description
                        GoTo ExitFunction
                    End If
                    If blnRegisterXsdsOnSave Then
                        RpTransfer.rpSettings.AppSettings.SetAppSchema(strAppName, XsdFileName)
                    End If
                End If

            End If
        End If
        ' Success is reported even when nothing was written because the save options were off or
        ' incomplete.
        HarwestSchemasCopy = True
        mobjPP.AddLine(rpLang("CblvWsdlParser", 1, 8))

ExitFunction:
    End Function
    ''' <summary>
    ''' Copies the schemas of one WSDL document into mobjXsdSchemaList. It first picks the
    ''' document's own schema, the one whose targetNamespace equals the WSDL's, or failing that one
    ''' that imports that namespace, and inserts it; then it inserts every other schema in
    ''' wsdl:types whose namespace differs and is not yet listed. A WSDL without targetNamespace is
    ''' an error.
    ''' </summary>
    Private Function GetOneWsdlSchemas(ByRef objWsdl As CdatXML) As Boolean
        GetOneWsdlSchemas = False

        Dim strTgtNSUri As String
        Dim objSchmElm As MSXML2.IXMLDOMElement
        ' Trim removes surrounding spaces before the value is placed into the XPath filters below.
        strTgtNSUri = Trim(rpU.GetAttribute(objWsdl.DocumentElement, "targetNamespace"))

        If strTgtNSUri = "" Then
            inErr = "WSDL " & objWsdl.FileName & rpLang("CblvWsdlParser", 1, 9)
            GoTo ExitFunction
        End If

        objSchmElm = objWsdl.SelectSingleNode("/*/wsdl:types/xsd:schema[@targetNamespace='" & strTgtNSUri & "']")
        If objSchmElm Is Nothing Then
            ' Fallback for a wsdl:types schema that has a different or no targetNamespace but
            ' imports the WSDL's namespace.
            objSchmElm = objWsdl.SelectSingleNode("/*/wsdl:types/xsd:schema[xsd:import[@namespace='" & strTgtNSUri & "']]")
        End If
        ' Captured before the insert call because InsertOneSchemaByNodeFromWsdl takes the element
        ' ByRef and replaces it with the appended clone; the original is needed to skip the
        ' fallback schema, which the loop below would otherwise select again.
        Dim xeFirstSchm As MSXML2.IXMLDOMElement = objSchmElm
        If Not objSchmElm Is Nothing Then
            If Not InsertOneSchemaByNodeFromWsdl(objSchmElm, objWsdl) Then GoTo ExitFunction
        End If
        Dim schemaEl As MSXML2.IXMLDOMElement
        With objWsdl
            For Each schemaEl In .selectNodes("/*/wsdl:types/xsd:schema[not(@targetNamespace='" & strTgtNSUri & "')]")
                ' IsSchemaNsListed returns False for an empty namespace, so a schema without
                ' targetNamespace is always inserted and then receives this WSDL's namespace.
                If Not schemaEl Is xeFirstSchm And Not IsSchemaNsListed(rpU.GetAttribute(schemaEl, "targetNamespace")) Then
                    ' The WSDL's namespace is passed as the value to use when the schema itself
                    ' has no targetNamespace.
                    If Not InsertOneSchemaByNodeFromWsdl(schemaEl, objWsdl, strTgtNSUri) Then GoTo ExitFunction
                End If
            Next
        End With
        GetOneWsdlSchemas = True

ExitFunction:
    End Function
    ''' <summary>
    ''' True when any harvested schema's root has this targetNamespace; an empty value is never
    ''' counted as listed.
    ''' </summary>
    Private Function IsSchemaNsListed(ByVal strTnsUri As String) As Boolean
        Dim lngX As Long
        If strTnsUri = "" Then Return False
        For lngX = 0 To UBound(mobjXsdSchemaList)
            If rpU.GetAttribute(mobjXsdSchemaList(lngX).DocumentElement, "targetNamespace") = strTnsUri Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Appends a new schema document made from a deep clone of objSchmElm, copies the namespace
    ''' declarations of the WSDL root onto it so prefixes declared only on wsdl:definitions still
    ''' resolve, fills in a missing targetNamespace, merges its includes and then follows its
    ''' xsd:import elements. strNsDeclar starts empty and collects the include locations handled for
    ''' this schema and all schemas it imports.
    ''' </summary>
    Private Function InsertOneSchemaByNodeFromWsdl(ByRef objSchmElm As MSXML2.IXMLDOMElement, ByRef objWsdl As CdatXML, Optional ByVal strTnsUriIfMissing As String = "") As Boolean
        Dim strNsDeclar() As String = {}
        InsertOneSchemaByNodeFromWsdl = False

        Dim strTgtNSUri As String
        Dim lngNewSchmEl As Long = UBound(mobjXsdSchemaList) + 1
        ' The slot is reserved before includes and imports are processed, so schemas found by
        ' ImportSchemas are appended after it and index 0 stays the first inserted schema.
        ReDim Preserve mobjXsdSchemaList(lngNewSchmEl)

        mobjXsdSchemaList(lngNewSchmEl) = New CdatXML
        mobjXsdSchemaList(lngNewSchmEl).SetAsNew("input-app-schema", mstrAppName)

        ' cloneNode(True) copies the whole subtree, leaving the WSDL untouched; objSchmElm, and
        ' the caller's variable with it, now points to the clone inside the new document.
        objSchmElm = mobjXsdSchemaList(lngNewSchmEl).DOM.appendChild(objSchmElm.cloneNode(True))
        If Not rpU.ProvideAllXmlnsAttribsFromTo(objWsdl.DocumentElement, objSchmElm) Then
            ' This path stores the error directly without adding it to the log.
            mstrErr = rpU.sError
            GoTo ExitFunction
        End If
        strTgtNSUri = rpU.GetAttribute(mobjXsdSchemaList(lngNewSchmEl).DocumentElement, "targetNamespace")
        ' Example: a schema without targetNamespace found in a WSDL whose namespace is "urn:a"
        ' gets "urn:a" written onto its root.
        If strTgtNSUri = "" Then strTgtNSUri = strTnsUriIfMissing
        If rpU.GetAttribute(objSchmElm, "targetNamespace") = "" Then
            rpU.SetAttribute(objSchmElm, "targetNamespace", strTgtNSUri, "")
        End If

        SetXsdDomProperties(mobjXsdSchemaList(lngNewSchmEl).DOM)
        ' Includes are merged before imports are followed, so xsd:import elements brought in by
        ' included files are seen by ImportSchemas.
        If Not ProvideSchemaInclude(mobjXsdSchemaList(lngNewSchmEl), strNsDeclar) Then GoTo ExitFunction
        If Not ImportSchemas(mobjXsdSchemaList(lngNewSchmEl), objWsdl, strNsDeclar) Then GoTo ExitFunction

        InsertOneSchemaByNodeFromWsdl = True

ExitFunction:
    End Function
    ''' <summary>
    ''' Walks the xsd:import elements with a namespace in objDefaultSchema and recurses into each
    ''' newly added schema. The recursion ends because every added schema carries the imported
    ''' namespace, so a second visit to it finds it already listed at the check below.
    ''' </summary>
    Private Function ImportSchemas(ByRef objDefaultSchema As CdatXML, ByRef objSourceWsdl As CdatXML, ByRef strIncludes() As String) As Boolean
        '
        'This function assignes NEW mobjXsdSchemaList element that represents 
        'schema loaded by "location" attribute of the "import" element that represents Default Xsd schema in default Wsdl.
        'The collection of imported schemas is required to be unique by tnsUri value
        'That is why no new mobjXsdSchemaList() element is assigned if such "tns" of the import(ed) schema is equal 
        'to those that are from the imported schemas.
        '
        ImportSchemas = False
        Dim strNsLocals() As String = {}
        Dim xnlImp As MSXML2.IXMLDOMNodeList 'xsd:import elements of default schema
        Dim xeImp, _
            xeSchm As MSXML2.IXMLDOMElement
        Dim strNsDefault, _
            strFileName, _
            strTnsUri, _
            strTnsNcname As String
        Dim lngNewSchmEl As Long
        Dim lngXsdEl As Long

        'Reading of "import" elements of default Xsd
        With objDefaultSchema
            ' Only top-level imports with a namespace attribute are followed; imports without one
            ' are ignored.
            For Each xeImp In .SelectNodes("/*/xsd:import[@namespace]")
                Dim blnAlreadyLoaded As Boolean = False
                strTnsNcname = ""
                strTnsUri = xeImp.getAttribute("namespace")

                ' A namespace already held by any harvested schema is skipped, which keeps the
                ' list unique by namespace and stops import cycles.
                For lngXsdEl = 0 To UBound(mobjXsdSchemaList)
                    If rpU.GetAttribute(mobjXsdSchemaList(lngXsdEl).DocumentElement, "targetNamespace") = strTnsUri Then
                        blnAlreadyLoaded = True
                        Exit For
                    End If
                Next
                If Not blnAlreadyLoaded Then
                    Dim xeXsdSrc As MSXML2.IXMLDOMElement
                    ' A schema defined inline in the same WSDL's wsdl:types wins over the
                    ' schemaLocation, so no file is read for it.
                    xeXsdSrc = objSourceWsdl.SelectSingleNode("/*/wsdl:types/xsd:schema[@targetNamespace='" & strTnsUri & "']")
                    If Not xeXsdSrc Is Nothing Then
                        'import is fully expressed in the WSDL's wsdl:types schema
                        lngNewSchmEl = UBound(mobjXsdSchemaList) + 1
                        ReDim Preserve mobjXsdSchemaList(lngNewSchmEl)

                        mobjXsdSchemaList(lngNewSchmEl) = New CdatXML
                        mobjXsdSchemaList(lngNewSchmEl).SetAsNew("input-app-schema", mstrAppName)
                        xeXsdSrc = mobjXsdSchemaList(lngNewSchmEl).DOM.appendChild(xeXsdSrc.cloneNode(True))
                        ' The clone gets the WSDL root's namespace declarations for the same
                        ' reason as in InsertOneSchemaByNodeFromWsdl.
                        If Not rpU.ProvideAllXmlnsAttribsFromTo(objSourceWsdl.DocumentElement, xeXsdSrc) Then
                            inErr = rpU.sError
                            GoTo ExitFunction
                        End If
                        strNsLocals = rpU.ColectBranchNss(xeXsdSrc, Nothing)
                        For lngXsdEl = 0 To UBound(strNsLocals)
                            If rpU.SubstrAfter(strNsLocals(lngXsdEl), ":") = strTnsUri Then
                                strTnsNcname = rpU.SubstrBefore(strNsLocals(lngXsdEl), ":")
                                Exit For
                            End If
                        Next
                        SetXsdDomProperties(mobjXsdSchemaList(lngNewSchmEl).DOM)
                    Else
                        'Dependency of the WSDL on (an)other XSD/WSDL is not expressed in same WSDL(s)
                        strFileName = rpU.GetAttribute(xeImp, "schemaLocation")
                        ' An import that is neither inline nor has a schemaLocation cannot be
                        ' resolved and stops the harvest.
                        If strFileName = "" Then
                            inErr = "Pro jmenný prostor '" & strTnsUri & rpLang("CblvWsdlParser", 1, 10, 1)
                            GoTo ExitFunction
                        End If
                        For lngXsdEl = 0 To UBound(mobjXsdSchemaList)
                            If mobjXsdSchemaList(lngXsdEl).Location = strFileName Then
                                blnAlreadyLoaded = True
                                Exit For
                            End If
                        Next
                        If Not blnAlreadyLoaded Then
                            lngNewSchmEl = UBound(mobjXsdSchemaList) + 1
                            ReDim Preserve mobjXsdSchemaList(lngNewSchmEl)
                            mobjXsdSchemaList(lngNewSchmEl) = New CdatXML
                            SetXsdDomProperties(mobjXsdSchemaList(lngNewSchmEl).DOM)
                            ' The relative location is resolved against the importing schema's own
                            ' file, or against the WSDL's location when the schema was cloned out
                            ' of a WSDL and has no location; e.g. WSDL "C:\ws\svc.wsdl" and
                            ' schemaLocation "types/a.xsd" give "C:\ws\types\a.xsd".
                            If Not mobjXsdSchemaList(lngNewSchmEl).LoadDom(GetReadLocation(strFileName, IIf(objDefaultSchema.Location = "", objSourceWsdl.Location, objDefaultSchema.Location))) Then
                                inErr = rpLang("CblvWsdlParser", 2, 11, 1) & mobjXsdSchemaList(lngNewSchmEl).RpError.Description
                                GoTo ExitFunction
                            End If

                            ' The loaded root must be in the configured XSD namespace (any local
                            ' name) and declare exactly the namespace the import asked for.
                            If Not IsElemInTheNs(mobjXsdSchemaList(lngNewSchmEl).DocumentElement, mstrNsXsd, "") Or rpU.GetAttribute(mobjXsdSchemaList(lngNewSchmEl).DocumentElement, "targetNamespace") <> strTnsUri Then
                                inErr = rpLang("CblvWsdlParser", 1, 11)
                                GoTo ExitFunction
                            End If
                        End If
                    End If
                    'Podržba pro included schemy
                    If Not ProvideSchemaInclude(mobjXsdSchemaList(lngNewSchmEl), strIncludes) Then GoTo ExitFunction
                    'DEKLARACE IMPORTOVANÝCH SCHÉMAT v téle schématu
                    If Not ImportSchemas(mobjXsdSchemaList(lngNewSchmEl), objSourceWsdl, strIncludes) Then GoTo ExitFunction
                End If
            Next
        End With

        ImportSchemas = True

ExitFunction:
    End Function
    ''' <summary>
    ''' Merges the top-level content of each xsd:include and xsd:redefine with a non-empty
    ''' schemaLocation into objDefaultSchema and removes the referring element. Included files must
    ''' have the same targetNamespace; nested includes are flattened first by recursion, and
    ''' strIncludedLocs records every merged location so each file is merged once and cycles end.
    ''' </summary>
    Private Function ProvideSchemaInclude(ByRef objDefaultSchema As CdatXML, ByRef strIncludedLocs() As String) As Boolean
        '
        'This function checks for included schemas. If any it adds its location into strIncludedLocs array.
        'It returns False in Error case.
        '
        Dim xnlIncl As MSXML2.IXMLDOMNodeList
        Dim xeSchl As MSXML2.IXMLDOMElement, xeImpN As MSXML2.IXMLDOMElement
        Dim xeInclNode As MSXML2.IXMLDOMElement
        Dim strTnsUri,
            strFormDflt,
            strAttributeFormDefault,
            strLocation,
            strLocationR As String
        Dim objInclSchm As CdatXML
        Dim blnInSet As Boolean = False
        Dim lngX As Long

        ProvideSchemaInclude = False

        'Reading of "include" and "redefine" elements of default Xsd
        With objDefaultSchema
            ' The including schema's namespace and form defaults are read once, before any content
            ' is merged.
            strTnsUri = rpU.GetAttribute(objDefaultSchema.DocumentElement, "targetNamespace")
            strFormDflt = rpU.GetAttribute(objDefaultSchema.DocumentElement, "elementFormDefault")
            strAttributeFormDefault = rpU.GetAttribute(objDefaultSchema.DocumentElement, "attributeFormDefault")
            For Each xeSchl In .SelectNodes("/*/xsd:*[(local-name()='include' or local-name()='redefine') and @schemaLocation[.!='']]")
                blnInSet = False
                objInclSchm = New CdatXML
                strLocationR = xeSchl.getAttribute("schemaLocation")
                ' Example: "common.xsd" becomes the main WSDL's folder plus "/common.xsd", while
                ' "sub/common.xsd" or "..\common.xsd" is left for GetReadLocation to resolve.
                If strLocationR.IndexOf("/") < 0 And strLocationR.IndexOf("\") < 0 Then
                    'Local folder is added if there is no folder info in the included schema location
                    strLocationR = mobjWsdl.Folder & "/" & strLocationR
                End If
                ' A schema including its own location is skipped.
                If strLocationR = objDefaultSchema.Location Then
                    blnInSet = True
                End If
                For lngX = 0 To UBound(strIncludedLocs)
                    If strIncludedLocs(lngX) = strLocationR Then
                        blnInSet = True
                        Exit For
                    End If
                Next
                If Not blnInSet Then
                    If Not objInclSchm.LoadDom(GetReadLocation(strLocationR, objDefaultSchema.Location)) Then
                        inErr = rpLang("CblvWsdlParser", 2, 12, 1) & objInclSchm.RpError.Description
                        GoTo ExitFunction
                    End If
                    ' The namespace must match exactly, so an included file without
                    ' targetNamespace is rejected unless the including schema also has none.
                    If rpU.GetAttribute(objInclSchm.DocumentElement, "targetNamespace") <> strTnsUri Then
                        inErr = rpLang("CblvWsdlParser", 2, 13, 1)
                        GoTo ExitFunction
                    End If
                    'Propagation of default (its DOMs root element) namespaces from WSDl root elem.
                    If strAttributeFormDefault = "" And rpU.GetAttribute(objInclSchm.DocumentElement, "attributeFormDefault") <> "" Then
                        strAttributeFormDefault = objInclSchm.DocumentElement.getAttribute("attributeFormDefault")
                        objDefaultSchema.DocumentElement.setAttribute("attributeFormDefault", strAttributeFormDefault)
                    End If
                    If strFormDflt = "" And rpU.GetAttribute(objInclSchm.DocumentElement, "elementFormDefault") <> "" Then
                        strFormDflt = objInclSchm.DocumentElement.getAttribute("elementFormDefault")
                        objDefaultSchema.DocumentElement.setAttribute("elementFormDefault", strFormDflt)
                    End If
                    ' The location is recorded before recursing so a nested include of the same
                    ' file is skipped instead of looping.
                    rpU.AddStringToArray(strIncludedLocs, strLocationR, False, False, False)
                    SetXsdDomProperties(objInclSchm.DOM)

                    ' Recursion merges the included file's own includes into objInclSchm first, so
                    ' the nodes moved below already contain them.
                    If Not ProvideSchemaInclude(objInclSchm, strIncludedLocs) Then GoTo ExitFunction
                    'Now we can add all included Xsd schema's tree items to the target of defa....schema
                    xnlIncl = objInclSchm.SelectNodes("/xsd:schema/xsd:*[local-name()!='include' and local-name()!='redefine']")
                    ' The first top-level child that is not an include or import serves as an
                    ' insertion point that keeps such declarations at the top of the schema.
                    xeImpN = objDefaultSchema.SelectSingleNode("/xsd:schema/xsd:*[local-name()!='include' and local-name()!='include' and local-name()!='import'][1]")

                    ' Nodes are appended to the including schema's root in document order.
                    For Each xeInclNode In xnlIncl
                        If xeInclNode.baseName = "redefine" And Not xeImpN Is Nothing Then
                            objDefaultSchema.DocumentElement.insertBefore(xeInclNode, xeImpN)
                        Else
                            objDefaultSchema.DocumentElement.appendChild(xeInclNode)
                        End If
                    Next
                    ' The include or redefine element is removed once its content has been merged.
                    xeSchl.parentNode.removeChild(xeSchl)
                End If
            Next
        End With

        ProvideSchemaInclude = True

ExitFunction:
    End Function
    ''' <summary>
    ''' Stores a validated application name, gives a new CblvXsdSchema the harvested schema list,
    ''' and builds one protocol document for each wsdl:service with a non-empty name in the main
    ''' WSDL; services of imported documents are not visited. The first failing service ends the
    ''' run, and a WSDL without any named service is an error.
    ''' </summary>
    Public Function MakeQuavarelWsProtocol(ByVal strAppName As String) As Boolean
        Dim xnlService As MSXML2.IXMLDOMNodeList
        Dim xeSvce As MSXML2.IXMLDOMElement

        MakeQuavarelWsProtocol = False
        mobjPP.AddLine(" - - - ")

        mobjPP.AddLine(rpLang("CblvWsdlParser", 3, 1))
        If Not rpU.IsItValidQName(strAppName, False, False, True) Then
            inErr = rpLang("CblvWsdlParser", 3, 2)
            GoTo ExitFunction
        End If
        mstrAppName = strAppName
        mobjXsdSchema = New CblvXsdSchema
        ' When no schemas were harvested the schema helper is left without a list.
        If UBound(mobjXsdSchemaList) >= 0 Then
            If Not mobjXsdSchema.SetSchemaListToUse(mobjXsdSchemaList, mstrAppName) Then
                inErr = rpLang("CblvWsdlParser", 3, 3)
                GoTo ExitFunction
            End If
        End If
        'Parsing based on: wsdl:service a wsdl:port/soap:address@location[.!='']
        xnlService = mobjWsdl.SelectNodes("/*/wsdl:service[@name[.!=''] ]")
        For Each xeSvce In xnlService
            If Not MakeProtocolByServiceNode(xeSvce) Then
                mobjPP.AddLine(rpLang("CblvWsdlParser", 3, 4))
                mobjPP.AddLine(" - - - ")
                GoTo ExitFunction
            End If
        Next
        ' The count is checked after the loop; with zero services the loop simply does not run.
        If xnlService.length = 0 Then
            inErr = rpLang("CblvWsdlParser", 3, 5)
            GoTo ExitFunction
        End If
        MakeQuavarelWsProtocol = True
        mobjPP.AddLine(rpLang("CblvWsdlParser", 3, 6))
        mobjPP.AddLine(" - - - ")

ExitFunction:
    End Function
    ''' <summary>
    ''' Builds and saves the protocol of one service. Each wsdl:port with a name, a binding and a
    ''' soap:address location is resolved to its binding and passed to
    ''' MakeRequestsByOperationsInBinding; the service counts as successful when at least one port
    ''' produced requests, and is then registered in the application settings and saved.
    ''' </summary>
    Private Function MakeProtocolByServiceNode(ByRef objSvcElem As MSXML2.IXMLDOMElement) As Boolean
        Dim xnlAddr As MSXML2.IXMLDOMNodeList
        Dim xeAddr As MSXML2.IXMLDOMElement
        Dim blnAnyReqAdded As Boolean = False
        Dim objPtcl As New CdatXML

        MakeProtocolByServiceNode = False
        Dim strSvcName As String
        strSvcName = rpU.GetAttribute(objSvcElem, "name")
        ' The service element must be a valid QName and sit in the configured WSDL namespace.
        If rpU.IsItValidQName(strSvcName) = False Or Not IsElemInTheNs(objSvcElem) Then
            inErr = rpLang("CblvWsdlParser", 3, 7)
            GoTo ExitFunction
        Else
            If mstrAppName = "___" Then
                ' With the application name "___" the service name becomes the last "/" segment of
                ' the main targetNamespace, e.g. "a/b/Orders" gives "Orders".
                strSvcName = rpU.SubstrAfterLast(mstrMainTgtNS, "/")
            End If
            If Not objPtcl.SetAsNew("prot-ws-protocol", mstrAppName, , , strSvcName) Then
                inErr = rpLang("CblvWsdlParser", 3, 8) & objPtcl.RpError.Description
                GoTo ExitFunction
            End If

            objPtcl.DocumentElement.setAttribute("application-name", mstrAppName)
            objPtcl.DocumentElement.setAttribute("service-name", strSvcName)

            ' Registers the pd prefix so the XPath lookups on this protocol in the
            ' request-building methods can find pd:requests, pd:request and pd:service-features.
            objPtcl.DOM.setProperty("SelectionNamespaces", "xmlns:pd='" & rpData.NsActProtD & "'")
            mobjPP.AddLine(rpLang("CblvWsdlParser", 3, 9) & strSvcName & IIf(mstrAppName = "___", "", rpLang("CblvWsdlParser", 3, 9, 2) & mstrAppName) & ".")
            'Colect default's service ADDRESSES Location
            For Each xeAddr In objSvcElem.selectNodes("wsdl:port[@name[.!=''] and @binding[.!='']]/soap:address[@location[.!='']]")
                ' The binding QName of the port is resolved through GetWsdlRootNodeByRef, which
                ' may find it in the main WSDL or an imported one.
                If MakeRequestsByOperationsInBinding(GetWsdlRootNodeByRef(rpU.GetAttribute(xeAddr.parentNode, "binding"), "binding", xeAddr), xeAddr.getAttribute("location"), objPtcl) Then
                    blnAnyReqAdded = True
                ElseIf mstrErr <> "" Then
                    GoTo ExitFunction
                    'MakeRequestsByOperationsInBinding could add no REQUEST due to a services NO-soap-HTTP element.
                End If
            Next
            If Not blnAnyReqAdded Then
                inErr = rpLang("CblvWsdlParser", 3, 10)
                GoTo ExitFunction
            End If

            'Register the service and save the protocol
            rpSettings.AppSettings.SetAppService(mstrAppName, strSvcName)

            If Not objPtcl.Save Then
                inErr = rpLang("CblvWsdlParser", 3, 11) & objPtcl.RpError.Description
                GoTo ExitFunction
            End If
            MakeProtocolByServiceNode = True
        End If

ExitFunction:
    End Function
    ''' <summary>
    ''' Turns the operations of one SOAP binding at one address into requests in objProtocol. The
    ''' binding must resolve to a portType and carry soap:binding with the SOAP-over-HTTP transport.
    ''' Each operation needs a matching portType operation, soap:operation as its first child and a
    ''' literal input soap:body. Returns True only when at least one operation reached
    ''' MakeReqRespInGroup; most rejections are only logged, so the caller skips this binding rather
    ''' than failing.
    ''' </summary>
    Private Function MakeRequestsByOperationsInBinding(ByRef objBindElm As MSXML2.IXMLDOMElement, ByVal strForLocation As String, ByRef objProtocol As CdatXML) As Boolean
        Dim xnlOper As MSXML2.IXMLDOMNodeList
        Dim xeOper,
            xePortTypeDowndn,
            xeOprnDowndn,
            xeBindSoap,
            xeOpSoap,
            xeSoapBody As MSXML2.IXMLDOMElement
        Dim strElement As String, strName As String, strNsPrfx As String, strCustTypeRef As String, strXsdSglTyp As String
        Dim tpeBSinfo As BindAndSvcInfo
        'Pøed: gblPrtcl Xml objekt obsahující vloženou definici služby
        Dim blnAddAnyReqRespElmInDocBindStyle As Boolean = False
        MakeRequestsByOperationsInBinding = False
        mobjPP.AddLine(rpLang("CblvWsdlParser", 3, 12, 1) & strForLocation & rpLang("CblvWsdlParser", 3, 12, 2) & rpU.GetAttribute(objBindElm, "name"))
        'Kontrola bind-type attrib.value
        xePortTypeDowndn = GetWsdlRootNodeByRef(rpU.GetAttribute(objBindElm, "type"), "portType", objBindElm)

        ' Logged without setting mstrErr, so MakeProtocolByServiceNode moves on to the next port.
        If xePortTypeDowndn Is Nothing Then
            mobjPP.AddLine(rpLang("CblvWsdlParser", 3, 13, 1) & rpU.GetAttribute(objBindElm, "type") & ".")
            GoTo ExitFunction
        End If
        'kontrola "binding style"
        xeBindSoap = objBindElm.selectSingleNode("soap:binding")
        If xeBindSoap Is Nothing Then
            mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 1))
            GoTo ExitFunction
        Else
            If rpU.GetAttribute(xeBindSoap, "transport") <> rpData.NsSoapHttp Then
                mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 2))
                GoTo ExitFunction
            End If

            tpeBSinfo.sLocation = strForLocation
            tpeBSinfo.sBindingStyle = rpU.GetAttribute(xeBindSoap, "style")
            ' The binding's style defaults to "document" when soap:binding has no style attribute.
            If tpeBSinfo.sBindingStyle = "" Then tpeBSinfo.sBindingStyle = "document"
            tpeBSinfo.bAnyDocOpr = False
            tpeBSinfo.bAnyRpcOpr = False

            ' Only operations with a non-empty name and a soap:operation child are considered.
            xnlOper = objBindElm.selectNodes("wsdl:operation[@name[.!=''] and soap:operation]")
            For Each xeOprnDowndn In xnlOper
                strName = xeOprnDowndn.getAttribute("name")
                mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 3) & strName)
                ' An operation whose name is not a valid QName is skipped after its log line.
                If rpU.IsItValidQName(strName) Then
                    xeOper = xePortTypeDowndn.selectSingleNode("wsdl:operation[@name='" & strName & "']")
                    If xeOper Is Nothing Then
                        mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 4))
                        GoTo ExitFunction
                    End If
                    ' Assumes soap:operation is the first child node; any other first child fails
                    ' the check below and abandons the whole binding.
                    xeOpSoap = xeOprnDowndn.firstChild 'soap:operation, first child of operation node 

                    If Not IsElemInTheNs(xeOpSoap, mstrNsWsdlSoap, "operation") Then
                        mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 5))
                        GoTo ExitFunction
                    End If

                    ' The operation's own style overrides the binding style: with binding style
                    ' "rpc", an operation without style is rpc and one with style="document" is
                    ' document.
                    tpeBSinfo.sOperBindStyle = rpU.GetAttribute(xeOpSoap, "style")
                    If tpeBSinfo.sOperBindStyle = "" Then
                        tpeBSinfo.sOperBindStyle = tpeBSinfo.sBindingStyle
                    End If
                    tpeBSinfo.sSoapAction = rpU.GetAttribute(xeOpSoap, "soapAction")

                    ' These flags accumulate over all operations of the binding and decide which
                    ' pd:service-features entries are added at the end.
                    If tpeBSinfo.sOperBindStyle = "document" Then tpeBSinfo.bAnyDocOpr = True
                    If tpeBSinfo.sOperBindStyle = "rpc" Then tpeBSinfo.bAnyRpcOpr = True
                    xeSoapBody = xeOprnDowndn.selectSingleNode("wsdl:input/soap:body[@use[.!='']]")
                    ' A missing or encoded input body abandons the whole binding, not only this
                    ' operation.
                    If xeSoapBody Is Nothing Then
                        mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 6))
                        GoTo ExitFunction
                    End If
                    If rpU.GetAttribute(xeSoapBody, "use") <> "literal" Then
                        mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 7, 1) & "'" & xeSoapBody.getAttribute("use") & "'.")
                        GoTo ExitFunction
                    End If
                    tpeBSinfo.sInputNs = rpU.GetAttribute(xeSoapBody, "namespace")
                    ' A missing or non-literal output body is only logged, unlike the input checks
                    ' above.
                    xeSoapBody = xeOprnDowndn.selectSingleNode("wsdl:output/soap:body[@use[.!='']]")
                    If xeSoapBody Is Nothing Then
                        mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 8))
                    End If
                    If rpU.GetAttribute(xeSoapBody, "use") <> "literal" And Not xeSoapBody Is Nothing Then
                        mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 9, 1) & "'" & xeSoapBody.getAttribute("use") & "'.")
                    End If
                    tpeBSinfo.sOutputNs = rpU.GetAttribute(xeSoapBody, "namespace")
                    ' Without an output body the operation is skipped, so only request-response
                    ' operations reach MakeReqRespInGroup.
                    If Not xeSoapBody Is Nothing Then
                        ' RPC wrappers take their namespaces from soap:body, so both the input and
                        ' output namespace must be present.
                        If tpeBSinfo.sOperBindStyle = "rpc" And (tpeBSinfo.sOutputNs = "" Or tpeBSinfo.sInputNs = "") Then
                            mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 10))
                            GoTo ExitFunction
                        End If
                        If Not MakeReqRespInGroup(strName, xeOper, tpeBSinfo, objProtocol) Then
                            GoTo ExitFunction
                        End If
                        If Not blnAddAnyReqRespElmInDocBindStyle Then blnAddAnyReqRespElmInDocBindStyle = True
                    End If
                End If
            Next
            ' One protocol-level pd:service-features element is kept per address and style, so a
            ' second port at the same address with the same style adds nothing here.
            If tpeBSinfo.bAnyDocOpr Then
                If objProtocol.SelectSingleNode("/*/pd:service-features[@address-location='" & strForLocation & "' and @binding-style='document']") Is Nothing Then
                    With rpU.InsertElm(objProtocol.DocumentElement, "pd:service-features")
                        .setAttribute("address-location", strForLocation)
                        .setAttribute("binding-style", "document")
                    End With
                End If
            End If
            If tpeBSinfo.bAnyRpcOpr Then
                If objProtocol.SelectSingleNode("/*/pd:service-features[@address-location='" & strForLocation & "' and @binding-style='rpc']") Is Nothing Then
                    With rpU.InsertElm(objProtocol.DocumentElement, "pd:service-features")
                        .setAttribute("address-location", strForLocation)
                        .setAttribute("binding-style", "rpc")
                    End With
                End If
            End If
            ' The result reports whether any operation was added, not whether every one was.
            MakeRequestsByOperationsInBinding = blnAddAnyReqRespElmInDocBindStyle

        End If

ExitFunction:
    End Function
    ''' <summary>
    ''' Ensures the protocol root holds one pd:requests element and under it one pd:requests-group
    ''' named after the portType, then builds the operation inside that group by rpc or document
    ''' style. Operations of several ports sharing a portType therefore land in the same group.
    ''' </summary>
    Private Function MakeReqRespInGroup(ByVal strOperName As String, ByRef objPTpOprElm As MSXML2.IXMLDOMElement, ByRef tpeBSinfo As BindAndSvcInfo, ByRef objProtocol As CdatXML) As Boolean
        'Used also for making of the structure of Rpc Requests or Resopnses
        Dim xeDefReqGrp As MSXML2.IXMLDOMElement        'Kolekce = volání služeb s DocumentParamStyle
        Dim xeDefReq As MSXML2.IXMLDOMElement           'Document representující podãinný poadavek
        Dim strPortTypeNm As String                     'Pojmenování služby stylem portType
        MakeReqRespInGroup = False
        ' The portType name comes from the parent of the portType operation element passed in.
        strPortTypeNm = rpU.GetAttribute(objPTpOprElm.parentNode, "name")
        If rpU.IsItValidQName(strPortTypeNm) = False Then
            mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 11, 1) & " (portType name='" & strPortTypeNm & "').")
            GoTo ExitFunction
        End If
        'Get or assign RequestGroup node of the protocol - obtains the 1-st level child elm of protocol root 
        xeDefReqGrp = DirectCast(objProtocol.SelectSingleNode("/*/pd:requests"), MSXML2.IXMLDOMElement)
        If xeDefReqGrp Is Nothing Then
            xeDefReqGrp = rpU.InsertElm(objProtocol.DocumentElement, "pd:requests")
        End If
        'Get or assign REQUESTS GROUP node
        xeDefReq = DirectCast(xeDefReqGrp.selectSingleNode("pd:requests-group[@name='" & strPortTypeNm & "']"), MSXML2.IXMLDOMElement)
        If xeDefReq Is Nothing Then
            xeDefReq = rpU.InsertElm(xeDefReqGrp, "pd:requests-group")
            xeDefReq.setAttribute("name", strPortTypeNm)
        End If
        If tpeBSinfo.sOperBindStyle = "rpc" Then
            If Not MakeRpcReqRespStructure(xeDefReq, strOperName, objPTpOprElm, tpeBSinfo) Then GoTo ExitFunction
        Else
            If Not MakeDocReqRespStructure(xeDefReq, strOperName, objPTpOprElm, tpeBSinfo) Then GoTo ExitFunction
        End If
        MakeReqRespInGroup = True
ExitFunction:
    End Function
    ''' <summary>
    ''' Builds document-style requests from the input message of the portType operation. Each part
    ''' with an element attribute becomes a request named after the element's local name, e.g.
    ''' element="tns:GetOrder" gives request "GetOrder". Parts with only a type attribute are not
    ''' turned into requests; when no part has an element attribute, one request named after the
    ''' operation with a pd:void request structure is created instead.
    ''' </summary>
    Private Function MakeDocReqRespStructure(ByRef objRqGrpElm As MSXML2.IXMLDOMElement, ByVal strOperName As String, ByRef objPTpOprElm As MSXML2.IXMLDOMElement, ByRef tpeBSinfo As BindAndSvcInfo) As Boolean
        'Asigns 'request-structure' and 'response-structure' collections.
        'Must add pd:void element to the request/response-structure collection every time it is 
        'in the Corresponding wsdl:pare add no element, or 
        'if compined request/response-structure is added without xml document property 'SelectionNamespaces' set.
        '
        Dim xnlPart As MSXML2.IXMLDOMNodeList
        Dim xePart As MSXML2.IXMLDOMElement
        Dim strElement As String
        Dim xeAnReq As MSXML2.IXMLDOMElement            'Store the anonymous request (and response) grp ADDR. di objRqGrpElm 
        Dim sAddrToInput, sRqMesgValue As String
        Dim eInpMesage As MSXML2.IXMLDOMElement
        MakeDocReqRespStructure = False

        'Looking fot the input value of the operation in the operation of the portType & corresponding message elm.
        sRqMesgValue = rpU.GetAttribute(objPTpOprElm.selectSingleNode("wsdl:input"), "message")
        ' The message reference is resolved through GetWsdlRootNodeByRef, so the message may live
        ' in an imported WSDL.
        eInpMesage = GetWsdlRootNodeByRef(sRqMesgValue, "message", objPTpOprElm)
        If eInpMesage Is Nothing Then
            mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 12, 1) & " '" & sRqMesgValue & "' " & rpLang("CblvWsdlParser", 4, 12, 2) & " '" & strOperName & "'.")
            GoTo ExitFunction
        End If

        'Root 'request' and 'response' nodes are assigned to a pd:request-group node
        xnlPart = eInpMesage.selectNodes("wsdl:part[@element[.!='']]")
        If xnlPart.length = 0 Then
            'pro soap:binding style="document" jsou povoleny i parametry (wsdl:part) zadané primo
            'bez element atributu. Index 0 v message výstupu nemùže být "ignorován v pøípadøe povoleného
            'elementu "pd:void" v pd:request-structure kolekci
            If Not SetOneDocStyleRequest(objRqGrpElm, strOperName, objPTpOprElm, tpeBSinfo, Nothing) Then GoTo ExitFunction
        End If

        For Each xePart In xnlPart
            'this is the "request"
            strElement = rpU.GetAttribute(xePart, "element")
            '
            If InStr(strElement, ":") > 0 Then
                strElement = rpU.SubstrAfter(strElement, ":")
            End If
            If Not SetOneDocStyleRequest(objRqGrpElm, strElement, objPTpOprElm, tpeBSinfo, xePart) Then GoTo ExitFunction
        Next

        MakeDocReqRespStructure = True

ExitFunction:
    End Function
    ''' <summary>
    ''' Gets or creates the pd:request named strReqName in the group and adds a pd:service-features
    ''' child for the current style and address unless one exists. When the request already has a
    ''' filled request-structure, for instance from another port, only that entry is added;
    ''' otherwise it builds the request-structure from objPartElm (pd:void when it is Nothing) and
    ''' the response-structure from every part of the output message.
    ''' </summary>
    Private Function SetOneDocStyleRequest(ByRef objRqGrpElm As MSXML2.IXMLDOMElement, ByVal strReqName As String, ByRef objPTpOprElm As MSXML2.IXMLDOMElement, ByRef tpeBSinfo As BindAndSvcInfo, ByRef objPartElm As MSXML2.IXMLDOMElement) As Boolean
        Dim xnlElmDefOut As MSXML2.IXMLDOMNodeList
        Dim xeReq,
            xeReqPrnt,
            xeRespPrnt,
            xeRequest,
            xeSvcFtrs,
            xeChild,
            eInpMesage As MSXML2.IXMLDOMElement
        Dim strAttribVal,
            strResponseMsgVal As String
        Dim blnNoServiceFeatures As Boolean

        SetOneDocStyleRequest = False

        'Insert-or-GET "pd:request" elm. Request Group Node (as the request/request-group parent node) 
        'is already given by the parameter objRqGrpElm(MSXML2.IXMLDOMElement)
        xeReqPrnt = DirectCast(objRqGrpElm.selectSingleNode("pd:request[@name='" & strReqName & "']"), MSXML2.IXMLDOMElement)
        If xeReqPrnt Is Nothing Then
            xeReqPrnt = rpU.InsertElm(objRqGrpElm, "pd:request")
            xeReqPrnt.setAttribute("name", strReqName)
            xeSvcFtrs = Nothing
        Else
            ' For an existing request, a service-features entry for this style and address is
            ' searched among its children.
            xeSvcFtrs = DirectCast(xeReqPrnt.selectSingleNode("pd:service-features[@binding-style='" & tpeBSinfo.sOperBindStyle & "' and @address-location='" & tpeBSinfo.sLocation & "']"), MSXML2.IXMLDOMElement)
        End If
        If xeSvcFtrs Is Nothing Then
            'Adding binding-style description if the case
            xeSvcFtrs = rpU.InsertElm(xeReqPrnt, "pd:service-features")
            xeSvcFtrs.setAttribute("binding-style", tpeBSinfo.sOperBindStyle)
            xeSvcFtrs.setAttribute("address-location", tpeBSinfo.sLocation)
        End If

        'In the case request has allready its request-structure defined
        If xeReqPrnt.selectNodes("pd:request-structure[pd:*]").length > 0 Then
            SetOneDocStyleRequest = True
            GoTo ExitFunction
        End If

        'Request-Structure
        xeRequest = rpU.InsertElm(xeReqPrnt, "pd:request-structure")

        'Adding input content-value elm. into the request
        If objPartElm Is Nothing Then
            ' objPartElm is Nothing only on the path where the input message had no element parts.
            xeRequest = rpU.InsertElm(xeRequest, "pd:void")
        Else
            If Not SetElementByPartDef(xeRequest, objPartElm, tpeBSinfo) Then GoTo ExitFunction
        End If
        'Response-Structure
        xeRequest = rpU.InsertElm(xeReqPrnt, "pd:response-structure")

        ' An operation without a resolvable output message reference gives Nothing below, which
        ' ends this request with False after the request-structure was already added.
        strResponseMsgVal = rpU.GetAttribute(objPTpOprElm.selectSingleNode("wsdl:output"), "message")

        eInpMesage = GetWsdlRootNodeByRef(strResponseMsgVal, "message", objPTpOprElm)
        If eInpMesage Is Nothing Then
            mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 12, 1) & " '" & strResponseMsgVal & "' " & rpLang("CblvWsdlParser", 4, 12, 2) & " '" & strReqName & "'.")
            GoTo ExitFunction
        Else
            ' All output parts are used, whether they carry an element or a type attribute; an
            ' output message without parts gives a pd:void response.
            xnlElmDefOut = eInpMesage.selectNodes("wsdl:part")
            If xnlElmDefOut.length = 0 Then
                xeRequest = rpU.InsertElm(xeRequest, "pd:void")
            End If
            For Each xeChild In xnlElmDefOut
                If Not SetElementByPartDef(xeRequest, xeChild, tpeBSinfo, True) Then GoTo ExitFunction
            Next
        End If
        SetOneDocStyleRequest = True

ExitFunction:
    End Function
    ''' <summary>
    ''' Builds an rpc-style request named after the operation. Two passes create a
    ''' pd:request-structure from the input message and a pd:response-structure from the output
    ''' message; each holds pd:void when the message has no parts, otherwise one pd:element wrapper
    ''' carrying the soap:body namespace, with one child per part. As in the document case, a
    ''' request with a filled request-structure is left unchanged apart from its service-features
    ''' entry.
    ''' </summary>
    Private Function MakeRpcReqRespStructure(ByRef objRqGrpElm As MSXML2.IXMLDOMElement, ByVal strOperName As String, ByRef objPTpOprElm As MSXML2.IXMLDOMElement, ByRef tpeBSinfo As BindAndSvcInfo) As Boolean
        Dim xnlElmDefIn, xnlElmDefOut As MSXML2.IXMLDOMNodeList
        Dim xeAnReq, xeAnResp,      'Anonymous request and response element representations 
            xeServiceFeatures,      'Identification of the service (service-features element passed from the protocol above) 
            xePtcRqstElmDef,        'pd:request, pd:response elements
            xePartRsqt,             'element representing wsdl:part or its dependent 
            xeMessageDown,          'object stores wsdl:(in|out)put message wsdl:message elm. pointer
            xeInpOutChild As MSXML2.IXMLDOMElement
        Dim strAttribVal,
            strPartRqstValue, _
            strRSPRQtpNm As String
        Dim lngPtcRqstRespEl As Long 'ptc = protocol, request=success response + error response
        Dim blnNoServiceFeatures As Boolean

        MakeRpcReqRespStructure = False

        xeAnReq = DirectCast(objRqGrpElm.selectSingleNode("pd:request[@name='" & strOperName & "']"), MSXML2.IXMLDOMElement)
        If xeAnReq Is Nothing Then
            xeAnReq = rpU.InsertElm(objRqGrpElm, "pd:request")
            xeAnReq.setAttribute("name", strOperName)
            xeServiceFeatures = Nothing
        Else
            ' For an existing request the service-features entry is searched among the children of
            ' objRqGrpElm.
            xeServiceFeatures = DirectCast(objRqGrpElm.selectSingleNode("pd:service-features[@binding-style='" & tpeBSinfo.sOperBindStyle & "' and @address-location='" & tpeBSinfo.sLocation & "']"), MSXML2.IXMLDOMElement)
        End If
        If xeServiceFeatures Is Nothing Then
            'Adding binding-style description if the case
            xeServiceFeatures = rpU.InsertElm(xeAnReq, "pd:service-features")
            xeServiceFeatures.setAttribute("binding-style", tpeBSinfo.sOperBindStyle)
            xeServiceFeatures.setAttribute("address-location", tpeBSinfo.sLocation)
        End If

        'In the case request has allready its request-structure defined
        If xeAnReq.selectNodes("pd:request-structure[pd:*]").length > 0 Then
            MakeRpcReqRespStructure = True
            GoTo ExitFunction
        End If

        'For pd:request | pd:response elements
        For lngPtcRqstRespEl = 0 To 1
            ' Pass 0 creates "pd:request-structure", pass 1 "pd:response-structure".
            xePtcRqstElmDef = rpU.InsertElm(xeAnReq, IIf(lngPtcRqstRespEl = 0, "pd:request", "pd:response") & "-structure")

            ' Pass 0 reads the portType operation's wsdl:input message reference, pass 1 its
            ' wsdl:output.
            strAttribVal = rpU.GetAttribute(objPTpOprElm.selectSingleNode("wsdl:" & IIf(lngPtcRqstRespEl = 0, "input", "output")), "message")
            xeMessageDown = GetWsdlRootNodeByRef(strAttribVal, "message", objPTpOprElm)
            If xeMessageDown Is Nothing Then
                mobjPP.AddLine(rpLang("CblvWsdlParser", 4, 12, 1) & " '" & strAttribVal & "' " & rpLang("CblvWsdlParser", 4, 12, 2) & " '" & strOperName & "'.")
                GoTo ExitFunction
            Else
                xnlElmDefOut = xeMessageDown.selectNodes("wsdl:part")
                If xnlElmDefOut.length = 0 Then
                    'VOID REQUEST
                    'Doplní se element "pd:void" všem schématùm s TargetnamespaceUri=elAttr(value)
                    xePtcRqstElmDef = rpU.InsertElm(xePtcRqstElmDef, "pd:void")
                Else
                    'REQUEST
                    'Assign the RPC REQUEST type element and a pd-element parallel to the wsdl declared 
                    'Binary Resources (wsdl:part element (based on the WSDL1.1 clause 2.3, 3.6))
                    xePtcRqstElmDef = rpU.InsertElm(xePtcRqstElmDef, "pd:element")

                    ' The wrapper namespace is the soap:body namespace of input or output; its
                    ' prefix is looked up on the main WSDL root only, e.g. xmlns:x="urn:x" on
                    ' wsdl:definitions gives ns-prefix "x".
                    strAttribVal = IIf(lngPtcRqstRespEl = 0, tpeBSinfo.sInputNs, tpeBSinfo.sOutputNs)
                    xePtcRqstElmDef.setAttribute("ns-prefix", rpU.GetNsNameByUri(mobjWsdl.DocumentElement, strAttribVal))
                    xePtcRqstElmDef.setAttribute("ns", strAttribVal)
                End If
                ' Parts become children of the wrapper; with no parts the loop does not run and
                ' pd:void stands alone.
                For Each xeInpOutChild In xnlElmDefOut
                    'Partly corresponds to the definition of the "(part ( name="..." element= "..." )))"
                    'Builds the protocol | protocol request definition for the schema element 
                    If Not SetElementByPartDef(xePtcRqstElmDef, xeInpOutChild, tpeBSinfo, lngPtcRqstRespEl = 1) Then GoTo ExitFunction
                Next
            End If
        Next

        MakeRpcReqRespStructure = True

ExitFunction:
    End Function
    ''' <summary>
    ''' Adds the protocol node for one wsdl:part under objParentElm. A part with an element
    ''' reference is handed to mobjXsdSchema.MakeProtocolNdBy. A part with a type becomes a
    ''' pd:element named after the part: XSD built-in types get content-value and xsd-single-type,
    ''' types prefixed like the main targetNamespace are expanded by MakeProtocolNdBy, and any other
    ''' prefix fails. Invalid names, both attributes or neither attribute fail, and a Nothing parent
    ''' or part returns False without a log line.
    ''' </summary>
    Private Function SetElementByPartDef(ByRef objParentElm As MSXML2.IXMLDOMElement, ByRef objPartElm As MSXML2.IXMLDOMElement, ByRef tpeBSinfo As BindAndSvcInfo, Optional blnOnOutput As Boolean = False) As Boolean
        'Builds the protocol params Element | Wraper definition for the schema element 
        'The ref objPartElm param is required to have its ml.ns. as the default one.

        'Pozn.: Pøenášený parametr objInpOutChild AnChilddefinuje wsdl:part representující buï vstupní parametr nebo
        'výstupní bind. zdroj na front-endové stranì. Pokud se takto popisuje OUTPUT služby, pak vždy wsdl.part atributy:
        '   namespace wsdl:binding/wsdl:output/soap:body/@namespace
        'a 
        '   xml.structure wsdl:definitions/wsdl:message[@name=/wsdl:part(paramName)]/@namespace
        'musí být ekvivalentní.
        Dim strNsDefault, _
            strElAttrib, _
            strTpAttrib, _
            strPrNmAttr, _
            strXsdNsName, _
            strNs, _
            strUsedTns As String
        Dim xeProtocDef As MSXML2.IXMLDOMElement
        ' Prefixes are compared with those declared on the main WSDL root, so this is the main
        ' document's alias for the XSD namespace.
        strNsDefault = rpU.GetNsNameByUri(mobjWsdl.DocumentElement, rpData.NsXsd)
        strElAttrib = rpU.GetAttribute(objPartElm, "element")
        strTpAttrib = rpU.GetAttribute(objPartElm, "type")
        strPrNmAttr = rpU.GetAttribute(objPartElm, "name")

        SetElementByPartDef = False

        If Not objParentElm Is Nothing And Not objPartElm Is Nothing Then
            mobjPP.AddLine(rpLang("CblvWsdlParser", 2, 1) & " wsdl:part @name=" & strPrNmAttr & rpLang("CblvWsdlParser", 2, 1, 2) & rpU.GetAttribute(objPartElm.parentNode, "name") & " (soap:binding style=" & tpeBSinfo.sOperBindStyle & ").")

            'TRUE for the message input, FALSE when the operation-Response message is defined as "literal"
            'in the default WSDL.

            '↑Kontrolu reálných hodnot jmen jsem se rozhodl nepodporovat. Kontroluje se pouze
            'pøítomnost voidní ↓hodnoty param. "blnOnOutput" pokud obje atributy nabývají hodnoty prázdné 
            If Not rpU.IsItValidQName(strPrNmAttr) Then
                mobjPP.AddLine(rpLang("CblvWsdlParser", 2, 2) & strPrNmAttr & ".")
                GoTo ExitFunction

            ElseIf strElAttrib <> "" And strTpAttrib <> "" Then
                'Represents only an XSD sleelmentypes definition
                mobjPP.AddLine(rpLang("CblvWsdlParser", 2, 2, 2))
                GoTo ExitFunction

            ElseIf strElAttrib <> "" Then
                'Defines an XSD element. May represent only an element, the structure is not allowed in the WSDL message

                'ns of the "element" attrib's value, defined in this protocol, is required to be the same as the Xsd.TagName
                'used in the Xsd scema.
                'Získá doc. namespace
                xeProtocDef = mobjXsdSchema.MakeProtocolNdBy(objParentElm, strElAttrib, GetNameSpaceByName(rpU.SubstrBefore(strElAttrib, ":"), objPartElm), False, mstrAppName, True, False)
                If xeProtocDef Is Nothing Then
                    inErr = mobjXsdSchema.RpError.Description
                    GoTo ExitFunction
                End If

            ElseIf strTpAttrib <> "" Then
                'In the Case of XSD sleelmentypes
                'a) Target NS is NOT a part of the main ("wsdl:definitions...targetNamespace") WSDL.xsd:appinfo/targetNamespace
                '   Than the Same searching proocess as ite is for the "element" attribute definition.
                'b) Target NS is part of the main WSDL.xsd:appinfo/targetNamespace
                '   Than the node search location is set to the current default schema
                xeProtocDef = rpU.InsertElm(objParentElm, "pd:element")

                xeProtocDef.setAttribute("name", strPrNmAttr) 'Tests if the prefix is same as used in the mstrNsXsd
                ' Example: type="xsd:int" with xmlns:xsd bound to the XSD namespace on the main
                ' root gives xsd-single-type "int" and the content-value returned for "int" by
                ' GetPrimitiveTypeByXsdSingleType.
                If rpU.SubstrBefore(strTpAttrib, ":") = strNsDefault Then
                    strXsdNsName = rpU.SubstrAfter(strTpAttrib, ":")
                    xeProtocDef.setAttribute("content-value", mobjXsdSchema.GetPrimitiveTypeByXsdSingleType(strXsdNsName))
                    xeProtocDef.setAttribute("xsd-single-type", strXsdNsName)
                ElseIf rpU.SubstrBefore(strTpAttrib, ":") = UsedTnsPrefix Then
                    'In which schema is the element defined
                    xeProtocDef = mobjXsdSchema.MakeProtocolNdBy(xeProtocDef, strTpAttrib, GetNameSpaceByName(rpU.SubstrBefore(strTpAttrib, ":"), objPartElm), True, mstrAppName, True, False)
                    If xeProtocDef Is Nothing Then
                        mobjPP.AddLine(rpLang("CblvWsdlParser", 2, 3, 1) & mobjXsdSchema.RpError.Description)
                        GoTo ExitFunction
                    End If

                Else
                    mobjPP.AddLine(rpLang("CblvWsdlParser", 2, 4))
                    GoTo ExitFunction
                End If
            Else
                mobjPP.AddLine(rpLang("CblvWsdlParser", 2, 5))
                GoTo ExitFunction
            End If
            ' Every node built for a part is marked required and initialized, whichever branch
            ' produced it.
            xeProtocDef.setAttribute("required", "true")
            xeProtocDef.setAttribute("init", "true")
            SetElementByPartDef = True
        End If

ExitFunction:

    End Function
    ''' <summary>
    ''' Finds the top-level wsdl:&lt;strLocalName&gt; element whose name equals the local part of
    ''' the QName strRefValue. The prefix is resolved on the root of objFromElm's document; that
    ''' document is searched when its targetNamespace matches, else the main WSDL, else the first
    ''' imported document with that namespace. Example: "tns:OrderBinding", with tns bound to the
    ''' main namespace, returns the main WSDL's wsdl:binding named "OrderBinding". An empty
    ''' reference or local name, or an unknown namespace, gives Nothing.
    ''' </summary>
    Private Function GetWsdlRootNodeByRef(ByVal strRefValue As String, ByVal strLocalName As String, ByRef objFromElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        'Pozn.: Proto, aby se pøedišlo neurèitosti v pøípadì importovaných
        'Nejmenný update
        Dim strNsTarget,
            strNsWsdlOrig,
            strNsWsdlSourc As String
        Dim eRoot As MSXML2.IXMLDOMElement = Nothing
        Dim xeOrigRootElem As MSXML2.IXMLDOMElement = Nothing
        GetWsdlRootNodeByRef = Nothing
        If strRefValue = "" Or strLocalName = "" Then GoTo ExitFunction

        If InStr(1, strRefValue, ":") > 0 Then
            strNsWsdlOrig = rpU.SubstrAfter(strRefValue, ":")
            strNsTarget = rpU.SubstrBefore(strRefValue, ":")
        Else
            ' Without a prefix strNsTarget stays Nothing, which compares equal to "" below, so the
            ' default xmlns declaration is used.
            strNsWsdlOrig = strRefValue
        End If
        strNsTarget = GetNameSpaceByName(strNsTarget, objFromElm)
        strNsWsdlSourc = rpU.GetAttribute(objFromElm.ownerDocument.documentElement, "targetNamespace")

        'Odkazovaný popis je shodný s konstruktorovaným
        If strNsTarget = strNsWsdlSourc Then
            eRoot = objFromElm.ownerDocument.documentElement
        ElseIf strNsTarget = mstrMainTgtNS Then
            eRoot = mobjWsdl.DOM.documentElement
        Else
            ' Imported documents are searched in load order and the first namespace match wins.
            Dim dblIncl As Int16
            For dblIncl = 0 To UBound(mobjWsdlImps)
                If strNsTarget = rpU.GetAttribute(mobjWsdlImps(dblIncl).DocumentElement, "targetNamespace") Then
                    eRoot = mobjWsdlImps(dblIncl).DocumentElement
                    Exit For
                End If
            Next
        End If
        If eRoot Is Nothing Then GoTo ExitFunction

        GetWsdlRootNodeByRef = eRoot.selectSingleNode("wsdl:" & strLocalName & "[@name='" & strNsWsdlOrig & "']")

ExitFunction:
    End Function
    ''' <summary>
    ''' Returns the namespace bound to a prefix on the wsdl:definitions root: the given element's
    ''' document root, or the main WSDL root when none is given; an empty prefix reads the default
    ''' "xmlns" declaration.
    ''' </summary>
    Private Function GetNameSpaceByName(ByRef strNsName As String, Optional ByRef objWsdlDocElm As MSXML2.IXMLDOMElement = Nothing) As String
        GetNameSpaceByName = ""
        If IsNothing(objWsdlDocElm) Then objWsdlDocElm = Nothing
        Dim xeDocElm As MSXML2.IXMLDOMElement = objWsdlDocElm
        If xeDocElm Is Nothing And mobjWsdl.DocumentElement Is Nothing Then GoTo ExitFunction
        If xeDocElm Is Nothing Then xeDocElm = mobjWsdl.DocumentElement
        ' baseName is the local name, so any element other than definitions, e.g. a wsdl:part, is
        ' replaced by its document's root before the lookup.
        If xeDocElm.baseName <> "definitions" Then
            xeDocElm = xeDocElm.ownerDocument.documentElement 'max.cyklus 2
        End If
        GetNameSpaceByName = rpU.GetAttribute(xeDocElm, "xmlns" & IIf(strNsName = "", "", ":") & strNsName)

ExitFunction:
    End Function
    ''' <summary>
    ''' True when objElem is not Nothing, its namespace equals strNsUri (default: the configured
    ''' WSDL namespace) and, when strLocalNameToCheck is given, its name without prefix equals it;
    ''' under Option Compare Text both comparisons ignore case.
    ''' </summary>
    Private Function IsElemInTheNs(ByRef objElem As MSXML2.IXMLDOMElement, Optional ByRef strNsUri As String = "", Optional ByRef strLocalNameToCheck As String = "") As Boolean
        'Name of namespace is set as local(Alias) namespace of parent MSXML2.DOMDocument
        IsElemInTheNs = False
        If objElem Is Nothing Then
        Else
            If strNsUri = "" Then
                strNsUri = mstrNsWsdl
            End If
            If objElem.namespaceURI <> strNsUri Then
                GoTo ExitFunction
            Else
                If strLocalNameToCheck <> "" Then
                    If strLocalNameToCheck <> IIf(InStr(objElem.nodeName, ":") > 0, rpU.SubstrAfter(objElem.nodeName, ":"), objElem.nodeName) Then
                        GoTo ExitFunction
                    End If
                End If
            End If
            IsElemInTheNs = True
        End If

ExitFunction:
    End Function
    ''' <summary>
    ''' Loads every wsdl:import with a namespace and a location from objWsdlDom (default: the main
    ''' WSDL) into mobjWsdlImps, resolving locations against strSourceDestin (default: the main
    ''' location), and recurses into imported WSDLs that import further documents. A location
    ''' already loaded is skipped; a load failure, a targetNamespace that differs from the import's
    ''' namespace, or a root that is neither xsd:schema nor wsdl:definitions stops with an error.
    ''' </summary>
    Public Function ReadImports(Optional ByRef objWsdlDom As MSXML2.DOMDocument60 = Nothing, Optional ByVal strSourceDestin As String = "") As Boolean
        'Updates mobjWsdlImports() with elements wsdl:import located for the object own WSDL or uses a defined 
        Dim xnlImports As MSXML2.IXMLDOMNodeList
        Dim xeImport As IXMLDOMElement
        Dim dblI As Long
        Dim docXSD As MSXML2.DOMDocument60
        Dim strLocation, _
            strTnsName As String
        Dim blnAllreadyThere As Boolean
        Dim strImportedSchema As String = ""
        ReadImports = False
        If objWsdlDom Is Nothing Then objWsdlDom = mobjWsdl.DOM
        If strSourceDestin = "" Then strSourceDestin = mobjWsdl.Location
        xnlImports = objWsdlDom.selectNodes("/*/wsdl:import[@namespace!='' and @location!='']")
        For Each xeImport In xnlImports
            ' Locations are resolved against the importing document's location, so a nested import
            ' is relative to its own WSDL and not to the main one.
            strLocation = GetReadLocation(rpU.GetAttribute(xeImport, "location"), strSourceDestin)
            blnAllreadyThere = False
            For dblI = 0 To UBound(mobjWsdlImps)
                ' Duplicates are detected by comparing the resolved location with each loaded
                ' document's Folder, a backslash and FileName.
                If strLocation = mobjWsdlImps(dblI).Folder & "\" & mobjWsdlImps(dblI).FileName Then
                    blnAllreadyThere = True
                    Exit For
                End If
                ' Once the scan passes index 50 without a match, that is with 52 documents already
                ' held, the import chain is cut off with an error.
                If dblI > 50 Then
                    inErr = rpLang("CblvWsdlParser", 2, 6)
                    ReadImports = False
                    GoTo ExitFunction
                End If
            Next
            If Not blnAllreadyThere Then
                'Load imported xsd document
                dblI = UBound(mobjWsdlImps) + 1
                ReDim Preserve mobjWsdlImps(dblI)
                mobjWsdlImps(dblI) = New CdatXML

                If Not mobjWsdlImps(dblI).LoadDom(strLocation) Then
                    inErr = rpLang("CblvWsdlParser", 2, 7, 1) & strLocation & rpLang("CblvWsdlParser", 2, 7, 2) & mobjWsdlImps(dblI).RpError.Description
                    ReadImports = False
                    GoTo ExitFunction
                End If
                ' The imported document must declare exactly the namespace stated on wsdl:import.
                If rpU.GetAttribute(mobjWsdlImps(dblI).DocumentElement, "targetNamespace") <> rpU.GetAttribute(xeImport, "namespace") Then
                    inErr = rpLang("CblvWsdlParser", 2, 8, 1) & strLocation & rpLang("CblvWsdlParser", 2, 8, 2) & rpU.GetAttribute(xeImport, "namespace") & ")."
                    GoTo ExitFunction
                End If
                With mobjWsdlImps(dblI)
                    ' Registers the wsdl, soap and xsd prefixes so the /xsd:schema and
                    ' /wsdl:definitions queries below work on this document.
                    RefreshSelectionNSs(.DOM)
                    If Not .SelectSingleNode("/xsd:schema") Is Nothing Then
                        'Retyping Xml document from xsd to wsdl dialect
                        docXSD = New DOMDocument60
                        docXSD.async = False
                        strTnsName = rpU.GetAttribute(mobjWsdlImps(dblI).DocumentElement, "targetNamespace")
                        ' The prefix the schema root binds to its own targetNamespace; with none,
                        ' the wrapper declares it as the default namespace instead.
                        strImportedSchema = rpU.GetNsNameByUri(mobjWsdlImps(dblI).DocumentElement, strTnsName)
                        Try
                            'Setting imported schema title namespace XMLns:cif and the default to NSs
                            'Oddìlit volání z tonoho øádku do Jsc systému químán jako Exceptions
                            strImportedSchema = "<?xml version='1.0' encoding='utf-8'?><wsdl:definitions xmlns:wsdl='" & rpData.NsWsdl & "' xmlns:xsd='" & rpData.NsXsd & "' xmlns" & IIf(strImportedSchema = "", "", ":" & strImportedSchema) & "='" & strTnsName & "'><wsdl:types/></wsdl:definitions>"
                            If Not docXSD.loadXML(strImportedSchema) Then
                                ' Err.Raise inside the Try is caught below, so a failed parse
                                ' takes the same path as any other exception.
                                Err.Raise(1)
                            End If
                            SetExternalsDomProps(docXSD)
                        Catch exc As Exception
                            inErr = rpLang("CblvWsdlParser", 2, 9, 1) & strImportedSchema
                            GoTo ExitFunction
                        End Try
                        ' The wrapper gets the schema's targetNamespace so GetOneWsdlSchemas and
                        ' GetWsdlRootNodeByRef can find the document by namespace.
                        docXSD.documentElement.setAttribute("targetNamespace", strTnsName)
                        ' Moving the schema root into the wrapper's wsdl:types leaves the original
                        ' document without a root element, which must happen before the wrapper
                        ' root can be appended to it on the next step.
                        docXSD.documentElement.firstChild.appendChild(mobjWsdlImps(dblI).DocumentElement)
                        .DOM.appendChild(docXSD.documentElement)
                        ' The prefixes are registered again on the rebuilt document.
                        RefreshSelectionNSs(.DOM)
                    ElseIf mobjWsdlImps(dblI).SelectSingleNode("/wsdl:definitions") Is Nothing Then
                        inErr = rpLang("CblvWsdlParser", 2, 10, 1) & strLocation & rpLang("CblvWsdlParser", 2, 10, 2)
                        GoTo ExitFunction
                    End If
                    'When slave WSDL file also contains the imports, they are to be located recursively
                    If Not .SelectSingleNode("/wsdl:definitions/wsdl:import") Is Nothing Then
                        ' The shared mobjWsdlImps list lets imports found at any depth be skipped
                        ' when they appear again.
                        If Not ReadImports(.DOM, mobjWsdlImps(dblI).Location) Then
                            ReadImports = False
                            GoTo ExitFunction
                        End If
                    End If
                End With
            End If
        Next

        ReadImports = True


ExitFunction:

    End Function
    ''' <summary>
    ''' Resolves a relative strLocation against the folder of the file strFromFileDestin. The
    ''' separator is "\" when the base contains one, otherwise "/", and both paths are converted to
    ''' it. The file name of the base is dropped, then "." segments are ignored, ".." removes one
    ''' folder and any other segment is appended. Example: base "C:\ws\svc\main.wsdl" and
    ''' "../xsd/a.xsd" give C:, ws, svc, then C:, ws, then "C:\ws\xsd\a.xsd".
    ''' </summary>
    Private Function GetReadLocation(ByVal strLocation As String, ByVal strFromFileDestin As String) As String
        Dim strFromFDFS,
            strLocFS,
            strSplLoc(),
            strSplSource() As String 'For ../ appliance
        Dim lngIx As Long
        Dim strLocFMode As String = IIf(InStr(strFromFileDestin, "\") = 0, "/", "\")
        Dim strAltFSmod As String = IIf(strLocFMode = "/", "\", "/")
        GetReadLocation = strLocation
        ' An empty location or base is returned unchanged.
        If strLocation = "" Or strFromFileDestin = "" Then GoTo ExitFunction
        ' A location containing ":" (drive letter or scheme) or "\\" (network path) is treated as
        ' absolute and returned unchanged.
        If InStr(strLocation, ":") > 0 Or (InStr(strLocation, "\\") > 0) Then
            'Location has UNC, IP or URI format  
            GoTo ExitFunction
        End If
        strFromFileDestin = Replace(strFromFileDestin, strAltFSmod, strLocFMode)
        strLocation = Replace(strLocation, strAltFSmod, strLocFMode)

        strSplLoc = Split(strLocation, strLocFMode)
        strSplSource = Split(strFromFileDestin, strLocFMode)

        '   ↓strSplSource()    source dir, file path
        '   ↓strSplLoc()       location - relative path from the source dir
        lngIx = UBound(strSplSource)
        ' The last segment of the base, its file name, is removed so that only its folder remains.
        strSplSource(lngIx) = ""
        lngIx -= 1
        If lngIx < UBound(strSplSource) Then
            ReDim Preserve strSplSource(lngIx)
        End If
        For lngI As Long = 0 To UBound(strSplLoc)
            Select Case strSplLoc(lngI)
                Case "."
                    'No attach
                Case ".."
                    strSplSource(lngIx) = ""
                    lngIx -= 1
                    If lngIx < UBound(strSplSource) Then
                        ReDim Preserve strSplSource(lngIx)
                    End If
                Case Else
                    lngIx += 1
                    If lngIx > UBound(strSplSource) Then
                        ReDim Preserve strSplSource(lngIx)
                    End If
                    strSplSource(lngIx) = strSplLoc(lngI)
            End Select
        Next
        ' The remaining segments are joined with the chosen separator.
        GetReadLocation = Join(strSplSource, strLocFMode)

ExitFunction:
    End Function
    ''' <summary>
    ''' Last error message; this class never clears it, so it keeps the text of the latest failure
    ''' across calls.
    ''' </summary>
    Public ReadOnly Property sError() As String
        Get
            sError = mstrErr
        End Get
    End Property
    ''' <summary>
    ''' Setting this stores the message and writes it to the mobjPP log with an error marker.
    ''' </summary>
    Private Property inErr() As String
        Get
            inErr = mstrErr
        End Get
        Set(ByVal value As String)
            mstrErr = value
            mobjPP.AddLine(" » Error: " & value)
        End Set
    End Property
    Public ReadOnly Property Loaded() As Boolean
        Get
            Loaded = mblnLoaded
        End Get
    End Property
    Public Property NameSpaceUriWsdl() As String
        Get
            NameSpaceUriWsdl = mstrNsWsdl
        End Get
        Set(ByVal value As String)
            ' Values not starting with "http" are ignored without notice; an accepted value
            ' re-registers the selection prefixes on the main WSDL DOM only, so imported and
            ' schema documents keep the prefixes they were given earlier.
            If rpU.StartsWith(value, "http") Then
                mstrNsWsdl = value
                RefreshSelectionNSs()
            End If
        End Set
    End Property
    Public Property NameSpaceUriWsdlSoap() As String
        Get
            NameSpaceUriWsdlSoap = mstrNsWsdlSoap
        End Get
        Set(ByVal value As String)
            If rpU.StartsWith(value, "http") Then
                mstrNsWsdlSoap = value
                RefreshSelectionNSs()
            End If
        End Set
    End Property
    Public Property NameSpaceUriXsd() As String
        Get
            NameSpaceUriXsd = mstrNsXsd
        End Get
        Set(ByVal value As String)
            If rpU.StartsWith(value, "http") Then
                mstrNsXsd = value
                RefreshSelectionNSs()
            End If
        End Set
    End Property
    Public Property NameSpaceUriSoapEnv() As String
        Get
            NameSpaceUriSoapEnv = mstrNsSoapEnv
        End Get
        Set(ByVal value As String)
            ' No prefix refresh is needed because the SOAP envelope namespace is not part of the
            ' registered selection prefixes.
            If rpU.StartsWith(value, "http") Then
                mstrNsSoapEnv = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Index 0 is the master schema; the order follows harvest order, not namespaces.
    ''' </summary>
    Public ReadOnly Property XsdSchemaList() As CdatXML()
        Get
            XsdSchemaList = mobjXsdSchemaList
        End Get
    End Property
    Public ReadOnly Property TargetNsUri() As String
        Get
            TargetNsUri = rpU.GetAttribute(mobjWsdl.DocumentElement, "targetNamespace")
        End Get
    End Property
    ''' <summary>
    ''' The prefix the main WSDL root binds to its own targetNamespace; SetElementByPartDef uses it
    ''' to decide which type references are expanded from the harvested schemas.
    ''' </summary>
    Public ReadOnly Property UsedTnsPrefix() As String
        Get
            UsedTnsPrefix = rpU.GetNsNameByUri(mobjWsdl.DocumentElement, TargetNsUri)
        End Get
    End Property
    ''' <summary>
    ''' Every XPath in this class using wsdl:, soap: or xsd: relies on this registration; the
    ''' prefixes are fixed here, independent of the aliases the documents themselves use.
    ''' </summary>
    Private Sub RefreshSelectionNSs(Optional ByRef objOnWsdlDom As MSXML2.DOMDocument60 = Nothing)
        If objOnWsdlDom Is Nothing Then objOnWsdlDom = mobjWsdl.DOM
        objOnWsdlDom.setProperty("SelectionNamespaces", "xmlns:wsdl='" & mstrNsWsdl & "' xmlns:soap='" & mstrNsWsdlSoap & "' xmlns:xsd='" & mstrNsXsd & "'")
        SetExternalsDomProps(objOnWsdlDom)
    End Sub
    ''' <summary>
    ''' Name of the master schema file; the other schemas are saved with "-00" and a number added to
    ''' its part before the first dot.
    ''' </summary>
    Public Property XsdFileName() As String
        'Nastavuje se nepovinnì. Pokud není nastaveno pøi export LoadMe metodì, pak se smanzaná WSDL ukádá
        'do seznamu 
        Get
            XsdFileName = mstrXsdFileName
        End Get
        Set(ByVal value As String)
            mstrXsdFileName = value
        End Set
    End Property
    Public ReadOnly Property ServiceName() As String
        Get
            ' Reads the name attribute of the service element matched by "wsdl:service[@name]"
            ' under the main WSDL root.
            ServiceName = rpU.GetChildNdAttr(mobjWsdl.DocumentElement, "wsdl:service[@name]", "name")
        End Get
    End Property

    Public Property XsdFolder() As String
        Get
            XsdFolder = mstrXsdFolder
        End Get
        Set(ByVal value As String)
            mstrXsdFolder = value
        End Set
    End Property
    ''' <summary>
    ''' One instance lives per binding call of MakeRequestsByOperationsInBinding and is passed ByRef
    ''' down the request-building chain; the per-operation fields are overwritten for each operation
    ''' while the flags accumulate.
    ''' </summary>
    Private Structure BindAndSvcInfo
        'Definice struktury obsahující atributy d®íve uložené k jedné kolekci.
        Dim sLocation As String             'hodnota atributu lokality služby - wsdl:service/wsdl:port/soap:address[location]
        Dim sBindingStyle As String         'nadefinovaný chování výchozí hodnota určující styl wsdl:binding
        Dim sOperBindStyle As String        'nadefinovaný chování výchozí hodnota wsdl:operation/soap:operation
        ''' <summary>
        ''' The soap:body namespace of the operation's output and input; RPC operations require
        ''' both, and MakeRpcReqRespStructure puts them on the pd:element wrappers.
        ''' </summary>
        Dim sOutputNs As String
        Dim sInputNs As String
        Dim bAnyDocOpr As Boolean           'Any document style operation found
        Dim bAnyRpcOpr As Boolean           'Any RPC style operation found
        Dim sSoapAction As String
    End Structure
End Class
