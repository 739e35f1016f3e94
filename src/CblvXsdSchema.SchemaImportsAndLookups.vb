' Loads the XML Schema files that a main schema pulls in and merges them, then resolves qualified
' names against the merged result. PutInNextSchemas folds included and redefined files into the
' schema that names them. Each imported namespace is loaded once, appended as its own xsd:schema
' under the mobjXsdImpt root, and recorded in mstrImpdTgNs and mstrImpdTgNsPx, which also sets
' mblnWasAnyI. The lookup helpers split a prefix:name reference, map the prefix to a URI through
' the schema element's xmlns declarations, pick the main or an imported schema root by target
' namespace, and select the named xsd child with XPath, so lookups into imported namespaces find
' nothing until PutInNextSchemas has run. Option Compare Text makes every string comparison here
' case-insensitive, including the namespace and URL scheme checks.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class CblvXsdSchema

   ''' <summary>
   ''' Returns True only when every reference of the requested kind was processed. Any raised error
   ''' jumps to L0, which fills mobjError and leaves the False set on entry. strMethod picks the
   ''' kind: "include" or "redefine" merges children into objBaseSchema itself, while "import" or ""
   ''' handles xsd:import elements. A Nothing objBaseSchema means the main schema, and since both it
   ''' and strBaseLocation are ByRef, the caller's variables receive the main DOM and its location.
   ''' </summary>
   Private Function PutInNextSchemas(ByRef objBaseSchema As MSXML2.DOMDocument60, Optional ByRef strMethod As String = "", Optional ByRef strBaseLocation As String = "", Optional ByRef blnNextLevel As Boolean = False) As Boolean

      PutInNextSchemas = False
      ' Declared As New inside the function, so each recursive call gets its own document. Within
      ' one call it is reloaded for every reference, which is why its content is cloned before the
      ' loop moves on.
      Dim objImportSc As New MSXML2.DOMDocument60
      Dim objIncludes As MSXML2.IXMLDOMNodeList
      Dim objImports As MSXML2.IXMLDOMNodeList
      Dim objRefElm As MSXML2.IXMLDOMElement = Nothing
      Dim objImprtElm As MSXML2.IXMLDOMElement
      Dim objIncldElm As MSXML2.IXMLDOMElement
      Dim objElementsC As MSXML2.IXMLDOMNodeList
      Dim blnRedefined As Boolean = False
      Dim blnWasMissing As Boolean = False
      Dim strBaseElFrDef As String = ""
      Dim strBaseAtFrDef As String = ""
      Dim strNsCurImp As String
      Dim strNsCurImp2 As String
      Dim strLocImport As String
      Dim strNsTmp As String
      Dim strSVBx As String
      Dim ndx As Int16

      On Error GoTo L0

      If objBaseSchema Is Nothing Then
         objBaseSchema = mobjXsdMain.DOM
         strBaseLocation = mobjXsdMain.Folder & "/" & mobjXsdMain.FileName
         If objBaseSchema Is Nothing Then Exit Function
      Else
         If strBaseLocation = "" Then
            strBaseLocation = mobjXsdMain.Folder & "/" & mobjXsdMain.FileName
         End If
      End If

      If objBaseSchema.documentElement Is Nothing Then
         Err.Raise(172, "", rpLang("CblvXsdSchema", 7, 4, 1, False, "", False) & strBaseLocation & rpLang("CblvXsdSchema", 7, 4, 2, False, "", False))
      End If


      ' Relative schemaLocation values are joined to this folder, which is the first element
      ' returned by rpU.RemoveFileName for the base location.
      strLocImport = rpU.RemoveFileName(strBaseLocation, True)(0)
      objImportSc.setProperty("SelectionLanguage", "XPath")
      ' A synchronous load makes load return only after parsing, so parseError.reason is filled
      ' when the error messages below read it.
      objImportSc.async = False

      Select Case strMethod

         Case "include", "redefine"

            objElementsC = SelectXsdChildNdLst(objBaseSchema.documentElement, strMethod, "")
            strNsCurImp = rpU.GetAttribute(objBaseSchema.documentElement, "targetNamespace")
            ' The base form defaults are read once here; the checks further down fill in only the
            ' ones that are missing.
            strBaseElFrDef = rpU.GetAttribute(objBaseSchema.documentElement, "elementFormDefault")
            strBaseAtFrDef = rpU.GetAttribute(objBaseSchema.documentElement, "attributeFormDefault")

            For Each objIncldElm In objElementsC

               strNsTmp = rpU.GetAttribute(objIncldElm, "schemaLocation")
               ' A location counts as relative unless it starts with http:, https: or file:, or
               ' has a drive colon as its second character. For example, with folder "C:/xsd",
               ' "types.xsd" becomes "C:/xsd/types.xsd", while "D:\types.xsd" is kept as is.
               If Left(strNsTmp, 5) <> "http:" And Left(strNsTmp, 6) <> "https:" And Mid(strNsTmp, 2, 1) <> ":" And Left(strNsTmp, 5) <> "file:" Then
                  If strLocImport = "" Then
                     Err.Raise(179, "", rpLang("CblvXsdSchema", 7, 5, 1, False, "", False) & strNsTmp & rpLang("CblvXsdSchema", 7, 5, 2, False, "", False))
                  End If
                  strNsTmp = strLocImport & "/" & strNsTmp
               End If

               ' LoadSchemaByLocation may load a location the user typed instead, but that
               ' location is not passed back. strNsTmp keeps the original, and relative paths
               ' inside the loaded file resolve against it.
               If Not LoadSchemaByLocation(objImportSc, strNsTmp, strMethod) Then
                  Err.Raise(180, "", rpLang("CblvXsdSchema", 7, 6, 1, False, "", False) & strNsTmp & vbCrLf & objImportSc.parseError.reason)
               End If
               strNsCurImp2 = rpU.GetAttribute(objImportSc.documentElement, "targetNamespace")
               ' An included or redefined file must share the base target namespace; any
               ' difference raises error 181.
               If strNsCurImp2 <> strNsCurImp Then
                  Err.Raise(181, "", rpLang("CblvXsdSchema", 7, 7, 1, False, "", False))
               End If

               SetXsdSelectionPrefix(objImportSc, False)
               If Not blnNextLevel Then
                  ' The included file's own includes and redefines are merged into it first, so
                  ' their relative locations resolve against that file's folder. The nested calls
                  ' pass blnNextLevel True, so they do not recurse again.
                  If Not PutInNextSchemas(objImportSc, "include", strNsTmp, True) Then Exit Function
                  If Not PutInNextSchemas(objImportSc, "redefine", strNsTmp, True) Then Exit Function
               End If

               ' The base takes the attributeFormDefault of the first included file that has one.
               ' After that strBaseAtFrDef is no longer empty, so a later file with "qualified"
               ' cannot override an earlier "unqualified".
               If strBaseAtFrDef = "" And rpU.GetAttribute(objImportSc.documentElement, "attributeFormDefault") <> "" Then
                  strBaseAtFrDef = objImportSc.documentElement.getAttribute("attributeFormDefault")
                  objBaseSchema.documentElement.setAttribute("attributeFormDefault", strBaseAtFrDef)
               End If
               If strBaseElFrDef = "" And rpU.GetAttribute(objImportSc.documentElement, "elementFormDefault") <> "" Then
                  strBaseElFrDef = objImportSc.documentElement.getAttribute("elementFormDefault")
                  objBaseSchema.documentElement.setAttribute("elementFormDefault", strBaseElFrDef)
               End If

               ' The xsd prefix is applied again right before the XPath below, which depends on
               ' it.
               SetXsdSelectionPrefix(objImportSc, False)
               ' Selects every top-level XSD-namespace child of the loaded file, including its own
               ' xsd:import elements.
               objIncludes = objImportSc.selectNodes("/*/xsd:*")

               If strMethod = "redefine" Then blnRedefined = True
               For Each objImprtElm In objIncludes
                  If blnRedefined Then
                     ' objRefElm is Nothing in this method, so by the DOM rule for a null
                     ' reference child the clone goes to the end of the root, just as appendChild
                     ' does.
                     objBaseSchema.documentElement.insertBefore(objImprtElm.cloneNode(True), objRefElm)
                  Else
                     objBaseSchema.documentElement.appendChild(objImprtElm.cloneNode(True))
                  End If
               Next
               ' The processed include element is removed from objBaseSchema.
               objIncldElm.parentNode.removeChild(objIncldElm)

               ' Imports declared in the included file are handled with that file's location as
               ' the base, so their relative paths resolve against its folder.
               If Not PutInNextSchemas(objImportSc, "import", strNsTmp) Then Exit Function
            Next

         Case "import", ""

            objImports = SelectXsdChildNdLst(objBaseSchema.documentElement, "import", "")

            For Each objIncldElm In objImports

               strNsCurImp = rpU.GetAttribute(objIncldElm, "namespace")

               ' blnWasMissing becomes True when this namespace is already in mstrImpdTgNs. The
               ' import is then skipped, and the flag is reset in the Else branch for the next
               ' import element. For example, two xsd:import elements for the same namespace load
               ' the file only once.
               If mblnWasAnyI Then
                  For ndx = 0 To UBound(mstrImpdTgNs)
                     If strNsCurImp = mstrImpdTgNs(ndx) Then blnWasMissing = True
                  Next
               End If

               If Not blnWasMissing Then

                  strNsTmp = rpU.GetAttribute(objIncldElm, "schemaLocation")
                  If Left(strNsTmp, 5) <> "http:" And Left(strNsTmp, 6) <> "https:" And Mid(strNsTmp, 2, 1) <> ":" And Left(strNsTmp, 5) <> "file:" Then
                     If strLocImport = "" Then
                        Err.Raise(183, "", rpLang("CblvXsdSchema", 7, 9, 1, False, "", False) & strNsTmp & rpLang("CblvXsdSchema", 7, 9, 2, False, "", False))
                     End If
                     strNsTmp = strLocImport & "/" & strNsTmp
                  End If

                  If Not LoadSchemaByLocation(objImportSc, strNsTmp, strMethod) Then
                     Err.Raise(188, "", rpLang("CblvXsdSchema", 7, 10, 1, False, "", False) & strNsTmp & vbCrLf & objImportSc.parseError.reason)
                  End If

                  ' The import's namespace attribute must equal the loaded file's targetNamespace
                  ' (error 240), and the loaded root must be in the XSD namespace (error 241).
                  If strNsCurImp <> rpU.GetAttribute(objImportSc.documentElement, "targetNamespace") Then
                     Err.Raise(240, "", rpLang("CblvXsdSchema", 7, 11, 1, False, "", False) & strNsCurImp & rpLang("CblvXsdSchema", 7, 11, 2, False, "", False))
                  End If

                  If objImportSc.documentElement.namespaceURI <> rpData.NsXsd Then
                     Err.Raise(241, "", rpLang("CblvXsdSchema", 7, 12, 1, False, "", False))
                  End If

                  SetXsdSelectionPrefix(objImportSc, False)
                  ' blnNextLevel keeps its False default here, so includes nested inside the
                  ' imported file are merged at every depth.
                  If Not PutInNextSchemas(objImportSc, "include", strNsTmp) Then Exit Function
                  If Not PutInNextSchemas(objImportSc, "redefine", strNsTmp) Then Exit Function
                  ' The schema is cloned as a separate xsd:schema child of the mobjXsdImpt root.
                  ' The node list is then selected again so GetSchemaRootByTgtNs can find the new
                  ' schema.
                  objImprtElm = mobjXsdImpt.documentElement.appendChild(objImportSc.documentElement.cloneNode(True))
                  mobjXsdImptNdL = mobjXsdImpt.selectNodes("/*/xsd:schema")

                  ' The prefix comes from GetNameSpaceName with the "[none]" fallback turned off.
                  ' The last argument is True only for the first import of the run.
                  rpU.AddStringToArray(mstrImpdTgNsPx, GetNameSpaceName(strNsCurImp, objImprtElm, True), False, False, Not mblnWasAnyI)
                  rpU.AddStringToArray(mstrImpdTgNs, strNsCurImp, False, False, Not mblnWasAnyI)
                  mblnWasAnyI = True

                  ' The namespace is registered before this recursion, so if it is reached again
                  ' deeper in the import chain, the check above skips it.
                  If Not PutInNextSchemas(objImportSc, "import", strNsTmp) Then Exit Function

               Else
                  blnWasMissing = False
               End If

            Next

      End Select

      PutInNextSchemas = True
      Exit Function

L0:
      ' strMethod is ByRef, so a caller's empty variable comes back as "import".
      If strMethod = "" Then strMethod = "import"

      With mobjError
         .ClassName = "CblvXsdSchema"
         .Description = RpTransfer.rpLang("CblvXsdSchema", 7, 13, 1, False, "", False) & strNsTmp & rpLang("CblvXsdSchema", 7, 13, 2, False, "", False) & strMethod & ". " & strSVBx & Err.Description
         ' Numbers outside 0 to 10000, such as negative COM error codes, become 249; raised
         ' numbers such as 180 pass through unchanged.
         .Number = IIf(Err.Number > 10000 Or Err.Number < 0, 249, Err.Number)
         .ProcedureName = "PutInNextSchemas"
      End With
      ' There is no Resume, so the function ends here and returns the False set on entry.
      On Error GoTo 0

   End Function

   ''' <summary>
   ''' Returns True once objXsdDom has loaded a location. On failure the user is prompted for
   ''' another location, and the call repeats with each answer until a load succeeds or the answer
   ''' is empty.
   ''' </summary>
   Private Function LoadSchemaByLocation(ByRef objXsdDom As MSXML2.DOMDocument60, ByVal strLocation As String, Optional ByVal strMethod As String = "") As Boolean

      LoadSchemaByLocation = False
      If strMethod = "" Then strMethod = "import"

      Try
         If Not objXsdDom.load(strLocation) Then
            ' A False load result is turned into an exception, so a parse failure and a thrown
            ' load error reach the same prompt.
            Err.Raise(0)
         End If
      Catch ex As Exception

         ' The input box is prefilled with the failing location. Cancel returns an empty string,
         ' which ends the attempts with False.
         Dim strNewLoc As String = InputBox(RpTransfer.rpLang("CblvXsdSchema", 7, 13, 1, False, "", False) & strLocation & rpLang("CblvXsdSchema", 7, 13, 2, False, "", False) & strMethod & ". " & ex.Message, , strLocation)
         If strNewLoc = "" Then Exit Function

         LoadSchemaByLocation = LoadSchemaByLocation(objXsdDom, strNewLoc, strMethod)
         Exit Function
      End Try

      LoadSchemaByLocation = True

   End Function

   Public Function GetRootDefByXdsCaller(ByRef strNodeType As String, ByRef strAttName As String, ByRef objXsdElem As MSXML2.IXMLDOMElement, Optional ByVal strRefValue As String = "", Optional ByVal strRootDefTns As String = "") As MSXML2.IXMLDOMElement

      Dim strRefName As String = ""
      Dim strNsUri As String
      Dim strNsName As String = ""
      Dim objSchemaElm As MSXML2.IXMLDOMElement
      Dim objRootDeftn As MSXML2.IXMLDOMElement = Nothing

      ' Without a reference value, both the node type and the attribute name are needed to read
      ' one.
      If (strNodeType = "" Or strAttName = "") And strRefValue = "" Then GoTo L0

      If strRefValue = "" Then strRefValue = rpU.GetAttribute(objXsdElem, strAttName)
      If strRefValue = "" Then GoTo L0

      objSchemaElm = SelectSchemaNodeFromXsdElem(objXsdElem)
      If objSchemaElm Is Nothing Then GoTo L0

      SplitNameRefIntoArgs(strRefValue, strRefName, strNsName)
      ' The prefix is resolved through the xmlns declarations of the schema element that contains
      ' objXsdElem. An unprefixed name uses the default xmlns declaration.
      If strRootDefTns = "" Then strRootDefTns = GetNameSpaceByName(strNsName, objSchemaElm)
      strNsUri = rpU.GetAttribute(objSchemaElm, "targetNamespace")

      ' The definition lives in another schema when the resolved namespace differs from this
      ' schema's targetNamespace. That schema is either the main schema or an imported one.
      If strRootDefTns <> strNsUri Then
         objSchemaElm = GetSchemaRootByTgtNs(strRootDefTns)
         If objSchemaElm Is Nothing Then GoTo L0
      End If

      ' A name containing an apostrophe, or an empty strNodeType, produces invalid XPath.
      ' SelectXsdChild catches that and returns Nothing.
      objRootDeftn = SelectXsdChild(objSchemaElm, strNodeType, "[@name='" & strRefName & "']")

