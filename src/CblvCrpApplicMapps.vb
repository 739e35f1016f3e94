' Generates XSLT stylesheets from a role's XDS document. For each mapp-to-app of each configured
' application, it builds a get stylesheet (output, select mode) and/or a set stylesheet (input,
' insert or update mode) as a CdatXML document and saves it. Each stylesheet has an entry template
' plus a named body template that ReflectNodeInTemp fills by recursing through the definition
' tree, turning mapp-to and unmapped entries into loops, choices, variables and result elements.
' Join mappings add imports and loops that call other purposes' bodies. CreateMappingTemps must
' set the shared fields first, and the first failure ends the run with its reason kept for
' RpError. Option Compare Text makes string comparisons case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

''' <summary>
''' Only CreateMappingTemps and RpError are public. A caller runs CreateMappingTemps and, when it
''' returns False, reads RpError for the reason.
''' </summary>
Friend Class CblvCrpApplicMapps

  ''' <summary>
  ''' Set by CreateMappingTemps. EstablishGetTemp and EstablishSetTemp pass its RoleSubFolder when
  ''' creating new stylesheets.
  ''' </summary>
  Private mobjRole As CblvCrpSingleRole
  ''' <summary>
  ''' The role's XDS document, stored before any mapping is processed because GetExtDefElm looks up
  ''' External_Definitions in it.
  ''' </summary>
  Private mobjXds As MSXML2.DOMDocument60
  ''' <summary>
  ''' Holds the error that ends a run. MakeError overwrites it, CdatXML errors are adopted into it,
  ''' and CreateMappingTemps fills in its generic number 985 only while Number is still 0.
  ''' </summary>
  Private mobjError As New CError
  ''' <summary>
  ''' Set when a reflection nested inside InsertJoins fails, because that failure cannot pass
  ''' through InsertJoins' own result; ReflectNodeInTemp reads it back. It is cleared only at the
  ''' start of CreateMappingTemps, so once set it stays set for the rest of the run.
  ''' </summary>
  Private mblnJoinFail As Boolean

  ''' <summary>
  ''' Processes mappings application by application in settings order and stops at the first failing
  ''' mapping, returning False. It returns True when all succeed, including when no application or
  ''' mapping is found.
  ''' </summary>
  Public Function CreateMappingTemps(ByRef objRole As CblvCrpSingleRole) As Boolean

    Dim objMtaElm As MSXML2.IXMLDOMElement

    Dim lstApplic As MSXML2.IXMLDOMNodeList
    Dim lstMapps As MSXML2.IXMLDOMNodeList

    Dim strAppName As String
    Dim lngAp As Short

    ' Both fields are filled before the loop because GetExtDefElm and the template builders read
    ' them while each mapping is processed.
    mobjXds = objRole.XDSDocument
    mobjRole = objRole
    mblnJoinFail = False

    lstApplic = RpTransfer.rpSettings.AppSettings.ApplicationNdList
    For lngAp = 0 To lstApplic.length - 1
      strAppName = lstApplic.item(lngAp).text
      ' Selects the mapp-to-app elements under the final document reference and update condition
      ' path whose application attribute equals this name. The name is placed between apostrophes,
      ' so it must not contain one.
      lstMapps = objRole.XDSDocument.selectNodes( _
          RpTransfer.rXdU.XdsFinalDocRef & RpTransfer.rpSettings.ConfigVer.UpdateCondition _
          & "/mapp-to-app[@application='" & strAppName & "']")
      For Each objMtaElm In lstMapps
        If MakeTempsForMapp(objMtaElm) = False Then
          ' A specific error already recorded by a helper is kept; the generic message is used
          ' only when the failing step left none.
          If mobjError.Number = 0 Then
            With mobjError
              .Number = 985
              .Description = "Nezdařila se tvorba map" _
                  & " - blíže neidentifikovaná chyba." _
                  & " Prověřte dostupnost šablon pro replikaci," _
                  & " jejich jmenné prostory apod."
              .ProcedureName = "CreateMappingTemps"
              .ClassName = "CblvCrpApplicMapps"
            End With
          End If
          ' Leaves with the default False, so mappings after the failing one are not processed.
          Exit Function
        End If
      Next
    Next

    CreateMappingTemps = True
  End Function

  ''' <summary>
  ''' Builds the rootMapp summary of one mapp-to-app element and produces the stylesheets its modes
  ''' ask for. A mapping whose mode allows none of select, insert or update produces nothing and
  ''' still counts as success.
  ''' </summary>
  Private Function MakeTempsForMapp(ByRef objMtaElm As MSXML2.IXMLDOMElement) As Boolean

    Dim typMta As rootMapp

    Dim strMessage As String

    typMta = GetRootMappBy(objMtaElm)
    ' readyStatus stays False when GetRootMappBy finds no external DocumentDef for the element's
    ' application and document. The message quotes at most the first 1000 characters of the
    ' element's markup.
    If typMta.readyStatus = False Then
      strMessage = RpTransfer.rpLang("CblvCrpApplicMapps", 1, 1, 1, False, "", False) _
          & Left(objMtaElm.xml, 1000)
      Call MakeError(strMessage, "MakeTempsForMapp")
      Exit Function
    End If

    ' The get stylesheet is built before the set stylesheet, and a failure in the first prevents
    ' the second.
    If typMta.selectMode = True Then
      If MakeGetTemp(typMta) = False Then _
          Exit Function
    End If

    ' Insert and update share one set stylesheet.
    If typMta.updateMode = True _
        Or typMta.insertMode = True Then
      If MakeSetTemp(typMta) = False Then _
          Exit Function
    End If

    MakeTempsForMapp = True
  End Function

  Private Function MakeTempsForPacks(ByRef objDocDefElm As MSXML2.IXMLDOMElement) As Boolean


    MakeTempsForPacks = True
  End Function


  '------------- GET METHOD
  Private Function MakeGetTemp(ByRef typMta As rootMapp) As Boolean

    ' Builds and saves the get stylesheet in four steps: the entry template, the call nodes with
    ' pack dispatch, a named body template, then reflection of the owner document into the body.
    ' Returns True only when Save succeeds; every earlier failure returns False with the error
    ' already recorded.
    Dim objEntryElm As MSXML2.IXMLDOMElement
    Dim objTempElm As MSXML2.IXMLDOMElement

    Dim blnContextOut As Boolean
    Dim typRD As reflectDetails
    Dim strParams() As String

    blnContextOut = False
    typRD = Nothing
    ' strParams starts empty and receives one empty placeholder below. Index 0 is never a real
    ' parameter, since PrepareExpression and MakeParametersNodes scan parameters from index 1.
    ReDim strParams(-1)

    ' Variable numbering restarts for each stylesheet. Every helper that creates a numbered
    ' variable increments the counter first, so the first number used is 0.
    typMta.varsIndex = -1

    objEntryElm = EstablishGetTemp(typMta)
    If objEntryElm Is Nothing Then _
        Exit Function

    Call RpTransfer.rpU.AddStringToArray(strParams, "", False, False, True)

    ' Call nodes are inserted into the entry element before the body template exists; they refer
    ' to it only by the name from NameForGetTempBody.
    If InsertGetCallNodes(typMta, objEntryElm) = False Then _
        Exit Function

    objTempElm = RpTransfer.rpU.InsertElm(typMta.getTemp.DocumentElement, "xsl:template", False, Nothing, "", False)
    objTempElm.setAttribute("name", NameForGetTempBody(typMta))

    ' Body reflection starts with the root area as context and the external DocumentDef as the
    ' definition element. Parameters and Initials are separate clones of the one-placeholder
    ' array.
    With typRD
      .output = True
      .tempParElm = objTempElm
      .contextRef = typMta.rootArea
      .segmDefElm = typMta.extDocDefElm
      .Parameters = strParams.Clone
      .Initials = strParams.Clone
      .prepending = False
    End With

    ' When a root area is set but has no matching node under the owner's content, blnContextOut
    ' becomes True. The body template then stays empty, yet the stylesheet is still saved.
    If typMta.rootArea <> "" Then _
       blnContextOut = (typMta.ownerDocDefElm.selectSingleNode( _
       "content" & RpTransfer.rXdU.ConvertSimpRefToXDSPath(typMta.rootArea, False)) Is Nothing)

    If blnContextOut = False Then _
        If ReflectNodeInTemp(typRD, typMta, Nothing) = False Then _
        Exit Function

    ' On a failed save the CdatXML error replaces mobjError's content and the function returns
    ' False.
    If typMta.getTemp.Save("", "", "", 0, "", False) Then MakeGetTemp = True _
        Else Call mobjError.AdoptContent(typMta.getTemp.RpError)

  End Function

  ''' <summary>
  ''' Creates the get stylesheet from the "doc-mapp-get" template in the role subfolder and prepares
  ''' its entry point. Returns the element that receives the call nodes, or Nothing after recording
  ''' an error. Through InsertJoinMappImport it also fills typMta.joinMpNdLst, which later
  ''' reflection depends on.
  ''' </summary>
  Private Function EstablishGetTemp(ByRef typMta As rootMapp) As MSXML2.IXMLDOMElement

    Dim objTempElm As MSXML2.IXMLDOMElement
    Dim strAttrib As String

    ' Nothing is the failure signal that MakeGetTemp checks.
    EstablishGetTemp = Nothing

    With typMta
      .getTemp = New CdatXML
      If .getTemp.SetAsNew("doc-mapp-get", mobjRole.RoleSubFolder _
          , .ownerDefName, 0, .purpose, False) = False Then
        Call mobjError.AdoptContent(typMta.getTemp.RpError)
        Exit Function
      End If

      'find content area repetition, insert for-each
      EstablishGetTemp = .getTemp.SelectSingleNode( _
          "/*/*[local-name()='template' and @name='makeCustomPack']" _
          & "/*[local-name()='element' and @name='{$packName}']")
      ' The anchor is the element named "{$packName}" inside the makeCustomPack template. A base
      ' stylesheet without it cannot host the mapping, so the function fails.
      If EstablishGetTemp Is Nothing Then
        Call MakeError(RpTransfer.rpLang("CblvCrpApplicMapps", 1, 2, 1, False, "", False), "MakeGetTemp")
        Exit Function
      End If

      ' A variable named apos holding a single apostrophe is added under the stylesheet root.
      ' Expressions can refer to $apos where a literal apostrophe cannot appear;
      ' GetCharsFromMethodParametr emits "$apos" for the keyword "apostrophe".
      objTempElm = RpTransfer.rpU.InsertElm(.getTemp.DocumentElement, "xsl:variable", False, EstablishGetTemp, "", False)
      objTempElm.setAttribute("name", "apos")
      objTempElm.text = "'"

      ' The apply-templates and the template created next share the select/match
      ' "document-set/<owner><root area>" and the purpose as mode, which ties the anchor to this
      ' mapping's template. rootArea is appended as is, so a non-empty root area is expected to
      ' begin with "/".
      objTempElm = RpTransfer.rpU.InsertElm(EstablishGetTemp, "xsl:apply-templates", False, Nothing, "", False)
      objTempElm.setAttribute("select", "document-set/" & .ownerDefName & .rootArea)
      objTempElm.setAttribute("mode", .purpose)

      ' From here the function's result is the new matching template, no longer the anchor.
      EstablishGetTemp = RpTransfer.rpU.InsertElm(.getTemp.DocumentElement, "xsl:template", False, Nothing, "", False)
      EstablishGetTemp.setAttribute("match", "document-set/" & .ownerDefName & .rootArea)
      EstablishGetTemp.setAttribute("mode", .purpose)

      ' InsertJoinMappImport uses the stylesheet root's first child as reference node, so that
      ' child must already exist. It also sets joinMpNdLst to the join-mapp entries that allow
      ' select.
      InsertJoinMappImport(typMta, True)

      ' usedPack defaults to $packName. The xsl:when tests built by InsertGetSubstrForPack compare
      ' it against each pack's document name.
      objTempElm = RpTransfer.rpU.InsertElm(EstablishGetTemp, "xsl:param", False, Nothing, "", False)
      objTempElm.setAttribute("name", "usedPack")
      objTempElm.setAttribute("select", "$packName")

      ' An output-on condition wraps everything that follows in an xsl:if, and the if becomes the
      ' returned entry. The body call and pack dispatch therefore run only when the condition
      ' holds.
      strAttrib = RpTransfer.rpU.GetAttribute(.mtaElement, "output-on")
      If strAttrib <> "" Then _
          EstablishGetTemp = RpTransfer.rpU.InsertXSLIf(EstablishGetTemp, _
            RpTransfer.rpU.TranslateExpressForXSLT(strAttrib, .ownerDefName, "", ".", "", ""), False, Nothing)

    End With

  End Function

  ''' <summary>
  ''' Emits the call of the body template into the entry element. Each pack whose parent-node-ref
  ''' and multi-node-ref are both non-empty gets an xsl:when inside one xsl:choose, and the body
  ''' call goes into the closing xsl:otherwise. With no such pack the call goes straight into the
  ''' entry element. A failing pack makes the whole function fail.
  ''' </summary>
  Private Function InsertGetCallNodes(ByRef typMta As rootMapp, ByRef objTmpParElm As MSXML2.IXMLDOMElement) As Boolean

    Dim lstPacks As MSXML2.IXMLDOMNodeList
    Dim objElem As MSXML2.IXMLDOMElement
    Dim objParentElem As MSXML2.IXMLDOMElement
    Dim intI As Short

    'Pokud není pack, rovnou vložit do new temps. že je templates
    lstPacks = typMta.mtaElement.selectNodes( _
        "pack[@parent-node-ref[.!=''] and @multi-node-ref[.!='']]")
    ' The choose is created only when packs exist, so no empty xsl:choose is left in the output.
    If lstPacks.length = 0 Then
      objParentElem = objTmpParElm
    Else
      objParentElem = RpTransfer.rpU.InsertElm(objTmpParElm, "xsl:choose", False, Nothing, "", False)
    End If

    'jednotlivé sjednoceni informace z pack (z hlavní mapp nebo z join mapp)
    For intI = 0 To lstPacks.length - 1
      objElem = lstPacks.item(intI)
      If InsertGetSubstrForPack(objElem, objParentElem, typMta) = False Then _
          Exit Function
    Next

    ' The otherwise is appended after all when branches, as XSLT requires, and becomes the parent
    ' of the body call.
    If lstPacks.length > 0 Then _
        objParentElem = RpTransfer.rpU.InsertXSLOtherwise(objParentElem)

    Call RpTransfer.rpU.InsertXSLCallTemplate(objParentElem, NameForGetTempBody(typMta), "", "", "", "", False, False, False)

    InsertGetCallNodes = True
  End Function


  '-------------------------- SET METHOD
  Private Function MakeSetTemp(ByRef typMta As rootMapp) As Boolean

    ' Builds and saves the set stylesheet, mirroring MakeGetTemp for the input direction. There is
    ' no pack dispatch, the owner DocumentDef is the starting definition, and the root area is
    ' applied through InitRootAreaRD. Returns True only when Save succeeds.
    Dim objEntryElm As MSXML2.IXMLDOMElement
    Dim objTempElm As MSXML2.IXMLDOMElement

    Dim typRD As reflectDetails
    Dim strParams() As String

    typRD = Nothing
    ReDim strParams(-1)

    typMta.varsIndex = -1

    objEntryElm = EstablishSetTemp(typMta)
    If objEntryElm Is Nothing Then _
        Exit Function

    Call RpTransfer.rpU.AddStringToArray(strParams, "", False, False, True)
    If InsertSetCallNodes(typMta, objEntryElm) = False Then _
        Exit Function

    objTempElm = RpTransfer.rpU.InsertElm(typMta.setTemp.DocumentElement, "xsl:template", False, Nothing, "", False)
    objTempElm.setAttribute("name", NameForSetTempBody(typMta))

    With typRD
      ' output must be False before InitRootAreaRD runs, because that function selects the mapping
      ' lists by direction.
      .output = False
      .tempParElm = objTempElm
      .segmDefElm = typMta.ownerDocDefElm
      .Parameters = strParams.Clone
      .Initials = strParams.Clone
      .contextRef = ""
      ' With a root area, segmDefElm is narrowed to that node under the owner's content and the
      ' mapping lists are filled for it. Without one, the owner DocumentDef itself is reflected.
      If InitRootAreaRD(typRD, typMta) = False Then _
          Exit Function
      .prepending = False
    End With

    'next phase - reflecting virtual data definition and maps
    If typRD.segmDefElm IsNot Nothing Then
      ' segmDefElm is Nothing when the root area has no definition node. The body template then
      ' stays empty, but the stylesheet is still saved.
      If ReflectNodeInTemp(typRD, typMta, Nothing) = False Then _
          Exit Function
    End If

    If typMta.setTemp.Save("", "", "", 0, "", False) Then MakeSetTemp = True _
        Else Call mobjError.AdoptContent(typMta.setTemp.RpError)
  End Function

  ''' <summary>
  ''' Creates the set stylesheet from the "doc-mapp-set" template, declares namespaces, and wires
  ''' the save-document apply-templates to the external document's root element. Returns the element
  ''' that receives the body call, or Nothing after recording an error.
  ''' </summary>
  Private Function EstablishSetTemp(ByRef typMta As rootMapp) As MSXML2.IXMLDOMElement

    Dim objNamespcs As MSXML2.IXMLDOMNodeList
    Dim objNsp As MSXML2.IXMLDOMElement
    Dim objElm As MSXML2.IXMLDOMElement
    Dim objJoinedElm As MSXML2.IXMLDOMElement
    Dim objTempElm As MSXML2.IXMLDOMElement
    Dim strNspName As String
    Dim strDocument As String
    Dim strApplication As String
    Dim strWholeName As String
    Dim strInputOn As String

    Dim typMD As mappDetails

    typMD = Nothing
    EstablishSetTemp = Nothing

    With typMta

      .setTemp = New CdatXML
      If .setTemp.SetAsNew("doc-mapp-set", mobjRole.RoleSubFolder _
          , .ownerDefName, 0, .purpose, False) = False Then
        Call mobjError.AdoptContent(typMta.setTemp.RpError)
        Exit Function
      End If


      ' Each xml-ns entry of the external DocumentDef becomes a declaration on the stylesheet
      ' root: an empty name gives the default xmlns, otherwise xmlns:name. Every entry is expected
      ' to carry a name attribute.
      objNamespcs = .extDocDefElm.selectNodes("xml-ns")
      For Each objNsp In objNamespcs
        strNspName = CStr(objNsp.getAttribute("name"))
        typMta.setTemp.DocumentElement.setAttribute("xmlns" & IIf(strNspName = "", "", ":") _
            & strNspName, objNsp.getAttribute("uri"))
      Next

      ' joinMpNdLst is filled here already, with the same filter InsertJoinMappImport uses below,
      ' so the namespaces of joined external documents can be collected first.
      .joinMpNdLst = .mtaElement.selectNodes("join-mapp[contains(@mode, 'update:alowed') or contains(@mode, 'insert:alowed')]")
      If Not .joinMpNdLst Is Nothing Then
        For Each objElm In .joinMpNdLst
          ' A join-mapp points by purpose to another mapp-to-app of the same owner DocumentDef.
          ' That mapping's document and application locate the joined external DocumentDef.
          objJoinedElm = GetJoinedMtaElem(CStr(objElm.getAttribute("purpose")), .ownerDocDefElm)
          strDocument = RpTransfer.rpU.GetAttribute(objJoinedElm, "document")
          strApplication = RpTransfer.rpU.GetAttribute(objJoinedElm, "application")
          objJoinedElm = GetExtDefElm(strDocument, strApplication)
          If objJoinedElm IsNot Nothing Then
            objNamespcs = objJoinedElm.selectNodes("xml-ns")
            For Each objNsp In objNamespcs
              strNspName = CStr(objNsp.getAttribute("name"))
              strNspName = "xmlns" & IIf(strNspName = "", "", ":") & strNspName
              ' A prefix already declared keeps its first URI, so the main external document's
              ' namespaces take precedence over those of joined documents.
              If typMta.setTemp.DocumentElement.getAttributeNode(strNspName) Is Nothing Then _
                  typMta.setTemp.DocumentElement.setAttribute(strNspName, objNsp.getAttribute("uri"))
            Next
          End If
        Next
      End If


      'find content area repetition
      EstablishSetTemp = .setTemp.SelectSingleNode( _
          "/*/*[local-name()='template' and @match]/request/save-document" _
          & "/*[local-name()='apply-templates']")
      ' The base stylesheet must contain an apply-templates under request/save-document of a
      ' matching template; without it the function fails.
      If EstablishSetTemp Is Nothing Then
        Call MakeError(RpTransfer.rpLang("CblvCrpApplicMapps", 1, 3, 1, False, "", False), "MakeSetTemp")
        Exit Function
      End If
      ' Same apos variable as in the get stylesheet.
      objTempElm = RpTransfer.rpU.InsertElm(.setTemp.DocumentElement, "xsl:variable", False, EstablishSetTemp, "", False)
      objTempElm.setAttribute("name", "apos")
      objTempElm.text = "'"

      ' The external root element's name, prefixed where the definition has a namespace, becomes
      ' both the apply-templates select and the new template's match. The purpose mode ties the
      ' two together.
      strWholeName = GetExtElmWholeName(EstablishSetTemp, .extDocDefElm, typMta)
      EstablishSetTemp.setAttribute("select", strWholeName)
      EstablishSetTemp.setAttribute("mode", .purpose)

      EstablishSetTemp = RpTransfer.rpU.InsertElm(.setTemp.DocumentElement, "xsl:template", False, Nothing, "", False)
      EstablishSetTemp.setAttribute("match", strWholeName)
      EstablishSetTemp.setAttribute("mode", .purpose)

      objTempElm = RpTransfer.rpU.InsertElm(EstablishSetTemp, "xsl:param", False, Nothing, "", False)
      objTempElm.setAttribute("name", "usedPack")
      objTempElm.setAttribute("select", "$packName")


      ' With a root area containing "/", the entry point moves down to the innermost element of
      ' the chain built by InitMappRootAreaElem.
      EstablishSetTemp = InitMappRootAreaElem(typMta, EstablishSetTemp)

      ' Imports are added only after the base content has been located, and they take the root's
      ' first child as reference node.
      InsertJoinMappImport(typMta, False)

      'Add call of input root mapping:
      strInputOn = RpTransfer.rpU.GetAttribute(.mtaElement, "input-on")
      ' input-on wraps the body call in an xsl:if. typMD is fresh here, so it first gets the
      ' one-placeholder Parameters array PrepareExpression expects; its contextRef is empty.
      If strInputOn <> "" Then
        RpTransfer.rpU.AddStringToArray(typMD.Parameters, "", False, False, True)
        EstablishSetTemp = RpTransfer.rpU.InsertXSLIf( _
            EstablishSetTemp, PrepareExpression(strInputOn, typMta, typMD, False, False), False, Nothing)
      End If
    End With


  End Function

  ''' <summary>
  ''' Set stylesheets have no pack dispatch, so only the call of the body template named by
  ''' NameForSetTempBody is emitted.
  ''' </summary>
  Private Function InsertSetCallNodes(ByRef typMta As rootMapp, ByRef objTmpParElm As MSXML2.IXMLDOMElement) As Boolean

    Call RpTransfer.rpU.InsertXSLCallTemplate(objTmpParElm, NameForSetTempBody(typMta), "", "", "", "", False, False, False)

    InsertSetCallNodes = True
  End Function


  '-------------- COMMON METHODS
  Private Function InsertGetSubstrForPack(ByRef objPackElm As MSXML2.IXMLDOMElement _
      , ByRef objChooseElm As MSXML2.IXMLDOMElement, ByRef typMta As rootMapp) As Boolean

    ' Builds one xsl:when of the pack choose in the get stylesheet. The test is $usedPack equal to
    ' the pack's document, and the content reflects the segment named by multi-node-ref of that
    ' document in the same application. Returns False when the reference is empty, the segment is
    ' not found, or no choose element was given.
    Dim typRD As reflectDetails
    Dim typPackMta As rootMapp
    Dim typMD As mappDetails
    Dim strInitial As String
    Dim strOut As String
    Dim strParams() As String

    typRD = Nothing
    typMD = Nothing
    ReDim strParams(-1)

    ' typPackMta is a copy of the mapping with only the document and external definition changed,
    ' so the body template name from NameForGetTempBody stays that of the main mapping.
    typPackMta = typMta
    With typPackMta
      .document = RpTransfer.rpU.GetAttribute(objPackElm, "document")
      .extDocDefElm = GetExtDefElm(.document, .application)
    End With
    Call RpTransfer.rpU.AddStringToArray(strParams, "", False, False, True)
    typRD.output = True
    typRD.inPack = True
    ' The first six characters of multi-node-ref are dropped and the rest is the segment's
    ' absolute reference. When nothing remains, the function returns False, which makes
    ' InsertGetCallNodes fail.
    typRD.segmAbsRef = Mid(RpTransfer.rpU.GetAttribute(objPackElm, "multi-node-ref"), 7)
    If typRD.segmAbsRef = "" Then
    Else
      typRD.segmDefElm = RpTransfer.rXdU.SelectExternalSegment(typRD.segmAbsRef _
          , typPackMta.extDocDefElm, typPackMta.mtaElement, Nothing)
      If typRD.segmDefElm Is Nothing Then
        Exit Function
      Else
        typRD.Parameters = strParams.Clone

        ' value-settings holds initial expressions separated by "~~". GetSegmentInIitialExpr later
        ' searches them by segment reference.
        strInitial = RpTransfer.rpU.GetAttribute(objPackElm, "value-settings")
        If strInitial <> "" _
            Then typRD.Initials = Split(strInitial, "~~") _
            Else typRD.Initials = strParams.Clone

        ' A detached call of the body template. ReflectNodeInTemp's area branch appends it inside
        ' the area element whose reference equals callParentRef, so the main body runs nested in
        ' the pack's output.
        typRD.callTempElm = typPackMta.getTemp.CreateElement("xsl:call-template")
        typRD.callTempElm.setAttribute("name", NameForGetTempBody(typPackMta))

        ' parent-node-ref is trimmed the same way; when it is empty, the call is placed in the
        ' multi-node segment itself.
        typRD.callParentRef = Mid(RpTransfer.rpU.GetAttribute(objPackElm, "parent-node-ref"), 7)
        If typRD.callParentRef = "" Then _
            typRD.callParentRef = typRD.segmAbsRef

        typRD.prepending = False

        ' A child named x always has the name x, so both lists are empty. The mapping loops in
        ' ReflectNodeInTemp therefore do nothing for the pack segment, and only its unmapped
        ' handling applies.
        typRD.mappNdList = typRD.segmDefElm.selectNodes("x[name()!='x']")
        typRD.unmpdNdLst = typRD.segmDefElm.selectNodes("x[name()!='x']")

        If objChooseElm Is Nothing Then _
           Exit Function

        strOut = PrepareExpression(GetInOutAttrib(objPackElm, "on", True, ""), typPackMta, typMD, typRD.output, False)
        ' The returned xsl:when becomes the parent for everything reflected for this pack.
        typRD.tempParElm = RpTransfer.rpU.InsertXSLWhen(objChooseElm, _
            "$usedPack='" & RpTransfer.rpU.GetAttribute(objPackElm, "document") & "'", False)

        If ReflectNodeInTemp(typRD, typPackMta, Nothing) = False Then _
            Exit Function

        InsertGetSubstrForPack = True
      End If
    End If
  End Function

  ''' <summary>
  ''' Finds the initial expression for the current segment among typRD.Initials. Each entry is
  ''' compared from its seventh character against segmAbsRef. With blnOnlyExactMatch the next
  ''' character must be "~", so "/a/b" matches an entry continuing "/a/b~eq..." but not one
  ''' continuing "/a/bc~eq...". The result is the text after "~eq" in the first matching entry, or
  ''' "" when none matches.
  ''' </summary>
  Private Function GetSegmentInIitialExpr(ByRef typRD As reflectDetails, Optional ByRef blnOnlyExactMatch As Boolean = False) As String

    Dim intI As Short

    GetSegmentInIitialExpr = ""
    ' A single entry (upper bound 0), such as the lone placeholder, is treated as having no
    ' initial expressions.
    If UBound(typRD.Initials) = 0 Then _
        Exit Function

    For intI = 0 To UBound(typRD.Initials)
      If Mid(typRD.Initials(intI), 7, Len(typRD.segmAbsRef)) = typRD.segmAbsRef Then
        If blnOnlyExactMatch = True Then
          If Mid(typRD.Initials(intI), 7 + Len(typRD.segmAbsRef), 1) = "~" Then
            GetSegmentInIitialExpr = RpTransfer.rpU.SubstrAfter(typRD.Initials(intI), "~eq")
            Exit For
          End If
        Else
          GetSegmentInIitialExpr = RpTransfer.rpU.SubstrAfter(typRD.Initials(intI), "~eq")
          Exit For
        End If
      End If
    Next

  End Function

  ''' <summary>
  ''' Central recursive step: emits the XSLT for one definition node into typRD.tempParElm and
  ''' recurses into its children. Joins are tried first. DocumentDef, area and element nodes then
  ''' follow separate branches that read mapp-to entries (mappNdList) and unmapped entries
  ''' (unmpdNdLst). Returns False on failure. A node replaced by a custom node template counts as
  ''' success, because typMD.nodeTemplate is returned.
  ''' </summary>
  Private Function ReflectNodeInTemp(ByRef typRD As reflectDetails, ByRef typMta As rootMapp _
      , ByRef typJMD As joinMappDetails) As Boolean

    Dim objTmpParElm As MSXML2.IXMLDOMElement
    Dim objTempElm As MSXML2.IXMLDOMElement
    Dim intI As Short
    Dim typMD As mappDetails
    Dim strOut As String

    ' objTmpParElm is reassigned below once joins are settled, because InsertJoins may have set a
    ' priority parent.
    objTmpParElm = typRD.tempParElm
    objTempElm = Nothing
    typMD = Nothing

    'at firstly - setting RD's Anys attributes:
    If typRD.repeatableSgm = True _
        Or typRD.multiMaps = True Then _
        Call TestAndSetRdAnys(typRD)

    'set general mapping details:
    Call InitMappDetail(typMD, typRD)
    'next properties are set in SetMappDetails: .repeatableSrc, .idx
    'next properties are set in MakeMethodNodes: .contextRef, .operVarName, .prevOperVar

    If InsertJoins(typRD, typMta) = True Then
      ' When at least one join matched, InsertJoins has already reflected this node again inside
      ' the join's for-each. Plain reflection is skipped and only the nested outcome is reported.
      ReflectNodeInTemp = Not mblnJoinFail
      Exit Function
    End If


    'for-each is prepending for all instances of segment directly below data structure,
    'tempParElm part is created below and it catches into nested it's for-each
    'subsequently select nodes are created

    If typRD.tempParElmPriority Is Nothing _
        Then objTmpParElm = typRD.tempParElm _
        Else objTmpParElm = typRD.tempParElmPriority


    ' Inside a join, the segment where the joined body belongs receives a call-template instead of
    ' its own content, and recursion stops there.
    If SolveCallingInsert(objTmpParElm, typRD, typMta, typJMD) = True Then
      ReflectNodeInTemp = True
      Exit Function
    End If


    'insert element, indese, equal element, insert attr. to parent
    If typRD.segmDefElm.nodeName = "DocumentDef" Then

      'insert element for document root, insert variables with initials
      'at first set root mapping details: if returned false then can't go on!
      If SetMappDetails(typMD, -1, typRD, typMta) = False _
          Then Exit Function

      'prepare Parameters nodes before next building steps:
      Call MakeParametersNodes(objTmpParElm, typMD, typRD, typMta)

      ' The DocumentDef branch uses the mapp-to-app element itself as its mapping (index -1), so
      ' the document root is emitted once, without a for-each and with stock repeats.
      objTempElm = InsertSgmElm(objTmpParElm, typRD, typMta, typMD)

      ' Nothing here means one of two things: a custom node template was called (success), or the
      ' node type is not handled (failure). typMD.nodeTemplate tells them apart.
      If objTempElm Is Nothing Then
        ReflectNodeInTemp = typMD.nodeTemplate
        Exit Function
      End If

      If ReflectAreaChildren(objTempElm, typRD, typMta, typRD.contextRef, typMD, typJMD) = False _
          Then Exit Function

    Else
      'reflect area segment - for each cov, for each parentnode
      If typRD.segmDefElm.nodeName = "area" Then

        ' On output, areas named "___" are left to joins. SolveJoinPrepending matches a join's
        ' parent-node-ref followed by "/___" there, and SolveCallingInsert inserts the call.
        If typRD.output = True _
            And Right(typRD.segmAbsRef, 4) = "/___" Then
          ReflectNodeInTemp = True
          Exit Function
        End If

        ' Each mapp-to of the area yields one variant of the area element. Variables declared by
        ' MakeParametersNodes go into the parent before the variant is created.
        For intI = 0 To typRD.mappNdList.length - 1

          If SetMappDetails(typMD, intI, typRD, typMta) = False Then _
              Exit Function

          'prepare Parameters nodes before next building steps:
          Call MakeParametersNodes(objTmpParElm, typMD, typRD, typMta)

          ' ReflectRepeatVariant is used for an area only when the segment repeats and has stock
          ' multi-mapping; every other case gets the alternate variant.
          If typRD.repeatableSgm = False _
              Or typRD.anyMtMappStock = False Then
            objTempElm = ReflectAlternateVariant(typRD, typMta, typMD)
            If objTempElm Is Nothing Then
              ReflectNodeInTemp = typMD.nodeTemplate
              Exit Function
            End If
          Else
            'here is the decision point: variables or for-each!
            'reflect for-each for output and repetable mapping
            objTempElm = ReflectRepeatVariant(typRD, typMta, typMD)
            If objTempElm Is Nothing Then
              ReflectNodeInTemp = typMD.nodeTemplate
              Exit Function
            End If
          End If

          If ReflectAreaChildren(objTempElm, typRD, typMta, typMD.contextRef, typMD, typJMD) = False _
              Then Exit Function

          ' Collects the negated condition of this mapping for the unmapped case. theLast stops
          ' the loop once an unconditional alternative has been emitted.
          CheckUnimappAppearc(typMD, typRD, typMta)
          If typRD.theLast = True Then _
              Exit For
        Next

        'unmapped nodes alternations appearence
        If typRD.anyNonCondMapp = False Then
          ' An optional area is emitted for the no-mapping case only when something can fill it.
          ' Inside a pack, an initial expression is required unless the call parent reference
          ' starts with this area's reference. Outside packs, some mapping or unmapped entry must
          ' lie within the area, unless reflection runs under a join.
          If typRD.minSgmOccurs = 0 Then
            If typRD.inPack = True Then
              'at first if it isn't called substr for pack or called pack substr by other mode:
              If Mid(typRD.callParentRef, 1, Len(typRD.segmAbsRef)) <> typRD.segmAbsRef Then
                '.output is False -> symetric: from input pack switch for output reflectings
                strOut = GetSegmentInIitialExpr(typRD, False)
                If strOut = "" Then
                  'pack substr doesn't exist
                  ReflectNodeInTemp = True
                  Exit Function
                End If
              End If
            Else
              If typJMD.checkCalling = False Then
                If ExistAnyMappInArea(typRD.segmDefElm, typRD.segmAbsRef, typMta, typRD.output, False) = False Then
                  ReflectNodeInTemp = True
                  Exit Function
                End If
              End If
            End If
          End If

          ' When earlier mappings had conditions, the unmapped variant is guarded by the
          ' conjunction of their negations, so it appears only when none of them applies.
          If typRD.allMappNotCond <> "" Then _
              objTempElm = RpTransfer.rpU.InsertXSLIf(objTmpParElm, typRD.allMappNotCond, False, Nothing) _
          Else _
              objTempElm = objTmpParElm


          objTempElm = InsertSgmElm(objTempElm, typRD, typMta, typMD, False, False)
          If objTempElm Is Nothing Then
            ReflectNodeInTemp = typMD.nodeTemplate
            Exit Function
          End If

          If ReflectAreaChildren(objTempElm, typRD, typMta, typRD.contextRef, typMD, typJMD) = False Then _
              Exit Function

          ' The pack's pending body call goes into the area whose reference equals callParentRef.
          ' It is then cleared on this copy of the reflect details so it is not appended again
          ' here.
          If typRD.inPack Then
            If Not typRD.callTempElm Is Nothing _
                And typRD.segmAbsRef = typRD.callParentRef Then
              objTempElm.appendChild(typRD.callTempElm)
              typRD.callTempElm = Nothing
            End If
          End If
        End If
      Else
        'OTHER ELEMENT APPEARANCE

        For intI = 0 To typRD.mappNdList.length - 1

          If SetMappDetails(typMD, intI, typRD, typMta) = False Then _
              Exit Function

          'prepare Parameters nodes before next building steps:
          Call MakeParametersNodes(objTmpParElm, typMD, typRD, typMta)


          ' Element branch: with stock or alternate multi-mapping or stock repeats, the element is
          ' created per mapping like an area variant, and MakeMethodNodes writes its value.
          If typRD.anyMtMappStock = True _
              Or typRD.anyMtMappAlter = True _
              Or typRD.anyRepeatStock = True Then
            If typRD.repeatableSgm = False _
                And typRD.anyMtMappStock = False Then
              objTempElm = ReflectAlternateVariant(typRD, typMta, typMD)
              If objTempElm Is Nothing Then
                ReflectNodeInTemp = typMD.nodeTemplate
                Exit Function
              End If
            Else
              'here is the decision point: variables or for-each!
              'reflect for-each for output and repetable mapping
              objTempElm = ReflectRepeatVariant(typRD, typMta, typMD)
              If objTempElm Is Nothing Then
                ReflectNodeInTemp = typMD.nodeTemplate
                Exit Function
              End If
            End If

            If MakeMethodNodes(objTempElm, typRD, typMta, typMD) = False _
                Then Exit Function

          ElseIf typRD.multiMaps = True Then

            ' Operation multi-mapping: the element is created on the first mapping only. Each
            ' mapping adds one chained content variable, and the last one writes the final value.
            If objTempElm Is Nothing Then _
                objTempElm = InsertSgmElm(objTmpParElm, typRD, typMta, typMD, False, True)
            'prescedencal reflecting value variable, for-each appearancce:
            If AddValueByOperation(objTempElm, typRD, typMta, typMD) = False _
                Then Exit Function

            ' typMD.operVarName names the variable created for the last mapping, which already
            ' combines all earlier ones.
            If intI = typRD.mappNdList.length - 1 Then _
                Call RpTransfer.rpU.InsertXSLValueOf(objTempElm, "$" & typMD.operVarName, False)

          Else
            ' A single mapping creates the element without a for-each and without a custom node
            ' template, then writes the value.
            objTempElm = InsertSgmElm(objTmpParElm, typRD, typMta, typMD, False, True)
            If MakeMethodNodes(objTempElm, typRD, typMta, typMD) = False _
                Then Exit Function
          End If

          CheckUnimappAppearc(typMD, typRD, typMta)
          If typRD.theLast = True _
              Then Exit For
        Next

        'unmapped nodes alternations appearence
        If typRD.anyNonCondMapp = False Then
          ' In a pack, an exact initial expression for this element becomes its value. Without
          ' one, only a required element is emitted, and it stays empty.
          If typRD.inPack = True Then
            '.output is False -> symetric: from input pack switch for output reflectings
            strOut = GetSegmentInIitialExpr(typRD, True)
            If strOut <> "" Then
              'if exist initial condition then - create item node for propped reflecting
              objTempElm = InsertSgmElm(objTmpParElm, typRD, typMta, typMD, False, True)
              Call RpTransfer.rpU.InsertXSLValueOf( _
                  objTempElm, PrepareExpression(strOut, typMta, typMD, typRD.output, True), False)
            ElseIf typRD.minSgmOccurs > 0 Then
              objTempElm = InsertSgmElm(objTmpParElm, typRD, typMta, typMD, False, True)
            End If
          ElseIf typRD.unmpdNdLst.length > 0 Then
            If typRD.allMappNotCond <> "" Then _
                objTempElm = RpTransfer.rpU.InsertXSLIf(objTmpParElm, typRD.allMappNotCond, False, Nothing) _
            Else _
                objTempElm = objTmpParElm
            objTempElm = InsertSgmElm(objTempElm, typRD, typMta, typMD, False, True)
            ' With one unmapped entry, or a first entry without a condition, the first entry's
            ' initial text becomes the element value. Otherwise the entries become a choose of
            ' alternatives.
            If typRD.unmpdNdLst.length = 1 _
                Or GetInOutAttrib(CType(typRD.unmpdNdLst(0), MSXML2.IXMLDOMElement), "on", typRD.output, "") = "" _
                Then
              objTempElm.text = RpTransfer.rpU.GetAttribute(CType(typRD.unmpdNdLst(0), MSXML2.IXMLDOMElement), "initial")
            Else
              typRD.chooseElm = Nothing
              ' Reset so the loop below stops right after the first unconditional alternative,
              ' which ReflectUnmappedAlterntn turns into the otherwise branch.
              typRD.anyNonCondMapp = False
              For intI = 0 To typRD.unmpdNdLst.length - 1
                If ReflectUnmappedAlterntn(objTempElm, typRD, typMta, intI, typMD) = False _
                 Then Exit Function
                If typRD.anyNonCondMapp Then Exit For
              Next
            End If
          Else
            ' When no unconditional mapping exists and there are no unmapped entries, a required
            ' element is still emitted under the negated conditions. Its text is the definition's
            ' initial attribute when present.
            If typRD.minSgmOccurs > 0 Then
              If typRD.allMappNotCond <> "" Then _
                  objTempElm = RpTransfer.rpU.InsertXSLIf(objTmpParElm, typRD.allMappNotCond, False, Nothing) _
              Else _
                  objTempElm = objTmpParElm
              objTempElm = InsertSgmElm(objTempElm, typRD, typMta, typMD, False, True)
              If IsDBNull(typRD.segmDefElm.getAttribute("initial")) = False Then _
                  objTempElm.text = CStr(typRD.segmDefElm.getAttribute("initial"))
            End If
          End If
        End If
      End If
    End If


    ReflectNodeInTemp = True
  End Function

  ''' <summary>
  ''' Adds one unmapped entry as an alternative inside the segment element, writing the entry's
  ''' initial attribute as text. The first conditional entry opens an xsl:choose kept in
  ''' typRD.chooseElm, and later ones add when branches. An entry without a condition becomes the
  ''' otherwise branch, or plain text when no choose exists yet, and sets anyNonCondMapp. Returns
  ''' False for an index outside the list.
  ''' </summary>
  Private Function ReflectUnmappedAlterntn(ByRef objSgmTmpElm As MSXML2.IXMLDOMElement, ByRef typRD As reflectDetails _
        , ByRef typMta As rootMapp, ByRef intUnmappIdx As Short, ByRef typMD As mappDetails) As Boolean

    Dim objUnmpd As MSXML2.IXMLDOMElement
    Dim objIfElem As MSXML2.IXMLDOMElement
    Dim strOut As String

    If typRD.unmpdNdLst.length > intUnmappIdx _
        And intUnmappIdx >= 0 Then

      objUnmpd = typRD.unmpdNdLst(intUnmappIdx)
      strOut = GetInOutAttrib(objUnmpd, "on", typRD.output, "")
      If typRD.chooseElm Is Nothing Then
        If strOut = "" Then
          objIfElem = objSgmTmpElm
          typRD.anyNonCondMapp = True
        Else
          objIfElem = RpTransfer.rpU.InsertXSLChooseAndWhen(objSgmTmpElm, _
              PrepareExpression(strOut, typMta, typMD, typRD.output, False), False, False, "", "")
          ' chooseElm keeps the choose itself, the parent of the first when, so later alternatives
          ' are appended to it.
          typRD.chooseElm = objIfElem.parentNode
        End If
      Else
        'next alterntn.when appearance:
        If strOut = "" Then
          objIfElem = RpTransfer.rpU.InsertXSLOtherwise(typRD.chooseElm)
          typRD.anyNonCondMapp = True
        Else
          objIfElem = RpTransfer.rpU.InsertXSLWhen(typRD.chooseElm, _
              PrepareExpression(strOut, typMta, typMD, typRD.output, False), False)
        End If
      End If
      objIfElem.appendChild(objIfElem.ownerDocument.createTextNode(RpTransfer.rpU.GetAttribute(objUnmpd, "initial")))

      ReflectUnmappedAlterntn = True
    End If
  End Function

  ''' <summary>
  ''' Emits one variant of a segment for one mapping when the mappings are alternatives. With
  ''' several mappings, the first conditional one opens an xsl:choose and later ones add when
  ''' branches. A mapping without a condition becomes the plain element if it comes first, otherwise
  ''' the otherwise branch, and sets theLast so the caller stops. With one mapping, the element is
  ''' inserted directly.
  ''' </summary>
  Private Function ReflectAlternateVariant(ByRef typRD As reflectDetails, ByRef typMta As rootMapp, ByRef typMD As mappDetails) As MSXML2.IXMLDOMElement

    Dim objTmpParElm As MSXML2.IXMLDOMElement

    objTmpParElm = typRD.tempParElm
    If Not typRD.tempParElmPriority Is Nothing _
        Then objTmpParElm = typRD.tempParElmPriority

    ' Normalises repeatsType: an automatic repeat becomes stock for a repeatable segment, and a
    ' non-repeatable segment always uses alternate.
    If typRD.repeatableSgm = True Then
      If typMD.repeatsType = "auto" Then typMD.repeatsType = "stock"
    Else
      If typMD.repeatsType <> "alternate" Then typMD.repeatsType = "alternate"
    End If

    If typRD.multiMaps = True Then
      If typRD.chooseElm Is Nothing Then
        If typMD.condition = "" Then
          ' An unconditional first mapping makes every later mapping unreachable, so it is emitted
          ' without a choose.
          ReflectAlternateVariant = InsertSgmElm(objTmpParElm, typRD, typMta, typMD, typRD.repeatableSgm, False)
          typRD.theLast = True
        Else
          typRD.chooseElm = RpTransfer.rpU.InsertXSLChooseAndWhen(objTmpParElm, _
              PrepareExpression(typMD.condition, typMta, typMD, typRD.output, False), False, False, "", "")
          ReflectAlternateVariant = InsertSgmElm(typRD.chooseElm, typRD, typMta, typMD, typRD.repeatableSgm, False)
          ' The returned when is replaced by its parent choose, which later mappings extend.
          typRD.chooseElm = typRD.chooseElm.parentNode
        End If
      Else
        Dim objOtherwsElm As MSXML2.IXMLDOMElement
        If typMD.condition = "" Then
          objOtherwsElm = RpTransfer.rpU.InsertXSLOtherwise(typRD.chooseElm)
          ReflectAlternateVariant = InsertSgmElm(objOtherwsElm, typRD, typMta, typMD, typMD.repeatableSrc, False)
          typRD.theLast = True
        Else
          objOtherwsElm = RpTransfer.rpU.InsertXSLWhen(typRD.chooseElm, _
              PrepareExpression(typMD.condition, typMta, typMD, typRD.output, False), False)
          ReflectAlternateVariant = InsertSgmElm(objOtherwsElm, typRD, typMta, typMD, typMD.repeatableSrc, False)
        End If
      End If
    Else
      ReflectAlternateVariant = InsertSgmElm(objTmpParElm, typRD, typMta, typMD, typMD.repeatableSrc, False)
    End If
  End Function

  ''' <summary>
  ''' Emits one variant for the repeat-oriented cases chosen in ReflectNodeInTemp. With alternate
  ''' multi-mapping, the mapping's source selection is stored in a variable onCond-(idx+1) and the
  ''' element is wrapped in an xsl:if. For stock repeats the test also requires all earlier
  ''' conditions, so for idx 2 it reads "$onCond-1 and $onCond-2 and $onCond-3".
  ''' </summary>
  Private Function ReflectRepeatVariant(ByRef typRD As reflectDetails, ByRef typMta As rootMapp, ByRef typMD As mappDetails) As MSXML2.IXMLDOMElement

    Dim objT As MSXML2.IXMLDOMElement
    Dim intFci As Short
    Dim strOutSwitch As String

    objT = typRD.tempParElm
    strOutSwitch = ""

    If Not typRD.tempParElmPriority Is Nothing _
        Then objT = typRD.tempParElmPriority

    If typMD.repeatsType = "auto" Then typMD.repeatsType = "stock"

    If typRD.anyMtMappAlter = True Then

      RpTransfer.rpU.InsertXSLVariable(objT, "onCond-" & CStr(typMD.idx + 1) _
          , GetContextSelect(typMD, typRD, typMta, True), False, False)
      If typMD.repeatsType = "stock" Then
        For intFci = 1 To typMD.idx
          strOutSwitch = strOutSwitch & "$onCond-" & CStr(intFci) & " and "
        Next
      End If
      typRD.chooseElm = RpTransfer.rpU.InsertXSLIf(objT, strOutSwitch & "$onCond-" & CStr(typMD.idx + 1), False, Nothing)
      ' The for-each over the source is requested only for alternate repeats. typRD.chooseElm here
      ' holds the xsl:if, not a choose.
      ReflectRepeatVariant = InsertSgmElm(typRD.chooseElm, typRD, typMta, typMD, typMD.repeatsType = "alternate", False)

    Else
      ReflectRepeatVariant = InsertSgmElm(objT, typRD, typMta, typMD, typMD.repeatableSrc, False)
    End If

  End Function

  ''' <summary>
  ''' Starts the mapping details from the reflect details' Parameters; idx -1 marks that no mapping
  ''' has been selected yet.
  ''' </summary>
  Private Sub InitMappDetail(ByRef typMD As mappDetails, ByRef typRD As reflectDetails)

    typMD.Parameters = typRD.Parameters.Clone
    typMD.idx = -1

  End Sub

  ''' <summary>
  ''' Builds the value of one mapping in an operation chain as a variable
  ''' content-&lt;n&gt;-&lt;idx&gt;. The first mapping's value goes straight into that variable.
  ''' Each later value is computed into a nested value-&lt;n&gt; variable and combined with the
  ''' previous content variable using the method's operation: join with a separator, minus, divide,
  ''' multiply, and any other word adds.
  ''' </summary>
  Private Function AddValueByOperation(ByRef objTmpParElm As MSXML2.IXMLDOMElement, ByRef typRD As reflectDetails _
        , ByRef typMta As rootMapp, ByRef typMD As mappDetails) As Boolean

    Dim objValTemp As MSXML2.IXMLDOMElement
    Dim objValueElm As MSXML2.IXMLDOMElement
    Dim objChoose As MSXML2.IXMLDOMElement
    Dim strValue As String
    Dim strIn As String
    Dim strOut As String
    Dim strOper As String
    Dim strSeparator As String

    strSeparator = ""

    'at first only call the subtemplate with parameters:
    typMta.varsIndex = typMta.varsIndex + 1
    ' The number comes from the stylesheet-wide counter, so names stay unique even when mapping
    ' indexes repeat across segments.
    typMD.operVarName = "content-" & CStr(typMta.varsIndex) & "-" & CStr(typMD.idx)
    objValTemp = RpTransfer.rpU.InsertXSLVariable(objTmpParElm, typMD.operVarName, "", False, False)


    'for more maps repeats allways create methodes calling:
    If typMD.idx = 0 Then
      If MakeMethodNodes(objValTemp, typRD, typMta, typMD) = False _
          Then Exit Function
    Else
      ' Example with varsIndex at -1 and no other variables: mapping 0 yields content-0-0, and
      ' mapping 1 yields content-1-1 holding value-2. For an operation word such as plus, its
      ' otherwise branch is "$content-0-0 + $value-2".
      typMta.varsIndex = typMta.varsIndex + 1
      strValue = "value-" & CStr(typMta.varsIndex)
      objValueElm = RpTransfer.rpU.InsertXSLVariable(objValTemp, strValue, "", False, False)
      If MakeMethodNodes(objValueElm, typRD, typMta, typMD) = False _
          Then Exit Function
      ' The method attribute is chosen by direction; a missing operation word means join.
      strIn = GetInOutAttrib(typMD.mappElem, "method", typRD.output, "")
      strOper = RpTransfer.rpU.GetWordValue(strIn, "operation", False)
      If strOper = "" Then _
          strOper = "join"

      ' The join separator defaults to a single space because blnInitSpace is True.
      If strOper = "join" Then _
          strSeparator = GetCharsFromMethodParametr(strIn, "separator-operation", True, 0)
      ' When the previous content is empty or absent, the chain restarts from this value. Minus
      ' starts at 0 minus the value, and divide and multiply start at "0".
      objChoose = RpTransfer.rpU.InsertXSLChooseAndWhen(objValTemp, _
          "$" & typMD.prevOperVar & "='' or not($" & typMD.prevOperVar & ")", False, False, "", "")
      Select Case strOper
        Case "minus"
          strOut = "0 - $" & strValue
        Case "divide", "multiply"
          strOut = "0"
        Case Else
          strOut = "$" & strValue
      End Select
      Call RpTransfer.rpU.InsertXSLValueOf(objChoose, strOut, False)

      objChoose = RpTransfer.rpU.InsertXSLOtherwise(CType(objChoose.parentNode, MSXML2.IXMLDOMElement))
      Select Case strOper
        Case "join"
          strOut = "concat($" & typMD.prevOperVar & ", '" & strSeparator & "', $" & strValue & ")"
        Case "minus"
          strOut = "$" & typMD.prevOperVar & " - $" & strValue
        Case "divide"
          strOut = "$" & typMD.prevOperVar & " div $" & strValue
        Case "multiply"
          strOut = "$" & typMD.prevOperVar & " * $" & strValue
        Case Else
          strOut = "$" & typMD.prevOperVar & " + $" & strValue
      End Select
      Call RpTransfer.rpU.InsertXSLValueOf(objChoose, strOut, False)
    End If

    AddValueByOperation = True
  End Function

  ''' <summary>
  ''' Writes the value of one mapping as a chain of XSLT variables ending in an xsl:value-of. The
  ''' source is "." when the context already is the source segment, otherwise a relative select from
  ''' GetContextSelect. Each method word present then adds a variable built on the previous one, in
  ''' this fixed order: aggregation, xpath-count, value-template, round, only-part-after,
  ''' only-part-before, only-part-between, translate, prefix, postfix. SolveMethodValRef tracks the
  ''' current name and index through strBaseName and strVarIdx.
  ''' </summary>
  Private Function MakeMethodNodes(ByRef objTmpParElm As MSXML2.IXMLDOMElement, ByRef typRD As reflectDetails _
      , ByRef typMta As rootMapp, ByRef typMD As mappDetails) As Boolean

    Dim strBaseName As String
    Dim strVarIdx As String
    Dim strInOut As String
    Dim strValSpecifs As String
    Dim strOperation As String
    Dim strWordVal As String
    Dim strV As String
    Dim objT As MSXML2.IXMLDOMElement
    Dim objVarElm As MSXML2.IXMLDOMElement
    Dim blnValueByContext As Boolean
    Dim intRound As Short

    strBaseName = ""
    strVarIdx = ""
    strValSpecifs = ""
    blnValueByContext = False

    ' When the mapping's context equals its source segment, the value is read from the context
    ' node itself.
    If typMD.contextRef = typMD.srcSegmRef Then
      blnValueByContext = True
    End If
    strInOut = GetInOutAttrib(typMD.mappElem, "method", typRD.output, "")

    ' GetContextSelect is called with the original context kept, so typMD.contextRef is unchanged
    ' afterwards.
    If blnValueByContext = True _
        Then strV = "." _
        Else strV = GetContextSelect(typMD, typRD, typMta, True)

    If typMD.repeatsType = "aggregate" Then
      strOperation = RpTransfer.rpU.GetWordValue(strInOut, "aggregation", False)
      ' List aggregation, which is also the default, writes every selected value into variable
      ' sValue-<n>. Values are separated by the separator-aggregation characters, a space by
      ' default.
      If (strOperation = "list") Or (strOperation = "") Then

        Call SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "sValue")
        objVarElm = RpTransfer.rpU.InsertXSLVariable(objTmpParElm, strBaseName & "-" & strVarIdx, "", False, False)
        objT = RpTransfer.rpU.InsertXSLForEach(objVarElm, strV, False)
        objVarElm = RpTransfer.rpU.InsertXSLIf(objT, "position()!=1", False, Nothing)
        Call RpTransfer.rpU.InsertXSLValueOf(objVarElm, "'" _
            & GetCharsFromMethodParametr(strInOut, "separator-aggregation", True, 0) & "'", False)
        Call RpTransfer.rpU.InsertXSLValueOf(objT, ".", False)
      Else
        ' Any other aggregation word stores the selection itself in sValue-<n>.
        strValSpecifs = SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "sValue")
        Call RpTransfer.rpU.InsertXSLVariable(objTmpParElm, strBaseName & "-" & strVarIdx, strValSpecifs, False, False)
      End If
    Else
      ' Without aggregation, a repeatable source is narrowed to its first occurrence, unless the
      ' value comes from the context node.
      If blnValueByContext = False And typMD.repeatableSrc = True Then
        strV = strV & "[1]"
      End If
    End If

    strWordVal = RpTransfer.rpU.GetWordValue(strInOut, "xpath-count", False)
    If strWordVal <> "" Then
      ' An xpath-count expression that refers to ~$sValue needs that variable, so it is created
      ' first when no variable exists yet. Registering it in Parameters lets PrepareExpression
      ' resolve the reference.
      If strBaseName = "" And InStr(strWordVal, "~$sValue", vbTextCompare) > 0 Then
        strValSpecifs = SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "sValue")
        Call RpTransfer.rpU.InsertXSLVariable(objTmpParElm, strBaseName & "-" & strVarIdx, strValSpecifs, False, False)
      End If
      Call SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "xValue")
      Call RpTransfer.rpU.InsertXSLVariable(objTmpParElm, strBaseName & "-" & strVarIdx _
                        , PrepareExpression(strWordVal, typMta, typMD, typRD.output, False), False, False)
    End If

    strWordVal = Trim(RpTransfer.rpU.GetWordValue(strInOut, "value-template", False))
    If strWordVal <> "" Then
      ' The named template from value-template is called inside tempValue-<n>, with the current
      ' value reference passed to it.
      strValSpecifs = SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "tempValue")
      objVarElm = RpTransfer.rpU.InsertXSLVariable(objTmpParElm, "tempValue-" & strVarIdx, "", False, False)
      Call RpTransfer.rpU.InsertXSLCallTemplate(objVarElm, strWordVal, "value", strValSpecifs, "", "", False, False, False)
    End If

    strWordVal = Trim(RpTransfer.rpU.GetWordValue(strInOut, "round", False))
    If strWordVal <> "" Then
      intRound = RpTransfer.rpU.ConvStrToInt(strWordVal)
      ' round 0 rounds to an integer. A positive n multiplies before rounding and divides
      ' afterwards, a negative n does the reverse, and the factor is 10, 100, or 1000 for any
      ' magnitude from 3 up. For round 2 and current value $x the select is "round($x * 100) div
      ' 100"; for round -1 it is "round($x div 10) * 10".
      If intRound = 0 Then
        strWordVal = "round(" & SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "") & ")"
      Else
        Select Case intRound
          Case -1, 1
            strWordVal = CStr(10)
          Case -2, 2
            strWordVal = CStr(100)
          Case Else
            strWordVal = CStr(1000)
        End Select
        If intRound < 0 Then
          strWordVal = "round(" & SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "") _
                  & " div " & strWordVal & ") * " & strWordVal
        Else
          strWordVal = "round(" & SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "") _
                  & " * " & strWordVal & ") div " & strWordVal
        End If
      End If
      ' The rounding expression is built from the previous value before this call switches the
      ' current name to roundValue.
      Call SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "roundValue")
      Call RpTransfer.rpU.InsertXSLVariable(objTmpParElm, strBaseName & "-" & strVarIdx, strWordVal, False, False)
      strBaseName = "roundValue"
    End If

    strWordVal = GetCharsFromMethodParametr(strInOut, "only-part-after", False, 0)
    If strWordVal <> "" Then
      strValSpecifs = SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "afterValue")
      Call RpTransfer.rpU.InsertXSLVariable(objTmpParElm, "afterValue-" & strVarIdx _
          , "substring-after(" & strValSpecifs & ", '" & strWordVal & "')", False, False)
    End If

    strWordVal = GetCharsFromMethodParametr(strInOut, "only-part-before", False, 0)
    If strWordVal <> "" Then
      strValSpecifs = SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "beforeValue")
      Call RpTransfer.rpU.InsertXSLVariable(objTmpParElm, "beforeValue-" & strVarIdx _
          , "substring-before(" & strValSpecifs & ", '" & strWordVal & "')", False, False)
    End If

    ' only-part-between takes the text after the first occurrence of the marker, up to its next
    ' occurrence.
    strWordVal = GetCharsFromMethodParametr(strInOut, "only-part-between", False, 0)
    If strWordVal <> "" Then
      strValSpecifs = SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "betwnValue")
      Call RpTransfer.rpU.InsertXSLVariable(objTmpParElm, "betwnValue-" & strVarIdx _
          , "substring-before(substring-after(" & strValSpecifs & ", '" & strWordVal & "'), '" & strWordVal & "')", False, False)
    End If

    ' translate takes two comma-separated parts: the characters to replace and their replacements.
    ' For "abc,xyz" the select is translate(value, 'abc', 'xyz').
    strWordVal = GetCharsFromMethodParametr(strInOut, "translate", False, 1)
    If strWordVal <> "" Then
      strValSpecifs = SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "trnsltValue")
      Call RpTransfer.rpU.InsertXSLVariable(objTmpParElm, "trnsltValue-" & strVarIdx _
          , "translate(" & strValSpecifs & ", '" & strWordVal & "', '" _
          & GetCharsFromMethodParametr(strInOut, "translate", False, 2) & "')", False, False)
    End If

    ' Prefix and postfix are applied last, so they wrap the fully transformed value.
    strWordVal = GetCharsFromMethodParametr(strInOut, "prefix", False, 0)
    If strWordVal <> "" Then
      strValSpecifs = SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "prefxdValue")
      Call RpTransfer.rpU.InsertXSLVariable(objTmpParElm, "prefxdValue-" & strVarIdx _
          , "concat('" & strWordVal & "', " & strValSpecifs & ")", False, False)
    End If

    strWordVal = GetCharsFromMethodParametr(strInOut, "postfix", False, 0)
    If strWordVal <> "" Then
      strValSpecifs = SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, "postfxdValue")
      Call RpTransfer.rpU.InsertXSLVariable(objTmpParElm, "postfxdValue-" & strVarIdx _
          , "concat(" & strValSpecifs & ", '" & strWordVal & "')", False, False)
    End If

    ' The final value-of uses the last variable created, or the plain selection when no method
    ' word applied.
    Call RpTransfer.rpU.InsertXSLValueOf(objTmpParElm, SolveMethodValRef(strBaseName, strVarIdx, strV, typMD, typMta, ""), False)

    MakeMethodNodes = True
  End Function

  ''' <summary>
  ''' Builds the chain of result elements leading from the set template toward the root area and
  ''' returns its innermost element. For root area "/a/b/c", Split gives "", "a", "b", "c", and the
  ''' chain is the owner element (dkey "#0"), then a, then b. An empty root area, or one without
  ''' "/", leaves the calling element unchanged.
  ''' </summary>
  Private Function InitMappRootAreaElem(ByRef typMta As rootMapp _
        , ByRef objCallingTempElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement

    Dim strA() As String
    Dim intI As Short

    InitMappRootAreaElem = objCallingTempElem

    'the first always the ownerDefName
    With typMta
      If .rootArea = "" Then _
          Exit Function

      strA = Split(.rootArea, "/")
      If UBound(strA) = 0 Then _
          Exit Function

      'v podstatě jen repetice na root distance begin
      InitMappRootAreaElem = RpTransfer.rpU.InsertElm(InitMappRootAreaElem, .ownerDefName, False, Nothing, "", False)
      InitMappRootAreaElem.setAttribute("dkey", "#0")

      For intI = 1 To UBound(strA) - 1
        InitMappRootAreaElem = RpTransfer.rpU.InsertElm(InitMappRootAreaElem, strA(intI), False, Nothing, "", False)
      Next

    End With
  End Function

  ''' <summary>
  ''' Narrows the set body's starting point to the root area: segmAbsRef becomes the root area,
  ''' segmDefElm its node under the owner's content, and the mapping lists are filled for that node.
  ''' Without a root area nothing changes. Returns True even when the node is not found; MakeSetTemp
  ''' then sees segmDefElm as Nothing.
  ''' </summary>
  Private Function InitRootAreaRD(ByRef typRD As reflectDetails, ByRef typMta As rootMapp) As Boolean
    'temp area isn't set

    If typMta.rootArea = "" Then
      InitRootAreaRD = True
      Exit Function
    End If

    With typRD
      'mapp for area is valid:
      .segmAbsRef = typMta.rootArea
      .segmDefElm = .segmDefElm.selectSingleNode("content" _
          & RpTransfer.rXdU.ConvertSimpRefToXDSPath(typMta.rootArea, False))

      .mappNdList = GetMappToNodeList(.segmDefElm, .segmAbsRef, typMta, .output)
      .unmpdNdLst = GetUnmappedNodeList(.segmDefElm, .segmAbsRef, typMta, .output)

    End With
    InitRootAreaRD = True
  End Function

  ''' <summary>
  ''' Adds one xsl:import per join-mapp allowed for the direction, under the stylesheet root. The
  ''' file name comes from settings, with every "[pps]" (any case) replaced by the join's purpose.
  ''' It also stores the selected join-mapp list in typMta.joinMpNdLst, which InsertJoins and
  ''' ExistAnyMappInArea read later, so it must run before reflection.
  ''' </summary>
  Private Function InsertJoinMappImport(ByRef typMta As rootMapp, ByVal blnOutput As Boolean) As Boolean

    Dim objParentNd As MSXML2.IXMLDOMElement
    Dim objJoinMpElem As MSXML2.IXMLDOMElement
    Dim strTmplHrefFile As String

    If blnOutput = True Then
      ' xsl:import must precede all other top-level elements of a stylesheet, which is why the
      ' root's first child serves as the reference node.
      objParentNd = typMta.getTemp.DocumentElement.selectSingleNode("*[1]")
      typMta.joinMpNdLst = typMta.mtaElement.selectNodes("join-mapp[contains(@mode, 'select:alowed')]")
      strTmplHrefFile = RpTransfer.rpSettings.System_Renamed.FlOutputRolesDocGetMapp
    Else
      objParentNd = typMta.setTemp.DocumentElement.selectSingleNode("*[1]")
      typMta.joinMpNdLst = typMta.mtaElement.selectNodes("join-mapp[contains(@mode, 'update:alowed') or contains(@mode, 'insert:alowed')]")
      strTmplHrefFile = RpTransfer.rpSettings.System_Renamed.FlOutputRolesDocSetMapp
    End If

    'put all purposes param.
    For Each objJoinMpElem In typMta.joinMpNdLst
      RpTransfer.rpU.InsertElm(CType(objParentNd.parentNode, MSXML2.IXMLDOMElement), "xsl:import", False, objParentNd, "", False) _
          .setAttribute("href", Replace(strTmplHrefFile, "[pps]" _
          , CStr(objJoinMpElem.getAttribute("purpose")), 1, -1, CompareMethod.Text))
    Next

    InsertJoinMappImport = True
  End Function


  'EVALUATING OVER PURPOSES


  Private Function InsertJoins(ByRef typRD As reflectDetails, ByRef typMta As rootMapp) As Boolean

    ' Applies each join-mapp of the mapping to the current node. When SolveJoinPrepending matches
    ' the node, it prepends a for-each or choose branch for the join, and the same node is
    ' reflected again inside it with the join details. Returns True when at least one join was
    ' applied, so the caller skips plain reflection. A nested failure goes to mblnJoinFail because
    ' the result only signals that a join was applied.
    Dim objT As MSXML2.IXMLDOMElement
    Dim objJoinMp As MSXML2.IXMLDOMElement
    Dim blnIsRootDef As Boolean
    Dim strKeepConRef As String
    Dim blnPrependedAnyy As Boolean
    Dim typJMD As joinMappDetails

    objT = typRD.tempParElmPriority
    blnIsRootDef = typRD.segmDefElm.nodeName = "DocumentDef"
    strKeepConRef = typRD.contextRef
    blnPrependedAnyy = False
    typJMD = Nothing

    InsertJoins = False
    ' prepending True marks the nested call made for a join. It is reset, and the function returns
    ' False so that call proceeds with normal reflection inside the join.
    If typRD.prepending = True Then
      typRD.prepending = False
    Else
      If typMta.joinMpNdLst.length > 0 Then
        For Each objJoinMp In typMta.joinMpNdLst

          ' One typJMD serves every join in the loop, and SetJoinedMta does not reset
          ' prependedXsl. PrependJoinForEach can therefore still see the previous join's element
          ' and turn successive joins into branches of one choose.
          If SetJoinedMta(objJoinMp, typRD.output, typMta, typJMD) = True Then
            If SolveJoinPrepending(typRD, typMta, typJMD, blnPrependedAnyy) = True Then
              typRD.prepending = True
              typJMD.checkCalling = True
              If ReflectNodeInTemp(typRD, typMta, typJMD) = False Then _
                  mblnJoinFail = True
              ' Passed to the next join so PrependJoinForEach knows an earlier join already
              ' prepended here.
              blnPrependedAnyy = True
              InsertJoins = True
            End If
            'The descending branches reflecting above has change hierarchy, so set back beginning of hierarchy:
            typRD.tempParElmPriority = objT
            ' The nested reflection moved the priority parent and context into the join's
            ' for-each. Restoring them lets the next join start from the same position.
            typRD.contextRef = strKeepConRef
            typRD.prepending = False
          End If
        Next
      End If
    End If
  End Function

  ''' <summary>
  ''' Fills the join details from one join-mapp element. Fails when the owner DocumentDef has no
  ''' mapp-to-app with the join's purpose, or when that mapping's root area has no node under the
  ''' owner's content. References beginning with "~in" are cut to the part after "~aa". A
  ''' multi-node-ref of "~kwchild" marks repeatable children and leaves multiNdRef empty.
  ''' </summary>
  Private Function SetJoinedMta(ByRef objJoinMpElm As MSXML2.IXMLDOMElement, ByRef blnOutput As Boolean _
      , ByRef typMta As rootMapp, ByRef typResJMD As joinMappDetails) As Boolean

    Dim objMta As MSXML2.IXMLDOMElement

    SetJoinedMta = False

    With typMta
      objMta = GetJoinedMtaElem(CStr(objJoinMpElm.getAttribute("purpose")), .ownerDocDefElm)

      If objMta Is Nothing Then _
          Exit Function

      If .ownerDocDefElm.selectSingleNode("content" _
          & RpTransfer.rXdU.ConvertSimpRefToXDSPath(RpTransfer.rpU.GetAttribute(objMta, "root-area"), False)) Is Nothing Then _
          Exit Function

      typResJMD.joinedMta = GetRootMappBy(objMta)
      typResJMD.joinMpElem = objJoinMpElm

      ' Each join starts with call checking off; InsertJoins switches it on right before the
      ' nested reflection.
      typResJMD.checkCalling = False

      typResJMD.parentNdRef = RpTransfer.rpU.GetAttribute(objJoinMpElm, "parent-node-ref")
      If Left(typResJMD.parentNdRef, 3) = "~in" Then _
          typResJMD.parentNdRef = RpTransfer.rpU.SubstrAfter(typResJMD.parentNdRef, "~aa")

      typResJMD.multiNdRef = RpTransfer.rpU.GetAttribute(objJoinMpElm, "multi-node-ref")
      If Left(typResJMD.multiNdRef, 3) = "~in" Then
        typResJMD.multiNdRef = RpTransfer.rpU.SubstrAfter(typResJMD.multiNdRef, "~aa")
        typResJMD.repetableChd = False
      ElseIf typResJMD.multiNdRef = "~kwchild" Then
        typResJMD.repetableChd = True
        typResJMD.multiNdRef = ""
      Else
        typResJMD.repetableChd = False
        typResJMD.multiNdRef = ""
      End If

      ' The join condition is read by direction, from join-output-where or join-input-where.
      If blnOutput = True Then
        typResJMD.joinWhere = RpTransfer.rpU.GetAttribute(objJoinMpElm, "join-output-where")
      Else
        typResJMD.joinWhere = RpTransfer.rpU.GetAttribute(objJoinMpElm, "join-input-where")
      End If

      typResJMD.parTempNode = Nothing

      SetJoinedMta = True
    End With
  End Function

  ''' <summary>
  ''' Decides whether a join applies to the current segment and, if so, prepends its loop. Output: a
  ''' multi-node-ref equal to the segment reference prepends a multi loop with no alternation;
  ''' otherwise the parent-node-ref followed by "/___" must equal the reference, so parent "/a/b"
  ''' applies at segment "/a/b/___". Input: the joined mapping's root area must equal the segment
  ''' reference.
  ''' </summary>
  Private Function SolveJoinPrepending(ByRef typRD As reflectDetails, ByRef typMta As rootMapp, ByRef typJMD As joinMappDetails, ByVal blnPreviousPrepend As Boolean) As Boolean

    SolveJoinPrepending = False

    If typRD.output = True Then
      If typJMD.multiNdRef <> "" Then
        ' The returned for-each is not needed here, because PrependJoinForEach already made it the
        ' priority parent.
        If typJMD.multiNdRef = typRD.segmAbsRef Then
          Call PrependJoinForEach(typRD, typMta, typJMD, blnPreviousPrepend, True)
          SolveJoinPrepending = True
        End If
      Else
        If typJMD.parentNdRef & "/___" = typRD.segmAbsRef Then
          Call PrependJoinForEach(typRD, typMta, typJMD, blnPreviousPrepend, typRD.repeatableSgm)
          SolveJoinPrepending = True
        End If
      End If
    Else
      'Input processing
      'intrapp join: check if redirected purpose in join mapp is what we have in reflect details (at begining this is purpose of our entering mapping):
      If typJMD.joinedMta.rootArea = typRD.segmAbsRef Then
        Call PrependJoinForEach(typRD, typMta, typJMD, blnPreviousPrepend, typRD.repeatableSgm)
        SolveJoinPrepending = True
      End If
    End If

  End Function

  ''' <summary>
  ''' Inserts the join's xsl:for-each under the current parent and makes it the priority parent for
  ''' the nested reflection. The loop selects the joined source relative to the current context,
  ''' filtered by the join condition and narrowed to the first match when the segment does not
  ''' repeat. When a second join applies at the same place, the loops become when branches of one
  ''' xsl:choose whose tests are the loops' selects.
  ''' </summary>
  Private Function PrependJoinForEach(ByRef typRD As reflectDetails, ByRef typMta As rootMapp, ByRef typJMD As joinMappDetails, ByVal blnPreviousPrepend As Boolean, ByVal blnMultiPrepend As Boolean) As MSXML2.IXMLDOMElement

    Dim objParNd As MSXML2.IXMLDOMElement
    Dim objSegNd As MSXML2.IXMLDOMElement
    Dim strHref As String
    Dim strContext As String

    objParNd = typRD.tempParElm
    If Not typRD.tempParElmPriority Is Nothing _
        Then objParNd = typRD.tempParElmPriority


    With typJMD.rootMD
      If typRD.output = True Then
        ' Output joins read the joined mapping's root area in the owner document, and its
        ' repeatability comes from that segment's definition.
        .srcSegmRef = typJMD.joinedMta.rootArea
        objSegNd = typMta.ownerDocDefElm.selectSingleNode( _
          "content" & RpTransfer.rXdU.ConvertSimpRefToXDSPath(.srcSegmRef, False))
        .repeatableSrc = RpTransfer.rXdU.IsSegmentRepeatable(objSegNd)
      Else
        ' Input joins select the joined external root element below multi-node-ref, with a
        ' namespace prefix when the definition has an nsp attribute. The source counts as
        ' repeatable whenever a multi-node-ref is present.
        strHref = GetNspByExtDef(typJMD.joinedMta.extDocDefElm)
        .srcSegmRef = typJMD.multiNdRef & "/" & strHref _
            & IIf(strHref = "", "", ":") & typJMD.joinedMta.document
        .repeatableSrc = typJMD.multiNdRef <> ""
      End If
      .condition = typJMD.joinWhere
      .contextRef = typRD.contextRef
      .mappElem = typJMD.joinedMta.mtaElement
      .relativeTo = ""

      ' GetContextSelect without keeping context sets rootMD.contextRef to the source reference,
      ' which becomes the nested context below.
      strContext = GetContextSelect(typJMD.rootMD, typRD, typMta, False)

      'The segments of joined mapp has values stocked and so might be whole depended segment repeatable (if the segment has also values its own repeatings)
      'However the best way in stocking is stack on the first repetition:
      If typRD.repeatableSgm = False _
          Or typJMD.rootMD.repeatsType = "alternate" Then _
          strContext = strContext & "[1]"

      PrependJoinForEach = RpTransfer.rpU.InsertXSLForEach(objParNd, strContext, False)

      If blnMultiPrepend = False Then
        If blnPreviousPrepend = False Then
          ' The first join's loop is remembered plainly, without a choose.
          typJMD.prependedXsl = PrependJoinForEach
        ElseIf blnPreviousPrepend = True _
            And typJMD.prependedXsl.baseName = "for-each" Then
          ' On the second join, the remembered loop is wrapped in a choose, and prependedXsl moves
          ' up from the loop through its when to the choose.
          typJMD.prependedXsl = CreateJoinAlternation(typJMD.prependedXsl, Nothing)
          typJMD.prependedXsl = CType(typJMD.prependedXsl.parentNode.parentNode, MSXML2.IXMLDOMElement)
        End If
        If blnPreviousPrepend = True Then
          ' Each later join's loop goes into a new when of that same choose.
          PrependJoinForEach = CreateJoinAlternation(PrependJoinForEach, typJMD.prependedXsl)
        End If
      End If
      typRD.tempParElmPriority = PrependJoinForEach
      ' Children of the segment are reflected relative to the joined source.
      typRD.contextRef = typJMD.rootMD.contextRef

    End With
  End Function

  ''' <summary>
  ''' Moves a for-each into an xsl:when whose test is the for-each's select, so the branch runs only
  ''' when the selection is non-empty. Without a choose, a new choose and when are created in the
  ''' for-each's parent; otherwise a when is added to the given choose. appendChild moves the
  ''' for-each out of its old position and returns it.
  ''' </summary>
  Private Function CreateJoinAlternation(ByRef objNewForEachElm As MSXML2.IXMLDOMElement, ByRef objChooseElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement

    CreateJoinAlternation = objNewForEachElm
    If CreateJoinAlternation Is Nothing Then _
      Exit Function

    If objChooseElm Is Nothing Then
      CreateJoinAlternation = RpTransfer.rpU.InsertXSLChooseAndWhen( _
          CType(objNewForEachElm.parentNode, MSXML2.IXMLDOMElement) _
          , RpTransfer.rpU.GetAttribute(objNewForEachElm, "select"), False, False, "", "" _
          ).appendChild(objNewForEachElm)
    Else
      CreateJoinAlternation = RpTransfer.rpU.InsertXSLWhen(objChooseElm _
          , RpTransfer.rpU.GetAttribute(objNewForEachElm, "select"), False).appendChild(objNewForEachElm)
    End If

  End Function

  Private Function GetNspByExtDef(ByRef objExtDocDefElem As MSXML2.IXMLDOMElement) As String

    Dim strJoinedApp As String

    ' Returns the nsp attribute of the external DocumentDef, or "" when there is no definition or
    ' no nsp.
    GetNspByExtDef = ""
    If objExtDocDefElem Is Nothing _
        Then Exit Function

    GetNspByExtDef = RpTransfer.rpU.GetAttribute(objExtDocDefElem, "nsp")
    If GetNspByExtDef = "" Then _
        Exit Function

    strJoinedApp = RpTransfer.rpU.GetChildNdAttr(objExtDocDefElem _
        , "xml-ns[@name='" & GetNspByExtDef & "']", "uri")

  End Function

  ''' <summary>
  ''' Under a join, replaces a segment's content with a call of the joined body template and returns
  ''' True so ReflectNodeInTemp stops there. Output: recursion stops at any segment named "___", and
  ''' the call is inserted only where the join's parent-node-ref followed by "/___" equals the
  ''' segment reference. Input: the call goes where the joined root area equals the segment
  ''' reference.
  ''' </summary>
  Private Function SolveCallingInsert(ByRef objTempParElm As MSXML2.IXMLDOMElement, ByRef typRD As reflectDetails _
      , ByRef typMta As rootMapp, ByRef typJMD As joinMappDetails) As Boolean

    SolveCallingInsert = False

    'they are not root context either of root dist or of join
    If IsDBNull(typJMD) = True Then _
        Exit Function

    ' checkCalling is True only during the nested reflection started by InsertJoins.
    If typJMD.checkCalling = True Then
      If typRD.output = True Then
        If RpTransfer.rpU.GetAttribute(typRD.segmDefElm, "name") = "___" Then
          If typJMD.parentNdRef <> "" Then
            If typJMD.parentNdRef & "/___" = typRD.segmAbsRef Then
              Call RpTransfer.rpU.InsertXSLCallTemplate(objTempParElm, NameForGetTempBody(typJMD.joinedMta), "", "", "", "", False, False, False)
            End If
          End If
          SolveCallingInsert = True
        End If
      Else
        If typJMD.joinedMta.rootArea = typRD.segmAbsRef Then
          Call RpTransfer.rpU.InsertXSLCallTemplate(objTempParElm, NameForSetTempBody(typJMD.joinedMta), "", "", "", "", False, False, False)
          SolveCallingInsert = True
        End If
      End If
    End If
  End Function

  'BASE REFLECTING FUNSIONS:
  Private Function GetMappToNodeList(ByRef objSgmDefElem As MSXML2.IXMLDOMElement, ByRef strAbsSgmRef As String _
      , ByRef typMta As rootMapp, Optional ByRef blnOutput As Boolean = False) As MSXML2.IXMLDOMNodeList

    ' Selects the mapp-to entries that feed a segment, by direction. Output: searches the whole
    ' owner content for mapp-to under elements with the segment's node name whose ref equals
    ' ":purpose:reference" exactly and whose mode allows select; for purpose p and segment "/a/b"
    ' the ref is ":p:/a/b". Input: takes the segment's own mapp-to children whose ref starts with
    ' ":purpose:" and whose mode allows insert or update. Returns Nothing for a missing segment.
    GetMappToNodeList = Nothing

    If objSgmDefElem Is Nothing _
      Then Exit Function

    If blnOutput = True _
        Then GetMappToNodeList = typMta.ownerDocDefElm.selectNodes( _
            "content//" & objSgmDefElem.nodeName & "/mapp-to[@ref = ':" & typMta.purpose _
            & ":" & strAbsSgmRef & "' and contains(@mode,'select:alowed')]") _
        Else GetMappToNodeList = objSgmDefElem.selectNodes( _
            "mapp-to[starts-with(@ref, ':" & typMta.purpose _
            & ":') and (contains(@mode,'insert:alowed') or contains(@mode,'update:alowed'))]")

  End Function

  Private Function GetUnmappedNodeList(ByRef objSgmDefElem As MSXML2.IXMLDOMElement, ByRef strAbsSgmRef As String _
      , ByRef typMta As rootMapp, Optional ByRef blnOutput As Boolean = False) As MSXML2.IXMLDOMNodeList

    ' Selects the mapping's unmapped entries for an element segment; any other node type gets
    ' Nothing. On output, refs carry a "::" prefix before the segment reference and need select
    ' mode. On input, refs are the bare reference and need insert or update mode.
    GetUnmappedNodeList = Nothing

    If objSgmDefElem Is Nothing Then _
        Exit Function

    If objSgmDefElem.nodeName <> "element" Then
      GetUnmappedNodeList = Nothing
      Exit Function
    End If

    If blnOutput = True _
        Then GetUnmappedNodeList = typMta.mtaElement.selectNodes( _
            "unmapped[@ref='::" & strAbsSgmRef & "' and contains(@mode,'select:alowed')]") _
        Else GetUnmappedNodeList = typMta.mtaElement.selectNodes( _
            "unmapped[@ref='" & strAbsSgmRef & "' and (contains(@mode,'insert:alowed') or contains(@mode,'update:alowed'))]")
  End Function

  ''' <summary>
  ''' Tells whether anything can fill a segment, so that optional empty areas are not emitted. It
  ''' checks, in order: mapp-to entries of this purpose at or below the segment (on output a ref
  ''' prefix in the owner content, on input a mapp-to at least two levels below the segment), then
  ''' unmapped entries whose ref starts with the segment reference, then the same for each joined
  ''' mapping.
  ''' </summary>
  Private Function ExistAnyMappInArea(ByRef objSgmDefElem As MSXML2.IXMLDOMElement, ByRef strAbsSgmRef As String _
        , ByRef typMta As rootMapp, Optional ByVal blnOutput As Boolean = False, Optional ByVal blnParsForJoined As Boolean = False) As Boolean

    Dim objTargDefElem As MSXML2.IXMLDOMElement
    Dim typMtaJoined As rootMapp

    'joined mapps thus root mapp thus input mapping

    ExistAnyMappInArea = False
    If objSgmDefElem Is Nothing Then _
        Exit Function


    If blnOutput = True Then
      ' Prefix matching on the ref covers every segment below the area, since their references
      ' start with the area's reference.
      ExistAnyMappInArea = (typMta.ownerDocDefElm.selectSingleNode( _
                "content//*/mapp-to[starts-with(@ref, ':" & typMta.purpose & ":" & strAbsSgmRef & "')]") Is Nothing) = False
    Else
      ExistAnyMappInArea = (objSgmDefElem.selectSingleNode( _
                "*//mapp-to[starts-with(@ref, ':" & typMta.purpose & ":')]") Is Nothing) = False
    End If

    If ExistAnyMappInArea = True Then _
        Exit Function

    ExistAnyMappInArea = Not (typMta.mtaElement.selectSingleNode( _
            "unmapped[starts-with(@ref, '" & IIf(blnOutput = True, "::", "") & strAbsSgmRef & "')]") Is Nothing)

    If ExistAnyMappInArea = True Then _
        Exit Function

    ' Joined mappings are checked one level deep only. The flag passed in the nested call stops
    ' further recursion, which matters because typMtaJoined has no join list of its own.
    If blnParsForJoined = False Then
      If typMta.joinMpNdLst.length > 0 Then
        With typMtaJoined
          For Each objTargDefElem In typMta.joinMpNdLst
            .mtaElement = GetJoinedMtaElem(CStr(objTargDefElem.getAttribute("purpose")), typMta.ownerDocDefElm)
            If Not .mtaElement Is Nothing Then
              .ownerDocDefElm = typMta.ownerDocDefElm
              .purpose = CStr(objTargDefElem.getAttribute("purpose"))
              ExistAnyMappInArea = ExistAnyMappInArea(objSgmDefElem, strAbsSgmRef, typMtaJoined, blnOutput, True)
              If ExistAnyMappInArea = True Then _
                  Exit For
            End If
          Next
        End With
      End If
    End If
  End Function

  ''' <summary>
  ''' Scans the segment's mapp-to entries and sets the flags that choose between variants in
  ''' ReflectNodeInTemp. Repeat flags are set only for repeatable segments, from
  ''' relation-of-repeats, where auto, stock or missing count as stock. Map flags are set only with
  ''' several mappings, from relation-of-maps, where auto, stock or missing mean stock for a
  ''' repeatable segment and alternate otherwise. Flags only ever become True here.
  ''' </summary>
  Private Sub TestAndSetRdAnys(ByRef typRD As reflectDetails)
    Dim intI As Short
    Dim strInOut As String
    Dim objMta As MSXML2.IXMLDOMElement
    Dim objOper As String

    With typRD
      For intI = 0 To .mappNdList.length - 1

        objMta = .mappNdList.item(intI)
        strInOut = GetInOutAttrib(objMta, "method", .output, "")

        If .repeatableSgm = True Then

          objOper = RpTransfer.rpU.GetWordValue(strInOut, "relation-of-repeats", False)
          If (objOper = "auto") Or (objOper = "stock") _
              Or (objOper = "") _
              Then _
              .anyRepeatStock = True

          If objOper = "aggregation" Then _
              .anyRepeatAggrg = True

          If objOper = "alternate" Then _
              .anyRepeatAlter = True
        End If

        If .multiMaps = True Then
          'object mapping specifications analysis
          objOper = RpTransfer.rpU.GetWordValue(strInOut, "relation-of-maps", False)
          If (objOper = "auto") Or (objOper = "stock") _
              Or (objOper = "") Then
            If .repeatableSgm = True Then
              .anyMtMappStock = True
            Else
              .anyMtMappAlter = True
            End If
          ElseIf objOper = "operation" Then
            .anyMtMappOpern = True
          ElseIf objOper = "alternate" Then
            .anyMtMappAlter = True
          End If
        End If
      Next
    End With

  End Sub

  ''' <summary>
  ''' Resolves the source segment of a mapp-to into typMD and decides whether the source repeats.
  ''' Returns False only when the segment definition or mapping element is missing. A source segment
  ''' that cannot be found records an error through MakeError unless skipped, yet the function still
  ''' returns True.
  ''' </summary>
  Private Function SetSourceToMD(ByRef typMD As mappDetails, ByRef typRD As reflectDetails, ByRef typMta As rootMapp _
          , Optional ByRef blnSkipMakeError As Boolean = False) As Boolean

    Dim blnMissDefinit As Boolean

    blnMissDefinit = typRD.segmDefElm Is Nothing Or typMD.mappElem Is Nothing
    If blnMissDefinit = True Then _
        Exit Function


    If typRD.output = True Then
      ' On output the mapp-to sits inside the source segment of the owner document, so its parent
      ' is the source.
      typMD.srcSegmElm = CType(typMD.mappElem.parentNode, MSXML2.IXMLDOMElement)
      typMD.srcSegmRef = RpTransfer.rXdU.GetSegmentReferenceInDocument(typMD.srcSegmElm)
    Else
      ' On input the reference is taken from the ref without its first character, after the next
      ' ":". ":p:/a/b" gives "/a/b", which is then looked up in the external definition.
      typMD.srcSegmRef = RpTransfer.rpU.SubstrAfter(Mid(CStr(typMD.mappElem.getAttribute("ref")), 2), ":")
      typMD.srcSegmElm = RpTransfer.rXdU.SelectExternalSegment(typMD.srcSegmRef, typMta.extDocDefElm, typMta.mtaElement, Nothing)
    End If
    If blnSkipMakeError = False Then
      If typMD.srcSegmElm Is Nothing Then
        'Mapped segment doesn't exist
        Call MakeError(RpTransfer.rpLang("CblvCrpApplicMapps", 1, 4, 1, False, "", False) + typMD.mappElem.getAttribute("ref") _
        + RpTransfer.rpLang("CblvCrpApplicMapps", 1, 4, 2, False, "", False) + RpTransfer.rXdU.GetSegmentWayInXDS(typRD.segmDefElm), "SetSourceToMD")
      End If
    End If

    ' Computed even when the source segment was not found.
    typMD.repeatableSrc = IsThereRepeatOnTheRef(typMD, typRD, typMta)
    SetSourceToMD = True
  End Function

  ''' <summary>
  ''' Reports whether reading the source from the current context can meet more than one node.
  ''' Returns True when the source segment itself repeats, or when any segment on the relative path
  ''' from the context (or from relative-to when set) down to the source is repeatable. The path is
  ''' walked step by step from the context's definition node; "." and ".." steps are skipped, and
  ''' the walk stops with False when a step has no definition.
  ''' </summary>
  Private Function IsThereRepeatOnTheRef(ByRef typMD As mappDetails, ByRef typRD As reflectDetails, ByRef typMta As rootMapp) As Boolean

    Dim objTestSegNd As MSXML2.IXMLDOMElement
    Dim strContext As String
    Dim strNames() As String
    Dim intI As Short

    If RpTransfer.rXdU.IsSegmentRepeatable(typMD.srcSegmElm) = True Then
      IsThereRepeatOnTheRef = True
      Exit Function
    End If

    If typMD.relativeTo <> "" _
        Then strContext = typMD.relativeTo _
        Else strContext = typMD.contextRef
    If typRD.output = True Then
      objTestSegNd = typMta.ownerDocDefElm.selectSingleNode( _
          "content" & RpTransfer.rXdU.ConvertReferenceToXDSPath(strContext, False, False))
    Else
      objTestSegNd = RpTransfer.rXdU.SelectExternalSegment(strContext, typMta.extDocDefElm, typMta.mtaElement, Nothing)
    End If

    If objTestSegNd Is Nothing Then _
        Exit Function

    ' For context "/a" and source "/a/b/c", a relative reference "b/c" makes the walk test b, then
    ' c below it.
    strContext = RpTransfer.rpU.GetRelRefBetweenGnrl(strContext, typMD.srcSegmRef)
    strNames = Split(strContext, "/")
    For intI = 0 To UBound(strNames)
      Select Case strNames(intI)
        Case ".", ".."
          'do nothing, if context relative ref containes parent levels, then repetitions (while GenRelSqm doesn't)
        Case Else
          If typRD.output = True Then
            objTestSegNd = objTestSegNd.selectSingleNode("*[@name='" & strNames(intI) & "']")
          Else
            objTestSegNd = RpTransfer.rXdU.SelectExternalSegment(strNames(intI), typMta.extDocDefElm, typMta.mtaElement, objTestSegNd)
          End If
          If objTestSegNd Is Nothing Then _
            Exit For
          If RpTransfer.rXdU.IsSegmentRepeatable(objTestSegNd) = True Then
            IsThereRepeatOnTheRef = True
            Exit For
          End If
      End Select
    Next
  End Function

  'When instructions are prepare above this function - that's mean that all Parameters for replacing has to be ready
  Private Function PrepareExpression(ByRef strExpress As String, ByRef typMta As rootMapp _
      , ByRef typMD As mappDetails, Optional ByRef blnOutput As Boolean = False, Optional ByRef blnUnmappedContext As Boolean = False) As String

    ' Turns a stored condition or value expression into XSLT; only expressions starting with "~"
    ' are handled, and any other returns "". The text is split on "~". Terms starting with "a" are
    ' references, made relative to the mapping context and rewritten with an "r" marker; on input
    ' they are first re-resolved into external document references. Terms starting with "$" are
    ' parameter names resolved to their numbered variables. The pieces are rejoined and passed to
    ' TranslateExpressForXSLT.
    Dim strPms() As String
    Dim strHlpr As String
    Dim blnNoMatch As Boolean
    Dim strParam As String
    Dim strCntxtRef As String
    Dim intI As Short
    Dim intJ As Short

    strCntxtRef = ""
    strHlpr = ""
    PrepareExpression = ""

    If Left(strExpress, 1) <> "~" Then _
        Exit Function

    ' On input, the context reference is converted into the external document's reference form so
    ' that it can be compared with the converted "a" terms.
    If typMD.contextRef <> "" And blnOutput = False Then
      strCntxtRef = RpTransfer.rXdU.GetSegmentReferenceInExtDoc( _
          RpTransfer.rXdU.SelectExternalSegment(typMD.contextRef, typMta.extDocDefElm, typMta.mtaElement, Nothing), Nothing)

    End If

    strPms = Split(strExpress, "~")

    ' Index 0 is the text before the first "~", which is empty for the expressions accepted above.
    For intJ = 1 To UBound(strPms)

      Select Case Left(strPms(intJ), 1)
        ' The second character of an "a" term is kept as a marker, and the reference starts at the
        ' third character.
        Case "a"
          'one repeatedly
          If blnOutput = False Then _
              strPms(intJ) = Left(strPms(intJ), 2) _
              & RpTransfer.rXdU.GetSegmentReferenceInExtDoc(RpTransfer.rXdU.SelectExternalSegment(Mid(strPms(intJ), 3), typMta.extDocDefElm, typMta.mtaElement, Nothing), Nothing)

          If blnUnmappedContext = False Then
            strPms(intJ) = "r" & Mid(strPms(intJ), 2, 1) _
                & RpTransfer.rpU.GetRelRefBetweenGnrl( _
                CStr(IIf(blnOutput = True, typMD.contextRef, strCntxtRef)), Mid(strPms(intJ), 3))
          Else
            ' In unmapped context the reference is prefixed with "." instead of being made
            ' relative.
            strPms(intJ) = "r" & Mid(strPms(intJ), 2, 1) & "." & Mid(strPms(intJ), 3)
          End If
        Case "$"
          strParam = Mid(strPms(intJ), 2)
          blnNoMatch = False
          If UBound(typMD.Parameters) > 0 Then
            ' The search runs from the last parameter back to index 1, so the most recently
            ' registered variable of a name wins. blnNoMatch becomes True when a match is found.
            ' With Parameters ("", "sep|4"), the term "$sep" becomes "$sep-4".
            For intI = UBound(typMD.Parameters) To 1 Step -1
              If strParam = RpTransfer.rpU.SubstrBefore(typMD.Parameters(intI), "|") Then
                strHlpr = RpTransfer.rpU.SubstrAfter(typMD.Parameters(intI), "|")
                blnNoMatch = True
                Exit For
              End If
            Next
          End If
          'for getting methods return of non-initial empty string, but zero result of notrsn(), which is then converted to bool as true (instead of false!)
          If blnNoMatch = False Then
            'it can be also used as initial value:
            strPms(intJ) = "rsnull[name()!='null']"
          Else
            strPms(intJ) = "$" & strParam & "-" & strHlpr
          End If
      End Select
    Next

    PrepareExpression = RpTransfer.rpU.TranslateExpressForXSLT(Join(strPms, "~"), "", "", "", "", "")

  End Function

  Private Function GetNewVarIndex(ByRef typMta As rootMapp) As String
    GetNewVarIndex = ""
  End Function

  ''' <summary>
  ''' Gives the path step that ReflectSelectedChildren appends to the parent's absolute reference.
  ''' On output it is the name in mapping syntax derived from the external definitions; on input it
  ''' is the DocumentDef's name child or the segment's name attribute.
  ''' </summary>
  Private Function GetSegmentPathName(ByRef typRD As reflectDetails, ByRef typMta As rootMapp) As String

    If typRD.output = True Then
      'at first get segment name in xds syntax and then convert it to mta syntax
      GetSegmentPathName = RpTransfer.rXdU.GetMtaNameOfExtSegm(typRD.segmDefElm, typMta.mtaElement, typMta.extDocDefElm)

    Else
      If typRD.segmDefElm.nodeName = "DocumentDef" Then
        GetSegmentPathName = RpTransfer.rpU.GetChildNdText(typRD.segmDefElm, "name")
      Else
        GetSegmentPathName = RpTransfer.rpU.GetAttribute(typRD.segmDefElm, "name")
      End If
    End If
  End Function

  ''' <summary>
  ''' Reflects a segment's definition children into the element just generated for it; DocumentDef
  ''' children lie under content. On output, attribute definitions are reflected first and other
  ''' elements and areas afterwards, because XSLT must add attributes to a result element before any
  ''' child nodes. On input, all areas and elements are reflected in document order.
  ''' </summary>
  Private Function ReflectAreaChildren(ByRef objSgmTmpElm As MSXML2.IXMLDOMElement _
      , ByRef typRD As reflectDetails, ByRef typMta As rootMapp, ByRef strContextRef As String, ByRef typMD As mappDetails _
      , ByRef typJMD As joinMappDetails) As Boolean

    Dim strContent As String
    Dim objNdLst As MSXML2.IXMLDOMNodeList

    strContent = ""
    If typRD.segmDefElm.nodeName = "DocumentDef" _
        Then strContent = "content/"

    'REFLECTING CHILDREN FROM XDS->MAPP:
    'at first attributes:
    If typRD.output = True Then

      objNdLst = typRD.segmDefElm.selectNodes(strContent & "element[@node='attribute']")

      If objNdLst.length > 0 Then
        ReflectAreaChildren = ReflectSelectedChildren(objSgmTmpElm, typRD, typMta, strContextRef, typMD, objNdLst, typJMD)
        If ReflectAreaChildren = False Then _
          Exit Function
      End If

      'then elements and sub areas: if have segment sub elements or mapp ref to, then reflect it to fnl template
      objNdLst = typRD.segmDefElm.selectNodes( _
          strContent & "*[name()='area' or (name()='element' and not(@node[.='attribute']))]")

      ReflectAreaChildren = ReflectSelectedChildren(objSgmTmpElm, typRD, typMta, strContextRef, typMD, objNdLst, typJMD)

    Else
      'input direction processing:
      objNdLst = typRD.segmDefElm.selectNodes(strContent & "*[name()='area' or name()='element']")
      ReflectAreaChildren = ReflectSelectedChildren(objSgmTmpElm, typRD, typMta, strContextRef, typMD, objNdLst, typJMD)
    End If

  End Function

  ''' <summary>
  ''' Recurses into each child definition with a copy of the parent's reflect details. For each
  ''' child it clears the variant flags and computes the absolute reference, repeatability, minimum
  ''' occurrence and mapping lists. It also inherits the parameters from typMD, so variables
  ''' declared for the parent are visible below it. Stops with False at the first child that fails.
  ''' </summary>
  Private Function ReflectSelectedChildren(ByRef objSgmTmpElm As MSXML2.IXMLDOMElement _
      , ByRef typRD As reflectDetails, ByRef typMta As rootMapp, ByRef strContextRef As String, ByRef typMD As mappDetails _
      , ByRef objChdNdLst As MSXML2.IXMLDOMNodeList, ByRef typJMD As joinMappDetails) As Boolean

    Dim typRD_h As reflectDetails
    Dim strMinOcc As String
    Dim objNode As MSXML2.IXMLDOMElement

    typRD_h = Nothing
    For Each objNode In objChdNdLst

      ' The copy keeps the parent's tempParElmPriority and callTempElm, while chooseElm and
      ' theLast are reset below.
      typRD_h = typRD
      typRD_h.anyMtMappStock = False
      typRD_h.anyRepeatStock = False
      typRD_h.anyMtMappAlter = False
      typRD_h.anyRepeatAlter = False
      typRD_h.anyMtMappOpern = False
      typRD_h.anyRepeatAggrg = False
      typRD_h.anyNonCondMapp = False

      typRD_h.prepending = False

      typRD_h.segmDefElm = objNode
      typRD_h.segmAbsRef = typRD.segmAbsRef & "/" & GetSegmentPathName(typRD_h, typMta)
      typRD_h.contextRef = strContextRef
      typRD_h.repeatableSgm = RpTransfer.rXdU.IsSegmentRepeatable(objNode)

      'min and max occurence
      If typRD_h.output = True Then
        ' Attributes never repeat. A required use gives minimum 1, optional, prohibited or missing
        ' give 0, and any other value keeps the parent's minimum.
        If RpTransfer.rpU.GetAttribute(objNode, "node") = "attribute" Then
          typRD_h.repeatableSgm = False
          strMinOcc = Trim(RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(objNode, "schema-info"), "use", False))
          If strMinOcc = "" Or strMinOcc = "optional" _
              Or strMinOcc = "prohibited" Then
            typRD_h.minSgmOccurs = 0
          ElseIf strMinOcc = "required" Then
            typRD_h.minSgmOccurs = 1
          End If
        Else
          ' A missing minOccurs counts as 1, like the XML Schema default.
          strMinOcc = Trim(RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(objNode, "schema-info"), "minOccurs", False))
          If strMinOcc = "" Then _
              typRD_h.minSgmOccurs = 1 _
          Else _
              typRD_h.minSgmOccurs = CShort(RpTransfer.rpU.ConvertToLng(strMinOcc))
        End If
      Else
        ' On input nothing is required, so the optional handling applies everywhere.
        typRD_h.minSgmOccurs = 0
      End If

      typRD_h.tempParElm = objSgmTmpElm
      typRD_h.mappNdList = GetMappToNodeList(typRD_h.segmDefElm, typRD_h.segmAbsRef, typMta, typRD_h.output)
      typRD_h.unmpdNdLst = GetUnmappedNodeList(typRD_h.segmDefElm, typRD_h.segmAbsRef, typMta, typRD_h.output)

      ' More than one mapp-to marks the child as multi-mapped, which ReflectNodeInTemp uses to
      ' choose between choose, stock and operation handling.
      typRD_h.multiMaps = typRD_h.mappNdList.length > 1
      typRD_h.chooseElm = Nothing
      typRD_h.theLast = False

      typRD_h.Parameters = typMD.Parameters.Clone

      'Recursion: area children can be area or element children again
      If ReflectNodeInTemp(typRD_h, typMta, typJMD) = False Then _
          Exit Function
    Next

    ReflectSelectedChildren = True
  End Function

  'at idx array values there are "+" placed insted of values - "+" are replaced (for iteration of run time changed code) by position()s
  Private Function SetMappDetails(ByRef typMD As mappDetails, ByRef intMtIndex As Short, ByRef typRD As reflectDetails _
      , ByRef typMta As rootMapp) As Boolean

    ' Loads into typMD the details of the mapping at intMtIndex, or of the mapp-to-app element
    ' itself for a negative index. These are the condition, parameters, context, source segment,
    ' and the resolved inter-mapping and repeat relations. Fails only when SetSourceToMD fails.
    If intMtIndex < 0 Then
      typMD.mappElem = typMta.mtaElement
    Else
      typMD.mappElem = typRD.mappNdList(intMtIndex)
      ' prevOperVar carries the previous mapping's operation variable into AddValueByOperation;
      ' the first mapping has none.
      If intMtIndex = 0 _
        Then typMD.prevOperVar = "" _
        Else typMD.prevOperVar = typMD.operVarName
      typMD.operVarName = ""
    End If

    typMD.condition = GetInOutAttrib(typMD.mappElem, "on", typRD.output, "")

    typMD.Parameters = typRD.Parameters.Clone

    ' The mapp-to-app element stands for the whole document. Its source is the external
    ' DocumentDef, or on output the root area node with the root area as context. It is always
    ' treated as repeatable, with stock relations.
    If typMD.mappElem.nodeName = "mapp-to-app" Then
      typMD.relativeTo = ""
      typMD.contextRef = ""
      typMD.srcSegmElm = typMta.extDocDefElm
      typMD.repeatableSrc = True
      If typMta.rootArea <> "" And typRD.output = True Then
        typMD.contextRef = typMta.rootArea
        typMD.srcSegmElm = typMta.ownerDocDefElm.selectSingleNode("content" _
            & RpTransfer.rXdU.ConvertSimpRefToXDSPath(typMta.rootArea, False))
      End If
      typMD.interMappType = "stock"
      typMD.repeatsType = "stock"
    Else
      typMD.relativeTo = GetInOutAttrib(typMD.mappElem, "relative-to", typRD.output, "")
      typMD.contextRef = typRD.contextRef


      If SetSourceToMD(typMD, typRD, typMta, False) = False _
          Then Exit Function

      typMD.interMappType = RpTransfer.rpU.GetWordValue(GetInOutAttrib(typMD.mappElem, "method", typRD.output, "") _
         , "relation-of-maps", False)
      If typMD.interMappType = "" _
          Then typMD.interMappType = "auto"
      ' auto resolves to stock for a repeatable segment and to alternate otherwise; repeatsType
      ' below follows the same rule.
      If typMD.interMappType = "auto" _
          Then typMD.interMappType = IIf(typRD.repeatableSgm = True, "stock", "alternate")

      typMD.repeatsType = RpTransfer.rpU.GetWordValue(GetInOutAttrib(typMD.mappElem, "method", typRD.output, "") _
          , "relation-of-repeats", False)

      If typMD.repeatsType = "" _
          Then typMD.repeatsType = "auto"
      If typMD.repeatsType = "auto" _
          Then typMD.repeatsType = IIf(typRD.repeatableSgm = True, "stock", "alternate")
    End If

    typMD.nodeTemplate = False

    typMD.idx = intMtIndex
    SetMappDetails = True

  End Function

  ''' <summary>
  ''' Declares the mapping's params as XSLT variables in the segment's parent and records them in
  ''' typMD.Parameters. The attribute is split on "~~" and entry 0 is skipped. For "~~lim=~$max",
  ''' the entry "lim=~$max" yields a variable lim-&lt;n&gt; whose value is the prepared expression,
  ''' and "lim|&lt;n&gt;" is recorded. A name already present in Parameters is not declared again.
  ''' </summary>
  Private Sub MakeParametersNodes(ByRef objTmpSgmElm As MSXML2.IXMLDOMElement, ByRef typMD As mappDetails, ByRef typRD As reflectDetails, ByRef typMta As rootMapp)

    Dim strInOut As String
    Dim strPrms() As String
    Dim intI As Short
    Dim intJ As Short
    Dim strVarName As String
    Dim strVal As String
    Dim blnFound As Boolean

    strInOut = GetInOutAttrib(typMD.mappElem, "params", typRD.output, "")
    If strInOut = "" Then Exit Sub
    strPrms = Split(strInOut, "~~")
    For intI = 1 To UBound(strPrms)
      strVarName = RpTransfer.rpU.SubstrBefore(strPrms(intI), "=")
      strVal = RpTransfer.rpU.SubstrAfter(strPrms(intI), "=")

      blnFound = False
      ' The lookup starts at index 1, skipping the placeholder.
      For intJ = 1 To UBound(typMD.Parameters)
        If RpTransfer.rpU.SubstrBefore(typMD.Parameters(intJ), "|") = strVarName Then
          blnFound = True
          Exit For
        End If
      Next
      If blnFound = False Then
        typMta.varsIndex = typMta.varsIndex + 1
        Call RpTransfer.rpU.InsertXSLVariable(objTmpSgmElm, strVarName & "-" & CStr(typMta.varsIndex), _
            PrepareExpression(strVal, typMta, typMD, typRD.output, False), False, False)
        Call RpTransfer.rpU.AddStringToArray(typMD.Parameters, strVarName & "|" & CStr(typMta.varsIndex), False, False, False)
        blnFound = True
      End If
    Next

  End Sub

  ''' <summary>
  ''' Reads a character argument of a method word and decodes keywords: space, tab, line-end (CR
  ''' LF), and apostrophe, which becomes a reference to $apos. Apostrophes are removed from all
  ''' other values. With intPart, the value is split on commas and the part at that 1-based position
  ''' is used, or "" when there are fewer parts. With blnInitSpace, an empty result becomes a single
  ''' space.
  ''' </summary>
  Private Function GetCharsFromMethodParametr(ByRef strMethod As String, ByRef strParametr As String, Optional ByRef blnInitSpace As Boolean = False, Optional ByRef intPart As Short = 0) As String

    Dim strParts() As String

    GetCharsFromMethodParametr = Trim(RpTransfer.rpU.GetWordValue(strMethod, strParametr, False))
    ' For a second or later part of an absent word, the space default is returned at once when
    ' blnInitSpace is set.
    If intPart > 1 And GetCharsFromMethodParametr = "" Then
      If blnInitSpace = True Then
        GetCharsFromMethodParametr = " "
        Exit Function
      End If
    End If

    If intPart > 0 And GetCharsFromMethodParametr <> "" Then
      strParts = RpTransfer.rXdU.ApposSenseSplitingParts(GetCharsFromMethodParametr, ",", "")
      If UBound(strParts) + 1 < intPart _
          Then GetCharsFromMethodParametr = "" _
          Else GetCharsFromMethodParametr = strParts(intPart - 1)
    End If

    Select Case GetCharsFromMethodParametr
      Case ""
        If blnInitSpace = True _
            Then GetCharsFromMethodParametr = " "
      Case "space"
        GetCharsFromMethodParametr = " "
      Case "tab"
        GetCharsFromMethodParametr = vbTab
      Case "line-end"
        GetCharsFromMethodParametr = vbCrLf
      Case "apostrophe"
        GetCharsFromMethodParametr = "$apos"
      Case Else
        If InStr(1, GetCharsFromMethodParametr, "'", vbTextCompare) > 0 Then
          GetCharsFromMethodParametr = Replace(GetCharsFromMethodParametr, "'", "", 1, -1, vbTextCompare)
        ElseIf GetCharsFromMethodParametr = "" And blnInitSpace = True Then
          GetCharsFromMethodParametr = " "
        End If
    End Select
  End Function

  ''' <summary>
  ''' Returns the reference to the current value: the plain select while no variable exists, or
  ''' "$name-index" afterwards. When a new name is given, it switches to a fresh variable: the
  ''' shared counter is incremented, the caller's name and index are updated through ByRef, and
  ''' "name|index" is recorded so PrepareExpression can resolve it. The caller must then declare
  ''' that variable with the returned reference as its value.
  ''' </summary>
  Private Function SolveMethodValRef(ByRef strVarName As String, ByRef strVarIdx As String, ByRef strSelect As String, ByRef typMD As mappDetails, ByRef typMta As rootMapp, Optional ByRef strVarNameChange As String = "") As String

    If strVarName = "" Then
      SolveMethodValRef = strSelect
    Else
      SolveMethodValRef = "$" & strVarName & "-" & strVarIdx
    End If

    If strVarNameChange <> "" Then
      typMta.varsIndex = typMta.varsIndex + 1
      strVarName = strVarNameChange
      strVarIdx = CStr(typMta.varsIndex)
      Call RpTransfer.rpU.AddStringToArray(typMD.Parameters _
          , strVarNameChange & "|" & strVarIdx, False, False, False)
    End If

  End Function

  ''' <summary>
  ''' Keeps typRD.allMappNotCond as the conjunction of negated mapping conditions, so the unmapped
  ''' variant appears only when no mapping applies; after conditions c1 and c2 it reads "not(c1) and
  ''' not(c2)", each prepared. A mapping without a condition makes the unmapped case unreachable:
  ''' the text is cleared and anyNonCondMapp blocks further additions.
  ''' </summary>
  Private Sub CheckUnimappAppearc(ByRef typMD As mappDetails, ByRef typRD As reflectDetails, ByRef typMta As rootMapp)

    If typRD.anyNonCondMapp = True _
        Then Exit Sub
    If typMD.condition = "" Then
      typRD.anyNonCondMapp = True
      typRD.allMappNotCond = ""
    Else
      typRD.allMappNotCond = typRD.allMappNotCond _
          & IIf(typRD.allMappNotCond = "", "", " and ") & "not(" _
          & PrepareExpression(typMD.condition, typMta, typMD, typRD.output, False) & ")"
    End If
  End Sub


  ''' <summary>
  ''' Creates the result element for the current segment under objParElm and returns it. Returns
  ''' Nothing when a custom node template was called instead, or when the definition is not a
  ''' DocumentDef, area or element. When asked, and when the source repeats, the element is placed
  ''' inside an xsl:for-each over the source. Output elements take the namespace from the external
  ''' definition; input elements get marker attributes.
  ''' </summary>
  Private Function InsertSgmElm(ByRef objParElm As MSXML2.IXMLDOMElement, ByRef typRD As reflectDetails, ByRef typMta As rootMapp _
      , ByRef typMD As mappDetails, Optional ByRef blnPrependProposForE As Boolean = False, Optional ByRef blnSkipCustomUsing As Boolean = False) As MSXML2.IXMLDOMElement

    Dim intPref As Short
    Dim objT As MSXML2.IXMLDOMElement
    Dim strName As String
    Dim strNsp As String
    Dim strUri As String
    Dim strContext As String
    Dim strXNM As String

    InsertSgmElm = Nothing
    If typMD.repeatsType = "" Or typMD.repeatsType = "auto" Then _
        typMD.repeatsType = "alternate"

    strXNM = typRD.segmDefElm.nodeName
    If strXNM = "DocumentDef" Then
      strName = RpTransfer.rpU.GetChildNdText(typRD.segmDefElm, "name")
    ElseIf strXNM = "area" Or strXNM = "element" Then
      strName = CStr(typRD.segmDefElm.getAttribute("name"))
    Else
      Exit Function
    End If

    ' The loop takes only the first source node when the segment does not repeat or when repeats
    ' are alternate.
    If blnPrependProposForE = True _
        And typMD.repeatableSrc = True Then
      strContext = GetContextSelect(typMD, typRD, typMta, False)
      If typRD.repeatableSgm = False _
          Or typMD.repeatsType = "alternate" Then _
          strContext = strContext & "[1]"
      objT = RpTransfer.rpU.InsertXSLForEach(objParElm, strContext, False)
    Else
      objT = objParElm
    End If

    ' A node-template from the mapping's method replaces the whole element. ReflectNodeInTemp then
    ' treats the Nothing result as success through typMD.nodeTemplate.
    If blnSkipCustomUsing = False Then
      If InsertOwnTemp(objT, typRD, typMD) = True Then _
          Exit Function
    End If

    If typRD.output = True Then

      ' A definition of node type parent produces no element, so its children go directly into the
      ' current parent.
      If RpTransfer.rpU.GetAttribute(typRD.segmDefElm, "node") = "parent" Then
        InsertSgmElm = objT
        Exit Function
      ElseIf RpTransfer.rpU.GetAttribute(typRD.segmDefElm, "node") = "attribute" Then
        intPref = 3
      End If
      strNsp = RpTransfer.rpU.GetAttribute(typRD.segmDefElm, "nsp")
      ' The namespace URI is looked up among the external DocumentDef's xml-ns entries by the
      ' segment's nsp.
      strUri = RpTransfer.rpU.GetAttribute(CType(typMta.extDocDefElm.selectSingleNode("xml-ns[@name='" & strNsp & "']"), MSXML2.IXMLDOMElement), "uri")
      InsertSgmElm = RpTransfer.rpU.InsertPrefixedNode(objT, strName, strUri, strNsp, True, intPref)

    Else
      'add out the user repeated element, by now as general element:
      InsertSgmElm = RpTransfer.rpU.InsertElm(objT, strName, False, Nothing, "", False)

      ' The input markers are: changed="true" on elements, skey "#0" on user repetitions, and
      ' empty fdk and/or fsk attributes depending on the select-node value.
      If typRD.segmDefElm.nodeName = "element" Then _
          InsertSgmElm.setAttribute("changed", "true")

      'If first sub level repetition nodes: new (first!!!) sub puppetrepeated element with convert mapping setting to own values setting
      If RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetAttribute(typRD.segmDefElm, "repetition"), "type", False) = "user" Then _
          InsertSgmElm.setAttribute("skey", "#0")

      'distance root consequence: target focal-context refs
      Select Case RpTransfer.rpU.GetAttribute(typRD.segmDefElm, "select-node")
        Case "both"
          InsertSgmElm.setAttribute("fdk", "")
          InsertSgmElm.setAttribute("fsk", "")
        Case "select"
          InsertSgmElm.setAttribute("fdk", "")
        Case "specify"
          InsertSgmElm.setAttribute("fsk", "")
      End Select
    End If

    ' The priority parent applies to one insertion only, so siblings created later go to the
    ' normal parent.
    If typRD.tempParElmPriority Is Nothing = False Then _
        typRD.tempParElmPriority = Nothing

  End Function

  ''' <summary>
  ''' Builds the select that reaches the mapping's source from its context. It is a relative
  ''' reference from context to source, or from context to relative-to and on to the source,
  ''' followed by the condition as a predicate. On input, all references are first converted to
  ''' external document references. As a side effect, typMD.contextRef becomes the source reference
  ''' unless blnKeepOrigMappContext restores it.
  ''' </summary>
  Private Function GetContextSelect(ByRef typMD As mappDetails, ByRef typRD As reflectDetails, ByRef typMta As rootMapp, Optional ByRef blnKeepOrigMappContext As Boolean = False) As String
    Dim strStoredContext As String
    Dim strCntxtTemp As String
    Dim strMappCntxtXDS As String
    Dim strRelContextDistor As String

    strStoredContext = ""
    strCntxtTemp = ""
    strRelContextDistor = ""

    If blnKeepOrigMappContext = True _
        Then strStoredContext = typMD.contextRef

    If typRD.output = True Then
      If typMD.relativeTo <> "" Then
        GetContextSelect = RpTransfer.rpU.GetRelRefBetweenGnrl(typMD.contextRef, typMD.relativeTo)
        GetContextSelect = GetContextSelect & "/" & RpTransfer.rpU.GetRelRefBetweenGnrl(typMD.relativeTo, typMD.srcSegmRef)
      Else
        GetContextSelect = RpTransfer.rpU.GetRelRefBetweenGnrl(typMD.contextRef, typMD.srcSegmRef)
      End If
    Else
      If typMD.contextRef <> "" Then
        strCntxtTemp = RpTransfer.rXdU.GetSegmentReferenceInExtDoc( _
            RpTransfer.rXdU.SelectExternalSegment(typMD.contextRef, typMta.extDocDefElm, typMta.mtaElement, Nothing), Nothing)
      End If

      If typMD.relativeTo <> "" Then _
          strRelContextDistor = RpTransfer.rXdU.GetSegmentReferenceInExtDoc( _
          RpTransfer.rXdU.SelectExternalSegment(typMD.relativeTo, typMta.extDocDefElm, typMta.mtaElement, Nothing), Nothing)

      ' Without a resolved source element, the stored source reference is used as it stands.
      If typMD.srcSegmElm Is Nothing _
          Then strMappCntxtXDS = typMD.srcSegmRef _
          Else strMappCntxtXDS = RpTransfer.rXdU.GetSegmentReferenceInExtDoc(typMD.srcSegmElm, Nothing)

      If strRelContextDistor <> "" Then
        GetContextSelect = RpTransfer.rpU.GetRelRefBetweenGnrl(strCntxtTemp, strRelContextDistor)
        GetContextSelect = GetContextSelect & "/" & RpTransfer.rpU.GetRelRefBetweenGnrl(strRelContextDistor, strMappCntxtXDS)
      Else
        GetContextSelect = RpTransfer.rpU.GetRelRefBetweenGnrl(strCntxtTemp, strMappCntxtXDS)
      End If
    End If

    ' The context moves to the source before the condition is prepared, so references in the
    ' condition become relative to the source node that the predicate applies to.
    typMD.contextRef = typMD.srcSegmRef

    If typMD.condition <> "" Then _
        GetContextSelect = GetContextSelect _
        & "[" & PrepareExpression(typMD.condition, typMta, typMD, typRD.output, False) & "]"

    If blnKeepOrigMappContext = True Then _
        typMD.contextRef = strStoredContext

  End Function

  ''' <summary>
  ''' Returns the name under which an external definition node appears in XML, prefixed with "@" for
  ''' attribute nodes; a content node is named after its parent DocumentDef. The prefix and URI come
  ''' from the definition's nsp and the matching xml-ns entry.
  ''' </summary>
  Private Function GetExtElmWholeName(ByRef objContextElm As MSXML2.IXMLDOMElement, ByRef objDefNdElm As MSXML2.IXMLDOMElement _
      , ByRef typMta As rootMapp) As String

    Dim strNsp As String
    Dim strName As String
    Dim strUri As String

    GetExtElmWholeName = ""
    If RpTransfer.rpU.GetAttribute(objDefNdElm, "node") = "attribute" Then _
        GetExtElmWholeName = "@"

    strNsp = RpTransfer.rpU.GetAttribute(objDefNdElm, "nsp")
    strUri = RpTransfer.rpU.GetAttribute(CType(typMta.extDocDefElm.selectSingleNode("xml-ns[@name='" & strNsp & "']"), MSXML2.IXMLDOMElement), "uri")
    If objDefNdElm.nodeName = "DocumentDef" Then
      strName = RpTransfer.rpU.GetChildNdText(objDefNdElm, "name")
    ElseIf objDefNdElm.nodeName = "content" Then
      strName = RpTransfer.rpU.GetChildNdText(CType(objDefNdElm.parentNode, MSXML2.IXMLDOMElement), "name")
    Else
      strName = RpTransfer.rpU.GetAttribute(objDefNdElm, "name")
    End If
    GetExtElmWholeName = GetExtElmWholeName & RpTransfer.rpU.GetExtNodeName(objContextElm, strName, strUri, strNsp)

  End Function


  ''' <summary>
  ''' Looks up the External_Application by name and, inside it, the DocumentDef whose name child
  ''' equals the document name. Returns Nothing when either is missing.
  ''' </summary>
  Private Function GetExtDefElm(ByRef strExtDocName As String, ByRef strAppName As String) As MSXML2.IXMLDOMElement
    GetExtDefElm = mobjXds.selectSingleNode("/XDS/External_Definitions/External_Application[@name='" & strAppName & "']/DocumentDef[name='" & strExtDocName & "']")
  End Function

  Private Function GetJoinedMtaElem(ByRef strByPurpose As String, ByRef objDocDefElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
    GetJoinedMtaElem = objDocDefElem.selectSingleNode("mapp-to-app[@purpose='" & strByPurpose & "']")
  End Function

  ''' <summary>
  ''' Collects everything about one mapp-to-app element into a rootMapp. readyStatus becomes True
  ''' only when the element exists, is a mapp-to-app, and its external DocumentDef is found. A
  ''' rootMapp with readyStatus False makes MakeTempsForMapp fail.
  ''' </summary>
  Private Function GetRootMappBy(ByRef objMtaElm As MSXML2.IXMLDOMElement) As rootMapp

    GetRootMappBy = Nothing
    If objMtaElm Is Nothing _
      Then Exit Function

    If objMtaElm.nodeName <> "mapp-to-app" _
        Then Exit Function

    With GetRootMappBy
      .mtaElement = objMtaElm
      ' The owner DocumentDef is the element's parent, and its name child gives ownerDefName,
      ' which is used in template names and selects.
      .ownerDefName = RpTransfer.rpU.GetChildNdText(CType(objMtaElm.parentNode, MSXML2.IXMLDOMElement), "name")
      .application = CStr(objMtaElm.getAttribute("application"))
      .document = CStr(objMtaElm.getAttribute("document"))
      .purpose = CStr(objMtaElm.getAttribute("purpose"))
      .ownerDocDefElm = CType(objMtaElm.parentNode, MSXML2.IXMLDOMElement)
      .extDocDefElm = GetExtDefElm(.document, .application)
      If .extDocDefElm Is Nothing Then _
          Exit Function

      Dim strMode As String
      strMode = RpTransfer.rpU.GetAttribute(objMtaElm, "mode")
      ' Each mode word counts only with the value "alowed", the same word the join-mapp and
      ' mapp-to filters elsewhere test for.
      .selectMode = (RpTransfer.rpU.GetWordValue(strMode, "select", False) = "alowed")
      .insertMode = (RpTransfer.rpU.GetWordValue(strMode, "insert", False) = "alowed")
      .updateMode = (RpTransfer.rpU.GetWordValue(strMode, "update", False) = "alowed")
      .rootArea = RpTransfer.rpU.GetAttribute(objMtaElm, "root-area")
      .getTemp = Nothing
      .setTemp = Nothing
      .varsIndex = -1

      .readyStatus = True
    End With
  End Function

  ''' <summary>
  ''' Replaces a segment element with a call of the named template given by the method's
  ''' node-template word; packs and the DocumentDef never use it. The template is copied from
  ''' RpTransfer.rpCreatingPgs.OwnMappTemps into the stylesheet root the first time it is needed.
  ''' When it exists in neither place, the function returns False and a normal element is created.
  ''' </summary>
  Private Function InsertOwnTemp(ByRef objParNd As MSXML2.IXMLDOMElement _
      , ByRef typRD As reflectDetails, ByRef typMD As mappDetails) As Boolean

    Dim objTempl As MSXML2.IXMLDOMElement
    Dim strSelect As String
    Dim strNodeTemplate As String


    strNodeTemplate = RpTransfer.rpU.GetWordValue(GetInOutAttrib(typMD.mappElem, "method", typRD.output, ""), "node-template", False)

    If strNodeTemplate = "" Or typRD.inPack = True Or typRD.segmDefElm.nodeName = "DocumentDef" Then _
        Exit Function

    'If calling template isn't in the document yet, copy it from own mapping templates:
    If objParNd.selectSingleNode("/*/*[local-name() = 'template' and @name='" & strNodeTemplate & "']") Is Nothing = True Then

      strSelect = "/*/*[local-name() = 'template' and @name='" & strNodeTemplate & "']"
      objTempl = RpTransfer.rpCreatingPgs.OwnMappTemps.selectSingleNode(strSelect)
      If objTempl Is Nothing = True Then
        Exit Function
      End If
      ' cloneNode(True) copies the template with its whole subtree, leaving the source document
      ' unchanged.
      objParNd.ownerDocument.documentElement.appendChild(objTempl.cloneNode(True))

    End If
    Call RpTransfer.rpU.InsertXSLCallTemplate(objParNd, strNodeTemplate, "", "", "", "", False, False, False)

    typMD.nodeTemplate = True
    InsertOwnTemp = True
  End Function

  Private Sub AddInstrToArray(ByRef instrArray() As insertInstruction, ByRef typInstr As insertInstruction _
      , Optional ByRef blnOnlyTyped As Boolean = False, Optional ByRef blnAsFirstRedim As Boolean = False)

    ' Appends one instruction to the array. With blnOnlyTyped, an instruction of empty type is
    ' ignored; blnAsFirstRedim restarts the array with this single item.
    If typInstr.type = "" And blnOnlyTyped = True _
        Then Exit Sub

    On Error GoTo L0

    ' UBound on an array that was never dimensioned raises an error, which jumps to L0 and starts
    ' a one-item array.
    If UBound(instrArray) >= 0 Then
      If blnAsFirstRedim = True _
          Then ReDim instrArray(0) _
          Else ReDim Preserve instrArray(UBound(instrArray) + 1)

      instrArray(UBound(instrArray)) = typInstr
      On Error GoTo 0
      Exit Sub
    End If

L0:
    On Error GoTo 0
    ReDim instrArray(0)
    instrArray(0) = typInstr
  End Sub


  '------------- RENAMING OF TEMPLATES
  Private Function NameForGetTempBody(ByRef typMta As rootMapp) As String
    ' Name of the get body template, "int-<owner>-pp-<purpose>", for example "int-Order-pp-p1".
    ' Both the definition and every call, including calls across joins through SolveCallingInsert,
    ' take the name from here.
    NameForGetTempBody = "int-" & typMta.ownerDefName & "-pp-" & typMta.purpose
  End Function

  Private Function NameForSetTempBody(ByRef typMta As rootMapp) As String
    NameForSetTempBody = "ext-" & typMta.document & "-pp-" & typMta.purpose
  End Function

  ''' <summary>
  ''' Reads the direction-specific attribute: "on" gives "output-on" on output and "input-on" on
  ''' input.
  ''' </summary>
  Private Function GetInOutAttrib(ByRef objElem As MSXML2.IXMLDOMElement, ByRef strTypeName As String _
      , ByRef blnOutput As Boolean, Optional ByRef strPrefix As String = "") As String
    Return RpTransfer.rpU.GetAttribute(objElem, strPrefix & IIf(blnOutput, "output-", "input-") & strTypeName)
  End Function

  ''' <summary>
  ''' Records error 254 with the localized lead text and the given detail, replacing any earlier
  ''' error.
  ''' </summary>
  Private Sub MakeError(ByRef strDescr As String, ByRef strProcdNm As String)

    With mobjError
      .ClassName = "CblvCrpApplicMapps"
      .Description = RpTransfer.rpLang("CblvCrpApplicMapps", 1, 5, 1, False, "", False) & strDescr
      .Number = 254
      .ProcedureName = strProcdNm
    End With
  End Sub

  ''' <summary>
  ''' The error state of the last run; CreateMappingTemps treats Number 0 as no error recorded.
  ''' </summary>
  Public ReadOnly Property RpError() As CError
    Get
      RpError = mobjError
    End Get
  End Property

  ''' <summary>
  ''' One pending insertion with its type, reference, value and the elements involved;
  ''' AddInstrToArray collects these.
  ''' </summary>
  Private Structure insertInstruction
    Dim [type] As String
    Dim Reference As String
    Dim nodeValue As String
    Dim coverElement As MSXML2.IXMLDOMElement
    Dim childElement As MSXML2.IXMLDOMElement
    Dim Length As Integer
  End Structure

  ''' <summary>
  ''' Per-join state: the join-mapp element, the joined mapping, the mapping details used for the
  ''' join loop, the trimmed node references, and the condition. prependedXsl lets a later join at
  ''' the same place add a choose branch.
  ''' </summary>
  Private Structure joinMappDetails
    Dim checkCalling As Boolean

    Dim joinMpElem As MSXML2.IXMLDOMElement
    Dim joinedMta As rootMapp
    Dim rootMD As mappDetails
    Dim parentNdRef As String
    Dim multiNdRef As String
    Dim repetableChd As Boolean
    Dim joinWhere As String
    Dim parTempNode As MSXML2.IXMLDOMElement
    Dim prependedXsl As MSXML2.IXMLDOMElement

  End Structure


  ''' <summary>
  ''' Per-mapping state during reflection. contextRef is the reference that selects are made
  ''' relative to. operVarName and prevOperVar chain the operation variables. Parameters maps names
  ''' to variable indexes as "name|index" from index 1. idx is the mapping's position in the
  ''' segment's list, or -1 for the mapp-to-app itself.
  ''' </summary>
  Private Structure mappDetails

    Dim mappElem As MSXML2.IXMLDOMElement
    Dim condition As String
    Dim relativeTo As String
    Dim contextRef As String
    Dim operVarName As String
    Dim prevOperVar As String
    'root source node for the case mapped node is mapp-to-app element (dataroot or joined mta root)
    Dim srcSegmRef As String
    Dim srcSegmElm As MSXML2.IXMLDOMElement
    Dim repeatableSrc As Boolean
    Dim nodeTemplate As Boolean
    Dim Parameters() As String
    Dim interMappType As String
    Dim repeatsType As String
    'mta indexes of repeating codes

    Dim idx As Short

  End Structure

  ''' <summary>
  ''' Per-segment state, passed down the recursion and copied for each child. tempParElm is where
  ''' output goes, and tempParElmPriority overrides it once after a join. The any* flags come from
  ''' TestAndSetRdAnys, while anyNonCondMapp and allMappNotCond track the unmapped case. chooseElm
  ''' and theLast drive alternatives; callTempElm and callParentRef place a pack's body call;
  ''' Initials hold a pack's initial expressions.
  ''' </summary>
  Private Structure reflectDetails

    Dim output As Boolean

    Dim inPack As Boolean
    Dim tempParElm As MSXML2.IXMLDOMElement

    Dim segmDefElm As MSXML2.IXMLDOMElement
    Dim segmAbsRef As String
    Dim contextRef As String
    Dim minSgmOccurs As Short
    Dim repeatableSgm As Boolean
    Dim anyMtMappAlter As Boolean
    Dim anyRepeatAlter As Boolean
    Dim anyMtMappStock As Boolean
    Dim anyRepeatStock As Boolean
    Dim anyMtMappOpern As Boolean
    Dim anyRepeatAggrg As Boolean
    Dim anyNonCondMapp As Boolean
    Dim allMappNotCond As String
    Dim Parameters() As String
    Dim Initials() As String

    Dim mappNdList As MSXML2.IXMLDOMNodeList
    Dim unmpdNdLst As MSXML2.IXMLDOMNodeList
    Dim multiMaps As Boolean

    Dim theLast As Boolean
    Dim chooseElm As MSXML2.IXMLDOMElement
    Dim callTempElm As MSXML2.IXMLDOMElement
    Dim callParentRef As String

    Dim prepending As Boolean
    Dim tempParElmPriority As MSXML2.IXMLDOMElement

  End Structure

  ''' <summary>
  ''' Summary of one mapp-to-app element plus the two stylesheets built for it. varsIndex is the
  ''' counter that numbers generated variables, and joinMpNdLst holds the join-mapp entries for the
  ''' direction being built.
  ''' </summary>
  Private Structure rootMapp
    Dim readyStatus As Boolean

    Dim mtaElement As MSXML2.IXMLDOMElement
    Dim ownerDocDefElm As MSXML2.IXMLDOMElement
    Dim extDocDefElm As MSXML2.IXMLDOMElement
    Dim ownerDefName As String
    Dim application As String
    Dim document As String
    Dim purpose As String

    Dim selectMode As Boolean
    Dim insertMode As Boolean
    Dim updateMode As Boolean

    Dim getTemp As CdatXML
    Dim setTemp As CdatXML
    Dim varsIndex As Short
    Dim joinMpNdLst As MSXML2.IXMLDOMNodeList

    Dim rootArea As String
  End Structure

End Class
