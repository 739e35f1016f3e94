' Completes a document definition element in an XDS document. InsertXCommon finds, or clones from
' rpCompleting, the x_common content area. It then applies four settings read from child elements
' of the definition, each a semicolon list of name:value entries, creating or updating element
' nodes through SetXcElementAttr or directly. After that it sets pseudo-source defaults or hands
' the definition to mobjSpecFuns for metadata. BaseDocumentOn finds the template named in based-on
' and merges its content areas (BaseDocRootAreasOn), services, cba and other children into the
' definition. All failures are reported through the shared mobjError object, and the functions
' return False when they stop early.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports MSXML2
Partial Friend Class CblvCmpDocumentDefs
	'over here in the base there is the prepare Name function

   Private Sub InsertXCommon(ByRef objDocumDefElement As MSXML2.IXMLDOMElement)
      'the following code is copied in regentDiff
      'only needed change are marked as REGENT
      'information needed is extracted from references of <xDocumentDef>
      'xcommons-init="initial:yes;initial:code"
      'xcommons-index="index:code;index:title"
      'xcommons-adds="add-rights:title;add-rights:privilege;add-authors:language"
      Dim objContentAreaElement As MSXML2.IXMLDOMElement
      Dim objLabelAreaElement As MSXML2.IXMLDOMElement
      Dim objXcAreaElement As MSXML2.IXMLDOMElement
      Dim objAddAreaElement As MSXML2.IXMLDOMElement = Nothing 'hold addition container
      Dim objElement As MSXML2.IXMLDOMElement

      ' Matches either the area named x_common or a custom area declared based-on x_common,
      ' searched relative to the document definition.
      objContentAreaElement = objDocumDefElement.selectSingleNode("content/area[@name='x_common' or @based-on='x_common']")
      If objContentAreaElement Is Nothing Then
         'cloner of x_common REGENT ver.
         objContentAreaElement = rpTransfer.rpCompleting.GetAppTypeXCommnNd(objDocumDefElement)
         ' If no clone source exists either, the rpCompleting error is copied into mobjError and
         ' the sub stops. Reference is filled only when the adopted error left it empty.
         If objContentAreaElement Is Nothing Then
            mobjError.AdoptContent(rpTransfer.rpCompleting.RpError)
            If mobjError.Reference = "" Then mobjError.Reference = rpTransfer.rXdU.GetSegmentWayInXDS(objDocumDefElement)
            Exit Sub
         Else
            ' GetOrInsertChildElm creates content if it is missing. The clone is appended when
            ' content has no children and otherwise inserted before the first child, so the
            ' x_common area always ends up first inside content.
            If (rpTransfer.rpU.GetOrInsertChildElm(objDocumDefElement, "content", "").firstChild Is Nothing) Then
               'no content - only works for a singel content node REGENT add
               objContentAreaElement = rpTransfer.rpU.GetOrInsertChildElm(objDocumDefElement, "content", "").appendChild(objContentAreaElement.cloneNode(True))
            Else
               objContentAreaElement = rpTransfer.rpU.GetOrInsertChildElm(objDocumDefElement, "content", "").insertBefore(objContentAreaElement.cloneNode(True), rpTransfer.rpU.GetOrInsertChildElm(objDocumDefElement, "content", "").firstChild)
            End If 'REGENT add
         End If
      End If
      If objAddAreaElement Is Nothing Then objAddAreaElement = objDocumDefElement.selectSingleNode("content/area[@name='x_common' or @based-on='x_common']/area[@name='addition']") 'does not overwrite REGENT add
      'objAddAreaElement could be null at this point

      If mblnViewDoc Then 'REGENT add
         'must be set here, for the next-number to work
         rpTransfer.rpU.SetAttribute(objDocumDefElement.selectSingleNode("content/area[@name='x_common']/element[@name='view_type']"), "initial", objDocumDefElement.selectSingleNode("name").text, "")
      End If 'REGENT add

      ' Each setting is trimmed, and an empty value means its step below is skipped.
      Dim strInit As String = VB.Trim(rpTransfer.rpU.GetChildNdText(objDocumDefElement, "label-conversion"))
      Dim strX_Common_Initial As String = VB.Trim(rpTransfer.rpU.GetChildNdText(objDocumDefElement, "xcommons-init"))
      Dim strX_Common_Index As String = VB.Trim(rpTransfer.rpU.GetChildNdText(objDocumDefElement, "xcommons-index"))
      Dim strX_Common_Add As String = VB.Trim(rpTransfer.rpU.GetChildNdText(objDocumDefElement, "xcommons-adds"))

      objLabelAreaElement = objContentAreaElement.selectSingleNode("element[@name='label']")
      ' A missing label is created only when the area carries based-on x_common. For any other
      ' area, error 164 is set with the definition name appended to the language text, and the sub
      ' ends.
      If objLabelAreaElement Is Nothing Then
         'may not exists any more after a cloneAppTypeCommon
         'add label element of only one field, when the document was stored with content - which is never the case
         'only the area is stored, not the child elements
         If rpTransfer.rpU.GetAttribute(objContentAreaElement, "based-on") <> "x_common" Then
            With mobjError
               .ClassName = "CblvCmpDocumentDefs"
               .Description = rpTransfer.rpLang("CblvCmpDocumentDefs", 5, 8, 1, False, "", False) & rpTransfer.rpU.GetChildNdText(objDocumDefElement, "name")
               .Number = 164
               .ProcedureName = "InsertXCommon"
               .Reference = rpTransfer.rXdU.GetSegmentWayInXDS(objDocumDefElement)
               ' Exit Sub inside With leaves the whole procedure; mobjError has already been
               ' filled for the caller.
               Exit Sub
            End With
         Else
            objLabelAreaElement = rpTransfer.rpU.InsertElm(objContentAreaElement, "element", False, Nothing, "", False)
            objLabelAreaElement.setAttribute("name", "label")
         End If
      End If

      'add X_Common_Initial REGENT add
      If strX_Common_Initial <> "" Then
         ' Each entry is passed on whole and split at its colon by SetXcElementAttr. For example,
         ' title:abc sets initial="abc" on the element named title, creating that element if
         ' needed.
         Dim arrUserContent() As String = Split(strX_Common_Initial, ";")
         Dim l As Long
         For l = 0 To UBound(arrUserContent)
            SetXcElementAttr(objContentAreaElement, "initial", arrUserContent(l))
         Next
      End If

      If strX_Common_Index <> "" Then
         Dim arrUserContent() As String = Split(strX_Common_Index, ";")
         Dim l As Long
         For l = 0 To UBound(arrUserContent)
            ' Index values are passed with the boolean flag, so the text after the colon is stored
            ' as "true" or "false" by ConvStrToBln.
            SetXcElementAttr(objContentAreaElement, "index", arrUserContent(l), True)
         Next
      End If

      'append the additional content elements in strX_Common_Add
      Dim strElmName, strElmMax As String
      If strX_Common_Add <> "" Then
         Dim arrContentAreaContent() As String = Split(strX_Common_Add, ";")
         Dim l As Long
         'works for "add-" and "question_" variable names, only - sorting fix, additional keys and dates
         For l = 0 To UBound(arrContentAreaContent)
            ' An entry starting add- targets the addition sub-area; add-rights:title gives element
            ' name rights and max part title. Any other entry targets the x_common area itself, so
            ' name:40 gives element name with max part 40.
            If VB.Mid(arrContentAreaContent(l), 1, 4) = "add-" Then
               strElmName = rpTransfer.rpU.SubstrAfter(rpTransfer.rpU.SubstrBefore(arrContentAreaContent(l), ":"), "-")
               ' These lookups match only the area named exactly x_common, not areas that are
               ' merely based-on it.
               objXcAreaElement = objDocumDefElement.selectSingleNode("content/area[@name='x_common']/area[@name='addition']")
               ' questionnaire is renamed to questionary before the existence check, so both
               ' spellings produce the same element.
               If strElmName = "questionnaire" Then strElmName = "questionary"
            Else
               strElmName = rpTransfer.rpU.SubstrBefore(arrContentAreaContent(l), ":")
               objXcAreaElement = objDocumDefElement.selectSingleNode("content/area[@name='x_common']")
            End If
            strElmMax = rpTransfer.rpU.SubstrAfter(arrContentAreaContent(l), ":")
            ' A missing target area ends the whole loop, so later entries are dropped as well.
            If objXcAreaElement Is Nothing Then Exit For
            ' An element is added only when no element of that name exists yet and the max part is
            ' not the text false. Elements that already exist are never changed here.
            If objXcAreaElement.selectSingleNode("element[@name='" & strElmName & "']") Is Nothing And strElmMax <> "false" Then
               'so that even a repetition with xdetype="content" without 
               'references to element with older versions, could use this function
               objElement = rpTransfer.rpU.InsertElm(objXcAreaElement, "element", False, Nothing, "", False)
               objElement.setAttribute("name", strElmName)
               objElement.setAttribute("label", "Element " & strElmName)
               ' The name decides the data attribute; for example, number:5 yields
               ' "type:number;total-digits:5". For a name not listed, the element just inserted is
               ' removed again, so only these names can be added.
               Select Case strElmName
                  Case "type"  'this is an exception, because type is a word in VB
                     objElement.setAttribute("data", "type:char;length:" & strElmMax & ";")
                  Case "name", "questionary"
                     'max-length is dependant on base element
                     objElement.setAttribute("data", "type:varchar;max-length:" & strElmMax)
                     ' Only inside the addition area does questionary also make addition a user
                     ' repetition keyed by ./questionary, with initial and short set on the
                     ' element.
                     If strElmName = "questionary" And objXcAreaElement.getAttribute("name") = "addition" Then
                        objXcAreaElement.setAttribute("repetition", "type:user;questionnaire-by:./questionary")
                        objElement.setAttribute("initial", "addition")
                        objElement.setAttribute("short", "qstn")
                     End If
                  Case "number"
                     'total-digits is dependent on base element
                     objElement.setAttribute("data", "type:number;total-digits:" & strElmMax)
                  Case "option"
                     objElement.setAttribute("data", "type:boolean")
                  Case "last_author"
                     objElement.setAttribute("data", "type:key")
                     objElement.setAttribute("short", "lath")
                  Case "date", "key"
                     objElement.setAttribute("data", "type:" & strElmName)
                  Case Else
                     objXcAreaElement.removeChild(objElement)
               End Select
            End If
         Next
         objElement = Nothing
      End If

      If strInit <> "" Then
         ' The attribute is pseudo-source for pseudo documents and source otherwise. A value
         ' starting with count::~ is kept; any other value becomes count:: plus the
         ' label-conversion text, so ABC gives count::ABC.
         If VB.Left(rpTransfer.rpU.GetAttribute(objLabelAreaElement, IIf(mblnPseudoDoc, "pseudo-", "") + "source"), 8) <> "count::~" Then objLabelAreaElement.setAttribute(IIf(mblnPseudoDoc, "pseudo-", "") + "source", "count::" & strInit)
      End If

      If mblnPseudoDoc Then
         Dim objNodeList As MSXML2.IXMLDOMNodeList
         ' The XPath .// also reaches elements in nested areas. Only elements whose pseudo-source
         ' is missing or empty get a default, chosen by the first four characters of d-type:
         ' numeric and date/time types get 0, bool gets false, and everything else gets an empty
         ' quoted string.
         objNodeList = objContentAreaElement.selectNodes(".//element[not(@pseudo-source[.!=''])]")
         For Each objElement In objNodeList
            Select Case VB.Left(VB.Trim(rpTransfer.rpU.GetAttribute(objElement, "d-type")), 4)
               Case "numb", "curr", "nkey", "date", "time", "dttm"
                  objElement.setAttribute("pseudo-source", "count:: 0")
               Case "bool"
                  objElement.setAttribute("pseudo-source", "count:: false")
               Case Else
                  objElement.setAttribute("pseudo-source", "count:: ''")
            End Select
         Next
      Else
         ' View documents inherit metadata, while others complete it. A CompleteMetaData failure
         ' is copied into mobjError, but the sub still ends normally.
         If mblnViewDoc Then 'REGENT replace
            mobjSpecFuns.IngeritMetaData(objDocumDefElement)
         Else
            If Not mobjSpecFuns.CompleteMetaData(objDocumDefElement) Then
               mobjError.AdoptContent(mobjSpecFuns.RpError)
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Splits a name:value entry at its colon and writes attribute strAttName=value on the named
   ''' element under the area, creating the element when absent. A name prefixed addition- is
   ''' redirected to the addition sub-area. For example, addition-rights:yes with "initial" sets
   ''' initial="yes" on element rights inside area addition.
   ''' </summary>
   Private Sub SetXcElementAttr(ByRef objXcAreaElm As MSXML2.IXMLDOMElement, ByVal strAttName As String, ByVal strByXcPart As String, Optional ByVal blnConvToBoolean As Boolean = False)
      ' A local copy is used so that redirecting to the addition sub-area does not replace the
      ' caller's ByRef area.
      Dim objAreaElm As MSXML2.IXMLDOMElement = objXcAreaElm
      Dim strElmName As String = rpTransfer.rpU.SubstrBefore(strByXcPart, ":")
      Dim objElm As MSXML2.IXMLDOMElement
      If objAreaElm Is Nothing Then Exit Sub 'REGENT
      ' Empty entries, such as those produced by a trailing semicolon in the list, are ignored.
      If strAttName = "" Or strByXcPart = "" Then Exit Sub 'REGENT
      If VB.Mid(strElmName, 1, 9) = "addition-" Then 'XALAN: starts-with(strElmName, 'addition-')
         strElmName = rpTransfer.rpU.SubstrAfter(strElmName, "-")
         'check empty only after substring "addition-"
         If strElmName = "" Then Exit Sub
         objAreaElm = objXcAreaElm.selectSingleNode("area[@name='addition']")
         If objAreaElm Is Nothing Then
            ' The addition area is created only under an area based-on x_common; otherwise the
            ' entry is skipped silently. A new addition area gets repetition "type:user;".
            If rpTransfer.rpU.GetAttribute(objXcAreaElm, "based-on") <> "x_common" Then Exit Sub
            'REGENTADD tested only by the normal initial method
            objAreaElm = rpTransfer.rpU.InsertElm(objXcAreaElm, "area", False, Nothing, "", False)
            objAreaElm.setAttribute("name", "addition")
            objAreaElm.setAttribute("repetition", "type:user;")
         End If
      End If
      objElm = objAreaElm.selectSingleNode("element[@name='" & strElmName & "']")
      If objElm Is Nothing Then
         objElm = rpTransfer.rpU.InsertElm(objAreaElm, "element", False, Nothing, "", False)
         objElm.setAttribute("name", strElmName)
      End If
      If blnConvToBoolean Then
         rpTransfer.rpU.SetAttribute(objElm, strAttName, VB.IIf(rpTransfer.rpU.ConvStrToBln(rpTransfer.rpU.SubstrAfter(strByXcPart, ":")), "true", "false"), "")
      Else
         rpTransfer.rpU.SetAttribute(objElm, strAttName, rpTransfer.rpU.SubstrAfter(strByXcPart, ":"), "")
      End If
   End Sub

   ''' <summary>
   ''' Returns True when there is no based-on child or when every template child has been merged. It
   ''' returns False after setting mobjError, or, in the empty based-on case when the setting does
   ''' not stop, it returns False once the template lookup also fails.
   ''' </summary>
   Private Function BaseDocumentOn(ByRef objDocumDefElement As MSXML2.IXMLDOMElement) As Boolean
      Dim objBaseDocumDefElement As MSXML2.IXMLDOMElement
      If objDocumDefElement.selectSingleNode("based-on") Is Nothing Then
         BaseDocumentOn = True
         Exit Function
      End If
      Dim strBasedon As String = VB.Trim(objDocumDefElement.selectSingleNode("based-on").text)

      'get  based-on
      '28.2.02 based-on in article_DocumentDefs.xml is not an empty string
      If strBasedon = "" Then
         ' When StopOnEmptyBasedon is off, processing continues and the template lookup below is
         ' made with the empty name.
         If rpTransfer.rpSettings.AppSettings.StopOnEmptyBasedon Then
            With mobjError
               .ClassName = "CblvCmpDocumentDefs"
               .Description = rpTransfer.rpLang("CblvCmpDocumentDefs", 5, 9, 1, False, "", False) & objDocumDefElement.selectSingleNode("name").text & rpTransfer.rpLang("CblvCmpDocumentDefs", 5, 9, 2, False, "", False)
               .Number = 113
               .ProcedureName = "BaseDocumentOn"
               If .Reference = "" Then .Reference = rpTransfer.rXdU.GetSegmentWayInXDS(objDocumDefElement)
            End With
            Exit Function
         End If
      End If
      Dim strDocumentDefName As String = objDocumDefElement.selectSingleNode("name").text
      ' The XPath is absolute, so the template must sit under Document_Defs_Group in the same XDS
      ' document as this definition.
      objBaseDocumDefElement = objDocumDefElement.selectSingleNode("/XDS/Document_Templates/Document_Defs_Group/DocumentDef[name='" & strBasedon & "']")
      If objBaseDocumDefElement Is Nothing Then
         '31.1.03 insert new error code 10 if no basedon is found
         With mobjError
            .ClassName = "CblvCmpDocumentDefs"
            .Description = rpTransfer.rpLang("CblvCmpDocumentDefs", 5, 10, 1, False, "", False) & objDocumDefElement.selectSingleNode("name").text & rpTransfer.rpLang("CblvCmpDocumentDefs", 5, 10, 2, False, "", False)
            .Number = 114
            .ProcedureName = "BaseDocumentOn"
            If .Reference = "" Then .Reference = rpTransfer.rXdU.GetSegmentWayInXDS(objDocumDefElement)
         End With
         Exit Function
      End If
      ' Only element children are handled, in template order. Text, comment and other node types
      ' are passed over.
      For Each objChildNode As MSXML2.IXMLDOMNode In objBaseDocumDefElement.childNodes
         If objChildNode.nodeType = MSXML2.DOMNodeType.NODE_ELEMENT Then
            Select Case objChildNode.nodeName
               Case "content"
                  ' A failure inside the content merge leaves mobjError set and returns False
                  ' without merging the remaining children.
                  If Not BaseDocRootAreasOn(objChildNode, objDocumDefElement) Then
                     Exit Function
                  End If
               Case "services"
                  CopyServicesFromTemplate(objChildNode, objDocumDefElement)
               Case "cba"
                  CopyCBAFromTemplate(objChildNode, objDocumDefElement)
               Case "gcv"
                  'ignore gcv, is only used in regent new table driven structure - do not add to params
               Case "interfaces"
                  'ignore interfaces in server, handled by the mapping api - do not add to params
               Case Else
                  ' Every other child is handed to SetParameterValue under this document's name
                  ' with its text. A nonzero mobjError.Number afterwards stops the merge.
                  SetParameterValue(strDocumentDefName, objChildNode.nodeName, objChildNode.text, True)
                  If mobjError.Number <> 0 Then Exit Function
            End Select
         End If
      Next 'child node

      BaseDocumentOn = True

   End Function

   'REGENT add
	Private Sub CopyCBAFromTemplate(ByRef objTemplateCBANode As MSXML2.IXMLDOMNode, ByRef objDocumDefNode As MSXML2.IXMLDOMNode)
		Dim objActionElement As MSXML2.IXMLDOMElement
		Dim objCBAChildsList As MSXML2.IXMLDOMNodeList
        Dim objCheckElement As MSXML2.IXMLDOMElement
        Dim strActionName As String

        ' The loops below reach the cba node with selectSingleNode and do not create it
        ' themselves.
        SetParameterValue(objDocumDefNode.selectSingleNode("name").text, "cba", "", True)

        objCBAChildsList = objTemplateCBANode.selectNodes("action")
        For Each objActionElement In objCBAChildsList
            strActionName = objActionElement.getAttribute("name")
            ' Actions are matched by name, so an action already defined in the document wins and
            ' the template copy is skipped.
            If objDocumDefNode.selectNodes("cba/action[@name='" & strActionName & "']").length < 1 Then objDocumDefNode.selectSingleNode("cba").appendChild(objActionElement.cloneNode(True))
        Next

		' Checks are cloned and appended without any name comparison.
		objCBAChildsList = objTemplateCBANode.selectNodes("check")
		For Each objCheckElement In objCBAChildsList
            objDocumDefNode.selectSingleNode("cba").appendChild(objCheckElement.cloneNode(True))
        Next
   End Sub

   Private Sub CopyServicesFromTemplate(ByRef objTemplateServicesNode As MSXML2.IXMLDOMNode, ByRef objDocumDefNode As MSXML2.IXMLDOMNode)
		Dim objServicesChild As MSXML2.IXMLDOMElement
		Dim objServicesChildsList As MSXML2.IXMLDOMNodeList
		Dim strServicesChildName As String

      SetParameterValue(objDocumDefNode.selectSingleNode("name").text, "services", "", True)

		' Only area and element children are copied. A template child is skipped when any services
		' child of the document already has the same name, whatever its kind.
		objServicesChildsList = objTemplateServicesNode.selectNodes("*[name()='area' or name()='element']")
        For Each objServicesChild In objServicesChildsList
            strServicesChildName = objServicesChild.getAttribute("name")
            If objDocumDefNode.selectNodes("services/*[@name='" & strServicesChildName & "']").length < 1 Then
                rpTransfer.rpU.GetOrInsertChildElm(objDocumDefNode, "services", "").appendChild(objServicesChild.cloneNode(True))
            End If
        Next
   End Sub

   ''' <summary>
   ''' For each direct area of the template, an area missing from the document is cloned in, while
   ''' an area already present is completed from the template by CblvCmpArea. Returns True after all
   ''' areas are handled, or stops with error 135 on an area whose name is empty.
   ''' </summary>
   Private Function BaseDocRootAreasOn(ByRef objTemplateContentNode As MSXML2.IXMLDOMNode, ByRef objDocumDefNode As MSXML2.IXMLDOMNode) As Boolean
      'completes the content area of the document with the areas of the basedoc
      'replaces areas of the document with the same name
      'inserts areas of the base which are not in the document
      '3.1.02 @name instead of second level base child nodes
      Dim strAreaName As String
      Dim objAreaBaseElm, objAreaDocumElm, objDocumContentElm As MSXML2.IXMLDOMElement
      Dim objNewChildNode As MSXML2.IXMLDOMNode
      Dim objCblvCmpChild As _CblvCmpChild
      Dim objTemplateContentAreaNodeList As MSXML2.IXMLDOMNodeList = objTemplateContentNode.selectNodes("area") 'REGENT replace
      objDocumContentElm = rpTransfer.rpU.GetOrInsertChildElm(objDocumDefNode, "content", "")
      For Each objAreaBaseElm In objTemplateContentAreaNodeList
         'a user content element with sequence control must be calculated
         If IsDBNull(objAreaBaseElm.getAttribute("name")) Then
            strAreaName = mobjSpecFuns.PrepareName(objAreaBaseElm, False, False, False, 3)
         Else
            strAreaName = objAreaBaseElm.getAttribute("name")
         End If
         If strAreaName = "" Then
            With mobjError
               .ClassName = "CblvCmpDocumentDefs"
               .Description = rpTransfer.rpLang("CblvCmpDocumentDefs", 5, 11, 1, False, "", False) & objDocumDefNode.selectSingleNode("./name").text & rpTransfer.rpLang("CblvCmpDocumentDefs", 5, 11, 2, False, "", False)
               .Number = 135
               .ProcedureName = "BaseDocRootAreasOn"
               If .Reference = "" Then .Reference = rpTransfer.rXdU.GetSegmentWayInXDS(objDocumDefNode)
            End With
            Exit Function
         'if the basedoc-area is not yet in the document-defs ... new 17.5.01
         ElseIf objDocumContentElm.selectNodes("./area[@name='" & strAreaName & "']").length < 1 Then
            objNewChildNode = objAreaBaseElm.cloneNode(True)
         Else 'area is there - mark it als to do and call recursive completing
            'or add only elements to fit the reg requirements
            objAreaDocumElm = objDocumContentElm.selectSingleNode("./area[@name='" & strAreaName & "']")
            objCblvCmpChild = New CblvCmpArea
            objCblvCmpChild.SetEl(objAreaDocumElm)
            objCblvCmpChild.CompleteFromBase(objAreaBaseElm)
            objNewChildNode = objAreaDocumElm
         End If
         ' appendChild moves a node that is already in content to the end. For document areas A, B
         ' and template areas B, C, the result is A, B, C: areas found only in the document come
         ' first, then template areas in template order.
         objDocumContentElm.appendChild(objNewChildNode)
      Next
      BaseDocRootAreasOn = True
   End Function
End Class