L0:
      GetRootDefByXdsCaller = objRootDeftn

   End Function

   Private Function GetRootDefinition(ByRef strLocalElemName As String, ByRef strRefValue As String, Optional ByRef strFromNsUri As String = "") As MSXML2.IXMLDOMElement
   '********************************************************************************
   'Description:   Gets an element, complex type, or attribute definition for
   '               strLocalElemName and strRefValue in the schema with the
   '               target namespace strFromNsUri.
   'Parameters: strLocalElemName - Local name of the referencing element
   '            strRefValue - Refference text of ref att value, or just the
   '                          Local name of the referenced object
   '            strFromNsUri - Target namespace of the schema to search in, or
   '                           the main target namespace if empty
   'Returns: Root definition element or nothing
   'Date: 20050810
   '********************************************************************************
      
      Dim objSchemaElm As MSXML2.IXMLDOMElement
      Dim strRefLocalNm As String = ""
      GetRootDefinition = Nothing

      ' strFromNsUri is ByRef, so a caller's empty variable receives mstrMainTgtNS.
      If strFromNsUri = "" Then strFromNsUri = mstrMainTgtNS

      ' Find node by type and name
      objSchemaElm = GetSchemaRootByTgtNs(strFromNsUri)
      If objSchemaElm Is Nothing Then Exit Function

      ' Only the local part is used. Any prefix in strRefValue is ignored, because the schema is
      ' chosen by strFromNsUri.
      SplitNameRefIntoArgs(strRefValue, strRefLocalNm, "")
      GetRootDefinition = SelectXsdChild(objSchemaElm, strLocalElemName, "[@name='" & strRefLocalNm & "']")

   End Function

   ''' <summary>
   ''' Splits a qualified name around the colon. "xs:string" gives local "string" and prefix "xs";
   ''' "Item" has no colon, becomes ":Item", and gives local "Item" with an empty prefix.
   ''' </summary>
   Private Sub SplitNameRefIntoArgs(ByVal strNameRef As String, ByRef strRefLocalNm As String, ByRef strRefNsNm As String)
      
      If InStr(strNameRef, ":") = 0 Then strNameRef = ":" & strNameRef
      strRefLocalNm = Rpu.SubstrAfter(strNameRef, ":")
      strRefNsNm = Rpu.SubstrBefore(strNameRef, ":")

   End Sub

   ''' <summary>
   ''' Returns the main schema root for mstrMainTgtNS. Otherwise it returns the first imported
   ''' xsd:schema whose targetNamespace matches, or Nothing when no import has been made or none
   ''' matches.
   ''' </summary>
   Private Function GetSchemaRootByTgtNs(ByRef strTargetNs As String) As MSXML2.IXMLDOMElement

      Dim ndx As Int16
      GetSchemaRootByTgtNs = Nothing

      If strTargetNs = mstrMainTgtNS Then
         GetSchemaRootByTgtNs = mobjXsdMain.DOM.documentElement
         Exit Function
      End If

      If Not mblnWasAnyI Then Exit Function

      GetSchemaRootByTgtNs = Nothing
      ' The Int16 index limits the scan to 32767 imported schemas.
      For ndx = 0 To mobjXsdImptNdL.length - 1
         If strTargetNs = rpU.GetAttribute(mobjXsdImptNdL(ndx), "targetNamespace") Then
            GetSchemaRootByTgtNs = mobjXsdImptNdL(ndx)
            Exit For
         End If
      Next

   End Function

   ''' <summary>
   ''' Gets the prefix bound to the schema's own targetNamespace, with the "[none]" fallback turned
   ''' off.
   ''' </summary>
   Private Function GetTargetSpaceName(Optional ByRef objSchemaElm As MSXML2.IXMLDOMElement = Nothing) As String
      GetTargetSpaceName = GetNameSpaceName(rpU.GetAttribute(objSchemaElm, "targetNamespace"), objSchemaElm, True, False)
   End Function

   Private Function GetDefaultSpaceName(ByRef objSchemaElm As MSXML2.IXMLDOMElement) As String

      GetDefaultSpaceName = ""

      If objSchemaElm Is Nothing Then Exit Function

      Dim objElmSch As MSXML2.IXMLDOMElement = objSchemaElm
      ' A non-schema element is first replaced by the schema element that contains it.
      If objElmSch.baseName <> "schema" Then objElmSch = SelectSchemaNodeFromXsdElem(objSchemaElm)

      ' MSXML returns a null value for a missing attribute, which arrives here as DBNull, so the
      ' result stays "".
      If IsDBNull(objElmSch.getAttribute("xmlns")) Then Exit Function
      GetDefaultSpaceName = objElmSch.getAttribute("xmlns")

   End Function

   Private Function GetXsdNmSpName(Optional ByRef objSchemaElm As MSXML2.IXMLDOMElement = Nothing, Optional ByRef blnSkipNoneOnMissing As Boolean = False) As String
      ' Gets the prefix bound to the XSD namespace itself in the given schema, or in the main
      ' schema when none is given.
      GetXsdNmSpName = GetNameSpaceName(rpData.NsXsd, objSchemaElm, blnSkipNoneOnMissing, False)
   End Function

   Private Function GetNameSpaceByName(ByRef strNsName As String, Optional ByRef objSchemaElm As MSXML2.IXMLDOMElement = Nothing) As String
   '********************************************************************************
   'Description:   Gets the NS URI assigned in the xmlns attribute of objSchemaElm
   'Parameters: strNsName - Name of the Namespace in objSchemaElm
   '            objSchemaElm - XMLSchema element to look for the 'xmlns' attribute or
   '                           the root definition of the Schema objScheme if nothing
   'Returns: Namespace URI or nothing
   'Date: 20050302
   '********************************************************************************

      Dim objElm As MSXML2.IXMLDOMElement

      GetNameSpaceByName = ""

      If IsNothing(objSchemaElm) Then objSchemaElm = Nothing
      objElm = objSchemaElm
      If objElm Is Nothing And mobjXsdMain.DocumentElement Is Nothing Then Exit Function

      If objElm Is Nothing Then objElm = mobjXsdMain.DocumentElement
      If objElm.baseName <> "schema" Then objElm = SelectSchemaNodeFromXsdElem(objElm)

      GetNameSpaceByName = rpU.GetAttribute(objElm, "xmlns" & IIf(strNsName = "", "", ":") & strNsName)
      ' The result is read from the serialized start tag: the text before the first ">" is
      ' searched for ' xmlns:prefix="' and cut at the next quote. For example, '<xsd:schema
      ' xmlns:po="urn:po">' with "po" yields "urn:po".
      GetNameSpaceByName = rpU.SubstrBefore(rpU.SubstrAfter(rpU.SubstrBefore(objElm.xml, ">"), " xmlns" & IIf(strNsName = "", "", ":") & strNsName & "="""), """")

   End Function

   Private Function GetNameSpaceName(ByRef strUri As String, Optional ByRef objSchemaElm As MSXML2.IXMLDOMElement = Nothing, Optional ByRef blnSkipNoneOnMissing As Boolean = False, Optional ByRef blnGenerateErr As Boolean = False) As String
   '********************************************************************************
   'Description: Gets the Namespace name assigned to the NS URI strUri, in objSchemaElm
   'Parameters: strUri - Namespace URI to search for
   '            objSchemaElm - XMLSchema element to look for the 'xmlns' attribute or
   '                           the root definition of the Schema objScheme if nothing
   '            blnSkipNoneOnMissing - If False, returns "[none]" if there is no root
   '                                   definition for strUri. Otherwise returns ""
   'Returns:
   'Date: 20041222
   '********************************************************************************

      Dim objElm As MSXML2.IXMLDOMElement

      GetNameSpaceName = ""

      ' "[none]" is the default result, so it is also what the early exits return unless
      ' blnSkipNoneOnMissing is True.
      If Not blnSkipNoneOnMissing Then GetNameSpaceName = "[none]"

      ' With an empty URI, a module error is recorded and the default result is returned.
      If strUri = "" Then
         SetModuleError(1, "No URI requested.", "GetNameSpaceName")
         GoTo L0
      End If

      objElm = objSchemaElm
      If objElm Is Nothing Then
         If mobjXsdMain.DocumentElement Is Nothing Then
            SetModuleError(1, "No schema available.", "GetNameSpaceName")
            GoTo L0
         End If
         objElm = mobjXsdMain.DocumentElement
      End If
      If objElm.baseName <> "schema" Then objElm = SelectSchemaNodeFromXsdElem(objElm)

      GetNameSpaceName = rpU.GetNsNameByUri(objElm, strUri, Not blnSkipNoneOnMissing)
      ' The "[none]" result is kept. blnGenerateErr only adds a module error.
      If GetNameSpaceName = "[none]" And blnGenerateErr Then
         SetModuleError(1, "No root definition of URI: " & strUri, "GetNameSpaceName")
         Exit Function
      End If

L0:
   End Function

   Private Function LoadXsEquivalents() As Boolean
   '********************************************************************************
   'Description: Opens the XML with the equivalent Simple Types
   'Returns: TRUE if the object was openned.
   'Date: 20060320
   '********************************************************************************

      If mobjXsEquiv.Loaded Then
         LoadXsEquivalents = True
         Exit Function
      End If

      If Not mobjXsEquiv.Load("syst-xs-equiv", "", "", 0, "", False, False) Then
         ' On failure the loader's error is copied into mobjError and the function returns its
         ' default False.
         mobjError.AdoptContent(mobjXsEquiv.RpError)
         Exit Function
      End If

      ' Binds the xse prefix so later XPath queries on the equivalents document can use "xse:".
      mobjXsEquiv.DOM.setProperty("SelectionNamespaces", "xmlns:xse='" & rpData.NSXsEq & "'")
      LoadXsEquivalents = True

   End Function

   Private Function SelectXsdChild(ByRef objParentElm As MSXML2.IXMLDOMElement, ByRef strChdBaseName As String, Optional ByRef strAddCondition As String = "") As MSXML2.IXMLDOMElement
   '********************************************************************************
   'Description:   Returns the first child of objParentElm with the XSD NS and
   '               the name strChdBaseName
   'Parameters: objParentElm - Element with the child to be selected
   '            strChdBaseName - BaseName of the Child Node
   '            strAddCondition - Additional XPath condition
   ' Returns: The First Schema child node with basename strChdBaseName
   ' that satisfies strAddCondition, or Nothing.
   'Date: 20060323
   '********************************************************************************
      
      Try
         ' The relative XPath relies on the "xsd" prefix being set in the selection namespaces of
         ' the owning document. selectSingleNode returns the first match in document order, and
         ' any XPath error is turned into Nothing.
         SelectXsdChild = objParentElm.selectSingleNode("xsd:" & strChdBaseName & strAddCondition)
      Catch ex As Exception
         SelectXsdChild = Nothing
      End Try

   End Function

End Class
